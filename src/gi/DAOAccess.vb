Namespace Global.gi
' Workspaces, databases, recordsets under the caller's numbers; the last made TableDef, Field, Index,
' index field and Property serve the calls with no handle.
Public Class DAOAccess
    ''' <summary>
    ''' The instance has one engine. Every workspace comes from it, and its Errors collection backs
    ''' the Errors members.
    ''' </summary>
    Private ReadOnly m_Engine As New DAO.DBEngine
    ''' <summary>
    ''' Objects are kept under numbers the caller picks. Reusing a number replaces the entry, and
    ''' only the Close_ methods remove one.
    ''' </summary>
    Private ReadOnly m_Workspaces As New Dictionary(Of Integer, DAO.Workspace)
    Private ReadOnly m_Databases As New Dictionary(Of Integer, DAO.Database)
    Private ReadOnly m_Recordsets As New Dictionary(Of Integer, DAO.Recordset)
    ''' <summary>
    ''' These are the current objects for calls that take no handle. Each is Nothing until its
    ''' Create call and is replaced by the next such call.
    ''' </summary>
    Private m_TableDef As DAO.TableDef, m_Field As DAO.Field, m_Index As DAO.Index, m_IndexField As DAO.Field, m_Property As DAO.Property

    ''' <summary>
    ''' Every numbered lookup goes through here. An unknown number is passed to DAO.Fail with 3265
    ''' and the collection message before indexing.
    ''' </summary>
    Private Shared Function Handle(Of T)(held As Dictionary(Of Integer, T), number As Integer) As T
        If Not held.ContainsKey(number) Then DAO.Fail(3265, "Item not found in this collection.")
        Return held(number)
    End Function

    Private Function Db(number As Integer) As DAO.Database
        Return Handle(m_Databases, number)
    End Function

    Private Function Rs(number As Integer) As DAO.Recordset
        Return Handle(m_Recordsets, number)
    End Function

    ''' <summary>
    ''' Table and field lookups go by name through DAO's own collections, so a wrong name fails
    ''' inside DAO rather than in Handle.
    ''' </summary>
    Private Function Td(intDatabase As Integer, strTable As String) As DAO.TableDef
        Return Db(intDatabase).TableDefs(strTable)
    End Function

    Private Function Fld(intDatabase As Integer, strTable As String, strField As String) As DAO.Field
        Return Td(intDatabase, strTable).Fields(strField)
    End Function

    ''' <summary>
    ''' The value is read and written directly on the shared engine.
    ''' </summary>
    Public Property SystemDB As String
        Get
            Return m_Engine.SystemDB
        End Get
        Set(value As String)
            m_Engine.SystemDB = value
        End Set
    End Property

    Public Function Errors() As DAO.Errors
        Return m_Engine.Errors
    End Function

    Public Function Errors_Count() As Short
        Return m_Engine.Errors.Count
    End Function

    Public Function Errors_Number() As Integer
        ' Returns the number of the first error in the collection, or 0 when the collection is
        ' empty.
        Return If(m_Engine.Errors.Count = 0, 0, m_Engine.Errors(0).Number)
    End Function

    ''' <summary>
    ''' The new workspace is stored under intWorkspace, replacing any earlier entry. The result is
    ''' True whenever no exception is raised.
    ''' </summary>
    Public Function CreateWorkspace(intWorkspace As Integer, strWorkspace As String, strUserName As String, strPassword As String, objUseType As Object) As Boolean
        m_Workspaces(intWorkspace) = m_Engine.CreateWorkspace(strWorkspace)
        Return True
    End Function

    Public Sub Close_Workspace(intWorkspace As Integer)
        ' Close runs before removal, so a failing Close leaves the entry in place.
        Handle(m_Workspaces, intWorkspace).Close()
        m_Workspaces.Remove(intWorkspace)
    End Sub

    Public Sub BeginTrans_Workspace(intWorkspace As Integer)
        ' Transactions belong to the numbered workspace, so BeginTrans, CommitTrans and Rollback
        ' must use the same number.
        Handle(m_Workspaces, intWorkspace).BeginTrans()
    End Sub

    Public Sub CommitTrans_Workspace(intWorkspace As Integer)
        Handle(m_Workspaces, intWorkspace).CommitTrans()
    End Sub

    Public Sub Rollback_Workspace(intWorkspace As Integer)
        Handle(m_Workspaces, intWorkspace).Rollback()
    End Sub

    Public Property Workspace_Name(intWorkspace As Integer) As String
        Get
            Return Handle(m_Workspaces, intWorkspace).Name
        End Get
        Set(value As String)
            Handle(m_Workspaces, intWorkspace).Name = value
        End Set
    End Property

    Public Function Workspace_Databases(intWorkspace As Integer) As DAO.Databases
        Return Handle(m_Workspaces, intWorkspace).Databases
    End Function

    Public Function CreateDatabase(intDatabase As Integer, intWorkspace As Integer, strDatabase As String, strConnect As String, objOption As Object) As Boolean
        ' The workspace number must already exist, and the new database is stored under
        ' intDatabase.
        m_Databases(intDatabase) = Handle(m_Workspaces, intWorkspace).CreateDatabase(strDatabase)
        Return True
    End Function

    Public Function OpenDatabase(intDatabase As Integer, intWorkspace As Integer, strDatabase As String, objOptions As Object, objReadOnly As Object, objConnect As Object) As Boolean
        ' Options and the read-only flag go to DAO as given.
        m_Databases(intDatabase) = Handle(m_Workspaces, intWorkspace).OpenDatabase(strDatabase, objOptions, objReadOnly)
        Return True
    End Function

    Public Sub Close_Database(intDatabase As Integer)
        ' This follows the same order as Close_Workspace: close first, then forget the number.
        Db(intDatabase).Close()
        m_Databases.Remove(intDatabase)
    End Sub

    Public Sub Execute_Database(intDatabase As Integer, strQuery As String, objOptions As Object)
        ' Runs an action query that returns no rows, such as CREATE TABLE or INSERT.
        Db(intDatabase).Execute(strQuery)
    End Sub

    Public Function Database_Name(intDatabase As Integer) As String
        Return Db(intDatabase).Name
    End Function

    Public Function Database_Recordsets(intDatabase As Integer) As DAO.Recordsets
        Return Db(intDatabase).Recordsets
    End Function

    Public Function Database_TableDefs(intDatabase As Integer) As DAO.TableDefs
        Return Db(intDatabase).TableDefs
    End Function

    Public Function Database_QueryDefs(intDatabase As Integer) As DAO.QueryDefs
        Return Db(intDatabase).QueryDefs
    End Function

    Public Function Database_Containers(intDatabase As Integer) As DAO.Containers
        Return Db(intDatabase).Containers
    End Function

    ''' <summary>
    ''' Each source field's name, type, size, Required, AllowZeroLength and DefaultValue are copied
    ''' into a new table, which is appended at once. Indexes are not copied here.
    ''' </summary>
    Public Function CreateTableDef_CopyFrom(intDataBase As Integer, strTable As String, intFromDataBase As Integer, strFromTable As String) As Boolean
        Dim table = Db(intDataBase).CreateTableDef(strTable)
        For Each f As DAO.Field In Td(intFromDataBase, strFromTable).Fields
            Dim copy = table.CreateField(f.Name, f.Type, f.Size)
            copy.Required = f.Required
            copy.AllowZeroLength = f.AllowZeroLength
            copy.DefaultValue = f.DefaultValue
            table.Fields.Append(copy)
        Next
        ' Appending here matters because CreateIndex_CopyFrom finds its target table by name in
        ' TableDefs.
        Db(intDataBase).TableDefs.Append(table)
        Return True
    End Function

    ''' <summary>
    ''' This starts the handle-free build. CreateField, Append_Fields, CreateIndex,
    ''' CreateIndexField, Append_IndexFields and Append_Indexes all act on this TableDef until
    ''' Append_TableDefs adds it to a database.
    ''' </summary>
    Public Function CreateTableDef(intDataBase As Integer, strTable As String, objAttributes As Object, objSourceTableName As Object, objConnect As Object) As Boolean
        m_TableDef = Db(intDataBase).CreateTableDef(strTable, objAttributes, objSourceTableName, objConnect)
        Return True
    End Function

    Public Sub Append_TableDefs(intDataBase As Integer)
        ' The current TableDef goes into whichever database number is given.
        Db(intDataBase).TableDefs.Append(m_TableDef)
    End Sub

    Public Sub Delete_TableDef(intDataBase As Integer, strTable As String)
        Db(intDataBase).TableDefs.Delete(strTable)
    End Sub

    Public Sub Refresh_TableDefs(intDataBase As Integer)
        ' The collection is reread from the database.
        Db(intDataBase).TableDefs.Refresh()
    End Sub

    Public Function TableDefs_TableDef(intDatabase As Integer, strTable As String) As DAO.TableDef
        Return Td(intDatabase, strTable)
    End Function

    Public Property TableDefs_Name(intDatabase As Integer, strTable As String) As String
        Get
            Return Td(intDatabase, strTable).Name
        End Get
        Set(value As String)
            Td(intDatabase, strTable).Name = value
        End Set
    End Property

    Public Function TableDefs_Indexes(intDatabase As Integer, strTable As String) As DAO.Indexes
        Return Td(intDatabase, strTable).Indexes
    End Function

    Public Function CreateIndex(strIndex As String) As DAO.Index
        ' This needs CreateTableDef first. The new index becomes the current one for the Indexes_
        ' properties and CreateIndexField.
        m_Index = m_TableDef.CreateIndex(strIndex)
        Return m_Index
    End Function

    Public Function CreateIndexField(strField As String, objType As Object, objSize As Object) As Boolean
        ' This replaces the current index field, so call Append_IndexFields after each one or the
        ' earlier field is lost.
        m_IndexField = m_Index.CreateField(strField, objType, objSize)
        Return True
    End Function

    Public Sub Append_IndexFields()
        m_Index.Fields.Append(m_IndexField)
    End Sub

    Public Sub Append_Indexes()
        ' The current index is added to the current TableDef, not to a numbered table.
        m_TableDef.Indexes.Append(m_Index)
    End Sub

    Public Function CreateIndex_CopyFrom(intDataBase As Integer, strTable As String, intFromDataBase As Integer, strFromTable As String) As Boolean
        ' The target table must already be in the TableDefs of intDataBase. Each source index is
        ' rebuilt there with the same name, Primary, Unique, Required and IgnoreNulls.
        Dim table = Td(intDataBase, strTable)
        For Each idx As DAO.Index In Td(intFromDataBase, strFromTable).Indexes
            Dim copy = table.CreateIndex(idx.Name)
            copy.Primary = idx.Primary
            copy.Unique = idx.Unique
            copy.Required = idx.Required
            copy.IgnoreNulls = idx.IgnoreNulls
            For Each f As DAO.Field In idx.Fields
                ' Only the field names carry over.
                copy.Fields.Append(copy.CreateField(f.Name))
            Next
            table.Indexes.Append(copy)
        Next
        Return True
    End Function

    Public Sub Delete_Indexes(intDataBase As Integer, strTable As String, strIndex As String)
        Td(intDataBase, strTable).Indexes.Delete(strIndex)
    End Sub

    ''' <summary>
    ''' This and the Indexes_ properties below work on the index from the last CreateIndex call.
    ''' </summary>
    Public Property Indexes_Name As String
        Get
            Return m_Index.Name
        End Get
        Set(value As String)
            m_Index.Name = value
        End Set
    End Property

    Public Property Indexes_Primary As Boolean
        Get
            Return m_Index.Primary
        End Get
        Set(value As Boolean)
            m_Index.Primary = value
        End Set
    End Property

    Public Property Indexes_Required As Boolean
        Get
            Return m_Index.Required
        End Get
        Set(value As Boolean)
            m_Index.Required = value
        End Set
    End Property

    Public Property Indexes_Unique As Boolean
        Get
            Return m_Index.Unique
        End Get
        Set(value As Boolean)
            m_Index.Unique = value
        End Set
    End Property

    Public Property Indexes_IgnoreNulls As Boolean
        Get
            Return m_Index.IgnoreNulls
        End Get
        Set(value As Boolean)
            m_Index.IgnoreNulls = value
        End Set
    End Property

    Public Function TableDefs_Fields(intDatabase As Integer, strTable As String) As DAO.Fields
        Return Td(intDatabase, strTable).Fields
    End Function

    Public Function CreateField(strField As String, objType As Object, objSize As Object) As DAO.Field
        ' This needs CreateTableDef first. The new field becomes the one used by
        ' Fields_AllowZeroLength and Append_Fields.
        m_Field = m_TableDef.CreateField(strField, objType, objSize)
        Return m_Field
    End Function

    Public Property Fields_AllowZeroLength As Boolean
        Get
            Return m_Field.AllowZeroLength
        End Get
        Set(value As Boolean)
            m_Field.AllowZeroLength = value
        End Set
    End Property

    Public Sub Append_Fields()
        ' Only the current field is appended, so each CreateField needs its own Append_Fields.
        m_TableDef.Fields.Append(m_Field)
    End Sub

    Public Sub Delete_Fields(intDataBase As Integer, strTable As String, strField As String)
        ' Unlike Append_Fields, this acts on a stored table found by name.
        Td(intDataBase, strTable).Fields.Delete(strField)
    End Sub

    ''' <summary>
    ''' This and the Size, AllowZeroLength and Required properties below resolve the field from
    ''' database number, table and field name on every call.
    ''' </summary>
    Public Property TableDefs_Fields_Name(intDatabase As Integer, strTable As String, strField As String) As String
        Get
            Return Fld(intDatabase, strTable, strField).Name
        End Get
        Set(value As String)
            Fld(intDatabase, strTable, strField).Name = value
        End Set
    End Property

    Public Property TableDefs_Fields_Size(intDatabase As Integer, strTable As String, strField As String) As Integer
        Get
            Return Fld(intDatabase, strTable, strField).Size
        End Get
        Set(value As Integer)
            Fld(intDatabase, strTable, strField).Size = value
        End Set
    End Property

    Public Function TableDefs_Fields_Type(intDatabase As Integer, strTable As String, strField As String) As Short
        Return Fld(intDatabase, strTable, strField).Type
    End Function

    Public Property TableDefs_Fields_AllowZeroLength(intDatabase As Integer, strTable As String, strField As String) As Boolean
        Get
            Return Fld(intDatabase, strTable, strField).AllowZeroLength
        End Get
        Set(value As Boolean)
            Fld(intDatabase, strTable, strField).AllowZeroLength = value
        End Set
    End Property

    Public Property TableDefs_Fields_Required(intDatabase As Integer, strTable As String, strField As String) As Boolean
        Get
            Return Fld(intDatabase, strTable, strField).Required
        End Get
        Set(value As Boolean)
            Fld(intDatabase, strTable, strField).Required = value
        End Set
    End Property

    Public Function TableDefs_Fields_DefaultValue(intDatabase As Integer, strTable As String, strField As String) As Object
        ' DefaultValue is only read here; CreateTableDef_CopyFrom is the one place in this class
        ' that sets it.
        Return Fld(intDatabase, strTable, strField).DefaultValue
    End Function

    Public Function TableDefs_Properties(intDatabase As Integer, strTable As String) As DAO.Properties
        Return Td(intDatabase, strTable).Properties
    End Function

    Public Function TableDefs_Property_GetValue(intDatabase As Integer, strTable As String, strProperty As String) As Object
        ' The property must already exist on the table. A new one is added with CreateProperty
        ' followed by Append_Properties.
        Return Td(intDatabase, strTable).Properties(strProperty).Value
    End Function

    Public Function TableDefs_Property_SetValue(intDatabase As Integer, strTable As String, strProperty As String, ByRef objValue As Object) As Boolean
        Td(intDatabase, strTable).Properties(strProperty).Value = objValue
        Return True
    End Function

    Public Function CreateProperty(intDatabase As Integer, strTable As String, strProperty As String, objType As Object, objValue As Object, objDDL As Object) As Boolean
        ' The new property is held as current and is not yet on the table. Append_Properties adds
        ' it, to whichever table that call names.
        m_Property = Td(intDatabase, strTable).CreateProperty(strProperty, objType, objValue)
        Return True
    End Function

    Public Sub Append_Properties(intDatabase As Integer, strTable As String)
        Td(intDatabase, strTable).Properties.Append(m_Property)
    End Sub

    Public Sub Delete_Properties(intDataBase As Integer, strTable As String, strName As String)
        Td(intDataBase, strTable).Properties.Delete(strName)
    End Sub

    Public Function CreateQueryDef(intDataBase As Integer, strQuery As String, objSQLText As Object) As Boolean
        ' The QueryDef object isn't kept, so later calls find it by name in QueryDefs.
        Db(intDataBase).CreateQueryDef(strQuery, objSQLText)
        Return True
    End Function

    Public Sub Delete_QueryDef(intDataBase As Integer, strQuery As String)
        Db(intDataBase).QueryDefs.Delete(strQuery)
    End Sub

    Public Function QueryDefs_RecordCount(intDatabase As Integer, strQuery As String) As Integer
        ' A fresh recordset is opened on the saved query and closed before returning.
        Dim records = Db(intDatabase).OpenRecordset(Db(intDatabase).QueryDefs(strQuery).Name)
        ' RecordCount reflects only rows visited so far, so it is read after MoveLast; with 3 rows
        ' it then reads 3. An empty result skips the move and reads 0.
        If Not records.EOF Then records.MoveLast()
        QueryDefs_RecordCount = records.RecordCount
        records.Close()
    End Function

    Public Function OpenRecordset(intRecordset As Integer, intDatabase As Integer, strRecordset As String, objType As Object, objOptions As Object, objLockEdit As Object) As Boolean
        ' The recordset is stored under intRecordset, replacing any earlier entry.
        m_Recordsets(intRecordset) = Db(intDatabase).OpenRecordset(strRecordset, objType)
        Return True
    End Function

    Public Sub Close_Recordset(intRecordset As Integer)
        ' The recordset is closed, then its number is dropped.
        Rs(intRecordset).Close()
        m_Recordsets.Remove(intRecordset)
    End Sub

    Public Function Recordset_Type(intRecordset As Integer) As Short
        Return Rs(intRecordset).Type
    End Function

    Public Function Recordset_Name(intRecordset As Integer) As String
        Return Rs(intRecordset).Name
    End Function

    Public Property Recordset_Index(intRecordset As Integer) As String
        Get
            ' This is the index name Seek uses, so set it before calling Seek_Recordset.
            Return Rs(intRecordset).Index
        End Get
        Set(value As String)
            Rs(intRecordset).Index = value
        End Set
    End Property

    Public Function Recordset_NoMatch(intRecordset As Integer) As Boolean
        ' Holds the result of the last Seek or FindFirst on this recordset.
        Return Rs(intRecordset).NoMatch
    End Function

    Public Function Recordset_BOF(intRecordset As Integer) As Boolean
        Return Rs(intRecordset).BOF
    End Function

    Public Function Recordset_EOF(intRecordset As Integer) As Boolean
        Return Rs(intRecordset).EOF
    End Function

    Public Function Recordset_LastModified(intRecordset As Integer) As System.Array
        ' This is the bookmark of the record last added or changed; assign it to
        ' Recordset_Bookmark to return to that record.
        Return Rs(intRecordset).LastModified
    End Function

    Public Function Recordset_RecordCount(intRecordset As Integer) As Integer
        ' The same visited-rows rule as in QueryDefs_RecordCount applies, so call
        ' MoveLast_Recordset first for a full count.
        Return Rs(intRecordset).RecordCount
    End Function

    Public Property Recordset_Bookmark(intRecordset As Integer) As System.Array
        Get
            Return Rs(intRecordset).Bookmark
        End Get
        Set(value As System.Array)
            ' Setting a bookmark taken from this same recordset makes that record current.
            Rs(intRecordset).Bookmark = value
        End Set
    End Property

    Public Function Recordset_Updatable(intRecordset As Integer) As Boolean
        Return Rs(intRecordset).Updatable
    End Function

    Public Function Recordset_Fields(intRecordset As Integer) As DAO.Fields
        Return Rs(intRecordset).Fields
    End Function

    Public Function Recordset_Fields_FieldSize(intRecordset As Integer, strField As String) As Integer
        Return Rs(intRecordset).Fields(strField).FieldSize
    End Function

    Public Property Recordset_Fields_Size(intRecordset As Integer, strField As String) As Integer
        Get
            Return Rs(intRecordset).Fields(strField).Size
        End Get
        Set(value As Integer)
            Rs(intRecordset).Fields(strField).Size = value
        End Set
    End Property

    Public Function Recordset_Fields_Type(intRecordset As Integer, strField As String) As Short
        Return Rs(intRecordset).Fields(strField).Type
    End Function

    Public Function Recordset_Field_GetValue(intRecordset As Integer, strField As String) As Object
        ' Reads from the current record, so there must be one: BOF and EOF both False.
        Return Rs(intRecordset).Fields(strField).Value
    End Function

    Public Function Recordset_Field_SetValue(intRecordset As Integer, strField As String, ByRef objValue As Object) As Boolean
        ' Writes into the current record. The change is kept only after AddNew_Recordset or
        ' Edit_Recordset, followed by Update_Recordset.
        Rs(intRecordset).Fields(strField).Value = objValue
        Return True
    End Function

    Public Sub Seek_Recordset(intRecordset As Integer, strComparison As String, ParamArray objKeys() As Object)
        ' Recordset_Index must be set first, and Recordset_NoMatch tells afterwards whether a
        ' record was found.
        Rs(intRecordset).Seek(strComparison, objKeys)
    End Sub

    Public Sub MoveFirst_Recordset(intRecordset As Integer)
        Rs(intRecordset).MoveFirst()
    End Sub

    Public Sub MoveLast_Recordset(intRecordset As Integer)
        Rs(intRecordset).MoveLast()
    End Sub

    Public Sub MoveNext_Recordset(intRecordset As Integer)
        Rs(intRecordset).MoveNext()
    End Sub

    Public Sub MovePrevious_Recordset(intRecordset As Integer)
        Rs(intRecordset).MovePrevious()
    End Sub

    Public Sub FindFirst_Recordset(intRecordset As Integer, strCriteria As String)
        ' strCriteria is WHERE-clause text, and Recordset_NoMatch tells whether a match was found.
        Rs(intRecordset).FindFirst(strCriteria)
    End Sub

    Public Sub AddNew_Recordset(intRecordset As Integer)
        ' AddNew or Edit must come before setting field values and calling Update_Recordset.
        Rs(intRecordset).AddNew()
    End Sub

    Public Sub Edit_Recordset(intRecordset As Integer)
        Rs(intRecordset).Edit()
    End Sub

    Public Sub Update_Recordset(intRecordset As Integer, intUpdateType As Integer, blnForce As Boolean)
        ' Saves the pending AddNew or Edit.
        Rs(intRecordset).Update()
    End Sub

    Public Sub Delete_Recordset(intRecordset As Integer)
        ' Removes the current record, so move to another record before reading fields again.
        Rs(intRecordset).Delete()
    End Sub

End Class
End Namespace
