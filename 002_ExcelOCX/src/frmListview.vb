Imports System.Windows.Forms
Imports GardeVel.Excel 'excel quick help gateway

Public Class frmListview
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private Sub frmListview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Dim lvitem As ListViewItem

		'Columns
		ListView1.Columns.Add("Name", 100, HorizontalAlignment.Left)
		' Sub items added below must follow this column order.
		ListView1.Columns.Add("Age", 50, HorizontalAlignment.Right)
		ListView1.Columns.Add("Sex", 50, HorizontalAlignment.Right)

		'Items
		'main item
		lvitem = ListView1.Items.Add("John Doe")
		'sub items
		lvitem.SubItems.Add("30")
		lvitem.SubItems.Add("Male")

		'main item
		lvitem = ListView1.Items.Add("Sally Smith")
		'sub items
		lvitem.SubItems.Add("24")
		lvitem.SubItems.Add("Female")

		'main item
		lvitem = ListView1.Items.Add("Billy Bob")
		'sub items
		lvitem.SubItems.Add("44")
		lvitem.SubItems.Add("Male")

		'intialize excel workbook
		i = oExcel.OpenWorkbook(Me, AppPath & "\sample1.xls", "Sheet1", False, "excelocx", "excelocx", False)
	End Sub

	Private Sub frmListview_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
		'close the smart control
		oExcel.CloseExcel(False)
	End Sub

	'write listview to excel

	Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
		Row = 1
		Col = 1
		'begin timer
		startTime = Now()
		' Starting at row 1, column 1 puts the three columns in A:C, the range widened next.
		i = oExcel.ListViewToExcel(ListView1, Row, Col, DisplayType.CurrentSelectionOnly, False, True)
		'adjust the column widths
		i = oExcel.AdjustColumnWidths("A:C")
		' The elapsed TimeSpan prints as hh:mm:ss.fffffff, e.g. 00:00:00.1250000.
		StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded
	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		'begin timer
		startTime = Now()
		Dim listViewItems As Object
		Dim cnt As String
		i = oExcel.ListViewToArray(ListView1, listViewItems, False, True)
		StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

		' Only a return of 1 is taken as a filled array. Each first index becomes one line of the
		' message.
		If i = 1 Then
			Dim j As Integer
			cnt = ""

			' The loop reuses i as the row counter, so it no longer holds the return code after
			' this.
			For i = 0 To UBound(listViewItems, 1)
				For j = 0 To UBound(listViewItems, 2)
					cnt = cnt & listViewItems(i, j) & "  |  "
				Next
				cnt = cnt & Chr(13) & Chr(10)
			Next
			MsgBox(cnt, MsgBoxStyle.OkOnly, "Array Items")
		End If
	End Sub
End Class
