Imports System.Net
Imports System.Threading
Imports GardeVel

''' <summary>Charts, pivot tables, query tables, web data, HTML, lists and controls, org charts, mail and macros.</summary>
Public Class ObjectTests

    ''' <summary>
    ''' Files served over HTTP come from the samples\web folder beside the test assembly, not from
    ''' the scratch copy.
    ''' </summary>
    Private Shared ReadOnly Web As String = Path.Combine(Path.GetDirectoryName(GetType(ObjectTests).Assembly.Location), "samples", "web")

    ''' <summary>The lines of one sheet's section of a saved workbook.</summary>
    Private Shared Function SheetLines(ByVal book As String, ByVal sheet As String) As List(Of String)
        ' Splits on line feeds and finds the first line ending in sheet, a tab and the name. It
        ' returns the lines after that one up to the next line starting with sheet or chartsheet.
        ' The test fails when the sheet was not saved, and because of EndsWith a chartsheet header
        ' of that name also matches.
        Dim l = book.Split(ChrW(10)).ToList()
        Dim i = l.FindIndex(Function(x) x.EndsWith("sheet" & vbTab & sheet))
        Assert.True(i >= 0, sheet & " not saved")
        Return l.Skip(i + 1).TakeWhile(Function(x) Not x.StartsWith("sheet") AndAlso Not x.StartsWith("chartsheet")).ToList()
    End Function

    ''' <summary>A saved cell's content ("" when absent).</summary>
    Private Shared Function Cell(ByVal book As String, ByVal sheet As String, ByVal addr As String) As String
        ' Takes the fourth tab field of the cell line: cell, tab, A1, tab, s, tab, The Beatles
        ' gives The Beatles. The tab after addr keeps A1 from matching A10.
        Dim x = SheetLines(book, sheet).FirstOrDefault(Function(s) s.StartsWith("cell" & vbTab & addr & vbTab))
        Return If(x Is Nothing, "", x.Split(ChrW(9))(3))
    End Function

    ''' <summary>Runs body with the address of the sample web files served on a loopback port (n requests at most), then stops serving.</summary>
    Private Shared Sub Serve(ByVal n As Integer, ByVal body As Action(Of String))
        ' Port 0 lets the system pick a free loopback port. The TcpListener only learns that
        ' number and is stopped before HttpListener takes it.
        Dim t As New Sockets.TcpListener(IPAddress.Loopback, 0)
        t.Start()
        Dim url = "http://127.0.0.1:" & CType(t.LocalEndpoint, IPEndPoint).Port & "/"
        t.Stop()
        Dim h As New HttpListener
        h.Prefixes.Add(url)
        h.Start()
        ' The thread answers at most n requests. It sends 200 with the file's bytes, or 404 with
        ' an empty body when the name is not in the web folder. The empty Catch lets it end
        ' quietly when h.Close interrupts a waiting GetContext.
        Dim th As New Thread(Sub()
                                 Try
                                     For k = 1 To n
                                         Dim c = h.GetContext()
                                         Dim f = Path.Combine(Web, Path.GetFileName(c.Request.Url.AbsolutePath))
                                         c.Response.StatusCode = If(File.Exists(f), 200, 404)
                                         c.Response.Close(If(File.Exists(f), File.ReadAllBytes(f), New Byte() {}), True)
                                     Next
                                 Catch ex As Exception
                                 End Try
                             End Sub) With {.IsBackground = True}
        th.Start()
        Try
            body(url)
        Finally
            ' Waits up to five seconds for the thread, then closes the listener. That Close
            ' releases a thread still blocked because fewer than n requests came.
            th.Join(5000)
            h.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ChartOnNewSheetRecordsSourceTypeAndTitles()
        OpenBook("sample2.xls", "Sheet3")
        ' The data is A9:C25 on Sheet3. The chart's own sheet must come after Sheet4 in the saved
        ' text, and its properties sit on the line right after the chartsheet header.
        Assert.Equal(1S, OnUi(Function() XL.CreateChart("A9:C25", Excel.ChartType.xl3DColumn, Excel.SeriesType.xlColumns, , 6, 6, "Sheet3", "Sales Chart", "Office", "Sales")))
        Dim b = SavedBook()
        Dim l = b.Split(ChrW(10)).ToList()
        Dim i = l.IndexOf("chartsheet" & vbTab & "Chart1")
        Assert.True(i > l.IndexOf("sheet" & vbTab & "Sheet4"))
        Assert.Contains("Source=Sheet3!$A$9:$C$25", l(i + 1))
        ' ChartType is saved as the enumeration's integer value.
        Assert.Contains("ChartType=" & CInt(Excel.ChartType.xl3DColumn), l(i + 1))
        Assert.Contains("Title=Sales Chart", l(i + 1))
        Assert.Contains("ValueTitle=Sales", l(i + 1))
    End Sub

    <Fact>
    Public Sub ChartAsObjectIsPlacedOnTheSheet()
        OpenBook("sample2.xls", "Sheet3")
        ' As an object, the chart goes onto Sheet3 at row 3, column 5, sized 300 by 200.
        Assert.Equal(1S, OnUi(Function() XL.CreateChart("A9:C25", Excel.ChartType.xloLine, Excel.SeriesType.xlColumns, Excel.LocationType.xloLocationAsObject, 3, 5, "", "Embedded", "", "", "", 300, 200)))
        Dim ws As Object = Nothing
        ' The expected position is read from the live sheet rather than written as numbers, so row
        ' heights and column widths don't matter here.
        Dim pos = OnUi(Function()
                           Dim wb As Object = Nothing
                           XL.GetWorkbookObject(wb)
                           ws = wb.Worksheets("Sheet3")
                           Return New Double() {ws.Rows(3).Top, ws.Columns(5).Left}
                       End Function)
        Dim b = SavedBook()
        Assert.DoesNotContain("chartsheet", b)
        Dim o = SheetLines(b, "Sheet3").Single(Function(s) s.StartsWith("object" & vbTab & "chart"))
        Assert.Contains("Name=Chart 1", o)
        Assert.Contains("Chart.Title=Embedded", o)
        ' The tab after each number keeps Top=1 from matching Top=12 and the like.
        Assert.Contains("Top=" & pos(0) & vbTab, o)
        Assert.Contains("Left=" & pos(1) & vbTab, o)
        Assert.Contains("Width=300", o)
        Assert.Contains("Height=200", o)
    End Sub

    <Fact>
    Public Sub PivotTableSumsRangeAtTarget()
        OpenBook("sample2.xls", "Sheet3")
        ' R1C5 is row 1, column 5, so the table starts at E1 with the data caption, then the
        ' Office header, offices from E3 and Grand Total at E7. J3 and J7 are the Boston and Grand
        ' Total rows in column J.
        Assert.Equal(1S, OnUi(Function() XL.CreatePivotTable("A9:C25", "Sheet3!R1C5", {"Office"}, {"Region"}, {"Sales"}, "MyPivotTable", True, True, True)))
        Dim b = SavedBook()
        Assert.Equal("Sum of Sales", Cell(b, "Sheet3", "E1"))
        Assert.Equal("Office", Cell(b, "Sheet3", "E2"))
        Assert.Equal("Boston", Cell(b, "Sheet3", "E3"))
        Assert.Equal("Grand Total", Cell(b, "Sheet3", "E7"))
        Assert.Equal("13250", Cell(b, "Sheet3", "J3"))
        Assert.Equal("56500", Cell(b, "Sheet3", "J7"))
    End Sub

    <Fact>
    Public Sub PivotTableFromDatabaseSumsQueryRows()
        OpenBook("sample2.xls", "Sheet3")
        ' The connection string and the SQL are passed together as a two-element array. The Sales
        ' table in the author.mdb copy gives the same figures as the sheet range.
        Dim conn = {"ODBC;DBQ=" & FreshCopy("author.mdb") & ";Driver={Microsoft Access Driver (*.mdb)};", "SELECT * FROM Sales;"}
        Assert.Equal(1S, OnUi(Function() XL.CreatePivotTableFromDB(conn, "Sheet3!R1C5", {"Office"}, {"Region"}, {"Sales"}, "MyDBPivotTable", True, True, True)))
        Dim b = SavedBook()
        Assert.Equal("Boston", Cell(b, "Sheet3", "E3"))
        Assert.Equal("56500", Cell(b, "Sheet3", "J7"))
    End Sub

    <Fact>
    Public Sub PivotTableRejectsBadFields()
        OpenBook("sample2.xls", "Sheet3")
        ' Office as a plain string rather than an array gives -3, a field name absent from the
        ' data gives -4, Nothing for the column fields gives -3, and a database file that does not
        ' exist gives -4.
        Assert.Equal(-3S, OnUi(Function() XL.CreatePivotTable("A9:C25", "Sheet3!R1C5", "Office", {"Region"}, {"Sales"})))
        Assert.Equal(-4S, OnUi(Function() XL.CreatePivotTable("A9:C25", "Sheet3!R1C5", {"Nope"}, {"Region"}, {"Sales"})))
        Assert.Equal(-3S, OnUi(Function() XL.CreatePivotTableFromDB({"ODBC;DBQ=x.mdb;", "SELECT 1"}, "Sheet3!R1C5", {"Office"}, Nothing, {"Sales"})))
        Assert.Equal(-4S, OnUi(Function() XL.CreatePivotTableFromDB({"ODBC;DBQ=" & Path.Combine(Scratch, "none.mdb") & ";", "SELECT * FROM Sales;"}, "Sheet3!R1C5", {"Office"}, {"Region"}, {"Sales"})))
    End Sub

    <Fact>
    Public Sub QueryTableImportsSqlRows()
        ' OpenBook() with no name adds a new workbook, so A1 receives the header row and B2 the
        ' second column of the first record.
        OpenBook()
        Assert.Equal(1S, OnUi(Function() XL.CreateQueryTable("OLEDB;Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FreshCopy("author.mdb") & ";", "A1", "Select * from Authors")))
        Dim b = SavedBook()
        Assert.Equal("AU_ID", Cell(b, "Sheet1", "A1"))
        Assert.Equal("Jane Austen", Cell(b, "Sheet1", "B2"))
        ' A query on a table the database lacks gives -3.
        Assert.Equal(-3S, OnUi(Function() XL.CreateQueryTable("OLEDB;Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FreshCopy("author.mdb") & ";", "A1", "Select * from NoTable")))
    End Sub

    <Fact>
    Public Sub QueryTableFromMdbImportsTable()
        OpenBook("sample2.xls")
        ' The table lands with its header at F34 and its first record on row 35. The query table
        ' is saved under the name passed.
        Assert.Equal(1S, OnUi(Function() XL.CreateQueryTableFromMDB(FreshCopy("author.mdb"), "authors", "F34", False, "authors", "", "", True, False)))
        Dim b = SavedBook()
        Assert.Equal("AU_ID", Cell(b, "Sheet1", "F34"))
        Assert.Equal("Jane Austen", Cell(b, "Sheet1", "G35"))
        Assert.Contains("Name=authors", SheetLines(b, "Sheet1").Single(Function(s) s.StartsWith("object" & vbTab & "querytable")))
    End Sub

    <Fact>
    Public Sub QueryTableFromMdbOptions()
        OpenBook()
        ' Here the import goes onto a new sheet, Sheet4, which is saved first, right after the
        ' header line. B2 receives data rather than a heading: 1, with the name two columns over
        ' in D2.
        Assert.Equal(1S, OnUi(Function() XL.CreateQueryTableFromMDB(FreshCopy("author.mdb"), "authors", "B2", True, "", "", "", False, True)))
        Dim b = SavedBook()
        Assert.StartsWith("EXCELSTANDIN 1" & vbLf & "sheet" & vbTab & "Sheet4", b)
        Assert.Equal("1", Cell(b, "Sheet4", "B2"))
        Assert.Equal("Jane Austen", Cell(b, "Sheet4", "D2"))
        ' A missing database file gives -3.
        Assert.Equal(-3S, OnUi(Function() XL.CreateQueryTableFromMDB(Path.Combine(Scratch, "none.mdb"), "authors", "B2")))
    End Sub

    <Fact>
    Public Sub QueryTableFromTextSplitsOnDelimiter()
        OpenBook("sample2.xls")
        ' The comma-split text starts at F34: the heading Name there, and Boston, the second field
        ' of the first data row, at G35.
        Assert.Equal(1S, OnUi(Function() XL.CreateQueryTableFromTXT(SampleFile("file.txt"), "F34", False, "", True, False, True, Excel.TextQualifierType.xlTextQualifierNone, Excel.DelimiterType.Comma)))
        Dim b = SavedBook()
        Assert.Equal("Name", Cell(b, "Sheet1", "F34"))
        Assert.Equal("Boston", Cell(b, "Sheet1", "G35"))
        ' Tab-split org.txt goes onto a new sheet, saved as Sheet5.
        Assert.Equal(1S, OnUi(Function() XL.CreateQueryTableFromTXT(SampleFile("org.txt"), "A1", True, "Org", True, False, True, Excel.TextQualifierType.xlTextQualifierNone, Excel.DelimiterType.xloTabDelimiter)))
        Assert.Equal("VP Sales", Cell(SavedBook(), "Sheet5", "B2"))
        ' A missing text file gives -3.
        Assert.Equal(-3S, OnUi(Function() XL.CreateQueryTableFromTXT(Path.Combine(Scratch, "none.txt"), "A1")))
    End Sub

    <Fact>
    Public Sub QueryTableFromWorkbookImportsSheet()
        OpenBook("sample2.xls")
        ' Another workbook copy's Sheet1 is imported at F34, giving Region there and 120 at H35.
        ' NoSheet gives -3.
        Assert.Equal(1S, OnUi(Function() XL.CreateQueryTableFromXLS(FreshCopy("sample3.xls"), "Sheet1", "F34", False, True, "", "", "", True, False)))
        Dim b = SavedBook()
        Assert.Equal("Region", Cell(b, "Sheet1", "F34"))
        Assert.Equal("120", Cell(b, "Sheet1", "H35"))
        Assert.Equal(-3S, OnUi(Function() XL.CreateQueryTableFromXLS(FreshCopy("sample3.xls"), "NoSheet", "F34")))
    End Sub

    <Fact>
    Public Sub WorksheetFromUrlImportsPageAndUpdates()
        OpenBook("sample2.xls")
        ' Three requests, one for each URL fetched in the body.
        Serve(3, Sub(url)
                     Assert.Equal(1S, OnUi(Function() XL.CreateWorksheetFromURL(url & "rates.htm", "Rates", Excel.WebFormatType.xloWebFormatAll, False)))
                     ' The second call, with True, updates the Rates sheet the first one made, so
                     ' only one Rates header is saved.
                     Assert.Equal(1S, OnUi(Function() XL.CreateWorksheetFromURL(url & "quotes.htm", "Rates", Excel.WebFormatType.xloWebFormatAll, True)))
                     Assert.Equal(-3S, OnUi(Function() XL.CreateWorksheetFromURL(url & "none.htm", "Missing", Excel.WebFormatType.xloWebFormatAll, False)))
                 End Sub)
        Dim b = SavedBook()
        Assert.Single(b.Split(ChrW(10)).Where(Function(s) s = "sheet" & vbTab & "Rates"))
        ' Substring(8) skips cell, tab, A1 and tab (4 + 1 + 2 + 1 characters), leaving the type
        ' field, which must be d here rather than s.
        Assert.StartsWith("d" & vbTab, SheetLines(b, "Rates").First(Function(s) s.StartsWith("cell" & vbTab & "A1" & vbTab)).Substring(8))
        Assert.Equal("Symbol", Cell(b, "Rates", "A2"))
        Assert.Equal("MSFT", Cell(b, "Rates", "A3"))
    End Sub

    <Fact>
    Public Sub UrlToExcelImportsFirstTableAtRange()
        OpenBook("sample2.xls")
        ' The page's first table lands at T1: the heading there, then the row read at T5 and V5,
        ' two columns to its right.
        Serve(1, Sub(url) Assert.Equal(1S, OnUi(Function() XL.URLtoExcel(url & "rates.htm", "T1", Excel.WebFormatType.xloWebFormatAll, "My Table", Excel.CellInsertionType.InsertDeleteCells))))
        Dim b = SavedBook()
        Assert.Equal("Currency Exchange Rates", Cell(b, "Sheet1", "T1"))
        Assert.Equal("Argentine Peso", Cell(b, "Sheet1", "T5"))
        Assert.Equal("2.97", Cell(b, "Sheet1", "V5"))
        ' A fresh server handles the failing fetch, and a 404 page gives -3.
        Serve(1, Sub(url) Assert.Equal(-3S, OnUi(Function() XL.URLtoExcel(url & "none.htm", "T20"))))
    End Sub

    <Fact>
    Public Sub HtmlFilesHoldTheRangeAsTable()
        OpenBook("sample2.xls")
        Dim f = Path.Combine(Scratch, "range.htm")
        ' The sheet name and range in lower case still match Sheet1 and A1:E10. Each row is
        ' written as td cells with nothing between them.
        Assert.Equal(1S, OnUi(Function() XL.CreateHTMLfromSheet(f, "sheet1", "a1:e10", "My HTML File", False)))
        Dim h = File.ReadAllText(f)
        Assert.Contains("My HTML File", h)
        Assert.Contains("<td>The Beatles</td><td>Fred Brown</td><td>34</td>", h)
        ' A blank range gives -3, and an unknown sheet with used_range gives -4.
        Assert.Equal(-3S, OnUi(Function() XL.CreateHTMLfromSheet(f, "sheet1", " ")))
        Assert.Equal(-4S, OnUi(Function() XL.CreateHTMLfromSheet(f, "NoSheet", "used_range")))
        Dim g = Path.Combine(Scratch, "sheet.htm")
        ' The file exists beforehand with other text, and CreateHTML must replace it.
        File.WriteAllText(g, "old")
        Assert.Equal(1S, OnUi(Function() XL.CreateHTML(g)))
        Assert.Contains("<td>The Beatles</td>", File.ReadAllText(g))
        Dim w = Path.Combine(Scratch, "book.htm")
        Assert.Equal(1S, OnUi(Function() XL.SaveWorkbookAs(w, Excel.FileFormatType.xlHtml, "", "", True)))
        Assert.Contains("<td>The Beatles</td>", File.ReadAllText(w))
    End Sub

    <Fact>
    Public Sub ComboBoxIsAddedWithListAndLink()
        OpenBook("sample2.xls")
        ' CreateComboBox returns an object, not a code, so only that it is not Nothing is checked.
        Dim r = OnUi(Function() XL.CreateComboBox("MyList", "A1", "B8", "A1:A11", Nothing, 1, 10, "Arial", False))
        Assert.NotNull(r)
        OnUi(Function() XL.CreateComboBox("Fruit", "C1", "D8", "", New Object() {"apple", "orange", "mango"}, 1, 12, "Arial", True))
        ' Controls are saved in creation order. The first is linked to A1 with its list from
        ' A1:A11; the second has its three items joined by a literal backslash-n and no
        ' ListFillRange.
        Dim o = SheetLines(SavedBook(), "Sheet1").Where(Function(s) s.StartsWith("object" & vbTab & "control")).ToList()
        Assert.Equal(2, o.Count)
        Assert.Contains("Name=MyList", o(0))
        Assert.Contains(vbTab & "LinkedCell=A1", o(0))
        Assert.Contains(vbTab & "ListFillRange=A1:A11", o(0))
        Assert.Contains("Name=Fruit", o(1))
        Assert.Contains("Items=apple\norange\nmango", o(1))
        Assert.DoesNotContain("ListFillRange", o(1))
    End Sub

    <Fact>
    Public Sub DropDownListIsRecordedAndMayNotOverlap()
        OpenBook("sample2.xls")
        Assert.Equal(1S, OnUi(Function() XL.CreateDropDownList("B23:B27", "Cars", False)))
        Assert.Contains("Cars", SheetLines(SavedBook(), "Sheet1").Single(Function(s) s.StartsWith("object" & vbTab & "list")))
        ' B25:C30 overlaps B23:B27, which already holds a list, so the call gives -3.
        Assert.Equal(-3S, OnUi(Function() XL.CreateDropDownList("B25:C30", "More", True)))
    End Sub

    <Fact>
    Public Sub CommentListListsEveryComment()
        OpenBook("sample2.xls")
        ' There are three comments: B12 and E1 on Sheet1, and C9 on Sheet3. Headings are on row 4,
        ' with Cell in B4, and entries start on row 5. The Sheet1 pair is sorted before comparing,
        ' and the Sheet3 entry is row 7, with sheet, address and text in A, B and E.
        Assert.Equal(3S, OnUi(Function() XL.CreateCommentList(New Object() {"Sheet1", "Sheet3"}, "Notes")))
        Dim b = SavedBook()
        Assert.Equal("Cell", Cell(b, "Notes", "B4"))
        Assert.Equal({"B12", "E1"}, {Cell(b, "Notes", "B5"), Cell(b, "Notes", "B6")}.OrderBy(Function(x) x))
        Assert.Equal("Sheet3", Cell(b, "Notes", "A7"))
        Assert.Equal("C9", Cell(b, "Notes", "B7"))
        Assert.Equal("Alex Sample:\nSales in US dollars.", Cell(b, "Notes", "E7"))
        ' An unknown sheet name gives -4.
        Assert.Equal(-4S, OnUi(Function() XL.CreateCommentList(New Object() {"NoSheet"}, "Notes2")))
    End Sub

    <Fact>
    Public Sub OrgChartFromTextFileDrawsBoxesAndLines()
        OpenBook("sample2.xls")
        ' The chart goes onto a new sheet saved as Sheet5, with the title in A1. org.txt yields 8
        ' boxes, the first being President, and 7 lines, one fewer than the boxes.
        Assert.Equal(1S, OnUi(Function() XL.CreateOrgChartFromTextFile("A1", SampleFile("org.txt"), "ABC Company Inc.", 500, 100, 2, "Sans Serif", RGB(0, 0, 255), True, vbTab)))
        Dim l = SheetLines(SavedBook(), "Sheet5")
        Assert.Equal("ABC Company Inc.", Cell(SavedBook(), "Sheet5", "A1"))
        Dim boxes = l.Where(Function(s) s.StartsWith("object" & vbTab & "shape")).ToList()
        Assert.Equal(8, boxes.Count)
        Assert.Contains("Characters.Text=President", boxes(0))
        Assert.Equal(7, l.Where(Function(s) s.StartsWith("object" & vbTab & "line")).Count())
    End Sub

    <Fact>
    Public Sub OrgChartFromOutlineReadsWordLevels()
        OpenBook("sample2.xls")
        ' The Word outline copy yields the same 8 boxes and 7 lines as the text file.
        Assert.Equal(1S, OnUi(Function() XL.CreateOrgChartFromOutline("B2", FreshCopy("org.doc"), "ABC", 500, 100, 2, "Arial", RGB(0, 0, 255), False)))
        Dim l = SheetLines(SavedBook(), "Sheet5")
        Assert.Equal(8, l.Where(Function(s) s.StartsWith("object" & vbTab & "shape")).Count())
        Assert.Equal(7, l.Where(Function(s) s.StartsWith("object" & vbTab & "line")).Count())
    End Sub

    <Fact>
    Public Sub OrgChartRejectsBadInput()
        OpenBook("sample2.xls")
        ' Each call changes one input and gets -3: a missing text file, an empty delimiter, 0 in
        ' place of 500, a cell text that is no address, and a missing Word file.
        Assert.Equal(-3S, OnUi(Function() XL.CreateOrgChartFromTextFile("A1", Path.Combine(Scratch, "none.txt"), "T", 500, 100, 2, "Arial", 0)))
        Assert.Equal(-3S, OnUi(Function() XL.CreateOrgChartFromTextFile("A1", SampleFile("org.txt"), "T", 500, 100, 2, "Arial", 0, False, "")))
        Assert.Equal(-3S, OnUi(Function() XL.CreateOrgChartFromTextFile("A1", SampleFile("org.txt"), "T", 0, 100, 2, "Arial", 0)))
        Assert.Equal(-3S, OnUi(Function() XL.CreateOrgChartFromTextFile("NotACell", SampleFile("org.txt"), "T", 500, 100, 2, "Arial", 0)))
        Assert.Equal(-3S, OnUi(Function() XL.CreateOrgChartFromOutline("A1", Path.Combine(Scratch, "none.doc"), "T", 500, 100, 2, "Arial", 0)))
    End Sub

    <Fact>
    Public Sub MailAndAutoMacrosAreRecorded()
        OpenBook("sample2.xls")
        ' The logon name is read back from the application's Mail object through late binding. The
        ' recipient and subject are saved together on the SendMail record.
        Assert.Equal(1S, OnUi(Function() XL.EmailWorkbook("me", "pw", "you@example.invalid", "Report")))
        Dim app As Object = Nothing
        OnUi(Sub() XL.GetExcelObject(app))
        Assert.Equal("me", app.Mail.Props("MailLogon()"))
        Assert.Equal(1S, OnUi(Function() XL.RunWorkbookAutoMacro(Excel.MacroType.xloAutoOpen)))
        Dim b = SavedBook()
        Assert.Contains("SendMail=you@example.invalid,Report", b)
        ' RunAutoMacros records the enumeration's integer value.
        Assert.Contains("RunAutoMacros=" & CInt(Excel.MacroType.xloAutoOpen), b)
    End Sub
End Class
