' Loads the Authors table from an Access database into the grid and opens a workbook when the form
' loads; it closes the workbook when the form closes. One button writes the grid to the sheet from
' cell 1,1, and the other copies it into a two-dimensional array shown in a message box. Both
' buttons need the load handler to have run, and each writes its elapsed time to the status bar.
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports GardeVel.Excel 'excel quick help gateway

Public Class frmDataGrid
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		'begin time for timer
		Row = 1
		Col = 1
		startTime = Now()
		' The return value goes into the shared i and is not checked here.
		i = oExcel.DataGridToExcel(DataGrid1, Row, Col, DisplayType.CurrentSelectionOnly, True)
		i = oExcel.AdjustColumnWidths("A:C")
		StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded
	End Sub
	Private Sub frmDataGrid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim strConnection As String
		Dim strSQL As String
		Dim cn As OleDbConnection
		Dim myadapter As OleDbDataAdapter
		Dim mydata As DataSet

		'create a datagrid dataset
		strConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\Author.mdb;" _
		& "Persist Security Info=False"

		cn = New OleDbConnection(strConnection)

		strSQL = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"

		myadapter = New OleDbDataAdapter(strSQL, cn)
		mydata = New DataSet

		'fill the dataset and bind to the datagrid
		myadapter.Fill(mydata, "Authors")
		' Fill opens and closes a closed connection by itself, so the connection is already closed
		' when this call runs.
		cn.Close()

		DataGrid1.DataSource = mydata.Tables("Authors")

		'intialize excel workbook
		i = oExcel.OpenWorkbook(Me, AppPath & "\sample1.xls", "Sheet1", False, "excelocx", "excelocx", False)
	End Sub

	Private Sub frmDataGrid_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
		'close the smart control
		oExcel.CloseExcel(False)
	End Sub

	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		'begin timer
		startTime = Now()
		Dim dataGridArray As Object
		Dim cnt As String
		Dim rsts As Integer = oExcel.DataGridToArray(DataGrid1, dataGridArray, True)
		StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

		' Only a return of 1 leads to reading dataGridArray.
		If rsts = 1 Then
			Dim j As Integer
			cnt = ""

			' rsts is reused as the row counter, so its status value is lost after the check. For
			' a 3-by-3 array, UBound is 2 in both dimensions, which gives three lines of three
			' cells joined by "  |   ".
			For rsts = 0 To UBound(dataGridArray, 1)
				For j = 0 To UBound(dataGridArray, 2)
					cnt = cnt & dataGridArray(rsts, j) & "  |   "
				Next
				cnt = cnt & Chr(13) & Chr(10)
			Next
			MsgBox(cnt, MsgBoxStyle.OkOnly, "Array Items")
		End If
	End Sub
End Class
