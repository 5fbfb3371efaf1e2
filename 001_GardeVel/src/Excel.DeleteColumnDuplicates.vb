Option Compare Text

Imports ADODB
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System
Imports System.Math

Partial Public Class Excel

    ' Data

    ' Delete duplicate contents of a column of cells, starting at a given row and ending either at a given row or as soon as an
    ' empty cell is encountered. The top cell (which is presumably unique) is never deleted. If requested, the function will insert
    ' empty rows and page breaks after each group of values. The function returns the row number where the operation ended,
    ' or a negative number in case of error.
    Public Function DeleteColumnDuplicates(ByVal intStartRow As Integer, ByVal intCol As ColType, ByVal intEndRow As Integer, Optional ByVal blnStopAtEmptyRow As Boolean = False, Optional ByVal blnInsertRows As Boolean = False, Optional ByVal blnInsertPageBreaks As Boolean = False, Optional ByRef objRows As Object = Nothing) As Integer

        Dim blnKeepTrackOfRows As Boolean
        Dim intGroups As Integer
        Dim intGrowth As Integer
        Dim intNewRow As Integer
        Dim intResult As Integer
        Dim intRow As Integer
        Dim intRowsCount As Integer
        Dim shtResult As Short
        Dim strFirstValue As String

        On Error Resume Next
        If Not IsExcelUp() Then Return -1
        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2
        If intStartRow < 1 Or intEndRow < 1 Or intStartRow > MAX_ROWS Or intEndRow > MAX_ROWS Then Return -3
        If intCol < 1 Or intCol > MAX_COLS Then Return -3

        ' Determine whether for each record we need to keep track of the row number.
        On Error GoTo unHandledError
        If VarType(objRows).ToString = "Object" Then blnKeepTrackOfRows = True

        ' Find the row growth by inserting rows and/or page breaks at the end of each group.
        If blnInsertRows Then intGrowth = 3

        ' Find the row of the first duplicate.
        strFirstValue = objWorksheet.Cells(intStartRow, intCol).Value
        For intRow = intStartRow + 1 To intEndRow
            ' Option Compare Text makes this match case-insensitive, so values differing only in
            ' case are cleared as duplicates.
            If CStr(objWorksheet.Cells(intRow, intCol).Value) = strFirstValue Then

                ' Delete duplicates of the first value.
                objWorksheet.Cells(intRow, intCol).Value = ""

            Else

                ' Skip to the next row if this is an empty cell.
                If CStr(objWorksheet.Cells(intRow, intCol).Value) = "" Then
                    ' If stopping is off, empty cells are skipped and never start or end a group.
                    If blnStopAtEmptyRow Then Exit For Else Continue For
                End If

                ' Have we found a new group, that is a different value?
                If CStr(objWorksheet.Cells(intRow, intCol).Value) <> strFirstValue Then

                    ' Memorize a new first value.
                    strFirstValue = objWorksheet.Cells(intRow, intCol).Value
                    ' This counts value changes, which is one less than the number of groups.
                    intGroups = intGroups + 1

                End If

            End If
        Next
        ' This is the last row once all insertions are made. For example, if rows 2 to 10 were
        ' scanned with two value changes and a growth of 3, the result is 11 + 6 - 1 = 16.
        intNewRow = intRow + (intGroups * intGrowth)
        intNewRow = intNewRow - 1
        intRow = intRow - 1
        intGroups = intGroups - 1

        ' Insert new rows and/or page breaks.
        If intGrowth > 0 Or blnInsertPageBreaks Then

            ' Find the row of the first duplicate.
            strFirstValue = objWorksheet.Cells(intStartRow, intCol).Value
            ' This pass runs over the grid as rows are inserted, so its bound is the precomputed
            ' intNewRow. After the first pass, only each group's first cell is non-empty.
            For intRow = intStartRow + 1 To intNewRow

                ' Skip to the next row if this is an empty cell.
                If CStr(objWorksheet.Cells(intRow, intCol).Value) = "" Then
                    Continue For
                End If

                ' Have we found a new group, that is a different value?
                If CStr(objWorksheet.Cells(intRow, intCol).Value) <> strFirstValue Then

                    ' Memorize a new first value.
                    If blnKeepTrackOfRows Then
                        ReDim Preserve objRows(intRowsCount)
                        ' This is taken before inserting rows, so it stores the last row of the
                        ' previous group.
                        objRows(intRowsCount) = CStr(intRow - 1)
                        intRowsCount = intRowsCount + 1
                    End If
                    strFirstValue = objWorksheet.Cells(intRow, intCol).Value

                    ' Insert new rows or a page break.
                    For intGroups = 1 To intGrowth
                        shtResult = InsertRow(intRow + intGroups - 1)
                    Next
                    ' On exit from the loop above, intGroups equals intGrowth + 1, so this moves
                    ' intRow past the inserted rows onto the new group's first cell.
                    intRow = intRow + intGroups - 1
                    If blnInsertPageBreaks Then intResult = InsertPageBreak(intRow, intCol, XLPageBreakType.xloXLPageBreakManual)

                End If

            Next

        End If

        ' Record the last row and return the row where the operation ended.
        If blnKeepTrackOfRows Then
            ReDim Preserve objRows(intRowsCount)
            objRows(intRowsCount) = CStr(intRow - 1)
            intRowsCount = intRowsCount + 1
        End If
        Return intRow

        ' Error handler.
unHandledError:
        ' Any runtime error after the argument checks ends here.
        Return -4

    End Function

    ' Insert a page break at a given row below a specified column.
    Public Function InsertPageBreak(ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal intPageBreak As XLPageBreakType = Excel.XLPageBreakType.xloXLPageBreakAutomatic) As Short

        On Error Resume Next
        If Not IsExcelUp() Then Return -1
        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2
        If intRow < 1 Or intRow > MAX_ROWS Then Return -3
        If intCol < 1 Or intCol > MAX_COLS Then Return -3
        objWorksheet.Cells(intRow, intCol).PageBreak = intPageBreak
        If Err.Number <> 0 Then Return -4
        Return 1

    End Function

End Class
