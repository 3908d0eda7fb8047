' Snapshots the displayed text of the page's labor, expense, billing, hour and payment total
' labels into session state, keyed by each label's ID, so the figures outlive the current request.
Imports System.Data.SqlClient

Partial Public Class Project
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each value is stored as the label's display string, not as a parsed number, and each call
    ''' overwrites the previous snapshot under the same keys.
    ''' </summary>
    Private Sub fp_CopySessionVariables()

        Session("lblNetLaborCost") = lblNetLaborCost.Text
        Session("lblExtraLaborCost") = lblExtraLaborCost.Text
        Session("lblTotLbrCostAmt") = lblTotLbrCostAmt.Text

        Session("lblNetLaborBillAmt") = lblNetLaborBillAmt.Text
        Session("lblExtraLaborAmt") = lblExtraLaborAmt.Text
        Session("lblTotLbrBillAmt") = lblTotLbrBillAmt.Text

        Session("lblNonReimbExpCost") = lblNonReimbExpCost.Text
        Session("lblReimbExpCost") = lblReimbExpCost.Text
        Session("lblTotExpCostAmt") = lblTotExpCostAmt.Text
        Session("lblTotalCost") = lblTotalCost.Text
        Session("lblTotExpBillAmt") = lblTotExpBillAmt.Text

        Session("lblTotAmtBillable") = lblTotAmtBillable.Text
        Session("lblTotAmtBilled") = lblTotAmtBilled.Text
        Session("LblTotalAHours") = LblTotalAHours.Text
        Session("LblTotalBHours") = LblTotalBHours.Text

        ' Payment and owed totals are copied last, under the same ID-as-key scheme.
        Session("lblTotAmtPaid") = lblTotAmtPaid.Text
        Session("lblRetainerPaid") = lblRetainerPaid.Text
        Session("lblTotalAmtOwed") = lblTotalAmtOwed.Text

    End Sub

End Class
