' Stand-in for the OLE DB provider's OleDbCommand and its parameters (System.Data.OleDb, which
' Mono does not implement): hands on to Npgsql and PostgreSQL.
Imports System.Text.RegularExpressions
Imports Npgsql
Imports NpgsqlTypes

Namespace Global.System.Data.OleDb

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property CommandType As CommandType = CommandType.Text
        Public Property CommandTimeout As Integer = 30
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        ' The SQL as SQL Server takes it, made into PostgreSQL's: "?" becomes @p1, @p2... bound by
        ' position; [name] loses its brackets; SELECT TOP n becomes LIMIT n; CONVERT(type, x)
        ' becomes CAST(x AS type); UPDATE t SET t.col = becomes SET col =; a column compared with ''
        ' in a WHERE is compared as text (a GUID column then never equals ''). Strings go untyped, so
        ' PostgreSQL reads them as the column's type. While a reader (or another request) holds the
        ' connection, the command gets one of its own, as SQLOLEDB does.
        Friend Function ToNpgsql() As NpgsqlCommand
            Dim n As Integer = 0
            Dim s As String = Regex.Replace(CommandText, "'[^']*'|\?|\[([^\]]*)\]", Function(m) If(m.Value = "?", "@p" & Threading.Interlocked.Increment(n), If(m.Value.StartsWith("'"), m.Value, m.Groups(1).Value)))
            s = Regex.Replace(s, "^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s+(\d+)\s+(.*?)[\s;]*$", "$1$3 LIMIT $2", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            s = Regex.Replace(s, "\bCONVERT\s*\(\s*(\w+(?:\s*\(\s*\d+\s*\))?)\s*,\s*([^()]*?)\s*\)", "CAST($2 AS $1)", RegexOptions.IgnoreCase)
            s = Regex.Replace(s, "^(\s*UPDATE\s+(\w+)\s+SET\s)(.*?)(?=\bWHERE\b|$)", Function(m) m.Groups(1).Value & Regex.Replace(m.Groups(3).Value, "\b" & m.Groups(2).Value & "\.(?=\w+\s*=)", "", RegexOptions.IgnoreCase), RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            s = Regex.Replace(s, "(?<=\bWHERE\b.*)\b([\w.]+)\s*(=|<>)\s*''(?!')", "CAST($1 AS text) $2 ''", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim c As New NpgsqlCommand(s, Connection.Inner) With {.CommandTimeout = CommandTimeout}
            If (Connection.Inner.FullState And (ConnectionState.Executing Or ConnectionState.Fetching)) <> 0 Then c.Connection = New NpgsqlConnection(Connection.Mapped)
            For Each v As Object In Parameters
                Dim p As New NpgsqlParameter("p" & (c.Parameters.Count + 1), If(v, DBNull.Value))
                If TypeOf v Is String OrElse v Is Nothing OrElse v Is DBNull.Value Then p.NpgsqlDbType = NpgsqlDbType.Unknown
                c.Parameters.Add(p)
            Next
            Return c
        End Function

        ' PostgreSQL gives unquoted names in lower case: each column takes the spelling that the
        ' SQL text gives it, where the text names it.
        Friend Sub RestoreNames(ByVal t As DataTable)
            For Each col As DataColumn In t.Columns
                Dim m As Match = Regex.Match(CommandText, "\b" & Regex.Escape(col.ColumnName) & "\b", RegexOptions.IgnoreCase)
                If m.Success Then col.ColumnName = m.Value
            Next
        End Sub

        Public Function ExecuteReader(Optional ByVal behavior As CommandBehavior = CommandBehavior.Default) As OleDbDataReader
            Dim c As NpgsqlCommand = ToNpgsql()
            ' Each command gives its server connection back to the pool when done (an open
            ' OleDbConnection kept in a Session would else hold one of PostgreSQL's few slots);
            ' the next command on the still open OleDbConnection takes one again.
            If c.Connection.State = ConnectionState.Closed AndAlso (c.Connection IsNot Connection.Inner OrElse Connection.State = ConnectionState.Open) Then c.Connection.Open()
            Return New OleDbDataReader(c.ExecuteReader(behavior Or CommandBehavior.CloseConnection))
        End Function

        Public Function ExecuteScalar() As Object
            Using r As NpgsqlDataReader = ExecuteReader().Inner
                If r.Read() Then Return r(0)
                Return Nothing
            End Using
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using r As NpgsqlDataReader = ExecuteReader().Inner
                r.Close()
                Return r.RecordsAffected
            End Using
        End Function

        ' Commands run to the end when called, so there is nothing to cancel.
        Public Sub Cancel()
        End Sub

        Public Sub Dispose()
        End Sub
    End Class

    ' Values are bound by their order of addition, as OLE DB does; the names are not used.
    Public Class OleDbParameterCollection
        Inherits List(Of Object)

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Add(value)
        End Sub
    End Class

End Namespace
