' Stand-in for the Scripting Runtime's Dictionary, the VB6 callers' parameter bag; Keys() in added order.
Namespace Scripting
Public Class Dictionary
    Private ReadOnly m_Items As System.Collections.IDictionary = New System.Collections.Specialized.OrderedDictionary()

    Public Sub Add(Key As Object, Item As Object)
        m_Items.Add(Key, Item)
    End Sub

    Default Public Property Item(Key As Object) As Object
        Get
            ' Reading an absent key gives Nothing and adds nothing, unlike Scripting.Dictionary,
            ' which adds the key as Empty.
            Return m_Items(Key)
        End Get
        Set(value As Object)
            m_Items(Key) = value
        End Set
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return m_Items.Count
        End Get
    End Property

    Public Function Keys() As Object()
        Dim a(m_Items.Count - 1) As Object
        m_Items.Keys.CopyTo(a, 0)
        Return a
    End Function
End Class
End Namespace
