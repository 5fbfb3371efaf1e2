Imports System.Text.RegularExpressions

''' <summary>The ADO jobs through the ADODB replacement, on a tiny SQLite database (DSN TestDSN) and XML file each test makes.</summary>
Public Class DatabaseTests
    ''' <summary>
    ''' The aliases rename and reorder the columns (ID, birth year, author), and the tests expect
    ''' the aliases, spaces included, as headings.
    ''' </summary>
    Private Const Pick As String = "Select AU_ID As [ID Number], [Year Born] As [Birth Date], Author As [Author Name] From Authors"
    ''' <summary>
    ''' The three seed rows in GetString form: fields separated by "," and each row ending with ";".
    ''' </summary>
    Private Const All3 As String = "1,Ann,1950;2,Bob,1960;3,Cy,1970;"
    ''' <summary>
    ''' Selects a Null column and a literal holding double quotes, for checking how empty and quoted
    ''' values are written.
    ''' </summary>
    Private Const Said As String = "Select Author, Null As Note, 'say ""hi""' As Said From Authors Where AU_ID = 1"
    ''' <summary>
    ''' The expected line for Said: Ann quoted, "" for Null, and the inner quotes doubled.
    ''' </summary>
    Private Const SaidLine As String = """Ann"","""",""say """"hi"""""""

    Private Shared Function NewDb() As String
        Dim f = Path.Combine(Scratch, Guid.NewGuid().ToString("N") & ".db")
        ' An empty file is created at the path before the connection opens it.
        File.WriteAllBytes(f, New Byte() {})
        Dim cn As New ADODB.Connection
        cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & f & ";Persist Security Info=False")
        cn.Execute("CREATE TABLE Authors (AU_ID INTEGER, Author TEXT, [Year Born] INTEGER)")
        cn.Execute("INSERT INTO Authors VALUES (1, 'Ann', 1950), (2, 'Bob', 1960), (3, 'Cy', 1970)")
        cn.Close()
        ' The ini file defines a TestDSN section that points at this database, and ODBCINI is set
        ' to it. Because the variable is process-wide, each NewDb call repoints TestDSN to the
        ' newest database.
        File.WriteAllText(f & ".ini", "[TestDSN]" & vbLf & "Driver=SQLite3" & vbLf & "Database=" & f & vbLf)
        Environment.SetEnvironmentVariable("ODBCINI", f & ".ini")
        Return f
    End Function

    Private Shared Function Query(ByVal strDb As String, ByVal strSQL As String) As ADODB.Recordset
        Dim cn As New ADODB.Connection
        cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & strDb & ";Persist Security Info=False")
        ' The client cursor location is set before Execute so the returned recordset is opened
        ' with it. The connection is left open along with that recordset.
        cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        Return cn.Execute(strSQL)
    End Function

    Private Shared Function Rows(ByVal strDb As String) As String
        ' Format 2 with -1 takes every row, joining fields with "," and rows with ";". Order By
        ' keeps the output comparable with All3.
        Return Query(strDb, "Select * From Authors Order By AU_ID").GetString(2, -1, ",", ";")
    End Function

    Private Shared Function CellOf(ByVal strBook As String, ByVal strAddr As String) As String
        ' Multiline lets ^ match at each line start. The third field (\S*) is skipped and the
        ' fourth is captured. A missing cell returns Nothing, which the tests use to check where
        ' the written range ends.
        Dim m = Regex.Match(strBook, "^cell\t" & strAddr & "\t\S*\t([^\t\r\n]*)", RegexOptions.Multiline)
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    Private Shared Function XmlFile() As String
        Dim f = SampleFile(Guid.NewGuid().ToString("N") & ".xml")
        ' Two x records, each with an a and a b element, e.g. a=1 and b=two.
        File.WriteAllText(f, "<r><x><a>1</a><b>two</b></x><x><a>3</a><b>four</b></x></r>")
        Return f
    End Function

    Private Shared Sub PutRows(ByVal v(,) As Object)
        ' Writes v from A1, untransposed, and requires a return of 1.
        Assert.Equal(1S, OnUi(Function() XL.TwoDArrayToExcel(v, 1, 1, 0, False)))
    End Sub

    <Fact>
    Public Sub RecordsetToExcelWritesHeadingsAndRows()
        OpenBook()
        Dim rs = Query(NewDb(), "Select * From Authors")
        ' With headings from B2, the header row is row 2 and the three records fill rows 3 to 5,
        ' so B6 has no cell.
        Assert.Equal(1S, OnUi(Function() XL.ADORecordsetToExcel(rs, 2, 2, 0, True)))
        Dim b = SavedBook()
        Assert.Equal({"AU_ID", "Year Born", "Cy", "1970", Nothing}, {CellOf(b, "B2"), CellOf(b, "D2"), CellOf(b, "C5"), CellOf(b, "D5"), CellOf(b, "B6")})
        ' After the export the recordset is expected not to be left at EOF.
        Assert.False(rs.EOF)
    End Sub

    <Fact>
    Public Sub RecordsetToExcelTransposedAndWithoutHeadings()
        OpenBook()
        Dim db = NewDb()
        ' Transposed with headings, the field names run down column A (A1 AU_ID, A3 Year Born),
        ' and each record is a column: D2 is the third author, Cy.
        Assert.Equal(1S, OnUi(Function() XL.ADORecordsetToExcel(Query(db, "Select * From Authors"), 1, 1, 1, True)))
        ' Without headings from row 5, A5 holds the first ID and B7 the third author. A8 has no
        ' cell.
        Assert.Equal(1S, OnUi(Function() XL.ADORecordsetToExcel(Query(db, "Select * From Authors"), 5, 1, 0, False)))
        Dim b = SavedBook()
        Assert.Equal({"AU_ID", "Year Born", "Cy", "1", "Cy", Nothing}, {CellOf(b, "A1"), CellOf(b, "A3"), CellOf(b, "D2"), CellOf(b, "A5"), CellOf(b, "B7"), CellOf(b, "A8")})
    End Sub

    <Fact>
    Public Sub RecordsetToArrayFillsAndRewinds()
        Dim rs = Query(NewDb(), Pick)
        Dim arr As Object = Nothing
        ' With headings the bounds are 3x2: arr(0,2) is the alias "Author Name", arr(3,2) is Cy
        ' and arr(2,1) is 1960.
        Assert.Equal(1S, OnUi(Function() XL.ADORecordsetToArray(rs, arr, True)))
        Assert.Equal({3, 2}, {UBound(arr, 1), UBound(arr, 2)})
        Assert.Equal({"Author Name", "Cy", "1960"}, {CStr(arr(0, 2)), CStr(arr(3, 2)), CStr(arr(2, 1))})
        ' After the copy the recordset is back on its first record.
        Assert.Equal("1", CStr(rs(0).Value))
    End Sub

    <Fact>
    Public Sub RecordsetToTextFileWritesQuotedLines()
        Dim f = Path.Combine(Scratch, "rs.txt")
        Dim db = NewDb()
        ' Headings True with quoting True, so every heading and value is wrapped in quotes.
        Assert.Equal(1S, OnUi(Function() XL.ADORecordsetToTextFile(Query(db, "Select * From Authors"), f, True, ",", True)))
        Assert.Equal({"""AU_ID"",""Author"",""Year Born""", """1"",""Ann"",""1950""", """2"",""Bob"",""1960""", """3"",""Cy"",""1970"""}, File.ReadAllLines(f))
        ' A failed export closes its file, so the next one can write it; Null is written empty and a quote doubled.
        Assert.Equal(-1S, OnUi(Function() XL.ADORecordsetToTextFile(Query(db, "Select * From Authors Where AU_ID = 0"), f)))
        Assert.Equal(1S, OnUi(Function() XL.ADORecordsetToTextFile(Query(db, Said), f, False, ",", True)))
        Assert.Equal({SaidLine}, File.ReadAllLines(f))
    End Sub

    <Fact>
    Public Sub DatabaseTableToArrayByDsn()
        NewDb()
        Dim arr As Object = Nothing
        ' No headings, and only IDs above 1: two rows, with arr(0,0) = "2" and arr(1,2) = "Cy".
        Assert.Equal(1S, OnUi(Function() XL.ADODatabaseTableToArray("TestDSN", Pick & " Where AU_ID > 1", arr, "", "", False)))
        Assert.Equal({1, 2}, {UBound(arr, 1), UBound(arr, 2)})
        Assert.Equal({"2", "1960", "Cy"}, {CStr(arr(0, 0)), CStr(arr(0, 1)), CStr(arr(1, 2))})
    End Sub

    <Fact>
    Public Sub DatabaseTableToExcelByDsn()
        OpenBook()
        NewDb()
        ' Headings start at B3 and three records fill rows 4 to 6. RowsAdded counts the heading
        ' row too, giving 4.
        Assert.Equal(1S, OnUi(Function() XL.ADODatabaseTableToExcel("TestDSN", Pick, 3, 2, 0, "", "", True)))
        Dim b = SavedBook()
        Assert.Equal({"ID Number", "Author Name", "1", "Cy", Nothing}, {CellOf(b, "B3"), CellOf(b, "D3"), CellOf(b, "B4"), CellOf(b, "D6"), CellOf(b, "B7")})
        Assert.Equal(4, OnUi(Function() XL.RowsAdded))
    End Sub

    <Fact>
    Public Sub DatabaseTableToTextFileByDsn()
        NewDb()
        Dim f = Path.Combine(Scratch, "dsn.csv")
        ' Unquoted with headings, so the alias names appear bare on the first line.
        Assert.Equal(1S, OnUi(Function() XL.ADODatabaseTableToTextFile("TestDSN", Pick, f, "", "", True, ",", False)))
        Assert.Equal({"ID Number,Birth Date,Author Name", "1,1950,Ann", "2,1960,Bob", "3,1970,Cy"}, File.ReadAllLines(f))
        Assert.Equal(1S, OnUi(Function() XL.ADODatabaseTableToTextFile("TestDSN", Said, f, "", "", False, ",", True)))
        Assert.Equal({SaidLine}, File.ReadAllLines(f))
    End Sub

    <Fact>
    Public Sub ExcelToRecordsetAddsRowsSkippingEmpty()
        OpenBook()
        ' The middle row is empty, and only the 4 and 5 rows are expected to be appended.
        PutRows({{4, "Di", 1980}, {Nothing, Nothing, Nothing}, {5, "Ed", 1990}})
        Dim db = NewDb()
        Dim cn As New ADODB.Connection, rs As New ADODB.Recordset
        cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db & ";Persist Security Info=False")
        cn.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        ' A client cursor with optimistic locking lets the recordset take new rows on the same
        ' connection.
        rs.LockType = ADODB.LockTypeEnum.adLockOptimistic
        rs.Open("select * from authors", cn)
        Assert.Equal(1S, OnUi(Function() XL.ExcelToADORecordset(cn, rs, 1, 1, 3, 3, False, True, False, False)))
        Assert.Equal(All3 & "4,Di,1980;5,Ed,1990;", Rows(db))
    End Sub

    <Fact>
    Public Sub ExcelToRecordset2ReadsWorkbookRange()
        Dim cn As New ADODB.Connection, rs As New ADODB.Recordset
        ' Sheet2 A18:C20 gives its first row as field names and the next two rows as records.
        Assert.Equal(1S, OnUi(Function() XL.ExcelToADORecordset2(FreshCopy("sample2.xls"), "SELECT * FROM [Sheet2$A18:C20]", cn, rs)))
        Assert.Equal({"AU_ID", "Year Born"}, {rs(0).Name, rs(2).Name})
        ' Without a row delimiter argument, GetString ends each row with a CR.
        Assert.Equal("900,John Lennon,1940" & vbCr & "901,George Orwell,1903" & vbCr, rs.GetString(2, -1, ","))
    End Sub

    <Fact>
    Public Sub ExcelToDatabaseTableByDsn()
        OpenBook()
        PutRows({{4, "Di", 1980}, {5, "Ed", 1990}})
        Dim db = NewDb()
        Assert.Equal(1S, OnUi(Function() XL.ExcelToADODatabaseTable("TestDSN", "Authors", 1, 1, 2, 3)))
        Assert.Equal(All3 & "4,Di,1980;5,Ed,1990;", Rows(db))
    End Sub

    <Fact>
    Public Sub ExcelToDatabaseTableOverwritesStopsAndRollsBack()
        OpenBook()
        ' A fourth column is added, holding "x" only in the last row.
        PutRows({{4, "Di", 1980, Nothing}, {Nothing, Nothing, Nothing, Nothing}, {5, "Ed", 1990, "x"}})
        Dim db = NewDb()
        ' This call is expected to give -6 and leave the three seed rows untouched.
        Assert.Equal(-6S, OnUi(Function() XL.ExcelToADODatabaseTable("TestDSN", "Authors", 1, 1, 3, 4, False, True, "", "", True)))
        Assert.Equal(All3, Rows(db))
        ' With the seventh argument True and three columns, the table is expected to hold only Di
        ' afterwards: the seed rows are gone and Ed is not added.
        Assert.Equal(1S, OnUi(Function() XL.ExcelToADODatabaseTable("TestDSN", "Authors", 1, 1, 3, 3, True, False, "", "", True)))
        Assert.Equal("4,Di,1980;", Rows(db))
    End Sub

    <Fact>
    Public Sub XmlFileToRecordsetGivesRecordsAndText()
        Dim rs As New ADODB.Recordset
        Assert.Equal(1S, OnUi(Function() XL.XMLFileToADORecordset(XmlFile(), rs)))
        ' Besides a and b, a "$Text" field is expected, holding each record's text run together,
        ' e.g. "1two".
        Assert.Equal({"a", "b", "$Text"}, rs.Fields.Cast(Of ADODB.Field).Select(Function(x) x.Name).ToArray())
        Assert.Equal("1,two,1two" & vbCr & "3,four,3four" & vbCr, rs.GetString(2, -1, ","))
    End Sub

    <Fact>
    Public Sub XmlFileToArrayWithAndWithoutHeadings()
        Dim f = XmlFile(), arr As Object = Nothing, arr2 As Object = Nothing
        Assert.Equal(1S, OnUi(Function() XL.XMLFileToArray(f, arr, True)))
        ' With headings, row 0 holds a and b, so two records give upper bounds 2x1.
        Assert.Equal({2, 1}, {UBound(arr, 1), UBound(arr, 2)})
        Assert.Equal({"a", "b", "four"}, {CStr(arr(0, 0)), CStr(arr(0, 1)), CStr(arr(2, 1))})
        Assert.Equal(1S, OnUi(Function() XL.XMLFileToArray(f, arr2, False)))
        ' Without headings the upper row bound is 1, and arr2(0,0) is the first record's "1".
        Assert.Equal({1, "1", "four"}, {UBound(arr2, 1), arr2(0, 0), arr2(1, 1)})
    End Sub

    <Fact>
    Public Sub XmlFileToExcelWritesTable()
        OpenBook()
        Assert.Equal(1S, OnUi(Function() XL.XMLFileToExcel(XmlFile(), 2, 3, 0, True)))
        Dim b = SavedBook()
        ' The table starts at C2 with headings. E2 has no cell because only two columns are
        ' written.
        Assert.Equal({"a", "b", "1", "four", Nothing}, {CellOf(b, "C2"), CellOf(b, "D2"), CellOf(b, "C3"), CellOf(b, "D4"), CellOf(b, "E2")})
    End Sub

    <Fact>
    Public Sub BadDsnAndBadSqlReturnTheirCodes()
        OpenBook()
        NewDb()
        Dim arr As Object = Nothing, f = Path.Combine(Scratch, "bad.txt")
        ' The same unknown DSN is expected to give a different code from each of the four calls.
        Assert.Equal({-2S, -4S, -1S, -4S}, OnUi(Function() New Short() {XL.ADODatabaseTableToArray("NoDSN", Pick, arr), XL.ADODatabaseTableToExcel("NoDSN", Pick, 1, 1), XL.ADODatabaseTableToTextFile("NoDSN", Pick, f), XL.ExcelToADODatabaseTable("NoDSN", "Authors", 1, 1, 1, 3)}))
        Dim bad = "Select Nope From Authors"
        ' A bad column, and a missing table for ExcelToADODatabaseTable, are each expected to give
        ' the listed code. A bare sheet name with no $ is expected to give -1.
        Assert.Equal({-3S, -5S, -2S, -5S, -1S}, OnUi(Function() New Short() {XL.ADODatabaseTableToArray("TestDSN", bad, arr), XL.ADODatabaseTableToExcel("TestDSN", bad, 1, 1), XL.ADODatabaseTableToTextFile("TestDSN", bad, f), XL.ExcelToADODatabaseTable("TestDSN", "NoTable", 1, 1, 1, 3), XL.ExcelToADORecordset2(FreshCopy("sample2.xls"), "SELECT * FROM Sheet2", New ADODB.Connection, New ADODB.Recordset)}))
        ' NewDb here repoints TestDSN again. Row 0 and column 0 are both expected to give -3.
        Assert.Equal({-3S, -3S}, OnUi(Function() New Short() {XL.ADORecordsetToExcel(Query(NewDb(), Pick), 0, 1), XL.ADODatabaseTableToExcel("TestDSN", Pick, 1, 0)}))
    End Sub

    <Fact>
    Public Sub EmptyRecordsetAndMissingXmlReturnTheirCodes()
        OpenBook()
        Dim db = NewDb(), arr As Object = Nothing, n As Integer, f = Path.Combine(Scratch, "empty.txt")
        ' A lambda, so each call gets a fresh empty recordset.
        Dim empty = Function() Query(db, Pick & " Where AU_ID = 0")
        ' The last call passes an Integer as the array target and is expected to give -1.
        Assert.Equal({-4S, -2S, -1S, -1S}, OnUi(Function() New Short() {XL.ADORecordsetToExcel(empty(), 1, 1), XL.ADORecordsetToArray(empty(), arr), XL.ADORecordsetToTextFile(empty(), f), XL.ADORecordsetToArray(Query(db, Pick), n)}))
        PutRows({{4, "Di", 1980}})
        Dim cn As New ADODB.Connection, rs As New ADODB.Recordset
        cn.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & db & ";Persist Security Info=False")
        cn.Execute("DELETE FROM Authors")
        rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
        rs.LockType = ADODB.LockTypeEnum.adLockOptimistic
        rs.Open("select * from authors", cn)
        ' The table was emptied first. With the ninth argument True, the single Di row is expected
        ' to be the only row afterwards.
        Assert.Equal(1S, OnUi(Function() XL.ExcelToADORecordset(cn, rs, 1, 1, 1, 3, False, False, True)))
        Assert.Equal("4,Di,1980;", Rows(db))
        Dim nofile = Path.Combine(Scratch, "none.xml")
        ' The missing file gives a different code from each call. Passing an Integer as the array
        ' target gives -1.
        Assert.Equal({-2S, -3S, -5S, -1S}, OnUi(Function() New Short() {XL.XMLFileToADORecordset(nofile, New ADODB.Recordset), XL.XMLFileToArray(nofile, arr), XL.XMLFileToExcel(nofile, 1, 1), XL.XMLFileToArray(XmlFile(), n)}))
    End Sub
End Class
