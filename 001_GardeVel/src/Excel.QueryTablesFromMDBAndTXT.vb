' Adds Excel query tables that load either a whole table from an Access database over OLE DB or a
' text file into a given range of the workbook. Both methods follow the same order: check that
' Excel is up with IsExcelUp, activate objWorkbook, optionally add a sheet and make it the shared
' objWorksheet, then configure the query table and refresh it synchronously. Each returns 1 on
' success, -1 when Excel is not up, -2 when activating the workbook fails and -3 for any later
' error. Option Compare Text makes string comparisons here case-insensitive.
Option Compare Text

Partial Public Class Excel
    Public Function CreateQueryTableFromMDB(ByVal strMDB As String, ByVal strTable As String, ByVal strRange As String, Optional ByVal blnAddToNewSheet As Boolean = False, Optional ByVal strName As String = "", Optional ByVal strPassword As String = "", Optional ByVal strUserID As String = "", Optional ByVal blnFieldNames As Boolean = True, Optional ByVal blnRowNumbers As Boolean = False) As Short
        'Connect to an MDB by Queries
        'Returns an error code
        Dim strConnection As String
        ' A one-element array because the command text is assigned as an array, and the element
        ' holds only the table name.
        Dim strSQL(0) As String

        ' Errors are resumed here so a failed Activate can be detected through Err.Number and
        ' mapped to -2 instead of reaching ErrorHandler.
        On Error Resume Next
        If Not IsExcelUp() Then
            CreateQueryTableFromMDB = -1
            Exit Function
        End If

        objWorkbook.Activate()
        If Err.Number <> 0 Then
            CreateQueryTableFromMDB = -2
            Exit Function
        End If

        'check to see if we add data to new sheet or not
        On Error GoTo ErrorHandler
        If blnAddToNewSheet Then
            objWorkbook.Worksheets.Add()
            ' Worksheets.Add makes the new sheet active, so ActiveSheet picks it up; objWorksheet
            ' stays pointed at it for later calls on this object.
            objWorksheet = objWorkbook.ActiveSheet
        End If

        Dim strProvider As String
        ' For example, an excelVersion of 14 gives the provider Microsoft.ACE.OLEDB.14.0, while 11
        ' or lower falls back to Jet 4.0.
        If excelVersion > 11 Then
            strProvider = "Microsoft.ACE.OLEDB." & excelVersion & ".0"
        Else
            strProvider = "Microsoft.Jet.OLEDB.4.0"
        End If


        ' The OLEDB prefix tells Excel the connection type; strPassword is passed as the Jet
        ' database password, not as the login Password, which is left empty.
        strConnection = "OLEDB;Provider=" & strProvider & ";" & _
        "Password=""" & """" & ";" & _
        "User ID=" & strUserID & ";" & _
        "Data Source=" & strMDB & ";" & _
        "Mode=Share Deny Write;" & _
        "Extended Properties=""" & """" & ";" & _
        "Jet OLEDB:System database=" & """""" & ";" & _
        "Jet OLEDB:Registry Path=" & """""" & ";" & _
        "Jet OLEDB:Database Password=" & strPassword & ";" & _
        "Jet OLEDB:Engine Type=5;" & _
        "Jet OLEDB:Database Locking Mode=0;" & _
        "Jet OLEDB:Global Partial Bulk Ops=2;" & _
        "Jet OLEDB:Global Bulk Transactions=1;" & _
        "Jet OLEDB:New Database Password=" & """""" & ";" & _
        "Jet OLEDB:Create System Database=False;" & _
        "Jet OLEDB:Encrypt Database=False;" & _
        "Jet OLEDB:Don't Copy Locale on Compact=False;" & _
        "Jet OLEDB:Compact Without Replica Repair=False;" & _
        "Jet OLEDB:SFP=False"

        ' With the table command type, the command text is just the table name, so the whole table
        ' is fetched.
        strSQL(0) = strTable
        With objWorksheet.QueryTables.Add(Connection:=strConnection, Destination:=objWorksheet.range(strRange))

            'Modification to support table as source
            .CommandType = 3 'XlCmdType.xlCmdTable
            .CommandText = strSQL
            'end mod

            If Trim(strName) = "" Then
                ' A blank or whitespace-only strName makes the query table take the table's name.
                .Name = strTable
            Else
                .Name = strName
            End If

            .FieldNames = blnFieldNames
            .RowNumbers = blnRowNumbers
            .FillAdjacentFormulas = False
            .PreserveFormatting = True
            .RefreshOnFileOpen = False
            .BackgroundQuery = True
            .RefreshStyle = 1 'XlCellInsertionMode.xlInsertDeleteCells
            .SavePassword = False
            .SaveData = True
            .AdjustColumnWidth = True
            .RefreshPeriod = 0
            .PreserveColumnInfo = True
            .SourceDataFile = strMDB

            ' Refreshing in the foreground blocks until the data is loaded, so a failing
            ' connection or table raises here and yields -3 rather than 1; the BackgroundQuery
            ' setting above only governs later refreshes.
            .Refresh(BackgroundQuery:=False)
        End With
        CreateQueryTableFromMDB = 1
        Exit Function

ErrorHandler:
        ' Any error after the GoTo, such as an invalid strRange or an unreachable database, ends
        ' here.
        CreateQueryTableFromMDB = -3
    End Function
    Public Function CreateQueryTableFromTXT(ByVal strTXT As String, ByVal strRange As String, Optional ByVal blnAddToNewSheet As Boolean = False, Optional ByVal strName As String = "", Optional ByVal blnFieldNames As Boolean = True, Optional ByVal blnRowNumbers As Boolean = False, Optional ByVal blnDelimited As Boolean = True, Optional ByVal lngTextQualifier As TextQualifierType = Excel.TextQualifierType.xloNone, Optional ByVal lngDelimiter As DelimiterType = Excel.DelimiterType.xloCommaDelimiter) As Short
        'Create Query Table from TXT
        'Parameters:
        'Name of TXT with full path
        'range string
        'name of qt
        'use fieldnames in first row
        'use rownumbers in first column
        'delimited?
        'text qualifier
        'delimiter
        'called functions: IsExcelUp
        'called subs: -none-
        'Returns an error code

        Dim objQt As Object
        Dim strTableName As String
        On Error Resume Next

        If Not IsExcelUp() Then Return -1

        objWorkbook.Activate()
        If Err.Number <> 0 Then Return -2

        'check to see if we add data to new sheet or not
        On Error GoTo ErrorHandler
        If blnAddToNewSheet Then
            objWorkbook.Worksheets.Add()
            objWorksheet = objWorkbook.ActiveSheet
        End If

        'extract table name from TXT file name
        strTableName = Mid(strTXT, InStrRev(strTXT, "\", , CompareMethod.Text) + 1)
        ' The name is the text after the last backslash with every .xls removed
        ' case-insensitively, so C:\data\Sales.XLS gives Sales while C:\data\sales.txt keeps
        ' sales.txt.
        strTableName = Replace(strTableName, ".xls", "", , , CompareMethod.Text)

        ' The TEXT prefix makes Excel read strTXT as a text file source.
        objQt = objWorksheet.QueryTables.Add(Connection:="TEXT;" & strTXT, Destination:=objWorksheet.range(strRange))
        With objQt
            If Trim(strName) = "" Then
                .Name = strTableName
            Else
                .Name = strName
            End If

            .FieldNames = blnFieldNames
            .RowNumbers = blnRowNumbers
            .FillAdjacentFormulas = False
            .PreserveFormatting = True
            .RefreshOnFileOpen = False
            .RefreshStyle = 1 'XlCellInsertionMode.xlInsertDeleteCells
            .SavePassword = False
            .SaveData = True
            .AdjustColumnWidth = True
            .RefreshPeriod = 0
            .TextFilePromptOnRefresh = False
            .TextFilePlatform = 437
            .TextFileStartRow = 1
            ' 1 selects delimited parsing and 2 fixed-width, following blnDelimited.
            .TextFileParseType = IIf(blnDelimited = True, 1, 2)
            .TextFileTextQualifier = lngTextQualifier
            .TextFileConsecutiveDelimiter = False
            If blnDelimited Then
                ' Only one delimiter flag is switched on; a value outside the four listed types
                ' falls back to comma.
                Select Case lngDelimiter
                    Case DelimiterType.xloTabDelimiter
                        .TextFileTabDelimiter = True
                    Case DelimiterType.xloSemicolonDelimiter
                        .TextFileSemicolonDelimiter = True
                    Case DelimiterType.xloCommaDelimiter
                        .TextFileCommaDelimiter = True
                    Case DelimiterType.xloSpaceDelimiter
                        .TextFileSpaceDelimiter = True
                    Case Else
                        .TextFileCommaDelimiter = True
                End Select
            Else
                ' For fixed-width parsing every delimiter flag is cleared.
                .TextFileTabDelimiter = False
                .TextFileSemicolonDelimiter = False
                .TextFileCommaDelimiter = False
                .TextFileSpaceDelimiter = False
            End If
            .TextFileTrailingMinusNumbers = True
            ' A foreground refresh, so import errors land in ErrorHandler before 1 is returned.
            .Refresh(BackgroundQuery:=False)
        End With
        Return 1

ErrorHandler:
        Return -3
    End Function

End Class
