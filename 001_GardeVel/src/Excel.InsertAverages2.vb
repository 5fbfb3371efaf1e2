Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ADODB
Imports VB = Microsoft.VisualBasic

Partial Public Class Excel

    ''' <summary>
    ''' Returns 1 on success, -1 if Excel is not up, -2 if activation fails, -3 for a row or column
    ''' out of range and -4 for an error while filling. Group values are compared as text with case
    ''' ignored, since the file uses Option Compare Text.
    ''' </summary>
    Public Function InsertAverages2(ByVal intStartRow As Integer, ByVal intGroupCol As GardeVel.Excel.ColType, ByVal intAvgCol As GardeVel.Excel.ColType, ByVal intOffset As Integer, Optional ByVal blnIncludeTotal As Boolean = False, Optional ByVal blnUseFormula As Boolean = False, Optional ByRef objCells As Object = Nothing) As Short
        ' Errors are held in Err rather than raised, so an activation failure can be checked below
        ' and returned as -2.
        On Error Resume Next

        Dim strText As String   'To hold the text of the cell
        Dim i As Integer        'To count the rows
        Dim intCount As Integer 'To hold the count of rows counted
        Dim blnIsRST As Boolean 'To hold whether this is an array
        Dim intTotalCount As Integer
        Dim sngAverage As Double
        Dim sngTotal As Double
        Dim strAvgStartRange As String
        Dim strAvgEndRange As String
        Dim strAvgTotRange As String
        Dim strAvgTotEndRange As String
        Dim intIndex As Integer

        'Check if Excel is up
        If IsExcelUp() <> True Then
            'Excel isn't up
            InsertAverages2 = -1
            Exit Function
        End If

        'Activate the workbook
        objWorkbook.Activate()

        'Check for error
        If Err.Number <> 0 Then
            'Error occurred
            InsertAverages2 = -2
            Exit Function
        End If

        'Check the bounds of the variables
        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            'One of the variables is out of bounds
            InsertAverages2 = -3
            Exit Function
        ElseIf intGroupCol < 1 Or intGroupCol > MAX_COLS Then
            'One of the variables is out of bounds
            InsertAverages2 = -3
            Exit Function
        ElseIf intAvgCol < 1 Or intAvgCol > MAX_COLS Then
            'One of the variables is out of bounds
            InsertAverages2 = -3
            Exit Function
        End If

        ' With offset 0 the result replaces a value inside its own group range, where a formula
        ' would refer to itself, so the value is written instead.
        If intOffset = 0 Then blnUseFormula = False
        ' From here any error jumps to ERRLINE and returns -4. Cells already written stay as they
        ' are.
        On Error GoTo ERRLINE

        'If we got this far, everything is OK
        'Find out if the variable objCells is an array of cells
        If VarType(objCells).ToString = "Object" Then
            'Yes, it is an array
            blnIsRST = True
        Else
            'No, it's not an array
        End If

        'Get the value of intAvgCol and intGroupCol
        intCount = 1 'Set the count of rows counted to one because we have the first row
        ' The total count starts at 1 because the first row is read here and the loop begins one
        ' row below it.
        If blnIncludeTotal Then
            'We want to include the total
            intTotalCount = 1
            sngTotal = objWorksheet.Cells(intStartRow, intAvgCol).Value
        End If
        ' sngAverage holds a running sum, not an average, and is divided by intCount only when
        ' written. Values 2, 4 and 6 give 12 / 3 = 4.
        sngAverage = objWorksheet.Cells(intStartRow, intAvgCol).Value
        strText = objWorksheet.Cells(intStartRow, intGroupCol).Text

        'Get the range of where the samples begin
        strAvgStartRange = GetRange(intStartRow, intAvgCol, 0, 0)
        strAvgTotRange = GetRange(intStartRow, intAvgCol, 0, 0)

        'Loop through the sheet until we get to an empty cell
        For i = intStartRow + 1 To MAX_ROWS
            'Check if the current cell is blank
            If objWorksheet.Cells(i, intGroupCol).Text = "" Then
                'The current cell is blank
                'Set the text of the cell to the average of values
                If blnUseFormula Then
                    'We want to use formulas
                    'Get the range of where the samples end
                    strAvgEndRange = GetRange(i - 1, intAvgCol, 0, 0)
                    ' The overall formula runs from the first start row to the last filled row,
                    ' across every group.
                    strAvgTotEndRange = strAvgEndRange
                    ' The average goes in the last row of the group, intOffset columns right of
                    ' the averaged column.
                    objWorksheet.Cells(i - 1, intAvgCol + intOffset).Value = "=AVERAGE(" & strAvgStartRange & ":" & strAvgEndRange & ")"
                Else
                    'We want to insert static values
                    objWorksheet.Cells(i - 1, intAvgCol + intOffset).Value = sngAverage / intCount
                End If

                ' Addresses are appended in the order the averages are written, one per group.
                If blnIsRST Then
                    'Redimension the array
                    ReDim Preserve objCells(intIndex)
                    'Add the range to the array
                    objCells(intIndex) = GetRange(i - 1, intAvgCol + intOffset, 0, 0)
                    'increment the index
                    intIndex = intIndex + 1
                Else
                    'No need to add addresses to anything
                End If

                'Exit the loop
                Exit For
            End If

            'If the value in the group is not the same as the next cell down, then add the average to this cell and set the next average
            If objWorksheet.Cells(i, intGroupCol).Text <> strText Then
                'The value in the grouping is not the same as the next cell down

                'Figure out the text in the next cell down
                strText = objWorksheet.Cells(i, intGroupCol).Text

                'Set the text of the cell to the average of values
                If blnUseFormula Then
                    'We want to use formulas
                    strAvgEndRange = GetRange(i - 1, intAvgCol, 0, 0)
                    ' The formula covers the group just ended, from its first row to row i - 1.
                    ' The start then moves to row i for the next group.
                    objWorksheet.Cells(i - 1, intAvgCol + intOffset).Value = "=AVERAGE(" & strAvgStartRange & ":" & strAvgEndRange & ")"
                    'Re-set the range of where the samples begin
                    strAvgStartRange = GetRange(i, intAvgCol, 0, 0)
                Else
                    'We want to insert static values
                    objWorksheet.Cells(i - 1, intAvgCol + intOffset).Value = sngAverage / intCount
                End If

                If blnIsRST Then
                    'Redimension the array
                    ReDim Preserve objCells(intIndex)
                    'Add the range to the array
                    objCells(intIndex) = GetRange(i - 1, intAvgCol + intOffset, 0, 0)
                    'Increment the index
                    intIndex = intIndex + 1
                Else
                    'No we don't have an array
                End If

                'Reset the value of the intCounter
                intCount = 0
                ' Both restart at zero because the lines below at once count row i, the first row
                ' of the new group, giving a count of 1.
                sngAverage = 0
            End If

            'Add the value of the cell to the average
            intCount = intCount + 1
            sngAverage = sngAverage + objWorksheet.Cells(i, intAvgCol).Value
            If blnIncludeTotal Then
                'Add the values together
                intTotalCount = intTotalCount + 1
                sngTotal = sngTotal + objWorksheet.Cells(i, intAvgCol).Value
            End If
        Next

        ' After Exit For, i is the first blank row, so the overall average lands just below the
        ' data.
        If blnIncludeTotal Then
            'Add the total to the next cell
            If blnUseFormula Then
                'We want to use the formula
                objWorksheet.Cells(i, intAvgCol + intOffset).Value = "=AVERAGE(" & strAvgTotRange & ":" & strAvgTotEndRange & ")"
            Else
                'We want to use static values
                objWorksheet.Cells(i, intAvgCol + intOffset).Value = sngTotal / intTotalCount
            End If

            ' The total's address is always the last entry, so the index is not advanced.
            If blnIsRST Then
                'Redimension the array
                ReDim Preserve objCells(intIndex)
                'Add the range to the array
                objCells(intIndex) = GetRange(i, intAvgCol + intOffset, 0, 0)
            Else
                'No need to add anything to the array
            End If
        Else
            'No need to add the total
        End If

        'Everything went well
        InsertAverages2 = 1
        Exit Function

ERRLINE:
        'An error occurred
        InsertAverages2 = -4
        Exit Function
    End Function

    ''' <summary>
    ''' Inserts a blank column at intCol, shifting existing columns right. Returns 1 on success, -1
    ''' if Excel is not up and -3 for a column outside 1 to 256.
    ''' </summary>
    Public Function InsertColumn(ByVal intCol As GardeVel.Excel.ColType) As Short
        On Error Resume Next

        'Check if Excel is up
        If IsExcelUp() <> True Then
            'Excel isn't up
            InsertColumn = -1
            Exit Function
        End If

        'Activate the workbook
        objWorkbook.Activate()

        'Check for error
        If Err.Number <> 0 Then
            'Error occurred
            InsertColumn = -2
            Exit Function
        End If

        'Check the bounds of the variables
        If intCol < 1 Or intCol > MAX_COLS Then
            'One of the variables is out of bounds
            InsertColumn = -3
            Exit Function
        End If

        'Insert the column
        objWorksheet.Columns(intCol).Insert()

        'Check for error
        If Err.Number <> 0 Then
            'Error occurred
            InsertColumn = -4
            Exit Function
        End If

        'Everything went well
        InsertColumn = 1
    End Function

End Class
