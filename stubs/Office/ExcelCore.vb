' Stand-in, not the real program: shared helpers of the Excel stand-in (addresses, conversions, errors, text escapes).
Imports System.Globalization
Imports System.Text

Namespace XlStandIn

    ''' <summary>A rectangle of cells, 1-based, corners in order.</summary>
    Public Structure Area
        Public R1, C1, R2, C2 As Integer
        Public Sub New(ByVal ra As Integer, ByVal ca As Integer, ByVal rb As Integer, ByVal cb As Integer)
            R1 = Math.Min(ra, rb) : R2 = Math.Max(ra, rb) : C1 = Math.Min(ca, cb) : C2 = Math.Max(ca, cb)
        End Sub
        Public ReadOnly Property Rows As Integer
            Get
                Return R2 - R1 + 1
            End Get
        End Property
        Public ReadOnly Property Cols As Integer
            Get
                Return C2 - C1 + 1
            End Get
        End Property
        Public Function Contains(ByVal r As Integer, ByVal c As Integer) As Boolean
            Return r >= R1 AndAlso r <= R2 AndAlso c >= C1 AndAlso c <= C2
        End Function
        Public ReadOnly Property WholeRows As Boolean
            Get
                Return C1 = 1 AndAlso C2 = Xl.MaxCol
            End Get
        End Property
        Public ReadOnly Property WholeCols As Boolean
            Get
                Return R1 = 1 AndAlso R2 = Xl.MaxRow
            End Get
        End Property
    End Structure

    ''' <summary>An error value of a formula (#VALUE!, #DIV/0! ...).</summary>
    Public Class XlErr
        Public ReadOnly Text As String
        Public Sub New(ByVal s As String)
            Text = s
        End Sub
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>A collection listed afresh on each call: Count and For Each over List().</summary>
    Public MustInherit Class XlList(Of T)
        Implements IEnumerable
        Friend MustOverride Function List() As List(Of T)
        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    ''' <summary>Item(i): the 1-based i-th of the list.</summary>
    Public MustInherit Class XlItems(Of T)
        Inherits XlList(Of T)
        Default Public ReadOnly Property Item(ByVal Index As Object) As T
            Get
                Return List()(Convert.ToInt32(Index) - 1)
            End Get
        End Property
    End Class

    ''' <summary>Item(name ignoring case | 1-based number); none → error ErrNo.</summary>
    Public MustInherit Class XlNamed(Of T As Class)
        Inherits XlList(Of T)
        Protected ErrNo As Integer = 1004
        Protected MustOverride Function Key(ByVal x As T) As String
        Protected Overridable Function Named(ByVal x As T, ByVal s As String) As Boolean
            Return String.Equals(Key(x), s, StringComparison.OrdinalIgnoreCase)
        End Function
        Protected Overridable Function At(ByVal l As List(Of T), ByVal Index As Object) As T
            Return l.ElementAtOrDefault(Convert.ToInt32(Index) - 1)
        End Function
        Default Public ReadOnly Property Item(ByVal Index As Object) As T
            Get
                Dim l = List()
                Dim x = If(TypeOf Index Is String, l.FirstOrDefault(Function(o) Named(o, CStr(Index))), At(l, Index))
                If x Is Nothing Then Throw Xl.Fail(ErrNo)
                Return x
            End Get
        End Property
    End Class

    Public Module Xl
        ''' <summary>
        ''' The grid ends at row 65,536 and column 256 (IV), the limits of .xls workbooks, so any
        ''' reference beyond IV65536 fails to parse here, while Excel's .xlsx workbooks run to
        ''' 1,048,576 rows and 16,384 columns (XFD).
        ''' </summary>
        Public Const MaxRow As Integer = 65536, MaxCol As Integer = 256
        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Public Function Fail(Optional ByVal n As Integer = 1004) As Exception
            Return CompilerServices.ProjectData.CreateProjectError(n)
        End Function

        Public Function ColName(ByVal c As Integer) As String
            Dim s = ""
            While c > 0
                s = ChrW(65 + (c - 1) Mod 26) & s
                c = (c - 1) \ 26
            End While
            Return s
        End Function

        Public Function ColNum(ByVal s As String) As Integer
            Dim n = 0
            For Each ch In s.ToUpperInvariant()
                n = n * 26 + AscW(ch) - 64
            Next
            Return n
        End Function

        Public Function Addr(ByVal r As Integer, ByVal c As Integer, Optional ByVal abs As Boolean = True) As String
            Return If(abs, "$" & ColName(c) & "$" & r, ColName(c) & r)
        End Function

        Public Function AreaAddr(ByVal a As Area, Optional ByVal absR As Boolean = True, Optional ByVal absC As Boolean = True) As String
            Dim dr = If(absR, "$", ""), dc = If(absC, "$", "")
            If a.WholeCols AndAlso Not a.WholeRows Then Return dc & ColName(a.C1) & ":" & dc & ColName(a.C2)
            If a.WholeRows AndAlso Not a.WholeCols Then Return dr & a.R1 & ":" & dr & a.R2
            Dim s = dc & ColName(a.C1) & dr & a.R1
            If a.R1 <> a.R2 OrElse a.C1 <> a.C2 Then s &= ":" & dc & ColName(a.C2) & dr & a.R2
            Return s
        End Function

        ''' <summary>Splits "Sheet1!A1:B2" or "'My sheet'!A1" into sheet name (Nothing if none) and address.</summary>
        Public Function SplitSheet(ByVal s As String, ByRef strSheet As String) As String
            strSheet = Nothing
            Dim i = s.LastIndexOf("!"c)
            If i < 0 Then Return s
            strSheet = s.Substring(0, i).Trim()
            If strSheet.StartsWith("'") AndAlso strSheet.EndsWith("'") AndAlso strSheet.Length >= 2 Then strSheet = strSheet.Substring(1, strSheet.Length - 2).Replace("''", "'")
            Return s.Substring(i + 1)
        End Function

        ''' <summary>Parses one reference "A1", "$A$1", "A1:B2", "A:C", "1:3", "R1C5"; raises 1004 when it is none.</summary>
        Public Function ParseArea(ByVal s As String) As Area
            Dim a As Area
            If Not TryParseArea(s, a) Then Throw Fail()
            Return a
        End Function

        Public Function TryParseArea(ByVal s As String, ByRef a As Area) As Boolean
            Dim p = s.Replace("$", "").Trim().ToUpperInvariant().Split(":"c)
            If p.Length > 2 Then Return False
            Dim r(1), c(1), k(1) As Integer
            For i = 0 To p.Length - 1
                Dim m = Text.RegularExpressions.Regex.Match(p(i), "^(?:R(\d+)C(\d+)|([A-Z]{0,3})(\d*))$")
                If Not m.Success OrElse p(i) = "" Then Return False
                If m.Groups(1).Success Then
                    r(i) = CInt(m.Groups(1).Value) : c(i) = CInt(m.Groups(2).Value)
                Else
                    Dim L = m.Groups(3).Value, D = m.Groups(4).Value
                    If D.Length > 6 Then Return False
                    k(i) = If(D = "", 1, If(L = "", 2, 0))
                    r(i) = If(D = "", If(i = 0, 1, MaxRow), CInt(D))
                    c(i) = If(L = "", If(i = 0, 1, MaxCol), ColNum(L))
                End If
                If r(i) < 1 OrElse r(i) > MaxRow OrElse c(i) < 1 OrElse c(i) > MaxCol Then Return False
            Next
            If p.Length = 1 Then
                If k(0) <> 0 Then Return False
                r(1) = r(0) : c(1) = c(0)
            ElseIf k(0) <> k(1) Then
                Return False
            ElseIf k(0) = 1 Then
                r(0) = 1 : r(1) = MaxRow
            ElseIf k(0) = 2 Then
                c(0) = 1 : c(1) = MaxCol
            End If
            a = New Area(r(0), c(0), r(1), c(1))
            Return True
        End Function

        Public Function Esc(ByVal s As String) As String
            Return s.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbLf, "\n").Replace(vbCr, "\r")
        End Function

        Public Function Unesc(ByVal s As String) As String
            If s.IndexOf("\"c) < 0 Then Return s
            Dim sb As New StringBuilder
            Dim i = 0
            While i < s.Length
                If s(i) = "\"c AndAlso i + 1 < s.Length Then
                    i += 1
                    Select Case s(i)
                        Case "t"c : sb.Append(vbTab)
                        Case "n"c : sb.Append(vbLf)
                        Case "r"c : sb.Append(vbCr)
                        Case Else : sb.Append(s(i))
                    End Select
                Else
                    sb.Append(s(i))
                End If
                i += 1
            End While
            Return sb.ToString()
        End Function

        ''' <summary>An argument as text for recording and saving: numbers invariant, ranges by address.</summary>
        Public Function Str(ByVal v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            If TypeOf v Is Range Then Return DirectCast(v, Range).SheetAddress()
            If TypeOf v Is Boolean Then Return If(CBool(v), "True", "False")
            If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy-MM-ddTHH:mm:ss", Inv)
            If TypeOf v Is String() Then Return String.Join(vbLf, DirectCast(v, String()))
            If TypeOf v Is IConvertible AndAlso IsNumeric(v) AndAlso Not TypeOf v Is String Then Return Convert.ToDouble(v).ToString("R", Inv)
            Return v.ToString()
        End Function

        Public Function NumText(ByVal d As Double) As String
            Return d.ToString("R", Inv)
        End Function

        Public Function ParseNum(ByVal s As String) As Double
            Return Double.Parse(s, Inv)
        End Function

        Public Function Missing(ByVal v As Object) As Boolean
            Return v Is Nothing OrElse TypeOf v Is Reflection.Missing OrElse TypeOf v Is DBNull
        End Function

        ''' <summary>A value as Excel stores it when typed: numeric text → Double, dates → DateTime, "TRUE" → Boolean.</summary>
        Public Function Typed(ByVal v As Object) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
            Select Case Type.GetTypeCode(v.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Decimal
                    Return Convert.ToDouble(v)
                Case TypeCode.Double, TypeCode.Boolean, TypeCode.DateTime
                    Return v
                Case TypeCode.Char
                    Return CStr(v)
                Case TypeCode.String
                    Dim s = CStr(v)
                    If s = "" Then Return Nothing
                    Dim t = s.Trim()
                    Dim d As Double
                    If t <> "" AndAlso (Char.IsDigit(t(0)) OrElse "-+.$(".IndexOf(t(0)) >= 0) Then
                        If t.EndsWith("%") AndAlso Double.TryParse(t.TrimEnd("%"c), NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, d) Then Return d / 100
                        If Double.TryParse(t, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, d) Then Return d
                        If Double.TryParse(t, NumberStyles.Any, CultureInfo.CurrentCulture, d) Then Return d
                        Dim dt As DateTime
                        If (t.Contains("/") OrElse t.Contains("-") OrElse t.Contains(":")) AndAlso DateTime.TryParse(t, CultureInfo.CurrentCulture, DateTimeStyles.None, dt) Then Return dt
                    End If
                    If String.Equals(t, "TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
                    If String.Equals(t, "FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
                    Return s
            End Select
            If TypeOf v Is XlErr Then Return v.ToString()
            Return v.ToString()
        End Function

        Public Function ToDbl(ByVal v As Object) As Double
            If v Is Nothing Then Return 0
            If TypeOf v Is DateTime Then Return CDate(v).ToOADate()
            Return Convert.ToDouble(v, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>A 1- or 2-dimensional array as rows of values (1-D is one row).</summary>
        Public Function Grid(ByVal arr As Array) As Object(,)
            Dim g As Object(,)
            If arr.Rank = 1 Then
                ReDim g(0, arr.Length - 1)
                For j = 0 To arr.Length - 1 : g(0, j) = arr.GetValue(arr.GetLowerBound(0) + j) : Next
            Else
                ReDim g(arr.GetLength(0) - 1, arr.GetLength(1) - 1)
                For i = 0 To arr.GetLength(0) - 1
                    For j = 0 To arr.GetLength(1) - 1 : g(i, j) = arr.GetValue(arr.GetLowerBound(0) + i, arr.GetLowerBound(1) + j) : Next
                Next
            End If
            Return g
        End Function

        ''' <summary>A 1-based 2-D array as Excel returns for a multi-cell range.</summary>
        Public Function NewGrid(ByVal r As Integer, ByVal c As Integer) As Object(,)
            Return DirectCast(Array.CreateInstance(GetType(Object), New Integer() {r, c}, New Integer() {1, 1}), Object(,))
        End Function

        ''' <summary>Applies f to a scalar or element-wise to an array (as Excel's worksheet functions do on arrays).</summary>
        Public Function Each1(ByVal v As Object, ByVal f As Func(Of Object, Object)) As Object
            If TypeOf v Is Array Then
                Dim a = DirectCast(DirectCast(v, Array).Clone(), Array)
                If a.Rank = 1 Then
                    For i = a.GetLowerBound(0) To a.GetUpperBound(0) : a.SetValue(f(a.GetValue(i)), i) : Next
                Else
                    For i = a.GetLowerBound(0) To a.GetUpperBound(0)
                        For j = a.GetLowerBound(1) To a.GetUpperBound(1) : a.SetValue(f(a.GetValue(i, j)), i, j) : Next
                    Next
                End If
                Return a
            End If
            Return f(v)
        End Function

        Public Function FileName(ByVal s As String) As String
            Return s.Substring(Math.Max(s.LastIndexOf("\"c), s.LastIndexOf("/"c)) + 1)
        End Function

        Public Function Folder(ByVal s As String) As String
            Dim i = Math.Max(s.LastIndexOf("\"c), s.LastIndexOf("/"c))
            Return If(i < 0, "", s.Substring(0, i))
        End Function
    End Module

End Namespace
