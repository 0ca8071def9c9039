Namespace My

    ' The start of Backup (Application.myapp): frmMain finds the database folder, then frmRecover opens.
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            frmMain.LoadFromRegistry()
            Me.MainForm = My.Forms.frmRecover
        End Sub

    End Class

End Namespace
