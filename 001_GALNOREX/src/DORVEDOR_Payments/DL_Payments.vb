Imports System.Data.OleDb
Imports GALNOREX.BQENUMS

Namespace DORVEDOR_Payments
''' <summary>
''' Writes payments: a TransactionTable line per invoice paid, the Payment row, retainers (a Payment
''' row with PayRetainer -1 and one TransactionTable line under the project, or under
''' '{CLIENT RETAINER}' for the client), and deletes a payment. PayMethod is stored as the hex digit
''' of DORVEDOR_PayMethod (1-9, "A" for Use Retainer).
''' </summary>
Public Class DL_Payments
    Inherits DL_Payment_Variables

    Private ReadOnly m_ConnectString As String
    Public Property ViewBy As DORVEDOR_ViewBY = DORVEDOR_ViewBY.Client
    Public Property ReturnMessage As String = String.Empty

    Public Sub New(ByVal ConnectString As String)
        m_ConnectString = ConnectString
    End Sub

    ''' <summary>
    ''' Whether the project's and the client's retainers cover PayAmtApplied; when they don't,
    ''' PayAmtApplied becomes what is available.
    ''' </summary>
    Public Function CheckRetainer() As Boolean
        Dim bl As New BL_Payments(m_ConnectString)
        bl.ProjectID = m_ProjectID
        bl.ClientID = PaymentClientID()
        m_CurrentPRA = bl.ProjectRetainerAvailable
        m_CurrentCRA = bl.ClientRetainerAvailable
        If m_PayAmtApplied > m_CurrentPRA + m_CurrentCRA Then
            m_PayAmtApplied = m_CurrentPRA + m_CurrentCRA
            Return False
        End If
        Return True
    End Function

    ''' <summary>The retainer taken by invoices so far: the client's (CRA), or the project's when ViewBy is Project.</summary>
    Public Function GetRetainerPaymentApplied() As Double
        If ViewBy = DORVEDOR_ViewBY.Project Then
            Return ToDouble(Execute("SELECT SUM(InvRetainerAmtApplied - isnull(CRA, 0)) FROM TransactionTable WHERE ProjectID = ? AND InvRetainerAmtApplied <> 0", True, m_ProjectID))
        End If
        Return ToDouble(Execute("SELECT SUM(CRA) FROM TransactionTable WHERE ClientID = ? AND InvRetainerAmtApplied <> 0", True, m_ClientID))
    End Function

    ''' <summary>
    ''' The payment line of one invoice (PayID, ProjectID, InvoiceNo, PayDate = the invoice's date,
    ''' PayAmtApplied, PayLateFee). Paid by Use Retainer, the amount comes out of the project's
    ''' retainer first and the rest out of the client's (CRA), as CheckRetainer found them.
    ''' </summary>
    Public Function Save() As Boolean
        Dim retainer As Double = 0, cra As Double = 0
        If PayMethod = DORVEDOR_PayMethod.UseRetainer Then
            retainer = m_PayAmtApplied
            cra = Math.Max(0, retainer - Math.Max(0, m_CurrentPRA))
            m_CurrentPRA -= retainer - cra
            m_CurrentCRA -= cra
        End If
        Return Execute("INSERT INTO TransactionTable (TransactionID, PayID, ProjectID, ClientID, TransactionInvNum, InvoiceDate, TransactionPayAmtApplied, TransactionPayLateFeeRecd, InvRetainerAmtApplied, CRA) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                       False, Guid.NewGuid, m_PayID, m_ProjectID, PaymentClientID(), m_InvoiceNo, m_PayDate, m_PayAmtApplied, m_PayLateFee, retainer, cra) IsNot Nothing
    End Function

    ''' <summary>The Payment row of the lines saved under PayID, for TotalPaid; False when no line was paid.</summary>
    Public Function UpdatePaymentTable() As Boolean
        If m_TotalPaid = 0 Then Return False
        Return InsertPayment(m_PayID, m_TotalPaid, 0)
    End Function

    ''' <summary>
    ''' A retainer of PayAmtApplied: its own Payment row and one TransactionTable line under the
    ''' project, or under '{CLIENT RETAINER}' without one. RetainerOnly False: the unused part of a
    ''' payment (PayRemainder).
    ''' </summary>
    Public Function SaveRetainerTransactionTable(ByVal RetainerOnly As Boolean) As Boolean
        Dim id As Guid = Guid.NewGuid
        Dim project As String = m_ProjectID
        If project = String.Empty Then project = "{CLIENT RETAINER}"
        If Not InsertPayment(id, m_PayAmtApplied, -1, IIf(RetainerOnly, 0, m_PayRemainder)) Then Return False
        Return Execute("INSERT INTO TransactionTable (TransactionID, PayID, ProjectID, ClientID, TransactionInvNum, InvoiceDate) VALUES (?, ?, ?, ?, '0', ?)",
                       False, Guid.NewGuid, id, project, PaymentClientID(), m_PayDate) IsNot Nothing
    End Function

    ''' <summary>
    ''' Deletes the payment PreviousPayId (its lines and its row). A retainer that invoices have
    ''' already drawn on is kept; ReturnMessage then says why.
    ''' </summary>
    Public Sub DeleteP()
        ReturnMessage = String.Empty
        Try
            Dim id As New Guid(m_PrevPayID.Trim("'"c, "{"c, "}"c))
            Dim cn As New OleDbConnection(m_ConnectString)
            Dim cmd As New OleDbCommand("SELECT Payment.PayAmt, TransactionTable.ProjectID, TransactionTable.ClientID FROM Payment INNER JOIN TransactionTable ON TransactionTable.PayID = Payment.PayID WHERE Payment.PayID = ? AND Payment.PayRetainer = -1", cn)
            cmd.Parameters.AddWithValue("?", id)
            Dim bl As New BL_Payments(m_ConnectString)
            Dim amount As Double = 0
            cn.Open()
            Dim dr As OleDbDataReader = cmd.ExecuteReader
            If dr.Read Then
                amount = CDbl(dr("PayAmt"))
                If dr("ProjectID") & "" = "{CLIENT RETAINER}" Then bl.ClientID = dr("ClientID") & "" Else bl.ProjectID = dr("ProjectID") & ""
            End If
            dr.Close()
            cn.Close()
            If amount > 0 AndAlso amount > bl.ProjectRetainerAvailable + bl.ClientRetainerAvailable Then
                ReturnMessage = "This retainer has already been applied to invoices and cannot be deleted."
                Exit Sub
            End If
            Execute("DELETE FROM TransactionTable WHERE PayID = ?", False, id)
            Execute("DELETE FROM Payment WHERE PayID = ?", False, id)
        Catch ex As Exception
            ReturnMessage = ex.Message.Replace("'", "")
        End Try
    End Sub

    Private Function InsertPayment(ByVal id As Guid, ByVal amount As Double, ByVal isRetainer As Short, Optional ByVal remainder As Double = 0) As Boolean
        Return Execute("INSERT INTO Payment (PayID, ClientID, PayDate, PayAmt, PayMethod, PayRef, PayMemo, PayRetainer, PayRemainder, PayModifiedBy) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                       False, id, PaymentClientID(), m_PayDate, amount, Hex(CInt(m_payMethod)), m_PayRef, m_PayMemo, isRetainer, remainder, m_PayModifiedBy) IsNot Nothing
    End Function

    ' The client of the payment: ClientID, or the client of invoice InvoiceNo when none was given.
    Private Function PaymentClientID() As String
        If m_ClientID = String.Empty AndAlso m_InvoiceNo <> String.Empty Then
            m_ClientID = Execute("SELECT MAX(ClientID) FROM TransactionTable WHERE TransactionInvNum = ?", True, m_InvoiceNo) & ""
        End If
        Return m_ClientID
    End Function

    Private Shared Function ToDouble(ByVal value As Object) As Double
        If value Is Nothing OrElse IsDBNull(value) Then Return 0
        Return CDbl(value)
    End Function

    ' Runs a statement: the first value for a query, the count of rows for any other; Nothing when it fails.
    Private Function Execute(ByVal sql As String, ByVal query As Boolean, ByVal ParamArray values() As Object) As Object
        Dim cn As New OleDbConnection(m_ConnectString)
        Dim cmd As New OleDbCommand(sql, cn)
        For Each v As Object In values
            cmd.Parameters.AddWithValue("?", v)
        Next
        Try
            cn.Open()
            If query Then Return cmd.ExecuteScalar()
            Return cmd.ExecuteNonQuery()
        Catch ex As Exception
            ReturnMessage = ex.Message.Replace("'", "")
            Return Nothing
        Finally
            cn.Close()
        End Try
    End Function
End Class
End Namespace
