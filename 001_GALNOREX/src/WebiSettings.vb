Imports System.Data.OleDb
Imports System.Web

''' <summary>The stored counters of the suite's automatic codes, on the session's connection.</summary>
Public Class WebiSettings

    ''' <summary>
    ''' Stores the last code handed out of a kind: "PROJ" (project codes) in the global setting
    ''' MODULE_LAST_PROJECTID, which the Project page's auto-increment reads; the value keeps its
    ''' braces, e.g. "{PROJ1002}".
    ''' </summary>
    Public Sub gp_UpdateInvoiceNum(ByVal pType As String, ByVal pValue As String)
        If pType = "PROJ" Then
            gf_WriteSettings(CType(HttpContext.Current.Session("cnGlobal"), OleDbConnection), "MODULE_LAST_PROJECTID", pValue, False, "")
        End If
    End Sub

End Class
