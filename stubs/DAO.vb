' Stand-in for Microsoft DAO (Jet's COM library): SQLite files through Mono.Data.Sqlite, DAO's field
' types kept in the columns' declared types (TEXT(50), INT, ...). What SQLite's schema can't hold (table
' properties, AllowZeroLength, an index's Primary, Required, IgnoreNulls) lasts only while the Database
' is open, on the TableDef objects that its TableDefs hands out.
Namespace DAO

Public Module Jet
    Friend ReadOnly TypeNames() As String = {"", "BIT", "TINYINT", "SMALLINT", "INT", "CURRENCY", "REAL", "DOUBLE", "DATETIME", "BINARY", "TEXT", "BLOB", "MEMO"}
    Friend ReadOnly TypeSizes() As Integer = {0, 1, 1, 2, 4, 8, 4, 8, 8, 0, 255, 0, 0}
    Friend Const NoRecord = "No current record.", NotSupported = "Operation is not supported for this type of object.", NoEdit = "Update or CancelUpdate without AddNew or Edit."

    Public Sub Fail(Number As Integer, Description As String)
        DBEngine.AllErrors.List.Clear()
        DBEngine.AllErrors.List.Add(New [Error] With {.Number = Number, .Description = Description})
        Throw New System.Runtime.InteropServices.COMException(Description, &H800A0000 Or Number)
    End Sub

    Friend Function Q(name As String) As String
        Return """" & name & """"
    End Function
End Module

Public Class DAOCollection(Of T)
    Implements IEnumerable
    Friend ReadOnly List As New List(Of T)

    Public Function Count() As Integer
        Return List.Count
    End Function

    Default Public ReadOnly Property Item(Index As Object) As T
        Get
            Dim found As T = If(TypeOf Index Is String, Find(Index), If(Index >= 0 AndAlso Index < List.Count, List(Index), Nothing))
            If found Is Nothing Then Fail(3265, "Item not found in this collection.")
            Return found
        End Get
    End Property

    Friend Function Find(Name As String) As T
        Return List.Find(Function(o) String.Equals(CObj(o).Name, Name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Overridable Sub Append(Obj As T)
        List.Add(Obj)
    End Sub

    Public Overridable Sub Delete(Name As String)
        List.Remove(Item(Name))
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return List.GetEnumerator()
    End Function
End Class

Public Class Errors : Inherits DAOCollection(Of [Error]) : End Class
Public Class Databases : Inherits DAOCollection(Of Database) : End Class
Public Class Recordsets : Inherits DAOCollection(Of Recordset) : End Class
Public Class Properties : Inherits DAOCollection(Of [Property]) : End Class
Public Class Containers : Inherits DAOCollection(Of Container) : End Class

Public Class [Error]
    Public Property Number As Integer
    Public Property Description As String
End Class

Public Class Container
    Public Property Name As String
End Class

Public Class [Property]
    Public Property Name As String
    Public Property Type As Object
    Public Property Value As Object
End Class

Public Class DBEngine : Inherits Workspace
    Friend Shared ReadOnly AllErrors As New Errors
    Public Property SystemDB As String
    Public ReadOnly Property Errors As Errors = AllErrors

    Public Function CreateWorkspace(Name As String) As Workspace
        Return New Workspace With {.Name = Name}
    End Function
End Class

Public Class Workspace
    Public Property Name As String
    Public ReadOnly Property Databases As New Databases

    Public Function CreateDatabase(Name As String) As Database
        If File.Exists(Name) Then Fail(3204, "Database already exists.")
        Return New Database(Me, Name, False)
    End Function

    ''' <summary>
    ''' Options is ignored here, whereas DAO opens the file exclusively when Options is True.
    ''' </summary>
    Public Function OpenDatabase(Name As String, Optional Options As Object = False, Optional [ReadOnly] As Object = False) As Database
        If Not File.Exists(Name) Then Fail(3024, "Could not find file '" & Name & "'.")
        Return New Database(Me, Name, CBool([ReadOnly]))
    End Function

    Public Sub BeginTrans()
        Databases.List.ForEach(Sub(db) db.Run("BEGIN"))
    End Sub

    Public Sub CommitTrans()
        Databases.List.ForEach(Sub(db) db.Run("COMMIT"))
    End Sub

    Public Sub Rollback()
        Databases.List.ForEach(Sub(db) db.Run("ROLLBACK"))
    End Sub

    Public Sub Close()
        For Each db In Databases.List.ToArray()
            db.Close()
        Next
    End Sub
End Class

Friend Class Rows
    Friend Names As New List(Of String), Types As New List(Of String), Data As New List(Of Object())
End Class

Public Class Database
    Private ReadOnly m_Workspace As Workspace
    Private ReadOnly m_Connection As SqliteConnection
    Private m_TableDefs As TableDefs
    Friend ReadOnly IsReadOnly As Boolean
    Public ReadOnly Property Name As String
    Public ReadOnly Property Recordsets As New Recordsets
    Public ReadOnly Property Containers As New Containers

    Friend Sub New(ws As Workspace, path As String, ro As Boolean)
        m_Workspace = ws : Name = path : IsReadOnly = ro
        m_Connection = New SqliteConnection("Data Source=" & path & If(ro, ";Read Only=True", ""))
        m_Connection.Open()
        ws.Databases.Append(Me)
        For Each c In {"Databases", "Tables", "Relationships"}
            Containers.Append(New Container With {.Name = c})
        Next
    End Sub

    Private Function Command(sql As String, args() As Object) As SqliteCommand
        Dim cmd As New SqliteCommand(sql, m_Connection)
        For i = 0 To args.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(args(i), DBNull.Value))
        Next
        Return cmd
    End Function

    Friend Function Run(sql As String, ParamArray args() As Object) As Integer
        Try
            Using cmd = Command(sql, args)
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As SqliteException
            Fail(If(ex.Message.Contains("UNIQUE"), 3022, 3000), ex.Message)
        End Try
    End Function

    Friend Function Query(sql As String, ParamArray args() As Object) As Rows
        Query = New Rows
        Try
            Using cmd = Command(sql, args), r = cmd.ExecuteReader()
                For i = 0 To r.FieldCount - 1
                    Query.Names.Add(r.GetName(i))
                    Query.Types.Add(r.GetDataTypeName(i))
                Next
                While r.Read()
                    Dim v(r.FieldCount - 1) As Object
                    r.GetValues(v)
                    Query.Data.Add(v)
                End While
            End Using
        Catch ex As SqliteException
            Fail(3000, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Any SQLite error fails the call here, whereas DAO's Execute without dbFailOnError raises no
    ''' error for rows it could not change.
    ''' </summary>
    Public Sub Execute(Query As String)
        Run(Query)
    End Sub

    Public Function OpenRecordset(Name As String, Optional Type As Object = Nothing) As Recordset
        OpenRecordset = New Recordset(Me, Name, Type)
        Recordsets.Append(OpenRecordset)
    End Function

    Public Function CreateTableDef(Optional Name As Object = Nothing, Optional Attributes As Object = Nothing, Optional SourceTableName As Object = Nothing, Optional Connect As Object = Nothing) As TableDef
        Return New TableDef With {.Name = Name, .Attributes = Attributes, .SourceTableName = SourceTableName, .Connect = Connect}
    End Function

    Public Function CreateQueryDef(Name As String, SQLText As String) As QueryDef
        If Name <> "" Then Run("CREATE VIEW " & Q(Name) & " AS " & SQLText)
        Return New QueryDef With {.Name = Name, .SQL = SQLText}
    End Function

    Public Function TableDefs() As TableDefs
        If m_TableDefs Is Nothing Then
            m_TableDefs = New TableDefs(Me)
            m_TableDefs.Refresh()
        End If
        Return m_TableDefs
    End Function

    Public Function QueryDefs() As QueryDefs
        QueryDefs = New QueryDefs(Me)
        For Each r In Query("SELECT name, sql FROM sqlite_master WHERE type = 'view'").Data
            QueryDefs.List.Add(New QueryDef With {.Name = r(0), .SQL = Mid(r(1), InStr(1, r(1), " AS ", CompareMethod.Text) + 4)})
        Next
    End Function

    Public Sub Close()
        m_Connection.Close()
        m_Workspace.Databases.List.Remove(Me)
    End Sub
End Class

Public Class TableDefs : Inherits DAOCollection(Of TableDef)
    Private ReadOnly m_Database As Database

    Friend Sub New(db As Database)
        m_Database = db
    End Sub

    Public Overrides Sub Append(Obj As TableDef)
        If Find(Obj.Name) IsNot Nothing Then Fail(3010, "Table '" & Obj.Name & "' already exists.")
        m_Database.Run("CREATE TABLE " & Q(Obj.Name) & " (" & Obj.ColumnsSql() & ")")
        Obj.Database = m_Database
        For Each idx In Obj.Indexes.List
            idx.Create(Obj)
        Next
        List.Add(Obj)
    End Sub

    Public Overrides Sub Delete(Name As String)
        Dim td = Item(Name)
        m_Database.Run("DROP TABLE " & Q(td.Name))
        List.Remove(td)
    End Sub

    Public Sub Refresh()
        Dim old = List.ToArray()
        List.Clear()
        For Each r In m_Database.Query("SELECT name FROM sqlite_master WHERE type = 'table' AND substr(name, 1, 7) <> 'sqlite_' ORDER BY name").Data
            List.Add(If(Array.Find(old, Function(t) t.Name = r(0)), New TableDef(m_Database, r(0))))
        Next
    End Sub
End Class

Public Class TableDef
    Friend Database As Database
    Private m_Name As String
    Public Property Attributes As Object
    Public Property SourceTableName As Object
    Public Property Connect As Object
    Public ReadOnly Property Fields As New Fields With {.Owner = Me}
    Public ReadOnly Property Indexes As New Indexes With {.Owner = Me}
    Public ReadOnly Property Properties As New Properties

    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            If Database IsNot Nothing Then Database.Run("ALTER TABLE " & Q(m_Name) & " RENAME TO " & Q(value))
            m_Name = value
        End Set
    End Property

    Public Function CreateField(Optional Name As Object = Nothing, Optional Type As Object = Nothing, Optional Size As Object = Nothing) As Field
        Return New Field(Name, Type, Size)
    End Function

    Public Function CreateIndex(Optional Name As Object = Nothing) As Index
        Return New Index With {.Name = Name}
    End Function

    Public Function CreateProperty(Name As String, Type As Object, Value As Object) As [Property]
        Return New [Property] With {.Name = Name, .Type = Type, .Value = Value}
    End Function

    Friend Function ColumnsSql() As String
        Return String.Join(", ", Fields.List.Select(Function(f) f.Sql()))
    End Function

    Public Sub New()
    End Sub

    Friend Sub New(db As Database, name As String)
        Database = db
        m_Name = name
        For Each r In db.Query("SELECT name, type, ""notnull"", dflt_value FROM pragma_table_info(@p0)", m_Name).Data
            Dim f As New Field(r(0))
            f.Declare(r(1))
            f.m_Required = r(2) <> 0
            f.DefaultValue = If(IsDBNull(r(3)), Nothing, r(3))
            f.Table = Me
            Fields.List.Add(f)
        Next
        For Each r In db.Query("SELECT name, ""unique"" FROM pragma_index_list(@p0) WHERE origin = 'c'", m_Name).Data
            Dim sqlName As String = r(0)
            Dim idx As New Index With {.Name = Mid(sqlName, InStr(sqlName, ".") + 1), .SqlName = sqlName, .Unique = r(1) <> 0}
            For Each c In db.Query("SELECT name FROM pragma_index_info(@p0) ORDER BY seqno", sqlName).Data
                idx.Fields.List.Add(New Field(c(0)))
            Next
            Indexes.List.Add(idx)
        Next
    End Sub

    ' SQLite can't change a column's constraints: the table is made again with its rows and indexes.
    Friend Sub Rebuild()
        Dim t = Q(m_Name), copy = Q(m_Name & "~")
        Database.Run("SAVEPOINT rebuild")
        Try
            Database.Run("CREATE TABLE " & copy & " (" & ColumnsSql() & ")")
            Database.Run("INSERT INTO " & copy & " SELECT * FROM " & t)
            Database.Run("DROP TABLE " & t)
            Database.Run("ALTER TABLE " & copy & " RENAME TO " & t)
            For Each idx In Indexes.List
                idx.Create(Me)
            Next
            Database.Run("RELEASE rebuild")
        Catch
            Database.Run("ROLLBACK TO rebuild")
            Database.Run("RELEASE rebuild")
            Throw
        End Try
    End Sub
End Class

Public Class Fields : Inherits DAOCollection(Of Field)
    Friend Owner As TableDef

    Public Overrides Sub Append(Obj As Field)
        If Owner?.Database IsNot Nothing Then Owner.Database.Run("ALTER TABLE " & Q(Owner.Name) & " ADD COLUMN " & Obj.Sql())
        Obj.Table = Owner
        List.Add(Obj)
    End Sub

    Public Overrides Sub Delete(Name As String)
        Dim f = Item(Name)
        If Owner?.Database IsNot Nothing Then Owner.Database.Run("ALTER TABLE " & Q(Owner.Name) & " DROP COLUMN " & Q(f.Name))
        List.Remove(f)
    End Sub
End Class

Public Class Field
    Friend Table As TableDef, Recordset As Recordset, Ordinal As Integer
    Friend m_Required As Boolean
    Private m_Name As String, m_Size As Integer
    Public Property AllowZeroLength As Boolean
    Public Property DefaultValue As Object
    Public ReadOnly Property Type As Short

    Friend Sub New(name As String, Optional type As Object = Nothing, Optional size As Object = Nothing)
        m_Name = name
        _Type = If(type, 0)
        m_Size = If(size, TypeSizes(_Type))
    End Sub

    Friend Sub [Declare](decl As String)
        Dim p = decl.IndexOf("(")
        _Type = Math.Max(0, Array.IndexOf(TypeNames, If(p < 0, decl, decl.Substring(0, p)).Trim().ToUpper()))
        m_Size = If(p < 0, TypeSizes(_Type), CInt(decl.Substring(p + 1).TrimEnd(")"c)))
    End Sub

    Friend Function Sql() As String
        Return Q(m_Name) & " " & TypeNames(_Type) & If(_Type = 10, "(" & m_Size & ")", "") & If(m_Required, " NOT NULL", "") & If(Len(DefaultValue & "") > 0, " DEFAULT " & DefaultValue, "")
    End Function

    Private Function InFile() As Boolean
        Return Table?.Database IsNot Nothing
    End Function

    Public Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            If InFile Then Table.Database.Run("ALTER TABLE " & Q(Table.Name) & " RENAME COLUMN " & Q(m_Name) & " TO " & Q(value))
            m_Name = value
        End Set
    End Property

    Public Property Size As Integer
        Get
            Return m_Size
        End Get
        Set(value As Integer)
            If InFile OrElse Recordset IsNot Nothing Then Fail(3219, "Invalid operation.")
            m_Size = value
        End Set
    End Property

    Public Property Required As Boolean
        Get
            Return m_Required
        End Get
        Set(value As Boolean)
            m_Required = value
            If InFile Then Table.Rebuild()
        End Set
    End Property

    Public Property Value As Object
        Get
            Return Recordset.GetValue(Ordinal)
        End Get
        Set(value As Object)
            Recordset.SetValue(Ordinal, value)
        End Set
    End Property

    Public Function FieldSize() As Integer
        ' Here this is the length of the value's text, for any field, whereas DAO's FieldSize
        ' gives the size in bytes of a Memo or Long Binary field.
        Return Len(Value & "")
    End Function
End Class

Public Class Indexes : Inherits DAOCollection(Of Index)
    Friend Owner As TableDef

    Public Overrides Sub Append(Obj As Index)
        If Owner.Database IsNot Nothing Then Obj.Create(Owner)
        List.Add(Obj)
    End Sub

    Public Overrides Sub Delete(Name As String)
        Dim idx = Item(Name)
        If Owner.Database IsNot Nothing Then Owner.Database.Run("DROP INDEX " & Q(idx.SqlName))
        List.Remove(idx)
    End Sub
End Class

Public Class Index
    ' SQLite's index names are one per file, Jet's one per table: the file holds "table.index".
    Friend SqlName As String
    Public Property Name As String
    Public Property Primary As Boolean
    Public Property Unique As Boolean
    Public Property Required As Boolean
    Public Property IgnoreNulls As Boolean
    Public ReadOnly Property Fields As New Fields

    Public Function CreateField(Optional Name As Object = Nothing, Optional Type As Object = Nothing, Optional Size As Object = Nothing) As Field
        Return New Field(Name, Type, Size)
    End Function

    Friend Sub Create(td As TableDef)
        SqlName = td.Name & "." & Name
        Unique = Unique Or Primary
        td.Database.Run("CREATE " & If(Unique, "UNIQUE ", "") & "INDEX " & Q(SqlName) & " ON " & Q(td.Name) & " (" & String.Join(", ", Fields.List.Select(Function(f) Q(f.Name))) & ")")
    End Sub
End Class

Public Class QueryDefs : Inherits DAOCollection(Of QueryDef)
    Private ReadOnly m_Database As Database

    Friend Sub New(db As Database)
        m_Database = db
    End Sub

    Public Overrides Sub Delete(Name As String)
        m_Database.Run("DROP VIEW " & Q(Item(Name).Name))
    End Sub
End Class

Public Class QueryDef
    Public Property Name As String
    Public Property SQL As String
End Class

' The rows are read at open and when Index is set; a row's element 0 is its rowid (SQL: its place).
Public Class Recordset
    Private ReadOnly m_Database As Database
    Private ReadOnly m_Table As String
    Private m_Rows As List(Of Object())
    Private m_Position, m_Seen As Integer
    Private m_Deleted, m_Adding As Boolean
    Private m_Buffer() As Object
    Private m_Index As String
    Private m_LastModified As Object
    Public ReadOnly Property Name As String
    Public ReadOnly Property Type As Short
    Public ReadOnly Property Fields As New Fields
    Public ReadOnly Property NoMatch As Boolean

    Friend Sub New(db As Database, source As String, type As Object)
        m_Database = db : Name = source
        m_Table = db.TableDefs.Find(source)?.Name
        Me.Type = If(type, If(m_Table Is Nothing, 2, 1))
        Load("")
    End Sub

    Private Sub Load(orderBy As String)
        Dim isTable = m_Table IsNot Nothing
        Dim r = m_Database.Query(If(isTable, "SELECT rowid, * FROM " & Q(m_Table) & orderBy, If(m_Database.QueryDefs.Find(Name) IsNot Nothing, "SELECT * FROM " & Q(Name), Name)))
        m_Rows = If(isTable, r.Data, r.Data.Select(Function(v, i) New Object() {i}.Concat(v).ToArray()).ToList())
        Dim skip = If(isTable, 1, 0)
        Fields.List.Clear()
        For i = skip To r.Names.Count - 1
            Dim f As New Field(r.Names(i)) With {.Recordset = Me, .Ordinal = i - skip + 1}
            f.Declare(r.Types(i))
            Fields.List.Add(f)
        Next
        MoveTo(0)
    End Sub

    Private Sub MoveTo(p As Integer)
        m_Position = p : m_Deleted = False : m_Buffer = Nothing
        If p >= 0 AndAlso p < m_Rows.Count Then m_Seen = Math.Max(m_Seen, p + 1)
    End Sub

    Private Function Current() As Object()
        If m_Deleted OrElse BOF OrElse EOF Then Fail(3021, NoRecord)
        Return m_Rows(m_Position)
    End Function

    Friend Function GetValue(ordinal As Integer) As Object
        Return If(m_Buffer, Current())(ordinal)
    End Function

    Friend Sub SetValue(ordinal As Integer, value As Object)
        If m_Buffer Is Nothing Then Fail(3020, NoEdit)
        m_Buffer(ordinal) = value
    End Sub

    Public Function BOF() As Boolean
        Return Not m_Deleted AndAlso (m_Position < 0 OrElse m_Rows.Count = 0)
    End Function

    Public Function EOF() As Boolean
        Return Not m_Deleted AndAlso m_Position >= m_Rows.Count
    End Function

    ' A dynaset or snapshot counts the records visited so far.
    Public Function RecordCount() As Integer
        Return If(Type = 1, m_Rows.Count, m_Seen)
    End Function

    Public Function Updatable() As Boolean
        ' A dynaset over a query or view is never updatable here, whereas DAO lets a dynaset over
        ' an updatable query be edited.
        Return m_Table IsNot Nothing AndAlso Type <> 4 AndAlso Not m_Database.IsReadOnly
    End Function

    Public Sub MoveFirst()
        If m_Rows.Count = 0 Then Fail(3021, NoRecord)
        MoveTo(0)
    End Sub

    Public Sub MoveLast()
        If m_Rows.Count = 0 Then Fail(3021, NoRecord)
        MoveTo(m_Rows.Count - 1)
    End Sub

    Public Sub MoveNext()
        If EOF Then Fail(3021, NoRecord)
        MoveTo(m_Position + If(m_Deleted, 0, 1))
    End Sub

    Public Sub MovePrevious()
        If BOF Then Fail(3021, NoRecord)
        MoveTo(m_Position - 1)
    End Sub

    Public Property Bookmark As Byte()
        Get
            Return BitConverter.GetBytes(CLng(Current()(0)))
        End Get
        Set(value As Byte())
            ' A bookmark that matches no row moves to position -1, before the first record, here,
            ' whereas DAO raises a "Not a valid bookmark" error.
            MoveTo(m_Rows.FindIndex(Function(r) CLng(r(0)) = BitConverter.ToInt64(value, 0)))
        End Set
    End Property

    Public Function LastModified() As Byte()
        Return BitConverter.GetBytes(CLng(m_LastModified))
    End Function

    Public Property Index As String
        Get
            Return m_Index
        End Get
        Set(value As String)
            If Type <> 1 Then Fail(3251, NotSupported)
            Dim idx = m_Database.TableDefs(m_Table).Indexes(value)
            m_Index = idx.Name
            Load(" ORDER BY " & String.Join(", ", idx.Fields.List.Select(Function(f) Q(f.Name))))
        End Set
    End Property

    ' The first record (for "<", "<=" the last) in the index's order whose keys compare so.
    Public Sub Seek(Comparison As String, ParamArray Keys() As Object)
        If Type <> 1 OrElse m_Index Is Nothing Then Fail(3251, NotSupported)
        Dim given = Keys.TakeWhile(Function(k) k IsNot Nothing).ToArray()
        Dim cols = m_Database.TableDefs(m_Table).Indexes(m_Index).Fields.List.Take(given.Length).Select(Function(f) Q(f.Name))
        Dim order = String.Join(", ", cols.Select(Function(c) c & If(Comparison.StartsWith("<"), " DESC", "")))
        Dim hit = m_Database.Query("SELECT rowid FROM " & Q(m_Table) & " WHERE (" & String.Join(", ", cols) & ") " & Comparison & " (" & String.Join(", ", given.Select(Function(k, i) "@p" & i)) & ") ORDER BY " & order & " LIMIT 1", given).Data
        Found(If(hit.Count = 0, -1, m_Rows.FindIndex(Function(r) r(0) = hit(0)(0))))
    End Sub

    Public Sub FindFirst(Criteria As String)
        Dim sql = "SELECT 1 FROM (SELECT " & String.Join(", ", Fields.List.Select(Function(f, i) "@p" & i & " AS " & Q(f.Name))) & ") WHERE " & Criteria
        Found(m_Rows.FindIndex(Function(r) m_Database.Query(sql, r.Skip(1).ToArray()).Data.Count > 0))
    End Sub

    Private Sub Found(p As Integer)
        _NoMatch = p < 0
        If Not NoMatch Then MoveTo(p)
    End Sub

    Public Sub AddNew()
        StartEdit(New Object(Fields.Count) {}, True)
    End Sub

    Public Sub Edit()
        StartEdit(Current().Clone(), False)
    End Sub

    Private Sub StartEdit(buffer() As Object, adding As Boolean)
        If Not Updatable Then Fail(3027, "Cannot update. Database or object is read-only.")
        m_Buffer = buffer
        m_Adding = adding
    End Sub

    Public Sub Update()
        If m_Buffer Is Nothing Then Fail(3020, NoEdit)
        Dim cols = Enumerable.Range(1, Fields.Count).Where(Function(c) m_Buffer(c) IsNot Nothing).ToList()
        Dim names = "(" & String.Join(", ", cols.Select(Function(c) Q(Fields.List(c - 1).Name))) & ")"
        Dim params = "(" & String.Join(", ", cols.Select(Function(c, i) "@p" & i)) & ")"
        Dim args = cols.Select(Function(c) m_Buffer(c)).ToList()
        Dim id = If(m_Adding, Nothing, m_Rows(m_Position)(0))
        If m_Adding Then
            m_Database.Run("INSERT INTO " & Q(m_Table) & If(cols.Count = 0, " DEFAULT VALUES", names & " VALUES " & params), args.ToArray())
            id = m_Database.Query("SELECT last_insert_rowid()").Data(0)(0)
        Else
            args.Add(id)
            m_Database.Run("UPDATE " & Q(m_Table) & " SET " & names & " = " & params & " WHERE rowid = @p" & cols.Count, args.ToArray())
        End If
        Dim row = m_Database.Query("SELECT rowid, * FROM " & Q(m_Table) & " WHERE rowid = @p0", id).Data(0)
        If m_Adding Then m_Rows.Add(row) Else m_Rows(m_Position) = row
        m_LastModified = id
        m_Buffer = Nothing
    End Sub

    Public Sub Delete()
        StartEdit(Nothing, False)
        m_Database.Run("DELETE FROM " & Q(m_Table) & " WHERE rowid = @p0", Current()(0))
        m_Rows.RemoveAt(m_Position)
        m_Deleted = True
    End Sub

    Public Sub Close()
        ' The recordset only leaves its collection and keeps working after this, whereas DAO
        ' raises an error when a closed Recordset is used.
        m_Database.Recordsets.List.Remove(Me)
    End Sub
End Class

End Namespace
