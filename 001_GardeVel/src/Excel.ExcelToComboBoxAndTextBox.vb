' Copies worksheet cells from the shared objWorkbook and objWorksheet into a combo box, a text box
' or an array, and reports a Short status where 1 means success and negative values mark the stage
' that failed. Each function first calls IsExcelUp, then activates objWorkbook and checks Err. The
' cell-walking functions then check the starting cell and step through intItems cells in one
' direction. Each cell is read as its formatted Text, or as its raw Value when blnCellValue is
' set, and is trimmed before the empty test.
Option Compare Text

Imports ADODB

Partial Public Class Excel

    'Private vars related to Excel
    'To combobox
    Overloads Function ExcelToComboBox(ByVal cb As Object, ByVal intRow As Integer, ByVal intCol As ColType, ByVal intItems As Integer, Optional ByVal intDirection As DirectionType = DirectionType.xloDown, Optional ByVal blnStopAtEmptyCell As Boolean = False, Optional ByVal blnIgnoreEmptyCell As Boolean = False, Optional ByVal strSelectItem As String = "", Optional ByVal blnCellValue As Boolean = False) As Short
        Dim intCount As Integer
        Dim strReturn As String
        'Check if Excel is up
        On Error Resume Next
        If Not IsExcelUp() Then
            ExcelToComboBox = -1
            Exit Function
        End If
        'Activate workbook first (in case user toggle it to the back)
        objWorkbook.Activate()
        ' Resume Next is still active here, so a failed Activate shows up only as a nonzero
        ' Err.Number.
        If Err.Number Then
            ExcelToComboBox = -2
            Exit Function
        End If
        ' Only the starting cell is checked. A later step that lands off the sheet makes Cells
        ' raise an error, which SubError turns into -4.
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            ExcelToComboBox = -3
            Exit Function
        End If
        ' A direction outside 0 to 3 falls back to moving down.
        If intDirection < 0 Or intDirection > 3 Then
            intDirection = DirectionType.xloDown
        End If
        On Error GoTo SubError
        ' For example, intRow 5, intItems 3 and direction down read rows 5, 6 and 7. If intItems
        ' is below 1, the loop is skipped and the function still returns 1.
        For intCount = 1 To intItems
            If blnCellValue Then
                strReturn = Trim(objWorksheet.Cells(intRow, intCol).Value)
            Else
                strReturn = Trim(objWorksheet.Cells(intRow, intCol).Text)
            End If
            ' The stop test runs before the ignore test, so blnStopAtEmptyCell wins when both
            ' flags are set. With neither flag, empty cells are added as blank items.
            If blnStopAtEmptyCell And (strReturn = "") Then
                Exit For
            End If
            If blnIgnoreEmptyCell And (strReturn = "") Then
            Else
                cb.Items.Add(strReturn)
            End If
            Select Case intDirection
                Case DirectionType.xloDown
                    intRow = intRow + 1
                Case DirectionType.xloUp
                    intRow = intRow - 1
                Case DirectionType.xloLeft
                    intCol = intCol - 1
                Case DirectionType.xloRight
                    intCol = intCol + 1
            End Select
        Next intCount
        ' The text is assigned whether or not it matches a loaded item.
        If Len(strSelectItem) Then
            cb.Text = strSelectItem
        End If
        ExcelToComboBox = 1
        Exit Function
SubError:
        ExcelToComboBox = -4
        Exit Function
    End Function
    'To textbox
    Overloads Function ExcelToTextBox(ByVal tb As Object, ByVal intRow As Integer, ByVal intCol As ColType, ByVal intItems As Integer, Optional ByVal intDirection As DirectionType = DirectionType.xloDown, Optional ByVal blnStopAtEmptyCell As Boolean = False, Optional ByVal blnIgnoreEmptyCell As Boolean = False, Optional ByVal blnCellValue As Boolean = False) As Short
        Dim intCount As Integer
        Dim strTemp As String
        Dim strReturn As String
        'Check if Excel is up
        On Error Resume Next
        If Not IsExcelUp() Then
            ExcelToTextBox = -1
            Exit Function
        End If
        'Activate workbook first (in case user toggle it to the back)
        objWorkbook.Activate()
        If Err.Number Then
            ExcelToTextBox = -2
            Exit Function
        End If
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            ExcelToTextBox = -3
            Exit Function
        End If
        If intDirection < 0 Or intDirection > 3 Then
            intDirection = DirectionType.xloDown
        End If
        On Error GoTo SubError
        For intCount = 1 To intItems
            If blnCellValue Then
                strTemp = Trim(objWorksheet.Cells(intRow, intCol).Value)
            Else
                strTemp = Trim(objWorksheet.Cells(intRow, intCol).Text)
            End If
            ' If neither flag is set, an empty cell still adds a bare line break. Every kept line
            ' ends in vbCrLf, including the last one.
            If strTemp = "" Then
                If blnStopAtEmptyCell Then
                    Exit For
                Else
                    If blnIgnoreEmptyCell Then
                    Else
                        strReturn = strReturn & strTemp & vbCrLf
                    End If
                End If
            Else
                strReturn = strReturn & strTemp & vbCrLf
            End If
            Select Case intDirection
                Case DirectionType.xloDown
                    intRow = intRow + 1
                Case DirectionType.xloUp
                    intRow = intRow - 1
                Case DirectionType.xloLeft
                    intCol = intCol - 1
                Case DirectionType.xloRight
                    intCol = intCol + 1
            End Select
        Next intCount
        ' The control is written only after the whole walk. An error in the loop jumps past this
        ' line and leaves tb unchanged.
        tb.Text = strReturn
        ExcelToTextBox = 1
        Exit Function
SubError:
        ExcelToTextBox = -4
        Exit Function
    End Function
    'To array
    Function ExcelToArray(ByRef objArray As Object, ByVal strRange As String) As Short
        'Check if Excel is up
        On Error Resume Next
        If Not IsExcelUp() Then
            ExcelToArray = -1
            Exit Function
        End If
        'Activate workbook first (in case user toggle it to the back)
        objWorkbook.Activate()
        If Err.Number Then
            ExcelToArray = -2
            Exit Function
        End If
        On Error GoTo SubError
        ' VarType's name must be exactly Object, as it is for Nothing. A variable that already
        ' holds an array or a string gives a different name, and the result is -3.
        If VarType(objArray).ToString() = "Object" Then
            ' For a multi-cell range, Excel returns a two-dimensional 1-based array. For a single
            ' cell it returns a plain value.
            objArray = objWorksheet.Range(strRange).Value
            ExcelToArray = 1
        Else
            ExcelToArray = -3
        End If
        Exit Function
SubError:
        ExcelToArray = -4
        Exit Function
    End Function
    'To single dimension array with dimension expanded automatically
    Function ExcelToOneDArray(ByRef objArray As Object, ByVal intRow As Integer, ByVal intCol As ColType, ByVal intItems As Integer, Optional ByVal intDirection As DirectionType = DirectionType.xloDown, Optional ByVal blnStopAtEmptyCell As Boolean = False, Optional ByVal blnIgnoreEmptyCell As Boolean = False, Optional ByVal blnCellValue As Boolean = False) As Short
        Dim intCount As Integer
        Dim intItem As Integer
        Dim strReturn As String
        'Check if Excel is up
        On Error Resume Next
        If Not IsExcelUp() Then
            ExcelToOneDArray = -1
            Exit Function
        End If
        'Activate workbook first (in case user toggle it to the back)
        objWorkbook.Activate()
        If Err.Number Then
            ExcelToOneDArray = -2
            Exit Function
        End If
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            ExcelToOneDArray = -3
            Exit Function
        End If
        If intDirection < 0 Or intDirection > 3 Then
            intDirection = DirectionType.xloDown
        End If
        On Error GoTo SubError
        ' This uses the same VarType test as ExcelToArray, but rejection here gives -4, and any
        ' later error gives -5.
        If VarType(objArray).ToString() = "Object" Then
            intCount = 0
            For intItem = 1 To intItems
                If blnCellValue Then
                    strReturn = Trim(objWorksheet.Cells(intRow, intCol).Value)
                Else
                    strReturn = Trim(objWorksheet.Cells(intRow, intCol).Text)
                End If
                If blnStopAtEmptyCell And (strReturn = "") Then
                    Exit For
                End If
                If blnIgnoreEmptyCell And (strReturn = "") Then
                Else
                    ' The array grows by one slot only for each cell that is kept, so its length
                    ' equals the count kept. For example, cells "a", "", "b" with
                    ' blnIgnoreEmptyCell give objArray(0)="a" and objArray(1)="b". If no cell is
                    ' kept, objArray is left as it came in.
                    ReDim Preserve objArray(intCount)
                    If blnCellValue Then
                        ' The cell is read again instead of storing strReturn, so the element
                        ' holds the untrimmed Value or Text. Value keeps the cell's own type.
                        objArray(intCount) = objWorksheet.Cells(intRow, intCol).Value
                    Else
                        objArray(intCount) = objWorksheet.Cells(intRow, intCol).Text
                    End If
                    intCount = intCount + 1
                End If
                Select Case intDirection
                    Case DirectionType.xloDown
                        intRow = intRow + 1
                    Case DirectionType.xloUp
                        intRow = intRow - 1
                    Case DirectionType.xloLeft
                        intCol = intCol - 1
                    Case DirectionType.xloRight
                        intCol = intCol + 1
                End Select
            Next
            ' This returns 1 even when no element was added.
            ExcelToOneDArray = 1
        Else
            ExcelToOneDArray = -4
        End If
        Exit Function
SubError:
        ExcelToOneDArray = -5
        Exit Function
    End Function
End Class
