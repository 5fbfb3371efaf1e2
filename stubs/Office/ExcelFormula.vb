' Stand-in, not the real program: a small formula calculator for the Excel stand-in (numbers, references, operators, a few functions).
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace XlStandIn

    ''' <summary>A reference met inside a formula.</summary>
    Public Class RefVal
        Public Sheet As Worksheet, A As Area
        Public Sub New(ByVal ws As Worksheet, ByVal ar As Area)
            Sheet = ws : A = ar
        End Sub
    End Class

    ''' <summary>Evaluates one formula of a cell (recursive descent; the value is computed while parsing).</summary>
    Public Class Calc
        Private ReadOnly ws As Worksheet, row, col As Integer, s As String
        Private pos As Integer
        Private Shared depth As Integer
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Public Sub New(ByVal sheet As Worksheet, ByVal r As Integer, ByVal c As Integer, ByVal formula As String)
            ws = sheet : row = r : col = c : s = formula.Substring(1)
        End Sub

        Public Shared Function Eval(ByVal sheet As Worksheet, ByVal r As Integer, ByVal c As Integer, ByVal formula As String) As Object
            If depth > 200 Then Return New XlErr("#REF!")
            depth += 1
            Try
                Dim k As New Calc(sheet, r, c, formula)
                Dim v = k.Expr()
                k.Skip()
                If k.pos < k.s.Length Then Return New XlErr("#NAME?")
                v = Scalar(v)
                If v Is Nothing Then Return 0.0
                Return v
            Catch ex As Exception
                Return New XlErr("#VALUE!")
            Finally
                depth -= 1
            End Try
        End Function

        Private Sub Skip()
            While pos < s.Length AndAlso s(pos) = " "c : pos += 1 : End While
        End Sub

        Private Function Peek(ByVal t As String) As Boolean
            Skip()
            Return String.Compare(s, pos, t, 0, t.Length, StringComparison.OrdinalIgnoreCase) = 0
        End Function

        Private Function Eat(ByVal t As String) As Boolean
            If Not Peek(t) Then Return False
            pos += t.Length
            Return True
        End Function

        Private Function Expr() As Object
            Dim a = Concat()
            Do
                Dim op As String = Nothing
                For Each t In {"<>", "<=", ">=", "=", "<", ">"}
                    If Eat(t) Then op = t : Exit For
                Next
                If op Is Nothing Then Return a
                Dim b = Concat()
                a = Compare(Scalar(a), Scalar(b), op)
            Loop
        End Function

        Private Shared Function Compare(ByVal a As Object, ByVal b As Object, ByVal op As String) As Object
            If TypeOf a Is XlErr Then Return a
            If TypeOf b Is XlErr Then Return b
            Dim n As Integer
            If TypeOf a Is String OrElse TypeOf b Is String Then
                If (TypeOf a Is String OrElse a Is Nothing) AndAlso (TypeOf b Is String OrElse b Is Nothing) Then
                    n = String.Compare(CStr(a), CStr(b), StringComparison.OrdinalIgnoreCase)
                Else
                    n = If(TypeOf a Is String, 1, -1)
                End If
            Else
                ' Booleans are compared as 1 and 0 against numbers, so TRUE=1 is TRUE here, and
                ' text ranks above TRUE; in Excel a logical value never equals a number and ranks
                ' above both numbers and text.
                n = Xl.ToDbl(If(a Is Nothing, 0.0, If(TypeOf a Is Boolean, If(CBool(a), 1.0, 0.0), a))).CompareTo(Xl.ToDbl(If(b Is Nothing, 0.0, If(TypeOf b Is Boolean, If(CBool(b), 1.0, 0.0), b))))
            End If
            Select Case op
                Case "=" : Return n = 0
                Case "<>" : Return n <> 0
                Case "<" : Return n < 0
                Case ">" : Return n > 0
                Case "<=" : Return n <= 0
                Case Else : Return n >= 0
            End Select
        End Function

        Private Function Concat() As Object
            Dim a = Additive()
            While Eat("&")
                Dim b = Scalar(Additive()), x = Scalar(a)
                If TypeOf x Is XlErr Then
                    a = x
                ElseIf TypeOf b Is XlErr Then
                    a = b
                Else
                    a = Txt(x) & Txt(b)
                End If
            End While
            Return a
        End Function

        Private Function Additive() As Object
            Dim a = Term()
            Do
                If Eat("+") Then
                    a = Arith(a, Term(), "+"c)
                ElseIf Eat("-") Then
                    a = Arith(a, Term(), "-"c)
                Else
                    Return a
                End If
            Loop
        End Function

        Private Function Term() As Object
            Dim a = Power()
            Do
                If Eat("*") Then
                    a = Arith(a, Power(), "*"c)
                ElseIf Eat("/") Then
                    a = Arith(a, Power(), "/"c)
                Else
                    Return a
                End If
            Loop
        End Function

        Private Function Power() As Object
            Dim a = Unary()
            While Eat("^")
                a = Arith(a, Unary(), "^"c)
            End While
            Return a
        End Function

        Private Function Unary() As Object
            If Eat("-") Then Return Arith(0.0, Unary(), "-"c)
            If Eat("+") Then Return Unary()
            Dim v = Primary()
            While Eat("%") : v = Arith(v, 100.0, "/"c) : End While
            Return v
        End Function

        Private Shared Function Arith(ByVal a As Object, ByVal b As Object, ByVal op As Char) As Object
            Dim x = Num(Scalar(a)), y = Num(Scalar(b))
            If TypeOf x Is XlErr Then Return x
            If TypeOf y Is XlErr Then Return y
            Dim p = CDbl(x), q = CDbl(y)
            Select Case op
                Case "+"c : Return p + q
                Case "-"c : Return p - q
                Case "*"c : Return p * q
                Case "/"c : If q = 0 Then Return New XlErr("#DIV/0!") Else Return p / q
                Case Else : Return Math.Pow(p, q)
            End Select
        End Function

        ''' <summary>A value as a number for arithmetic (empty 0, TRUE 1, numeric text parsed), or #VALUE!.</summary>
        Public Shared Function Num(ByVal v As Object) As Object
            If v Is Nothing Then Return 0.0
            If TypeOf v Is XlErr Then Return v
            If TypeOf v Is Boolean Then Return If(CBool(v), 1.0, 0.0)
            If TypeOf v Is DateTime Then Return CDate(v).ToOADate()
            If TypeOf v Is String Then
                Dim t = Xl.Typed(v)
                If TypeOf t Is Double Then Return t
                If TypeOf t Is DateTime Then Return CDate(t).ToOADate()
                Return New XlErr("#VALUE!")
            End If
            Return Convert.ToDouble(v)
        End Function

        Public Shared Function Txt(ByVal v As Object) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
            If TypeOf v Is Double Then Return CDbl(v).ToString("0.##########", CultureInfo.CurrentCulture)
            If TypeOf v Is DateTime Then Return CDate(v).ToOADate().ToString(CultureInfo.CurrentCulture)
            Return v.ToString()
        End Function

        ''' <summary>A reference in a scalar place: its first cell's value.</summary>
        Public Shared Function Scalar(ByVal v As Object) As Object
            ' A multi-cell reference gives its top-left cell here, wherever the formula sits,
            ' while Excel takes the cell in the formula's own row or column (implicit
            ' intersection) or spills the whole range.
            If TypeOf v Is RefVal Then
                Dim rv = DirectCast(v, RefVal)
                Return rv.Sheet.CellValue(rv.A.R1, rv.A.C1)
            End If
            Return v
        End Function

        Private Shared ReadOnly RefRx As New Regex("\G(?:'((?:[^']|'')+)'!|([A-Za-z_][\w\.]*)!)?(\$?[A-Za-z]{1,3}\$?\d+(?::\$?[A-Za-z]{1,3}\$?\d+)?|\$?[A-Za-z]{1,3}:\$?[A-Za-z]{1,3}|\$?\d+:\$?\d+)(?![\w\(])", RegexOptions.Compiled)
        Private Shared ReadOnly NumRx As New Regex("\G\d*\.?\d+(?:[eE][+-]?\d+)?", RegexOptions.Compiled)
        Private Shared ReadOnly FnRx As New Regex("\G([A-Za-z][A-Za-z0-9\.]*)\s*\(", RegexOptions.Compiled)

        Private Function Primary() As Object
            Skip()
            If pos >= s.Length Then Throw New FormatException()
            If Eat("(") Then
                Dim v = Expr()
                If Not Eat(")") Then Throw New FormatException()
                Return v
            End If
            If s(pos) = """"c Then
                Dim e = pos + 1, sb As New Text.StringBuilder
                Do
                    If e >= s.Length Then Throw New FormatException()
                    If s(e) = """"c Then
                        If e + 1 < s.Length AndAlso s(e + 1) = """"c Then sb.Append(""""c) : e += 2 : Continue Do
                        Exit Do
                    End If
                    sb.Append(s(e)) : e += 1
                Loop
                pos = e + 1
                Return sb.ToString()
            End If
            If s(pos) = "#"c Then
                Dim m0 = Regex.Match(s.Substring(pos), "^#[A-Z/0]+[!?A]?")
                pos += m0.Length
                Return New XlErr(m0.Value)
            End If
            Dim m = RefRx.Match(s, pos)
            If m.Success Then
                Dim sh = ws
                Dim n = If(m.Groups(1).Success, m.Groups(1).Value.Replace("''", "'"), If(m.Groups(2).Success, m.Groups(2).Value, Nothing))
                If n IsNot Nothing Then sh = ws.Book.FindSheet(n)
                pos += m.Length
                If sh Is Nothing Then Return New XlErr("#REF!")
                Return New RefVal(sh, Xl.ParseArea(m.Groups(3).Value))
            End If
            m = FnRx.Match(s, pos)
            If m.Success Then
                pos += m.Length
                Dim args As New List(Of Object)
                Skip()
                If Not Eat(")") Then
                    Do
                        Skip()
                        If Peek(",") OrElse Peek(")") Then args.Add(Nothing) Else args.Add(Expr())
                        If Eat(")") Then Exit Do
                        If Not Eat(",") Then Throw New FormatException()
                    Loop
                End If
                Return Fn(m.Groups(1).Value.ToUpperInvariant(), args)
            End If
            m = NumRx.Match(s, pos)
            If m.Success Then
                pos += m.Length
                Return Double.Parse(m.Value, Inv)
            End If
            If Eat("TRUE") Then Return True
            If Eat("FALSE") Then Return False
            Throw New FormatException()
        End Function

        ''' <summary>Every value of the arguments: references give their cells' values (empty cells left out).</summary>
        Private Shared Function Flat(ByVal args As List(Of Object), Optional ByVal blnRefOnlyNumbers As Boolean = True) As List(Of Object)
            Dim l As New List(Of Object)
            For Each a In args
                If TypeOf a Is RefVal Then
                    Dim rv = DirectCast(a, RefVal)
                    For Each k In rv.Sheet.KeysIn(rv.A)
                        Dim v = rv.Sheet.CellValue(k.Key, k.Value)
                        If v IsNot Nothing Then l.Add(v)
                    Next
                Else
                    l.Add(If(TypeOf a Is String AndAlso blnRefOnlyNumbers, Num(a), a))
                End If
            Next
            Return l
        End Function

        Private Shared Function Nums(ByVal args As List(Of Object)) As Object
            Dim l As New List(Of Double)
            For Each v In Flat(args)
                If TypeOf v Is XlErr Then Return v
                If TypeOf v Is Double Then l.Add(CDbl(v))
                If TypeOf v Is DateTime Then l.Add(CDate(v).ToOADate())
                ' Booleans are dropped whenever any argument is a reference, literal ones too, so
                ' SUM(TRUE,A1) leaves out the TRUE that Excel would add as 1.
                If TypeOf v Is Boolean AndAlso Not args.Any(Function(a) TypeOf a Is RefVal) Then l.Add(If(CBool(v), 1.0, 0.0))
            Next
            Return l
        End Function

        Private Function Fn(ByVal name As String, ByVal args As List(Of Object)) As Object
            Dim nl As Object
            Select Case name
                Case "SUM", "AVERAGE", "COUNT", "MAX", "MIN", "STDEV", "PRODUCT"
                    nl = Nums(args)
                    If TypeOf nl Is XlErr Then Return nl
                    Dim l = DirectCast(nl, List(Of Double))
                    Select Case name
                        Case "SUM" : Return l.Sum()
                        ' COUNT goes through Nums like SUM, so a literal non-numeric text argument
                        ' or an error among the values makes it return that error, while Excel's
                        ' COUNT skips such values and counts only the numbers.
                        Case "COUNT" : Return CDbl(l.Count)
                        Case "MAX" : Return If(l.Count = 0, 0.0, l.Max())
                        Case "MIN" : Return If(l.Count = 0, 0.0, l.Min())
                        Case "PRODUCT" : Return l.Aggregate(1.0, Function(x, y) x * y)
                        Case "AVERAGE" : If l.Count = 0 Then Return New XlErr("#DIV/0!") Else Return l.Average()
                        Case Else
                            If l.Count < 2 Then Return New XlErr("#DIV/0!")
                            Dim av = l.Average()
                            Return Math.Sqrt(l.Sum(Function(x) (x - av) ^ 2) / (l.Count - 1))
                    End Select
                Case "COUNTA" : Return CDbl(Flat(args, False).Count)
                Case "ROUND", "ROUNDUP", "ROUNDDOWN", "MOD", "ABS", "INT", "SQRT"
                    Dim x = Num(Scalar(args(0))), y = If(args.Count > 1, Num(Scalar(args(1))), 0.0)
                    If TypeOf x Is XlErr Then Return x
                    If TypeOf y Is XlErr Then Return y
                    Dim p = CDbl(x), q = CDbl(y)
                    Select Case name
                        Case "ROUND" : Return RoundAway(p, CInt(Math.Truncate(q)))
                        Case "ROUNDUP" : Return Math.Sign(p) * Math.Ceiling(Math.Abs(p) * 10 ^ q - 0.0000000001) / 10 ^ q
                        Case "ROUNDDOWN" : Return Math.Sign(p) * Math.Floor(Math.Abs(p) * 10 ^ q + 0.0000000001) / 10 ^ q
                        Case "MOD" : If q = 0 Then Return New XlErr("#DIV/0!") Else Return p - q * Math.Floor(p / q)
                        Case "ABS" : Return Math.Abs(p)
                        Case "INT" : Return Math.Floor(p)
                        Case Else : If p < 0 Then Return New XlErr("#NUM!") Else Return Math.Sqrt(p)
                    End Select
                Case "IF"
                    Dim c = Scalar(args(0))
                    If TypeOf c Is XlErr Then Return c
                    Dim t = If(TypeOf c Is Boolean, CBool(c), CDbl(Num(c)) <> 0)
                    If t Then Return If(args.Count > 1, If(args(1), 0.0), True)
                    Return If(args.Count > 2, If(args(2), 0.0), False)
                Case "AND", "OR"
                    Dim l = Flat(args).Select(Function(v) If(TypeOf v Is Boolean, CBool(v), CDbl(Num(v)) <> 0)).ToList()
                    ' With no values at all, for example only empty cells, AND gives TRUE and OR
                    ' gives FALSE here, where Excel returns #VALUE!.
                    Return If(name = "AND", l.All(Function(b) b), l.Any(Function(b) b))
                ' A text argument compares as unequal to 0, so NOT("abc") gives TRUE here, where
                ' Excel returns #VALUE!.
                Case "NOT" : Return Not CBool(Compare(Scalar(args(0)), 0.0, "="))
                Case "ROW" : Return CDbl(If(args.Count > 0 AndAlso TypeOf args(0) Is RefVal, DirectCast(args(0), RefVal).A.R1, row))
                Case "COLUMN" : Return CDbl(If(args.Count > 0 AndAlso TypeOf args(0) Is RefVal, DirectCast(args(0), RefVal).A.C1, col))
                Case "LEN" : Return CDbl(Txt(Scalar(args(0))).Length)
                Case "UPPER" : Return Txt(Scalar(args(0))).ToUpper()
                Case "LOWER" : Return Txt(Scalar(args(0))).ToLower()
                Case "CONCATENATE" : Return String.Concat(args.Select(Function(a) Txt(Scalar(a))))
                Case "NOW" : Return DateTime.Now
                Case "TODAY" : Return DateTime.Today
                Case "PI" : Return Math.PI
            End Select
            ' Any name not handled above, including most of Excel's worksheet functions, ends here
            ' as #NAME?.
            Return New XlErr("#NAME?")
        End Function

        Public Shared Function RoundAway(ByVal v As Double, ByVal d As Integer) As Double
            If d >= 0 Then Return Math.Round(v, Math.Min(d, 15), MidpointRounding.AwayFromZero)
            Dim f = 10 ^ -d
            Return Math.Round(v / f, MidpointRounding.AwayFromZero) * f
        End Function

        ''' <summary>Moves the relative references of a formula by dr rows and dc columns (as Copy does).</summary>
        Public Shared Function Shift(ByVal f As String, ByVal dr As Integer, ByVal dc As Integer) As String
            If f Is Nothing OrElse Not f.StartsWith("=") OrElse (dr = 0 AndAlso dc = 0) Then Return f
            Dim parts = Regex.Split(f, "(""[^""]*"")")
            For i = 0 To parts.Length - 1 Step 2
                parts(i) = Regex.Replace(parts(i), "(?<![\w\$\.])(\$?)([A-Za-z]{1,3})(\$?)(\d+)(?![\w\(!])",
                    Function(m)
                        Dim c = Xl.ColNum(m.Groups(2).Value), r = CInt(m.Groups(4).Value)
                        If m.Groups(1).Value = "" Then c += dc
                        If m.Groups(3).Value = "" Then r += dr
                        If c < 1 OrElse r < 1 OrElse c > Xl.MaxCol OrElse r > Xl.MaxRow Then Return "#REF!"
                        Return m.Groups(1).Value & Xl.ColName(c) & m.Groups(3).Value & r
                    End Function)
            Next
            Return String.Concat(parts)
        End Function
    End Class

End Namespace
