' As a VB6 caller: create a bridge class, fill a Scripting.Dictionary, call a job.
Module Example
    Sub Main()
        ' GetTempFileName creates an empty file, so the ".d" suffix gives a new directory name
        ' beside it. Every file of the run (Example.mdb, 0001.pdf, T400.mdb) goes into this
        ' folder.
        Dim folder = Directory.CreateDirectory(Path.GetTempFileName() & ".d").FullName, prm As New Scripting.Dictionary
        ' The object is late-bound COM, so the calls below are resolved at run time by name and
        ' argument count.
        Dim dao = CreateObject("SkInterface_GI_1_1_21.gi_.DAOAccess")
        dao.CreateWorkspace(1, "Example", "admin", "")
        dao.CreateDatabase(1, 1, Path.Combine(folder, "Example.mdb"), "")
        dao.Execute_Database(1, "CREATE TABLE Item (Code TEXT(10), Price CURRENCY)")
        dao.Execute_Database(1, "INSERT INTO Item VALUES ('A0101', 118000)")
        ' Recordset 1 opens on table Item of database 1, and the reads below take its first row,
        ' which is the one just inserted.
        dao.OpenRecordset(1, 1, "Item")
        Console.WriteLine("DAOAccess: " & dao.Recordset_Field_GetValue(1, "Code") & " " & dao.Recordset_Field_GetValue(1, "Price"))

        Dim pdf As New Writer.PdfDocumentBuilder()
        pdf.AddPage(Content.PageSize.A4).AddText("Estimate 0001", 12, New Core.PdfPoint(50, 700), pdf.AddStandard14Font(Fonts.Standard14Fonts.Standard14Font.Helvetica))
        File.WriteAllBytes(Path.Combine(folder, "0001.pdf"), pdf.Build())
        ' This must run before DataGetVB6. It turns 0001.pdf into rows of T400.mdb in the same
        ' folder, and DataGetVB6 then finds those rows through the AppPath and ID keys.
        Console.WriteLine("UserT400Import: " & New PDFConv_.PDFConv_MDB_T400().UserT400Import(folder, "0001"))
        Dim xml As New MSXML2.DOMDocument, gi As New FX_.FX_DataOperator_GI, ksdx = ""
        prm.Add("AppPath", folder)
        prm.Add("ID", "0001")
        gi.DataGetVB6(xml, prm)
        ' ksdx starts empty, so the encryptor picks a temp file path and hands it back through the
        ' ByRef argument.
        gi.Encrypt_KSDXFileVB6(xml, ksdx)
        Console.WriteLine("DataGetVB6: " & xml.OuterXml & vbLf & "Encrypt_KSDXFileVB6: " & ksdx)

        Dim server As New PriceService.WebKenServer, webKen As New H2Classes_.H2Classes_WebKen, key As New Scripting.Dictionary, message = ""
        ' The price lookup builds its request from the same WebKenUrl setting, so it reaches the
        ' server started here.
        server.Start(Configuration.ConfigurationManager.AppSettings("WebKenUrl"))
        key.Add("資材コード", "B0201")
        ' 名称 and 価格 are read from key after the call because each name/value line of the response
        ' is written into it.
        Console.WriteLine("ePass1000Chk: " & webKen.ePass1000Chk() & vbLf & "GetWebKenTankaData: " & webKen.GetWebKenTankaData(key, message) & " " & key("名称") & " " & key("価格"))
        server.Stop()

        prm.Add("Value", "1234.5678")
        prm.Add("Keta", 2)
        ' prm carries no HasuuKbn, which converts to 0, so the value is truncated: 1234.5678 with
        ' Keta 2 gives 1234.56.
        Call New H2_.H2_Kihon().Calc_HasuuSyori(prm)
        Console.WriteLine("Calc_HasuuSyori: " & prm("Result"))
        Console.WriteLine("Show_Kihon: " & New H2_.H2_Sekisan().Show_Kihon(prm))
        Dim rows As New Scripting.Dictionary
        rows.Add(1, "代価 1")
        ' Picking row 1 returns 1; cancelling or picking nothing returns 0.
        Console.WriteLine("GetTankaTyosei: " & New H2_.H2_Sentaku().GetTankaTyosei(rows))
        Console.WriteLine("Renkei: " & New H2_.H2_Tankahyo().Renkei("新規", prm))
    End Sub
End Module
