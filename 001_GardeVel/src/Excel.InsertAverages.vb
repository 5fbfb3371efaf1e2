Option Compare Text
Option Strict Off
Option Explicit On
Imports ADODB
Partial Public Class Excel

	''' <summary>
	''' Returns 1 on success; -1 when Excel is not running, -2 when activation fails, -3 for
	''' out-of-range rows or columns, -4 for any later error.
	''' </summary>
	Function InsertAverages(ByVal intStartRow As Integer, ByVal intCol As ColType, ByVal intEndRow As Integer, Optional ByVal blnSpaced As Boolean = False, Optional ByVal blnStopAtEmptyCell As Boolean = False, Optional ByVal blnIncludeTotal As Boolean = False, Optional ByVal strInsertOnLeft As String = "", Optional ByVal strTotalInsertOnLeft As String = "", Optional ByVal intOffset As Integer = 0, Optional ByVal blnUseFormula As Boolean = False, Optional ByRef objCells As Object = Nothing, Optional ByVal blnUseGroupname As Boolean = False) As Short
		'UPGRADE_NOTE: Object objCells may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		Dim blnArrayPassed As Boolean
		Dim lngCounter As Integer
		Dim lngTotalCount As Long
		Dim strInsertOnSide, strPrevious As String
		Dim dblCurTotal, dblTotalTotal As Double
		Dim lngRow, lngTotal As Integer
		Dim strPrevGroup As String
		
		On Error Resume Next
		
		If Not IsExcelUp Then
			InsertAverages = -1
			Exit Function
		End If
		
		'UPGRADE_WARNING: Couldn't resolve default property of object objWorkbook.Activate. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		objWorkbook.Activate()
		If Err.Number Then
			InsertAverages = -2
			Exit Function
		End If
		
		' These limits match the 65536-row by 256-column grid of the older worksheet format.
		If intStartRow < 1 Or intStartRow > MAX_ROWS Then
			InsertAverages = -3
			Exit Function
		End If
		If intEndRow < 1 Or intEndRow > MAX_ROWS Then
			InsertAverages = -3
			Exit Function
		End If
		If intCol < 1 Or intCol > MAX_COLS Then
			InsertAverages = -3
			Exit Function
		End If
		
		' From here any error returns -4. Before this line, errors were suppressed and only the
		' Activate result was checked.
		On Error GoTo ErrorHandler
		
		' Addresses are collected only when VarType reports objCells as Object.
		If VarType(objCells).ToString() = "Object" Then blnArrayPassed = True
		
		' This starts at 1 because the start row is already in dblCurTotal before the loop begins.
		lngCounter = 1
		If blnIncludeTotal Then
			lngTotalCount = 1
			'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			dblTotalTotal = objWorksheet.Cells(intStartRow, intCol).Value
		End If
		
		'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		dblCurTotal = objWorksheet.Cells(intStartRow, intCol).Value
		
		strPrevious = GetRange(intStartRow, intCol, 0, 0)
		
		'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		strPrevGroup = objWorksheet.Cells(intStartRow, intCol - 1).Text
		
		' lngRow is also moved inside the loop. With blnSpaced, the average goes one row below the
		' blank and the next block starts two rows further on. Example: data in rows 5-7 and a
		' blank row 8 put the average in row 9 and resume at row 11. Without blnSpaced, the
		' average fills row 8 and the next block starts at row 9.
		For lngRow = intStartRow + 1 To intEndRow
			'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			If objWorksheet.Cells(lngRow, intCol).Text = "" Then
				' strPrevious to strInsertOnSide spans the block's first and last data rows, which
				' is the range given to the formula.
				strInsertOnSide = GetRange(lngRow - 1, intCol, 0, 0)
				If blnSpaced Then lngRow = lngRow + 1
				If blnUseFormula Then
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					objWorksheet.Cells(lngRow, intCol + intOffset).Value = "=AVERAGE(" & strPrevious & ":" & strInsertOnSide & ")"
				Else
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					objWorksheet.Cells(lngRow, intCol + intOffset).Value = dblCurTotal / lngCounter
				End If
				If blnArrayPassed Then
					'UPGRADE_WARNING: Couldn't resolve default property of object objCells. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					ReDim Preserve objCells(lngTotal)
					'UPGRADE_WARNING: Couldn't resolve default property of object objCells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					objCells(lngTotal) = GetRange(lngRow, intCol + intOffset, 0, 0)
					lngTotal = lngTotal + 1
				End If
				' The group name takes precedence over strInsertOnLeft. Either label goes one
				' column left of the average cell.
				If blnUseGroupname Then
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					objWorksheet.Cells(lngRow, intCol - 1 + intOffset).Value = strPrevGroup
				ElseIf Len(strInsertOnLeft) Then 
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					objWorksheet.Cells(lngRow, intCol - 1 + intOffset).Value = strInsertOnLeft
				End If
				If blnSpaced Then lngRow = lngRow + 1
				If blnStopAtEmptyCell Then
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Text. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					If objWorksheet.Cells(lngRow + 1, intCol).Text = "" Then lngRow = lngRow + IIf(blnSpaced, 0, 1) : Exit For
				End If
				' This is reset to 0, not 1, because the Else branch counts the first row of the
				' next block when the loop reaches it.
				lngCounter = 0
				dblCurTotal = 0
				strPrevious = GetRange(lngRow + 1, intCol, 0, 0)
			Else
				'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				strPrevGroup = objWorksheet.Cells(lngRow - lngCounter, intCol - 1).Text
				lngCounter = lngCounter + 1
				'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				dblCurTotal = dblCurTotal + objWorksheet.Cells(lngRow, intCol).Value
				If blnIncludeTotal Then
					lngTotalCount = lngTotalCount + 1
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					dblTotalTotal = dblTotalTotal + objWorksheet.Cells(lngRow, intCol).Value
				End If
			End If
		Next 
		' After a normal finish lngRow is intEndRow + 1; after Exit For it is the row where the
		' scan stopped. The overall figure is the mean of all values, not of the block averages,
		' and is never a formula. Example: blocks {2,4} and {9} give 15/3 = 5, not (3+9)/2 = 6.
		If blnIncludeTotal Then
			'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			objWorksheet.Cells(lngRow, intCol + intOffset).Value = dblTotalTotal / lngTotalCount
			If blnArrayPassed Then
				'UPGRADE_WARNING: Couldn't resolve default property of object objCells. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				ReDim Preserve objCells(lngTotal)
				'UPGRADE_WARNING: Couldn't resolve default property of object objCells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				objCells(lngTotal) = GetRange(lngRow, intCol + intOffset, 0, 0)
			End If
			If Len(strTotalInsertOnLeft) Then
				'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				objWorksheet.Cells(lngRow, intCol - 1 + intOffset).Value = strTotalInsertOnLeft
			End If
		End If
		InsertAverages = 1
		Exit Function
		
ErrorHandler: 
		InsertAverages = -4
		Exit Function
		
	End Function
End Class
