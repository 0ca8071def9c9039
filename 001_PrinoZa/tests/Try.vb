' The try harness: runs PrinoZa as its users start it (start.sh sets up the data folder). Where the
' program's own licence check refuses the session (on a machine without internet access the
' registration check logs out: "This software requires internet access."), the try begins behind
' that check: the login dialog, then what ConnectDatabase does once CheckSendRegister has passed.
' The check itself stays in the program as it is; only this harness, outside it, goes on.
Module TryHarness

    Private WithEvents Wait As New Timer With {.Interval = 500, .Enabled = True}

    Sub Main(args As String())
        Application.Run(Forms.frmMain)
    End Sub

    ''' <summary>Once frmMain_Load has run to its end (gAppInitialized), a session that the
    ''' check logged out logs in behind it (after the program's own login dialog has closed).</summary>
    Sub LoginBehindCheck() Handles Wait.Tick
        If Not gAppInitialized OrElse Forms.frmLogin.Visible Then Exit Sub
        Wait.Enabled = False
        If gEmployeeID > 0 Then Exit Sub
        Forms.frmLogin.CheckAdmin = False
        Forms.frmLogin.ShowDialog(Forms.frmMain)
        If gEmployeeID > 0 Then
            LoadAccessLevelList()
            EnableFeatures()
            Forms.frmMain.InitSoftware()
            Forms.frmMain.LaunchDefault()
            Forms.frmMain.CheckMessage()
            Forms.frmMain.TimerCheckCalendar.Enabled = True
            ' Sync mode runs only for a registered copy; TRY_RSID stands for the registration id it holds.
            If Environment.GetEnvironmentVariable("TRY_RSID") <> "" Then gRSID = Environment.GetEnvironmentVariable("TRY_RSID")
        End If
    End Sub

End Module
