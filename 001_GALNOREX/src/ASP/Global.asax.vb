' Handles the ASP.NET application and session lifecycle events, but only the session end does any
' work: it deletes the BQUsers row that marks this user as online and then clears the session.
Imports GALNOREX
Imports System.Web.SessionState
Imports System.Web
Imports Microsoft.VisualBasic
Imports System.Web.UI
Imports System.Data.SqlClient
Imports System.Web.UI.Page
Imports System.Data.OleDb
Imports System.DBNull

Namespace Global.GALNOREX
Public Class global_asax
    Inherits System.Web.HttpApplication


    Sub Application_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is started
    End Sub

    Sub Application_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the application is ended
    End Sub

    Sub Session_Start(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session is started

    End Sub

    Sub Session_End(ByVal sender As Object, ByVal e As EventArgs)
        ' Fires when the session is ended
        Dim strClientIPAddress As String
        Dim cmd As OleDbCommand
        Dim Conn As OleDbConnection
        Dim strQuery As String

        strClientIPAddress = Session("gs_ClientIPAddress")
        ' A missing or empty client address skips the delete, but the session is still cleared at
        ' the end.
        If strClientIPAddress <> "" Then
            Conn = New OleDbConnection
            cmd = New OleDbCommand
            ' The connection is taken from the session under cnGlobal, and the Finally block
            ' closes it whether or not the delete succeeds.
            Conn = Session("cnGlobal")

            strClientIPAddress = strClientIPAddress.Replace("'", "''")
            Session("gs_ClientIPAddress") = strClientIPAddress

            ' Remove the online status of this user from the database
            strQuery = "DELETE FROM BQUsers " & _
                        "WHERE (BQUsers.Misc1=?) AND (BQUsers.Misc2=?);"

            cmd.Connection = Conn
            cmd.CommandText = strQuery
            ' OleDb matches ? placeholders by position, not by name, so ProdCode must be added
            ' before the client address to bind to Misc1 and Misc2 in that order.
            cmd.Parameters.AddWithValue("@ProdCode", Convert.ToString(Session("ProdCode")))
            cmd.Parameters.AddWithValue("@ClientIPAddress", strClientIPAddress)
            Try
                cmd.ExecuteNonQuery()
            Finally
                Conn.Close()
            End Try


            cmd = Nothing
            Conn = Nothing
        End If

        Session.Clear()

    End Sub
End Class
End Namespace
