Option Compare Text
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Public Class Excel

#Region " Excel Constants "

    ' Maximum number of rows in a worksheet

#End Region

#Region " InsertMins Method "

    ''' <summary>
    ''' Returns 1 on success, -1 if Excel is not running, -2 if the workbook cannot be activated, -3
    ''' for a row or column out of range, and -4 for any later error.
    ''' </summary>
    Public Function InsertMins(ByVal intStartRow As Integer, _
                                ByVal intCol As ColType, _
                                ByVal intEndRow As Integer, _
                                Optional ByVal blnSpaced As Boolean = False, _
                                Optional ByVal blnStopAtEmptyCell As Boolean = False, _
                                Optional ByVal blnIncludeTotal As Boolean = False, _
                                Optional ByVal strInsertOnLeft As String = "", _
                                Optional ByVal strTotalInsertOnLeft As String = "", _
                                Optional ByVal intOffset As Integer = 0, _
                                Optional ByVal blnUseFormula As Boolean = False, _
                                Optional ByRef objCells As Object = Nothing, _
                                Optional ByVal blnUseGroupname As Boolean = False) As Short
        Dim strGroupName As String
        Dim dblMin As Double
        Dim dblTotal As Double
        Dim intRow As Integer
        Dim strRange As String
        Dim strRangeEnd As String
        Dim blnCells As Boolean
        Dim intCount As Integer
        Dim intGroupIter As Integer = 1

        ' Errors are ignored here so that a failed Activate can be caught through Err.Number
        ' below.
        On Error Resume Next

        ' Make sure excel is still up and running
        If IsExcelUp() = False Then
            InsertMins = -1
            Exit Function
        End If

        ' Make sure that the workbook is still valid.

        With objWorkbook
            .Activate()

            If Err.Number Then
                InsertMins = -2
                Exit Function
            End If
        End With

        ' Do parameter checks.

        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            InsertMins = -3
            Exit Function
        End If

        If intEndRow < 1 Or intEndRow > MAX_ROWS Then
            InsertMins = -3
            Exit Function
        End If

        If intCol < 1 Or intCol > MAX_COLS Then
            InsertMins = -3
            Exit Function
        End If

        ' Check to see if the string is a Cell Range

        On Error GoTo ErrorHandler

        If VB.VarType(objCells).ToString() = "Object" Then
            blnCells = True
        End If

        ' Get the initial min
        dblMin = objWorksheet.Cells(intStartRow, intCol).Value

        ' Get total if necessary
        If blnIncludeTotal Then
            dblTotal = dblMin
        End If

        ' Save the start of the range
        strRange = GetRange(intStartRow, intCol, 0, 0)

        ' Save the Groupname
        strGroupName = objWorksheet.Cells(intStartRow, intCol - 1).Text

        ' A filled cell extends the current group, and an empty cell ends it and receives the
        ' group minimum. The loop counter is also advanced inside the loop.
        For intRow = intStartRow + 1 To intEndRow

            ' Make sure value is empty (prevent for overwriting part of formatted report)
            If objWorksheet.Cells(intRow, intCol).Text = "" Then

                ' Get the range reference of the last cell of the group
                strRangeEnd = GetRange(intRow - 1, intCol, 0, 0)

                ' If spaced is true, skip a row (this can be used to add space in the report)
                If blnSpaced = True Then
                    ' With spacing, an empty row 5 after a group in rows 2-4 puts the minimum in
                    ' row 6, and the next group is read from row 8.
                    intRow = intRow + 1
                End If

                ' If the formula flag is set, insert a formula, otherwise insert the value
                If blnUseFormula = True Then
                    objWorksheet.Cells(intRow, intCol + intOffset).Value = "=MIN(" & strRange & ":" & strRangeEnd & ")"
                Else
                    objWorksheet.Cells(intRow, intCol + intOffset).Value = dblMin
                End If

                If blnCells Then
                    ' Grows the array by one slot for each written cell. intCount is always the
                    ' next free index.
                    ReDim Preserve objCells(intCount)

                    objCells(intCount) = GetRange(intRow, intCol + intOffset, 0, 0)

                    intCount = intCount + 1
                End If

                ' If the Groupnames flag is set, insert it in the cell one to the left. Else if a string has
                ' been passed for the insert on the left then insert that.
                If blnUseGroupname Then
                    objWorksheet.Cells(intRow, intCol - 1 + intOffset).Value = strGroupName
                Else
                    If VB.Len(strInsertOnLeft) Then
                        objWorksheet.Cells(intRow, intCol - 1 + intOffset).Value = strInsertOnLeft
                    End If
                End If

                If blnSpaced = True Then
                    intRow = intRow + 1
                End If

                ' If the Empty flag is set then check for an empty cell and exit out.
                If blnStopAtEmptyCell AndAlso objWorksheet.Cells(intRow + 1, intCol).Text = "" Then
                    If Not blnSpaced Then intRow = intRow + 1
                    Exit For
                End If

                ' initialise groupname counter
                intGroupIter = 0

                ' Get the next value in the column
                dblMin = objWorksheet.Cells(intRow + 1, intCol).Value

                ' Save the start of the next range
                strRange = GetRange(intRow + 1, intCol, 0, 0)
            Else
                ' Subtracting the rows already seen keeps the label on the first row this branch
                ' visits in the group.
                strGroupName = objWorksheet.Cells(intRow - intGroupIter, intCol - 1).Text
                intGroupIter = intGroupIter + 1

                ' Accumulate the minimum in the column
                If objWorksheet.Cells(intRow, intCol).Value < dblMin Then
                    dblMin = objWorksheet.Cells(intRow, intCol).Value
                End If

                ' If the total flag is set then check the total
                If blnIncludeTotal Then
                    ' This minimum is never reset between groups, so it covers every row read.
                    If objWorksheet.Cells(intRow, intCol).Value < dblTotal Then
                        dblTotal = objWorksheet.Cells(intRow, intCol).Value
                    End If
                End If
            End If
        Next

        ' If total flag set, insert the total
        If blnIncludeTotal Then
            ' When the loop runs to the end, intRow is intEndRow + 1, so the overall minimum lands
            ' just below the range.
            objWorksheet.Cells(intRow, intCol + intOffset).Value = dblTotal

            If blnCells Then
                ReDim Preserve objCells(intCount)

                objCells(intCount) = GetRange(intRow, intCol + intOffset, 0, 0)
            End If
            If VB.Len(strTotalInsertOnLeft) Then
                objWorksheet.Cells(intRow, intCol - 1 + intOffset).Value = strTotalInsertOnLeft
            End If
        End If

        InsertMins = 1
        Exit Function

ErrorHandler:
        ' Cells written before the error are left in place.
        InsertMins = -4

    End Function

#End Region

End Class
