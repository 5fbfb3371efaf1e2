Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Xml
Imports VB = Microsoft.VisualBasic
Partial Public Class Excel

    ''' <summary>
    ''' Copies the worksheet block from intStartRow/intStartCol to intEndRow/intEndCol into
    ''' strTable. It returns 1 on success, -1 if Excel is not up, -2 if the workbook cannot be
    ''' activated, -3 for a start cell out of range, -4 if the connection fails, -5 if the table
    ''' cannot be opened, and -6 if the copy fails and is rolled back. Only the start cell is range
    ''' checked; the end row and column are used as given.
    ''' </summary>
    Public Function ExcelToADODatabaseTable(ByVal strDSN As String, ByVal strTable As String, ByVal intStartRow As Integer, ByVal intStartCol As ColType, ByVal intEndRow As Integer, ByVal intEndCol As ColType, Optional ByVal blnStopAtEmptyRow As Boolean = False, Optional ByVal blnIgnoreEmptyRow As Boolean = False, Optional ByVal strUserID As String = "", Optional ByVal strPassword As String = "", Optional ByVal blnOverwrite As Boolean = False, Optional ByVal blnCellValue As Boolean = False) As Short
        Dim intRecordRow As Integer
        Dim intRecordCol As Integer
        Dim objConn As Object
        Dim objRecd As Object
        Dim intRow As Integer
        Dim blnEmptyRow As Boolean
        Dim strDB As String

        On Error Resume Next

        If Not IsExcelUp() Then
            ExcelToADODatabaseTable = -1 : Exit Function
        End If

        ' Under Resume Next, a failure here is seen only through the Err check that follows.
        objWorkbook.Activate() ' So that App object is set

        If Err.Number <> 0 Then
            ExcelToADODatabaseTable = -2
            Exit Function
        End If

        ' Rows are limited to 1..MAX_ROWS and columns to 1..256.
        If intStartRow < 1 Or intStartCol < 1 Or intStartRow > MAX_ROWS Or intStartCol > MAX_COLS Then
            ExcelToADODatabaseTable = -3
            Exit Function
        End If

        objConn = CreateObject("ADODB.Connection")

        strDB = "DSN=" & strDSN & ";UID=" & strUserID & ";PWD=" & strPassword & ";"
        objConn.Open(strDB)
        If Err.Number <> 0 Then
            ExcelToADODatabaseTable = -4
            Exit Function
        End If

        objRecd = CreateObject("ADODB.Recordset")
        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.CursorLocation. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objRecd.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.CacheSize. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objRecd.CacheSize = 20
        'UPGRADE_WARNING: Uses a variable number of parameters. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="3C1E4426-0B80-443E-B943-0627CD55D48B"'
        objRecd.Open(strTable, objConn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        ' The connection is already open at this point, so it is closed before returning -5. On -4
        ' nothing is left open.
        If Err.Number <> 0 Then
            'UPGRADE_WARNING: Couldn't resolve default property of object objConn.Close. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            objConn.Close()
            objConn = Nothing
            ExcelToADODatabaseTable = -5
            Exit Function
        End If
        ' From here on, any error jumps to ErrorComp, which rolls back the whole transaction.
        ' Either every copied row is committed or none is.
        On Error GoTo ErrorComp

        'UPGRADE_WARNING: Couldn't resolve default property of object objConn.BeginTrans. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objConn.BeginTrans()

        ' The deletes run inside the same transaction as the inserts, so a later failure restores
        ' the old rows along with discarding the new ones.
        If blnOverwrite Then
            'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.EOF. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            Do While Not objRecd.EOF
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.Delete. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                objRecd.Delete()
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.MoveNext. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                objRecd.MoveNext()
            Loop
        End If

        For intRecordRow = intStartRow To intEndRow
            blnEmptyRow = True
            ' A row counts as empty only when every cell in the range trims to zero length. The
            ' test reads Value or Text to match what is later copied.
            For intRecordCol = intStartCol To intEndCol
                If blnCellValue Then
                    If Len(Trim(objWorksheet.Cells(intRecordRow, intRecordCol).Value)) Then
                        blnEmptyRow = False
                        Exit For
                    End If
                Else
                    If Len(Trim(objWorksheet.Cells(intRecordRow, intRecordCol).Text)) Then
                        blnEmptyRow = False
                        Exit For
                    End If
                End If
            Next

            ' When both flags are set, stopping takes precedence. When neither is set, an empty
            ' row is still inserted as a record of blank values.
            If blnStopAtEmptyRow And blnEmptyRow Then
                Exit For
            ElseIf blnIgnoreEmptyRow And blnEmptyRow Then
                GoTo NextRecord
            End If

            ' add rows to the recordset
            'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.AddNew. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            objRecd.AddNew()
            ' intRow is the target field index, not a worksheet row. Worksheet columns map to
            ' fields by position: with intStartCol 3 and intEndCol 5, columns 3, 4 and 5 fill
            ' fields 0, 1 and 2.
            intRow = 0
            For intRecordCol = intStartCol To intEndCol
                If blnCellValue Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                    objRecd(intRow).Value = objWorksheet.Cells(intRecordRow, intRecordCol).Value
                Else
                    'UPGRADE_WARNING: Couldn't resolve default property of object objWorksheet.Cells(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                    objRecd(intRow).Value = objWorksheet.Cells(intRecordRow, intRecordCol).Text
                End If
                intRow = intRow + 1
            Next
            'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.Update. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            objRecd.Update()
NextRecord:
        Next
        'UPGRADE_WARNING: Couldn't resolve default property of object objConn.CommitTrans. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objConn.CommitTrans()
        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.Close. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objRecd.Close()
        'UPGRADE_WARNING: Couldn't resolve default property of object objConn.Close. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objConn.Close()
        objRecd = Nothing
        objConn = Nothing
        ExcelToADODatabaseTable = 1

        Exit Function

ErrorComp:
        ' A record still being added must be cancelled before the recordset can be closed.
        If objRecd.EditMode <> 0 Then objRecd.CancelUpdate()
        'UPGRADE_WARNING: Couldn't resolve default property of object objConn.RollbackTrans. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objConn.RollbackTrans()
        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.Close. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objRecd.Close()
        'UPGRADE_WARNING: Couldn't resolve default property of object objConn.Close. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objConn.Close()
        objRecd = Nothing
        objConn = Nothing
        ExcelToADODatabaseTable = -6
        Exit Function

    End Function

    ''' <summary>
    ''' Returns the version string of a new Excel instance, or an empty string if one cannot be
    ''' created. Each call starts and quits its own instance.
    ''' </summary>
    Public Function IsExcelAvailable() As String
        Dim objApp As Object

        On Error Resume Next

        objApp = CreateObject("Excel.Application")
        If Err.Number <> 0 Then
            IsExcelAvailable = ""
            Exit Function
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object objApp.version. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        IsExcelAvailable = objApp.version 'Excel version
        'UPGRADE_WARNING: Couldn't resolve default property of object objApp.Quit. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objApp.Quit() : objApp = Nothing

    End Function

    ''' <summary>
    ''' Fills arr row by row from the current record to EOF, skipping the "$Text" field. With
    ''' headings set, field names go into row 0 and the data starts at row 1. Any error, such as an
    ''' index past the array bounds, is ignored here and the loop goes on, so a caller's CleanUp
    ''' handler is never reached from inside this routine.
    ''' </summary>
    Private Sub printtbl(ByVal rs As Object, ByVal indent As Object, ByVal headings As Object, ByVal arr As Object)
        Dim fld As Object
        Dim c As Integer, r As Integer, i As Integer

        On Error Resume Next

        If headings Then
            'UPGRADE_WARNING: Couldn't resolve default property of object rs.Fields.Count. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            For c = 0 To rs.Fields.Count - 1
                If rs(c).Name <> "$Text" And rs(c).Type <> 136 Then 'chapters are skipped, as in the rows
                    'UPGRADE_WARNING: Couldn't resolve default property of object arr(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                    arr(r, i) = rs(c).Name
                    i = i + 1
                End If
            Next
            r = r + 1
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object rs.EOF. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        Do While rs.EOF <> True

            i = 0
            'UPGRADE_WARNING: Couldn't resolve default property of object rs.Fields. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            For Each fld In rs.Fields
                'UPGRADE_WARNING: Couldn't resolve default property of object fld.Name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                If fld.Name <> "$Text" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object fld.Type. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                    If fld.Type <> 136 Then  'skip fields which are "chapters"
                        'UPGRADE_WARNING: Couldn't resolve default property of object fld.Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                        arr(r, i) = fld.Value

                        i = i + 1
                    End If
                End If
            Next
            r = r + 1
            'UPGRADE_WARNING: Couldn't resolve default property of object rs.MoveNext. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            rs.MoveNext() 'Move next.
        Loop

    End Sub

    ''' <summary>
    ''' Binds objRecd to the XML data source provider and opens strXMLFile. It returns 1 on success,
    ''' -1 if no data source version could be set, and -2 if the file cannot be opened.
    ''' </summary>
    Public Function XMLFileToADORecordset(ByVal strXMLFile As String, ByVal objRecd As Object) As Short

        On Error Resume Next

        'To determine the version of xml library installed, perform the following steps:
        '1.Click Start, then click Run.
        '2.In the Open box, type regedit and then click OK.
        '3.Find the key HKEY_CLASSES_ROOT\MSXML2.DSOControl, note the CLSID
        '4.Using the registry editor, search for the CLSID under HKEY_CLASSES_ROOT\CLSID.  Note the version
        'objRecd For Each dsocontrol version MSXML2.DSOControl = DSO Interface MSXML 2.5 (MSXMLDSO.DLL) http://support.microsoft.com/kb/278992 MSXML2.DSOControl.2.6 - DSO Interface, MSXML30 SP4
        'The DSO supports both MSXML 2.0 and MSXML 3.0. MSXML 2.x is no longer supported to redistributable.
        'MSXML2.DSOControl under registry HKEY_CLASSES_ROOT\CLSID\{7C6E29DC-F2DD-11D0-9A4C-0060973145EF}\ProgID  MSXML2.DSOControl.3.0 under registry HKEY_CLASSES_ROOT\CLSID\{F6D90F16-9C73-11D3-B32E-00C04F990BB4}\ProgID

        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.ActiveConnection. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl;"

        ' Under Resume Next the failed assignment leaves Err set, so it must be cleared before
        ' each retry, or the next check would see the old error. Data sources are tried
        ' unversioned first, then 2.6, then 3.0.
        If Err.Number <> 0 Then
            Err.Clear()
            'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.ActiveConnection. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.2.6;"
            If Err.Number <> 0 Then
                Err.Clear()
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.ActiveConnection. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.3.0;"
                If Err.Number <> 0 Then
                    Err.Clear()
                    XMLFileToADORecordset = -1 : Exit Function
                Else

                End If
            Else
            End If
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.Open. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objRecd.Open(strXMLFile)
        If Err.Number <> 0 Then
            XMLFileToADORecordset = -2 : Exit Function
        End If
        XMLFileToADORecordset = 1

    End Function

    ''' <summary>
    ''' Returns 1 on success, -2 if no data source version could be set, -3 if the file cannot be
    ''' opened, and -4 if the array cannot be filled.
    ''' </summary>
    Public Function XMLFileToArray(ByVal strXMLFile As String, ByRef objArray As Object, Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        Dim objRecd As Object

        On Error Resume Next
        ' The argument must be an Object variable, for instance one still set to Nothing. Any
        ' other variant type returns -1 before any XML work is done.
        If VarType(objArray).ToString <> "Object" Then
            XMLFileToArray = -1 : Exit Function
        End If

        objRecd = CreateObject("ADODB.Recordset")
        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.ActiveConnection. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl;"

        If Err.Number <> 0 Then
            Err.Clear()
            'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.ActiveConnection. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.2.6;"
            If Err.Number <> 0 Then
                Err.Clear()
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.ActiveConnection. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.3.0;"
                If Err.Number <> 0 Then
                    Err.Clear()
                    XMLFileToArray = -2 : Exit Function
                Else
                End If
            Else
            End If
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.Open. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objRecd.Open(strXMLFile)
        If Err.Number <> 0 Then
            objRecd = Nothing : XMLFileToArray = -3 : Exit Function
        End If

        ' Once the file is open, errors jump to CleanUp, so a failure while sizing the array
        ' returns -4.
        On Error GoTo CleanUp
        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.Fields.Count. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.RecordCount. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        ReDim objArray(objRecd.RecordCount - VB.IIf(blnIncludeHeadings, 0, 1), objRecd.Fields.Count - 2)

        printtbl(objRecd, 0, blnIncludeHeadings, objArray)
        objRecd = Nothing
        XMLFileToArray = 1 : Exit Function

CleanUp:
        objRecd = Nothing
        XMLFileToArray = -4
    End Function

    Public Function XMLFileToDataTable(ByVal strXMLFile As String, ByRef objDataTable As Object) As Short
        Dim objDs As DataSet
        Dim objSettings As XmlReaderSettings
        Dim objReader As XmlReader = Nothing

        On Error GoTo ErrComp

        objDs = New DataSet
        objSettings = New XmlReaderSettings
        ' DTDs are parsed, but with no resolver, external DTDs and entities are not fetched.
        objSettings.DtdProcessing = DtdProcessing.Parse
        objSettings.XmlResolver = Nothing
        objReader = XmlReader.Create(strXMLFile, objSettings)
        objDs.ReadXml(objReader)
        objReader.Close()
        ' Only the first table is returned. A file that yields no tables raises an error here,
        ' which returns -1.
        objDataTable = objDs.Tables(0)
        XMLFileToDataTable = 1
        Exit Function

ErrComp:
        ' The reader is closed on the error path too, because an error can occur after Create has
        ' succeeded.
        If Not objReader Is Nothing Then objReader.Close()
        XMLFileToDataTable = -1
    End Function

    Public Function XMLFileToDataGrid(ByVal strXMLFile As String, ByVal objDataGrid As Object) As Short
        Dim objDs As DataSet
        Dim objSettings As XmlReaderSettings
        Dim objReader As XmlReader = Nothing

        On Error GoTo ErrComp

        objDs = New DataSet
        objSettings = New XmlReaderSettings
        objSettings.DtdProcessing = DtdProcessing.Parse
        objSettings.XmlResolver = Nothing
        objReader = XmlReader.Create(strXMLFile, objSettings)
        objDs.ReadXml(objReader) 'An XML Schema isn't required.
        objReader.Close()

        'UPGRADE_WARNING: Couldn't resolve default property of object objDataGrid.DataSource. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objDataGrid.DataSource = objDs.Tables(0).DefaultView
        XMLFileToDataGrid = 1
        Exit Function

ErrComp:
        If Not objReader Is Nothing Then objReader.Close()
        XMLFileToDataGrid = -1
    End Function

    ''' <summary>
    ''' Returns 1 on success, -1 if Excel is not up, -2 if the workbook cannot be activated, -3 for
    ''' a target cell out of range, -4 if no data source version could be set, -5 if the file cannot
    ''' be opened, and -6 if filling or writing the cells fails.
    ''' </summary>
    Public Function XMLFileToExcel(ByVal strXMLFile As String, ByVal intRow As Integer, ByVal intCol As ColType, Optional ByVal intDisplay As DisplayType = DisplayType.xloNormal, Optional ByVal blnIncludeHeadings As Boolean = False) As Short
        Dim objRecd As Object
        Dim varTemp(,) As Object
        Dim intResult As Integer

        On Error Resume Next

        If Not IsExcelUp() Then
            XMLFileToExcel = -1 : Exit Function
        End If

        objWorkbook.Activate() ' So that App object is set

        If Err.Number <> 0 Then
            XMLFileToExcel = -2 : Exit Function
        End If

        If intRow < 1 Or intCol < 1 Or intRow > MAX_ROWS Or intCol > MAX_COLS Then
            XMLFileToExcel = -3 : Exit Function
        End If

        ' Any display value outside 0..1 falls back to normal display rather than failing.
        If intDisplay < 0 Or intDisplay > 1 Then
            intDisplay = DisplayType.xloNormal
        End If

        objRecd = CreateObject("ADODB.Recordset")
        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.ActiveConnection. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl;"

        If Err.Number <> 0 Then
            Err.Clear()
            'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.ActiveConnection. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.2.6;"
            If Err.Number <> 0 Then
                Err.Clear()
                'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.ActiveConnection. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                objRecd.ActiveConnection = "Provider=MSDAOSP; Data Source=MSXML2.DSOControl.3.0;"
                If Err.Number <> 0 Then
                    Err.Clear()
                    XMLFileToExcel = -4 : Exit Function
                Else
                End If
            Else
            End If
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.Open. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        objRecd.Open(strXMLFile)
        If Err.Number <> 0 Then
            objRecd = Nothing : XMLFileToExcel = -5 : Exit Function
        End If

        On Error GoTo CleanUp
        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.Fields.Count. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        'UPGRADE_WARNING: Couldn't resolve default property of object objRecd.RecordCount. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        ReDim varTemp(objRecd.RecordCount - VB.IIf(blnIncludeHeadings, 0, 1), objRecd.Fields.Count - 2)

        printtbl(objRecd, 0, blnIncludeHeadings, varTemp)
        intResult = TwoDArrayToExcel(varTemp, intRow, intCol, intDisplay, False)

        objRecd = Nothing
        ' A result other than 1 from TwoDArrayToExcel is reported as -6, the same code as an error
        ' during the copy.
        If intResult = 1 Then
            XMLFileToExcel = 1 : Exit Function

        Else
            XMLFileToExcel = -6 : Exit Function
        End If

CleanUp:
        objRecd = Nothing
        XMLFileToExcel = -6 : Exit Function

    End Function


End Class
