' Stand-in: ADODB replacement (no COM here) - Recordset, Fields, Field: a client-side copy of the rows, written back to SQLite.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Mono.Data.Sqlite

Namespace ADODB

    <ProgId("ADODB.Recordset")>
    Public Class Recordset
        Public CursorLocation As CursorLocationEnum = CursorLocationEnum.adUseServer, CursorType As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
        Public LockType As LockTypeEnum = LockTypeEnum.adLockReadOnly, CacheSize As Integer = 1
        Friend Names As New List(Of String), Types As New List(Of Integer), Data As New List(Of Object()), Rids As New List(Of Long)
        Private Act As Object, Con As Connection, Own As Boolean, Table As String, Pos As Integer, Gone As Boolean, NewRow As Boolean
        Private Changed As New SortedSet(Of Integer), Before As Object()

        Public Property ActiveConnection As Object
            Get
                Return If(Con, Act)
            End Get
            Set(value As Object)
                Act = value
            End Set
        End Property

        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields(Me)
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Return Fields(Index)
            End Get
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return Pos >= Data.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return Pos < 0 OrElse Data.Count = 0
            End Get
        End Property

        ''' <summary>
        ''' ADO gives -1 here when a forward-only cursor cannot count its rows; this stub always
        ''' returns the number of rows read, since Open copies every row into memory whatever the
        ''' cursor type, cursor location or CacheSize.
        ''' </summary>
        Public ReadOnly Property RecordCount As Integer
            Get
                Return Data.Count
            End Get
        End Property

        ' Source: SQL (Jet dialect), or an XML file when ActiveConnection names the MSDAOSP provider.
        Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As Integer = -1, Optional LockType As Integer = -1, Optional Options As Integer = -1)
            ' Options is ignored, so command-type flags such as adCmdTable have no effect; a bare
            ' table name is recognised only by its form.
            If ActiveConnection IsNot Nothing Then Act = ActiveConnection
            If CursorType >= 0 Then Me.CursorType = CursorType
            If LockType >= 0 Then Me.LockType = LockType
            Close()
            Dim sql = CStr(Source)
            If TypeOf Act Is String AndAlso CStr(Act).ToUpper.Contains("MSDAOSP") Then
                ReadXml(sql)
            Else
                If TypeOf Act Is String Then
                    Con = New Connection : Con.Open(CStr(Act)) : Own = True
                Else
                    Con = Act
                End If
                If Con.Xls IsNot Nothing Then ReadXls(sql) Else ReadDb(sql)
            End If
            For i = 0 To Names.Count - 1
                Dim j = i, v = Data.Select(Function(r) r(j)).FirstOrDefault(Function(x) Not IsDBNull(x))
                If Types(i) = 0 Then Types(i) = TypeCode(If(v Is Nothing, "", v.GetType.Name))
            Next
        End Sub

        Private Sub ReadDb(sql As String)
            If Regex.IsMatch(sql, "^\s*(\[[^\]]+\]|\w+)\s*$") Then sql = "SELECT * FROM " & sql.Trim()
            Dim m = Regex.Match(sql, "^\s*select\s+(.+?\s+from\s+(\[[^\]]+\]|\w+))\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If m.Success Then Table = m.Groups(2).Value : sql = "SELECT rowid, " & m.Groups(1).Value
            Dim k = If(m.Success, 1, 0)
            sql = Regex.Replace(sql, "'(?:[^']|'')*'\s*\+|\+(?=\s*')|'(?:[^']|'')*'|\[[^\]]*\]", Function(x) If(x.Value.StartsWith("+"), "||", If(x.Value.EndsWith("+"), x.Value.TrimEnd("+"c) & "||", x.Value)))
            If Con.Db Is Nothing Then Con.Run("")
            Using c As New SqliteCommand(sql, Con.Db), r = c.ExecuteReader()
                For i = k To r.FieldCount - 1
                    Names.Add(r.GetName(i)) : Types.Add(TypeCode(r.GetDataTypeName(i)))
                Next
                Do While r.Read()
                    Dim v(r.FieldCount - 1 - k) As Object
                    For i = k To r.FieldCount - 1
                        v(i - k) = r.GetValue(i)
                        If TypeOf v(i - k) Is Long AndAlso Math.Abs(CLng(v(i - k))) <= Integer.MaxValue Then v(i - k) = CInt(v(i - k))
                    Next
                    Data.Add(v) : Rids.Add(If(k = 1 AndAlso Not r.IsDBNull(0), CLng(r.GetValue(0)), 0))
                Loop
            End Using
        End Sub

        ' MSXML data source: one row per child of the root, its child elements as fields, then $Text.
        Private Sub ReadXml(file As String)
            Dim d As New XmlDocument
            Using s = IO.File.OpenRead(If(IO.File.Exists(file), file, file.Replace("\"c, "/"c)))
                d.Load(s)
            End Using
            Dim recs = d.DocumentElement.ChildNodes.OfType(Of XmlElement).ToList()
            For Each e In recs.SelectMany(Function(x) x.ChildNodes.OfType(Of XmlElement))
                If Not Names.Contains(e.Name) Then Names.Add(e.Name)
            Next
            Names.Add("$Text")
            For Each e In recs
                Data.Add(Names.Select(Function(n) If(n = "$Text", e.InnerText, If(e(n) Is Nothing, CObj(DBNull.Value), e(n).InnerText))).ToArray()) : Rids.Add(0)
            Next
            Types.AddRange(Names.Select(Function(n) 202))
        End Sub

        ' Excel ODBC driver: SELECT * FROM [Sheet$A1:C3], first row of the range gives the field names.
        Private Sub ReadXls(sql As String)
            Dim m = Regex.Match(sql, "from\s+\[([^\]]+)\$([A-Z0-9:]+)\]", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw Connection.Fail(-2147217900, "[Microsoft][ODBC Excel Driver] Syntax error in query.")
            Dim app = Interaction.CreateObject("Excel.Application")
            Try
                Dim wb = app.Workbooks.Open(Con.Xls)
                Dim a = wb.Worksheets(m.Groups(1).Value).Range(m.Groups(2).Value).Value
                For c = LBound(a, 2) To UBound(a, 2)
                    Names.Add(If(a(LBound(a, 1), c) Is Nothing, "F" & (c - LBound(a, 2) + 1), CStr(a(LBound(a, 1), c)))) : Types.Add(0)
                Next
                For r = LBound(a, 1) + 1 To UBound(a, 1)
                    Dim v(Names.Count - 1) As Object
                    For c = 0 To Names.Count - 1
                        v(c) = If(a(r, c + LBound(a, 2)), DBNull.Value)
                    Next
                    Data.Add(v) : Rids.Add(0)
                Next
                wb.Close(False)
            Finally
                app.Quit()
            End Try
        End Sub

        Private Shared Function TypeCode(t As String) As Integer
            t = t.ToUpper
            If t = "" OrElse t = "DBNULL" Then Return 0
            If t.Contains("INT") Then Return 3
            If t.Contains("DATE") OrElse t.Contains("TIME") Then Return 7
            If t.Contains("REAL") OrElse t.Contains("FLOA") OrElse t.Contains("DOUB") OrElse t.Contains("NUM") OrElse t.Contains("DEC") Then Return 5
            Return 202
        End Function

        Friend Function Row() As Object()
            If Gone OrElse BOF OrElse EOF Then Throw Connection.Fail(3021, "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            Return Data(Pos)
        End Function

        Friend Sub SetValue(i As Integer, v As Object)
            If Not NewRow AndAlso Changed.Count = 0 Then Before = CType(Row().Clone(), Object())
            Row()(i) = If(v, DBNull.Value)
            Changed.Add(i)
        End Sub

        Public Sub MoveFirst()
            If Data.Count = 0 Then Row()
            Pos = 0 : Gone = False
        End Sub

        Public Sub MoveNext()
            If Gone Then Gone = False : Return
            If EOF Then Row()
            Pos += 1
        End Sub

        ''' <summary>
        ''' ADO's AddNew can also take a field list and values; this stub takes neither and only
        ''' appends a blank row.
        ''' </summary>
        Public Sub AddNew()
            Editable()
            Data.Add(Names.Select(Function(n) CObj(DBNull.Value)).ToArray()) : Rids.Add(0)
            Pos = Data.Count - 1 : Gone = False : NewRow = True : Changed.Clear()
        End Sub

        ''' <summary>
        ''' ADO's Update can also take fields and values to set; this one takes none and writes only
        ''' the fields changed through Field.Value.
        ''' </summary>
        Public Sub Update()
            Dim r = Row(), c = Changed.ToList(), v = c.Select(Function(i) r(i)).ToList()
            If NewRow Then
                Con.Run("INSERT INTO " & Table & " (" & String.Join(", ", c.Select(Function(i) "[" & Names(i) & "]")) & ") VALUES (" & String.Join(", ", c.Select(Function(i, j) "@p" & j)) & ")", v.ToArray())
                Rids(Pos) = CLng(Con.Run("SELECT last_insert_rowid()"))
            ElseIf c.Count > 0 Then
                Editable()
                v.Add(Rids(Pos))
                Con.Run("UPDATE " & Table & " SET " & String.Join(", ", c.Select(Function(i, j) "[" & Names(i) & "] = @p" & j)) & " WHERE rowid = @p" & c.Count, v.ToArray())
            End If
            NewRow = False : Changed.Clear()
        End Sub

        ''' <summary>
        ''' ADO's Delete takes an AffectRecords argument; this stub has none and always removes just
        ''' the current record.
        ''' </summary>
        Public Sub Delete()
            Row() : Editable()
            If Not NewRow Then Con.Run("DELETE FROM " & Table & " WHERE rowid = @p0", Rids(Pos))
            Data.RemoveAt(Pos) : Rids.RemoveAt(Pos) : Gone = True : NewRow = False : Changed.Clear()
        End Sub

        ' adEditNone 0, adEditInProgress 1, adEditAdd 2.
        Public ReadOnly Property EditMode As Integer
            Get
                Return If(NewRow, 2, If(Changed.Count > 0, 1, 0))
            End Get
        End Property

        ' Drops the record being added, or restores the one being edited.
        Public Sub CancelUpdate()
            If NewRow Then
                Data.RemoveAt(Pos) : Rids.RemoveAt(Pos)
            ElseIf Changed.Count > 0 Then
                Data(Pos) = Before
            End If
            NewRow = False : Changed.Clear()
        End Sub

        Private Sub Editable()
            If Table Is Nothing OrElse LockType = LockTypeEnum.adLockReadOnly Then Throw Connection.Fail(3251, "Current Recordset does not support updating. This may be a limitation of the provider, or of the selected locktype.")
        End Sub

        ' Object(field, record) from the current record to the end.
        Public Function GetRows(Optional Rows As Integer = -1) As Object
            ' ADO's GetRows also takes Start and Fields arguments; this one takes only Rows,
            ' always starts at the current record and returns every field.
            Row()
            Dim n = If(Rows < 0, Data.Count - Pos, Math.Min(Rows, Data.Count - Pos))
            Dim a(Names.Count - 1, n - 1) As Object
            For j = 0 To n - 1
                For i = 0 To Names.Count - 1
                    a(i, j) = Data(Pos)(i)
                Next
                Pos += 1
            Next
            Return a
        End Function

        Public Function GetString(Optional StringFormat As Integer = 2, Optional NumRows As Integer = -1, Optional ColumnDelimeter As String = vbTab, Optional RowDelimeter As String = vbCr, Optional NullExpr As String = "") As String
            Dim s As New Text.StringBuilder
            Do While Not EOF AndAlso NumRows <> 0
                s.Append(String.Join(ColumnDelimeter, Data(Pos).Select(Function(v) If(IsDBNull(v), NullExpr, CStr(v))))).Append(RowDelimeter)
                Pos += 1 : NumRows -= 1
            Loop
            Return s.ToString()
        End Function

        ' As in ADO, a record still being added or edited must be updated or cancelled first.
        Public Sub Close()
            If EditMode <> 0 Then Throw Connection.Fail(3219, "Operation is not allowed in this context.")
            Names.Clear() : Types.Clear() : Data.Clear() : Rids.Clear() : Changed.Clear()
            Pos = 0 : Gone = False : NewRow = False : Table = Nothing
            If Own Then Con.Close()
            Own = False
        End Sub
    End Class

    Public Class Fields
        Implements IEnumerable
        Private ReadOnly Rs As Recordset

        Friend Sub New(r As Recordset)
            Rs = r
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Rs.Names.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Dim i = If(TypeOf Index Is String, Rs.Names.FindIndex(Function(n) String.Compare(n, CStr(Index), True) = 0), CInt(Index))
                If i < 0 OrElse i >= Count Then Throw Connection.Fail(3265, "Item cannot be found in the collection corresponding to the requested name or ordinal.")
                Return New Field(Rs, i)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) New Field(Rs, i)).GetEnumerator()
        End Function
    End Class

    Public Class Field
        Private ReadOnly Rs As Recordset, I As Integer

        Friend Sub New(r As Recordset, index As Integer)
            Rs = r : I = index
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Rs.Names(I)
            End Get
        End Property

        ' ADO DataTypeEnum: 3 adInteger, 5 adDouble, 7 adDate, 202 adVarWChar.
        Public ReadOnly Property Type As Integer
            Get
                Return Rs.Types(I)
            End Get
        End Property

        Public Property Value As Object
            Get
                Return Rs.Row()(I)
            End Get
            Set(v As Object)
                Rs.SetValue(I, v)
            End Set
        End Property
    End Class

End Namespace
