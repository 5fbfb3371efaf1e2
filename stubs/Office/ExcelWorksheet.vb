' Stand-in, not the real program: Excel's Worksheet for the Excel stand-in, holding the one cell store of a sheet.

Namespace XlStandIn

    ''' <summary>One used cell: its constant or formula and its formats (keys as in the saved file).</summary>
    Public Class Cell
        Public Value As Object
        Public Formula As String
        Public F As Dictionary(Of String, String)

        Public Function Fmt(ByVal k As String) As String
            Dim v As String = Nothing
            If F IsNot Nothing Then F.TryGetValue(k, v)
            Return v
        End Function

        Public Sub SetFmt(ByVal k As String, ByVal v As String)
            If v Is Nothing Then
                If F IsNot Nothing Then F.Remove(k)
            Else
                If F Is Nothing Then F = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                F(k) = v
            End If
        End Sub

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Value Is Nothing AndAlso Formula Is Nothing AndAlso (F Is Nothing OrElse F.Count = 0)
            End Get
        End Property

        Public Function Clone() As Cell
            Dim c As New Cell With {.Value = Value, .Formula = Formula}
            If F IsNot Nothing Then c.F = New Dictionary(Of String, String)(F, StringComparer.OrdinalIgnoreCase)
            Return c
        End Function
    End Class

    ''' <summary>What every sheet (worksheet or chart sheet) has: name, place, visibility, recorded objects.</summary>
    Public MustInherit Class SheetBase
        Friend Book As Workbook
        Private m_strName As String
        Friend m_intVisible As Integer = -1
        Public ReadOnly Objects As New List(Of Bag)

        Public Property Name As String
            Get
                Return m_strName
            End Get
            Set(ByVal value As String)
                If value Is Nothing OrElse value = "" OrElse value.Length > 31 OrElse value.IndexOfAny("[]:*?/\".ToCharArray()) >= 0 Then Throw Xl.Fail()
                If Book IsNot Nothing AndAlso Book.m_lstSheets.Any(Function(s) s IsNot Me AndAlso String.Equals(s.Name, value, StringComparison.OrdinalIgnoreCase)) Then Throw Xl.Fail()
                m_strName = value
                Changed()
            End Set
        End Property

        Public Property Visible As Object
            Get
                Return m_intVisible
            End Get
            Set(ByVal value As Object)
                Dim n = If(TypeOf value Is Boolean, If(CBool(value), -1, 0), Convert.ToInt32(value))
                If n = 1 Then n = -1
                If n <> -1 AndAlso Book.m_lstSheets.Where(Function(s) s.m_intVisible = -1 AndAlso s IsNot Me).Count = 0 Then Throw Xl.Fail()
                m_intVisible = n
                If n <> -1 AndAlso Book.m_objActive Is Me Then Book.m_objActive = Book.m_lstSheets.First(Function(s) s.m_intVisible = -1)
                Changed()
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return Book.m_lstSheets.IndexOf(Me) + 1
            End Get
        End Property

        Public ReadOnly Property Parent As Workbook
            Get
                Return Book
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Book.App
            End Get
        End Property

        Friend Sub Changed()
            If Book IsNot Nothing Then Book.Saved = False : Book.App.Changed()
        End Sub

        Public Sub Activate()
            If Book.Closed OrElse m_intVisible <> -1 Then Throw Xl.Fail()
            Book.Activate()
            Book.m_objActive = Me
            Changed()
        End Sub

        ''' <summary>
        ''' The Replace argument is ignored. In Excel, passing False extends the current sheet
        ''' selection. Here the sheet is always made the only active sheet through Activate.
        ''' </summary>
        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            Activate()
        End Sub

        ''' <summary>
        ''' Excel asks the user to confirm a deletion unless DisplayAlerts is off. This stub deletes
        ''' at once without any prompt.
        ''' </summary>
        Public Sub Delete()
            If Book.m_lstSheets.Where(Function(s) s.m_intVisible = -1 AndAlso s IsNot Me).Count = 0 Then Throw Xl.Fail()
            Dim i = Book.m_lstSheets.IndexOf(Me)
            Book.m_lstSheets.Remove(Me)
            If Book.m_objActive Is Me Then
                Book.m_objActive = Book.m_lstSheets.Skip(Math.Min(i, Book.m_lstSheets.Count - 1)).Concat(Book.m_lstSheets).First(Function(s) s.m_intVisible = -1)
            End If
            Changed()
            Book = Nothing
        End Sub

        Protected MustOverride Function CloneSheet() As SheetBase

        ''' <summary>Copy (Before/After a sheet, or into a new workbook); the copy is made active.</summary>
        Public Sub Copy(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
            Dim c = CloneSheet()
            Dim n = Name, k = 2
            If Not Xl.Missing(Before) OrElse Not Xl.Missing(After) Then
                Dim wb = If(Xl.Missing(Before), DirectCast(After, SheetBase).Book, DirectCast(Before, SheetBase).Book)
                While wb.FindSheet(n & " (" & k & ")") IsNot Nothing : k += 1 : End While
                c.m_strName = n & " (" & k & ")"
                Place(wb, c, Before, After)
            Else
                Dim wb = Book.App.Workbooks.AddEmpty()
                c.m_strName = n
                Place(wb, c, Nothing, Nothing)
            End If
        End Sub

        Public Sub Move(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
            If Xl.Missing(Before) AndAlso Xl.Missing(After) Then
                Dim wb = Book.App.Workbooks.AddEmpty()
                Book.m_lstSheets.Remove(Me)
                If Book.m_objActive Is Me Then Book.m_objActive = Book.m_lstSheets.FirstOrDefault(Function(s) s.m_intVisible = -1)
                Place(wb, Me, Nothing, Nothing)
                Return
            End If
            Dim tgt = DirectCast(If(Xl.Missing(Before), After, Before), SheetBase)
            If tgt Is Me Then Return
            Dim old = Book
            old.m_lstSheets.Remove(Me)
            If old.m_objActive Is Me AndAlso old IsNot tgt.Book Then old.m_objActive = old.m_lstSheets.FirstOrDefault(Function(s) s.m_intVisible = -1)
            Place(tgt.Book, Me, Before, After)
        End Sub

        Private Shared Sub Place(ByVal wb As Workbook, ByVal s As SheetBase, ByVal Before As Object, ByVal After As Object)
            Dim i = wb.m_lstSheets.Count
            If Not Xl.Missing(Before) Then i = wb.m_lstSheets.IndexOf(DirectCast(Before, SheetBase))
            If Not Xl.Missing(After) Then i = wb.m_lstSheets.IndexOf(DirectCast(After, SheetBase)) + 1
            s.Book = wb
            wb.m_lstSheets.Insert(i, s)
            s.m_intVisible = -1
            wb.Activate()
            wb.m_objActive = s
            s.Changed()
        End Sub

        ''' <summary>The recorded-object bag of a kind (made when first needed).</summary>
        Friend Function Rec(ByVal strKind As String) As Bag
            Dim b = Objects.FirstOrDefault(Function(o) o.Kind = strKind)
            If b Is Nothing Then b = New Bag(strKind) : Objects.Add(b)
            Return b
        End Function

        Friend Sub Record(ByVal strKind As String, ByVal strCall As String, ParamArray args() As Object)
            Rec(strKind).Props(strCall) = String.Join(",", args.Where(Function(a) Not Xl.Missing(a)).Select(Function(a) Xl.Str(a)))
            Changed()
        End Sub

        ''' <summary>
        ''' Unlike Excel, which sends the sheet to a printer, this stub prints nothing: it only
        ''' stores From, To and Copies as text under "PrintOut" in the sheet's "print" bag. The
        ''' other arguments are ignored.
        ''' </summary>
        Public Sub PrintOut(Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal Copies As Object = Nothing, Optional ByVal Preview As Object = Nothing, Optional ByVal ActivePrinter As Object = Nothing, Optional ByVal PrintToFile As Object = Nothing, Optional ByVal Collate As Object = Nothing, Optional ByVal PrToFileName As Object = Nothing)
            Record("print", "PrintOut", From, [To], Copies)
        End Sub

        ''' <summary>
        ''' Excel opens a print preview window. This stub only records the call and its
        ''' EnableChanges argument in the "print" bag.
        ''' </summary>
        Public Sub PrintPreview(Optional ByVal EnableChanges As Object = Nothing)
            Record("print", "PrintPreview", EnableChanges)
        End Sub
    End Class

    ''' <summary>A worksheet: cells (sparse), row and column formats, merges, protection, selection.</summary>
    Partial Public Class Worksheet
        Inherits SheetBase
        Friend ReadOnly Store As New Dictionary(Of Long, Cell)
        Friend ReadOnly RowFmt As New Dictionary(Of Integer, Dictionary(Of String, String))
        Friend ReadOnly ColFmt As New Dictionary(Of Integer, Dictionary(Of String, String))
        Friend ReadOnly Merges As New List(Of Area)
        Friend m_blnProtected As Boolean, m_strPassword As String = ""
        Friend m_objSel As List(Of Area) = New List(Of Area) From {New Area(1, 1, 1, 1)}
        Friend m_intActR As Integer = 1, m_intActC As Integer = 1
        Private ReadOnly m_objBusy As New HashSet(Of Long)

        Public Sub New(ByVal wb As Workbook, ByVal strName As String)
            Book = wb
            Name = strName
        End Sub

        Friend Shared Function Key(ByVal r As Integer, ByVal c As Integer) As Long
            Return (CLng(r) << 10) Or c
        End Function

        Friend Function GetCell(ByVal r As Integer, ByVal c As Integer) As Cell
            Dim x As Cell = Nothing
            Store.TryGetValue(Key(r, c), x)
            Return x
        End Function

        Friend Function Need(ByVal r As Integer, ByVal c As Integer) As Cell
            Dim k = Key(r, c), x As Cell = Nothing
            If Not Store.TryGetValue(k, x) Then x = New Cell : Store(k) = x
            Return x
        End Function

        Friend Sub Put(ByVal r As Integer, ByVal c As Integer, ByVal x As Cell)
            If x Is Nothing OrElse x.IsEmpty Then Store.Remove(Key(r, c)) Else Store(Key(r, c)) = x
        End Sub

        ''' <summary>The cell's value, formulas calculated (errors as XlErr).</summary>
        Friend Function CellValue(ByVal r As Integer, ByVal c As Integer) As Object
            Dim x = GetCell(r, c)
            If x Is Nothing Then Return Nothing
            If x.Formula Is Nothing Then Return x.Value
            Dim k = Key(r, c), v As Object = Nothing
            If m_objMemo IsNot Nothing AndAlso m_objMemo.TryGetValue(k, v) Then Return v
            If Not m_objBusy.Add(k) Then Return 0.0
            Dim top = m_objMemo Is Nothing
            If top Then m_objMemo = New Dictionary(Of Long, Object)
            Try
                v = Calc.Eval(Me, r, c, x.Formula)
                m_objMemo(k) = v
                Return v
            Finally
                m_objBusy.Remove(k)
                If top Then m_objMemo = Nothing
            End Try
        End Function

        ''' <summary>Values worked out during one top-level calculation (a chain of formulas is then worked out once per cell).</summary>
        Private m_objMemo As Dictionary(Of Long, Object)

        ''' <summary>A format of a cell: its own, else its row's, else its column's.</summary>
        Friend Function FmtOf(ByVal r As Integer, ByVal c As Integer, ByVal k As String) As String
            Dim v = GetCell(r, c)?.Fmt(k)
            Dim d As Dictionary(Of String, String) = Nothing
            If v Is Nothing AndAlso RowFmt.TryGetValue(r, d) Then d.TryGetValue(k, v)
            If v Is Nothing AndAlso ColFmt.TryGetValue(c, d) Then d.TryGetValue(k, v)
            Return v
        End Function

        ''' <summary>Positions (row, column) of the used cells inside an area, row by row.</summary>
        Friend Function KeysIn(ByVal a As Area) As List(Of KeyValuePair(Of Integer, Integer))
            Dim l As New List(Of KeyValuePair(Of Integer, Integer))
            If CLng(a.Rows) * a.Cols <= Store.Count * 4L Then
                For r = a.R1 To a.R2
                    For c = a.C1 To a.C2
                        If Store.ContainsKey(Key(r, c)) Then l.Add(New KeyValuePair(Of Integer, Integer)(r, c))
                    Next
                Next
            Else
                For Each k In Store.Keys.OrderBy(Function(x) x)
                    Dim r = CInt(k >> 10), c = CInt(k And 1023)
                    If a.Contains(r, c) Then l.Add(New KeyValuePair(Of Integer, Integer)(r, c))
                Next
            End If
            Return l
        End Function

        Friend Function Used() As Area
            Dim r1 = Integer.MaxValue, c1 = Integer.MaxValue, r2 = 0, c2 = 0
            For Each k In Store.Keys
                Dim r = CInt(k >> 10), c = CInt(k And 1023)
                r1 = Math.Min(r1, r) : r2 = Math.Max(r2, r) : c1 = Math.Min(c1, c) : c2 = Math.Max(c2, c)
            Next
            If r2 = 0 Then Return New Area(1, 1, 1, 1)
            Return New Area(r1, c1, r2, c2)
        End Function

        ''' <summary>Raises 1004 when the sheet is protected and a cell of the areas is locked.</summary>
        Friend Sub CheckWrite(ByVal areas As IEnumerable(Of Area))
            If Not m_blnProtected Then Return
            For Each a In areas
                If CLng(a.Rows) * a.Cols > 100000 Then Throw Xl.Fail()
                For r = a.R1 To a.R2
                    For c = a.C1 To a.C2
                        If FmtOf(r, c, "locked") <> "0" Then Throw Xl.Fail()
                    Next
                Next
            Next
        End Sub

        Protected Overrides Function CloneSheet() As SheetBase
            Dim s As New Worksheet(Nothing, "x")
            For Each p In Store : s.Store(p.Key) = p.Value.Clone() : Next
            For Each p In RowFmt : s.RowFmt(p.Key) = New Dictionary(Of String, String)(p.Value, StringComparer.OrdinalIgnoreCase) : Next
            For Each p In ColFmt : s.ColFmt(p.Key) = New Dictionary(Of String, String)(p.Value, StringComparer.OrdinalIgnoreCase) : Next
            s.Merges.AddRange(Merges)
            For Each b In Objects
                Dim n As New Bag(b.Kind)
                For Each p In b.Props : n.Props(p.Key) = p.Value : Next
                s.Objects.Add(n)
            Next
            s.m_blnProtected = m_blnProtected : s.m_strPassword = m_strPassword
            Return s
        End Function

        Friend Function Rng(ByVal a As Area) As Range
            Return New Range(Me, a)
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return Rng(New Area(1, 1, Xl.MaxRow, Xl.MaxCol))
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, New Area(1, 1, Xl.MaxRow, Xl.MaxCol)) With {.Mode = 1}
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, New Area(1, 1, Xl.MaxRow, Xl.MaxCol)) With {.Mode = 2}
            End Get
        End Property

        ''' <summary>Range("A1"), Range("A1:B2,C3"), Range(cell1, cell2) (ranges or addresses); a set writes the value.</summary>
        Public Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Object
            Get
                Return GetRange(Cell1, Cell2)
            End Get
            Set(ByVal value As Object)
                GetRange(Cell1, Cell2).Value = value
            End Set
        End Property

        Friend Function GetRange(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Dim a = ToRange(Cell1)
            If Xl.Missing(Cell2) Then Return a
            Dim b = ToRange(Cell2)
            Dim x = a.m_lstAreas(0), y = b.m_lstAreas(0)
            Return New Range(a.Sheet, New Area(Math.Min(x.R1, y.R1), Math.Min(x.C1, y.C1), Math.Max(x.R2, y.R2), Math.Max(x.C2, y.C2)))
        End Function

        Friend Function ToRange(ByVal v As Object) As Range
            If TypeOf v Is Range Then Return DirectCast(v, Range)
            If Not TypeOf v Is String OrElse CStr(v).Trim() = "" Then Throw Xl.Fail()
            Dim l As New List(Of Area), ws As Worksheet = Me
            For Each p In CStr(v).Split(","c)
                Dim n As String = Nothing
                Dim s = Xl.SplitSheet(p, n)
                If n IsNot Nothing Then
                    ws = TryCast(Book.FindSheet(n), Worksheet)
                    If ws Is Nothing Then Throw Xl.Fail()
                End If
                l.Add(Xl.ParseArea(s))
            Next
            Return New Range(ws, l)
        End Function

        Public ReadOnly Property UsedRange As Range
            Get
                Return Rng(Used())
            End Get
        End Property

        Public ReadOnly Property Comments As CommentList
            Get
                Return New CommentList(Me)
            End Get
        End Property

        Public ReadOnly Property PageSetup As Bag
            Get
                Return Rec("pagesetup")
            End Get
        End Property

        Public ReadOnly Property ProtectContents As Boolean
            Get
                Return m_blnProtected
            End Get
        End Property

        ''' <summary>
        ''' This stub keeps only the password. DrawingObjects, Contents, Scenarios and
        ''' UserInterfaceOnly are all ignored. In Excel, UserInterfaceOnly lets macros still write
        ''' to locked cells. Here, CheckWrite blocks every write to locked cells while the sheet is
        ''' protected, whichever caller makes it.
        ''' </summary>
        Public Sub Protect(Optional ByVal Password As Object = Nothing, Optional ByVal DrawingObjects As Object = Nothing, Optional ByVal Contents As Object = Nothing, Optional ByVal Scenarios As Object = Nothing, Optional ByVal UserInterfaceOnly As Object = Nothing)
            If m_blnProtected Then Return
            m_blnProtected = True
            m_strPassword = If(Xl.Missing(Password), "", CStr(Password))
            Changed()
        End Sub

        ''' <summary>
        ''' When Excel gets no password for a sheet protected with one, it asks the user for it.
        ''' This stub takes a missing password as "", so a missing or wrong password throws a
        ''' failure instead of prompting.
        ''' </summary>
        Public Sub Unprotect(Optional ByVal Password As Object = Nothing)
            If Not m_blnProtected Then Return
            If m_strPassword <> If(Xl.Missing(Password), "", CStr(Password)) Then Throw Xl.Fail()
            m_blnProtected = False
            Changed()
        End Sub

        ''' <summary>
        ''' Excel recalculates the sheet here. This stub's body is empty, so the call has no effect.
        ''' Formula values are worked out only when CellValue reads them.
        ''' </summary>
        Public Sub Calculate()
        End Sub

        ''' <summary>
        ''' Excel opens its spelling check. This stub only records the call in the "record" bag, and
        ''' all of its arguments are ignored.
        ''' </summary>
        Public Sub CheckSpelling(Optional ByVal CustomDictionary As Object = Nothing, Optional ByVal IgnoreUppercase As Object = Nothing, Optional ByVal AlwaysSuggest As Object = Nothing, Optional ByVal SpellLang As Object = Nothing)
            Record("record", "CheckSpelling")
        End Sub

        Public Sub ResetAllPageBreaks()
            For Each d In RowFmt.Values.Concat(ColFmt.Values) : d.Remove("pagebreak") : Next
            Changed()
        End Sub

        ''' <summary>
        ''' Excel loads the named picture as the sheet background. This stub does not open the file.
        ''' It only records the file name in the "record" bag.
        ''' </summary>
        Public Sub SetBackgroundPicture(ByVal Filename As Object)
            Record("record", "SetBackgroundPicture", Filename)
        End Sub

        ''' <summary>Worksheet.SaveAs saves the workbook (FileFormat 44: this sheet as an HTML table).</summary>
        Public Sub SaveAs(ByVal Filename As Object, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing)
            If Not Xl.Missing(FileFormat) AndAlso Convert.ToInt32(FileFormat) = 44 Then
                XlFile.WriteHtml(CStr(Filename), {Me})
            Else
                Book.SaveAs(Filename, FileFormat, Password, WriteResPassword)
            End If
        End Sub

        ''' <summary>Pastes the stand-in's own clipboard (after Copy/Cut) or the Windows clipboard's text at the selection.</summary>
        Public Sub Paste(Optional ByVal Destination As Object = Nothing, Optional ByVal Link As Object = Nothing)
            Dim dst = If(Xl.Missing(Destination), Rng(m_objSel(0)), ToRange(Destination))
            If Book.App.m_objClip IsNot Nothing Then
                dst.PasteSpecial()
                Return
            End If
            Dim s As String = Nothing
            Try
                If Windows.Forms.Clipboard.ContainsText() Then s = Windows.Forms.Clipboard.GetText()
            Catch
            End Try
            If s Is Nothing Then Throw Xl.Fail()
            Dim lines = s.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
            Dim a = dst.m_lstAreas(0)
            CheckWrite({New Area(a.R1, a.C1, a.R1 + lines.Length - 1, a.C1 + lines.Max(Function(x) x.Split(ChrW(9)).Length) - 1)})
            For i = 0 To lines.Length - 1
                Dim f = lines(i).Split(ChrW(9))
                For j = 0 To f.Length - 1 : SetValue(a.R1 + i, a.C1 + j, f(j)) : Next
            Next
            Changed()
        End Sub

        ''' <summary>Writes a value as typed in a cell: "=..." is a formula, numeric text a number.</summary>
        Friend Sub SetValue(ByVal r As Integer, ByVal c As Integer, ByVal v As Object)
            Dim x = GetCell(r, c)
            If TypeOf v Is String AndAlso CStr(v).StartsWith("=") AndAlso CStr(v).Length > 1 Then
                If x Is Nothing Then x = Need(r, c)
                x.Formula = CStr(v) : x.Value = Nothing
                Return
            End If
            Dim t As Object
            If TypeOf v Is String AndAlso (CStr(v).StartsWith("'") OrElse FmtOf(r, c, "numberformat") = "@") Then
                t = If(CStr(v).StartsWith("'"), CStr(v).Substring(1), CStr(v))
                If CStr(t) = "" Then t = Nothing
            Else
                t = Xl.Typed(v)
            End If
            If x Is Nothing Then
                If t Is Nothing Then Return
                x = Need(r, c)
            End If
            x.Formula = Nothing : x.Value = t
            If x.IsEmpty Then Store.Remove(Key(r, c))
        End Sub

        ''' <summary>Moves cells for Insert (n &gt; 0) or Delete (n &lt; 0): down/up when blnRows, else right/left.</summary>
        Friend Sub ShiftCells(ByVal a As Area, ByVal blnRows As Boolean, ByVal blnInsert As Boolean)
            Dim n = If(blnRows, a.Rows, a.Cols)
            Dim moved As New Dictionary(Of Long, Cell)
            For Each p In Store
                Dim r = CInt(p.Key >> 10), c = CInt(p.Key And 1023)
                Dim inBand = If(blnRows, c >= a.C1 AndAlso c <= a.C2, r >= a.R1 AndAlso r <= a.R2)
                Dim pos = If(blnRows, r, c), first = If(blnRows, a.R1, a.C1)
                If inBand AndAlso pos >= first Then
                    If Not blnInsert AndAlso pos < first + n Then Continue For
                    pos += If(blnInsert, n, -n)
                    If pos > If(blnRows, Xl.MaxRow, Xl.MaxCol) Then Continue For
                    If blnRows Then r = pos Else c = pos
                End If
                moved(Key(r, c)) = p.Value
            Next
            Store.Clear()
            For Each p In moved : Store(p.Key) = p.Value : Next
            Dim whole = If(blnRows, a.WholeRows, a.WholeCols)
            If whole Then ShiftDict(If(blnRows, RowFmt, ColFmt), If(blnRows, a.R1, a.C1), n, blnInsert)
            Dim fix = Function(r As Integer, c As Integer) As Integer()
                          Dim inBand = If(blnRows, c >= a.C1 AndAlso c <= a.C2, r >= a.R1 AndAlso r <= a.R2)
                          Dim pos = If(blnRows, r, c), first = If(blnRows, a.R1, a.C1)
                          If Not inBand OrElse pos < first Then Return {r, c}
                          If Not blnInsert AndAlso pos < first + n Then Return Nothing
                          pos += If(blnInsert, n, -n)
                          Return If(blnRows, {pos, c}, {r, pos})
                      End Function
            For Each ws In Book.m_lstSheets.OfType(Of Worksheet)()
                For Each x In ws.Store.Values
                    If x.Formula IsNot Nothing Then x.Formula = AdjustRefs(x.Formula, ws Is Me, fix)
                Next
            Next
            Changed()
        End Sub

        Private Shared Sub ShiftDict(ByVal d As Dictionary(Of Integer, Dictionary(Of String, String)), ByVal first As Integer, ByVal n As Integer, ByVal blnInsert As Boolean)
            Dim l = d.ToList()
            d.Clear()
            For Each p In l
                Dim k = p.Key
                If k >= first Then
                    If Not blnInsert AndAlso k < first + n Then Continue For
                    k += If(blnInsert, n, -n)
                End If
                d(k) = p.Value
            Next
        End Sub

        ''' <summary>Rewrites the references of a formula that point to this sheet through fix (Nothing = deleted → #REF!).</summary>
        Private Function AdjustRefs(ByVal f As String, ByVal blnHome As Boolean, ByVal fix As Func(Of Integer, Integer, Integer())) As String
            Dim parts = Text.RegularExpressions.Regex.Split(f, "(""[^""]*"")")
            For i = 0 To parts.Length - 1 Step 2
                parts(i) = Text.RegularExpressions.Regex.Replace(parts(i), "(?:('(?:[^']|'')+'|[A-Za-z_][\w\.]*)!)?(?<![\w\$\.])(\$?)([A-Za-z]{1,3})(\$?)(\d+)(?![\w\(])",
                    Function(m)
                        Dim sh = m.Groups(1).Value
                        Dim mine = If(sh = "", blnHome, String.Equals(sh.Trim("'"c).Replace("''", "'"), Name, StringComparison.OrdinalIgnoreCase))
                        If Not mine Then Return m.Value
                        Dim p = fix(CInt(m.Groups(5).Value), Xl.ColNum(m.Groups(3).Value))
                        If p Is Nothing Then Return If(sh = "", "", sh & "!") & "#REF!"
                        Return If(sh = "", "", sh & "!") & m.Groups(2).Value & Xl.ColName(p(1)) & m.Groups(4).Value & p(0)
                    End Function)
            Next
            Return String.Concat(parts)
        End Function
    End Class

    ''' <summary>Worksheet.Comments: the cells that carry a comment.</summary>
    Public Class CommentList
        Inherits XlItems(Of Comment)
        Private ReadOnly ws As Worksheet
        Public Sub New(ByVal sheet As Worksheet)
            ws = sheet
        End Sub
        Friend Overrides Function List() As List(Of Comment)
            Return ws.Store.Where(Function(p) p.Value.Fmt("comment") IsNot Nothing).OrderBy(Function(p) p.Key).Select(Function(p) New Comment(New Range(ws, New Area(CInt(p.Key >> 10), CInt(p.Key And 1023), CInt(p.Key >> 10), CInt(p.Key And 1023))))).ToList()
        End Function
    End Class

End Namespace
