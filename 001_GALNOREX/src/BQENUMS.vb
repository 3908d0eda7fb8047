''' <summary>The suite's enumerations (also reached under their old name QUADANIA through a project import).</summary>
Namespace BQENUMS

    Public Enum DORVEDOR_Status
        Active
        InActive
        All
    End Enum

    ''' <summary>MSAccess when the data provider is JET.</summary>
    Public Enum DORVEDOR_DataBaseType
        MSAccess
        SQL
    End Enum

    Public Enum DORVEDOR_CallingPage
        TimeCardPage
        ExpenseLogPage
    End Enum

    Public Enum DORVEDOR_TableName
        Projects
        Activities
        Employees
        Vendors
        EmpVen
        Expenses
    End Enum

    Public Enum DORVEDOR_FillGridAS
        Employee
        Activity
        Expense
    End Enum

    Public Enum DORVEDOR_ProjectControlType
        Employee
        Activity
        Expense
    End Enum

    ''' <summary>Stored as a number N that is item N - 1 of the payment page's method list.</summary>
    Public Enum DORVEDOR_PayMethod
        CASH = 1
        Chk = 2
        Credit = 3
        CreditCard = 4
        Debit = 5
        eft = 6
        MoneyOrder = 7
        WriteOff = 8
        Other = 9
        UseRetainer = 10
    End Enum

    Public Enum DORVEDOR_ViewBY
        Client
        Project
        Invoice
    End Enum

    ''' <summary>Employee.CompTimeFreq; an empty value counts as Weekly (1).</summary>
    Public Enum DORVEDOR_CompTimeFrequency
        Daily
        Weekly
        BiWeekly
        SemiMonthly
        Monthly
        Yearly
    End Enum

    Public Enum ApprovalEnum
        NotSubmitted = 0
        Submitted = 1
    End Enum

    ''' <summary>The security module of a part of the suite (gf_GetSecuritySettings).</summary>
    Public Enum DORVEDOR_SubAPP
        Payment = 14
    End Enum

End Namespace

Public Class Parameters
    ''' <summary>ProjectControl.ControlType.</summary>
    Public Enum ControlType
        Employees = 1
        Activities = 2
        Expenses = 3
    End Enum
End Class
