Option Explicit On

Partial Public Class frmVBtoXL

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Opens sample1.xls from AppPath before any button can run, so every handler writes into
    ''' that workbook. The result in i is not checked.
    ''' </summary>
    Private Sub frmVBtoXL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ListBox1 is MultiSimple, so each assignment adds to the selection. After these three
        ' lines Apple, Orange and Mango are all selected.
        ListBox1.SelectedIndex = 0
        ListBox1.SelectedIndex = 1
        ListBox1.SelectedIndex = 2
        ' This only highlights Mango in CheckedListBox1. It does not check the item.
        CheckedListBox1.SelectedIndex = 2
        ' The link covers the whole label text, from 0 to its full length. LinkClicked ignores
        ' this link data, so keep its target string matching this one.
        LinkLabel1.Links.Add(0, LinkLabel1.Text.Length, "www.vendor-site.example")
        ' Open Worksheet 
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample1.xls", "sheet1", False, "excelocx", "excelocx", False)
    End Sub

    ''' <summary>
    ''' Passes False to CloseExcel when the form closes. The workbook opened in Load is not
    ''' touched after this.
    ''' </summary>
    Private Sub frmVBtoXL_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Close Excel
        oExcel.CloseExcel(False)
    End Sub
    ' Send contents of a Label control to Excel
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Every demo starts at row 1, column 1 and overwrites whatever an earlier button wrote
        ' there.
        Row = 1
        Col = 1
        i = oExcel.LabelToExcel(Label1, Row, Col)
        ' Column objects use a column letter or range of columns
        i = oExcel.AdjustColumnWidths("A1")
    End Sub
    ' Send contents of a TextBox control to Excel
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Row = 1
        Col = 1
        i = oExcel.TextBoxToExcel(TextBox1, Row, Col, GardeVel.Excel.DirectionType.DownAcross)
        ' Column objects use a column letter or range of columns
        i = oExcel.AdjustColumnWidths("A:A")
    End Sub
    ' Send a text string to Excel
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Row = 1
        Col = 1
        sampleText = "Hello World!"
        i = oExcel.SingleLineTextToExcel(sampleText, Row, Col)
        ' Column objects use a column letter or range of columns
        i = oExcel.AdjustColumnWidths("A1")
    End Sub
    ' Send multiple lines of text to Excel - separated by "^"
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Row = 1
        Col = 1
        sampleText = "4.5^12/12/2001^Hello!"
        i = oExcel.MultiLineTextToExcel(sampleText, Row, Col, "^", GardeVel.Excel.DirectionType.DownAcross)
        ' Auto-adjust a selection of columns
        ' Columns can be specified by letter, or as a selection of cells
        i = oExcel.AdjustColumnWidths("A:A")
    End Sub

    ' Send an OneDArray to Excel
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' a(5000) holds 5001 slots, 0 through 5000. Slots 0 to 4999 get the numbers 1 to 5000,
        ' and the last slot holds the total.
        Dim a(5000) As Object
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Row = 1
        Col = 1
        startTime = Now   ' start a timer
        For i = LBound(a) To UBound(a) - 1
            a(i) = i + 1
        Next i
        ' After the loop, i equals UBound(a), which is 5000, so this fills the last slot. The
        ' formula assumes the 5000 values land in A1:A5000, and it totals 12,502,500.
        a(i) = "=SUM(A1:A5000)"
        ' Excel stays hidden until UnhideExcel below, so keep the two calls paired around the
        ' write.
        i = oExcel.HideExcel()
        i = oExcel.OneDArrayToExcel(a, Row, Col, GardeVel.Excel.DisplayType.HorizontalStack, False)
        ' The TimeSpan prints as hh:mm:ss.fffffff, for example 00:00:01.2500000. RowsAdded and
        ' ColsAdded report the last write only.
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
        i = oExcel.UnhideExcel()
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ' Send a TwoDArray to Excel
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' 11 rows by 10 columns. Rows 0 to 9 get the numbers 1 to 100, and row 10 holds the
        ' column totals.
        Dim a(10, 9) As Object, a1 As Short, a2 As Short, cnt As Short
        Row = 1
        Col = 1
        startTime = Now
        cnt = 1
        For a1 = LBound(a, 1) To UBound(a, 1) - 1
            For a2 = LBound(a, 2) To UBound(a, 2)
                a(a1, a2) = cnt
                cnt = cnt + 1
            Next a2
        Next a1
        ' Add a row of formulas to sum up the totals for each column
        a(a1, 0) = "=SUM(A1:A10)"
        a(a1, 1) = "=SUM(B1:B10)"
        a(a1, 2) = "=SUM(C1:C10)"
        a(a1, 3) = "=SUM(D1:D10)"
        a(a1, 4) = "=SUM(E1:E10)"
        a(a1, 5) = "=SUM(F1:F10)"
        a(a1, 6) = "=SUM(G1:G10)"
        a(a1, 7) = "=SUM(H1:H10)"
        a(a1, 8) = "=SUM(I1:I10)"
        a(a1, 9) = "=SUM(J1:J10)"
        ' After the loop, a1 is 10, the formula row. It is then reused to hold the call's
        ' result.
        a1 = oExcel.TwoDArrayToExcel(a, Row, Col, GardeVel.Excel.DisplayType.HorizontalStack, False)
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub
    ' Send a ThreeDArray to Excel
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Three layers of 11 by 10. cnt keeps counting across layers, from 1 to 300, so it
        ' stays well inside Short.
        Dim a(10, 9, 2) As Object, a2 As Short, a3 As Short, cnt As Short
        Row = 1
        Col = 1
        startTime = Now
        cnt = 1
        For a3 = LBound(a, 3) To UBound(a, 3)
            For i = LBound(a, 1) To UBound(a, 1) - 1
                For a2 = LBound(a, 2) To UBound(a, 2)
                    a(i, a2, a3) = cnt
                    cnt = cnt + 1
                Next a2
            Next i
            ' i is 10 after the row loop, so each layer's last row gets formulas. The formula
            ' text is the same in every layer.
            a(i, 0, a3) = "=SUM(A1:A10)"
            a(i, 1, a3) = "=SUM(B1:B10)"
            a(i, 2, a3) = "=SUM(C1:C10)"
            a(i, 3, a3) = "=SUM(D1:D10)"
            a(i, 4, a3) = "=SUM(E1:E10)"
            a(i, 5, a3) = "=SUM(F1:F10)"
            a(i, 6, a3) = "=SUM(G1:G10)"
            a(i, 7, a3) = "=SUM(H1:H10)"
            a(i, 8, a3) = "=SUM(I1:I10)"
            a(i, 9, a3) = "=SUM(J1:J10)"
        Next a3
        i = oExcel.ThreeDArrayToExcel(a, Row, Col, GardeVel.Excel.DisplayType.HorizontalStack, False)
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub
    ' Send the contents of a ComboBox to Excel
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Row = 1
        Col = 1
        startTime = Now
        i = oExcel.ComboBoxToExcel(ComboBox1, Row, Col, GardeVel.Excel.DirectionType.DownAcross, False)
        ' Column objects use a column letter or range of columns
        i = oExcel.AdjustColumnWidths("A:A")
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub
    ' Send the contents of a ListBox to Excel
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Row = 1
        Col = 1
        startTime = Now
        i = oExcel.ListBoxToExcel(ListBox1, Row, Col, GardeVel.Excel.DirectionType.DownAcross, True)
        ' Column objects use a column letter or range of columns
        i = oExcel.AdjustColumnWidths("A:A")
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub
    ' Send the contents of a DriveListBox to Excel
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Row = 1
        Col = 1
        startTime = Now
        i = oExcel.DriveListBoxToExcel(DriveListBox1, Row, Col, GardeVel.Excel.DirectionType.DownAcross, False)
        i = oExcel.AdjustColumnWidths("A:A")
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub
    ' Send the contents of a FileListBox to Excel
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Row = 1
        Col = 1
        startTime = Now
        i = oExcel.FileListBoxToExcel(FileListBox1, Row, Col, GardeVel.Excel.DirectionType.DownAcross, False)
        i = oExcel.AdjustColumnWidths("A:A")
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub
    ' Send the contents of a DirListBox to Excel
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Row = 1
        Col = 1
        startTime = Now
        i = oExcel.DirListBoxToExcel(DirListBox1, Row, Col, GardeVel.Excel.DirectionType.DownAcross, False)
        i = oExcel.AdjustColumnWidths("A:A")
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub
    ' Auto-fill a numeric series across a range of cells
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        startTime = Now
        ' Create the basis for an autofill series
        i = oExcel.SingleLineTextToExcel("1", 1, 12)
        i = oExcel.SingleLineTextToExcel("2", 2, 12)
        ' Fill cells
        i = oExcel.AutoFillCells("L1:L2", "L1:L20", GardeVel.Excel.FillType.Series)
        i = oExcel.AdjustColumnWidths("L:L")
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds")
    End Sub
    ' Insert data from a Comma-Delineated text file into Excel
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Row = 1
        Col = 1
        startTime = Now
        ' Send contents of file to Excel
        i = oExcel.TextFileToExcel(AppPath & "\file.txt", Row, Col, ",", GardeVel.Excel.DisplayType.HorizontalStack, False)
        ' Only columns A to C are resized. Columns from wider file lines keep their width.
        i = oExcel.AdjustColumnWidths("A:C")
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub

    ' Send the contents of a Comma-Delineated text file to a single column in Excel
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        ' Left unset here. TextFileToOneDArray fills it, and its result is not checked before
        ' the array is sent.
        Dim a As Object
        Row = 1
        Col = 1
        startTime = Now
        ' Load text file into an Array
        i = oExcel.TextFileToOneDArray(AppPath & "\file.txt", a)
        ' Send contents of array to Excel
        i = oExcel.OneDArrayToExcel(a, Row, Col, GardeVel.Excel.DisplayType.HorizontalStack, False)
        i = oExcel.AdjustColumnWidths("A:A")
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub
    ' Put text placed on the clipboard into Excel
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Row = 1
        Col = 1
        startTime = Now

        ' Place text object's contents on the clipboard
        Dim dob As New System.Windows.Forms.DataObject
        ' This replaces anything the user had on the clipboard.
        dob.SetData(System.Windows.Forms.DataFormats.Text, TextBox1.Text)
        System.Windows.Forms.Clipboard.SetDataObject(dob)

        ' Send contents of clipboard to Excel
        i = oExcel.ClipboardTextToExcel(Row, Col, True, GardeVel.Excel.DirectionType.DownAcross)
        i = oExcel.AdjustColumnWidths("A:A")

        ' clear clipboard 
        dob.SetData(System.Windows.Forms.DataFormats.Text, "")
        System.Windows.Forms.Clipboard.SetDataObject(dob)

        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub
    ' Send the contents of a TextBox object into a OneDArray and enumerate the array
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        Dim a As Object, r As String
        startTime = Now
        ' Send text lines from a TextBox object to an Array
        i = oExcel.TextBoxToOneDArray(TextBox1, a)
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds")
        ' Any result other than 1 stops here, before a is read.
        If i <> 1 Then Exit Sub
        ' Append array items to a character variable
        r = ""
        ' i is reused as the index. The loop assumes a is zero-based. With the default text,
        ' TextBox1's four lines give four items.
        For i = 0 To UBound(a, 1)
            r = r & a(i) & ControlChars.CrLf
        Next i
        ' Enumerate array items
        MsgBox(r, MsgBoxStyle.OKOnly, "Array Items")
    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        ' Send the contents of a LinkLabel control to Excel
        Row = 1
        Col = 1
        i = oExcel.LinkLabelToExcel(LinkLabel1, Row, Col)
        ' Auto-adjust a selection of columns
        ' Columns can be specified by letter, or as a selection of cells
        i = oExcel.AdjustColumnWidths("A1")

    End Sub

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        ' Add a Hyperlink.  Works with pages, email address, etc.
        i = oExcel.InsertHyperlink("A1:A1", "www.vendor-site.example", "Visit GardeVel Software's Web Site", "")
        ' Auto-adjust a selection of columns
        ' Columns can be specified by letter, or as a selection of cells
        i = oExcel.AdjustColumnWidths("A1")
    End Sub

    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        ' 3 by 3. Each row holds an address in slot 0 and two texts in slots 1 and 2, and
        ' InsertHyperlinks gets the rows in that order.
        Dim a(2, 2) As String
        ' Send the contents of a TwoDArray to Excel
        Row = 1
        Col = 1
        a(0, 0) = "http://www.author-homepage.example"
        a(0, 1) = "Visit GardeVel Software's Home Page"
        a(0, 2) = "GardeVel Software"
        a(1, 0) = "http://www.microsoft.com"
        a(1, 1) = "Visit Microsoft's Home Page"
        a(1, 2) = "Microsoft"
        a(2, 0) = "http://www.usatoday.com"
        a(2, 1) = "Visit USA Today's Home Page"
        a(2, 2) = "USA Today"
        i = oExcel.InsertHyperlinks(a, Row, Col)
        ' Auto-adjust a selection of columns
        ' Columns can be specified by letter, or as a selection of cells
        i = oExcel.AdjustColumnWidths("A:A")
    End Sub
    ' Send a multi-dimensional array to Excel
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        ' Same layout as the TwoDArray demo: 11 rows by 10 columns, with row 10 holding the
        ' column totals. Here the start cell is given as a string.
        Dim a(10, 9) As Object, a1 As Short, a2 As Short, cnt As Short
        Row = 1
        Col = 1
        startTime = Now
        cnt = 1
        For a1 = LBound(a, 1) To UBound(a, 1) - 1
            For a2 = LBound(a, 2) To UBound(a, 2)
                a(a1, a2) = cnt
                cnt = cnt + 1
            Next a2
        Next a1
        ' Add a row of formulas to sum up the totals for each column
        a(a1, 0) = "=SUM(A1:A10)"
        a(a1, 1) = "=SUM(B1:B10)"
        a(a1, 2) = "=SUM(C1:C10)"
        a(a1, 3) = "=SUM(D1:D10)"
        a(a1, 4) = "=SUM(E1:E10)"
        a(a1, 5) = "=SUM(F1:F10)"
        a(a1, 6) = "=SUM(G1:G10)"
        a(a1, 7) = "=SUM(H1:H10)"
        a(a1, 8) = "=SUM(I1:I10)"
        a(a1, 9) = "=SUM(J1:J10)"
        ' Send array to Excel starting in cell A1
        a1 = oExcel.ArrayToExcel(a, "A1")
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds  Rows: " & oExcel.RowsAdded & ", Cols: " & oExcel.ColsAdded)
    End Sub
    ' Put text placed on the clipboard into Excel as clipboard text
    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        startTime = Now
        ' Place text object's contents on the clipboard
        Dim dob As New System.Windows.Forms.DataObject
        dob.SetData(System.Windows.Forms.DataFormats.Text, TextBox1.Text)
        System.Windows.Forms.Clipboard.SetDataObject(dob)

        ' Send contents of clipboard to Excel
        i = oExcel.ClipboardToExcel("A1")
        i = oExcel.AdjustColumnWidths("A:A")

        ' clear clipboard 
        dob.SetData(System.Windows.Forms.DataFormats.Text, "")
        System.Windows.Forms.Clipboard.SetDataObject(dob)

        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds")
    End Sub
    ' Send a specific XML-Formatted file into Excel
    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        Row = 1
        Col = 1
        startTime = Now
        ' reads XML and formats it for Excel
        i = oExcel.XMLFileToExcel(AppPath & "\portfolio.xml", Row, Col, GardeVel.Excel.DisplayType.HorizontalStack, True)
        i = oExcel.AdjustColumnWidths("A:D")
        StatusBar1.Text = (Now.Subtract(startTime).ToString & " seconds")
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Dim sTarget As String
        sTarget = "www.vendor-site.example"
        ' Starts the fixed string. The LinkData stored in Load is not read.
        System.Diagnostics.Process.Start(sTarget)
    End Sub
End Class
