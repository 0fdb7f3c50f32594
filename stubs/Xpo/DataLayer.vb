' Stand-in for the XPO object-relational library: connection strings, data layers and the SQL they
' run (namespaces DevExpress.Xpo and DevExpress.Xpo.DB). SQL Server strings go through
' System.Data.SqlClient, MySQL strings through the MySqlConnector package.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports DevExpress.Xpo.DB
Imports DevExpress.Xpo.Metadata

Namespace DevExpress.Xpo.DB

    ''' <summary>SchemaOnly: missing tables and columns of a class are created on its first use. None: nothing is changed.</summary>
    Public Enum AutoCreateOption
        ''' <summary>
        ''' Only two of XPO's options are defined here. XPO also has DatabaseAndSchema and
        ''' SchemaAlreadyExists, and with this stub a database that does not exist is never created.
        ''' </summary>
        SchemaOnly
        None
    End Enum

    Public Enum SortingDirection
        Ascending
        Descending
    End Enum

    ''' <summary>A place data is kept in (a data layer is one).</summary>
    Public Interface IDataStore
        ''' <summary>
        ''' XPO's IDataStore also declares SelectData, ModifyData and UpdateSchema. In this stub the
        ''' interface only reports the creation option.
        ''' </summary>
        ReadOnly Property AutoCreateOption As AutoCreateOption
    End Interface

    ''' <summary>The result sets of a query.</summary>
    Public Class SelectedData
        Public ReadOnly Property ResultSet As SelectStatementResult()
        Public Sub New(ParamArray resultSet As SelectStatementResult())
            Me.ResultSet = resultSet
        End Sub
    End Class

    Public Class SelectStatementResult
        Public ReadOnly Property Rows As SelectStatementResultRow()
        Public Sub New(rows As IEnumerable(Of Object()))
            Me.Rows = rows.Select(Function(r) New SelectStatementResultRow(r)).ToArray()
        End Sub
    End Class

    ''' <summary>One row; NULL reads as Nothing.</summary>
    Public Class SelectStatementResultRow
        Public ReadOnly Property Values As Object()
        Public Sub New(values As Object())
            Me.Values = values.Select(Function(v) If(TypeOf v Is DBNull, Nothing, v)).ToArray()
        End Sub
    End Class

    Public NotInheritable Class MSSqlConnectionProvider
        Public Const XpoProviderTypeString As String = "MSSqlServer"
        Public Shared Function GetConnectionString(server As String, userId As String, password As String, database As String) As String
            Return String.Format("XpoProvider={0};data source={1};user id={2};password={3};initial catalog={4};Persist Security Info=true", XpoProviderTypeString, server, userId, password, database)
        End Function
    End Class

    Public NotInheritable Class MySqlConnectionProvider
        Public Const XpoProviderTypeString As String = "MySql"
        ''' <summary>A server given as host:port is split into server and port.</summary>
        Public Shared Function GetConnectionString(server As String, userId As String, password As String, database As String) As String
            Dim hostPort = If(server, "").Split(":"c)
            Dim port = If(hostPort.Length = 2, ";port=" & hostPort(1), "")
            Return String.Format("XpoProvider={0};server={1}{2};user id={3};password={4};database={5};persist security info=true", XpoProviderTypeString, hostPort(0), port, userId, password, database)
        End Function
    End Class

End Namespace

Namespace DevExpress.Xpo

    ''' <summary>Where sessions load and save objects.</summary>
    Public Interface IDataLayer
        Inherits IDisposable
        ReadOnly Property Dictionary As ReflectionDictionary
    End Interface

    Public NotInheritable Class XpoDefault
        Public Shared Property DataLayer As IDataLayer
        Public Shared Property Session As Session

        Public Shared Function GetDataLayer(connectionString As String, autoCreateOption As AutoCreateOption) As IDataLayer
            Return New SqlDataLayer(connectionString, New ReflectionDictionary(), autoCreateOption)
        End Function

        Public Shared Function GetDataLayer(connectionString As String, dictionary As ReflectionDictionary, autoCreateOption As AutoCreateOption) As IDataLayer
            Return New SqlDataLayer(connectionString, dictionary, autoCreateOption)
        End Function

        Public Shared Function GetConnectionProvider(connectionString As String, autoCreateOption As AutoCreateOption) As IDataStore
            Return New SqlDataLayer(connectionString, New ReflectionDictionary(), autoCreateOption)
        End Function

        Public Shared Function GetConnectionProvider(connectionString As String, autoCreateOption As AutoCreateOption, ByRef objectsToDisposeOnDisconnect As IDisposable()) As IDataStore
            Dim layer As New SqlDataLayer(connectionString, New ReflectionDictionary(), autoCreateOption)
            objectsToDisposeOnDisconnect = New IDisposable() {layer}
            Return layer
        End Function
    End Class

    ''' <summary>Rows read by a query: column names and types, then the values.</summary>
    Friend Class RowSet
        Friend Names As String()
        Friend Types As Type()
        Friend ReadOnly Rows As New List(Of Object())

        Friend Function IndexOf(column As String) As Integer
            Return Array.FindIndex(Names, Function(n) String.Equals(n, column, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ''' <summary>
    ''' A data layer over one database. The connection string's XpoProvider part picks the client
    ''' (MSSqlServer, the default, or MySql) and is taken out before the string is handed on.
    ''' Every value goes as a parameter @p0, @p1...
    ''' </summary>
    Friend Class SqlDataLayer
        Implements IDataLayer, IDataStore

        Friend ReadOnly IsMySql As Boolean
        Private ReadOnly _connectionString As String
        Private ReadOnly _dictionary As ReflectionDictionary
        Private ReadOnly _option As AutoCreateOption
        Private ReadOnly _checked As New HashSet(Of Type)

        Friend Sub New(connectionString As String, dictionary As ReflectionDictionary, autoCreateOption As AutoCreateOption)
            Dim parts = connectionString.Split(";"c).Where(Function(p) p.Trim() <> "").ToList()
            Dim provider = parts.FirstOrDefault(Function(p) p.Split("="c)(0).Trim().Equals("XpoProvider", StringComparison.OrdinalIgnoreCase))
            If provider IsNot Nothing Then
                parts.Remove(provider)
                IsMySql = provider.Split("="c)(1).Trim().Equals(MySqlConnectionProvider.XpoProviderTypeString, StringComparison.OrdinalIgnoreCase)
            End If
            _connectionString = String.Join(";", parts)
            _dictionary = dictionary
            _option = autoCreateOption
            ' Connects once as it is made, so a server that cannot be reached fails here.
            Using cn = Connection()
                cn.Open()
            End Using
        End Sub

        Private Function Connection() As DbConnection
            Return If(IsMySql, DirectCast(New MySqlConnector.MySqlConnection(_connectionString), DbConnection), New SqlConnection(_connectionString))
        End Function

        Public ReadOnly Property Dictionary As ReflectionDictionary Implements IDataLayer.Dictionary
            Get
                Return _dictionary
            End Get
        End Property

        Public ReadOnly Property AutoCreateOption As AutoCreateOption Implements IDataStore.AutoCreateOption
            Get
                Return _option
            End Get
        End Property

        ''' <summary>
        ''' This body is empty because every command here opens and closes its own connection. XPO's
        ''' data layer, in contrast, disposes its connection provider and that provider's
        ''' connection.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Friend Function Q(name As String) As String
            Return If(IsMySql, "`" & name & "`", "[" & name & "]")
        End Function

        Friend ReadOnly Property IdentitySelect As String
            Get
                Return If(IsMySql, "; SELECT LAST_INSERT_ID()", "; SELECT SCOPE_IDENTITY()")
            End Get
        End Property

        Private Function Run(Of R)(sql As String, names As IList(Of String), values As IList(Of Object), action As Func(Of DbCommand, R)) As R
            Trace.WriteLine(sql, "XPO")
            Using cn = Connection()
                cn.Open()
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = sql
                    For i = 0 To If(values Is Nothing, 0, values.Count) - 1
                        Dim p = cmd.CreateParameter()
                        p.ParameterName = If(names Is Nothing, "@p" & i, If(names(i).StartsWith("@") OrElse names(i).StartsWith("?"), names(i), "@" & names(i)))
                        p.Value = DbValues.ToDb(values(i))
                        cmd.Parameters.Add(p)
                    Next
                    Return action(cmd)
                End Using
            End Using
        End Function

        Friend Function Scalar(sql As String, Optional names As IList(Of String) = Nothing, Optional values As IList(Of Object) = Nothing) As Object
            Dim v = Run(sql, names, values, Function(c) c.ExecuteScalar())
            Return If(TypeOf v Is DBNull, Nothing, v)
        End Function

        Friend Function NonQuery(sql As String, Optional names As IList(Of String) = Nothing, Optional values As IList(Of Object) = Nothing) As Integer
            Return Run(sql, names, values, Function(c) c.ExecuteNonQuery())
        End Function

        Friend Function Read(sql As String, Optional names As IList(Of String) = Nothing, Optional values As IList(Of Object) = Nothing) As RowSet
            Return Run(sql, names, values,
                Function(c)
                    Dim rs As New RowSet()
                    Using rd = c.ExecuteReader()
                        rs.Names = Enumerable.Range(0, rd.FieldCount).Select(Function(i) rd.GetName(i)).ToArray()
                        rs.Types = Enumerable.Range(0, rd.FieldCount).Select(Function(i) rd.GetFieldType(i)).ToArray()
                        While rd.Read()
                            Dim row(rd.FieldCount - 1) As Object
                            rd.GetValues(row)
                            rs.Rows.Add(row)
                        End While
                    End Using
                    Return rs
                End Function)
        End Function

        ''' <summary>With SchemaOnly, creates the class's table or adds its missing columns, once per class.</summary>
        Friend Sub EnsureTable(ci As XPClassInfo)
            If _option = AutoCreateOption.None OrElse Not ci.IsPersistent Then Return
            SyncLock _checked
                If Not _checked.Add(ci.ClassType) Then Return
            End SyncLock
            Try
                Dim existing As String() = Nothing
                Try
                    existing = Read("SELECT * FROM " & Q(ci.TableName) & " WHERE 1=0").Names
                Catch ex As DbException
                End Try
                If existing Is Nothing Then
                    Dim defs = ci.Columns.Select(Function(c) Q(c.Name) & " " & ColumnType(c) &
                        If(ci.IsIdentity AndAlso c.Owner.IsKey, If(IsMySql, " NOT NULL AUTO_INCREMENT PRIMARY KEY", " IDENTITY(1,1) NOT NULL PRIMARY KEY"), If(c.Owner.IsKey, " NOT NULL", " NULL"))).ToList()
                    If Not ci.IsIdentity AndAlso ci.KeyProperty IsNot Nothing Then defs.Add("PRIMARY KEY (" & String.Join(", ", ci.KeyProperty.Columns.Select(Function(c) Q(c.Name))) & ")")
                    NonQuery("CREATE TABLE " & Q(ci.TableName) & " (" & String.Join(", ", defs) & ")")
                Else
                    For Each c In ci.Columns.Where(Function(col) Not existing.Contains(col.Name, StringComparer.OrdinalIgnoreCase))
                        NonQuery("ALTER TABLE " & Q(ci.TableName) & " ADD " & Q(c.Name) & " " & ColumnType(c) & " NULL")
                    Next
                End If
            Catch
                SyncLock _checked
                    _checked.Remove(ci.ClassType)
                End SyncLock
                Throw
            End Try
        End Sub

        Private Shared ReadOnly TypeNames As New Dictionary(Of Type, String()) From {
            {GetType(Boolean), {"bit", "tinyint(1)"}}, {GetType(Byte), {"tinyint", "tinyint unsigned"}},
            {GetType(SByte), {"smallint", "tinyint"}}, {GetType(Short), {"smallint", "smallint"}},
            {GetType(UShort), {"int", "smallint unsigned"}}, {GetType(Integer), {"int", "int"}},
            {GetType(UInteger), {"bigint", "int unsigned"}}, {GetType(Long), {"bigint", "bigint"}},
            {GetType(ULong), {"bigint", "bigint unsigned"}}, {GetType(Single), {"float", "float"}},
            {GetType(Double), {"float", "double"}}, {GetType(Decimal), {"money", "decimal(19,4)"}},
            {GetType(DateTime), {"datetime", "datetime"}}, {GetType(Guid), {"uniqueidentifier", "char(36)"}},
            {GetType(Byte()), {"varbinary(max)", "longblob"}}}

        ''' <summary>The column type written when a column is created (a DbType attribute wins).</summary>
        Friend Function ColumnType(c As XPColumn) As String
            If c.DbTypeName IsNot Nothing Then Return c.DbTypeName
            Dim t = c.ValueType
            If t.IsSubclassOf(GetType(PersistentBase)) Then t = XPClassInfo.GetInfo(t).KeyColumnType
            t = If(Nullable.GetUnderlyingType(t), t)
            If t.IsEnum Then t = GetType(Integer)
            Dim names As String() = Nothing
            If TypeNames.TryGetValue(t, names) Then Return names(If(IsMySql, 1, 0))
            Dim size = If(t Is GetType(Char), 1, c.Size)
            If size <= 0 OrElse size > 4000 Then Return If(IsMySql, "longtext", "nvarchar(max)")
            Return If(IsMySql, "varchar(" & size & ")", "nvarchar(" & size & ")")
        End Function
    End Class

End Namespace
