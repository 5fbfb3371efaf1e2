' Highlights cells of objWorksheet: cells in a rectangle whose value also appears elsewhere in it,
' or the largest value in one column or one row. Each function checks IsExcelUp, activates
' objWorkbook and checks bounds against MAX_ROWS and MAX_COLS before reading cells. It then
' formats each chosen address from GetRange with SetPattern, and with SetFontColor and SetColor
' only when those colours are above zero. Results come back as codes: 1 success, -1 Excel not up,
' -2 activation failed, -3 bound out of range, -4 runtime error while scanning. Option Compare
' Text makes plain = string tests in this file case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Windows.Forms.Application
Imports VB = Microsoft.VisualBasic

Partial Public Class Excel

#Region "FORMAT"
    Public Function HighlightDuplicates(ByVal intStartRow As Integer, ByVal intStartCol As ColType, ByVal intEndRow As Integer, ByVal intEndCol As ColType, Optional ByVal blnBinaryCompare As Boolean = False, Optional ByVal intPattern As PatternType = PatternType.xloPatternNone, Optional ByVal intFontColor As Integer = 0, Optional ByVal intColor As Integer = 0, Optional ByRef objCells As Object = Nothing) As Short
        'this function highlights the duplicates for the selected range
        On Error Resume Next

        Dim intRowCount, i, j, k As Integer
        Dim intFirstCol, intColCount As Integer
        Dim strValue, strRange As String
        Dim blnArray, blnFill As Boolean
        Dim retValue As Short
        Dim intCust As Integer
        Dim blnExists As Boolean

        ' Start and end are not checked against each other; if start is past end the loops run
        ' zero times and 1 is still returned.
        If IsExcelUp() = False Then Return -1

        objWorkbook.Activate()
        If Err.Number Then Return -2

        If intStartRow < 1 Or intStartRow > MAX_ROWS Then Return -3
        If intEndRow < 1 Or intEndRow > MAX_ROWS Then Return -3

        If intStartCol < 1 Or intStartCol > MAX_COLS Then Return -3
        If intEndCol < 1 Or intEndCol > MAX_COLS Then Return -3

        ' Before this line errors were skipped by Resume Next; from here any error jumps to
        ' ErrHandler and yields -4.
        On Error GoTo ErrHandler
        ' Addresses are collected into objCells only when VarType reports Object for it; otherwise
        ' cells are just formatted.
        If VarType(objCells).ToString = "Object" Then blnArray = True

        intCust = 0

        ' Each cell is compared only with cells after it in row-by-row order, so each pair is
        ' tested once.
        For i = intStartRow To intEndRow
            For j = intStartCol To intEndCol
                strValue = objWorksheet.Cells(i, j).Value
                blnFill = False

                For k = (i) To intEndRow
                    ' On the current row the scan starts one column to the right; on later rows it
                    ' starts at the first column.
                    If k = i Then
                        intFirstCol = j + 1
                    Else
                        intFirstCol = intStartCol
                    End If
                    For intColCount = intFirstCol To intEndCol
                        ' Blank or whitespace-only later cells are skipped, so blank values never
                        ' count as duplicates.
                        If Trim(objWorksheet.Cells(k, intColCount).Value) = "" Then GoTo Continue_Loop
                        If i = k And j = intColCount Then GoTo Continue_Loop
                        ' For example, A1="x" and B2="X" in A1:B2 match under text compare and
                        ' both get highlighted; with blnBinaryCompare True the case differs and
                        ' neither does.
                        If StrComp(strValue, objWorksheet.Cells(k, intColCount).Value, IIf(blnBinaryCompare, CompareMethod.Binary, CompareMethod.Text)) = 0 Then
                            ' The later cell is formatted at once, while the current cell waits
                            ' until its scan ends; a value appearing three times gets some cells
                            ' formatted more than once.
                            blnFill = True
                            strRange = GetRange(k, intColCount, 0, 0)
                            retValue = SetPattern(strRange, intPattern)
                            If intFontColor > 0 Then
                                retValue = SetFontColor(strRange, intFontColor)
                            End If
                            If intColor > 0 Then
                                retValue = SetColor(strRange, intColor)
                            End If
                            If blnArray Then
                                blnExists = False
                                ' UBound is only called once at least one entry exists. Entries
                                ' are written from index 0 on every call, so earlier contents of
                                ' objCells are replaced.
                                If intCust <> 0 Then
                                    For intRowCount = 0 To UBound(objCells, 1)
                                        If objCells(intRowCount) = strRange Then
                                            blnExists = True 'strRange already exists
                                            Exit For
                                        End If
                                    Next intRowCount
                                End If
                                ' The address is appended only if not already listed, so each cell
                                ' appears once even when it matches several others.
                                If Not blnExists Then
                                    ReDim Preserve objCells(intCust)
                                    objCells(intCust) = strRange
                                    intCust = intCust + 1
                                End If
                            End If
                        End If
Continue_Loop:
                    Next intColCount
                Next k
                ' The current cell is highlighted only if at least one later cell matched it.
                If blnFill Then
                    strRange = GetRange(i, j, 0, 0)
                    retValue = SetPattern(strRange, intPattern)
                    If intFontColor > 0 Then
                        retValue = SetFontColor(strRange, intFontColor)
                    End If
                    If intColor > 0 Then
                        retValue = SetColor(strRange, intColor)
                    End If
                    If blnArray Then
                        blnExists = False
                        If intCust <> 0 Then
                            For intRowCount = 0 To UBound(objCells, 1)
                                If objCells(intRowCount) = strRange Then
                                    blnExists = True
                                    Exit For
                                End If
                            Next intRowCount
                        End If
                        If Not blnExists Then
                            ReDim Preserve objCells(intCust)
                            objCells(intCust) = strRange
                            intCust = intCust + 1
                        End If
                    End If
                End If
            Next j
        Next i

        Return 1

ErrHandler:
        Return -4
    End Function

    Public Function HighlightMaxInCol(ByVal intStartRow As Integer, ByVal intEndRow As Integer, ByVal intMaxCol As ColType, Optional ByVal intPattern As PatternType = PatternType.xloPatternNone, Optional ByVal intFontColor As Integer = 0, Optional ByVal intColor As Integer = 0, Optional ByRef strCell As String = "") As Short
        'this function highlights the cell with the highest value in a column
        On Error Resume Next

        Dim i, intMaxRow As Integer
        Dim retValue As Short
        Dim dblValue As Double
        Dim strRange As String

        If IsExcelUp() = False Then Return -1

        objWorkbook.Activate()
        If Err.Number Then Return -2

        If intStartRow < 1 Or intStartRow > MAX_ROWS Then Return -3
        If intEndRow < 1 Or intEndRow > MAX_ROWS Then Return -3

        If intMaxCol < 1 Or intMaxCol > MAX_COLS Then Return -3

        On Error GoTo ErrHandler
        ' The first cell seeds the maximum and row. A non-numeric text cell makes the conversion
        ' or comparison fail, giving -4.
        dblValue = objWorksheet.Cells(intStartRow, intMaxCol).Value
        intMaxRow = intStartRow
        ' A strictly greater test keeps the earliest row on ties: values 3, 7, 7 in rows 2 to 4
        ' pick row 3. If intEndRow is not after intStartRow, the start cell is used.
        For i = (intStartRow + 1) To intEndRow
            If objWorksheet.Cells(i, intMaxCol).Value > dblValue Then
                dblValue = objWorksheet.Cells(i, intMaxCol).Value
                intMaxRow = i
            End If
        Next i

        strRange = GetRange(intMaxRow, intMaxCol, 0, 0)
        retValue = SetPattern(strRange, intPattern)

        If intFontColor > 0 Then retValue = SetFontColor(strRange, intFontColor)
        If intColor > 0 Then retValue = SetColor(strRange, intColor)
        ' strCell receives the highlighted address only on success; on error it is left unchanged.
        strCell = strRange
        Return 1

ErrHandler:
        Return -4
    End Function

    Public Function HighlightMaxInRow(ByVal intMaxRow As Integer, ByVal intStartCol As ColType, ByVal intEndCol As ColType, Optional ByVal intPattern As PatternType = PatternType.xloPatternNone, Optional ByVal intFontColor As Integer = 0, Optional ByVal intColor As Integer = 0, Optional ByRef strCell As String = "") As Short
        'this function highlights the cell with the highest value in a row
        On Error Resume Next

        Dim j, intMaxCol As Integer
        Dim retValue As Short
        Dim dblValue As Double
        Dim strRange As String

        If IsExcelUp() = False Then Return -1

        objWorkbook.Activate()
        If Err.Number Then Return -2

        If intMaxRow < 1 Or intMaxRow > MAX_ROWS Then Return -3

        If intStartCol < 1 Or intStartCol > MAX_COLS Then Return -3
        If intEndCol < 1 Or intEndCol > MAX_COLS Then Return -3

        On Error GoTo ErrHandler
        ' Works like HighlightMaxInCol but across columns of one row, so ties keep the leftmost
        ' column.
        dblValue = objWorksheet.Cells(intMaxRow, intStartCol).Value
        intMaxCol = intStartCol
        For j = (intStartCol + 1) To intEndCol
            If objWorksheet.Cells(intMaxRow, j).Value > dblValue Then
                dblValue = objWorksheet.Cells(intMaxRow, j).Value
                intMaxCol = j
            End If
        Next j

        strRange = GetRange(intMaxRow, intMaxCol, 0, 0)
        retValue = SetPattern(strRange, intPattern)

        If intFontColor > 0 Then retValue = SetFontColor(strRange, intFontColor)
        If intColor > 0 Then retValue = SetColor(strRange, intColor)

        strCell = strRange
        Return 1
ErrHandler:
        Return -4

    End Function

#End Region

End Class
