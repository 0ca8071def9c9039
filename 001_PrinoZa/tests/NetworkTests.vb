Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

' Network mode, the database on the SQLitening stand-in server
' (stubs/SQLitening/sqlitening-server), which the tests start on a free port of their own.
Public Class NetworkTests

    Shared Function FreePort() As Integer
        Dim Listener As New TcpListener(IPAddress.Loopback, 0)
        Listener.Start()
        FreePort = CType(Listener.LocalEndpoint, IPEndPoint).Port
        Listener.Stop()
    End Function

    ''' <summary>Starts the server stand-in on the port, its database files in the folder.</summary>
    Shared Function StartServer(ByVal Folder As String, ByVal Port As Integer) As Process
        Dim Here As String = Path.GetDirectoryName(New Uri(GetType(NetworkTests).Assembly.CodeBase).LocalPath)
        Dim Server As Process = Process.Start(New ProcessStartInfo(Path.GetFullPath(Path.Combine(Here, "../../../../../stubs/SQLitening/sqlitening-server")), "--port " & Port & " --dir " & Folder) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Server.StandardOutput.ReadLine()   ' it prints its address once it listens
        Return Server
    End Function

    ''' <summary>Network mode on this machine, as LoadFromRegistry sets it from settings.ini
    ''' (LocalDatabase=0, IPAddress=auto, Port).</summary>
    Shared Sub NetworkMode(ByVal Port As Integer)
        gLocalMode = False
        gWebMode = 0
        GetType(mdlDatabase).GetField("lsServer", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, "auto")
        GetType(mdlDatabase).GetField("lsPort", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, CStr(Port))
    End Sub

    ''' <summary>Back to local mode: the client library sends nothing more to a server.</summary>
    Shared Sub LocalMode()
        slDisconnect()
        gLocalMode = True
    End Sub

    <Fact>
    Sub DatabaseIsCreatedOnTheServerAndShared()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "prinoza-server-" & Guid.NewGuid.ToString("N"))
        Dim Port As Integer = FreePort()
        Using Server As Process = StartServer(Folder, Port)
            Try
                NetworkMode(Port)
                ' As ConnectDatabase: connect, and create the database where the server has none.
                Reconnect(0)
                Assert.Equal(0, CInt(Val(slGetStatus(50))))
                Assert.True(CreateDatabase())
                UpdateTables()
                Assert.True(File.Exists(Path.Combine(Folder, "database", "Database.Sld")))
                InputClear("tcasenote")
                InputAdd("7", "client_id")
                InputAdd("written by the first connection", "title")
                InputUpdate()
                ' Another connection, which the server serves with its own SQLite connection.
                slDisconnect()
                Reconnect(0)
                Assert.Equal(1, GetTotal("tcasenote WHERE title='written by the first connection'"))
                ' A file stored on the server is read back under the same name.
                Dim Source As String = Path.Combine(Folder, "letter.txt")
                File.WriteAllText(Source, "Dear client")
                PutFile(Source, "letter.txt")
                GetFile(Source & ".back", "letter.txt")
                Assert.Equal("Dear client", File.ReadAllText(Source & ".back"))
            Finally
                LocalMode()
                Server.Kill()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' With no server, Reconnect asks whether to change the connection settings (No would End the
    ''' program): the answer Yes opens frmSettings, and once it closes Reconnect tries again.
    ''' </summary>
    <Fact>
    Sub UnreachableServerOffersTheSettingsAndTriesAgain()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "prinoza-server-" & Guid.NewGuid.ToString("N"))
        Dim Port As Integer = FreePort()
        Dim Said As String = "", Server As Process = Nothing
        Dim Answer As New Timer With {.Interval = 200}
        AddHandler Answer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                        Dim Text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                        If Text IsNot Nothing Then
                                            Said &= Text.GetValue(f) & vbLf
                                            f.DialogResult = If(Said.Contains("save?"), DialogResult.No, DialogResult.Yes)
                                        ElseIf TypeOf f Is frmSettings And Server Is Nothing Then
                                            Server = StartServer(Folder, Port)
                                            ' Posted: the message box that closing opens would get no ticks inside this one.
                                            f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                                        End If
                                    Next
                                End Sub
        Try
            NetworkMode(Port)
            Assert.NotEqual(0, slsConnect("auto", Port, "T90000", ""))
            slDisconnect()
            Answer.Start()
            Reconnect(0)
            Assert.StartsWith("Unable to connect to the server.", Said)
            Assert.NotNull(Server)
            Assert.NotEqual(0, slIsOpen())
        Finally
            Answer.Dispose()
            LocalMode()
            If Server IsNot Nothing Then Server.Kill()
        End Try
    End Sub

End Class
