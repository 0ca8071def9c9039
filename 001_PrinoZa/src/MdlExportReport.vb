' Writes report content to a temporary HTML file and opens it in Word or Excel, falling back to
' OpenOffice Writer or Calc when that launch fails. OpenOffice's folder is read from the registry.
' OpenProcess signals a failed launch by returning False, which is what triggers the fallback.
' Every temp file gets the "csm_temp_" prefix, so DeleteTempFiles can later find and remove them
' by pattern.
Imports System.Data.Odbc
Imports System.IO

Module MdlExportReport

    ' Open external process
    Public Function OpenProcess(ByVal f As String, ByVal EXEname As String)
        On Error GoTo ErrorHandler
        Dim startpsi As New ProcessStartInfo

        startpsi.FileName = EXEname
        ' The path is wrapped in quotes so that a path containing spaces reaches the program as
        ' one argument.
        startpsi.Arguments = """" & f & """"
        System.Diagnostics.Process.Start(startpsi)
        Return True

' Any error from Process.Start, such as an executable that cannot be found, jumps here and returns
' False.
ErrorHandler:
        Return False
    End Function

    Public Sub SaveToFile(ByVal Text As String, ByVal nFileName As String)
        ' Errors are ignored, so a failed CreateText or Write leaves the file missing or
        ' incomplete and the caller is not told.
        On Error Resume Next
        Dim objWriter As StreamWriter = File.CreateText(nFileName)

        objWriter.Write(Text)
        objWriter.Flush()
        objWriter.Close()
    End Sub
    Public Function GetOpenOfficePath()
        On Error Resume Next
        Dim regKeyAppRoot As Microsoft.Win32.RegistryKey
        Dim Value As String = ""

        regKeyAppRoot = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\OpenOffice.org\UNO\InstallPath")
        If Not IsNothing(regKeyAppRoot) Then
            Dim values() As String = regKeyAppRoot.GetValueNames
            For Each name As String In values
                ' The first value name containing "OpenOffice.org" wins; if the key or value is
                ' absent the result is "", so callers end up with a path like "\swriter.exe".
                If InStr(name, "OpenOffice.org") > 0 Then
                    Value = regKeyAppRoot.GetValue(name, "")
                    Exit For
                End If
            Next
            regKeyAppRoot.Close()
        End If
        Return Value
    End Function
    'Type,1=word, 2=excel
    Public Sub OpenInOffice(ByVal Type As Integer, ByVal WB As WebBrowser)
        On Error Resume Next
        ' Tick count makes each name distinct between calls, and the prefix matches the pattern
        ' DeleteTempFiles searches for.
        Dim tmp As String = System.IO.Path.GetTempPath() + "csm_temp_" + JStrL(Date.Now.Ticks) + "_.html"

        If Type = 1 Then
            SaveToFile(WB.DocumentText, tmp)
            If OpenProcess(tmp, "WINWORD.EXE") = False Then
                OpenProcess(tmp, GetOpenOfficePath() + "\swriter.exe")
            End If
        ElseIf Type = 2 Then
            ' Type 2 writes the global gExcelReport rather than the browser's text.
            SaveToFile(gExcelReport, tmp)
            If OpenProcess(tmp, "EXCEL.EXE") = False Then
                OpenProcess(tmp, GetOpenOfficePath() + "\scalc.exe")
            End If
        End If
    End Sub
    Public Sub DeleteTempFiles()
        On Error Resume Next
        Dim fil As String
        Dim tmp As String = System.IO.Path.GetTempPath()
        ' Errors are ignored, so a file that cannot be deleted is left behind.
        For Each fil In Directory.GetFiles(tmp, "csm_temp_*")
            If IO.File.Exists(fil) Then
                IO.File.Delete(fil)
            End If
        Next
    End Sub
End Module
