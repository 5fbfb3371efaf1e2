Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class Excel


#Region "Data Read/Write Methods"
    ''' <summary>
    ''' Returns 1 on success, -1 if Excel is not up, -2 if the workbook cannot be activated, -3 if
    ''' the start cell is outside 1..65536 rows or 1..256 columns. Errors after those checks are
    ''' skipped silently.
    ''' </summary>
    Public Function DataReaderToExcel(ByVal objDataReader As Object, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal blnIncludeHeadings As Boolean = False) As Short

        'PURPOSE: Dumps data reader contents to Excel file.  If a data reader column is encountered that has a
        '         date field, it is formated as a short date with no time.
        'NOTES:   Does not explicity close data reader
        On Error Resume Next

        If Not IsExcelUp() Then Return -1

        objWorkbook.Activate()
        If Err.Number Then Return -2
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then Return -3
        Dim intFirstRow As Integer = intRow

        Dim intLastCol As Integer
        intLastCol = objDataReader.FieldCount() - 1
        m_lngCols = intLastCol + 1

        Dim intColIndex As Integer
        Dim aryData(,) As Object

        If blnIncludeHeadings Then
            'If there are column headings, just add these when you create the array
            ReDim aryData(0, intLastCol)

            For intColIndex = 0 To intLastCol

                aryData(0, intColIndex) = objDataReader.GetName(intColIndex)

            Next intColIndex

            With objWorksheet
                'This is way faster, given that you know the range
                .Range(.Cells(intRow, intCol), .Cells(intRow + UBound(aryData, 1), _
                            intCol + UBound(aryData, 2))).Value = aryData
            End With

            ' Data rows start below the heading row.
            intRow = intRow + 1
            'Clear the array so it shows no data.
            Erase aryData
        End If


        While objDataReader.Read
            ReDim aryData(0, intLastCol)
            For intColIndex = 0 To intLastCol

                ' VarType(...).ToString yields the enum name, so "Date" matches date columns.
                ' Every other value is written as its string form.
                Select Case (VarType(objDataReader(intColIndex)).ToString)
                Case "Date"
                    aryData(0, intColIndex) = objDataReader.GetDateTime(intColIndex).ToShortDateString
                Case Else
                    aryData(0, intColIndex) = objDataReader(intColIndex).ToString
                End Select
            Next intColIndex

            With objWorksheet
                ' The range is exactly as large as the array, one row by FieldCount columns.
                .Range(.Cells(intRow, intCol), .Cells(intRow + UBound(aryData, 1), _
                                       intCol + UBound(aryData, 2))).Value = aryData
            End With

            Erase aryData
            intRow = intRow + 1
        End While

        'Set the m_ values so something reasonable occurs in current row/column readings on exit
        m_lngRows = intRow - intFirstRow

        Return 1

    End Function

    Public Function ADORecordsetToArray(ByVal objRecd As Object, ByRef objArray As Object, Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        'PURPOSE: Populates an object array in a subroutine argument with values from an ADO recordset
        'PROCESS: Iterates the passed recordset and populates the array
        'NOTE:    To use this function, you must dimension your array to be an object array
        '         that you pass as the second parameter "and you must BYREF it in the calling method

        On Error GoTo L0

        If VarType(objArray).ToString <> "Object" Then Return -1

        objRecd.MoveFirst()

        Dim intRowIndex As Integer
        Dim intColIndex As Integer

        'If you want field names in the first row of the array
        If blnIncludeHeadings Then
            intRowIndex = 1
            ' An upper bound of RecordCount leaves one extra row for field names. Example: 3
            ' records and 4 fields give a 4 x 4 array.
            ReDim objArray(objRecd.RecordCount(), (objRecd.Fields.Count() - 1))

            For intColIndex = 0 To objRecd.Fields.Count - 1
                objArray(0, intColIndex) = objRecd(intColIndex).Name
            Next intColIndex
        Else
            intRowIndex = 0
            ReDim objArray(objRecd.RecordCount() - 1, (objRecd.Fields.Count() - 1))
        End If

        While Not objRecd.EOF
            For intColIndex = 0 To objRecd.Fields.Count - 1
                objArray(intRowIndex, intColIndex) = objRecd(intColIndex).Value
            Next intColIndex
            intRowIndex = intRowIndex + 1
            objRecd.MoveNext()
        End While

        ' Rewinds so the caller finds the recordset at its first record.
        objRecd.MoveFirst()

        Return 1

L0:
        ' On any error the array may be partly filled. The recordset is still rewound.
        If Not (objRecd.BOF And objRecd.EOF) Then objRecd.MoveFirst()
        Return -2
    End Function
#End Region



End Class
