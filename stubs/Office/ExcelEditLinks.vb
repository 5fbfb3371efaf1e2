' Stand-in, not the real program: hyperlinks, conditional formats, lists and the outline of the Excel stand-in (kept as `object` lines of the sheet).

Namespace XlStandIn

    Partial Public Class Worksheet
        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Return New Hyperlinks(Me, Nothing)
            End Get
        End Property

        Public ReadOnly Property Outline As Bag
            Get
                Return Rec("outline")
            End Get
        End Property

        Public ReadOnly Property ListObjects As ListObjects
            Get
                Return New ListObjects(Me)
            End Get
        End Property

        ''' <summary>The recorded objects of a kind whose `range` overlaps the areas (all when areas is Nothing).</summary>
        Friend Function ObjectsAt(ByVal strKind As String, ByVal areas As IEnumerable(Of Area)) As List(Of Bag)
            Return Objects.Where(Function(b) b.Kind = strKind AndAlso (areas Is Nothing OrElse AreasOf(b).Any(Function(x) areas.Any(Function(a) XlStandIn.Range.Overlap(a, x))))).ToList()
        End Function

        Friend Shared Function AreasOf(ByVal b As Bag) As IEnumerable(Of Area)
            Return Xl.Str(b.Props("range")).Split(","c).Select(Function(s) Xl.ParseArea(s))
        End Function
    End Class

    Partial Public Class Range
        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Return New Hyperlinks(Sheet, m_lstAreas)
            End Get
        End Property

        Public ReadOnly Property FormatConditions As FormatConditions
            Get
                Return New FormatConditions(Me)
            End Get
        End Property
    End Class

    ''' <summary>Worksheet.Hyperlinks / Range.Hyperlinks (those anchored in the range); For Each runs over a snapshot.</summary>
    Public Class Hyperlinks
        Inherits XlList(Of Hyperlink)
        Private ReadOnly ws As Worksheet, ar As List(Of Area)
        Public Sub New(ByVal sheet As Worksheet, ByVal areas As List(Of Area))
            ws = sheet : ar = areas
        End Sub
        Friend Overrides Function List() As List(Of Hyperlink)
            Return ws.ObjectsAt("hyperlink", ar).Select(Function(b) New Hyperlink(ws, b)).ToList()
        End Function
        Public Sub Delete()
            For Each h In List() : h.Delete() : Next
        End Sub
        ''' <summary>Links the anchor's first cell (replacing its link); the cell shows TextToDisplay, or the address when it is empty.</summary>
        Public Function Add(ByVal Anchor As Object, ByVal Address As Object, Optional ByVal SubAddress As Object = Nothing, Optional ByVal ScreenTip As Object = Nothing, Optional ByVal TextToDisplay As Object = Nothing) As Hyperlink
            ' Anchor must be a Range here, since it is cast directly, and only its first cell gets
            ' the link; Excel also accepts a Shape as anchor and links the whole anchor range.
            Dim r = DirectCast(Anchor, Range), a = r.m_lstAreas(0)
            r.Sheet.CheckWrite({a})
            r.Hyperlinks.Delete()
            Dim b As New Bag("hyperlink")
            b.Props("range") = Xl.AreaAddr(New Area(a.R1, a.C1, a.R1, a.C1), False, False)
            b.Props("address") = Xl.Str(Address)
            If Xl.Str(SubAddress) <> "" Then b.Props("subaddress") = Xl.Str(SubAddress)
            If Xl.Str(ScreenTip) <> "" Then b.Props("screentip") = Xl.Str(ScreenTip)
            r.Sheet.Objects.Add(b)
            Dim s = Xl.Str(TextToDisplay)
            If s = "" AndAlso r.Sheet.CellValue(a.R1, a.C1) Is Nothing Then s = Xl.Str(Address) & If(Xl.Str(SubAddress) = "", "", If(Xl.Str(Address) = "", "", "#") & Xl.Str(SubAddress))
            If s <> "" Then
                Dim x = r.Sheet.Need(a.R1, a.C1)
                x.Formula = Nothing : x.Value = s
            End If
            r.Sheet.Changed()
            Return New Hyperlink(r.Sheet, b)
        End Function
    End Class

    ''' <summary>A sheet's object line seen through a wrapper; Delete removes the line.</summary>
    Public MustInherit Class SheetItem
        Friend ReadOnly ws As Worksheet, b As Bag
        Public Sub New(ByVal sheet As Worksheet, ByVal bag As Bag)
            ws = sheet : b = bag
        End Sub
        Public Sub Delete()
            ws.Objects.Remove(b)
            ws.Changed()
        End Sub
    End Class

    Public Class Hyperlink
        Inherits SheetItem
        Public Sub New(ByVal sheet As Worksheet, ByVal bag As Bag)
            MyBase.New(sheet, bag)
        End Sub
        Private Function P(ByVal k As String) As String
            Return If(b.Props.ContainsKey(k), Xl.Str(b.Props(k)), "")
        End Function
        Public ReadOnly Property Address As String
            Get
                Return P("address")
            End Get
        End Property
        Public ReadOnly Property SubAddress As String
            Get
                Return P("subaddress")
            End Get
        End Property
        Public ReadOnly Property ScreenTip As String
            Get
                Return P("screentip")
            End Get
        End Property
        Public ReadOnly Property Range As Range
            Get
                Return New Range(ws, Worksheet.AreasOf(b).First())
            End Get
        End Property
    End Class

    ''' <summary>Range.FormatConditions: the sheet's conditions whose range overlaps this range.</summary>
    Public Class FormatConditions
        Inherits XlItems(Of FormatCondition)
        Private ReadOnly r As Range
        Public Sub New(ByVal rng As Range)
            r = rng
        End Sub
        Friend Overrides Function List() As List(Of FormatCondition)
            Return r.Sheet.ObjectsAt("formatcondition", r.m_lstAreas).Select(Function(b) New FormatCondition(r.Sheet, b)).ToList()
        End Function
        Public Sub Delete()
            For Each f In List() : f.Delete() : Next
        End Sub
        ''' <summary>
        ''' Type, Operator and both formulas are stored as given, with no check; Excel raises an
        ''' error when a condition's formula cannot be parsed.
        ''' </summary>
        Public Function Add(ByVal Type As Object, Optional ByVal [Operator] As Object = Nothing, Optional ByVal Formula1 As Object = Nothing, Optional ByVal Formula2 As Object = Nothing) As FormatCondition
            Dim b As New Bag("formatcondition")
            b.Props("range") = r.Address(False, False)
            b.Props("type") = Convert.ToInt32(Type)
            If Not Xl.Missing([Operator]) Then b.Props("operator") = Convert.ToInt32([Operator])
            If Not Xl.Missing(Formula1) Then b.Props("formula1") = Xl.Str(Formula1)
            If Not Xl.Missing(Formula2) Then b.Props("formula2") = Xl.Str(Formula2)
            r.Sheet.Objects.Add(b)
            r.Sheet.Changed()
            Return New FormatCondition(r.Sheet, b)
        End Function
    End Class

    ''' <summary>One conditional format; its interior is kept as keys interior / colorindex / pattern of the same object line.</summary>
    Public Class FormatCondition
        Inherits SheetItem
        Public Sub New(ByVal sheet As Worksheet, ByVal bag As Bag)
            MyBase.New(sheet, bag)
        End Sub
        Friend Property P(ByVal k As String) As Object
            Get
                Return If(b.Props.ContainsKey(k), b.Props(k), Nothing)
            End Get
            Set(ByVal v As Object)
                If v Is Nothing Then b.Props.Remove(k) Else b.Props(k) = v
                ws.Changed()
            End Set
        End Property
        Public ReadOnly Property Formula1 As String
            Get
                Return Xl.Str(P("formula1"))
            End Get
        End Property
        Public ReadOnly Property Interior As FcInterior
            Get
                Return New FcInterior(Me)
            End Get
        End Property
    End Class

    Public Class FcInterior
        Private ReadOnly f As FormatCondition
        Public Sub New(ByVal fc As FormatCondition)
            f = fc
        End Sub
        Public Property Color As Object
            Get
                Return If(f.P("interior") Is Nothing, 16777215.0, Convert.ToDouble(f.P("interior")))
            End Get
            Set(ByVal v As Object)
                f.P("interior") = Convert.ToInt32(v) : f.P("colorindex") = Xl.ColorIndexOf(Convert.ToInt32(v))
            End Set
        End Property
    End Class

    ''' <summary>Worksheet.ListObjects: lists recorded by range, name and header flag; a list may not overlap another (error 1004).</summary>
    Public Class ListObjects
        Private ReadOnly ws As Worksheet
        Public Sub New(ByVal sheet As Worksheet)
            ws = sheet
        End Sub
        Public Function Add(Optional ByVal SourceType As Object = 1, Optional ByVal Source As Object = Nothing, Optional ByVal LinkSource As Object = Nothing, Optional ByVal XlListObjectHasHeaders As Object = Nothing, Optional ByVal Destination As Object = Nothing) As ListObject
            ' SourceType, LinkSource and Destination are ignored here, and Source is always read
            ' as a range of this sheet; in Excel these arguments select and place external data
            ' sources.
            Dim r = If(Xl.Missing(Source), ws.UsedRange, ws.ToRange(Source))
            If r.m_lstAreas.Count > 1 OrElse ws.ObjectsAt("list", r.m_lstAreas).Count > 0 Then Throw Xl.Fail()
            Dim n = 1
            While ws.Book.m_lstSheets.OfType(Of Worksheet)().Any(Function(s) s.ObjectsAt("list", Nothing).Any(Function(b) Xl.Str(b.Props("name")) = "List" & n)) : n += 1 : End While
            Dim bg As New Bag("list")
            bg.Props("range") = r.Address(False, False)
            bg.Props("name") = "List" & n
            bg.Props("headers") = If(Xl.Missing(XlListObjectHasHeaders), 0, Convert.ToInt32(XlListObjectHasHeaders))
            ws.Objects.Add(bg)
            ws.Changed()
            Return New ListObject(ws, bg)
        End Function
    End Class

    Public Class ListObject
        Private ReadOnly ws As Worksheet, b As Bag
        Public Sub New(ByVal sheet As Worksheet, ByVal bag As Bag)
            ws = sheet : b = bag
        End Sub
        Public Property Name As String
            Get
                Return Xl.Str(b.Props("name"))
            End Get
            Set(ByVal v As String)
                ' Only a clash with another list's name is rejected here, case-insensitively;
                ' Excel also rejects a name that is not a valid name, such as one containing
                ' spaces.
                If ws.Book.m_lstSheets.OfType(Of Worksheet)().Any(Function(s) s.ObjectsAt("list", Nothing).Any(Function(o) o IsNot b AndAlso String.Equals(Xl.Str(o.Props("name")), v, StringComparison.OrdinalIgnoreCase))) Then Throw Xl.Fail()
                b.Props("name") = v
                ws.Changed()
            End Set
        End Property
    End Class

End Namespace
