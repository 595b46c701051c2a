' Stand-in for the ePass1000 USB licence token, read through its maker's Windows DLL.
' No token is ever attached here: the licence check finds none and nothing can be read.
Namespace ePass
Public Module ePass1000
    Public Function FindToken() As Boolean
        Return False
    End Function

    Public Function ReadSerialNumber() As String
        Return ""
    End Function

    Public Function ReadHashKey() As String
        Return ""
    End Function
End Module
End Namespace
