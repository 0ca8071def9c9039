Imports System.Net
Imports System.Net.Sockets

' Sync mode against the vendor-site stand-in (stubs/VendorSite), which the tests
' start on a free port. The stand-in refuses every registration, so a test begins behind it: it
' sets gRSID itself.
Public Class SyncTests

    ''' <summary>Starts the vendor-site stand-in on a free port; returns its address.</summary>
    Shared Function StartSite(ByRef Site As Process, Optional ByVal Log As Text.StringBuilder = Nothing) As String
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        Dim Port As Integer = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
        Dim Here As String = Path.GetDirectoryName(New Uri(GetType(SyncTests).Assembly.CodeBase).LocalPath)
        Dim Stub As String = Path.GetFullPath(Path.Combine(Here, "../../../../../stubs/VendorSite/vendorsite.py"))
        Site = Process.Start(New ProcessStartInfo("python3", Stub & " " & Port & " " & Path.Combine(Path.GetTempPath(), "prinoza-site-" & Port)) With {.UseShellExecute = False, .RedirectStandardError = True})
        AddHandler Site.ErrorDataReceived, Sub(s, e) If Log IsNot Nothing AndAlso e.Data IsNot Nothing Then SyncLock Log : Log.AppendLine(e.Data) : End SyncLock
        Site.BeginErrorReadLine()
        For i = 1 To 100
            Try
                Using c As New TcpClient("127.0.0.1", Port)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Return "http://127.0.0.1:" & Port & "/"
    End Function

    ''' <summary>A new data folder in Sync mode on the account, as this computer.</summary>
    Shared Sub NewSyncDatabase(ByVal Site As String, ByVal Computer As String)
        NewLocalDatabase()
        gWebMode = 1
        gMainSite = Site
        gWebDatabaseName = "1001"
        gWebDatabasePassword = "pw"
        gComputerName = Computer
        gRSID = "TESTRSID000001"
    End Sub

    <Fact>
    Sub RegistrationIsRefused()
        Dim Log As New Text.StringBuilder
        Dim Site As Process = Nothing
        Dim Url As String = StartSite(Site, Log)
        Try
            Dim Folder As String = NewLocalDatabase()
            gMainSite = Url
            ' What Windows keeps in its registry and the request reads (start.sh writes it too).
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Folder, "registry"))
            Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Microsoft\Windows NT\CurrentVersion").SetValue("RegisteredOwner", Environment.UserName)
            InputClear("torganisation")
            InputAdd("Helping Hands", "organisation_name", 2)
            InputUpdate()
            gRSID = Nothing
            gEmployeeID = 0
            ' The trial-date check would end this offline session with a message box.
            gOverideDateCheck = True
            CheckSendRegister()
            For i = 1 To 50
                If Log.ToString.Contains("gcd_getreg.php") Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Contains("gcd_getreg.php", Log.ToString)
            Assert.True(String.IsNullOrEmpty(gRSID))
            Assert.True(CBool(InputSelectID("trwd")))
            Assert.Equal("0", InputGet("idrs", 2))
        Finally
            Site.Kill()
            gOverideDateCheck = False
        End Try
    End Sub

    <Fact>
    Sub StatementOnOneDataFolderReachesAnother()
        Dim Site As Process = Nothing
        Dim Url As String = StartSite(Site)
        Try
            NewSyncDatabase(Url, "101")
            InputClear("tcasenote")
            InputAdd("7", "client_id")
            InputAdd("sent from the first computer", "title")
            InputUpdate()
            SendSyncFile(True)

            NewSyncDatabase(Url, "102")
            RecieveSyncFile()
            Assert.Equal(1, GetTotal("tcasenote WHERE title='sent from the first computer'"))
        Finally
            Site.Kill()
            gWebMode = 0
            gRSID = Nothing
        End Try
    End Sub

End Class
