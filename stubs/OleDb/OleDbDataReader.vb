' Stand-in for the OLE DB provider's OleDbDataReader (System.Data.OleDb, which Mono does not
' implement): hands on to Npgsql and PostgreSQL.
Imports Npgsql

Namespace Global.System.Data.OleDb

    Public Class OleDbDataReader
        Friend ReadOnly Inner As NpgsqlDataReader

        Friend Sub New(ByVal reader As NpgsqlDataReader)
            Inner = reader
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Inner(name)
            End Get
        End Property

        Public ReadOnly Property IsClosed() As Boolean
            Get
                Return Inner.IsClosed
            End Get
        End Property

        Public ReadOnly Property HasRows() As Boolean
            Get
                Return Inner.HasRows
            End Get
        End Property

        Public Function Read() As Boolean
            Return Inner.Read()
        End Function

        Public Sub Close()
            Inner.Close()
        End Sub
    End Class

End Namespace
