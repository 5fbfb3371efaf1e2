''' <summary>The program starts as Module1 joins it, and the library reaches the Excel stand-in.</summary>
Public Class StartTests

    <Fact>
    Public Sub MainWindowOpensFromModule1()
        Dim x = XL
        ' MessagesSince(0) covers every message since start, including those from the program's
        ' start-up.
        Assert.Contains("more trial uses left", MessagesSince(0))
        Dim names = OnUi(Function()
                             ' The form is built, read and closed within one UI call, so no window
                             ' stays open after the test.
                             Dim frm = CType(Activator.CreateInstance(Program.Assembly.GetType("ExcelOCX.frmMain")), Form)
                             frm.Show()
                             Dim lst = AllControls(frm).OfType(Of Button)().Select(Function(b) b.Text).ToList()
                             frm.Close()
                             Return lst
                         End Function)
        Assert.Contains("Misc. Functions", names)
    End Sub

    <Fact>
    Public Sub LibraryCallReachesExcelStandIn()
        Dim r = OnUi(Function() XL.OpenWorkbook(UiForm, SampleFile("sample2.xls"), "Sheet1", False, "", "", True))
        ' The Short result 1 means the workbook opened.
        Assert.Equal(1S, r)
        Assert.True(OnUi(Function() XL.IsExcelUp()))
        Assert.Equal("The Beatles", CStr(OnUi(Function() XL.GetCellValue("A1"))))
        OnUi(Sub() XL.CloseExcel(False))
        Assert.False(OnUi(Function() XL.IsExcelUp()))
    End Sub
End Class
