Option Compare Text

Partial Public Class Excel

	'This integrates the Worksheet and workbook properties
	'into the Excel class. It makes it easier on the user
	'so they dont have to set variables to be able to
	'manipulate workbook and worksheet objects.

#Region "GetRowCol"
	''' <summary>
	''' Replaces text in the used range of every sheet in the workbook. Under On Error Resume Next a
	''' sheet that fails is skipped and the result is still 1.
	''' </summary>
	Public Function FindInWorkbookAndReplace2(ByVal strTextToFind As String, ByVal strReplaceWithText As String, Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, _
	 Optional ByVal blnCaseSensitive As Boolean = False) As Short

		On Error Resume Next

		Dim sh As Object
		Dim ok As Boolean

		'set properties
		If Not IsExcelUp() Then
			FindInWorkbookAndReplace2 = -1
			Exit Function
		End If

		'make sure the workbook gets put into focus
		'might have lost focus if a messagebox popped up
		'while looping through the sheets
		objWorkbook.Activate()
		If Err.Number <> 0 Then
			FindInWorkbookAndReplace2 = -2
			Exit Function
		End If

		For Each sh In objWorkbook.Sheets
			' Arguments are positional: find text, replacement, match part, search order, case
			' sensitivity.
			ok = sh.UsedRange.Replace(strTextToFind, strReplaceWithText, intCellPart, 1, blnCaseSensitive)
		Next

		sh = Nothing

		FindInWorkbookAndReplace2 = 1

	End Function

	''' <summary>
	''' Clears every matching cell in the current sheet and returns how many it cleared. Returns -3
	''' when nothing matches and -4 on an error during the search.
	''' </summary>
	Public Function FindInWorksheetAndDelete(ByVal strTextToFind As String, Optional ByVal blnCaseSensitive As Boolean = False, _
	 Optional ByVal intCellData As CellDataType = CellDataType.xloValues, Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, Optional ByVal blnClearFormulas As Boolean = True, _
	 Optional ByVal blnClearFormats As Boolean = True, Optional ByVal blnClearComments As Boolean = True, Optional ByVal blnClearNotes As Boolean = True) As Integer

		On Error Resume Next

		Dim intCount As Integer
		Dim strAddress As String
		Dim rng As Object

		If Not IsExcelUp() Then
			FindInWorksheetAndDelete = -1
			Exit Function
		End If

		'make sure the workbook gets put into focus
		'might have lost focus if a messagebox popped up
		objWorkbook.Activate()
		If Err.Number <> 0 Then
			FindInWorksheetAndDelete = -2
			Exit Function
		End If

		' From here on, errors go to the handler and return -4 instead of being skipped.
		On Error GoTo FindInWorksheetAndDeleteErr

		intCount = 0

		rng = objWorksheet.UsedRange

		objRange = rng.Find(strTextToFind, MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)
		If Not objRange Is Nothing Then
			strAddress = objRange.Address
			Dim strFirstAddress As String = strAddress
			If blnClearFormulas Then
				objWorksheet.range(strAddress).ClearContents()
			End If
			If blnClearFormats Then
				objWorksheet.range(strAddress).ClearFormats()
			End If

			If blnClearComments Then
				objWorksheet.range(strAddress).ClearComments()
			End If

			If blnClearNotes Then
				objWorksheet.range(strAddress).ClearNotes()
			End If

			intCount = intCount + 1
			' The loop stops when FindNext returns Nothing or comes back to the first match,
			' so a cell that still matches is not handled twice.
			Do
				objRange = rng.FindNext(objRange)
				If objRange Is Nothing OrElse objRange.Address = strFirstAddress Then Exit Do
				strAddress = objRange.Address
				If blnClearFormulas Then
					objWorksheet.range(strAddress).ClearContents()
				End If
				If blnClearFormats Then
					objWorksheet.range(strAddress).ClearFormats()
				End If

				If blnClearComments Then
					objWorksheet.range(strAddress).ClearComments()
				End If

				If blnClearNotes Then
					objWorksheet.range(strAddress).ClearNotes()
				End If

				intCount = intCount + 1
			Loop
		Else
			FindInWorksheetAndDelete = -3
			Exit Function
		End If

		rng = Nothing

		FindInWorksheetAndDelete = intCount

		Exit Function

FindInWorksheetAndDeleteErr:
		FindInWorksheetAndDelete = -4
		Exit Function

	End Function

	Public Function FindInWorksheetAndReplace2(ByVal strTextToFind As String, ByVal strReplaceWithText As String, Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, _
		 Optional ByVal blnCaseSensitive As Boolean = False) As Short

		On Error Resume Next

		Dim ok As Boolean

		If Not IsExcelUp() Then
			FindInWorksheetAndReplace2 = -1
			Exit Function
		End If

		'make sure the workbook gets put into focus
		'might have lost focus if a messagebox popped up
		'while looping through the sheets
		objWorkbook.Activate()
		If Err.Number <> 0 Then
			FindInWorksheetAndReplace2 = -2
			Exit Function
		End If

		ok = objWorksheet.UsedRange.Replace(strTextToFind, strReplaceWithText, intCellPart, 1, blnCaseSensitive)

		FindInWorksheetAndReplace2 = 1

	End Function

	Public Function ForceValues(ByVal strRange As String) As Short

		On Error Resume Next

		Dim rng As Object

		If Not IsExcelUp() Then
			ForceValues = -1
			Exit Function
		End If


		'make sure the workbook gets put into focus
		'might have lost focus if a messagebox popped up
		'while looping through the sheets
		objWorkbook.Activate()
		If Err.Number <> 0 Then
			ForceValues = -2
			Exit Function
		End If

		On Error GoTo ForceValuesErr

		' The range is copied and pasted back onto itself.
		rng = objWorksheet.range(strRange)
		rng.Copy()
		rng.PasteSpecial(Paste:=-4163)

		ForceValues = 1
		Exit Function

ForceValuesErr:
		ForceValues = -3
		Exit Function

	End Function

	''' <summary>
	''' Walks down the column when blnTopToBottom is True, otherwise right along the row, and
	''' returns the address of the first cell with an empty value. intRow and intCol are only set
	''' when a cell is found, and "" is returned for a start outside the sheet.
	''' </summary>
	Public Function GetNextEmptyCell(ByVal intStartRow As Integer, ByVal intStartCol As Excel.ColType, _
	 Optional ByVal blnTopToBottom As Boolean = True, Optional ByRef intRow As Integer = 0, Optional ByRef intCol As Integer = 0) As String

		'ByRef on the row and col because we are going to modify those variables as we find empty cells then
		'setting those variables to the last found empty cell so the user can get at it easily
		On Error Resume Next

		Dim intCount As Integer
		Dim rng As Object

		If intStartRow < 1 Or intStartCol < 1 Or intStartRow > MAX_ROWS Or intStartCol > MAX_COLS Then
			GetNextEmptyCell = ""
			Exit Function
		End If

		If blnTopToBottom Then
			For intCount = intStartRow To MAX_ROWS
				rng = objWorksheet.Cells(intCount, intStartCol)
				If CStr(rng.Value) = "" Then
					GetNextEmptyCell = GetRange(intCount, intStartCol, 0, 0)
					intRow = intCount
					intCol = intStartCol
					Exit Function
				End If
			Next
		Else
			For intCount = intStartCol To MAX_COLS
				rng = objWorksheet.Cells(intStartRow, intCount)
				If CStr(rng.Value) = "" Then
					GetNextEmptyCell = GetRange(intStartRow, intCount, 0, 0)
					intRow = intStartRow
					intCol = intCount
					Exit Function
				End If
			Next
		End If

	End Function

	''' <summary>
	''' The return type is String, so the error codes come back as text such as "-1".
	''' </summary>
	Public Function GetRangeFromSelection() As String

		On Error Resume Next

		Dim objSelection As Object

		If Not IsExcelUp() Then
			GetRangeFromSelection = -1
			Exit Function
		End If

		'make sure the workbook gets put into focus
		'might have lost focus if a messagebox popped up
		objWorkbook.Activate()
		If Err.Number <> 0 Then
			GetRangeFromSelection = -2
			Exit Function
		End If

		' A selection that is not a cell range has no usable address.
		If TypeName(objExcel.Selection) <> "Range" Then
			GetRangeFromSelection = -3
			Exit Function
		End If

		objSelection = objExcel.Selection
		GetRangeFromSelection = objSelection.Address

	End Function

	''' <summary>
	''' Parses an address such as "B3:D10" into start row 3, column 2 and end row 10, column 4.
	''' Spaces are removed first, and digits go to the row and all other characters to the column,
	''' wherever they appear. Returns 1, or -3 if any part is out of range, with that part set to 0.
	''' </summary>
	Public Function GetRowCol(ByVal strRange As String, ByRef intStartRow As Integer, ByRef intStartCol As Integer, Optional ByRef intEndRow As Integer = 0, Optional ByRef intEndCol As Integer = 0) As Short

		On Error Resume Next

		Dim strTempChar As String
		Dim strStartRow As String
		Dim strStartCol As String
		Dim strEndRow As String
		Dim strEndCol As String
		Dim strRange2 As String
		Dim strRangeTop As String
		Dim intIdx As Integer
		Dim strEndPt As String

		If Not IsExcelUp() Then
			GetRowCol = -1
			Exit Function
		End If

		'make sure the workbook gets put into focus
		'might have lost focus if a messagebox popped up
		objWorkbook.Activate()
		If Err.Number <> 0 Then
			GetRowCol = -2
			Exit Function
		End If

		GetRowCol = 1

		strStartRow = ""
		strStartCol = ""
		strEndRow = ""
		strEndCol = ""

		strRange2 = Trim(strRange)
		strRange2 = Replace(strRange2, " ", "", 1, -1, CompareMethod.Text)
		strRange2 = Replace(strRange2, "$", "", 1, -1, CompareMethod.Text)

		intIdx = InStr(1, strRange2, ":", CompareMethod.Text)

		'If the : was found...
		If intIdx <> 0 Then
			' The text before the colon is parsed into the start values, and the text after it
			' into the end values.
			strEndPt = Microsoft.VisualBasic.Left(strRange2, intIdx - 1)
			strRangeTop = Mid(strRange2, intIdx + 1)
		Else
			strEndPt = strRange2
		End If

		'get the col and row for the start point...
		For intIdx = 1 To Len(strEndPt)
			strTempChar = Mid(strEndPt, intIdx, 1)
			If IsNumeric(strTempChar) Then
				strStartRow = strStartRow & strTempChar
			Else
				strStartCol = strStartCol & strTempChar
			End If
		Next

		intStartCol = GetCol(strStartCol)
		intStartRow = CLng(strStartRow)

		If intStartRow < 1 Or intStartRow > MAX_ROWS Then
			intStartRow = 0
			GetRowCol = -3
		End If

		If intStartCol < 1 Or intStartCol > MAX_COLS Then
			intStartCol = 0
			GetRowCol = -3
		End If

		'Yep....on with the show
		strEndRow = ""
		strEndCol = ""

		' The end values are only set when there is text after a colon; otherwise the caller's
		' values are left as they were.
		If Len(strRangeTop) Then
			'get the col and row for the end point...
			For intIdx = 1 To Len(strRangeTop)
				strTempChar = Mid(strRangeTop, intIdx, 1)
				If IsNumeric(strTempChar) Then
					strEndRow = strEndRow & strTempChar
				Else
					strEndCol = strEndCol & strTempChar
				End If
			Next

			intEndCol = GetCol(strEndCol)
			intEndRow = CLng(strEndRow)

			If intEndRow < 1 Or intEndRow > MAX_ROWS Then
				intEndRow = 0
				GetRowCol = -3
			End If

			If intEndCol < 1 Or intEndCol > MAX_COLS Then
				intEndCol = 0
				GetRowCol = -3
			End If
		End If

	End Function

	''' <summary>
	''' Converts column letters to a number: one letter gives 1 to 26 ("C" gives 3); two letters
	''' give first*26+second ("AB" gives 1*26+2 = 28). Any other length returns 0, and results above
	''' 256 return -1.
	''' </summary>
	Private Function GetCol(ByVal s As String) As Integer

		On Error Resume Next

		Dim intC2 As Integer
		Dim iC1 As Integer
		Dim iC2 As Integer

		s = UCase(s)

		'given the letter convert to a number...
		If Len(s) = 1 Then
			GetCol = Asc(Microsoft.VisualBasic.Mid(s, 1, 1)) - 64
			Exit Function
		End If

		'If here, then we have 2 letters...
		If Len(s) = 2 Then
			iC1 = Asc(Microsoft.VisualBasic.Mid(s, 1, 1)) - 64
			iC2 = Asc(Microsoft.VisualBasic.Mid(s, 2, 1)) - 64
			intC2 = iC1 * 26 + iC2
		End If

		'safe...even though there are only 256 cols allowed
		If intC2 > MAX_COLS Then intC2 = -1

		GetCol = intC2

	End Function

	Public Function RandomNumbers(ByVal intRows As Integer, ByVal intCols As Integer, _
		ByVal intRow As Integer, ByVal intCol As Excel.ColType, ByVal dblStartNumber As Double, _
		ByVal dblEndNumber As Double, Optional ByVal blnIntegersOnly As Boolean = False, _
		Optional ByVal blnInitialize As Boolean = True) As Short

		On Error Resume Next

		Dim dblNum As Double
		Dim dblNums(,) As Double
		Dim intCount As Integer
		Dim intCount2 As Integer
		Dim bolOK As Boolean

		If Not IsExcelUp() Then
			RandomNumbers = -1
			Exit Function
		End If

		'make sure the workbook gets put into focus
		objWorkbook.Activate()
		If Err.Number <> 0 Then
			RandomNumbers = -2
			Exit Function
		End If

		' Only the top-left cell is checked against the sheet limits; the row and column counts
		' are not.
		If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
			RandomNumbers = -3
			Exit Function
		End If

		On Error Resume Next
		ReDim dblNums(intRows - 1, intCols - 1)

		'loop through the 2d array and dimension a random number into it...
		For intCount = 0 To intRows - 1
			For intCount2 = 0 To intCols - 1
				If blnInitialize Then Randomize()

				If blnIntegersOnly Then
					' Rnd is in [0, 1), so Int gives whole numbers from start to end inclusive;
					' for 1 to 6 this is Int(6*Rnd + 1).
					dblNum = Int((dblEndNumber - dblStartNumber + 1) * Rnd + dblStartNumber)
				Else
					dblNum = ((dblEndNumber - dblStartNumber) * Rnd + dblStartNumber)
				End If
				dblNums(intCount, intCount2) = dblNum
			Next
		Next

		bolOK = TwoDArrayToExcel(dblNums, intRow, intCol, DisplayType.xloNormal, False)

		RandomNumbers = 1

	End Function
#End Region

End Class
