' The first run creates the database and the first administrator; login accepts that
' user's password and refuses a wrong one.
Public Class StartTests

    <Fact>
    Sub FirstRunCreatesAdministratorWhoCanLogIn()
        NewLocalDatabase()
        AddAdministrator("admin", "secret1")
        Assert.Equal(1, GetTotal("temployee WHERE username='" & InputEncrypt("admin", 2) & "'"))
        Assert.Equal(0, CInt(CheckLogin("admin", "wrong")))
        Assert.Equal(1, CInt(CheckLogin("admin", "secret1")))
        Assert.True(gEmployeeID > 0)
        Assert.Equal(1L, gAccessLevel)
        ' A wrong password afterwards leaves no user behind.
        Assert.Equal(0, CInt(CheckLogin("admin", "wrong")))
        Assert.Equal(0L, gEmployeeID)
    End Sub

    ' The setup dialog's OK on a new data folder leaves the open main window enabled.
    <Fact>
    Sub SetupDialogOKLeavesMainWindowEnabled()
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "prinoza-test-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "settings.ini"), "LocalDatabase=-2;;" & vbCrLf & "DatabasePath=;;" & vbCrLf)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Folder, "registry"))
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\CSMFlex").SetValue("DatabasePath", Folder)
        Using Main As New Form, Click As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler Click.Tick, Sub() If Forms.frmDefaultSetup.Visible Then Click.Enabled = False : Forms.frmDefaultSetup.btnOK.PerformClick()
            Main.Show()
            LoadFromRegistry()
            Assert.True(gLocalMode)
            Assert.True(Main.Enabled)
        End Using
    End Sub

    ' A later login on a database whose registration was refused meets the licence check's
    ' own end on this machine (no internet, no Windows values in the registry): it stays logged out.
    <Fact>
    Sub LaterLoginEndsAtTheLicenceCheck()
        Dim Folder As String = NewLocalDatabase()
        AddAdministrator("admin", "secret1")
        InputClear("torganisation")
        InputAdd("Helping Hands", "organisation_name", 2)
        InputUpdate()
        gMainSite = ""
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Folder, "registry"))
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\Microsoft\Windows NT", False)
        Using Answer As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler Answer.Tick, Sub()
                                        If Forms.frmLogin.Visible Then Forms.frmLogin.txtUsername.Text = "admin" : Forms.frmLogin.txtPassword.Text = "secret1" : Forms.frmLogin.btnOK.PerformClick()
                                        ' The check's message box is answered.
                                        For Each Box In Application.OpenForms.OfType(Of Form).Where(Function(f) f.GetType.Name = "MessageBoxForm").ToList : Box.Close() : Next
                                    End Sub
            ConnectDatabase()
        End Using
        Assert.Equal(0L, gEmployeeID)
    End Sub

End Class
