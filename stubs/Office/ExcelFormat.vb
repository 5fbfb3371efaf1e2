' Stand-in, not the real program: Excel's Font, Interior, Borders and Comment objects and displayed text for the Excel stand-in.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace XlStandIn

    Partial Public Module Xl
        Private ReadOnly Palette As Integer() = "000000 FFFFFF FF0000 00FF00 0000FF FFFF00 FF00FF 00FFFF 800000 008000 000080 808000 800080 008080 C0C0C0 808080 9999FF 993366 FFFFCC CCFFFF 660066 FF8080 0066CC CCCCFF 000080 FF00FF FFFF00 00FFFF 800080 800000 008080 0000FF 00CCFF CCFFFF CCFFCC FFFF99 99CCFF FF99CC CC99FF FFCC99 3366FF 33CCCC 99CC00 FFCC00 FF9900 FF6600 666699 969696 003366 339966 003300 333300 993300 993366 333399 333333".Split(" "c).Select(Function(h)
                Dim v = Convert.ToInt32(h, 16)
                Return ((v >> 16) And 255) Or (v And &HFF00) Or ((v And 255) << 16)
            End Function).ToArray()

        ''' <summary>Colour (BGR) of a palette index 1..56.</summary>
        Public Function IndexColor(ByVal i As Integer) As Integer
            If i < 1 OrElse i > 56 Then Return If(i = 2, 16777215, 0)
            Return Palette(i - 1)
        End Function

        Public Function ColorIndexOf(ByVal col As Integer) As Integer
            Dim best = 1, bd = Double.MaxValue
            For i = 0 To 55
                Dim p = Palette(i)
                Dim d = ((p And 255) - (col And 255)) ^ 2 + (((p >> 8) And 255) - ((col >> 8) And 255)) ^ 2 + (((p >> 16) And 255) - ((col >> 16) And 255)) ^ 2
                If d < bd Then bd = d : best = i + 1
            Next
            Return best
        End Function

        ''' <summary>The displayed text of a value under a number format.</summary>
        Public Function Show(ByVal v As Object, ByVal fmt As String) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is String Then Return CStr(v)
            If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
            Dim general = fmt Is Nothing OrElse fmt = "" OrElse String.Equals(fmt, "General", StringComparison.OrdinalIgnoreCase) OrElse fmt = "@"
            Try
                If IsDateFormat(fmt) AndAlso (TypeOf v Is Double OrElse TypeOf v Is DateTime) Then
                    Dim dt = If(TypeOf v Is DateTime, CDate(v), DateTime.FromOADate(CDbl(v)))
                    Return dt.ToString(NetDate(fmt), CultureInfo.CurrentCulture)
                End If
                If TypeOf v Is DateTime Then
                    Dim dt = CDate(v)
                    Return If(dt.TimeOfDay.Ticks = 0, dt.ToShortDateString(), dt.ToShortDateString() & " " & dt.ToString("H:mm"))
                End If
                Dim d = Convert.ToDouble(v)
                If general Then
                    If d = Math.Floor(d) AndAlso Math.Abs(d) < 100000000000.0 Then Return d.ToString("0", CultureInfo.CurrentCulture)
                    If Math.Abs(d) >= 100000000000.0 OrElse (Math.Abs(d) < 0.000000001 AndAlso d <> 0) Then Return d.ToString("0.#####E+00", CultureInfo.CurrentCulture)
                    Dim digits = Math.Max(0, 9 - CInt(Math.Floor(Math.Log10(Math.Max(1, Math.Abs(d))))))
                    Return Math.Round(d, digits).ToString("0.##########", CultureInfo.CurrentCulture)
                End If
                Return Strings.Format(d, Regex.Replace(fmt, "\[[^\]]*\]|_.|\*.", ""))
            Catch
                Return v.ToString()
            End Try
        End Function

        Private Function IsDateFormat(ByVal fmt As String) As Boolean
            If fmt Is Nothing Then Return False
            Dim f = Regex.Replace(fmt, """[^""]*""|\[[^\]]*\]", "").ToLowerInvariant()
            Return f.IndexOfAny("ydhs".ToCharArray()) >= 0 OrElse (f.Contains("m") AndAlso Not f.Contains("0") AndAlso Not f.Contains("#"))
        End Function

        Private Function NetDate(ByVal fmt As String) As String
            Dim f = Regex.Replace(fmt, "\[[^\]]*\]", "").Replace("AM/PM", "tt").Replace("am/pm", "tt").Replace("/", "'/'")
            f = Regex.Replace(f, "m+", Function(m)
                                            Dim before = f.Substring(0, m.Index).TrimEnd(":"c, " "c), after = f.Substring(m.Index + m.Length).TrimStart(":"c)
                                            If before.EndsWith("h", StringComparison.OrdinalIgnoreCase) OrElse after.StartsWith("s", StringComparison.OrdinalIgnoreCase) Then Return m.Value
                                            Return m.Value.ToUpperInvariant()
                                        End Function, RegexOptions.IgnoreCase)
            If f.Contains("tt") Then f = f.Replace("H", "h") Else f = f.Replace("h", "H")
            Return f.Replace("D", "d").Replace("Y", "y")
        End Function
    End Module

    ''' <summary>Range.Font: per cell, read back from the top-left cell.</summary>
    Public Class Font
        Private ReadOnly r As Range
        Public Sub New(ByVal rng As Range)
            r = rng
        End Sub
        ''' <summary>
        ''' Returns a plain Boolean, so Bold, Italic and the other flags built on it never give Null
        ''' for a range whose cells differ, unlike Excel, which returns Null there.
        ''' </summary>
        Private Function B(ByVal k As String) As Boolean
            Return r.GetFmt(k, "0") = "1"
        End Function
        Private Sub SetB(ByVal k As String, ByVal v As Object)
            r.SetFmt(k, If(CBool(v), "1", Nothing))
        End Sub
        Public Property Name As Object
            Get
                Return r.GetFmt("font", "Arial")
            End Get
            Set(ByVal v As Object)
                r.SetFmt("font", CStr(v))
            End Set
        End Property
        Public Property Size As Object
            Get
                Return Xl.ParseNum(r.GetFmt("size", "10"))
            End Get
            Set(ByVal v As Object)
                r.SetFmt("size", Xl.NumText(Convert.ToDouble(v)))
            End Set
        End Property
        Public Property Bold As Object
            Get
                Return B("bold")
            End Get
            Set(ByVal v As Object)
                SetB("bold", v)
            End Set
        End Property
        Public Property Italic As Object
            Get
                Return B("italic")
            End Get
            Set(ByVal v As Object)
                SetB("italic", v)
            End Set
        End Property
        Public Property Strikethrough As Object
            Get
                Return B("strike")
            End Get
            Set(ByVal v As Object)
                SetB("strike", v)
            End Set
        End Property
        Public Property Subscript As Object
            Get
                Return B("sub")
            End Get
            Set(ByVal v As Object)
                SetB("sub", v)
            End Set
        End Property
        Public Property Superscript As Object
            Get
                Return B("sup")
            End Get
            Set(ByVal v As Object)
                SetB("sup", v)
            End Set
        End Property
        Public Property Underline As Object
            Get
                Return CInt(r.GetFmt("underline", "-4142"))
            End Get
            Set(ByVal v As Object)
                Dim n = If(TypeOf v Is Boolean, If(CBool(v), 2, -4142), Convert.ToInt32(v))
                If Not {-4142, 2, -4119, 4, 5}.Contains(n) Then Throw Xl.Fail()
                r.SetFmt("underline", If(n = -4142, Nothing, CStr(n)))
            End Set
        End Property
        Public Property Color As Object
            Get
                Return CDbl(r.GetFmt("color", "0"))
            End Get
            Set(ByVal v As Object)
                r.SetFmt("color", CStr(Convert.ToInt32(v)))
                r.SetFmt("fontcolorindex", Nothing)
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return CInt(r.GetFmt("fontcolorindex", If(r.GetFmt("color", Nothing) Is Nothing, "-4105", CStr(Xl.ColorIndexOf(CInt(r.GetFmt("color", "0")))))))
            End Get
            Set(ByVal v As Object)
                Dim n = Convert.ToInt32(v)
                r.SetFmt("fontcolorindex", If(n < 1, Nothing, CStr(n)))
                r.SetFmt("color", If(n < 1, Nothing, CStr(Xl.IndexColor(n))))
            End Set
        End Property
        Public Property FontStyle As Object
            Get
                Return If(B("bold"), If(B("italic"), "Bold Italic", "Bold"), If(B("italic"), "Italic", "Regular"))
            End Get
            Set(ByVal v As Object)
                Dim s = CStr(v).ToLowerInvariant()
                SetB("bold", s.Contains("bold")) : SetB("italic", s.Contains("italic"))
            End Set
        End Property
    End Class

    ''' <summary>Range.Interior.</summary>
    Public Class Interior
        Private ReadOnly r As Range
        Public Sub New(ByVal rng As Range)
            r = rng
        End Sub
        Public Property Color As Object
            Get
                Return CDbl(r.GetFmt("interior", "16777215"))
            End Get
            Set(ByVal v As Object)
                Dim n = Convert.ToInt32(v)
                r.SetFmt("interior", CStr(n))
                r.SetFmt("colorindex", CStr(Xl.ColorIndexOf(n)))
                If r.GetFmt("pattern", Nothing) Is Nothing Then r.SetFmt("pattern", "1")
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return CInt(r.GetFmt("colorindex", "-4142"))
            End Get
            Set(ByVal v As Object)
                Dim n = Convert.ToInt32(v)
                If n < 1 Then
                    r.SetFmt("colorindex", Nothing) : r.SetFmt("interior", Nothing) : r.SetFmt("pattern", Nothing)
                Else
                    r.SetFmt("colorindex", CStr(n)) : r.SetFmt("interior", CStr(Xl.IndexColor(n)))
                    If r.GetFmt("pattern", Nothing) Is Nothing Then r.SetFmt("pattern", "1")
                End If
            End Set
        End Property
        Public Property Pattern As Object
            Get
                Return CInt(r.GetFmt("pattern", "-4142"))
            End Get
            Set(ByVal v As Object)
                Dim n = Convert.ToInt32(v)
                r.SetFmt("pattern", If(n = -4142, Nothing, CStr(n)))
            End Set
        End Property
        Public Property PatternColor As Object
            Get
                Return CDbl(r.GetFmt("patterncolor", "0"))
            End Get
            Set(ByVal v As Object)
                r.SetFmt("patterncolor", CStr(Convert.ToInt32(v)))
            End Set
        End Property
        Public Property PatternColorIndex As Object
            Get
                Return CInt(r.GetFmt("patterncolorindex", "-4105"))
            End Get
            Set(ByVal v As Object)
                r.SetFmt("patterncolorindex", CStr(Convert.ToInt32(v)))
            End Set
        End Property
    End Class

    ''' <summary>Range.Borders(i): kept per cell as border&lt;i&gt;=linestyle/weight/color; edges 7-10 touch only the range's outer cells.</summary>
    Public Class Border
        Private ReadOnly r As Range, i As Integer
        Public Sub New(ByVal rng As Range, ByVal idx As Integer)
            r = rng : i = idx
        End Sub
        Private Function Part(ByVal n As Integer) As String
            Return r.GetFmt("border" & i, "-4142/2/0").Split("/"c)(n)
        End Function
        Private Sub SetPart(ByVal n As Integer, ByVal v As String)
            For Each a In r.m_lstAreas
                Dim e = a
                Select Case i
                    Case 7 : e = New Area(a.R1, a.C1, a.R2, a.C1)
                    Case 8 : e = New Area(a.R1, a.C1, a.R1, a.C2)
                    Case 9 : e = New Area(a.R2, a.C1, a.R2, a.C2)
                    Case 10 : e = New Area(a.R1, a.C2, a.R2, a.C2)
                End Select
                Dim er As New Range(r.Sheet, e)
                Dim p = er.GetFmt("border" & i, "-4142/2/0").Split("/"c)
                p(n) = v
                er.SetFmt("border" & i, If(String.Join("/", p) = "-4142/2/0", Nothing, String.Join("/", p)))
            Next
        End Sub
        Public Property LineStyle As Object
            Get
                Return CInt(Part(0))
            End Get
            Set(ByVal v As Object)
                SetPart(0, CStr(Convert.ToInt32(v)))
            End Set
        End Property
        Public Property Weight As Object
            Get
                Return CInt(Part(1))
            End Get
            Set(ByVal v As Object)
                SetPart(1, CStr(Convert.ToInt32(v)))
                If CInt(Part(0)) = -4142 Then SetPart(0, "1")
            End Set
        End Property
        Public Property Color As Object
            Get
                Return CDbl(Part(2))
            End Get
            Set(ByVal v As Object)
                SetPart(2, CStr(Convert.ToInt32(v)))
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return Xl.ColorIndexOf(CInt(Part(2)))
            End Get
            Set(ByVal v As Object)
                SetPart(2, CStr(Xl.IndexColor(Convert.ToInt32(v))))
            End Set
        End Property
    End Class

    ''' <summary>Range.Borders: settings apply to every edge and inside line; Borders(i) via Item.</summary>
    Public Class Borders
        Inherits XlList(Of Border)
        Private ReadOnly r As Range
        Private Shared ReadOnly All As Integer() = {7, 8, 9, 10, 11, 12}
        Public Sub New(ByVal rng As Range)
            r = rng
        End Sub
        Default Public ReadOnly Property Item(ByVal Index As Object) As Border
            Get
                Return New Border(r, Convert.ToInt32(Index))
            End Get
        End Property
        Friend Overrides Function List() As List(Of Border)
            Return All.Select(Function(i) New Border(r, i)).ToList()
        End Function
        Public Property LineStyle As Object
            Get
                ' Only edge 7 is read, so these Borders getters never give Null when the edges
                ' differ, unlike Excel, whose Borders properties return Null unless all the edges
                ' agree.
                Return Item(7).LineStyle
            End Get
            Set(ByVal v As Object)
                For Each i In All : Item(i).LineStyle = v : Next
            End Set
        End Property
        Public Property Weight As Object
            Get
                Return Item(7).Weight
            End Get
            Set(ByVal v As Object)
                For Each i In All : Item(i).Weight = v : Next
            End Set
        End Property
        Public Property Color As Object
            Get
                Return Item(7).Color
            End Get
            Set(ByVal v As Object)
                For Each i In All : Item(i).Color = v : Next
            End Set
        End Property
        Public Property ColorIndex As Object
            Get
                Return Item(7).ColorIndex
            End Get
            Set(ByVal v As Object)
                For Each i In All : Item(i).ColorIndex = v : Next
            End Set
        End Property
    End Class

    ''' <summary>A cell's comment (kept in the cell's `comment` key).</summary>
    Public Class Comment
        Private ReadOnly r As Range
        Public Sub New(ByVal rng As Range)
            r = rng
        End Sub
        Public ReadOnly Property Parent As Range
            Get
                Return r
            End Get
        End Property
        Private ReadOnly Property Cell As Cell
            Get
                Return r.Sheet.Need(r.Row, r.Column)
            End Get
        End Property
        ''' <summary>Text() returns the text; Text(s) replaces it (or inserts at Start, Overwrite False).</summary>
        Public Function Text(Optional ByVal Text_ As Object = Nothing, Optional ByVal Start As Object = Nothing, Optional ByVal Overwrite As Object = Nothing) As String
            Dim s = If(Cell.Fmt("comment"), "")
            If Not Xl.Missing(Text_) Then
                If Xl.Missing(Start) Then
                    s = CStr(Text_)
                Else
                    Dim p = Math.Max(0, Math.Min(s.Length, Convert.ToInt32(Start) - 1))
                    s = s.Substring(0, p) & CStr(Text_) & If(Not Xl.Missing(Overwrite) AndAlso Not CBool(Overwrite), s.Substring(p), If(p + CStr(Text_).Length < s.Length, s.Substring(p + CStr(Text_).Length), ""))
                End If
                Cell.SetFmt("comment", s)
                r.Sheet.Changed()
            End If
            Return s
        End Function
        Public Property Visible As Object
            Get
                Return Cell.Fmt("commentvisible") = "1"
            End Get
            Set(ByVal v As Object)
                Cell.SetFmt("commentvisible", If(CBool(v), "1", Nothing))
                r.Sheet.Changed()
            End Set
        End Property
        Public Sub Delete()
            r.ClearComments()
        End Sub
        Public ReadOnly Property Shape As CommentShape
            Get
                Return New CommentShape(r)
            End Get
        End Property
    End Class

    ''' <summary>Comment.Shape.TextFrame.Characters([start, length]).Font: recorded as a `commentfont` object.</summary>
    Public Class CommentShape
        Private ReadOnly r As Range, st, ln As Object
        Public Sub New(ByVal rng As Range, Optional ByVal s As Object = Nothing, Optional ByVal l As Object = Nothing)
            r = rng : st = s : ln = l
        End Sub
        Public ReadOnly Property TextFrame As CommentShape
            Get
                Return Me
            End Get
        End Property
        Public Function Characters(Optional ByVal Start As Object = Nothing, Optional ByVal Length As Object = Nothing) As CommentShape
            Return New CommentShape(r, Start, Length)
        End Function
        Public ReadOnly Property Font As Bag
            Get
                ' Each read of Font adds a new commentfont object to the sheet's Objects and
                ' returns it, whereas Excel returns a Font object that reads and writes the
                ' formatting of those characters.
                Dim b As New Bag("commentfont")
                b.Props("cell") = r.Address(False, False)
                If Not Xl.Missing(st) Then b.Props("start") = st
                If Not Xl.Missing(ln) Then b.Props("length") = ln
                r.Sheet.Objects.Add(b)
                Return b
            End Get
        End Property
    End Class

End Namespace
