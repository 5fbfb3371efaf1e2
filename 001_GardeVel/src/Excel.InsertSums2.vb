Option Compare Text

Imports System.Data.OleDb

Partial Public Class Excel
    'Excel:  -1=Not installed
    '        -2=Connection failure
    '        -3=Invalid input
    '        -4=Internal failure/Cell not empty
    '        -5=Run-time error

    ''' <summary>
    ''' Writes a subtotal for each run of equal group values, intOffset columns right of the sum
    ''' column, on the last row of that run. Returns an EXCEL_ code, or -4 on a run-time error.
    ''' </summary>
    Public Function InsertSums2(ByVal intStartRow As Integer, _
                                ByVal intGroupCol As ColType, _
                                ByVal intSumCol As ColType, _
                                ByVal intOffset As Integer, _
                                Optional ByVal blnIncludeTotal As Boolean = False, _
                                Optional ByVal blnUseFormula As Boolean = False, _
                                Optional ByRef objCells As Object = Nothing _
                                ) As Short
        'Instructions:  If blnIncludeTotal is True, the total for the group is 
        '               inserted at the bottom of the group, else the total for 
        '               the entire sheet is inserted.
        '               If blnUseFormula is True, a formula is used for the total,
        '               else the actual amount is stored as the total.  If total
        '               cells are locked (protected), then the latter method should 
        '               be used.
        '               objCells is an array of row numbers and column numbers 
        '               for the new total cells.  This is used when formatting the 
        '               total cells. Caller is responsible for designing objCells.
        On Error Resume Next

        Dim intCurRow As Integer
        Dim dblCurSum As Double
        Dim dblCurGrandtotal As Double
        Dim strSumRange As String
        Dim strGrandTotalRange As String
        Dim strCurGroup As String
        Dim blnUseArray As Boolean
        Dim intArrayCtr As Integer
        Dim strTotalRow As String
        Dim strTempRange As String

        If Not IsExcelUp() Then
            InsertSums2 = EXCEL_NOTINSTALLED
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number Then
            InsertSums2 = EXCEL_CONN_FAILURE
            Exit Function
        End If

        'Check coordinates
        If intStartRow < 1 Or intStartRow > MAX_ROWS Then
            InsertSums2 = EXCEL_INVALID_INPUT
            Exit Function
        End If
        If intGroupCol < 1 Or intGroupCol > MAX_COLS Then
            InsertSums2 = EXCEL_INVALID_INPUT
            Exit Function
        End If
        If intSumCol < 1 Or intSumCol > MAX_COLS Then
            InsertSums2 = EXCEL_INVALID_INPUT
            Exit Function
        End If

        ' With offset 0 the result replaces a value inside its own group range, where a formula
        ' would refer to itself, so the value is written instead.
        If intOffset = 0 Then blnUseFormula = False
        'Check array
        On Error GoTo InsertSums2Err

        ' From here any run-time error jumps to InsertSums2Err and returns -4, so errors are no
        ' longer skipped silently.
        If VarType(objCells).ToString = "Object" Then  '.ToString method needed for late binding
            blnUseArray = True
        End If

        'Get first group name/sum value
        dblCurSum = objWorksheet.Cells(intStartRow, intSumCol).Value
        strCurGroup = objWorksheet.Cells(intStartRow, intGroupCol).Text
        If blnIncludeTotal Then
            ' The loop starts at intStartRow + 1, so the first row's value has to seed the grand
            ' total here.
            dblCurGrandTotal = dblCurSum
        End If

        strSumRange = GetRange(intStartRow, intSumCol, 0, 0)
        strGrandTotalRange = GetRange(intStartRow, intSumCol, 0, 0)

        'Loop thru rows
        For intCurRow = intStartRow + 1 To MAX_ROWS
            ' The first row with a blank group cell ends the data. That group's total goes on the
            ' row above it, the last data row. intCurRow is left on the blank row, which is where
            ' the grand total is written.
            If objWorksheet.Cells(intCurRow, intGroupCol).Text = "" Then  'End of data

                If blnUseFormula Then
                    strTotalRow = GetRange(intCurRow - 1, intSumCol, 0, 0)
                    ' Holds the address of the last data row so the grand-total formula can span
                    ' from intStartRow down to it.
                    strTempRange = strTotalRow
                    objWorksheet.Cells(intCurRow - 1, intSumCol + intOffset).Value = "=SUM(" & strSumRange & ":" & _
                                                                                      strTotalRow & ")"
                Else
                    objWorksheet.Cells(intCurRow - 1, intSumCol + intOffset).Value = dblCurSum
                End If

                If blnUseArray Then
                    ' objCells grows by one entry per total written. The caller sees the result
                    ' because it is passed ByRef, and the grand total is always the last entry.
                    ReDim Preserve objCells(intArrayCtr)
                    objCells(intArrayCtr) = GetRange(intCurRow - 1, intSumCol + intOffset, 0, 0)
                    intArrayCtr += 1
                    Exit For
                Else
                    Exit For
                End If

            End If

            ' Option Compare Text makes this comparison case-insensitive, so "East" and "east"
            ' count as one group.
            If objWorksheet.Cells(intCurRow, intGroupCol).Text <> strCurGroup Then    'Group change
                strCurGroup = objWorksheet.Cells(intCurRow, intGroupCol).Text

                If blnUseFormula Then
                    strTotalRow = GetRange(intCurRow - 1, intSumCol, 0, 0)
                    objWorksheet.Cells(intCurRow - 1, intSumCol + intOffset).Value = "=SUM(" & strSumRange & ":" & _
                                                                                      strTotalRow & ")"
                    ' The next group's formula range starts at the row where the group changed.
                    ' For example, a change at row 7 after rows 2 to 6 gives a SUM from row 2 to
                    ' row 6, then a new range starting at row 7.
                    strSumRange = GetRange(intCurRow, intSumCol, 0, 0)
                Else
                    objWorksheet.Cells(intCurRow - 1, intSumCol + intOffset).Value = dblCurSum
                End If

                If blnUseArray Then
                    ReDim Preserve objCells(intArrayCtr)
                    objCells(intArrayCtr) = GetRange(intCurRow - 1, intSumCol + intOffset, 0, 0)
                    intArrayCtr += 1
                End If
                dblCurSum = 0
            End If

            dblCurSum += objWorksheet.Cells(intCurRow, intSumCol).Value

            If blnIncludeTotal Then
                dblCurGrandTotal += objWorksheet.Cells(intCurRow, intSumCol).Value
            End If
        Next

        'Insert grand total
        If blnIncludeTotal Then
            If blnUseFormula Then
                objWorksheet.Cells(intCurRow, intSumCol + intOffset).Value = "=SUM(" & strGrandTotalRange & ":" & _
                                                                            strTempRange & ")"
            Else
                objWorksheet.Cells(intCurRow, intSumCol + intOffset).Value = dblCurGrandTotal
            End If

            If blnUseArray Then
                ReDim Preserve objCells(intArrayCtr)
                objCells(intArrayCtr) = GetRange(intCurRow, intSumCol + intOffset, 0, 0)
            End If
        End If

        InsertSums2 = EXCEL_SUCCESS
        Exit Function

InsertSums2Err:
        ' -4 is the internal-failure code from the list at the top of the class.
        InsertSums2 = -4
        Exit Function

    End Function

    Public Function IsEmptyCell(ByVal intRow As Integer, _
                                ByVal intCol As ColType _
                                ) As Short
        On Error Resume Next

        If Not IsExcelUp() Then
            IsEmptyCell = EXCEL_NOTINSTALLED
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number Then
            IsEmptyCell = EXCEL_CONN_FAILURE
            Exit Function
        End If

        'Check coordinates
        If intRow < 1 Or intCol < 1 Or _
            intRow > MAX_ROWS Or intCol > MAX_COLS Then

            IsEmptyCell = EXCEL_INVALID_INPUT
            Exit Function
        End If

        ' Trim makes a cell holding only spaces count as empty.
        If Trim(objWorksheet.Cells(intRow, intCol).Value) = "" Then
            ' Under Resume Next, an error in the If condition continues inside the If block. Err
            ' must therefore be checked here to tell a failed read from an empty cell.
            If Err.Number Then
                IsEmptyCell = EXCEL_RUNTIME_ERROR
                Exit Function
            Else
                IsEmptyCell = EXCEL_SUCCESS
                Exit Function
            End If
        End If

        IsEmptyCell = EXCEL_CELL_NOT_EMPTY

    End Function

    Public Function IsEmptyRange(ByVal intStartRow As Integer, _
                                 ByVal intStartCol As ColType, _
                                 ByVal intEndRow As Integer, _
                                 ByVal intEndCol As ColType _
                                ) As Short
        On Error Resume Next
        Dim intCurRow As Integer
        Dim intCurCol As Integer

        If Not IsExcelUp() Then
            IsEmptyRange = EXCEL_NOTINSTALLED
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number Then
            IsEmptyRange = EXCEL_CONN_FAILURE
            Exit Function
        End If

        'Check coordinates
        If intStartRow < 1 Or intStartCol < 1 Or _
            intStartRow > MAX_ROWS Or intStartCol > MAX_COLS Then

            IsEmptyRange = EXCEL_INVALID_INPUT
            Exit Function
        End If

        On Error GoTo IsEmptyRangeErr

        ' Only the start coordinates are range-checked. If an end value is below its start, the
        ' loops run zero times and success is returned.
        For intCurRow = intStartRow To intEndRow
            For intCurCol = intStartCol To intEndCol
                If Trim(objWorksheet.Cells(intCurRow, intCurCol).Value) <> "" Then
                    If Err.Number Then
                        IsEmptyRange = EXCEL_RUNTIME_ERROR
                        Exit Function
                    Else
                        IsEmptyRange = EXCEL_CELL_NOT_EMPTY
                        Exit Function
                    End If
                End If
            Next
        Next

        IsEmptyRange = EXCEL_SUCCESS
        Exit Function

IsEmptyRangeErr:
        IsEmptyRange = EXCEL_RUNTIME_ERROR
        Exit Function

    End Function

    Public Function InsertRecordInExcelTable(ByVal objConn As OleDbConnection, _
                                             ByVal strSQL As String _
                                             ) As Short
        'Requires a database connection to the Excel file.
        'The Excel file must contain a table with the same name as the table name used 
        'in the SQL statement.
        Dim objCmd As New OleDb.OleDbCommand()

        Try
            objCmd.Connection = objConn
            objCmd.CommandText = strSQL
            objCmd.ExecuteNonQuery()
            InsertRecordInExcelTable = EXCEL_SUCCESS
        Catch e As Exception
            ' Any failure, including a bad SQL statement or a missing table, returns -1.
            InsertRecordInExcelTable = -1
        Finally
            ' Only the command is disposed. The connection stays open and belongs to the caller.
            objCmd.Dispose()
            objCmd = Nothing
        End Try

    End Function

    '************************************************************************************
    'Purpose: Displays data from an Excel sheet in a DataGrid.
    'Parms:   objConn - a database connection to the Excel file
    '         strSQL - an SQL statement.
    'Returns: EXCEL_SUCCESS - if data successfully displayed in DataGrid
    '         -1 - if error occurs
    '************************************************************************************
    Public Function ExcelToDataGrid(ByVal objConn As Object, _
                                    ByVal strSQL As String, _
                                    ByVal objDataGrid As Object _
                                    ) As Short
        On Error GoTo ExcelToDataGridErr

        Dim objOleDbCmd As New OleDbCommand(strSQL, objConn)
        Dim objDA As New OleDbDataAdapter
        Dim dsData As New DataSet()

        objDA.SelectCommand = objOleDbCmd
        ' dsData is new, so the "XLData" table filled here is always Tables(0).
        objDA.Fill(dsData, "XLData")
        objDataGrid.DataSource = dsData.Tables(0).DefaultView

        ExcelToDataGrid = EXCEL_SUCCESS
        Exit Function
ExcelToDataGridErr:
        ' Every failure, including a failed Fill or an objDataGrid without a DataSource member,
        ' returns -1.
        Return -1

    End Function

    Public Function ActivateCell(ByVal intRow As Integer, _
                                 ByVal intCol As ColType, _
                                 Optional ByVal blnSwitchToExcel As Boolean = False _
                                 ) As Short
        'Parms: intRow - the row number
        '       intCol - the column name 
        '       blnSwitchToExcel - if true, will switch to Excel after activating the cell
        On Error Resume Next
        Dim objRange As Object

        If Not IsExcelUp() Then
            ActivateCell = EXCEL_NOTINSTALLED
            Exit Function
        End If
        objWorkbook.Activate()
        If Err.Number Then
            ActivateCell = EXCEL_CONN_FAILURE
            Exit Function
        End If

        'Check coordinates
        If intRow < 1 Or intCol < 1 Or _
            intRow > MAX_ROWS Or intCol > MAX_COLS Then

            ActivateCell = EXCEL_INVALID_INPUT
            Exit Function
        End If

        ' Errors from here on are skipped under Resume Next and are not checked, so EXCEL_SUCCESS
        ' is returned even if activation fails.
        objRange = objWorksheet.Cells(intRow, intCol)
        objRange.Activate()

        ' AppActivate finds the spreadsheet window by its current caption.
        If blnSwitchToExcel Then
            'Appactivate is used to solve a problem with the Excel title bar changing
            AppActivate(objExcel.Caption)
        End If

        ActivateCell = EXCEL_SUCCESS

    End Function

End Class
