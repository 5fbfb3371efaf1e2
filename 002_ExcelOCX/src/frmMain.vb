' Serves as the launcher window of a demo program: most buttons open another form modally, and the
' rest drive the shared helper oExcel to build workbooks, charts, pivot tables, Word documents,
' HTML and grouped reports from Jet databases and .xls files. The helper, the folder AppPath, the
' counter i and startTime are not declared in this class. Handlers overwrite i with each helper
' call's return code and test it only where they compare it with 1 as success. Option Strict Off
' lets handlers index Object variables filled by the helper, such as o(i) and nAvgs(i), through
' late binding. Database handlers copy their rows out and close the connection before the later
' formatting steps.
Option Strict Off
Option Explicit On
Imports System
Imports ADODB
Imports System.Data.OleDb
Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' ShowDialog blocks this handler until the dialog closes, and a new instance is built on
        ' each click, so every visit starts from a freshly constructed form; the other
        ' form-opening buttons follow the same pattern.
        Dim frm As frmVBtoXL
        frm = New frmVBtoXL
        frm.ShowDialog()
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim frm As frmXLtoVB
        frm = New frmXLtoVB
        frm.ShowDialog()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim frm As frmListview
        frm = New frmListview
        frm.ShowDialog()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim frm As frmListview2
        frm = New frmListview2
        frm.ShowDialog()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim frm As frmDataGrid
        frm = New frmDataGrid
        frm.ShowDialog()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim frm As frmTreeView
        frm = New frmTreeView
        frm.ShowDialog()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim frm As frmTreeView2
        frm = New frmTreeView2
        frm.ShowDialog()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim frm As frmDataReader
        frm = New frmDataReader
        frm.ShowDialog()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim frm As frmExcelToDatabase
        frm = New frmExcelToDatabase
        frm.ShowDialog()
    End Sub


    ''' <summary>
    ''' Appends three rows to an existing worksheet through the Jet OLE DB provider instead of the
    ''' helper's workbook calls, using one open connection for all three inserts.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim sSQL As String
        Dim cn As OleDbConnection
        ' Extended Properties=Excel 8.0 makes Jet treat the .xls file as a database, with each
        ' worksheet a table whose first row supplies column names, so Sheet4 needs FirstName and
        ' LastName headings for the inserts to match.
        sSQL = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\sample2.xls;Extended Properties=Excel 8.0;"
        cn = New OleDbConnection(sSQL)

        cn.Open()
        ' The $ after the bracketed sheet name addresses the whole worksheet as a table; each call
        ' replaces i, so only the last insert's return value survives and none is checked.
        sSQL = "Insert into [Sheet4$] (FirstName, LastName) values ('John', 'Wayne')"
        i = oExcel.InsertRecordInExcelTable(cn, sSQL)
        sSQL = "Insert into [Sheet4$] (FirstName, LastName) values ('Clint', 'Eastwood')"
        i = oExcel.InsertRecordInExcelTable(cn, sSQL)

        sSQL = "Insert into [Sheet4$] (FirstName, LastName) values ('Harrison', 'Ford')"
        i = oExcel.InsertRecordInExcelTable(cn, sSQL)
        ' The connection is closed only on the normal path; an exception from Open or an insert
        ' leaves the handler before this line.
        cn.Close()
        MsgBox("Data added to worksheet")
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Dim frm As frmDataGrid2
        frm = New frmDataGrid2
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Creates a new workbook at MyFile.xls, first deleting any earlier copy, then reopens it with
    ''' the same pair of password strings to write one cell and save.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Dim sFile As String
        Dim bExists As Boolean
        ' Every later error is skipped as well, so the only failure the user sees is the message
        ' in the Else branch.
        On Error Resume Next
        sFile = AppPath & "\MyFile.xls"
        ' If the file is missing, FileLen raises an error, the assignment is skipped and bExists
        ' keeps its default False, so Kill runs only for an existing file of nonzero length; a
        ' zero-length file is treated as absent and left in place.
        bExists = (FileLen(sFile) <> 0)
        If bExists Then
            Kill(sFile)
        End If
        i = oExcel.CreateWorkbook(sFile, "opensezme", "opensezme")
        ' 1 is taken as the helper's success code; on any other value nothing is opened or
        ' written.
        If i = 1 Then
            i = oExcel.OpenWorkbook(Me, sFile, 2, False, "opensezme", "opensezme")
            i = oExcel.SingleLineTextToExcel("Hello World!", 1, GardeVel.Excel.ColType.central_col)
            i = oExcel.SaveWorkbook()
        Else
            MsgBox("Unable to create Excel workbook file '" & sFile & "'.")
        End If
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        Dim frm As frmMisc
        frm = New frmMisc
        frm.ShowDialog()
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        Dim frm As frmIteration
        frm = New frmIteration
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Builds a compound-interest table with inputs in B1 and B2, headings on row 5, two seed rows
    ''' of formulas on rows 6 and 7 extended down to row 50, then formatting, a cell note, a chart
    ''' and page setup.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        ' Two rows by five columns (indexes 0..1 and 0..4), matching sheet rows 6 and 7 across
        ' columns A to E.
        Dim vData(1, 4) As Object
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim sRange As String
        ' This local i hides the shared i for the whole handler.
        Dim i As Integer

        ' Nothing in this handler closes the workbook, so it is still open when the handler ends.
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample3.xls", "Sheet1", True)
        i = oExcel.SingleLineTextToExcel("Principal", 1, GardeVel.Excel.ColType.central_col)
        i = oExcel.SingleLineTextToExcel("10000", 1, GardeVel.Excel.ColType.values_col)
        i = oExcel.SetFontStyle("A1:A2", GardeVel.Excel.FontType.FontBold)
        i = oExcel.SingleLineTextToExcel("Interest Rate", 2, GardeVel.Excel.ColType.central_col)
        i = oExcel.SingleLineTextToExcel("0.10", 2, GardeVel.Excel.ColType.values_col)
        ' Red marks B1:B2 as the user-editable inputs that every formula below reads, as the
        ' instruction written to D2 says.
        i = oExcel.SetFontColor("B1:B2", RGB(255, 0, 0))
        i = oExcel.SingleLineTextToExcel("Year", 5, GardeVel.Excel.ColType.central_col)
        i = oExcel.SingleLineTextToExcel("Age", 5, GardeVel.Excel.ColType.values_col)
        i = oExcel.SingleLineTextToExcel("Principal", 5, GardeVel.Excel.ColType.values2_col)
        i = oExcel.SingleLineTextToExcel("Interest Earned", 5, GardeVel.Excel.ColType.values3_col)
        i = oExcel.SingleLineTextToExcel("Balance", 5, GardeVel.Excel.ColType.values4_col)
        sRange = "A5:E5"
        i = oExcel.SetFontColor(sRange, RGB(0, 0, 255))
        i = oExcel.SetFontUnderline(sRange, GardeVel.Excel.UnderlineType.xlUnderlineStyleSingle)
        i = oExcel.SetTextHorizontal(sRange, GardeVel.Excel.HorizontalTextType.xlCenter)
        i = oExcel.SetFontStyle(sRange, GardeVel.Excel.FontType.FontBold)

        ' Row 6 seeds the table: with B1 = 10000 and B2 = 0.10, C6 = 10000, D6 = 10000 × 0.10 =
        ' 1000 and E6 = 11000.
        vData(0, 0) = 2002  'cell A6
        vData(0, 1) = 21  'cell B6
        vData(0, 2) = "=+B1" 'cell C6
        vData(0, 3) = "=+C6*$B$2" 'cell D6
        vData(0, 4) = "=+C6+D6" 'cell E6

        ' Row 7 chains on row 6: B7 = 22, C7 takes E6 = 11000, D7 = 1100 and E7 = 12100, so each
        ' later row grows the balance by the rate in B2.
        vData(1, 0) = "=+A6+1" 'cell A7
        vData(1, 1) = "=+B6+1" 'cell B7
        vData(1, 2) = "=+E6" 'cell C7
        ' B$2 anchors only the row, which is all a vertical copy needs; $B$2 in D6 anchors both,
        ' and row 6 is never copied.
        vData(1, 3) = "=+C7*B$2" 'cell D7
        vData(1, 4) = "=+C7+D7" 'cell E7
        i = oExcel.TwoDArrayToExcel(vData, 6, GardeVel.Excel.ColType.central_col)
        ' Rows 8 through 50 take row 7's relative formulas, so each reads the row above (C8 = E7,
        ' C9 = E8 and so on); the C6:E50 format and the B5:C50 chart below depend on this extent.
        i = oExcel.CopyRange("A7:E7", "A8:A50", , , False, False)
        ' B50 is the last filled row; its age is 21 + 44 = 65.
        i = oExcel.TextToExcelCellComments("Retire!", 50, GardeVel.Excel.ColType.values_col)
        ' B2 gets a percent format, so 0.10 shows as 10%.
        i = oExcel.SetCellFormats("B1", "$#,##0.00_)")
        i = oExcel.SetCellFormats("B2", "0%")
        i = oExcel.SetCellFormats("C6:E50", "$#,##0.00_)")
        i = oExcel.AdjustColumnWidths("A:E")

        'interactive report
        sRange = "D1:D1"
        ' D1 and D2 hold the title and instructions; sRange was reassigned above so the next five
        ' formatting calls target D1 only.
        i = oExcel.SingleLineTextToExcel("This Is My Interactive Report", 1, GardeVel.Excel.ColType.values3_col)
        i = oExcel.SetFontStyle(sRange, GardeVel.Excel.FontType.FontBold)
        i = oExcel.SetFontUnderline(sRange, GardeVel.Excel.UnderlineType.xlUnderlineStyleSingle)
        i = oExcel.SetFontSize(sRange, 12)
        i = oExcel.SetFontColor(sRange, RGB(0, 0, 255))
        i = oExcel.SetFont(sRange, "Sans Serif")
        i = oExcel.SingleLineTextToExcel("Change principal and interest rate (in red)", 2, GardeVel.Excel.ColType.values3_col)
        i = oExcel.SetFontColor("D2", RGB(0, 100, 0))

        ' B5:C50 includes the row-5 headings along with the Age and Principal columns.
        i = oExcel.CreateChart("B5:C50", GardeVel.Excel.ChartType.xl3DColumn, GardeVel.Excel.SeriesType.xlColumns, , 6, 6, "Sheet3", "Retirement Chart", "Age", "Principal")
        i = oExcel.ActivateWorksheet("Chart1")
        i = oExcel.SetPrintArea("A1:M50")
        i = oExcel.SetZoom(70)

        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Builds a pivot table from the worksheet range A9:C25 of sample2.xls and reports whether the
    ''' helper returned 1.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Dim vFields(0) As String
        Dim vColumns(0) As String
        Dim vData(0) As String

        vFields(0) = "Office"
        vColumns(0) = "Region"
        vData(0) = "Sales"

        i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", "Sheet3", True)

        ' The destination is in R1C1 notation: R1C5 is row 1, column 5, which is cell E1 on
        ' Sheet3; the three one-element arrays carry Office, Region and Sales.
        i = oExcel.CreatePivotTable("A9:C25", "Sheet3!R1C5", vFields, vColumns, vData, "MyPivotTable", True, True, True)
        If 1 = i Then
            MsgBox("Pivot table created.", MsgBoxStyle.SystemModal, "Pivot Table")
        Else
            MsgBox("Unable to create pivot table.", MsgBoxStyle.SystemModal, "Pivot Table")
        End If

        ' Excel is closed on both outcomes.
        oExcel.CloseExcel(False)
    End Sub

    ''' <summary>
    ''' Uses the same pivot layout as Button16, but the source rows come from the Sales table of
    ''' Author.mdb through an ODBC connection instead of a sheet range.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        Dim vFields(0) As String
        Dim vColumns(0) As String
        Dim vData(0) As String
        ' Two slots: index 0 carries the connection string and index 1 the SQL, in the order
        ' filled below.
        Dim vConnectionList(1) As String
        Dim sConnection, sSQL As String
        vFields(0) = "Office"
        vColumns(0) = "Region"
        vData(0) = "Sales"
        ' The ODBC; prefix marks an ODBC source, and DBQ gives the Access file path to the named
        ' driver.
        sConnection = "ODBC;DBQ=" & AppPath & "\Author.mdb;" & "Driver={Microsoft Access Driver (*.mdb)};"
        sSQL = "SELECT * FROM Sales;"

        vConnectionList(0) = sConnection
        vConnectionList(1) = sSQL

        i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", "Sheet3", True)
        i = oExcel.CreatePivotTableFromDB(vConnectionList, "Sheet3!R1C5", vFields, vColumns, vData, "MyDBPivotTable", True, True, True)
        If 1 = i Then
            MsgBox("Pivot table created.", MsgBoxStyle.SystemModal, "Pivot Table")
        Else
            MsgBox("Unable to create pivot table.", MsgBoxStyle.SystemModal, "Pivot Table")
        End If
        oExcel.CloseExcel(False)
    End Sub

    ''' <summary>
    ''' Builds test.doc from several sources in turn: one ADO recordset written three times with
    ''' different width and alignment settings, a 4×3 array, a block of cells from sample2.xls, a
    ''' one-dimensional list, and the same arrays flattened to text.
    ''' </summary>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        Dim sConnectionString As String
        Dim adoConn As New ADODB.Connection, adoRs As ADODB.Recordset
        ' Declared with room for three items but ReDim'd to five before first use; ReDim without
        ' Preserve discards the empty initial contents.
        Dim vCols(2)
        ' Four rows by three columns: row 0 holds the headings Employee, Age and Sex, and rows 1
        ' to 3 hold one person each.
        Dim vData(3, 2)
        Dim vTemp As Object
        Dim sAns As String

        'first, get some data from a database

        'use access database, let's get a recordset
        sConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\author.mdb;Persist Security Info=False"
        adoConn.Open(sConnectionString)
        ' The cursor location is set after Open but before Execute, so the recordset Execute
        ' returns is client-side; the SELECT aliases give the Word tables readable headings.
        adoConn.CursorLocation = CursorLocationEnum.adUseClient 'need client cursor to get counts
        'get some fields
        adoRs = adoConn.Execute("Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors")

        'write the data from the recordset to word.
        i = oExcel.TextToWord("This table was created from a recordset. Each column is a fixed width (130 pixels)", AppPath & "\test.doc", False, False, True, "Arial", 15, 15)
        ' The 130 argument is the fixed column width named in the heading text; the next two calls
        ' pass 0, paired with headings saying widths are calculated.
        i = oExcel.ADORecordsetToWord(adoRs, True, AppPath & "\test.doc", , , GardeVel.Excel.TableType.ware1_tbl, , "Verdana", 12, 10, GardeVel.Excel.ParagraphAlignType.center_pa, 130, True, True, False, True, True, True, False, False, False)
        If i <> 1 Then MsgBox("Unable to create document.")
        'let's write another table and let Word break the text properly.
        i = oExcel.InsertPageBreakInWord()
        i = oExcel.TextToWord("Same table with column widths automatically calculated.", AppPath & "\test.doc", False, False, True, "Arial", 15, 15)
        ' Same recordset and table style as above, differing in justify alignment, a width of 0
        ' and a last flag of True.
        i = oExcel.ADORecordsetToWord(adoRs, True, AppPath & "\test.doc", , , GardeVel.Excel.TableType.ware1_tbl, , "Verdana", 12, 10, GardeVel.Excel.ParagraphAlignType.justify_pa, 0, True, True, False, True, True, True, False, False, True)
        If i <> 1 Then MsgBox("Unable to create document.")

        'here's that word wrap issue again.  To accommodate for the column heading, WordOOCX substracts the width of the longest
        'word in the heading of each column from the overall page width available and allocates that width proportionally to the
        'columns.  This can result in words "breaking" badly in some tables.  In this case, the word "Published" in the first column 
        'has too much spacing between letters.
        i = oExcel.InsertPageBreakInWord()
        i = oExcel.TextToWord("Same table with column widths automatically calculated to fill entire page width.", AppPath & "\test.doc", False, False, True, "Arial", 15, 15)
        i = oExcel.ADORecordsetToWord(adoRs, True, AppPath & "\test.doc", , , GardeVel.Excel.TableType.ware1_tbl, , "Verdana", 12, 10, GardeVel.Excel.ParagraphAlignType.left_pa, 0, True, True, False, True, True, True, False, False, False)
        If i <> 1 Then MsgBox("Unable to create document.")

        ''that looks ok.  the footer, however, starts to make the table too wide.  So, we see that we'd better turn the footer off
        'next time.

        'close the recordset and connection
        i = oExcel.InsertPageBreakInWord()
        ' The recordset is closed only after all three Word tables have been written from it.
        adoRs.Close()
        adoConn.Close()
        adoRs = Nothing : adoConn = Nothing

        'write the data from a two dimensional array
        vData(0, 0) = "Employee" : vData(1, 0) = "John Stevens" : vData(2, 0) = "Kevin Jackson" : vData(3, 0) = "Susan Smith"
        ' The array is untyped, so numeric ages can sit beside string cells in the same table.
        vData(0, 1) = "Age" : vData(1, 1) = 28 : vData(2, 1) = 33 : vData(3, 1) = 52
        vData(0, 2) = "Sex" : vData(1, 2) = "M" : vData(2, 2) = "M" : vData(3, 2) = "F"

        i = oExcel.TextToWord("This table was created from a two dimensional array.", AppPath & "\test.doc", False, False, True, "Arial", 12, 15)
        i = oExcel.TwoDArrayToWord(vData, AppPath & "\test.doc", False, False, GardeVel.Excel.TableType.ware37_tbl, , "Courier", 8, 10, GardeVel.Excel.ParagraphAlignType.center_pa, 0, True, True, False, True, True, True, , , True)
        If i <> 1 Then MsgBox("Unable to create document.")

        'or, we could write text from an Excel workbook:
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", "Sheet1")
        ' vTemp starts as Nothing and is used below, so this call fills it with rows 12 through 18
        ' and columns B to D; Excel is closed before vTemp is written to Word.
        i = oExcel.ExcelToTwoDArray(vTemp, 12, GardeVel.Excel.ColType.values_col, 18, GardeVel.Excel.ColType.values3_col, False, , )
        oExcel.CloseExcel(False)
        i = oExcel.TextToWord("This table was created from an Excel workbook.", AppPath & "\test.doc", False, False, True, "Arial", 12, 15)
        i = oExcel.TwoDArrayToWord(vTemp, AppPath & "\test.doc", False, False, GardeVel.Excel.TableType.ware33_tbl, , "MS Sans Serif", 12, 10, GardeVel.Excel.ParagraphAlignType.center_pa, 0, True, True, False, True, True, , True, , True)

        ' Resized to indexes 0..4 for the five titles.
        ReDim vCols(4)
        vCols(0) = "The Wizard of Oz"
        vCols(1) = "Dirty Harry"
        vCols(2) = "Terminator"
        vCols(3) = "Star Wars"
        vCols(4) = "The Cable Guy"
        i = oExcel.TextToWord("This table was created from a one dimensional array.", AppPath & "\test.doc", False, False, True, "Arial", 12, 15)
        i = oExcel.OneDArrayToWord(vCols, AppPath & "\test.doc", False, False, GardeVel.Excel.TableType.ware9_tbl, , "MS Sans Serif", 12, 10, GardeVel.Excel.ParagraphAlignType.left_pa, 0, True, True, False, True, , , , , True)

        'you can write text stored in arrays to word:
        'NOTE:  when you write text to word, WordOOCX uses the current selection in the document
        'when it was saved.  Therefore, if Word is docked, tabbed, etc. on-screen when your application runs,
        'the formatting of the output may not be as expected.
        i = oExcel.TwoDArrayToText(vData, sAns, vbTab, vbCrLf)
        i = oExcel.TextToWord("Text from a two dimensional array.", AppPath & "\test.doc", False, False, True, "Arial", 12, 15)
        i = oExcel.TextToWord(sAns, AppPath & "\test.doc", False, False, False, "Arial", 10, 0)

        ' Cleared before reuse as the output of OneDArrayToText, once its tab-separated content
        ' has gone to Word.
        sAns = ""
        i = oExcel.OneDArrayToText(vCols, sAns, ", ", ".")
        i = oExcel.TextToWord("Text from a one dimensional array.", AppPath & "\test.doc", False, False, True, "Arial", 12, 15)
        ' The lead-in is added after the list is built; with ", " and "." passed as separators,
        ' the result reads as one sentence naming all five titles.
        sAns = "Some of my favorite movies are: " & sAns
        i = oExcel.TextToWord(sAns, AppPath & "\test.doc", False, False, False, "Arial", 10, 0)

        MsgBox("Document created.", MsgBoxStyle.OkOnly, "Document")
    End Sub

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        Dim sURL As String
        sURL = "www.fabrikam.example"
        ' Process.Start with a non-file string relies on the shell to resolve it, which for a web
        ' address normally opens the default browser.
        System.Diagnostics.Process.Start(sURL)
    End Sub

    Private Sub grpXLtoVB_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grpXLtoVB.Enter

    End Sub

    ''' <summary>
    ''' Builds a grouped freight report on sample1.xls: copies orders with freight over 65 into
    ''' sheet1, processes repeated company, employee and contact values, adds per-group counts and
    ''' statistics, borders them, formats currency columns and freezes the heading area.
    ''' </summary>
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        ' These four receive arrays of cell addresses from the Insert calls; they stay Object so
        ' they can be indexed late-bound below.
        Dim nMaxs, nMins, nStDevs, nAvgs As Object
        Dim cn As ADODB.Connection
        Dim sConnection As String
        Dim o As Object
        Dim rs As ADODB.Recordset
        Dim sSQL As String
        Dim iRet As Short
        Dim TotalRows As Integer

        cn = New ADODB.ConnectionClass
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        iRet = oExcel.OpenWorkbook(Me, AppPath & "\sample1.xls", "sheet1", , "excelocx", "excelocx", False)

        sConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\author.mdb;Persist Security Info=False"
        ' Screen updating stays off for the whole fill-and-format sequence and is restored only at
        ' the end, along with automatic calculation.
        oExcel.SetScreenUpdating(False)
        cn.Open(sConnection)
        cn.CursorLocation = CursorLocationEnum.adUseClient

        ' Columns land as A company, B order ID, C employee, D contact, E order date and F
        ' freight; ORDER BY 1,3 sorts by company and then employee, so equal values sit in
        ' adjacent rows for the duplicate and grouping steps.
        sSQL = "SELECT Customers.CompanyName, Orders.OrderID, Employees.LastName + ', ' + Employees.FirstName AS Employee, " & _
            "Customers.ContactName, Orders.OrderDate, Orders.Freight FROM Customers, Orders, Employees " & _
            "WHERE Customers.CustomerID = Orders.CustomerID AND Orders.EmployeeID = Employees.EmployeeID " & _
            "AND Orders.Freight > 65 " & _
            "ORDER BY 1,3;"

        rs = cn.Execute(sSQL)
        ' Manual calculation keeps the sheet from recalculating after every inserted formula until
        ' it is set back to automatic near the end.
        iRet = oExcel.SetCalculation(GardeVel.Excel.CalcType.xlCalculationManual)
        iRet = oExcel.ADORecordsetToExcel(rs, 1, GardeVel.Excel.ColType.central_col, GardeVel.Excel.DisplayType.xloNormal, True)

        rs.Close()
        cn.Close()
        rs = Nothing
        cn = Nothing

        ' The timer starts after the data load, so the reported time covers only the
        ' report-building steps.
        startTime = Now()
        Me.Refresh()

        ' The return value is kept as TotalRows and reused as the row limit for every later step,
        ' with 2000 as the bound for this first pass; o receives row numbers that the loop below
        ' turns into ranges such as A12:F12.
        TotalRows = oExcel.DeleteColumnDuplicates(2, GardeVel.Excel.ColType.central_col, 2000, True, True, True, o)
        iRet = oExcel.DeleteColumnDuplicates(2, GardeVel.Excel.ColType.values2_col, TotalRows, False)
        iRet = oExcel.DeleteColumnDuplicates(2, GardeVel.Excel.ColType.values3_col, TotalRows, False)

        iRet = oExcel.CreateGroups(2, 500, GardeVel.Excel.ColType.central_col, GardeVel.Excel.ColType.values5_col)
        ' The shared i serves as the loop counter, and the loop assumes o is zero-based.
        For i = 0 To UBound(o)
            iRet = oExcel.SetBorder("A" & o(i) & ":F" & o(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(0, 0, 255), GardeVel.Excel.LineStyleType.ContinuousBorder)
        Next i
        iRet = oExcel.InsertCounts(2, GardeVel.Excel.ColType.values_col, TotalRows, True)
        ' The offsets 2, 4, 6 and 8 given to the average, min, max and standard deviation calls
        ' line up with the currency columns formatted below: F is column 6, and 6 + 2 = 8 is H,
        ' followed by J, L and N.
        iRet = oExcel.InsertAverages(2, GardeVel.Excel.ColType.values5_col, TotalRows, True, , , , , 2, , nAvgs)
        iRet = oExcel.InsertMins(2, GardeVel.Excel.ColType.values5_col, TotalRows, True, , , , , 4, , nMins)
        iRet = oExcel.InsertMaxs(2, GardeVel.Excel.ColType.values5_col, TotalRows, True, , , , , 6, , nMaxs)
        iRet = oExcel.InsertStandardDeviations(2, GardeVel.Excel.ColType.values5_col, TotalRows, True, , , 8, nStDevs, False)
        iRet = oExcel.InsertSums(2, GardeVel.Excel.ColType.values5_col, TotalRows)

        ' Each collected address gets a red left-right border and bold type; the same two calls
        ' repeat for the mins, maxs and standard deviations.
        For i = 0 To UBound(nAvgs)
            iRet = oExcel.SetBorder(nAvgs(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(255, 0, 0), GardeVel.Excel.LineStyleType.ContinuousBorder)
            iRet = oExcel.SetFontStyle(nAvgs(i), GardeVel.Excel.FontType.FontBold)
        Next i
        For i = 0 To UBound(nMins)
            iRet = oExcel.SetBorder(nMins(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(255, 0, 0), GardeVel.Excel.LineStyleType.ContinuousBorder)
            iRet = oExcel.SetFontStyle(nMins(i), GardeVel.Excel.FontType.FontBold)
        Next i
        For i = 0 To UBound(nMaxs)
            iRet = oExcel.SetBorder(nMaxs(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(255, 0, 0), GardeVel.Excel.LineStyleType.ContinuousBorder)
            iRet = oExcel.SetFontStyle(nMaxs(i), GardeVel.Excel.FontType.FontBold)
        Next i
        For i = 0 To UBound(nStDevs)
            iRet = oExcel.SetBorder(nStDevs(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(255, 0, 0), GardeVel.Excel.LineStyleType.ContinuousBorder)
            iRet = oExcel.SetFontStyle(nStDevs(i), GardeVel.Excel.FontType.FontBold)
        Next i

        iRet = oExcel.SetCellFormats("F2:F1099", "$#,##0.00_)")
        iRet = oExcel.SetCellFormats("H2:H1099", "$#,##0.00_)")
        iRet = oExcel.SetCellFormats("J2:J1099", "$#,##0.00_)")
        iRet = oExcel.SetCellFormats("L2:L1099", "$#,##0.00_)")
        iRet = oExcel.SetCellFormats("N2:N1099", "$#,##0.00_)")

        iRet = oExcel.SetFontStyle("A1:F1", GardeVel.Excel.FontType.FontBold)
        iRet = oExcel.FreezePanes(2, GardeVel.Excel.ColType.central_col)
        iRet = oExcel.AdjustColumnWidths("A:N")

        iRet = oExcel.SetOrientation(GardeVel.Excel.OrientationType.xlPortrait)
        iRet = oExcel.SetCalculation(GardeVel.Excel.CalcType.xlAutomatic)
        oExcel.SetScreenUpdating(True)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Now().Subtract(startTime) is a TimeSpan, so its text appears in hours:minutes:seconds
        ' form.
        MsgBox("Report created!" & Chr(13) & Chr(10) & Now().Subtract(startTime).ToString() & " seconds")
    End Sub

    ''' <summary>
    ''' Runs the same query and load as Button20, then adds six summary columns G to L headed on row
    ''' 1, without switching screen updating off.
    ''' </summary>
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        Dim nMaxs, nMins, nStDevs, nAvgs, nEmpTots, nCompTots As Object
        Dim cn As ADODB.Connection
        Dim sConnection As String
        Dim rs As ADODB.Recordset
        Dim sSQL As String
        Dim iRet As Short
        Dim TotalRows As Integer

        cn = New ADODB.ConnectionClass
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        iRet = oExcel.OpenWorkbook(Me, AppPath & "\sample1.xls", "sheet1", , "excelocx", "excelocx", False)

        sConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\author.mdb;Persist Security Info=False"
        cn.Open(sConnection)
        cn.CursorLocation = CursorLocationEnum.adUseClient

        sSQL = "SELECT Customers.CompanyName, Orders.OrderID, Employees.LastName + ', ' + Employees.FirstName AS Employee, " & _
            "Customers.ContactName, Orders.OrderDate, Orders.Freight FROM Customers, Orders, Employees " & _
            "WHERE Customers.CustomerID = Orders.CustomerID AND Orders.EmployeeID = Employees.EmployeeID " & _
            "AND Orders.Freight > 65 " & _
            "ORDER BY 1,3;"

        rs = cn.Execute(sSQL)
        iRet = oExcel.SetCalculation(GardeVel.Excel.CalcType.xlCalculationManual)
        iRet = oExcel.ADORecordsetToExcel(rs, 1, GardeVel.Excel.ColType.central_col, GardeVel.Excel.DisplayType.xloNormal, True)

        rs.Close()
        cn.Close()
        rs = Nothing
        cn = Nothing
        Me.Refresh()
        startTime = Now()
        ' values6_col to values11_col are columns G to L, the six columns after freight in F; the
        ' F2:L832 format below covers them.
        iRet = oExcel.SingleLineTextToExcel("Emp Tot", 1, GardeVel.Excel.ColType.values6_col)
        iRet = oExcel.SingleLineTextToExcel("Comp Tot", 1, GardeVel.Excel.ColType.values7_col)
        iRet = oExcel.SingleLineTextToExcel("Comp Avg", 1, GardeVel.Excel.ColType.values8_col)
        iRet = oExcel.SingleLineTextToExcel("Comp Max", 1, GardeVel.Excel.ColType.values9_col)
        iRet = oExcel.SingleLineTextToExcel("Comp Min", 1, GardeVel.Excel.ColType.values10_col)
        iRet = oExcel.SingleLineTextToExcel("Comp StDev", 1, GardeVel.Excel.ColType.values11_col)
        ' The fourth argument selects the output column as an offset from F: 1 puts employee
        ' totals, grouped on column C, in G, and 2 to 6 put company total, average, max, min and
        ' standard deviation, grouped on column A, in H to L.
        iRet = oExcel.InsertSums2(2, GardeVel.Excel.ColType.values2_col, GardeVel.Excel.ColType.values5_col, 1, , , nEmpTots)
        iRet = oExcel.InsertSums2(2, GardeVel.Excel.ColType.central_col, GardeVel.Excel.ColType.values5_col, 2, , , nCompTots)
        iRet = oExcel.InsertAverages2(2, GardeVel.Excel.ColType.central_col, GardeVel.Excel.ColType.values5_col, 3, , , nAvgs)
        iRet = oExcel.InsertMaxs2(2, GardeVel.Excel.ColType.central_col, GardeVel.Excel.ColType.values5_col, 4, , , nMaxs)
        iRet = oExcel.InsertMins2(2, GardeVel.Excel.ColType.central_col, GardeVel.Excel.ColType.values5_col, 5, , , nMins)
        iRet = oExcel.InsertStandardDeviations2(2, GardeVel.Excel.ColType.central_col, GardeVel.Excel.ColType.values5_col, 6, , nStDevs)


        ' Each collected address gets a red border, with the extra argument 2, and bold type, once
        ' per statistic list.
        For i = 0 To UBound(nEmpTots)
            iRet = oExcel.SetBorder(nEmpTots(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(255, 0, 0), GardeVel.Excel.LineStyleType.ContinuousBorder, 2)
            iRet = oExcel.SetFontStyle(nEmpTots(i), GardeVel.Excel.FontType.FontBold)
        Next i
        For i = 0 To UBound(nCompTots)
            iRet = oExcel.SetBorder(nCompTots(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(255, 0, 0), GardeVel.Excel.LineStyleType.ContinuousBorder, 2)
            iRet = oExcel.SetFontStyle(nCompTots(i), GardeVel.Excel.FontType.FontBold)
        Next i
        For i = 0 To UBound(nAvgs)
            iRet = oExcel.SetBorder(nAvgs(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(255, 0, 0), GardeVel.Excel.LineStyleType.ContinuousBorder, 2)
            iRet = oExcel.SetFontStyle(nAvgs(i), GardeVel.Excel.FontType.FontBold)
        Next i
        For i = 0 To UBound(nMins)
            iRet = oExcel.SetBorder(nMins(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(255, 0, 0), GardeVel.Excel.LineStyleType.ContinuousBorder, 2)
            iRet = oExcel.SetFontStyle(nMins(i), GardeVel.Excel.FontType.FontBold)
        Next i
        For i = 0 To UBound(nMaxs)
            iRet = oExcel.SetBorder(nMaxs(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(255, 0, 0), GardeVel.Excel.LineStyleType.ContinuousBorder, 2)
            iRet = oExcel.SetFontStyle(nMaxs(i), GardeVel.Excel.FontType.FontBold)
        Next i
        For i = 0 To UBound(nStDevs)
            iRet = oExcel.SetBorder(nStDevs(i), GardeVel.Excel.BorderType.LeftRightBorder, RGB(255, 0, 0), GardeVel.Excel.LineStyleType.ContinuousBorder, 2)
            iRet = oExcel.SetFontStyle(nStDevs(i), GardeVel.Excel.FontType.FontBold)
        Next i

        ' Duplicate processing runs only after the grouped calls above, so those calls work
        ' against the full names in A and C.
        TotalRows = oExcel.DeleteColumnDuplicates(2, GardeVel.Excel.ColType.central_col, 1000)
        iRet = oExcel.DeleteColumnDuplicates(2, GardeVel.Excel.ColType.values2_col, TotalRows, False)
        iRet = oExcel.DeleteColumnDuplicates(2, GardeVel.Excel.ColType.values3_col, TotalRows, False)
        ' Row 832 matches the fixed data range that Button22 uses for the same query family.
        iRet = oExcel.SetCellFormats("F2:L832", "$#,##0.00_)")
        iRet = oExcel.SetFontStyle("A1:L1", GardeVel.Excel.FontType.FontBold)
        iRet = oExcel.FreezePanes(2, GardeVel.Excel.ColType.central_col)
        iRet = oExcel.AdjustColumnWidths("A:L")
        iRet = oExcel.SetOrientation(GardeVel.Excel.OrientationType.xlPortrait)
        iRet = oExcel.SetCalculation(GardeVel.Excel.CalcType.xlAutomatic)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox("Report created!" & Chr(13) & Chr(10) & Now().Subtract(startTime).ToString() & " seconds")
    End Sub

    ''' <summary>
    ''' Loads every order without the freight filter, writes a colour key in column H, highlights
    ''' per-company maximum and minimum freight and the column-wide extremes in F, then shows the
    ''' collected cell addresses.
    ''' </summary>
    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        Dim cn As ADODB.Connection
        Dim sConnection As String
        Dim rs As ADODB.Recordset
        Dim TotalRows As Integer
        Dim sSQL As String
        Dim iRet As Short
        ' vMaxs and vMins receive arrays of highlighted cell addresses, which are shown in the
        ' message boxes at the end.
        Dim vMaxs, vMins As Object

        cn = New ADODB.ConnectionClass
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        iRet = oExcel.OpenWorkbook(Me, AppPath & "\sample1.xls", "sheet1", , "excelocx", "excelocx", False)

        sConnection = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\author.mdb;Persist Security Info=False"
        cn.Open(sConnection)
        cn.CursorLocation = CursorLocationEnum.adUseClient

        ' This query has no Freight > 65 condition, so the sheet gets every order; rows 2 to 831
        ' are the fixed range used for the column-wide highlights.
        sSQL = "SELECT Customers.CompanyName, Orders.OrderID, Employees.LastName + ', ' + Employees.FirstName AS Employee, " & _
            "Customers.ContactName, Orders.OrderDate, Orders.Freight FROM Customers, Orders, Employees " & _
            "WHERE Customers.CustomerID = Orders.CustomerID AND Orders.EmployeeID = Employees.EmployeeID " & _
            "ORDER BY 1,3;"

        rs = cn.Execute(sSQL)
        iRet = oExcel.SetCalculation(GardeVel.Excel.CalcType.xlCalculationManual)
        iRet = oExcel.ADORecordsetToExcel(rs, 1, GardeVel.Excel.ColType.central_col, GardeVel.Excel.DisplayType.xloNormal, True)
        rs.Close()
        cn.Close()
        rs = Nothing
        cn = Nothing

        startTime = Now()
        Me.Refresh()

        ' values7_col is column H, two past freight in F, so the key sits at H1, H3 and H4 beside
        ' the data.
        iRet = oExcel.SingleLineTextToExcel("Key:", 1, GardeVel.Excel.ColType.values7_col)
        iRet = oExcel.SingleLineTextToExcel("Max", 3, GardeVel.Excel.ColType.values7_col)
        ' The key pairs a fill colour with a contrasting font colour: H3 has a red fill and green
        ' text, and H4 has a green fill and red text.
        iRet = oExcel.SetColor("H3", RGB(255, 0, 0))
        iRet = oExcel.SetFontColor("H3", RGB(0, 255, 0))
        iRet = oExcel.SingleLineTextToExcel("Min", 4, GardeVel.Excel.ColType.values7_col)
        iRet = oExcel.SetColor("H4", RGB(0, 255, 0))
        iRet = oExcel.SetFontColor("H4", RGB(255, 0, 0))

        'In this example, we highlight the max and min values for a given customer, as well
        'as max freight amounts for particular employees
        iRet = oExcel.HighlightMaxs(2, GardeVel.Excel.ColType.central_col, GardeVel.Excel.ColType.values5_col, , RGB(0, 255, 0), RGB(255, 0, 0), vMaxs)
        ' Both calls use central_col (company in A) as the group column and values5_col (freight
        ' in F) as the value column, with fill and font colours passed as RGB pairs.
        iRet = oExcel.HighlightMins(2, GardeVel.Excel.ColType.central_col, GardeVel.Excel.ColType.values5_col, , RGB(255, 0, 0), RGB(0, 255, 0), vMins)

        'let's try hightighting the max freight for each employee in a different way
        iRet = oExcel.HighlightMinInCol(2, 831, GardeVel.Excel.ColType.values5_col, , RGB(0, 0, 0), RGB(0, 0, 255))
        'this is a second way of doing it:
        iRet = oExcel.HighlightMaxInCol(2, 831, GardeVel.Excel.ColType.values5_col, , RGB(0, 0, 255), RGB(0, 255, 0))

        ' Duplicate processing again runs last, after every highlight call has read the full
        ' company column.
        TotalRows = oExcel.DeleteColumnDuplicates(2, GardeVel.Excel.ColType.central_col, 1000)
        iRet = oExcel.DeleteColumnDuplicates(2, GardeVel.Excel.ColType.values2_col, TotalRows, False)
        iRet = oExcel.DeleteColumnDuplicates(2, GardeVel.Excel.ColType.values3_col, TotalRows, False)

        iRet = oExcel.SetCellFormats("F2:F832", "$#,##0.00_)")
        iRet = oExcel.SetFontStyle("A1:H1", GardeVel.Excel.FontType.FontBold)
        iRet = oExcel.FreezePanes(2, GardeVel.Excel.ColType.central_col)
        iRet = oExcel.AdjustColumnWidths("A:H")
        iRet = oExcel.SetOrientation(GardeVel.Excel.OrientationType.xlPortrait)
        iRet = oExcel.SetCalculation(GardeVel.Excel.CalcType.xlAutomatic)
        Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox("Report created!" & Chr(13) & Chr(10) & Now().Subtract(startTime).ToString() & " seconds")

        ' Each address is followed by a comma, including the last one.
        Dim s As String
        s = ""
        ' LBound is used here, so the loop follows whatever lower bound the returned arrays have.
        For i = LBound(vMaxs) To UBound(vMaxs)
            s = s & vMaxs(i) & ","
        Next i
        MsgBox(s, MsgBoxStyle.OkOnly, "Max Cells")
        s = ""
        For i = LBound(vMins) To UBound(vMins)
            s = s & vMins(i) & ","
        Next i
        MsgBox(s, MsgBoxStyle.OkOnly, "Min Cells")
    End Sub

    ''' <summary>
    ''' Exports A1:E10 of sheet1 from sample2.xls to file.htm, optionally interactive, and opens the
    ''' result in its associated program when the helper returns 1.
    ''' </summary>
    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        ' This local i hides the shared i.
        Dim i As Short
        Dim bInteractive As Boolean
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", 1)
        ' bInteractive keeps its default False unless the user answers Yes, so choosing No gives a
        ' static page.
        If MsgBox("Add Interactivity?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, _
            "Interactivity requires MS Office Web Components") = MsgBoxResult.Yes Then
            bInteractive = True
        End If
        i = oExcel.CreateHTMLfromSheet(AppPath & "\file.htm", "sheet1", "a1:e10", "My HTML File", bInteractive)
        ' Only a return of exactly 1 opens the file; Process.Start on the .htm path lets the shell
        ' choose the program.
        If i = 1 Then
            System.Diagnostics.Process.Start(AppPath & "\file.htm")
        Else
            MsgBox("Unable to create HTML file.", MsgBoxStyle.Exclamation)
        End If
        ' The workbook and then Excel are closed on both outcomes.
        oExcel.CloseWorkbook(False)
        oExcel.CloseExcel(False)
    End Sub
End Class
