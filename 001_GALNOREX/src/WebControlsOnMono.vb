Imports System.Collections.Specialized
Imports System.Web.UI.WebControls

''' <summary>
''' Mono's DataGrid leaves its inner table without an automatic ID, so its rows are numbered one
''' lower than ASP.NET numbers them (the first data row is ctl02, not ctl03). The pages build the
''' names of row controls the ASP.NET way ("gridIR$ctl03$txtInvoiceNo"): web.config maps every
''' asp:DataGrid onto this class, which gives the table its ID first, as ASP.NET does.
''' </summary>
Public Class DataGridNaming
    Inherits DataGrid

    Protected Overrides Function CreateItem(ByVal itemIndex As Integer, ByVal dataSourceIndex As Integer, ByVal itemType As ListItemType) As DataGridItem
        If Controls.Count > 0 Then
            ' Asking for the table's UniqueID gives it the next automatic ID, before any row.
            Dim id As String = Controls(0).UniqueID
        End If
        Return MyBase.CreateItem(itemIndex, dataSourceIndex, itemType)
    End Function
End Class

''' <summary>
''' Mono's multi-select ListBox throws on a post back while it holds no items (the pages fill some
''' lists in the browser); ASP.NET selects nothing then. web.config maps every asp:ListBox onto this.
''' </summary>
Public Class ListBoxPostData
    Inherits ListBox

    Protected Overrides Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As NameValueCollection) As Boolean
        If Items.Count = 0 Then Return False
        Return MyBase.LoadPostData(postDataKey, postCollection)
    End Function
End Class
