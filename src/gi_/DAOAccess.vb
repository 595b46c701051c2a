' Exposes a COM-creatable object in which every property and method other than the constructor
' forwards to one private gi.DAOAccess instance, using the same member name and arguments and
' adding no logic. The calls cover workspaces, databases, table definitions with their fields,
' indexes and properties, query definitions and recordsets. Integer arguments such as
' intWorkspace, intDatabase and intRecordset are passed through untouched, so the wrapped instance
' decides which objects they pick out. The only state held here is that instance, so any order the
' calls need, such as opening a database before a recordset on it, is enforced there and not here.
Imports DAO

Namespace gi_
''' <summary>
''' ComClass exposes the public members below to COM clients. Optional parameters typed Object can
''' be left out by late-bound callers and then arrive as their declared default, which is forwarded
''' unchanged.
''' </summary>
<ComClass()> _
Public Class DAOAccess

    ''' <summary>
    ''' The single wrapped instance. It is assigned once in New and never replaced, so every member
    ''' of one wrapper acts on the same inner object and on whatever that object keeps between
    ''' calls.
    ''' </summary>
    Private m_objDAO As gi.DAOAccess

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters. Otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.

    Public Sub New()
        MyBase.New()
        ' The inner instance is built here, before any member can run, so no member needs to check
        ' m_objDAO for Nothing. Each wrapper gets its own inner instance, and nothing in this
        ' class shares one across wrappers.
        m_objDAO = New gi.DAOAccess()
    End Sub

    ''' <summary>
    ''' No copy is kept in this class; both the getter and the setter go to the inner object on
    ''' every access.
    ''' </summary>
    Public Property SystemDB() As String
        Get
            Return m_objDAO.SystemDB
        End Get
        Set(ByVal value As String)
            m_objDAO.SystemDB = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the DAO Errors collection object itself rather than a copy. Errors_Count and
    ''' Errors_Number below are scalar values read from the same inner object.
    ''' </summary>
    Public ReadOnly Property Errors() As DAO.Errors
        Get
            Return m_objDAO.Errors
        End Get
    End Property

    Public ReadOnly Property Errors_Count() As Short
        Get
            Return m_objDAO.Errors_Count
        End Get
    End Property

    Public ReadOnly Property Errors_Number() As Integer
        Get
            Return m_objDAO.Errors_Number
        End Get
    End Property

    ''' <summary>
    ''' Returns the inner Boolean result as is. When objUseType is omitted it defaults to 2; like
    ''' the user name and password, it is passed on without being interpreted here.
    ''' </summary>
    Public Function CreateWorkspace(ByVal intWorkspace As Integer, ByVal strWorkspace As String, ByVal strUserName As String, ByVal strPassword As String, Optional ByVal objUseType As Object = 2) As Boolean
        Try
            Return m_objDAO.CreateWorkspace(intWorkspace, strWorkspace, strUserName, strPassword, objUseType)
        Catch ex As Exception
            ' Throw with no operand rethrows the caught exception with its original stack trace,
            ' so this Try block changes nothing for callers. Every forwarding method below follows
            ' the same pattern.
            Throw
        End Try
    End Function

    Public Sub Close_Workspace(ByVal intWorkspace As Integer)
        Try
            ' Only the number is forwarded. The wrapper does not check that a workspace exists
            ' under it, so the inner object handles, or throws on, an unknown number.
            m_objDAO.Close_Workspace(intWorkspace)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' BeginTrans, CommitTrans and Rollback are separate forwards keyed by the same workspace
    ''' number. Nothing here pairs them, so a caller must end each begin with a commit or a rollback
    ''' on that number.
    ''' </summary>
    Public Sub BeginTrans_Workspace(ByVal intWorkspace As Integer)
        Try
            m_objDAO.BeginTrans_Workspace(intWorkspace)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub CommitTrans_Workspace(ByVal intWorkspace As Integer)
        Try
            m_objDAO.CommitTrans_Workspace(intWorkspace)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Rollback_Workspace(ByVal intWorkspace As Integer)
        Try
            m_objDAO.Rollback_Workspace(intWorkspace)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' This is a parameterized property: the workspace number acts as the index, and the setter's
    ''' value is the new name.
    ''' </summary>
    Public Property Workspace_Name(ByVal intWorkSpace As Integer) As String
        Get
            Return m_objDAO.Workspace_Name(intWorkSpace)
        End Get
        Set(ByVal value As String)
            m_objDAO.Workspace_Name(intWorkSpace) = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live DAO Databases collection object, so changes made through other calls can
    ''' show up in it.
    ''' </summary>
    Public ReadOnly Property Workspace_Databases(ByVal intWorkSpace As Integer) As DAO.Databases
        Get
            Return m_objDAO.Workspace_Databases(intWorkSpace)
        End Get
    End Property

    Public Function CreateDatabase(ByVal intDatabase As Integer, ByVal intWorkspace As Integer, ByVal strDatabase As String, ByVal strConnect As String, Optional ByVal objOption As Object = Nothing) As Boolean
        Try
            ' intDatabase and intWorkspace are forwarded in the same order that OpenDatabase uses.
            ' objOption defaults to Nothing when omitted.
            Return m_objDAO.CreateDatabase(intDatabase, intWorkspace, strDatabase, strConnect, objOption)
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' When omitted, objOptions and objReadOnly default to False and objConnect defaults to
    ''' Nothing. All three are typed Object so COM clients can pass variants, and they reach the
    ''' inner call unchanged.
    ''' </summary>
    Public Function OpenDatabase(ByVal intDatabase As Integer, ByVal intWorkspace As Integer, ByVal strDatabase As String, Optional ByVal objOptions As Object = False, Optional ByVal objReadOnly As Object = False, Optional ByVal objConnect As Object = Nothing) As Boolean
        Try
            Return m_objDAO.OpenDatabase(intDatabase, intWorkspace, strDatabase, objOptions, objReadOnly, objConnect)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Sub Close_Database(ByVal intDatabase As Integer)
        Try
            m_objDAO.Close_Database(intDatabase)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Execute_Database(ByVal intDatabase As Integer, ByVal strQuery As String, Optional ByVal objOptions As Object = Nothing)
        Try
            ' strQuery is forwarded verbatim, with nothing added or checked, so any quoting of
            ' values inside the text is left to the caller.
            m_objDAO.Execute_Database(intDatabase, strQuery, objOptions)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public ReadOnly Property Database_Name(ByVal intDatabase As Integer) As String
        Get
            Return m_objDAO.Database_Name(intDatabase)
        End Get
    End Property

    Public ReadOnly Property Database_Recordsets(ByVal intDatabase As Integer) As DAO.Recordsets
        Get
            Return m_objDAO.Database_Recordsets(intDatabase)
        End Get
    End Property

    Public ReadOnly Property Database_TableDefs(ByVal intDatabase As Integer) As DAO.TableDefs
        Get
            Return m_objDAO.Database_TableDefs(intDatabase)
        End Get
    End Property

    Public Function CreateTableDef_CopyFrom(ByVal intDataBase As Integer, ByVal strTable As String, ByVal intFromDataBase As Integer, ByVal strFromTable As String) As Boolean
        Try
            ' Takes two database numbers, so the source and the target may be different open
            ' databases. The Boolean comes straight from the inner call.
            Return m_objDAO.CreateTableDef_CopyFrom(intDataBase, strTable, intFromDataBase, strFromTable)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function CreateTableDef(ByVal intDataBase As Integer, ByVal strTable As String, Optional ByVal objAttributes As Object = Nothing, Optional ByVal objSourceTableName As Object = Nothing, Optional ByVal objConnect As Object = Nothing) As Boolean
        Try
            ' All three optional arguments default to Nothing and are passed on even when omitted,
            ' so the inner method decides how to treat a missing attribute, source table or
            ' connect string.
            Return m_objDAO.CreateTableDef(intDataBase, strTable, objAttributes, objSourceTableName, objConnect)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Sub Append_TableDefs(ByVal intDataBase As Integer)
        Try
            ' No table is named here, so the table this acts on can only come from state kept
            ' outside the call, such as a preceding CreateTableDef on this wrapper.
            m_objDAO.Append_TableDefs(intDataBase)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Delete_TableDef(ByVal intDataBase As Integer, ByVal strTable As String)
        Try
            ' Names the database and the table explicitly, so unlike Append_TableDefs it does not
            ' depend on any earlier call.
            m_objDAO.Delete_TableDef(intDataBase, strTable)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Refresh_TableDefs(ByVal intDataBase As Integer)
        Try
            m_objDAO.Refresh_TableDefs(intDataBase)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns the DAO Indexes collection of the named table in the numbered database, as a live
    ''' object.
    ''' </summary>
    Public ReadOnly Property TableDefs_Indexes(ByVal intDatabase As Integer, ByVal strTable As String) As DAO.Indexes
        Get
            Return m_objDAO.TableDefs_Indexes(intDatabase, strTable)
        End Get
    End Property

    Public Function CreateIndex(ByVal strIndex As String) As DAO.Index
        Try
            ' Unlike most Create methods here, this one returns the DAO.Index object itself
            ' instead of a Boolean. It takes no database or table, and neither do
            ' Append_IndexFields, Append_Indexes or the Indexes_* properties, so those calls work
            ' on index state kept between calls rather than on an argument.
            Return m_objDAO.CreateIndex(strIndex)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Sub Append_IndexFields()
        Try
            ' Takes no arguments, so it can only act on fields that earlier calls, such as
            ' CreateIndexField, set up on this wrapper.
            m_objDAO.Append_IndexFields()
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Function CreateIndexField(ByVal strField As String, Optional ByVal objType As Object = Nothing, Optional ByVal objSize As Object = Nothing) As Boolean
        Try
            ' Returns a Boolean, whereas CreateField returns the DAO.Field itself. Type and size
            ' default to Nothing.
            Return m_objDAO.CreateIndexField(strField, objType, objSize)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function CreateIndex_CopyFrom(ByVal intDataBase As Integer, ByVal strTable As String, ByVal intFromDataBase As Integer, ByVal strFromTable As String) As Boolean
        Try
            Return m_objDAO.CreateIndex_CopyFrom(intDataBase, strTable, intFromDataBase, strFromTable)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Sub Append_Indexes()
        Try
            m_objDAO.Append_Indexes()
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Delete_Indexes(ByVal intDataBase As Integer, ByVal strTable As String, ByVal strIndex As String)
        Try
            ' Names the database, table and index explicitly, so it does not rely on the held
            ' state that Append_Indexes uses.
            m_objDAO.Delete_Indexes(intDataBase, strTable, strIndex)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' These five index properties take no arguments, so the inner object, not a parameter, decides
    ''' which index each read or write affects.
    ''' </summary>
    Public Property Indexes_Name() As String
        Get
            Return m_objDAO.Indexes_Name
        End Get
        Set(ByVal value As String)
            m_objDAO.Indexes_Name = value
        End Set
    End Property

    Public Property Indexes_Primary() As Boolean
        Get
            Return m_objDAO.Indexes_Primary
        End Get
        Set(ByVal value As Boolean)
            m_objDAO.Indexes_Primary = value
        End Set
    End Property

    Public Property Indexes_Required() As Boolean
        Get
            Return m_objDAO.Indexes_Required
        End Get
        Set(ByVal value As Boolean)
            m_objDAO.Indexes_Required = value
        End Set
    End Property

    Public Property Indexes_Unique() As Boolean
        Get
            Return m_objDAO.Indexes_Unique
        End Get
        Set(ByVal value As Boolean)
            m_objDAO.Indexes_Unique = value
        End Set
    End Property

    Public Property Indexes_IgnoreNulls() As Boolean
        Get
            Return m_objDAO.Indexes_IgnoreNulls
        End Get
        Set(ByVal value As Boolean)
            m_objDAO.Indexes_IgnoreNulls = value
        End Set
    End Property

    Public ReadOnly Property TableDefs_Fields(ByVal intDatabase As Integer, ByVal strTable As String) As DAO.Fields
        Get
            ' Returns the table's DAO Fields collection as a live object, keyed the same way as
            ' TableDefs_Indexes.
            Return m_objDAO.TableDefs_Fields(intDatabase, strTable)
        End Get
    End Property

    Public ReadOnly Property TableDefs_TableDef(ByVal intDatabase As Integer, ByVal strTable As String) As DAO.TableDef
        Get
            Return m_objDAO.TableDefs_TableDef(intDatabase, strTable)
        End Get
    End Property

    ''' <summary>
    ''' The setter takes the current table name as the index and the new name as the value.
    ''' </summary>
    Public Property TableDefs_Name(ByVal intDatabase As Integer, ByVal strTable As String) As String
        Get
            Return m_objDAO.TableDefs_Name(intDatabase, strTable)
        End Get
        Set(ByVal value As String)
            m_objDAO.TableDefs_Name(intDatabase, strTable) = value
        End Set
    End Property

    Public Function CreateField(ByVal strField As String, Optional ByVal objType As Object = Nothing, Optional ByVal objSize As Object = Nothing) As DAO.Field
        Try
            ' Returns the DAO.Field object. Fields_AllowZeroLength and Append_Fields, which
            ' follow, take no arguments, so they work on field state kept between calls, as the
            ' index calls do.
            Return m_objDAO.CreateField(strField, objType, objSize)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Property Fields_AllowZeroLength() As Boolean
        Get
            Return m_objDAO.Fields_AllowZeroLength
        End Get
        Set(ByVal value As Boolean)
            m_objDAO.Fields_AllowZeroLength = value
        End Set
    End Property

    Public Sub Append_Fields()
        Try
            m_objDAO.Append_Fields()
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Delete_Fields(ByVal intDataBase As Integer, ByVal strTable As String, ByVal strField As String)
        Try
            ' Database, table and field are all named, so this needs no earlier CreateField.
            m_objDAO.Delete_Fields(intDataBase, strTable, strField)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The properties from here down to TableDefs_Fields_DefaultValue address one field by three
    ''' keys: database number, table name and field name.
    ''' </summary>
    Public Property TableDefs_Fields_Name(ByVal intDatabase As Integer, ByVal strTable As String, ByVal strField As String) As String
        Get
            Return m_objDAO.TableDefs_Fields_Name(intDatabase, strTable, strField)
        End Get
        Set(ByVal value As String)
            m_objDAO.TableDefs_Fields_Name(intDatabase, strTable, strField) = value
        End Set
    End Property

    Public Property TableDefs_Fields_Size(ByVal intDatabase As Integer, ByVal strTable As String, ByVal strField As String) As Integer
        Get
            Return m_objDAO.TableDefs_Fields_Size(intDatabase, strTable, strField)
        End Get
        Set(ByVal value As Integer)
            m_objDAO.TableDefs_Fields_Size(intDatabase, strTable, strField) = value
        End Set
    End Property

    ''' <summary>
    ''' Type and DefaultValue are read-only, while Size, AllowZeroLength and Required have setters.
    ''' </summary>
    Public ReadOnly Property TableDefs_Fields_Type(ByVal intDatabase As Integer, ByVal strTable As String, ByVal strField As String) As Short
        Get
            Return m_objDAO.TableDefs_Fields_Type(intDatabase, strTable, strField)
        End Get
    End Property

    Public Property TableDefs_Fields_AllowZeroLength(ByVal intDatabase As Integer, ByVal strTable As String, ByVal strField As String) As Boolean
        Get
            Return m_objDAO.TableDefs_Fields_AllowZeroLength(intDatabase, strTable, strField)
        End Get
        Set(ByVal value As Boolean)
            m_objDAO.TableDefs_Fields_AllowZeroLength(intDatabase, strTable, strField) = value
        End Set
    End Property

    Public Property TableDefs_Fields_Required(ByVal intDatabase As Integer, ByVal strTable As String, ByVal strField As String) As Boolean
        Get
            Return m_objDAO.TableDefs_Fields_Required(intDatabase, strTable, strField)
        End Get
        Set(ByVal value As Boolean)
            m_objDAO.TableDefs_Fields_Required(intDatabase, strTable, strField) = value
        End Set
    End Property

    Public ReadOnly Property TableDefs_Fields_DefaultValue(ByVal intDatabase As Integer, ByVal strTable As String, ByVal strField As String) As Object
        Get
            ' Typed Object so that a default of any type, or none, can pass through to COM callers
            ' as a variant.
            Return m_objDAO.TableDefs_Fields_DefaultValue(intDatabase, strTable, strField)
        End Get
    End Property

    Public ReadOnly Property TableDefs_Properties(ByVal intDatabase As Integer, ByVal strTable As String) As DAO.Properties
        Get
            Return m_objDAO.TableDefs_Properties(intDatabase, strTable)
        End Get
    End Property

    Public Function TableDefs_Property_GetValue(ByVal intDatabase As Integer, ByVal strTable As String, ByVal strProperty As String) As Object
        Try
            ' Returns Object so that property values of any type can pass through unchanged.
            Return m_objDAO.TableDefs_Property_GetValue(intDatabase, strTable, strProperty)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function TableDefs_Property_SetValue(ByVal intDatabase As Integer, ByVal strTable As String, ByVal strProperty As String, ByRef objValue As Object) As Boolean
        Try
            ' objValue is declared ByRef and passed on as it is, so if the inner method assigns to
            ' it, the change reaches the caller.
            Return m_objDAO.TableDefs_Property_SetValue(intDatabase, strTable, strProperty, objValue)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function CreateProperty(ByVal intDatabase As Integer, ByVal strTable As String, ByVal strProperty As String, Optional ByVal objType As Object = Nothing, Optional ByVal objValue As Object = Nothing, Optional ByVal objDDL As Object = Nothing) As Boolean
        Try
            ' Type, value and objDDL default to Nothing. Append_Properties, which follows, names a
            ' table but no property, so it relies on what this call left in the inner object.
            Return m_objDAO.CreateProperty(intDatabase, strTable, strProperty, objType, objValue, objDDL)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Sub Append_Properties(ByVal intDatabase As Integer, ByVal strTable As String)
        Try
            m_objDAO.Append_Properties(intDatabase, strTable)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Delete_Properties(ByVal intDataBase As Integer, ByVal strTable As String, ByVal strName As String)
        Try
            m_objDAO.Delete_Properties(intDataBase, strTable, strName)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public ReadOnly Property Database_QueryDefs(ByVal intDatabase As Integer) As DAO.QueryDefs
        Get
            Return m_objDAO.Database_QueryDefs(intDatabase)
        End Get
    End Property

    Public Function CreateQueryDef(ByVal intDataBase As Integer, ByVal strQuery As String, Optional ByVal objSQLText As Object = Nothing) As Boolean
        Try
            ' objSQLText defaults to Nothing when omitted and is forwarded even then.
            Return m_objDAO.CreateQueryDef(intDataBase, strQuery, objSQLText)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Sub Delete_QueryDef(ByVal intDataBase As Integer, ByVal strQuery As String)
        Try
            m_objDAO.Delete_QueryDef(intDataBase, strQuery)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public ReadOnly Property QueryDefs_RecordCount(ByVal intDatabase As Integer, ByVal strQuery As String) As Integer
        Get
            ' Returns an Integer count for a named query, keyed by database number and query name.
            Return m_objDAO.QueryDefs_RecordCount(intDatabase, strQuery)
        End Get
    End Property

    Public ReadOnly Property Database_Containers(ByVal intDatabase As Integer) As DAO.Containers
        Get
            Return m_objDAO.Database_Containers(intDatabase)
        End Get
    End Property

    Public Function OpenRecordset(ByVal intRecordset As Integer, ByVal intDatabase As Integer, ByVal strRecordset As String, Optional ByVal objType As Object = Nothing, Optional ByVal objOptions As Object = Nothing, Optional ByVal objLockEdit As Object = Nothing) As Boolean
        Try
            ' intRecordset is the number that every Recordset_* member and cursor method below
            ' takes. intDatabase is the database it is opened from. The three optional settings
            ' default to Nothing.
            Return m_objDAO.OpenRecordset(intRecordset, intDatabase, strRecordset, objType, objOptions, objLockEdit)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Sub Close_Recordset(ByVal intRecordset As Integer)
        Try
            m_objDAO.Close_Recordset(intRecordset)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public ReadOnly Property Recordset_Type(ByVal intRecordset As Integer) As Short
        Get
            Return m_objDAO.Recordset_Type(intRecordset)
        End Get
    End Property

    Public ReadOnly Property Recordset_Name(ByVal intRecordset As Integer) As String
        Get
            Return m_objDAO.Recordset_Name(intRecordset)
        End Get
    End Property

    ''' <summary>
    ''' In DAO, a table-type recordset needs its Index set before Seek can run. This property and
    ''' Seek_Recordset reach the inner object through the same recordset number.
    ''' </summary>
    Public Property Recordset_Index(ByVal intRecordset As Integer) As String
        Get
            Return m_objDAO.Recordset_Index(intRecordset)
        End Get
        Set(ByVal value As String)
            m_objDAO.Recordset_Index(intRecordset) = value
        End Set
    End Property

    Public ReadOnly Property Recordset_NoMatch(ByVal intRecordset As Integer) As Boolean
        Get
            ' In DAO, NoMatch tells whether the last Seek or Find found no row. Check it after
            ' Seek_Recordset or FindFirst_Recordset and before reading fields.
            Return m_objDAO.Recordset_NoMatch(intRecordset)
        End Get
    End Property

    Public ReadOnly Property Recordset_BOF(ByVal intRecordset As Integer) As Boolean
        Get
            Return m_objDAO.Recordset_BOF(intRecordset)
        End Get
    End Property

    ''' <summary>
    ''' A typical read loop calls MoveFirst_Recordset and then MoveNext_Recordset until this returns
    ''' True. In DAO, an empty recordset reports True for both BOF and EOF.
    ''' </summary>
    Public ReadOnly Property Recordset_EOF(ByVal intRecordset As Integer) As Boolean
        Get
            Return m_objDAO.Recordset_EOF(intRecordset)
        End Get
    End Property

    Public ReadOnly Property Recordset_LastModified(ByVal intRecordset As Integer) As System.Array
        Get
            ' Typed System.Array like Recordset_Bookmark. In DAO, LastModified is the bookmark of
            ' the most recently added or changed row, so it can be assigned to Recordset_Bookmark
            ' after Update_Recordset to move to that row.
            Return m_objDAO.Recordset_LastModified(intRecordset)
        End Get
    End Property

    Public ReadOnly Property Recordset_RecordCount(ByVal intRecordset As Integer) As Integer
        Get
            ' In DAO, RecordCount counts only the rows visited so far on non-table recordsets, so
            ' a full count needs MoveLast_Recordset first.
            Return m_objDAO.Recordset_RecordCount(intRecordset)
        End Get
    End Property

    ''' <summary>
    ''' A value read here is a System.Array that a COM client can store and later assign back to
    ''' return to the same row.
    ''' </summary>
    Public Property Recordset_Bookmark(ByVal intRecordset As Integer) As System.Array
        Get
            Return m_objDAO.Recordset_Bookmark(intRecordset)
        End Get
        Set(ByVal value As System.Array)
            m_objDAO.Recordset_Bookmark(intRecordset) = value
        End Set
    End Property

    Public ReadOnly Property Recordset_Fields(ByVal intRecordset As Integer) As DAO.Fields
        Get
            Return m_objDAO.Recordset_Fields(intRecordset)
        End Get
    End Property

    Public ReadOnly Property Recordset_Fields_FieldSize(ByVal intRecordset As Integer, ByVal strField As String) As Integer
        Get
            ' FieldSize is read-only, while Recordset_Fields_Size below can also be set. Both are
            ' keyed by recordset number and field name.
            Return m_objDAO.Recordset_Fields_FieldSize(intRecordset, strField)
        End Get
    End Property

    Public Property Recordset_Fields_Size(ByVal intRecordset As Integer, ByVal strField As String) As Integer
        Get
            Return m_objDAO.Recordset_Fields_Size(intRecordset, strField)
        End Get
        Set(ByVal value As Integer)
            m_objDAO.Recordset_Fields_Size(intRecordset, strField) = value
        End Set
    End Property

    Public ReadOnly Property Recordset_Fields_Type(ByVal intRecordset As Integer, ByVal strField As String) As Short
        Get
            Return m_objDAO.Recordset_Fields_Type(intRecordset, strField)
        End Get
    End Property

    Public Function Recordset_Field_GetValue(ByVal intRecordset As Integer, ByVal strField As String) As Object
        Try
            Return m_objDAO.Recordset_Field_GetValue(intRecordset, strField)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function Recordset_Field_SetValue(ByVal intRecordset As Integer, ByVal strField As String, ByRef objValue As Object) As Boolean
        Try
            ' Like TableDefs_Property_SetValue, this passes objValue ByRef, so an assignment by
            ' the inner method flows back to the caller.
            Return m_objDAO.Recordset_Field_SetValue(intRecordset, strField, objValue)
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Sub Seek_Recordset(ByVal intRecordset As Integer, ByVal strComparison As String, ByVal objKey1 As Object, Optional ByVal objKey2 As Object = Nothing, Optional ByVal objKey3 As Object = Nothing, Optional ByVal objKey4 As Object = Nothing, Optional ByVal objKey5 As Object = Nothing, Optional ByVal objKey6 As Object = Nothing, Optional ByVal objKey7 As Object = Nothing, Optional ByVal objKey8 As Object = Nothing, Optional ByVal objKey9 As Object = Nothing, Optional ByVal objKey10 As Object = Nothing, Optional ByVal objKey11 As Object = Nothing, Optional ByVal objKey12 As Object = Nothing, Optional ByVal objKey13 As Object = Nothing)
        Try
            ' Takes a comparison string and up to thirteen keys. Omitted keys arrive as Nothing
            ' and are still forwarded, so the inner method must tell unused trailing keys apart
            ' from real ones.
            m_objDAO.Seek_Recordset(intRecordset, strComparison, objKey1, objKey2, objKey3, objKey4, objKey5, objKey6, objKey7, objKey8, objKey9, objKey10, objKey11, objKey12, objKey13)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub MoveFirst_Recordset(ByVal intRecordset As Integer)
        Try
            m_objDAO.MoveFirst_Recordset(intRecordset)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub MoveLast_Recordset(ByVal intRecordset As Integer)
        Try
            m_objDAO.MoveLast_Recordset(intRecordset)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub MoveNext_Recordset(ByVal intRecordset As Integer)
        Try
            m_objDAO.MoveNext_Recordset(intRecordset)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub MovePrevious_Recordset(ByVal intRecordset As Integer)
        Try
            m_objDAO.MovePrevious_Recordset(intRecordset)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub FindFirst_Recordset(ByVal intRecordset As Integer, ByVal strCriterria As String)
        Try
            ' The criteria text is forwarded unchanged, and the parameter name is kept as written.
            m_objDAO.FindFirst_Recordset(intRecordset, strCriterria)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub AddNew_Recordset(ByVal intRecordset As Integer)
        Try
            ' In DAO, AddNew or Edit starts a change, field values are then set, for example
            ' through Recordset_Field_SetValue, and Update_Recordset saves the change. Moving off
            ' the row before the update discards it.
            m_objDAO.AddNew_Recordset(intRecordset)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Edit_Recordset(ByVal intRecordset As Integer)
        Try
            m_objDAO.Edit_Recordset(intRecordset)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public ReadOnly Property Recordset_Updatable(ByVal intRecordset As Integer) As Boolean
        Get
            Return m_objDAO.Recordset_Updatable(intRecordset)
        End Get
    End Property

    Public Sub Update_Recordset(ByVal intRecordset As Integer, Optional ByVal intUpdateType As Integer = 1, Optional ByVal blnForce As Boolean = False)
        Try
            ' When a COM caller omits them, intUpdateType defaults to 1 and blnForce to False, and
            ' both reach the inner call unchanged.
            m_objDAO.Update_Recordset(intRecordset, intUpdateType, blnForce)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Sub Delete_Recordset(ByVal intRecordset As Integer)
        Try
            ' No row argument is taken, so this acts on the recordset's current position at the
            ' time of the call. Move or seek to the target row first.
            m_objDAO.Delete_Recordset(intRecordset)
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
End Namespace
