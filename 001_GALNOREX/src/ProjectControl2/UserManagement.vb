Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>Grid helpers of the management pages.</summary>
Public Class UserManagement

    ''' <summary>
    ''' Ticks each grid row's check box (ID pCheckBoxID, else the first check box of cell
    ''' pCheckBoxCell) whose table row, counted from pFirstRow, holds pCheckedValue in pColumnName.
    ''' </summary>
    Public Sub fp_BindGridCheckBox(ByVal pTable As DataTable, ByVal pGrid As DataGrid, ByVal pCheckBoxID As String, ByVal pColumnName As String, _
                                   ByVal pFirstRow As Short, ByVal pPage As Page, ByVal pCheckBoxCell As Integer, ByVal pCheckedValue As Integer)
        For Each item As DataGridItem In pGrid.Items
            Dim cb As CheckBox = CType(item.FindControl(pCheckBoxID), CheckBox)
            If cb Is Nothing Then cb = item.Cells(pCheckBoxCell).Controls.OfType(Of CheckBox)().FirstOrDefault()
            Dim value As Object = pTable.Rows(pFirstRow + item.ItemIndex)(pColumnName)
            If cb IsNot Nothing Then cb.Checked = Not IsDBNull(value) AndAlso CInt(value) = pCheckedValue
        Next
    End Sub

End Class
