' Reads the machine's registered organization from the local-machine Windows registry, falling
' back to the registered owner when the organization is blank, and returns an empty string if the
' key cannot be opened; the user name comes from the framework.
Imports Microsoft.Win32

Public Class cMSI
    Private Declare Function GetUserName Lib "advapi32.dll" Alias "GetUserNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

    Public Shared Function GetCompanyName()
        Dim rk As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows NT\CurrentVersion")
        If rk Is Nothing Then Return ""
        Dim CompanyName As String = rk.GetValue("RegisteredOrganization", "")

        ' A missing value and an empty value both read as "", so either case falls through to
        ' RegisteredOwner.
        If Len(CompanyName) = 0 Then
            CompanyName = rk.GetValue("RegisteredOwner", "")
        End If

        Return CompanyName
    End Function

    Public Shared Function GetUserName() As String
        ' advapi32's GetUserNameA can't be had under Mono; the framework gives the same name.
        Return Environment.UserName
    End Function
End Class
