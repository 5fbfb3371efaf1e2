' Stand-in, not the real program: Excel.Application for the Excel stand-in (found by CreateObject through its ProgId).
Imports System.Runtime.InteropServices

Namespace XlStandIn

    ''' <summary>The Excel application: workbooks, settings, worksheet functions and a plain window while Visible.</summary>
    <ProgId("Excel.Application")>
    Partial Public Class Application
        Public ReadOnly Workbooks As Workbooks
        Friend m_objActiveBook As Workbook
        Friend m_intBookNo As Integer
        Friend m_objClip As Clip
        Private m_blnVisible As Boolean
        Private m_objForm As XlForm
        Private m_intChanges As Integer
        Public DisplayAlerts As Object = True
        Public ScreenUpdating As Object = True
        Public DisplayCommentIndicator As Object = -1
        Public Calculation As Object = -4105
        Public Interactive As Object = True
        Public EnableEvents As Object = True
        Public StatusBar As Object = False
        Public Cursor As Object = -4143
        Public MailSession As Object = DBNull.Value
        Public ReadOnly Mail As New Bag("mail")
        Public ReadOnly WorksheetFunction As WorksheetFunction

        Public Sub New()
            Workbooks = New Workbooks(Me)
            WorksheetFunction = New WorksheetFunction()
            OfficeStandIn.Running.Started("Excel.Application", Me)
        End Sub

        Public ReadOnly Property Version As String
            Get
                ' Excel reports the version that is actually running; this stub always gives the
                ' same fixed string.
                Return "11.0"
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return "Microsoft Excel"
            End Get
        End Property

        ''' <summary>
        ''' In Excel, Caption can be set as well as read; here it is read-only and never changes.
        ''' </summary>
        Public ReadOnly Property Caption As String
            Get
                Return "Microsoft Excel"
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Parent As Application
            Get
                Return Me
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return m_blnVisible
            End Get
            Set(ByVal value As Boolean)
                m_blnVisible = value
                OfficeStandIn.AppWindow.Display(m_objForm, value, Function() New XlForm(Me))
            End Set
        End Property

        Friend Function WindowTitle() As String
            Return Caption & If(m_objActiveBook Is Nothing, "", " - " & m_objActiveBook.Name)
        End Function

        ''' <summary>Counts changes; the window refreshes on its timer when the count moved.</summary>
        Friend Sub Changed()
            m_intChanges += 1
        End Sub

        Friend ReadOnly Property Changes As Integer
            Get
                Return m_intChanges
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return m_objActiveBook
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return m_objActiveBook?.m_objActive
            End Get
        End Property

        Private ReadOnly Property ActiveWs As Worksheet
            Get
                Dim ws = TryCast(ActiveSheet, Worksheet)
                If ws Is Nothing Then Throw Xl.Fail(91)
                Return ws
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Range
            Get
                Return New Range(ActiveWs, New Area(ActiveWs.m_intActR, ActiveWs.m_intActC, ActiveWs.m_intActR, ActiveWs.m_intActC))
            End Get
        End Property

        Public ReadOnly Property Selection As Object
            Get
                If TypeOf ActiveSheet Is Worksheet Then Return New Range(ActiveWs, ActiveWs.m_objSel)
                Return ActiveSheet
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return m_objActiveBook?.Worksheets
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return m_objActiveBook?.Sheets
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return ActiveWs.Cells
            End Get
        End Property

        Public Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Object
            Get
                Return ActiveWs.GetRange(Cell1, Cell2)
            End Get
            Set(ByVal value As Object)
                ActiveWs.GetRange(Cell1, Cell2).Value = value
            End Set
        End Property

        Public Property CutCopyMode As Object
            Get
                If m_objClip Is Nothing Then Return False
                Return If(m_objClip.Cut, 2, 1)
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is Boolean AndAlso Not CBool(value) Then m_objClip = Nothing
            End Set
        End Property

        ''' <summary>
        ''' Excel recalculates all open workbooks here; this stub's Calculate does nothing.
        ''' </summary>
        Public Sub Calculate()
        End Sub

        Public Function InchesToPoints(ByVal Inches As Object) As Double
            Return Convert.ToDouble(Inches) * 72
        End Function

        Public Function CentimetersToPoints(ByVal Centimeters As Object) As Double
            Return Convert.ToDouble(Centimeters) * 72 / 2.54
        End Function

        Public ReadOnly Property MemoryFree As Double
            Get
                Return 1048576 - MemoryUsed
            End Get
        End Property

        Public ReadOnly Property MemoryTotal As Double
            Get
                Return 1048576
            End Get
        End Property

        Public ReadOnly Property MemoryUsed As Double
            Get
                Return Math.Min(1048576, Diagnostics.Process.GetCurrentProcess().WorkingSet64 \ 1024)
            End Get
        End Property

        Public ReadOnly Property MailSystem As Integer
            Get
                ' Excel reports the mail system that is actually installed; this stub always
                ' claims the same one.
                Return 1
            End Get
        End Property

        ''' <summary>
        ''' Excel starts a MAPI mail session here; this stub only records the call in Mail.Props and
        ''' stores the given name in MailSession, or a fixed text when no name is given.
        ''' </summary>
        Public Sub MailLogon(Optional ByVal Name As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal DownloadNewMail As Object = Nothing)
            Mail.Props("MailLogon()") = Xl.Str(Name)
            MailSession = If(Xl.Missing(Name), "session", CStr(Name))
        End Sub

        Public Sub MailLogoff()
            Mail.Props("MailLogoff()") = ""
            MailSession = DBNull.Value
        End Sub

        ''' <summary>Union of ranges of one sheet (areas in order).</summary>
        Public Function Union(ByVal Arg1 As Object, ByVal Arg2 As Object, ParamArray more() As Object) As Range
            Dim l = {Arg1, Arg2}.Concat(more).Where(Function(x) Not Xl.Missing(x)).Cast(Of Range)().ToList()
            If l.Any(Function(r) r.Sheet IsNot l(0).Sheet) Then Throw Xl.Fail()
            Return New Range(l(0).Sheet, l.SelectMany(Function(r) r.m_lstAreas))
        End Function

        ''' <summary>Intersection of ranges, or Nothing when they do not meet.</summary>
        Public Function Intersect(ByVal Arg1 As Object, ByVal Arg2 As Object, ParamArray more() As Object) As Range
            Dim l = {Arg1, Arg2}.Concat(more).Where(Function(x) Not Xl.Missing(x)).Cast(Of Range)().ToList()
            If l.Any(Function(r) r.Sheet IsNot l(0).Sheet) Then Throw Xl.Fail()
            Dim cur = l(0).m_lstAreas
            For Each r In l.Skip(1)
                Dim nx As New List(Of Area)
                For Each a In cur
                    For Each b In r.m_lstAreas
                        If XlStandIn.Range.Overlap(a, b) Then nx.Add(New Area(Math.Max(a.R1, b.R1), Math.Max(a.C1, b.C1), Math.Min(a.R2, b.R2), Math.Min(a.C2, b.C2)))
                    Next
                Next
                cur = nx
            Next
            If cur.Count = 0 Then Return Nothing
            Return New Range(l(0).Sheet, cur)
        End Function

        Public Sub Quit()
            OfficeStandIn.Running.Ended(Me)
            m_blnVisible = False
            Try
                If m_objForm IsNot Nothing AndAlso Not m_objForm.IsDisposed Then m_objForm.Close() : m_objForm.Dispose()
            Catch ex As Exception
            End Try
            m_objForm = Nothing
        End Sub

        ' ---- worksheet functions on Application (element-wise over arrays) ----

        Public Function Clean(ByVal Arg1 As Object) As Object
            Return Xl.Each1(Arg1, Function(v) If(TypeOf v Is String, New String(CStr(v).Where(Function(ch) AscW(ch) >= 32).ToArray()), v))
        End Function

        Public Function Trim(ByVal Arg1 As Object) As Object
            Return Xl.Each1(Arg1, Function(v) If(TypeOf v Is String, Text.RegularExpressions.Regex.Replace(CStr(v).Trim(" "c), " {2,}", " "), v))
        End Function

        Public Function Substitute(ByVal Arg1 As Object, ByVal Arg2 As Object, ByVal Arg3 As Object, Optional ByVal Arg4 As Object = Nothing) As Object
            Dim o = CStr(Arg2), n = CStr(Arg3)
            Return Xl.Each1(Arg1, Function(v)
                                      Dim s = Calc.Txt(v)
                                      If o = "" Then Return s
                                      If Xl.Missing(Arg4) Then Return s.Replace(o, n)
                                      Dim k = Convert.ToInt32(Arg4), p = -1
                                      For i = 1 To k
                                          p = s.IndexOf(o, p + 1, StringComparison.Ordinal)
                                          If p < 0 Then Return s
                                      Next
                                      Return s.Substring(0, p) & n & s.Substring(p + o.Length)
                                  End Function)
        End Function

        Public Function Replace(ByVal Arg1 As Object, ByVal Arg2 As Object, ByVal Arg3 As Object, ByVal Arg4 As Object) As Object
            Dim st = Convert.ToInt32(Arg2) - 1, n = Convert.ToInt32(Arg3)
            If st < 0 OrElse n < 0 Then Throw Xl.Fail()
            Return Xl.Each1(Arg1, Function(v)
                                      Dim s = Calc.Txt(v)
                                      Dim a = Math.Min(st, s.Length)
                                      Return s.Substring(0, a) & CStr(Arg4) & s.Substring(Math.Min(s.Length, a + n))
                                  End Function)
        End Function

        ''' <summary>Evaluate: a formula (with or without "=") on the active sheet; element-wise over arrays.</summary>
        Public Function Evaluate(ByVal Name As Object) As Object
            Return Xl.Each1(Name, Function(v)
                                      Dim s = Calc.Txt(v)
                                      If s = "" Then Return v
                                      Dim ws = TryCast(ActiveSheet, Worksheet)
                                      If ws Is Nothing Then ws = New Worksheet(Nothing, "x")
                                      Dim r = Calc.Eval(ws, 1, 1, If(s.StartsWith("="), s, "=" & s))
                                      ' Excel's Evaluate hands back a formula error as an error
                                      ' value; this stub returns the error's text instead, so code
                                      ' that tests the result with IsError sees a plain string.
                                      Return If(TypeOf r Is XlErr, r.ToString(), r)
                                  End Function)
        End Function

        Private Shared Function N(ByVal v As Object) As Double
            Return Convert.ToDouble(v)
        End Function

        ''' <summary>
        ''' Arguments outside a function's domain give NaN or an infinity here, because Math.Acos,
        ''' Math.Log and the like do not fail, whereas Excel returns #NUM!. The same holds for Asin,
        ''' Acosh, Atanh, Fisher and Log, which do no range checks.
        ''' </summary>
        Public Function Acos(ByVal Arg1 As Object) As Double
            Return Math.Acos(N(Arg1))
        End Function
        Public Function Acosh(ByVal Arg1 As Object) As Double
            Return Math.Log(N(Arg1) + Math.Sqrt(N(Arg1) ^ 2 - 1))
        End Function
        Public Function Asin(ByVal Arg1 As Object) As Double
            Return Math.Asin(N(Arg1))
        End Function
        Public Function Asinh(ByVal Arg1 As Object) As Double
            Return Math.Log(N(Arg1) + Math.Sqrt(N(Arg1) ^ 2 + 1))
        End Function
        Public Function Atan2(ByVal Arg1 As Object, ByVal Arg2 As Object) As Double
            Return Math.Atan2(N(Arg2), N(Arg1))
        End Function
        Public Function Atanh(ByVal Arg1 As Object) As Double
            Return 0.5 * Math.Log((1 + N(Arg1)) / (1 - N(Arg1)))
        End Function
        Public Function Cosh(ByVal Arg1 As Object) As Double
            Return Math.Cosh(N(Arg1))
        End Function
        Public Function Sinh(ByVal Arg1 As Object) As Double
            Return Math.Sinh(N(Arg1))
        End Function
        Public Function Tanh(ByVal Arg1 As Object) As Double
            Return Math.Tanh(N(Arg1))
        End Function
        Public Function Degrees(ByVal Arg1 As Object) As Double
            Return N(Arg1) * 180 / Math.PI
        End Function
        Public Function Radians(ByVal Arg1 As Object) As Double
            Return N(Arg1) * Math.PI / 180
        End Function
        Public Function Even(ByVal Arg1 As Object) As Double
            Dim v = Math.Ceiling(Math.Abs(N(Arg1)) / 2) * 2
            Return Math.Sign(N(Arg1)) * v
        End Function
        Public Function Odd(ByVal Arg1 As Object) As Double
            Dim a = Math.Abs(N(Arg1)), v = Math.Ceiling(a)
            If v Mod 2 = 0 Then v += 1
            Return If(N(Arg1) < 0, -v, v)
        End Function
        ''' <summary>
        ''' Excel gives #NUM! from 171 up; here the product reaches positive infinity instead.
        ''' </summary>
        Public Function Fact(ByVal Arg1 As Object) As Double
            Dim k = Math.Floor(N(Arg1))
            If k < 0 Then Throw Xl.Fail()
            Dim f = 1.0
            For i = 2 To CInt(k) : f *= i : Next
            Return f
        End Function
        Public Function Fisher(ByVal Arg1 As Object) As Double
            Return 0.5 * Math.Log((1 + N(Arg1)) / (1 - N(Arg1)))
        End Function
        Public Function FisherInv(ByVal Arg1 As Object) As Double
            Dim e = Math.Exp(2 * N(Arg1))
            Return (e - 1) / (e + 1)
        End Function
        Public Function Ln(ByVal Arg1 As Object) As Double
            If N(Arg1) <= 0 Then Throw Xl.Fail()
            Return Math.Log(N(Arg1))
        End Function
        Public Function Log10(ByVal Arg1 As Object) As Double
            If N(Arg1) <= 0 Then Throw Xl.Fail()
            Return Math.Log10(N(Arg1))
        End Function
        Public Function Log(ByVal Arg1 As Object, Optional ByVal Arg2 As Object = Nothing) As Double
            Return Math.Log(N(Arg1), If(Xl.Missing(Arg2), 10, N(Arg2)))
        End Function
        Public Function GammaLn(ByVal Arg1 As Object) As Double
            Dim x = N(Arg1)
            If x <= 0 Then Throw Xl.Fail()
            Dim c = {76.180091729471457, -86.505320329416776, 24.014098240830911, -1.231739572450155, 0.001208650973866179, -0.000005395239384953}
            Dim y = x, t = x + 5.5
            t -= (x + 0.5) * Math.Log(t)
            Dim s = 1.0000000001900149
            For Each k In c : y += 1 : s += k / y : Next
            Return -t + Math.Log(2.5066282746310007 * s / x)
        End Function
        ''' <summary>
        ''' This is a five-term polynomial approximation of the normal distribution, accurate to
        ''' within about 1e-7, so results can differ from Excel's in the last digits; NormSInv below
        ''' bisects this same function and shares its error.
        ''' </summary>
        Public Function NormSDist(ByVal Arg1 As Object) As Double
            Dim z = N(Arg1), t = 1 / (1 + 0.2316419 * Math.Abs(z))
            Dim p = 0.3989422804014327 * Math.Exp(-z * z / 2) * t * (0.31938153 + t * (-0.356563782 + t * (1.781477937 + t * (-1.821255978 + t * 1.330274429))))
            Return If(z >= 0, 1 - p, p)
        End Function
        Public Function NormSInv(ByVal Arg1 As Object) As Double
            Dim p = N(Arg1)
            If p <= 0 OrElse p >= 1 Then Throw Xl.Fail()
            Dim lo = -10.0, hi = 10.0
            For i = 1 To 100
                Dim m = (lo + hi) / 2
                If NormSDist(m) < p Then lo = m Else hi = m
            Next
            Return (lo + hi) / 2
        End Function
    End Class

    ''' <summary>Application.WorksheetFunction.</summary>
    Public Class WorksheetFunction
        ''' <summary>Transpose: a 1-D array becomes n×1; a 2-D array is flipped (1-based result).</summary>
        Public Function Transpose(ByVal Arg1 As Object) As Object
            If TypeOf Arg1 Is Range Then Arg1 = DirectCast(Arg1, Range).Value
            If Not TypeOf Arg1 Is Array Then Return Arg1
            Dim g = Xl.Grid(DirectCast(Arg1, Array))
            Dim r = Xl.NewGrid(g.GetLength(1), g.GetLength(0))
            For i = 0 To g.GetLength(0) - 1
                For j = 0 To g.GetLength(1) - 1 : r(j + 1, i + 1) = g(i, j) : Next
            Next
            Return r
        End Function

        Public Function Round(ByVal Arg1 As Object, ByVal Arg2 As Object) As Double
            Return Calc.RoundAway(Convert.ToDouble(Arg1), Convert.ToInt32(Arg2))
        End Function

        Private Shared Function Nums(ByVal args() As Object) As List(Of Double)
            Dim l As New List(Of Double)
            For Each a In args
                If TypeOf a Is Range Then a = DirectCast(a, Range).Value
                If TypeOf a Is Array Then
                    For Each v In DirectCast(a, Array)
                        ' Only Double elements are counted, so an array of Integer or Long values
                        ' sums to zero here, while Excel's worksheet functions count any numeric
                        ' element.
                        If TypeOf v Is Double Then l.Add(CDbl(v))
                    Next
                ElseIf a IsNot Nothing AndAlso IsNumeric(a) Then
                    l.Add(Convert.ToDouble(a))
                End If
            Next
            Return l
        End Function

        Public Function Sum(ParamArray args() As Object) As Double
            Return Nums(args).Sum()
        End Function
        Public Function Max(ParamArray args() As Object) As Double
            Return Nums(args).DefaultIfEmpty(0).Max()
        End Function
        Public Function Min(ParamArray args() As Object) As Double
            Return Nums(args).DefaultIfEmpty(0).Min()
        End Function
        Public Function Count(ParamArray args() As Object) As Double
            Return Nums(args).Count
        End Function
        Public Function Average(ParamArray args() As Object) As Double
            Dim l = Nums(args)
            If l.Count = 0 Then Throw Xl.Fail()
            Return l.Average()
        End Function
    End Class

    ''' <summary>The plain window shown while Visible: the active sheet's used cells in a list.</summary>
    Friend Class XlForm
        Inherits OfficeStandIn.AppWindow
        Private ReadOnly app As Application
        Private ReadOnly lv As New Windows.Forms.ListView With {.Dock = Windows.Forms.DockStyle.Fill, .View = Windows.Forms.View.Details, .FullRowSelect = True, .GridLines = True}
        Private m_intSeen As Integer = -1

        Public Sub New(ByVal a As Application)
            MyBase.New(400)
            app = a
            lv.Columns.Add("Cell", 80) : lv.Columns.Add("Value", 220) : lv.Columns.Add("Formula", 220)
            Controls.Add(lv)
        End Sub

        Friend Overrides Function Title() As String
            Return app.WindowTitle()
        End Function

        Friend Overrides Sub Fill()
            Try
                If m_intSeen = app.Changes Then Return
                m_intSeen = app.Changes
                Text = app.WindowTitle()
                lv.BeginUpdate()
                lv.Items.Clear()
                Dim ws = TryCast(app.ActiveSheet, Worksheet)
                If ws IsNot Nothing Then
                    ' Each key holds the row shifted left by ten bits with the column in the low
                    ' ten bits, so ordering the keys sorts by row and then by column. Only the
                    ' first 5000 stored cells are listed, unlike Excel's full grid.
                    For Each k In ws.Store.Keys.OrderBy(Function(x) x).Take(5000)
                        Dim r = CInt(k >> 10), c = CInt(k And 1023)
                        Dim x = ws.Store(k)
                        If x.Value Is Nothing AndAlso x.Formula Is Nothing Then Continue For
                        Dim rg As New Range(ws, New Area(r, c, r, c))
                        lv.Items.Add(New Windows.Forms.ListViewItem({Xl.Addr(r, c, False), rg.Display(r, c), If(x.Formula, "")}))
                    Next
                End If
                lv.EndUpdate()
            Catch
            End Try
        End Sub
    End Class

End Namespace
