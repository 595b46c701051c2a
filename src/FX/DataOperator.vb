Namespace Global.FX
''' <summary>
''' This base class is the T400 reader that both subclasses below share.
''' </summary>
Public Class DataOperator
    ' T400 → XML, lines in page and line order. True when the id has lines.
    Public Function DataGetVB6(xmlD As MSXML2.DOMDocument, sdicPrm As Scripting.Dictionary) As Boolean
        Dim id As String = sdicPrm("ID")
        ' The database opens non-exclusive and read-only, so this code only reads. T400.mdb and
        ' its table must already exist, as UserT400Import leaves them.
        Dim db = New DAO.DBEngine().OpenDatabase(Path.Combine(sdicPrm("AppPath"), "T400.mdb"), False, True)
        Dim rs = db.OpenRecordset("T400")
        Dim lines As New List(Of Object())
        Do Until rs.EOF
            ' Every row is scanned and filtered here. Table order doesn't matter, because the XML
            ' step sorts the lines.
            If rs.Fields("ID").Value = id Then lines.Add({rs.Fields("PageNo").Value, rs.Fields("LineNo").Value, rs.Fields("LineText").Value})
            rs.MoveNext()
        Loop
        db.Close()
        ' The XML literal escapes the text, and LoadXml replaces whatever xmlD held. An id with no
        ' rows still yields a T400 element with no Line children, and the method returns False.
        xmlD.LoadXml(<T400 ID=<%= id %>><%= From l In lines Order By l(0), l(1) Select <Line Page=<%= l(0) %> No=<%= l(1) %>><%= l(2) %></Line> %></T400>.ToString())
        Return lines.Count > 0
    End Function
End Class

''' <summary>
''' This class adds nothing to DataOperator.
''' </summary>
Public Class DataOperator_G2
    Inherits DataOperator
End Class

Public Class DataOperator_GI
    Inherits DataOperator

    Public Function Encrypt_KSDXFileVB6(xmldoc As MSXML2.DOMDocument, ByRef outputfileName As String) As Boolean
        ' The two formats differ only in extension and passphrase. Each therefore gets its own
        ' 256-bit key, since SHA-256 gives 32 bytes.
        Return EncryptFile(xmldoc, outputfileName, ".ksdx", "SkInterface_GI KSDX")
    End Function

    Public Function Encrypt_TOMFileVB6(xmldoc As MSXML2.DOMDocument, ByRef outputfileName As String) As Boolean
        Return EncryptFile(xmldoc, outputfileName, ".tom", "SkInterface_GI TOM")
    End Function

    ' The XML text, AES-encrypted (key: SHA-256 of the format's passphrase), after the IV.
    Private Shared Function EncryptFile(xmldoc As MSXML2.DOMDocument, ByRef outputfileName As String, extension As String, passphrase As String) As Boolean
        ' With no name given, the output goes to a new GUID-named file in the temp folder, and
        ' that path returns through the ByRef argument.
        If outputfileName = "" Then outputfileName = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & extension)
        Dim text = System.Text.Encoding.UTF8.GetBytes(xmldoc.OuterXml)
        Using aes = System.Security.Cryptography.Aes.Create(), sha = System.Security.Cryptography.SHA256.Create(), output = File.Create(outputfileName)
            aes.Key = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(passphrase))
            ' Aes.Create makes a random IV. Writing it unencrypted first lets a reader take the
            ' first 16 bytes as the IV and decrypt the rest with the same key.
            output.Write(aes.IV, 0, aes.IV.Length)
            ' Disposing the CryptoStream writes the last padded block, so it has to finish before
            ' output is closed.
            Using cipher As New System.Security.Cryptography.CryptoStream(output, aes.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)
                cipher.Write(text, 0, text.Length)
            End Using
        End Using
        ' Failures surface as exceptions, so a completed call always returns True.
        Return True
    End Function
End Class
End Namespace
