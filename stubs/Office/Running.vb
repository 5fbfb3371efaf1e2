' Stand-in, not the real program: Microsoft Excel and Word are host programs that cannot run here.
' This file keeps the table of running stand-in instances, the plain window both show while Visible, and the
' GetObject that the library's unqualified calls bind to (namespace GardeVel), since Mono's own GetObject always fails with no path.

Namespace OfficeStandIn

    ''' <summary>Instances of the stand-in applications that run: from creation until Quit.</summary>
    Public Module Running
        Private ReadOnly m_lstApps As New List(Of KeyValuePair(Of String, Object))

        Public Sub Started(ByVal strProgId As String, ByVal objApp As Object)
            SyncLock m_lstApps
                m_lstApps.Add(New KeyValuePair(Of String, Object)(strProgId, objApp))
            End SyncLock
        End Sub

        Public Sub Ended(ByVal objApp As Object)
            SyncLock m_lstApps
                m_lstApps.RemoveAll(Function(p) p.Value Is objApp)
            End SyncLock
        End Sub

        Public Function FirstOf(ByVal strProgId As String) As Object
            SyncLock m_lstApps
                For Each p In m_lstApps
                    If String.Equals(p.Key, strProgId, StringComparison.OrdinalIgnoreCase) Then Return p.Value
                Next
            End SyncLock
            Return Nothing
        End Function
    End Module

    ''' <summary>The plain window an application shows while Visible: titled when shown, filled then and every half second.</summary>
    Public MustInherit Class AppWindow
        Inherits Windows.Forms.Form
        Private ReadOnly tm As New Windows.Forms.Timer With {.Interval = 500}

        Protected Sub New(ByVal h As Integer)
            Width = 640 : Height = h
            AddHandler tm.Tick, Sub() Fill()
            tm.Start()
        End Sub

        Friend MustOverride Function Title() As String
        Friend MustOverride Sub Fill()

        ''' <summary>Application.Visible: makes the window when there is none, then shows or hides it; window errors are ignored.</summary>
        Friend Shared Sub Display(Of T As AppWindow)(ByRef frm As T, ByVal value As Boolean, ByVal make As Func(Of T))
            Try
                If value Then
                    If frm Is Nothing OrElse frm.IsDisposed Then frm = make()
                    frm.Text = frm.Title()
                    frm.Show()
                    frm.Fill()
                ElseIf frm IsNot Nothing AndAlso Not frm.IsDisposed Then
                    frm.Hide()
                End If
            Catch ex As Exception
            End Try
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then tm.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

Namespace GardeVel

    ''' <summary>GetObject as on Windows: with no path, the first running instance of the class, else error 429.</summary>
    Public Module OfficeObjects
        Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
            If PathName Is Nothing Then
                Dim objApp As Object = OfficeStandIn.Running.FirstOf([Class])
                If objApp Is Nothing Then Err.Raise(429, , "Cannot create ActiveX component.")
                Return objApp
            End If
            Return Interaction.GetObject(PathName, [Class])
        End Function
    End Module

End Namespace
