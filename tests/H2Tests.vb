''' <summary>
''' Checks screen and calculation methods on three helper objects. Each screen gets an automatic
''' answer armed before it opens, and the test then compares what the screen listed with what the
''' call returned or wrote back. Answer records the newest form's title and rows into the shared
''' seen field, applies an optional edit and presses OK or Cancel. Prm builds the key/value
''' dictionaries every call takes.
''' </summary>
Public Class H2Tests
    Private ReadOnly sk As New H2_.H2_Sekisan, kh As New H2_.H2_Kihon, st As New H2_.H2_Sentaku
    Private seen As String

    ' Answers the next screen: notes "title|key=value,...", lets fill change it, presses OK or Cancel.
    Private Sub Answer(ok As Boolean, Optional fill As Action(Of Object) = Nothing)
        ' The 200 ms timer keeps ticking until a form is open and then stops, so each Answer
        ' handles one screen and must be armed before the call that opens it.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick,
            Sub()
                If Application.OpenForms.Count = 0 Then Return
                t.Stop()
                Dim f = Application.OpenForms(Application.OpenForms.Count - 1), body As Object = f.Controls(0)
                seen = f.Text & "|"
                ' Entries come from a ListView or else a DataGridView; any other first control
                ' lists none, leaving seen as just the title and "|".
                For Each row In If(TryCast(body, ListView)?.Items, If(TryCast(body, DataGridView)?.Rows, New Object() {}))
                    seen &= If(TypeOf row Is ListViewItem, row.Text & "=" & row.SubItems(1).Text, row.Cells(0).Value & "=" & row.Cells(1).Value) & ","
                Next
                fill?.Invoke(body)
                If ok Then f.AcceptButton.PerformClick() Else f.CancelButton.PerformClick()
            End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Arguments alternate key and value: Prm("A","1","B",2) maps A to "1" and B to 2, and no
    ''' arguments give an empty dictionary.
    ''' </summary>
    Friend Shared Function Prm(ParamArray kv() As Object) As Scripting.Dictionary
        Prm = New Scripting.Dictionary
        For i = 0 To kv.Length - 1 Step 2
            Prm.Add(kv(i), kv(i + 1))
        Next
    End Function

    <Fact> Public Sub ParameterScreensShowEntriesAndReturnEditsOnOkOnly()
        Dim screens As New Dictionary(Of String, Func(Of Scripting.Dictionary, Boolean)) From {
            {"基本", Function(d) sk.Show_Kihon(d)}, {"PDFパス", Function(d) sk.Show_PDFFilePaths(d)},
            {"明細プロパティ", Function(d) sk.Show_MeisaiPropertyPopUp(d)}, {"施工パッケージ設定", Function(d) sk.Show_SekoPackageSettei(d)},
            {"端数処理", Function(d) kh.Show_HasuuSyori(d)}, {"代価表作成 新規", Function(d) New H2_.H2_Tankahyo().Renkei("新規", d)}}
        Dim view = Prm("A", "1")
        Answer(True, Sub(g) g.Rows(0).Cells(1).Value = "2")
        Assert.True(sk.Show_KiniriView(view))
        ' The grid edit to "2" is expected not to reach A for this screen, even on OK.
        Assert.Equal("金入りビュー|A=1, 1", seen & " " & view("A"))
        For Each s In screens
            Dim d = Prm("A", "1", "B", 2)
            Answer(True, Sub(g) g.Rows(1).Cells(1).Value = "3")
            Assert.True(s.Value(d))
            Assert.Equal(s.Key & "|A=1,B=2, 1,3", seen & " " & d("A") & "," & d("B"))
            Answer(False, Sub(g) g.Rows(0).Cells(1).Value = "2")
            Assert.False(s.Value(d))
            Assert.Equal("1", d("A"))
        Next
    End Sub

    <Fact> Public Sub InnsatuPrintsEveryEntryOnOkAndNothingOnCancel()
        Dim d = Prm(), dir = Environment.GetEnvironmentVariable("HOME") & "/PDF", text = "", until = Now.AddSeconds(60)
        For i = 1 To 80
            d.Add("item" & i, "value" & i)
        Next
        Directory.CreateDirectory(dir)
        Dim old = Directory.GetFiles(dir), made = old
        Answer(False)
        Assert.False(sk.Show_Innsatu(Prm("cancelled", 1)))
        Answer(True)
        Assert.True(sk.Show_Innsatu(d))
        ' Retries every half second for up to a minute, because made(0) or Open throws until the
        ' new PDF exists and can be read; xunit assertion failures are not swallowed by the
        ' filter.
        Do While text = "" AndAlso Now < until
            Threading.Thread.Sleep(500)
            made = Directory.GetFiles(dir).Except(old).ToArray()
            Try
                Using pdf = UglyToad.PdfPig.PdfDocument.Open(made(0))
                    Assert.True(pdf.NumberOfPages > 1)
                    text = String.Join(" ", pdf.GetPages().SelectMany(Function(p) p.GetWords()).Select(Function(w) w.Text))
                End Using
            Catch ex As Exception When TypeOf ex IsNot Sdk.XunitException
            End Try
        Loop
        Assert.Single(made)
        ' Word extraction splits on whitespace, so each "key: value" appears in insertion order
        ' joined by single spaces.
        Assert.Equal(String.Join(" ", Enumerable.Range(1, 80).Select(Function(i) $"item{i}: value{i}")), text)
    End Sub

    <Fact> Public Sub HasuuSyoriRoundsByKbnToKetaInDecimal()
        ' Value HasuuKbn Keta Result ("-": HasuuKbn and Keta missing)
        For Each c In {"-1.29 0 1 -1.2", "-1.25 1 1 -1.3", "1.21 2 1 1.3", "1250 1 -2 1300", "2.9 - - 2"}
            Dim v = c.Split(" "c), d = Prm("Value", v(0))
            If v(1) <> "-" Then d.Add("HasuuKbn", CInt(v(1))) : d.Add("Keta", CInt(v(2)))
            Assert.True(kh.Calc_HasuuSyori(d))
            ' The rows expect kind 0 to cut -1.29 toward zero to -1.2, kind 1 to take -1.25 to
            ' -1.3, kind 2 to raise 1.21 to 1.3, Keta -2 to act on hundreds, and 2.9 to become 2
            ' when both settings are missing. Result must be a Decimal to equal CDec.
            Assert.Equal(CDec(v(3)), d("Result"))
        Next
        Dim bad = Prm("Value", "abc")
        Assert.False(kh.Calc_HasuuSyori(bad))
        Assert.Null(bad("Result"))
    End Sub

    <Fact> Public Sub SelectionsReturnChosenKeysOrTheirCancelValue()
        Dim d = Prm(10, "a", 20, "b", 30, "c")
        Answer(True, Sub(l)
                         l.Items(2).Selected = True
                         l.Items(0).Selected = True
                     End Sub)
        ' Keys come back in list order, 10 then 30, although item 2 was selected first.
        Assert.Equal({10, 30}, st.GetItiranhyoLinkMeisai(d))
        Assert.Equal("明細選択|10=a,20=b,30=c,", seen)
        Answer(False)
        Assert.Empty(st.GetItiranhyoLinkMeisai(d))
        Answer(True, Sub(l) l.Items(1).Selected = True)
        Assert.Equal(20, st.GetTankaTyosei(d))
        Answer(False)
        Assert.Equal(0, st.GetKeihiTyosei(d))
        Assert.StartsWith("経費選択|", seen)
    End Sub
End Class
