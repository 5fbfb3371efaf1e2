' A demonstration form that drives a spreadsheet helper object, oExcel, with one button per
' operation: converting dictionaries, collections, arrays, text files, XML files and database
' results, searching and highlighting cells, formatting ranges, and managing worksheets. Load
' opens sample2.xls at Sheet1 and Closed calls CloseExcel, so every button handler assumes that
' workbook is open. Most handlers record startTime, make one oExcel call and put the elapsed
' TimeSpan in StatusBar1. Handlers that read data back check the return code, using 1 for success
' in most of them, before showing the results in message boxes.
Imports GardeVel

Partial Public Class frmMisc
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the elapsed time of the last timed call. TimeSpan.ToString prints a value such as
    ''' "00:00:00.2500000", and the handlers add " seconds" after it.
    ''' </summary>
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar

    ''' <summary>
    ''' InitializeComponent runs after the base constructor because it creates the controls that the
    ''' Handles clauses in this class bind to.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Sends a four-entry dictionary to DictionaryToArray and lists the two-dimensional array it
    ''' fills, one row per line with cells separated by " | ".
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim myDictionary As New MyDictionary
        Dim items
        Dim rows As Integer
        Dim cols As Integer

        myDictionary.Add("Key1", "Item1")
        myDictionary.Add("Key2", "Item2")
        myDictionary.Add("Key3", "Item3")
        myDictionary.Add("Key4", "Item4")

        startTime = Now()
        ' The items variable is declared without a type, so it is Object, and DictionaryToArray
        ' can fill it with an array of any shape.
        rows = oExcel.DictionaryToArray(myDictionary, items, True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        myDictionary = Nothing

        ' A return of 1 is treated as success. The rows variable is then reused as the outer loop
        ' counter, so its original value is lost after this test.
        If rows = 1 Then
            Dim msg As String = ""
            For rows = 0 To UBound(items, 1)
                For cols = 0 To UBound(items, 2)
                    msg = msg & items(rows, cols) & "  |  "
                Next
                msg = msg & ControlChars.CrLf
            Next
            ' The title counts rows from the upper bound. For example, if the first dimension runs
            ' 0 to 3, UBound is 3 and the title reads "4 Array Items".
            MsgBox(msg, MsgBoxStyle.OkOnly, UBound(items, 1) + 1 & " Array Items")
        End If
    End Sub


    ''' <summary>
    ''' Runs before any button can be clicked and opens sample2.xls from AppPath at Sheet1, with the
    ''' form passed as the owner. Every other handler depends on this workbook being open.
    ''' </summary>
    Private Sub frmMisc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        i = oExcel.OpenWorkbook(Me, AppPath & "\sample2.xls", "Sheet1", False, "", "", False)
    End Sub

    Private Sub frmMisc_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closes the spreadsheet session opened in Load, so no other handler should be used after
        ' the form has closed.
        oExcel.CloseExcel(False)
    End Sub

    ''' <summary>
    ''' Writes the same four key/item pairs as Button1, this time to the sheet instead of to an
    ''' array.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        Dim myDictionary As New MyDictionary

        myDictionary.Add("Key1", "Item1")
        myDictionary.Add("Key2", "Item2")
        myDictionary.Add("Key3", "Item3")
        myDictionary.Add("Key4", "Item4")

        startTime = Now()
        i = oExcel.DictionaryToExcel(myDictionary, 7, Excel.ColType.ctLabel, Excel.DisplayType.dNone, True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        myDictionary = Nothing

    End Sub

    ''' <summary>
    ''' Reads sheet data into a VB Collection and lists each item on its own line.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim myCollection As New Collection
        Dim collCount As Integer

        startTime = Now()
        collCount = oExcel.ExcelToCollection(myCollection, 23, Excel.ColType.ctAlpha, 30, True, False, False)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If collCount = 1 Then
            Dim i As Integer
            Dim msg As String
            ' VB Collections are 1-based, so the loop runs from 1 to Count. The msg variable
            ' starts as Nothing, and concatenation treats Nothing as an empty string.
            For i = 1 To myCollection.Count()
                msg = msg & myCollection.Item(i) & ControlChars.CrLf
            Next
            myCollection = Nothing
            MsgBox(msg, MsgBoxStyle.OkOnly, "Collection Items")
        End If
    End Sub

    ''' <summary>
    ''' Reads sheet data into a dictionary and shows it as one "Key: k, Item: v" line per entry.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim myDictionary As New MyDictionary

        Dim resultCount As Integer
        Dim items() As String

        startTime = Now()
        resultCount = oExcel.ExcelToDictionary(myDictionary, 23, Excel.ColType.ctAlpha, 30, True, False, False)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If resultCount = 1 Then

            resultCount = 0

            Dim key, item

            ' ReDim Preserve grows the array by one slot for each key, so it ends with exactly
            ' Count elements.
            For Each key In myDictionary.Keys()
                ReDim Preserve items(0 To resultCount)
                items(resultCount) = "Key: " & key
                resultCount = resultCount + 1
            Next key

            resultCount = 0

            ' Pairs the nth value with the nth key by index, so it relies on Keys and Values
            ' enumerating in the same order.
            For Each item In myDictionary.Values
                items(resultCount) = items(resultCount) & ", Item: " & item
                resultCount = resultCount + 1
            Next item

            Dim msg As String

            For resultCount = 0 To myDictionary.Count - 1
                msg = msg & items(resultCount) & ControlChars.CrLf
            Next

            myDictionary = Nothing

            MsgBox(msg, MsgBoxStyle.OkOnly, "Dictionary Items")

        End If
    End Sub

    ''' <summary>
    ''' Highlights every cell in A1:D6 that contains "EA", lists their addresses, and then calls the
    ''' same search again with no pattern to remove the highlight.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim text As String = "EA"
        Dim addrArray
        Dim msg As String
        Dim i As Integer

        startTime = Now()

        i = oExcel.FindInRangeAndHighlight("A1:D6", text, addrArray, False, Excel.PatternType.xlPatternGray16, Excel.CellDataType.xlValues, Excel.CellPartType.xlPart)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        ' A positive return is the count of highlighted cells, and -4 is handled as "not found".
        ' Any other value is reported as an error.
        If i > 0 Then

            MsgBox("Text '" & text & "' found. " & i & " cells highlighted.")

            Dim addr As Integer
            msg = ""
            ' LBound and UBound are used rather than 0 and Count, so the loop works whatever base
            ' the address array has.
            For addr = LBound(addrArray) To UBound(addrArray)
                msg = msg & addrArray(addr) & ControlChars.CrLf
            Next
            MsgBox(msg, MsgBoxStyle.OkOnly, "Highlighted Cells")

            'set highlights back to what they were before finding text
            addr = oExcel.FindInRangeAndHighlight("A1:D6", text, addrArray, False, Excel.PatternType.xlPatternNone, Excel.CellDataType.xlValues, Excel.CellPartType.xlPart)

        ElseIf i = -4 Then
            MsgBox("Text '" & text & "' not found.")
        Else
            MsgBox("An error has occurred.")
        End If

    End Sub

    ''' <summary>
    ''' Replaces "EA" with "XX" in A1:D6 and lists the changed addresses. Here a return of 0, not
    ''' -4, is treated as "not found".
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim text As String = "EA"
        Dim newText As String = "XX"
        Dim addrArray
        Dim msg As String

        startTime = Now()
        i = oExcel.FindInRangeAndReplace("A1:D6", text, newText, addrArray, False, Excel.CellDataType.xlValues, Excel.CellPartType.xlPart, False, Excel.PatternType.xlPatternGray25)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i > 0 Then

            MsgBox("Text '" & text & "' found. " & i & " cells data replaced.")

            msg = ""
            ' The shared i is reused as the loop index, which overwrites the replacement count it
            ' held.
            For i = LBound(addrArray) To UBound(addrArray)
                msg = msg & addrArray(i) & ControlChars.CrLf
            Next
            MsgBox(msg, MsgBoxStyle.OkOnly, "Replaced Cells")

        ElseIf i = 0 Then
            MsgBox("Text '" & text & "' not found.")
        Else
            MsgBox("An error has occurred.")
        End If

    End Sub

    ''' <summary>
    ''' Works like Button5 but searches the whole active worksheet instead of a fixed range. It also
    ''' handles -4 as "not found".
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        Dim text As String = "EA"
        Dim addrArray
        Dim msg As String

        startTime = Now()

        i = oExcel.FindInWorksheetAndHighlight(text, addrArray, False, Excel.PatternType.xlPatternGray16, Excel.CellDataType.xlValues, Excel.CellPartType.xlPart)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i > 0 Then

            MsgBox("Text '" & text & "' found. " & i & " cells highlighted.")

            msg = ""
            For i = LBound(addrArray) To UBound(addrArray)
                msg = msg & addrArray(i) & ControlChars.CrLf
            Next

            MsgBox(msg, MsgBoxStyle.OkOnly, "Highlighted Cells")

            'set highlights back to what they were before finding text
            i = oExcel.FindInWorksheetAndHighlight(text, addrArray, False, Excel.PatternType.xlPatternNone, Excel.CellDataType.xlValues, Excel.CellPartType.xlPart)

        ElseIf i = -4 Then
            MsgBox("Text '" & text & "' not found.")
        Else
            MsgBox("An error has occurred.")
        End If

    End Sub

    ''' <summary>
    ''' Whole-worksheet version of Button6. In this handler a return of -3 is the one treated as
    ''' "not found".
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        Dim text As String = "EA"
        Dim newText As String = "XX"
        Dim addrArray
        Dim msg As String

        startTime = Now()
        i = oExcel.FindInWorksheetAndReplace(text, newText, addrArray, False, Excel.CellDataType.xlValues, Excel.CellPartType.xlPart, False, Excel.PatternType.xlPatternGray25)

        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i > 0 Then

            MsgBox("Text '" & text & "' found. " & i & " cells data replaced.")

            msg = ""
            For i = LBound(addrArray) To UBound(addrArray)
                msg = msg & addrArray(i) & ControlChars.CrLf
            Next

            MsgBox(msg, MsgBoxStyle.OkOnly, "Replaced Cells")

        ElseIf i = -3 Then
            MsgBox("Text '" & text & "' not found.")
        Else
            MsgBox("An error has occurred.")
        End If
    End Sub

    ''' <summary>
    ''' Sets frozen panes from a row number and a column, each given with its column-type flag.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        i = oExcel.FreezePanes(5, Excel.ColType.ctNumeric, 0, Excel.ColType.ctAlpha)
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        i = oExcel.UnfreezePanes()
    End Sub

    ''' <summary>
    ''' Loads portfolio.xml into a two-dimensional array and shows each row as comma-separated
    ''' values. It does not check the return code before looping.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        startTime = Now()
        Dim xmlArray
        i = oExcel.XMLFileToArray(AppPath & "\portfolio.xml", xmlArray, True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        Dim col As Integer
        Dim msg As String
        For i = 0 To UBound(xmlArray, 1)
            For col = 0 To UBound(xmlArray, 2)
                msg = msg & xmlArray(i, col) & ","
            Next
            msg = msg & ControlChars.CrLf
        Next

        MsgBox(msg, MsgBoxStyle.OkOnly, "Array Items")

    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' Shows the raw return value of IsExcelUp directly in a message box.
        MsgBox(oExcel.IsExcelUp())
    End Sub

    ''' <summary>
    ''' Writes a three-entry Collection to the sheet.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click

        Dim myCollection As New Collection

        ' The VB Collection.Add signature is (Item, Key), so the cities are the keys and the
        ' numbers are the items. Adding a duplicate city would throw.
        myCollection.Add(76, "Atlanta")
        myCollection.Add(85, "Miami")
        myCollection.Add(66, "Seattle")

        startTime = Now()
        i = oExcel.CollectionToExcel(myCollection, 7, Excel.ColType.ctLabel, Excel.DirectionType.dNone)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        myCollection = Nothing

    End Sub

    ''' <summary>
    ''' Reads file.txt as comma-delimited text into a two-dimensional array and lists each row with
    ''' cells separated by " | ".
    ''' </summary>
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click

        'sort by first column
        Dim sortArray(1) As Object
        sortArray(0) = 1
        sortArray(1) = "asc"

        Dim col As Integer
        Dim chrText As String
        Dim fileArray

        startTime = Now()
        i = oExcel.TextFileToArray(AppPath & "\file.txt", fileArray, ",", False)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then

            chrText = ""
            For i = 0 To UBound(fileArray, 1)

                For col = 0 To UBound(fileArray, 2)
                    chrText = chrText & fileArray(i, col) & "  |  "
                Next


                chrText = chrText & ControlChars.CrLf
            Next i
            MsgBox(chrText, MsgBoxStyle.OkOnly, "Array Items")

        End If

    End Sub

    ''' <summary>
    ''' Writes the numbers 1 to 10 to OneD.csv and opens the file in Notepad if the call returns 1.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click

        ' arr(9) declares indices 0 through 9, which gives ten elements. Each element gets i + 1
        ' converted to a string, so arr(0) = "1" and arr(9) = "10".
        Dim arr(9) As String
        For i = LBound(arr) To UBound(arr)
            arr(i) = i + 1
        Next i

        startTime = Now()
        i = oExcel.OneDArrayToTextFile(arr, AppPath & "\OneD.csv", True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then
            ' The path is wrapped in doubled quotes so that a path containing spaces reaches
            ' Notepad as a single argument.
            Shell("notepad.exe """ & AppPath & "\OneD.csv""", AppWinStyle.NormalFocus)
        End If

    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        i = oExcel.CopyRange("K1:K5", "L1", Excel.PasteType.xlPasteAll, Excel.PasteSpecialOperation.xlPasteSpecialOperationNone, False, False, Nothing)
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click

        startTime = Now()
        ' The square-bracket aliases allow column names that contain spaces, and those aliases
        ' become the headings in the file.
        i = oExcel.ADODatabaseTableToTextFile("MyDSN", "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors", AppPath & "\Authors.csv", "", "", True, ",", False)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then
            Shell("notepad.exe """ & AppPath & "\Authors.csv""", AppWinStyle.NormalFocus)
        End If

    End Sub

    ''' <summary>
    ''' Opens an .mdb file through ADO, runs the author query, and writes the recordset to a
    ''' tab-delimited text file.
    ''' </summary>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click

        Dim dbConnection As New ADODB.Connection
        Dim dbrs As ADODB.Recordset

        Dim connStr As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & AppPath & "\author.mdb;Persist Security Info=False"

        dbConnection.Open(connStr, "", "", -1)
        ' CursorLocation is set after Open but before Execute, so the recordset returned by
        ' Execute uses a client-side cursor.
        dbConnection.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        dbrs = dbConnection.Execute("Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors")

        startTime = Now()
        i = oExcel.ADORecordsetToTextFile(dbrs, AppPath & "\authors.txt", True, vbTab, False)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        ' The recordset is closed before its connection, and both are released only after
        ' ADORecordsetToTextFile has finished reading from them.
        dbrs.Close()
        dbConnection.Close()
        dbrs = Nothing
        dbConnection = Nothing

        If i = 1 Then
            Shell("notepad.exe """ & AppPath & "\authors.txt""", AppWinStyle.NormalFocus)
        End If

    End Sub

    ''' <summary>
    ''' Fills an array numbered 1 onwards in row-major order and writes it to TwoD.csv.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click

        ' Bounds (10, 9) give 11 rows by 10 columns, so the counter runs from 1 to 110. For
        ' example, element (1, 0) gets 11 because row 0 uses values 1 to 10.
        Dim twoDArray(10, 9) As Object
        Dim counter As Integer = 1
        Dim col As Integer

        For i = LBound(twoDArray, 1) To UBound(twoDArray, 1)
            For col = LBound(twoDArray, 2) To UBound(twoDArray, 2)
                twoDArray(i, col) = counter
                counter = counter + 1
            Next
        Next i


        startTime = Now()
        i = oExcel.TwoDArrayToTextFile(twoDArray, AppPath & "\TwoD.csv", ",", True)
        StatusBar1.Text = Now.Subtract(startTime).ToString & " seconds"

        If i = 1 Then
            Shell("notepad.exe """ & AppPath & "\TwoD.csv""", AppWinStyle.NormalFocus)
        End If

    End Sub

    ''' <summary>
    ''' Gets range objects for H1 and I1 first, because SortRange needs them as its first and second
    ''' sort keys. It then sorts H12:I19 ascending on both keys.
    ''' </summary>
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click

        Dim range0
        Dim range1

        i = oExcel.GetRangeObject(range0, "H1")
        i = oExcel.GetRangeObject(range1, "I1")

        i = oExcel.SortRange("H12:I19", range0, Excel.SortOrderType.xlAscending, range1, Excel.SortOrderType.xlAscending)
    End Sub

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        ' Moves K1:K5 to start at M1, while Button16 copies the same cells to L1.
        i = oExcel.MoveRange("K1:K5", "M1", Excel.PasteType.xlPasteAll, Excel.PasteSpecialOperation.xlPasteSpecialOperationNone, False, False, Nothing)
    End Sub

    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        i = oExcel.SetFont("A1:A5", "Roman")
    End Sub

    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        ' RGB packs colours as red + green×256 + blue×65536, so RGB(0,255,0) is 65280, which is
        ' pure green.
        i = oExcel.SetFontColor("A1:A5", RGB(0, 255, 0))
    End Sub

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
        i = oExcel.SetBorders("A1:A5", RGB(255, 0, 0), Excel.LineStyleType.xlContinuous, Excel.WeightType.xlMedium)
    End Sub

    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        i = oExcel.SetBorder("A1:A5", Excel.BorderType.btOutsideTopLetfBottomRightBorders, RGB(255, 0, 0), Excel.LineStyleType.xlContinuous, Excel.WeightType.xlMedium)
    End Sub

    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click
        i = oExcel.SetColor("A1:A5", RGB(255, 0, 0))
    End Sub

    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click
        i = oExcel.SetFontSize("A1:A5", 12)
    End Sub

    Private Sub Button28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button28.Click
        i = oExcel.SetCalculation(Excel.CalcType.xlCalculationAutomatic, Nothing)
    End Sub

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        i = oExcel.ClearCells("A1:E5")
    End Sub

    Private Sub Button30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button30.Click
        i = oExcel.AddWorksheet("My New Sheet", Excel.InsertType.itBefore, Nothing)
    End Sub

    Private Sub Button31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button31.Click
        i = oExcel.InsertRow(4)
    End Sub

    Private Sub Button32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button32.Click
        i = oExcel.InsertColumn(Excel.ColType.ctDate)
    End Sub

    Private Sub Button33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button33.Click
        ' The two calls run in this order. NameWorksheet is then passed Nothing in place of a
        ' sheet argument.
        i = oExcel.ActivateWorksheet("Sheet2", False)
        i = oExcel.NameWorksheet("My Sheet", Nothing, False)
    End Sub

    Private Sub Button34_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button34.Click
        i = oExcel.ActivateWorkbook("sample2.xls", "Sheet3", False)
    End Sub

    Private Sub Button35_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button35.Click
        i = oExcel.CalculateWorkbook(Nothing)
    End Sub

    Private Sub Button36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button36.Click
        i = oExcel.CalculateWorksheet(Nothing)
    End Sub

    Private Sub Button37_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button37.Click
        ' A return of 1 means the range is empty. Any other value, including an error code, is
        ' reported as "contains data".
        If oExcel.IsEmptyRange(1, Excel.ColType.ctAlpha, 10, Excel.ColType.ctNumeric) = 1 Then
            MsgBox("Range is empty.")
        Else
            MsgBox("Range contains data.")
        End If
    End Sub

    Private Sub Button38_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button38.Click
        ' In this number format, positive values show as $1,234.50 and negative values show in red
        ' parentheses, so -3 becomes ($3.00). The "_)" pads positive values by the width of ")" so
        ' the digits line up with the negatives.
        i = oExcel.SetCellFormats("K1:K5", "$#,##0.00_);[Red]($#,##0.00)")
    End Sub

    Private Sub Button39_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button39.Click
        i = oExcel.RunWorkbookAutoMacro(Excel.MacroType.xlAutoOpen)
    End Sub

    Private Sub Button40_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button40.Click
        ' The address covers every row of columns A and B in the .xls grid, whose last row is
        ' 65536.
        i = oExcel.DeleteRange("A1:B65536")
    End Sub

End Class
