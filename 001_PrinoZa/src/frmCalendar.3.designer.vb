Partial Class frmCalendar
    Inherits System.Windows.Forms.Form

End Class
