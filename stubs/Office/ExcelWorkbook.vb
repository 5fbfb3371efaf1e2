' Stand-in, not the real program: Excel's Workbooks, Workbook, Sheets and Window objects for the Excel stand-in.

Namespace XlStandIn

    ''' <summary>Application.Workbooks.</summary>
    Public Class Workbooks
        Inherits XlNamed(Of Workbook)
        Friend ReadOnly App As Application
        Friend ReadOnly m_lstBooks As New List(Of Workbook)

        Public Sub New(ByVal objApp As Application)
            App = objApp : ErrNo = 9
        End Sub

        Friend Overrides Function List() As List(Of Workbook)
            Return m_lstBooks.ToList()
        End Function

        Protected Overrides Function Key(ByVal x As Workbook) As String
            Return x.Name
        End Function

        ''' <summary>A book is named with or without its extension.</summary>
        Protected Overrides Function Named(ByVal x As Workbook, ByVal s As String) As Boolean
            Return MyBase.Named(x, s) OrElse String.Equals(IO.Path.GetFileNameWithoutExtension(x.Name), s, StringComparison.OrdinalIgnoreCase)
        End Function

        Friend Function AddEmpty() As Workbook
            App.m_intBookNo += 1
            Dim wb As New Workbook(App, "Book" & App.m_intBookNo)
            m_lstBooks.Add(wb)
            wb.Activate()
            Return wb
        End Function

        ''' <summary>Add: a new workbook of three sheets; Add(-4167) one sheet; Add(file) a copy of that workbook.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            Dim wb = AddEmpty()
            If TypeOf Template Is String AndAlso CStr(Template) <> "" Then
                Dim src = XlFile.Load(App, CStr(Template), Nothing, Nothing)
                For Each s In src.m_lstSheets : s.Book = wb : wb.m_lstSheets.Add(s) : Next
                wb.Objects.AddRange(src.Objects)
                wb.m_objActive = wb.m_lstSheets.FirstOrDefault(Function(s) s.m_intVisible = -1)
            Else
                ' Any Template other than a file name yields one worksheet, including xlWBATChart
                ' (-4109), which in Excel makes a workbook holding one chart sheet. When Template
                ' is missing, the sheet count here is fixed at three, whereas Excel takes it from
                ' Application.SheetsInNewWorkbook.
                Dim n = If(Xl.Missing(Template), 3, 1)
                For i = 1 To n : wb.m_lstSheets.Add(New Worksheet(wb, "Sheet" & i)) : Next
                wb.m_objActive = wb.m_lstSheets(0)
            End If
            wb.Saved = True
            App.Changed()
            Return wb
        End Function

        ''' <summary>Open a saved workbook (the stand-in's text format; .csv/.txt as delimited text). Wrong or missing password → 1004.</summary>
        Public Function Open(ByVal Filename As Object, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing, Optional ByVal Format As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal IgnoreReadOnlyRecommended As Object = Nothing, Optional ByVal Origin As Object = Nothing, Optional ByVal Delimiter As Object = Nothing, Optional ByVal Editable As Object = Nothing, Optional ByVal Notify As Object = Nothing, Optional ByVal Converter As Object = Nothing, Optional ByVal AddToMru As Object = Nothing, Optional ByVal Local As Object = Nothing, Optional ByVal CorruptLoad As Object = Nothing) As Workbook
            Dim f = CStr(Filename)
            Dim full = Xl.FullPath(f)
            Dim old = m_lstBooks.FirstOrDefault(Function(b) b.m_strFull IsNot Nothing AndAlso String.Equals(Xl.FullPath(b.m_strFull), full, StringComparison.OrdinalIgnoreCase))
            If old IsNot Nothing Then old.Activate() : Return old
            Dim wb = XlFile.Load(App, f, If(Xl.Missing(Password), Nothing, CStr(Password)), If(Xl.Missing(WriteResPassword), Nothing, CStr(WriteResPassword)))
            If Not Xl.Missing([ReadOnly]) AndAlso CBool([ReadOnly]) Then wb.ReadOnly = True
            m_lstBooks.Add(wb)
            wb.Activate()
            wb.Saved = True
            App.Changed()
            Return wb
        End Function

        Public Sub Close()
            ' Each book is closed with its changes discarded and no prompt, whereas Excel asks
            ' about unsaved workbooks.
            For Each wb In m_lstBooks.ToList() : wb.Close(False) : Next
        End Sub
    End Class

    ''' <summary>A workbook: sheets in order (worksheets and chart sheets), passwords, windows, recorded calls.</summary>
    Partial Public Class Workbook
        Friend ReadOnly App As Application
        Friend ReadOnly m_lstSheets As New List(Of SheetBase)
        Friend m_objActive As SheetBase
        Friend m_strFull As String, m_strName As String
        Friend m_strPassword As String, m_strWritePassword As String
        Friend Closed As Boolean
        Friend m_blnProtected As Boolean, m_strProtectPassword As String = "", m_blnProtectWindows As Boolean
        Public ReadOnly Objects As New List(Of Bag)
        Private ReadOnly m_lstWindows As New List(Of Window)
        Public Saved As Boolean = True
        Public [ReadOnly] As Boolean

        Public Sub New(ByVal objApp As Application, ByVal strName As String)
            App = objApp : m_strName = strName
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return If(m_strFull Is Nothing, m_strName, Xl.FileName(m_strFull))
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return If(m_strFull Is Nothing, "", Xl.Folder(m_strFull))
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return If(m_strFull, m_strName)
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return App
            End Get
        End Property

        Public ReadOnly Property Parent As Application
            Get
                Return App
            End Get
        End Property

        Public ReadOnly Property HasPassword As Boolean
            Get
                Return Not String.IsNullOrEmpty(m_strPassword)
            End Get
        End Property

        Public Sub Activate()
            If Closed Then Throw Xl.Fail()
            App.m_objActiveBook = Me
            App.Changed()
        End Sub

        Friend Function FindSheet(ByVal n As String) As SheetBase
            Return m_lstSheets.FirstOrDefault(Function(s) String.Equals(s.Name, n, StringComparison.OrdinalIgnoreCase))
        End Function

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me, True)
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me, False)
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return m_objActive
            End Get
        End Property

        ''' <summary>Windows(1) / Windows(name): one recorded window per workbook.</summary>
        Public ReadOnly Property Windows(Optional ByVal Index As Object = Nothing) As Object
            Get
                If m_lstWindows.Count = 0 Then
                    Dim w As New Window
                    m_lstWindows.Add(w)
                    Objects.Add(w)
                End If
                Dim l As New WindowList(m_lstWindows)
                If Xl.Missing(Index) Then Return l
                Return l(Index)
            End Get
        End Property

        Friend Sub Record(ByVal strCall As String, ParamArray args() As Object)
            Dim b = Objects.FirstOrDefault(Function(o) o.Kind = "workbook")
            If b Is Nothing Then b = New Bag("workbook") : Objects.Add(b)
            b.Props(strCall) = String.Join(",", args.Where(Function(a) Not Xl.Missing(a)).Select(Function(a) Xl.Str(a)))
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal RouteWorkbook As Object = Nothing)
            If Closed Then Throw Xl.Fail()
            ' When SaveChanges is missing, unsaved changes are dropped silently here; Excel would
            ' prompt the user.
            If Not Xl.Missing(SaveChanges) AndAlso CBool(SaveChanges) Then
                If Not Xl.Missing(Filename) Then SaveAs(Filename) Else Save()
            End If
            Closed = True
            App.Workbooks.m_lstBooks.Remove(Me)
            If App.m_objActiveBook Is Me Then App.m_objActiveBook = App.Workbooks.m_lstBooks.LastOrDefault()
            App.Changed()
        End Sub

        Public Sub Save()
            If Closed OrElse [ReadOnly] Then Throw Xl.Fail()
            If m_strFull Is Nothing Then m_strFull = IO.Path.Combine(Environment.CurrentDirectory, m_strName & ".xls")
            XlFile.Save(Me, m_strFull)
            Saved = True
        End Sub

        ''' <summary>SaveAs(Filename, FileFormat, Password, WriteResPassword, ...); FileFormat 44 writes HTML tables.</summary>
        Public Sub SaveAs(Optional ByVal Filename As Object = Nothing, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing, Optional ByVal AccessMode As Object = Nothing, Optional ByVal ConflictResolution As Object = Nothing, Optional ByVal AddToMru As Object = Nothing, Optional ByVal TextCodepage As Object = Nothing, Optional ByVal TextVisualLayout As Object = Nothing, Optional ByVal Local As Object = Nothing)
            If Closed Then Throw Xl.Fail()
            Dim f = If(Xl.Missing(Filename), FullName, CStr(Filename))
            If Not Xl.Missing(Password) Then m_strPassword = CStr(Password)
            If Not Xl.Missing(WriteResPassword) Then m_strWritePassword = CStr(WriteResPassword)
            If Not Xl.Missing(FileFormat) AndAlso Convert.ToInt32(FileFormat) = 44 Then
                XlFile.WriteHtml(f, m_lstSheets.OfType(Of Worksheet)().Where(Function(s) s.m_intVisible = -1))
            Else
                XlFile.Save(Me, f)
            End If
            m_strFull = f
            [ReadOnly] = False
            Saved = True
            App.Changed()
        End Sub

        Public Sub SaveCopyAs(ByVal Filename As Object)
            XlFile.Save(Me, CStr(Filename))
        End Sub

        Public Sub Protect(Optional ByVal Password As Object = Nothing, Optional ByVal Structure_ As Object = Nothing, Optional ByVal Windows As Object = Nothing)
            ' Structure_ is ignored, so ProtectStructure becomes True on every Protect call, even
            ' Protect(Structure:=False, Windows:=True), where Excel leaves it False.
            m_blnProtected = True
            m_blnProtectWindows = Not Xl.Missing(Windows) AndAlso CBool(Windows)
            m_strProtectPassword = If(Xl.Missing(Password), "", CStr(Password))
            Saved = False
        End Sub

        Public Sub Unprotect(Optional ByVal Password As Object = Nothing)
            If Not m_blnProtected Then Return
            If m_strProtectPassword <> If(Xl.Missing(Password), "", CStr(Password)) Then Throw Xl.Fail()
            m_blnProtected = False : m_blnProtectWindows = False
            Saved = False
        End Sub

        Public ReadOnly Property ProtectWindows As Boolean
            Get
                Return m_blnProtectWindows
            End Get
        End Property

        Public ReadOnly Property ProtectStructure As Boolean
            Get
                Return m_blnProtected
            End Get
        End Property

        Public Sub PrintOut(Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal Copies As Object = Nothing, Optional ByVal Preview As Object = Nothing, Optional ByVal ActivePrinter As Object = Nothing, Optional ByVal PrintToFile As Object = Nothing, Optional ByVal Collate As Object = Nothing, Optional ByVal PrToFileName As Object = Nothing)
            ' Nothing is printed or previewed, no macros run and no mail is sent: these four
            ' methods only record the call and its non-missing leading arguments on the workbook's
            ' "workbook" Bag.
            Record("PrintOut", From, [To], Copies)
        End Sub

        Public Sub PrintPreview(Optional ByVal EnableChanges As Object = Nothing)
            Record("PrintPreview")
        End Sub

        Public Sub RunAutoMacros(ByVal Which As Object)
            Record("RunAutoMacros", Which)
        End Sub

        Public Sub SendMail(ByVal Recipients As Object, Optional ByVal Subject As Object = Nothing, Optional ByVal ReturnReceipt As Object = Nothing)
            Record("SendMail", Recipients, Subject)
        End Sub
    End Class

    ''' <summary>Workbook.Worksheets (worksheets only) and Workbook.Sheets (all sheets).</summary>
    Public Class Sheets
        Inherits XlList(Of SheetBase)
        Private ReadOnly wb As Workbook, blnWork As Boolean

        Public Sub New(ByVal book As Workbook, ByVal blnWorksheets As Boolean)
            wb = book : blnWork = blnWorksheets
        End Sub

        Friend Overrides Function List() As List(Of SheetBase)
            Return If(blnWork, wb.m_lstSheets.Where(Function(s) TypeOf s Is Worksheet).ToList(), wb.m_lstSheets.ToList())
        End Function

        Public ReadOnly Property Parent As Workbook
            Get
                Return wb
            End Get
        End Property

        ''' <summary>Sheets(i|name): a name ignoring case or a 1-based number; anything else raises.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Dim l = List()
                If TypeOf Index Is String Then
                    Dim s = l.FirstOrDefault(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If s Is Nothing Then Throw Xl.Fail(9)
                    Return s
                End If
                If Index Is Nothing OrElse Not IsNumeric(Index) OrElse TypeOf Index Is Boolean Then Throw Xl.Fail(9)
                Dim d = Convert.ToDouble(Index)
                Dim i = CInt(Math.Round(d))
                If i < 1 OrElse i > l.Count Then Throw Xl.Fail(9)
                Return l(i - 1)
            End Get
        End Property

        ''' <summary>New worksheet(s) before the active sheet (or Before/After), the (last) new one made active.</summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            Dim n = If(Xl.Missing(Count), 1, Convert.ToInt32(Count))
            Dim pos As Integer
            If Not Xl.Missing(Before) Then
                pos = wb.m_lstSheets.IndexOf(DirectCast(Before, SheetBase))
            ElseIf Not Xl.Missing(After) Then
                pos = wb.m_lstSheets.IndexOf(DirectCast(After, SheetBase)) + 1
            Else
                pos = Math.Max(0, wb.m_lstSheets.IndexOf(wb.m_objActive))
            End If
            Dim ws As Worksheet = Nothing
            For k = 1 To n
                Dim no = 1
                While wb.FindSheet("Sheet" & no) IsNot Nothing : no += 1 : End While
                ws = New Worksheet(wb, "Sheet" & no)
                wb.m_lstSheets.Insert(pos, ws)
                pos += 1
            Next
            wb.m_objActive = ws
            ws.Changed()
            Return ws
        End Function
    End Class

    ''' <summary>A workbook window: its settings are only recorded (saved as an `object window` line).</summary>
    Public Class Window
        Inherits Bag
        Private ReadOnly m_objPane As New Bag("pane")
        Public Sub New()
            MyBase.New("window")
        End Sub
        Public Function Panes(Optional ByVal Index As Object = Nothing) As Bag
            If m_objPane.Props.Count = 0 Then
                For Each p In Props.Where(Function(q) q.Key.StartsWith("Pane.")) : m_objPane.Props(p.Key.Substring(5)) = p.Value : Next
            End If
            Return m_objPane
        End Function
        Public Overrides Function SaveLine() As String
            For Each p In m_objPane.Props : Props("Pane." & p.Key) = p.Value : Next
            Return MyBase.SaveLine()
        End Function
    End Class

    Public Class WindowList
        Inherits XlList(Of Window)
        Private ReadOnly l As List(Of Window)
        Public Sub New(ByVal lst As List(Of Window))
            l = lst
        End Sub
        Friend Overrides Function List() As List(Of Window)
            Return l
        End Function
        Default Public ReadOnly Property Item(ByVal Index As Object) As Window
            Get
                ' Any string index returns the single window, even a name that matches no window,
                ' where Excel raises error 9; there is never more than one window, since nothing
                ' here adds a second window like Excel's NewWindow.
                If TypeOf Index Is String OrElse Convert.ToInt32(Index) = 1 Then Return l(0)
                Throw Xl.Fail(9)
            End Get
        End Property
    End Class

End Namespace
