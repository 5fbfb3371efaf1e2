Imports GardeVel
Imports CD = GardeVel.Excel.CellDataType
Imports CP = GardeVel.Excel.CellPartType
Imports PT = GardeVel.Excel.PatternType

''' <summary>Find, replace, edit, compute, highlight, duplicates and subtotals, checked in the saved workbook.</summary>
Public Class EditTests
    Private Const Whole As CP = CType(1, CP)

    ''' <summary>Writes address/value pairs into a sheet of the current workbook.</summary>
    Private Shared Sub Put(ByVal strSheet As String, ByVal ParamArray a() As Object)
        ' The workbook lookup and every write sit inside one OnUi callback, so the workbook object
        ' is never used outside it.
        OnUi(Sub()
                 Dim wb As Object = Nothing
                 ' wb starts as Nothing and is used right after, so the call must set it through
                 ' its argument. wb is typed Object, so the Worksheets and Range calls below are
                 ' late-bound.
                 XL.GetWorkbookObject(wb)
                 ' Step 2 walks the pairs: a(i) is the address and a(i + 1) its value.
                 For i = 0 To a.Length - 1 Step 2
                     wb.Worksheets(strSheet).Range(a(i)).Value = a(i + 1)
                 Next
             End Sub)
    End Sub

    ''' <summary>The saved cells of a sheet: address → {type, value, formats…}.</summary>
    Private Shared Function Book(Optional ByVal strSheet As String = "Sheet1") As Dictionary(Of String, String())
        ' cur holds the sheet named by the last "sheet" record, so each cell record belongs to the
        ' sheet record that comes before it.
        Dim d As New Dictionary(Of String, String()), cur = ""
        ' Splitting on vbCrLf as well as vbLf keeps a CR out of the last field with either line
        ' ending. Empty lines split into {""} and match neither record kind.
        For Each l In SavedBook().Split({vbCrLf, vbLf}, StringSplitOptions.None)
            Dim t = l.Split(ChrW(9))
            If t(0) = "sheet" Then cur = t(1)
            ' A record of cell, B1, n, 30 under Sheet1 gives d("B1") = {"n", "30"}: field 0 is the
            ' cell's type, field 1 its value, formats follow. A repeated address keeps the later
            ' record.
            If t(0) = "cell" AndAlso cur = strSheet Then d(t(1)) = t.Skip(2).ToArray()
        Next
        Return d
    End Function

    ''' <summary>The saved value (or formula) of a cell, Nothing when the cell is not saved or empty.</summary>
    Private Shared Function V(ByVal d As Dictionary(Of String, String()), ByVal strCell As String) As String
        ' Type "-" marks a saved but empty cell, so a cleared cell and a cell with no record both
        ' give Nothing. The delete and move assertions compare against Nothing on that basis.
        Return If(d.ContainsKey(strCell) AndAlso d(strCell)(0) <> "-", d(strCell)(1), Nothing)
    End Function

    ''' <summary>The saved formats of a cell ("key=value" joined by spaces).</summary>
    Private Shared Function F(ByVal d As Dictionary(Of String, String()), ByVal strCell As String) As String
        ' Returns "" for an absent cell, so DoesNotContain checks over several concatenated cells
        ' still pass when some were never saved.
        Return If(d.ContainsKey(strCell), String.Join(" ", d(strCell).Skip(2)), "")
    End Function

    ''' <summary>
    ''' Joins the addresses in the order the call filled the array, so assertions such as
    ''' "$A$2,$A$1" fix that order. Anything that isn't an Object() throws in the cast.
    ''' </summary>
    Private Shared Function Arr(ByVal o As Object) As String
        Return String.Join(",", CType(o, Object()).Select(Function(x) CStr(x)))
    End Function

    <Fact>
    Public Sub FindInRangeHonoursCaseWholeAndNotFound()
        OpenBook()
        Put("Sheet1", "A1", "apple", "A2", "pear", "B3", "Apple pie", "D1", "apple")
        Dim s = ""
        ' The part match ignoring case reports B3 "Apple pie" although A1 also holds "apple". D1
        ' lies outside A1:B3 and is never reported.
        Assert.Equal(1S, OnUi(Function() XL.FindInRange("A1:B3", "apple", False, CD.xloValues, CP.xloPart, s)))
        Assert.Equal("$B$3", s)
        ' With match case on, "Apple pie" no longer matches, so the hit becomes A1.
        Assert.Equal(1S, OnUi(Function() XL.FindInRange("A1:B3", "apple", True, CD.xloValues, CP.xloPart, s)))
        Assert.Equal("$A$1", s)
        ' This is a whole-cell match ignoring case: "APPLE" equals all of A1 "apple" but only part
        ' of "Apple pie".
        Assert.Equal(1S, OnUi(Function() XL.FindInRange("A1:B3", "APPLE", False, CD.xloValues, Whole, s)))
        Assert.Equal("$A$1", s)
        ' s is preset so the next assertion can show that a miss returns -3 and leaves the output
        ' address untouched.
        s = "x"
        Assert.Equal(-3S, OnUi(Function() XL.FindInRange("A1:B3", "kiwi", False, CD.xloValues, CP.xloPart, s)))
        Assert.Equal("x", s)
    End Sub

    <Fact>
    Public Sub FindInWorksheetAndWorkbookGiveFirstAddress()
        OpenBook()
        Put("Sheet1", "A1", "x", "C5", "Lennon")
        Put("Sheet2", "B2", "John Lennon")
        Dim s = ""
        ' The worksheet form reports Sheet1's C5 with no sheet prefix, although Sheet2's "John
        ' Lennon" also contains the text.
        Assert.Equal(1S, OnUi(Function() XL.FindInWorksheet("LENNON", False, CD.xloValues, CP.xloPart, s)))
        Assert.Equal("$C$5", s)
        Assert.Equal(-3S, OnUi(Function() XL.FindInWorksheet("LENNON", True, CD.xloValues, CP.xloPart, s)))
        Assert.Equal(1S, OnUi(Function() XL.FindInWorkbook("john", False, CD.xloValues, CP.xloPart, s)))
        ' Workbook results carry the sheet name, e.g. "Sheet2!$B$2" for "john".
        Assert.Equal("Sheet2!$B$2", s)
        ' Ignoring case, both sheets contain "lennon", and the Sheet1 hit is the one reported.
        Assert.Equal(1S, OnUi(Function() XL.FindInWorkbook("lennon", False, CD.xloValues, CP.xloPart, s)))
        Assert.Equal("Sheet1!$C$5", s)
        ' As a whole-cell match, "Lenn" matches neither "Lennon" nor "John Lennon", so -3.
        Assert.Equal(-3S, OnUi(Function() XL.FindInWorkbook("Lenn", False, CD.xloValues, Whole, s)))
    End Sub

    <Fact>
    Public Sub FindAndHighlightShadesEveryMatch()
        OpenBook()
        Put("Sheet1", "A1", "ab", "A2", "xaby", "B1", "cd", "C3", "AB")
        Put("Sheet2", "B2", "cab")
        Dim a As Object = New Object() {}
        ' The part match ignoring case hits A1 "ab" and A2 "xaby" but not B1 "cd", and C3 is
        ' outside A1:B2. The count 2 is returned and a gets the addresses, A2 first.
        Assert.Equal(2, OnUi(Function() XL.FindInRangeAndHighlight("A1:B2", "ab", a, False, PT.xlPatternGray16)))
        Assert.Equal("$A$2,$A$1", Arr(a))
        Dim d = Book()
        ' An explicit xlPatternGray16 is saved as pattern=17 on each shaded cell. B1 (unmatched)
        ' and C3 (outside the range) carry no pattern.
        Assert.Contains("pattern=17", F(d, "A1"))
        Assert.Contains("pattern=17", F(d, "A2"))
        Assert.DoesNotContain("pattern", F(d, "B1") & F(d, "C3"))
        ' A range search with no match returns -4, while the workbook form below returns -3 for
        ' the same case.
        Assert.Equal(-4, OnUi(Function() XL.FindInRangeAndHighlight("A1:B2", "zz", a)))
        a = New Object() {}
        ' With defaults, the worksheet search adds C3 "AB" to A1 and A2, giving three hits listed
        ' A2, C3, A1.
        Assert.Equal(3, OnUi(Function() XL.FindInWorksheetAndHighlight("ab", a)))
        Assert.Equal("$A$2,$C$3,$A$1", Arr(a))
        a = New Object() {}
        ' Whole-cell matching drops A2 "xaby", leaving C3 and A1.
        Assert.Equal(2, OnUi(Function() XL.FindInWorksheetAndHighlight("ab", a, False, PT.xlPatternGray16, CD.xloValues, Whole)))
        Assert.Equal("$C$3,$A$1", Arr(a))
        Assert.Equal(-4, OnUi(Function() XL.FindInWorksheetAndHighlight("zz", a)))
        a = New Object() {}
        ' Adding match case also drops C3 "AB", so only A1 remains.
        Assert.Equal(1, OnUi(Function() XL.FindInWorksheetAndHighlight("ab", a, True, PT.xlPatternGray16, CD.xloValues, Whole)))
        Assert.Equal("$A$1", Arr(a))
        a = New Object() {}
        ' The three Sheet1 hits and Sheet2's "cab" are returned, each prefixed with its sheet
        ' name.
        Assert.Equal(4, OnUi(Function() XL.FindInWorkbookAndHighlight("AB", a)))
        Assert.Equal("Sheet1!$A$2,Sheet1!$C$3,Sheet1!$A$1,Sheet2!$B$2", Arr(a))
        ' With no pattern argument, the saved pattern is -4125 rather than the 17 written for
        ' xlPatternGray16.
        Assert.Contains("pattern=-4125", F(Book("Sheet2"), "B2"))
        Assert.Equal(-3, OnUi(Function() XL.FindInWorkbookAndHighlight("zz", a)))
        ' A string in place of the output array also yields -3.
        Assert.Equal(-3, OnUi(Function() XL.FindInWorkbookAndHighlight("zz", "notarray")))
    End Sub

    <Fact>
    Public Sub FindInRangeAndReplaceChangesMatchedCells()
        OpenBook()
        Put("Sheet1", "A1", "ab AB", "A2", "Ab", "B1", "cd", "C1", "ab")
        Dim a As Object = New Object() {}
        ' Every occurrence in a cell is replaced ignoring case, so "ab AB" becomes "abab abab",
        ' and the inserted text is not searched again. C1 lies outside A1:B2 and keeps "ab".
        Assert.Equal(2, OnUi(Function() XL.FindInRangeAndReplace("A1:B2", "ab", "abab", a)))
        Assert.Equal("$A$2,$A$1", Arr(a))
        Dim d = Book()
        Assert.Equal({"abab abab", "abab", "cd", "ab"}, {V(d, "A1"), V(d, "A2"), V(d, "B1"), V(d, "C1")})
        OpenBook()
        Put("Sheet1", "A1", "ab AB", "A2", "Ab", "B1", "xab")
        a = New Object() {}
        ' Matching case, only lower-case "ab" is replaced: A1 becomes "z AB" and B1 "xab" becomes
        ' "xz", while A2 "Ab" stays. Two cells change, so 2.
        Assert.Equal(2, OnUi(Function() XL.FindInRangeAndReplace("A1:B2", "ab", "z", a, True)))
        d = Book()
        Assert.Equal({"z AB", "Ab", "xz"}, {V(d, "A1"), V(d, "A2"), V(d, "B1")})
        ' Whole-cell match ignoring case: A2 "Ab" becomes "new", but A1 "z AB" only contains it,
        ' so one cell counts.
        Assert.Equal(1, OnUi(Function() XL.FindInRangeAndReplace("A1:B2", "Ab", "new", a, False, CD.xloValues, Whole, True)))
        Assert.Equal("new", V(Book(), "A2"))
        ' A miss returns 0 here, where the worksheet and workbook replace forms return -3.
        Assert.Equal(0, OnUi(Function() XL.FindInRangeAndReplace("A1:B2", "qq", "z", a)))
        Assert.Equal(-3, OnUi(Function() XL.FindInRangeAndReplace("A1:B2", "ab", "z", "notarray")))
    End Sub

    <Fact>
    Public Sub ReplaceInCommentsRewritesCommentText()
        ' The search runs over comments already stored in sample2.xls, so the expected texts come
        ' from that file.
        OpenBook("sample2.xls")
        Dim a As Object = New Object() {}
        ' With CD.xloComments, search and replace act on comment text, and E1's comment becomes
        ' "note".
        Assert.Equal(1, OnUi(Function() XL.FindInWorksheetAndReplace("comment", "note", a, False, CD.xloComments, CP.xloPart, True)))
        Dim d = Book()
        Assert.Contains("comment=note", F(d, "E1"))
        ' In the saved text, a comment's line break appears as the two characters \n, because VB
        ' literals don't escape. B12's comment has no "comment" in it and is unchanged.
        Assert.Contains("comment=Alex Sample:\nMovie titles.", F(d, "B12"))
        a = New Object() {}
        ' The call returns 2 for the two cells of B12:C12, and B12's comment then starts with the
        ' replacement text.
        Assert.Equal(2, OnUi(Function() XL.FindInRangeAndReplace("B12:C12", "Alex", "Ann", a, False, CD.xloComments)))
        Assert.Contains("comment=Ann Sample:\nMovie titles.", F(Book(), "B12"))
        a = New Object() {}
        ' The workbook form returns the sheet-qualified address of the one cell whose comment
        ' contains "Movie".
        Assert.Equal(1, OnUi(Function() XL.FindInWorkbookAndReplace("Movie", "Film", a, False, CD.xloComments)))
        Assert.Equal("Sheet1!$B$12", Arr(a))
        Assert.Contains("comment=Ann Sample:\nFilm titles.", F(Book(), "B12"))
        a = New Object() {}
        ' The call shape matches the first one, but the last flag is False; one cell matches and
        ' its address comes back without a sheet prefix.
        Assert.Equal(1, OnUi(Function() XL.FindInWorksheetAndReplace("Film", "Movie", a, False, CD.xloComments, CP.xloPart, False)))
        Assert.Equal("$B$12", Arr(a))
    End Sub

    <Fact>
    Public Sub FindInWorksheetAndWorkbookReplaceEndAndCount()
        OpenBook()
        Put("Sheet1", "A1", "ab AB", "B2", "Ab", "C3", "cd")
        Put("Sheet2", "A1", "cab")
        Dim a As Object = New Object() {}
        ' Replaced cells are listed B2 then A1. Because a pattern was passed, A1 is also saved
        ' with pattern=17.
        Assert.Equal(2, OnUi(Function() XL.FindInWorksheetAndReplace("ab", "abab", a, False, CD.xloValues, CP.xloPart, False, PT.xlPatternGray16)))
        Assert.Equal("$B$2,$A$1", Arr(a))
        Dim d = Book()
        Assert.Equal({"abab abab", "abab", "cd"}, {V(d, "A1"), V(d, "B2"), V(d, "C3")})
        Assert.Contains("pattern=17", F(d, "A1"))
        ' A worksheet search with no match returns -3.
        Assert.Equal(-3, OnUi(Function() XL.FindInWorksheetAndReplace("qq", "z", a)))
        ' Matching case, "CD" misses C3 "cd", so -3 comes back and C3 keeps its text.
        Assert.Equal(-3, OnUi(Function() XL.FindInWorksheetAndReplace("CD", "x", a, True, CD.xloValues, CP.xloPart, True)))
        Assert.Equal("cd", V(Book(), "C3"))
        OpenBook()
        Put("Sheet1", "A1", "ab AB", "B2", "x")
        ' Matching case turns "ab AB" into "z AB" and leaves the upper-case part alone.
        Assert.Equal(1, OnUi(Function() XL.FindInWorksheetAndReplace("ab", "z", a, True)))
        Assert.Equal("z AB", V(Book(), "A1"))
        Put("Sheet2", "A1", "cab", "A2", "AB ab")
        a = New Object() {}
        ' Matching case, "AB" turns Sheet1 A1 into "z Q" and Sheet2 A2 into "Q ab". "cab" has no
        ' upper-case "AB", so two cells change.
        Assert.Equal(2, OnUi(Function() XL.FindInWorkbookAndReplace("AB", "Q", a, True)))
        Assert.Equal("z Q", V(Book(), "A1"))
        d = Book("Sheet2")
        Assert.Equal({"cab", "Q ab"}, {V(d, "A1"), V(d, "A2")})
        Assert.Equal(-3, OnUi(Function() XL.FindInWorkbookAndReplace("qq", "z", a)))
    End Sub

    <Fact>
    Public Sub ReplaceTwoFormsReplaceInTheirScope()
        OpenBook()
        Put("Sheet1", "A1", "ab AB", "B2", "ab", "C3", "cab")
        Put("Sheet2", "A1", "ab")
        ' This form returns 1 rather than a count. Part match with case turns A1 into "x AB" and
        ' B2 into "x", and C3 lies outside A1:B2.
        Assert.Equal(1S, OnUi(Function() XL.FindInRangeAndReplace2("A1:B2", "ab", "x", CP.xloPart, True)))
        Dim d = Book()
        Assert.Equal({"x AB", "x", "cab"}, {V(d, "A1"), V(d, "B2"), V(d, "C3")})
        ' Whole-cell ignoring case, only C3 "cab" equals "CAB". Sheet2's "ab" is left untouched.
        Assert.Equal(1S, OnUi(Function() XL.FindInWorksheetAndReplace2("CAB", "y", Whole)))
        Assert.Equal({"y", "ab"}, {V(Book(), "C3"), V(Book("Sheet2"), "A1")})
        ' Across the workbook, "x" becomes "w" in A1 and B2, and Sheet2 A1 has no "x".
        Assert.Equal(1S, OnUi(Function() XL.FindInWorkbookAndReplace2("x", "w")))
        Assert.Equal({"w AB", "w", "ab"}, {V(Book(), "A1"), V(Book(), "B2"), V(Book("Sheet2"), "A1")})
    End Sub

    <Fact>
    Public Sub FindAndDeleteClearsMatchedCells()
        OpenBook()
        Put("Sheet1", "A1", "red", "A2", "Red wine", "B1", "blue", "C3", "red")
        Put("Sheet2", "A1", "red")
        ' The part match ignoring case clears A1 "red" and A2 "Red wine". B1 doesn't match, and C3
        ' is outside the range.
        Assert.Equal(2, OnUi(Function() XL.FindInRangeAndDelete("A1:B2", "red")))
        Dim d = Book()
        Assert.Equal({Nothing, Nothing, "blue", "red"}, {V(d, "A1"), V(d, "A2"), V(d, "B1"), V(d, "C3")})
        ' With nothing left to match in the range, the call returns -3.
        Assert.Equal(-3, OnUi(Function() XL.FindInRangeAndDelete("A1:B2", "red")))
        ' Matching case, "RED" finds no cell on the sheet.
        Assert.Equal(-3, OnUi(Function() XL.FindInWorksheetAndDelete("RED", True)))
        Put("Sheet1", "A1", "red", "A2", "Red wine")
        ' Whole-cell matching clears A1 and C3 but keeps A2 "Red wine".
        Assert.Equal(2, OnUi(Function() XL.FindInWorksheetAndDelete("red", False, CD.xloValues, Whole)))
        Assert.Equal({Nothing, "Red wine", Nothing}, {V(Book(), "A1"), V(Book(), "A2"), V(Book(), "C3")})
        Put("Sheet1", "A1", "red")
        ' With the extra flags set, the call reports 2 and A2 still reads "Red wine" afterwards;
        ' the test fixes that outcome.
        Assert.Equal(2, OnUi(Function() XL.FindInWorksheetAndDelete("red", False, CD.xloValues, CP.xloPart, False, True, True, True)))
        Assert.Equal("Red wine", V(Book(), "A2"))
        ' The workbook form counts 3 deletions across both sheets, Sheet2's A1 among them. A
        ' second run finds nothing and returns -3.
        Assert.Equal(3, OnUi(Function() XL.FindInWorkbookAndDelete("red")))
        Assert.Equal(Nothing, V(Book("Sheet2"), "A1"))
        Assert.Equal(-3, OnUi(Function() XL.FindInWorkbookAndDelete("red")))
    End Sub
    ''' <summary>
    ''' Turns a 1-based column number into ColType: the tests use C(2) for column B and C(8) for
    ''' column H.
    ''' </summary>
    Private Shared Function C(ByVal n As Integer) As Excel.ColType
        Return CType(n, Excel.ColType)
    End Function

    <Fact>
    Public Sub CopyMoveSwapShiftFormulasAndClearSources()
        OpenBook()
        Put("Sheet1", "A1", 1, "B1", "=A1*2", "A2", "x", "B2", 2, "C2", "y")
        ' The copy keeps the source and shifts relative references, so B1's =A1*2 arrives in E1 as
        ' =D1*2.
        Assert.Equal(1S, OnUi(Function() XL.CopyRange("A1:B2", "D1")))
        Dim d = Book()
        Assert.Equal({"1", "=D1*2", "x", "=A1*2"}, {V(d, "D1"), V(d, "E1"), V(d, "D2"), V(d, "B1")})
        ' With these options, the row A2:C2 arrives as the column A5:A7 on Sheet2.
        Assert.Equal(1S, OnUi(Function() XL.CopyRange("A2:C2", "A5", , , False, True, "Sheet2")))
        d = Book("Sheet2")
        Assert.Equal({"x", "2", "y"}, {V(d, "A5"), V(d, "A6"), V(d, "A7")})
        ' A move empties the source: A2 and C2 read Nothing and the values sit in D5:F5.
        Assert.Equal(1S, OnUi(Function() XL.MoveRange("A2:C2", "D5")))
        d = Book()
        Assert.Equal({Nothing, Nothing, "x", "2", "y"}, {V(d, "A2"), V(d, "C2"), V(d, "D5"), V(d, "E5"), V(d, "F5")})
        Put("Sheet1", "H1", 1, "H2", 2, "H3", 3)
        ' Source H1:H3 and target H2:H4 overlap, yet all three values land one row lower and H1 is
        ' emptied.
        Assert.Equal(1S, OnUi(Function() XL.MoveRange("H1:H3", "H2")))
        d = Book()
        Assert.Equal({Nothing, "1", "2", "3"}, {V(d, "H1"), V(d, "H2"), V(d, "H3"), V(d, "H4")})
        ' An unparseable target gives -3 for both move and copy. Both calls share one OnUi
        ' callback that returns an array.
        Assert.Equal({-3S, -3S}, OnUi(Function() {XL.MoveRange("H2:H4", "no range"), XL.CopyRange("H2:H4", "no range")}))
        ' The two 1×2 ranges trade contents: D1:E1 get "x" and 2, D5 gets 1, and E5 now holds a
        ' formula.
        Assert.Equal(1S, OnUi(Function() XL.SwapRanges("D1:E1", "D5:E5")))
        d = Book()
        Assert.Equal({"x", "2", "1"}, {V(d, "D1"), V(d, "E1"), V(d, "D5")})
        Assert.StartsWith("=", V(d, "E5"))
        ' No sheet named _TMP_SHT remains in the saved workbook after the swap.
        Assert.DoesNotContain("_TMP_SHT", SavedBook())
        ' Ranges of different size (2 cells and 1 cell) return -4.
        Assert.Equal(-4S, OnUi(Function() XL.SwapRanges("D1:E1", "D5:D5")))
        ' Ranges that share E1 overlap and return -5.
        Assert.Equal(-5S, OnUi(Function() XL.SwapRanges("D1:E1", "E1:F1")))
        ' Deleting D1:D5 shifts cells left: E1's 2 moves to D1, E5's formula to D5 and F5's "y" to
        ' E5.
        Assert.Equal(1S, OnUi(Function() XL.DeleteRange("D1:D5")))
        d = Book()
        Assert.Equal({"2", "y"}, {V(d, "D1"), V(d, "E5")})
        Assert.StartsWith("=", V(d, "D5"))
    End Sub

    <Fact>
    Public Sub ForceValuesSortAndSplitCells()
        OpenBook()
        Put("Sheet1", "A1", 3, "A2", 1, "A3", 2, "B1", "=A1*10", "B2", "c", "B3", "a", "C1", "x,y", "C2", "p,q", "D1", "1;2;3")
        ' The formula =A1*10 is replaced by its value, which is saved as type n with value 30.
        Assert.Equal(1S, OnUi(Function() XL.ForceValues("B1")))
        Assert.Equal({"n", "30"}, Book()("B1").Take(2).ToArray())
        ' Rows are ordered by column A ascending: (3,30),(1,c),(2,a) become (1,c),(2,a),(3,30).
        Assert.Equal(1S, OnUi(Function() XL.SortRange("A1:B3", "A1")))
        Dim d = Book()
        Assert.Equal({"1", "2", "3", "c", "a", "30"}, {V(d, "A1"), V(d, "A2"), V(d, "A3"), V(d, "B1"), V(d, "B2"), V(d, "B3")})
        ' Descending on column B gives c, a, 30, with the text sorting above the number.
        Assert.Equal(1S, OnUi(Function() XL.SortRange("A1:B3", "B1", Excel.SortOrderType.DESCENDING)))
        Assert.Equal({"c", "a", "30"}, {V(Book(), "B1"), V(Book(), "B2"), V(Book(), "B3")})
        Put("Sheet1", "A4", 1, "B4", "b")
        ' The two keys are A ascending, then B descending among ties. The rows with A = 1 hold c
        ' and b, so c comes first, then (2,a) and (3,30).
        Assert.Equal(1S, OnUi(Function() XL.SortRange("A1:B4", "A1", Excel.SortOrderType.ASCENDING, "B1", Excel.SortOrderType.DESCENDING)))
        d = Book()
        Assert.Equal({"c", "b", "a", "30"}, {V(d, "B1"), V(d, "B2"), V(d, "B3"), V(d, "B4")})
        ' A key cell outside the sorted range returns -3.
        Assert.Equal(-3S, OnUi(Function() XL.SortRange("A1:B4", "Z1")))
        ' With no delimiter given, commas split C1:C2 into E1:F2.
        Assert.Equal(1S, OnUi(Function() XL.TextToColumns("C1:C2", "E1")))
        d = Book()
        Assert.Equal({"x", "y", "p", "q"}, {V(d, "E1"), V(d, "F1"), V(d, "E2"), V(d, "F2")})
        ' An explicit ";" splits D1 into D3, E3 and F3.
        Assert.Equal(1S, OnUi(Function() XL.TextToColumns("D1", "D3", ";")))
        Assert.Equal({"1", "2", "3"}, {V(Book(), "D3"), V(Book(), "E3"), V(Book(), "F3")})
        Put("Sheet1", "H1", "a-b", "H2", "c-d", "H3", Nothing, "H4", "e-f")
        ' H1 and H2 are split across H:I, but H4 keeps "e-f" after the blank H3, though the last
        ' row passed is 10.
        Assert.Equal(1S, OnUi(Function() XL.ExpandCellData(1, C(8), 10, "-", True)))
        d = Book()
        Assert.Equal({"a", "b", "c", "d", "e-f"}, {V(d, "H1"), V(d, "I1"), V(d, "H2"), V(d, "I2"), V(d, "H4")})
    End Sub

    <Fact>
    Public Sub TextEditsChangeOnlyTheRange()
        OpenBook()
        Put("Sheet1", "A1", "the BEATLES", "A2", "pink floyd. the end", "A3", 12, "B1", "keep")
        ' Only A1:A2 change, and B1 "keep" is left alone.
        Assert.Equal(1S, OnUi(Function() XL.ChangeTextCase("A1:A2", Excel.TextCaseType.xloUpper)))
        Assert.Equal({"THE BEATLES", "PINK FLOYD. THE END", "keep"}, {V(Book(), "A1"), V(Book(), "A2"), V(Book(), "B1")})
        Assert.Equal(1S, OnUi(Function() XL.ChangeTextCase("A1:A2", Excel.TextCaseType.xloProper)))
        Assert.Equal({"The Beatles", "Pink Floyd. The End"}, {V(Book(), "A1"), V(Book(), "A2")})
        ' Sentence case capitalises the first letter and the one after ". " and lowers the rest.
        Assert.Equal(1S, OnUi(Function() XL.ChangeTextCase("A1:A2", Excel.TextCaseType.xloSentence)))
        Assert.Equal({"The beatles", "Pink floyd. The end"}, {V(Book(), "A1"), V(Book(), "A2")})
        Assert.Equal(1S, OnUi(Function() XL.ChangeTextCase("A1", Excel.TextCaseType.xloToggle)))
        Assert.Equal("tHE BEATLES", V(Book(), "A1"))
        ' The prefix is added to A1's text, while A3's number 12 is saved unchanged.
        Assert.Equal(1S, OnUi(Function() XL.AddText("A1:A3", "<", Excel.AddTextType.xloBeforeFirstCharacter, 1, True)))
        Assert.Equal({"<tHE BEATLES", "12"}, {V(Book(), "A1"), V(Book(), "A3")})
        Assert.Equal(1S, OnUi(Function() XL.AddText("A1", ">", Excel.AddTextType.xloAfterLastCharacter)))
        ' On "<tHE BEATLES>", 4 puts the underscore before the fourth character, giving "<tH_E
        ' BEATLES>".
        Assert.Equal(1S, OnUi(Function() XL.AddText("A1", "_", Excel.AddTextType.xloAfterNthCharacter, 4)))
        Assert.Equal("<tH_E BEATLES>", V(Book(), "A1"))
        ' The doubled quotes in the literal append a space and the word live in real quote marks.
        Assert.Equal(1S, OnUi(Function() XL.AddText("A2", " ""live""", Excel.AddTextType.xloAfterLastCharacter)))
        Assert.Equal("<Pink floyd. The end ""live""", V(Book(), "A2"))
        Put("Sheet1", "F1", "x", "F2", "=1+1")
        ' With the flag set, the formula in F2 keeps =1+1 while the text in F1 gets the suffix.
        Assert.Equal(1S, OnUi(Function() XL.AddText("F1:F2", "!", Excel.AddTextType.xloAfterLastCharacter, 1, True)))
        Assert.Equal({"x!", "=1+1"}, {V(Book(), "F1"), V(Book(), "F2")})
        ' Removing one character from each end strips the "<" and ">" added above.
        Assert.Equal(1S, OnUi(Function() XL.RemoveText("A1", 1, Excel.RemoveTextType.xloRemoveFromLeft)))
        Assert.Equal(1S, OnUi(Function() XL.RemoveText("A1", 1, Excel.RemoveTextType.xloRemoveFromRight)))
        Assert.Equal("tH_E BEATLES", V(Book(), "A1"))
        ' Type 2 with count 2 and position 4 removes two characters starting at the fourth, so
        ' "tH_E BEATLES" loses "E " and becomes "tH_BEATLES".
        Assert.Equal(1S, OnUi(Function() XL.RemoveText("A1", 2, CType(2, Excel.RemoveTextType), 4)))
        Assert.Equal("tH_BEATLES", V(Book(), "A1"))
        ' C3 ends in the control character ChrW(7), which the non-printing removal below strips.
        Put("Sheet1", "C1", "  a   b  ", "C2", " x ", "C3", "Abc-123 xyz!45" & ChrW(7))
        ' Excess removal trims both ends and collapses inner runs to one space: "  a   b  "
        ' becomes "a b".
        Assert.Equal(1S, OnUi(Function() XL.RemoveTextSpaces("C1:C2", Excel.SpaceType.xloExcess)))
        Assert.Equal({"a b", "x"}, {V(Book(), "C1"), V(Book(), "C2")})
        Put("Sheet1", "C1", "  a   b  ")
        Assert.Equal(1S, OnUi(Function() XL.RemoveTextSpaces("C1", Excel.SpaceType.xloLeading)))
        Assert.Equal("a   b  ", V(Book(), "C1"))
        Assert.Equal(1S, OnUi(Function() XL.RemoveTextSpaces("C1", Excel.SpaceType.xloTrailing)))
        Assert.Equal("a   b", V(Book(), "C1"))
        Assert.Equal(1S, OnUi(Function() XL.RemoveCharacters("C3", Excel.CharType.xloNonPrinting)))
        Assert.Equal("Abc-123 xyz!45", V(Book(), "C3"))
        ' Letters are removed; digits, spaces and punctuation stay, giving "-123 !45".
        Assert.Equal(1S, OnUi(Function() XL.RemoveCharacters("C3", Excel.CharType.xloAlpha)))
        Assert.Equal("-123 !45", V(Book(), "C3"))
        ' Everything but digits is removed, joining 123 and 45 into "12345".
        Assert.Equal(1S, OnUi(Function() XL.RemoveCharacters("C3", Excel.CharType.xloNonNumeric)))
        Assert.Equal("12345", V(Book(), "C3"))
        Put("Sheet1", "D1", "12-", "D2", -5, "D3", 7, "D4", "ab-")
        ' By default, a trailing minus turns "12-" into -12. The numbers -5 and 7 and the text
        ' "ab-" keep their values.
        Assert.Equal(1S, OnUi(Function() XL.ChangeValueSign("D1:D4")))
        Assert.Equal({"-12", "-5", "7", "ab-"}, {V(Book(), "D1"), V(Book(), "D2"), V(Book(), "D3"), V(Book(), "D4")})
        ' Only negatives flip, so -12 and -5 become 12 and 5.
        Assert.Equal(1S, OnUi(Function() XL.ChangeValueSign("D1:D3", Excel.ValueSignType.xloNegativeToPositive)))
        Assert.Equal({"12", "5", "7"}, {V(Book(), "D1"), V(Book(), "D2"), V(Book(), "D3")})
        ' Only positives inside D2:D3 flip, so D1 keeps 12.
        Assert.Equal(1S, OnUi(Function() XL.ChangeValueSign("D2:D3", Excel.ValueSignType.xloPositiveToNegative)))
        Assert.Equal({"12", "-5", "-7"}, {V(Book(), "D1"), V(Book(), "D2"), V(Book(), "D3")})
        Put("Sheet1", "D1", "Amount", "E1", 123456789, "E2", 5)
        ' Text in the range is skipped: "Amount" stays, while -5 and -7 turn positive.
        Assert.Equal(1S, OnUi(Function() XL.ChangeValueSign("D1:D3", Excel.ValueSignType.xloNegativeToPositive)))
        Assert.Equal({"Amount", "5", "7"}, {V(Book(), "D1"), V(Book(), "D2"), V(Book(), "D3")})
        ' Case changes on numeric cells leave their saved values as they were.
        Assert.Equal(1S, OnUi(Function() XL.ChangeTextCase("E1", Excel.TextCaseType.xloSentence)))
        Assert.Equal(1S, OnUi(Function() XL.ChangeTextCase("E2", Excel.TextCaseType.xloToggle)))
        Assert.Equal({"123456789", "5"}, {V(Book(), "E1"), V(Book(), "E2")})
    End Sub

    <Fact>
    Public Sub ComputeCellsAndArrays()
        OpenBook()
        Put("Sheet1", "A1", 2, "B1", 4, "A3", 1, "B3", 2.345, "A5", 9)
        ' Rows 1-5 of columns A-B are multiplied by 1.5, e.g. 2.345 × 1.5 = 3.5175. The empty A2
        ' stays empty.
        Assert.Equal(1S, OnUi(Function() XL.ComputeCells(1, C(1), 5, C(2), Excel.ComputeType.xloMultiply, 1.5, False, True)))
        Dim d = Book()
        Assert.Equal({"3", "6", "1.5", "3.5175", "13.5", Nothing}, {V(d, "A1"), V(d, "B1"), V(d, "A3"), V(d, "B3"), V(d, "A5"), V(d, "A2")})
        ' With this flag set, adding 1 changes only row 1 (3→4, 6→7); A3, below the blank row 2,
        ' keeps 1.5.
        Assert.Equal(1S, OnUi(Function() XL.ComputeCells(1, C(1), 5, C(2), Excel.ComputeType.xloAdd, 1, True)))
        d = Book()
        Assert.Equal({"4", "7", "1.5"}, {V(d, "A1"), V(d, "B1"), V(d, "A3")})
        ' Rounding to 2 places turns 3.5175 into 3.52.
        Assert.Equal(1S, OnUi(Function() XL.ComputeCells(3, C(2), 3, C(2), Excel.ComputeType.xloRound, 2)))
        Assert.Equal("3.52", V(Book(), "B3"))
        Assert.Equal(1S, OnUi(Function() XL.ComputeCells(1, C(1), 1, C(1), Excel.ComputeType.xloRunFunction, 0, False, False, Excel.FunctionType.xloSQRT)))
        Assert.Equal("2", V(Book(), "A1"))
        ' A compute type outside the known values returns -4, and row 0 below returns -3.
        Assert.Equal(-4S, OnUi(Function() XL.ComputeCells(1, C(1), 1, C(1), CType(9, Excel.ComputeType))))
        Assert.Equal(-3S, OnUi(Function() XL.ComputeCells(0, C(1), 1, C(1), Excel.ComputeType.xloAdd, 1)))
        Dim a1 As Object = New Object() {1.0, 2.0}
        ' The array is changed in place through the Object argument: {1, 2} × 1.5 gives {1.5, 3}.
        Assert.Equal(1S, OnUi(Function() XL.ComputeOneDArray(a1, Excel.ComputeType.xloMultiply, 1.5)))
        Assert.Equal({1.5, 3.0}, CType(a1, Object()).Select(Function(x) CDbl(x)).ToArray())
        Dim a2 As Object = New Object(,) {{1.0, 4.0}, {9.0, 16.0}}
        ' SQRT is applied to each element, so the (1,1) entry 16 becomes 4.
        Assert.Equal(1S, OnUi(Function() XL.ComputeTwoDArray(a2, Excel.ComputeType.xloRunFunction, 0, Excel.FunctionType.xloSQRT)))
        Assert.Equal(4.0, CDbl(a2(1, 1)))
        Dim a3 As Object = New Object(,,) {{{1.0, 2.0}}}
        Assert.Equal(1S, OnUi(Function() XL.ComputeThreeDArray(a3, Excel.ComputeType.xloSubtract, 1)))
        Assert.Equal(1.0, CDbl(a3(0, 0, 1)))
        ' xloCustom puts the value where "?" stands in the template.
        Put("Sheet1", "D1", 4)
        ' In a cell, the custom template is evaluated: 4*2+1 = 9.
        Assert.Equal(1S, OnUi(Function() XL.ComputeCells(1, C(4), 1, C(4), Excel.ComputeType.xloCustom, "?*2+1")))
        Assert.Equal("9", V(Book(), "D1"))
        Dim c1 As Object = New Object() {3.0}, c2 As Object = New Object(,) {{3.0}}, c3 As Object = New Object(,,) {{{3.0}}}
        ' In arrays, the custom template only substitutes the value, leaving the text "3+1",
        ' unlike the cell case above.
        Assert.Equal({1S, 1S, 1S}, OnUi(Function() {XL.ComputeOneDArray(c1, Excel.ComputeType.xloCustom, "?+1"), XL.ComputeTwoDArray(c2, Excel.ComputeType.xloCustom, "?+1"), XL.ComputeThreeDArray(c3, Excel.ComputeType.xloCustom, "?+1")}))
        Assert.Equal({"3+1", "3+1", "3+1"}, {CStr(c1(0)), CStr(c2(0, 0)), CStr(c3(0, 0, 0))})
        ' ASINH(5) is checked against ln(5 + √26) to 9 decimal places.
        Assert.Equal(Math.Log(5 + Math.Sqrt(26)), CDbl(OnUi(Function() XL.RunFunction(5, Excel.FunctionType.xloASINH))), 9)
        ' EVEN rounds 2.5 up to 4.
        Assert.Equal(4.0, CDbl(OnUi(Function() XL.RunFunction(2.5, Excel.FunctionType.xloEVEN))))
        Assert.Equal(24.0, CDbl(OnUi(Function() XL.RunFunction(4, Excel.FunctionType.xloFACT))))
        ' NORMSDIST(0) is 0.5, checked to 6 places.
        Assert.Equal(0.5, CDbl(OnUi(Function() XL.RunFunction(0, Excel.FunctionType.xloNORMSDIST))), 6)
    End Sub

    <Fact>
    Public Sub RandomNumbersAndCalculation()
        OpenBook()
        ' Ten rows by two columns from B3 fill B3:C12 with whole numbers from -5 to 5, and the
        ' query reads all 20 cells.
        Assert.Equal(1S, OnUi(Function() XL.RandomNumbers(10, 2, 3, C(2), -5, 5, True, True)))
        Dim d = Book()
        Dim vs = (From r In Enumerable.Range(3, 10) From c In {"B", "C"} Select CDbl(V(d, c & r))).ToList()
        Assert.Equal(20, vs.Count)
        Assert.All(vs, Sub(x) Assert.True(x >= -5 AndAlso x <= 5 AndAlso x = Math.Floor(x)))
        ' Nothing is written past the block: not B13 below it, D3 to its right or B2 above it.
        Assert.False(d.ContainsKey("B13") OrElse d.ContainsKey("D3") OrElse d.ContainsKey("B2"))
        ' This fills fifty rows of one column from E1 with the integer flag off; every value lies
        ' in [0, 1].
        Assert.Equal(1S, OnUi(Function() XL.RandomNumbers(50, 1, 1, C(5), 0, 1, False)))
        d = Book()
        Assert.All(Enumerable.Range(1, 50), Sub(r) Assert.InRange(CDbl(V(d, "E" & r)), 0.0, 1.0))
        Put("Sheet1", "G1", 2, "G2", "=G1*3")
        ' Each calculation call returns 1 under manual mode. Back in automatic mode, G2 reads 2 ×
        ' 3 = 6.
        Assert.Equal(1S, OnUi(Function() XL.SetCalculation(Excel.CalcType.xlCalculationManual)))
        Assert.Equal(1S, OnUi(Function() XL.CalculateRange("G2")))
        Assert.Equal(1S, OnUi(Function() XL.CalculateWorksheet()))
        Assert.Equal(1S, OnUi(Function() XL.CalculateWorkbook()))
        Assert.Equal(1S, OnUi(Function() XL.CalculateWorkbooks()))
        Assert.Equal(1S, OnUi(Function() XL.SetCalculation(Excel.CalcType.xlCalculationAutomatic)))
        Assert.Equal(6.0, CDbl(OnUi(Function() XL.GetCellValue("G2"))))
    End Sub

    <Fact>
    Public Sub HighlightMaxMinInColumnAndRow()
        OpenBook()
        Put("Sheet1", "B2", 5, "B3", 9, "B4", -1, "B5", 7, "C2", 3, "D2", 8)
        Dim s = ""
        ' In B2:B5 the maximum 9 is at B3. The address comes back without $ signs, unlike the find
        ' results.
        Assert.Equal(1S, OnUi(Function() XL.HighlightMaxInCol(2, 5, C(2), PT.xlPatternGray16, 255, 0, s)))
        Assert.Equal("B3", s)
        Assert.Contains("pattern=17", F(Book(), "B3"))
        Assert.DoesNotContain("pattern", F(Book(), "B2") & F(Book(), "B5"))
        ' The minimum -1 is at B4, and the 65280 passed here is saved as interior=65280.
        Assert.Equal(1S, OnUi(Function() XL.HighlightMinInCol(2, 5, C(2), PT.xlPatternGray16, 0, 65280, s)))
        Assert.Equal("B4", s)
        Assert.Contains("interior=65280", F(Book(), "B4"))
        ' Across row 2 from B to D, the maximum 8 is in D2; the minimum 3 in the next call is in
        ' C2.
        Assert.Equal(1S, OnUi(Function() XL.HighlightMaxInRow(2, C(2), C(4), PT.xlPatternGray16, 0, 0, s)))
        Assert.Equal("D2", s)
        Assert.Equal(1S, OnUi(Function() XL.HighlightMinInRow(2, C(2), C(4), PT.xlPatternGray16, 0, 0, s)))
        Assert.Equal("C2", s)
        Assert.Equal(-3S, OnUi(Function() XL.HighlightMaxInCol(0, 5, C(2))))
    End Sub

    <Fact>
    Public Sub HighlightGroupMaxsMinsAndDuplicates()
        OpenBook()
        Put("Sheet1", "A2", "x", "B2", 3, "A3", "x", "B3", 8, "A4", "y", "B4", 5, "A5", "y", "B5", 2, "A6", "y", "B6", 4)
        Dim a As Object = Nothing
        ' Groups follow the key in column A: x covers rows 2-3 (3, 8) and y rows 4-6 (5, 2, 4), so
        ' the maxima are B3 and B4 and a gets those addresses.
        Assert.Equal(1S, OnUi(Function() XL.HighlightMaxs(2, C(1), C(2), PT.xlPatternGray16, 0, 0, a)))
        Assert.Equal("B3,B4", Arr(a))
        Dim d = Book()
        Assert.Contains("pattern=17", F(d, "B3") & "|" & F(d, "B4"))
        Assert.DoesNotContain("pattern", F(d, "B2") & F(d, "B5") & F(d, "B6"))
        a = Nothing
        ' The group minima are 3 in B2 and 2 in B5.
        Assert.Equal(1S, OnUi(Function() XL.HighlightMins(2, C(1), C(2), PT.xlPatternGray16, 0, 0, a)))
        Assert.Equal("B2,B5", Arr(a))
        OpenBook()
        Put("Sheet1", "A1", "Apple", "B1", "pear", "A2", "apple", "B2", "kiwi", "A3", "lime", "B3", "Kiwi", "D1", "x", "D2", "x")
        a = Nothing
        ' Ignoring case, "Apple"/"apple" and "kiwi"/"Kiwi" repeat within A1:B3, while D1 and D2
        ' lie outside. The addresses are sorted so the assertion doesn't depend on their order.
        Assert.Equal(1S, OnUi(Function() XL.HighlightDuplicates(1, C(1), 3, C(2), False, PT.xlPatternGray16, 0, 0, a)))
        Assert.Equal("A1,A2,B2,B3", String.Join(",", CType(a, Object()).Select(Function(x) CStr(x)).OrderBy(Function(x) x)))
        Assert.DoesNotContain("pattern", F(Book(), "A3") & F(Book(), "B1") & F(Book(), "D1"))
        a = Nothing
        ' Matching case, no two cells in A1:B3 are equal, so a stays Nothing although the call
        ' returns 1.
        Assert.Equal(1S, OnUi(Function() XL.HighlightDuplicates(1, C(1), 3, C(2), True, PT.xlPatternGray16, 0, 0, a)))
        Assert.Null(a)
        OpenBook()
        Put("Sheet1", "A1", "Smith", "B1", "Boston", "A2", "Lee", "B2", "Miami", "A3", "smith", "B3", "Boston", "A5", "Lee", "B5", "Miami")
        a = Nothing
        ' Ignoring case, rows 1 and 3 differ only in case and rows 2 and 5 are identical. Each
        ' Contains accepts shading on either row of a pair.
        Assert.Equal(1S, OnUi(Function() XL.HighlightDuplicateRows(1, C(1), 5, C(2), False, PT.xlPatternGray16, 0, 0, a, False)))
        Assert.Contains("pattern=17", F(Book(), "A3") & F(Book(), "A1"))
        Assert.Contains("pattern=17", F(Book(), "B5") & F(Book(), "B2"))
        a = Nothing
        ' With both flags set, a stays Nothing even though rows 2 and 5 are identical.
        Assert.Equal(1S, OnUi(Function() XL.HighlightDuplicateRows(1, C(1), 5, C(2), True, PT.xlPatternGray16, 0, 0, a, True)))
        Assert.Null(a)
    End Sub

    <Fact>
    Public Sub DeleteDuplicatesClearsRepeats()
        OpenBook()
        Put("Sheet1", "A2", "x", "A3", "x", "A4", 5, "A5", 5, "A6", "z", "A8", "z", "C1", "a", "D1", "a", "E1", 3, "F1", 3, "G1", "b")
        ' In A2:A8 the repeats A3, A5 and A8 are cleared, the later z too despite the blank A7
        ' before it. The call returns 8.
        Assert.Equal(8, OnUi(Function() XL.DeleteColumnDuplicates(2, C(1), 8)))
        Dim d = Book()
        Assert.Equal({"x", Nothing, "5", Nothing, "z", Nothing}, {V(d, "A2"), V(d, "A3"), V(d, "A4"), V(d, "A5"), V(d, "A6"), V(d, "A8")})
        Put("Sheet1", "B2", "q", "B3", "Q", "B5", "q")
        ' With this flag, B3 "Q" is cleared as a repeat of B2 "q", so case is ignored, while B5
        ' "q" after the blank B4 is kept.
        Assert.Equal(3, OnUi(Function() XL.DeleteColumnDuplicates(2, C(2), 9, True)))
        Assert.Equal({"q", Nothing, "q"}, {V(Book(), "B2"), V(Book(), "B3"), V(Book(), "B5")})
        ' Along row 1 from C to G, D1 and F1 repeat their left neighbours and are cleared. The
        ' count 2 comes back as a Short.
        Assert.Equal(2S, OnUi(Function() XL.DeleteRowDuplicates(C(3), 1, C(7))))
        d = Book()
        Assert.Equal({"a", Nothing, "3", Nothing, "b"}, {V(d, "C1"), V(d, "D1"), V(d, "E1"), V(d, "F1"), V(d, "G1")})
        Assert.Equal(-3, OnUi(Function() XL.DeleteColumnDuplicates(0, C(1), 9)))
        Put("Sheet1", "H2", "p", "H3", "p", "H4", "r")
        ' The return value isn't checked; the saved book gains a page-break entry on row 4, where
        ' "r" follows the repeated "p".
        OnUi(Function() XL.DeleteColumnDuplicates(2, C(8), 4, False, False, True))
        Assert.Contains("row" & vbTab & "4" & vbTab & "pagebreak=-4135", SavedBook())
    End Sub

    ''' <summary>Blocks of figures in B (labels in A) split by blank rows, rows 2-3 / 5-7.</summary>
    Private Shared Sub Blocks()
        OpenBook()
        ' Row 4 separates the two groups, and row 8 is the first free row after the last one.
        Put("Sheet1", "A2", "x", "B2", 1, "A3", "x", "B3", 2, "A5", "y", "B5", 10, "A6", "y", "B6", 20, "A7", "y", "B7", 30)
    End Sub

    <Fact>
    Public Sub InsertSumsWritesGroupSumsInBlankRows()
        Blocks()
        Dim a As Object = Nothing
        ' Group sums go into the blank row after each block (3 in B4, 60 in B8) with "Sum" in A,
        ' and the total 63 with "Total" goes in row 9. The three written cells come back in a.
        Assert.Equal(1S, OnUi(Function() XL.InsertSums(2, C(2), 8, False, False, True, "Sum", "Total", 0, False, a)))
        Dim d = Book()
        Assert.Equal({"3", "Sum", "60", "Sum", "63", "Total"}, {V(d, "B4"), V(d, "A4"), V(d, "B8"), V(d, "A8"), V(d, "B9"), V(d, "A9")})
        Assert.Equal("B4,B8,B9", Arr(a))
        Blocks()
        ' Offset 1 puts the sums one column right as formulas, e.g. =SUM(B2:B3) in C4. With empty
        ' label text, column B gets the group's key from A, and no total is written, so C9 is
        ' empty.
        Assert.Equal(1S, OnUi(Function() XL.InsertSums(2, C(2), 9, False, False, False, "", "", 1, True, Nothing, True)))
        d = Book()
        Assert.Equal({"=SUM(B2:B3)", "x", "=SUM(B5:B7)", "y", Nothing}, {V(d, "C4"), V(d, "B4"), V(d, "C8"), V(d, "B8"), V(d, "C9")})
        Blocks()
        Put("Sheet1", "B10", 99)
        ' B10's 99 lies within the rows scanned up to 12 yet keeps its value, and the sums and
        ' total are as before.
        Assert.Equal(1S, OnUi(Function() XL.InsertSums(2, C(2), 12, False, True, True)))
        d = Book()
        Assert.Equal({"3", "60", "63", "99"}, {V(d, "B4"), V(d, "B8"), V(d, "B9"), V(d, "B10")})
        OpenBook()
        Put("Sheet1", "B2", 1, "B3", 2, "B7", 10, "B8", 20, "B9", 30, "B14", 5)
        ' Blocks here are separated by several blank rows. The sums land two rows below each block
        ' (B5, B11), the total goes in B12, and B14's lone 5 is left alone.
        Assert.Equal(1S, OnUi(Function() XL.InsertSums(2, C(2), 14, True, True, True)))
        d = Book()
        Assert.Equal({"3", "60", "63", "5"}, {V(d, "B5"), V(d, "B11"), V(d, "B12"), V(d, "B14")})
        Assert.Equal(-3S, OnUi(Function() XL.InsertSums(0, C(2), 7)))
    End Sub

    <Fact>
    Public Sub SubtotalFamilyComputesItsStatistic()
        Blocks()
        ' The offset places each statistic in its own column: 1 → C, 2 → D, 3 → E, 4 → F.
        OnUi(Function() XL.InsertAverages(2, C(2), 8, False, False, True, "", "", 1))
        OnUi(Function() XL.InsertCounts(2, C(2), 8, False, False, True, "", "", 2))
        OnUi(Function() XL.InsertMaxs(2, C(2), 8, False, False, True, "", "", 3))
        OnUi(Function() XL.InsertMins(2, C(2), 8, False, False, True, "", "", 4))
        Dim d = Book()
        ' The row-9 figures cover all five values, not the two group results: average 63/5 = 12.6,
        ' count 5, max 30 and min 1.
        Assert.Equal({"1.5", "20", "12.6"}, {V(d, "C4"), V(d, "C8"), V(d, "C9")})
        Assert.Equal({"2", "3", "5"}, {V(d, "D4"), V(d, "D8"), V(d, "D9")})
        Assert.Equal({"2", "30", "30"}, {V(d, "E4"), V(d, "E8"), V(d, "E9")})
        Assert.Equal({"1", "10", "1"}, {V(d, "F4"), V(d, "F8"), V(d, "F9")})
    End Sub

    <Fact>
    Public Sub InsertSums2AndGroupsByGroupColumn()
        OpenBook()
        Put("Sheet1", "A1", "Key", "B1", "Amount", "A2", "x", "B2", 1, "A3", "x", "B3", 2, "A4", "y", "B4", 10, "A5", "y", "B5", 20)
        Dim a As Object = Nothing
        ' Groups follow the key in column A. Offset 1 writes each sum into column C on the group's
        ' last row: 1+2 = 3 in C3 and 10+20 = 30 in C5.
        Assert.Equal(1S, OnUi(Function() XL.InsertSums2(2, C(1), C(2), 1, True, False, a)))
        Dim d = Book()
        Assert.Equal({"3", "30"}, {V(d, "C3"), V(d, "C5")})
        ' With offset 0, the maxima 2 and 20 go into column B itself, where they equal each
        ' group's last value.
        Assert.Equal(1S, OnUi(Function() XL.InsertMaxs2(2, C(1), C(2), 0, False, True)))
        Assert.Equal({"2", "20"}, {V(Book(), "B3"), V(Book(), "B5")})
        ' Only the return code 1 is checked for rows 2-5 across A-B.
        Assert.Equal(1S, OnUi(Function() XL.CreateGroups(2, 5, C(1), C(2))))
    End Sub
End Class
