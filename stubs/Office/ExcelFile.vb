' Stand-in, not the real program: reads and writes the Excel stand-in's own plain-text workbook format (and HTML tables for FileFormat 44).
Imports System.Globalization
Imports System.Text

Namespace XlStandIn

    ''' <summary>A chart sheet (kept in Sheets; its chart settings are recorded objects).</summary>
    Partial Public Class ChartSheet
        Inherits SheetBase
        Public Sub New(ByVal wb As Workbook, ByVal strName As String)
            Book = wb
            Name = strName
        End Sub
        Protected Overrides Function CloneSheet() As SheetBase
            Dim s As New ChartSheet(Nothing, "x")
            For Each b In Objects
                Dim n As New Bag(b.Kind)
                For Each p In b.Props : n.Props(p.Key) = p.Value : Next
                s.Objects.Add(n)
            Next
            Return s
        End Function
    End Class

    Partial Public Module Xl
        ''' <summary>A path made comparable: either separator, full.</summary>
        Public Function FullPath(ByVal s As String) As String
            Try
                Return IO.Path.GetFullPath(s.Replace("\"c, "/"c))
            Catch
                Return s
            End Try
        End Function
    End Module

    ''' <summary>Load / save of the stand-in's workbook file (see the format in the project notes).</summary>
    Partial Public Class XlFile
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        ''' <summary>Turns a loaded `object` line into a richer object by kind (others stay a Bag).</summary>
        Public Shared ReadOnly Kinds As New Dictionary(Of String, Func(Of SheetBase, Bag, Bag))(StringComparer.OrdinalIgnoreCase)

        Private Shared Function IoPath(ByVal f As String) As String
            If IO.File.Exists(f) OrElse Not f.Contains("\") Then Return f
            Dim m = f.Replace("\"c, "/"c)
            Return If(IO.File.Exists(m) OrElse IO.Directory.Exists(Xl.Folder(m)), m, f)
        End Function

        Public Shared Function Load(ByVal app As Application, ByVal strFile As String, ByVal strPassword As String, ByVal strWritePassword As String) As Workbook
            Dim p = IoPath(strFile)
            If Not IO.File.Exists(p) Then Throw Xl.Fail()
            Dim lines = IO.File.ReadAllLines(p, Encoding.UTF8)
            Dim wb As New Workbook(app, Xl.FileName(strFile)) With {.m_strFull = strFile}
            If lines.Length = 0 OrElse Not lines(0).StartsWith("EXCELSTANDIN") Then
                Dim ws As New Worksheet(wb, Left(IO.Path.GetFileNameWithoutExtension(Xl.FileName(strFile)), 31))
                wb.m_lstSheets.Add(ws)
                Dim d = If(strFile.EndsWith(".csv", StringComparison.OrdinalIgnoreCase), ","c, ChrW(9))
                For i = 0 To lines.Length - 1
                    Dim f = lines(i).Split(d)
                    ' Each line is split on every comma or tab, and only quotes at the ends of a
                    ' field are dropped. A quoted CSV field holding a comma therefore fills two
                    ' cells here, unlike Excel, which keeps it in one cell.
                    For j = 0 To f.Length - 1 : ws.SetValue(i + 1, j + 1, f(j).Trim(""""c)) : Next
                Next
                wb.m_objActive = ws
                Return wb
            End If
            Dim cur As SheetBase = Nothing
            For Each raw In lines.Skip(1)
                If raw.Trim() = "" OrElse raw.StartsWith("#") Then Continue For
                Dim t = raw.Split(ChrW(9))
                Select Case t(0).ToLowerInvariant()
                    Case "password" : wb.m_strPassword = Xl.Unesc(t(1))
                    Case "writepassword" : wb.m_strWritePassword = Xl.Unesc(t(1))
                    Case "sheet", "chartsheet"
                        cur = If(t(0).ToLowerInvariant() = "sheet", CType(New Worksheet(wb, Xl.Unesc(t(1))), SheetBase), New ChartSheet(wb, Xl.Unesc(t(1))))
                        wb.m_lstSheets.Add(cur)
                        For Each kv In Keys(t, 2)
                            If kv.Key = "visible" Then cur.m_intVisible = CInt(kv.Value)
                        Next
                    Case "cell"
                        Dim ws = DirectCast(cur, Worksheet)
                        Dim a = Xl.ParseArea(t(1))
                        Dim x As New Cell
                        Dim s = Xl.Unesc(t(3))
                        Select Case t(2)
                            Case "s" : x.Value = s
                            Case "n" : x.Value = Double.Parse(s, Inv)
                            Case "d" : x.Value = DateTime.ParseExact(s, {"yyyy-MM-ddTHH:mm:ss", "yyyy-MM-dd"}, Inv, DateTimeStyles.None)
                            Case "b" : x.Value = String.Equals(s, "TRUE", StringComparison.OrdinalIgnoreCase)
                            Case "f" : x.Formula = s
                        End Select
                        For Each kv In Keys(t, 4) : x.SetFmt(kv.Key, kv.Value) : Next
                        ws.Put(a.R1, a.C1, x)
                    Case "row", "col"
                        Dim ws = DirectCast(cur, Worksheet)
                        Dim d = If(t(0) = "row", ws.RowFmt, ws.ColFmt)
                        Dim n = If(IsNumeric(t(1)), CInt(t(1)), Xl.ColNum(t(1)))
                        d(n) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        For Each kv In Keys(t, 2) : d(n)(kv.Key) = kv.Value : Next
                    Case "object"
                        Dim b As Bag = If(t(1) = "window", New Window(), New Bag(t(1)))
                        For Each kv In Keys(t, 2) : b.Props(kv.Key) = Loaded(kv.Value) : Next
                        Dim ws = TryCast(cur, Worksheet)
                        Select Case t(1)
                            Case "merge" : ws.Merges.Add(Xl.ParseArea(CStr(b.Props("range"))))
                            Case "protection"
                                ws.m_blnProtected = True : ws.m_strPassword = If(b.Props.ContainsKey("password"), CStr(b.Props("password")), "")
                            Case "workbookprotection"
                                wb.m_blnProtected = True : wb.m_strProtectPassword = If(b.Props.ContainsKey("password"), CStr(b.Props("password")), "")
                            Case "window", "workbook"
                                If t(1) = "window" Then wb.Windows(1).Props.Clear()
                                If t(1) = "window" Then
                                    Dim w = DirectCast(wb.Windows(1), Window)
                                    For Each kv In b.Props : w.Props(kv.Key) = kv.Value : Next
                                Else
                                    wb.Objects.Add(b)
                                End If
                            Case Else
                                Dim f As Func(Of SheetBase, Bag, Bag) = Nothing
                                If Kinds.TryGetValue(t(1), f) Then b = f(cur, b)
                                If b IsNot Nothing Then cur.Objects.Add(b)
                        End Select
                End Select
            Next
            If Not String.IsNullOrEmpty(wb.m_strPassword) AndAlso wb.m_strPassword <> strPassword Then Throw Xl.Fail()
            If Not String.IsNullOrEmpty(wb.m_strWritePassword) AndAlso wb.m_strWritePassword <> strWritePassword Then wb.ReadOnly = True
            If wb.m_lstSheets.Count = 0 Then wb.m_lstSheets.Add(New Worksheet(wb, "Sheet1"))
            ' The saved file records no active sheet, so after loading, the first visible sheet
            ' (or the first sheet) is active. Excel instead reopens a workbook on the sheet that
            ' was active when it was saved.
            wb.m_objActive = If(wb.m_lstSheets.FirstOrDefault(Function(s) s.m_intVisible = -1), wb.m_lstSheets(0))
            Return wb
        End Function

        ''' <summary>A recorded value read back: True/False as Boolean, plain numbers as Double, else text.</summary>
        Private Shared Function Loaded(ByVal s As String) As Object
            If s = "True" OrElse s = "False" Then Return s = "True"
            Dim d As Double
            If Double.TryParse(s, NumberStyles.Float, Inv, d) AndAlso Xl.NumText(d) = s Then Return d
            Return s
        End Function

        Private Shared Iterator Function Keys(ByVal t() As String, ByVal start As Integer) As IEnumerable(Of KeyValuePair(Of String, String))
            For i = start To t.Length - 1
                Dim e = t(i).IndexOf("="c)
                If e > 0 Then Yield New KeyValuePair(Of String, String)(t(i).Substring(0, e), Xl.Unesc(t(i).Substring(e + 1)))
            Next
        End Function

        Private Shared Function Fmts(ByVal d As Dictionary(Of String, String)) As String
            If d Is Nothing Then Return ""
            Return String.Concat(d.Select(Function(p) vbTab & p.Key & "=" & Xl.Esc(p.Value)))
        End Function

        Public Shared Sub Save(ByVal wb As Workbook, ByVal strFile As String)
            Dim sb As New StringBuilder("EXCELSTANDIN 1" & vbLf)
            If Not String.IsNullOrEmpty(wb.m_strPassword) Then sb.Append("password" & vbTab & Xl.Esc(wb.m_strPassword) & vbLf)
            If Not String.IsNullOrEmpty(wb.m_strWritePassword) Then sb.Append("writepassword" & vbTab & Xl.Esc(wb.m_strWritePassword) & vbLf)
            Dim first = True
            For Each s In wb.m_lstSheets
                sb.Append(If(TypeOf s Is Worksheet, "sheet", "chartsheet") & vbTab & Xl.Esc(s.Name) & If(s.m_intVisible = -1, "", vbTab & "visible=" & s.m_intVisible) & vbLf)
                Dim ws = TryCast(s, Worksheet)
                If ws IsNot Nothing Then
                    For Each k In ws.Store.Keys.OrderBy(Function(x) x)
                        Dim x = ws.Store(k)
                        Dim kind = "-", content = ""
                        If x.Formula IsNot Nothing Then
                            kind = "f" : content = x.Formula
                        ElseIf TypeOf x.Value Is Double Then
                            kind = "n" : content = Xl.NumText(CDbl(x.Value))
                        ElseIf TypeOf x.Value Is DateTime Then
                            kind = "d" : content = CDate(x.Value).ToString("yyyy-MM-ddTHH:mm:ss", Inv)
                        ElseIf TypeOf x.Value Is Boolean Then
                            kind = "b" : content = If(CBool(x.Value), "TRUE", "FALSE")
                        ElseIf x.Value IsNot Nothing Then
                            kind = "s" : content = x.Value.ToString()
                        End If
                        sb.Append("cell" & vbTab & Xl.Addr(CInt(k >> 10), CInt(k And 1023), False) & vbTab & kind & vbTab & Xl.Esc(content) & Fmts(x.F) & vbLf)
                    Next
                    For Each p In ws.RowFmt.Where(Function(q) q.Value.Count > 0).OrderBy(Function(q) q.Key) : sb.Append("row" & vbTab & p.Key & Fmts(p.Value) & vbLf) : Next
                    For Each p In ws.ColFmt.Where(Function(q) q.Value.Count > 0).OrderBy(Function(q) q.Key) : sb.Append("col" & vbTab & p.Key & Fmts(p.Value) & vbLf) : Next
                    For Each m In ws.Merges : sb.Append("object" & vbTab & "merge" & vbTab & "range=" & Xl.AreaAddr(m, False, False) & vbLf) : Next
                    If ws.m_blnProtected Then sb.Append("object" & vbTab & "protection" & vbTab & "password=" & Xl.Esc(ws.m_strPassword) & vbLf)
                End If
                For Each b In s.Objects.Where(Function(o) o.Props.Count > 0) : sb.Append(b.SaveLine() & vbLf) : Next
                If first Then
                    For Each b In wb.Objects.Where(Function(o) o.Props.Count > 0) : sb.Append(b.SaveLine() & vbLf) : Next
                    If wb.m_blnProtected Then sb.Append("object" & vbTab & "workbookprotection" & vbTab & "password=" & Xl.Esc(wb.m_strProtectPassword) & vbLf)
                    first = False
                End If
            Next
            WriteText(strFile, sb.ToString())
        End Sub

        ''' <summary>Each sheet's used range as an HTML table of displayed texts.</summary>
        Public Shared Sub WriteHtml(ByVal strFile As String, ByVal sheets As IEnumerable(Of Worksheet))
            Dim sb As New StringBuilder("<html><head><meta charset=""utf-8""></head><body>" & vbLf)
            For Each ws In sheets
                sb.Append("<h2>" & Net.WebUtility.HtmlEncode(ws.Name) & "</h2>" & vbLf & HtmlTable(ws, ws.Used()) & vbLf)
            Next
            sb.Append("</body></html>" & vbLf)
            WriteText(strFile, sb.ToString())
        End Sub

        ''' <summary>The area's displayed texts as an HTML table.</summary>
        Friend Shared Function HtmlTable(ByVal ws As Worksheet, ByVal a As Area) As String
            Dim rg As New Range(ws, a), sb As New StringBuilder("<table border=""1"">" & vbLf)
            For r = a.R1 To a.R2
                sb.Append("<tr>")
                For c = a.C1 To a.C2 : sb.Append("<td>" & Net.WebUtility.HtmlEncode(rg.Display(r, c)) & "</td>") : Next
                sb.Append("</tr>" & vbLf)
            Next
            Return sb.Append("</table>").ToString()
        End Function

        ''' <summary>Writes a file as UTF-8 text; any failure → 1004.</summary>
        Friend Shared Sub WriteText(ByVal strFile As String, ByVal s As String)
            Try
                IO.File.WriteAllText(IoPath(strFile), s, New UTF8Encoding(False))
            Catch ex As Exception
                Throw Xl.Fail()
            End Try
        End Sub
    End Class

End Namespace
