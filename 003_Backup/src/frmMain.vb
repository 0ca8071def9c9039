Imports Microsoft.Win32
Imports System.Text.RegularExpressions

''' <summary>
''' Backup's start: finds the database folder the way PrinoZa's LoadFromRegistry does, and holds
''' what frmRecover, frmInternalSelect and frmCloudRecover ask of frmMain.
''' </summary>
Public Module frmMain
    Public gLocalPath As String = ""        ' registry DatabasePath, the folder of settings.ini
    Public gDatabasePath As String = ""     ' the folder of database.sld and backup\
    Public gLocalMode As Boolean            ' True for a local database, False for network mode
    Public gSettings As String = ""         ' settings.ini, Key=Value;; lines

    Sub LoadFromRegistry()
        On Error Resume Next
        gLocalPath = Registry.LocalMachine.OpenSubKey("Software\CSMFlex").GetValue("DatabasePath", "")
        gSettings = IO.File.ReadAllText(gLocalPath & "\settings.ini")

        ' LocalDatabase is "-1" (VB's True) for a local database.
        gLocalMode = (Val(InputGetFromString(gSettings, "LocalDatabase")) = True)
        gDatabasePath = InputGetFromString(gSettings, "DatabasePath")
        If gDatabasePath.EndsWith("\") Then gDatabasePath = Mid(gDatabasePath, 1, gDatabasePath.Length - 1)
        If gDatabasePath.Length = 0 Or gDatabasePath = "0" Then gDatabasePath = gLocalPath & "\database"
    End Sub

    ''' <summary>
    ''' The value up to ";;" after the first "fieldName=", as PrinoZa's InputGetFromString reads it;
    ''' "" when it is missing.
    ''' </summary>
    Function InputGetFromString(Input As String, fieldName As String) As String
        Return Regex.Match(Input, Regex.Escape(fieldName & "=") & "(.*?);;", RegexOptions.Singleline).Groups(1).Value
    End Function

    ''' <summary>
    ''' The size of the file in bytes as text; FileDate gets its last write time.
    ''' </summary>
    Function GetFileSize(ByVal FilePath As String, ByRef FileDate As Date) As String
        Dim Info As New IO.FileInfo(FilePath)
        FileDate = Info.LastWriteTime
        Return Info.Length.ToString
    End Function

    Function ConvertToUncPath(ByVal filePath As String) As String
        On Error Resume Next
        Dim Root As String = IO.Path.GetPathRoot(filePath).Replace("\", "")
        Dim driveName As String = Root
        Dim query As New System.Management.ObjectQuery("select * from Win32_LogicalDisk")
        Using searcher As New System.Management.ManagementObjectSearcher(query)
            For Each drive As System.Management.ManagementObject In searcher.Get()
                If drive.Item("DriveType").ToString = "4" AndAlso Root = drive.Item("Caption").ToString Then
                    driveName = drive.Item("ProviderName").ToString
                    Exit For
                End If
            Next
        End Using
        Return filePath.Replace(Root, driveName)
    End Function
End Module
