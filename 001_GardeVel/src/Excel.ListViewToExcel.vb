' Copies a list view's rows into the Excel sheet, locks a range, and moves a range by copying,
' pasting and then clearing the source. All three methods share the class's objWorkbook and
' objWorksheet, and every one first checks IsExcelUp and activates the workbook before touching
' cells. They return 1 on success, -1 when Excel is not up, -2 when activation fails, and -3 or -4
' for later failures.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Excel
	
    Function ListViewToExcel(ByVal lv As Object, ByVal intRow As Integer, ByVal intCol As GardeVel.Excel.ColType, Optional ByVal intDisplay As GardeVel.Excel.DisplayType = GardeVel.Excel.DisplayType.xloNormal, Optional ByVal blnSelectedOnly As Boolean = False, Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        Dim vnt As Object
        Dim intLoop1 As Integer
        Dim intLoop2 As Integer
        Dim intLoop3 As Integer
        Dim intListViewRows As Integer

        ' Resume Next lets each failing step be caught by the Err.Number checks that follow,
        ' rather than raising an error.
        On Error Resume Next
        If Not IsExcelUp() Then
            ListViewToExcel = -1
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number Then
            ListViewToExcel = -2
            Exit Function
        End If
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            ListViewToExcel = -3
            Exit Function
        End If
        ' Any display value outside 0 to 1 falls back to normal display instead of failing.
        If intDisplay < 0 Or intDisplay > 1 Then intDisplay = GardeVel.Excel.DisplayType.xloNormal

		' From here any error jumps to ListToExcelErr and returns -4.
		On Error GoTo ListToExcelErr

        If blnSelectedOnly Then
			intListViewRows = lv.SelectedItems.Count
		Else
			intListViewRows = lv.Items.Count
		End If

		Dim intListViewCols As Integer
		Dim intListViewRow As Integer

		'add an element to the array for the column headings
		If blnIncludeHeadings Then
			intListViewRow = 1
			intListViewCols = lv.Columns.Count - 1
			ReDim vnt(intListViewRows, intListViewCols)

			For intLoop3 = 0 To lv.Columns.Count - 1
				vnt(0, intLoop3) = lv.Columns.Item(intLoop3).Text
			Next 
		Else
			intListViewRow = 0
			intListViewCols = lv.Columns.Count - 1
			ReDim vnt(intListViewRows - 1, intListViewCols)
		End If

		Dim intListViewCol As Integer

		If blnSelectedOnly Then
			For intLoop1 = 0 To lv.SelectedItems.Count - 1
				intListViewCol = 0
				' Column 0 takes the item's own text, so the subitem loop starts at index 1 to
				' fill the remaining columns.
				vnt(intListViewRow, intListViewCol) = lv.SelectedItems(intLoop1).Text
				intListViewCol += 1

				For intLoop2 = 1 To lv.Columns.Count - 1
					vnt(intListViewRow, intListViewCol) = lv.SelectedItems(intLoop1).SubItems.Item(intLoop2).Text
					intListViewCol += 1
				Next 
				intListViewRow += 1
			Next 
		Else
			For intLoop1 = 0 To lv.Items.Count - 1
				intListViewCol = 0
				vnt(intListViewRow, intListViewCol) = lv.Items(intLoop1).Text
				intListViewCol += 1

				For intLoop2 = 1 To lv.Columns.Count - 1
					vnt(intListViewRow, intListViewCol) = lv.Items(intLoop1).SubItems.Item(intLoop2).Text
					intListViewCol += 1
				Next 
				intListViewRow += 1
			Next 
		End If
        ' The parentheses pass vnt as an expression, so TwoDArrayToExcel cannot reassign the local
        ' variable. Its result of 1 means success, and anything else maps to -4.
        intLoop1 = TwoDArrayToExcel((vnt), intRow, intCol, intDisplay, False)
        If intLoop1 = 1 Then
            ListViewToExcel = 1
        Else
            ListViewToExcel = -4
        End If
		Exit Function

ListToExcelErr: 
		ListViewToExcel = -4
	End Function
	
    Function LockRange(ByVal strRange As String) As Short
        'Lock a range in a worksheet
        On Error Resume Next

        If Not IsExcelUp() Then
            LockRange = -1
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number Then
            LockRange = -2
            Exit Function
        End If
        ' A Locked flag on cells affects editing only once the sheet itself is protected.
        objWorksheet.Range(strRange).Locked = True
        If Err.Number Then
            LockRange = -3
            Exit Function
        End If
        LockRange = 1
    End Function
	
    Function MoveRange(ByVal strSourceRange As String, ByVal strTargetRange As String, Optional ByVal intPasteType As GardeVel.Excel.PasteType = GardeVel.Excel.PasteType.xloPasteAll, Optional ByVal intPasteSpecialOperation As GardeVel.Excel.PasteSpecialOperation = GardeVel.Excel.PasteSpecialOperation.xloPasteSpecialOperationNone, Optional ByVal blnSkipBlanks As Boolean = False, Optional ByVal blnTranspose As Boolean = False, Optional ByVal objPasteToWorksheet As Object = Nothing) As Short
        On Error Resume Next
        If Not IsExcelUp() Then
            MoveRange = -1
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number Then
            MoveRange = -2
            Exit Function
        End If

        objWorksheet.Range(strSourceRange).Copy()
        If objPasteToWorksheet = Nothing Then
            objWorksheet.range(strTargetRange).PasteSpecial(intPasteType, intPasteSpecialOperation, blnSkipBlanks, blnTranspose)
        Else
            objWorkbook.Sheets(objPasteToWorksheet).range(strTargetRange).PasteSpecial(intPasteType, intPasteSpecialOperation, blnSkipBlanks, blnTranspose)
        End If
        ' Clearing the source after pasting turns the copy into a move. On the same sheet the source
        ' cells the paste has just filled keep the moved data.
        Dim objSource As Object = objWorksheet.Range(strSourceRange)
        ' This sizes the pasted block from its top-left target cell. With transpose, a 2-row by
        ' 3-column source occupies 3 rows by 2 columns.
        Dim objPasted As Object = objWorksheet.Range(strTargetRange).Cells(1, 1).Resize(IIf(blnTranspose, objSource.Columns.Count, objSource.Rows.Count), IIf(blnTranspose, objSource.Rows.Count, objSource.Columns.Count))
        Dim objCell As Object
        For Each objCell In objSource
            If objPasteToWorksheet = Nothing AndAlso Not objExcel.Intersect(objCell, objPasted) Is Nothing Then Continue For
            objCell.ClearContents()
        Next
        ' One check covers the copy, the paste and every ClearContents, because Resume Next lets
        ' any of them fail silently. Cells cleared before a later failure stay cleared.
        If Err.Number Then
            MoveRange = -3
            Exit Function
        End If
        MoveRange = 1
    End Function
End Class
