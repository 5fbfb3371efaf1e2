''' <summary>Formatting, layout, page setup, windows, printing, comments, hyperlinks, pictures and spelling through the library.</summary>
Public Class FormatTests

    ''' <summary>
    ''' Finds the first saved line whose leading fields equal strStart. It splits the saved text on
    ''' line feeds and requires a tab right after the key, so "cell", tab, "A1" matches the A1 line
    ''' but not A10 or A1x. It gives Nothing when no line starts that way.
    ''' </summary>
    Private Shared Function Line(ByVal strBook As String, ByVal strStart As String) As String
        Return strBook.Split(ChrW(10)).FirstOrDefault(Function(l) l.StartsWith(strStart & vbTab))
    End Function

    <Fact>
    Public Sub FontsAndColoursAreKeptAndReadBack()
        OpenBook("sample2.xls")
        Dim a As Object = Nothing
        ' All ten calls run inside one Invoke on the UI thread. The array literal evaluates them
        ' left to right, so GetCellProperties runs last and fills a with the state the nine
        ' setters left. Each element is a return code, and all of them are checked together on the
        ' next line.
        Dim rc = OnUi(Function() {XL.SetFont("A1:B2", "Courier New"), XL.SetFontColor("A1", 255), XL.SetFontSize("A1", 100),
                                  XL.SetFontStyle("A1", GardeVel.Excel.FontType.xloBoldItalic), XL.SetFontUnderline("A1", GardeVel.Excel.UnderlineType.xlUnderlineStyleDouble),
                                  XL.SetFontSpecial("A2", GardeVel.Excel.FontSpecialType.xloSuperscript, True), XL.SetColor("A1", 65535),
                                  XL.SetPattern("A2", GardeVel.Excel.PatternType.xlPatternGray16), XL.HighlightRange("B1", GardeVel.Excel.PatternType.xloPatternGray50, 16711680, 255),
                                  XL.GetCellProperties("A1", a)})
        Assert.All(rc, Sub(x) Assert.Equal(1S, x))
        ' Only column 1 of rows 0 to 8 of the array GetCellProperties filled is compared. The
        ' order of this expected list is the order in which that method fills its rows, so a
        ' change there must be mirrored here. The 255 and 65535 are the numbers given to
        ' SetFontColor and SetColor above.
        Assert.Equal({"The Beatles", "The Beatles", "Courier New", 255.0, 8.0, -4119, 1, 65535.0, "General"}, Enumerable.Range(0, 9).Select(Function(i) a(i, 1)).ToArray())
        Dim b = SavedBook()
        ' The pattern uses plain .* between its parts, so the saved A1 line must carry the font
        ' name before the bold and italic flags, in that order. SetFont covered A1:B2, while
        ' SetFontStyle covered only A1.
        Assert.Matches("font=Courier New.*bold=1.*italic=1", Line(b, "cell" & vbTab & "A1"))
        Assert.Contains("sup=1", Line(b, "cell" & vbTab & "A2"))
        Assert.Contains("pattern=17", Line(b, "cell" & vbTab & "A2"))
        ' Each (?=.*…) lookahead scans the whole line from its start, so the three keys may come
        ' in any order. The color and interior values are the two colour numbers passed to
        ' HighlightRange.
        Assert.Matches("(?=.*pattern=-4125)(?=.*color=16711680)(?=.*interior=255)", Line(b, "cell" & vbTab & "B1"))
        ' C1 lies outside A1:B2, so the font set on that range must not reach its saved line.
        Assert.DoesNotContain("font=", Line(b, "cell" & vbTab & "C1"))
    End Sub

    <Fact>
    Public Sub FontStyleRegularClearsAndBadValuesFallBack()
        OpenBook("sample2.xls")
        ' Bold italic is set first so that the raw style below has something to clear.
        OnUi(Sub() XL.SetFontStyle("A1", GardeVel.Excel.FontType.xloBoldItalic))
        ' A raw 9 is accepted with 1, and afterwards the saved A1 line has no bold key, so the
        ' bold italic just set is gone.
        Assert.Equal(1S, OnUi(Function() XL.SetFontStyle("A1", 9)))
        ' The same raw 9 given to SetFontSpecial also returns 1, and A1 then carries strike=1.
        Assert.Equal(1S, OnUi(Function() XL.SetFontSpecial("A1", 9, True)))
        Dim l = Line(SavedBook(), "cell" & vbTab & "A1")
        Assert.DoesNotContain("bold", l)
        Assert.Contains("strike=1", l)
        ' Unlike the raw 9s above, a range text ending in a colon and underline style 12345 are
        ' both rejected with -3.
        Assert.Equal(-3S, OnUi(Function() XL.SetFont("A1:", "Arial")))
        Assert.Equal(-3S, OnUi(Function() XL.SetFontUnderline("A1", 12345)))
    End Sub

    <Fact>
    Public Sub BordersAndShadingAreKept()
        OpenBook("sample2.xls")
        ' Each border is saved as three slash-separated numbers, the last being the colour 255
        ' passed here. B2, the far corner of A1:B2, carries them under border9.
        Assert.Equal(1S, OnUi(Function() XL.SetBorders("A1:B2", 255, GardeVel.Excel.LineStyleType.xloContinuous, GardeVel.Excel.WeightType.xloMedium)))
        ' The arguments 99 and 0 still return 1, and D1 is then saved with border5 as 1/1/0.
        Assert.Equal(1S, OnUi(Function() XL.SetBorder("D1", 99, 0)))
        ' Set3DCellShading takes only the range, so the colour numbers expected below come from
        ' the library, not from inputs.
        Assert.Equal(1S, OnUi(Function() XL.Set3DCellShading("F1:G2")))
        Dim b = SavedBook()
        Assert.Contains("border9=1/-4138/255", Line(b, "cell" & vbTab & "B2"))
        Assert.Contains("border5=1/1/0", Line(b, "cell" & vbTab & "D1"))
        ' F1, the top-left corner of F1:G2, gets border7 and border8 in one colour plus an
        ' interior colour. G2, the bottom-right corner, gets border10 in a different colour.
        Assert.Matches("(?=.*border7=1/-4138/16777215)(?=.*border8=1/-4138/16777215)(?=.*interior=12632256)", Line(b, "cell" & vbTab & "F1"))
        Assert.Contains("border10=1/-4138/8421504", Line(b, "cell" & vbTab & "G2"))
    End Sub

    <Fact>
    Public Sub AlternateRowShadingConditionalAddsReadsAndRemoves()
        OpenBook("sample2.xls")
        ' Conditional shading is written as a format condition rather than as cell fills, so it
        ' shows up in the saved text as a formula.
        Assert.Equal(1S, OnUi(Function() XL.SetAlternateRowShading("A1:D6", 255, 0, GardeVel.Excel.RowShadeType.xloConditional)))
        Dim b = SavedBook()
        ' The key is formula1= and the formula itself starts with =, hence the doubled sign.
        ' Traced: row 1 gives MOD(0,2)+1 = 1 <= 1, so it is shaded; row 2 gives MOD(1,2)+1 = 2, so
        ' it is not. Odd rows take the colour.
        Assert.Contains("formula1==MOD(ROW()-1,2*1)+1<=1", b)
        ' The remove value goes where the shading type goes, and it must take away every MOD(ROW()
        ' condition.
        Assert.Equal(1S, OnUi(Function() XL.SetAlternateRowShading("A1:D6", 0, 0, GardeVel.Excel.SHADE_ALTERNATE_FILL_REMOVE)))
        Assert.DoesNotContain("MOD(ROW()", SavedBook())
        ' A later condition of the user's stays when the shading before it is removed.
        OnUi(Function() XL.SetAlternateRowShading("A1:D6", 255, 0, GardeVel.Excel.RowShadeType.xloConditional))
        Dim rg As Object = Nothing
        ' The range object is fetched so that a condition can be added straight through its
        ' FormatConditions, outside the library, after the shading's own condition.
        OnUi(Function() XL.GetRangeObject(rg, "A1:D6"))
        OnUi(Function() rg.FormatConditions.Add(1, 5, "=10"))
        ' Removal must pick out only its own condition. Afterwards the user's =10 condition is
        ' still in the saved text, while no MOD(ROW() formula is.
        Assert.Equal(1S, OnUi(Function() XL.SetAlternateRowShading("A1:D6", 0, 0, GardeVel.Excel.SHADE_ALTERNATE_FILL_REMOVE)))
        b = SavedBook()
        Assert.DoesNotContain("MOD(ROW()", b)
        Assert.Contains("formula1==10", b)
        ' Standard shading fills the cells directly: row 1 of the range gets interior 255 and row
        ' 2 does not, the same odd-row pattern as the conditional formula.
        Assert.Equal(1S, OnUi(Function() XL.SetAlternateRowShading("A1:D6", 255, 0, GardeVel.Excel.RowShadeType.xloStandard)))
        b = SavedBook()
        Assert.Contains("interior=255", Line(b, "cell" & vbTab & "A1"))
        Assert.DoesNotContain("interior=255", Line(b, "cell" & vbTab & "A2"))
    End Sub

    <Fact>
    Public Sub NumberFormatsAndAlignmentAreKept()
        OpenBook("sample2.xls")
        ' C1 holds 34 in the sample, so with format 0.00 its displayed text reads 34.00. C3, the
        ' last cell of the range, carries the format in the saved file.
        Assert.Equal(1S, OnUi(Function() XL.SetCellFormats("C1:C3", "0.00")))
        Assert.Equal(1S, OnUi(Function() XL.SetTextHorizontal("A1", GardeVel.Excel.HorizontalTextType.xlCenter)))
        Assert.Equal(1S, OnUi(Function() XL.SetTextVertical("A1", GardeVel.Excel.VerticalTextType.xlVAlignCenter)))
        Assert.Equal("34.00", OnUi(Function() XL.GetCellText("C1")))
        Dim b = SavedBook()
        Assert.Contains("numberformat=0.00", Line(b, "cell" & vbTab & "C3"))
        ' Both centre settings are saved as the same number, and the lookaheads accept them in
        ' either order.
        Assert.Matches("(?=.*halign=-4108)(?=.*valign=-4108)", Line(b, "cell" & vbTab & "A1"))
    End Sub

    <Fact>
    Public Sub RowAndColumnSizesAreKeptAndReadBack()
        OpenBook("sample2.xls")
        ' Sizes are read back through the library's own getters before saving, then checked again
        ' on the saved col and row lines.
        Assert.Equal(1S, OnUi(Function() XL.SetColumnWidth(2, 20)))
        Assert.Equal(1S, OnUi(Function() XL.SetRowHeight(3, 30)))
        Assert.Equal(20, OnUi(Function() XL.GetColumnWidth(2)))
        Assert.Equal(30, OnUi(Function() XL.GetRowHeight(3)))
        ' AutoFit gives no fixed number to expect. So the test checks only that column 1 moved off
        ' 8, and below that a width key was written for it.
        Assert.Equal(1S, OnUi(Function() XL.AdjustColumnWidths("A1:A5")))
        Assert.NotEqual(8, OnUi(Function() XL.GetColumnWidth(1)))
        Dim b = SavedBook()
        Assert.Contains("width=20", Line(b, "col" & vbTab & "2"))
        Assert.Contains("height=30", Line(b, "row" & vbTab & "3"))
        Assert.Contains("width=", Line(b, "col" & vbTab & "1"))
    End Sub

    <Fact>
    Public Sub RowsAndColumnsHideAndShow()
        OpenBook("sample2.xls")
        Assert.Equal(1S, OnUi(Function() XL.HideRow(2)))
        Assert.Equal(1S, OnUi(Function() XL.HideColumn(3)))
        Dim b = SavedBook()
        Assert.Contains("hidden=1", Line(b, "row" & vbTab & "2"))
        Assert.Contains("hidden=1", Line(b, "col" & vbTab & "3"))
        ' A hidden row reads back a height of 0 from GetRowHeight, so hiding shows through the
        ' getter as well as in the saved flag.
        Assert.Equal(0, OnUi(Function() XL.GetRowHeight(2)))
        Assert.Equal(1S, OnUi(Function() XL.UnhideRow(2)))
        Assert.Equal(1S, OnUi(Function() XL.UnhideColumn(3)))
        ' After unhiding, the word hidden must be absent from the whole saved text, not only from
        ' the two lines.
        Assert.DoesNotContain("hidden", SavedBook())
    End Sub

    <Fact>
    Public Sub InsertAndDeleteShiftCells()
        OpenBook("sample2.xls")
        ' Inserting row 1 and column 1 pushes the sample's A1 text to B2 and leaves A1 empty,
        ' which GetCellValue reports as Nothing.
        Assert.Equal(1S, OnUi(Function() XL.InsertRow(1)))
        Assert.Equal(1S, OnUi(Function() XL.InsertColumn(1)))
        Assert.Equal("The Beatles", CStr(OnUi(Function() XL.GetCellValue("B2"))))
        Assert.Null(OnUi(Function() XL.GetCellValue("A1")))
        ' Deleting the same row and column brings the text back to A1.
        Assert.Equal(1S, OnUi(Function() XL.DeleteRow(1)))
        Assert.Equal(1S, OnUi(Function() XL.DeleteColumn(1)))
        Assert.Equal("The Beatles", CStr(OnUi(Function() XL.GetCellValue("A1"))))
        ' The saved line is compared whole: the key, the address, the s type field and the text.
        Assert.Equal("cell" & vbTab & "A1" & vbTab & "s" & vbTab & "The Beatles", Line(SavedBook(), "cell" & vbTab & "A1"))
        ' On a protected sheet the failure comes back as a code.
        Assert.Equal(1S, OnUi(Function() XL.ProtectWorksheet()))
        ' These run left to right inside one Invoke: both column calls give -4 on the protected
        ' sheet, while DeleteRange on the same sheet gives -3.
        Assert.Equal({-4S, -4S, -3S}, OnUi(Function() {XL.InsertColumn(1), XL.DeleteColumn(1), XL.DeleteRange("A1")}))
    End Sub

    <Fact>
    Public Sub RowColumnChecksRejectBadNumbers()
        OpenBook("sample2.xls")
        ' Every argument lies outside what its call takes: column 257 is past 256, rows and break
        ' positions are negative or past the columns, the freeze row and split column are zero,
        ' and zoom 5 and 401 lie either side of the 80, 90 and 150 other tests pass.
        Assert.Equal({-3S, -3S, -3S, -3S, -3S, -3S, -3S, -3S},
                     OnUi(Function() {XL.SetColumnWidth(257, 10), XL.SetRowHeight(-1, 10), XL.SetColumnPageBreak(300, -4135), XL.SetRowPageBreak(-2, -4135),
                                      XL.FreezePanes(0, 1), XL.SplitWindow(1, 0), XL.ZoomWorksheet(5), XL.SetZoom(401)}))
        ' These two fail with -4 rather than -3: a freeze with -1 as its third argument, and a
        ' width of 300 on the valid column 1.
        Assert.Equal(-4S, OnUi(Function() XL.FreezePanes(2, 2, -1)))
        Assert.Equal(-4S, OnUi(Function() XL.SetColumnWidth(1, 300)))
    End Sub

    <Fact>
    Public Sub WindowSettingsAreKept()
        OpenBook("sample2.xls")
        ' Frozen panes are saved as FreezePanes=True with ScrollRow=2. The window is unfrozen
        ' before the split below, and the text saved after that must hold no FreezePanes=True.
        Assert.Equal(1S, OnUi(Function() XL.FreezePanes(3, 2, 2)))
        Assert.Matches("(?=.*FreezePanes=True)(?=.*ScrollRow=2)", SavedBook())
        Assert.Equal(1S, OnUi(Function() XL.UnfreezePanes()))
        Assert.Equal(1S, OnUi(Function() XL.SplitWindow(4, 3)))
        Assert.Equal(1S, OnUi(Function() XL.ZoomWorksheet(150)))
        Dim b = SavedBook()
        ' SplitWindow(4, 3) is saved as SplitRow=4 and SplitColumn=3 on the window line, together
        ' with the zoom set after it.
        Assert.Matches("(?=.*SplitRow=4)(?=.*SplitColumn=3)(?=.*Split=True)(?=.*Zoom=150)", Line(b, "object" & vbTab & "window"))
        Assert.DoesNotContain("FreezePanes=True", b)
        Assert.Equal(1S, OnUi(Function() XL.UnsplitWindow()))
        ' Unsplitting leaves Split=False rather than removing the key.
        Assert.Contains("Split=False", SavedBook())
        Assert.Equal(1S, OnUi(Function() XL.SetCommentView(GardeVel.Excel.COMMENT_INDICATOR)))
        ' The comment view is checked on the application object itself through late binding, where
        ' COMMENT_INDICATOR reads back as -1.
        Assert.Equal(-1, CInt(OnUi(Function()
                                       Dim x As Object = Nothing
                                       XL.GetExcelObject(x)
                                       Return x.DisplayCommentIndicator
                                   End Function)))
    End Sub

    <Fact>
    Public Sub PageSetupIsKept()
        OpenBook("sample2.xls")
        ' Eleven setters run in one array. Each return code is checked, then each setting is
        ' looked for on the single pagesetup line.
        Dim rc = OnUi(Function() {XL.SetPrintArea("A1:D10"), XL.SetHeader("Head", GardeVel.Excel.HeaderType.xlHeaderRight), XL.SetFooter("Foot", GardeVel.Excel.FooterType.xloFooterLeft),
                                  XL.SetMargin(GardeVel.Excel.MarginType.xloMarginTop, 1.5), XL.SetOrientation(GardeVel.Excel.OrientationType.xlLandscape),
                                  XL.SetGridLines(True), XL.SetTitle(GardeVel.Excel.TitleType.xlTitleRows, "$1:$1"), XL.SetHeadings(True), XL.SetBlackAndWhite(True),
                                  XL.SetZoom(80), XL.CenterPage(GardeVel.Excel.CenterType.xlCenterHorizontally, True)})
        Assert.All(rc, Sub(x) Assert.Equal(1S, x))
        Dim l = Line(SavedBook(), "object" & vbTab & "pagesetup")
        ' TopMargin=108 comes from SetMargin's 1.5: the value passed is saved 72 times larger, and
        ' 1.5 × 72 = 108.
        For Each s In {"PrintArea=A1:D10", "RightHeader=Head", "LeftFooter=Foot", "TopMargin=108", "Orientation=2", "PrintGridlines=True", "PrintTitleRows=$1:$1",
                       "PrintHeadings=True", "BlackAndWhite=True", "Zoom=80", "CenterHorizontally=True"}
            Assert.Contains(s, l)
        Next
        ' Raw numbers outside each enumeration give -3. SetOrientation(2) is among them even
        ' though landscape is saved as Orientation=2, so the argument does not take the saved
        ' number.
        Assert.Equal({-3S, -3S, -3S, -3S, -3S, -3S}, OnUi(Function() {XL.SetHeader("x", 3), XL.SetFooter("x", -1), XL.SetMargin(6, 1), XL.SetOrientation(2), XL.SetTitle(2, "A:A"), XL.CenterPage(2, True)}))
    End Sub

    <Fact>
    Public Sub PageBreaksAreSetAndReset()
        OpenBook("sample2.xls")
        ' The breaks at row 5 and column 3, plus the one at row 8 made through InsertPageBreak,
        ' are each saved on their own row or col line with the same pagebreak number.
        Assert.Equal(1S, OnUi(Function() XL.SetRowPageBreak(5, GardeVel.Excel.PageBreakType.xlPageBreakManual)))
        Assert.Equal(1S, OnUi(Function() XL.SetColumnPageBreak(3, GardeVel.Excel.PageBreakType.xlPageBreakManual)))
        Assert.Equal(1S, OnUi(Function() XL.InsertPageBreak(8, 4, GardeVel.Excel.XLPageBreakType.xloXLPageBreakManual)))
        Dim b = SavedBook()
        Assert.Contains("pagebreak=-4135", Line(b, "row" & vbTab & "5"))
        Assert.Contains("pagebreak=-4135", Line(b, "col" & vbTab & "3"))
        Assert.Contains("pagebreak=-4135", Line(b, "row" & vbTab & "8"))
        ' ResetPageBreaks clears all three, so no pagebreak key is left anywhere in the saved
        ' text.
        Assert.Equal(1S, OnUi(Function() XL.ResetPageBreaks()))
        Assert.DoesNotContain("pagebreak", SavedBook())
    End Sub

    <Fact>
    Public Sub PrintingAndPreviewAreRecordedWithExcelShown()
        OpenBook("sample2.xls")
        ' Printing needs the Excel window shown; the next test shows that with it hidden
        ' PrintWorksheet gives -3. The Finally hides it again because every test shares the one
        ' Excel object.
        Assert.Equal(1S, OnUi(Function() XL.UnhideExcel()))
        Try
            Dim rc = OnUi(Function() {XL.PrintWorksheet("Sheet2"), XL.PrintWorkbook(), XL.PrintPreviewWorkbook(), XL.PrintPreviewWorksheet(),
                                      XL.PrintRange("A1:B2"), XL.PrintPreviewRange("A1:B2", True)})
            Assert.All(rc, Sub(x) Assert.Equal(1S, x))
            Dim b = SavedBook()
            ' PrintRange and PrintPreviewRange record the range address on the print line, while
            ' the whole-book calls record empty values on the workbook line.
            Assert.Matches("(?=.*PrintOut=A1:B2)(?=.*PrintPreview=A1:B2)", Line(b, "object" & vbTab & "print"))
            Assert.Matches("(?=.*PrintOut=)(?=.*PrintPreview=)", Line(b, "object" & vbTab & "workbook"))
            ' Inside Sheet2's section some line must be exactly an empty PrintOut= print record.
            ' The non-capturing group skips lines that do not start with sheet and a tab, so
            ' PrintWorksheet("Sheet2") is recorded under Sheet2 itself.
            Assert.Matches("sheet\tSheet2\n(?:(?!sheet\t)[^\n]*\n)*object\tprint\tPrintOut=\n", b)
        Finally
            OnUi(Sub() XL.HideExcel())
        End Try
    End Sub

    <Fact>
    Public Sub PrintingWithExcelHiddenFindsNoWindow()
        OpenBook("sample2.xls")
        ' This is the same sample with Excel left hidden: no window is found and -3 comes back.
        Assert.Equal(-3S, OnUi(Function() XL.PrintWorksheet()))
    End Sub

    <Fact>
    Public Sub CommentListGathersEveryComment()
        OpenBook("sample2.xls")
        ' One note is added to A3 (row 3, column 1), giving the two sheets five comments: B12, E1
        ' and this one on Sheet1, plus A18 and A1 on Sheet2.
        Assert.Equal(1S, OnUi(Function() XL.TextToExcelCellComments("New note", 3, 1)))
        Assert.Equal(5S, OnUi(Function() XL.CreateCommentList(New String() {"Sheet1", "Sheet2"})))
        Dim b = SavedBook()
        ' The list goes onto a new sheet saved as CommentSheet. Column B holds addresses, so the
        ' new note shows there as A3.
        Assert.Contains("sheet" & vbTab & "CommentSheet", b)
        ' VB strings have no escapes, so the \n here is a backslash and an n, matched literally in
        ' the saved text.
        Assert.Contains("cell" & vbTab & "E7" & vbTab & "s" & vbTab & "Alex Sample:\nThis comment belongs to cell E1.", b)
        Assert.Contains("cell" & vbTab & "B6" & vbTab & "s" & vbTab & "A3", b)
        ' Nothing as the sheet list returns -3.
        Assert.Equal(-3S, OnUi(Function() XL.CreateCommentList(Nothing)))
    End Sub

    <Fact>
    Public Sub CommentUserIsAddedAndRemoved()
        OpenBook("sample2.xls")
        Dim cells As Object = Nothing
        ' With COMMENT_AUTHOR, the two Sheet1 comments are changed and the count 2 is returned.
        ' cells receives their sheet-qualified absolute addresses.
        Assert.Equal(2S, OnUi(Function() XL.ChangeCommentUser("Alex Sample", New String() {"Sheet1"}, cells, GardeVel.Excel.COMMENT_AUTHOR)))
        Assert.Equal({"Sheet1!$B$12", "Sheet1!$E$1"}, CType(cells, Object()))
        ' Afterwards E1's saved comment begins with its text and no author prefix, unlike the
        ' listed text in the comment-list test.
        Assert.Contains("comment=This comment belongs to cell E1.", SavedBook())
        ' COMMENT_USERNAME with True puts "Bob:" and a break in front of the text of the same
        ' comments.
        Assert.Equal(2S, OnUi(Function() XL.ChangeCommentUser("Bob", New String() {"Sheet1"}, cells, GardeVel.Excel.COMMENT_USERNAME, True)))
        Assert.Contains("comment=Bob:\nThis comment belongs to cell E1.", SavedBook())
    End Sub

    <Fact>
    Public Sub CommentFormatIsCopiedToOtherComments()
        OpenBook("sample2.xls")
        Dim cells As Object = Nothing
        ' The format from E1 goes to every other comment on the two sheets: B12 on Sheet1, and A18
        ' and A1 on Sheet2, so 3. E1 is not counted, and cells lists the three in the order
        ' asserted below.
        Assert.Equal(3S, OnUi(Function() XL.CopyCommentFormat("E1", New String() {"Sheet1", "Sheet2"}, cells, True)))
        Dim b = SavedBook()
        ' Only the format moves: B12 keeps its own text, and its comment font is recorded with
        ' Bold=False.
        Assert.Contains("comment=Alex Sample:\nMovie titles.", Line(b, "cell" & vbTab & "B12"))
        Assert.Contains("commentfont" & vbTab & "cell=B12" & vbTab & "Bold=False", b)
        Assert.Equal({"Sheet1!$B$12", "Sheet2!$A$18", "Sheet2!$A$1"}, CType(cells, Object()))
    End Sub

    <Fact>
    Public Sub HyperlinksAreInsertedAndDeleted()
        OpenBook("sample2.xls")
        Assert.Equal(1S, OnUi(Function() XL.InsertHyperlink("A1", "http://localhost/", "tip", "Home")))
        ' Each row holds an address, a screen tip and the displayed text.
        Dim arr(,) As Object = {{"http://localhost/a", "tip a", "A"}, {"http://localhost/b", "tip b", "B"}}
        ' The rows start at row 5, column 2, so the first link goes to B5 and the second to B6.
        Assert.Equal(1S, OnUi(Function() XL.InsertHyperlinks(arr, 5, 2)))
        Dim b = SavedBook()
        Assert.Contains("cell" & vbTab & "A1" & vbTab & "s" & vbTab & "Home", b)
        Assert.Contains("cell" & vbTab & "B6" & vbTab & "s" & vbTab & "B", b)
        Assert.Contains("hyperlink" & vbTab & "range=A1" & vbTab & "address=http://localhost/" & vbTab & "screentip=tip", b)
        Assert.Contains("hyperlink" & vbTab & "range=B6" & vbTab & "address=http://localhost/b" & vbTab & "screentip=tip b", b)
        ' DeleteHyperlinks returns an Integer count, not a Short: 1 for B6 alone, then 2 for the
        ' rest of the sheet, A1 and B5.
        Assert.Equal(1, OnUi(Function() XL.DeleteHyperlinks(GardeVel.Excel.ScopeType.xloRange, "B6")))
        Assert.Equal(2, OnUi(Function() XL.DeleteHyperlinks(GardeVel.Excel.ScopeType.xloWorksheet)))
        Assert.DoesNotContain("http://localhost", SavedBook())
        ' A scope outside the enumeration gives -3, and a string given where the 2-D array goes
        ' gives -3S.
        Assert.Equal(-3, OnUi(Function() XL.DeleteHyperlinks(3)))
        Assert.Equal(-3S, OnUi(Function() XL.InsertHyperlinks("x", 1, 1)))
    End Sub

    <Fact>
    Public Sub PicturesAndBackgroundAreKept()
        OpenBook("sample2.xls")
        Dim f = SampleFile("file.jpg")
        ' Pictures are named in insertion order, Picture 1 then Picture 2, and saved with the
        ' left, top, width and height passed.
        Assert.Equal(1S, OnUi(Function() XL.InsertPicture(f, 10, 20, 30, 40)))
        Assert.Equal(1S, OnUi(Function() XL.InsertLinkedPicture(f, 50, 60, 70, 80)))
        Assert.Equal(1S, OnUi(Function() XL.SetBackgroundPicture(f)))
        Dim b = SavedBook()
        ' The path is matched with .* because the file sits under Samples joined with a backslash.
        ' LinkToFile is 0 for the embedded picture and -1 for the linked one.
        Assert.Matches("picture\tName=Picture 1\tLeft=10\tTop=20\tWidth=30\tHeight=40\tFile=.*file.jpg\tLinkToFile=0", b)
        Assert.Matches("picture\tName=Picture 2\tLeft=50\tTop=60\tWidth=70\tHeight=80\tFile=.*file.jpg\tLinkToFile=-1", b)
        Assert.Matches("record\tSetBackgroundPicture=.*file.jpg", b)
        ' A file that does not exist gives -3.
        Assert.Equal(-3S, OnUi(Function() XL.InsertPicture(Path.Combine(Scratch, "none.jpg"), 1, 1, 1, 1)))
    End Sub

    <Fact>
    Public Sub SpellingIsRecorded()
        OpenBook("sample2.xls")
        ' CheckSpelling is checked only as a call recorded in the saved text.
        Assert.Equal(1S, OnUi(Function() XL.CheckSpelling()))
        Assert.Contains("CheckSpelling", SavedBook())
        ' A call that failed before them leaves no error behind for these to report.
        Assert.Equal({-3S, 1S, -3S, 1S, -3S, 1S}, OnUi(Function() {XL.DeleteRange("no range"), XL.CheckSpelling(), XL.DeleteRange("no range"), XL.ZoomWorksheet(150), XL.DeleteRange("no range"), XL.SetZoom(90)}))
    End Sub
End Class
