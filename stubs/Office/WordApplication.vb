' Stand-in, not the real program: Microsoft Word (Word.Application) with only the members the library calls.
Imports System.Runtime.InteropServices
Imports WinForms = System.Windows.Forms

Namespace WdStandIn

    <ProgId("Word.Application")>
    Public Class Application
        Private m_blnVisible As Boolean
        Private m_frm As WdForm
        Friend m_objActive As Document
        Public ReadOnly Property Documents As Documents

        Public Sub New()
            Documents = New Documents(Me)
            OfficeStandIn.Running.Started("Word.Application", Me)
        End Sub

        Public ReadOnly Property ActiveDocument As Document
            Get
                If m_objActive Is Nothing Then Err.Raise(4248, , "This command is not available because no document is open.")
                Return m_objActive
            End Get
        End Property

        ''' <summary>While True a plain window titled "Microsoft Word" shows the active document's text.</summary>
        Public Property Visible As Boolean
            Get
                Return m_blnVisible
            End Get
            Set(ByVal value As Boolean)
                m_blnVisible = value
                OfficeStandIn.AppWindow.Display(m_frm, value, Function() New WdForm(Me))
            End Set
        End Property

        ''' <summary>SaveChanges True/-1 saves the named documents; anything else discards the changes.</summary>
        Public Sub Quit(Optional ByVal SaveChanges As Object = False)
            ' Only -1, which True also converts to, saves here. wdPromptToSaveChanges (-2)
            ' discards the changes in this stub, where Word would ask the user.
            If SaveChanges IsNot Nothing AndAlso CInt(SaveChanges) = -1 Then Documents.Save(True)
            Documents.m_lst.Clear()
            m_objActive = Nothing
            Try
                If m_frm IsNot Nothing AndAlso Not m_frm.IsDisposed Then m_frm.Close()
            Catch
            End Try
            m_blnVisible = False
            OfficeStandIn.Running.Ended(Me)
        End Sub
    End Class

    ''' <summary>The window shown while Visible: the active document's text.</summary>
    Friend Class WdForm
        Inherits OfficeStandIn.AppWindow
        Private ReadOnly app As Application
        Private ReadOnly txt As New WinForms.TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = WinForms.ScrollBars.Both, .Dock = WinForms.DockStyle.Fill}

        Public Sub New(ByVal a As Application)
            MyBase.New(480)
            app = a
            Controls.Add(txt)
        End Sub

        Friend Overrides Function Title() As String
            Return "Microsoft Word"
        End Function

        Friend Overrides Sub Fill()
            Dim s = If(app.m_objActive Is Nothing, "", app.m_objActive.ShownText())
            If txt.Text <> s Then txt.Text = s
        End Sub
    End Class

    Public Class Documents
        Private ReadOnly m_objApp As Application
        Friend ReadOnly m_lst As New List(Of Document)
        Private m_intNew As Integer

        Friend Sub New(ByVal objApp As Application)
            m_objApp = objApp
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_lst.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Document
            Get
                If TypeOf Index Is String Then
                    Dim d = m_lst.Find(Function(x) String.Equals(x.Name, Index, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(x.FullName, Index, StringComparison.OrdinalIgnoreCase))
                    If d IsNot Nothing Then Return d
                Else
                    Dim i = Convert.ToInt32(Index)
                    If i >= 1 AndAlso i <= m_lst.Count Then Return m_lst(i - 1)
                End If
                Err.Raise(5941, , "The requested member of the collection does not exist.")
                Return Nothing
            End Get
        End Property

        Friend Function Activate(ByVal d As Document) As Document
            If Not m_lst.Contains(d) Then m_lst.Add(d)
            m_objApp.m_objActive = d
            Return d
        End Function

        Public Function Add() As Document
            m_intNew += 1
            Return Activate(New Document(Me, "", "Document" & m_intNew))
        End Function

        ''' <summary>An already open document is returned as it is; a missing file raises error 5174.</summary>
        Public Function Open(ByVal FileName As Object) As Document
            Dim strFile = Document.FullPath(CStr(FileName))
            Dim d = m_lst.Find(Function(x) String.Equals(x.FullName, strFile, StringComparison.OrdinalIgnoreCase))
            If d Is Nothing Then
                If Not File.Exists(strFile) Then Err.Raise(5174, , "This file could not be found. (" & CStr(FileName) & ")")
                d = New Document(Me, strFile, "")
                d.Load()
            End If
            Return Activate(d)
        End Function

        ''' <summary>Saves every document that has a file; new unnamed documents are left as they are.</summary>
        Public Sub Save(Optional ByVal NoPrompt As Object = False, Optional ByVal OriginalFormat As Object = Nothing)
            ' NoPrompt and OriginalFormat are ignored in this stub. Word uses NoPrompt to choose
            ' between asking before each save and saving at once.
            For Each d In m_lst
                If d.m_strFile <> "" Then d.Save()
            Next
        End Sub

        Friend Sub Remove(ByVal d As Document)
            m_lst.Remove(d)
            If m_objApp.m_objActive Is d Then m_objApp.m_objActive = m_lst.LastOrDefault()
        End Sub
    End Class

End Namespace
