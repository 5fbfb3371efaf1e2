Imports GardeVel.Excel

''' <summary>The Excel session, workbooks, worksheets, protection and cells through the library.</summary>
Public Class CoreTests

    ''' <summary>
    ''' Reads the text form of the saved active workbook and keeps each line starting with "sheet"
    ''' and a tab, in file order. It drops that six-character prefix and turns a tab plus "visible="
    ''' into "/", so "sheet\tSheet3\tvisible=2" becomes "Sheet3/2" and a visible sheet shows as its
    ''' bare name. The names are joined with commas.
    ''' </summary>
    Private Shared Function SheetList() As String
        Return String.Join(",", SavedBook().Split(ChrW(10)).Where(Function(l) l.StartsWith("sheet" & vbTab)).Select(Function(l) l.Substring(6).Replace(vbTab & "visible=", "/")))
    End Function

    ''' <summary>
    ''' Skips to the line that is exactly "sheet", a tab and the name, so a hidden sheet's header,
    ''' which carries a visible= suffix, is never matched and gives an empty result. The lines after
    ''' it, up to the next sheet header, are returned joined by LF, with blank lines dropped.
    ''' </summary>
    Private Shared Function SheetText(ByVal strSheet As String) As String
        Dim l = SavedBook().Split(ChrW(10)).SkipWhile(Function(x) x <> "sheet" & vbTab & strSheet).Skip(1)
        Return String.Join(vbLf, l.TakeWhile(Function(x) Not x.StartsWith("sheet" & vbTab)).Where(Function(x) x <> ""))
    End Function

    ''' <summary>
    ''' Fetches the running application object and fails the test unless GetExcelObject reports 1;
    ''' the other tests use it to check Visible, workbook names and sheets directly.
    ''' </summary>
    Private Shared Function App() As Object
        Dim o As Object = Nothing
        Assert.Equal(1S, OnUi(Function() XL.GetExcelObject(o)))
        Return o
    End Function

    <Fact>
    Public Sub SessionRunsUntilCloseExcel()
        Dim f = OpenBook("sample2.xls")
        ' IsExcelAvailable is checked between two IsExcelUp checks, so asking for availability
        ' must leave the running session up.
        Assert.True(OnUi(Function() XL.IsExcelUp()))
        Assert.Equal("11.0", OnUi(Function() XL.IsExcelAvailable()))
        Assert.True(OnUi(Function() XL.IsExcelUp()))
        Assert.Equal(Path.GetFileName(f), CStr(App().ActiveWorkbook.Name))
        ' CloseExcel(False) ends the session, and IsExcelUp must then report it down.
        OnUi(Sub() XL.CloseExcel(False))
        Assert.False(OnUi(Function() XL.IsExcelUp()))
        ' The first open after CloseExcel joins an Excel that is already running and closes none of its workbooks.
        Dim user = OnUi(Function() CreateObject("Excel.Application"))
        OnUi(Sub() user.Workbooks.Add())
        OpenBook("sample2.xls")
        ' The workbook the user added and the one OpenBook opened both count, giving 2, so the
        ' open closed nothing in that instance.
        Assert.Equal(2, OnUi(Function() CInt(user.Workbooks.Count)))
        ' CloseExcelHiddenInstances must also take down the instance that was joined, since
        ' IsExcelUp is then false.
        OnUi(Sub() XL.CloseExcelHiddenInstances())
        Assert.False(OnUi(Function() XL.IsExcelUp()))
    End Sub

    <Fact>
    Public Sub HideUnhideSwitchMemoryAndScreenUpdating()
        OpenBook("sample2.xls")
        Dim x = App()
        ' UnhideExcel, SwitchToExcel and HideExcel each return 1; Visible on the application
        ' object tracks the unhide and the hide.
        Assert.Equal(1S, OnUi(Function() XL.UnhideExcel()))
        Assert.True(CBool(x.Visible))
        Assert.Equal(1S, OnUi(Function() XL.SwitchToExcel()))
        Assert.Equal(1S, OnUi(Function() XL.HideExcel()))
        Assert.False(CBool(x.Visible))
        Assert.Equal(1S, OnUi(Function() XL.SetScreenUpdating(False)))
        Assert.False(CBool(x.ScreenUpdating))
        ' The three memory figures must all be positive, and used memory can never exceed the
        ' total.
        Dim t = OnUi(Function() XL.ExcelsTotalMemory())
        Assert.True(t > 0 AndAlso OnUi(Function() XL.ExcelsFreeMemory()) > 0 AndAlso OnUi(Function() XL.ExcelsUsedMemory()) > 0)
        Assert.True(OnUi(Function() XL.ExcelsUsedMemory()) <= t)
    End Sub

    <Fact>
    Public Sub CallsWithoutExcelReturnMinusOne()
        OpenBook("sample2.xls")
        OnUi(Sub() XL.CloseExcel(False))
        ' o and r only receive the ByRef outputs of the calls below; with no Excel their values
        ' are never checked.
        Dim o As Object = Nothing, r As Integer
        ' Every call needs a running Excel and must return -1. The Short results widen into this
        ' Integer array. GetRangeFromSelection gives a string, so CInt of its result must come to
        ' -1 as well.
        Dim codes = OnUi(Function() New Integer() {XL.SwitchToExcel(), XL.HideExcel(), XL.UnhideExcel(), XL.SetScreenUpdating(True), XL.GetExcelObject(o),
            XL.ExcelsFreeMemory(), XL.ExcelsTotalMemory(), XL.ExcelsUsedMemory(), XL.AddWorkbook(), XL.SaveWorkbook(), XL.SaveWorkbookAs("x.htm", FileFormatType.xlHtml),
            XL.CloseWorkbook(False), XL.GetWorkbookNames(o), XL.GetWorkbookObject(o), XL.AddWorksheet("x"), XL.ActivateWorksheet("Sheet1"), XL.NameWorksheet("x"),
            XL.CopyWorksheet(), XL.DeleteWorksheet(), XL.SortWorksheets(), XL.HideWorksheet(), XL.UnhideWorksheet(), XL.WorksheetCount(), XL.GetWorksheetNames(o),
            XL.GetWorksheetObject(o), XL.ProtectWorkbook(), XL.UnprotectWorkbook(), XL.ProtectWorksheet(), XL.UnprotectWorksheet(), XL.LockRange("A1"), XL.UnlockRange("A1"),
            XL.SingleLineTextToExcel("x", 1, 1), XL.GetCellProperties("A1", o), XL.IsEmptyCell(1, 1), XL.IsEmptyRange(1, 1, 2, 2), XL.GetRangeObject(o, "A1"),
            XL.GetRowCol("A1", r, r), XL.ActivateCell(1, 1), CInt(XL.GetRangeFromSelection()), XL.ClearCells("A1"), XL.ClearCellFormats("A1"), XL.ClearCellComments("A1"),
            XL.ActivateWorkbook()})
        Assert.All(codes, Sub(c) Assert.Equal(-1, c))
        ' All three name functions must return empty strings, since their concatenation is empty.
        Assert.Equal("", OnUi(Function() XL.ActiveWorkbookName() & XL.ActiveWorkbookPath() & XL.ActiveWorksheetName()))
        ' Calls that return cell text or an address report the missing session as this error
        ' string instead of a code.
        Assert.Equal("#ERR - Excel not active.", OnUi(Function() XL.GetCellText("A1")))
        Assert.Equal("#ERR - Excel not active.", CStr(OnUi(Function() XL.GetCellValue("A1"))))
        Assert.Equal("#ERR - Excel not active.", OnUi(Function() XL.GetRange(1, 1)))
    End Sub

    <Fact>
    Public Sub CallsWithoutWorkbookReturnMinusTwo()
        OpenBook()
        ' Closing the only workbook succeeds with 1 and leaves Excel running with no workbook,
        ' which is the state the calls below need.
        Assert.Equal(1S, OnUi(Function() XL.CloseWorkbook(False)))
        Dim o As Object = Nothing, r As Integer
        ' Every call that needs a workbook returns -2 here, a second CloseWorkbook included. Calls
        ' that need only the application, such as HideExcel, the memory figures and AddWorkbook,
        ' are left out of this list.
        Dim codes = OnUi(Function() New Integer() {XL.CloseWorkbook(False), XL.SetScreenUpdating(True), XL.SaveWorkbook(), XL.SaveWorkbookAs("x.htm", FileFormatType.xlHtml),
            XL.GetWorkbookNames(o), XL.GetWorkbookObject(o), XL.AddWorksheet("x"), XL.ActivateWorksheet("Sheet1"), XL.NameWorksheet("x"), XL.CopyWorksheet(),
            XL.DeleteWorksheet(), XL.SortWorksheets(), XL.HideWorksheet(), XL.UnhideWorksheet(), XL.WorksheetCount(), XL.GetWorksheetNames(o), XL.GetWorksheetObject(o),
            XL.LockRange("A1"), XL.UnlockRange("A1"), XL.SingleLineTextToExcel("x", 1, 1), XL.GetCellProperties("A1", o), XL.IsEmptyCell(1, 1), XL.IsEmptyRange(1, 1, 2, 2),
            XL.GetRangeObject(o, "A1"), XL.GetRowCol("A1", r, r), XL.ActivateCell(1, 1), CInt(XL.GetRangeFromSelection()), XL.ClearCells("A1"), XL.ClearCellFormats("A1"),
            XL.ClearCellComments("A1"), XL.ProtectWorkbook(), XL.UnprotectWorkbook(), XL.ProtectWorksheet(), XL.UnprotectWorksheet()})
        Assert.All(codes, Sub(c) Assert.Equal(-2, c))
        Assert.Equal("", OnUi(Function() XL.ActiveWorkbookName() & XL.ActiveWorkbookPath() & XL.ActiveWorksheetName()))
        ' With Excel up but no workbook, the text calls give the "No workbook" message rather than
        ' "Excel not active".
        Assert.Equal("#ERR - No workbook.", OnUi(Function() XL.GetCellText("A1")))
        Assert.Equal("#ERR - No workbook.", OnUi(Function() XL.GetRange(1, 1)))
    End Sub

    <Fact>
    Public Sub OpenWorkbookWithPasswordSheetAndVisibility()
        ' Messages is counted before the opens, so the check at the end counts only the notices
        ' these opens add.
        Dim mark = Messages.Count
        OpenBook("sample1.xls", "sheet2", "excelocx")
        Assert.Equal("sheet2", OnUi(Function() XL.ActiveWorksheetName()))
        Dim f = FreshCopy("sample1.xls")
        ' Wrong passwords, empty passwords on a protected book, and a file that does not exist all
        ' return -2.
        Assert.Equal(-2S, OnUi(Function() XL.OpenWorkbook(UiForm, f, "sheet1", False, "wrong", "wrong", True)))
        Assert.Equal(-2S, OnUi(Function() XL.OpenWorkbook(UiForm, f, "sheet1", False, "", "", True)))
        Assert.Equal(-2S, OnUi(Function() XL.OpenWorkbook(UiForm, f & ".none", "", False, "", "", True)))
        ' An unknown sheet name in an existing book returns -3, not -2.
        Assert.Equal(-3S, OnUi(Function() XL.OpenWorkbook(UiForm, FreshCopy("sample2.xls"), "Nope", False, "", "", True)))
        ' The sheet may be given as a number; 3 as Long selects Sheet3. After this open, with its
        ' last argument False, the application must be visible.
        Assert.Equal(1S, OnUi(Function() XL.OpenWorkbook(UiForm, FreshCopy("sample2.xls"), CLng(3), False, "", "", False)))
        Assert.Equal("Sheet3", OnUi(Function() XL.ActiveWorksheetName()))
        Assert.True(CBool(App().Visible))
        ' Six notices are expected: one for the open in OpenBook plus one for each of the five
        ' direct OpenWorkbook calls, the failed ones included.
        Assert.Equal(6, Messages.Skip(mark).Count(Function(m) m.Contains("You are running the trial version")))
        OnUi(Sub() XL.CloseExcel(False))
    End Sub

    <Fact>
    Public Sub AddWorkbookAndListWorkbooks()
        Dim f = OpenBook("sample2.xls")
        Assert.Equal(Path.GetFileName(f), OnUi(Function() XL.ActiveWorkbookName()))
        ' ActiveWorkbookPath is the folder alone, with no trailing separator, equal to Scratch.
        Assert.Equal(Scratch, OnUi(Function() XL.ActiveWorkbookPath()))
        ' AddWorkbook makes the new book active. It is named Book-something and has no path until
        ' it is saved.
        Assert.Equal(1S, OnUi(Function() XL.AddWorkbook()))
        Dim strNew = OnUi(Function() XL.ActiveWorkbookName())
        Assert.StartsWith("Book", strNew)
        Assert.Equal("", OnUi(Function() XL.ActiveWorkbookPath()))
        Dim names As Object = Nothing, wb As Object = Nothing
        ' Names come back as an Object array in open order: the file first, then the added book.
        Assert.Equal(1S, OnUi(Function() XL.GetWorkbookNames(names)))
        Assert.Equal({Path.GetFileName(f), strNew}, CType(names, Object()).Cast(Of String)())
        Assert.Equal(1S, OnUi(Function() XL.GetWorkbookObject(wb)))
        Assert.Equal(strNew, CStr(wb.Name))
        Assert.Equal(1S, OnUi(Function() XL.SingleLineTextToExcel("new", 1, 1)))
        ' Text goes to the new active book. The saved text's second and third lines are its first
        ' sheet header and the A1 record, typed "s" for string.
        Assert.Equal("sheet" & vbTab & "Sheet1" & vbLf & "cell" & vbTab & "A1" & vbTab & "s" & vbTab & "new", SavedBook().Split(ChrW(10)).Skip(1).Take(2).Aggregate(Function(a, b) a & vbLf & b))
    End Sub

    <Fact>
    Public Sub ActivateWorkbookSwitchesBookAndSheet()
        Dim f = OpenBook("sample2.xls")
        OnUi(Function() XL.AddWorkbook())
        Dim mark = Messages.Count
        ' The book is found by its file name and the sheet case-insensitively: "sheet3" selects
        ' Sheet3. The application's own active workbook follows the switch.
        Assert.Equal(1S, OnUi(Function() XL.ActivateWorkbook(Path.GetFileName(f), "sheet3")))
        Assert.Equal(Path.GetFileName(f), OnUi(Function() XL.ActiveWorkbookName()))
        Assert.Equal("Sheet3", OnUi(Function() XL.ActiveWorksheetName()))
        Assert.Equal(Path.GetFileName(f), CStr(App().ActiveWorkbook.Name))
        ' An unknown workbook gives -2; a known workbook with an unknown sheet gives -3.
        Assert.Equal(-2S, OnUi(Function() XL.ActivateWorkbook("none.xls")))
        Assert.Equal(-3S, OnUi(Function() XL.ActivateWorkbook(Path.GetFileName(f), "Nope")))
        ' One notice per ActivateWorkbook call, failures included, gives 3.
        Assert.Equal(3, Messages.Skip(mark).Count(Function(m) m.Contains("You are running the trial version")))
    End Sub

    <Fact>
    Public Sub CreateWorkbookKeepsPasswords()
        Dim f = OpenBook("sample2.xls")
        Dim g = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".xls")
        ' CreateWorkbook writes a new file with open and write passwords while the workbook that
        ' was active stays active and Excel stays up.
        Assert.Equal(1S, OnUi(Function() XL.CreateWorkbook(g, "pw", "wpw")))
        Assert.True(OnUi(Function() XL.IsExcelUp()))
        Assert.Equal(Path.GetFileName(f), OnUi(Function() XL.ActiveWorkbookName()))
        ' The file records both passwords right before its first sheet.
        Assert.Contains("password" & vbTab & "pw" & vbLf & "writepassword" & vbTab & "wpw" & vbLf & "sheet" & vbTab & "Sheet1", File.ReadAllText(g))
        ' The new file then refuses an open without its passwords (-2) and accepts one with them
        ' (1).
        Assert.Equal(-2S, OnUi(Function() XL.OpenWorkbook(UiForm, g, "", False, "", "", True)))
        Assert.Equal(1S, OnUi(Function() XL.OpenWorkbook(UiForm, g, "Sheet2", False, "pw", "wpw", True)))
        ' A path whose folder does not exist gives -1 here, unlike SaveWorkbook, which gives -3.
        Assert.Equal(-1S, OnUi(Function() XL.CreateWorkbook(Path.Combine(Scratch, "none", "x.xls"))))
    End Sub

    <Fact>
    Public Sub CreateWorkbookFileWritesItsRecords()
        ' The file is pre-filled with 100 bytes so the check below shows it is replaced, not
        ' appended to. No workbook is opened first, so CreateWorkbookFile runs without an open
        ' workbook.
        Dim f = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".xls")
        File.WriteAllText(f, New String("x"c, 100))
        Assert.Equal(1S, OnUi(Function() XL.CreateWorkbookFile(f)))
        ' The whole file must equal these 26 bytes, so nothing of the old 100 bytes may remain.
        Assert.Equal(New Byte() {9, 0, 4, 0, 2, 0, 10, 0, &H2B, 0, 2, 0, 0, 0, &H24, 0, 4, 0, 0, 0, &H33, 9, 10, 0, 0, 0}, File.ReadAllBytes(f))
        ' A folder that does not exist gives -1.
        Assert.Equal(-1S, OnUi(Function() XL.CreateWorkbookFile(Path.Combine(Scratch, "none", "x.xls"))))
    End Sub

    <Fact>
    Public Sub SaveWorkbookAndSaveAs()
        Dim f = OpenBook("sample2.xls")
        ' Row 5, column 2 is cell B5.
        OnUi(Function() XL.SingleLineTextToExcel("Saved text", 5, 2))
        ' With no arguments, SaveWorkbook writes over the file the book was opened from.
        Assert.Equal(1S, OnUi(Function() XL.SaveWorkbook()))
        Assert.Contains("cell" & vbTab & "B5" & vbTab & "s" & vbTab & "Saved text", File.ReadAllText(f))
        Dim g = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".xls")
        ' Given a path and a password, SaveWorkbook saves a new file, the active book takes the
        ' new file's name, and the password line follows the header.
        Assert.Equal(1S, OnUi(Function() XL.SaveWorkbook(g, "pw2")))
        Assert.Equal(Path.GetFileName(g), OnUi(Function() XL.ActiveWorkbookName()))
        Assert.StartsWith("EXCELSTANDIN 1" & vbLf & "password" & vbTab & "pw2", File.ReadAllText(g))
        Dim h = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".htm")
        File.WriteAllText(h, "old")
        ' The last argument True lets SaveWorkbookAs overwrite the existing "old" file with the
        ' HTML table.
        Assert.Equal(1S, OnUi(Function() XL.SaveWorkbookAs(h, FileFormatType.xlHtml, "", "", True)))
        Assert.Contains("<td>The Beatles</td>", File.ReadAllText(h))
        ' A folder that does not exist gives -3 here.
        Assert.Equal(-3S, OnUi(Function() XL.SaveWorkbook(Path.Combine(Scratch, "none", "x.xls"))))
    End Sub

    <Fact>
    Public Sub CloseWorkbookSavesOnlyWhenAsked()
        Dim f = OpenBook("sample2.xls")
        OnUi(Function() XL.SingleLineTextToExcel("kept", 1, 1))
        ' CloseWorkbook(True) saves the change to disk before closing.
        Assert.Equal(1S, OnUi(Function() XL.CloseWorkbook(True)))
        Assert.Contains("cell" & vbTab & "A1" & vbTab & "s" & vbTab & "kept", File.ReadAllText(f))
        Dim g = OpenBook("sample2.xls")
        OnUi(Function() XL.SingleLineTextToExcel("lost", 1, 1))
        ' CloseWorkbook(False) discards the edit: the file still holds the original A1 text, and
        ' Excel stays up after the close.
        Assert.Equal(1S, OnUi(Function() XL.CloseWorkbook(False)))
        Assert.Contains("cell" & vbTab & "A1" & vbTab & "s" & vbTab & "The Beatles", File.ReadAllText(g))
        Assert.True(OnUi(Function() XL.IsExcelUp()))
    End Sub

    <Fact>
    Public Sub AddWorksheetBeforeAfterAndAtEnd()
        OpenBook("sample2.xls", "Sheet2")
        ' Sheet2 is active, so Before goes right in front of it. Each new sheet becomes active,
        ' which is why Sheet3 must be activated again before the After insert.
        Assert.Equal(1S, OnUi(Function() XL.AddWorksheet("Before", InsertType.xloBefore)))
        Assert.Equal(1S, OnUi(Function() XL.ActivateWorksheet("Sheet3")))
        Assert.Equal(1S, OnUi(Function() XL.AddWorksheet("After", InsertType.xloAfter)))
        Assert.Equal(1S, OnUi(Function() XL.AddWorksheet("Last", InsertType.xloEnd)))
        Assert.Equal("Last", OnUi(Function() XL.ActiveWorksheetName()))
        ' Sheet4 stays after After because After lands next to the active Sheet3, while Last goes
        ' to the end.
        Assert.Equal("Sheet1,Before,Sheet2,Sheet3,After,Sheet4,Last", SheetList())
        ' A third argument names the target workbook; an unknown name gives -3.
        Assert.Equal(-3S, OnUi(Function() XL.AddWorksheet("x", InsertType.xloBefore, "none.xls")))
        Dim other = OnUi(Function() CStr(App().Workbooks.Add().Name))
        ' A sheet can be added to a workbook that is not the active one, and the new sheet is
        ' active afterwards.
        Assert.Equal(1S, OnUi(Function() XL.AddWorksheet("Extra", InsertType.xloBefore, other)))
        Assert.Equal("Extra", OnUi(Function() XL.ActiveWorksheetName()))
    End Sub

    <Fact>
    Public Sub ActivateWorksheetByNameOrNumber()
        OpenBook("sample2.xls")
        ' Each pair is a sheet given as a name (matched case-insensitively) or as a number typed
        ' Short, Integer or Decimal, with the name it must select. GetWorksheetObject must then
        ' return that same sheet.
        For Each p In New Object()() {New Object() {"sheet3", "Sheet3"}, New Object() {2S, "Sheet2"}, New Object() {4, "Sheet4"}, New Object() {1D, "Sheet1"}}
            Assert.Equal(1S, OnUi(Function() XL.ActivateWorksheet(p(0))))
            Assert.Equal(p(1), OnUi(Function() XL.ActiveWorksheetName()))
            Dim ws As Object = Nothing
            Assert.Equal(1S, OnUi(Function() XL.GetWorksheetObject(ws)))
            Assert.Equal(p(1), CStr(ws.Name))
        Next
        ' An unknown name and an index past the four sheets give -3 and leave Sheet1, the last
        ' sheet selected, active.
        Assert.Equal(-3S, OnUi(Function() XL.ActivateWorksheet("Nope")))
        Assert.Equal(-3S, OnUi(Function() XL.ActivateWorksheet(9)))
        Assert.Equal("Sheet1", OnUi(Function() XL.ActiveWorksheetName()))
    End Sub

    <Fact>
    Public Sub NameWorksheetByNameIndexOrCurrent()
        OpenBook("sample2.xls", "Sheet3")
        ' The target is given by name, by index, or left out to rename the active sheet, which is
        ' Sheet3 here.
        Assert.Equal(1S, OnUi(Function() XL.NameWorksheet("Bands", "sheet1")))
        Assert.Equal(1S, OnUi(Function() XL.NameWorksheet("Second", 2)))
        Assert.Equal(1S, OnUi(Function() XL.NameWorksheet("Current")))
        Assert.Equal("Bands,Second,Current,Sheet4", SheetList())
        ' The renamed sheet keeps its cells.
        Assert.Contains("The Beatles", SheetText("Bands"))
        Dim ws = OnUi(Function() App().ActiveWorkbook.Worksheets("Sheet4"))
        ' The target may also be the worksheet object itself.
        Assert.Equal(1S, OnUi(Function() XL.NameWorksheet("Fourth", ws)))
        ' An unknown target gives -3. So does a name that is already taken: renaming sheet 2 to
        ' "Bands" fails.
        Assert.Equal(-3S, OnUi(Function() XL.NameWorksheet("Other", "Nope")))
        Assert.Equal(-3S, OnUi(Function() XL.NameWorksheet("Bands", 2)))
        Assert.Equal("Bands,Second,Current,Fourth", SheetList())
    End Sub

    <Fact>
    Public Sub CopyWorksheetBeforeAfterAndAtEnd()
        OpenBook("sample2.xls")
        ' The copy is placed after Sheet1, named Copy, and becomes the active sheet.
        Assert.Equal(1S, OnUi(Function() XL.CopyWorksheet("Sheet1", InsertType.xloAfter, "Copy")))
        Assert.Equal("Copy", OnUi(Function() XL.ActiveWorksheetName()))
        ' With the source left out, the active sheet, Copy, is copied to the end as Tail. Its
        ' cells match Sheet1 because Copy was made from Sheet1.
        Assert.Equal(1S, OnUi(Function() XL.CopyWorksheet(, InsertType.xloEnd, "Tail")))
        Assert.Equal(1S, OnUi(Function() XL.CopyWorksheet("Sheet3", InsertType.xloBefore, "Front")))
        ' Traced order: Copy after Sheet1, Tail after Sheet4, then Front before Sheet3.
        Assert.Equal("Sheet1,Copy,Sheet2,Front,Sheet3,Sheet4,Tail", SheetList())
        Assert.Equal(SheetText("Sheet1"), SheetText("Tail"))
        Assert.Contains("cell" & vbTab & "A1" & vbTab & "s" & vbTab & "The Beatles", SheetText("Copy"))
        Assert.Equal(-3S, OnUi(Function() XL.CopyWorksheet("Nope")))
        ' With another workbook named, After puts the copy beside its source and End in that workbook.
        Dim other = OnUi(Function() App().Workbooks.Add())
        Assert.Equal(1S, OnUi(Function() XL.CopyWorksheet("Sheet2", InsertType.xloAfter, "Again", CStr(other.Name))))
        Assert.Equal(1S, OnUi(Function() XL.CopyWorksheet("Sheet2", InsertType.xloEnd, "Away", CStr(other.Name))))
        Assert.Equal("Away", OnUi(Function() XL.ActiveWorksheetName()))
        ' The other book holds only its own three sheets plus Away, while Again went next to
        ' Sheet2 in this book.
        Assert.Equal("Sheet1,Sheet2,Sheet3,Away", OnUi(Function() String.Join(",", CType(other.Worksheets, IEnumerable).Cast(Of Object).Select(Function(s) CStr(s.Name)))))
        Assert.Equal("Sheet1,Copy,Sheet2,Again,Front,Sheet3,Sheet4,Tail", SheetList())
    End Sub

    <Fact>
    Public Sub DeleteWorksheetNamedOrActive()
        Dim f = OpenBook("sample2.xls", "Sheet3")
        ' The target is given by name, left out to delete the active Sheet3, or given by name
        ' together with its workbook's file name.
        Assert.Equal(1S, OnUi(Function() XL.DeleteWorksheet("Sheet2")))
        Assert.Equal(1S, OnUi(Function() XL.DeleteWorksheet()))
        Assert.Equal(1S, OnUi(Function() XL.DeleteWorksheet("Sheet4", Path.GetFileName(f))))
        Assert.Equal("Sheet1", SheetList())
        Assert.Equal(-3S, OnUi(Function() XL.DeleteWorksheet("Nope")))
        ' An unknown sheet gives -3, and so does deleting the last remaining sheet.
        Assert.Equal(-3S, OnUi(Function() XL.DeleteWorksheet("Sheet1")))
        ' Alerts must be on after the deletes.
        Assert.True(CBool(App().DisplayAlerts))
    End Sub

    <Fact>
    Public Sub SortWorksheetsByName()
        OpenBook()
        For Each s In {"cherry", "Apple", "banana"}
            OnUi(Function() XL.AddWorksheet(s, InsertType.xloEnd))
        Next
        ' The sort ignores case: Apple, banana and cherry come before Sheet1 because a, b and c
        ' sort before s.
        Assert.Equal(1S, OnUi(Function() XL.SortWorksheets()))
        Assert.Equal("Apple,banana,cherry,Sheet1,Sheet2,Sheet3", SheetList())
        Assert.Equal(1S, OnUi(Function() XL.SortWorksheets(SortOrderType.DESCENDING)))
        Assert.Equal("Sheet3,Sheet2,Sheet1,cherry,banana,Apple", SheetList())
        ' Sorting keeps banana, the last sheet added, as the active sheet.
        Assert.Equal("banana", OnUi(Function() XL.ActiveWorksheetName()))
        OnUi(Function() XL.AddWorksheet("007", InsertType.xloEnd))
        ' Digits sort before letters, so "007" goes first.
        Assert.Equal(1S, OnUi(Function() XL.SortWorksheets()))
        Assert.Equal("007,Apple,banana,cherry,Sheet1,Sheet2,Sheet3", SheetList())
    End Sub

    <Fact>
    Public Sub HideAndUnhideWorksheets()
        OpenBook("sample2.xls")
        ' A second argument of True gives visible=2 instead of visible=0, as SheetList shows for
        ' Sheet3 and Sheet2.
        Assert.Equal(1S, OnUi(Function() XL.HideWorksheet("Sheet2")))
        Assert.Equal(1S, OnUi(Function() XL.HideWorksheet("Sheet3", True)))
        Assert.Equal("Sheet1,Sheet2/0,Sheet3/2,Sheet4", SheetList())
        Assert.Equal(1S, OnUi(Function() XL.UnhideWorksheet("Sheet3")))
        Assert.Equal(-3S, OnUi(Function() XL.HideWorksheet("Nope")))
        ' With no argument, the active Sheet1 is hidden and then shown again, so the list below is
        ' unchanged apart from Sheet3.
        Assert.Equal(1S, OnUi(Function() XL.HideWorksheet()))
        Assert.Equal(1S, OnUi(Function() XL.UnhideWorksheet()))
        Assert.Equal("Sheet1,Sheet2/0,Sheet3,Sheet4", SheetList())
        Dim ws = OnUi(Function() App().ActiveWorkbook.Worksheets("Sheet2"))
        ' UnhideWorksheet also accepts the worksheet object.
        Assert.Equal(1S, OnUi(Function() XL.UnhideWorksheet(ws)))
        Assert.Equal("Sheet1,Sheet2,Sheet3,Sheet4", SheetList())
        OnUi(Function() XL.HideWorksheet("Sheet2"))
        ' This hides Sheet3 and Sheet4 as well, so Sheet1 is the only visible sheet left.
        OnUi(Function() XL.HideWorksheet("Sheet3") + XL.HideWorksheet("Sheet4"))
        ' Hiding the last visible sheet gives -3.
        Assert.Equal(-3S, OnUi(Function() XL.HideWorksheet("Sheet1")))
    End Sub

    <Fact>
    Public Sub WorksheetCountAndNames()
        OpenBook("sample2.xls")
        Assert.Equal(4, OnUi(Function() XL.WorksheetCount()))
        Dim names As Object = Nothing
        Assert.Equal(1S, OnUi(Function() XL.GetWorksheetNames(names)))
        Assert.Equal({"Sheet1", "Sheet2", "Sheet3", "Sheet4"}, CType(names, Object()).Cast(Of String)())
    End Sub

    <Fact>
    Public Sub ProtectedSheetRefusesLockedCells()
        OpenBook("sample2.xls")
        ' B40 is unlocked before protecting, so it stays writable afterwards.
        Assert.Equal(1S, OnUi(Function() XL.UnlockRange("A40:B40")))
        Assert.Equal(1S, OnUi(Function() XL.ProtectWorksheet("Sheet1", "pw")))
        ' The password is stored on a protection record in the sheet.
        Assert.Contains("object" & vbTab & "protection" & vbTab & "password=pw", SheetText("Sheet1"))
        ' Row 40, column 2 is B40, which was unlocked, so the write succeeds; A1 is locked and the
        ' write gives -4.
        Assert.Equal(1S, OnUi(Function() XL.SingleLineTextToExcel("open", 40, 2)))
        Assert.Equal(-4S, OnUi(Function() XL.SingleLineTextToExcel("shut", 1, 1)))
        ' Changing locking on a protected sheet gives -3, and so does a wrong password for
        ' unprotecting.
        Assert.Equal(-3S, OnUi(Function() XL.LockRange("A40")))
        Assert.Equal(-3S, OnUi(Function() XL.UnprotectWorksheet("Sheet1", "bad")))
        Assert.Equal(1S, OnUi(Function() XL.UnprotectWorksheet("Sheet1", "pw")))
        Assert.Equal(1S, OnUi(Function() XL.LockRange("A40:B40")))
        ' With no arguments, the active sheet is protected without a password.
        Assert.Equal(1S, OnUi(Function() XL.ProtectWorksheet()))
        ' Row 40, column 1 is A40, locked again at the line above, so the write gives -4.
        Assert.Equal(-4S, OnUi(Function() XL.SingleLineTextToExcel("shut", 40, 1)))
        Assert.Equal(1S, OnUi(Function() XL.UnprotectWorksheet()))
        Assert.Equal(1S, OnUi(Function() XL.SingleLineTextToExcel("shut", 1, 1)))
        ' Unprotecting removes the protection record, while B40's earlier text stays.
        Assert.DoesNotContain("protection", SheetText("Sheet1"))
        Assert.Contains("cell" & vbTab & "B40" & vbTab & "s" & vbTab & "open", SheetText("Sheet1"))
        Assert.Equal(-3S, OnUi(Function() XL.ProtectWorksheet("Nope")))
        ' ProtectWorksheet can target another sheet by name, and UnprotectWorksheet can take the
        ' worksheet object.
        Assert.Equal(1S, OnUi(Function() XL.ProtectWorksheet("Sheet2")))
        Dim ws = OnUi(Function() App().ActiveWorkbook.Worksheets("Sheet2"))
        Assert.Equal(1S, OnUi(Function() XL.UnprotectWorksheet(ws)))
        Assert.DoesNotContain("protection", SheetText("Sheet2"))
    End Sub

    <Fact>
    Public Sub ProtectWorkbookWithPassword()
        Dim f = OpenBook("sample2.xls")
        ' With the workbook left out, the active book is protected. The password goes into a
        ' workbookprotection record, and window protection is set on the book.
        Assert.Equal(1S, OnUi(Function() XL.ProtectWorkbook(, "pw")))
        Assert.Contains("object" & vbTab & "workbookprotection" & vbTab & "password=pw", SavedBook())
        Assert.True(CBool(OnUi(Function() App().ActiveWorkbook.ProtectWindows)))
        ' A wrong password gives -3; the right one, with the book named by file name, removes the
        ' record.
        Assert.Equal(-3S, OnUi(Function() XL.UnprotectWorkbook(, "bad")))
        Assert.Equal(1S, OnUi(Function() XL.UnprotectWorkbook(Path.GetFileName(f), "pw")))
        Assert.DoesNotContain("workbookprotection", SavedBook())
        ' An unknown workbook name gives -3.
        Assert.Equal(-3S, OnUi(Function() XL.ProtectWorkbook("none.xls")))
        Assert.Equal(1S, OnUi(Function() XL.ProtectWorkbook()))
        ' UnprotectWorkbook also accepts the workbook object.
        Assert.Equal(1S, OnUi(Function() XL.UnprotectWorkbook(App().ActiveWorkbook)))
        Assert.DoesNotContain("workbookprotection", SavedBook())
    End Sub

    <Fact>
    Public Sub SingleLineTextToExcelWritesOneCell()
        OpenBook()
        Assert.Equal(1S, OnUi(Function() XL.SingleLineTextToExcel("Hello", 3, 2)))
        Assert.Equal(1S, OnUi(Function() XL.SingleLineTextToExcel("42", 4, 2)))
        ' Text that reads as a number is stored typed "n", and other text typed "s". Rows 3 and 4,
        ' column 2 give B3 and B4.
        Assert.Contains("cell" & vbTab & "B3" & vbTab & "s" & vbTab & "Hello" & vbLf & "cell" & vbTab & "B4" & vbTab & "n" & vbTab & "42", SavedBook())
        ' The product is 1, so the last write added one row and one column.
        Assert.Equal(1, OnUi(Function() XL.RowsAdded * XL.ColsAdded))
        ' Row 0, column 257 and row 65537 are each refused with -3.
        Assert.Equal(New Short() {-3, -3, -3}, OnUi(Function() {XL.SingleLineTextToExcel("x", 0, 1), XL.SingleLineTextToExcel("x", 1, 257), XL.SingleLineTextToExcel("x", 65537, 1)}))
    End Sub

    <Fact>
    Public Sub GetCellValueAndText()
        OpenBook("sample2.xls")
        ' A number comes back as a Double, text as a String, and an empty cell as Nothing.
        Assert.Equal(34.0, OnUi(Function() XL.GetCellValue("C1")))
        Assert.Equal("The Beatles", OnUi(Function() XL.GetCellValue("A1")))
        Assert.Null(OnUi(Function() XL.GetCellValue("Z99")))
        ' A multi-cell address gives a two-dimensional array whose bounds start at 1, so v(2, 2)
        ' is B2.
        Dim v = CType(OnUi(Function() XL.GetCellValue("A1:B2")), Object(,))
        Assert.Equal({1, 1}, {v.GetLowerBound(0), v.GetLowerBound(1)})
        Assert.Equal("Karen Jones", v(2, 2))
        Dim rg As Object = Nothing
        OnUi(Function() XL.GetRangeObject(rg, "C1"))
        OnUi(Sub() rg.NumberFormat = "0.00")
        ' GetCellText returns the displayed text, so the 0.00 format shows 34 as "34.00"; an empty
        ' cell gives an empty string.
        Assert.Equal("34.00", OnUi(Function() XL.GetCellText("C1")))
        Assert.Equal("", OnUi(Function() XL.GetCellText("Z99")))
    End Sub

    <Fact>
    Public Sub GetCellPropertiesReadsNine()
        OpenBook("sample2.xls")
        Dim rg As Object = Nothing
        OnUi(Function() XL.GetRangeObject(rg, "C1"))
        OnUi(Sub()
                 rg.NumberFormat = "0.0"
                 rg.Font.Name = "Courier"
                 rg.Font.Size = 14
                 rg.Interior.Color = 255
             End Sub)
        Dim a As Object = Nothing
        ' The output is filled as a 9-by-2 array: column 0 holds the property names and column 1
        ' their values. For example, index 4 is FontSize (14) and index 7 is Color (255).
        Assert.Equal(1S, OnUi(Function() XL.GetCellProperties("C1", a)))
        Assert.Equal({"Value", "Text", "Font", "FontColor", "FontSize", "FontUnderline", "Pattern", "Color", "NumberFormat"}, Enumerable.Range(0, 9).Select(Function(i) CStr(a(i, 0))))
        Assert.Equal(New Object() {34.0, "34.0", "Courier", 14.0, 255.0, "0.0"}, {a(0, 1), a(1, 1), a(2, 1), CDbl(a(4, 1)), CDbl(a(7, 1)), a(8, 1)})
        Dim s As Object = "not an array"
        ' A variable that already holds a non-array value is refused with -3.
        Assert.Equal(-3S, OnUi(Function() XL.GetCellProperties("C1", s)))
    End Sub

    <Fact>
    Public Sub IsEmptyCellAndRange()
        OpenBook("sample2.xls")
        ' Row 50, column 2 is B50, which is given only spaces.
        OnUi(Function() XL.SingleLineTextToExcel("   ", 50, 2))
        ' IsEmptyCell gives 1 for empty and -4 for filled. B50, holding only spaces, counts as
        ' empty, while C1 (34) is filled. Row 0 and column 257 give -3.
        Assert.Equal(New Short() {-4, 1, 1, -3, -3}, OnUi(Function() {XL.IsEmptyCell(1, 3), XL.IsEmptyCell(50, 1), XL.IsEmptyCell(50, 2), XL.IsEmptyCell(0, 1), XL.IsEmptyCell(1, 257)}))
        ' IsEmptyRange takes the first row and column, then the last row and column. Rows 11-12
        ' hold data, giving -4, and row 0 gives -3.
        Assert.Equal(New Short() {1, -4, 1, -3}, OnUi(Function() {XL.IsEmptyRange(45, 1, 50, 5), XL.IsEmptyRange(11, 1, 12, 2), XL.IsEmptyRange(3, 1, 1, 1), XL.IsEmptyRange(0, 1, 2, 2)}))
    End Sub

    <Fact>
    Public Sub GetNextEmptyCellDownOrRight()
        OpenBook("sample2.xls")
        Dim r, c As Integer
        ' Searching down from A1 finds A12 and searching right finds E1; the row and column also
        ' come back through r and c.
        Assert.Equal("A12", OnUi(Function() XL.GetNextEmptyCell(1, 1, True, r, c)))
        Assert.Equal({12, 1}, {r, c})
        Assert.Equal("E1", OnUi(Function() XL.GetNextEmptyCell(1, 1, False, r, c)))
        Assert.Equal({1, 5}, {r, c})
        ' Without the direction flag the search goes down: from A23 the first empty cell is A28.
        Assert.Equal("A28", OnUi(Function() XL.GetNextEmptyCell(23, 1)))
        Assert.Equal("", OnUi(Function() XL.GetNextEmptyCell(0, 1)))
    End Sub

    <Fact>
    Public Sub GetRangeRangeObjectAndRowCol()
        OpenBook("sample2.xls")
        ' Row and column become an A1 address: row 10, column 4 is D10, and two cells give a
        ' "first:last" range. Row 0 or column 257 gives the error string.
        Assert.Equal({"A1", "D10", "A1:D10", "#ERR - Invalid row/column.", "#ERR - Invalid row/column."}, OnUi(Function() {XL.GetRange(1, 1), XL.GetRange(10, 4), XL.GetRange(1, 1, 10, 4), XL.GetRange(0, 1), XL.GetRange(1, 257)}))
        Dim rg As Object = Nothing
        Assert.Equal(1S, OnUi(Function() XL.GetRangeObject(rg, "B2:C3")))
        ' The range object reports absolute addresses, and its Cells(1, 1) is the range's top-left
        ' cell, B2.
        Assert.Equal("$B$2:$C$3", CStr(rg.Address))
        Assert.Equal("Karen Jones", CStr(rg.Cells(1, 1).Value))
        Assert.Equal(-3S, OnUi(Function() XL.GetRangeObject(rg, "no range")))
        Dim r1, c1, r2, c2 As Integer
        ' Column letters are read base 26: AD is 1 × 26 + 4 = 30. Dollar signs are ignored, so
        ' $C$4:$E$6 gives 4, 3, 6, 5.
        Assert.Equal(1S, OnUi(Function() XL.GetRowCol("B3:AD10", r1, c1, r2, c2)))
        Assert.Equal({3, 2, 10, 30}, {r1, c1, r2, c2})
        Assert.Equal(1S, OnUi(Function() XL.GetRowCol("$C$4:$E$6", r1, c1, r2, c2)))
        Assert.Equal({4, 3, 6, 5}, {r1, c1, r2, c2})
        ' Row 70000 is refused with -3, but r1 and c1 are still written, as 0 and 1.
        Assert.Equal(-3S, OnUi(Function() XL.GetRowCol("A70000", r1, c1)))
        Assert.Equal({0, 1}, {r1, c1})
    End Sub

    <Fact>
    Public Sub ActivateCellSetsSelection()
        OpenBook("sample2.xls", "Sheet2")
        ' Row 3, column 2 selects B3 on the active Sheet2, and the selection reads back as an
        ' absolute address.
        Assert.Equal(1S, OnUi(Function() XL.ActivateCell(3, 2)))
        Assert.Equal("$B$3", OnUi(Function() XL.GetRangeFromSelection()))
        Assert.Equal("Sheet2", CStr(App().ActiveSheet.Name))
        Assert.Equal(-3S, OnUi(Function() XL.ActivateCell(0, 1)))
        Dim rg As Object = Nothing
        OnUi(Function() XL.GetRangeObject(rg, "A1:B2,D4"))
        OnUi(Sub() rg.Select())
        ' A selection of several areas reads back as absolute addresses joined by commas.
        Assert.Equal("$A$1:$B$2,$D$4", OnUi(Function() XL.GetRangeFromSelection()))
    End Sub

    <Fact>
    Public Sub ClearCellsFormatsAndComments()
        OpenBook("sample2.xls")
        Dim rg As Object = Nothing
        OnUi(Function() XL.GetRangeObject(rg, "A1:C1"))
        OnUi(Sub() rg.Font.Bold = True)
        ' Bold covers A1:C1, and formats are cleared only from A1:B1. B1's contents are then
        ' cleared as well.
        Assert.Equal(1S, OnUi(Function() XL.ClearCellFormats("A1:B1")))
        Assert.Equal(1S, OnUi(Function() XL.ClearCells("B1")))
        Assert.Equal(1S, OnUi(Function() XL.ClearCellComments("E1")))
        Dim t = SheetText("Sheet1")
        ' A1's record ends right after its value, so its format is gone. C1's record continues
        ' after "34" with a further tab-separated field, because C1 was outside the cleared range
        ' and kept its bold.
        Assert.Contains("cell" & vbTab & "A1" & vbTab & "s" & vbTab & "The Beatles" & vbLf, t)
        Assert.DoesNotContain("Fred Brown", t)
        Assert.Contains(vbTab & "C1" & vbTab & "n" & vbTab & "34" & vbTab, t)
        ' Clearing E1's comments removes the comment text from the sheet.
        Assert.DoesNotContain("This comment belongs to cell E1", t)
        Assert.Equal(-3S, OnUi(Function() XL.ClearCells("no range")))
    End Sub

    <Fact>
    Public Sub ExpiredTrialOpensNothing()
        ' This branch runs only in the child process started below, which sets the variable.
        If Environment.GetEnvironmentVariable("CORETESTS_EXPIRED") = "1" Then
            File.WriteAllText(Path.Combine(Scratch, "\xlcl.dll"), "61")
            ' XL is touched only after the file above has been written.
            Dim x = XL
            ' Each call returns 0, Excel is never started, and three expiry notices are expected:
            ' two from these calls and one more, with Messages counted from its start.
            Assert.Equal(0S, OnUi(Function() XL.OpenWorkbook(UiForm, SampleFile("sample2.xls"), "Sheet1", False, "", "", True)))
            Assert.Equal(0S, OnUi(Function() XL.ActivateWorkbook()))
            Assert.False(OnUi(Function() XL.IsExcelUp()))
            Assert.Equal(3, Messages.Skip(0).Count(Function(m) m.Contains("The trial version has expired.")))
            ' The file written above must keep its content after the calls.
            Assert.Equal("61", File.ReadAllText(Path.Combine(Scratch, "\xlcl.dll")).Trim())
            Return
        End If
        ' The test reruns itself under mono through the xunit console runner, with quoted
        ' arguments, in a separate process.
        Dim psi As New Diagnostics.ProcessStartInfo("mono", String.Join(" ", {Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"),
            GetType(CoreTests).Assembly.Location, "-noshadow", "-method", "ExcelTests.CoreTests.ExpiredTrialOpensNothing"}.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        ' Only the child sees CORETESTS_EXPIRED=1, so only it takes the branch above.
        psi.EnvironmentVariables("CORETESTS_EXPIRED") = "1"
        Using p = Diagnostics.Process.Start(psi)
            Dim strOut = p.StandardOutput.ReadToEnd()
            ' The child must finish within 300000 ms (five minutes) and report one test with no
            ' errors or failures.
            Assert.True(p.WaitForExit(300000))
            Assert.Contains("Total: 1, Errors: 0, Failed: 0", strOut)
        End Using
    End Sub
End Class
