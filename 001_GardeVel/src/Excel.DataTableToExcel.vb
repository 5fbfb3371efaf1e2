Option Compare Text

Imports ADODB
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class Excel


#Region " VARIABLES AND CONSTANTS "

#End Region
#Region " SET DATA "


#Region " CONVERT DATATABLE TO EXCEL RANGE "

    ''' <summary>
    ''' Writes a data table to the active workbook starting at the given cell. Returns 1 on
    ''' success, -1 if Excel is not up, -2 if the workbook cannot be activated, -3 for a start
    ''' cell outside the sheet, and -4 if the array write fails.
    ''' </summary>
    Public Function DataTableToExcel(ByVal objDataTable As Object, _
                                     ByVal intRow As Integer, _
                                     ByVal intCol As ColType, _
                                     Optional ByVal blnIncludeHeadings As Boolean = False, _
                                     Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal) As Short


        'Dependancies: TwoDArrayToExcel
        'Parameters:
        '   objDataTable=A valid .NET datatable
        '   intRow=The top left row of the range.
        '   intCol=The top left column of the range.
        '   blnIncludeHeadings=Boolean, denoting if you wanted to also import
        '   the field headings as the first row of data.
        '   intDisplay=Can lock the users ability to manually change any data.
        '   The default setting is a free display (can change all data).
        'Creation date:18/02/2008


        Dim intTotalRows As Integer
        Dim intTotalCols As Integer
        Dim i As Integer, c As Integer
        Dim row As DataRow
        Dim objArray(,) As Object
        Dim intResult As Integer


        ' Errors are ignored from here on, so failures are reported only where Err.Number or a
        ' return value is checked.
        On Error Resume Next

        If Not IsExcelUp() Then
            Return -1
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            Return -2
        End If

        ' These limits are the sheet size of the Excel 97-2003 format. Only the top-left cell
        ' is checked, not the far corner of the table.
        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            Return -3
        End If
        ' Count - 1 gives upper bounds. An empty table gives -1, so the row loops do not run.
        intTotalRows = objDataTable.Rows.Count - 1
        intTotalCols = objDataTable.Columns.Count - 1
        If blnIncludeHeadings Then
            ' ReDim takes upper bounds, so the extra row holds the headings. A table of 10
            ' rows gives intTotalRows 9 and array rows 0 to 10, with data starting at row 1.
            ReDim objArray(intTotalRows + 1, intTotalCols)

            For c = 0 To intTotalCols
                objArray(0, c) = objDataTable.Columns(c).ColumnName
            Next

            For i = 0 To intTotalRows
                row = objDataTable.Rows(i)
                For c = 0 To intTotalCols
                    objArray(i + 1, c) = row(c)
                Next
            Next
        Else
            ReDim objArray(intTotalRows, intTotalCols)
            For i = 0 To intTotalRows
                row = objDataTable.Rows(i)
                For c = 0 To intTotalCols
                    objArray(i, c) = row(c)
                Next
            Next
        End If

        ' Only a result of 1 counts as success; any other value is reported as -4.
        intResult = TwoDArrayToExcel(objArray, intRow, intCol, intDisplay, False) 'Can change format to text
        If intResult = 1 Then
            Return 1
        Else
            Return -4
        End If

    End Function


#End Region

#Region " CONVERT DATATABLE TO ARRAY "

    ''' <summary>
    ''' Copies a data table into a two-dimensional array with rows first. Returns 1, -1 if
    ''' objArray already holds a value, or -2 if copying fails.
    ''' </summary>
    Public Function DataTableToArray(ByVal objDataTable As Object, _
                                     ByRef objArray As Object, _
                                     Optional ByVal blnIncludeHeadings As Boolean = False) As Short

        'Parameters:
        '   objDataTable=A valid .NET datatable
        '   objArray=An unassigned object that receives the two dimensional array.
        '   blnIncludeHeadings=Boolean, denoting if the field headings
        '   are copied as the first row of the array.

        Dim c As Integer, intTotalCols As Integer
        Dim row As DataRow
        Dim i As Integer, intTotalRows As Integer


        On Error Resume Next

        ' Only an unassigned variable (Nothing) reports VarType Object. A variable already
        ' holding a value, an array included, reports a different type and returns -1. The
        ' comparison is case-insensitive under Option Compare Text.
        If VarType(objArray).ToString <> "Object" Then
            Return -1
        End If

        intTotalRows = objDataTable.Rows.Count - 1
        intTotalCols = objDataTable.Columns.Count - 1

        ' Errors in the two count lines above are ignored under Resume Next. From here on, any
        ' error returns -2, and objArray may then be left partly filled.
        On Error GoTo Err_Routine

        If blnIncludeHeadings Then
            objArray = New Object(intTotalRows + 1, intTotalCols) {}

            For c = 0 To intTotalCols
                objArray(0, c) = objDataTable.Columns(c).ColumnName
            Next

            For i = 0 To intTotalRows
                row = objDataTable.Rows(i)
                For c = 0 To intTotalCols
                    objArray(i + 1, c) = row(c)
                Next
            Next
        Else
            objArray = New Object(intTotalRows, intTotalCols) {}
            For i = 0 To intTotalRows
                row = objDataTable.Rows(i)
                For c = 0 To intTotalCols
                    objArray(i, c) = row(c)
                Next
            Next
        End If

        Return (1)

Err_Routine:
        Return (-2)

    End Function


#End Region

#Region " WRITE DATASET TO XML FILE "

    ''' <summary>
    ''' WriteXml creates or overwrites the file. Returns 1 on success or -1 on any error.
    ''' </summary>
    Public Function DataSetToXMLFile(ByVal objDataSet As Object, _
                                     ByVal strXMLFile As String, _
                                     Optional ByVal blnIncudeSchema As Boolean = False) As Short

        'Parameters:
        '   objDataSet=A valid .NET dataset
        '   strXMLFile=Name of the XML file to write.
        '   blnIncudeSchema=Boolean, denoting if the schema is written as well.

        On Error GoTo Err_Routine

        If blnIncudeSchema Then
            objDataSet.WriteXml(strXMLFile, XmlWriteMode.WriteSchema)
        Else
            objDataSet.WriteXml(strXMLFile, XmlWriteMode.IgnoreSchema)
        End If

        Return (1)

Err_Routine:
        Return (-1)

    End Function


#End Region

#Region " WRITE DATATABLE TO TEXT FILE "

    ''' <summary>
    ''' Output mode creates the file or truncates an existing one. With the default empty
    ''' delimiter, fields are joined with nothing between them. Returns 1 on success or -1 on
    ''' any error.
    ''' </summary>
    Public Function DataTableToTextFile(ByVal objDataTable As Object, _
                                        ByVal strTextFile As String, _
                                        Optional ByVal blnIncludeHeadings As Boolean = False, _
                                        Optional ByVal strDelimiter As String = "", _
                                        Optional ByVal blnQuotes As Boolean = False) As Short

        'Parameters:
        '   objDataTable=A valid .NET datatable
        '   strTextFile=Name of the text file to write.
        '   blnIncludeHeadings=Boolean, denoting if the field headings
        '   are written as the first line.
        '   strDelimiter=The text placed between the fields.
        '   blnQuotes=Boolean, denoting if each field is put in quotes.

        On Error GoTo Err_Routine

        Dim c As Integer, intTotalCols As Integer, intFile As Integer
        Dim row As DataRow
        Dim i As Integer, intTotalRows As Integer
        Dim sb As New StringBuilder

        intTotalRows = objDataTable.Rows.Count - 1
        intTotalCols = objDataTable.Columns.Count - 1

        intFile = FreeFile()
        FileOpen(intFile, strTextFile, OpenMode.Output)

        If blnIncludeHeadings Then
            ' The last column is left out of this loop so that it can be written without a
            ' delimiter.
            For c = 0 To intTotalCols - 1
                If blnQuotes Then
                    sb.Append(""""c)
                    sb.Append(objDataTable.Columns(c).ColumnName)
                    sb.Append(""""c)
                    sb.Append(strDelimiter)
                Else
                    sb.Append(objDataTable.Columns(c).ColumnName)
                    sb.Append(strDelimiter)
                End If
            Next

            'The last field has no delimiter
            If blnQuotes Then
                sb.Append(""""c)
                ' The heading loop stops one column short, so on exit c equals intTotalCols
                ' and this writes the last column without a trailing delimiter. With three
                ' columns, intTotalCols is 2, the loop covers 0 and 1, and c is left at 2.
                sb.Append(objDataTable.Columns(c).ColumnName)
                sb.Append(""""c)
            Else
                sb.Append(objDataTable.Columns(c).ColumnName)
            End If

            PrintLine(intFile, sb.ToString)
            ' The builder is reused for every line, so it must be emptied after each PrintLine
            ' or the next line would repeat this one.
            sb.Length = 0
        End If

        For i = 0 To intTotalRows
            row = objDataTable.Rows(i)
            For c = 0 To intTotalCols - 1
                ' A DBNull field is written empty, and a quote inside a quoted value is doubled.
                If blnQuotes Then
                    sb.Append(""""c)
                    sb.Append(Replace(CStr(row(c) & ""), """", """"""))
                    sb.Append(""""c)
                    sb.Append(strDelimiter)
                Else
                    sb.Append(CStr(row(c) & ""))
                    sb.Append(strDelimiter)
                End If
            Next

            If blnQuotes Then
                sb.Append(""""c)
                ' c is left at intTotalCols by the loop above, so this is the last field of
                ' the row and gets no delimiter.
                sb.Append(Replace(CStr(row(c) & ""), """", """"""))
                sb.Append(""""c)
            Else
                sb.Append(CStr(row(c) & ""))
            End If

            PrintLine(intFile, sb.ToString)
            sb.Length = 0
        Next

        FileClose(intFile)
        sb = Nothing
        Return (1)

Err_Routine:
        FileClose(intFile)
        sb = Nothing
        Return (-1)

    End Function


#End Region

#Region " READ OLE/ADO "

#Region " READ EXCEL TO XML FILE "

    ''' <summary>
    ''' Reads a workbook range through OLE DB into a data set and writes it as XML. Returns 1 on
    ''' success or -1 on any error. The data set, adapter and connection are all released on
    ''' both paths.
    ''' </summary>
    Public Function ExcelToXMLFile(ByVal strWorkbookFile As String, _
                                   ByVal strSQL As String, _
                                   ByVal strXMLFile As String, _
                                   Optional ByVal blnIncludeHeadings As Boolean = True, _
                                   Optional ByVal blnIncludeSchema As Boolean = False, _
                                   Optional ByVal blnForceText As Boolean = False) As Short

        'Copies the contents of an Excel range to an XML file

        'Parameters:
        '   strWorkbookFile=Name of the workbook who's data you want to copy.
        '   strSQL=The select statement used to copy the data. For example
        '   Select * from [Sheet1$A1:C3]
        '   strXMLFile=Name of the XML file to write.
        '   blnIncludeHeadings: Boolean that will copy heading names.
        '   blnIncludeSchema: Boolean that will also write the schema.

        Dim objAdapter As System.Data.OleDb.OleDbDataAdapter
        Dim objConn As New System.Data.OleDb.OleDbConnection
        Dim ds As New DataSet("ds")

        Try
            Dim strLine As String
            Dim strExcelVersion As String

            ' HDR=YES treats the first row of the range as field names. With NO, the driver
            ' supplies generic names.
            strLine = "NO"
            If blnIncludeHeadings Then strLine = "YES"

            'Extensions other than 5 and 8 are not supported, so we don't bother.
            'That leaves only two options, so issue the correct one.
            strExcelVersion = "5"
            ' Only the choice between 5 and 8 depends on this value. It is ignored when the
            ' ACE branch is taken.
            If Val(CStr(IsExcelAvailable)) > 7 Then
                strExcelVersion = "8"
            End If

            Dim strProvider As String
            ' A version above 11 selects the ACE provider with that number in its name, so 12
            ' gives Microsoft.ACE.OLEDB.12.0. Anything else uses Jet with the Excel 5.0 or 8.0
            ' format chosen above.
            If excelVersion > 11 Then
                strProvider = "Microsoft.ACE.OLEDB." & CStr(excelVersion) & ".0" & ";Data Source=" & strWorkbookFile & ";Extended Properties=""Excel 12.0 Xml;"
            Else
                strProvider = "Microsoft.Jet.OLEDB.4.0;Data Source=" & strWorkbookFile & ";Extended Properties=""Excel " & strExcelVersion & ".0;"
            End If

            'Open connection
            With objConn
                If blnForceText Then
                    ' The provider string leaves the Extended Properties value open after its
                    ' opening quote, and the quote added here closes it. For example, the
                    ' result ends in Extended Properties="Excel 8.0;IMEX=1;HDR=YES". IMEX=1
                    ' makes the driver read mixed-type columns as text.
                    .ConnectionString = "Provider=" & strProvider & "IMEX=1;HDR=" & strLine & """"
                Else
                    .ConnectionString = "Provider=" & strProvider & "HDR=" & strLine & """"
                End If
                .Open()
            End With

            ' The connection is already open, so Fill leaves it open; the Finally block closes
            ' it.
            objAdapter = New System.Data.OleDb.OleDbDataAdapter(strSQL, objConn)
            objAdapter.Fill(ds, "data")

            If blnIncludeSchema Then
                ds.WriteXml(strXMLFile, XmlWriteMode.WriteSchema)
            Else
                ds.WriteXml(strXMLFile, XmlWriteMode.IgnoreSchema)
            End If

            Return 1

        Catch ex As Exception
            Return -1

        Finally
            ds.Dispose()
            ' objAdapter is still Nothing if the failure happened before it was created.
            ' Closing a connection that never opened does not raise an error.
            If Not objAdapter Is Nothing Then objAdapter.Dispose()
            objConn.Close()
            objConn.Dispose()
        End Try

    End Function


#End Region
#Region " READ EXCEL TO DATAADAPTER "

    ''' <summary>
    ''' Opens the caller's connection and builds an adapter over strSQL without filling it.
    ''' Returns 1 on success or -1 on error.
    ''' </summary>
    Public Function ExcelToDataAdapter(ByVal strWorkbookFile As String, _
                                       ByVal strSQL As String, _
                                       ByVal objConn As System.Data.OleDb.OleDbConnection, _
                                       ByRef objAdapter As System.Data.OleDb.OleDbDataAdapter, _
                                       Optional ByVal blnIncludeHeadings As Boolean = True, _
                                       Optional ByVal blnForceText As Boolean = False) As Short

        'Copy the contents of an Excel range to a data set/table

        'Parameters:
        '   strWorkbookFile=Name of the workbook who's data you want to copy.
        '   strSQL=The select statement used to copy the data. For example
        '   Select * from [Sheet1$A1:C3]
        '   Note that the sheet must be referred to as its name, and not
        '   Sheet1 or Sheet2 etc... and the string must end with a $.
        '   blnIncludeHeadings: Boolean that will copy heading names and formatting
        '   if you want to.
        '   Note that if set to false, you will get generalised field names

        'Creation date: 12/09/2006
        'Note: Added January 2007

        '----------------------------------------------------------------------
        'Change History
        'Date: 03/05/2007
        'Change: Improved checking for Excel version.
        '   This should allow for new releases of Excel to be automatically
        '   handled by the DLL if they are backwards compatible.
        '----------------------------------------------------------------------
        On Error GoTo Err_Routine
        Dim strLine As String
        Dim strExcelVersion As String


        strLine = "NO"
        If blnIncludeHeadings Then strLine = "YES"

        'Extensions other than 5 and 8 are not supported, so we don't bother.
        'That leaves only two options, so issue the correct one.
        strExcelVersion = "5"
        If Val(CStr(IsExcelAvailable)) > 7 Then
            strExcelVersion = "8"
        End If

        'Open Excel
        Dim strProvider As String
        If excelVersion > 11 Then
            strProvider = "Microsoft.ACE.OLEDB." & CStr(excelVersion) & ".0" & ";Data Source=" & strWorkbookFile & ";Extended Properties=""Excel 12.0 Xml;"
        Else
            strProvider = "Microsoft.Jet.OLEDB.4.0;Data Source=" & strWorkbookFile & ";Extended Properties=""Excel " & strExcelVersion & ".0;"
        End If

        'Open connection
        With objConn
            If blnForceText Then
                .ConnectionString = "Provider=" & strProvider & "IMEX=1;HDR=" & strLine & """"
            Else
                .ConnectionString = "Provider=" & strProvider & "HDR=" & strLine & """"
            End If
            ' Open and setting ConnectionString both fail on a connection that is already
            ' open, so the caller must pass a closed connection. On success the connection is
            ' left open and the caller owns closing it.
            .Open()
        End With

        'Set database connection
        objAdapter = New System.Data.OleDb.OleDbDataAdapter(strSQL, objConn)
        Return (1)

Err_Routine:
        Return (-1)


    End Function


#End Region
#Region " READ EXCEL TO DATATABLE "

    ''' <summary>
    ''' Opens the caller's connection, fills a new data set and returns its table through
    ''' objDataTable. The connection and adapter stay with the caller.
    ''' </summary>
    Public Function ExcelToDataTable(ByVal strWorkbookFile As String, _
                                   ByVal strSQL As String, _
                                   ByVal objConn As System.Data.OleDb.OleDbConnection, _
                                   ByRef objAdapter As System.Data.OleDb.OleDbDataAdapter, _
                                   ByRef objDataTable As Object, _
                                   Optional ByVal blnIncludeHeadings As Boolean = True, _
                                   Optional ByVal blnForceText As Boolean = False) As Short

        'Copies the contents of an Excel range to a data set/table

        'Parameters:
        '   strWorkbookFile=Name of the workbook who's data you want to copy.
        '   strSQL=The select statement used to copy the data. For example
        '   Select * from [Sheet1$A1:C3]
        '   Note that the sheet must be referred to as its name, and not
        '   Sheet1 or Sheet2 etc... and the string must end with a $.
        '   blnIncludeHeadings: Boolean that will copy heading names and formatting
        '   if you want to.
        '   Note that if set to false, you will get generalised field names

        'Creation date: 12/09/2006
        'Note: Added January 2007

        '----------------------------------------------------------------------
        'Change History
        'Date: 03/05/2007
        'Change: Improved checking for Excel version.
        '   This should allow for new releases of Excel to be automatically
        '   handled by the DLL if they are backwards compatible.
        '----------------------------------------------------------------------
        On Error GoTo Err_Routine

        Dim ds As DataSet
        Dim strLine As String
        Dim strExcelVersion As String


        strLine = "NO"
        If blnIncludeHeadings Then strLine = "YES"

        'Extensions other than 5 and 8 are not supported, so we don't bother.
        'That leaves only two options, so issue the correct one.
        strExcelVersion = "5"
        If Val(CStr(IsExcelAvailable)) > 7 Then
            strExcelVersion = "8"
        End If

        'Open Excel
        Dim strProvider As String
        If excelVersion > 11 Then
            strProvider = "Microsoft.ACE.OLEDB." & CStr(excelVersion) & ".0" & ";Data Source=" & strWorkbookFile & ";Extended Properties=""Excel 12.0 Xml;"
        Else
            strProvider = "Microsoft.Jet.OLEDB.4.0;Data Source=" & strWorkbookFile & ";Extended Properties=""Excel " & strExcelVersion & ".0;"
        End If
        'Open connection
        With objConn
            If blnForceText Then
                .ConnectionString = "Provider=" & strProvider & "IMEX=1;HDR=" & strLine & """"
            Else
                .ConnectionString = "Provider=" & strProvider & "HDR=" & strLine & """"
            End If
            .Open()
        End With


        'Set database connection
        objAdapter = New System.Data.OleDb.OleDbDataAdapter(strSQL, objConn)
        ds = New DataSet("ds")

        objAdapter.Fill(ds, "data")
        ' The first table is the "data" table filled above.
        objDataTable = ds.Tables(0)

        Return (1)

Err_Routine:
        Return (-1)

    End Function


#End Region
#Region " READ EXCEL TO DATA READER "

    ''' <summary>
    ''' Opens the caller's connection and returns a live reader over strSQL. Returns 1 on
    ''' success or -1 on error.
    ''' </summary>
    Public Function ExcelToDataReader(ByVal strWorkbookFile As String, _
                                    ByVal strSQL As String, _
                                    ByVal objConn As System.Data.OleDb.OleDbConnection, _
                                    ByRef objReader As System.Data.OleDb.OleDbDataReader, _
                                    Optional ByVal blnIncludeHeadings As Boolean = True, _
                                    Optional ByVal blnForceText As Boolean = False) As Short

        'Copies the contents of an Excel range to a data reader

        'Parameters:
        '   strWorkbookFile=Name of the workbook who's data you want to copy.
        '   strSQL=The select statement used to copy the data. For example
        '   Select * from [Sheet1$A1:C3]
        '   Note that the sheet must be referred to as its name, and not
        '   Sheet1 or Sheet2 etc... and the string must end with a $.
        '   blnIncludeHeadings: Boolean that will copy heading names and formatting
        '   if you want to.
        '   Note that if set to false, you will get generalised field names

        'Creation date: 12/09/2006
        'Note: Added January 2007

        '----------------------------------------------------------------------
        'Change History
        'Date: 03/05/2007
        'Change: Improved checking for Excel version.
        '   This should allow for new releases of Excel to be automatically
        '   handled by the DLL if they are backwards compatible.
        '----------------------------------------------------------------------

        On Error GoTo Err_Routine
        Dim objCmd As OleDbCommand
        Dim strLine As String
        Dim strExcelVersion As String


        strLine = "NO"
        If blnIncludeHeadings Then strLine = "YES"

        'Extensions other than 5 and 8 are not supported, so we don't bother.
        'That leaves only two options, so issue the correct one.
        strExcelVersion = "5"
        If Val(CStr(IsExcelAvailable)) > 7 Then
            strExcelVersion = "8"
        End If

        'Open Excel
        Dim strProvider As String
        If excelVersion > 11 Then
            strProvider = "Microsoft.ACE.OLEDB." & CStr(excelVersion) & ".0" & ";Data Source=" & strWorkbookFile & ";Extended Properties=""Excel 12.0 Xml;"
        Else
            strProvider = "Microsoft.Jet.OLEDB.4.0;Data Source=" & strWorkbookFile & ";Extended Properties=""Excel " & strExcelVersion & ".0;"
        End If
        'Open connection
        With objConn
            If blnForceText Then
                .ConnectionString = "Provider=" & strProvider & "IMEX=1;HDR=" & strLine & """"
            Else
                .ConnectionString = "Provider=" & strProvider & "HDR=" & strLine & """"
            End If
            .Open()
        End With

        'Set database connection
        objCmd = New OleDbCommand(strSQL, objConn)
        ' The reader needs the connection to stay open while it is in use. The caller must
        ' close the reader before closing objConn.
        objReader = objCmd.ExecuteReader
        Return (1)

Err_Routine:
        Return (-1)


    End Function


#End Region
#End Region


#End Region


End Class
