' Stand-in for the price web service: an HttpListener on the prefix given to Start that answers a GET
' from WebKenData.tsv beside this assembly. Every parameter must equal its column in a row; the row
' comes back as "column<TAB>value" lines. No such row: 404; a parameter that is no column: 400.
Namespace PriceService
Public Class WebKenServer
    Private ReadOnly m_Listener As New System.Net.HttpListener
    Private m_Rows As String()()

    Public Sub Start(prefix As String)
        Dim file = Path.Combine(Path.GetDirectoryName(New Uri(GetType(WebKenServer).Assembly.CodeBase).LocalPath), "WebKenData.tsv")
        m_Rows = (From l In System.IO.File.ReadAllLines(file) Where l <> "" Select l.Split(vbTab)).ToArray()
        m_Listener.Prefixes.Add(prefix)
        m_Listener.Start()
        m_Listener.BeginGetContext(AddressOf Answer, Nothing)
    End Sub

    Public Sub [Stop]()
        m_Listener.Close()
    End Sub

    Private Sub Answer(ar As IAsyncResult)
        If Not m_Listener.IsListening Then Return
        Dim c = m_Listener.EndGetContext(ar), q = c.Request.QueryString, cols = m_Rows(0)
        m_Listener.BeginGetContext(AddressOf Answer, Nothing)
        Dim bad = q.AllKeys.Where(Function(k) Not cols.Contains(k)).ToArray()
        Dim row = m_Rows.Skip(1).FirstOrDefault(Function(r) bad.Length = 0 AndAlso q.AllKeys.All(Function(k) r(Array.IndexOf(cols, k)) = q(k)))
        Dim text = "項目がありません: " & String.Join(", ", bad)
        If bad.Length > 0 Then
            c.Response.StatusCode = 400
        ElseIf row Is Nothing Then
            c.Response.StatusCode = 404
            text = "該当する資材がありません。"
        Else
            text = String.Join(vbLf, cols.Select(Function(n, i) n & vbTab & row(i)))
        End If
        Dim b = System.Text.Encoding.UTF8.GetBytes(text)
        c.Response.OutputStream.Write(b, 0, b.Length)
        c.Response.Close()
    End Sub
End Class
End Namespace
