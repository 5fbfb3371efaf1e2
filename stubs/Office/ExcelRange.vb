' Stand-in, not the real program: Excel's Range for the Excel stand-in (values, formulas, formats, copy/paste, insert/delete).
Imports System.Globalization

Namespace XlStandIn

    ''' <summary>Cells of one worksheet in one or more areas; Mode 1 / 2 make it count and index by rows / columns.</summary>
    Partial Public Class Range
        Implements IEnumerable
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly m_lstAreas As List(Of Area)
        Friend Mode As Integer

        Public Sub New(ByVal ws As Worksheet, ByVal a As Area)
            Sheet = ws : m_lstAreas = New List(Of Area) From {a}
        End Sub

        Public Sub New(ByVal ws As Worksheet, ByVal l As IEnumerable(Of Area))
            Sheet = ws : m_lstAreas = l.ToList()
        End Sub

        Private ReadOnly Property A0 As Area
            Get
                Return m_lstAreas(0)
            End Get
        End Property

        Public ReadOnly Property Parent As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Sheet.Book.App
            End Get
        End Property

        Private Iterator Function Positions() As IEnumerable(Of KeyValuePair(Of Integer, Integer))
            For Each a In m_lstAreas
                For r = a.R1 To a.R2
                    For c = a.C1 To a.C2 : Yield New KeyValuePair(Of Integer, Integer)(r, c) : Next
                Next
            Next
        End Function

        ''' <summary>Used cells of the areas only (fast for whole rows/columns).</summary>
        Private Function UsedPositions() As IEnumerable(Of KeyValuePair(Of Integer, Integer))
            Return m_lstAreas.SelectMany(Function(a) Sheet.KeysIn(a))
        End Function

        Private Function Big() As Boolean
            Return m_lstAreas.Sum(Function(a) CLng(a.Rows) * a.Cols) > 200000
        End Function

        ' ---- shape and navigation ----

        Public Function Address(Optional ByVal RowAbsolute As Object = True, Optional ByVal ColumnAbsolute As Object = True, Optional ByVal ReferenceStyle As Object = 1, Optional ByVal External As Object = False, Optional ByVal RelativeTo As Object = Nothing) As String
            Dim ar = Xl.Missing(RowAbsolute) OrElse CBool(RowAbsolute), ac = Xl.Missing(ColumnAbsolute) OrElse CBool(ColumnAbsolute)
            Dim s As String
            ' The R1C1 branch always writes absolute references and ignores RowAbsolute,
            ' ColumnAbsolute and RelativeTo. Excel returns bracketed offsets such as R[1]C[1] when
            ' those flags are False.
            If Not Xl.Missing(ReferenceStyle) AndAlso Convert.ToInt32(ReferenceStyle) = -4150 Then
                s = String.Join(",", m_lstAreas.Select(Function(a) "R" & a.R1 & "C" & a.C1 & If(a.Rows * a.Cols > 1, ":R" & a.R2 & "C" & a.C2, "")))
            Else
                s = String.Join(",", m_lstAreas.Select(Function(a) Xl.AreaAddr(a, ar, ac)))
            End If
            If Not Xl.Missing(External) AndAlso CBool(External) Then s = "[" & Sheet.Book.Name & "]" & Sheet.Name & "!" & s
            Return s
        End Function

        ''' <summary>
        ''' Returns exactly the text of Address. Excel's AddressLocal also takes External and
        ''' RelativeTo, and writes R1C1 references in the user's language.
        ''' </summary>
        Public Function AddressLocal(Optional ByVal RowAbsolute As Object = True, Optional ByVal ColumnAbsolute As Object = True, Optional ByVal ReferenceStyle As Object = 1) As String
            Return Address(RowAbsolute, ColumnAbsolute, ReferenceStyle)
        End Function

        Friend Function SheetAddress() As String
            Dim n = Sheet.Name
            If Not System.Text.RegularExpressions.Regex.IsMatch(n, "^[A-Za-z_][\w\.]*$") Then n = "'" & n.Replace("'", "''") & "'"
            Return n & "!" & Address()
        End Function

        Public ReadOnly Property Row As Integer
            Get
                Return A0.R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return A0.C1
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_lstAreas.Sum(Function(a) If(Mode = 1, a.Rows, If(Mode = 2, a.Cols, a.Rows * a.Cols)))
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, m_lstAreas) With {.Mode = 1}
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, m_lstAreas) With {.Mode = 2}
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, m_lstAreas)
            End Get
        End Property

        Public ReadOnly Property Areas As AreaList
            Get
                Return New AreaList(Me)
            End Get
        End Property

        ''' <summary>r(i) / r(row, col) relative to the top-left cell; on Rows / Columns the i-th row / column.</summary>
        Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                Return GetItem(RowIndex, ColumnIndex)
            End Get
            Set(ByVal value As Object)
                GetItem(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Friend Function GetItem(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Range
            Dim a = A0
            If TypeOf RowIndex Is String AndAlso Xl.Missing(ColumnIndex) Then
                Dim s = CStr(RowIndex)
                If Mode = 2 AndAlso Not s.Contains(":") Then s &= ":" & s
                If Mode = 1 AndAlso Not s.Contains(":") Then s &= ":" & s
                Dim b = Xl.ParseArea(s)
                If Mode <> 0 Then Return New Range(Sheet, b)
                Return New Range(Sheet, New Area(a.R1 + b.R1 - 1, a.C1 + b.C1 - 1, a.R1 + b.R2 - 1, a.C1 + b.C2 - 1))
            End If
            Dim i = Convert.ToInt32(RowIndex)
            Dim r, c As Integer
            If Mode = 1 Then
                r = a.R1 + i - 1
                If r < 1 OrElse r > Xl.MaxRow Then Throw Xl.Fail()
                Return New Range(Sheet, New Area(r, a.C1, r, a.C2))
            ElseIf Mode = 2 Then
                c = a.C1 + i - 1
                If c < 1 OrElse c > Xl.MaxCol Then Throw Xl.Fail()
                Return New Range(Sheet, New Area(a.R1, c, a.R2, c))
            End If
            If Xl.Missing(ColumnIndex) Then
                r = a.R1 + (i - 1) \ a.Cols : c = a.C1 + (i - 1) Mod a.Cols
            Else
                r = a.R1 + i - 1
                c = a.C1 - 1 + If(TypeOf ColumnIndex Is String AndAlso Not IsNumeric(ColumnIndex), Xl.ColNum(CStr(ColumnIndex)), Convert.ToInt32(ColumnIndex))
            End If
            If r < 1 OrElse r > Xl.MaxRow OrElse c < 1 OrElse c > Xl.MaxCol Then Throw Xl.Fail()
            Return New Range(Sheet, New Area(r, c, r, c))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items().GetEnumerator()
        End Function

        Private Iterator Function Items() As IEnumerable(Of Range)
            For Each a In m_lstAreas
                If Mode = 1 Then
                    For r = a.R1 To a.R2 : Yield New Range(Sheet, New Area(r, a.C1, r, a.C2)) : Next
                ElseIf Mode = 2 Then
                    For c = a.C1 To a.C2 : Yield New Range(Sheet, New Area(a.R1, c, a.R2, c)) : Next
                Else
                    For r = a.R1 To a.R2
                        For c = a.C1 To a.C2 : Yield New Range(Sheet, New Area(r, c, r, c)) : Next
                    Next
                End If
            Next
        End Function

        Public Function Resize(Optional ByVal RowSize As Object = Nothing, Optional ByVal ColumnSize As Object = Nothing) As Range
            Dim a = A0
            Dim nr = If(Xl.Missing(RowSize), a.Rows, Convert.ToInt32(RowSize)), nc = If(Xl.Missing(ColumnSize), a.Cols, Convert.ToInt32(ColumnSize))
            If nr < 1 OrElse nc < 1 OrElse a.R1 + nr - 1 > Xl.MaxRow OrElse a.C1 + nc - 1 > Xl.MaxCol Then Throw Xl.Fail()
            Return New Range(Sheet, New Area(a.R1, a.C1, a.R1 + nr - 1, a.C1 + nc - 1))
        End Function

        Public Function Offset(Optional ByVal RowOffset As Object = Nothing, Optional ByVal ColumnOffset As Object = Nothing) As Range
            Dim dr = If(Xl.Missing(RowOffset), 0, Convert.ToInt32(RowOffset)), dc = If(Xl.Missing(ColumnOffset), 0, Convert.ToInt32(ColumnOffset))
            If m_lstAreas.Any(Function(a) a.R1 + dr < 1 OrElse a.R2 + dr > Xl.MaxRow OrElse a.C1 + dc < 1 OrElse a.C2 + dc > Xl.MaxCol) Then Throw Xl.Fail()
            Return New Range(Sheet, m_lstAreas.Select(Function(a) New Area(a.R1 + dr, a.C1 + dc, a.R2 + dr, a.C2 + dc)))
        End Function

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, m_lstAreas.Select(Function(a) New Area(a.R1, 1, a.R2, Xl.MaxCol)))
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, m_lstAreas.Select(Function(a) New Area(1, a.C1, Xl.MaxRow, a.C2)))
            End Get
        End Property

        Public Sub [Select]()
            Sheet.Activate()
            Sheet.m_objSel = m_lstAreas.ToList()
            Sheet.m_intActR = A0.R1 : Sheet.m_intActC = A0.C1
        End Sub

        Public Sub Activate()
            If Sheet.m_objSel.Any(Function(a) a.Contains(A0.R1, A0.C1)) AndAlso m_lstAreas.Count = 1 AndAlso A0.Rows * A0.Cols = 1 Then
                Sheet.Activate()
                Sheet.m_intActR = A0.R1 : Sheet.m_intActC = A0.C1
            Else
                [Select]()
            End If
        End Sub

        ' ---- values and formulas ----

        Private Shared Function Out(ByVal v As Object) As Object
            ' Error values come back as their text, such as "#N/A". Excel's Value and Value2
            ' return Variant error values (CVErr) for such cells instead.
            If TypeOf v Is XlErr Then Return v.ToString()
            Return v
        End Function

        ''' <summary>
        ''' RangeValueDataType is ignored here. In Excel it can ask for the range as XML spreadsheet
        ''' text instead of plain values.
        ''' </summary>
        Public Property Value(Optional ByVal RangeValueDataType As Object = Nothing) As Object
            Get
                Return Grab(Function(r, c) Out(Sheet.CellValue(r, c)))
            End Get
            Set(ByVal v As Object)
                Write(v)
            End Set
        End Property

        Public Property Value2 As Object
            Get
                Return Grab(Function(r, c)
                                Dim v = Out(Sheet.CellValue(r, c))
                                Return If(TypeOf v Is DateTime, CDate(v).ToOADate(), v)
                            End Function)
            End Get
            Set(ByVal v As Object)
                Write(v)
            End Set
        End Property

        Public Property Formula As Object
            Get
                Return Grab(AddressOf FormulaOf)
            End Get
            Set(ByVal v As Object)
                Write(v)
            End Set
        End Property

        ''' <summary>
        ''' Gives the same text as Formula, in both directions. Excel's FormulaLocal uses the user's
        ''' language for function names and list separators.
        ''' </summary>
        Public Property FormulaLocal As Object
            Get
                Return Formula
            End Get
            Set(ByVal v As Object)
                Write(v)
            End Set
        End Property

        Friend Function FormulaOf(ByVal r As Integer, ByVal c As Integer) As Object
            Dim x = Sheet.GetCell(r, c)
            If x Is Nothing Then Return ""
            If x.Formula IsNot Nothing Then Return x.Formula
            Dim v = x.Value
            If v Is Nothing Then Return ""
            If TypeOf v Is Double Then Return Xl.NumText(CDbl(v))
            If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
            If TypeOf v Is DateTime Then Return CDate(v).ToString(If(CDate(v).TimeOfDay.Ticks = 0, "M/d/yyyy", "M/d/yyyy H:mm:ss"), CultureInfo.InvariantCulture)
            Return v.ToString()
        End Function

        ''' <summary>One cell → its value; more → a 1-based 2-D array of the first area.</summary>
        Private Function Grab(ByVal f As Func(Of Integer, Integer, Object)) As Object
            Dim a = A0
            If a.Rows = 1 AndAlso a.Cols = 1 Then Return f(a.R1, a.C1)
            Dim g = Xl.NewGrid(a.Rows, a.Cols)
            For r = a.R1 To a.R2
                For c = a.C1 To a.C2 : g(r - a.R1 + 1, c - a.C1 + 1) = f(r, c) : Next
            Next
            Return g
        End Function

        ''' <summary>Writes a scalar to every cell, or an array (1-D across a row, 2-D any base; a one-row/-column array repeats).</summary>
        Friend Sub Write(ByVal v As Object)
            Sheet.CheckWrite(m_lstAreas)
            If TypeOf v Is Range Then v = DirectCast(v, Range).Value
            If TypeOf v Is Array Then
                Dim g = Xl.Grid(DirectCast(v, Array))
                Dim gr = g.GetLength(0), gc = g.GetLength(1)
                For Each a In m_lstAreas
                    For r = 0 To a.Rows - 1
                        For c = 0 To a.Cols - 1
                            Dim i = If(gr = 1, 0, r), j = If(gc = 1, 0, c)
                            Sheet.SetValue(a.R1 + r, a.C1 + c, If(i < gr AndAlso j < gc, g(i, j), "#N/A"))
                        Next
                    Next
                Next
            ElseIf Big() AndAlso Xl.Typed(v) Is Nothing Then
                For Each p In UsedPositions().ToList() : Sheet.SetValue(p.Key, p.Value, Nothing) : Next
            Else
                For Each p In Positions() : Sheet.SetValue(p.Key, p.Value, v) : Next
            End If
            Sheet.Changed()
        End Sub

        Public ReadOnly Property Text As Object
            Get
                Return Display(A0.R1, A0.C1)
            End Get
        End Property

        Friend Function Display(ByVal r As Integer, ByVal c As Integer) As String
            Return Xl.Show(Out(Sheet.CellValue(r, c)), Sheet.FmtOf(r, c, "numberformat"))
        End Function

        Public ReadOnly Property HasFormula As Object
            Get
                Dim n = 0, t = 0
                For Each p In If(Big(), UsedPositions(), Positions())
                    t += 1
                    If Sheet.GetCell(p.Key, p.Value)?.Formula IsNot Nothing Then n += 1
                Next
                If n = 0 Then Return False
                If n = t AndAlso Not Big() Then Return True
                Return DBNull.Value
            End Get
        End Property

        ''' <summary>
        ''' The body is empty, so nothing is recalculated. In Excel, Calculate recalculates the
        ''' formulas in the range.
        ''' </summary>
        Public Sub Calculate()
        End Sub

        ''' <summary>
        ''' Only records the call and the range address on the sheet; nothing is printed. Excel
        ''' sends the range to the printer.
        ''' </summary>
        Public Sub PrintOut(Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal Copies As Object = Nothing)
            Sheet.Record("print", "PrintOut", Address(False, False), From, [To], Copies)
        End Sub

        ''' <summary>
        ''' Only records the call; EnableChanges is ignored. Excel shows the print preview window.
        ''' </summary>
        Public Sub PrintPreview(Optional ByVal EnableChanges As Object = Nothing)
            Sheet.Record("print", "PrintPreview", Address(False, False))
        End Sub

        ' ---- clearing ----

        Private Sub ForUsed(ByVal f As Action(Of Integer, Integer, Cell))
            Sheet.CheckWrite(m_lstAreas)
            For Each p In UsedPositions().ToList()
                Dim x = Sheet.GetCell(p.Key, p.Value)
                f(p.Key, p.Value, x)
                Sheet.Put(p.Key, p.Value, x)
            Next
            Sheet.Changed()
        End Sub

        Public Sub Clear()
            ForUsed(Sub(r, c, x)
                        x.Value = Nothing : x.Formula = Nothing : x.F = Nothing
                    End Sub)
            Sheet.Merges.RemoveAll(Function(m) m_lstAreas.Any(Function(a) Overlap(a, m)))
        End Sub

        Public Sub ClearContents()
            ForUsed(Sub(r, c, x)
                        x.Value = Nothing : x.Formula = Nothing
                    End Sub)
        End Sub

        Public Sub ClearFormats()
            ForUsed(Sub(r, c, x)
                        Dim cm = x.Fmt("comment"), cv = x.Fmt("commentvisible")
                        x.F = Nothing
                        x.SetFmt("comment", cm) : x.SetFmt("commentvisible", cv)
                    End Sub)
        End Sub

        Public Sub ClearComments()
            ForUsed(Sub(r, c, x)
                        x.SetFmt("comment", Nothing) : x.SetFmt("commentvisible", Nothing)
                    End Sub)
        End Sub

        Public Sub ClearNotes()
            ClearComments()
        End Sub

        Friend Shared Function Overlap(ByVal a As Area, ByVal b As Area) As Boolean
            Return a.R1 <= b.R2 AndAlso b.R1 <= a.R2 AndAlso a.C1 <= b.C2 AndAlso b.C1 <= a.C2
        End Function

        ' ---- formats ----

        ''' <summary>A format of the top-left cell (default when unset).</summary>
        Friend Function GetFmt(ByVal k As String, ByVal dflt As String) As String
            Return If(Sheet.FmtOf(A0.R1, A0.C1, k), dflt)
        End Function

        ''' <summary>Sets a format on every cell (whole rows/columns: on the row/column formats and their used cells).</summary>
        Friend Sub SetFmt(ByVal k As String, ByVal v As String)
            For Each a In m_lstAreas
                If a.WholeRows OrElse a.WholeCols Then
                    Dim d = If(a.WholeRows, Sheet.RowFmt, Sheet.ColFmt)
                    For i = If(a.WholeRows, a.R1, a.C1) To If(a.WholeRows, a.R2, a.C2)
                        If Not d.ContainsKey(i) Then d(i) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                        If v Is Nothing Then d(i).Remove(k) Else d(i)(k) = v
                    Next
                    For Each p In Sheet.KeysIn(a)
                        Dim x = Sheet.GetCell(p.Key, p.Value)
                        x.SetFmt(k, v) : Sheet.Put(p.Key, p.Value, x)
                    Next
                Else
                    For r = a.R1 To a.R2
                        For c = a.C1 To a.C2
                            Dim x = If(Sheet.GetCell(r, c), New Cell)
                            x.SetFmt(k, v) : Sheet.Put(r, c, x)
                        Next
                    Next
                End If
            Next
            Sheet.Changed()
        End Sub

        Public Property NumberFormat As Object
            Get
                Return GetFmt("numberformat", "General")
            End Get
            Set(ByVal v As Object)
                SetFmt("numberformat", CStr(v))
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the same format codes as NumberFormat. Excel's NumberFormatLocal uses
        ''' the user's locale symbols and words in the codes.
        ''' </summary>
        Public Property NumberFormatLocal As Object
            Get
                Return NumberFormat
            End Get
            Set(ByVal v As Object)
                NumberFormat = v
            End Set
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Return CInt(GetFmt("halign", "1"))
            End Get
            Set(ByVal v As Object)
                SetFmt("halign", CStr(Convert.ToInt32(v)))
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Return CInt(GetFmt("valign", "-4107"))
            End Get
            Set(ByVal v As Object)
                SetFmt("valign", CStr(Convert.ToInt32(v)))
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return GetFmt("wrap", "0") = "1"
            End Get
            Set(ByVal v As Object)
                SetFmt("wrap", If(CBool(v), "1", Nothing))
            End Set
        End Property

        Public Property Locked As Object
            Get
                Return GetFmt("locked", "1") <> "0"
            End Get
            Set(ByVal v As Object)
                If Sheet.m_blnProtected Then Throw Xl.Fail()
                SetFmt("locked", If(CBool(v), Nothing, "0"))
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders(Optional ByVal Index As Object = Nothing) As Object
            Get
                If Xl.Missing(Index) Then Return New Borders(Me)
                Return New Border(Me, Convert.ToInt32(Index))
            End Get
        End Property

        ' ---- rows and columns: sizes, hiding, page breaks ----

        Private ReadOnly Property ByCols As Boolean
            Get
                Return Mode = 2 OrElse (Mode = 0 AndAlso A0.WholeCols AndAlso Not A0.WholeRows)
            End Get
        End Property

        Private Function LineFmt(ByVal blnCols As Boolean, ByVal i As Integer, ByVal k As String) As String
            Dim d As Dictionary(Of String, String) = Nothing, v As String = Nothing
            If (If(blnCols, Sheet.ColFmt, Sheet.RowFmt)).TryGetValue(i, d) Then d.TryGetValue(k, v)
            Return v
        End Function

        Private Sub SetLines(ByVal blnCols As Boolean, ByVal k As String, ByVal v As String)
            Dim d = If(blnCols, Sheet.ColFmt, Sheet.RowFmt)
            For Each a In m_lstAreas
                For i = If(blnCols, a.C1, a.R1) To If(blnCols, a.C2, a.R2)
                    If Not d.ContainsKey(i) Then d(i) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    If v Is Nothing Then d(i).Remove(k) Else d(i)(k) = v
                Next
            Next
            Sheet.Changed()
        End Sub

        Public Property Hidden As Object
            Get
                Return LineFmt(ByCols, If(ByCols, A0.C1, A0.R1), "hidden") = "1"
            End Get
            Set(ByVal v As Object)
                SetLines(ByCols, "hidden", If(CBool(v), "1", Nothing))
            End Set
        End Property

        Friend Function H(ByVal r As Integer) As Double
            If LineFmt(False, r, "hidden") = "1" Then Return 0
            Dim s = LineFmt(False, r, "height")
            Return If(s Is Nothing, 12.75, Xl.ParseNum(s))
        End Function

        Friend Function W(ByVal c As Integer) As Double
            If LineFmt(True, c, "hidden") = "1" Then Return 0
            Dim s = LineFmt(True, c, "width")
            Return If(s Is Nothing, 8.43, Xl.ParseNum(s))
        End Function

        Private Shared Function Pts(ByVal w As Double) As Double
            Return If(w = 0, 0, Math.Round((Math.Truncate(w * 7 + 0.5) + 5) * 0.75, 2))
        End Function

        Public Property RowHeight As Object
            Get
                ' Gives the first row's height even when the range spans rows of different
                ' heights. Excel returns Null in that case.
                Return H(A0.R1)
            End Get
            Set(ByVal v As Object)
                If Convert.ToDouble(v) < 0 OrElse Convert.ToDouble(v) > 409 Then Throw Xl.Fail()
                SetLines(False, "height", Xl.NumText(Convert.ToDouble(v)))
            End Set
        End Property

        Public Property ColumnWidth As Object
            Get
                ' Gives the first column's width even when the range spans columns of different
                ' widths. Excel returns Null in that case.
                Return W(A0.C1)
            End Get
            Set(ByVal v As Object)
                If Convert.ToDouble(v) < 0 OrElse Convert.ToDouble(v) > 255 Then Throw Xl.Fail()
                SetLines(True, "width", Xl.NumText(Convert.ToDouble(v)))
            End Set
        End Property

        Private Function Sum(ByVal blnCols As Boolean, ByVal i1 As Integer, ByVal i2 As Integer) As Double
            Dim d = If(blnCols, Sheet.ColFmt, Sheet.RowFmt)
            Dim t = (i2 - i1 + 1) * If(blnCols, Pts(8.43), 12.75)
            For Each k In d.Keys.Where(Function(x) x >= i1 AndAlso x <= i2)
                t += If(blnCols, Pts(W(k)) - Pts(8.43), H(k) - 12.75)
            Next
            Return t
        End Function

        Public ReadOnly Property Top As Double
            Get
                Return Sum(False, 1, A0.R1 - 1)
            End Get
        End Property

        Public ReadOnly Property Left As Double
            Get
                Return Sum(True, 1, A0.C1 - 1)
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return Sum(False, A0.R1, A0.R2)
            End Get
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return Sum(True, A0.C1, A0.C2)
            End Get
        End Property

        Public Property PageBreak As Object
            Get
                Return CInt(If(LineFmt(ByCols, If(ByCols, A0.C1, A0.R1), "pagebreak"), "-4142"))
            End Get
            Set(ByVal v As Object)
                Dim n = Convert.ToInt32(v)
                Dim r = New Range(Sheet, New Area(A0.R1, A0.C1, A0.R1, A0.C1))
                r.SetLines(ByCols, "pagebreak", If(n = -4142, Nothing, CStr(n)))
            End Set
        End Property

        ''' <summary>Sets column widths (or row heights) from the longest displayed text.</summary>
        Public Sub AutoFit()
            ' Width and height are estimated from character counts and line breaks of the
            ' displayed text. Excel measures the rendered text in the cell's font. For example, a
            ' 10-character longest text gives a width of 10 * 1.1 + 0.71 = 11.71 here.
            Dim blnCols = ByCols OrElse (Mode = 0 AndAlso Not A0.WholeRows)
            For Each a In m_lstAreas
                If blnCols Then
                    For c = a.C1 To a.C2
                        Dim l = Sheet.KeysIn(New Area(a.R1, c, a.R2, c)).Select(Function(p) Display(p.Key, p.Value).Length).DefaultIfEmpty(0).Max()
                        Dim col As New Range(Sheet, New Area(1, c, 1, c))
                        col.SetLines(True, "width", If(l = 0, Nothing, Xl.NumText(Math.Round(l * 1.1 + 0.71, 2))))
                    Next
                Else
                    For r = a.R1 To Math.Min(a.R2, Sheet.Used().R2)
                        Dim n = Sheet.KeysIn(New Area(r, a.C1, r, a.C2)).Select(Function(p) Display(p.Key, p.Value).Split(ChrW(10)).Length).DefaultIfEmpty(1).Max()
                        Dim rw As New Range(Sheet, New Area(r, 1, r, 1))
                        rw.SetLines(False, "height", If(n <= 1, Nothing, Xl.NumText(12.75 * n)))
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Start, End, By and Periods are ignored, and each line only gets an "outline" flag of
        ''' "1". Excel raises the outline level by one each time, up to eight. It also uses those
        ''' arguments to group pivot-table fields.
        ''' </summary>
        Public Sub Group(Optional ByVal Start As Object = Nothing, Optional ByVal [End] As Object = Nothing, Optional ByVal By As Object = Nothing, Optional ByVal Periods As Object = Nothing)
            SetLines(ByCols, "outline", "1")
        End Sub

        ''' <summary>
        ''' Removes the flag completely, where Excel lowers the outline level by one.
        ''' </summary>
        Public Sub Ungroup()
            SetLines(ByCols, "outline", Nothing)
        End Sub

        ' ---- merging ----

        Public Property MergeCells As Object
            Get
                Dim l = Sheet.Merges.Where(Function(m) Overlap(m, A0)).ToList()
                If l.Count = 0 Then Return False
                If l.All(Function(m) m.R1 >= A0.R1 AndAlso m.R2 <= A0.R2 AndAlso m.C1 >= A0.C1 AndAlso m.C2 <= A0.C2) OrElse (A0.Rows * A0.Cols = 1) Then Return True
                Return DBNull.Value
            End Get
            Set(ByVal v As Object)
                If CBool(v) Then Merge() Else UnMerge()
            End Set
        End Property

        ''' <summary>
        ''' Across is ignored, so each area becomes one merged block. In Excel, Across:=True merges
        ''' each row of the area separately.
        ''' </summary>
        Public Sub Merge(Optional ByVal Across As Object = Nothing)
            UnMerge()
            Sheet.Merges.AddRange(m_lstAreas.Where(Function(a) a.Rows * a.Cols > 1))
            Sheet.Changed()
        End Sub

        Public Sub UnMerge()
            Sheet.Merges.RemoveAll(Function(m) m_lstAreas.Any(Function(a) Overlap(a, m)))
            Sheet.Changed()
        End Sub

        Public ReadOnly Property MergeArea As Range
            Get
                For Each m In Sheet.Merges
                    If m.Contains(A0.R1, A0.C1) Then Return New Range(Sheet, m)
                Next
                Return New Range(Sheet, A0)
            End Get
        End Property

        ' ---- comments ----

        Public ReadOnly Property Comment As Comment
            Get
                If Sheet.GetCell(A0.R1, A0.C1)?.Fmt("comment") Is Nothing Then Return Nothing
                Return New Comment(New Range(Sheet, New Area(A0.R1, A0.C1, A0.R1, A0.C1)))
            End Get
        End Property

        Public Function AddComment(Optional ByVal Text As Object = Nothing) As Comment
            If Comment IsNot Nothing Then Throw Xl.Fail()
            Dim x = Sheet.Need(A0.R1, A0.C1)
            x.SetFmt("comment", If(Xl.Missing(Text), "", CStr(Text)))
            Sheet.Changed()
            Return Comment
        End Function

        ' ---- copy, cut, paste, insert, delete ----

        ''' <summary>Copy to Destination, or onto the stand-in's clipboard for a later PasteSpecial / Worksheet.Paste.</summary>
        Public Function Copy(Optional ByVal Destination As Object = Nothing) As Object
            Dim clip = Snap(False)
            If Xl.Missing(Destination) Then
                Sheet.Book.App.m_objClip = clip
            Else
                Sheet.ToRange(Destination).PasteFrom(clip, -4104, -4142, False, False)
            End If
            Return True
        End Function

        Public Function Cut(Optional ByVal Destination As Object = Nothing) As Object
            Dim clip = Snap(True)
            If Xl.Missing(Destination) Then
                Sheet.Book.App.m_objClip = clip
            Else
                Clear()
                Sheet.ToRange(Destination).PasteFrom(clip, -4104, -4142, False, False)
            End If
            Return True
        End Function

        Private Function Snap(ByVal blnCut As Boolean) As Clip
            Dim a = A0
            Dim k As New Clip With {.Src = New Range(Sheet, a), .Cut = blnCut, .Rows = a.Rows, .Cols = a.Cols}
            For Each p In Sheet.KeysIn(a)
                Dim x = Sheet.GetCell(p.Key, p.Value).Clone()
                If x.Formula IsNot Nothing Then x.Value = Out(Sheet.CellValue(p.Key, p.Value))
                k.Cells(Worksheet.Key(p.Key - a.R1, p.Value - a.C1)) = x
            Next
            Return k
        End Function

        Public Function PasteSpecial(Optional ByVal Paste As Object = -4104, Optional ByVal Operation As Object = -4142, Optional ByVal SkipBlanks As Object = False, Optional ByVal Transpose As Object = False) As Object
            Dim clip = Sheet.Book.App.m_objClip
            If clip Is Nothing Then Throw Xl.Fail()
            PasteFrom(clip, If(Xl.Missing(Paste), -4104, Convert.ToInt32(Paste)), If(Xl.Missing(Operation), -4142, Convert.ToInt32(Operation)),
                      Not Xl.Missing(SkipBlanks) AndAlso CBool(SkipBlanks), Not Xl.Missing(Transpose) AndAlso CBool(Transpose))
            If clip.Cut Then
                clip.Src.Clear()
                Sheet.Book.App.m_objClip = Nothing
            End If
            Return True
        End Function

        Friend Sub PasteFrom(ByVal clip As Clip, ByVal intPaste As Integer, ByVal intOp As Integer, ByVal blnSkip As Boolean, ByVal blnTrans As Boolean)
            Dim r0 = A0.R1, c0 = A0.C1
            Dim nr = If(blnTrans, clip.Cols, clip.Rows), nc = If(blnTrans, clip.Rows, clip.Cols)
            Dim tr = If(A0.Rows Mod nr = 0, A0.Rows \ nr, 1), tc = If(A0.Cols Mod nc = 0, A0.Cols \ nc, 1)
            Dim dst As New Area(r0, c0, Math.Min(Xl.MaxRow, r0 + nr * tr - 1), Math.Min(Xl.MaxCol, c0 + nc * tc - 1))
            Sheet.CheckWrite({dst})
            Dim vals = intPaste = -4104 OrElse intPaste = -4163 OrElse intPaste = -4123 OrElse intPaste = 12 OrElse intPaste = 11 OrElse intPaste = 7 OrElse intPaste = 13
            Dim fmts = intPaste = -4104 OrElse intPaste = -4122 OrElse intPaste = 7 OrElse intPaste = 13
            Dim cells As New Dictionary(Of Long, Cell)
            For t = 0 To tr * tc - 1
            For i = 0 To clip.Rows - 1
                For j = 0 To clip.Cols - 1
                    Dim x As Cell = Nothing
                    clip.Cells.TryGetValue(Worksheet.Key(i, j), x)
                    If blnSkip AndAlso (x Is Nothing OrElse (x.Value Is Nothing AndAlso x.Formula Is Nothing)) Then Continue For
                    Dim r = r0 + (t \ tc) * nr + If(blnTrans, j, i), c = c0 + (t Mod tc) * nc + If(blnTrans, i, j)
                    If r > Xl.MaxRow OrElse c > Xl.MaxCol Then Continue For
                    Dim y = If(Sheet.GetCell(r, c)?.Clone(), New Cell)
                    If vals Then
                        Dim old = If(y.Formula Is Nothing, y.Value, Out(Sheet.CellValue(r, c)))
                        y.Formula = Nothing : y.Value = Nothing
                        If x IsNot Nothing Then
                            If x.Formula IsNot Nothing AndAlso (intPaste = -4104 OrElse intPaste = -4123 OrElse intPaste = 7 OrElse intPaste = 13) AndAlso intOp = -4142 Then
                                y.Formula = If(clip.Cut, x.Formula, Calc.Shift(x.Formula, r - clip.Src.A0.R1 - i, c - clip.Src.A0.C1 - j))
                            Else
                                y.Value = x.Value
                            End If
                        End If
                        If intOp <> -4142 AndAlso y.Formula Is Nothing Then y.Value = Oper(old, y.Value, intOp)
                    End If
                    If fmts Then
                        Dim cm = y.Fmt("comment")
                        y.F = If(x?.F Is Nothing, Nothing, New Dictionary(Of String, String)(x.F, StringComparer.OrdinalIgnoreCase))
                        If intPaste <> -4104 Then y.SetFmt("comment", cm)
                    ElseIf intPaste = 12 OrElse intPaste = 11 Then
                        y.SetFmt("numberformat", x?.Fmt("numberformat"))
                    End If
                    If intPaste = -4144 Then y.SetFmt("comment", x?.Fmt("comment"))
                    cells(Worksheet.Key(r, c)) = y
                Next
            Next
            Next
            For Each p In cells : Sheet.Put(CInt(p.Key >> 10), CInt(p.Key And 1023), p.Value) : Next
            Sheet.Changed()
        End Sub

        Private Shared Function Oper(ByVal a As Object, ByVal b As Object, ByVal op As Integer) As Object
            If (a IsNot Nothing AndAlso Not TypeOf a Is Double) OrElse (b IsNot Nothing AndAlso Not TypeOf b Is Double) Then Return If(b, a)
            Dim x = If(a Is Nothing, 0.0, CDbl(a)), y = If(b Is Nothing, 0.0, CDbl(b))
            Select Case op
                Case 2 : Return x + y
                Case 3 : Return x - y
                Case 4 : Return x * y
                Case 5 : Return If(y = 0, CObj("#DIV/0!"), x / y)
            End Select
            Return b
        End Function

        Private Function Vertical(ByVal Shift As Object, ByVal intDown As Integer) As Boolean
            If Not Xl.Missing(Shift) Then Return Convert.ToInt32(Shift) = intDown
            If Mode = 1 OrElse A0.WholeRows Then Return True
            If Mode = 2 OrElse A0.WholeCols Then Return False
            Return A0.Cols >= A0.Rows
        End Function

        ''' <summary>
        ''' CopyOrigin is ignored, and only the first area is shifted. Excel uses CopyOrigin to
        ''' choose which neighbouring cells' formatting the inserted cells take.
        ''' </summary>
        Public Function Insert(Optional ByVal Shift As Object = Nothing, Optional ByVal CopyOrigin As Object = Nothing) As Object
            Dim a = A0
            Dim v = Vertical(Shift, -4121)
            If Mode = 1 Then a = New Area(a.R1, 1, a.R2, Xl.MaxCol)
            If Mode = 2 Then a = New Area(1, a.C1, Xl.MaxRow, a.C2)
            If Sheet.m_blnProtected Then Throw Xl.Fail()
            Sheet.ShiftCells(a, v, True)
            Return True
        End Function

        Public Function Delete(Optional ByVal Shift As Object = Nothing) As Object
            Dim v = Vertical(Shift, -4162)
            If Sheet.m_blnProtected Then Throw Xl.Fail()
            For Each a In m_lstAreas.OrderByDescending(Function(x) If(v, x.R1, x.C1))
                If Mode = 1 Then a = New Area(a.R1, 1, a.R2, Xl.MaxCol)
                If Mode = 2 Then a = New Area(1, a.C1, Xl.MaxRow, a.C2)
                Sheet.ShiftCells(a, v, False)
            Next
            Return True
        End Function
    End Class

    ''' <summary>What Copy/Cut put on the stand-in's clipboard: the source's cells, relative to its top-left.</summary>
    Public Class Clip
        Public Src As Range, Cut As Boolean, Rows, Cols As Integer
        Public ReadOnly Cells As New Dictionary(Of Long, Cell)
    End Class

    ''' <summary>Range.Areas.</summary>
    Public Class AreaList
        Inherits XlItems(Of Range)
        Private ReadOnly r As Range
        Public Sub New(ByVal rng As Range)
            r = rng
        End Sub
        Friend Overrides Function List() As List(Of Range)
            Return r.m_lstAreas.Select(Function(a) New Range(r.Sheet, a)).ToList()
        End Function
    End Class

End Namespace
