' Stand-in for the OLE DB provider's OleDbConnection (System.Data.OleDb, which Mono does not
' implement): hands on to Npgsql and PostgreSQL.
Imports System.Data.Common
Imports Npgsql

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly Inner As New NpgsqlConnection
        Friend Mapped As String
        Private _open As Boolean
        Private _connectionString As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ' SQLOLEDB keys onto Npgsql's; Provider is ignored. "Integrated Security" connects as the
        ' OS user over the Unix socket (peer authentication); no catalog means the default database.
        Public Property ConnectionString() As String
            Get
                Return _connectionString
            End Get
            Set(ByVal value As String)
                Dim b As New DbConnectionStringBuilder With {.ConnectionString = value}
                Dim n As New NpgsqlConnectionStringBuilder
                If b.ContainsKey("Integrated Security") Then
                    n.Host = "/var/run/postgresql"
                    n.Username = Environment.UserName
                Else
                    n.Host = Key(b, "Data Source")
                    n.Username = Key(b, "User ID")
                    n.Password = Key(b, "Password")
                End If
                n.Database = Key(b, "Initial Catalog")
                If n.Database = "" Then n.Database = "postgres"
                Mapped = n.ToString()
                Inner.ConnectionString = Mapped
                _connectionString = value
            End Set
        End Property

        Private Shared Function Key(ByVal b As DbConnectionStringBuilder, ByVal name As String) As String
            Dim v As Object = Nothing
            If b.TryGetValue(name, v) Then Return CStr(v)
            Return ""
        End Function

        Public ReadOnly Property State() As ConnectionState
            Get
                Return If(_open, ConnectionState.Open, Inner.State)
            End Get
        End Property

        Public ReadOnly Property ServerVersion() As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property

        Public Sub Open()
            Inner.Open()
            _open = True
        End Sub

        Public Sub Close()
            Inner.Close()
            _open = False
        End Sub

        ' Catalogs: CATALOG_NAME of each database. Tables: restrictions catalog, schema, table name,
        ' table type; only catalog and table name are applied, without regard to case as SQL Server
        ' does. PostgreSQL shows one database per connection, so the catalog gets its own.
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            Dim t As New DataTable
            If schema = OleDbSchemaGuid.Catalogs Then
                Using a As New NpgsqlDataAdapter("SELECT datname AS ""CATALOG_NAME"" FROM pg_database WHERE NOT datistemplate ORDER BY 1", Inner)
                    a.Fill(t)
                End Using
                Return t
            End If
            Dim n As New NpgsqlConnectionStringBuilder(Mapped) With {.Database = Nothing}
            For Each r As DataRow In GetOleDbSchemaTable(OleDbSchemaGuid.Catalogs, Nothing).Rows
                If String.Equals(CStr(r(0)), CStr(restrictions(0)), StringComparison.OrdinalIgnoreCase) Then n.Database = CStr(r(0))
            Next
            If n.Database Is Nothing Then Return t
            Using c As New NpgsqlConnection(n.ToString()), a As New NpgsqlDataAdapter("SELECT table_catalog AS ""TABLE_CATALOG"", table_schema AS ""TABLE_SCHEMA"", table_name AS ""TABLE_NAME"", table_type AS ""TABLE_TYPE"" FROM information_schema.tables WHERE lower(table_name) = lower(@t)", c)
                a.SelectCommand.Parameters.AddWithValue("t", CStr(restrictions(2)))
                a.Fill(t)
            End Using
            Return t
        End Function
    End Class

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Catalogs As New Guid("c8b52211-5cf3-11ce-ade5-00aa0044773d")
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

End Namespace
