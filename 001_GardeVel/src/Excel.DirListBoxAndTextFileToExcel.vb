Option Compare Text

Partial Public Class Excel

    Public Function FileListBoxToOneDArray(ByVal flb As Object, ByRef objArray As Object, Optional ByVal blnSelectedOnly As Boolean = False) As Int16

        'Converts contents of file list box to a one-dimensional array
        'See documentation for return values

        On Error GoTo GotError

        Dim strType As String
        Dim i As Integer
        Dim j As Integer

        'Get type of second variable
        strType = VarType(objArray).ToString()
        ' The array is filled only when VarType reports Object; anything else returns -1.
        If strType <> "Object" Then
            Return -1
        End If

        j = 0
        If blnSelectedOnly Then
            'Add selected items in file list box to array
            For i = 0 To flb.SelectedItems.Count - 1
                ' The array grows one slot per item. With no items objArray is left untouched and
                ' 1 is still returned.
                ReDim Preserve objArray(j)
                objArray(j) = flb.SelectedItems(i).ToString()
                j = j + 1
            Next
        Else
            'Add all items in file list box to array
            For i = 0 To flb.Items.Count - 1
                ReDim Preserve objArray(j)
                objArray(j) = flb.Items(i).ToString()
                j = j + 1
            Next
        End If

        FileListBoxToOneDArray = 1
        Exit Function

GotError:

        ' Any error returns -2, and objArray may already hold some items.
        FileListBoxToOneDArray = -2

    End Function

    Public Function DirListBoxToExcel(ByVal dlb As Object, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal intDirection As DirectionType = DirectionType.xloDown, Optional ByVal blnSelectedOnly As Boolean = False) As Int16

        'Displays contents of directory list box in Excel
        'See documentation for other return values

        On Error Resume Next

        Dim i As Integer

        'Initialize
        If Not IsExcelUp() Then
            DirListBoxToExcel = -1
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            DirListBoxToExcel = -2
            Exit Function
        End If
        ' Only the starting cell is checked. Filling up or left can step to row or column 0, which
        ' raises an error, stops the loop and returns -4.
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            DirListBoxToExcel = -3
            Exit Function
        End If
        ' A direction outside 0 to 3 falls back to filling downward.
        If intDirection < 0 Or intDirection > 3 Then
            intDirection = DirectionType.xloDown
        End If
        If blnSelectedOnly Then
            ' Writes one cell and leaves the block size counters unchanged.
            objWorksheet.Cells(intRow, intCol).Value = dlb.SelectedItem().ToString()
        Else
            ' These record the size of the filled block. For example, three items going down give
            ' 3 rows by 1 column. The counts only grow after a write succeeds.
            m_lngRows = 0
            m_lngCols = 0
            'For each item in dlb
            For i = 0 To dlb.Items.Count - 1
                'Add to Excel
                objWorksheet.Cells(intRow, intCol).Value = dlb.Items(i).ToString()
                If Err.Number <> 0 Then Exit For
                Select Case intDirection
                    Case DirectionType.xloDown
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow + 1
                    Case DirectionType.xloUp
                        m_lngCols = 1
                        m_lngRows = m_lngRows + 1
                        intRow = intRow - 1
                    Case DirectionType.xloLeft
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol - 1
                    Case DirectionType.xloRight
                        m_lngRows = 1
                        m_lngCols = m_lngCols + 1
                        intCol = intCol + 1
                End Select
            Next 'i
        End If

        If Err.Number <> 0 Then
            DirListBoxToExcel = -4
            Exit Function
        End If

        DirListBoxToExcel = 1

    End Function

    Public Function DirListBoxToOneDArray(ByVal dlb As Object, ByRef objArray As Object) As Int16

        'Converts contents of directory list box to a one-dimensional array
        'See documentation for return values

        On Error GoTo GotError

        Dim strType As String
        Dim i As Integer

        'Get type of second variable
        strType = VarType(objArray).ToString()
        If strType <> "Object" Then
            DirListBoxToOneDArray = -1
            Exit Function
        End If

        'Add all items in dlb to array
        ReDim objArray(dlb.Items.Count - 1)
        For i = 0 To dlb.Items.Count - 1
            objArray(i) = dlb.Items(i).ToString()
        Next
        DirListBoxToOneDArray = 1
        Exit Function

GotError:

        DirListBoxToOneDArray = -2

    End Function

    Public Function TextFileToExcel(ByVal strTextFile As String, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal strDelimiter As String = "", Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal, Optional ByVal blnRemoveQuotes As Boolean = False) As Int16

        'Displays contents of text file in Excel. The text file is assumed to be comma delimited
        'or delimited with a character specified by strDelimiter. See documentation for other
        'return values

        On Error Resume Next

        Dim strLine As String
        Dim strChar As String
        Dim strItem As String

        Dim aryFields(,) As Object
        Dim k As Integer
        Dim intCount As Short
        Dim intMaxCount As Short
        Dim intFileNum As Integer
        Dim lngRows As Integer
        Dim intTempRetVal As Short

        'Initialize
        If Not IsExcelUp() Then
            TextFileToExcel = -1
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            TextFileToExcel = -2
            Exit Function
        End If
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            TextFileToExcel = -3
            Exit Function
        End If
        intFileNum = FreeFile()
        FileOpen(intFileNum, strTextFile, OpenMode.Input)
        If Err.Number <> 0 Then
            TextFileToExcel = -4
            Exit Function
        End If
        If intDisplay < 0 Or intDisplay > 1 Then
            intDisplay = DisplayType.xloNormal
        End If
        If Len(strDelimiter) = 0 Then strDelimiter = ","

        ' From here on, any error goes to GotError, which closes the file. Errors before this
        ' point are caught through Err.Number and an early return.
        On Error GoTo GotError

        'First, determine number of cells required
        lngRows = 0
        intMaxCount = 0
        Do Until EOF(intFileNum)
            strLine = LineInput(intFileNum)
            intCount = 0
            For k = 1 To Len(strLine)
                strChar = Mid(strLine, k, 1)
                ' This compares one character at a time, so only a one-character delimiter can
                ' ever match. Option Compare Text makes a letter delimiter match either case.
                If strChar = strDelimiter Then
                    intCount = intCount + 1
                End If
            Next
            If intCount > intMaxCount Then
                'Found new maximum
                intMaxCount = intCount
            End If
            lngRows = lngRows + 1
        Loop
        FileClose(intFileNum)
        ' Columns are the highest delimiter count plus one. For example, the rows "a,b,c" and "d"
        ' give 2 rows by 3 columns, and shorter rows leave their trailing cells empty.
        ReDim aryFields(lngRows - 1, intMaxCount)

        'Add the file contents to array, based on lngRows and intMaxCount above
        FileOpen(intFileNum, strTextFile, OpenMode.Input)
        strItem = ""
        lngRows = 0
        Do Until EOF(intFileNum)
            strLine = LineInput(intFileNum)
            ' Appending a delimiter makes the last field get stored. Without it "a,b" would store
            ' only "a". A line already ending in the delimiter keeps its trailing empty field
            ' dropped.
            If Right(strLine, 1) <> strDelimiter Then strLine = strLine & strDelimiter
            intCount = 0
            For k = 1 To Len(strLine)
                strChar = Mid(strLine, k, 1)
                If strChar = strDelimiter Then

                    'Note: This option not fully supported as there is no currently no way to tell the
                    'difference between a quoted value and a non-quoted one. Is shelved for this reason.

                    If blnRemoveQuotes Then
                        ' Quotes are stripped only when an item both starts and ends with one, so
                        ' "x" becomes x. A delimiter inside quotes still splits the field.
                        If Left(strItem, 1) = """" And Right(strItem, 1) = """" Then
                            strItem = Mid(strItem, 2, Len(strItem) - 2)
                        End If
                    End If

                    aryFields(lngRows, intCount) = strItem
                    intCount = intCount + 1
                    strItem = ""
                Else
                    strItem = strItem & strChar
                End If
            Next
            lngRows = lngRows + 1
        Loop
        FileClose(intFileNum)

        'Add cells to Excel
        intTempRetVal = TwoDArrayToExcel(aryFields, intRow, intCol, intDisplay, False)
        If intTempRetVal = 1 Then
            TextFileToExcel = 1
        Else
            ' Every failure code from TwoDArrayToExcel is reported as -5.
            TextFileToExcel = -5
        End If

        Exit Function

GotError:

        'Close text file and return error code
        FileClose(intFileNum)
        TextFileToExcel = -5

    End Function

End Class
