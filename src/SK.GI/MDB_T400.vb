Namespace Global.SK.GI.readPDF
' PDF → T400: each text line of <AppPath>/<id>.pdf is a row of table T400 in <AppPath>/T400.mdb.
Public Class MDB_T400
    ''' <summary>
    ''' These fields are set by a successful import so UserT400Delete knows which rows to remove.
    ''' </summary>
    Private m_AppPath As String, m_ID As String

    Public Function UserT400Import(AppPath As String, id As String) As Boolean
        Dim pdf = Path.Combine(AppPath, id & ".pdf")
        ' A missing PDF returns False before any field or database is touched.
        If Not File.Exists(pdf) Then Return False
        m_AppPath = AppPath : m_ID = id
        Dim db = OpenT400(AppPath)
        ' Rows already stored for this id are deleted first, so a re-import replaces them instead
        ' of duplicating them.
        DeleteRows(db, id)
        Dim rs = db.OpenRecordset("T400")
        Using doc = UglyToad.PdfPig.PdfDocument.Open(pdf)
            For Each page In doc.GetPages()
                ' 行: 同じベースラインの語を左から右へ、行は上から下へ.
                Dim lines = page.GetWords().GroupBy(Function(w) Math.Round(w.Letters(0).StartBaseLine.Y)).OrderByDescending(Function(g) g.Key)
                ' Line numbers restart at 1 on each page, and words are joined with single spaces.
                For Each line In lines.Select(Function(g, i) New With {.No = i + 1, .Text = String.Join(" ", g.OrderBy(Function(w) w.BoundingBox.Left).Select(Function(w) w.Text))})
                    rs.AddNew()
                    rs.Fields("ID").Value = id
                    ' PdfPig numbers pages from 1.
                    rs.Fields("PageNo").Value = page.Number
                    rs.Fields("LineNo").Value = line.No
                    rs.Fields("LineText").Value = line.Text
                    rs.Update()
                Next
            Next
        End Using
        db.Close()
        Return True
    End Function

    Public Function UserT400Delete() As Boolean
        ' m_ID is Nothing until an import has succeeded on this instance.
        If m_ID Is Nothing Then Return False
        Dim db = OpenT400(m_AppPath)
        DeleteRows(db, m_ID)
        db.Close()
        Return True
    End Function

    ''' <summary>
    ''' Opens or creates T400.mdb and makes sure table T400 has the four columns that the import and
    ''' DataGetVB6 use. The caller must close the returned database.
    ''' </summary>
    Private Shared Function OpenT400(AppPath As String) As DAO.Database
        Dim mdb = Path.Combine(AppPath, "T400.mdb")
        Dim engine As New DAO.DBEngine
        Dim db = If(File.Exists(mdb), engine.OpenDatabase(mdb), engine.CreateDatabase(mdb))
        If Not db.TableDefs.Cast(Of DAO.TableDef)().Any(Function(t) t.Name = "T400") Then
            Dim td = db.CreateTableDef("T400")
            td.Fields.Append(td.CreateField("ID", 10, 50))
            td.Fields.Append(td.CreateField("PageNo", 4))
            td.Fields.Append(td.CreateField("LineNo", 4))
            td.Fields.Append(td.CreateField("LineText", 12))
            db.TableDefs.Append(td)
        End If
        Return db
    End Function

    Private Shared Sub DeleteRows(db As DAO.Database, id As String)
        Dim rs = db.OpenRecordset("T400")
        Do Until rs.EOF
            ' After Delete the current record is gone, so MoveNext is still needed to reach the
            ' next one.
            If rs.Fields("ID").Value = id Then rs.Delete()
            rs.MoveNext()
        Loop
        ' Only the recordset closes here; the database stays open for the caller.
        rs.Close()
    End Sub
End Class
End Namespace
