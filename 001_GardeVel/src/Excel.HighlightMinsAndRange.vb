' Marks the lowest-value cell in each run of equal group labels down a worksheet, and formats any
' given range, using the SetPattern, SetFontColor and SetColor helpers on the open workbook. Both
' functions activate objWorkbook first and return a Short status: 1 on success, negative codes for
' setup, argument or runtime failures. Text comparison makes the group-label tests
' case-insensitive.
Option Compare Text
Imports ADODB

Partial Public Class Excel

#Region " Fill Excel "

    ''' <summary>
    ''' Tracks the row holding the current group's minimum, formatting it when the label changes or
    ''' a blank ends the data; e.g. labels A,A,B with values 5,3,7 from row 2, then a blank, marks
    ''' rows 3 and 4.
    ''' </summary>
    Function HighlightMins(ByVal intStartRow As Integer, ByVal intGroupCol As ColType, ByVal intMinCol As ColType, Optional ByVal intPattern As PatternType = PatternType.xloPatternNone, Optional ByVal intFontColor As Integer = 0, Optional ByVal intColor As Integer = 0, Optional ByRef objCells As Object = Nothing) As Short
        Dim booAdd As Boolean
        Dim i As Integer
        ' Errors are ignored here so an Activate failure can be read from Err.Number.
        On Error Resume Next
        If Not IsExcelUp() Then Return -1

        objWorkbook.Activate()
        If Err.Number Then Return -2

        If intStartRow < 1 Or intStartRow > MAX_ROWS Then Return -3
        If intGroupCol < 1 Or intGroupCol > MAX_COLS Then Return -3
        If intMinCol < 1 Or intMinCol > MAX_COLS Then Return -3

        ' From here any runtime error returns -4.
        On Error GoTo nowincol
        ' Only when VarType reports Object is each formatted range string appended to objCells,
        ' growing it one slot at a time.
        If VarType(objCells).ToString = "Object" Then booAdd = True

        Dim ret As Short
        Dim doubValue As Double
        Dim strRange As String
        Dim intStartGroup As Integer
        Dim strStartText As String

        doubValue = objWorksheet.Cells(intStartRow, intMinCol).Value
        intStartGroup = intStartRow
        strStartText = objWorksheet.Cells(intStartRow, intGroupCol).Value
        For intI As Integer = intStartRow + 1 To MAX_ROWS
            ' A blank label ends the scan after the final group's minimum is formatted.
            If CStr(objWorksheet.Cells(intI, intGroupCol).Value) = "" Then
                strRange = GetRange(intStartGroup, intMinCol, 0, 0)
                ret = SetPattern(strRange, intPattern)
                If intFontColor > 0 Then ret = SetFontColor(strRange, intFontColor)
                If intColor > 0 Then ret = SetColor(strRange, intColor)
                If booAdd Then
                    ReDim Preserve objCells(0 To i)
                    objCells(i) = strRange
                    i = i + 1
                    Exit For
                Else
                    Exit For
                End If
            Else
                ' A new label flushes the previous group and restarts tracking at row intI.
                If objWorksheet.Cells(intI, intGroupCol).Value <> strStartText Then
                    strStartText = objWorksheet.Cells(intI, intGroupCol).Value
                    strRange = GetRange(intStartGroup, intMinCol, 0, 0)
                    ret = SetPattern(strRange, intPattern)
                    If intFontColor > 0 Then ret = SetFontColor(strRange, intFontColor)
                    If intColor > 0 Then ret = SetColor(strRange, intColor)

                    doubValue = objWorksheet.Cells(intI, intMinCol).Value
                    intStartGroup = intI

                    If booAdd Then
                        ReDim Preserve objCells(0 To i)
                        objCells(i) = strRange
                        i = i + 1
                    End If
                End If
            End If
            ' Strict comparison keeps the first row among tied minimums.
            If objWorksheet.Cells(intI, intMinCol).Value < doubValue Then
                doubValue = objWorksheet.Cells(intI, intMinCol).Value
                intStartGroup = intI
            End If
        Next intI
        Return 1
nowincol:
        Return -4
    End Function

    Function HighlightRange(ByVal strRange As String, Optional ByVal intPattern As PatternType = PatternType.xloPatternNone, Optional ByVal intFontColor As Integer = 0, Optional ByVal intColor As Integer = 0) As Short

        On Error Resume Next
        If Not IsExcelUp() Then Return -1

        objWorkbook.Activate()
        If Err.Number Then Return -2

        On Error GoTo nowincol
        Dim ret As Short
        ret = SetPattern(strRange, intPattern)
        If intFontColor > 0 Then ret = SetFontColor(strRange, intFontColor)
        ' A zero color leaves that existing color unchanged.
        If intColor > 0 Then ret = SetColor(strRange, intColor)
        Return 1
nowincol:
        Return -3
    End Function
#End Region
End Class
