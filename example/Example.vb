' What a VB6 caller does: create the bridge classes, fill a Scripting.Dictionary, call a job, read the answer.
Module Example
    Sub Main()
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "SkInterfaceExample-" & Guid.NewGuid().ToString())).FullName

        ' gi_: a database, a table, a recordset.
        Dim dao = CreateObject("SkInterface_GI_1_1_21.gi_.DAOAccess")
        dao.CreateWorkspace(1, "Example", "admin", "")
        dao.CreateDatabase(1, 1, Path.Combine(folder, "Example.mdb"), "")
        dao.Execute_Database(1, "CREATE TABLE Item (Code TEXT(10), Price CURRENCY)")
        dao.Execute_Database(1, "INSERT INTO Item VALUES ('A0101', 118000)")
        dao.OpenRecordset(1, 1, "Item")
        Console.WriteLine("gi_.DAOAccess: " & dao.Recordset_Field_GetValue(1, "Code") & " " & dao.Recordset_Field_GetValue(1, "Price"))

        ' PDFConv_ and FX_: PDF -> T400 -> XML -> .ksdx
        Dim builder As New UglyToad.PdfPig.Writer.PdfDocumentBuilder()
        Dim font = builder.AddStandard14Font(UglyToad.PdfPig.Fonts.Standard14Fonts.Standard14Font.Helvetica)
        builder.AddPage(UglyToad.PdfPig.Content.PageSize.A4).AddText("Estimate 0001", 12, New UglyToad.PdfPig.Core.PdfPoint(50, 700), font)
        File.WriteAllBytes(Path.Combine(folder, "0001.pdf"), builder.Build())
        Console.WriteLine("PDFConv_.UserT400Import: " & New SkInterface_GI_1_1_21.PDFConv_.PDFConv_MDB_T400().UserT400Import(folder, "0001"))
        Dim prm As New Scripting.Dictionary
        prm.Add("AppPath", folder)
        prm.Add("ID", "0001")
        Dim xml As New MSXML2.DOMDocument
        Dim gi As New SkInterface_GI_1_1_21.FX_.FX_DataOperator_GI
        gi.DataGetVB6(xml, prm)
        Console.WriteLine("FX_.DataGetVB6: " & xml.OuterXml)
        Dim ksdx = ""
        gi.Encrypt_KSDXFileVB6(xml, ksdx)
        Console.WriteLine("FX_.Encrypt_KSDXFileVB6: " & ksdx)

        ' H2Classes_: the token (none here) and a price from the service's stand-in.
        Dim server As New PriceService.WebKenServer
        server.Start(System.Configuration.ConfigurationManager.AppSettings("WebKenUrl"))
        Dim webKen As New SkInterface_GI_1_1_21.H2Classes_.H2Classes_WebKen
        Console.WriteLine("H2Classes_.ePass1000Chk: " & webKen.ePass1000Chk())
        Dim key As New Scripting.Dictionary, message = ""
        key.Add("資材コード", "B0201")
        Console.WriteLine("H2Classes_.GetWebKenTankaData: " & webKen.GetWebKenTankaData(key, message) & " " & key("名称") & " " & key("価格"))
        server.Stop()

        ' H2_: rounding, then the screens, which wait for the user.
        Dim values As New Scripting.Dictionary
        values.Add("Value", "1234.5678")
        values.Add("HasuuKbn", 1)
        values.Add("Keta", 2)
        Call New SkInterface_GI_1_1_21.H2_.H2_Kihon().Calc_HasuuSyori(values)
        Console.WriteLine("H2_.Calc_HasuuSyori: " & values("Result"))
        Console.WriteLine("H2_.Show_Kihon: " & New SkInterface_GI_1_1_21.H2_.H2_Sekisan().Show_Kihon(values))
        Dim rows As New Scripting.Dictionary
        rows.Add(1, "代価 1")
        rows.Add(2, "代価 2")
        Console.WriteLine("H2_.GetTankaTyosei: " & New SkInterface_GI_1_1_21.H2_.H2_Sentaku().GetTankaTyosei(rows))
        Console.WriteLine("H2_.Renkei: " & New SkInterface_GI_1_1_21.H2_.H2_Tankahyo().Renkei("新規", values))
    End Sub
End Module
