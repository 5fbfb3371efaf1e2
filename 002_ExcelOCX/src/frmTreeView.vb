' Builds a fixed two-level food tree when the form loads and opens Sheet3 of sample2.xls through
' the shared oExcel. The buttons export the tree to that sheet, to a two-dimensional array shown
' in a message box, or to a tab-separated text file opened in Notepad. The workbook stays open for
' the handlers and is closed through CloseExcel when the form closes.
Option Strict Off
Option Explicit On

Public Class frmTreeView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Writes the tree into the open sheet with its top-left cell at row 1, column 1. Row and Col
    ''' are module-wide fields, so these values remain set afterward.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Row = 1
        Col = 1

        startTime = Now

        i = oExcel.TreeViewToExcel(TreeView1, Row, Col, True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' vArray is late-bound, which Option Strict Off allows, and the call fills it by
        ' reference.
        Dim vArray As Object
        Dim vItem As String
        Dim columnCount As Integer
        startTime = Now

        i = oExcel.TreeViewToTwoDArray(TreeView1, vArray, False)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        ' i first holds the call's return code and is then reused as the row counter. Each row
        ' becomes its cells joined by tabs, with a trailing tab, then a newline.
        For i = 0 To UBound(vArray, 1)
            For columnCount = 0 To UBound(vArray, 2)
                vItem = vItem & vArray(i, columnCount) & vbTab
            Next
            vItem = vItem & vbNewLine
        Next

        MsgBox(vItem, MsgBoxStyle.OkOnly, "Array Items")

    End Sub

    Private Sub frmTreeView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each slot holds the current node at one depth: 0 is the root, 1 is a category and 2 is
        ' an item.
        Dim myNodes(0) As TreeNode

        TreeView1.Nodes.Clear()
        TreeView1.BeginUpdate()
        TreeView1.Nodes.Add("Food")
        myNodes(0) = TreeView1.Nodes(0)

        ReDim Preserve myNodes(1)
        myNodes(1) = New TreeNode("Fruit")
        myNodes(0).Nodes.Add(myNodes(1))

        ReDim Preserve myNodes(2)
        myNodes(2) = New TreeNode("Apple")
        myNodes(1).Nodes.Add(myNodes(2))

        ' Reusing slot 2 leaves Apple in the tree. Replacing slot 1 with Vegetables makes the
        ' later items attach under it instead of Fruit.
        myNodes(2) = New TreeNode("Banana")
        myNodes(1).Nodes.Add(myNodes(2))
        myNodes(1) = New TreeNode("Vegetables")
        myNodes(0).Nodes.Add(myNodes(1))

        myNodes(2) = New TreeNode("Green Beans")
        myNodes(1).Nodes.Add(myNodes(2))

        myNodes(2) = New TreeNode("Peas")
        myNodes(1).Nodes.Add(myNodes(2))

        TreeView1.EndUpdate()
        TreeView1.ExpandAll()

        ' Opens Sheet3 with this form as owner, so the sheet is ready before Button6 writes into
        ' it.
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", "Sheet3", False, "", "", False)

    End Sub

    Private Sub frmTreeView_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        oExcel.CloseExcel(False)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim vArray As Object

        i = oExcel.TreeViewToTwoDArray(TreeView1, vArray, False)
        ' Notepad opens only when the write returns 1. The path is quoted because the default
        ' folder contains spaces.
        i = oExcel.TwoDArrayToTextFile(vArray, AppPath & "\treeview.txt", vbTab, False)
        If i = 1 Then
            Shell("notepad.exe """ & AppPath & "\treeview.txt""", AppWinStyle.NormalFocus, False, -1)
        End If

    End Sub

    ''' <summary>
    ''' Resets the tree to a lone Food root and shows the wait cursor meanwhile.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        TreeView1.Nodes.Clear()
        TreeView1.BeginUpdate()
        TreeView1.Nodes.Add("Food")
        TreeView1.EndUpdate()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

End Class
