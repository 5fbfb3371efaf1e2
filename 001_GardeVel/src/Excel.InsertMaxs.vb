Option Compare Text

Partial Public Class Excel

	Public Function InsertHyperlink(ByVal strRange As String, ByVal strAddress As String, Optional ByVal strScreenTip As String = "", Optional ByVal strDisplayText As String = "") As Short
		'UPGRADE_NOTE: Object objRange may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		On Error Resume Next
		If Not IsExcelUp Then
			InsertHyperlink = -1
			Exit Function
		End If

		objWorkbook.Activate()
		If Err.Number Then
			InsertHyperlink = -2
			Exit Function
		End If


		' From here on, any Excel error returns -3.
		On Error GoTo err_Renamed
		objRange = objWorksheet.Range(strRange)
		Call objWorksheet.Hyperlinks.Add(objRange, strAddress, , strScreenTip, strDisplayText)

		objRange = Nothing
		InsertHyperlink = 1
		Exit Function
err_Renamed:
		objRange = Nothing
		InsertHyperlink = -3
	End Function

 	Public Function InsertLinkedPicture(ByVal strFile As String, ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngWidth As Single, ByVal sngHeight As Single) As Short
		On Error Resume Next
		If Not IsExcelUp Then
			InsertLinkedPicture = -1
			Exit Function
		End If

		objWorkbook.Activate()
		If Err.Number Then
			InsertLinkedPicture = -2
			Exit Function
		End If

		On Error GoTo err_Renamed

		' Per Shapes.AddPicture, -1 links to the file and also saves a copy with the workbook.
		Call objWorksheet.Shapes.AddPicture(strFile, -1, -1, sngLeft, sngTop, sngWidth, sngHeight)

		InsertLinkedPicture = 1
		Exit Function

err_Renamed:
		InsertLinkedPicture = -3
	End Function
	Public Function InsertMaxs(ByVal intStartRow As Integer, ByVal intCol As ColType, ByVal intEndRow As Integer, Optional ByVal blnSpaced As Boolean = False, Optional ByVal blnStopAtEmptyCell As Boolean = False, Optional ByVal blnIncludeTotal As Boolean = False, Optional ByVal strInsertOnLeft As String = "", Optional ByVal strTotalInsertOnLeft As String = "", Optional ByVal intOffset As Integer = 0, Optional ByVal blnUseFormula As Boolean = False, Optional ByRef objCells As Object = Nothing, Optional ByVal blnUseGroupname As Boolean = False) As Short 
		Dim strCellText As String
		Dim strEndCellText As String
		Dim dblSavedValue As Double ' saved value for line toally etc
		Dim dblTotal As Double
		Dim strSavedGroupName As String

		Dim blnRtn As Boolean
		Dim intAddedRows As Integer ' keep track of how many rows added to array
		Dim intFoundMarkers As Integer = 1 ' keep track of grouping rows
		Dim intRow As Integer ' keep track of current row

		On Error Resume Next
		If Not IsExcelUp Then
			InsertMaxs = -1
			Exit Function
		End If

		objWorkbook.Activate()
		If Err.Number Then
			InsertMaxS = -2
			Exit Function
		End If

		' validate start and end parms
		If intStartRow < 1 Or intStartRow > MAX_ROWS Then ' range takes care of col checking
			InsertMaxS = -3
			Exit Function
		End If

		If intEndRow < 1 Or intEndRow > MAX_ROWS Then
			InsertMaxS = -3
			Exit Function
		End If

		' 65536 rows and 256 columns are the limits of the older Excel sheet format.
		If intCol < 1 Or intCol > MAX_COLS Then ' allow for 256 cols
			InsertMaxs = -3
			Exit Function
		End If

		On Error GoTo err_Renamed

		If VarType(objCells).ToString() = "Object" Then blnRtn = True ' check parm here to avoid later calls

		dblSavedValue = objWorksheet.Cells(intStartRow, intCol).Value ' Initialise
		If blnIncludeTotal Then
			' dblTotal is never reset per block, so it ends as the highest value over all blocks.
			dblTotal = dblSavedValue ' just in case
		End If
		'on totals row range points to whole range
		strCellText = GetRange(intStartRow, intCol, 0, 0)
		' get the init marker string from col-1
		strSavedGroupName = objWorksheet.Cells(intStartRow, intCol - 1).Text

		For intRow = intStartRow + 1 To intEndRow
			' blank break line found - add to the array
			If objWorksheet.Cells(intRow, intCol).Text = "" Then
				' on final totals line strEndCellText needed to point to previous cell
				strEndCellText = GetRange(intRow - 1, intCol, 0, 0)
				' Changing the loop variable skips rows: with spacing the result goes one row
				' below the blank row, and another row is skipped afterwards.
				If blnSpaced Then intRow = intRow + 1
				' insert formula or data
				If blnUseFormula Then
					' Example: block in rows 2 to 4 and blank row 5 gives MAX over the cells of
					' rows 2 to 4, written in row 5, or row 6 when spaced.
					objWorksheet.Cells(intRow, intCol + intOffset).Value = "=MAX(" & strCellText & ":" & strEndCellText & ")"
				Else
					objWorksheet.Cells(intRow, intCol + intOffset).Value = dblSavedValue
				End If
				If blnRtn Then ' is array
					' Grows by one entry per written result; objCells is ByRef, so the caller gets
					' the array.
					ReDim Preserve objCells(intAddedRows)
					objCells(intAddedRows) = GetRange(intRow, intCol + intOffset, 0, 0)
					intAddedRows = intAddedRows + 1
				End If
				If blnUseGroupname Then
					objWorksheet.Cells(intRow, intCol - 1 + intOffset).Value = strSavedGroupName
				ElseIf Len(strInsertOnLeft) Then
					objWorksheet.Cells(intRow, intCol - 1 + intOffset).Value = strInsertOnLeft
				End If
				If blnSpaced Then intRow = intRow + 1

				If blnStopAtEmptyCell Then
					' Ends when the row after the written result is also empty.
					If objWorksheet.Cells(intRow + 1, intCol).Text = "" Then
						If Not blnSpaced Then intRow = intRow + 1
						Exit For
					End If
				End If
				intFoundMarkers = 0
				' The next block starts on the row after the written result, and its first value
				' seeds the running maximum.
				dblSavedValue = objWorksheet.Cells(intRow + 1, intCol).Value
				'on totals row range points to whole range
				strCellText = GetRange(intRow + 1, intCol, 0, 0)
			Else
				' intFoundMarkers counts rows read in this block, so intRow - intFoundMarkers
				' stays on the row where counting started and the group name comes from column
				' intCol - 1 there.
				strSavedGroupName = objWorksheet.Cells(intRow - intFoundMarkers, intCol - 1).Text
				intFoundMarkers = intFoundMarkers + 1
				If objWorksheet.Cells(intRow, intCol).Value > dblSavedValue Then
					dblSavedValue = objWorksheet.Cells(intRow, intCol).Value
				End If
				If blnIncludeTotal Then
					If objWorksheet.Cells(intRow, intCol).Value > dblTotal Then
						dblTotal = objWorksheet.Cells(intRow, intCol).Value
					End If
				End If
			End If
		Next intRow
		' write the totals line
		If blnIncludeTotal Then
			' intRow is intEndRow + 1 after a full loop, or the row where Exit For left it.
			objWorksheet.Cells(intRow, intCol + intOffset).Value = dblTotal
			If blnRtn Then
				ReDim Preserve objCells(intAddedRows)
				objCells(intAddedRows) = GetRange(intRow, intCol + intOffset, 0, 0)
			End If
			If Len(strTotalInsertOnLeft) Then
				objWorksheet.Cells(intRow, intCol - 1 + intOffset).Value = strTotalInsertOnLeft
			End If
		End If

		InsertMaxs = 1
		Exit Function
err_Renamed:
		InsertMaxs = -4
	End Function
End Class
