' Stand-in, not the real program: Excel's sheet objects for the Excel stand-in (shapes, pictures, charts, OLE controls, published HTML), recorded and saved.

Namespace XlStandIn

    ''' <summary>A drawing object (picture, autoshape, line, embedded chart, OLE control): its settings are recorded, nested parts as bags.</summary>
    Public Class Shape
        Inherits Bag
        Friend Sheet As Worksheet

        Public Sub New(ByVal ws As Worksheet, ByVal strKind As String, ByVal strName As String, ByVal l As Object, ByVal t As Object, ByVal w As Object, ByVal h As Object)
            MyBase.New(strKind)
            Sheet = ws
            Props("Name") = strName
            Props("Left") = Num(l) : Props("Top") = Num(t) : Props("Width") = Num(w) : Props("Height") = Num(h)
            For Each k In {"TextFrame.Characters.Font", "Line.ForeColor", "Fill.ForeColor"} : Part(k) : Next
        End Sub

        Friend Shared Function Num(ByVal v As Object) As Object
            If Xl.Missing(v) Then Return 0.0
            Return If(TypeOf v Is Single, CDbl(CDec(v)), Convert.ToDouble(v))
        End Function

        ''' <summary>The nested bag at a dotted path (made when missing).</summary>
        Friend Function Part(ByVal strPath As String) As Bag
            Dim b As Bag = Me
            For Each k In strPath.Split("."c)
                Dim o As Object = Nothing
                If Not b.Props.TryGetValue(k, o) OrElse Not TypeOf o Is Bag Then o = New Bag(k) : b.Props(k) = o
                b = DirectCast(o, Bag)
            Next
            Return b
        End Function

        Friend ReadOnly Property Name As String
            Get
                Return CStr(Props("Name"))
            End Get
        End Property

        Public Sub Delete()
            Sheet.Objects.Remove(Me)
            Sheet.Changed()
        End Sub

        ''' <summary>
        ''' Copy only records a "Copy()" entry among the shape's settings and puts nothing on the
        ''' clipboard. Excel copies the shape there for a later Paste.
        ''' </summary>
        Public Sub Copy()
            Props("Copy()") = ""
        End Sub

        ''' <summary>
        ''' Select has an empty body, so nothing gets selected and Replace is ignored. Excel selects
        ''' the shape, or adds it to the current selection when Replace is False.
        ''' </summary>
        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
        End Sub

        Private Shared Iterator Function Flat(ByVal strPre As String, ByVal b As Bag) As IEnumerable(Of KeyValuePair(Of String, Object))
            For Each p In b.Props
                If TypeOf p.Value Is Bag Then
                    For Each q In Flat(strPre & p.Key & ".", DirectCast(p.Value, Bag)) : Yield q : Next
                Else
                    Yield New KeyValuePair(Of String, Object)(strPre & p.Key, p.Value)
                End If
            Next
        End Function

        Public Overrides Function SaveLine() As String
            Return "object" & vbTab & Kind & String.Concat(Flat("", Me).Select(Function(p) vbTab & p.Key & "=" & Xl.Esc(Xl.Str(p.Value))))
        End Function

        ''' <summary>A loaded `object` line of a drawing kind made a shape again.</summary>
        Friend Shared Function FromBag(ByVal ws As Worksheet, ByVal b As Bag) As Shape
            Dim s As New Shape(ws, b.Kind, "", 0, 0, 0, 0)
            For Each p In b.Props
                Dim i = p.Key.LastIndexOf("."c)
                If i < 0 Then s.Props(p.Key) = p.Value Else s.Part(p.Key.Substring(0, i)).Props(p.Key.Substring(i + 1)) = p.Value
            Next
            Return s
        End Function
    End Class

    ''' <summary>Worksheet.Shapes: the sheet's drawing objects in order.</summary>
    Public Class Shapes
        Inherits XlNamed(Of Shape)
        Friend Shared ReadOnly Kinds As String() = {"picture", "shape", "line", "chart", "control"}
        Private ReadOnly ws As Worksheet

        Public Sub New(ByVal sheet As Worksheet)
            ws = sheet
        End Sub

        Friend Overrides Function List() As List(Of Shape)
            For i = 0 To ws.Objects.Count - 1
                If Not TypeOf ws.Objects(i) Is Shape AndAlso Kinds.Contains(ws.Objects(i).Kind) Then ws.Objects(i) = Shape.FromBag(ws, ws.Objects(i))
            Next
            Return ws.Objects.OfType(Of Shape)().ToList()
        End Function

        ''' <summary>"Picture 3": the prefix and the next number of the sheet's drawing objects.</summary>
        Friend Function NextName(ByVal strPre As String) As String
            Return strPre & " " & (List().Select(Function(s) Text.RegularExpressions.Regex.Match(s.Name, " (\d+)$")).Where(Function(m) m.Success).Select(Function(m) CInt(m.Groups(1).Value)).DefaultIfEmpty(0).Max() + 1)
        End Function

        Protected Overrides Function Key(ByVal x As Shape) As String
            Return x.Name
        End Function

        Protected Overrides Function At(ByVal l As List(Of Shape), ByVal Index As Object) As Shape
            Return If(IsNumeric(Index) AndAlso Convert.ToInt32(Index) >= 1 AndAlso Convert.ToInt32(Index) <= l.Count, l(Convert.ToInt32(Index) - 1), Nothing)
        End Function

        Friend Function Add(ByVal s As Shape) As Shape
            ws.Objects.Add(s)
            ws.Changed()
            Return s
        End Function

        ''' <summary>AddPicture: the file must exist (else 1004); Width/Height -1 keep the picture's own size.</summary>
        Public Function AddPicture(ByVal Filename As Object, ByVal LinkToFile As Object, ByVal SaveWithDocument As Object, ByVal Left As Object, ByVal Top As Object, Optional ByVal Width As Object = -1, Optional ByVal Height As Object = -1) As Shape
            Dim f = CStr(Filename)
            If Not IO.File.Exists(f) AndAlso Not IO.File.Exists(f.Replace("\"c, "/"c)) Then Throw Xl.Fail()
            ' A Width or Height of -1 is stored as -1, because the picture file is only checked
            ' for existence and never read. Excel instead keeps the image's own size for -1.
            ' LinkToFile and SaveWithDocument are only recorded.
            Dim s As New Shape(ws, "picture", NextName("Picture"), Left, Top, Width, Height)
            s.Props("File") = f : s.Props("LinkToFile") = LinkToFile : s.Props("SaveWithDocument") = SaveWithDocument
            Return Add(s)
        End Function

        Public Function AddShape(ByVal Type As Object, ByVal Left As Object, ByVal Top As Object, ByVal Width As Object, ByVal Height As Object) As Shape
            Dim t = Convert.ToInt32(Type)
            Dim s As New Shape(ws, "shape", NextName(If(t = 1, "Rectangle", If(t = 9, "Oval", "AutoShape"))), Left, Top, Width, Height)
            s.Props("Type") = t
            Return Add(s)
        End Function

        Public Function AddLine(ByVal BeginX As Object, ByVal BeginY As Object, ByVal EndX As Object, ByVal EndY As Object) As Shape
            Dim x1 = CDbl(Shape.Num(BeginX)), y1 = CDbl(Shape.Num(BeginY)), x2 = CDbl(Shape.Num(EndX)), y2 = CDbl(Shape.Num(EndY))
            Dim s As New Shape(ws, "line", NextName("Line"), Math.Min(x1, x2), Math.Min(y1, y2), Math.Abs(x2 - x1), Math.Abs(y2 - y1))
            s.Props("Begin") = x1 & ";" & y1 : s.Props("End") = x2 & ";" & y2
            Return Add(s)
        End Function
    End Class

    ''' <summary>Worksheet.OLEObjects: the sheet's ActiveX controls.</summary>
    Public Class OleObjects
        Inherits XlNamed(Of Shape)
        Private ReadOnly ws As Worksheet

        Public Sub New(ByVal sheet As Worksheet)
            ws = sheet
        End Sub

        Friend Overrides Function List() As List(Of Shape)
            Return ws.Shapes.List().Where(Function(s) s.Kind = "control").ToList()
        End Function

        Protected Overrides Function Key(ByVal x As Shape) As String
            Return x.Name
        End Function

        ''' <summary>Add(ClassType:="Forms.ComboBox.1", ...): a control named like "ComboBox1"; its `.Object` records the control's settings.</summary>
        Public Function Add(Optional ByVal ClassType As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal Link As Object = Nothing, Optional ByVal DisplayAsIcon As Object = Nothing, Optional ByVal IconFileName As Object = Nothing, Optional ByVal IconIndex As Object = Nothing, Optional ByVal IconLabel As Object = Nothing, Optional ByVal Left As Object = Nothing, Optional ByVal Top As Object = Nothing, Optional ByVal Width As Object = Nothing, Optional ByVal Height As Object = Nothing) As Shape
            Dim cls = If(Xl.Missing(ClassType), "OLEObject", CStr(ClassType))
            Dim pre = Text.RegularExpressions.Regex.Replace(cls, "^Forms\.|\.\d+$", ""), n = 1
            While List().Any(Function(x) Named(x, pre & n)) : n += 1 : End While
            Dim s As New Shape(ws, "control", pre & n, Left, Top, Width, Height)
            s.Props("ClassType") = cls
            If Not Xl.Missing(Filename) Then s.Props("Filename") = Filename
            If Not Xl.Missing(Link) Then s.Props("Link") = Link
            If Not Xl.Missing(DisplayAsIcon) Then s.Props("DisplayAsIcon") = DisplayAsIcon
            s.Props("Object") = New Control()
            Return ws.Shapes.Add(s)
        End Function
    End Class

    ''' <summary>An OLE control's `.Object` (a combo box ...): settings recorded, AddItem collects the list.</summary>
    Public Class Control
        Inherits Bag

        Public Sub New()
            MyBase.New("object")
            Props("Font") = New Bag("font")
        End Sub

        ''' <summary>
        ''' Index is ignored, so every item is appended to the end of the newline-joined list. The
        ''' Forms AddItem inserts the item at Index when one is given.
        ''' </summary>
        Public Sub AddItem(ByVal Item As Object, Optional ByVal Index As Object = Nothing)
            Dim o As Object = Nothing
            Props("Items") = If(Props.TryGetValue("Items", o), CStr(o) & vbLf, "") & Xl.Str(Item)
        End Sub

        Public ReadOnly Property ListCount As Integer
            Get
                Dim o As Object = Nothing
                Return If(Props.TryGetValue("Items", o), CStr(o).Split(ChrW(10)).Length, 0)
            End Get
        End Property
    End Class

    ''' <summary>A chart: on its chart sheet or embedded in a worksheet as the shape "Chart N"; its settings are recorded.</summary>
    Public Class Chart
        Inherits Bag
        Friend Sheet As ChartSheet, Shape As Shape

        Public Sub New()
            MyBase.New("chart")
        End Sub

        ''' <summary>
        ''' ChartWizard only records the arguments that are passed, with Gallery kept as an integer
        ''' under ChartType. No series, axes or chart drawing are built from them, whereas Excel
        ''' reformats the chart.
        ''' </summary>
        Public Sub ChartWizard(Optional ByVal Source As Object = Nothing, Optional ByVal Gallery As Object = Nothing, Optional ByVal Format As Object = Nothing, Optional ByVal PlotBy As Object = Nothing, Optional ByVal CategoryLabels As Object = Nothing, Optional ByVal SeriesLabels As Object = Nothing, Optional ByVal HasLegend As Object = Nothing, Optional ByVal Title As Object = Nothing, Optional ByVal CategoryTitle As Object = Nothing, Optional ByVal ValueTitle As Object = Nothing, Optional ByVal ExtraTitle As Object = Nothing)
            Dim v = {Source, Gallery, Format, PlotBy, CategoryLabels, SeriesLabels, HasLegend, Title, CategoryTitle, ValueTitle, ExtraTitle}
            Dim k = {"Source", "ChartType", "Format", "PlotBy", "CategoryLabels", "SeriesLabels", "HasLegend", "Title", "CategoryTitle", "ValueTitle", "ExtraTitle"}
            For i = 0 To v.Length - 1
                If Not Xl.Missing(v(i)) Then Props(k(i)) = If(TypeOf v(i) Is [Enum] OrElse i = 1, CObj(Convert.ToInt32(v(i))), v(i))
            Next
            Changed()
        End Sub

        Public Sub SetSourceData(ByVal Source As Object, Optional ByVal PlotBy As Object = Nothing)
            ChartWizard(Source, , , PlotBy)
        End Sub

        Private Sub Changed()
            If Sheet IsNot Nothing Then Sheet.Changed()
            If Shape IsNot Nothing Then Shape.Sheet.Changed()
        End Sub

        Public Property Name As String
            Get
                If Shape IsNot Nothing Then Return Shape.Sheet.Name & " " & Shape.Name
                Return If(Sheet Is Nothing, "", Sheet.Name)
            End Get
            Set(ByVal value As String)
                If Shape IsNot Nothing Then Shape.Props("Name") = value Else Sheet.Name = value
            End Set
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return If(Shape IsNot Nothing, CObj(Shape), Sheet?.Parent)
            End Get
        End Property

        ''' <summary>Location(1 [, name]): on a chart sheet; Location(2, sheet): embedded in that worksheet as "Chart N" (a chart sheet is removed).</summary>
        Public Function Location(ByVal Where As Object, Optional ByVal Name As Object = Nothing) As Chart
            Dim wb = If(Sheet IsNot Nothing, Sheet.Book, Shape?.Sheet.Book)
            If Convert.ToInt32(Where) = 2 Then
                Dim ws = TryCast(wb.FindSheet(If(Xl.Missing(Name), "", CStr(Name))), Worksheet)
                If ws Is Nothing Then Throw Xl.Fail()
                Dim shp As New Shapes(ws)
                Dim s As New Shape(ws, "chart", shp.NextName("Chart"), 48, 15, 360, 216)
                Detach()
                s.Props("Chart") = Me
                Shape = s
                shp.Add(s)
                ws.Activate()
                wb.m_objChart = Me
            ElseIf Convert.ToInt32(Where) = 1 Then
                If Sheet Is Nothing Then
                    Dim cs = wb.Charts.Add()
                    Detach()
                    cs.Objects.Add(Me)
                    Sheet = cs
                End If
                If Not Xl.Missing(Name) AndAlso CStr(Name) <> "" Then Sheet.Name = CStr(Name)
            Else
                Throw Xl.Fail()
            End If
            Return Me
        End Function

        Private Sub Detach()
            If Sheet IsNot Nothing Then
                Sheet.Objects.Remove(Me)
                Sheet.Delete()
            End If
            If Shape IsNot Nothing Then Shape.Delete()
            Sheet = Nothing : Shape = Nothing
        End Sub
    End Class

    Partial Public Class ChartSheet
        ''' <summary>The chart of this sheet (a loaded `object chart` line becomes it).</summary>
        Friend Function ChartOf() As Chart
            Dim c = Objects.OfType(Of Chart)().FirstOrDefault()
            If c IsNot Nothing Then Return c
            c = New Chart With {.Sheet = Me}
            Dim b = Objects.FirstOrDefault(Function(o) o.Kind = "chart")
            If b IsNot Nothing Then
                For Each p In b.Props : c.Props(p.Key) = p.Value : Next
                Objects.Remove(b)
            End If
            Objects.Add(c)
            Return c
        End Function
    End Class

    ''' <summary>Workbook.Charts: the chart sheets.</summary>
    Public Class ChartList
        Inherits XlNamed(Of ChartSheet)
        Private ReadOnly wb As Workbook

        Public Sub New(ByVal book As Workbook)
            wb = book : ErrNo = 9
        End Sub

        Friend Overrides Function List() As List(Of ChartSheet)
            Return wb.m_lstSheets.OfType(Of ChartSheet)().ToList()
        End Function

        Protected Overrides Function Key(ByVal x As ChartSheet) As String
            Return x.Name
        End Function

        ''' <summary>A new chart sheet "ChartN" before the active sheet (or Before/After), made active.</summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing) As ChartSheet
            Dim n = 1
            While wb.FindSheet("Chart" & n) IsNot Nothing : n += 1 : End While
            Dim cs As New ChartSheet(wb, "Chart" & n)
            Dim i = Math.Max(0, wb.m_lstSheets.IndexOf(wb.m_objActive))
            If Not Xl.Missing(Before) Then i = wb.m_lstSheets.IndexOf(DirectCast(Before, SheetBase))
            If Not Xl.Missing(After) Then i = wb.m_lstSheets.IndexOf(DirectCast(After, SheetBase)) + 1
            wb.m_lstSheets.Insert(i, cs)
            wb.m_objActive = cs
            cs.ChartOf()
            cs.Changed()
            Return cs
        End Function
    End Class

    ''' <summary>A PublishObjects item: Publish writes the sheet, print area or range as an HTML table.</summary>
    Public Class PublishObject
        Inherits Bag
        Private ReadOnly wb As Workbook

        Public Sub New(ByVal book As Workbook)
            MyBase.New("publish")
            wb = book
        End Sub

        ''' <summary>
        ''' Create is only recorded and never decides between replacing and appending, and HtmlType
        ''' has no effect: the output is always one static table. In Excel, Create False adds the
        ''' item to the end of an existing file.
        ''' </summary>
        Public Sub Publish(Optional ByVal Create As Object = Nothing)
            Dim ws = TryCast(wb.FindSheet(Xl.Str(Props("Sheet"))), Worksheet)
            If ws Is Nothing Then Throw Xl.Fail()
            Dim t = Convert.ToInt32(Props("SourceType")), src = Xl.Str(Props("Source"))
            If t = 2 Then src = Xl.Str(ws.PageSetup.Props.FirstOrDefault(Function(p) p.Key.Equals("PrintArea", StringComparison.OrdinalIgnoreCase)).Value)
            Dim a = If(t = 4 OrElse (t = 2 AndAlso src <> ""), ws.ToRange(src).m_lstAreas(0), ws.Used())
            Dim sb As New Text.StringBuilder("<html><head><meta charset=""utf-8""><title>")
            Dim title = Xl.Str(Props("Title"))
            sb.Append(Net.WebUtility.HtmlEncode(title) & "</title></head><body>" & vbLf)
            If title <> "" Then sb.Append("<h1 align=""center"">" & Net.WebUtility.HtmlEncode(title) & "</h1>" & vbLf)
            sb.Append("<div id=""" & Net.WebUtility.HtmlEncode(Xl.Str(Props("DivID"))) & """>" & XlFile.HtmlTable(ws, a) & "</div></body></html>" & vbLf)
            XlFile.WriteText(Xl.Str(Props("Filename")), sb.ToString())
            Props("Publish()") = Xl.Str(Create)
        End Sub
    End Class

    ''' <summary>Workbook.PublishObjects.</summary>
    Public Class PublishList
        Private ReadOnly wb As Workbook

        Public Sub New(ByVal book As Workbook)
            wb = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return wb.Objects.OfType(Of PublishObject)().Count()
            End Get
        End Property

        Public Function Add(ByVal SourceType As Object, ByVal Filename As Object, Optional ByVal Sheet As Object = Nothing, Optional ByVal Source As Object = Nothing, Optional ByVal HtmlType As Object = Nothing, Optional ByVal DivID As Object = Nothing, Optional ByVal Title As Object = Nothing) As PublishObject
            Dim p As New PublishObject(wb)
            Dim v = {SourceType, Filename, Sheet, Source, HtmlType, DivID, Title}, k = {"SourceType", "Filename", "Sheet", "Source", "HtmlType", "DivID", "Title"}
            For i = 0 To v.Length - 1 : p.Props(k(i)) = If(Xl.Missing(v(i)), "", v(i)) : Next
            wb.Objects.Add(p)
            wb.Saved = False
            Return p
        End Function
    End Class

    Partial Public Class Workbook
        Friend m_objChart As Chart

        Public ReadOnly Property Charts As ChartList
            Get
                Return New ChartList(Me)
            End Get
        End Property

        ''' <summary>The active chart sheet's chart, else the chart last embedded on the active sheet (else Nothing).</summary>
        Public ReadOnly Property ActiveChart As Chart
            Get
                If TypeOf m_objActive Is ChartSheet Then Return DirectCast(m_objActive, ChartSheet).ChartOf()
                If m_objChart IsNot Nothing AndAlso m_objChart.Shape IsNot Nothing AndAlso m_objChart.Shape.Sheet Is m_objActive AndAlso m_objActive.Objects.Contains(m_objChart.Shape) Then Return m_objChart
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property PublishObjects As PublishList
            Get
                Return New PublishList(Me)
            End Get
        End Property
    End Class

    Partial Public Class Worksheet
        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        Public Function OLEObjects(Optional ByVal Index As Object = Nothing) As Object
            Dim l As New OleObjects(Me)
            If Xl.Missing(Index) Then Return l
            Return l(Index)
        End Function

        Public Function ChartObjects(Optional ByVal Index As Object = Nothing) As Object
            Dim l = Shapes.List().Where(Function(s) s.Kind = "chart").ToList()
            If Xl.Missing(Index) Then Return l
            Return If(TypeOf Index Is String, l.First(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase)), l(Convert.ToInt32(Index) - 1))
        End Function
    End Class

    Partial Public Class Application
        Public ReadOnly Property ActiveChart As Chart
            Get
                Return m_objActiveBook?.ActiveChart
            End Get
        End Property
    End Class

End Namespace
