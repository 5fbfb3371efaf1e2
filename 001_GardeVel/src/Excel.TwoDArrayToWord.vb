Option Compare Text

Partial Public Class Excel

	''' <summary>
	''' Counts single characters equal to strSearch. Under Option Compare Text the match ignores
	''' case, and a strSearch longer than one character never matches. An empty strTarget gives 0.
	''' </summary>
	Private Function CountChars(ByVal strTarget As String, ByVal strSearch As String) As Integer

		Dim i, lTot As Integer

		For i = 1 To Len(strTarget)
			If Mid(strTarget, i, 1) = strSearch Then
				lTot = lTot + 1
			End If
		Next i

		CountChars = lTot

	End Function

	''' <summary>
	''' Writes n.Text at row lRow and column lCol plus intIndentLevel, then recurses into the
	''' children. lRow and intIndentLevel are class fields, so calls share them and must start from
	''' known values.
	''' </summary>
	Private Sub PrintRecursive2(ByVal n As System.Windows.Forms.TreeNode, ByRef arr As Object, ByVal b As Boolean)

		'X axis
		Dim i As Short
		Dim chno As System.Windows.Forms.TreeNode

		On Error Resume Next

		' Only the column dimension is grown, because ReDim Preserve can resize only the last
		' dimension of an array.
		If lCol + intIndentLevel > UBound(arr, 2) Then ReDim Preserve arr(UBound(arr, 1), lCol + intIndentLevel)
		arr(lRow, lCol + intIndentLevel) = n.Text

		' When b is True, only leaf nodes advance the row, so a parent shares its row with its
		' first leaf. When b is False, every node gets its own row.
		If b Then
			If n.GetNodeCount(False) = 0 Then lRow = lRow + 1
		Else
			lRow = lRow + 1
		End If

		' Children are written one column right of their parent.
		intIndentLevel = intIndentLevel + 1

		'Loop through for child nodes
		For Each chno In n.Nodes
			PrintRecursive2(chno, arr, b)
		Next
		intIndentLevel = intIndentLevel - 1

	End Sub

	Public Function TwoDArrayToTextFile(ByVal objArray As Object, ByVal strTextFile As String, Optional ByVal strDelimiter As String = "", Optional ByVal blnQuotes As Boolean = False) As Short

		'To use : TwoDArrayToTextFile(objExcel.Array(), "c:\excel.txt")

		'Returns:
		' 1	Worked fine
		'-1	Object passed is not an array
		'-2	Problems creating file

		On Error GoTo ErrHandler

		Dim lFile As Integer
		Dim i, X As Integer
		Dim lVert, lHoriz, lYstart, lYend, lXstart, lXend As Integer
		Dim strRecord As String

		'UPGRADE_WARNING: IsArray has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"'
		If Not IsArray(objArray) Then TwoDArrayToTextFile = -1 : Exit Function
		If Len(strDelimiter) = 0 Then strDelimiter = ","

		lFile = FreeFile()

		'UPGRADE_WARNING: LBound has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		lYstart = LBound(objArray, 2)
		'UPGRADE_WARNING: UBound has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		lYend = UBound(objArray, 2) - 1

		FileOpen(lFile, strTextFile, OpenMode.Output)

		'UPGRADE_WARNING: LBound has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		For lVert = LBound(objArray, 1) To UBound(objArray, 1)
			strRecord = ""
			For lHoriz = lYstart To lYend
				' A quote inside a quoted value is doubled.
				If blnQuotes Then
					strRecord = strRecord & Chr(34) & Replace(objArray(lVert, lHoriz) & "", Chr(34), Chr(34) & Chr(34)) & Chr(34) & strDelimiter
				Else
					strRecord = strRecord & objArray(lVert, lHoriz) & strDelimiter
				End If
			Next
			' lHoriz now holds the last column index from the loop above.
			If blnQuotes Then
				strRecord = strRecord & Chr(34) & Replace(objArray(lVert, lHoriz) & "", Chr(34), Chr(34) & Chr(34)) & Chr(34)
			Else
				strRecord = strRecord & objArray(lVert, lHoriz)
			End If
			'UPGRADE_WARNING: PrintLine has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
			PrintLine(lFile, strRecord)
		Next lVert

		FileClose(lFile)

		TwoDArrayToTextFile = 1

		Exit Function
ErrHandler:
		FileClose(lFile)
		TwoDArrayToTextFile = -2

	End Function

	Public Function ExcelToTreeView(ByRef tv As Object, ByVal intStartRow As Integer, ByVal intStartCol As ColType, ByVal intEndRow As Integer, ByVal intEndCol As ColType, Optional ByVal blnStopAtEmptyRow As Boolean = False, Optional ByVal blnIgnoreEmptyRow As Boolean = False, Optional ByVal blnCellValue As Boolean = False, Optional ByVal blnExpandAll As Boolean = False) As Short

		'To use : ExcelToTreeView(TreeView1,10,5,99,2)
		'Warning! The function assumes your TV is sorted

		'Returns:
		' 1	Worked fine
		'-1	Excel isn't available
		'-2	Problems activating workbook
		'-3	Row / col invalid
		'-4	Problems getting data from sheet
		'-5	Problems filling TV

		Dim arr(,) As Object
		Dim strString As String
		Dim lRow, lCol, lTvRow, lTvCol, lMaxCol As Integer
		Dim objNode() As System.Windows.Forms.TreeNode

		On Error Resume Next
		If Not IsExcelUp() Then ExcelToTreeView = -1 : Exit Function
		' Activate runs under Resume Next so that a failure shows up in Err and returns -2.
		objWorkbook.Activate()
		If Err.Number Then ExcelToTreeView = -2 : Exit Function
		If intStartRow < 1 Or intStartCol < 1 Or intStartRow > MAX_ROWS Or intStartCol > MAX_COLS Then ExcelToTreeView = -3 : Exit Function

		On Error GoTo ErrHandler

		Select Case ExcelToTwoDArray(arr, intStartRow, intStartCol, intEndRow, intEndCol, blnStopAtEmptyRow, blnIgnoreEmptyRow, blnCellValue)
			Case 1
				'Start at the top
				'X axis
				For lRow = 0 To UBound(arr, 1)
					'Y axis
					For lCol = 0 To UBound(arr, 2)
						' A non-empty cell in column 0 starts a new root. A cell in column c
						' becomes a child of the latest node at column c-1, which objNode tracks
						' for each depth.
						If Len(arr(lRow, lCol)) Then
							strString = arr(lRow, lCol)

							If lCol > lMaxCol Then
								lMaxCol = lCol
								ReDim Preserve objNode(lMaxCol)
							End If

							If lCol = 0 Then
								' Resizing without Preserve clears the deeper entries, so a new
								' root never gets children from the previous root.
								ReDim objNode(lMaxCol)
								objNode(0) = tv.Nodes.Add(strString)
							Else
								objNode(lCol) = New System.Windows.Forms.TreeNode(strString)
								objNode(lCol - 1).Nodes.Add(objNode(lCol))
							End If

						End If
					Next lCol
				Next lRow
			Case Else
				ExcelToTreeView = -4
				Exit Function
		End Select

		If blnExpandAll Then tv.ExpandAll()

		' If no node was added, this raises an error and the function returns -5.
		tv.SelectedNode = tv.Nodes(0)
		tv.Select()

		ExcelToTreeView = 1

		Exit Function
ErrHandler:
		ExcelToTreeView = -5

	End Function

	Public Function TwoDArrayToWord(ByVal objArray As Object, Optional ByVal strDocument As String = "", Optional ByVal blnSave As Boolean = False, Optional ByVal blnClose As Boolean = False, Optional ByVal intTableType As TableType = TableType.xloTableFormatColorful1, Optional ByVal blnBold As Boolean = False, Optional ByVal strFont As String = "Times New Roman", Optional ByVal intSize As Integer = 12, Optional ByVal intSpaceAfter As Integer = 10, Optional ByVal intParagraphAlign As ParagraphAlignType = ParagraphAlignType.xloAlignParagraphLeft, Optional ByVal intColumnWidth As Integer = 0, Optional ByVal blnBorders As Boolean = False, Optional ByVal blnShading As Boolean = False, Optional ByVal blnFont As Boolean = False, Optional ByVal blnColor As Boolean = True, Optional ByVal blnHeadingRows As Boolean = False, Optional ByVal blnLastRow As Boolean = False, Optional ByVal blnFirstColumn As Boolean = False, Optional ByVal blnLastColumn As Boolean = False, Optional ByVal blnAutoFit As Boolean = False, Optional ByVal intPageOrientation As OrientationType = OrientationType.xloOrientationPortrait) As Short

		'Returns:
		' 1	Worked fine
		'-2	Object passed is not an array
		'-1	Word isn't available
		'-3	Problems creating file

		On Error Resume Next

		Dim strToAdd As String
		Dim s As System.Text.StringBuilder
		Dim strOrigFont As String
		Dim x, i, lVert, lHoriz, lXstart, lXend, lYstart, lYend, lParaAlign, lSizeOfRows, lSizeOfCells, lSoFarRows, lSoFarCells, jj, intOrigSize As Integer
		Dim blnOrigBold As Boolean

		Dim objWord As Object
		Dim objDocs As Object
		Dim objParagraph As Object
		Dim objRange As Object
		Dim objText As Object
		Dim objTable As Object
		Dim objColumns As Object
		Dim objRows As Object

		' Under Resume Next, a failed attach leaves objWord as Nothing, and a new Word instance is
		' created instead.
		objWord = GetObject(, "Word.Application")

		If objWord Is Nothing Then
			'A Word object is not open, so create one
			Err.Clear()
			objWord = CreateObject("Word.Application")
			If Err.Number Then TwoDArrayToWord = -1 : Exit Function
		End If

		On Error GoTo ErrHandler

		'UPGRADE_WARNING: IsArray has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"'
		If Not IsArray(objArray) Then TwoDArrayToWord = -2 : Exit Function

		s = New System.Text.StringBuilder

		objWord.Visible = True

		'UPGRADE_WARNING: LBound has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		lXstart = LBound(objArray, 2)
		'UPGRADE_WARNING: UBound has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		lXend = UBound(objArray, 2)

		'UPGRADE_WARNING: LBound has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
		For lVert = LBound(objArray, 1) To UBound(objArray, 1)
			' Cells are joined with tabs and each row ends with CrLf, so ConvertToTable with a tab
			' separator turns each array row into one table row.
			For lHoriz = lXstart To lXend
				s.Append(CStr(objArray(lVert, lHoriz)))
				s.Append(IIf(lHoriz = lXend, vbCrLf, vbTab))
			Next lHoriz
		Next lVert

		If Len(Trim(strDocument)) Then
			objDocs = objWord.Documents.Open(strDocument)
		Else
			objDocs = objWord.Documents.Add
		End If

		' Any value other than landscape falls back to portrait.
		If intPageOrientation = OrientationType.xloOrientationPortrait Then
			objDocs.PageSetup.Orientation = OrientationType.xloOrientationPortrait
		ElseIf intPageOrientation = OrientationType.xloOrientationLandscape Then
			objDocs.PageSetup.Orientation = OrientationType.xloOrientationLandscape
		Else
			objDocs.PageSetup.Orientation = OrientationType.xloOrientationPortrait
		End If

		objRange = objDocs.Bookmarks("\endofdoc").Range
		objParagraph = objDocs.Content.Paragraphs.Add
		' The new paragraph's formatting is saved here and restored after the conversion, so the
		' settings used for the table don't carry into later text.
		lParaAlign = objParagraph.Alignment
		blnOrigBold = objParagraph.Range.Font.Bold
		strOrigFont = objParagraph.Range.Font.Name
		intOrigSize = objParagraph.Range.Font.Size
		jj = objParagraph.Format.SpaceAfter

		objParagraph.Format.SpaceAfter = 0
		objParagraph.Alignment = intParagraphAlign

		objRange.Text = s.ToString()

		objRange.Font.Name = strFont
		objRange.Font.Size = intSize
		objRange.Font.Bold = blnBold

		objParagraph.Format.SpaceAfter = intSpaceAfter
		objRange.ConvertToTable(vbTab, , , intColumnWidth, intTableType, blnBorders, blnShading, blnFont, blnColor, blnHeadingRows, blnLastRow, blnFirstColumn, blnLastColumn, blnAutoFit)

		objParagraph.Range.Font.Bold = blnOrigBold
		objParagraph.Range.Font.Name = strOrigFont
		objParagraph.Range.Font.Size = intOrigSize
		objParagraph.Alignment = lParaAlign
		objParagraph.Format.SpaceAfter = jj

		If blnSave Then
			' Saves every open document without prompting, not only this one.
			objWord.Documents.Save(True)
		End If

		' Quits Word without saving changes; anything not saved above is lost.
		If blnClose Then objWord.Quit(False)

		s = Nothing

		objParagraph = Nothing
		objRange = Nothing
		objText = Nothing
		objTable = Nothing
		objColumns = Nothing
		objRows = Nothing
		objDocs = Nothing
		objWord = Nothing

		TwoDArrayToWord = 1

		Exit Function
' Any error after Word is reached returns -3, whatever its cause.
ErrHandler:

		s = Nothing

		objParagraph = Nothing
		objRange = Nothing
		objText = Nothing
		objTable = Nothing
		objColumns = Nothing
		objRows = Nothing
		objDocs = Nothing
		objWord = Nothing

		TwoDArrayToWord = -3

	End Function

End Class
