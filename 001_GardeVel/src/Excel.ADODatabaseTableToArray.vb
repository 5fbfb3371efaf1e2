' Moves data between outside sources and Excel for the Excel class: it builds a pivot table over
' an external connection in the running Excel instance, writes a small binary workbook file from
' fixed records, and copies an ADO query result into a two-dimensional array. Each function
' returns a Short status where 1 means success and each negative value marks the stage that
' failed. The pivot function uses class state (IsExcelUp, objWorkbook, objExcel), so Excel must be
' running with the workbook set before it is called.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO

Partial Public Class Excel


    ''' <summary>
    ''' The wizard builds the table first, and the loops then find it by strTableName on the active
    ''' sheet, so the field loops only work if that name matches what the wizard created.
    ''' </summary>
    Function CreatePivotTableFromDB(ByVal arrConnection As Object, ByVal strTargetRange As String, ByVal arrRowFields As Object, ByVal arrColumnFields As Object, ByVal arrPivotFields As Object, Optional ByVal strTableName As String = "MyDBPivotTable", Optional ByVal blnRowTotals As Boolean = True, Optional ByVal blnColumnTotals As Boolean = True, Optional ByVal blnSaveData As Boolean = True) As Short

        ' Resume Next lets a failed Activate be caught here as -2 rather than falling to the
        ' general -4 handler.
        On Error Resume Next

        If Not (IsExcelUp) Then CreatePivotTableFromDB = -1 : Exit Function

        objWorkbook.Activate()
        If Err.Number <> 0 Then CreatePivotTableFromDB = -2 : Exit Function

        On Error GoTo GetOut

        ' All three field lists must be arrays, even for a single field; anything else returns -3
        ' before the wizard runs.
        If Not IsArray(arrRowFields) Or Not IsArray(arrColumnFields) Or Not IsArray(arrPivotFields) Then CreatePivotTableFromDB = -3 : Exit Function

        Dim lngRowNum, lngColNum As Integer

        With objExcel

            ' SourceType 2 tells the wizard the data comes from an external source described by
            ' arrConnection.
            .ActiveSheet.PivotTableWizard(SourceType:=2, SourceData:=arrConnection, TableDestination:=strTargetRange, TableName:=strTableName, RowGrand:=blnRowTotals, ColumnGrand:=blnColumnTotals, SaveData:=blnSaveData, HasAutoFormat:=True)

            For lngRowNum = LBound(arrRowFields) To UBound(arrRowFields)
                ' Orientation 1 puts each listed field in the row area; the loops below use 2 for
                ' the column area and 4 for the data area, following Excel's pivot field
                ' orientation values.
                .ActiveSheet.PivotTables(strTableName).PivotFields(arrRowFields(lngRowNum)).Orientation = 1
            Next

            For lngColNum = LBound(arrColumnFields) To UBound(arrColumnFields)
                .ActiveSheet.PivotTables(strTableName).PivotFields(arrColumnFields(lngColNum)).Orientation = 2
            Next

            For lngColNum = LBound(arrPivotFields) To UBound(arrPivotFields)
                .ActiveSheet.PivotTables(strTableName).PivotFields(arrPivotFields(lngColNum)).Orientation = 4
            Next

        End With

        CreatePivotTableFromDB = 1

        Exit Function

GetOut:

        CreatePivotTableFromDB = -4

    End Function

    ''' <summary>
    ''' Deletes any file already at the path, then writes four fixed records one after another in
    ''' binary mode; returns 1, or -1 if any file step fails.
    ''' </summary>
    Function CreateWorkbookFile(ByVal strWorkbook As String) As Short
        On Error GoTo GetOut

        Dim intFileChannel As Integer

        Dim rCOLWIDTHObj As COLWIDTH_RECORD
        Dim rGridLinesSuppressObj As PRINT_GRIDLINES_RECORD

        Dim rBEGINObj As BEG_FILE_RECORD
        Dim rENDObj As END_FILE_RECORD

        rBEGINObj.opcode = &H9
        rBEGINObj.length = &H4
        rBEGINObj.version = &H2
        rBEGINObj.ftype = &HA

        rENDObj.opcode = &HA

        rGridLinesSuppressObj.opcode = &H2B
        rGridLinesSuppressObj.length = &H2
        rGridLinesSuppressObj.PrintFlag = 0

        rCOLWIDTHObj.opcode = &H24
        rCOLWIDTHObj.length = &H4
        rCOLWIDTHObj.col1 = 0
        rCOLWIDTHObj.col2 = 0

        rCOLWIDTHObj.ColumnWidth = 2355

        ' overwrite existing file
        If Dir(strWorkbook) > "" Then Kill(strWorkbook)

        intFileChannel = FreeFile()

        FileOpen(intFileChannel, strWorkbook, OpenMode.Binary)

        ' Record number -1 writes at the current file position, so the records land in call order,
        ' with the begin record first and the end record last.
        FilePut(intFileChannel, rBEGINObj, -1) ' file begin
        FilePut(intFileChannel, rGridLinesSuppressObj, -1) ' print gridlines
        FilePut(intFileChannel, rCOLWIDTHObj, -1) ' column width
        FilePut(intFileChannel, rENDObj, -1) ' end of file

        FileClose(intFileChannel)

        CreateWorkbookFile = 1

        Exit Function
GetOut:
        CreateWorkbookFile = -1
    End Function

    ''' <summary>
    ''' objArray is replaced by a zero-based array indexed (row, field); -1 means VarType of the
    ''' argument is not Object, -2 the connection failed, -3 the query failed, and -4 a later step
    ''' failed.
    ''' </summary>
    Function ADODatabaseTableToArray(ByVal strDSN As String, ByVal strSQL As String, ByRef objArray As Object, Optional ByVal strUserID As String = "", Optional ByVal strPassword As String = "", Optional ByVal blnIncludeHeadings As Boolean = False) As Short

        On Error Resume Next

        If VarType(objArray).ToString <> "Object" Then ADODatabaseTableToArray = -1 : Exit Function

        Dim strConnection As String

        Dim lngArrayRowNum, lngArrayColNum As Integer

        Dim objConnection, objRecordSet As Object

        objConnection = CreateObject("ADODB.Connection")

        ' Empty optional credentials still produce empty UID= and PWD= entries.
        strConnection = "DSN=" & strDSN & ";" & "UID=" & strUserID & ";" & "PWD=" & strPassword & ";"
        objConnection.Open(strConnection)

        If Err.Number <> 0 Then ADODatabaseTableToArray = -2 : Exit Function

        objRecordSet = CreateObject("ADODB.Recordset")

        ' A client-side cursor gives RecordCount before any row is read, and the ReDim calls below
        ' use that count to size the array.
        objRecordSet.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        objRecordSet.CacheSize = 20

        objRecordSet.Open(strSQL, objConnection, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        ' The connection opened above is closed before returning -3, so a failed query does not
        ' leave it open.
        If Err.Number <> 0 Then objConnection.Close() : objConnection = Nothing : ADODatabaseTableToArray = -3 : Exit Function

        On Error GoTo GetOut

        If blnIncludeHeadings Then

            ' Row 0 holds the field names, so data starts at row 1 and the row upper bound is
            ' RecordCount; for 3 records and 2 fields the array is (3,1), rows 0 to 3.
            lngArrayRowNum = 1

            ReDim objArray(objRecordSet.RecordCount, ((objRecordSet.Fields.Count) - 1))

            For lngArrayColNum = 0 To ((objRecordSet.Fields.Count) - 1)
                objArray(0, lngArrayColNum) = objRecordSet(lngArrayColNum).Name
            Next

        Else

            lngArrayRowNum = 0

            ' Without headings, data starts at row 0; the same 3 records and 2 fields give (2,1).
            ReDim objArray((objRecordSet.RecordCount) - 1, ((objRecordSet.Fields.Count) - 1))

        End If

        Do While Not objRecordSet.EOF
            For lngArrayColNum = 0 To ((objRecordSet.Fields.Count) - 1)
                objArray(lngArrayRowNum, lngArrayColNum) = objRecordSet(lngArrayColNum).Value
            Next
            lngArrayRowNum = (lngArrayRowNum + 1)
            objRecordSet.MoveNext()
        Loop

        objRecordSet.Close()

        objConnection.Close()

        objRecordSet = Nothing

        objConnection = Nothing

        ADODatabaseTableToArray = 1

        Exit Function

GetOut:

        ' The handler closes both objects no matter which step failed, then returns -4.
        objRecordSet.Close()

        objConnection.Close()

        objRecordSet = Nothing

        objConnection = Nothing

        ADODatabaseTableToArray = -4

    End Function

End Class
