Namespace Global.H2.Sekisan

#Region "基本"
Public Class VB6_Kihon
    ''' <summary>
    ''' Each Show_ method here opens the same editable grid under its own title and writes values
    ''' back only on OK.
    ''' </summary>
    Public Function Show_Kihon(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        Return PrmForm.Run("基本", sdicPrm)
    End Function

    'PDF印刷用PDFパス取得画面.
    Public Function Show_PDFFilePaths(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        Return PrmForm.Run("PDFパス", sdicPrm)
    End Function

    Public Function Show_MeisaiPropertyPopUp(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        Return PrmForm.Run("明細プロパティ", sdicPrm)
    End Function

    '積算条件設定.
    Public Function Show_SekoPackageSettei(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        Return PrmForm.Run("施工パッケージ設定", sdicPrm)
    End Function
End Class
#End Region

#Region "印刷"
Public Class VB6_Innsatu
    ' 選んだプリンタに「名前: 値」を一行ずつ印刷する.
    Public Function Show_Innsatu(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        ' Cancelling the print dialog returns False without printing anything.
        Using dlg As New PrintDialog With {.UseEXDialog = True}, doc As New System.Drawing.Printing.PrintDocument
            dlg.Document = doc
            If dlg.ShowDialog() <> DialogResult.OK Then Return False
            ' A local copy of the ByRef parameter is needed because VB lambdas can't use ByRef
            ' parameters. n lives outside the handler, so each PrintPage call resumes where the
            ' previous page stopped.
            Dim prm = sdicPrm, lines = prm.Keys().Select(Function(k) k & ": " & prm(k)).ToList(), n = 0
            AddHandler doc.PrintPage,
                Sub(s, e)
                    ' ポイント単位で描く (余白は 1/100 インチ).
                    e.Graphics.PageUnit = GraphicsUnit.Point
                    ' MarginBounds is in hundredths of an inch and a point is 1/72 inch, so
                    ' multiplying by 0.72 converts: a margin of 100 becomes 72 pt.
                    Dim font = SystemFonts.DefaultFont, h = font.GetHeight(e.Graphics), m = e.MarginBounds, y = m.Top * 0.72F
                    ' Lines are printed until the next one would pass the bottom margin; the rest
                    ' go to the following page.
                    Do While n < lines.Count AndAlso y + h <= m.Bottom * 0.72F
                        e.Graphics.DrawString(lines(n), font, Brushes.Black, m.Left * 0.72F, y)
                        n += 1
                        y += h
                    Loop
                    ' True makes the document raise PrintPage again for the next page.
                    e.HasMorePages = n < lines.Count
                End Sub
            doc.Print()
            Return True
        End Using
    End Function

    Public Function Show_KiniriView(ByRef sdicPrm As Scripting.Dictionary) As Boolean
        ' In this read-only view nothing is written back, yet OK still returns True.
        Return PrmForm.Run("金入りビュー", sdicPrm, True)
    End Function
End Class
#End Region

End Namespace
