''' <summary>
''' Wraps the hashtable behind DictionaryBase so that entries with keys and values of any type can
''' be added, read, replaced and listed.
''' </summary>
Public Class MyDictionary
    Inherits System.Collections.DictionaryBase

    Public Sub Add(ByVal key As Object, ByVal value As Object)
        ' A duplicate or Nothing key throws instead of replacing the entry.
        Dictionary.Add(key, value)
    End Sub

    Default Public Property Item(ByVal key As Object) As Object
        Get
            ' A missing key returns Nothing rather than throwing.
            Return Dictionary.Item(key)
        End Get
        Set(ByVal Value As Object)
            ' An unknown key is added; an existing key's value is overwritten.
            Dictionary.Item(key) = Value
        End Set
    End Property

    ReadOnly Property Keys() As System.Collections.ICollection
        Get
            Return (Dictionary.Keys())
        End Get
    End Property

    ReadOnly Property Values() As System.Collections.ICollection
        Get
            Return (Dictionary.Values)
        End Get
    End Property

End Class
