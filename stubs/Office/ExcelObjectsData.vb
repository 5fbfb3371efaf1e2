' Stand-in, not the real program: Excel's external data for the Excel stand-in (query tables from text, web pages and databases; pivot tables).
Imports System.Text
Imports System.Text.RegularExpressions

Namespace XlStandIn

    ''' <summary>Reads external data as rows: text files, web pages (HTML tables or CSV), databases through ADODB, workbooks.</summary>
    Friend Module XlData
        Friend Function LocalFile(ByVal s As String) As String
            s = s.Trim().Trim(""""c)
            If s.StartsWith("file:", StringComparison.OrdinalIgnoreCase) Then s = New Uri(s).LocalPath
            If IO.File.Exists(s) OrElse IO.File.Exists(s.Replace("\"c, "/"c)) Then Return If(IO.File.Exists(s), s, s.Replace("\"c, "/"c))
            Throw Xl.Fail()
        End Function

        ''' <summary>One line split on the delimiters, honouring the text qualifier (ChrW(0) = none).</summary>
        Friend Function SplitLine(ByVal s As String, ByVal d As ICollection(Of Char), ByVal q As Char, ByVal blnConsec As Boolean) As List(Of String)
            Dim l As New List(Of String), sb As New StringBuilder, inQ = False, i = 0
            While i < s.Length
                Dim ch = s(i)
                If q <> ChrW(0) AndAlso ch = q Then
                    If inQ AndAlso i + 1 < s.Length AndAlso s(i + 1) = q Then sb.Append(ch) : i += 1 Else inQ = Not inQ
                ElseIf Not inQ AndAlso d.Contains(ch) Then
                    l.Add(sb.ToString()) : sb.Clear()
                    If blnConsec Then
                        While i + 1 < s.Length AndAlso d.Contains(s(i + 1)) : i += 1 : End While
                    End If
                Else
                    sb.Append(ch)
                End If
                i += 1
            End While
            l.Add(sb.ToString())
            Return l
        End Function

        ''' <summary>The tables of an HTML page in document order (nested ones too), rows of cell texts; ids by id/name attribute.</summary>
        Friend Function HtmlTables(ByVal html As String, ByVal ids As List(Of String)) As List(Of List(Of List(Of String)))
            html = Regex.Replace(html, "<!--.*?-->|<(script|style)\b.*?</\1\s*>", "", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim all As New List(Of List(Of List(Of String))), st As New Stack(Of List(Of List(Of String)))
            For Each m As Match In Regex.Matches(html, "<(/?)(table|tr|td|th|br)\b([^>]*)>|<[^>]*>|[^<]+", RegexOptions.IgnoreCase)
                Dim t = st.FirstOrDefault()
                If m.Groups(2).Success Then
                    Dim tag = m.Groups(2).Value.ToLowerInvariant(), cls = m.Groups(1).Value = "/"
                    If tag = "table" Then
                        If cls Then
                            If st.Count > 0 Then st.Pop()
                        Else
                            t = New List(Of List(Of String)) : all.Add(t) : st.Push(t)
                            Dim a = Regex.Match(m.Groups(3).Value, "\b(?:id|name)\s*=\s*[""']?([^""'\s>]+)", RegexOptions.IgnoreCase)
                            ids.Add(If(a.Success, a.Groups(1).Value, ""))
                        End If
                    ElseIf t IsNot Nothing AndAlso Not cls Then
                        If tag = "tr" OrElse t.Count = 0 Then t.Add(New List(Of String))
                        If tag = "td" OrElse tag = "th" Then t.Last().Add("")
                        If tag = "br" AndAlso t.Last().Count > 0 Then t.Last()(t.Last().Count - 1) &= " "
                    End If
                ElseIf Not m.Value.StartsWith("<") AndAlso t IsNot Nothing AndAlso t.Count > 0 AndAlso t.Last().Count > 0 Then
                    t.Last()(t.Last().Count - 1) &= m.Value
                End If
            Next
            For Each t In all
                For Each r In t
                    For i = 0 To r.Count - 1 : r(i) = Regex.Replace(Net.WebUtility.HtmlDecode(r(i)).Replace(ChrW(160), " "c), "\s+", " ").Trim() : Next
                Next
            Next
            Return all
        End Function

        ''' <summary>Rows of a query on a database (ADODB.Recordset) or a workbook ("Sheet1$" / [Sheet1$A1:C9], read here); field names first.</summary>
        Friend Function Db(ByVal app As Application, ByVal strConn As String, ByVal strSql As String) As List(Of Object())
            Dim c = Regex.Replace(strConn, "^\s*(OLEDB|ODBC);", "", RegexOptions.IgnoreCase)
            Dim rows As New List(Of Object())
            Dim f = Regex.Match(c, "(?:Data Source|DBQ)\s*=\s*([^;]+)", RegexOptions.IgnoreCase)
            Dim x = Regex.Match(strSql, "^\s*(?:select\s+\*\s+from\s+)?[\[`""]?([^\]`""\$]+)\$([A-Z]+\d*(?::[A-Z]+\d*)?)?[\]`""]?\s*;?\s*$", RegexOptions.IgnoreCase)
            If f.Success AndAlso x.Success Then
                Dim wb = XlFile.Load(app, f.Groups(1).Value.Trim(), Nothing, Nothing)
                Dim ws = TryCast(wb.FindSheet(x.Groups(1).Value.Trim()), Worksheet)
                If ws Is Nothing Then Throw Xl.Fail()
                Dim a = If(x.Groups(2).Value = "", ws.Used(), Xl.ParseArea(x.Groups(2).Value))
                Dim hdr = Not Regex.IsMatch(c, "HDR\s*=\s*NO", RegexOptions.IgnoreCase)
                If Not hdr Then rows.Add(Enumerable.Range(1, a.Cols).Select(Function(i) CObj("F" & i)).ToArray())
                For r = a.R1 To a.R2
                    Dim rr = r
                    rows.Add(Enumerable.Range(a.C1, a.Cols).Select(Function(k) If(hdr AndAlso rr = a.R1, CObj(Xl.Str(ws.CellValue(rr, k))), ws.CellValue(rr, k))).ToArray())
                Next
                Return rows
            End If
            Dim rs = Interaction.CreateObject("ADODB.Recordset")
            rs.Open(strSql, c)
            Dim n As Integer = rs.Fields.Count
            rows.Add(Enumerable.Range(0, n).Select(Function(i) CObj(CStr(rs.Fields(i).Name))).ToArray())
            Do Until rs.EOF
                Dim v(n - 1) As Object
                For i = 0 To n - 1 : v(i) = rs.Fields(i).Value : Next
                rows.Add(v)
                rs.MoveNext()
            Loop
            rs.Close()
            Return rows
        End Function

        ''' <summary>Writes a value: text as is, others as typed (DBNull/Nothing clears).</summary>
        Friend Sub PutRaw(ByVal ws As Worksheet, ByVal r As Integer, ByVal c As Integer, ByVal v As Object)
            If TypeOf v Is String AndAlso CStr(v) <> "" Then
                Dim x = ws.Need(r, c)
                x.Formula = Nothing : x.Value = v
            Else
                ws.SetValue(r, c, If(TypeOf v Is String, Nothing, v))
            End If
        End Sub
    End Module

    ''' <summary>A query table: settings recorded (saved as `object querytable`); Refresh imports the rows at Destination.</summary>
    Public Class QueryTable
        Inherits Bag
        Friend Sheet As Worksheet
        Private m_intRows, m_intCols As Integer

        Public Sub New(ByVal ws As Worksheet, ByVal strName As String)
            MyBase.New("querytable")
            Sheet = ws
            Props("Name") = strName : Props("FieldNames") = True : Props("RefreshStyle") = 1
        End Sub

        Private Function P(ByVal k As String, Optional ByVal d As Object = Nothing) As Object
            Dim v As Object = Nothing
            Return If(Props.TryGetValue(k, v) AndAlso Not Xl.Missing(v), v, d)
        End Function

        Private Function B(ByVal k As String) As Boolean
            Dim v = P(k, False)
            Return If(TypeOf v Is Boolean, CBool(v), Convert.ToDouble(v) <> 0)
        End Function

        Private Shared Function Texts(ByVal v As Object) As String
            If TypeOf v Is Array Then Return String.Concat(DirectCast(v, Array).Cast(Of Object)().Select(Function(o) Xl.Str(o)))
            Return Xl.Str(v)
        End Function

        Public ReadOnly Property Destination As Range
            Get
                Return DirectCast(Props("Destination"), Range)
            End Get
        End Property

        Public ReadOnly Property ResultRange As Range
            Get
                Dim d = Destination.m_lstAreas(0)
                Return New Range(Sheet, New Area(d.R1, d.C1, d.R1 + Math.Max(m_intRows, 1) - 1, d.C1 + Math.Max(m_intCols, 1) - 1))
            End Get
        End Property

        ''' <summary>
        ''' BackgroundQuery is ignored, so the rows are always fetched and written before Refresh
        ''' returns, whereas Excel can run the query in the background and return at once.
        ''' </summary>
        Public Function Refresh(Optional ByVal BackgroundQuery As Object = Nothing) As Boolean
            Dim rows As List(Of Object())
            Try
                rows = Fetch()
            Catch ex As Exception
                Throw Xl.Fail()
            End Try
            Place(rows)
            Return True
        End Function

        Private Function Fetch() As List(Of Object())
            Dim c = Texts(P("Connection", "")), i = c.IndexOf(";"c)
            Dim kind = If(i < 0, "", c.Substring(0, i).Trim().ToUpperInvariant()), rest = c.Substring(i + 1)
            Select Case kind
                Case "TEXT" : Return FromText(IO.File.ReadAllLines(XlData.LocalFile(rest)))
                Case "URL" : Return FromWeb(rest.Trim())
                Case "OLEDB", "ODBC"
                    Dim sql = Texts(P("CommandText", ""))
                    If Convert.ToInt32(P("CommandType", 2)) = 3 AndAlso Not sql.TrimStart().StartsWith("select", StringComparison.OrdinalIgnoreCase) Then sql = "SELECT * FROM [" & sql.Trim("["c, "]"c) & "]"
                    Dim rows = XlData.Db(Sheet.Book.App, rest, sql)
                    If Not B("FieldNames") Then rows.RemoveAt(0)
                    If B("RowNumbers") Then rows = rows.Select(Function(r, k) {CObj(If(k = 0 AndAlso B("FieldNames"), "", CObj(CDbl(k + If(B("FieldNames"), 0, 1)))))}.Concat(r).ToArray()).ToList()
                    Return rows
            End Select
            Throw Xl.Fail()
        End Function

        ''' <summary>Text file lines parsed by the TextFile* settings; general columns typed, text columns (2) kept, skipped ones (9) left out.</summary>
        Private Function FromText(ByVal lines() As String) As List(Of Object())
            Dim d As New List(Of Char)
            If B("TextFileTabDelimiter") Then d.Add(ChrW(9))
            If B("TextFileSemicolonDelimiter") Then d.Add(";"c)
            If B("TextFileCommaDelimiter") Then d.Add(","c)
            If B("TextFileSpaceDelimiter") Then d.Add(" "c)
            Dim o = P("TextFileOtherDelimiter")
            If TypeOf o Is String AndAlso CStr(o) <> "" Then d.Add(CStr(o)(0))
            If d.Count = 0 Then d.Add(ChrW(9))
            Dim qt = Convert.ToInt32(P("TextFileTextQualifier", 1))
            Dim q = If(qt = 1, """"c, If(qt = 2, "'"c, ChrW(0)))
            Dim types = TryCast(P("TextFileColumnDataTypes"), Array), widths = TryCast(P("TextFileFixedColumnWidths"), Array)
            Dim rows As New List(Of Object())
            For Each ln In lines.Skip(Math.Max(0, Convert.ToInt32(P("TextFileStartRow", 1)) - 1))
                Dim f As List(Of String)
                If Convert.ToInt32(P("TextFileParseType", 1)) = 2 Then
                    f = New List(Of String)
                    Dim pos = 0
                    For Each w In If(widths, New Integer() {}).Cast(Of Object)()
                        f.Add(ln.Substring(Math.Min(pos, ln.Length), Math.Max(0, Math.Min(Convert.ToInt32(w), ln.Length - pos))).Trim()) : pos += Convert.ToInt32(w)
                    Next
                    f.Add(If(pos < ln.Length, ln.Substring(pos).Trim(), ""))
                Else
                    f = XlData.SplitLine(ln, d, q, B("TextFileConsecutiveDelimiter"))
                End If
                Dim v As New List(Of Object)
                For k = 0 To f.Count - 1
                    Dim t = If(types IsNot Nothing AndAlso k < types.Length, Convert.ToInt32(types.GetValue(types.GetLowerBound(0) + k)), 1)
                    If t <> 9 Then v.Add(If(t = 2, CObj(f(k)), Xl.Typed(f(k))))
                Next
                rows.Add(v.ToArray())
            Next
            Return rows
        End Function

        ''' <summary>A web page (http, file or local path): its HTML tables (WebTables "1,2" or ids when specified) or a CSV body.</summary>
        Private Function FromWeb(ByVal a As String) As List(Of Object())
            Dim body As String
            If Regex.IsMatch(a, "^https?://", RegexOptions.IgnoreCase) Then
                Using wc As New Net.WebClient With {.Encoding = Encoding.UTF8, .Proxy = Nothing}
                    body = wc.DownloadString(a)
                End Using
            Else
                body = IO.File.ReadAllText(XlData.LocalFile(a))
            End If
            Dim rows As New List(Of Object())
            If Not Regex.IsMatch(body, "<table\b", RegexOptions.IgnoreCase) Then
                For Each ln In body.Replace(vbCr, "").Split(ChrW(10)).Where(Function(x) x <> "")
                    rows.Add(XlData.SplitLine(ln, {","c}, """"c, False).Select(Function(x) Xl.Typed(x)).ToArray())
                Next
                Return rows
            End If
            Dim ids As New List(Of String), tables = XlData.HtmlTables(body, ids)
            Dim wt = Xl.Str(P("WebTables", "")), sel = Convert.ToInt32(P("WebSelectionType", If(wt = "", 1, 3)))
            Dim pick = Enumerable.Range(0, tables.Count).ToList()
            If sel = 3 Then
                pick = wt.Split(","c).Select(Function(x) x.Trim().Trim(""""c)).Select(Function(x) If(IsNumeric(x), CInt(x) - 1, ids.FindIndex(Function(y) String.Equals(y, x, StringComparison.OrdinalIgnoreCase)))).ToList()
                If pick.Any(Function(k) k < 0 OrElse k >= tables.Count) Then Throw Xl.Fail()
            End If
            For Each k In pick
                If rows.Count > 0 Then rows.Add(New Object() {})
                rows.AddRange(tables(k).Select(Function(r) r.Select(Function(x) Xl.Typed(x)).ToArray()))
            Next
            Return rows
        End Function

        ''' <summary>Writes the rows at Destination: RefreshStyle 0 overwrites, 1 inserts/deletes cells, 2 inserts entire rows.</summary>
        Private Sub Place(ByVal rows As List(Of Object()))
            Dim d = Destination.m_lstAreas(0)
            Dim n = rows.Count, w = rows.Select(Function(r) r.Length).DefaultIfEmpty(0).Max(), cols = Math.Max(Math.Max(w, m_intCols), 1)
            Dim st = Convert.ToInt32(P("RefreshStyle", 1))
            For r = 0 To m_intRows - 1
                For c = 0 To m_intCols - 1 : Sheet.SetValue(d.R1 + r, d.C1 + c, Nothing) : Next
            Next
            If n > m_intRows AndAlso st = 1 Then Sheet.ShiftCells(New Area(d.R1 + m_intRows, d.C1, d.R1 + n - 1, d.C1 + cols - 1), True, True)
            If n > m_intRows AndAlso st = 2 Then Sheet.ShiftCells(New Area(d.R1 + m_intRows, 1, d.R1 + n - 1, Xl.MaxCol), True, True)
            If n < m_intRows AndAlso st = 1 Then Sheet.ShiftCells(New Area(d.R1 + n, d.C1, d.R1 + m_intRows - 1, d.C1 + cols - 1), True, False)
            For r = 0 To n - 1
                For c = 0 To rows(r).Length - 1 : XlData.PutRaw(Sheet, d.R1 + r, d.C1 + c, rows(r)(c)) : Next
            Next
            m_intRows = n : m_intCols = w
            Props("ResultRange") = ResultRange.Address()
            Sheet.Changed()
        End Sub
    End Class

    ''' <summary>Worksheet.QueryTables.</summary>
    Public Class QueryTables
        Inherits XlNamed(Of QueryTable)
        Private ReadOnly ws As Worksheet

        Public Sub New(ByVal sheet As Worksheet)
            ws = sheet
        End Sub

        Friend Overrides Function List() As List(Of QueryTable)
            Return ws.Objects.OfType(Of QueryTable)().ToList()
        End Function

        Protected Overrides Function Key(ByVal x As QueryTable) As String
            Return Xl.Str(x.Props("Name"))
        End Function

        ''' <summary>Add(Connection "TEXT;file" | "URL;address" | "OLEDB;..." | "ODBC;...", Destination on this sheet [, Sql]).</summary>
        Public Function Add(ByVal Connection As Object, ByVal Destination As Object, Optional ByVal Sql As Object = Nothing) As QueryTable
            Dim d = ws.ToRange(Destination)
            If d.Sheet IsNot ws Then Throw Xl.Fail()
            Dim n = 1
            While List().Any(Function(x) Key(x) = "ExternalData_" & n) : n += 1 : End While
            Dim q As New QueryTable(ws, "ExternalData_" & n)
            q.Props("Connection") = If(TypeOf Connection Is Array, String.Concat(DirectCast(Connection, Array).Cast(Of Object)()), Connection)
            q.Props("Destination") = New Range(ws, New Area(d.Row, d.Column, d.Row, d.Column))
            If Not Xl.Missing(Sql) Then q.Props("CommandText") = Sql
            ws.Objects.Add(q)
            ws.Changed()
            Return q
        End Function
    End Class

    ''' <summary>A pivot field: setting Orientation (0 hidden, 1 row, 2 column, 3 page, 4 data) lays the pivot table out again.</summary>
    Public Class PivotField
        Private ReadOnly pt As PivotTable
        Public ReadOnly Name As String

        Public Sub New(ByVal t As PivotTable, ByVal strName As String)
            pt = t : Name = strName
        End Sub

        Public Property Orientation As Object
            Get
                ' A field with no orientation (hidden) yields Nothing here, because no entry
                ' matches. Excel reports xlHidden (0) for such a field.
                Return pt.Orient.Where(Function(p) String.Equals(p.Key, Name, StringComparison.OrdinalIgnoreCase)).Select(Function(p) p.Value).FirstOrDefault()
            End Get
            Set(ByVal value As Object)
                pt.Orient.RemoveAll(Function(p) String.Equals(p.Key, Name, StringComparison.OrdinalIgnoreCase))
                If Convert.ToInt32(value) <> 0 Then pt.Orient.Add(New KeyValuePair(Of String, Integer)(Name, Convert.ToInt32(value)))
                pt.Layout()
            End Set
        End Property
    End Class

    ''' <summary>A pivot table over a range or a query's rows: laid out at its destination (row items down, column items across, sums, grand totals).</summary>
    Public Class PivotTable
        Inherits Bag
        Friend Sheet As Worksheet, Dest As Area, Old As Area, Rows As List(Of Object())
        Friend ReadOnly Orient As New List(Of KeyValuePair(Of String, Integer))

        Public Sub New()
            MyBase.New("pivot")
        End Sub

        Public Function PivotFields(Optional ByVal Index As Object = Nothing) As Object
            Dim names = Rows(0).Select(Function(x) Xl.Str(x)).ToList()
            If Xl.Missing(Index) Then Return names.Select(Function(x) New PivotField(Me, x)).ToList()
            Dim s = If(TypeOf Index Is String, names.FirstOrDefault(Function(x) String.Equals(x, CStr(Index), StringComparison.OrdinalIgnoreCase)), names.ElementAtOrDefault(Convert.ToInt32(Index) - 1))
            If s Is Nothing Then Throw Xl.Fail()
            Return New PivotField(Me, s)
        End Function

        Private Function Fields(ByVal o As Integer) As List(Of Integer)
            Dim names = Rows(0).Select(Function(x) Xl.Str(x)).ToList()
            Return Orient.Where(Function(p) p.Value = o).Select(Function(p) names.FindIndex(Function(x) String.Equals(x, p.Key, StringComparison.OrdinalIgnoreCase))).ToList()
        End Function

        Private Shared Function Cmp(ByVal a As Object(), ByVal b As Object()) As Integer
            For i = 0 To a.Length - 1
                Dim x = a(i), y = b(i)
                Dim nx = TypeOf x Is Double OrElse TypeOf x Is DateTime, ny = TypeOf y Is Double OrElse TypeOf y Is DateTime
                Dim c = If(x Is Nothing OrElse y Is Nothing, If(x Is Nothing, 1, 0) - If(y Is Nothing, 1, 0), If(nx AndAlso ny, Xl.ToDbl(x).CompareTo(Xl.ToDbl(y)), If(nx, -1, If(ny, 1, String.Compare(Xl.Str(x), Xl.Str(y), StringComparison.OrdinalIgnoreCase)))))
                If c <> 0 Then Return c
            Next
            Return 0
        End Function

        Private Shared Function Keys(ByVal data As IEnumerable(Of Object()), ByVal idx As List(Of Integer)) As List(Of Object())
            Dim l = data.Select(Function(r) idx.Select(Function(i) Xl.Typed(If(i < r.Length, r(i), Nothing))).ToArray()).GroupBy(Function(k) String.Join(ChrW(1), k.Select(Function(v) Xl.Str(v)))).Select(Function(g) g.First()).ToList()
            l.Sort(AddressOf Cmp)
            Return l
        End Function

        ''' <summary>Clears the last layout and writes the table for the current field orientations.</summary>
        Friend Sub Layout()
            Dim names = Rows(0).Select(Function(x) Xl.Str(x)).ToList()
            Props("RowFields") = String.Join(",", Fields(1).Select(Function(i) names(i)))
            Props("ColumnFields") = String.Join(",", Fields(2).Select(Function(i) names(i)))
            Props("DataFields") = String.Join(",", Fields(4).Select(Function(i) names(i)))
            ' Page fields are only listed in PageFields. Layout below writes no page-field area
            ' above the table, unlike Excel, which shows each page field with its "(All)" selector
            ' there.
            Props("PageFields") = String.Join(",", Fields(3).Select(Function(i) names(i)))
            For Each k In Sheet.KeysIn(Old) : Sheet.SetValue(k.Key, k.Value, Nothing) : Next
            Dim data = Rows.Skip(1).ToList(), ri = Fields(1), ci = Fields(2), di = Fields(4)
            Dim rk = If(ri.Count > 0, Keys(data, ri), New List(Of Object()) From {New Object() {}})
            Dim ck = If(ci.Count > 0, Keys(data, ci), New List(Of Object()) From {New Object() {}})
            Dim cnt = di.Select(Function(i) data.Any(Function(r) r(i) IsNot Nothing AndAlso Not TypeOf r(i) Is DBNull AndAlso Not TypeOf Xl.Typed(r(i)) Is Double)).ToList()
            Dim cap = di.Select(Function(i, j) If(cnt(j), "Count of ", "Sum of ") & names(i)).ToList()
            Dim out As New Dictionary(Of Long, Object), nr = Math.Max(ri.Count, 1), hr = Math.Max(ci.Count, 1)
            Dim put = Sub(r As Integer, c As Integer, v As Object) out(Worksheet.Key(r, c)) = v
            If di.Count = 1 Then put(0, 0, cap(0))
            For j = 0 To ci.Count - 1 : put(0, nr + j, names(ci(j))) : Next
            For j = 0 To ri.Count - 1 : put(hr, j, names(ri(j))) : Next
            Dim nd = Math.Max(di.Count, 1), cols = ck.Count * nd
            For k = 0 To ck.Count - 1
                For j = 0 To ci.Count - 1 : put(1 + j, nr + k * nd, If(ck(k)(j), "(blank)")) : Next
                If ci.Count = 0 AndAlso di.Count > 0 Then put(hr, nr + k * nd, If(di.Count = 1, "Total", Nothing))
                For e = 0 To di.Count - 1
                    If di.Count > 1 Then put(hr + 1, nr + k * nd + e, cap(e))
                Next
            Next
            Dim top = hr + If(di.Count > 1, 2, 1)
            Dim rg = CBool(P("RowGrand")) AndAlso ci.Count > 0, cg = CBool(P("ColumnGrand")) AndAlso ri.Count > 0
            If rg Then put(hr, nr + cols, "Grand Total")
            Dim agg = Function(sel As IEnumerable(Of Object()), e As Integer) As Object
                          Dim l = sel.Select(Function(r) r(di(e))).Where(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull).ToList()
                          If l.Count = 0 Then Return Nothing
                          Return If(cnt(e), CDbl(l.Count), l.Sum(Function(v) Xl.ToDbl(Xl.Typed(v))))
                      End Function
            Dim match = Function(r As Object(), idx As List(Of Integer), key As Object()) Enumerable.Range(0, idx.Count).All(Function(j) Xl.Str(Xl.Typed(r(idx(j)))) = Xl.Str(key(j)))
            For i = 0 To rk.Count + If(cg, 0, -1)
                Dim total = i = rk.Count, row = top + i, ii = i
                Dim sel = If(total, data, data.Where(Function(r) match(r, ri, rk(ii))).ToList())
                For j = 0 To ri.Count - 1 : put(row, j, If(total, If(j = 0, "Grand Total", Nothing), If(rk(i)(j), "(blank)"))) : Next
                If total AndAlso ri.Count = 0 Then put(row, 0, "Grand Total")
                For k = 0 To ck.Count - 1
                    Dim kk = k
                    For e = 0 To di.Count - 1 : put(row, nr + k * nd + e, agg(sel.Where(Function(r) match(r, ci, ck(kk))), e)) : Next
                Next
                If rg Then
                    For e = 0 To di.Count - 1 : put(row, nr + cols + e, agg(sel, e)) : Next
                End If
            Next
            Dim mr = 0, mc = 0
            For Each kv In out
                Dim r = CInt(kv.Key >> 10), c = CInt(kv.Key And 1023)
                mr = Math.Max(mr, r) : mc = Math.Max(mc, c)
                XlData.PutRaw(Sheet, Dest.R1 + r, Dest.C1 + c, kv.Value)
            Next
            Old = New Area(Dest.R1, Dest.C1, Dest.R1 + mr, Dest.C1 + mc)
            Sheet.Changed()
        End Sub

        Private Function P(ByVal k As String) As Object
            Dim v As Object = Nothing
            Return If(Props.TryGetValue(k, v) AndAlso Not Xl.Missing(v), v, True)
        End Function
    End Class

    Partial Public Class Worksheet
        Public ReadOnly Property QueryTables As QueryTables
            Get
                Return New QueryTables(Me)
            End Get
        End Property

        Public Function PivotTables(Optional ByVal Index As Object = Nothing) As Object
            Dim l = Objects.OfType(Of PivotTable)().ToList()
            If Xl.Missing(Index) Then Return l
            Dim t = If(TypeOf Index Is String, l.FirstOrDefault(Function(x) String.Equals(Xl.Str(x.Props("Name")), CStr(Index), StringComparison.OrdinalIgnoreCase)), l.ElementAtOrDefault(Convert.ToInt32(Index) - 1))
            If t Is Nothing Then Throw Xl.Fail()
            Return t
        End Function

        ''' <summary>PivotTableWizard(SourceType 1: a range/address; 2: {connection, sql...}) → a pivot table at TableDestination ("Sheet3!R1C5"), its sheet made active.</summary>
        Public Function PivotTableWizard(Optional ByVal SourceType As Object = Nothing, Optional ByVal SourceData As Object = Nothing, Optional ByVal TableDestination As Object = Nothing, Optional ByVal TableName As Object = Nothing, Optional ByVal RowGrand As Object = Nothing, Optional ByVal ColumnGrand As Object = Nothing, Optional ByVal SaveData As Object = Nothing, Optional ByVal HasAutoFormat As Object = Nothing) As PivotTable
            Dim t As New PivotTable
            Dim st = If(Xl.Missing(SourceType), 1, Convert.ToInt32(SourceType))
            If st = 2 Then
                Dim a = DirectCast(SourceData, Array).Cast(Of Object)().Select(Function(x) Xl.Str(x)).ToList()
                t.Rows = XlData.Db(Book.App, a(0), String.Concat(a.Skip(1)))
                t.Props("SourceData") = String.Join(vbLf, a)
            Else
                Dim src = ToRange(SourceData), ar = src.m_lstAreas(0)
                t.Rows = Enumerable.Range(ar.R1, ar.Rows).Select(Function(r) Enumerable.Range(ar.C1, ar.Cols).Select(Function(c) If(r = ar.R1, CObj(Xl.Str(src.Sheet.CellValue(r, c))), src.Sheet.CellValue(r, c))).ToArray()).ToList()
                t.Props("SourceData") = src.SheetAddress()
            End If
            For i = 0 To t.Rows(0).Length - 1
                If Xl.Str(t.Rows(0)(i)) = "" Then Throw Xl.Fail()
            Next
            ' SaveData and HasAutoFormat are only recorded in the loop below. No formatting is
            ' applied to the laid-out cells, whereas Excel autoformats the table when
            ' HasAutoFormat is True.
            Dim d = If(Xl.Missing(TableDestination), DirectCast(Book.Worksheets.Add(), Worksheet).Rng(New Area(3, 1, 3, 1)), ToRange(TableDestination))
            t.Sheet = d.Sheet : t.Dest = d.m_lstAreas(0) : t.Old = New Area(t.Dest.R1, t.Dest.C1, t.Dest.R1, t.Dest.C1)
            Dim n = If(Xl.Missing(TableName), "PivotTable" & (t.Sheet.Objects.OfType(Of PivotTable)().Count() + 1), CStr(TableName))
            t.Sheet.Objects.RemoveAll(Function(o) TypeOf o Is PivotTable AndAlso String.Equals(Xl.Str(o.Props("Name")), n, StringComparison.OrdinalIgnoreCase))
            Dim v = {n, st, TableDestination, RowGrand, ColumnGrand, SaveData, HasAutoFormat}, k = {"Name", "SourceType", "TableDestination", "RowGrand", "ColumnGrand", "SaveData", "HasAutoFormat"}
            For i = 0 To v.Length - 1
                If Not Xl.Missing(v(i)) Then t.Props(k(i)) = If(TypeOf v(i) Is Range, DirectCast(v(i), Range).SheetAddress(), v(i))
            Next
            t.Sheet.Objects.Add(t)
            t.Layout()
            t.Sheet.Activate()
            Return t
        End Function
    End Class

End Namespace
