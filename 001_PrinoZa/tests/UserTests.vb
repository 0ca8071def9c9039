' Users, their access levels and passwords (frmAccessLevels, frmEmployee), auto
' logout, and Update Now against the update-site stand-in.
Imports System.Diagnostics
Imports System.Reflection

Public Class UserTests

    Sub New()
        NewDatabaseLoggedIn()
    End Sub

    ''' <summary>Access Levels open with a new level of that name selected.</summary>
    Shared Function NewAccessLevel(Name As String) As frmAccessLevels
        Dim levels As New frmAccessLevels
        levels.Show()
        levels.txtAccessLevelName.Text = Name
        levels.btnCreate.PerformClick()
        levels.lstAccessLevel.SelectedItem = Name
        Return levels
    End Function

    ''' <summary>A new level with its second permission ticked by the user, once the tick has settled.</summary>
    Shared Function NewAccessLevelTicked(Name As String) As frmAccessLevels
        Dim levels As frmAccessLevels = NewAccessLevel(Name)
        levels.chkPermission.Focus()
        levels.chkPermission.SetItemChecked(1, True)
        Dim Settled As Date = Date.Now.AddSeconds(1)
        Do While Date.Now < Settled : Application.DoEvents() : Loop
        Return levels
    End Function

    <Fact>
    Sub UserCreatedWithAnAccessLevelLogsInWithItsRights()
        Dim levels As frmAccessLevels = NewAccessLevel("Staff")
        levels.chkPermission.SetItemChecked(0, True) ' Search clients, A001
        levels.chkPermission.SelectedIndex = 0
        levels.btnSave.PerformClick()

        gEmployeeMode = 1
        Dim f As New frmEmployee
        f.Show()
        f.txtFirstName.Text = "Bob"
        f.txtLastName.Text = "Baker"
        f.txtUsername.Text = "bob"
        f.txtPassword.Text = "bobpass1"
        f.txtCPassword.Text = "bobpass1"
        f.cmbAccessLevel.Text = "Staff"
        f.cmbCreate.PerformClick()
        f.Dispose()

        Assert.Equal(1, CInt(CheckLogin("bob", "bobpass1")))
        Assert.True(AccessLevelCheck("A001"))
        Assert.False(AccessLevelCheck("A008"))
    End Sub

    ' The permission ticked last, with no selection change in the list, is saved.
    <Fact>
    Sub PermissionTickedLastIsSaved()
        Dim levels As frmAccessLevels = NewAccessLevelTicked("Reception")
        levels.btnSave.PerformClick()
        Assert.Equal(1, GetTotal("tal WHERE al_data='" & InputEncrypt(ALList(1).Code, 2, False) & "'"))
    End Sub

    ' A permission ticked and not saved is offered for saving before Create reloads the list.
    <Fact>
    Sub PermissionTickedBeforeCreatingAnotherLevelIsOfferedForSaving()
        Dim levels As frmAccessLevels = NewAccessLevelTicked("Reception")
        Dim Said As String = ""
        Using Answer As New Timer With {.Interval = 200, .Enabled = True}
            AddHandler Answer.Tick, Sub()
                                        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                            Dim Text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                            If Text IsNot Nothing Then Said &= Text.GetValue(f) : f.DialogResult = DialogResult.Yes
                                        Next
                                    End Sub
            levels.txtAccessLevelName.Text = "Kitchen"
            levels.btnCreate.PerformClick()
        End Using
        levels.Dispose()
        Assert.Equal("Do you want to Save changes?", Said)
        Assert.Equal(1, GetTotal("tal WHERE al_data='" & InputEncrypt(ALList(1).Code, 2, False) & "'"))
    End Sub

    ' The window that made the first administrator, opened again for the users, closes without saving.
    <Fact>
    Sub UserWindowOpenedAgainAfterTheFirstRunCloses()
        NewLocalDatabase()
        g2ndKey = GenerateKey()
        gEmployeeID = 0
        Dim f As frmEmployee = Forms.frmEmployee
        Dim Ticks As Integer = 0, GaveUp As Boolean = False
        Using Answer As New Timer With {.Interval = 300, .Enabled = True}
            AddHandler Answer.Tick, Sub()
                                        For Each b As Form In Application.OpenForms.Cast(Of Form).ToList()
                                            If b.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing Then b.DialogResult = DialogResult.No : Exit Sub
                                        Next
                                        If Not f.Visible Then Exit Sub
                                        Ticks += 1
                                        If gEmployeeMode = 1 Then
                                            TypeAdministrator(f, "admin", "secret1")
                                        ElseIf Ticks < 8 Then
                                            ' An email typed and not saved: closing asks, and No closes.
                                            f.lstUsers.SelectedIndex = 0
                                            f.txtEmail.Text = "ada@example.org"
                                            f.BeginInvoke(New MethodInvoker(AddressOf f.Close))
                                        Else
                                            GaveUp = True
                                            f.Dispose()
                                        End If
                                    End Sub
            gEmployeeMode = 1
            f.ShowDialog()
            gEmployeeMode = 3
            f.ShowDialog()
        End Using
        Assert.False(GaveUp)
    End Sub

    ' The account that registration adds is listed for the administrator like any other.
    <Fact>
    Sub UserListShowsEveryAccount()
        InputClear("temployee")
        InputAdd("admin999", "username", 2)
        InputAdd("-1", "active", 2)
        InputUpdate()
        gEmployeeMode = 3
        Dim f As New frmEmployee
        f.Show()
        Assert.Contains("admin999", f.lstUsers.Items.Cast(Of String)())
        f.Dispose()
    End Sub

    <Fact>
    Sub ChangedPasswordRefusesTheOldOne()
        gEmployeeMode = 2
        Dim f As New frmEmployee
        f.Show()
        f.txtOldPassword.Text = "secret1"
        f.txtNPassword.Text = "secret2"
        f.txtCPassword2.Text = "secret2"
        f.btnSave.PerformClick()
        f.Dispose()

        Assert.Equal(0, CInt(CheckLogin("admin", "secret1")))
        Assert.Equal(1, CInt(CheckLogin("admin", "secret2")))
    End Sub

    <Fact>
    Sub IdleSessionIsLoggedOut()
        EnableFeatures()
        gAutoLogoutAfter = 1
        ' The cursor has stood still for two minutes.
        Dim idle = Function(name As String) GetType(mdlGlobal).GetField(name, BindingFlags.NonPublic Or BindingFlags.Static)
        idle("PrevPoint").SetValue(Nothing, Cursor.Position)
        idle("LogOutTime").SetValue(Nothing, Date.Now.AddMinutes(-2))
        AutoLogout()
        Assert.Equal(0L, gEmployeeID)
        Assert.Equal("Login", Forms.frmMain.LogToolStripMenuItem.Text)
    End Sub

    <Fact>
    Sub UpdateNowFindsTheNewerVersionOnTheUpdateSite()
        Dim updates As String = Path.Combine(gLocalPath, "updates")
        Directory.CreateDirectory(updates)
        File.WriteAllText(Path.Combine(updates, "9.5.exe"), "setup")
        Dim site = Process.Start(New ProcessStartInfo("python3", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../stubs/UpdateSite/update_site.py") & """ """ & updates & """ 0") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            File.AppendAllText(gLocalPath & "\settings.ini", "UpdSite=" & site.StandardOutput.ReadLine() & ";;" & vbCrLf)
            gRSID = "TEST00000001" ' the update site answers registered copies only
            Dim link As String = ""
            Assert.True(Forms.frmMain.CheckUpdateVersion(link))
            Assert.EndsWith("/files/9.5.exe", link)
            ' A sync file of a newer database asks for the update; with none newer on the site,
            ' nothing is fetched or scheduled.
            File.Delete(Path.Combine(updates, "9.5.exe"))
            gLaunchUpdate = 0
            Forms.frmMain.SilentRestartUpdate()
            Assert.Equal(0, gLaunchUpdate)
            Assert.False(File.Exists(gLocalPath & "\tempu.dat"))
        Finally
            gRSID = ""
            site.Kill()
        End Try
    End Sub

End Class
