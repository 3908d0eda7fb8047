Namespace ProjectControl2
Partial Class Project_ProjectControl2

    ''' <summary>
    ''' Session("PCSecurity"): the flags of the project-control security module (31) as bytes —
    ''' 0 use the page, 1 update and delete, 2 add new. With security on, a flag the stored string
    ''' does not reach counts as denied, as on the other pages; with security off all are allowed.
    ''' </summary>
    Private Sub fp_GetPCSecurity(ByVal UID As String)
        Dim PCSecurity() As Byte = {1, 1, 1, 1, 1}
        If Session("gb_SecurityOn") = True Then
            Dim s As String = gf_GetSecuritySettings(31, UID, Session("cnGlobal"), True)
            If Left(s, 1) = "|" Then s = Mid(s, 2, s.Length - 2)
            Dim flags() As String = s.Split("|"c)
            For i As Integer = 0 To PCSecurity.Length - 1
                If i >= flags.Length OrElse flags(i) <> "1" Then PCSecurity(i) = 0
            Next
        End If
        Session("PCSecurity") = PCSecurity
    End Sub

End Class
End Namespace
