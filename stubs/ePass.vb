' Stand-in for the ePass1000 USB licence token, read through its maker's Windows DLL.
' No token is ever attached here: the licence check finds none and nothing can be read.
Namespace ePass
Public Module ePass1000
    ' トークンを探す.
    Public Function FindToken() As Boolean
        Return False
    End Function

    ' トークンのシリアル番号 (トークンが無ければ "").
    Public Function ReadSerialNumber() As String
        Return ""
    End Function

    ' トークンのハッシュキー (トークンが無ければ "").
    Public Function ReadHashKey() As String
        Return ""
    End Function
End Module
End Namespace
