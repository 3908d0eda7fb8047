Imports System.Data.OleDb

''' <summary>
''' The bill review page class of the larger program: here only the invoice counter that the
''' invoice review calls when the latest numbered invoice is reversed (InvReview.InvoiceUpdates).
''' </summary>
Public Class BReview

    ''' <summary>
    ''' The number after pLastNum, kept as prefix{counter}suffix: "INV{1000}" gives "INV{1001}".
    ''' pLastNum takes the new value; with pSave it is also written to Miscellaneous.pField.
    ''' A number with no {counter} is returned as it is.
    ''' </summary>
    Public Function gf_AutoIncrement(ByRef pLastNum As String, ByVal pField As String, ByVal pSave As Boolean, ByVal pType As String, ByVal pCN As OleDbConnection, ByVal pUserID As String) As String
        Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(pLastNum & "", "\{(\d+)\}")
        If Not m.Success Then Return pLastNum
        pLastNum = pLastNum.Substring(0, m.Index) & "{" & (CLng(m.Groups(1).Value) + 1) & "}" & pLastNum.Substring(m.Index + m.Length)
        If pSave Then
            Dim cmd As New OleDbCommand("UPDATE Miscellaneous SET " & pField & " = ?", pCN)
            cmd.Parameters.AddWithValue("@" & pField, pLastNum)
            cmd.ExecuteNonQuery()
        End If
        Return pLastNum
    End Function

    Public Sub Dispose()
    End Sub
End Class
