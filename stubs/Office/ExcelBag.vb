' Stand-in, not the real program: a recorded-property bag for Excel objects that only keep what is set (page setup, windows, charts...).
Imports System.Dynamic

Namespace XlStandIn

    ''' <summary>Keeps every property set and every method called, so it can be saved as an `object` line.</summary>
    Public Class Bag
        Inherits DynamicObject
        Public Kind As String
        Public ReadOnly Props As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(Optional ByVal strKind As String = "object")
            Kind = strKind
        End Sub

        Public Overrides Function TryGetMember(ByVal binder As GetMemberBinder, ByRef result As Object) As Boolean
            If Not Props.TryGetValue(binder.Name, result) Then result = Nothing
            Return True
        End Function

        Public Overrides Function TrySetMember(ByVal binder As SetMemberBinder, ByVal value As Object) As Boolean
            Props(binder.Name) = value
            Return True
        End Function

        ' VB's late binder under Mono reads a property through InvokeMember with no arguments.
        Public Overrides Function TryInvokeMember(ByVal binder As InvokeMemberBinder, ByVal args() As Object, ByRef result As Object) As Boolean
            result = Nothing
            If args.Length = 0 AndAlso Props.TryGetValue(binder.Name, result) Then Return True
            Props(binder.Name & "()") = String.Join(",", args.Select(Function(a) Xl.Str(a)))
            Return True
        End Function

        Public Overridable Function SaveLine() As String
            Return "object" & vbTab & Kind & String.Concat(Props.Select(Function(p) vbTab & p.Key & "=" & Xl.Esc(Xl.Str(p.Value))))
        End Function
    End Class

End Namespace
