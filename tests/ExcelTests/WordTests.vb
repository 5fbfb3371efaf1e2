Imports GardeVel.Excel

''' <summary>The Word jobs: text, arrays and recordsets into Word documents, and page breaks.</summary>
Public Class WordTests

    Public Sub New()
        While WordRunning()
            OnUi(Sub() GardeVel.OfficeObjects.GetObject(, "Word.Application").Quit(False))
        End While
    End Sub

    Private Shared Function WordRunning() As Boolean
        Try
            Return OnUi(Function() GardeVel.OfficeObjects.GetObject(, "Word.Application")) IsNot Nothing
        Catch
            Return False
        End Try
    End Function

    ''' <summary>The running Word's active document as the stand-in saves it (to a new file); Word is then quit.</summary>
    Private Shared Function OpenDoc() As String
        Dim f = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".doc")
        OnUi(Sub()
                 Dim w = GardeVel.OfficeObjects.GetObject(, "Word.Application")
                 w.ActiveDocument.SaveAs(f)
                 w.Quit(False)
             End Sub)
        Return File.ReadAllText(f)
    End Function

    Private Shared Function Para(ByVal s As String, Optional ByVal align As Integer = 0, Optional ByVal bold As Integer = 0, Optional ByVal font As String = "Times New Roman", Optional ByVal size As Integer = 12, Optional ByVal after As Integer = 0) As String
        Return String.Join(vbTab, "p", "align=" & align, "bold=" & bold, "font=" & font, "size=" & size, "after=" & after, "outline=10", s) & vbLf
    End Function

    Private Shared Function Table(ByVal fmt As Integer, ParamArray rows() As String) As String
        Return "table" & vbTab & "format=" & fmt & vbLf & String.Concat(rows.Select(Function(r) "row" & vbTab & r & vbLf)) & "endtable" & vbLf
    End Function

    ''' <summary>A tiny SQLite database through the ADODB replacement, and a client-side recordset of its authors (none with blnEmpty).</summary>
    Private Shared Function Authors(Optional ByVal blnEmpty As Boolean = False) As ADODB.Recordset
        Dim f = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".mdb")
        File.WriteAllBytes(f, {})
        Dim cn As New ADODB.Connection
        cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & f)
        cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        cn.Execute("CREATE TABLE Authors (Name TEXT, Born INTEGER)")
        If Not blnEmpty Then cn.Execute("INSERT INTO Authors VALUES ('Ann', 1950), ('Bob', 1960)")
        Return cn.Execute("SELECT Name As [Author], Born From Authors")
    End Function

    ''' <summary>TextToWord appends a formatted paragraph to an existing document, saves it and quits Word.</summary>
    <Fact>
    Public Sub TextToWordAppendsFormattedParagraph()
        Dim f = FreshCopy("org.doc")
        Assert.Equal(1S, OnUi(Function() XL.TextToWord("Hello Word", f, True, True, True, "Arial", 15, 15, ParagraphAlignType.center_pa, OrientationType.xloOrientationLandscape)))
        Dim s = File.ReadAllText(f)
        Assert.StartsWith("WORDSTANDIN 1" & vbLf & "orientation" & vbTab & "1" & vbLf, s)
        Assert.Contains(vbTab & "Plant Manager" & vbLf & Para("Hello Word", 1, 1, "Arial", 15, 15) & Para(""), s)
        Assert.False(WordRunning())
    End Sub

    ''' <summary>TextToWord with no document name writes into a new document left open; a missing document gives -2.</summary>
    <Fact>
    Public Sub TextToWordNewOrMissingDocument()
        Assert.Equal(-2S, OnUi(Function() XL.TextToWord("x", Path.Combine(Scratch, "missing.doc"))))
        Assert.Equal(1S, OnUi(Function() XL.TextToWord("Fresh", "", True, False, intSize:=10, intSpaceAfter:=0)))
        Assert.Equal("WORDSTANDIN 1" & vbLf & "orientation" & vbTab & "0" & vbLf & Para("Fresh", size:=10) & Para(""), OpenDoc())
    End Sub

    ''' <summary>OneDArrayToWord puts the array in one table row after the document's text and saves it.</summary>
    <Fact>
    Public Sub OneDArrayToWordAddsOneRowTable()
        Dim f = FreshCopy("org.doc")
        Assert.Equal(1S, OnUi(Function() XL.OneDArrayToWord(New Object() {"Oz", "Harry", 3}, f, True, True, TableType.ware9_tbl)))
        Dim s = File.ReadAllText(f)
        Assert.Contains(vbTab & "Plant Manager" & vbLf & Table(9, "Oz" & vbTab & "Harry" & vbTab & "3"), s)
        Assert.False(WordRunning())
    End Sub

    ''' <summary>TwoDArrayToWord turns each array row into a table row of a new landscape document.</summary>
    <Fact>
    Public Sub TwoDArrayToWordAddsTableRowByRow()
        Dim a(,) As Object = {{"Employee", "Age"}, {"John", 28}, {"Susan", 52}}
        Assert.Equal(1S, OnUi(Function() XL.TwoDArrayToWord(a, "", intTableType:=TableType.ware37_tbl, intPageOrientation:=OrientationType.xloOrientationLandscape)))
        Assert.Equal("WORDSTANDIN 1" & vbLf & "orientation" & vbTab & "1" & vbLf & Table(37, "Employee" & vbTab & "Age", "John" & vbTab & "28", "Susan" & vbTab & "52") & Para(""), OpenDoc())
    End Sub

    ''' <summary>The array jobs give -2 for an undimensioned array and -3 for a missing document, leaving the document as it was.</summary>
    <Fact>
    Public Sub ArrayToWordRejectsUndimensionedArrayAndMissingDocument()
        Dim f = FreshCopy("test.doc"), one() As Object = Nothing, two(,) As Object = Nothing
        Assert.Equal(-2S, OnUi(Function() XL.OneDArrayToWord(one, f, True)))
        Assert.Equal(-2S, OnUi(Function() XL.TwoDArrayToWord(two, f, True)))
        Assert.Equal(-3S, OnUi(Function() XL.OneDArrayToWord(New Object() {"a"}, Path.Combine(Scratch, "missing.doc"))))
        Assert.Equal(-3S, OnUi(Function() XL.TwoDArrayToWord(New Object(,) {{"a"}}, Path.Combine(Scratch, "missing.doc"))))
        Assert.Equal("WORDSTANDIN 1", File.ReadAllText(f).Trim())
    End Sub

    ''' <summary>ADORecordsetToWord writes the field names and records as a table, saves, and leaves the recordset at its first record.</summary>
    <Fact>
    Public Sub ADORecordsetToWordAddsTableWithHeadings()
        Dim f = FreshCopy("test.doc"), rs = Authors()
        Assert.Equal(1S, OnUi(Function() XL.ADORecordsetToWord(rs, True, f, True, True, TableType.ware1_tbl)))
        Assert.Equal("WORDSTANDIN 1" & vbLf & "orientation" & vbTab & "0" & vbLf & Table(1, "Author" & vbTab & "Born", "Ann" & vbTab & "1950", "Bob" & vbTab & "1960") & Para(""), File.ReadAllText(f))
        Assert.Equal("Ann", rs(0).Value)
    End Sub

    ''' <summary>Without headings only the records go in (into a new document); an empty recordset gives -2.</summary>
    <Fact>
    Public Sub ADORecordsetToWordWithoutHeadingsOrRecords()
        Assert.Equal(-2S, OnUi(Function() XL.ADORecordsetToWord(Authors(True), True)))
        Assert.Equal(1S, OnUi(Function() XL.ADORecordsetToWord(Authors(), False)))
        Assert.Contains(Table(8, "Ann" & vbTab & "1950", "Bob" & vbTab & "1960"), OpenDoc())
    End Sub

    ''' <summary>InsertPageBreakInWord breaks the page after the active document's text; with no document open it gives -2.</summary>
    <Fact>
    Public Sub InsertPageBreakInWordBetweenParagraphs()
        Assert.Equal(-2S, OnUi(Function() XL.InsertPageBreakInWord()))
        Dim f = FreshCopy("test.doc")
        Assert.Equal(1S, OnUi(Function() XL.TextToWord("One", f)))
        Assert.Equal(1S, OnUi(Function() XL.InsertPageBreakInWord()))
        Assert.Equal(1S, OnUi(Function() XL.TextToWord("Two", f, True, True)))
        Assert.Contains(Para("One", after:=10) & "pagebreak" & vbLf & Para("") & Para("Two", after:=10) & Para(""), File.ReadAllText(f))
    End Sub

End Class
