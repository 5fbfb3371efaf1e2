' Sets page-setup and cell formatting on the worksheet held by the class's shared objExcel,
' objWorkbook and objWorksheet fields, and converts between late-bound dictionaries and arrays.
' Each setter follows the same order: check IsExcelUp, activate objWorkbook, validate the
' argument, then write one property. The setters return 1 on success, -1 when Excel is not up, -2
' when activation fails, and -3 or -4 for a bad argument or a failed write. Option Compare Text
' makes string comparisons here case-insensitive, including the VarType name check in
' DictionaryToArray.
Option Compare Text

Imports System.Data.OleDb
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.InteropServices
Imports ADODB

#Const bDebug = False

Partial Public Class Excel

	''' <summary>
	''' Only HeaderType values 0 to 2 reach the Select, and each case writes one header section
	''' without touching the other two.
	''' </summary>
	Public Function SetHeader(ByVal strHeader As String, ByVal intHeader As HeaderType) As Int16

		' Errors do not throw; each stage reads Err.Number right after it runs, so the failing
		' stage chooses the return code.
		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		' Activation comes before any property write, so a failure here returns -2 with the sheet
		' unchanged.
		objWorkbook.Activate()
		If Err.Number Then Return -2
		If intHeader < 0 Or intHeader > 2 Then Return -3

		Select Case intHeader
			Case HeaderType.xloHeaderLeft
				objWorksheet.PageSetup.LeftHeader = strHeader
			Case HeaderType.xloHeaderCenter
				objWorksheet.PageSetup.CenterHeader = strHeader
			Case HeaderType.xloHeaderRight
				objWorksheet.PageSetup.RightHeader = strHeader
		End Select
		' A nonzero Err.Number here must come from the header write, because the earlier check
		' already returned on activation errors.
		If Err.Number Then Return -4

		Return 1 'True

	End Function

	Public Function SetHeadings(ByVal blnHeadings As Boolean) As Int16

		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2

		objWorksheet.PageSetup.PrintHeadings = blnHeadings
		If Err.Number Then Return -4

		Return 1 'True

	End Function

	''' <summary>
	''' Inches are converted with InchesToPoints before being stored; for example, 0.5 inches
	''' becomes 36 points.
	''' </summary>
	Public Function SetMargin(ByVal intMargin As MarginType, ByVal dblInches As Double) As Int16

		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2
		If intMargin < 0 Or intMargin > 5 Then Return -3

		Select Case intMargin
			Case MarginType.xloMarginBottom
				objWorksheet.PageSetup.BottomMargin = objExcel.InchesToPoints(dblInches)
			Case MarginType.xloMarginFooter
				objWorksheet.PageSetup.FooterMargin = objExcel.InchesToPoints(dblInches)
			Case MarginType.xloMarginHeader
				objWorksheet.PageSetup.HeaderMargin = objExcel.InchesToPoints(dblInches)
			Case MarginType.xloMarginLeft
				objWorksheet.PageSetup.LeftMargin = objExcel.InchesToPoints(dblInches)
			Case MarginType.xloMarginRight
				objWorksheet.PageSetup.RightMargin = objExcel.InchesToPoints(dblInches)
			Case MarginType.xloMarginTop
				objWorksheet.PageSetup.TopMargin = objExcel.InchesToPoints(dblInches)
		End Select
		If Err.Number Then Return -4

		Return 1 'True

	End Function

	Public Function SetOrientation(ByVal intOrientation As OrientationType) As Int16

		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2
		' The enum's 0 and 1 are not written directly but translated to the values 1 and 2 that
		' are stored in Orientation.
		If intOrientation < 0 Or intOrientation > 1 Then Return -3

		Select Case intOrientation
			Case OrientationType.xloOrientationPortrait
				objWorksheet.PageSetup.Orientation = 1
			Case OrientationType.xloOrientationLandscape
				objWorksheet.PageSetup.Orientation = 2
		End Select
		If Err.Number Then Return -4

		Return 1 'True

	End Function

	Public Function SetPattern(ByVal strRange As String, ByVal intPattern As PatternType) As Int16

		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2

		' The pattern value is passed through unchanged, and with no separate argument check, an
		' invalid range or pattern returns -3.
		objWorksheet.Range(strRange).Interior.Pattern = intPattern
		If Err.Number Then Return -3

		Return 1 'True

	End Function

	Public Function SetPrintArea(ByVal strRange As String) As Int16

		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2

		objWorksheet.PageSetup.PrintArea = strRange
		If Err.Number Then Return -3

		Return 1 'True

	End Function

	Public Function SetRowHeight(ByVal intRow As Integer, ByVal intHeight As Integer) As Int16

		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2
		' Rows 0 to MAX_ROWS pass; for example, MAX_ROWS + 1 returns -3 before the sheet is
		' touched.
		If intRow < 0 Or intRow > MAX_ROWS Then Return -3

		objWorksheet.Rows(intRow).RowHeight = intHeight
		If Err.Number Then Return -4

		Return 1 'True

	End Function

	Public Function SetRowPageBreak(ByVal intRow As Integer, ByVal intPageBreak As PageBreakType) As Int16

		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2
		If intRow < 0 Or intRow > MAX_ROWS Then Return -3

		objWorksheet.Rows(intRow).PageBreak = intPageBreak
		If Err.Number Then Return -4

		Return 1 'True

	End Function

	Public Function SetTextHorizontal(ByVal strRange As String, ByVal intTextHorizontal As HorizontalTextType) As Int16

		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2

		' The alignment value goes to Excel unchanged, and a bad range string or value surfaces as
		' -3.
		objWorksheet.Range(strRange).HorizontalAlignment = intTextHorizontal
		If Err.Number Then Return -3

		Return 1 'True

	End Function

	Public Function SetTextVertical(ByVal strRange As String, ByVal intTextVertical As VerticalTextType) As Int16

		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2

		objWorksheet.Range(strRange).VerticalAlignment = intTextVertical
		If Err.Number Then Return -3

		Return 1 'True

	End Function

	Public Function SetTitle(ByVal intTitle As TitleType, ByVal strTitleRange As String) As Int16

		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2
		If intTitle < 0 Or intTitle > 1 Then Return -3

		Select Case intTitle
			Case TitleType.xloTitleColumn
				' The title range string is stored as given, so Excel validates it and any
				' rejection returns -4.
				objWorksheet.PageSetup.PrintTitleColumns = strTitleRange
			Case TitleType.xloTitleRow
				objWorksheet.PageSetup.PrintTitleRows = strTitleRange
		End Select
		If Err.Number Then Return -4

		Return 1 'True

	End Function

	Public Function SetZoom(ByVal intZoomPercent As Integer) As Int16

		' Errors are resumed so that a failed Activate or Zoom is read from Err.Number and
		' returned as -2 or -4.
		On Error Resume Next

		If Not IsExcelUp() Then
			Return -1
		End If

		objWorkbook.Activate()
		If Err.Number Then Return -2
		If intZoomPercent < 10 Or intZoomPercent > 400 Then Return -3

		objWorksheet.PageSetup.Zoom = intZoomPercent
		If Err.Number Then Return -4

		Return 1 'True

	End Function

	''' <summary>
	''' Fills objArray with the dictionary's values, or with key and value pairs when blnIncludeKeys
	''' is set, and returns 1, -1 or -2.
	''' </summary>
	Public Function DictionaryToArray(ByVal dt As Object, ByRef objArray As Object, Optional ByVal blnIncludeKeys As Boolean = False) As Int16

		On Error GoTo DictionaryToArray_Err

		' Only a variable that VarType reports as Object, such as one holding Nothing, is
		' accepted; a String, for example, returns -1.
		If VarType(objArray).ToString <> "Object" Then
			Return -1
		End If

		Dim i As Integer
		Dim objValue As Object, objKey As Object

		' With keys, a dictionary of 3 entries gives objArray(2, 1): rows 0 to 2, keys in column 0
		' and values in column 1.
		If blnIncludeKeys Then

			'Redim the array
			ReDim objArray(dt.Count - 1, 1)

			i = 0

			' Keys and values are filled by two separate enumerations, so each row pairs correctly
			' only because Keys and Values enumerate in the same order.
			For Each objKey In dt.Keys

				objArray(i, 0) = objKey

				i += 1

			Next

		Else

			'Redim the array
			ReDim objArray(dt.Count - 1)

		End If

		'Add the values to the array
		i = 0

		For Each objValue In dt.Values

			If blnIncludeKeys Then
				objArray(i, 1) = objValue
			Else
				objArray(i) = objValue
			End If

			i += 1

		Next

		Return 1 'True

' Any error, such as dt lacking Count, returns -2, and objArray may then be left partly filled.
DictionaryToArray_Err:

		Return -2 'Something bad happened

	End Function

	''' <summary>
	''' Adds one entry per row of the first dimension, with the key taken from the first column and
	''' the value from the next.
	''' </summary>
	Public Function TwoDArrayToDictionary(ByVal objArray As Object, ByVal dt As Object) As Int16

		Dim i As Integer

		On Error GoTo TwoDArrayToDictionary_Err

		If Not IsArray(objArray) Then
			Return -1
		End If

		For i = LBound(objArray, 1) To UBound(objArray, 1)
			' Both column indexes come from the first dimension's lower bound; with zero-based
			' arrays, row i adds objArray(i, 0) as the key and CStr(objArray(i, 1)) as the value.
			dt.Add(objArray(i, LBound(objArray)), CStr(objArray(i, LBound(objArray) + 1)))
		Next

		Return 1 'True

' If Add raises, for example on a duplicate key, control jumps here, and rows added before that
' point stay in dt.
TwoDArrayToDictionary_Err:

		Return -2 'Something bad happened

	End Function

End Class
