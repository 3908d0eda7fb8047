' Windows Forms window whose constructor builds its designer controls and whose disposal releases
' the designer component container before the base form cleans up.
Partial Public Class frmWebiServer
    Inherits System.Windows.Forms.Form

    Private fi_NeedsToUpdateWebSettings As Short = 0
    Private fiFormIsLoaded As Short = 0
    Private fs_connectstring As String
    Private cmd As System.Data.OleDb.OleDbCommand
    Private sSQL As String
    Private li_Value As Short
    Private fs_ServerName As String
    Private fs_InitialCatalog As String
    Private fs_DBPwd As String
    Private fs_TempDBDir As String
    Private fl_NumofEmp As Integer
    Private fs_SettingsPath As String
    Private fb_UsersUpdated As Boolean = False

    ''' <summary>
    ''' InitializeComponent creates the designer controls, so it must run before any of them is
    ''' used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is Nothing when the designer created none, and managed objects are released
        ' only on an explicit Dispose, not from the finalizer.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

End Class
