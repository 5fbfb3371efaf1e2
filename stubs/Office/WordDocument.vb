' Stand-in, not the real program: a Word document as a list of paragraphs, tables and page breaks, kept in a plain-text file.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace WdStandIn

    Public Class Document
        Private ReadOnly m_objDocs As Documents
        Friend m_strFile, m_strNew As String
        Friend ReadOnly Blocks As New List(Of Object)
        Public ReadOnly Property PageSetup As New PageSetup

        Friend Sub New(ByVal objDocs As Documents, ByVal strFile As String, ByVal strNew As String)
            m_objDocs = objDocs : m_strFile = strFile : m_strNew = strNew
        End Sub

        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(Me)
            End Get
        End Property

        Public ReadOnly Property Bookmarks As Bookmarks
            Get
                Return New Bookmarks(Me)
            End Get
        End Property

        Public ReadOnly Property Content As Range
            Get
                Return Range()
            End Get
        End Property

        ''' <summary>
        ''' Unlike Word's Document.Range, this stub takes no Start or End character positions. It
        ''' always returns every paragraph and leaves tables and page breaks out.
        ''' </summary>
        Public Function Range() As Range
            Return New Range(Me, Blocks.OfType(Of Paragraph))
        End Function

        Public ReadOnly Property FullName As String
            Get
                Return If(m_strFile = "", m_strNew, m_strFile)
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return If(m_strFile = "", m_strNew, IO.Path.GetFileName(m_strFile))
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return If(m_strFile = "", "", IO.Path.GetDirectoryName(m_strFile))
            End Get
        End Property

        ''' <summary>A new document that was never saved has no file to go to and is left as it is.</summary>
        Public Sub Save()
            If m_strFile = "" Then Return
            ' This stub writes a plain-text format of its own, whatever the file name, rather than
            ' a Word document, and Load reads back only this format.
            Dim sb As New StringBuilder("WORDSTANDIN 1" & vbLf & "orientation" & vbTab & PageSetup.Orientation & vbLf)
            For Each b In Blocks
                If TypeOf b Is Paragraph Then
                    Dim p As Paragraph = b
                    sb.Append(String.Join(vbTab, "p", "align=" & p.Alignment, "bold=" & If(p.Bold, 1, 0), "font=" & Esc(p.FontName),
                        "size=" & p.FontSize.ToString(CultureInfo.InvariantCulture), "after=" & p.SpaceAfter.ToString(CultureInfo.InvariantCulture),
                        "outline=" & p.OutlineLevel, Esc(p.Text)) & vbLf)
                ElseIf TypeOf b Is Table Then
                    sb.Append("table" & vbTab & "format=" & b.Format & vbLf)
                    For Each r As String() In b.Rows
                        sb.Append("row" & vbTab & String.Join(vbTab, r.Select(AddressOf Esc)) & vbLf)
                    Next
                    sb.Append("endtable" & vbLf)
                Else
                    sb.Append("pagebreak" & vbLf)
                End If
            Next
            File.WriteAllText(m_strFile, sb.ToString(), New UTF8Encoding(False))
        End Sub

        ''' <summary>
        ''' Only FileName is taken here. Word's SaveAs also accepts FileFormat and other arguments
        ''' that choose how the file is written.
        ''' </summary>
        Public Sub SaveAs(ByVal FileName As Object)
            m_strFile = FullPath(CStr(FileName))
            Save()
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = False)
            ' Only -1 or True saves here. wdPromptToSaveChanges (-2) discards the changes, where
            ' Word would ask the user.
            If SaveChanges IsNot Nothing AndAlso CInt(SaveChanges) = -1 Then Save()
            m_objDocs.Remove(Me)
        End Sub

        ''' <summary>An empty file or one without the header line opens as an empty document.</summary>
        Friend Sub Load()
            Dim lines = File.ReadAllLines(m_strFile, Encoding.UTF8)
            If lines.Length = 0 OrElse lines(0).Trim() <> "WORDSTANDIN 1" Then Return
            Dim t As Table = Nothing
            For Each l In lines.Skip(1)
                Dim f = l.Split(ChrW(9))
                Select Case f(0)
                    Case "p"
                        Dim p As New Paragraph(Me) With {.Text = If(f.Length > 1, Unesc(f.Last), "")}
                        For Each kv In f.Skip(1).Take(f.Length - 2)
                            Dim i = kv.IndexOf("="c), v = Unesc(kv.Substring(i + 1))
                            Select Case If(i < 0, "", kv.Substring(0, i))
                                Case "align" : p.Alignment = CInt(Val(v))
                                Case "bold" : p.Bold = (v = "1")
                                Case "font" : p.FontName = v
                                Case "size" : p.FontSize = CSng(Val(v))
                                Case "after" : p.SpaceAfter = CSng(Val(v))
                                Case "outline" : p.OutlineLevel = CInt(Val(v))
                            End Select
                        Next
                        Blocks.Add(p)
                    Case "table"
                        t = New Table With {.Format = If(f.Length > 1, CInt(Val(Mid(f(1), 8))), 0)}
                        Blocks.Add(t)
                    Case "row"
                        If t IsNot Nothing Then t.Rows.Add(f.Skip(1).Select(AddressOf Unesc).ToArray())
                    Case "endtable" : t = Nothing
                    Case "pagebreak" : Blocks.Add(New PageBreak)
                    Case "orientation" : PageSetup.Orientation = If(f.Length > 1, CInt(Val(f(1))), 0)
                End Select
            Next
        End Sub

        ''' <summary>The window's view: paragraphs, table rows (cells tab-separated) and page breaks in order.</summary>
        Friend Function ShownText() As String
            Return String.Join(vbCrLf, Blocks.Select(Function(b) If(TypeOf b Is Paragraph, Replace(DirectCast(b, Paragraph).Text, vbLf, vbCrLf),
                If(TypeOf b Is Table, String.Join(vbCrLf, DirectCast(b, Table).Rows.Select(Function(r) String.Join(vbTab, r))), "---- page break ----"))))
        End Function

        ''' <summary>The \endofdoc bookmark: the last paragraph when it is empty, else the point after the last block.</summary>
        Friend Function EndRange() As Range
            Dim p = TryCast(Blocks.LastOrDefault(), Paragraph)
            If p IsNot Nothing AndAlso p.Text = "" Then Return New Range(Me, {p})
            Return New Range(Me, {}, Blocks.LastOrDefault())
        End Function

        Friend Shared Function FullPath(ByVal s As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c AndAlso Not File.Exists(s) Then s = s.Replace("\", "/")
            Return IO.Path.GetFullPath(s)
        End Function

        Private Shared Function Esc(ByVal s As String) As String
            Return If(s, "").Replace("\", "\\").Replace(vbTab, "\t").Replace(vbLf, "\n")
        End Function

        Private Shared Function Unesc(ByVal s As String) As String
            Return Regex.Replace(s, "\\([\\tn])", Function(m) If(m.Groups(1).Value = "t", vbTab, If(m.Groups(1).Value = "n", vbLf, "\")))
        End Function
    End Class

    Public Class PageSetup
        ''' <summary>0 portrait, 1 landscape.</summary>
        Public Property Orientation As Integer
    End Class

    Public Class Bookmarks
        Private ReadOnly m_objDoc As Document

        Friend Sub New(ByVal objDoc As Document)
            m_objDoc = objDoc
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Bookmark
            Get
                ' Only the predefined \endofdoc bookmark exists in this stub, and any other name
                ' raises 5941. Word also finds bookmarks defined in the document and other
                ' predefined ones such as \startofdoc.
                If Not String.Equals(CStr(Index), "\endofdoc", StringComparison.OrdinalIgnoreCase) Then Err.Raise(5941, , "The requested member of the collection does not exist.")
                Return New Bookmark With {.Range = m_objDoc.EndRange()}
            End Get
        End Property
    End Class

    Public Class Bookmark
        Public Property Range As Range
    End Class

    Public Class Paragraphs
        Private ReadOnly m_objDoc As Document

        Friend Sub New(ByVal objDoc As Document)
            m_objDoc = objDoc
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_objDoc.Blocks.OfType(Of Paragraph).Count()
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Paragraph
            Get
                ' An index out of range throws ArgumentOutOfRangeException from ElementAt here,
                ' where Word raises error 5941.
                Return m_objDoc.Blocks.OfType(Of Paragraph).ElementAt(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>A new empty paragraph at the end of the document.</summary>
        Public Function Add() As Paragraph
            Dim p As New Paragraph(m_objDoc)
            m_objDoc.Blocks.Add(p)
            Return p
        End Function
    End Class

    Public Class Paragraph
        Friend ReadOnly Doc As Document
        Friend Text As String = "", FontName As String = "Times New Roman", FontSize As Single = 12, Bold As Boolean
        Public Property Alignment As Integer
        Public Property SpaceAfter As Single
        ''' <summary>1 to 9 for outline headings, 10 for body text.</summary>
        Public Property OutlineLevel As Integer = 10

        Friend Sub New(ByVal objDoc As Document)
            Doc = objDoc
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(Doc, {Me})
            End Get
        End Property

        ''' <summary>The Count-th paragraph after this one, or Nothing.</summary>
        Public Function [Next](Optional ByVal Count As Object = 1) As Paragraph
            Return Doc.Blocks.Skip(Doc.Blocks.IndexOf(Me) + 1).OfType(Of Paragraph).ElementAtOrDefault(CInt(Count) - 1)
        End Function

        ''' <summary>The paragraph format (SpaceAfter) is kept on the paragraph itself.</summary>
        Public ReadOnly Property Format As Paragraph
            Get
                Return Me
            End Get
        End Property
    End Class

    ''' <summary>A run of whole paragraphs, or (when empty) the point just after the block After.</summary>
    Public Class Range
        Private ReadOnly m_objDoc As Document
        Private ReadOnly m_lst As List(Of Paragraph)
        Private m_objAfter As Object

        Friend Sub New(ByVal objDoc As Document, ByVal paras As IEnumerable(Of Paragraph), Optional ByVal objAfter As Object = Nothing)
            m_objDoc = objDoc : m_lst = paras.ToList() : m_objAfter = objAfter
        End Sub

        Private Function At() As Integer
            Return m_objDoc.Blocks.IndexOf(If(m_lst.Count > 0, m_lst.Last, m_objAfter)) + 1
        End Function

        ''' <summary>Each paragraph's text ends with vbCr as in Word; setting puts the text (line breaks kept) in one paragraph.</summary>
        Public Property Text As String
            Get
                Return String.Concat(m_lst.Select(Function(p) p.Text.Replace(vbLf, vbCr) & vbCr))
            End Get
            Set(ByVal value As String)
                Dim s = If(value, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
                If s.EndsWith(vbLf) Then s = s.Remove(s.Length - 1)
                If m_lst.Count = 0 Then
                    m_lst.Add(New Paragraph(m_objDoc))
                    m_objDoc.Blocks.Insert(m_objDoc.Blocks.IndexOf(m_objAfter) + 1, m_lst(0))
                End If
                For Each p In m_lst.Skip(1)
                    m_objDoc.Blocks.Remove(p)
                Next
                m_lst.RemoveRange(1, m_lst.Count - 1)
                m_lst(0).Text = s
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(m_lst)
            End Get
        End Property

        ''' <summary>
        ''' This gives every paragraph of the document, unlike Word, whose Range.Paragraphs holds
        ''' only those within the range.
        ''' </summary>
        Public ReadOnly Property Paragraphs As Paragraphs
            Get
                Return New Paragraphs(m_objDoc)
            End Get
        End Property

        Public Sub InsertParagraphAfter()
            Dim p As New Paragraph(m_objDoc)
            m_objDoc.Blocks.Insert(At(), p)
            m_lst.Add(p)
        End Sub

        ''' <summary>Each text line becomes a row, split into cells on Separator; the other arguments are recorded as the table format only.</summary>
        Public Function ConvertToTable(Optional ByVal Separator As Object = vbTab, Optional ByVal NumRows As Object = Nothing, Optional ByVal NumColumns As Object = Nothing,
                Optional ByVal InitialColumnWidth As Object = Nothing, Optional ByVal Format As Object = Nothing, Optional ByVal ApplyBorders As Object = Nothing,
                Optional ByVal ApplyShading As Object = Nothing, Optional ByVal ApplyFont As Object = Nothing, Optional ByVal ApplyColor As Object = Nothing,
                Optional ByVal ApplyHeadingRows As Object = Nothing, Optional ByVal ApplyLastRow As Object = Nothing, Optional ByVal ApplyFirstColumn As Object = Nothing,
                Optional ByVal ApplyLastColumn As Object = Nothing, Optional ByVal AutoFit As Object = Nothing) As Table
            Dim t As New Table With {.Format = If(Format Is Nothing, 0, CInt(Format))}
            ' Separator is used as a literal string here. Word also takes WdTableFieldSeparator
            ' numbers such as wdSeparateByTabs (1), which this stub would split on the digit
            ' instead.
            Dim rows = m_lst.SelectMany(Function(p) p.Text.Split(ChrW(10))).Select(Function(l) Split(l, CStr(Separator))).ToList()
            Dim n = If(rows.Count = 0, 0, rows.Max(Function(r) r.Length))
            t.Rows.AddRange(rows.Select(Function(r) r.Concat(Enumerable.Repeat("", n - r.Length)).ToArray()))
            Dim i = If(m_lst.Count > 0, m_objDoc.Blocks.IndexOf(m_lst(0)), At())
            m_objDoc.Blocks.RemoveAll(Function(b) m_lst.Contains(TryCast(b, Paragraph)))
            m_objDoc.Blocks.Insert(Math.Max(i, 0), t)
            m_lst.Clear() : m_objAfter = t
            Return t
        End Function

        ''' <summary>A page break (Type 7) at this point; an empty paragraph here becomes the break.</summary>
        Public Sub InsertBreak(Optional ByVal Type As Object = 7)
            ' Type is ignored, so every call inserts a page break. Word also inserts column, line
            ' and section breaks for other Type values.
            Dim pb As New PageBreak, i = At()
            If m_lst.Count = 1 AndAlso m_lst(0).Text = "" AndAlso i > 0 Then
                m_objDoc.Blocks(i - 1) = pb
            Else
                m_objDoc.Blocks.Insert(i, pb)
            End If
            m_lst.Clear() : m_objAfter = pb
        End Sub
    End Class

    Public Class Font
        Private ReadOnly m_lst As List(Of Paragraph)

        Friend Sub New(ByVal lst As List(Of Paragraph))
            m_lst = lst
        End Sub

        ''' <summary>
        ''' Each getter reads only this first paragraph, or a default one when the range is empty.
        ''' Word gives wdUndefined (9999999) for Size or Bold and an empty Name when the range mixes
        ''' them.
        ''' </summary>
        Private Function First() As Paragraph
            Return If(m_lst.Count > 0, m_lst(0), New Paragraph(Nothing))
        End Function

        Public Property Name As String
            Get
                Return First().FontName
            End Get
            Set(ByVal value As String)
                m_lst.ForEach(Sub(p) p.FontName = value)
            End Set
        End Property

        Public Property Size As Single
            Get
                Return First().FontSize
            End Get
            Set(ByVal value As Single)
                m_lst.ForEach(Sub(p) p.FontSize = value)
            End Set
        End Property

        Public Property Bold As Boolean
            Get
                Return First().Bold
            End Get
            Set(ByVal value As Boolean)
                m_lst.ForEach(Sub(p) p.Bold = value)
            End Set
        End Property
    End Class

    Public Class Table
        ''' <summary>The WdTableFormat number given to ConvertToTable (record only).</summary>
        Public Property Format As Integer
        Public ReadOnly Property Rows As New List(Of String())
    End Class

    Friend Class PageBreak
    End Class

End Namespace
