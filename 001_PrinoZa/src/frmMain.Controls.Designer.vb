Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents MainToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CreateUserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ModifyUserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ChangePasswordToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ReportToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OrganisationDetailsToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents DesignModeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ClientDetailsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ServicesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AddNewToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ModifyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SettingsToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ClientToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ServicesToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents LogToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblSearch As Label
    Friend WithEvents lblCalendar As Label
    Friend WithEvents AccessLevelsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AddNewToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents TutorialsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AccountToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MyAccountToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ResourcesToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ResourcesToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TimerUW As Timer
    Friend WithEvents lblGeneralRecords As Label
    Friend WithEvents ResourcesToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents AdjustmentsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents TimerCheckCalendar As Timer
    Friend WithEvents lblNewMessages As Label
    Friend WithEvents SummaryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LedgerToolStripMenuItem As ToolStripMenuItem
End Class
