Option Compare Text
Option Strict Off
Option Explicit On

Imports ADODB

Partial Public Class Excel
    
    Public Function ExcelToDictionary(ByVal dt As Object, ByVal intStartRow As Integer, ByVal intStartCol As ColType, _
        ByVal intEndRow As Integer, Optional ByVal blnStopAtEmptyRow As Boolean = False, Optional ByVal blnIgnoreEmptyRow As Boolean = False, _
        Optional ByVal blnCellValue As Boolean = False) As Short
        '-------------------------------------------------------------------------------
        'Function name: ExcelToDictionary
        'Purpose      : To put the contents of a Excel workbook into a Dictionary object
        'Parameters   : *dt             - A dictionary object
        '               intStartRow     - An integer to indicate the starting row (1-based)
        '               intStartCol     - An integer to indicate the starting column (A to BZ)
        '               intEndRow       - An integer to indicate the ending row (1-based)
        '               blnStopAtEmptyRow
        '                               - A boolean flag to indicate whether to stop when
        '                                 encountered an empty row
        '               blnIgnoreEmptyRow 
        '                               - A boolean flag to indicate whether to insert 
        '                                 empty row(s) into the recordset
        '               blnCellValue    - A boolean flag to indicate whether to use the 
        '                                 value of the cell instead of the display text.
        'Return Value : 1   - Successful
        '               -1  - Excel is not up
        '               -2  - Excel workbook is not active
        '               -3  - Invalid row/col number
        '               -4  - Invalid passed parameters
        '
        'Created      : 20.11.2000
        '
        '-------------------------------------------------------------------------------
        
        On Error Resume Next

        Dim intRow As Integer
        Dim intCol As Integer
        Dim blnOK As Boolean

        'Check whether Excel is up
        If IsExcelUp() = False Then
            ' Nothing has been read or changed when this code is returned.
            ExcelToDictionary = -1
            Exit Function
        End If

        'Check to make sure the workbook is active
        objWorkbook.Activate()
        ' This is non-zero only because Resume Next is still in effect; a workbook that cannot be
        ' activated gives -2.
        If Err.Number <> 0 Then
            ExcelToDictionary = -2
            Exit Function
        End If

        'Check whether valid Start Column and Start Row is given
        If intStartRow < 1 Or intStartCol < 1 Or (intStartRow > MAX_ROWS) Or (intStartCol > MAX_COLS) Then
            ExcelToDictionary = -3
            Exit Function
        End If

        ' From here any COM error, including dt.Add rejecting a key it already holds, jumps to
        ' ExErr; before this, Resume Next lets Err.Number be tested by hand.
        On Error GoTo ExErr
        ' If intEndRow is below intStartRow the loop never runs and 1 is returned with nothing
        ' added.
        For intRow = intStartRow To intEndRow
            ' blnOK stays True only for a blank row; the first non-blank cell clears it.
            blnOK = True
            ' Only the key column and the value column are tested, so a row is blank when both
            ' intStartCol and intStartCol + 1 trim to empty text.
            For intCol = intStartCol To intStartCol + 1
                If blnCellValue Then
                    'Check for blank row
                    If (Len(Trim(objWorksheet.Cells(intRow, intCol).Value)) <> 0) Then
                        blnOK = False
                        Exit For
                    End If
                Else
                    'Check for blank row
                    If (Len(Trim(objWorksheet.Cells(intRow, intCol).Text)) <> 0) Then
                        blnOK = False
                        Exit For
                    End If
                End If
            Next

            'Stop at the first empty row if specified
            If blnStopAtEmptyRow And blnOK Then
                Exit For
            End If

            'Ignore any empty row if specified
            If blnIgnoreEmptyRow And blnOK Then
                Continue For
            End If
               
            ' With blnCellValue the key is the raw cell value while the dictionary value is always
            ' converted to a string.
            If blnCellValue Then
                'Get the value of the cells
                dt.Add(objWorksheet.Cells(intRow, intStartCol).Value(), CStr(objWorksheet.Cells(intRow, intStartCol + 1).Value()))
            Else
                'Get the display text of the cells
                dt.Add(objWorksheet.Cells(intRow, intStartCol).Text(), CStr(objWorksheet.Cells(intRow, intStartCol + 1).Text()))
            End If
        Next intRow

        'Return success flag
        ExcelToDictionary = 1
        Exit Function

ExErr:
        ' Pairs added before the failing row stay in dt; nothing is undone here.
        ExcelToDictionary = -4

    End Function
    
    Public Function ExcelToADORecordset(ByVal objConn As Object, ByVal objRecd As Object, ByVal intStartRow As Integer, ByVal intStartCol As ColType, _
        ByVal intEndRow As Integer, ByVal intEndCol As ColType, Optional ByVal blnStopAtEmptyRow As Boolean = False, _
        Optional ByVal blnIgnoreEmptyRow As Boolean = False, _
        Optional ByVal blnOverwrite As Boolean = False, Optional ByVal blnCellValue As Boolean = False) As Short
        '--------------------------------------------------------------------------
        'Function name: ExcelToADORecordset
        'Purpose      : To put the contents of a Excel workbook into a ADO recordset
        'Parameters   : *objConn        - A ADO connection object
        '               *objRecd        - A ADO recordset object
        '               intStartRow     - An integer to indicate the starting row (1-based)
        '               intStartCol     - An integer to indicate the starting column (A to BZ)
        '               intEndRow       - An integer to indicate the ending row (1-based)
        '               intEndCol       - An integer to indicate the ending column
        '               blnStopAtEmptyRow
        '                               - A boolean flag to indicate whether to stop when
        '                                 encountered an empty row
        '               blnIgnoreEmptyRow 
        '                               - A boolean flag to indicate whether to insert 
        '                                 empty row(s) into the recordset
        '               blnOverwrite    - A boolean flag to indicate whether to delete all 
        '                                 existing entries
        '               blnCellValue    - A boolean flag to indicate whether to use the 
        '                                 value of the cell instead of the display text.
        'Return Value : 1   - Successful
        '               -1  - Excel is not up
        '               -2  - Excel workbook is not active
        '               -3  - Invalid row/col number
        '               -4  - Invalid passed parameters
        '
        'Created      : 02.07.99
        '--------------------------------------------------------------------------

        On Error Resume Next

        Dim intRow As Integer
        Dim intCol As Integer
        Dim intRecordsetRow As Integer
        Dim blnOK As Boolean

        'Check whether Excel is up
        If IsExcelUp() = False Then
            ExcelToADORecordset = -1
            Exit Function
        End If

        'Check to make sure the workbook is active
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            ExcelToADORecordset = -2
            Exit Function
        End If

        'Check whether valid Start Column and Start Row is given
        If intStartRow < 1 Or intStartCol < 1 Or (intStartRow > MAX_ROWS) Or (intStartCol > MAX_COLS) Then
            ExcelToADORecordset = -3
            Exit Function
        End If

        ' After this point an error rolls back the transaction, so BeginTrans must stay the first
        ' call under this handler.
        On Error GoTo ExErr
        ' The transaction covers both the deletes and the inserts, so a failure leaves the old
        ' rows in place.
        objConn.BeginTrans()
        'Check overwrite flag
        If blnOverwrite Then
            If Not (objRecd.BOF And objRecd.EOF) Then objRecd.MoveFirst()
            'Delete any existing entries
            Do While Not objRecd.EOF
                ' After Delete the current record is the deleted one; MoveNext steps on to the
                ' next record to delete.
                objRecd.Delete()
                objRecd.MoveNext()
            Loop
        End If

        For intRow = intStartRow To intEndRow
            blnOK = True
            'Do not include checking intEndCol is a valid column number
            For intCol = intStartCol To intEndCol
                If blnCellValue Then
                    'Check for blank row
                    If (Len(Trim(objWorksheet.Cells(intRow, intCol).Value)) <> 0) Then
                        blnOK = False
                        Exit For
                    End If
                Else
                    'Check for blank row
                    If (Len(Trim(objWorksheet.Cells(intRow, intCol).Text)) <> 0) Then
                        blnOK = False
                        Exit For
                    End If
                End If
            Next

            'Stop at the first empty row if specified
            If blnStopAtEmptyRow And blnOK Then
                Exit For
            End If

            'Ignore any empty row if specified
            If blnIgnoreEmptyRow And blnOK Then
                Continue For
            End If

            objRecd.AddNew()    'Add a new record
            ' Field index, not sheet row: sheet column intStartCol fills field 0. For columns C to
            ' E (3 to 5), cells go to fields 0, 1 and 2, so the recordset needs at least intEndCol
            ' - intStartCol + 1 fields.
            intRecordsetRow = 0
               
            For intCol = intStartCol To intEndCol
                If blnCellValue Then
                    'Get the value of the cells
                    objRecd(intRecordsetRow).Value = objWorksheet.Cells(intRow, intCol).Value()
                Else
                    'Get the display text of the cells
                    objRecd(intRecordsetRow).Value = objWorksheet.Cells(intRow, intCol).Text()
                End If
                intRecordsetRow = intRecordsetRow + 1
            Next
            ' Each row is saved here, but other connections see none of it until CommitTrans.
            objRecd.Update()
        Next intRow

        objConn.CommitTrans()

        ExcelToADORecordset = 1
        Exit Function

ExErr:
        ' This undoes both the overwrite deletes and every row added so far.
        objConn.RollbackTrans()
        ExcelToADORecordset = -4

    End Function
    
    ''' <summary>
    ''' The workbook is read through the ODBC Excel driver rather than through a running Excel, and
    ''' strSQL is passed as given.
    ''' </summary>
    Public Function ExcelToADORecordset2(ByVal strWorkbookFile As String, ByVal strSQL As String, ByVal objConn As Object, ByVal objRecd As Object) As Short
        '--------------------------------------------------------------------------
        'Function name: ExcelToADORecordset2
        'Purpose      : To put the contents of a Excel workbook into a ADO recordset
        '               Uses a different approach.
        'Parameters   : objConn         - A ADO connection object
        '               objRecd         - A ADO recordset object
        '               strWorkbookFile - A variable to contain the filename of the
        '                                 Excel workbook
        '               strSQL          - A string containing the SQL statement
        'Return Value : 1   - Successful
        '               -1  - Failed
        '--------------------------------------------------------------------------------

        On Error GoTo ExErr

        With objConn
            .Provider = "MSDASQL"
            ' strWorkbookFile goes straight into the connection string. ReadOnly=false lets the
            ' recordset write back to the workbook.
            .ConnectionString = "Driver={Microsoft Excel Driver (*.xls)};DBQ=" & strWorkbookFile & ";ReadOnly=false;MaxScanRows=0;"
            .Open()
        End With
        objRecd.Open(strSQL, objConn)

        ExcelToADORecordset2 = 1
        Exit Function

ExErr:
        ' Any failure, whether opening the connection or running strSQL, returns -1.
        ExcelToADORecordset2 = -1

    End Function
    
End Class
