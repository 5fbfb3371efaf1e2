Imports System.Windows.Forms
Imports GardeVel.Excel 'excel quick help gateway

Public Class frmListview2
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	Private Sub frmListview2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Columns
		ListView1.Columns.Add("Name", 100, HorizontalAlignment.Left)
		' Both fills below rely on these three columns existing in this order.
		ListView1.Columns.Add("Age", 50, HorizontalAlignment.Right)
		ListView1.Columns.Add("Sex", 50, HorizontalAlignment.Right)

		'intialize excel workbook
		i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", "Sheet1", False, "", "", False)
	End Sub

	Private Sub frmListview2_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
		'close the smart control
		oExcel.CloseExcel(False)
	End Sub

	Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
		' Criteria(1) holds two names, at indexes 0 and 1.
		Dim Criteria(1) As String
		Criteria(0) = "Fred Brown"
		Criteria(1) = "Karen Jones"

		'clear items
		ListView1.Items.Clear()
		'begin timer
		startTime = Now()
		' The timer starts after the list is cleared, so the shown time covers only this call.
		i = oExcel.ExcelToListView(ListView1, 1, ColType.cName, 10, DisplayType.CurrentSelectionOnly, False, True, Criteria, False)
		StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		' arr(3, 2) gives rows 0 to 3 and columns 0 to 2: name, age and sex, matching the list
		' columns.
		Dim arr(3, 2)
		Dim Criteria(1) As String
		Criteria(0) = "billy bob"
		Criteria(1) = "wayne cohen"

		'fill an array with some data
		arr(0, 0) = "Billy Bob"
		arr(1, 0) = "Kelly Jones"
		arr(2, 0) = "Wayne Cohen"
		arr(3, 0) = "Barbara Lee"
		arr(0, 1) = 24
		arr(1, 1) = 17
		arr(2, 1) = 35
		arr(3, 1) = 53
		arr(0, 2) = "Male"
		arr(1, 2) = "Female"
		arr(2, 2) = "Male"
		arr(3, 2) = "Female"

		'clear items
		ListView1.Items.Clear()
		'begin timer
		startTime = Now()
		i = oExcel.TwoDArrayToListView(arr, ListView1, Criteria)
		StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
	End Sub
End Class
