Public Class WebKenTests
    Implements IDisposable

    Private ReadOnly server As New PriceService.WebKenServer, wk As New H2Classes_.H2Classes_WebKen

    Public Sub New()
        server.Start("http://127.0.0.1:18080/") ' App.config's WebKenUrl
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
    End Sub

    <Fact> Public Sub TokenIsNeverFound()
        Assert.False(wk.ePass1000Chk())
        Assert.Equal("", wk.Get_ePass_SerialNumber())
        Assert.Equal("", wk.Get_ePass_HashKey())
    End Sub

    <Fact> Public Sub LookupFillsTheItemsColumns()
        Dim msg = "x", d = H2Tests.Prm("資材コード", "A0101")
        Assert.True(wk.GetWebKenTankaData(d, msg))
        Assert.Equal(New Object() {"A0101", "異形棒鋼", "SD295 D13", "t", "東京", "2024-04", "118000"}, d.Items())
        Assert.Equal("", msg)
        d = H2Tests.Prm("規格", "SD295 D13", "地区", "大阪")
        Assert.True(wk.GetWebKenTankaData(d, msg))
        Assert.Equal("A0102|116000", d("資材コード") & "|" & d("価格"))
    End Sub

    <Fact> Public Sub MissingItemGivesServiceMessageAndLeavesDicKey()
        Dim msg = "", d = H2Tests.Prm("資材コード", "Z9999")
        Assert.False(wk.GetWebKenTankaData(d, msg))
        Assert.Equal("該当する資材がありません。", msg)
        Assert.Equal(New Object() {"Z9999"}, d.Items())
    End Sub

    <Fact> Public Sub EmptyDicKeySendsNothingAndNoAnswerGivesError()
        Dim msg = "", d = H2Tests.Prm()
        Assert.False(wk.GetWebKenTankaData(d, msg))
        Assert.Equal(0, d.Count)
        Assert.NotEqual("", msg)
        server.Stop()
        d.Add("資材コード", "A0101")
        msg = ""
        Assert.False(wk.GetWebKenTankaData(d, msg))
        Assert.Equal(1, d.Count)
        Assert.NotEqual("", msg)
    End Sub

End Class
