' Each handler drives one wrapper feature against the open workbook: web imports, find-and-delete,
' HTML saving, sheet sorting, empty-cell lookup, combo boxes, lists, query tables and organization
' charts. Handlers that pause between steps call AppActivate with the form's caption before a
' message box, so the prompt appears over whichever window the previous call left in front. Return
' values are stored, but only the drop-down list handler branches on them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports GardeVel.Excel
Imports System.Runtime.InteropServices
Partial Public Class frmMisc
    Inherits System.Windows.Forms.Form


    Private Sub Button130_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button130.Click

        MsgBox("Create a new worksheet of historical stock data for MSFT via Yahoo Finance")
        i = oExcel.CreateWorksheetFromURL("http://ichart.finance.yahoo.com/table.csv?s=MSFT&a=02&b=13&c=1986&d=10&e=9&f=2005&g=d&ignore=.csv", "MSFT", WebFormatType.ENTIRE_DOCUMENT, False)

        AppActivate(Text)
        MsgBox("Expand data into multiple cells")
        ' The download lands in column A as comma-joined text. Splitting A2:A5000 on commas writes
        ' the fields back starting at A2.
        i = oExcel.TextToColumns("A2:A5000", "A2", ",")

        i = oExcel.SetColumnWidth(ColType.A, 15)
        i = oExcel.AdjustColumnWidths("B:G")
        i = oExcel.SetFontStyle("A2:G2", FontType.Bold)
        i = oExcel.SetFontColor("A2:G2", RGB(0, 0, 255))
        AppActivate(Text)
        MsgBox("Create chart")
        ' A2:E32 is the header row plus 30 data rows (32 − 2 = 30), which matches the chart's
        ' "Last 30 Days" title.
        i = oExcel.CreateChart("A2:E32", ChartType.ClusteredColumn, SeriesType.SeriesInColumns, LocationType.chLocationOwningWorksheet, 1, 100, "My Stock Chart", "Microsoft Stock Chart - Last 30 Days", "Date", "Price", "", 0, 0)
        oExcel.ActivateCell(1, ColType.A, True)
        AppActivate(Text)
        MsgBox("Reactivate Sheet1")
        i = oExcel.ActivateWorksheet("Sheet1", False)

    End Sub
    Private Sub Button131_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button131.Click

        Dim sFind As String
        sFind = "HE"
        ' The search term, flags and match options are the same in this handler and the next two;
        ' only the scope widens from a fixed range, to the active sheet, to the whole workbook.
        i = oExcel.FindInRangeAndDelete("A1:D6", sFind, False, CellDataType.xlValues, CellPartType.xlPart, True, True, True, True)

    End Sub
    Private Sub Button132_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button132.Click

        Dim sFind As String
        sFind = "HE"
        i = oExcel.FindInWorksheetAndDelete(sFind, False, CellDataType.xlValues, CellPartType.xlPart, True, True, True, True)

    End Sub
    Private Sub Button133_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button133.Click

        Dim sFind As String
        sFind = "HE"
        i = oExcel.FindInWorkbookAndDelete(sFind, False, CellDataType.xlValues, CellPartType.xlPart, True, True, True, True)

    End Sub
    Private Sub Button134_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button134.Click

        MsgBox("Copy web page data (currency exchange rates) to current worksheet")
        i = oExcel.URLtoExcel("http://moneycentral.msn.com/investor/external/excel/rates.asp", "T1", WebFormatType.ENTIRE_DOCUMENT, "My Table", CellInsertionType.InsertDeleteCells)
        ' Five fixed decimals with at least one integer digit, so a rate of 1.5 displays as
        ' 1.50000.
        i = oExcel.SetCellFormats("U5:V56", "#####0.00000")
        oExcel.ActivateCell(1, ColType.T, True)
        AppActivate(Text)
        MsgBox("Activate cell A1")
        oExcel.ActivateCell(1, ColType.A, True)

    End Sub
    Private Sub Button135_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button135.Click

        Dim ps As String
        ps = AppPath & "\sample2.htm"
        ' The path is built once so the same file that is saved is the one opened next.
        oExcel.SaveWorkbookAs(ps, FileFormatType.xlHtml, "", "", True)
        ' Process.Start hands the .htm path to the shell, which opens it in the default program
        ' for that extension.
        System.Diagnostics.Process.Start(ps)

    End Sub
    Private Sub Button136_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button136.Click

        MsgBox("Sort worksheets in descending order")
        ' The message between the two sorts lets the user see the descending order before the
        ' ascending sort replaces it.
        oExcel.SortWorksheets(SortOrderType.DESCENDING)
        AppActivate(Text)
        MsgBox("Sort worksheets in ascending order")
        oExcel.SortWorksheets(SortOrderType.ASCENDING)

    End Sub
    Private Sub Button137_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button137.Click

        Dim sng As String
        Dim sngRow As Int32
        Dim sngCol As Int32
        ' The row and column variables are passed into the call and shown afterwards, so the
        ' message reflects whatever values the call leaves in them.
        sng = oExcel.GetNextEmptyCell(23, ColType.B, True, sngRow, sngCol)
        MsgBox("Range: " & sng & vbCrLf & "Row: " & sngRow & vbCrLf & "Col: " & sngCol, MsgBoxStyle.OkOnly, "Next Empty Cell")

    End Sub
    Private Sub Button138_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button138.Click

        Dim Myrange As String = "A1:A11"
        Dim ParseList(2) As Object
        Dim strCell As String = "A1"
        Dim CbLink As Object
        ParseList(0) = "apple"
        ParseList(1) = "orange"
        ParseList(2) = "mango"

        ' The combo box is placed at B8 and linked to A1, with A1:A11 passed as its range.
        CbLink = oExcel.CreateComboBox("MyList", strCell, "B8", Myrange, Nothing, 1, 10, "Arial", False)
        AppActivate(Text)
        MsgBox("ComboBox created in cell B8. It is linked to cell A1." & vbCrLf & "If you resize the cell's height or width the ComboBox will also resize.", MsgBoxStyle.Information, )

    End Sub
    Private Sub Button139_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button139.Click

        ' All three query-table handlers place their results at F34, so running more than one
        ' writes into the same area.
        i = oExcel.CreateQueryTableFromXLS(AppPath & "\sample3.xls", "Sheet1", "F34", False, True, "", "", "", True, False)

    End Sub
    Private Sub Button140_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button140.Click

        i = oExcel.CreateQueryTableFromTXT(AppPath & "\file.txt", "F34", False, "", True, False, True, TextQualifierType.xlTextQualifierNone, DelimiterType.Comma)

    End Sub
    Private Sub Button141_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button141.Click

        i = oExcel.CreateQueryTableFromMDB(AppPath & "\author.mdb", "authors", "F34", False, "authors", "", "", True, False)

    End Sub
    Private Sub Button142_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button142.Click

        Dim sRange As String = "B23:B27"

        i = oExcel.CreateDropDownList(sRange, "Cars", False)
        AppActivate(Text)
        ' Four outcomes are handled: -4 and -3 get specific messages, 1 switches to Excel to show
        ' the list, and any other value gets the generic failure message.
        If i = -4 Then
            MsgBox("This function requires Excel 2003 or greater.", MsgBoxStyle.Exclamation)
        ElseIf i = -3 Then
            MsgBox("List cannot overlap another List.", MsgBoxStyle.Exclamation)
        ElseIf i = 1 Then
            oExcel.SwitchToExcel()
        Else
            MsgBox("Unable to create List.", MsgBoxStyle.Exclamation)
        End If

    End Sub
    Private Sub Button143_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button143.Click

        ' The chart is anchored at A1 with a 500 by 100 size argument, a blue font colour and a
        ' title taken from the third argument.
        i = oExcel.CreateOrgChartFromOutline("A1", AppPath & "\org.doc", "ABC Company Inc.", 500, 100, 2, "Sans Serif", RGB(0, 0, 255), True)
        MsgBox("Reactivate Sheet1")
        oExcel.ActivateCell(1, ColType.A, True)
        i = oExcel.ActivateWorksheet("Sheet1", False)

    End Sub
    Private Sub Button144_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button144.Click

        ' This uses the same layout as the outline version, but reads a text file whose fields are
        ' split on the tab character given as the last argument.
        i = oExcel.CreateOrgChartFromTextFile("A1", AppPath & "\org.txt", "ABC Company Inc.", 500, 100, 2, "Sans Serif", RGB(0, 0, 255), True, vbTab)
        MsgBox("Reactivate Sheet1")
        oExcel.ActivateCell(1, ColType.A, True)
        i = oExcel.ActivateWorksheet("Sheet1", False)

    End Sub
End Class
