' Holds the fields of one payment record as settable properties, with defaults that apply until a
' caller assigns values. Every property is a plain pass-through to a Protected field except
' PreviousPayId. Its setter wraps the text in quote characters chosen by DatabaseType at the
' moment of assignment, so DatabaseType has to be set first. No setter validates input or keeps
' another field in step, so totals, applied amount and remainder agree only if callers set them
' so. Subclasses can read and write the fields directly, which bypasses the PreviousPayId quoting.
Imports System.Web
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Math
Imports GALNOREX.DORVEDOR_DependingVariables
Imports GALNOREX.DORVEDOR_ClientVariables
Imports GALNOREX.ClientInfo
Imports GALNOREX.Webforms
Imports GALNOREX.BQENUMS


Namespace DORVEDOR_Payments
Public Class DL_Payment_Variables

    ''' <summary>
    ''' Stays Guid.Empty until PayID is assigned, so an empty Guid marks an instance whose PayID was
    ''' never set.
    ''' </summary>
    Protected m_PayID As Guid = System.Guid.Empty
    ''' <summary>
    ''' Holds the already-quoted text produced by the PreviousPayId setter; only the empty default
    ''' is stored unquoted.
    ''' </summary>
    Protected m_PrevPayID As String = String.Empty

    ''' <summary>
    ''' Now.Date takes the date at construction with the time part at midnight, so instances built
    ''' on different days get different defaults.
    ''' </summary>
    Protected m_PayDate As Date = Now.Date
    Protected m_PayAmtApplied As Double = 0
    Protected m_TotalPaid As Double = 0
    Protected m_PayRemainder As Double = 0
    Protected m_PayRef As String = String.Empty
    Protected m_PayMemo As String = String.Empty
    Protected m_PayRetainer As Double = 0
    Protected m_payMethod As Short

    Protected m_ClientID As String = String.Empty
    Protected m_ProjectID As String = String.Empty
    Protected m_InvoiceNo As String = String.Empty
    Protected m_PayLateFee As Double = 0

    Protected m_payInvDate As Date = Now.Date
    Protected m_PayEnteredBy As String = String.Empty
    Protected m_PayModifiedBy As String = String.Empty
    Protected m_PayLastModifiedOn As String = String.Empty
    Protected m_PayOldID As Integer = 0
    ''' <summary>
    ''' Has no initializer, so it holds the Date type's default value until LastUpdated is set.
    ''' </summary>
    Protected m_LastUpdated As Date
    Protected m_PayNotes As String = String.Empty
    Protected m_TransactionID As String = String.Empty
    ''' <summary>
    ''' Defaults to MSAccess, so a PreviousPayId assigned before DatabaseType gets the plain
    ''' single-quote form.
    ''' </summary>
    Protected m_DatabaseType As DORVEDOR_DataBaseType = DORVEDOR_DataBaseType.MSAccess
    Protected m_CurrentPRA As Double = 0
    Protected m_CurrentCRA As Double = 0

    ''' <summary>
    ''' CurrentPRA and CurrentCRA are stored exactly as given, zero by default, with no rounding or
    ''' range check.
    ''' </summary>
    Public Property CurrentPRA() As Double
        Get
            Return m_CurrentPRA
        End Get
        Set(ByVal value As Double)
            m_CurrentPRA = value
        End Set
    End Property
    Public Property CurrentCRA() As Double
        Get
            Return m_CurrentCRA
        End Get
        Set(ByVal value As Double)
            m_CurrentCRA = value
        End Set
    End Property


    Public Property DatabaseType() As DORVEDOR_DataBaseType
        Get
            Return m_DatabaseType
        End Get
        Set(ByVal value As DORVEDOR_DataBaseType)
            m_DatabaseType = value
        End Set
    End Property
    Public Property PreviousPayId() As String
        Get
            Return m_PrevPayID
        End Get
        Set(ByVal value As String)
            ' DatabaseType is read here, not in the getter, so changing DatabaseType later leaves
            ' an earlier quoted value as it was. For example, "A1" becomes 'A1' under MSAccess and
            ' '{A1}' under any other database type.
            If m_DatabaseType = DORVEDOR_DataBaseType.MSAccess Then
                value = "'" & value & "'"
            Else
                ' The value itself is not escaped, so a quote inside it passes through unchanged.
                ' Assigning the getter's result back wraps it again: 'A1' becomes ''A1''.
                value = "'{" & value & "}'"
            End If
            m_PrevPayID = value

        End Set
    End Property


    ''' <summary>
    ''' TotalPaid is separate from PayAmtApplied and PayRemainder; none of these setters derives one
    ''' from another.
    ''' </summary>
    Public Property TotalPaid() As Double
        Get
            Return m_TotalPaid
        End Get
        Set(ByVal value As Double)
            m_TotalPaid = value
        End Set
    End Property
    ''' <summary>
    ''' The enum value is kept in a Short field and converted back to DORVEDOR_PayMethod on read.
    ''' </summary>
    Public Property PayMethod() As DORVEDOR_PayMethod
        Get
            Return m_payMethod
        End Get
        Set(ByVal value As DORVEDOR_PayMethod)
            m_payMethod = value
        End Set
    End Property

    Public Property PayID() As Guid
        Get
            Return m_PayID
        End Get
        Set(ByVal value As Guid)
            m_PayID = value
        End Set
    End Property
    Public Property PayDate() As Date
        Get
            Return m_PayDate
        End Get
        Set(ByVal value As Date)
            m_PayDate = value
        End Set
    End Property
    Public Property PayAmtApplied() As Double
        Get
            Return m_PayAmtApplied

        End Get
        Set(ByVal value As Double)
            m_PayAmtApplied = value
        End Set
    End Property
    Public Property PayRemainder() As Double
        Get
            Return m_PayRemainder
        End Get
        Set(ByVal value As Double)
            m_PayRemainder = value
        End Set
    End Property
    Public Property PayRef() As String
        Get
            Return m_PayRef

        End Get
        Set(ByVal value As String)
            m_PayRef = value
        End Set
    End Property
    Public Property PayMemo() As String
        Get
            Return m_PayMemo
        End Get
        Set(ByVal value As String)
            m_PayMemo = value
        End Set
    End Property

    Public Property PayRetainer() As Double
        Get
            Return m_PayRetainer
        End Get
        Set(ByVal value As Double)
            m_PayRetainer = value
        End Set
    End Property

    Public Property ClientID() As String
        Get
            Return m_ClientID
        End Get
        Set(ByVal value As String)
            m_ClientID = value

        End Set
    End Property

    Public Property PayLateFee() As Double
        Get
            Return m_PayLateFee
        End Get
        Set(ByVal value As Double)
            m_PayLateFee = value
        End Set
    End Property

    Public Property ProjectID() As String
        Get
            Return m_ProjectID
        End Get
        Set(ByVal value As String)
            m_ProjectID = value
        End Set
    End Property

    Public Property InvoiceNo() As String
        Get
            Return m_InvoiceNo
        End Get
        Set(ByVal value As String)
            m_InvoiceNo = value

        End Set
    End Property

    Public Property PayEnteredBy() As String
        Get
            Return m_PayEnteredBy
        End Get
        Set(ByVal value As String)
            m_PayEnteredBy = value

        End Set
    End Property

    Public Property PayModifiedBy() As String
        Get
            Return m_PayModifiedBy
        End Get
        Set(ByVal value As String)
            m_PayModifiedBy = value

        End Set
    End Property

    ''' <summary>
    ''' The modification time is kept as text exactly as supplied, with no date parsing or
    ''' formatting.
    ''' </summary>
    Public Property PayLastModifiedOn() As String
        Get
            Return m_PayLastModifiedOn
        End Get
        Set(ByVal value As String)
            m_PayLastModifiedOn = value

        End Set
    End Property

    ''' <summary>
    ''' This is a plain Integer, zero until assigned, and is independent of the Guid held by PayID.
    ''' </summary>
    Public Property PayOldID() As Integer
        Get
            Return m_PayOldID
        End Get
        Set(ByVal value As Integer)
            m_PayOldID = value

        End Set
    End Property
    Public Property LastUpdated() As Date
        Get
            Return m_LastUpdated
        End Get
        Set(ByVal value As Date)
            m_LastUpdated = value
        End Set
    End Property
    Public Property PayNotes() As String
        Get
            Return m_PayNotes
        End Get
        Set(ByVal value As String)
            m_PayNotes = value
        End Set
    End Property

End Class
End Namespace
