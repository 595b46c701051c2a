''' <summary>
''' Imports generated PDFs into a temporary folder created for each test, using the T400 importer.
''' It then reads them back as T400 XML through two reader classes, and checks that two export
''' formats decrypt with their own passphrases. Read passes the folder and an ID to a reader and
''' checks that its Boolean result agrees with whether any Line came back.
''' </summary>
Public Class PDFConvTests
    ''' <summary>
    ''' GetTempFileName creates an empty file, and the folder beside it with ".d" appended is unique
    ''' for each test instance.
    ''' </summary>
    Private ReadOnly m_Dir As String = Directory.CreateDirectory(Path.GetTempFileName() & ".d").FullName
    Private ReadOnly m_Import As New PDFConv_.PDFConv_MDB_T400

    ' reader's DataGetVB6 of id, checked against what it returns.
    Private Function Read(reader As Object, id As String) As String
        Dim prm = H2Tests.Prm("AppPath", m_Dir, "ID", id), xml As New MSXML2.DOMDocument
        xml.LoadXml("<old/>")
        Dim found As Boolean = reader.DataGetVB6(xml, prm)
        Assert.Equal(xml.SelectNodes("/T400/Line").Count > 0, found)
        Return xml.OuterXml
    End Function

    <Fact> Public Sub PdfIsImportedReadBackAndDeleted()
        ' With nothing imported yet, delete fails, and importing an ID that has no matching PDF
        ' fails.
        Assert.False(m_Import.UserT400Delete())
        Assert.False(m_Import.UserT400Import(m_Dir, "A1"))
        For Each id In {"A1", "B2"}
            Dim pdf As New UglyToad.PdfPig.Writer.PdfDocumentBuilder()
            Dim font = pdf.AddStandard14Font(UglyToad.PdfPig.Fonts.Standard14Fonts.Standard14Font.Helvetica)
            For Each page In {1, 2}
                ' PDF y grows upward, so "top" at y 700 comes before "bottom" at y 600, matching
                ' No 1 then 2.
                pdf.AddPage(UglyToad.PdfPig.Content.PageSize.A4).AddText(page & " top", 12, New UglyToad.PdfPig.Core.PdfPoint(50, 700), font)
                pdf.Pages(page).AddText(page & " bottom", 12, New UglyToad.PdfPig.Core.PdfPoint(50, 600), font)
            Next
            File.WriteAllBytes(Path.Combine(m_Dir, id & ".pdf"), pdf.Build())
            Assert.True(m_Import.UserT400Import(m_Dir, id))
        Next
        ' Importing A1 again still succeeds, and the read below lists its four lines only once.
        Assert.True(m_Import.UserT400Import(m_Dir, "A1"))
        Dim lines = "<Line Page=""1"" No=""1"">1 top</Line><Line Page=""1"" No=""2"">1 bottom</Line><Line Page=""2"" No=""1"">2 top</Line><Line Page=""2"" No=""2"">2 bottom</Line></T400>"
        Assert.Equal("<T400 ID=""A1"">" & lines, Read(New FX_.FX_DataOperator_G2, "A1"))
        Assert.Equal("<T400 ID=""A1"">" & lines, Read(New FX_.FX_DataOperator_GI, "A1"))
        Assert.True(m_Import.UserT400Delete())
        ' After the delete, A1 reads as an empty element while B2 keeps its lines.
        Assert.Equal("<T400 ID=""A1"" />", Read(New FX_.FX_DataOperator_G2, "A1"))
        Assert.Equal("<T400 ID=""B2"">" & lines, Read(New FX_.FX_DataOperator_G2, "B2"))
    End Sub

    <Fact> Public Sub EachFormatIsEncryptedWithItsOwnKey()
        Dim doc As New MSXML2.DOMDocument, exporter As New FX_.FX_DataOperator_GI, ksdx = "", tom = Path.Combine(m_Dir, "out.tom")
        doc.LoadXml("<T400 ID=""A1""><Line Page=""1"" No=""1"">text</Line></T400>")
        Assert.True(exporter.Encrypt_KSDXFileVB6(doc, ksdx))
        Assert.True(exporter.Encrypt_TOMFileVB6(doc, tom))
        Assert.Equal(".ksdx", Path.GetExtension(ksdx))
        Assert.DoesNotContain("text", File.ReadAllText(ksdx))
        Assert.Equal(doc.OuterXml, Decrypt(ksdx, "SkInterface_GI KSDX"))
        Assert.Equal(doc.OuterXml, Decrypt(tom, "SkInterface_GI TOM"))
    End Sub

    Private Shared Function Decrypt(file As String, passphrase As String) As String
        Dim data = IO.File.ReadAllBytes(file)
        ' The key is the SHA-256 of the passphrase, the first 16 bytes are the IV, and the rest is
        ' ciphertext under the default CBC mode with PKCS7 padding.
        Using aes = Security.Cryptography.Aes.Create(), sha = Security.Cryptography.SHA256.Create()
            aes.Key = sha.ComputeHash(Text.Encoding.UTF8.GetBytes(passphrase))
            aes.IV = data.Take(16).ToArray()
            Return Text.Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 16, data.Length - 16))
        End Using
    End Function
End Class
