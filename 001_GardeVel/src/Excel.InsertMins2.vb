Option Compare Text
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public Class Excel
	
	''' <summary>
	''' Returns 1 on success, -1 if Excel is not running, -2 if the workbook cannot be activated, -3
	''' for a row or column out of range, and -4 for any error raised after validation.
	''' </summary>
	Public Function InsertMins2(ByVal intStartRow As Integer, ByVal intGroupCol As ColType, ByVal intMinCol As ColType, ByVal intOffset As Integer, Optional ByVal blnIncludeTotal As Boolean = False, Optional ByVal blnUseFormula As Boolean = False, Optional ByRef objCells As Object = Nothing) As Short
		
		On Error Resume Next
		
		Dim intRow As Integer
		Dim dblMinValue As Double
		Dim dblTotal As Double
		Dim blnReturnAddresses As Boolean
		Dim intCount As Integer
		Dim strGroup As String
		Dim strGroupRange As String
		Dim strMinRange As String
		Dim strTotalRange As String
		Dim strMinValue As String
		Dim intTempRow As Integer
		Dim varTemp As Object
		
		' Make sure Excel is running...
		If IsExcelUp() = False Then
			InsertMins2 = -1
			Exit Function
		End If
		
		' Get into Excel...
		' scope
		objWorkbook.Activate()
		If Err.Number Then InsertMins2 = -2 : Exit Function
		
		'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		' Check for invalid parameters
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		
		'Check for invalid StartRow:
		If intStartRow < 1 Or intStartRow > MAX_ROWS Then
			InsertMins2 = -3
			Exit Function
		End If
		
		'Check for invalid Group column input:
		If intGroupCol < 1 Or intGroupCol > MAX_COLS Then
			InsertMins2 = -3
			Exit Function
		End If
		
		'Check for invalid MinCol column input:
		If intMinCol < 1 Or intMinCol > MAX_COLS Then
			InsertMins2 = -3
			Exit Function
		End If
		
		
		' With offset 0 the result replaces a value inside its own group range, where a formula
		' would refer to itself, so the value is written instead.
		If intOffset = 0 Then blnUseFormula = False
		' Get into Excel...
		On Error GoTo BadObjectType
		' scope

		
		' Determine if Qty array is to be created
		If (VarType(objCells).ToString = "Object") Then
			blnReturnAddresses = True
		End If
		
		' Get initial min value and total value and current group name:
		dblMinValue = objWorksheet.Cells(intStartRow, intMinCol).Value
		If (blnIncludeTotal) Then dblTotal = dblMinValue
		strGroup = objWorksheet.Cells(intStartRow, intGroupCol).Text
		strGroupRange = GetRange(intStartRow, intMinCol, 0, 0)
		strTotalRange = GetRange(intStartRow, intMinCol, 0, 0)
		
		For intRow = intStartRow + 1 To MAX_ROWS
			' The first blank group cell ends the scan. intRow then stays on that blank row, which
			' is where the overall minimum is written.
			If objWorksheet.Cells(intRow, intGroupCol).Text = "" Then
				'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				' Reached the last of the rows with total at the top
				'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				' Put the minimum into its proper cell:
				If (blnUseFormula) Then
					strMinRange = GetRange(intRow - 1, intMinCol, 0, 0)
					' Only the formula branch sets this, and only at the closing blank row; the
					' total formula uses it as the end of its range.
					strMinValue = strMinRange
					objWorksheet.Cells(intRow - 1, intMinCol + intOffset).Value = "=MIN(" & strGroupRange & ":" & strMinRange & ")"
				Else
					objWorksheet.Cells(intRow - 1, intMinCol + intOffset).Value = dblMinValue
				End If

				' Add the min to the cell array
				If (blnReturnAddresses) Then
					' The array grows by one entry for each filled cell, so it always ends at
					' index intCount.
					ReDim Preserve objCells(intCount)
					objCells(intCount) = GetRange(intRow - 1, intMinCol + intOffset, 0, 0)
					intCount = intCount + 1
				End If
				Exit For
			End If

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			' Let's see if there's a group change:
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

			' If a group change is occurring, put the min value in
			If objWorksheet.Cells(intRow, intGroupCol).Text <> strGroup Then

				' Put the min in its cell and into the array
				strGroup = objWorksheet.Cells(intRow, intGroupCol).Text
				If (blnUseFormula) Then
					strMinRange = GetRange(intRow - 1, intMinCol, 0, 0)
					' For example, with a group in rows 2 to 4 and a new group at row 5, the MIN
					' over rows 2 to 4 goes beside row 4.
					objWorksheet.Cells(intRow - 1, intMinCol + intOffset).Value = "=MIN(" & strGroupRange & ":" & strMinRange & ")"
					' The next group's range starts at the row that changed group. Number mode
					' carries the running minimum instead.
					strGroupRange = GetRange(intRow, intMinCol, 0, 0)
				Else
					objWorksheet.Cells(intRow - 1, intMinCol + intOffset).Value = dblMinValue
				End If

				If (blnReturnAddresses) Then
					ReDim Preserve objCells(intCount)
					objCells(intCount) = GetRange(intRow - 1, intMinCol + intOffset, 0, 0)
					intCount = intCount + 1
				End If

				'Get the minimum value with the associated group name and reinsert
				dblMinValue = objWorksheet.Cells(intRow, intMinCol).Value
			End If

			' Determine if there's a new min value
			If objWorksheet.Cells(intRow, intMinCol).Value < dblMinValue Then
				dblMinValue = objWorksheet.Cells(intRow, intMinCol).Value
			End If

			' Determine if there's a new overall min value
			If blnIncludeTotal Then
				If objWorksheet.Cells(intRow, intMinCol).Value < dblTotal Then
					dblTotal = objWorksheet.Cells(intRow, intMinCol).Value
				End If
			End If
		Next 
		
		
		'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		' Find out if there's a total row at the top
		'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		If blnIncludeTotal Then
			' If total is on top, then we just have to update the total:
			If blnUseFormula Then
				objWorksheet.Cells(intRow, intMinCol + intOffset).Value = "=MIN(" & strTotalRange & ":" & strMinValue & ")"
			Else
				objWorksheet.Cells(intRow, intMinCol + intOffset).Value = dblTotal
			End If

			' Add the total to the cell array
			If (blnReturnAddresses) Then
				ReDim Preserve objCells(intCount)
				objCells(intCount) = GetRange(intRow, intMinCol + intOffset, 0, 0)
			End If
		End If

		InsertMins2 = 1
		Exit Function

BadObjectType: 
		InsertMins2 = -4 'Invalid data types for cells array (should be variant)
		Exit Function
	End Function
End Class
