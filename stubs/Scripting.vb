' Stand-in for the Microsoft Scripting Runtime's Scripting.Dictionary, the parameter bag that VB6
' callers hand to the bridge. Keys() and Items() keep the order in which the keys were added.
Namespace Scripting
Public Class Dictionary
    Private ReadOnly m_Items As System.Collections.IDictionary = New System.Collections.Specialized.OrderedDictionary()

    Public Sub Add(Key As Object, Item As Object)
        m_Items.Add(Key, Item)
    End Sub

    Default Public Property Item(Key As Object) As Object
        Get
            Return m_Items(Key)
        End Get
        Set(value As Object)
            m_Items(Key) = value
        End Set
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return m_Items.Count
        End Get
    End Property

    Public Function Keys() As Object()
        Dim a(m_Items.Count - 1) As Object
        m_Items.Keys.CopyTo(a, 0)
        Return a
    End Function

    Public Function Items() As Object()
        Dim a(m_Items.Count - 1) As Object
        m_Items.Values.CopyTo(a, 0)
        Return a
    End Function
End Class
End Namespace
