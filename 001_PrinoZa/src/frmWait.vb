''' <summary>
''' The "please wait" window of ShowWaitMessage (mdlGlobal.AccessChecks.vb), which sets Label1 and Label2,
''' shows it over frmMain and closes it.
''' </summary>
Public Class frmWait

End Class
