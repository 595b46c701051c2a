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
        ' 価格サービスの掲載内容を取得する: dicKey の全項目を条件に問い合わせ、答えの「名前<TAB>値」を dicKey に入れる.
        Public Function GetWebKenTankaData(ByRef dicKey As Scripting.Dictionary, ByRef ErrorMessage As String) As Boolean
            If dicKey.Count = 0 Then
                ErrorMessage = "検索キーが指定されていません。"
                Return False
            End If
            Dim values = dicKey.Items(), query = String.Join("&", dicKey.Keys().Select(Function(k, i) Uri.EscapeDataString(k) & "=" & Uri.EscapeDataString(values(i))))
            Dim req = System.Net.WebRequest.Create(System.Configuration.ConfigurationManager.AppSettings("WebKenUrl") & "?" & query)
            Dim res As System.Net.HttpWebResponse
            Try
                res = req.GetResponse()
            Catch ex As System.Net.WebException When ex.Response IsNot Nothing
                res = ex.Response
            Catch ex As System.Net.WebException
                ErrorMessage = ex.Message
                Return False
            End Try
            Using reader As New System.IO.StreamReader(res.GetResponseStream(), System.Text.Encoding.UTF8)
                Dim body = reader.ReadToEnd()
                If res.StatusCode <> System.Net.HttpStatusCode.OK Then
                    ErrorMessage = body
                    Return False
                End If
                For Each line In body.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                    Dim nv = line.TrimEnd(vbCr).Split(vbTab)
                    dicKey(nv(0)) = nv(1)
                Next
            End Using
            ErrorMessage = ""
            Return True
        End Function
#End Region

    End Class

End Namespace
