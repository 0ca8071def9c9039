' What the tests share: a new data folder in local mode, opened the way the program opens it.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module TestData

    ''' <summary>The program's own form instances (My.Forms of PrinoZa).</summary>
    ReadOnly Property Forms As PrinoZa.My.MyProject.MyForms
        Get
            Return PrinoZa.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>
    ''' A new data folder (settings.ini in local mode) with an empty database, created by the
    ''' program's own CreateDatabase and UpdateTables, and opened as Reconnect opens it.
    ''' </summary>
    Function NewLocalDatabase() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "prinoza-test-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "database"))
        File.WriteAllText(Path.Combine(folder, "settings.ini"), "LocalDatabase=-1;;" & vbCrLf & "DatabasePath=" & folder & "\database;;" & vbCrLf)
        Forms.frmCustomForm = Nothing ' no record window of an earlier test stays open
        slClose()
        gLocalMainOpen = False
        gLocalFileOpen = False
        gLocalPath = folder
        gLocalMode = True
        gWebMode = 0
        gLocalDatabasePath = folder & "\database"
        Reconnect(0)
        Assert.True(CreateDatabase())
        UpdateTables()
        Return folder
    End Function

    ''' <summary>A new local database whose first administrator, admin, is logged in.</summary>
    Sub NewDatabaseLoggedIn()
        NewLocalDatabase()
        AddAdministrator("admin", "secret1")
        Assert.Equal(1, CInt(CheckLogin("admin", "secret1")))
    End Sub

    ''' <summary>
    ''' Creates the first administrator through frmEmployee, as the first run does.
    ''' </summary>
    Sub AddAdministrator(UserName As String, Password As String)
        g2ndKey = GenerateKey()
        gEmployeeMode = 1
        gEmployeeID = 0
        Dim f As New frmEmployee
        f.Show()
        TypeAdministrator(f, UserName, Password)
        f.Dispose()
    End Sub

    ''' <summary>Types the first administrator into the shown user window and clicks Create.</summary>
    Sub TypeAdministrator(f As frmEmployee, UserName As String, Password As String)
        f.txtFirstName.Text = "Ada"
        f.txtLastName.Text = "Admin"
        f.txtUsername.Text = UserName
        f.txtPassword.Text = Password
        f.txtCPassword.Text = Password
        f.cmbCreate.PerformClick()
    End Sub

End Module
