' A form that loads a sample Authors table from a Jet database and passes it to oExcel in several
' forms: a worksheet query table, an ADO recordset, an OleDbDataReader, a DataTable or a whole
' DataSet. The data ends up in the open workbook, a two-dimensional array shown in a message box,
' or a text or XML file opened in Notepad. The form's Load event opens the workbook before any
' button can be used, and the Closed event closes it. Each button handler shares the same pattern:
' reset Row and Col to 1, time only the oExcel call with startTime, and show the elapsed time in
' the status bar.
Imports System.Data.OleDb

Public Class frmDataReader

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub frmDataReader_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The workbook path comes from AppPath, so sample1.xls must sit in the same folder as the
        ' Author.mdb file that the buttons read.
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample1.xls", "sheet1", False, "excelocx", "excelocx", False)
    End Sub

    Private Sub frmDataReader_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closes the workbook opened in Load when the form goes away, so the export calls below
        ' only run while it is open.
        oExcel.CloseExcel(False)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim SQLString As String
        Dim ConnectString As String
        Dim DBasePath As String
        Dim TargetRange As String

        SQLString = "Select * from Authors"
        TargetRange = "A1"
        DBasePath = AppPath & "\Author.mdb"
        ' Unlike the other handlers, this connection string starts with "OLEDB;" before
        ' "Provider=". It is passed to CreateQueryTable unchanged, together with the anchor cell
        ' A1 and the SQL text.
        ConnectString = "OLEDB;Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DBasePath & ";"

        startTime = Now()
        i = oExcel.CreateQueryTable(ConnectString, TargetRange, SQLString)
        ' Now minus startTime is a TimeSpan, and its ToString gives a clock form, so 1.5 seconds
        ' shows as "00:00:01.5000000 seconds".
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim cn As ADODB.Connection
        Dim rs As ADODB.Recordset
        Dim strSQL As String
        Dim ConnectString As String

        cn = New ADODB.Connection

        ' Resetting Row and Col on every click means each export starts from the same position,
        ' whatever an earlier click left in them.
        Row = 1
        Col = 1

        ConnectString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\author.mdb;Persist Security Info=False"
        cn.Open(ConnectString)
        ' The cursor location is set after Open but before Execute, because it applies to
        ' recordsets created from this point on. The recordset returned below is therefore
        ' client-side.
        cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' The bracketed aliases rename the three fields, so the export sees the columns as ID
        ' Number, Birth Date and Author Name instead of the table's own names.
        strSQL = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"
        rs = cn.Execute(strSQL)

        ' startTime is set after the connection and query have finished, so the figure in the
        ' status bar covers only the export call.
        startTime = Now()
        i = oExcel.ADORecordsetToExcel(rs, Row, Col, 0, True)

        ' RowsAdded and ColsAdded are read from oExcel just after the export, so they describe
        ' this call.
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded

        ' The width adjustment covers A:C because the query returns exactly three columns.
        i = oExcel.AdjustColumnWidths("A:C")

        ' The recordset is closed before its connection. The references are then cleared and a
        ' collection is forced, so the runtime releases the ADO COM objects now rather than at
        ' some later collection.
        rs.Close()
        cn.Close()
        rs = Nothing
        cn = Nothing
        GC.Collect()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim cn As ADODB.Connection
        Dim rs As ADODB.Recordset
        Dim strSQL As String
        Dim ConnectString As String
        Dim ArrItems As Object
        Dim y As Integer
        Dim s As String

        cn = New ADODB.Connection

        Row = 1
        Col = 1

        ConnectString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\author.mdb;Persist Security Info=False"
        cn.Open(ConnectString)
        cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        strSQL = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"
        rs = cn.Execute(strSQL)

        startTime = Now()
        ' ArrItems is handed over empty and is filled by ADORecordsetToArray. The nested loops
        ' below rely on it being a two-dimensional array afterwards.
        i = oExcel.ADORecordsetToArray(rs, ArrItems, True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        i = oExcel.AdjustColumnWidths("A:C")

        rs.Close()
        cn.Close()
        rs = Nothing
        cn = Nothing
        GC.Collect()

        s = ""
        ' The first dimension becomes the lines of the message and the second the values on each
        ' line. A 2-by-3 array gives two lines of three values, each value followed by "  |   ".
        For i = 0 To UBound(ArrItems, 1)
            For y = 0 To UBound(ArrItems, 2)
                s = s & ArrItems(i, y) & "  |   "
            Next
            s = s & vbNewLine
        Next
        MsgBox(s, , "Array Items")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim cn As ADODB.Connection
        Dim rs As ADODB.Recordset
        Dim strSQL As String
        Dim ConnectString As String

        cn = New ADODB.Connection

        Row = 1
        Col = 1

        ConnectString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\author.mdb;Persist Security Info=False"
        cn.Open(ConnectString)
        cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        strSQL = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"
        rs = cn.Execute(strSQL)

        startTime = Now()
        ' The recordset is written to authors.txt with tab-separated fields. Button8 writes the
        ' same file, so each run replaces the previous output.
        i = oExcel.ADORecordsetToTextFile(rs, AppPath & "\authors.txt", True, vbTab, False)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
        rs.Close()
        cn.Close()
        rs = Nothing
        cn = Nothing
        GC.Collect()
        ' A return code of 1 is taken as success.
        If i = 1 Then
            ' The path is wrapped in doubled quotes so Notepad gets it as one argument even when
            ' AppPath contains spaces.
            Shell("notepad.exe """ & AppPath & "\authors.txt""", AppWinStyle.NormalFocus)
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim SqlStr As String
        Dim sCn As OleDbCommand
        Dim cnAuthors As OleDbConnection
        Dim dataReader As OleDbDataReader

        SqlStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\Author.mdb;" + _
                  "Persist Security Info=False"

        cnAuthors = New OleDbConnection(SqlStr)

        Row = 1
        Col = 1

        cnAuthors.Open()
        SqlStr = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"
        sCn = New OleDbCommand(SqlStr, cnAuthors)
        ' A data reader is forward-only and needs its connection open while it is read. That is
        ' why the connection stays open until DataReaderToExcel returns.
        dataReader = sCn.ExecuteReader

        startTime = Now()
        i = oExcel.DataReaderToExcel(dataReader, Row, Col, True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded

        ' The reader is closed before the connection it was reading from.
        dataReader.Close()
        cnAuthors.Close()
        dataReader = Nothing
        cnAuthors = Nothing

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim sCn As OleDbDataAdapter
        Dim Cn As OleDbConnection
        Dim dataSet As DataSet
        Dim SqlStr As String
        Dim TableName As DataTable

        Row = 1
        Col = 1

        SqlStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\Author.mdb;" + _
                  "Persist Security Info=False"

        Cn = New OleDbConnection(SqlStr)

        Cn.Open()
        SqlStr = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"
        sCn = New OleDbDataAdapter(SqlStr, Cn)
        dataSet = New DataSet("authors")
        ' Fill needs an open connection, so this check decides between exporting and showing the
        ' closed-connection message.
        If Cn.State = ConnectionState.Open Then
            Try
                ' Fill copies the rows into the DataSet under the table name "names". After that
                ' the connection can be closed and the DataTable used on its own.
                sCn.Fill(dataSet, "names")
                Cn.Close()
                TableName = dataSet.Tables("names")
                startTime = Now()
                i = oExcel.DataTableToExcel(TableName, Row, Col, True, 0)

            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                ' The Finally block writes the status line whether the export succeeded or raised
                ' an error shown by the Catch.
                StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded
            End Try
        Else
            MsgBox("Database connection is closed.")
        End If
        ' This Close also runs when Fill failed before the Close inside the Try. Closing an
        ' OleDbConnection that is already closed raises no error.
        Cn.Close()
        Cn = Nothing
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim s As String
        Dim x As Integer
        Dim sCn As OleDbDataAdapter
        Dim Cn As OleDbConnection
        Dim dataSet As DataSet
        Dim SqlStr As String
        Dim TableName As DataTable
        Dim ArrItems As Object

        Row = 1
        Col = 1

        SqlStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\Author.mdb;" + _
                  "Persist Security Info=False"

        Cn = New OleDbConnection(SqlStr)

        Cn.Open()
        SqlStr = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"
        sCn = New OleDbDataAdapter(SqlStr, Cn)
        dataSet = New DataSet("authors")
        If Cn.State = ConnectionState.Open Then
            Try
                sCn.Fill(dataSet, "names")
                Cn.Close()
                TableName = dataSet.Tables("names")
                startTime = Now()
                ' This is the same array-and-message-box path as Button3, but the source is a
                ' disconnected DataTable instead of a recordset. The loop below reads both
                ' dimensions of ArrItems in the same way.
                i = oExcel.DataTableToArray(TableName, ArrItems, True)
                s = ""
                For i = 0 To UBound(ArrItems, 1)
                    For x = 0 To UBound(ArrItems, 2)
                        s = s & ArrItems(i, x) & "  |   "
                    Next
                    s = s & vbNewLine
                Next
                MsgBox(s, , "Array Items")
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
            End Try
        Else
            MsgBox("Database connection is closed.")
        End If
        Cn.Close()
        Cn = Nothing

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim sCn As OleDbDataAdapter
        Dim Cn As OleDbConnection
        Dim dataSet As DataSet
        Dim SqlStr As String
        Dim TableName As DataTable

        Row = 1
        Col = 1

        SqlStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\Author.mdb;" + _
                  "Persist Security Info=False"

        Cn = New OleDbConnection(SqlStr)

        Cn.Open()
        SqlStr = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"
        sCn = New OleDbDataAdapter(SqlStr, Cn)
        dataSet = New DataSet("authors")
        If Cn.State = ConnectionState.Open Then
            Try
                sCn.Fill(dataSet, "names")
                Cn.Close()
                TableName = dataSet.Tables("names")
                startTime = Now()
                ' The same DataTable is written to authors.txt with commas as separators instead
                ' of Button4's tabs. Notepad opens only when the return code is 1.
                i = oExcel.DataTableToTextFile(TableName, AppPath & "\authors.txt", True, ",", True)
                If i = 1 Then
                    Shell("notepad.exe """ & AppPath & "\authors.txt""", AppWinStyle.NormalFocus)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
            End Try
        Else
            MsgBox("Database connection is closed.")
        End If
        Cn.Close()
        Cn = Nothing

    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim sCn As OleDbDataAdapter
        Dim Cn As OleDbConnection
        Dim dataSet As DataSet
        Dim SqlStr As String

        Row = 1
        Col = 1

        SqlStr = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\Author.mdb;" + _
                  "Persist Security Info=False"

        Cn = New OleDbConnection(SqlStr)

        Cn.Open()
        SqlStr = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"
        sCn = New OleDbDataAdapter(SqlStr, Cn)
        dataSet = New DataSet("authors")
        If Cn.State = ConnectionState.Open Then
            Try
                sCn.Fill(dataSet, "names")
                Cn.Close()
                startTime = Now()
                ' The whole DataSet is passed, not a single table, so file.xml holds every table
                ' Fill placed in it; here that is just "names".
                i = oExcel.DataSetToXMLFile(dataSet, AppPath & "\file.xml", True)
                If i = 1 Then
                    Shell("notepad.exe """ & AppPath & "\file.xml""", AppWinStyle.NormalFocus)
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            Finally
                StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
            End Try
        Else
            MsgBox("Database connection is closed.")
        End If
        ' As in the other DataSet handlers, the connection is closed again outside the Try so the
        ' failure and closed-connection paths also end with it closed.
        Cn.Close()
        Cn = Nothing

    End Sub

End Class
