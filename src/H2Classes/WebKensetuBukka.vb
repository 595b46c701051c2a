Namespace Global.H2Classes.WebKen

Public Class WebKensetuBukka

#Region "ePass1000"
    ' トークンがあれば True.
    Public Function ePass1000Chk() As Boolean
        Return ePass.ePass1000.FindToken()
    End Function

    Public Function Get_ePass_SerialNumber() As String
        Return ePass.ePass1000.ReadSerialNumber()
    End Function

    Public Function Get_ePass_HashKey() As String
        Return ePass.ePass1000.ReadHashKey()
    End Function
#End Region

#Region "GetWebKenTankaData"
    ' 価格サービスの掲載内容を取得し、答えの「名前<TAB>値」を dicKey に入れる.
    Public Function GetWebKenTankaData(ByRef dicKey As Scripting.Dictionary, ByRef ErrorMessage As String) As Boolean
        ' The message is set first so the empty-key return carries it, and it is cleared only
        ' after a successful parse.
        ErrorMessage = "検索キーが指定されていません。"
        If dicKey.Count = 0 Then Return False
        ' This is a copy of the ByRef parameter for the lambda below, because VB lambdas can't
        ' capture ByRef parameters.
        Dim key = dicKey, body As String
        ' Every key/value pair is sent URL-escaped, so 資材コード is percent-encoded from its UTF-8
        ' bytes followed by =B0201.
        Dim url = System.Configuration.ConfigurationManager.AppSettings("WebKenUrl") & "?" & String.Join("&", dicKey.Keys().Select(Function(k) Uri.EscapeDataString(k) & "=" & Uri.EscapeDataString(key(k))))
        Try
            body = New System.Net.WebClient With {.Encoding = System.Text.Encoding.UTF8}.DownloadString(url)
        Catch ex As System.Net.WebException
            ' On an HTTP error, the response body becomes the message; when there is no response,
            ' the exception text does.
            ErrorMessage = If(ex.Response Is Nothing, ex.Message, New StreamReader(ex.Response.GetResponseStream()).ReadToEnd())
            Return False
        End Try
        For Each line In body.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim nameValue = line.Split(vbTab)
            ' Results overwrite same-named keys and add new ones, so the search keys stay in
            ' dicKey alongside the answer.
            dicKey(nameValue(0)) = nameValue(1)
        Next
        ErrorMessage = ""
        Return True
    End Function
#End Region

End Class

End Namespace
