' Opens Sheet2 of sample2.xls at load and fills the tree three ways: directly from the sheet, from
' the sheet through a two-dimensional array, or from the caret-delimited tree.txt through an
' array. Each button clears the tree first and shows the elapsed time in the status bar. The
' workbook is closed when the form closes.
Option Strict Off
Option Explicit On
Imports GardeVel

Public Class frmTreeView2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TreeView1.Nodes.Clear()

        startTime = Now

        ' Uses the same 1/Number and 9/String settings as Button2, so both paths read the sheet
        ' alike.
        i = oExcel.ExcelToTreeView(TreeView1, 1, Excel.ColType.Number, 9, _
            Excel.ColType.String, False, True, False, True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

    End Sub

    Private Sub frmTreeView2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sheet2 stays open for Button1 and Button2, which read from it.
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", "Sheet2", False, "", "", False)
    End Sub

    Private Sub frmTreeView2_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        oExcel.CloseExcel(False)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim vArray As Object

        TreeView1.Nodes.Clear()

        startTime = Now

        ' vArray is filled by reference and then passed to TwoDArrayToTreeView. The timing covers
        ' both steps.
        i = oExcel.ExcelToTwoDArray(vArray, 1, Excel.ColType.Number, _
            9, Excel.ColType.String, False, False, False)

        i = oExcel.TwoDArrayToTreeView(vArray, TreeView1, True)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim vArray As Object

        TreeView1.Nodes.Clear()

        startTime = Now
        ' tree.txt is split on "^" into vArray, which is then turned into nodes the same way as in
        ' Button2.
        i = oExcel.TextFileToArray(AppPath & "\tree.txt", _
            vArray, "^", False)
        i = oExcel.TwoDArrayToTreeView(vArray, TreeView1, True)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"
    End Sub
End Class
