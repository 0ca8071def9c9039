Imports Microsoft.Win32

Public Class cMSI
    Private Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

    Public Shared Function GetCompanyName()
        Dim rk As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows NT\CurrentVersion")
        Dim CompanyName As String = rk.GetValue("RegisteredOrganization", "")

        ' When no organization is registered, the registered owner name is used instead.
        If Len(CompanyName) = 0 Then
            CompanyName = rk.GetValue("RegisteredOwner", "")
        End If

        Return CompanyName
    End Function

    Public Shared Function GetUserName() As String
        Dim strBuff As String = New String(" "c, 50)
        Dim lSize As Integer = 50
        GetUserName(strBuff, lSize)

        ' The name ends at the first null character the API writes. Everything from that point in
        ' the 50-character buffer is dropped.
        Return strBuff.Substring(0, strBuff.IndexOf(Chr(0)))
    End Function
End Class
