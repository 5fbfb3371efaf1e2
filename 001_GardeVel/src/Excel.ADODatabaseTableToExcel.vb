Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class Excel



    ''' <summary>
    ''' Returns 1 on success, -1 if Excel is not running, -2 if the workbook cannot be activated, -3
    ''' for a start cell outside the sheet, -4 if the connection fails, -5 if the query fails and -6
    ''' for any later failure.
    ''' </summary>
    Function ADODatabaseTableToExcel(ByVal strDSN As String, ByVal strSQL As String, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal, Optional ByVal strUserID As String = "", Optional ByVal strPassword As String = "", Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        On Error Resume Next

        Dim strConnect As String
        Dim objRecords As Object
        Dim objDatabase As Object
        Dim objValues(,) As Object
        Dim i As Integer
        Dim j As Integer

        If Not IsExcelUp() Then
            ADODatabaseTableToExcel = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            ADODatabaseTableToExcel = -2
            Exit Function
        End If

        ' The start cell must lie within the worksheet limits of 65536 rows and 256 columns.
        If ((intRow < 1) Or (intCol < 1) Or (intRow > MAX_ROWS) Or (intCol > MAX_COLS)) Then
            ADODatabaseTableToExcel = -3
            Exit Function
        End If

        ' Any display value other than 0 or 1 falls back to normal layout.
        If ((intDisplay < 0) Or (intDisplay > 1)) Then intDisplay = DisplayType.xloNormal

        objDatabase = CreateObject("ADODB.Connection")

        strConnect = "DSN=" & strDSN & ";UID=" & strUserID & ";PWD=" & strPassword & ";"

        objDatabase.Open(strConnect)
        If Err.Number <> 0 Then
            ADODatabaseTableToExcel = -4
            Exit Function
        End If

        objRecords = CreateObject("ADODB.Recordset")
        ' A client-side cursor makes RecordCount return the real count, which the ReDim calls
        ' below depend on. A forward-only server cursor can report -1 instead.
        objRecords.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        objRecords.CacheSize = 20
        objRecords.Open(strSQL, objDatabase, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        If Err.Number <> 0 Then
            objDatabase.Close()
            objDatabase = Nothing
            ADODatabaseTableToExcel = -5
            Exit Function
        End If
        ' Up to here Resume Next lets each step return its own code. From here every error jumps
        ' to L0 and returns -6.
        On Error GoTo L0

        If intDisplay = DisplayType.xloTranspose Then

            If blnIncludeHeadings Then
                ' With headings, row 0 of the array holds field names and records start at row 1.
                ' For example, 3 records of 4 fields give objValues(3, 3), a 4 by 4 array.
                j = 1
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.RecordCount. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                ReDim objValues(objRecords.RecordCount, objRecords.Fields.Count - 1)
                For i = 0 To objRecords.Fields.Count - 1
                    'UPGRADE_WARNING: Couldn't resolve default property of object objValues(0, i). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    objValues(0, i) = objRecords.Fields(i).Name
                Next

            Else
                ' Without headings, records start at row 0, so the array holds exactly RecordCount
                ' rows.
                j = 0
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.RecordCount. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                ReDim objValues(objRecords.RecordCount - 1, objRecords.Fields.Count - 1)
            End If

            'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.EOF. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Do While Not objRecords.EOF
                For i = 0 To objRecords.Fields.Count - 1
                    'UPGRADE_WARNING: Couldn't resolve default property of object objValues(j, i). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.Fields().Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    objValues(j, i) = objRecords.Fields(i).Value
                Next
                ' This runs once per record, so with headings the last record lands at index
                ' RecordCount, the array's upper bound.
                j = j + 1
                objRecords.MoveNext()
            Loop

            ' Only a result of 1 counts as success.
            i = TwoDArrayToExcel(objValues, intRow, intCol, DisplayType.xloTranspose, False)
            If i <> 1 Then
                ADODatabaseTableToExcel = -6
                Exit Function
            End If

        Else

            Dim iExcelRow As Integer
            Dim iExcelCol As Integer

            iExcelRow = intRow
            iExcelCol = intCol

            If blnIncludeHeadings Then
                For i = 0 To objRecords.Fields.Count - 1
                    'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    objWorksheet.Cells(iExcelRow, iExcelCol).Value = objRecords.Fields(i).Name
                    iExcelCol = iExcelCol + 1
                Next
                ' Data goes one row below the headings, starting again at the original column.
                iExcelRow = iExcelRow + 1
                iExcelCol = intCol
            End If

            ' Version 8 and earlier take the GetRows path instead of CopyFromRecordset.
            If excelVersion > 8 Then

                ' These keep the size of the block written here, including the heading row. Only
                ' this path sets them.
                m_lngRows = objRecords.RecordCount 'use once recordset.recordcount support is built into Access97
                m_lngCols = objRecords.Fields.Count

                If blnIncludeHeadings Then m_lngRows = m_lngRows + 1

                'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells().CopyFromRecordset. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objWorksheet.Cells(iExcelRow, iExcelCol).CopyFromRecordset(objRecords)

            Else
                ' GetRows returns an array indexed by field first and record second, the reverse
                ' of the array built in the transposed branch.
                objValues = objRecords.GetRows()
                i = TwoDArrayToExcel(objValues, iExcelRow, iExcelCol, DisplayType.xloTranspose, False)
                If i <> 1 Then
                    ADODatabaseTableToExcel = -6
                    Exit Function
                End If

            End If
        End If

        objRecords.Close()
        objDatabase.Close()
        objRecords = Nothing
        objDatabase = Nothing
        ADODatabaseTableToExcel = 1
        Exit Function

' Both objects were opened before the handler was armed, so closing them here always has something
' to close.
L0:

        objRecords.Close()
        objDatabase.Close()
        objRecords = Nothing
        objDatabase = Nothing

        ADODatabaseTableToExcel = -6

    End Function

	''' <summary>
	''' Returns 1 on success, -1 if the connection fails, -2 if the query fails and -3 for any later
	''' failure.
	''' </summary>
	Function ADODatabaseTableToTextFile(ByVal strDSN As String, ByVal strSQL As String, ByVal strTextFile As String, Optional ByVal strUserID As String = "", Optional ByVal strPassword As String = "", Optional ByVal blnIncludeHeadings As Boolean = False, Optional ByVal strDelimiter As String = "", Optional ByVal blnQuotes As Boolean = False) As Short
        On Error Resume Next

        Dim strConnect As String
        Dim intFile As Integer
        Dim objRecords As Object
        Dim objDatabase As Object
        Dim objTotal As New System.Text.StringBuilder
        Dim i As Integer

        objDatabase = CreateObject("ADODB.Connection")

        strConnect = "DSN=" & strDSN & ";UID=" & strUserID & ";PWD=" & strPassword & ";"

        objDatabase.Open(strConnect)

        If Err.Number <> 0 Then
            ADODatabaseTableToTextFile = -1
            Exit Function
        End If

        objRecords = CreateObject("ADODB.Recordset")
        objRecords.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        objRecords.CacheSize = 20
        objRecords.Open(strSQL, objDatabase, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        If Err.Number <> 0 Then
            objDatabase.Close()
            objDatabase = Nothing
            ADODatabaseTableToTextFile = -2
            Exit Function
        End If
        On Error GoTo L0

        intFile = FreeFile()
        ' Output mode creates the file or overwrites an existing one.
        FileOpen(intFile, strTextFile, OpenMode.Output)

        If blnIncludeHeadings Then
            ' The loop stops one field short so the last field is written without a trailing
            ' delimiter. On exit i equals Fields.Count - 1, and the step below uses it for that
            ' last field. For example, with 3 fields the loop covers 0 and 1 and leaves i at 2.
            ' With a single field the loop does not run and i stays 0.
            For i = 0 To objRecords.Fields.Count - 2
                If blnQuotes Then
                    objTotal.Append(""""c)
                    'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    objTotal.Append(objRecords.Fields(i).Name)
                    objTotal.Append(""""c)
                    objTotal.Append(strDelimiter)
                Else
                    'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    objTotal.Append(objRecords.Fields(i).Name)
                    objTotal.Append(strDelimiter)
                End If
            Next

            If blnQuotes Then
                objTotal.Append(""""c)
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objTotal.Append(objRecords.Fields(i).Name)
                objTotal.Append(""""c)
            Else
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objTotal.Append(objRecords.Fields(i).Name)
            End If

            PrintLine(intFile, objTotal.ToString())
            ' Clearing the builder lets the data rows reuse it.
            objTotal.Length = 0
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.EOF. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Do While Not objRecords.EOF
            ' This uses the same last-field split as the heading row, so data columns line up with
            ' the headings.
            ' A Null field is written empty, and a quote inside a quoted value is doubled.
            For i = 0 To objRecords.Fields.Count - 2
                If blnQuotes Then
                    objTotal.Append(""""c)
                    'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    objTotal.Append(Replace(CStr(objRecords.Fields(i).Value & ""), """", """"""))
                    objTotal.Append(""""c)
                    objTotal.Append(strDelimiter)
                Else
                    'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    objTotal.Append(CStr(objRecords.Fields(i).Value & ""))
                    objTotal.Append(strDelimiter)
                End If
            Next

            If blnQuotes Then
                objTotal.Append(""""c)
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objTotal.Append(Replace(CStr(objRecords.Fields(i).Value & ""), """", """"""))
                objTotal.Append(""""c)
            Else
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecords.Fields(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                objTotal.Append(CStr(objRecords.Fields(i).Value & ""))
            End If

            PrintLine(intFile, objTotal.ToString())
            objTotal.Length = 0

            objRecords.MoveNext()
        Loop

        FileClose(intFile)
        objRecords.Close()
        objDatabase.Close()
        objRecords = Nothing
        objDatabase = Nothing
        objTotal = Nothing
        ADODatabaseTableToTextFile = 1
        Exit Function


L0:

        FileClose(intFile)
        objRecords.Close()
        objDatabase.Close()
        objRecords = Nothing
        objDatabase = Nothing
        objTotal = Nothing
        ADODatabaseTableToTextFile = -3

    End Function

    Function DeleteRange(ByVal strRange As String) As Short
        On Error Resume Next
        If Not IsExcelUp() Then
            DeleteRange = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            DeleteRange = -2
            Exit Function
        End If

        ' Cells to the right of the range move left to fill the gap.
        objWorksheet.Range(strRange).Delete(Shift:=-4159) 'xlShiftToLeft

        ' Returns -1 if Excel is not running, -2 if activation fails, -3 if the delete fails and 1
        ' on success.
        If Err.Number <> 0 Then
            DeleteRange = -3
            Exit Function
        End If
        DeleteRange = 1
        Exit Function

    End Function

End Class
