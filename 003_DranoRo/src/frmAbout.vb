''' <summary>
''' Displays the running assembly's file version in lblVersion when the form loads. Clicking the
''' form body closes it only after IsLoading has been set to False, since the field starts as True.
''' </summary>
Public Class frmAbout
    Public IsLoading As Boolean = True

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblVersion.Text = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileVersion
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Dispose()
    End Sub

    Private Sub frmAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        If IsLoading = False Then Me.Close()
    End Sub
End Class
