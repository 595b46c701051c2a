''' <summary>
''' Checks the token queries and the price lookup against a local service started only for this
''' test, expecting failures with a message before it starts and after it stops.
''' </summary>
Public Class WebKenTests
    <Fact> Public Sub TokenIsNeverFoundAndPricesComeFromTheService()
        Dim wk As New H2Classes_.H2Classes_WebKen, msg = "", d = H2Tests.Prm(), server As New PriceService.WebKenServer
        ' The concatenation equals "False" only if the check returns False and both token strings
        ' are empty.
        Assert.Equal("False", wk.ePass1000Chk() & wk.Get_ePass_SerialNumber() & wk.Get_ePass_HashKey())
        Assert.False(wk.GetWebKenTankaData(d, msg))
        Assert.NotEqual("", msg)
        server.Start("http://127.0.0.1:18080/")
        Try
            d.Add("資材コード", "A0101")
            Assert.True(wk.GetWebKenTankaData(d, msg))
            Assert.Equal("A0101 異形棒鋼 SD295 D13 t 東京 2024-04 118000", String.Join(" ", d.Keys().Select(Function(k) d(k))) & msg)
            d = H2Tests.Prm("規格", "SD295 D13", "地区", "大阪")
            Assert.True(wk.GetWebKenTankaData(d, msg))
            Assert.Equal("A0102 116000", d("資材コード") & " " & d("価格"))
            d = H2Tests.Prm("資材コード", "Z9999")
            Assert.False(wk.GetWebKenTankaData(d, msg))
            ' An unknown code fails with a message and adds no keys.
            Assert.Equal("該当する資材がありません。 1", msg & " " & d.Count)
        Finally
            server.Stop()
        End Try
        Assert.False(wk.GetWebKenTankaData(d, msg))
        Assert.NotEqual("", msg)
    End Sub
End Class
