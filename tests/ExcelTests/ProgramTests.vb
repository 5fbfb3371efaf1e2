''' <summary>The program end to end: each dialog opened as frmMain opens it, its buttons clicked in order, what they write read back.</summary>
Public Class ProgramTests

    Private Shared Function Dialog(ByVal strName As String) As Form
        Dim x = XL
        Return OnUi(Function()
                        ' The form type is looked up by name in the program's assembly under the
                        ' ExcelOCX namespace and built with its parameterless constructor; an
                        ' unknown name gives Nothing from GetType, so CreateInstance throws
                        ' instead of returning a form.
                        Dim frm = CType(Activator.CreateInstance(Program.Assembly.GetType("ExcelOCX." & strName)), Form)
                        frm.Show()
                        Return frm
                    End Function)
    End Function

    Private Shared Function Ctl(ByVal frm As Form, ByVal strName As String) As Object
        ' The name must match exactly; First throws InvalidOperationException when no control on
        ' the form has it, so a misspelt button fails the test at once.
        Return OnUi(Function() AllControls(frm).First(Function(c) c.Name = strName))
    End Function

    ''' <summary>Clicks ButtonN for each N in order; returns "ButtonN: error" for each that threw.</summary>
    Private Shared Function Click(ByVal frm As Form, ParamArray n() As Integer) As List(Of String)
        ' Failures are collected rather than thrown, so every listed button is still clicked and
        ' the caller can decide which failures it accepts.
        Dim failed As New List(Of String)
        For Each k In n
            Dim b = CType(Ctl(frm, "Button" & k), Button)
            Try
                OnUi(Sub() b.PerformClick())
            Catch ex As Exception
                ' The program's shared field "i" is read by reflection at the moment of failure,
                ' and GetBaseException names the innermost cause, e.g. "Button7 (i=3):
                ' NullReferenceException ...".
                failed.Add("Button" & k & " (i=" & CStr(Program.GetField("i").GetValue(Nothing)) & "): " & ex.GetBaseException().GetType().Name & " " & ex.GetBaseException().Message)
            End Try
        Next
        Return failed
    End Function

    ''' <summary>The failures left once the given handlers' Process.Start is allowed to throw: Mono 6.8 cannot hand a document or address to another program.</summary>
    Private Shared Function Unexpected(ByVal failed As List(Of String), ParamArray opened() As Integer) As IEnumerable(Of String)
        ' The space after the number matters: "Button1 " never matches a failure from Button13, so
        ' only the listed buttons are excused, and only for Win32Exception.
        Return failed.Where(Function(f) Not (f.Contains("Win32Exception") AndAlso opened.Any(Function(k) f.StartsWith("Button" & k & " "))))
    End Function

    Private Shared Sub Shut(ByVal frm As Form)
        OnUi(Sub() frm.Close())
        ' Closing the dialog is expected to shut Excel down; any test that ends through Shut fails
        ' if Excel is still up.
        Assert.False(OnUi(Function() XL.IsExcelUp()))
    End Sub

    ''' <summary>A cell's line in the saved workbook text split at tabs (sheet matched ignoring case), or Nothing.</summary>
    Private Shared Function CellLine(ByVal strBook As String, ByVal strSheet As String, ByVal strAddr As String) As String()
        Dim inSheet = False
        ' The saved text is read line by line with tab-separated fields; a "sheet" or "chartsheet"
        ' line switches the current sheet, and every "cell" line after it belongs to that sheet
        ' until the next one.
        For Each l In strBook.Split(CChar(vbLf))
            Dim t = l.Split(CChar(vbTab))
            If t(0) = "sheet" OrElse t(0) = "chartsheet" Then inSheet = String.Equals(t(1), strSheet, StringComparison.OrdinalIgnoreCase)
            ' The address is compared exactly, so "a1" does not find A1 even though the sheet name
            ' ignores case.
            If inSheet AndAlso t(0) = "cell" AndAlso t(1) = strAddr Then Return t
        Next
        Return Nothing
    End Function

    ''' <summary>A cell's content in the saved workbook text, or Nothing.</summary>
    Private Shared Function CellOf(ByVal strBook As String, ByVal strSheet As String, ByVal strAddr As String) As String
        ' Field 3 holds the content, and the null-conditional index yields Nothing when the cell
        ' is absent.
        Return CellLine(strBook, strSheet, strAddr)?(3)
    End Function

    ''' <summary>Cells' contents as numbers rounded to cents.</summary>
    Private Shared Function Figures(ByVal strBook As String, ParamArray strAddr() As String) As Double()
        ' Every address is read from sheet1; Val turns a missing or non-numeric cell into 0, and
        ' Math.Round's default sends exact midpoints to the even digit.
        Return strAddr.Select(Function(a) Math.Round(Val(CellOf(strBook, "sheet1", a)), 2)).ToArray()
    End Function

    Private Shared Function Text(ByVal strName As String) As String
        ' The named sample path wins when it exists; otherwise the copy in the Samples folder is
        ' read.
        Return File.ReadAllText(If(File.Exists(SampleFile(strName)), SampleFile(strName), Path.Combine(Samples, strName)))
    End Function

    <Fact>
    Public Sub VBtoXL()
        ' Counting messages first lets MessagesSince see only what this test's clicks produced.
        Dim m = Messages.Count
        Dim frm = Dialog("frmVBtoXL")
        ' After buttons 1 to 5, A1:A5000 hold data and A5001 holds their sum formula.
        Assert.Empty(Click(frm, 1, 2, 3, 4, 5))
        Dim b = SavedBook()
        Assert.Equal("=SUM(A1:A5000)", CellOf(b, "sheet1", "A5001"))
        Assert.Equal("5000", CellOf(b, "sheet1", "A5000"))
        ' Buttons 6 to 23 run as one ordered sequence on the same workbook before it is saved and
        ' read again.
        Assert.Empty(Click(frm, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23))
        b = SavedBook()
        Assert.Equal("=SUM(J1:J10)", CellOf(b, "sheet3", "J11"))
        Assert.Equal("200", CellOf(b, "sheet2", "J10"))
        Assert.Equal("20", CellOf(b, "sheet1", "L20"))
        Assert.Equal("symbol", CellOf(b, "sheet1", "A1"))
        Assert.Equal("MSFT", CellOf(b, "sheet1", "A2"))
        Assert.Contains("Array Items", MessagesSince(m))
        Shut(frm)
    End Sub

    <Fact>
    Public Sub XLtoVB()
        Dim m = Messages.Count
        Dim frm = Dialog("frmXLtoVB")
        Assert.Empty(Click(frm, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11))
        Assert.Equal({"Pink Floyd", "Cream", "Love"}, OnUi(Function() CType(Ctl(frm, "ListBox1"), ListBox).SelectedItems.Cast(Of Object).Select(Function(o) CStr(o)).ToArray()))
        Assert.Equal("Journey", OnUi(Function() CType(Ctl(frm, "ComboBox1"), ComboBox).Text))
        Assert.Equal("The Beatles", OnUi(Function() CType(Ctl(frm, "Label1"), Label).Text))
        Dim s = MessagesSince(m)
        Assert.Contains("1D array items", s)
        Assert.Contains("Fred Brown", s)
        Assert.Contains("3D Array Items", s)
        Assert.Contains("This comment belongs to cell E1.", s)
        Assert.Contains("Fred Brown", Text("file.csv"))
        Shut(frm)
    End Sub

    <Fact>
    Public Sub ListViews()
        Dim m = Messages.Count
        Dim frm = Dialog("frmListview")
        Assert.Empty(Click(frm, 1, 16))
        Assert.Contains("Sally Smith", MessagesSince(m))
        Dim b = SavedBook()
        Assert.Equal("Sex", CellOf(b, "Sheet1", "C1"))
        Assert.Equal("Billy Bob", CellOf(b, "Sheet1", "A4"))
        Shut(frm)
        frm = Dialog("frmListview2")
        Dim lv = CType(Ctl(frm, "ListView1"), ListView)
        Assert.Empty(Click(frm, 16))
        ' Button 16 selects two items by name; button 1 then replaces that selection, while the
        ' list keeps its four items.
        Assert.Equal({"Fred Brown", "Karen Jones"}, OnUi(Function() lv.SelectedItems.Cast(Of ListViewItem).Select(Function(x) x.Text).ToArray()))
        Assert.Empty(Click(frm, 1))
        Assert.Equal({"Billy Bob", "Wayne Cohen"}, OnUi(Function() lv.SelectedItems.Cast(Of ListViewItem).Select(Function(x) x.Text).ToArray()))
        Assert.Equal(4, OnUi(Function() lv.Items.Count))
        Shut(frm)
    End Sub

    ''' <summary>Runs a check with the samples also in a real folder, as a path-mapped run sees them (XmlReader, odbc.ini's relative Database).</summary>
    Private Shared Sub Mirrored(ByVal a As Action)
        Directory.CreateDirectory(Samples)
        ' Scratch files carry a literal "samples\" prefix in their names; Substring(8) strips
        ' those eight characters, so "samples\odbc.ini" lands as odbc.ini in Samples.
        For Each f In Directory.GetFiles(Scratch).Where(Function(x) Path.GetFileName(x).StartsWith("samples\"))
            File.Copy(f, Path.Combine(Samples, Path.GetFileName(f).Substring(8)))
        Next
        Try
            a()
        Finally
            ' The folder is removed even when the check fails, so File.Copy on the next run does
            ' not meet existing files.
            Directory.Delete(Samples, True)
        End Try
    End Sub

    <Fact>
    Public Sub DataGrid2()
        Dim frm = Dialog("frmDataGrid2")
        Mirrored(Sub() Assert.Empty(Click(frm, 2)))
        Dim src = OnUi(Function() CType(Ctl(frm, "DataGrid1"), DataGrid).DataSource)
        ' The grid may be bound to either a DataView or a DataTable; anything else makes CType
        ' throw.
        Dim v = If(TryCast(src, System.Data.DataView), CType(src, System.Data.DataTable).DefaultView)
        Assert.Equal(6, v.Count)
        Assert.Equal("MSFT", CStr(v(0)("symbol")))
        OnUi(Sub() frm.Close())
    End Sub

    <Fact>
    Public Sub TreeViews()
        Dim m = Messages.Count
        Dim frm = Dialog("frmTreeView")
        Assert.Empty(Click(frm, 1, 2, 6))
        Dim b = SavedBook()
        Assert.Equal("Food", CellOf(b, "Sheet3", "A1"))
        Assert.Equal("Banana", CellOf(b, "Sheet3", "C2"))
        Assert.Equal("Peas", CellOf(b, "Sheet3", "C4"))
        Assert.Contains("Green Beans", MessagesSince(m))
        Assert.Contains(vbTab & "Green Beans", Text("treeview.txt"))
        Shut(frm)
        frm = Dialog("frmTreeView2")
        Dim tv = CType(Ctl(frm, "TreeView1"), TreeView)
        For Each k In {1, 2, 3}
            Assert.Empty(Click(frm, k))
            ' Food, then its second child Vegetables, then that node's second child Peas;
            ' replacing the separator keeps the expected path independent of the tree's
            ' PathSeparator.
            Assert.Equal("Food/Vegetables/Peas", OnUi(Function() tv.Nodes(0).Nodes(1).Nodes(1).FullPath.Replace(tv.PathSeparator, "/")))
        Next
        Shut(frm)
    End Sub

    <Fact>
    Public Sub DataReader()
        Dim m = Messages.Count
        Dim frm = Dialog("frmDataReader")
        Assert.Empty(Click(frm, 1))
        Assert.Equal("AU_ID", CellOf(SavedBook(), "sheet1", "A1"))
        Assert.Empty(Click(frm, 2, 3, 4))
        Dim b = SavedBook()
        Assert.Equal("ID Number", CellOf(b, "sheet1", "A1"))
        Assert.Equal("Author Name", CellOf(b, "sheet1", "C1"))
        Assert.NotNull(CellOf(b, "sheet1", "C2"))
        Assert.Contains("Array Items", MessagesSince(m))
        Assert.StartsWith("ID Number" & vbTab & "Birth Date" & vbTab & "Author Name", Text("authors.txt"))
        Shut(frm)
    End Sub

    <Fact>
    Public Sub ExcelToDatabase()
        Dim m = Messages.Count
        Dim frm = Dialog("frmExcelToDatabase")
        Mirrored(Sub() Assert.Empty(Click(frm, 3, 4, 5, 7)))
        Dim s = MessagesSince(m)
        Assert.Contains("Recordset created from Excel", s)
        Assert.Contains("MSFT", s)
        Assert.Contains("DataTable Items", s)
        OnUi(Sub() frm.Close())
    End Sub

    <Fact>
    Public Sub Iteration()
        Dim m = Messages.Count
        Dim frm = Dialog("frmIteration")
        Assert.Empty(Click(frm, 1, 2, 3))
        Dim b = SavedBook()
        ' Exactly two messages must name Sheet4, not just one or more.
        Assert.Equal(2, Messages.Skip(m).Count(Function(x) x.StartsWith("Worksheet Name: Sheet4")))
        Assert.Equal("test data", CellOf(b, "Sheet4", "A1"))
        Shut(frm)
    End Sub

    <Fact>
    Public Sub Misc()
        Dim m = Messages.Count
        Dim frm = Dialog("frmMisc")
        Mirrored(Sub()
                     ' The variable is set for the whole process and is not reset afterwards.
                     Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(Samples, "odbc.ini"))
                     ' Range(1, 144) yields buttons 1 to 144; leaving out 129, 130 and 134 makes
                     ' 141 clicks, and only button 135 may fail with Win32Exception.
                     Dim failed = Click(frm, Enumerable.Range(1, 144).Where(Function(k) k <> 129 AndAlso k <> 130 AndAlso k <> 134).ToArray())
                     Assert.Contains("4 Array Items", MessagesSince(m))
                     Assert.StartsWith("""1""", Text("OneD.csv"))
                     Assert.StartsWith("ID Number,Birth Date,Author Name", Text("Authors.csv"))
                     Assert.Contains("<table", Text("sample2.htm"))
                     Assert.Empty(Unexpected(failed, 135))
                 End Sub)
        Shut(frm)
    End Sub

    <Fact>
    Public Sub MainButtons()
        Dim m = Messages.Count
        Dim frm = Dialog("frmMain")
        Assert.Empty(Click(frm, 12))
        Assert.Equal("Hello World!", CellOf(Text("MyFile.xls"), "Sheet1", "A1"))
        Assert.Empty(Click(frm, 15))
        Dim b = SavedBook()
        Assert.Equal("=+C50+D50", CellOf(b, "Sheet1", "E50"))
        Assert.Contains("chartsheet", b)
        Assert.Empty(Click(frm, 16, 17, 18))
        Dim s = MessagesSince(m)
        ' Counting exact matches checks that two pivot tables were reported across buttons 16 to
        ' 18.
        Assert.Equal(2, Messages.Skip(m).Count(Function(x) x = "Pivot Table: Pivot table created."))
        Assert.Contains("Document created.", s)
        Assert.DoesNotContain("Unable to create document.", s)
        Assert.Empty(Click(frm, 20))
        b = SavedBook()
        Assert.Equal("CompanyName", CellOf(b, "sheet1", "A1"))
        ' Blue Bay Traders' 56 orders over 65 stand in rows 2-57: sum right under them, then count, average, min, max, deviation.
        Assert.Equal({5253.37, 56, 93.81, 66.89, 146.82}, Figures(b, "F58", "B59", "H59", "J59", "L59"))
        ' F2:F57 spans exactly the 56 order rows, matching the count of 56 above.
        Assert.Equal("=STDEV(F2:F57)", CellOf(b, "sheet1", "N59"))
        ' The last company, Ivory Coast Cafe, rows 366-422; only data rows are grouped.
        Assert.Equal({5274.08, 57, 92.53, 66.47, 139.73}, Figures(b, "F423", "B424", "H424", "J424", "L424"))
        ' The highest outlined row is 422, the last data row, so rows 423 and 424 holding the last
        ' group's totals stay outside the outline.
        Assert.Equal(422, b.Split(CChar(vbLf)).Where(Function(l) l.StartsWith("row" & vbTab) AndAlso l.Contains("outline=")).Max(Function(l) CInt(l.Split(CChar(vbTab))(1))))
        Assert.Empty(Click(frm, 21))
        Assert.Equal("Emp Tot", CellOf(SavedBook(), "sheet1", "G1"))
        Assert.Empty(Click(frm, 22))
        b = SavedBook()
        Assert.Equal("Key:", CellOf(b, "sheet1", "H1"))
        ' Of all 830 orders (rows 2-831), the lowest freight gets the blue fill, the highest the blue font.
        Assert.Equal({0.51, 147.85}, Figures(b, "F553", "F626"))
        Assert.Contains("interior=16711680", CellLine(b, "sheet1", "F553"))
        Assert.Contains("color=16711680", CellLine(b, "sheet1", "F626"))
        ' Only one cell in column F may carry the fill, which shows that just the minimum was
        ' marked.
        Assert.Equal(1, b.Split(CChar(vbLf)).Count(Function(l) l.StartsWith("cell" & vbTab & "F") AndAlso l.Contains("interior=16711680")))
        Assert.Contains("Max Cells", MessagesSince(m))
        ' The htm file is checked before the failures are filtered, so the output is required even
        ' when opening it fails.
        Dim failed = Click(frm, 23, 19)
        Assert.Contains("My HTML File", Text("file.htm"))
        Assert.Empty(Unexpected(failed, 23, 19))
        OnUi(Sub() frm.Close())
    End Sub
End Class
