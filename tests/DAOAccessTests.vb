<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' xUnit builds a new instance for each test, so every test starts from its own file holding the
''' same table and rows. The tests run one at a time because the stub's error list is shared by all
''' instances.
''' </summary>
Public Class DAOAccessTests
    ''' <summary>
    ''' The temp file itself exists, so the added extension gives a name that CreateDatabase does
    ''' not find and so accepts.
    ''' </summary>
    Private ReadOnly m_File As String = Path.GetTempFileName() & ".mdb", m_Dao As New gi_.DAOAccess

    ' Database 1 of workspace 1: table Item, index ByID, three rows.
    Public Sub New()
        m_Dao.CreateWorkspace(1, "ws", "admin", "")
        m_Dao.CreateDatabase(1, 1, m_File, "")
        m_Dao.CreateTableDef(1, "Item")
        m_Dao.CreateField("ID", 4)
        m_Dao.Append_Fields()
        m_Dao.CreateField("Name", 10, 20)
        m_Dao.Fields_AllowZeroLength = True
        m_Dao.Append_Fields()
        m_Dao.CreateField("Qty", 4).DefaultValue = "7"
        m_Dao.Append_Fields()
        m_Dao.CreateIndex("ByID")
        m_Dao.Indexes_Primary = True
        m_Dao.CreateIndexField("ID")
        m_Dao.Append_IndexFields()
        m_Dao.Append_Indexes()
        m_Dao.Append_TableDefs(1)
        ' The IDs go in as 2, 1, 3, so that an order by the ByID index differs from the order of
        ' insertion.
        m_Dao.Execute_Database(1, "INSERT INTO Item VALUES (2, 'b', 5), (1, 'a', 1), (3, 'c', 9)")
    End Sub

    ''' <summary>
    ''' Runs the job, requires a COMException from it, and returns the number that the wrapper then
    ''' reports for the last error.
    ''' </summary>
    Private Function DaoError(job As Action) As Integer
        Assert.Throws(Of Runtime.InteropServices.COMException)(job)
        Return m_Dao.Errors_Number
    End Function

    ''' <summary>
    ''' The rollback restores all three rows and the commit keeps the single deletion, so the
    ''' table-type recordset, which counts every row, gives 2.
    ''' </summary>
    <Fact> Public Sub TransactionsKeepWhatIsCommittedOnly()
        m_Dao.BeginTrans_Workspace(1)
        m_Dao.Execute_Database(1, "DELETE FROM Item")
        m_Dao.Rollback_Workspace(1)
        m_Dao.BeginTrans_Workspace(1)
        m_Dao.Execute_Database(1, "DELETE FROM Item WHERE ID = 1")
        m_Dao.CommitTrans_Workspace(1)
        m_Dao.OpenRecordset(1, 1, "Item")
        Assert.Equal(2, m_Dao.Recordset_RecordCount(1))
    End Sub

    ''' <summary>
    ''' The Note property lives only on the open TableDef. The reopened file still gives Name's
    ''' TEXT(20) as type 10 and size 20, Qty's default 7, and ByID as unique, because Primary made
    ''' it a unique index.
    ''' </summary>
    <Fact> Public Sub PropertiesLastWhileOpenAndTheFileReadsBack()
        m_Dao.CreateProperty(1, "Item", "Note", 10, "x")
        m_Dao.Append_Properties(1, "Item")
        m_Dao.TableDefs_Property_SetValue(1, "Item", "Note", "y")
        Assert.Equal("y", m_Dao.TableDefs_Property_GetValue(1, "Item", "Note"))
        m_Dao.Delete_Properties(1, "Item", "Note")
        Assert.Equal(0, m_Dao.TableDefs_Properties(1, "Item").Count)
        m_Dao.Close_Workspace(1)
        Dim other As New gi_.DAOAccess
        other.CreateWorkspace(2, "ws2", "admin", "")
        other.OpenDatabase(3, 2, m_File)
        Assert.Equal("Tables 20 10 7 True", other.Database_Containers(3)("Tables").Name & " " & other.TableDefs_Fields_Size(3, "Item", "Name") & " " &
            other.TableDefs_Fields_Type(3, "Item", "Name") & " " & other.TableDefs_Fields_DefaultValue(3, "Item", "Qty") & " " & other.TableDefs_Indexes(3, "Item")("ByID").Unique)
    End Sub

    <Fact> Public Sub TablesFieldsAndIndexesChange()
        m_Dao.CreateTableDef_CopyFrom(1, "Copy", 1, "Item")
        m_Dao.CreateIndex_CopyFrom(1, "Copy", 1, "Item")
        m_Dao.TableDefs_Name(1, "Copy") = "New"
        m_Dao.Refresh_TableDefs(1)
        Assert.Equal({"Item", "New"}, m_Dao.Database_TableDefs(1).Cast(Of DAO.TableDef).Select(Function(t) t.Name))
        ' AllowZeroLength is kept in memory only, so this shows that the copy carried it over
        ' while the database stayed open.
        Assert.True(m_Dao.TableDefs_Fields_AllowZeroLength(1, "New", "Name"))
        m_Dao.Execute_Database(1, "INSERT INTO New SELECT * FROM Item")
        ' The copied ByID index makes a second ID 1 break a unique constraint, which the stub
        ' reports as 3022.
        Assert.Equal(3022, DaoError(Sub() m_Dao.Execute_Database(1, "INSERT INTO New VALUES (1, 'z', 0)")))
        m_Dao.Delete_Indexes(1, "New", "ByID")
        m_Dao.TableDefs_Fields_Name(1, "New", "Qty") = "Count"
        m_Dao.TableDefs_Fields_Required(1, "New", "Name") = True
        ' Required rebuilt New with Name NOT NULL, so a row without a Name fails, with the general
        ' number 3000.
        Assert.Equal(3000, DaoError(Sub() m_Dao.Execute_Database(1, "INSERT INTO New (ID) VALUES (1)")))
        ' Size can no longer change once the field is in the file.
        Assert.Equal(3219, DaoError(Sub() m_Dao.TableDefs_Fields_Size(1, "New", "Name") = 30))
        m_Dao.Delete_Fields(1, "New", "ID")
        Assert.Equal({"Name", "Count"}, m_Dao.TableDefs_Fields(1, "New").Cast(Of DAO.Field).Select(Function(f) f.Name))
        m_Dao.Delete_TableDef(1, "New")
        Assert.Equal(1, m_Dao.Database_TableDefs(1).Count)
    End Sub

    <Fact> Public Sub SavedQueriesAreCountedAndReadOnly()
        m_Dao.CreateQueryDef(1, "Big", "SELECT * FROM Item WHERE Qty > 2")
        ' Only the rows with Qty 5 and 9 pass the filter.
        Assert.Equal(2, m_Dao.QueryDefs_RecordCount(1, "Big"))
        m_Dao.OpenRecordset(1, 1, "Big")
        ' A recordset over a view has no table behind it, so Edit is refused.
        Assert.Equal(3027, DaoError(Sub() m_Dao.Edit_Recordset(1)))
        m_Dao.Delete_QueryDef(1, "Big")
        Assert.Equal(0, m_Dao.Database_QueryDefs(1).Count)
    End Sub

    <Fact> Public Sub RecordsetsMoveSeekFindAndEdit()
        m_Dao.OpenRecordset(1, 1, "Item")
        m_Dao.Recordset_Index(1) = "ByID"
        m_Dao.MoveLast_Recordset(1)
        ' With ByID the order is 1, 2, 3, so MoveLast reaches ID 3, this MoveNext reaches EOF, and
        ' the next MoveNext fails.
        m_Dao.MoveNext_Recordset(1)
        Assert.Equal(3021, DaoError(Sub() m_Dao.MoveNext_Recordset(1)))
        m_Dao.MovePrevious_Recordset(1)
        Assert.Equal("c", m_Dao.Recordset_Field_GetValue(1, "Name"))
        m_Dao.Seek_Recordset(1, ">=", 2)
        Dim mark = m_Dao.Recordset_Bookmark(1)
        ' With "<" the search runs down the IDs, so the first hit below 2 is ID 1, named 'a'.
        m_Dao.Seek_Recordset(1, "<", 2)
        Assert.Equal("a", m_Dao.Recordset_Field_GetValue(1, "Name"))
        m_Dao.Recordset_Bookmark(1) = mark
        Assert.Equal("b", m_Dao.Recordset_Field_GetValue(1, "Name"))
        m_Dao.FindFirst_Recordset(1, "Name = 'c' And Qty > 2")
        m_Dao.Edit_Recordset(1)
        m_Dao.Recordset_Field_SetValue(1, "Qty", 10)
        m_Dao.Update_Recordset(1)
        ' The Qty of 9 was just changed to 10, so no row matches.
        m_Dao.FindFirst_Recordset(1, "Qty = 9")
        Assert.True(m_Dao.Recordset_NoMatch(1))
        m_Dao.AddNew_Recordset(1)
        m_Dao.Recordset_Field_SetValue(1, "ID", 4)
        m_Dao.Update_Recordset(1)
        m_Dao.Recordset_Bookmark(1) = m_Dao.Recordset_LastModified(1)
        ' Only ID was given, so Qty is read back from the file with its default of 7.
        Assert.Equal(7, m_Dao.Recordset_Field_GetValue(1, "Qty"))
        m_Dao.Delete_Recordset(1)
        m_Dao.OpenRecordset(2, 1, "SELECT Qty FROM Item ORDER BY Qty DESC", 4)
        ' The snapshot has visited only its first row, Qty 10, so it counts 1.
        Assert.Equal("10 1", m_Dao.Recordset_Field_GetValue(2, "Qty") & " " & m_Dao.Recordset_RecordCount(2))
        Assert.Equal(3027, DaoError(Sub() m_Dao.AddNew_Recordset(2)))
        Assert.Equal(3251, DaoError(Sub() m_Dao.Seek_Recordset(2, "=", 1)))
    End Sub

    <Fact> Public Sub FailingCallsLeaveTheirNumber()
        Try
            m_Dao.OpenDatabase(2, 1, m_File & ".missing")
        Catch
            Assert.Equal(3024, Err.Number)
        End Try
        Assert.Equal(3024, m_Dao.Errors_Number)
        Assert.Equal(3265, DaoError(Sub() m_Dao.Close_Database(9)))
        ' Each failure clears the list first, so only the last error remains.
        Assert.Equal(1S, m_Dao.Errors_Count)
        m_Dao.OpenDatabase(2, 1, m_File, False, True)
        m_Dao.OpenRecordset(1, 2, "Item")
        ' Database 2 was opened read-only, so Delete is refused before any row is removed.
        Assert.Equal(3027, DaoError(Sub() m_Dao.Delete_Recordset(1)))
    End Sub
End Class
