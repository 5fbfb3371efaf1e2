Option Compare Text

Imports System.Data.dbtype
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Partial Public Class Excel


    ''' <summary>
    ''' Returns 1 on success, -1 when Excel is not running, -2 when activation fails, -3 for a row
    ''' outside 1 to MAX_ROWS, and -4 when the insert fails.
    ''' </summary>
    Public Function InsertRow(ByVal intRow As Integer) As Short
        'This function will insert a blank row at the specified location.

        On Error Resume Next

        'If no excel process is running, return an error.
        If Not IsExcelUp() Then InsertRow = -1 : Exit Function

        'Activate the workbook
        objWorkbook.Activate()

        'If attempt to activate errors then return fail
        If Err.Number Then InsertRow = -2 : Exit Function

        'If invalid row
        If intRow < 1 Or intRow > MAX_ROWS Then InsertRow = -3 : Exit Function

        'Insert the row
        objWorksheet.Rows(intRow).Insert()

        'If row insertion errors then return fail
        If Err.Number Then InsertRow = -4 : Exit Function

        InsertRow = 1

    End Function

    Public Function InsertSums(ByVal intStartRow As Integer, ByVal intCol As ColType, ByVal intEndRow As Integer, Optional ByVal blnSpaced As Boolean = False,
                              Optional ByVal blnStopAtEmptyCell As Boolean = False, Optional ByVal blnIncludeTotal As Boolean = False,
                              Optional ByVal strInsertOnLeft As String = "", Optional ByVal strTotalInsertOnLeft As String = "",
                              Optional ByVal intOffset As Integer = 0, Optional ByVal blnUseFormula As Boolean = False,
                              Optional ByRef objCells As Object = Nothing, Optional ByVal blnUseGroupname As Boolean = False) As Short

        'This function will insert sums of cells between intStartRow->intEndRow at column intCol

        On Error Resume Next

        Dim dblTotal As Double
        Dim dblValue As Double, strCellRange As String, strEndRange As String, strText As String, blnGetList As Boolean
        Dim lngIndex As Integer, lngRows As Integer, lngRowOffset As Integer = 1

        'If no excel process is running, return an error.
        If Not IsExcelUp() Then InsertSums = -1 : Exit Function

        'Activate the workbook
        objWorkbook.Activate()

        'If attempt to activate errors then return fail
        If Err.Number Then InsertSums = -2 : Exit Function

        'If invalid numbers passed in then return an error
        If intStartRow < 1 Or intStartRow > MAX_ROWS Then InsertSums = -3 : Exit Function
        If intEndRow < 1 Or intEndRow > MAX_ROWS Then InsertSums = -3 : Exit Function
        ' Only columns 1 to 256 are accepted.
        If intCol < 1 Or intCol > MAX_COLS Then InsertSums = -3 : Exit Function

        ' From here on, any error jumps to FailOpen and returns -4 instead of resuming.
        On Error GoTo FailOpen

        If VarType(objCells).ToString = "Object" Then blnGetList = True

        ' The first figure seeds the group sum, so the loop starts one row lower.
        dblValue = objWorksheet.Cells(intStartRow, intCol).Value

        If blnIncludeTotal = True Then dblTotal = dblValue

        'Build a range for the first part of the sum
        strCellRange = GetRange(intStartRow, intCol, 0, 0)

        strText = objWorksheet.Cells(intStartRow, intCol - 1).Text

        For lngIndex = intStartRow + 1 To intEndRow

            ' A cell whose displayed text is empty ends the group, and its sum is written into
            ' that blank row.
            If objWorksheet.Cells(lngIndex, intCol).Text = "" Then
                If strCellRange = GetRange(lngIndex, intCol, 0, 0) Then strCellRange = GetRange(lngIndex + 1, intCol, 0, 0) : Continue For
                'Expand our range to include the current index - 1
                strEndRange = GetRange(lngIndex - 1, intCol, 0, 0)

                ' With spacing, the sum goes one row lower, and the second step below skips the
                ' row after it. For figures in rows 2 to 4 and a blank row 5, the sum lands in row
                ' 6 and the next group starts at row 8.
                If blnSpaced = True Then lngIndex = lngIndex + 1

                If blnUseFormula Then
                    objWorksheet.Cells(lngIndex, intCol + intOffset).Value = "=SUM(" & strCellRange & ":" & strEndRange & ")"
                Else
                    objWorksheet.Cells(lngIndex, intCol + intOffset).Value = dblValue
                End If

                If blnGetList Then
                    ReDim Preserve objCells(lngRows)
                    objCells(lngRows) = GetRange(lngIndex, intCol + intOffset, 0, 0)
                    lngRows = lngRows + 1
                End If

                If blnUseGroupname Then
                    objWorksheet.Cells(lngIndex, (intCol - 1) + intOffset).Value = strText
                Else
                    If Len(strInsertOnLeft) Then objWorksheet.Cells(lngIndex, (intCol - 1) + intOffset).Value = strInsertOnLeft
                End If

                If blnSpaced = True Then lngIndex = lngIndex + 1
                If blnStopAtEmptyCell = True Then
                    If objWorksheet.Cells(lngIndex + 1, intCol).Text = "" Then lngIndex = lngIndex + IIf(blnSpaced, 0, 1) : Exit For
                End If

                dblValue = 0

                lngRowOffset = 0

                strCellRange = GetRange(lngIndex + 1, intCol, 0, 0)

            Else
                ' lngRowOffset counts the figures read since the last sum, so the label row stays
                ' fixed for the rest of the group.
                strText = objWorksheet.Cells(lngIndex - lngRowOffset, intCol - 1).Text

                lngRowOffset = lngRowOffset + 1

                dblValue = dblValue + objWorksheet.Cells(lngIndex, intCol).Value

                If blnIncludeTotal = True Then
                    dblTotal = dblTotal + objWorksheet.Cells(lngIndex, intCol).Value
                End If
            End If
        Next lngIndex

        ' If the loop runs to the end, lngIndex is intEndRow + 1 here, so the grand total goes
        ' just below the scanned rows.
        If blnIncludeTotal Then
            objWorksheet.Cells(lngIndex, intCol + intOffset).Value = dblTotal

            If blnGetList Then
                ' The total is the last list entry, and lngRows is not advanced after it.
                ReDim Preserve objCells(lngRows)
                objCells(lngRows) = GetRange(lngIndex, intCol + intOffset, 0, 0)
            End If

            If Len(strTotalInsertOnLeft) Then objWorksheet.Cells(lngIndex, (intCol - 1) + intOffset).Value = strTotalInsertOnLeft
        End If

        InsertSums = 1
        Exit Function

FailOpen:

        InsertSums = -4

    End Function


End Class
