' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility), which is not on this machine: the three file-system list boxes.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Class FileListBox
        Inherits ListBox
        Private mPath As String = Directory.GetCurrentDirectory(), mPattern As String = "*.*"

        Public Sub New()
            Fill()
        End Sub

        Public Property Path() As String
            Get
                Return mPath
            End Get
            Set(ByVal value As String)
                mPath = value : Fill()
            End Set
        End Property

        Public Property Pattern() As String
            Get
                Return mPattern
            End Get
            Set(ByVal value As String)
                mPattern = value : Fill()
            End Set
        End Property

        Private Sub Fill()
            Items.Clear()
            If Not Directory.Exists(mPath) Then Exit Sub
            Dim l As New Collections.Generic.List(Of String)
            For Each p As String In mPattern.Split(";"c)
                ' Hidden and system files are listed too; the library's FileListBox omits them
                ' unless its Hidden and System properties are set.
                For Each f As String In Directory.GetFiles(mPath, p.Trim())
                    If Not l.Contains(IO.Path.GetFileName(f)) Then l.Add(IO.Path.GetFileName(f))
                Next
            Next
            l.Sort(StringComparer.OrdinalIgnoreCase)
            Items.AddRange(l.ToArray())
        End Sub
    End Class

    Public Class DirListBox
        Inherits ListBox
        Private mPath As String

        Public Sub New()
            Path = Directory.GetCurrentDirectory()
        End Sub

        Public Property Path() As String
            Get
                Return mPath
            End Get
            Set(ByVal value As String)
                mPath = value
                Items.Clear()
                If Not Directory.Exists(value) Then Exit Property
                ' Only subfolders, as full paths, appear here; the library's DirListBox also lists
                ' the root and each parent folder.
                Dim a As String() = Directory.GetDirectories(value)
                Array.Sort(a, StringComparer.OrdinalIgnoreCase)
                Items.AddRange(a)
            End Set
        End Property
    End Class

    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            For Each d As DriveInfo In DriveInfo.GetDrives()
                Items.Add(d.Name)
            Next
            If Items.Count > 0 Then SelectedIndex = 0
        End Sub

        Public Property Drive() As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                SelectedIndex = Items.IndexOf(value)
            End Set
        End Property
    End Class

End Namespace
