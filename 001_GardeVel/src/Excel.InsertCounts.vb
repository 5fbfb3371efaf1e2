Option Compare Text
Option Explicit On

Imports ADODB

Partial Public Class Excel

    Public Function InsertCounts(ByVal intStartRow As Integer, ByVal intCol As ColType, _
            ByVal intEndRow As Integer, Optional ByVal blnSpaced As Boolean = False, _
            Optional ByVal blnStopAtEmptyCell As Boolean = False, Optional ByVal blnIncludeTotal As Boolean = False, _
            Optional ByVal strInsertOnLeft As String = "", Optional ByVal strTotalInsertOnLeft As String = "", _
            Optional ByVal intOffset As Int32 = 0, Optional ByVal blnUseFormula As Boolean = False, _
            Optional ByRef objCells As Object = Nothing, Optional ByVal blnUseGroupname As Boolean = False) As Short

        'Purpose: To insert the counts of the breaks of the output

        Dim blnArray As Boolean

        ' Errors are caught inline until the arguments are checked, so a failing Activate gives -2
        ' and not an exception.
        On Error Resume Next 'Check if Excel is still available
        If IsExcelUp() = False Then
            InsertCounts = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number <> 0 Then
            InsertCounts = -2
            Exit Function
        End If

        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            InsertCounts = -3
            Exit Function
        End If

        If intCol < 1 Or intCol > MAX_COLS Then
            InsertCounts = -3
            Exit Function
        End If

        If intEndRow < 1 Or intEndRow > MAX_ROWS Then
            InsertCounts = -3
            Exit Function
        End If

        ' From here any error returns -4, and cells already written stay in the sheet.
        On Error GoTo CountsError

        'Get the function here to speed up
        If VarType(objCells).ToString = "Object" Then
            blnArray = True
        End If

        'An index for counting blank rows
        Dim intCountIndex As Integer = 1
        'A final index for an added totals row
        Dim intFinalIndex As Integer
        Dim intSearchIndex As Integer
        ' Starts at 1 for intStartRow, which the loop never visits. Every later filled row adds
        ' one, so rows 5-7 and 9-10 give a total of 5.
        If blnIncludeTotal = True Then intFinalIndex = 1
        'Get the first cell to sum
        Dim strBeginCellRange As String
        'Get the final cell to sum
        Dim strEndCellRange As String
        'Get the correct cell for the group-name
        Dim strGroupCellRange As String

        'Separate the declaration
        Dim Storage As Integer
        strBeginCellRange = GetRange(intStartRow, intCol, 0, 0)
        ' Reads the column left of intCol. With intCol = 1 this fails and the handler returns -4.
        strGroupCellRange = objWorksheet.Cells(intStartRow, intCol - 1).Text
        'Changed on 14/6/01, from Value because formula wouldn't work with Value on blnUseGroupname
        For intSearchIndex = intStartRow + 1 To intEndRow
            ' Only a blank cell ends a group, so a group still running at intEndRow gets no count.
            If objWorksheet.Cells(intSearchIndex, intCol).Text = "" Then
                strEndCellRange = GetRange(intSearchIndex - 1, intCol, 0, 0)
                ' Changing the loop index moves the scan: in spaced mode the count goes one row
                ' below the blank, and the second step after it skips one more row.
                If blnSpaced = True Then intSearchIndex += 1
                If blnUseFormula Then
                    'Changed so that can work with split procedures on 23.6.2000
                    objWorksheet.Cells(intSearchIndex, intCol + intOffset).Value = _
                    "=COUNT(" & strBeginCellRange & ":" & strEndCellRange & ")"
                Else
                    'Changed so that can work with split procedures on 23.6.2000
                    objWorksheet.Cells(intSearchIndex, intCol + intOffset).Value = intCountIndex
                End If

                If blnArray Then
                    'Changed so that can work with split procedures on 23.6.2000
                    ReDim Preserve objCells(Storage)
                    objCells(Storage) = GetRange(intSearchIndex, intCol + intOffset, 0, 0)
                    Storage += 1
                End If

                If blnUseGroupname Then
                    objWorksheet.Cells(intSearchIndex, intCol - 1 + intOffset).Value = strGroupCellRange
                ElseIf Len(strInsertOnLeft) Then
                    objWorksheet.Cells(intSearchIndex, intCol - 1 + intOffset).Value = strInsertOnLeft
                End If

                If blnSpaced = True Then intSearchIndex += 1
                If blnStopAtEmptyCell = True Then 'check if next cell contains data
                    If objWorksheet.Cells(intSearchIndex + 1, intCol).Text = "" Then intSearchIndex += IIf(blnSpaced, 0, 1) : Exit For
                End If
                ' Reset to 0 because the next row, the new group's first, raises it back to 1.
                ' Example: rows 5-7 filled and row 8 blank gives 3 (or =COUNT over rows 5-7) in
                ' row 8, then the next group begins at row 9.
                intCountIndex = 0
                strBeginCellRange = GetRange(intSearchIndex + 1, intCol, 0, 0)
            Else
                ' Takes the label from the first row of the current group, since intCountIndex
                ' rows back from here is where that group began.
                strGroupCellRange = objWorksheet.Cells(intSearchIndex - intCountIndex, intCol - 1).Text
                intCountIndex += 1
                If blnIncludeTotal Then intFinalIndex += 1
            End If
        Next intSearchIndex

        ' After a full scan the loop index is intEndRow + 1, so the total goes one row below the
        ' range; after Exit For it goes to the row the index points at.
        If blnIncludeTotal Then 'add final total
            'Changed so that can work with split procedures on 23.6.2000
            objWorksheet.Cells(intSearchIndex, intCol + intOffset).Value = intFinalIndex
            If blnArray Then
                ReDim Preserve objCells(Storage)
                objCells(Storage) = GetRange(intSearchIndex, intCol + intOffset, 0, 0)
            End If

            'Add a total on left

            If strTotalInsertOnLeft.Length > 0 Then
                'Changed so that can work with split procedures on 23.6.2000
                objWorksheet.Cells(intSearchIndex, intCol - 1 + intOffset).Value = strTotalInsertOnLeft
            End If
        End If

        InsertCounts = 1
        Exit Function

CountsError:

        InsertCounts = -4
        Exit Function

    End Function

    Public Function InsertCounts2(ByVal intStartRow As Integer, ByVal intGroupCol As ColType, _
        ByVal intCountCol As ColType, ByVal intOffset As Int32, _
        Optional ByVal blnIncludeTotal As Boolean = False, Optional ByVal blnUseFormula As Boolean = False, _
        Optional ByRef objCells As Object = Nothing) As Short

        'Purpose: To insert the counts of the breaks of the output

        Dim blnArray As Boolean

        On Error Resume Next 'Check if Excel is still available
        If IsExcelUp() = False Then
            InsertCounts2 = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number <> 0 Then
            InsertCounts2 = -2
            Exit Function
        End If

        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            InsertCounts2 = -3
            Exit Function
        End If

        If intGroupCol < 1 Or intGroupCol > MAX_COLS Then
            InsertCounts2 = -3
            Exit Function
        End If

        If intCountCol < 1 Or intCountCol > MAX_COLS Then
            InsertCounts2 = -3
            Exit Function
        End If

        ' With offset 0 the result replaces a value inside its own group range, where a formula
        ' would refer to itself, so the value is written instead.
        If intOffset = 0 Then blnUseFormula = False
        On Error GoTo CountsError

        'Get the function here to speed up
        If VarType(objCells).ToString = "Object" Then
            blnArray = True
        End If

        'An index for counting blank rows
        Dim intCountIndex As Integer = 1
        'A final index for an added totals row
        Dim intFinalIndex As Integer
        Dim intSearchIndex As Integer
        ' Counts intStartRow here, and the loop adds one per filled row after it.
        If blnIncludeTotal = True Then intFinalIndex = 1
        'the grouping variable
        Dim strGroupCellRange As String
        'Get the first cell to sum
        Dim strBeginCellRange As String
        'Get the first cell to sum for total count
        Dim strBeginCellTotalRange As String
        'Get the final cell to sum
        Dim strEndCellRange As String

        'Separate the declaration
        Dim Storage As Integer
        Dim CountEndCell As String
        strGroupCellRange = objWorksheet.Cells(intStartRow, intGroupCol).Text
        strBeginCellRange = GetRange(intStartRow, intCountCol, 0, 0)
        strBeginCellTotalRange = GetRange(intStartRow, intCountCol, 0, 0)

        'Changed on 14/6/01, from Value because formula wouldn't work with Value on blnUseGroupname
        For intSearchIndex = intStartRow + 1 To MAX_ROWS
            ' A blank group cell ends the scan and closes the last group. The total is then
            ' written on that blank row, 5 in the same example.
            If objWorksheet.Cells(intSearchIndex, intGroupCol).Text = "" Then
                If blnUseFormula Then

                    'Changed so that can work with split procedures on 23.6.2000
                    CountEndCell = GetRange(intSearchIndex - 1, intCountCol, 0, 0)
                    strEndCellRange = CountEndCell
                    objWorksheet.Cells(intSearchIndex - 1, intCountCol + intOffset).Value = _
                        "=COUNT(" & strBeginCellRange & ":" & CountEndCell & ")"
                Else
                    'Changed so that can work with split procedures on 23.6.2000
                    objWorksheet.Cells(intSearchIndex - 1, intCountCol + intOffset).Value = intCountIndex
                End If

                If blnArray Then
                    ReDim Preserve objCells(Storage)

                    objCells(Storage) = _
                    GetRange(intSearchIndex - 1, intCountCol + intOffset, 0, 0)
                    Storage += 1
                End If
                Exit For
            End If

            ' A change of value in the group column closes the previous group. Its count goes on
            ' that group's last row, intOffset columns right of the count column.
            If objWorksheet.Cells(intSearchIndex, intGroupCol).Text <> strGroupCellRange Then
                strGroupCellRange = objWorksheet.Cells(intSearchIndex, intGroupCol).Text

                If blnUseFormula Then
                    CountEndCell = GetRange(intSearchIndex - 1, intCountCol, 0, 0)

                    objWorksheet.Cells(intSearchIndex - 1, intCountCol + intOffset).Value = _
                    "=COUNT(" & strBeginCellRange & ":" & CountEndCell & ")"

                    strBeginCellRange = GetRange(intSearchIndex, intCountCol, 0, 0)

                Else
                    objWorksheet.Cells(intSearchIndex - 1, intCountCol + intOffset).Value = intCountIndex
                End If

                If blnArray Then
                    ReDim Preserve objCells(Storage)
                    objCells(Storage) = _
                    GetRange(intSearchIndex - 1, intCountCol + intOffset, 0, 0)
                    Storage += 1
                End If
                ' Reset to 0 because the increment below makes it 1 for the new group's first row.
                ' Example: A,A,B,B,B in rows 5-9 with row 10 blank writes 2 at row 6 and 3 at row
                ' 9.
                intCountIndex = 0
            End If

            intCountIndex += 1
            If blnIncludeTotal Then intFinalIndex += 1
        Next intSearchIndex

        If blnIncludeTotal Then 'add final total

            If blnUseFormula Then
                ' The formula total spans from the first data row to the row before the blank.
                ' COUNT only counts numeric cells, so it can differ from the row count.
                objWorksheet.Cells(intSearchIndex, intCountCol + intOffset).Value = _
                    "=COUNT(" & strBeginCellTotalRange & ":" & strEndCellRange & ")"
            Else
                'Changed so that can work with split procedures on 23.6.2000
                objWorksheet.Cells(intSearchIndex, intCountCol + intOffset).Value = intFinalIndex
            End If

            If blnArray Then
                ReDim Preserve objCells(Storage)

                objCells(Storage) = _
                    GetRange(intSearchIndex, intCountCol + intOffset, 0, 0)
            End If

        End If

        InsertCounts2 = 1
        Exit Function

CountsError:

        InsertCounts2 = -4
        Exit Function

    End Function

End Class
