Imports System.Data.OleDb

Partial Public Class frmWebiServer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds gs_ConnectString for the chosen database, opens gc_Connection on it and keeps the
    ''' server, catalog, file and password that the web.config update writes. True when the
    ''' database is a VelroVio database, i.e. holds table BQSTable.
    ''' </summary>
    Private Function fp_checkValidDB() As Boolean
        Dim dtSchem As DataTable

        Try
            If chkSQLServer.Checked Then
                fs_ServerName = txtServerName.Text.Trim
                fs_InitialCatalog = cmbDatabaseNames.Text.Trim
                fs_DBPwd = txtSaPwd.Text.Trim
                If chkUseWinAuth.Checked Then
                    gs_ConnectString = "Provider=SQLOLEDB;Data Source=" & fs_ServerName & ";Initial Catalog=" & fs_InitialCatalog & ";Integrated Security = SSPI;"
                Else
                    gs_ConnectString = ff_SqlLoginString(fs_InitialCatalog, fs_DBPwd)
                End If
            Else
                fs_TempDBDir = txtDb_Path.Text.Trim
                fs_DBPwd = ff_GetPwd(fs_TempDBDir)
                gs_ConnectString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & fs_TempDBDir & ";Jet OLEDB:Database Password=" & fs_DBPwd & ";"
            End If

            Call gf_Connection(False)
            Call gf_Connection(True)

            dtSchem = gc_Connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {fs_InitialCatalog, Nothing, "BQSTable", Nothing})
            If dtSchem.Rows.Count > 0 Then Return True
            MessageBox.Show("The selected database is not a VelroVio database.", "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show("An error occured while opening the VelroVio database." & vbCrLf & vbCrLf & "Error:" & ex.Message, "Message", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Return False
    End Function
End Class
