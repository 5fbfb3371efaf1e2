Imports System.Collections.Specialized
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>Moving data between .NET (controls, arrays, text, files, clipboard, collections) and Excel, and the conversions that need no Excel.</summary>
Public Class DataTests

    ''' <summary>Values of the cells named (space-separated) on a sheet of the saved workbook, joined by "|".</summary>
    Private Shared Function Vals(ByVal strAddrs As String, Optional ByVal strSheet As String = "Sheet1") As String
        ' Each "sheet" line sets the current sheet, and each later "cell" line belongs to it until
        ' the next "sheet" line. So d ends up holding only the cells of strSheet, keyed by
        ' address.
        Dim d As New Dictionary(Of String, String), sh = ""
        ' Splitting on LF and then trimming a trailing CR lets the saved text use either LF or
        ' CRLF line endings.
        For Each l In SavedBook().Split(ChrW(10))
            Dim p = l.TrimEnd(ChrW(13)).Split(ChrW(9))
            If p(0) = "sheet" Then sh = p(1)
            ' A cell line needs at least four tab-separated fields: field 1 is the address and
            ' field 3 the value, and field 2 is skipped. Sheet names match without regard to case.
            ' A repeated address keeps its last value.
            If p.Length > 3 AndAlso p(0) = "cell" AndAlso String.Equals(sh, strSheet, StringComparison.OrdinalIgnoreCase) Then d(p(1)) = p(3)
        Next
        ' An address that is not found gives "", so an empty or absent cell leaves an empty slot.
        ' For example, "A1 Z9" with only A1 = "x" returns "x|". Addresses must be separated by
        ' single spaces, because a double space yields an empty address and so another "".
        Return String.Join("|", strAddrs.Split(" "c).Select(Function(a) If(d.ContainsKey(a), d(a), "")))
    End Function

    ''' <summary>
    ''' Flattens any enumerable into a "|"-joined string through CStr, so Nothing becomes "",
    ''' Booleans become "True"/"False" and Shorts become digits. A rectangular array enumerates with
    ''' its last index fastest, so a 2x2 array {{1,2},{3,4}} gives "1|2|3|4".
    ''' </summary>
    Private Shared Function Arr(ByVal o As Object) As String
        Return String.Join("|", CType(o, IEnumerable).Cast(Of Object).Select(Function(x) CStr(x)))
    End Function

    <Fact>
    Public Sub LabelsAndTextToExcel()
        OpenBook()
        ' Every return code goes into one Short array in call order, so a single assertion checks
        ' them all.
        Dim r = OnUi(Function() New Short() {
            XL.LabelToExcel(New Label With {.Text = "This is a Label"}, 1, 1),
            XL.LinkLabelToExcel(New LinkLabel With {.Text = "www.example.com"}, 1, 2),
            XL.TextBoxToExcel(New TextBox With {.Multiline = True, .Text = "a" & vbCrLf & "b" & vbCrLf & "c"}, 2, 1),
            XL.TextBoxToExcel(New TextBox With {.Multiline = True, .Text = "d" & vbLf & "e"}, 6, 1, GardeVel.Excel.DirectionType.xloRight),
            XL.MultiLineTextToExcel("x^y^z", 7, 1, "^"),
            XL.MultiLineTextToExcel("p,q", 7, 4, , GardeVel.Excel.DirectionType.xloLeft),
            XL.LabelToExcel(New Label, 0, 1), XL.TextBoxToExcel(New TextBox, 1, 257)})
        ' The first six calls are expected to give 1. The label at row 0 and the text box at
        ' column 257 are expected to give -3.
        Assert.Equal("1|1|1|1|1|1|-3|-3", Arr(r))
        ' The CRLF text box fills A2:A4 downward. The LF-only text with xloRight fills A6 and B6.
        ' "^" splits x, y, z into A7:A9, and xloLeft from D7 puts p in D7 and q in C7.
        Assert.Equal("This is a Label|www.example.com|a|b|c|d|e|x|y|z|p|q", Vals("A1 B1 A2 A3 A4 A6 B6 A7 A8 A9 D7 C7"))
    End Sub

    <Fact>
    Public Sub ListControlsToExcelAndBack()
        OpenBook()
        Dim r = OnUi(Function()
                         ' MultiExtended allows the two list items selected below to be selected
                         ' at the same time.
                         Dim cb As New ComboBox, lb As New ListBox With {.SelectionMode = SelectionMode.MultiExtended}
                         UiForm.Controls.AddRange({cb, lb})
                         cb.Items.AddRange({"Apple", "Orange", "Mango"}) : lb.Items.AddRange({"Frank", "Joe", "Sandy"})
                         ' Frank and Sandy are selected in the list and Orange in the combo. The
                         ' selected-only calls later are expected to write just these.
                         lb.SetSelected(0, True) : lb.SetSelected(2, True) : cb.SelectedIndex = 1
                         Dim s As New List(Of Object)
                         ' RowsAdded and ColsAdded are read right after each call. Three combo
                         ' items written downward give 3 rows and 1 column.
                         s.Add(XL.ComboBoxToExcel(cb, 1, 1)) : s.Add(XL.RowsAdded) : s.Add(XL.ColsAdded)
                         ' With xloRight the three names go to B1:D1, so 1 row and 3 columns are
                         ' expected.
                         s.Add(XL.ListBoxToExcel(lb, 1, 2, GardeVel.Excel.DirectionType.xloRight)) : s.Add(XL.RowsAdded) : s.Add(XL.ColsAdded)
                         ' The fifth argument True is expected to write only the selected items:
                         ' Frank in A5 and Sandy in A6, giving 2 rows.
                         s.Add(XL.ListBoxToExcel(lb, 5, 1, , True)) : s.Add(XL.RowsAdded)
                         s.Add(XL.ComboBoxToExcel(cb, 5, 3, , True))
                         ' xloUp from A9 puts the first item at the start cell and the later ones
                         ' above it: Frank in A9, Joe in A8 and Sandy in A7.
                         s.Add(XL.ListBoxToExcel(lb, 9, 1, GardeVel.Excel.DirectionType.xloUp))
                         Dim a1 As Object = Nothing, a2 As Object = Nothing
                         ' With True the list array is expected to hold only Frank and Sandy. The
                         ' combo array gets all three items.
                         s.Add(XL.ListBoxToOneDArray(lb, a1, True)) : s.Add(Arr(a1))
                         s.Add(XL.ComboBoxToOneDArray(cb, a2)) : s.Add(Arr(a2))
                         Dim full() As String = {"x"}
                         ' The array passed here already holds an element, and this call is
                         ' expected to give -1.
                         s.Add(XL.ListBoxToOneDArray(lb, full))
                         ' Removing the controls leaves UiForm without them for later tests.
                         UiForm.Controls.Clear()
                         Return s
                     End Function)
        Assert.Equal("1|3|1|1|1|3|1|2|1|1|1|Frank|Sandy|1|Apple|Orange|Mango|-1", Arr(r))
        Assert.Equal("Apple|Orange|Mango|Frank|Joe|Sandy|Frank|Sandy|Orange|Sandy|Joe|Frank", Vals("A1 A2 A3 B1 C1 D1 A5 A6 C5 A7 A8 A9"))
    End Sub

    <Fact>
    Public Sub FileDirDriveListBoxesToExcel()
        OpenBook()
        ' A Guid-named folder keeps each run's listing apart from earlier runs. It gets two
        ' subfolders and three files.
        Dim d = Path.Combine(Scratch, "flb" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(d, "sub1")) : Directory.CreateDirectory(Path.Combine(d, "sub2"))
        ' c.xls does not match the "*.txt" pattern, so only a.txt and b.txt are expected, and A3
        ' stays empty.
        File.WriteAllText(Path.Combine(d, "a.txt"), "") : File.WriteAllText(Path.Combine(d, "b.txt"), "") : File.WriteAllText(Path.Combine(d, "c.xls"), "")
        Dim r = OnUi(Function()
                         Dim flb As New VB6.FileListBox With {.Path = d, .Pattern = "*.txt"}
                         Dim dlb As New VB6.DirListBox With {.Path = d}, drv As New VB6.DriveListBox
                         Dim s As New List(Of Object)
                         s.Add(XL.FileListBoxToExcel(flb, 1, 1))
                         s.Add(XL.DirListBoxToExcel(dlb, 1, 2, GardeVel.Excel.DirectionType.xloDown))
                         ' The machine's drive count is not fixed, so the row count is checked
                         ' against the control's own item count and must be nonzero.
                         s.Add(XL.DriveListBoxToExcel(drv, 1, 3)) : s.Add(XL.RowsAdded = drv.Items.Count AndAlso drv.Items.Count > 0)
                         Dim a1 As Object = Nothing, a2 As Object = Nothing, a3 As Object = Nothing
                         s.Add(XL.FileListBoxToOneDArray(flb, a1)) : s.Add(Arr(a1))
                         ' Directory entries come back as full paths. Removing the folder path
                         ' plus "/" leaves "sub1|sub2".
                         s.Add(XL.DirListBoxToOneDArray(dlb, a2)) : s.Add(Arr(a2).Replace(d & "/", ""))
                         ' Only the first drive entry is compared with the control, so no drive
                         ' name is written into the test.
                         s.Add(XL.DriveListBoxToOneDArray(drv, a3)) : s.Add(CStr(a3(0)) = drv.Items(0).ToString)
                         Return s
                     End Function)
        Assert.Equal("1|1|1|True|1|a.txt|b.txt|1|sub1|sub2|1|True", Arr(r))
        Assert.Equal("a.txt|b.txt|", Vals("A1 A2 A3"))
        ' Column B holds full paths, and GetFileName reduces each one to its folder name.
        Assert.Equal("sub1|sub2", String.Join("|", Vals("B1 B2").Split("|"c).Select(Function(x) Path.GetFileName(x))))
    End Sub

    <Fact>
    Public Sub ArraysToExcel()
        OpenBook()
        Dim r = OnUi(Function()
                         Dim a2(1, 2) As Object, a3(1, 1, 2) As Object
                         ' a2 holds i*10+j: row 0 is 0, 1, 2 and row 1 is 10, 11, 12.
                         For i = 0 To 1 : For j = 0 To 2 : a2(i, j) = i * 10 + j : Next : Next
                         ' The first index of a3 is the row, the second the column and the third
                         ' the sheet. So a3(1,1,0) = "s0r1c1" is expected at B21 of Sheet1, and
                         ' a3(0,1,2) = "s2r0c1" at B20 of Sheet3.
                         For i = 0 To 1 : For j = 0 To 1 : For k = 0 To 2 : a3(i, j, k) = "s" & k & "r" & i & "c" & j : Next : Next : Next
                         Dim s As New List(Of Object)
                         s.Add(XL.OneDArrayToExcel(New Object() {"a", "b", "c"}, 1, 1)) : s.Add(XL.RowsAdded)
                         ' Transposed, d and e run across B1:C1, so ColsAdded is 2.
                         s.Add(XL.OneDArrayToExcel(New Object() {"d", "e"}, 1, 2, GardeVel.Excel.DisplayType.xloTranspose)) : s.Add(XL.ColsAdded)
                         ' The 2x3 array fills A5:C6, so "2x3" is expected. Transposed from row 8
                         ' it fills A8:B10 as "3x2": A8=0, B8=10, A9=1, B9=11.
                         s.Add(XL.TwoDArrayToExcel(a2, 5, 1)) : s.Add(XL.RowsAdded & "x" & XL.ColsAdded)
                         s.Add(XL.TwoDArrayToExcel(a2, 8, 1, GardeVel.Excel.DisplayType.xloTranspose)) : s.Add(XL.RowsAdded & "x" & XL.ColsAdded)
                         ' At E1 the array keeps the untransposed layout: E1=0, G1=2 and G2=12.
                         s.Add(XL.ArrayToExcel(a2, "E1"))
                         ' Both lower bounds are 1. The expected cells are J1=p, K2=q, with L1 and
                         ' J3 empty, so the array fills exactly the 2x2 block J1:K2 whatever its
                         ' bounds.
                         Dim b2 As Object = Array.CreateInstance(GetType(Object), {2, 2}, {1, 1})
                         b2(1, 1) = "p" : b2(2, 2) = "q"
                         s.Add(XL.ArrayToExcel(b2, "J1"))
                         s.Add(XL.ThreeDArrayToExcel(a3, 20, 1))
                         ' A string passed where an array belongs is expected to give -4 from the
                         ' three fixed-rank calls and -3 from ArrayToExcel.
                         s.Add(XL.OneDArrayToExcel("x", 1, 1)) : s.Add(XL.TwoDArrayToExcel("x", 1, 1)) : s.Add(XL.ThreeDArrayToExcel("x", 1, 1)) : s.Add(XL.ArrayToExcel("x", "A1"))
                         Return s
                     End Function)
        Assert.Equal("1|3|1|2|1|2x3|1|3x2|1|1|1|-4|-4|-4|-3", Arr(r))
        Assert.Equal("p|q||", Vals("J1 K2 L1 J3"))
        Assert.Equal("a|b|c|d|e", Vals("A1 A2 A3 B1 C1"))
        Assert.Equal("0|1|2|10|11|12", Vals("A5 B5 C5 A6 B6 C6"))
        Assert.Equal("0|10|1|11|2|12", Vals("A8 B8 A9 B9 A10 B10"))
        Assert.Equal("0|2|12", Vals("E1 G1 G2"))
        Assert.Equal("s0r0c0|s0r1c1", Vals("A20 B21"))
        Assert.Equal("s2r0c1", Vals("B20", "Sheet3"))
    End Sub

    <Fact>
    Public Sub ExcelToArrays()
        OpenBook("sample2.xls")
        Dim r = OnUi(Function()
                         Dim s As New List(Of Object)
                         Dim a1 As Object = Nothing, a2 As Object = Nothing, a3 As Object = Nothing, a4 As Object = Nothing, a5 As Object = Nothing, a6 As Object = Nothing
                         ' Of rows 9 to 20 with the sixth argument True, only The Doors, Heart and
                         ' Queen are expected.
                         s.Add(XL.ExcelToOneDArray(a1, 9, 1, 20, , True)) : s.Add(Arr(a1))
                         s.Add(XL.ExcelToOneDArray(a6, 1, 2, 3, GardeVel.Excel.DirectionType.xloRight)) : s.Add(Arr(a6))
                         ' Rows 1 to 3 and columns 2 to 4 give upper bounds 2x2, indexed from 0.
                         ' So a2(2,0) is B3 (Heather Dean) and a2(0,1) is C1 (34).
                         s.Add(XL.ExcelToTwoDArray(a2, 1, 2, 3, 4)) : s.Add(UBound(a2, 1) & "x" & UBound(a2, 2) & ":" & a2(2, 0) & ":" & a2(0, 1))
                         ' With True, upper bound 2 means three values are kept from rows 9 to 14,
                         ' and the third is Queen.
                         s.Add(XL.ExcelToTwoDArray(a5, 9, 1, 14, 1, True)) : s.Add(UBound(a5, 1) & ":" & a5(2, 0))
                         ' The third upper bound of 2 means three sheets are read. The first value
                         ' is compared with Sheet1's F22 from the saved book, not with a fixed
                         ' string.
                         s.Add(XL.ExcelToThreeDArray(a3, 22, 6, 23, 7, 3)) : s.Add(UBound(a3, 3) & ":" & a3(0, 0, 0))
                         ' a4(2,3) is expected to be D2's "Female", so the range array for B1:D2
                         ' is indexed from 1.
                         s.Add(XL.ExcelToArray(a4, "B1:D2")) : s.Add(a4(2, 3))
                         Dim full() As Object = {1}
                         ' Passing a one-element array that is already filled is expected to give
                         ' -3 from ExcelToArray and -4 from ExcelToOneDArray.
                         s.Add(XL.ExcelToArray(full, "A1")) : s.Add(XL.ExcelToOneDArray(full, 1, 1, 2))
                         Return s
                     End Function)
        ' Vals("F22") runs after the lambda has finished, when the saved book is read.
        Assert.Equal("1|The Doors|Heart|Queen|1|Fred Brown|34|Male|1|2x2:Heather Dean:34|1|2:Queen|1|2:" & Vals("F22") & "|1|Female|-3|-4", Arr(r))
    End Sub

    <Fact>
    Public Sub ExcelToControls()
        OpenBook("sample2.xls")
        Dim r = OnUi(Function()
                         Dim lbl As New Label, lb As New ListBox With {.SelectionMode = SelectionMode.MultiExtended}, cb As New ComboBox, tb As New TextBox With {.Multiline = True}
                         UiForm.Controls.AddRange({lbl, lb, cb, tb})
                         Dim s As New List(Of Object)
                         s.Add(XL.ExcelToLabel(lbl, 1, 1)) : s.Add(lbl.Text)
                         ' Rows 1 to 20 with True are expected to load 11 items, with "Cream"
                         ' selected.
                         s.Add(XL.ExcelToListBox(lb, 1, 1, 20, , True, , "Cream")) : s.Add(lb.Items.Count & ":" & lb.SelectedItem)
                         ' From row 10 the combo is expected to load 2 items and show "Queen".
                         s.Add(XL.ExcelToComboBox(cb, 10, 1, 4, , False, True, "Queen")) : s.Add(cb.Items.Count & ":" & cb.Text)
                         ' The three values across row 1 are joined with CRLF, and a CRLF also
                         ' follows the last one, hence the trailing "/".
                         s.Add(XL.ExcelToTextBox(tb, 1, 2, 3, GardeVel.Excel.DirectionType.xloRight)) : s.Add(tb.Text.Replace(vbCrLf, "/"))
                         ' Row 0 and column 300 are both expected to give -3.
                         s.Add(XL.ExcelToListBox(lb, 0, 1, 1)) : s.Add(XL.ExcelToLabel(lbl, 1, 300))
                         UiForm.Controls.Clear()
                         Return s
                     End Function)
        Assert.Equal("1|The Beatles|1|11:Cream|1|2:Queen|1|Fred Brown/34/Male/|-3|-3", Arr(r))
    End Sub

    <Fact>
    Public Sub ListViewToExcelAndBack()
        OpenBook()
        Dim r = OnUi(Function()
                         Dim lv As New ListView With {.View = View.Details}, lv2 As New ListView With {.View = View.Details}
                         UiForm.Controls.AddRange({lv, lv2})
                         ' Reading Handle creates each list view's window before columns, items
                         ' and selection are set. The values are not used otherwise.
                         Dim hw = lv.Handle, hw2 = lv2.Handle
                         For Each h In {"Name", "Age", "Sex"} : lv.Columns.Add(h) : lv2.Columns.Add(h) : Next
                         lv.Items.Add(New ListViewItem({"Fred", "34", "M"})) : lv.Items.Add(New ListViewItem({"Karen", "28", "F"})) : lv.Items.Add(New ListViewItem({"Sean", "52", "M"}))
                         lv.Items(1).Selected = True
                         Dim s As New List(Of Object)
                         ' The sixth argument True writes the headers to A1:C1 and then all three
                         ' items, with Fred in A2 and Sean in A4.
                         s.Add(XL.ListViewToExcel(lv, 1, 1, , , True))
                         ' Transposed with the fifth argument True, only the selected Karen row is
                         ' written down A6:A8, with no headers, so B6 stays empty.
                         s.Add(XL.ListViewToExcel(lv, 6, 1, GardeVel.Excel.DisplayType.xloTranspose, True))
                         ' Reading rows 2 to 5 back is expected to give 3 items: the second item's
                         ' Age is "28", and "Sean" ends up selected.
                         s.Add(XL.ExcelToListView(lv2, 2, 1, 5, , True, , New String() {"Sean"}))
                         s.Add(lv2.Items.Count & ":" & lv2.Items(1).SubItems(1).Text & ":" & lv2.SelectedItems(0).Text)
                         Dim a As Object = Nothing, b As Object = Nothing
                         ' Upper bound 3 means a header row plus three items. a(0,2) is the "Sex"
                         ' header and a(3,0) is Sean.
                         s.Add(XL.ListViewToArray(lv, a, , True)) : s.Add(UBound(a, 1) & ":" & a(0, 2) & ":" & a(3, 0))
                         ' With the third argument True only the selected Karen is copied: upper
                         ' bound 0, and there is no header row.
                         s.Add(XL.ListViewToArray(lv, b, True)) : s.Add(UBound(b, 1) & ":" & b(0, 0))
                         Dim lv3 As New ListView With {.View = View.Details}
                         For Each h In {"Name", "Age"} : lv3.Columns.Add(h) : Next
                         Dim t(,) As Object = {{"A", "1"}, {"B", "2"}}
                         ' lv3 is expected to get both rows, with "2" as the second item's Age.
                         s.Add(XL.TwoDArrayToListView(t, lv3, "B")) : s.Add(lv3.Items.Count & ":" & lv3.Items(1).SubItems(1).Text)
                         ' t1 is indexed from 1 in both dimensions. It is still expected to give
                         ' two items, with the "D" row selected.
                         Dim t1 As Object = Array.CreateInstance(GetType(Object), {2, 2}, {1, 1})
                         t1(1, 1) = "C" : t1(1, 2) = "3" : t1(2, 1) = "D" : t1(2, 2) = "4"
                         Dim lv4 As New ListView With {.View = View.Details}
                         UiForm.Controls.Add(lv4)
                         Dim hw4 = lv4.Handle
                         For Each h In {"Name", "Age"} : lv4.Columns.Add(h) : Next
                         s.Add(XL.TwoDArrayToListView(t1, lv4, New Object() {"D"})) : s.Add(lv4.Items.Count & ":" & lv4.Items(1).SubItems(1).Text & ":" & lv4.SelectedItems(0).Text)
                         UiForm.Controls.Clear()
                         Return s
                     End Function)
        Assert.Equal("1|1|1|3:28:Sean|1|3:Sex:Sean|1|0:Karen|1|2:2|1|2:4:D", Arr(r))
        Assert.Equal("Name|Age|Sex|Fred|34|M|Sean", Vals("A1 B1 C1 A2 B2 C2 A4"))
        Assert.Equal("Karen|28|F|", Vals("A6 A7 A8 B6"))
    End Sub

    <Fact>
    Public Sub TreeViewToExcelAndBack()
        OpenBook()
        Dim r = OnUi(Function()
                         Dim tv As New TreeView, tv2 As New TreeView, tv3 As New TreeView
                         UiForm.Controls.AddRange({tv, tv2, tv3})
                         Dim food = tv.Nodes.Add("Food"), fruit = food.Nodes.Add("Fruit")
                         ' The tree is Food > Fruit > Apple and Banana, Food > Veg > Peas, and a
                         ' second root, Drink: 7 nodes in all.
                         fruit.Nodes.Add("Apple") : fruit.Nodes.Add("Banana") : food.Nodes.Add("Veg").Nodes.Add("Peas") : tv.Nodes.Add("Drink")
                         Dim s As New List(Of Object)
                         ' Each node gets its own row, and its column is its depth: A1 Food, B2
                         ' Fruit, C3 Apple, C4 Banana, B5 Veg, C6 Peas, A7 Drink.
                         s.Add(XL.TreeViewToExcel(tv, 1, 1))
                         ' With True, a first child shares its parent's row: E1 Food, F1 Fruit, G1
                         ' Apple, then G2 Banana, F3 Veg, G3 Peas, E4 Drink.
                         s.Add(XL.TreeViewToExcel(tv, 1, 5, True))
                         ' Reading A1:C7 back is expected to rebuild all 7 nodes in the same
                         ' shape.
                         s.Add(XL.ExcelToTreeView(tv2, 1, 1, 7, 3))
                         s.Add(tv2.GetNodeCount(True) & ":" & tv2.Nodes(0).Nodes(0).Nodes(1).Text & ":" & tv2.Nodes(0).Nodes(1).Text & ":" & tv2.Nodes(1).Text)
                         Dim a As Object = Nothing
                         ' Upper bounds 6x2 mean 7 rows by 3 depths, in the one-row-per-node
                         ' layout: a(2,2) is Apple and a(4,1) is Veg.
                         s.Add(XL.TreeViewToTwoDArray(tv, a)) : s.Add(UBound(a, 1) & "x" & UBound(a, 2) & ":" & a(0, 0) & ":" & a(2, 2) & ":" & a(4, 1) & ":" & a(6, 0))
                         s.Add(XL.TwoDArrayToTreeView(a, tv3, True)) : s.Add(tv3.GetNodeCount(True) & ":" & tv3.Nodes(0).Nodes(0).Nodes(0).Text & ":" & tv3.Nodes(1).Text)
                         ' A string in place of the array is expected to give -1, and row 0 to
                         ' give -3.
                         s.Add(XL.TwoDArrayToTreeView("x", tv3)) : s.Add(XL.TreeViewToExcel(tv, 0, 1))
                         UiForm.Controls.Clear()
                         Return s
                     End Function)
        Assert.Equal("1|1|1|7:Banana:Veg:Drink|1|6x2:Food:Apple:Veg:Drink|1|7:Apple:Drink|-1|-3", Arr(r))
        Assert.Equal("Food|Fruit|Apple|Banana|Veg|Peas|Drink", Vals("A1 B2 C3 C4 B5 C6 A7"))
        Assert.Equal("Food|Fruit|Apple|Banana|Veg|Peas|Drink", Vals("E1 F1 G1 G2 F3 G3 E4"))
    End Sub

    <Fact>
    Public Sub DataTablesToExcel()
        OpenBook()
        Dim r = OnUi(Function()
                         Dim t As New DataTable("People")
                         t.Columns.Add("Name") : t.Columns.Add("Age", GetType(Integer))
                         t.Rows.Add("Fred", 34) : t.Rows.Add("Karen", 28)
                         Dim dg As New DataGrid
                         UiForm.Controls.Add(dg) : dg.DataSource = t
                         Dim s As New List(Of Object)
                         ' With headers, the header row plus two data rows give "3x2".
                         s.Add(XL.DataTableToExcel(t, 1, 1, True)) : s.Add(XL.RowsAdded & "x" & XL.ColsAdded)
                         ' The grid bound to t is written from D1 with headers, so D3 is Karen and
                         ' E3 is 28.
                         s.Add(XL.DataGridToExcel(dg, 1, 4, , True))
                         ' The data reader gives the same 3x2 block from row 5: A5 Name, A6 Fred,
                         ' B7 28.
                         s.Add(XL.DataReaderToExcel(t.CreateDataReader(), 5, 1, True)) : s.Add(XL.RowsAdded & "x" & XL.ColsAdded)
                         ' Transposed without headers, each data row becomes a column: A10 Fred,
                         ' A11 34, B10 Karen.
                         s.Add(XL.DataTableToExcel(t, 10, 1, False, GardeVel.Excel.DisplayType.xloTranspose))
                         Dim a As Object = Nothing, b As Object = Nothing
                         ' With headers the upper row bound is 2, a(0,1) is the "Age" header and
                         ' a(2,0) is Karen.
                         s.Add(XL.DataTableToArray(t, a, True)) : s.Add(UBound(a, 1) & ":" & a(0, 1) & ":" & a(2, 0))
                         ' The grid array is expected to have no header row: upper bound 1, and
                         ' b(0,0) is Fred.
                         s.Add(XL.DataGridToArray(dg, b)) : s.Add(UBound(b, 1) & ":" & b(0, 0))
                         UiForm.Controls.Clear()
                         Return s
                     End Function)
        Assert.Equal("1|3x2|1|1|3x2|1|1|2:Age:Karen|1|1:Fred", Arr(r))
        Assert.Equal("Name|Age|Fred|34|Karen|28", Vals("A1 B1 A2 B2 A3 B3"))
        Assert.Equal("Name|Karen|28", Vals("D1 D3 E3"))
        Assert.Equal("Name|Fred|28", Vals("A5 A6 B7"))
        Assert.Equal("Fred|34|Karen", Vals("A10 A11 B10"))
    End Sub

    <Fact>
    Public Sub TextFilesAndCellTextWithExcel()
        OpenBook("sample2.xls")
        Dim f = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".csv")
        Dim r = OnUi(Function()
                         Dim s As New List(Of Object), t1 = "", t2 = "", t3 = ""
                         ' Rows 1 to 12 of columns 2 to 4 are expected to give 10 lines, with the
                         ' second line "Karen Jones,28,Female".
                         s.Add(XL.ExcelToTextFile(f, 1, 2, 12, 4, ",", True)) : s.Add(File.ReadAllLines(f).Length & ":" & File.ReadAllLines(f)(1))
                         ' file.txt from row 30 is expected to fill 10 rows by 3 columns: A30
                         ' Name, C30 Phone, A39 Peter Clark.
                         s.Add(XL.TextFileToExcel(SampleFile("file.txt"), 30, 1, ",")) : s.Add(XL.RowsAdded & "x" & XL.ColsAdded)
                         ' The CSV just written is read back transposed from J1, so each line
                         ' becomes a column: J1 Fred Brown, K1 Karen Jones, J2 34.
                         s.Add(XL.TextFileToExcel(f, 1, 10, ",", GardeVel.Excel.DisplayType.xloTranspose))
                         s.Add(XL.ExcelCellToText(t1, 2, 1)) : s.Add(t1)
                         ' The comment text holds an LF between the author line and the note,
                         ' shown here as "/".
                         s.Add(XL.ExcelCellCommentsToText(t2, 1, 5)) : s.Add(t2.Replace(vbLf, "/"))
                         s.Add(XL.TextToExcelCellComments("Note here", 3, 5)) : s.Add(XL.ExcelCellCommentsToText(t3, 3, 5)) : s.Add(t3)
                         ' A file that does not exist is expected to give -4.
                         s.Add(XL.TextFileToExcel(Path.Combine(Scratch, "none.txt"), 1, 1))
                         Return s
                     End Function)
        Assert.Equal("1|10:Karen Jones,28,Female|1|10x3|1|1|Pink Floyd|1|Alex Sample:/This comment belongs to cell E1.|1|1|Note here|-4", Arr(r))
        Assert.Equal("Name|Phone|Peter Clark", Vals("A30 C30 A39"))
        Assert.Equal("Fred Brown|Karen Jones|34", Vals("J1 K1 J2"))
    End Sub

    <Fact>
    Public Sub ClipboardWithExcel()
        OpenBook("sample2.xls")
        Dim r = OnUi(Function()
                         Dim s As New List(Of Object)
                         ' Columns are joined with ";" and rows end with CRLF, including the last
                         ' row.
                         s.Add(XL.ExcelToClipboardText(1, 2, 3, 4, ";")) : s.Add(Clipboard.GetText().Replace(vbCrLf, "/"))
                         Clipboard.SetText("one" & vbCrLf & "two" & vbCrLf & "three")
                         ' The three clipboard lines go down A40:A42, so RowsAdded is 3. With
                         ' xloRight they fill C40:E40 instead.
                         s.Add(XL.ClipboardTextToExcel(40, 1, True)) : s.Add(XL.RowsAdded)
                         s.Add(XL.ClipboardTextToExcel(40, 3, True, GardeVel.Excel.DirectionType.xloRight))
                         ' Only the start of A45 is checked, because how this call spreads the
                         ' text is not pinned down here.
                         s.Add(XL.ClipboardTextToExcel(45, 1))
                         Clipboard.SetText("x" & vbTab & "y" & vbCrLf & "z" & vbTab & "w")
                         ' Tabs separate the columns and CRLF separates the rows, giving a 2x2
                         ' block: A50 x, B50 y, A51 z, B51 w.
                         s.Add(XL.ClipboardToExcel("A50"))
                         Return s
                     End Function)
        Assert.Equal("1|Fred Brown;34;Male/Karen Jones;28;Female/Heather Dean;41;Female/|1|3|1|1|1", Arr(r))
        Assert.Equal("one|two|three|one|two|three", Vals("A40 A41 A42 C40 D40 E40"))
        Assert.Equal("x|y|z|w", Vals("A50 B50 A51 B51"))
        Assert.StartsWith("one", Vals("A45"))
    End Sub

    <Fact>
    Public Sub AutoFillAndAutoComplete()
        OpenBook("sample2.xls")
        Dim r = OnUi(Function()
                         Dim s As New List(Of Object)
                         ' The seeds L1=1 and L2=2 set a step of 1, so a Series fill to L20 gives
                         ' L3=3 and L20=20.
                         XL.SingleLineTextToExcel("1", 1, 12) : XL.SingleLineTextToExcel("2", 2, 12)
                         s.Add(XL.AutoFillCells("L1:L2", "L1:L20", GardeVel.Excel.FillType.Series))
                         s.Add(XL.AutoCompleteCells("A1:A11", "Pin"))
                         ' "ZZ" as the only range argument is expected to give -3.
                         s.Add(XL.AutoFillCells("L1:L2", "ZZ"))
                         Return s
                     End Function)
        Assert.Equal("1|1|-3", Arr(r))
        Assert.Equal("1|2|3|20", Vals("L1 L2 L3 L20"))
    End Sub

    <Fact>
    Public Sub CollectionsAndDictionariesWithExcel()
        OpenBook("sample2.xls")
        Dim r = OnUi(Function()
                         Dim s As New List(Of Object), cl As New Collection, cl2 As New Collection
                         Dim dt As New OrderedDictionary, dt2 As New OrderedDictionary
                         cl.Add("red") : cl.Add("green") : cl.Add("blue")
                         dt.Add("k1", "v1") : dt.Add("k2", "v2")
                         ' The collection goes down A40:A42 and, with xloRight, across C40:E40.
                         s.Add(XL.CollectionToExcel(cl, 40, 1)) : s.Add(XL.CollectionToExcel(cl, 40, 3, GardeVel.Excel.DirectionType.xloRight))
                         ' By default only the values are written (A45 v1, A46 v2). With the fifth
                         ' argument True each row holds a key and its value from C45.
                         s.Add(XL.DictionaryToExcel(dt, 45, 1)) : s.Add(XL.DictionaryToExcel(dt, 45, 3, , True))
                         ' Transposed, the values run across A48:B48.
                         s.Add(XL.DictionaryToExcel(dt, 48, 1, GardeVel.Excel.DisplayType.xloTranspose))
                         ' Rows 23 to 30 with True are expected to give 5 items. cl2(1) uses the
                         ' Collection's 1-based index, and cl2("103") finds an item by key, so
                         ' keys are expected to be stored.
                         s.Add(XL.ExcelToCollection(cl2, 23, 1, 30, True)) : s.Add(cl2.Count & ":" & cl2(1) & ":" & cl2("103"))
                         ' Rows 23 to 27 are expected to give 5 dictionary entries, and the key
                         ' "103" maps to Honda.
                         s.Add(XL.ExcelToDictionary(dt2, 23, 1, 27)) : s.Add(dt2.Count & ":" & dt2("103"))
                         Return s
                     End Function)
        Assert.Equal("1|1|1|1|1|1|5:Ford:Honda|1|5:Honda", Arr(r))
        Assert.Equal("red|green|blue|red|green|blue", Vals("A40 A41 A42 C40 D40 E40"))
        Assert.Equal("v1|v2|k1|v1|k2|v2|v1|v2", Vals("A45 A46 C45 D45 C46 D46 A48 B48"))
    End Sub

    <Fact>
    Public Sub ConversionsWithoutExcel()
        Dim f1 = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".txt"), f2 = f1 & ".2"
        Dim r = OnUi(Function()
                         Dim s As New List(Of Object), t1 = "", t2 = "", eol = "", eol2 = ";"
                         Dim a1 As Object = Nothing, a2 As Object = Nothing, a3 As Object = Nothing, a4 As Object = Nothing, a5 As Object = Nothing, a6 As Object = Nothing
                         s.Add(XL.MultiLineTextToOneDArray("a,b,c", a1)) : s.Add(Arr(a1))
                         ' With True each element is quoted and lines are joined by CRLF, with "."
                         ' after the last: "a" CRLF "b".
                         s.Add(XL.OneDArrayToText(New Object() {"a", "b"}, t1, eol, ".", True)) : s.Add(t1.Replace(vbCrLf, "/"))
                         s.Add(XL.OneDArrayToTextFile(New Object() {"a", "b"}, f1)) : s.Add(String.Join("/", File.ReadAllLines(f1)))
                         Dim g(,) As Object = {{"1", "x"}, {"2", "y"}}
                         ' Columns are joined with "," and every row ends with eol2, giving
                         ' "1,x;2,y;". No quoting is added with False.
                         s.Add(XL.TwoDArrayToText(g, t2, ",", eol2, False)) : s.Add(t2)
                         s.Add(XL.TwoDArrayToTextFile(g, f2, ",", True)) : s.Add(String.Join("/", File.ReadAllLines(f2)))
                         ' The quoted file reads back with its quotes removed: upper bound 1, and
                         ' a2(1,1) is "y".
                         s.Add(XL.TextFileToArray(f2, a2, ",", True)) : s.Add(UBound(a2, 1) & ":" & a2(1, 1))
                         s.Add(XL.TextFileToOneDArray(f1, a3)) : s.Add(Arr(a3))
                         s.Add(XL.TextBoxToOneDArray(New TextBox With {.Multiline = True, .Text = "p" & vbCrLf & "q"}, a4)) : s.Add(Arr(a4))
                         Dim cl As New Collection, dt As New OrderedDictionary
                         ' Each item is stored under the key from column 2, so cl("y") is "2" and
                         ' the count is 2.
                         s.Add(XL.TwoDArrayToCollection(g, cl)) : s.Add(cl.Count & ":" & cl("y"))
                         s.Add(XL.CollectionToOneDArray(cl, a5)) : s.Add(Arr(a5))
                         ' The dictionary uses column 1 as the key, so dt("2") is "y". This is the
                         ' reverse of the collection above.
                         s.Add(XL.TwoDArrayToDictionary(g, dt)) : s.Add(dt("2"))
                         s.Add(XL.DictionaryToArray(dt, a6, True)) : s.Add(a6(1, 0) & "=" & a6(1, 1))
                         Dim bad As Object = "x"
                         ' The string passed as an array, and "x" as the target of the array
                         ' conversion, are each expected to give -1.
                         s.Add(XL.OneDArrayToText("x", t1, eol)) : s.Add(XL.TwoDArrayToCollection("x", cl)) : s.Add(XL.MultiLineTextToOneDArray("a", bad))
                         ' With quoting, the value a "b" has its quotes doubled inside the
                         ' surrounding quotes: "a ""b""".
                         s.Add(XL.TwoDArrayToTextFile(New Object(,) {{"a ""b"""}}, f2, ",", True)) : s.Add(File.ReadAllText(f2).Trim())
                         Return s
                     End Function)
        Assert.Equal("1|a|b|c||1|""a""/""b"".|1|a/b|1|1,x;2,y;|1|""1"",""x""/""2"",""y""|1|1:y|1|a|b|1|p|q|1|2:2|1|1|2|1|y|1|2=y|-1|-1|-1|1|""a """"b""""""", Arr(r))
    End Sub

    <Fact>
    Public Sub DataTablesAndXmlWithoutExcel()
        Dim f3 = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".txt"), x = f3 & ".xml"
        Dim p = FreshCopy("portfolio.xml")
        Dim r = OnUi(Function()
                         Dim s As New List(Of Object)
                         Dim t As New DataTable("stock")
                         t.Columns.Add("symbol") : t.Columns.Add("price") : t.Rows.Add("MSFT", "27.5")
                         Dim ds As New DataSet("portfolio") : ds.Tables.Add(t)
                         ' With headers and ";" and no quoting, the file reads symbol;price then
                         ' MSFT;27.5.
                         s.Add(XL.DataTableToTextFile(t, f3, True, ";")) : s.Add(String.Join("/", File.ReadAllLines(f3)))
                         s.Add(XL.DataSetToXMLFile(ds, x))
                         Dim t2o As Object = Nothing, dg As New DataGrid
                         ' t2o is an Object, so Rows is reached by late binding. The portfolio
                         ' file is expected to give 6 rows, with INTC as the second symbol.
                         s.Add(XL.XMLFileToDataTable(p, t2o)) : s.Add(t2o.Rows.Count & ":" & t2o.Rows(1)("symbol"))
                         ' Reading the XML just written back from the dataset gives the same
                         ' price, 27.5.
                         s.Add(XL.XMLFileToDataTable(x, t2o)) : s.Add(t2o.Rows(0)("price"))
                         UiForm.Controls.Add(dg)
                         ' DataSource is read late-bound and is expected to have a Count of 6.
                         s.Add(XL.XMLFileToDataGrid(p, dg)) : s.Add(CType(dg.DataSource, Object).Count)
                         t.Rows.Add(DBNull.Value, "say ""hi""")
                         ' With quoting and no headers, DBNull is written as "" and the embedded
                         ' quotes are doubled.
                         s.Add(XL.DataTableToTextFile(t, f3, False, ";", True)) : s.Add(String.Join("/", File.ReadAllLines(f3)))
                         UiForm.Controls.Clear()
                         Return s
                     End Function)
        Assert.Equal("1|symbol;price/MSFT;27.5|1|1|6:INTC|1|27.5|1|6|1|""MSFT"";""27.5""/"""";""say """"hi""""""", Arr(r))
    End Sub
End Class
