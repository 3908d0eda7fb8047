' Keeps the settings for project-control data access (connection string, project ID, paging, row
' limit and query text) together with one OLE DB connection that the instance reuses.
' GetConnection copies the stored connection string into that connection the first time it is
' used, and opens the connection only when it is closed. CloseDBConnection closes it only when it
' is open. ConnectionString must be set before the first GetConnection call. QueryString is
' read-only, and nothing here assigns _SqlQuery.
Imports System.Data.OleDb


Namespace BQWebSuite_ProjectControl
    Public Class Variables_ProjectControl
        Protected _ConnectionString As String = String.Empty
        Protected _ProjectID As String = String.Empty
        Protected _ShowOnlyAssigned As Boolean = False
        Protected _DatabaseType As GALNOREX.BQENUMS.DORVEDOR_DataBaseType = BQENUMS.DORVEDOR_DataBaseType.MSAccess
        Protected _CurrentPage As Short = 0
        Protected _PageSize As Short = 10
        Protected _MaxRecords As Integer = 1000
        Protected _SqlQuery As String = String.Empty
        Protected _GetAllRows As Boolean = True

        ''' <summary>
        ''' Each instance has one connection, and every GetConnection call returns it, so all
        ''' callers share its open or closed state.
        ''' </summary>
        Protected oledbConn As New OleDbConnection


        Public Property GetAllRows() As Boolean
            Get
                Return _GetAllRows
            End Get
            Set(ByVal value As Boolean)
                _GetAllRows = value
            End Set
        End Property

        Public ReadOnly Property QueryString() As String
            Get
                Return _SqlQuery
            End Get
        End Property

        Public Property CurrentPage() As Short
            Get
                Return _CurrentPage
            End Get
            Set(ByVal value As Short)
                _CurrentPage = value
            End Set
        End Property

        Public Property PageSize() As Short
            Get
                Return _PageSize
            End Get
            Set(ByVal value As Short)
                _PageSize = value
            End Set
        End Property

        Public Property MaximumRecords() As Integer
            Get
                Return _MaxRecords
            End Get
            Set(ByVal value As Integer)
                ' A zero is replaced by the 1000 default, while negative values are stored
                ' unchanged.
                If value = 0 Then
                    value = 1000
                End If
                _MaxRecords = value
            End Set
        End Property

        Public Property ConnectionString() As String
            Get
                Return _ConnectionString
            End Get

            Set(ByVal value As String)
                _ConnectionString = value
            End Set
        End Property

        Public Property ProjectID() As String
            Get
                Return _ProjectID
            End Get
            Set(ByVal value As String)
                _ProjectID = value
            End Set
        End Property


        ''' <summary>
        ''' There is no getter, so the flag can only be read through the protected _ShowOnlyAssigned
        ''' field.
        ''' </summary>
        Public WriteOnly Property ShowOnlyAssigned() As Boolean
            Set(ByVal value As Boolean)
                _ShowOnlyAssigned = value
            End Set
        End Property

        Public Property DatabaseType() As Global.GALNOREX.BQENUMS.DORVEDOR_DataBaseType
            Get
                Return _DatabaseType
            End Get
            Set(ByVal value As Global.GALNOREX.BQENUMS.DORVEDOR_DataBaseType)
                _DatabaseType = value
            End Set
        End Property


        Public Function GetConnection() As OleDbConnection
            ' The string is copied only while the connection's own string is empty, so changing
            ' ConnectionString after the first call does not affect the existing connection.
            If oledbConn.ConnectionString = String.Empty Then
                oledbConn.ConnectionString = _ConnectionString
            End If
            Try
                ' A connection that is already open is returned as it is, and any state other than
                ' Closed, such as Broken, skips Open.
                If oledbConn.State = ConnectionState.Closed Then
                    oledbConn.Open()
                End If
                Return oledbConn
            Catch ex As Exception
                Throw
            End Try
        End Function

        Public Sub CloseDBConnection()
            If Not oledbConn Is Nothing Then
                ' The connection is closed only when it is Open, so a repeat call, or a call
                ' before GetConnection, does nothing.
                If oledbConn.State = ConnectionState.Open Then
                    oledbConn.Close()
                End If
            End If
        End Sub

    End Class

End Namespace
