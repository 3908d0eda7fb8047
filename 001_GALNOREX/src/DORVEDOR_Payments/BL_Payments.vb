Imports System.Data.OleDb

Namespace BQENUMS
''' <summary>
''' The payment page's lists and totals: clients, projects, invoice numbers, the invoices open for
''' payment, earlier payments, and the retainer and balance figures (TransactionTable, Payment).
''' </summary>
Public Class BL_Payments
    ''' <summary>
    ''' Each query opens its own connection from this string and closes it before returning, so no
    ''' connection is held between calls.
    ''' </summary>
    Private ReadOnly m_ConnectString As String

    Public Property DatabaseType As DORVEDOR_DataBaseType = DORVEDOR_DataBaseType.SQL
    Public Property ShowActiveOnly As Boolean = False
    Public Property RetrieveEmployeeProjectsOnly As Boolean = False
    Public Property RetrieveClientProjects As Boolean = False
    Public Property HidePaidInvoices As Boolean = False
    Public Property EmployeeID As String = String.Empty
    Public Property ClientID As String = String.Empty
    Public Property InvoiceNo As String = String.Empty
    Public Property ProjectID As String = String.Empty
    ''' <summary>
    ''' Chooses the filter: InvoiceFilter narrows by invoice, client or project, and
    ''' RetrievePreviousPayment looks only at whether it is Project.
    ''' </summary>
    Public Property ViewBy As DORVEDOR_ViewBY = DORVEDOR_ViewBY.Client
    Public Property CurrentPage As Integer = 0
    Public Property PageSize As Integer = 0
    ''' <summary>
    ''' Passed as maxRecords to DataAdapter.Fill in GetTable; 0 there means every row is returned.
    ''' </summary>
    Public Property MaximumRecords As Integer = 0

    Public Sub New(ByVal ConnectString As String)
        m_ConnectString = ConnectString
    End Sub

    Public ReadOnly Property GetClients() As DataTable
        Get
            Dim sql As String = "SELECT ClientID, ClientCompany FROM Client"
            ' This is the only condition here, so it can open the WHERE clause itself.
            If ShowActiveOnly Then sql = sql & " WHERE Status = 'Active'"
            Return GetTable(sql & " ORDER BY ClientID")
        End Get
    End Property

    Public ReadOnly Property GetProjects() As DataTable
        Get
            ' WHERE 1 = 1 lets each optional filter below start with AND, whichever of them are
            ' switched on.
            Dim sql As String = "SELECT ProjectID, ProjectName FROM Project WHERE 1 = 1"
            ' OleDb binds ? markers by position, so each value is added in the same order as its
            ' marker is appended to the SQL.
            Dim values As New List(Of Object)
            If ShowActiveOnly Then sql = sql & " AND ProjectStatus = 'Active'"
            If RetrieveClientProjects Then
                sql = sql & " AND ClientID = ?"
                values.Add(ClientID)
            End If
            If RetrieveEmployeeProjectsOnly Then
                sql = sql & " AND EmployeeID = ?"
                values.Add(EmployeeID)
            End If
            Return GetTable(sql & " ORDER BY ProjectID", values.ToArray())
        End Get
    End Property

    Public ReadOnly Property GetInvoiceNumbers() As DataTable
        Get
            Return GetTable("SELECT DISTINCT TransactionInvNum FROM TransactionTable WHERE " & InvoiceRows & " ORDER BY TransactionInvNum")
        End Get
    End Property

    Public ReadOnly Property GetProjectClient() As String
        Get
            ' Appending an empty string makes a project with no row or no client come back as an
            ' empty string.
            Return GetValue("SELECT ClientID FROM Project WHERE ProjectID = ?", ProjectID) & ""
        End Get
    End Property

    ''' <summary>The project's retainer payments less what invoices took from them; 0 without a project.</summary>
    Public ReadOnly Property ProjectRetainerAvailable() As Double
        Get
            If ProjectID = String.Empty Then Return 0
            ' PayRetainer -1 marks retainer payments; the second sum takes back only the part of
            ' applied retainers not charged to the client (CRA). Example: retainers of 500, and
            ' one invoice applying 200 of which CRA is 50, give 500 - 150 = 350 available.
            Return GetNumber("SELECT SUM(Payment.PayAmt) FROM TransactionTable INNER JOIN Payment ON TransactionTable.PayID = Payment.PayID WHERE TransactionTable.ProjectID = ? AND Payment.PayRetainer = -1", ProjectID) _
                - GetNumber("SELECT SUM(InvRetainerAmtApplied - isnull(CRA, 0)) FROM TransactionTable WHERE ProjectID = ? AND InvRetainerAmtApplied <> 0", ProjectID)
        End Get
    End Property

    ''' <summary>The client's retainer payments (project '{CLIENT RETAINER}') less what invoices took from them (CRA).</summary>
    Public ReadOnly Property ClientRetainerAvailable() As Double
        Get
            If ClientID = String.Empty Then Return 0
            ' Client retainers are stored under the project '{CLIENT RETAINER}', and what invoices
            ' drew on them is the CRA column.
            Return GetNumber("SELECT SUM(Payment.PayAmt) FROM TransactionTable INNER JOIN Payment ON TransactionTable.PayID = Payment.PayID WHERE TransactionTable.ClientID = ? AND TransactionTable.ProjectID = '{CLIENT RETAINER}' AND Payment.PayRetainer = -1", ClientID) _
                - GetNumber("SELECT SUM(CRA) FROM TransactionTable WHERE ClientID = ? AND InvRetainerAmtApplied <> 0", ClientID)
        End Get
    End Property

    ''' <summary>What the invoices of the current selection still owe.</summary>
    Public ReadOnly Property NetBalance() As Double
        Get
            Dim values As New List(Of Object)
            ' InvoiceFilter adds its parameter values to the list in the same order as its
            ' markers, so the list fits the WHERE text it returns.
            Dim where As String = InvoiceFilter(values)
            Return GetNumber("SELECT SUM(isnull(TransactionInvBillAmt, 0) - isnull(TransactionPayAmtApplied, 0)) FROM TransactionTable WHERE " & where, values.ToArray())
        End Get
    End Property

    Public Function GetReferences() As DataTable
        Return GetTable("SELECT DISTINCT PayRef FROM Payment WHERE PayRef <> '' ORDER BY PayRef")
    End Function

    Public Function GetMemo() As DataTable
        Return GetTable("SELECT DISTINCT PayMemo FROM Payment WHERE PayMemo <> '' ORDER BY PayMemo")
    End Function

    ''' <summary>One row per invoice (project and invoice number) of the current selection, with what it bills, what was paid and what is left.</summary>
    Public Function RetrievePaymentDetails() As DataTable
        Dim values As New List(Of Object)
        ' Lines are grouped per project and invoice number. The late fee is counted once per group
        ' as its largest value, while late fees received are summed. Example: a line billing 1000
        ' and payment lines applying 400 and 100 give NetBill 1000, Paid 500 and Balance 500.
        ' ForeignBalance repeats the Balance formula.
        Dim sql As String = "SELECT ProjectID, TransactionInvNum, MIN(InvoiceDate) AS InvoiceDate, SUM(isnull(TransactionInvBillAmt, 0)) AS NetBill, " &
            "SUM(isnull(TransactionPayAmtApplied, 0)) AS Paid, SUM(isnull(TransactionInvBillAmt, 0)) - SUM(isnull(TransactionPayAmtApplied, 0)) AS Balance, " &
            "MAX(isnull(LateFeeAmt, 0)) - SUM(isnull(TransactionPayLateFeeRecd, 0)) AS LateFee, SUM(isnull(TransactionInvBillAmt, 0)) - SUM(isnull(TransactionPayAmtApplied, 0)) AS ForeignBalance " &
            "FROM TransactionTable WHERE " & InvoiceFilter(values) & " GROUP BY ProjectID, TransactionInvNum"
        ' HAVING works on the grouped sums, so an invoice is hidden only when its lines together
        ' leave nothing owed, or less than nothing.
        If HidePaidInvoices Then sql = sql & " HAVING SUM(isnull(TransactionInvBillAmt, 0)) - SUM(isnull(TransactionPayAmtApplied, 0)) > 0"
        Return GetTable(sql & " ORDER BY TransactionInvNum, ProjectID", values.ToArray())
    End Function

    ''' <summary>The payment lines (and retainers) of the client, or of the project when ViewBy is Project.</summary>
    Public Function RetrievePreviousPayment() As DataTable
        Dim sql As String = "SELECT TransactionTable.TransactionInvNum, Payment.PayID, Payment.ClientID, Payment.PayDate, Payment.PayAmt, TransactionTable.TransactionPayAmtApplied, " &
            "Payment.PayID AS PrevPayID, Payment.PayRef, Payment.PayMethod, Payment.PayMemo FROM Payment INNER JOIN TransactionTable ON TransactionTable.PayID = Payment.PayID"
        ' Any ViewBy other than Project, Invoice included, lists the client's payments.
        Dim value As String = ClientID
        If ViewBy = DORVEDOR_ViewBY.Project Then
            sql = sql & " WHERE TransactionTable.ProjectID = ?"
            value = ProjectID
        Else
            sql = sql & " WHERE Payment.ClientID = ?"
        End If
        ' Newest payments come first, and lines of the same date are ordered by invoice number.
        Return GetTable(sql & " ORDER BY Payment.PayDate DESC, TransactionTable.TransactionInvNum", value)
    End Function

    ' Invoiced rows: an invoice number other than '0' or empty, not a draft.
    Private Const InvoiceRows As String = "TransactionInvNum <> '0' AND TransactionInvNum <> '' AND (IsDraft = 0 OR IsDraft IS NULL)"

    ''' <summary>
    ''' In Invoice view only the invoice number counts, and client and project are ignored.
    ''' Otherwise the client is added only in Client view and the project whenever one is set.
    ''' Example: ViewBy Project with ProjectID "P1" and ClientID "C1" gives InvoiceRows AND
    ''' ProjectID = ?, with values ["P1"]. With nothing set, all invoiced rows match.
    ''' </summary>
    Private Function InvoiceFilter(ByVal values As List(Of Object)) As String
        Dim where As String = InvoiceRows
        If ViewBy = DORVEDOR_ViewBY.Invoice Then
            where = where & " AND TransactionInvNum = ?"
            values.Add(InvoiceNo)
        Else
            If ViewBy = DORVEDOR_ViewBY.Client AndAlso ClientID <> String.Empty Then
                where = where & " AND ClientID = ?"
                values.Add(ClientID)
            End If
            If ProjectID <> String.Empty Then
                where = where & " AND ProjectID = ?"
                values.Add(ProjectID)
            End If
        End If
        Return where
    End Function

    ''' <summary>
    ''' Returns the filled table named "WS". The Finally closes the connection even when Open or
    ''' Fill throws, and the exception still reaches the caller.
    ''' </summary>
    Private Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Dim cn As New OleDbConnection(m_ConnectString)
        Dim da As New OleDbDataAdapter(sql, cn)
        Dim ds As New DataSet
        For Each v As Object In values
            da.SelectCommand.Parameters.AddWithValue("?", v)
        Next
        Try
            cn.Open()
            ' Start record 0 and MaximumRecords as the row limit.
            da.Fill(ds, 0, MaximumRecords, "WS")
            Return ds.Tables("WS")
        Finally
            cn.Close()
        End Try
    End Function

    ''' <summary>
    ''' SUM over no matching rows yields NULL, which becomes 0 here, so the retainer and balance
    ''' figures are 0 rather than failing.
    ''' </summary>
    Private Function GetNumber(ByVal sql As String, ByVal ParamArray values() As Object) As Double
        ' An array handed to a ParamArray is passed through as the array itself, so the values
        ' arrive one per parameter.
        Dim value As Object = GetValue(sql, values)
        If value Is Nothing OrElse IsDBNull(value) Then Return 0
        Return CDbl(value)
    End Function

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row, or Nothing when there is no row.
    ''' Errors are not caught here, and the connection is closed in Finally.
    ''' </summary>
    Private Function GetValue(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Dim cn As New OleDbConnection(m_ConnectString)
        Dim cmd As New OleDbCommand(sql, cn)
        For Each v As Object In values
            cmd.Parameters.AddWithValue("?", v)
        Next
        Try
            cn.Open()
            GetValue = cmd.ExecuteScalar()
        Finally
            cn.Close()
        End Try
    End Function
End Class
End Namespace
