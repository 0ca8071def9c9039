Partial Class frmCalendar
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalendar))
        Dim CalendarHighlightRange3 As System.Windows.Forms.Calendar.CalendarHighlightRange = New System.Windows.Forms.Calendar.CalendarHighlightRange()
        Dim CalendarHighlightRange4 As System.Windows.Forms.Calendar.CalendarHighlightRange = New System.Windows.Forms.Calendar.CalendarHighlightRange()
        Dim CalendarHighlightRange5 As System.Windows.Forms.Calendar.CalendarHighlightRange = New System.Windows.Forms.Calendar.CalendarHighlightRange()
        Dim CalendarHighlightRange6 As System.Windows.Forms.Calendar.CalendarHighlightRange = New System.Windows.Forms.Calendar.CalendarHighlightRange()
        Dim CalendarHighlightRange7 As System.Windows.Forms.Calendar.CalendarHighlightRange = New System.Windows.Forms.Calendar.CalendarHighlightRange()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lvUsers = New System.Windows.Forms.ListView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lvGroup = New System.Windows.Forms.ListView()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.lvLocation = New System.Windows.Forms.ListView()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.lvList = New System.Windows.Forms.ListView()
        Me.MonthView1 = New System.Windows.Forms.Calendar.MonthView()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnPermission = New System.Windows.Forms.Button()
        Me.btnDeleteCalendar = New System.Windows.Forms.Button()
        Me.btnCreateCalendar = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.lblTimeNow = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Calendar1 = New System.Windows.Forms.Calendar.Calendar()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.lvListCalendar = New System.Windows.Forms.ListView()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnContacts = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblCalendar = New System.Windows.Forms.Label()
        Me.pnlMessage1 = New System.Windows.Forms.Panel()
        Me.edit_list = New System.Windows.Forms.PictureBox()
        Me.lblTableCalendar = New System.Windows.Forms.Label()
        Me.lblMove = New System.Windows.Forms.Label()
        Me.lblUnlink = New System.Windows.Forms.Label()
        Me.lblLink = New System.Windows.Forms.Label()
        Me.pnlRepeat = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbRepeat = New System.Windows.Forms.ComboBox()
        Me.pnlDate = New System.Windows.Forms.Panel()
        Me.cmbSelectEnd = New System.Windows.Forms.ComboBox()
        Me.pnlDuration = New System.Windows.Forms.Panel()
        Me.Duration = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.StartDate = New System.Windows.Forms.DateTimePicker()
        Me.StartTime = New System.Windows.Forms.DateTimePicker()
        Me.pnlDateTime = New System.Windows.Forms.Panel()
        Me.EndDate = New System.Windows.Forms.DateTimePicker()
        Me.EndTime = New System.Windows.Forms.DateTimePicker()
        Me.pnlClient = New System.Windows.Forms.Panel()
        Me.lblOrg = New System.Windows.Forms.Label()
        Me.btnEmailClient = New System.Windows.Forms.Button()
        Me.lblClientName = New System.Windows.Forms.Label()
        Me.lblClientPhone = New System.Windows.Forms.Label()
        Me.lblClientFax = New System.Windows.Forms.Label()
        Me.lblClientMobile = New System.Windows.Forms.Label()
        Me.lblClientWorkPhone = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblWriteMessage = New System.Windows.Forms.Label()
        Me.cmbTypeSend = New System.Windows.Forms.Label()
        Me.lblNew = New System.Windows.Forms.Label()
        Me.lblView = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbSubject = New System.Windows.Forms.ComboBox()
        Me.RTMessage = New System.Windows.Forms.RichTextBox()
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.RectangleShape1 = New Microsoft.VisualBasic.PowerPacks.RectangleShape()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MyCalendarSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalenderSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FiveMinutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SixMinutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TenMinutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FifteenMinutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TwentyMinutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThirtyMinutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SixtyMinutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DefaultViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DaysToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DaysToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DaysToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DaysToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DaysToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DaysToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.CalendarList1 = New PrinoZa.CalendarList()
        Me.Mkc_ColorCombobox1 = New PrinoZa.mkc_ColorCombobox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.Calendar1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlMessage1.SuspendLayout()
        CType(Me.edit_list, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRepeat.SuspendLayout()
        Me.pnlDate.SuspendLayout()
        Me.pnlDuration.SuspendLayout()
        Me.pnlDateTime.SuspendLayout()
        Me.pnlClient.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.MonthView1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.Size = New System.Drawing.Size(953, 569)
        Me.SplitContainer1.SplitterDistance = 270
        Me.SplitContainer1.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 392)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(270, 139)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lvUsers)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(262, 113)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "User"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lvUsers
        '
        Me.lvUsers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvUsers.HideSelection = False
        Me.lvUsers.Location = New System.Drawing.Point(3, 3)
        Me.lvUsers.MultiSelect = False
        Me.lvUsers.Name = "lvUsers"
        Me.lvUsers.Size = New System.Drawing.Size(256, 107)
        Me.lvUsers.TabIndex = 0
        Me.lvUsers.TabStop = False
        Me.lvUsers.UseCompatibleStateImageBehavior = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lvGroup)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(262, 102)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Group"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lvGroup
        '
        Me.lvGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvGroup.HideSelection = False
        Me.lvGroup.Location = New System.Drawing.Point(3, 3)
        Me.lvGroup.MultiSelect = False
        Me.lvGroup.Name = "lvGroup"
        Me.lvGroup.Size = New System.Drawing.Size(256, 96)
        Me.lvGroup.TabIndex = 1
        Me.lvGroup.UseCompatibleStateImageBehavior = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lvLocation)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(262, 102)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Location"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lvLocation
        '
        Me.lvLocation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvLocation.HideSelection = False
        Me.lvLocation.Location = New System.Drawing.Point(3, 3)
        Me.lvLocation.MultiSelect = False
        Me.lvLocation.Name = "lvLocation"
        Me.lvLocation.Size = New System.Drawing.Size(256, 96)
        Me.lvLocation.TabIndex = 1
        Me.lvLocation.UseCompatibleStateImageBehavior = False
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.lvList)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(262, 102)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "List"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'lvList
        '
        Me.lvList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvList.HideSelection = False
        Me.lvList.Location = New System.Drawing.Point(3, 3)
        Me.lvList.MultiSelect = False
        Me.lvList.Name = "lvList"
        Me.lvList.Size = New System.Drawing.Size(256, 96)
        Me.lvList.TabIndex = 1
        Me.lvList.UseCompatibleStateImageBehavior = False
        '
        'MonthView1
        '
        Me.MonthView1.ArrowsColor = System.Drawing.SystemColors.Window
        Me.MonthView1.ArrowsSelectedColor = System.Drawing.Color.Gold
        Me.MonthView1.DayBackgroundColor = System.Drawing.Color.Empty
        Me.MonthView1.DayGrayedText = System.Drawing.SystemColors.GrayText
        Me.MonthView1.DaySelectedBackgroundColor = System.Drawing.SystemColors.Highlight
        Me.MonthView1.DaySelectedColor = System.Drawing.SystemColors.WindowText
        Me.MonthView1.DaySelectedTextColor = System.Drawing.SystemColors.HighlightText
        Me.MonthView1.Dock = System.Windows.Forms.DockStyle.Top
        Me.MonthView1.ItemPadding = New System.Windows.Forms.Padding(2)
        Me.MonthView1.Location = New System.Drawing.Point(0, 0)
        Me.MonthView1.MonthTitleColor = System.Drawing.SystemColors.ActiveCaption
        Me.MonthView1.MonthTitleColorInactive = System.Drawing.SystemColors.InactiveCaption
        Me.MonthView1.MonthTitleTextColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.MonthView1.MonthTitleTextColorInactive = System.Drawing.SystemColors.InactiveCaptionText
        Me.MonthView1.Name = "MonthView1"
        Me.MonthView1.Size = New System.Drawing.Size(270, 392)
        Me.MonthView1.TabIndex = 0
        Me.MonthView1.Text = "MonthView1"
        Me.MonthView1.TodayBorderColor = System.Drawing.Color.Maroon
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnPermission)
        Me.Panel3.Controls.Add(Me.btnDeleteCalendar)
        Me.Panel3.Controls.Add(Me.btnCreateCalendar)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 531)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(270, 38)
        Me.Panel3.TabIndex = 22
        '
        'btnPermission
        '
        Me.btnPermission.Enabled = False
        Me.btnPermission.Location = New System.Drawing.Point(165, 2)
        Me.btnPermission.Name = "btnPermission"
        Me.btnPermission.Size = New System.Drawing.Size(98, 31)
        Me.btnPermission.TabIndex = 24
        Me.btnPermission.Text = "Permission"
        Me.btnPermission.UseVisualStyleBackColor = True
        '
        'btnDeleteCalendar
        '
        Me.btnDeleteCalendar.Enabled = False
        Me.btnDeleteCalendar.Location = New System.Drawing.Point(81, 2)
        Me.btnDeleteCalendar.Name = "btnDeleteCalendar"
        Me.btnDeleteCalendar.Size = New System.Drawing.Size(78, 31)
        Me.btnDeleteCalendar.TabIndex = 23
        Me.btnDeleteCalendar.Text = "Delete"
        Me.btnDeleteCalendar.UseVisualStyleBackColor = True
        '
        'btnCreateCalendar
        '
        Me.btnCreateCalendar.Enabled = False
        Me.btnCreateCalendar.Location = New System.Drawing.Point(7, 2)
        Me.btnCreateCalendar.Name = "btnCreateCalendar"
        Me.btnCreateCalendar.Size = New System.Drawing.Size(68, 31)
        Me.btnCreateCalendar.TabIndex = 22
        Me.btnCreateCalendar.Text = "Create"
        Me.btnCreateCalendar.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.btnHelp)
        Me.Panel2.Controls.Add(Me.lblTimeNow)
        Me.Panel2.Controls.Add(Me.SplitContainer2)
        Me.Panel2.Controls.Add(Me.MenuStrip1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(679, 569)
        Me.Panel2.TabIndex = 4
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(650, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(24, 24)
        Me.btnHelp.TabIndex = 26
        Me.btnHelp.TabStop = False
        Me.btnHelp.UseVisualStyleBackColor = False
        '
        'lblTimeNow
        '
        Me.lblTimeNow.AutoSize = True
        Me.lblTimeNow.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.lblTimeNow.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeNow.ForeColor = System.Drawing.Color.Black
        Me.lblTimeNow.Location = New System.Drawing.Point(283, 5)
        Me.lblTimeNow.Name = "lblTimeNow"
        Me.lblTimeNow.Size = New System.Drawing.Size(45, 15)
        Me.lblTimeNow.TabIndex = 1
        Me.lblTimeNow.Text = "Label3"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 24)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TabControl2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Panel1)
        Me.SplitContainer2.Panel1MinSize = 0
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.SplitContainer2.Panel2.Controls.Add(Me.pnlMessage1)
        Me.SplitContainer2.Panel2MinSize = 0
        Me.SplitContainer2.Size = New System.Drawing.Size(675, 541)
        Me.SplitContainer2.SplitterDistance = 424
        Me.SplitContainer2.SplitterWidth = 1
        Me.SplitContainer2.TabIndex = 12
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage5)
        Me.TabControl2.Controls.Add(Me.TabPage6)
        Me.TabControl2.Controls.Add(Me.TabPage7)
        Me.TabControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl2.Location = New System.Drawing.Point(0, 35)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(675, 389)
        Me.TabControl2.TabIndex = 0
        Me.TabControl2.TabStop = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.CalendarList1)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(667, 363)
        Me.TabPage5.TabIndex = 0
        Me.TabPage5.Text = "Messages"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.Calendar1)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(673, 352)
        Me.TabPage6.TabIndex = 1
        Me.TabPage6.Text = "Calendar"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Calendar1
        '
        Me.Calendar1.Controls.Add(Me.DataGridView1)
        Me.Calendar1.Controls.Add(Me.VScrollBar1)
        Me.Calendar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Calendar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        CalendarHighlightRange3.DayOfWeek = System.DayOfWeek.Monday
        CalendarHighlightRange3.EndTime = System.TimeSpan.Parse("17:00:00")
        CalendarHighlightRange3.StartTime = System.TimeSpan.Parse("08:00:00")
        CalendarHighlightRange4.DayOfWeek = System.DayOfWeek.Tuesday
        CalendarHighlightRange4.EndTime = System.TimeSpan.Parse("17:00:00")
        CalendarHighlightRange4.StartTime = System.TimeSpan.Parse("08:00:00")
        CalendarHighlightRange5.DayOfWeek = System.DayOfWeek.Wednesday
        CalendarHighlightRange5.EndTime = System.TimeSpan.Parse("17:00:00")
        CalendarHighlightRange5.StartTime = System.TimeSpan.Parse("08:00:00")
        CalendarHighlightRange6.DayOfWeek = System.DayOfWeek.Thursday
        CalendarHighlightRange6.EndTime = System.TimeSpan.Parse("17:00:00")
        CalendarHighlightRange6.StartTime = System.TimeSpan.Parse("08:00:00")
        CalendarHighlightRange7.DayOfWeek = System.DayOfWeek.Friday
        CalendarHighlightRange7.EndTime = System.TimeSpan.Parse("17:00:00")
        CalendarHighlightRange7.StartTime = System.TimeSpan.Parse("08:00:00")
        Me.Calendar1.HighlightRanges = New System.Windows.Forms.Calendar.CalendarHighlightRange() {CalendarHighlightRange3, CalendarHighlightRange4, CalendarHighlightRange5, CalendarHighlightRange6, CalendarHighlightRange7}
        Me.Calendar1.Location = New System.Drawing.Point(3, 3)
        Me.Calendar1.Name = "Calendar1"
        Me.Calendar1.Size = New System.Drawing.Size(667, 346)
        Me.Calendar1.TabIndex = 3
        Me.Calendar1.TabStop = False
        Me.Calendar1.Text = "Calendar1"
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(67, 55)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(167, 117)
        Me.DataGridView1.TabIndex = 16
        Me.DataGridView1.Visible = False
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VScrollBar1.LargeChange = 1
        Me.VScrollBar1.Location = New System.Drawing.Point(652, 0)
        Me.VScrollBar1.Maximum = 24
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(15, 172)
        Me.VScrollBar1.TabIndex = 15
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.lvListCalendar)
        Me.TabPage7.Controls.Add(Me.Panel4)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(673, 352)
        Me.TabPage7.TabIndex = 2
        Me.TabPage7.Text = "List"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'lvListCalendar
        '
        Me.lvListCalendar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvListCalendar.HideSelection = False
        Me.lvListCalendar.Location = New System.Drawing.Point(3, 3)
        Me.lvListCalendar.MultiSelect = False
        Me.lvListCalendar.Name = "lvListCalendar"
        Me.lvListCalendar.Size = New System.Drawing.Size(667, 305)
        Me.lvListCalendar.TabIndex = 0
        Me.lvListCalendar.UseCompatibleStateImageBehavior = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.Panel4.Controls.Add(Me.btnDelete)
        Me.Panel4.Controls.Add(Me.btnContacts)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(3, 308)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(667, 41)
        Me.Panel4.TabIndex = 1
        '
        'btnDelete
        '
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.Location = New System.Drawing.Point(473, 4)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(41, 33)
        Me.btnDelete.TabIndex = 10
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnContacts
        '
        Me.btnContacts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnContacts.Image = CType(resources.GetObject("btnContacts.Image"), System.Drawing.Image)
        Me.btnContacts.Location = New System.Drawing.Point(520, 4)
        Me.btnContacts.Name = "btnContacts"
        Me.btnContacts.Size = New System.Drawing.Size(155, 33)
        Me.btnContacts.TabIndex = 9
        Me.btnContacts.Text = " Contacts"
        Me.btnContacts.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.Panel1.Controls.Add(Me.lblCalendar)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(675, 35)
        Me.Panel1.TabIndex = 1
        '
        'lblCalendar
        '
        Me.lblCalendar.AutoSize = True
        Me.lblCalendar.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalendar.ForeColor = System.Drawing.Color.White
        Me.lblCalendar.Location = New System.Drawing.Point(11, 8)
        Me.lblCalendar.Name = "lblCalendar"
        Me.lblCalendar.Size = New System.Drawing.Size(57, 17)
        Me.lblCalendar.TabIndex = 0
        Me.lblCalendar.Text = "Label3"
        '
        'pnlMessage1
        '
        Me.pnlMessage1.Controls.Add(Me.edit_list)
        Me.pnlMessage1.Controls.Add(Me.Mkc_ColorCombobox1)
        Me.pnlMessage1.Controls.Add(Me.lblTableCalendar)
        Me.pnlMessage1.Controls.Add(Me.lblMove)
        Me.pnlMessage1.Controls.Add(Me.lblUnlink)
        Me.pnlMessage1.Controls.Add(Me.lblLink)
        Me.pnlMessage1.Controls.Add(Me.pnlRepeat)
        Me.pnlMessage1.Controls.Add(Me.pnlDate)
        Me.pnlMessage1.Controls.Add(Me.pnlClient)
        Me.pnlMessage1.Controls.Add(Me.Label2)
        Me.pnlMessage1.Controls.Add(Me.lblWriteMessage)
        Me.pnlMessage1.Controls.Add(Me.cmbTypeSend)
        Me.pnlMessage1.Controls.Add(Me.lblNew)
        Me.pnlMessage1.Controls.Add(Me.lblView)
        Me.pnlMessage1.Controls.Add(Me.btnSave)
        Me.pnlMessage1.Controls.Add(Me.Label1)
        Me.pnlMessage1.Controls.Add(Me.cmbSubject)
        Me.pnlMessage1.Controls.Add(Me.RTMessage)
        Me.pnlMessage1.Controls.Add(Me.ShapeContainer2)
        Me.pnlMessage1.Location = New System.Drawing.Point(3, 5)
        Me.pnlMessage1.Name = "pnlMessage1"
        Me.pnlMessage1.Size = New System.Drawing.Size(685, 225)
        Me.pnlMessage1.TabIndex = 21
        '
        'edit_list
        '
        Me.edit_list.Image = CType(resources.GetObject("edit_list.Image"), System.Drawing.Image)
        Me.edit_list.Location = New System.Drawing.Point(310, 10)
        Me.edit_list.Name = "edit_list"
        Me.edit_list.Size = New System.Drawing.Size(18, 22)
        Me.edit_list.TabIndex = 13
        Me.edit_list.TabStop = False
        '
        'lblTableCalendar
        '
        Me.lblTableCalendar.AutoSize = True
        Me.lblTableCalendar.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.lblTableCalendar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTableCalendar.Font = New System.Drawing.Font("Arial Black", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTableCalendar.ForeColor = System.Drawing.Color.White
        Me.lblTableCalendar.Location = New System.Drawing.Point(644, 10)
        Me.lblTableCalendar.Name = "lblTableCalendar"
        Me.lblTableCalendar.Size = New System.Drawing.Size(21, 21)
        Me.lblTableCalendar.TabIndex = 111
        Me.lblTableCalendar.Text = "T"
        '
        'lblMove
        '
        Me.lblMove.AutoSize = True
        Me.lblMove.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.lblMove.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMove.Font = New System.Drawing.Font("Arial Black", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMove.ForeColor = System.Drawing.Color.White
        Me.lblMove.Location = New System.Drawing.Point(468, 175)
        Me.lblMove.Name = "lblMove"
        Me.lblMove.Size = New System.Drawing.Size(51, 21)
        Me.lblMove.TabIndex = 110
        Me.lblMove.Text = "Move"
        '
        'lblUnlink
        '
        Me.lblUnlink.AutoSize = True
        Me.lblUnlink.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.lblUnlink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUnlink.Font = New System.Drawing.Font("Arial Black", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnlink.ForeColor = System.Drawing.Color.White
        Me.lblUnlink.Location = New System.Drawing.Point(644, 175)
        Me.lblUnlink.Name = "lblUnlink"
        Me.lblUnlink.Size = New System.Drawing.Size(22, 21)
        Me.lblUnlink.TabIndex = 109
        Me.lblUnlink.Text = "X"
        '
        'lblLink
        '
        Me.lblLink.AutoSize = True
        Me.lblLink.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.lblLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLink.Font = New System.Drawing.Font("Arial Black", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLink.ForeColor = System.Drawing.Color.White
        Me.lblLink.Location = New System.Drawing.Point(532, 175)
        Me.lblLink.Name = "lblLink"
        Me.lblLink.Size = New System.Drawing.Size(93, 21)
        Me.lblLink.TabIndex = 25
        Me.lblLink.Text = "Link Client"
        '
        'pnlRepeat
        '
        Me.pnlRepeat.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.pnlRepeat.Controls.Add(Me.Label5)
        Me.pnlRepeat.Controls.Add(Me.cmbRepeat)
        Me.pnlRepeat.Location = New System.Drawing.Point(137, 171)
        Me.pnlRepeat.Name = "pnlRepeat"
        Me.pnlRepeat.Size = New System.Drawing.Size(166, 36)
        Me.pnlRepeat.TabIndex = 36
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Repeat"
        '
        'cmbRepeat
        '
        Me.cmbRepeat.FormattingEnabled = True
        Me.cmbRepeat.Location = New System.Drawing.Point(59, 5)
        Me.cmbRepeat.Name = "cmbRepeat"
        Me.cmbRepeat.Size = New System.Drawing.Size(99, 21)
        Me.cmbRepeat.TabIndex = 0
        Me.cmbRepeat.TabStop = False
        '
        'pnlDate
        '
        Me.pnlDate.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.pnlDate.Controls.Add(Me.cmbSelectEnd)
        Me.pnlDate.Controls.Add(Me.pnlDuration)
        Me.pnlDate.Controls.Add(Me.Label3)
        Me.pnlDate.Controls.Add(Me.StartDate)
        Me.pnlDate.Controls.Add(Me.StartTime)
        Me.pnlDate.Controls.Add(Me.pnlDateTime)
        Me.pnlDate.Location = New System.Drawing.Point(11, 37)
        Me.pnlDate.Name = "pnlDate"
        Me.pnlDate.Size = New System.Drawing.Size(422, 67)
        Me.pnlDate.TabIndex = 35
        Me.pnlDate.TabStop = True
        '
        'cmbSelectEnd
        '
        Me.cmbSelectEnd.Enabled = False
        Me.cmbSelectEnd.FormattingEnabled = True
        Me.cmbSelectEnd.ItemHeight = 13
        Me.cmbSelectEnd.Location = New System.Drawing.Point(-2, 35)
        Me.cmbSelectEnd.Name = "cmbSelectEnd"
        Me.cmbSelectEnd.Size = New System.Drawing.Size(89, 21)
        Me.cmbSelectEnd.TabIndex = 4
        '
        'pnlDuration
        '
        Me.pnlDuration.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.pnlDuration.Controls.Add(Me.Duration)
        Me.pnlDuration.Location = New System.Drawing.Point(1, 0)
        Me.pnlDuration.Name = "pnlDuration"
        Me.pnlDuration.Size = New System.Drawing.Size(98, 31)
        Me.pnlDuration.TabIndex = 5
        Me.pnlDuration.TabStop = True
        Me.pnlDuration.Visible = False
        '
        'Duration
        '
        Me.Duration.CustomFormat = "HH:mm"
        Me.Duration.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.Duration.Location = New System.Drawing.Point(3, 3)
        Me.Duration.Name = "Duration"
        Me.Duration.ShowUpDown = True
        Me.Duration.Size = New System.Drawing.Size(79, 20)
        Me.Duration.TabIndex = 104
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(4, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Start Date"
        '
        'StartDate
        '
        Me.StartDate.Location = New System.Drawing.Point(90, 6)
        Me.StartDate.Name = "StartDate"
        Me.StartDate.Size = New System.Drawing.Size(226, 20)
        Me.StartDate.TabIndex = 101
        '
        'StartTime
        '
        Me.StartTime.CustomFormat = "hh:mm  tt"
        Me.StartTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.StartTime.Location = New System.Drawing.Point(323, 6)
        Me.StartTime.Name = "StartTime"
        Me.StartTime.ShowUpDown = True
        Me.StartTime.Size = New System.Drawing.Size(94, 20)
        Me.StartTime.TabIndex = 102
        '
        'pnlDateTime
        '
        Me.pnlDateTime.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.pnlDateTime.Controls.Add(Me.EndDate)
        Me.pnlDateTime.Controls.Add(Me.EndTime)
        Me.pnlDateTime.Location = New System.Drawing.Point(87, 32)
        Me.pnlDateTime.Name = "pnlDateTime"
        Me.pnlDateTime.Size = New System.Drawing.Size(336, 32)
        Me.pnlDateTime.TabIndex = 6
        '
        'EndDate
        '
        Me.EndDate.Location = New System.Drawing.Point(3, 4)
        Me.EndDate.Name = "EndDate"
        Me.EndDate.Size = New System.Drawing.Size(227, 20)
        Me.EndDate.TabIndex = 104
        '
        'EndTime
        '
        Me.EndTime.CustomFormat = "hh:mm tt"
        Me.EndTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.EndTime.Location = New System.Drawing.Point(236, 4)
        Me.EndTime.Name = "EndTime"
        Me.EndTime.ShowUpDown = True
        Me.EndTime.Size = New System.Drawing.Size(94, 20)
        Me.EndTime.TabIndex = 105
        '
        'pnlClient
        '
        Me.pnlClient.BackColor = System.Drawing.Color.PeachPuff
        Me.pnlClient.Controls.Add(Me.lblOrg)
        Me.pnlClient.Controls.Add(Me.btnEmailClient)
        Me.pnlClient.Controls.Add(Me.lblClientName)
        Me.pnlClient.Controls.Add(Me.lblClientPhone)
        Me.pnlClient.Controls.Add(Me.lblClientFax)
        Me.pnlClient.Controls.Add(Me.lblClientMobile)
        Me.pnlClient.Controls.Add(Me.lblClientWorkPhone)
        Me.pnlClient.Location = New System.Drawing.Point(434, 43)
        Me.pnlClient.Name = "pnlClient"
        Me.pnlClient.Size = New System.Drawing.Size(233, 127)
        Me.pnlClient.TabIndex = 34
        '
        'lblOrg
        '
        Me.lblOrg.AutoSize = True
        Me.lblOrg.BackColor = System.Drawing.Color.PeachPuff
        Me.lblOrg.Location = New System.Drawing.Point(3, 3)
        Me.lblOrg.Name = "lblOrg"
        Me.lblOrg.Size = New System.Drawing.Size(69, 13)
        Me.lblOrg.TabIndex = 34
        Me.lblOrg.Text = "Organization:"
        '
        'btnEmailClient
        '
        Me.btnEmailClient.BackColor = System.Drawing.Color.PeachPuff
        Me.btnEmailClient.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEmailClient.Image = CType(resources.GetObject("btnEmailClient.Image"), System.Drawing.Image)
        Me.btnEmailClient.Location = New System.Drawing.Point(195, 2)
        Me.btnEmailClient.Name = "btnEmailClient"
        Me.btnEmailClient.Size = New System.Drawing.Size(35, 25)
        Me.btnEmailClient.TabIndex = 10
        Me.btnEmailClient.UseVisualStyleBackColor = False
        '
        'lblClientName
        '
        Me.lblClientName.AutoSize = True
        Me.lblClientName.BackColor = System.Drawing.Color.PeachPuff
        Me.lblClientName.Location = New System.Drawing.Point(4, 24)
        Me.lblClientName.Name = "lblClientName"
        Me.lblClientName.Size = New System.Drawing.Size(38, 13)
        Me.lblClientName.TabIndex = 29
        Me.lblClientName.Text = "Name:"
        '
        'lblClientPhone
        '
        Me.lblClientPhone.AutoSize = True
        Me.lblClientPhone.BackColor = System.Drawing.Color.PeachPuff
        Me.lblClientPhone.Location = New System.Drawing.Point(4, 44)
        Me.lblClientPhone.Name = "lblClientPhone"
        Me.lblClientPhone.Size = New System.Drawing.Size(41, 13)
        Me.lblClientPhone.TabIndex = 30
        Me.lblClientPhone.Text = "Phone:"
        '
        'lblClientFax
        '
        Me.lblClientFax.AutoSize = True
        Me.lblClientFax.BackColor = System.Drawing.Color.PeachPuff
        Me.lblClientFax.Location = New System.Drawing.Point(4, 105)
        Me.lblClientFax.Name = "lblClientFax"
        Me.lblClientFax.Size = New System.Drawing.Size(27, 13)
        Me.lblClientFax.TabIndex = 33
        Me.lblClientFax.Text = "Fax:"
        '
        'lblClientMobile
        '
        Me.lblClientMobile.AutoSize = True
        Me.lblClientMobile.BackColor = System.Drawing.Color.PeachPuff
        Me.lblClientMobile.Location = New System.Drawing.Point(4, 64)
        Me.lblClientMobile.Name = "lblClientMobile"
        Me.lblClientMobile.Size = New System.Drawing.Size(41, 13)
        Me.lblClientMobile.TabIndex = 31
        Me.lblClientMobile.Text = "Mobile:"
        '
        'lblClientWorkPhone
        '
        Me.lblClientWorkPhone.AutoSize = True
        Me.lblClientWorkPhone.BackColor = System.Drawing.Color.PeachPuff
        Me.lblClientWorkPhone.Location = New System.Drawing.Point(4, 85)
        Me.lblClientWorkPhone.Name = "lblClientWorkPhone"
        Me.lblClientWorkPhone.Size = New System.Drawing.Size(52, 13)
        Me.lblClientWorkPhone.TabIndex = 32
        Me.lblClientWorkPhone.Text = "Work Ph:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.Font = New System.Drawing.Font("Arial Black", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(458, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(54, 21)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Share"
        '
        'lblWriteMessage
        '
        Me.lblWriteMessage.AutoSize = True
        Me.lblWriteMessage.BackColor = System.Drawing.Color.White
        Me.lblWriteMessage.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblWriteMessage.Location = New System.Drawing.Point(15, 107)
        Me.lblWriteMessage.Name = "lblWriteMessage"
        Me.lblWriteMessage.Size = New System.Drawing.Size(78, 13)
        Me.lblWriteMessage.TabIndex = 27
        Me.lblWriteMessage.Text = "Write Message"
        '
        'cmbTypeSend
        '
        Me.cmbTypeSend.AutoSize = True
        Me.cmbTypeSend.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.cmbTypeSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTypeSend.ForeColor = System.Drawing.Color.White
        Me.cmbTypeSend.Location = New System.Drawing.Point(14, 177)
        Me.cmbTypeSend.Name = "cmbTypeSend"
        Me.cmbTypeSend.Size = New System.Drawing.Size(57, 17)
        Me.cmbTypeSend.TabIndex = 26
        Me.cmbTypeSend.Text = "Label3"
        '
        'lblNew
        '
        Me.lblNew.AutoSize = True
        Me.lblNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.lblNew.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNew.Font = New System.Drawing.Font("Arial Black", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNew.ForeColor = System.Drawing.Color.White
        Me.lblNew.Location = New System.Drawing.Point(399, 10)
        Me.lblNew.Name = "lblNew"
        Me.lblNew.Size = New System.Drawing.Size(45, 21)
        Me.lblNew.TabIndex = 25
        Me.lblNew.Text = "New"
        '
        'lblView
        '
        Me.lblView.AutoSize = True
        Me.lblView.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.lblView.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblView.Font = New System.Drawing.Font("Arial Black", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblView.ForeColor = System.Drawing.Color.White
        Me.lblView.Location = New System.Drawing.Point(526, 10)
        Me.lblView.Name = "lblView"
        Me.lblView.Size = New System.Drawing.Size(99, 21)
        Me.lblView.TabIndex = 24
        Me.lblView.Text = "View Client"
        Me.lblView.Visible = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.btnSave.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(309, 171)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(119, 32)
        Me.btnSave.TabIndex = 107
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(27, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 17)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Subject"
        '
        'cmbSubject
        '
        Me.cmbSubject.FormattingEnabled = True
        Me.cmbSubject.Location = New System.Drawing.Point(101, 10)
        Me.cmbSubject.MaxLength = 50
        Me.cmbSubject.Name = "cmbSubject"
        Me.cmbSubject.Size = New System.Drawing.Size(203, 21)
        Me.cmbSubject.TabIndex = 100
        '
        'RTMessage
        '
        Me.RTMessage.ForeColor = System.Drawing.Color.Black
        Me.RTMessage.Location = New System.Drawing.Point(12, 100)
        Me.RTMessage.MaxLength = 512
        Me.RTMessage.Name = "RTMessage"
        Me.RTMessage.Size = New System.Drawing.Size(416, 68)
        Me.RTMessage.TabIndex = 106
        Me.RTMessage.Text = ""
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.RectangleShape1})
        Me.ShapeContainer2.Size = New System.Drawing.Size(685, 225)
        Me.ShapeContainer2.TabIndex = 20
        Me.ShapeContainer2.TabStop = False
        '
        'RectangleShape1
        '
        Me.RectangleShape1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.RectangleShape1.CornerRadius = 5
        Me.RectangleShape1.FillColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.RectangleShape1.FillGradientColor = System.Drawing.Color.LightBlue
        Me.RectangleShape1.FillStyle = Microsoft.VisualBasic.PowerPacks.FillStyle.Solid
        Me.RectangleShape1.Location = New System.Drawing.Point(6, 4)
        Me.RectangleShape1.Name = "RectangleShape1"
        Me.RectangleShape1.Size = New System.Drawing.Size(672, 204)
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AllowMerge = False
        Me.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MyCalendarSettingsToolStripMenuItem, Me.CalenderSettingsToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(675, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MyCalendarSettingsToolStripMenuItem
        '
        Me.MyCalendarSettingsToolStripMenuItem.Name = "MyCalendarSettingsToolStripMenuItem"
        Me.MyCalendarSettingsToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.MyCalendarSettingsToolStripMenuItem.Text = "Print"
        '
        'CalenderSettingsToolStripMenuItem
        '
        Me.CalenderSettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ScaleToolStripMenuItem, Me.DefaultViewToolStripMenuItem})
        Me.CalenderSettingsToolStripMenuItem.Name = "CalenderSettingsToolStripMenuItem"
        Me.CalenderSettingsToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.CalenderSettingsToolStripMenuItem.Text = "Settings"
        '
        'ScaleToolStripMenuItem
        '
        Me.ScaleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FiveMinutesToolStripMenuItem, Me.SixMinutesToolStripMenuItem, Me.TenMinutesToolStripMenuItem, Me.FifteenMinutesToolStripMenuItem, Me.TwentyMinutesToolStripMenuItem, Me.ThirtyMinutesToolStripMenuItem, Me.SixtyMinutesToolStripMenuItem})
        Me.ScaleToolStripMenuItem.Name = "ScaleToolStripMenuItem"
        Me.ScaleToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.ScaleToolStripMenuItem.Text = "Scale"
        '
        'FiveMinutesToolStripMenuItem
        '
        Me.FiveMinutesToolStripMenuItem.CheckOnClick = True
        Me.FiveMinutesToolStripMenuItem.Name = "FiveMinutesToolStripMenuItem"
        Me.FiveMinutesToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.FiveMinutesToolStripMenuItem.Text = "Five Minutes"
        '
        'SixMinutesToolStripMenuItem
        '
        Me.SixMinutesToolStripMenuItem.CheckOnClick = True
        Me.SixMinutesToolStripMenuItem.Name = "SixMinutesToolStripMenuItem"
        Me.SixMinutesToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.SixMinutesToolStripMenuItem.Text = "Six Minutes"
        '
        'TenMinutesToolStripMenuItem
        '
        Me.TenMinutesToolStripMenuItem.CheckOnClick = True
        Me.TenMinutesToolStripMenuItem.Name = "TenMinutesToolStripMenuItem"
        Me.TenMinutesToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.TenMinutesToolStripMenuItem.Text = "Ten Minutes"
        '
        'FifteenMinutesToolStripMenuItem
        '
        Me.FifteenMinutesToolStripMenuItem.Checked = True
        Me.FifteenMinutesToolStripMenuItem.CheckOnClick = True
        Me.FifteenMinutesToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FifteenMinutesToolStripMenuItem.Name = "FifteenMinutesToolStripMenuItem"
        Me.FifteenMinutesToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.FifteenMinutesToolStripMenuItem.Text = "Fifteen Minutes"
        '
        'TwentyMinutesToolStripMenuItem
        '
        Me.TwentyMinutesToolStripMenuItem.Name = "TwentyMinutesToolStripMenuItem"
        Me.TwentyMinutesToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.TwentyMinutesToolStripMenuItem.Text = "Twenty Minutes"
        '
        'ThirtyMinutesToolStripMenuItem
        '
        Me.ThirtyMinutesToolStripMenuItem.CheckOnClick = True
        Me.ThirtyMinutesToolStripMenuItem.Name = "ThirtyMinutesToolStripMenuItem"
        Me.ThirtyMinutesToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.ThirtyMinutesToolStripMenuItem.Text = "Thirty Minutes"
        '
        'SixtyMinutesToolStripMenuItem
        '
        Me.SixtyMinutesToolStripMenuItem.CheckOnClick = True
        Me.SixtyMinutesToolStripMenuItem.Name = "SixtyMinutesToolStripMenuItem"
        Me.SixtyMinutesToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.SixtyMinutesToolStripMenuItem.Text = "Sixty Minutes"
        '
        'DefaultViewToolStripMenuItem
        '
        Me.DefaultViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DayToolStripMenuItem, Me.DaysToolStripMenuItem, Me.DaysToolStripMenuItem1, Me.DaysToolStripMenuItem2, Me.DaysToolStripMenuItem3, Me.DaysToolStripMenuItem4, Me.DaysToolStripMenuItem5})
        Me.DefaultViewToolStripMenuItem.Name = "DefaultViewToolStripMenuItem"
        Me.DefaultViewToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
        Me.DefaultViewToolStripMenuItem.Text = "View"
        '
        'DayToolStripMenuItem
        '
        Me.DayToolStripMenuItem.CheckOnClick = True
        Me.DayToolStripMenuItem.Name = "DayToolStripMenuItem"
        Me.DayToolStripMenuItem.Size = New System.Drawing.Size(108, 22)
        Me.DayToolStripMenuItem.Text = "1 Day"
        '
        'DaysToolStripMenuItem
        '
        Me.DaysToolStripMenuItem.Name = "DaysToolStripMenuItem"
        Me.DaysToolStripMenuItem.Size = New System.Drawing.Size(108, 22)
        Me.DaysToolStripMenuItem.Text = "2 Days"
        '
        'DaysToolStripMenuItem1
        '
        Me.DaysToolStripMenuItem1.Name = "DaysToolStripMenuItem1"
        Me.DaysToolStripMenuItem1.Size = New System.Drawing.Size(108, 22)
        Me.DaysToolStripMenuItem1.Text = "3 Days"
        '
        'DaysToolStripMenuItem2
        '
        Me.DaysToolStripMenuItem2.Name = "DaysToolStripMenuItem2"
        Me.DaysToolStripMenuItem2.Size = New System.Drawing.Size(108, 22)
        Me.DaysToolStripMenuItem2.Text = "4 Days"
        '
        'DaysToolStripMenuItem3
        '
        Me.DaysToolStripMenuItem3.Name = "DaysToolStripMenuItem3"
        Me.DaysToolStripMenuItem3.Size = New System.Drawing.Size(108, 22)
        Me.DaysToolStripMenuItem3.Text = "5 Days"
        '
        'DaysToolStripMenuItem4
        '
        Me.DaysToolStripMenuItem4.Name = "DaysToolStripMenuItem4"
        Me.DaysToolStripMenuItem4.Size = New System.Drawing.Size(108, 22)
        Me.DaysToolStripMenuItem4.Text = "6 Days"
        '
        'DaysToolStripMenuItem5
        '
        Me.DaysToolStripMenuItem5.Name = "DaysToolStripMenuItem5"
        Me.DaysToolStripMenuItem5.Size = New System.Drawing.Size(108, 22)
        Me.DaysToolStripMenuItem5.Text = "7 Days"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(30, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'CalendarList1
        '
        Me.CalendarList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CalendarList1.Location = New System.Drawing.Point(3, 3)
        Me.CalendarList1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CalendarList1.Name = "CalendarList1"
        Me.CalendarList1.Size = New System.Drawing.Size(661, 357)
        Me.CalendarList1.TabIndex = 0
        '
        'Mkc_ColorCombobox1
        '
        Me.Mkc_ColorCombobox1.ColorType = PrinoZa.mkc_ColorCombobox.ColorEnum.CustomColor
        Me.Mkc_ColorCombobox1.FocusStyle = PrinoZa.mkc_ColorCombobox.FocusStyleEnum.IDE
        Me.Mkc_ColorCombobox1.Location = New System.Drawing.Point(334, 10)
        Me.Mkc_ColorCombobox1.Name = "Mkc_ColorCombobox1"
        Me.Mkc_ColorCombobox1.SelectedColor = System.Drawing.Color.White
        Me.Mkc_ColorCombobox1.Size = New System.Drawing.Size(59, 20)
        Me.Mkc_ColorCombobox1.TabIndex = 112
        '
        'frmCalendar
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(953, 569)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmCalendar"
        Me.ShowInTaskbar = False
        Me.Text = "Planner"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.Calendar1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlMessage1.ResumeLayout(False)
        Me.pnlMessage1.PerformLayout()
        CType(Me.edit_list, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRepeat.ResumeLayout(False)
        Me.pnlRepeat.PerformLayout()
        Me.pnlDate.ResumeLayout(False)
        Me.pnlDate.PerformLayout()
        Me.pnlDuration.ResumeLayout(False)
        Me.pnlDateTime.ResumeLayout(False)
        Me.pnlClient.ResumeLayout(False)
        Me.pnlClient.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
