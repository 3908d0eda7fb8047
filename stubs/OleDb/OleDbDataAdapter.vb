' Stand-in for the OLE DB provider's OleDbDataAdapter and OleDbCommandBuilder
' (System.Data.OleDb, which Mono does not implement): hands on to Npgsql and PostgreSQL.
Imports Npgsql

Namespace Global.System.Data.OleDb

    Public Class OleDbDataAdapter
        Friend ReadOnly Inner As New NpgsqlDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnectionString As String)
            Me.New(selectCommandText, New OleDbConnection(selectConnectionString))
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return Fill(dataSet, 0, 0, srcTable)
        End Function

        Public Function Fill(ByVal dataSet As DataSet, ByVal startRecord As Integer, ByVal maxRecords As Integer, ByVal srcTable As String) As Integer
            Inner.SelectCommand = SelectCommand.ToNpgsql()
            Fill = Inner.Fill(dataSet, startRecord, maxRecords, srcTable)
            SelectCommand.RestoreNames(dataSet.Tables(srcTable))
        End Function

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Inner.SelectCommand = SelectCommand.ToNpgsql()
            Fill = Inner.Fill(dataTable)
            SelectCommand.RestoreNames(dataTable)
        End Function

        ''' <summary>
        ''' Inner gets its SelectCommand only from a Fill call, so unlike OleDbDataAdapter, whose
        ''' command builder works straight from the SelectCommand, an Update before any Fill has no
        ''' query from which to build commands.
        ''' </summary>
        Public Function Update(ByVal dataTable As DataTable) As Integer
            Return Inner.Update(dataTable)
        End Function

        Public Sub Dispose()
            Inner.Dispose()
        End Sub
    End Class

    ' Builds the INSERT, UPDATE and DELETE for the adapter's single-table SELECT.
    Public Class OleDbCommandBuilder
        Private ReadOnly Inner As NpgsqlCommandBuilder

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            Inner = New NpgsqlCommandBuilder(adapter.Inner)
        End Sub
    End Class

End Namespace
