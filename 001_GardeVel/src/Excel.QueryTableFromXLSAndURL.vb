Option Compare Text

Imports ADODB

Partial Public Class Excel


    '************************************************************************************
    ' Creates a new querytable in a new or existing worksheet i.e. add an existing *.xls
    ' file as a new querytable from the 'Data' menu in the spreadsheet
    '
    ' Returns: 1 if successful, <0 if not
    '
    ' strXLS = the *.xls file path
    ' objSheet = worksheet object or number to add query table to
    ' strRange = the upper left cell of the range to add the query table to
    ' blnAddToNewSheet = specifies whether to add the querytable to a new worksheet or not
    ' blnFirstRowIsHeader = if the first row is the header row
    ' strName = the name of the querytable. If not specified then the sheet name is used
    ' strPassword = the connection password. Only applies to non-Microsoft xls files.
    ' strUserID = the connection user id. Only applies to non-Microsoft xls files.
    ' blnFieldNames = specifies whether to insert field names
    ' blnRowNumbers = specifies whether to insert row numbers
    '************************************************************************************
    Public Function CreateQueryTableFromXLS(ByVal strXLS As String, ByVal objSheet As Object, _
                                        ByVal strRange As String, Optional ByVal blnAddToNewSheet As Boolean = False, _
                                        Optional ByVal blnFirstRowIsHeader As Boolean = True, Optional ByVal strName As String = "", _
                                        Optional ByVal strPassword As String = "", Optional ByVal strUserID As String = "", _
                                        Optional ByVal blnFieldNames As Boolean = True, _
                                        Optional ByVal blnRowNumbers As Boolean = False) As Short

        ' Errors are checked through Err.Number until the handler takes over, so setup failures
        ' return -1 or -2 instead of raising.
        On Error Resume Next

        Dim strConn As String
        Dim strTableName As String
        Dim arrTables() As String
        Dim strProvider As String

        If Not IsExcelUp() Then
            CreateQueryTableFromXLS = -1
            Exit Function
        End If

        ' Any error from Activate returns -2.
        objWorkbook.Activate()
        If Err.Number <> 0 Then
            CreateQueryTableFromXLS = -2
            Exit Function
        End If

        On Error GoTo Error_Renamed

        'add new worksheet to active workbook
        If blnAddToNewSheet Then
            objWorkbook.Worksheets.Add()
            ' The sheet just added is the active one, so it becomes the target instead of the
            ' current objWorksheet.
            objWorksheet = objWorkbook.ActiveSheet
        End If

        'get file name of xls file
        strTableName = strXLS
        ' InStrRev returns 0 when there is no backslash, so the whole string is kept;
        ' "C:\data\Sales.xls" becomes "Sales.xls", then "Sales".
        strTableName = Mid(strTableName, InStrRev(strTableName, "\") + 1)
        strTableName = Replace(strTableName, ".xls", "")

        'get provider identifier based on excel version
        If excelVersion > 11 Then strProvider = "Microsoft.ACE.OLEDB." & excelVersion & ".0" Else strProvider = "Microsoft.Jet.OLEDB.4.0"

        'create connection string
        strConn = "OLEDB;Provider=" & strProvider & ";Password=""""" & _
        ";User ID=" & strUserID & ";Data Source=" & strXLS & ";Mode=Share Deny Write" & _
        ";Extended Properties=""HDR=" & IIf(blnFirstRowIsHeader, "YES", "NO") & ";""" & _
        ";Jet OLEDB:System database="""";" & _
        "Jet OLEDB:Registry Path="""";" & _
        "Jet OLEDB:Database Password=" & strPassword & ";" & _
        "Jet OLEDB:Engine Type=35;" & _
        "Jet OLEDB:Database Locking Mode=0;" & _
        "Jet OLEDB:Global Partial Bulk Ops=2;" & _
        "Jet OLEDB:Global Bulk Transactions=1;" & _
        "Jet OLEDB:New Database Password="""";" & _
        "Jet OLEDB:Create System Database=False;" & _
        "Jet OLEDB:Encrypt Database=False;" & _
        "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
        "Jet OLEDB:Compact Without Replica Repair=False;" & _
        "Jet OLEDB:SFP=False"


        'create query table on the worksheet
        With objWorksheet.QueryTables.Add(Connection:=strConn, Destination:=objWorksheet.range(strRange))

            ' With xlCmdTable, CommandText holds table names, not SQL.
            .CommandType = 3 'xlCmdTable

            'determine table name from object passed as a param
            'only supports sheet numbers and sheet names (e.g. 1 or "Sheet1")
            If VarType(objSheet) = VariantType.Integer Then
                ReDim arrTables(0)
                ' OLE DB exposes a sheet as a table whose name ends in "$", e.g. 2 gives
                ' "Sheet2$". Only Integer values match here; other numeric types fall through to
                ' "Sheet1$".
                arrTables(0) = "Sheet" & CStr(objSheet) & "$"
                .CommandText = arrTables
            ElseIf VarType(objSheet) = VariantType.String Then
                ReDim arrTables(0)
                arrTables(0) = Trim(CStr(objSheet)) & "$"
                .CommandText = arrTables
            Else
                'pass in "Sheet1$" if no param is passed in
                ReDim arrTables(0)
                arrTables(0) = "Sheet1$"
                .CommandText = arrTables
            End If

            'set table name. If not supplied then use name of table itself
            If Trim(strName) = "" Then
                .Name = strTableName
            Else
                .Name = strName
            End If

            'fill, preserving source data formats
            .FieldNames = blnFieldNames
            .RowNumbers = blnRowNumbers
            .FillAdjacentFormulas = False
            .PreserveFormatting = True
            .RefreshOnFileOpen = False
            .BackgroundQuery = True
            .RefreshStyle = 1
            ' The connection password is not stored in the workbook.
            .SavePassword = False
            .SaveData = True
            .AdjustColumnWidth = True
            .RefreshPeriod = 0
            .PreserveColumnInfo = True
            .SourceDataFile = strXLS
            ' BackgroundQuery True is stored for later refreshes, but this first refresh runs
            ' synchronously so the table is filled before the function returns.
            .Refresh(BackgroundQuery:=False)

        End With

        CreateQueryTableFromXLS = 1

        Exit Function

Error_Renamed:
        CreateQueryTableFromXLS = -3

End Function


    '************************************************************************************
    ' Retrieves a web page to Excel
    ' Returns 1 if successful
    ' Returns the following error codes:
    ' -1 Excel not up
    ' -2 Excel not visible
    ' -3 error getting web page
    '
    ' strURL = the URL to retrieve
    '************************************************************************************
    Public Function CreateWorksheetFromURL(ByVal strURL As String, ByVal strSheetName As String, _
                Optional ByVal lngWebFormat As WebFormatType = WebFormatType.xloWebFormatAll, _
                Optional ByVal blnUpdate As Boolean = False) As Short

        On Error Resume Next

        If Not IsExcelUp() Then
            CreateWorksheetFromURL = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number <> 0 Then
            CreateWorksheetFromURL = -2
            Exit Function
        End If

        On Error GoTo Error_Renamed

        'ensure web format type is valid
        'http://msdn.microsoft.com/library/default.asp?url=/library/en-us/olemsaccess/html/ODC_VAune_WebFormatType.asp
        If lngWebFormat < 1 Or lngWebFormat > 3 Then lngWebFormat = WebFormatType.xloWebFormatAll

        'set sheetname
        If Trim(strSheetName) = "" Then strSheetName = "Sheet" & objWorkbook.Sheets.Count + 1

        ' Deleting first lets the new sheet take the same name; the result of DeleteWorksheet is
        ' not checked.
        If blnUpdate Then
            'attempt to delete sheet
            DeleteWorksheet(strSheetName, Nothing, False, "")
        End If

        'add new sheet. create a querytable to the web page
        objWorkbook.Worksheets.Add().Move(After:=objWorkbook.Worksheets(objWorkbook.Worksheets.Count))
        ' Relies on the moved new sheet still being active.
        objWorksheet = objWorkbook.ActiveSheet
        ' Renaming to a name already in the workbook raises an error and returns -3.
        objWorksheet.Name = Trim(strSheetName)

        ' The "URL;" prefix makes this a web query; A1 is left free for the timestamp.
        With objWorksheet.QueryTables.Add(Connection:="URL;" & strURL, Destination:=objWorksheet.range("A2"))
            .Name = strSheetName
            ' Only the first table on the page is imported.
            .WebTables = "1"
            .PreserveFormatting = True
            .RefreshOnFileOpen = False
            .BackgroundQuery = False
            .RefreshStyle = 1
            .SaveData = True
            .AdjustColumnWidth = True
            ' Already limited to 1 through 3 above.
            .WebFormatting = lngWebFormat
            .Refresh(BackgroundQuery:=False) 'perform 'synchronous' rather than asynchronous web pull
        End With

        ' Records when the page was pulled.
        objWorksheet.range("A1") = Now

        CreateWorksheetFromURL = 1

        Exit Function

Error_Renamed:
        CreateWorksheetFromURL = -3
        Exit Function

    End Function


    '************************************************************************************
    ' Deletes all hyperlinks in the workbook or specified worksheet
    ' Returns the number of hyperlinks deleted, <=0 if not
    ' intScope = scope type i.e. workbook, worksheet or range
    ' Returns the following error codes:
    ' -1 Excel not up
    ' -2 Excel not visible
    ' -3 invalid intScope value passed in
    ' -4 error whilst deleting
    '************************************************************************************
    Public Function DeleteHyperlinks(ByVal intScope As ScopeType, _
                Optional ByVal strRange As String = "") As Integer

        On Error Resume Next

        Dim objSheet As Object
        Dim objLink As Object
        Dim objCells As Object
        Dim intLinks As Integer
        Dim intDel As Integer

        If Not IsExcelUp() Then
            DeleteHyperlinks = -1
            Exit Function
        End If

        objWorkbook.Activate()

        If Err.Number <> 0 Then
            DeleteHyperlinks = -2
            Exit Function
        End If

        'ensure the scope value passed in is valid
        If intScope < 0 Or intScope > 2 Then
            DeleteHyperlinks = -3
            Exit Function
        End If

        On Error GoTo Error_Renamed

        Select Case intScope

            Case ScopeType.xloWorkbook 'delete all links in the workbook

                'count all links in all worksheets to see if there are any
                For Each objSheet In objWorkbook.Worksheets
                    ' Counting first lets an empty workbook return 0 without touching any sheet.
                    intLinks = intLinks + objSheet.Hyperlinks.Count
                Next objSheet

                ' Exits with the default of 0.
                If intLinks = 0 Then Exit Function 'no links

                For Each objSheet In objWorkbook.Worksheets
                    'ensure not a protected worksheet
                    If Not objSheet.ProtectContents Then
                        For Each objLink In objSheet.Hyperlinks
                            intDel = intDel + 1
                            objLink.Delete()
                        Next objLink
                    End If
                Next objSheet

            ' Uses the stored objWorksheet, which need not be the sheet shown.
            Case ScopeType.xloWorksheet 'delete all links in the active worksheet

                'count links in worksheet. exit if none
                If objWorksheet.Hyperlinks.Count = 0 Then Exit Function

                'ensure not a protected worksheet
                If objWorksheet.ProtectContents Then
                    'worksheet is protected
                    GoTo Error_Renamed
                End If

                'then find and delete them all
                For Each objLink In objWorksheet.Hyperlinks
                    intDel = intDel + 1
                    objLink.Delete()
                Next objLink

            Case ScopeType.xloRange 'delete all links in the specified range

                'ensure a range is passed in
                If Trim(strRange) = "" Then GoTo Error_Renamed

                ' An invalid address raises an error and returns -4.
                objCells = objWorksheet.range(strRange)

                ' Parent of the range is its worksheet.
                If objCells.Parent.ProtectContents Then
                    'worksheet is protected
                    GoTo Error_Renamed
                End If

                ' Returns 0 when the range holds no links.
                If objCells.Hyperlinks.Count = 0 Then Exit Function 'no link in the range

                For Each objLink In objCells.Hyperlinks
                    intDel = intDel + 1
                    objLink.Delete()
                Next objLink

        End Select

        ' Number of links deleted; 0 when none were found.
        DeleteHyperlinks = intDel

        Exit Function

Error_Renamed:
        DeleteHyperlinks = -4
        Exit Function

    End Function


End Class
