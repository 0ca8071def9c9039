<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalendar
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents MonthView1 As System.Windows.Forms.Calendar.MonthView
    Friend WithEvents Calendar1 As System.Windows.Forms.Calendar.Calendar
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MyCalendarSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalenderSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FiveMinutesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SixMinutesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TenMinutesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FifteenMinutesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThirtyMinutesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SixtyMinutesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DefaultViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DaysToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DaysToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DaysToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DaysToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DaysToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DaysToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lvUsers As System.Windows.Forms.ListView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents lvGroup As System.Windows.Forms.ListView
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lvLocation As System.Windows.Forms.ListView
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents lvList As System.Windows.Forms.ListView
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents pnlMessage1 As System.Windows.Forms.Panel
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSubject As System.Windows.Forms.ComboBox
    Friend WithEvents RTMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents RectangleShape1 As Microsoft.VisualBasic.PowerPacks.RectangleShape
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents lblView As Label
    Friend WithEvents lvListCalendar As ListView
    Friend WithEvents lblNew As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblCalendar As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents btnPermission As Button
    Friend WithEvents btnDeleteCalendar As Button
    Friend WithEvents btnCreateCalendar As Button
    Friend WithEvents lblTimeNow As Label
    Friend WithEvents Panel4 As Panel
    Friend WithEvents btnContacts As Button
    Friend WithEvents cmbTypeSend As Label
    Friend WithEvents lblWriteMessage As Label
    Friend WithEvents btnHelp As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents StartTime As DateTimePicker
    Friend WithEvents StartDate As DateTimePicker
    Friend WithEvents Label3 As Label
    Friend WithEvents pnlDateTime As Panel
    Friend WithEvents EndTime As DateTimePicker
    Friend WithEvents EndDate As DateTimePicker
    Friend WithEvents pnlDuration As Panel
    Friend WithEvents Duration As DateTimePicker
    Friend WithEvents cmbSelectEnd As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents btnEmailClient As Button
    Friend WithEvents lblClientMobile As Label
    Friend WithEvents lblClientPhone As Label
    Friend WithEvents lblClientName As Label
    Friend WithEvents lblClientFax As Label
    Friend WithEvents lblClientWorkPhone As Label
    Friend WithEvents pnlClient As Panel
    Friend WithEvents pnlDate As Panel
    Friend WithEvents lblOrg As Label
    Friend WithEvents pnlRepeat As Panel
    Friend WithEvents Label5 As Label
    Friend WithEvents cmbRepeat As ComboBox
    Friend WithEvents VScrollBar1 As VScrollBar
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents CalendarList1 As CalendarList
    Friend WithEvents lblLink As Label
    Friend WithEvents lblUnlink As Label
    Friend WithEvents lblMove As Label
    Friend WithEvents lblTableCalendar As Label
    Friend WithEvents Mkc_ColorCombobox1 As mkc_ColorCombobox
    Friend WithEvents edit_list As PictureBox
    Friend WithEvents TwentyMinutesToolStripMenuItem As ToolStripMenuItem

    Private contextItem As System.Windows.Forms.Calendar.CalendarItem
    Private CurrentItem As System.Windows.Forms.Calendar.CalendarItem
    Private CurrentListItem As ItemInfo
    Private nUserID As String
    Private nCalendarName As String
    Private nSelectedUser As Long
    Public nCalendarID As Long
    Private nIsPrivacy As Integer
    Private nIsReadOnly As Integer
    Private nSelectedClientID As Long
    Private nCalendarScale As Long
    Private nViewDefault As Integer
    Public SelectedID As Long
    Private nTabIndexSelected As Integer
    Private nListTypeSelected As Integer
    Private nIDCalendar As Long
    Private nListIndex As Integer
    Public nList As Long
    Private Loading As Boolean
    Private nAllowRead As Boolean
    Private nAllowWrite As Boolean
    Private m_SortingColumn As ColumnHeader
    Public PreLoad As Integer
    Private nTimeScale As Integer
    Public SkipUserIndexChange As Boolean
    Private nCurrentScroll As Integer
End Class
