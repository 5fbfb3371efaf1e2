' Stand-in, not the real program: Excel's editing members of Range for the Excel stand-in (Find, Replace, Sort, AutoFill, TextToColumns, SpecialCells, CopyFromRecordset).
Imports System.Text
Imports System.Text.RegularExpressions
Imports Pos = System.Collections.Generic.KeyValuePair(Of Integer, Integer)

Namespace XlStandIn

    ''' <summary>The criteria of the last Find (kept by the Application, as Excel does, for FindNext).</summary>
    Friend Class FindSpec
        Public What As String = "", LookIn As Integer = -4123, LookAt As Integer = 2, Order As Integer = 1, MatchCase As Boolean
        Public Function Rx() As Regex
            Dim s = Regex.Replace(What, "~[*?~]|[*?]|[^*?~]+|~", Function(m) If(m.Value = "*", ".*", If(m.Value = "?", ".", Regex.Escape(If(m.Length = 2 AndAlso m.Value(0) = "~"c, m.Value.Substring(1), m.Value)))))
            Return New Regex(If(LookAt = 1, "^(?:" & s & ")$", s), If(MatchCase, RegexOptions.None, RegexOptions.IgnoreCase) Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
        End Function
    End Class

    Partial Public Class Application
        Friend m_objFind As FindSpec
    End Class

    Partial Public Class Range
        Private Shared Function Flag(ByVal v As Object) As Boolean
            Return Not Xl.Missing(v) AndAlso CBool(v)
        End Function

        Private Shared Function IntOr(ByVal v As Object, ByVal d As Integer) As Integer
            Return If(Xl.Missing(v), d, Convert.ToInt32(v))
        End Function

        ' ---- Find / FindNext / Replace ----

        Public Function Find(ByVal What As Object, Optional ByVal After As Object = Nothing, Optional ByVal LookIn As Object = Nothing, Optional ByVal LookAt As Object = Nothing, Optional ByVal SearchOrder As Object = Nothing, Optional ByVal SearchDirection As Object = 1, Optional ByVal MatchCase As Object = Nothing, Optional ByVal MatchByte As Object = Nothing, Optional ByVal SearchFormat As Object = Nothing) As Range
            Dim o = If(Application.m_objFind, New FindSpec)
            ' MatchByte and SearchFormat are ignored here, whereas in Excel SearchFormat:=True
            ' also requires each found cell to have the format set in Application.FindFormat.
            Dim f As New FindSpec With {.What = Xl.Str(What), .LookIn = IntOr(LookIn, o.LookIn), .LookAt = IntOr(LookAt, o.LookAt), .Order = IntOr(SearchOrder, o.Order),
                                        .MatchCase = If(Xl.Missing(MatchCase), o.MatchCase, CBool(MatchCase))}
            Application.m_objFind = f
            Return Seek(f, After, IntOr(SearchDirection, 1) = 2)
        End Function

        Public Function FindNext(Optional ByVal After As Object = Nothing) As Range
            Return Seek(If(Application.m_objFind, New FindSpec), After, False)
        End Function

        ''' <summary>The texts a cell is matched on: comment, formula (else constant) or value (displayed and plain).</summary>
        Private Function FindTexts(ByVal r As Integer, ByVal c As Integer, ByVal intLookIn As Integer) As String()
            If intLookIn = -4144 Then Return {Sheet.GetCell(r, c)?.Fmt("comment")}
            If intLookIn = -4163 Then Return {Display(r, c), Calc.Txt(Sheet.CellValue(r, c))}
            Return {CStr(FormulaOf(r, c))}
        End Function

        ''' <summary>The first matching cell after `after` in search order (within the used part of the areas), wrapping round (after itself last); Nothing when none.</summary>
        Private Function Seek(ByVal f As FindSpec, ByVal After As Object, ByVal blnBack As Boolean) As Range
            Dim rx = f.Rx(), u = Sheet.Used(), bc = f.Order = 2
            Dim cl = m_lstAreas.Where(Function(a) Overlap(a, u)).Select(Function(a) New Area(Math.Max(a.R1, u.R1), Math.Max(a.C1, u.C1), Math.Min(a.R2, u.R2), Math.Min(a.C2, u.C2))).ToList()
            If cl.Count = 0 Then Return Nothing
            Dim r1 = cl.Min(Function(a) a.R1), c1 = cl.Min(Function(a) a.C1), r2 = cl.Max(Function(a) a.R2), c2 = cl.Max(Function(a) a.C2)
            Dim o1 = If(bc, c1, r1), o2 = If(bc, c2, r2), i1 = If(bc, r1, c1), i2 = If(bc, r2, c2), n = CLng(i2 - i1 + 1), total = n * (o2 - o1 + 1)
            Dim aft = If(Xl.Missing(After), Me, Sheet.ToRange(After))
            Dim ao = If(bc, aft.Column, aft.Row), ai = If(bc, aft.Row, aft.Column)
            Dim v = If(ao < o1, -0.5, If(ao > o2, total - 0.5, (ao - o1) * n + If(ai < i1, -0.5, If(ai > i2, n - 0.5, ai - i1))))
            Dim k0 = CLng(If(blnBack, Math.Ceiling(v) - 1, Math.Floor(v) + 1))
            For s = 0L To total - 1
                Dim k = ((k0 + If(blnBack, -s, s)) Mod total + total) Mod total
                Dim o = CInt(o1 + k \ n), i = CInt(i1 + k Mod n), r = If(bc, i, o), c = If(bc, o, i)
                If Not Sheet.Store.ContainsKey(Worksheet.Key(r, c)) OrElse Not cl.Any(Function(a) a.Contains(r, c)) Then Continue For
                If FindTexts(r, c, f.LookIn).Any(Function(t) t IsNot Nothing AndAlso rx.IsMatch(t)) Then Return New Range(Sheet, New Area(r, c, r, c))
            Next
            Return Nothing
        End Function

        ''' <summary>Replaces in the formulas / constants of the cells (whole or part, case per MatchCase); retypes changed cells.</summary>
        Public Function Replace(ByVal What As Object, ByVal Replacement As Object, Optional ByVal LookAt As Object = Nothing, Optional ByVal SearchOrder As Object = Nothing, Optional ByVal MatchCase As Object = Nothing, Optional ByVal MatchByte As Object = Nothing, Optional ByVal SearchFormat As Object = Nothing, Optional ByVal ReplaceFormat As Object = Nothing) As Boolean
            Dim o = If(Application.m_objFind, New FindSpec)
            ' Unlike Excel, Replace here stores neither LookAt nor MatchCase in the Application's
            ' saved find settings, so a later Find does not inherit them. SearchOrder, MatchByte,
            ' SearchFormat and ReplaceFormat are ignored, whereas Excel can replace by format.
            Dim rx = New FindSpec With {.What = Xl.Str(What), .LookAt = IntOr(LookAt, o.LookAt), .MatchCase = If(Xl.Missing(MatchCase), o.MatchCase, CBool(MatchCase))}.Rx()
            Dim rep = Xl.Str(Replacement)
            For Each p In UsedPositions().Distinct().ToList()
                Dim s = CStr(FormulaOf(p.Key, p.Value))
                If s = "" Then Continue For
                Dim t = rx.Replace(s, Function(m) If(m.Length = 0, "", rep))
                If t = s Then Continue For
                Sheet.CheckWrite({New Area(p.Key, p.Value, p.Key, p.Value)})
                Sheet.SetValue(p.Key, p.Value, t)
            Next
            Sheet.Changed()
            Return True
        End Function

        ' ---- Sort ----

        Private Shared Function Rank(ByVal v As Object) As Integer
            If v Is Nothing OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then Return 4
            If TypeOf v Is Double OrElse TypeOf v Is DateTime Then Return 0
            Return If(TypeOf v Is String, 1, If(TypeOf v Is Boolean, 2, 3))
        End Function

        ''' <summary>Sorts the rows of the first area by up to three key columns (numbers, text, logicals, errors; blanks last); stable.</summary>
        Public Function Sort(Optional ByVal Key1 As Object = Nothing, Optional ByVal Order1 As Object = Nothing, Optional ByVal Key2 As Object = Nothing, Optional ByVal Type As Object = Nothing, Optional ByVal Order2 As Object = Nothing, Optional ByVal Key3 As Object = Nothing, Optional ByVal Order3 As Object = Nothing, Optional ByVal Header As Object = Nothing, Optional ByVal OrderCustom As Object = Nothing, Optional ByVal MatchCase As Object = Nothing, Optional ByVal Orientation As Object = Nothing, Optional ByVal SortMethod As Object = Nothing, Optional ByVal DataOption1 As Object = Nothing, Optional ByVal DataOption2 As Object = Nothing, Optional ByVal DataOption3 As Object = Nothing) As Object
            Dim u = Sheet.Used()
            ' Only Header = 1 (xlYes) keeps the first row in place; xlGuess (0) is treated as no
            ' header, whereas Excel guesses from the first row whether it is one.
            Dim a As New Area(A0.R1 + If(IntOr(Header, 2) = 1, 1, 0), A0.C1, Math.Min(A0.R2, u.R2), Math.Min(A0.C2, u.C2))
            If a.R1 > Math.Min(A0.R2, u.R2) Then Return True
            Sheet.CheckWrite({a})
            Dim ks As New List(Of Integer())
            ' Orientation, OrderCustom and the DataOption arguments are ignored, so rows are
            ' always reordered. Excel instead sorts columns for xlLeftToRight (2), uses a custom
            ' list for OrderCustom, and compares numeric text as numbers for xlSortTextAsNumbers.
            For Each k In New Object()() {New Object() {Key1, Order1}, New Object() {Key2, Order2}, New Object() {Key3, Order3}}
                If Xl.Missing(k(0)) Then Continue For
                Dim c = If(TypeOf k(0) Is Range, DirectCast(k(0), Range).Column, Sheet.ToRange(k(0)).Column)
                If c < a.C1 OrElse c > a.C2 Then Throw Xl.Fail()
                ks.Add({c, IntOr(k(1), 1)})
            Next
            If ks.Count = 0 Then ks.Add({a.C1, 1})
            Dim cmpText = If(Flag(MatchCase), StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase)
            Dim vals = Enumerable.Range(a.R1, a.Rows).Select(Function(r) ks.Select(Function(k) Sheet.CellValue(r, k(0))).ToArray()).ToArray()
            Dim idx = Enumerable.Range(0, a.Rows).ToList()
            idx.Sort(Function(i, j)
                         For n = 0 To ks.Count - 1
                             Dim x = vals(i)(n), y = vals(j)(n), rx = Rank(x), ry = Rank(y), d = 0
                             If rx = 4 OrElse ry = 4 OrElse rx <> ry Then
                                 d = rx.CompareTo(ry)
                                 If rx <> 4 AndAlso ry <> 4 AndAlso ks(n)(1) = 2 Then d = -d
                             Else
                                 If rx = 0 Then d = Xl.ToDbl(x).CompareTo(Xl.ToDbl(y))
                                 If rx = 1 Then d = String.Compare(CStr(x), CStr(y), cmpText)
                                 If rx = 2 Then d = CBool(y).CompareTo(CBool(x))
                                 If ks(n)(1) = 2 Then d = -d
                             End If
                             If d <> 0 Then Return d
                         Next
                         Return i.CompareTo(j)
                     End Function)
            Dim old As New Dictionary(Of Long, Cell)
            For Each p In Sheet.KeysIn(a)
                old(Worksheet.Key(p.Key, p.Value)) = Sheet.GetCell(p.Key, p.Value)
                Sheet.Store.Remove(Worksheet.Key(p.Key, p.Value))
            Next
            For i = 0 To a.Rows - 1
                Dim src = a.R1 + idx(i), dst = a.R1 + i
                For c = a.C1 To a.C2
                    Dim x As Cell = Nothing
                    If Not old.TryGetValue(Worksheet.Key(src, c), x) Then Continue For
                    If x.Formula IsNot Nothing Then x.Formula = Calc.Shift(x.Formula, dst - src, 0)
                    Sheet.Put(dst, c, x)
                Next
            Next
            Sheet.Changed()
            Return True
        End Function

        ' ---- AutoFill / AutoComplete ----

        ''' <summary>Fills Destination (the source extended down or right): copies, or a linear series (Type 2; Type 0 from two numbers or from dates); formulas shift.</summary>
        Public Function AutoFill(ByVal Destination As Object, Optional ByVal Type As Object = 0) As Object
            Dim s = A0, d = Sheet.ToRange(Destination).m_lstAreas(0), t = IntOr(Type, 0)
            If Not d.Contains(s.R1, s.C1) OrElse Not d.Contains(s.R2, s.C2) OrElse d.R1 <> s.R1 OrElse d.C1 <> s.C1 Then Throw Xl.Fail()
            Dim down = d.Rows > s.Rows, n = If(down, s.Rows, s.Cols), m = If(down, d.Rows, d.Cols)
            Sheet.CheckWrite({d})
            For L = 0 To If(down, s.Cols, s.Rows) - 1
                Dim at = Function(i As Integer) If(down, New Pos(s.R1 + i, s.C1 + L), New Pos(s.R1 + L, s.C1 + i))
                Dim src = Enumerable.Range(0, n).Select(Function(i) Sheet.GetCell(at(i).Key, at(i).Value)).ToArray()
                Dim isNum = src.All(Function(x) x IsNot Nothing AndAlso x.Formula Is Nothing AndAlso (TypeOf x.Value Is Double OrElse TypeOf x.Value Is DateTime))
                Dim isDate = isNum AndAlso TypeOf src(0).Value Is DateTime
                ' Types 5 to 8 (days, weekdays, months, years) and 10 (growth trend) never make a
                ' series here. They copy the source, with only trailing digits of text counting
                ' up, whereas Excel steps dates by those units and fills a geometric series for
                ' 10.
                Dim series = isNum AndAlso (t = 2 OrElse t = 9 OrElse (t = 0 AndAlso (n >= 2 OrElse isDate)))
                Dim a0 = 0.0, b = 1.0
                If series Then
                    Dim ys = src.Select(Function(x) Xl.ToDbl(x.Value)).ToArray(), xm = (n - 1) / 2.0, ym = ys.Average()
                    If n > 1 Then b = Enumerable.Range(0, n).Sum(Function(i) (i - xm) * (ys(i) - ym)) / Enumerable.Range(0, n).Sum(Function(i) (i - xm) ^ 2)
                    a0 = ym - b * xm
                End If
                For i = n To m - 1
                    Dim j = i Mod n, p = at(i)
                    Dim y = If(src(j)?.Clone(), New Cell), cur = Sheet.GetCell(p.Key, p.Value)
                    If t = 3 Then y.Value = cur?.Value : y.Formula = cur?.Formula
                    If t = 4 Then y.F = cur?.Clone().F
                    If t <> 3 Then
                        If series Then
                            Dim v = Math.Round(a0 + b * i, 10)
                            y.Value = If(isDate, CObj(DateTime.FromOADate(v)), v)
                        ElseIf y.Formula IsNot Nothing Then
                            y.Formula = Calc.Shift(y.Formula, If(down, i - j, 0), If(down, 0, i - j))
                        ElseIf t <> 1 AndAlso TypeOf y.Value Is String AndAlso Regex.IsMatch(CStr(y.Value), "\d+$") Then
                            Dim mt = Regex.Match(CStr(y.Value), "\d+$")
                            y.Value = CStr(y.Value).Substring(0, mt.Index) & (CLng(mt.Value) + (i \ n) * n).ToString().PadLeft(mt.Length, "0"c)
                        End If
                    End If
                    Sheet.Put(p.Key, p.Value, y)
                Next
            Next
            Sheet.Changed()
            Return True
        End Function

        ''' <summary>The one text entry of the column that starts with [String] (ignoring case), else "".</summary>
        Public Function AutoComplete(ByVal [String] As Object) As String
            Dim s = Xl.Str([String])
            If s = "" Then Return ""
            Dim l = Sheet.KeysIn(New Area(1, A0.C1, Xl.MaxRow, A0.C1)).Select(Function(p) Sheet.CellValue(p.Key, p.Value)).OfType(Of String)().
                Where(Function(v) v.StartsWith(s, StringComparison.CurrentCultureIgnoreCase)).Distinct(StringComparer.CurrentCultureIgnoreCase).ToList()
            Return If(l.Count = 1, l(0), "")
        End Function

        ' ---- TextToColumns ----

        ''' <summary>Splits the texts of a one-column range at the chosen delimiters into Destination's row and the columns right of it.</summary>
        Public Function TextToColumns(Optional ByVal Destination As Object = Nothing, Optional ByVal DataType As Object = 1, Optional ByVal TextQualifier As Object = 1, Optional ByVal ConsecutiveDelimiter As Object = False, Optional ByVal Tab As Object = False, Optional ByVal Semicolon As Object = False, Optional ByVal Comma As Object = False, Optional ByVal Space As Object = False, Optional ByVal Other As Object = False, Optional ByVal OtherChar As Object = Nothing, Optional ByVal FieldInfo As Object = Nothing, Optional ByVal DecimalSeparator As Object = Nothing, Optional ByVal ThousandsSeparator As Object = Nothing, Optional ByVal TrailingMinusNumbers As Object = Nothing) As Object
            If m_lstAreas.Count > 1 OrElse A0.Cols > 1 Then Throw Xl.Fail()
            Dim dst = If(Xl.Missing(Destination), Me, Sheet.ToRange(Destination))
            ' DataType is ignored, so text is always split at delimiters, whereas Excel's
            ' xlFixedWidth (2) splits at the positions given in FieldInfo. The per-column formats
            ' of FieldInfo (for example, skip or text) and the DecimalSeparator,
            ' ThousandsSeparator and TrailingMinusNumbers arguments are ignored too.
            Dim seps = If(Flag(Tab), vbTab, "") & If(Flag(Semicolon), ";", "") & If(Flag(Comma), ",", "") & If(Flag(Space), " ", "") & If(Flag(Other) AndAlso Not Xl.Missing(OtherChar), (CStr(OtherChar) & " ").Substring(0, 1), "")
            Dim q = IntOr(TextQualifier, 1), qc = If(q = 1, """", If(q = 2, "'", ""))
            Dim rows = Sheet.KeysIn(A0).Select(Function(p) New KeyValuePair(Of Integer, String)(p.Key, Display(p.Key, p.Value))).ToList()
            For Each rw In rows
                Dim f = XlData.SplitLine(rw.Value, seps.ToCharArray(), If(qc = "", ChrW(0), qc(0)), Flag(ConsecutiveDelimiter))
                Dim r = dst.Row + rw.Key - A0.R1
                dst.Sheet.CheckWrite({New Area(r, dst.Column, r, dst.Column + f.Count - 1)})
                For j = 0 To f.Count - 1
                    If dst.Column + j <= Xl.MaxCol Then dst.Sheet.SetValue(r, dst.Column + j, f(j))
                Next
            Next
            dst.Sheet.Changed()
            Return True
        End Function

        ' ---- SpecialCells ----

        ''' <summary>Cells of a kind: -4144 comments, 2 constants / -4123 formulas (Value: 1 numbers, 2 text, 4 logicals, 16 errors), 4 blanks, 11 last cell; error 1004 when none.</summary>
        Public Function SpecialCells(ByVal Type As Object, Optional ByVal Value As Object = Nothing) As Range
            Dim t = Convert.ToInt32(Type), mask = IntOr(Value, 23), u = Sheet.Used()
            If t = 11 Then Return New Range(Sheet, New Area(u.R2, u.C2, u.R2, u.C2))
            Dim areas = If(m_lstAreas.Count = 1 AndAlso A0.Rows * A0.Cols = 1, New List(Of Area) From {u}, m_lstAreas)
            Dim ps As IEnumerable(Of Pos)
            If t = 4 Then
                ps = areas.Where(Function(a) Overlap(a, u)).SelectMany(Function(a) AllIn(New Area(Math.Max(a.R1, u.R1), Math.Max(a.C1, u.C1), Math.Min(a.R2, u.R2), Math.Min(a.C2, u.C2)))).
                    Where(Function(p) Sheet.GetCell(p.Key, p.Value) Is Nothing OrElse (Sheet.GetCell(p.Key, p.Value).Value Is Nothing AndAlso Sheet.GetCell(p.Key, p.Value).Formula Is Nothing))
            Else
                ps = areas.SelectMany(Function(a) Sheet.KeysIn(a)).Where(
                    Function(p)
                        Dim x = Sheet.GetCell(p.Key, p.Value)
                        If t = -4144 Then Return x.Fmt("comment") IsNot Nothing
                        ' Any type other than comments, constants, formulas, blanks and the last
                        ' cell finds no cell here and raises 1004. Excel handles more types: for
                        ' example, xlCellTypeVisible (12) returns the visible cells, and the
                        ' validation and conditional-format types return the cells that have them.
                        If t <> 2 AndAlso t <> -4123 Then Return False
                        If (x.Formula IsNot Nothing) <> (t = -4123) OrElse (t = 2 AndAlso x.Value Is Nothing) Then Return False
                        Dim v = Sheet.CellValue(p.Key, p.Value)
                        Dim k = If(TypeOf v Is Double OrElse TypeOf v Is DateTime, 1, If(TypeOf v Is Boolean, 4, If(TypeOf v Is XlErr, 16, 2)))
                        Return (mask And k) <> 0
                    End Function)
            End If
            Dim l As New List(Of Area)
            For Each p In ps.Distinct().OrderBy(Function(q) (CLng(q.Key) << 10) Or q.Value)
                Dim z = l.Count - 1
                If z >= 0 AndAlso l(z).R1 = p.Key AndAlso l(z).C2 = p.Value - 1 Then l(z) = New Area(p.Key, l(z).C1, p.Key, p.Value) Else l.Add(New Area(p.Key, p.Value, p.Key, p.Value))
            Next
            If l.Count = 0 Then Err.Raise(1004, , "No cells were found.")
            Return New Range(Sheet, l)
        End Function

        Private Shared Iterator Function AllIn(ByVal a As Area) As IEnumerable(Of Pos)
            For r = a.R1 To a.R2
                For c = a.C1 To a.C2 : Yield New Pos(r, c) : Next
            Next
        End Function

        ' ---- CopyFromRecordset ----

        ''' <summary>Writes the recordset's rows from the current record to EOF at the top-left cell; returns the number of rows.</summary>
        Public Function CopyFromRecordset(ByVal Data As Object, Optional ByVal MaxRows As Object = Nothing, Optional ByVal MaxColumns As Object = Nothing) As Integer
            Dim rs As Object = Data
            Dim nf = Math.Min(CInt(rs.Fields.Count), IntOr(MaxColumns, Integer.MaxValue)), mr = IntOr(MaxRows, Integer.MaxValue), n = 0
            While n < mr AndAlso Not CBool(rs.EOF)
                For i = 0 To Math.Min(nf, Xl.MaxCol - A0.C1 + 1) - 1
                    Dim v As Object = rs.Fields(i).Value
                    Dim x = Sheet.Need(A0.R1 + n, A0.C1 + i)
                    x.Formula = Nothing
                    x.Value = If(TypeOf v Is String, If(CStr(v) = "", Nothing, v), Xl.Typed(v))
                    Sheet.Put(A0.R1 + n, A0.C1 + i, x)
                Next
                n += 1
                rs.MoveNext()
            End While
            Sheet.Changed()
            Return n
        End Function
    End Class

End Namespace
