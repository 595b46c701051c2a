Imports UglyToad.PdfPig

Public Class PDFConvTests
    Private ReadOnly m_Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
    Private ReadOnly m_Import As New PDFConv_.PDFConv_MDB_T400

    ' <id>.pdf: two pages, two lines each.
    Private Sub WritePdf(id As String)
        Dim builder As New Writer.PdfDocumentBuilder()
        Dim font = builder.AddStandard14Font(Fonts.Standard14Fonts.Standard14Font.Helvetica)
        For Each page In {1, 2}
            Dim p = builder.AddPage(Content.PageSize.A4)
            p.AddText("Page " & page & " top", 12, New Core.PdfPoint(50, 700), font)
            p.AddText("Page " & page & " bottom", 12, New Core.PdfPoint(50, 600), font)
        Next
        File.WriteAllBytes(Path.Combine(m_Dir, id & ".pdf"), builder.Build())
    End Sub

    Private Function Read(reader As Object, id As String) As MSXML2.DOMDocument
        Dim prm As New Scripting.Dictionary
        prm.Add("AppPath", m_Dir)
        prm.Add("ID", id)
        Read = New MSXML2.DOMDocument
        Read.LoadXml("<old/>")
        Dim found As Boolean = reader.DataGetVB6(Read, prm)
        Assert.Equal(Read.SelectNodes("/T400/Line").Count > 0, found)
    End Function

    <Fact> Public Sub PdfIsImportedReadBackAndDeleted()
        WritePdf("A1")
        WritePdf("B2")
        Assert.True(m_Import.UserT400Import(m_Dir, "B2"))
        Assert.True(m_Import.UserT400Import(m_Dir, "A1"))
        Assert.True(m_Import.UserT400Import(m_Dir, "A1"))
        Dim expected = "<T400 ID=""A1""><Line Page=""1"" No=""1"">Page 1 top</Line><Line Page=""1"" No=""2"">Page 1 bottom</Line>" &
            "<Line Page=""2"" No=""1"">Page 2 top</Line><Line Page=""2"" No=""2"">Page 2 bottom</Line></T400>"
        Assert.Equal(expected, Read(New FX_.FX_DataOperator_G2, "A1").OuterXml)
        Assert.Equal(expected, Read(New FX_.FX_DataOperator_GI, "A1").OuterXml)
        Assert.True(m_Import.UserT400Delete())
        Assert.Equal("<T400 ID=""A1"" />", Read(New FX_.FX_DataOperator_G2, "A1").OuterXml)
        Assert.Equal(4, Read(New FX_.FX_DataOperator_G2, "B2").SelectNodes("/T400/Line").Count)
    End Sub

    <Fact> Public Sub NothingToImportOrDeleteGivesFalse()
        Assert.False(m_Import.UserT400Delete())
        Assert.False(m_Import.UserT400Import(m_Dir, "none"))
        Assert.False(m_Import.UserT400Delete())
    End Sub

    <Fact> Public Sub EachFormatIsEncryptedWithItsOwnKey()
        Dim doc As New MSXML2.DOMDocument
        doc.LoadXml("<T400 ID=""A1""><Line Page=""1"" No=""1"">text</Line></T400>")
        Dim exporter As New FX_.FX_DataOperator_GI
        Dim ksdx = "", tom = Path.Combine(m_Dir, "out.tom")
        Assert.True(exporter.Encrypt_KSDXFileVB6(doc, ksdx))
        Assert.True(exporter.Encrypt_TOMFileVB6(doc, tom))
        Assert.Equal(".ksdx", Path.GetExtension(ksdx))
        Assert.DoesNotContain("text", File.ReadAllText(ksdx))
        Assert.Equal(doc.OuterXml, Decrypt(ksdx, "SkInterface_GI KSDX"))
        Assert.Equal(doc.OuterXml, Decrypt(tom, "SkInterface_GI TOM"))
        Assert.ThrowsAny(Of Exception)(Function() Decrypt(tom, "SkInterface_GI KSDX"))
    End Sub

    Private Shared Function Decrypt(file As String, passphrase As String) As String
        Dim data = IO.File.ReadAllBytes(file)
        Using aes = Security.Cryptography.Aes.Create(), sha = Security.Cryptography.SHA256.Create()
            aes.Key = sha.ComputeHash(Text.Encoding.UTF8.GetBytes(passphrase))
            aes.IV = data.Take(16).ToArray()
            Return Text.Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 16, data.Length - 16))
        End Using
    End Function
End Class
