' Highlights extreme values on the class's worksheet: the largest value in each run of rows that
' share a group key, or the smallest value along one column or one row. Each function checks that
' Excel is running and activates the class's workbook. It then range-checks its row and column
' arguments against MAX_ROWS and MAX_COLS, scans the cells, and remembers where the extreme value
' sits. That cell's GetRange address goes to SetPattern, SetFontColor and SetColor. Each returns a
' status code: 1 for success, -1 when Excel is not up, -2 when activation fails, -3 for an
' argument out of range, and -4 for a runtime error during the scan.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Public Class Excel
    ''' <summary>
    ''' One cell is highlighted per run of equal keys in intGroupCol. When the caller passes
    ''' objCells, it also receives each highlighted address.
    ''' </summary>
    Public Function HighlightMaxs(ByVal intStartRow As Integer, ByVal intGroupCol As ColType, _
                                  ByVal intMaxCol As ColType, _
                                  Optional ByVal intPattern As PatternType = PatternType.xloPatternNone, _
                                  Optional ByVal intFontColor As Integer = 0, _
                                  Optional ByVal intColor As Integer = 0, _
                                  Optional ByRef objCells As Object = Nothing) As Short
        Dim intRow As Integer, intMax As Double, intStart As Integer
        Dim strGroup As String, intRet As Short, strCell As String
        Dim blnCellsObj As Boolean, c As Integer
        ' Resume Next lets a failed Activate be caught through Err.Number below instead of
        ' jumping. The error handler is switched on only after validation.
        On Error Resume Next
        If IsExcelUp() = False Then
            HighlightMaxs = -1
            Exit Function
        End If
        objWorkbook.Activate()   'Make sure correct book is active
        If Err.Number Then
            HighlightMaxs = -2
            Exit Function
        End If
        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            HighlightMaxs = -3
            Exit Function
        End If
        If intGroupCol < 1 Or intGroupCol > MAX_COLS Then
            HighlightMaxs = -3
            Exit Function
        End If
        If intMaxCol < 1 Or intMaxCol > MAX_COLS Then
            HighlightMaxs = -3
            Exit Function
        End If
        On Error GoTo Err_HighlightMaxs
        ' Addresses are collected only when VarType reports Object, as it does for the default
        ' Nothing. ReDim Preserve then grows the array by one slot per highlighted cell.
        If VarType(objCells).ToString = "Object" Then blnCellsObj = True
        ' intMax is a Double, so a non-numeric value in the max column raises an error and the
        ' function returns -4.
        intMax = objWorksheet.Cells(intStartRow, intMaxCol).Value
        intStart = intStartRow
        strGroup = objWorksheet.Cells(intStartRow, intGroupCol).Value
        ' A group is a run of consecutive equal keys, so a key that reappears further down starts
        ' a new run. If no blank key appears before MAX_ROWS, the loop ends without highlighting
        ' the final run.
        For intRow = intStartRow + 1 To MAX_ROWS
            ' A blank key marks the end of the data, so the current run's maximum row is
            ' highlighted and recorded before leaving the loop.
            If CStr(objWorksheet.Cells(intRow, intGroupCol).Value) = "" Then
                strCell = GetRange(intStart, intMaxCol, 0, 0)  'Highlight last value
                intRet = SetPattern(strCell, intPattern)
                ' Font and fill colours are applied only when they are positive, while the pattern
                ' is always set.
                If intFontColor > 0 Then intRet = SetFontColor(strCell, intFontColor)
                If intColor > 0 Then intRet = SetColor(strCell, intColor)
                If blnCellsObj = True Then
                    ReDim Preserve objCells(c)
                    objCells(c) = strCell
                    c = c + 1
                End If
                Exit For  'Reached end of data
            End If
            ' Under Option Compare Text this comparison ignores case, so "East" and "east" stay in
            ' one run. Highlighting comes before intMax and intStart are reset, because they still
            ' point into the previous run.
            If objWorksheet.Cells(intRow, intGroupCol).Value <> strGroup Then
                strGroup = objWorksheet.Cells(intRow, intGroupCol).Value
                strCell = GetRange(intStart, intMaxCol, 0, 0)  'Highlight last set of max values
                intRet = SetPattern(strCell, intPattern)
                If intFontColor > 0 Then intRet = SetFontColor(strCell, intFontColor)
                If intColor > 0 Then intRet = SetColor(strCell, intColor)
                intMax = objWorksheet.Cells(intRow, intMaxCol).Value
                intStart = intRow
                If blnCellsObj = True Then
                    ReDim Preserve objCells(c)
                    objCells(c) = strCell
                    c = c + 1
                End If
            End If
            ' Strict greater-than keeps the first row on ties. For example, values 3, 5, 5 in rows
            ' 2 to 4 highlight row 3.
            If objWorksheet.Cells(intRow, intMaxCol).Value > intMax Then
                intMax = objWorksheet.Cells(intRow, intMaxCol).Value
                intStart = intRow
            End If
        Next
        HighlightMaxs = 1
        Exit Function
Err_HighlightMaxs:
        HighlightMaxs = -4
    End Function
    ''' <summary>
    ''' Scans one column between two rows and highlights the first lowest value. The caller gets its
    ''' address back through strCell.
    ''' </summary>
    Public Function HighlightMinInCol(ByVal intStartRow As Integer, _
                                      ByVal intEndRow As Integer, _
                                  ByVal intMinCol As ColType, _
                                  Optional ByVal intPattern As PatternType = PatternType.xloPatternNone, _
                                  Optional ByVal intFontColor As Integer = 0, _
                                  Optional ByVal intColor As Integer = 0, _
                                  Optional ByRef strCell As String = "") As Short
        Dim intRow As Integer, intMin As Double, intStart As Integer
        Dim intRet As Short, strRange As String
        On Error Resume Next
        If IsExcelUp() = False Then
            HighlightMinInCol = -1
            Exit Function
        End If
        objWorkbook.Activate()   'Make sure correct book is active
        If Err.Number Then
            HighlightMinInCol = -2
            Exit Function
        End If
        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            HighlightMinInCol = -3
            Exit Function
        End If
        If intEndRow < 1 Or intEndRow > MAX_ROWS Then
            HighlightMinInCol = -3
            Exit Function
        End If
        If intMinCol < 1 Or intMinCol > MAX_COLS Then
            HighlightMinInCol = -3
            Exit Function
        End If
        On Error GoTo Err_HighlightMinInCol
        ' Seeding with the start row means that when intEndRow is not above intStartRow, the loop
        ' is skipped and the start row itself is highlighted.
        intMin = objWorksheet.Cells(intStartRow, intMinCol).Value
        intStart = intStartRow
        For intRow = intStartRow + 1 To intEndRow
            ' Strict less-than keeps the first occurrence. For example, values 4, 2, 2 in rows 5
            ' to 7 select row 6.
            If objWorksheet.Cells(intRow, intMinCol).Value < intMin Then
                intMin = objWorksheet.Cells(intRow, intMinCol).Value
                intStart = intRow
            End If
        Next
        strRange = GetRange(intStart, intMinCol, 0, 0)  'Highlight min value
        intRet = SetPattern(strRange, intPattern)
        If intFontColor > 0 Then intRet = SetFontColor(strRange, intFontColor)
        If intColor > 0 Then intRet = SetColor(strRange, intColor)
        ' strCell is assigned only on success, so every early return leaves the caller's value as
        ' it was passed.
        strCell = strRange
        HighlightMinInCol = 1
        Exit Function
Err_HighlightMinInCol:
        HighlightMinInCol = -4
    End Function
    ''' <summary>
    ''' Works like HighlightMinInCol but walks across the columns of a single row.
    ''' </summary>
    Public Function HighlightMinInRow(ByVal intMinRow As Integer, _
                                  ByVal intStartCol As ColType, _
                                  ByVal intEndCol As ColType, _
                                  Optional ByVal intPattern As PatternType = PatternType.xloPatternNone, _
                                  Optional ByVal intFontColor As Integer = 0, _
                                  Optional ByVal intColor As Integer = 0, _
                                  Optional ByRef strCell As String = "") As Short
        Dim intCol As Integer, intMin As Double, intStart As Integer
        Dim intRet As Short, strRange As String
        On Error Resume Next
        If IsExcelUp() = False Then
            HighlightMinInRow = -1
            Exit Function
        End If
        objWorkbook.Activate()   'Make sure correct book is active
        If Err.Number Then
            HighlightMinInRow = -2
            Exit Function
        End If
        If intMinRow < 1 Or intMinRow > MAX_ROWS Then
            HighlightMinInRow = -3
            Exit Function
        End If
        If intStartCol < 1 Or intStartCol > MAX_COLS Then
            HighlightMinInRow = -3
            Exit Function
        End If
        If intEndCol < 1 Or intEndCol > MAX_COLS Then
            HighlightMinInRow = -3
            Exit Function
        End If
        On Error GoTo Err_HighlightMinInRow
        ' When intEndCol is not beyond intStartCol, the loop is skipped and the start column is
        ' highlighted.
        intMin = objWorksheet.Cells(intMinRow, intStartCol).Value
        intStart = intStartCol
        For intCol = intStartCol + 1 To intEndCol
            ' Ties keep the leftmost column. For example, values 7, 1, 1 in columns 2 to 4 select
            ' column 3.
            If objWorksheet.Cells(intMinRow, intCol).Value < intMin Then
                intMin = objWorksheet.Cells(intMinRow, intCol).Value
                intStart = intCol
            End If
        Next
        strRange = GetRange(intMinRow, intStart, 0, 0)  'Highlight min value
        intRet = SetPattern(strRange, intPattern)
        If intFontColor > 0 Then intRet = SetFontColor(strRange, intFontColor)
        If intColor > 0 Then intRet = SetColor(strRange, intColor)
        ' The address is returned only here, after the formatting calls, so every earlier exit
        ' leaves strCell untouched.
        strCell = strRange
        HighlightMinInRow = 1
        Exit Function
Err_HighlightMinInRow:
        HighlightMinInRow = -4
    End Function
End Class
