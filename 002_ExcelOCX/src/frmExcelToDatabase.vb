' A demo form whose buttons each move data between an Excel workbook, an Access database or XML
' files and an in-memory structure (ADO.NET DataSet, DataTable or data reader, or a classic ADO
' Recordset) through one call on the shared oExcel object. Each handler follows the same order: it
' stamps startTime, makes the oExcel call, writes the elapsed time to StatusBar1, then walks the
' result into a tab- or comma-separated string shown in a message box. The handlers share the
' variables startTime, i and AppPath and the oExcel object, which are declared outside this class.
' The variable i holds each call's return code.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class frmExcelToDatabase
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reads an Excel range through an OleDbDataAdapter handed back by oExcel, fills a DataSet and
    ''' lists the rows. The connection and adapter are passed ByRef-style as empty objects for the
    ''' call to populate.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dataset1 As DataSet
        Dim oleDbDataAdapter1 As OleDbDataAdapter
        Dim rw As DataRow
        Dim tbl As DataTable
        Dim col As DataColumn
        Dim strSQL As String
        Dim oleDbConnect1 As New OleDbConnection

        ' Jet's Excel SQL syntax treats the bracketed name as Sheet2 cells A18 through C20, a
        ' block of three columns by three rows.
        strSQL = "SELECT * FROM [Sheet2$A18:C20]"
        startTime = Now()


        i = oExcel.ExcelToDataAdapter(AppPath & "\sample2.xls", strSQL, oleDbConnect1, oleDbDataAdapter1, True, True)
        ' Subtracting two DateTimes gives a TimeSpan whose ToString reads as hh:mm:ss plus
        ' fractions, so 1.5 seconds shows as 00:00:01.5000000 before the word "seconds".
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        dataset1 = New DataSet("authors")
        ' Fill puts the query result into a table named "names" inside the DataSet, and the lookup
        ' by that name just below depends on it.
        oleDbDataAdapter1.Fill(dataset1, "names")
        oleDbConnect1.Close()
        tbl = dataset1.Tables("names")

        strSQL = ""
        ' The header line is built from column names, each followed by a tab, so headers line up
        ' with the values printed under them.
        For Each col In tbl.Columns
            strSQL = strSQL & col.ColumnName & Chr(9)
        Next
        strSQL = strSQL & vbCrLf & vbCrLf

        For Each rw In tbl.Rows
            For Each col In tbl.Columns
                ' Option Strict Off lets the Object cell value join the string directly with &.
                strSQL = strSQL & rw(col) & Chr(9)
            Next
            strSQL = strSQL & vbCrLf
        Next

        MsgBox(strSQL, MsgBoxStyle.OkOnly, "Data")

        oleDbConnect1 = Nothing
    End Sub

    ''' <summary>
    ''' Does the same read as Button1 but with a forward-only OleDbDataReader, so rows are consumed
    ''' once inside the Read loop.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim strSQL, fldTypName As String
        Dim rdr As OleDbDataReader
        Dim intI, intJ As Integer
        Dim oleDbConnect1 As New OleDbConnection

        strSQL = "SELECT * FROM [Sheet2$A18:C20]"
        startTime = Now()


        i = oExcel.ExcelToDataReader(AppPath & "\sample2.xls", strSQL, oleDbConnect1, rdr, True, True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        strSQL = ""
        ' intJ is the last field index; a result with no fields gives -1, so both For loops are
        ' skipped.
        intJ = rdr.FieldCount - 1
        For intI = 0 To intJ
            strSQL = strSQL & rdr.GetName(intI) & Chr(9)
        Next

        strSQL = strSQL & vbCrLf & vbCrLf
        Do While rdr.Read
            For intI = 0 To intJ
                ' VarType returns a VariantType enum, and its ToString name "Date" picks out
                ' DateTime cells so they print as short dates. All other values, including DBNull,
                ' go through ToString.
                fldTypName = VarType(rdr.Item(intI)).ToString
                Select Case fldTypName
                    Case "Date"
                        strSQL = strSQL & rdr.GetDateTime(intI).ToShortDateString & Chr(9)
                    Case Else
                        strSQL = strSQL & rdr.Item(intI).ToString & Chr(9)
                End Select
            Next
            strSQL = strSQL & vbCrLf
        Loop

        MsgBox(strSQL, MsgBoxStyle.OkOnly, "Data")

        ' The reader is closed before its connection, because the reader still holds the
        ' connection open while it reads.
        rdr.Close()
        oleDbConnect1.Close()
        rdr = Nothing
        oleDbConnect1 = Nothing
    End Sub
    ''' <summary>
    ''' Loads the same Excel range into a classic ADO Recordset through oExcel and lists its fields
    ''' and records.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim fld As ADODB.Field
        Dim myConnect As New ADODB.Connection
        Dim myRst As New ADODB.Recordset
        Dim strSQL As String


        ' Cursor location, type and lock type are set on the connection and recordset before they
        ' are handed to oExcel, so the call receives objects that are already configured.
        myConnect.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        myRst.CursorType = ADODB.CursorTypeEnum.adOpenStatic
        myRst.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        myRst.LockType = ADODB.LockTypeEnum.adLockPessimistic

        strSQL = "SELECT * FROM [Sheet2$A18:C20]"
        startTime = Now()

        i = oExcel.ExcelToADORecordset2(AppPath & "\sample2.xls", strSQL, myConnect, myRst)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        strSQL = ""
        ' The shared i is reused as the loop index, so after this loop it no longer holds the
        ' return code of the oExcel call.
        For i = 0 To myRst.Fields.Count - 1
            strSQL = strSQL & myRst.Fields(i).Name & Chr(9)
        Next
        strSQL = strSQL & vbCrLf & vbCrLf

        Do While Not myRst.EOF
            For i = 0 To myRst.Fields.Count - 1
                strSQL = strSQL & myRst.Fields(i).Value & Chr(9)
            Next
            strSQL = strSQL & vbCrLf
            myRst.MoveNext()
        Loop

        MsgBox(strSQL, MsgBoxStyle.OkOnly, "Recordset created from Excel")
        myRst.Close()
        myConnect.Close()
        myRst = Nothing
        myConnect = Nothing
    End Sub

    Private Sub frmExcelToDatabase_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    End Sub


    ''' <summary>
    ''' Copies two spreadsheet columns into the authors table of author.mdb through an open
    ''' Recordset, then lists that table.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim objConnect As ADODB.Connection
        Dim objRst As ADODB.Recordset
        Dim strSQL As String
        Dim strKey As String
        Dim fld As ADODB.Field

        objConnect = New ADODB.Connection
        objRst = New ADODB.Recordset


        ' The workbook is opened through Excel first, because the transfer below reads from the
        ' open sheet. CloseExcel then releases it once the transfer is done.
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", "sheet2", False, "", "", False)

        strKey = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
            AppPath & "\author.mdb;Persist Security Info=False"
        ' Jet 4.0 opens the Access file author.mdb that sits beside the application.
        objConnect.Open(strKey)

        objConnect.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        objRst.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        objRst.LockType = ADODB.LockTypeEnum.adLockOptimistic

        strSQL = "select * from authors"

        objRst.Open(strSQL, objConnect)

        startTime = Now()
        ' The numbers 19 and 20 are passed together with a column type, character for 19 and date
        ' for 20, which tells oExcel how to treat each source column.
        i = oExcel.ExcelToADORecordset(objConnect, objRst, 19, GardeVel.Excel.ColType.ExcelTypeChar, 20, GardeVel.Excel.ColType.ExcelTypeDate, False, True, False, False)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        oExcel.CloseExcel(False)

        ' MoveFirst rewinds the cursor so the listing starts at the first record, wherever the
        ' transfer left it.
        objRst.MoveFirst()
        strSQL = ""
        For i = 0 To objRst.Fields.Count - 1
            strSQL = strSQL & objRst.Fields(i).Name & Chr(9)
        Next
        strSQL = strSQL & vbCrLf & vbCrLf

        Do While Not objRst.EOF
            For i = 0 To objRst.Fields.Count - 1
                strSQL = strSQL & objRst.Fields(i).Value & Chr(9)
            Next
            strSQL = strSQL & vbCrLf
            objRst.MoveNext()
        Loop

        MsgBox(strSQL, MsgBoxStyle.OkOnly, "Recordset created from Excel")
        objRst.Close()
        objConnect.Close()
        objRst = Nothing
        objConnect = Nothing
    End Sub

    ''' <summary>
    ''' Loads portfolio.xml into an ADO Recordset and lists it as comma-separated lines. strItems
    ''' starts as Nothing, which VB concatenates as an empty string.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim objRst As New ADODB.Recordset
        Dim objFlds As ADODB.Field
        Dim strItems As String

        startTime = Now()
        i = oExcel.XMLFileToADORecordset(AppPath & "\portfolio.xml", objRst)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        'create a heading line for an output file
        For Each objFlds In objRst.Fields
            ' Fields named "$Text" are skipped in both the header and the data loops, which keeps
            ' every value under its own heading.
            If objFlds.Name <> "$Text" Then
                strItems = strItems & objFlds.Name & ","
            End If
        Next
        strItems = strItems & vbCrLf & vbCrLf


        Do While Not objRst.EOF
            For Each objFlds In objRst.Fields
                If objFlds.Name <> "$Text" Then
                    strItems = strItems & objFlds.Value & ","
                End If
            Next
            strItems = strItems & vbCrLf
            objRst.MoveNext()
        Loop
        MsgBox(strItems, MsgBoxStyle.OkOnly, "Recordset Items")
    End Sub

    ''' <summary>
    ''' Opens a Jet connection straight to the workbook and appends three name rows to Sheet4
    ''' through oExcel.
    ''' </summary>
    Private Sub Button7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim myOleDbConnection As OleDbConnection
        Dim dbConStr As String

        'connection string to excel file where you will add record
        dbConStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
        AppPath & "\sample2.xls" & ";Extended Properties=Excel 8.0;"
        ' Extended Properties=Excel 8.0 makes Jet treat the .xls file as a database. By default it
        ' reads the first row of a sheet as column names, so Sheet4 needs FirstName and LastName
        ' headers there.
        myOleDbConnection = New System.Data.OleDb.OleDbConnection(dbConStr)
        myOleDbConnection.Open()

        startTime = Now()

        'point to location in excel file to add record
        dbConStr = "Insert into [Sheet4$] (FirstName, LastName) values ('John', 'Wayne')"
        ' All three inserts share the one open connection, and it is closed only after the last
        ' insert.
        i = oExcel.InsertRecordInExcelTable(myOleDbConnection, dbConStr)
        dbConStr = "Insert into [Sheet4$] (FirstName, LastName) values ('Clint', 'Eastwood')"
        i = oExcel.InsertRecordInExcelTable(myOleDbConnection, dbConStr)
        dbConStr = "Insert into [Sheet4$] (FirstName, LastName) values ('Harrison', 'Ford')"
        i = oExcel.InsertRecordInExcelTable(myOleDbConnection, dbConStr)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
        myOleDbConnection.Close()
    End Sub
    Private Sub frmExcelToDatabase_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

    End Sub

    ''' <summary>
    ''' Exports the Excel range to file.xml and, on success, opens the file for viewing.
    ''' </summary>
    Private Sub Button6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button6.Click
        Dim SQLStr As String

        SQLStr = "SELECT * FROM [Sheet2$A18:C20]"

        startTime = Now()
        i = oExcel.ExcelToXMLFile(AppPath & "\sample2.xls", SQLStr, AppPath & "\file.xml", True, True, True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then
            ' The path is wrapped in doubled quotes so a folder with spaces stays one argument.
            ' Wait is False, so the form does not block on Notepad.
            Shell("notepad.exe """ & AppPath & "\file.xml""", AppWinStyle.NormalFocus, False, -1)
        End If
    End Sub

    ''' <summary>
    ''' Loads portfolio.xml into a DataTable and lists it by index. The listing is shown only when
    ''' the call returns 1.
    ''' </summary>
    Private Sub Button7_Click_1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button7.Click
        Dim intRows, intCols, intRow, intCol As Integer
        Dim dtTable As DataTable
        Dim drRow As DataRow
        Dim strTemp As String

        startTime = Now()
        i = oExcel.XMLFileToDataTable(AppPath & "\portfolio.xml", dtTable)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then
            ' The upper bounds are count minus one, so an empty table gives -1 and the loops do
            ' nothing.
            intRows = dtTable.Rows.Count - 1
            intCols = dtTable.Columns.Count - 1
            For intCol = 0 To intCols
                strTemp = strTemp & dtTable.Columns.Item(intCol).ColumnName & ","
            Next
            strTemp = strTemp & vbCrLf & vbCrLf
            For intRow = 0 To intRows
                drRow = dtTable.Rows.Item(intRow)
                For intCol = 0 To intCols
                    strTemp = strTemp & drRow.Item(intCol) & ","
                Next
                strTemp = strTemp & vbCrLf
            Next

            MsgBox(strTemp, MsgBoxStyle.OkOnly, "DataTable Items")
        End If
    End Sub

    ''' <summary>
    ''' Asks oExcel for a filled DataTable directly, without the caller building a DataSet as
    ''' Button1 does.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim dataset1 As DataSet
        Dim oleDbDataAdapter1 As OleDbDataAdapter
        Dim rw As DataRow
        Dim tbl As DataTable
        Dim col As DataColumn
        Dim strSQL As String
        Dim oleDbConnect1 As New OleDbConnection

        strSQL = "SELECT * FROM [Sheet2$A18:C20]"
        startTime = Now()

        i = oExcel.ExcelToDataTable(AppPath & "\sample2.xls", strSQL, oleDbConnect1, oleDbDataAdapter1, tbl, True, True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        ' The connection can be closed before the table is read, because a filled DataTable holds
        ' its rows in memory.
        oleDbConnect1.Close()

        strSQL = ""
        For Each col In tbl.Columns
            strSQL = strSQL & col.ColumnName & Chr(9)
        Next
        strSQL = strSQL & vbCrLf & vbCrLf

        For Each rw In tbl.Rows
            For Each col In tbl.Columns
                strSQL = strSQL & rw(col) & Chr(9)
            Next
            strSQL = strSQL & vbCrLf
        Next

        MsgBox(strSQL, MsgBoxStyle.OkOnly, "DataTable Items")

        oleDbConnect1 = Nothing
    End Sub

End Class
