' Stand-in for TimeLockRegLic, the maker's licensing library (not to be had here).
' It always refuses: no key is valid, nothing is registered, the evaluation has expired
' and no paid seats are found. Compiled as source into the web suite and the manager.
Imports System.Data.OleDb

Public Module TimeLockRegLic

    Public gs_ProdCode As String = ""
    Public gs_ProdFlavor As String = ""
    Public gs_ProdName As String = ""
    Public gs_Lickey As String = ""
    Public gvi_NumOfPaidUsers As Integer = 0

    ' Non-zero: no licence found for the company and product.
    Public Function gf_CheckLicensing(ByVal pCN As OleDbConnection, ByVal coName As String, ByVal prodCode As String, ByVal prodName As String, ByVal version As String) As Integer
        gvi_NumOfPaidUsers = 0
        gs_Lickey = ""
        Return 1
    End Function

    ' 999: the evaluation period has expired.
    Public Function gf_CheckTimeLock(ByVal coName As String, ByVal prodCode As String, ByVal prodName As String, ByVal version As String) As Integer
        Return 999
    End Function

    ' -1 would mean valid; no key is.
    Public Function gf_ValidateLicenseKey(ByVal pCN As OleDbConnection, ByVal coName As String, ByVal prodCode As String, ByVal prodName As String, ByVal version As String, ByVal licKey As String) As Integer
        Return 0
    End Function

    ' 0 would mean saved; no registration code is accepted.
    Public Function gf_ValidateAndSaveRegKey(ByVal regCode As String, ByVal coName As String, ByVal prodCode As String, ByVal version As String) As Integer
        Return 1
    End Function

    Public Function gf_IsRegKeyOK(ByVal regKey As String, ByVal coName As String, ByVal prodCode As String, ByVal version As String) As Boolean
        Return False
    End Function

End Module
