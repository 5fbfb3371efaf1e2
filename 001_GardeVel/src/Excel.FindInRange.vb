Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class Excel

    ''' <summary>
    ''' Returns 1 on success, -1 if Excel is not up, -2 if activation fails, -3 for a start cell off
    ''' the sheet, and -4 if a cell write fails.
    ''' </summary>
    Public Function FileListBoxToExcel(ByVal flb As Object, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal intDirection As DirectionType = DirectionType.xloDown, Optional ByVal blnSelectedOnly As Boolean = False) As Short
        On Error Resume Next

        Dim i As Integer

        'first be sure that Excel is up
        If Not IsExcelUp() Then
            FileListBoxToExcel = -1
            Exit Function
        End If
        'if it is, activate it
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            FileListBoxToExcel = -2
            Exit Function
        End If

        'initial params
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            FileListBoxToExcel = -3
            Exit Function
        End If
        ' An unknown direction falls back to down instead of failing.
        If intDirection < 0 Or intDirection > 3 Then
            intDirection = DirectionType.xloDown
        End If

        'init row/col count
        m_lngRows = 0
        m_lngCols = 0

        If blnSelectedOnly Then
            'get the filesin the listbox one by one
            For i = 0 To flb.SelectedItems.Count - 1
                objWorksheet.Cells(intRow, intCol).Value = flb.SelectedItems(i).ToString
                ' The start cell is checked only once, so moving up or left can walk off the
                ' sheet. A failed write ends the loop, and cells already written stay.
                If Err.Number <> 0 Then Exit For
                Select Case intDirection
                    Case DirectionType.xloDown
                        ' m_lngRows and m_lngCols record the size of the written block. For
                        ' example, 3 items down gives 3 rows by 1 column. An empty list leaves
                        ' both at 0.
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow + 1
                    Case DirectionType.xloRight
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol + 1
                    Case DirectionType.xloUp
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow - 1
                    Case DirectionType.xloLeft
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol - 1
                End Select
            Next i
        Else
            'get the filesin the listbox one by one
            For i = 0 To flb.Items.Count - 1
                objWorksheet.Cells(intRow, intCol).Value = flb.Items(i).ToString
                If Err.Number <> 0 Then Exit For
                Select Case intDirection
                    Case DirectionType.xloDown
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow + 1
                    Case DirectionType.xloRight
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol + 1
                    Case DirectionType.xloUp
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow - 1
                    Case DirectionType.xloLeft
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol - 1
                End Select
            Next i
        End If

        ' Err is still set from the failed write, so any write failure ends here.
        If Err.Number <> 0 Then
            FileListBoxToExcel = -4
            Exit Function
        End If

        FileListBoxToExcel = 1
    End Function

    ''' <summary>
    ''' Returns 1 and puts the first match's address in strCell. Returns -3 if nothing is found and
    ''' -4 on any error. Only the first match is selected.
    ''' </summary>
    Public Function FindInRange(ByVal strRange As String, ByVal strTextToFind As String, Optional ByVal blnCaseSensitive As Boolean = False, Optional ByVal intCellData As CellDataType = CellDataType.xloValues, Optional ByVal intCellPart As CellPartType = CellPartType.xloPart, Optional ByRef strCell As String = "") As Short
        On Error Resume Next
        Dim strFirstRange As String

        'first be sure that Excel is up
        If Not IsExcelUp() Then
            FindInRange = -1
            Exit Function
        End If
        'if it is, activate it
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            FindInRange = -2
            Exit Function
        End If

        ' From here on, any failure in Find or Select, such as a bad range string, jumps to Finish
        ' and returns -4.
        On Error GoTo Finish

        With objWorksheet.Range(strRange)
            objRange = .Find(strTextToFind, MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)

            If Not objRange Is Nothing Then
                strFirstRange = objRange.Address()
                objWorksheet.Range(strFirstRange).Select()
                strCell = strFirstRange
                ' Clears the shared range reference once the address has been read.
                objRange = Nothing
            Else
                FindInRange = -3
                Exit Function
            End If
        End With

        FindInRange = 1
        Exit Function

Finish:
        FindInRange = -4
        Exit Function

    End Function

    ''' <summary>
    ''' Returns the number of matches, or -1 if Excel is not up, -2 if activation fails, -3 for a
    ''' bad objCells type, and -4 both for no match and for any error.
    ''' </summary>
    Public Function FindInRangeAndHighlight(ByVal strRange As String, ByVal strTextToFind As String, ByRef objCells As Object, Optional ByVal blnCaseSensitive As Boolean = False, Optional ByVal intPattern As PatternType = PatternType.xloPatternGray50, Optional ByVal intCellData As CellDataType = CellDataType.xloValues, Optional ByVal intCellPart As CellPartType = CellPartType.xloPart) As Integer
        On Error Resume Next
        Dim strFirstRange As String

        'first be sure that Excel is up
        If Not IsExcelUp() Then
            FindInRangeAndHighlight = -1
            Exit Function
        End If
        'if it is, activate it
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            FindInRangeAndHighlight = -2
            Exit Function
        End If

        ' Only an Object or an object array is accepted. An object array's VarType combines Array
        ' with Object, which has no enum name, so ToString yields the number instead.
        If VarType(objCells).ToString() = "Object" Or VarType(objCells).ToString() = "8201" Then
        Else
            FindInRangeAndHighlight = -3
            Exit Function

        End If

        On Error GoTo Finish

        Dim cntCells As Integer = 0

        'read the helper - for objCells pass a new object, eg. new object[0] or message will be raised!
        With objWorksheet.Range(strRange)
            objRange = .Find(strTextToFind, MatchCase:=blnCaseSensitive, LookIn:=intCellData, LookAt:=intCellPart)

            'if the found range is not an object variable...
            If Not objRange Is Nothing Then
                'assign the first Range's address to the strFirst variable
                strFirstRange = objRange.Address()
                ' The array grows by one slot per match, so its length always equals cntCells.
                ReDim Preserve objCells(cntCells)
                objCells(cntCells) = strFirstRange
                cntCells += 1
                Do
                    ' Shading comes before FindNext so the first match is shaded as well as every
                    ' later one.
                    objRange.Interior.Pattern = intPattern
                    objRange = .FindNext(objRange)

                    'and where they new range still exists and it stay at 
                    'the first case, finish searching and quit do loop
                    'add to the cells collection array the new address found
                    If objRange Is Nothing Or strFirstRange = objRange.Address Then
                        objRange = Nothing
                        Exit Do
                    Else
                        ReDim Preserve objCells(cntCells)
                        objCells(cntCells) = objRange.Address()
                        cntCells += 1
                    End If

                Loop 'second and other succesive instances

            Else 'first instance search
                'no cells found
                'return an error code
                FindInRangeAndHighlight = -4
                Exit Function
            End If
        End With

        FindInRangeAndHighlight = cntCells

        Exit Function

Finish:
        FindInRangeAndHighlight = -4
        Exit Function

    End Function

End Class
