Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AccessLevelsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModifyUserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangePasswordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServicePermissionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DesignModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClientDetailsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServicesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddNewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddNewToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModifyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResourcesToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OrganisationDetailsToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResourcesToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdjustmentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServicesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResourcesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SummaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LedgerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CaseNoteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DSSDataExchangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DSSDataExchangeWebsiteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OASISToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GenerateCCMDSFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AccountToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MyAccountToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TutorialsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblReminder = New System.Windows.Forms.Label()
        Me.chkA = New System.Windows.Forms.CheckBox()
        Me.chkC = New System.Windows.Forms.CheckBox()
        Me.chkB = New System.Windows.Forms.CheckBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnGeneralRecords = New System.Windows.Forms.Button()
        Me.btnCalendar = New System.Windows.Forms.Button()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lblNewMessages = New System.Windows.Forms.Label()
        Me.lblGeneralRecords = New System.Windows.Forms.Label()
        Me.lblSearch = New System.Windows.Forms.Label()
        Me.lblCalendar = New System.Windows.Forms.Label()
        Me.TimerUW = New System.Windows.Forms.Timer(Me.components)
        Me.TimerCheckCalendar = New System.Windows.Forms.Timer(Me.components)
        Me.tmExt = New System.Windows.Forms.Timer(Me.components)
        Me.lblMode = New System.Windows.Forms.Label()
        Me.TimerBrowser = New System.Windows.Forms.Timer(Me.components)
        Me.lstTimeTest = New System.Windows.Forms.ListBox()
        Me.TimerKeyboard = New System.Windows.Forms.Timer(Me.components)
        Me.TimerColorChange = New System.Windows.Forms.Timer(Me.components)
        Me.TimerMessage = New System.Windows.Forms.Timer(Me.components)
        Me.picStarRating = New System.Windows.Forms.PictureBox()
        Me.picServiceType = New System.Windows.Forms.PictureBox()
        Me.picContactType = New System.Windows.Forms.PictureBox()
        Me.picCustomControl = New System.Windows.Forms.Button()
        Me.TimerCloneUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.lblOffice = New System.Windows.Forms.Label()
        Me.btnDEXData = New System.Windows.Forms.Button()
        Me.TimerWebSync = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.UpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestartUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.picStarRating, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picServiceType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picContactType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MainToolStripMenuItem, Me.ResourcesToolStripMenuItem3, Me.ReportToolStripMenuItem, Me.AccountToolStripMenuItem, Me.HelpToolStripMenuItem, Me.LogToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1142, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MainToolStripMenuItem
        '
        Me.MainToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserToolStripMenuItem, Me.DesignModeToolStripMenuItem, Me.SettingsToolStripMenuItem1, Me.OrganisationDetailsToolStripMenuItem2})
        Me.MainToolStripMenuItem.Name = "MainToolStripMenuItem"
        Me.MainToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.MainToolStripMenuItem.Text = "Main"
        '
        'UserToolStripMenuItem
        '
        Me.UserToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AccessLevelsToolStripMenuItem, Me.CreateUserToolStripMenuItem, Me.ModifyUserToolStripMenuItem, Me.ChangePasswordToolStripMenuItem, Me.ServicePermissionsToolStripMenuItem})
        Me.UserToolStripMenuItem.Name = "UserToolStripMenuItem"
        Me.UserToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.UserToolStripMenuItem.Text = "Users"
        '
        'AccessLevelsToolStripMenuItem
        '
        Me.AccessLevelsToolStripMenuItem.Name = "AccessLevelsToolStripMenuItem"
        Me.AccessLevelsToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.AccessLevelsToolStripMenuItem.Text = "Access Levels"
        '
        'CreateUserToolStripMenuItem
        '
        Me.CreateUserToolStripMenuItem.Name = "CreateUserToolStripMenuItem"
        Me.CreateUserToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.CreateUserToolStripMenuItem.Text = "Create User"
        '
        'ModifyUserToolStripMenuItem
        '
        Me.ModifyUserToolStripMenuItem.Name = "ModifyUserToolStripMenuItem"
        Me.ModifyUserToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.ModifyUserToolStripMenuItem.Text = "Modify User"
        '
        'ChangePasswordToolStripMenuItem
        '
        Me.ChangePasswordToolStripMenuItem.Name = "ChangePasswordToolStripMenuItem"
        Me.ChangePasswordToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.ChangePasswordToolStripMenuItem.Text = "Change Password"
        '
        'ServicePermissionsToolStripMenuItem
        '
        Me.ServicePermissionsToolStripMenuItem.Name = "ServicePermissionsToolStripMenuItem"
        Me.ServicePermissionsToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.ServicePermissionsToolStripMenuItem.Text = "Service Permissions"
        '
        'DesignModeToolStripMenuItem
        '
        Me.DesignModeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClientDetailsToolStripMenuItem, Me.ServicesToolStripMenuItem, Me.ResourcesToolStripMenuItem2})
        Me.DesignModeToolStripMenuItem.Name = "DesignModeToolStripMenuItem"
        Me.DesignModeToolStripMenuItem.Size = New System.Drawing.Size(142, 22)
        Me.DesignModeToolStripMenuItem.Text = "Design"
        '
        'ClientDetailsToolStripMenuItem
        '
        Me.ClientDetailsToolStripMenuItem.Name = "ClientDetailsToolStripMenuItem"
        Me.ClientDetailsToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.ClientDetailsToolStripMenuItem.Text = "Client Details"
        '
        'ServicesToolStripMenuItem
        '
        Me.ServicesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewToolStripMenuItem, Me.AddNewToolStripMenuItem1, Me.ModifyToolStripMenuItem})
        Me.ServicesToolStripMenuItem.Name = "ServicesToolStripMenuItem"
        Me.ServicesToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.ServicesToolStripMenuItem.Text = "Services"
        '
        'AddNewToolStripMenuItem
        '
        Me.AddNewToolStripMenuItem.Name = "AddNewToolStripMenuItem"
        Me.AddNewToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.AddNewToolStripMenuItem.Text = "Import"
        '
        'AddNewToolStripMenuItem1
        '
        Me.AddNewToolStripMenuItem1.Name = "AddNewToolStripMenuItem1"
        Me.AddNewToolStripMenuItem1.Size = New System.Drawing.Size(110, 22)
        Me.AddNewToolStripMenuItem1.Text = "New"
        '
        'ModifyToolStripMenuItem
        '
        Me.ModifyToolStripMenuItem.Name = "ModifyToolStripMenuItem"
        Me.ModifyToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.ModifyToolStripMenuItem.Text = "Edit"
        '
        'ResourcesToolStripMenuItem2
        '
        Me.ResourcesToolStripMenuItem2.BackColor = System.Drawing.Color.LightGray
        Me.ResourcesToolStripMenuItem2.Name = "ResourcesToolStripMenuItem2"
        Me.ResourcesToolStripMenuItem2.Size = New System.Drawing.Size(143, 22)
        Me.ResourcesToolStripMenuItem2.Text = "Resources"
        Me.ResourcesToolStripMenuItem2.Visible = False
        '
        'SettingsToolStripMenuItem1
        '
        Me.SettingsToolStripMenuItem1.Name = "SettingsToolStripMenuItem1"
        Me.SettingsToolStripMenuItem1.Size = New System.Drawing.Size(142, 22)
        Me.SettingsToolStripMenuItem1.Text = "Settings"
        '
        'OrganisationDetailsToolStripMenuItem2
        '
        Me.OrganisationDetailsToolStripMenuItem2.Name = "OrganisationDetailsToolStripMenuItem2"
        Me.OrganisationDetailsToolStripMenuItem2.Size = New System.Drawing.Size(142, 22)
        Me.OrganisationDetailsToolStripMenuItem2.Text = "Organization"
        '
        'ResourcesToolStripMenuItem3
        '
        Me.ResourcesToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditToolStripMenuItem1, Me.AdjustmentsToolStripMenuItem})
        Me.ResourcesToolStripMenuItem3.Name = "ResourcesToolStripMenuItem3"
        Me.ResourcesToolStripMenuItem3.Size = New System.Drawing.Size(72, 20)
        Me.ResourcesToolStripMenuItem3.Text = "Resources"
        '
        'EditToolStripMenuItem1
        '
        Me.EditToolStripMenuItem1.Name = "EditToolStripMenuItem1"
        Me.EditToolStripMenuItem1.Size = New System.Drawing.Size(141, 22)
        Me.EditToolStripMenuItem1.Text = "Edit"
        '
        'AdjustmentsToolStripMenuItem
        '
        Me.AdjustmentsToolStripMenuItem.Name = "AdjustmentsToolStripMenuItem"
        Me.AdjustmentsToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.AdjustmentsToolStripMenuItem.Text = "Adjustments"
        '
        'ReportToolStripMenuItem
        '
        Me.ReportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClientToolStripMenuItem, Me.ServicesToolStripMenuItem1, Me.ResourcesToolStripMenuItem1, Me.CaseNoteToolStripMenuItem, Me.LogToolStripMenuItem1, Me.DSSDataExchangeToolStripMenuItem, Me.OASISToolStripMenuItem})
        Me.ReportToolStripMenuItem.Name = "ReportToolStripMenuItem"
        Me.ReportToolStripMenuItem.Size = New System.Drawing.Size(96, 20)
        Me.ReportToolStripMenuItem.Text = "Global Reports"
        '
        'ClientToolStripMenuItem
        '
        Me.ClientToolStripMenuItem.Name = "ClientToolStripMenuItem"
        Me.ClientToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.ClientToolStripMenuItem.Text = "Clients"
        '
        'ServicesToolStripMenuItem1
        '
        Me.ServicesToolStripMenuItem1.Name = "ServicesToolStripMenuItem1"
        Me.ServicesToolStripMenuItem1.Size = New System.Drawing.Size(175, 22)
        Me.ServicesToolStripMenuItem1.Text = "Services"
        '
        'ResourcesToolStripMenuItem1
        '
        Me.ResourcesToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SummaryToolStripMenuItem, Me.LedgerToolStripMenuItem})
        Me.ResourcesToolStripMenuItem1.Name = "ResourcesToolStripMenuItem1"
        Me.ResourcesToolStripMenuItem1.Size = New System.Drawing.Size(175, 22)
        Me.ResourcesToolStripMenuItem1.Text = "Resources"
        '
        'SummaryToolStripMenuItem
        '
        Me.SummaryToolStripMenuItem.Name = "SummaryToolStripMenuItem"
        Me.SummaryToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.SummaryToolStripMenuItem.Text = "Summary"
        '
        'LedgerToolStripMenuItem
        '
        Me.LedgerToolStripMenuItem.Name = "LedgerToolStripMenuItem"
        Me.LedgerToolStripMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.LedgerToolStripMenuItem.Text = "Journal"
        '
        'CaseNoteToolStripMenuItem
        '
        Me.CaseNoteToolStripMenuItem.Name = "CaseNoteToolStripMenuItem"
        Me.CaseNoteToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.CaseNoteToolStripMenuItem.Text = "Case Note"
        '
        'LogToolStripMenuItem1
        '
        Me.LogToolStripMenuItem1.Name = "LogToolStripMenuItem1"
        Me.LogToolStripMenuItem1.Size = New System.Drawing.Size(175, 22)
        Me.LogToolStripMenuItem1.Text = "User Log"
        '
        'DSSDataExchangeToolStripMenuItem
        '
        Me.DSSDataExchangeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GenerateToolStripMenuItem, Me.ImportToolStripMenuItem, Me.DSSDataExchangeWebsiteToolStripMenuItem})
        Me.DSSDataExchangeToolStripMenuItem.Name = "DSSDataExchangeToolStripMenuItem"
        Me.DSSDataExchangeToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.DSSDataExchangeToolStripMenuItem.Text = "DSS Data Exchange"
        '
        'GenerateToolStripMenuItem
        '
        Me.GenerateToolStripMenuItem.Name = "GenerateToolStripMenuItem"
        Me.GenerateToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.GenerateToolStripMenuItem.Text = "Generate  Data Exchange File"
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.ImportToolStripMenuItem.Text = "Setup Outlet Activity/Organisation Data"
        '
        'DSSDataExchangeWebsiteToolStripMenuItem
        '
        Me.DSSDataExchangeWebsiteToolStripMenuItem.Name = "DSSDataExchangeWebsiteToolStripMenuItem"
        Me.DSSDataExchangeWebsiteToolStripMenuItem.Size = New System.Drawing.Size(283, 22)
        Me.DSSDataExchangeWebsiteToolStripMenuItem.Text = "DSS Data Exchange Website"
        '
        'OASISToolStripMenuItem
        '
        Me.OASISToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GenerateCCMDSFileToolStripMenuItem})
        Me.OASISToolStripMenuItem.Name = "OASISToolStripMenuItem"
        Me.OASISToolStripMenuItem.Size = New System.Drawing.Size(175, 22)
        Me.OASISToolStripMenuItem.Text = "OASIS"
        '
        'GenerateCCMDSFileToolStripMenuItem
        '
        Me.GenerateCCMDSFileToolStripMenuItem.Name = "GenerateCCMDSFileToolStripMenuItem"
        Me.GenerateCCMDSFileToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.GenerateCCMDSFileToolStripMenuItem.Text = "Generate CCMDS File"
        '
        'AccountToolStripMenuItem
        '
        Me.AccountToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MyAccountToolStripMenuItem})
        Me.AccountToolStripMenuItem.Name = "AccountToolStripMenuItem"
        Me.AccountToolStripMenuItem.Size = New System.Drawing.Size(64, 20)
        Me.AccountToolStripMenuItem.Text = "Account"
        Me.AccountToolStripMenuItem.Visible = False
        '
        'MyAccountToolStripMenuItem
        '
        Me.MyAccountToolStripMenuItem.Name = "MyAccountToolStripMenuItem"
        Me.MyAccountToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.MyAccountToolStripMenuItem.Text = "VELMERIX Flex Account"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem1, Me.TutorialsToolStripMenuItem, Me.AboutToolStripMenuItem, Me.UpdateToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.HelpToolStripMenuItem1.Text = "Help"
        '
        'TutorialsToolStripMenuItem
        '
        Me.TutorialsToolStripMenuItem.Name = "TutorialsToolStripMenuItem"
        Me.TutorialsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.TutorialsToolStripMenuItem.Text = "Tutorials"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'LogToolStripMenuItem
        '
        Me.LogToolStripMenuItem.Name = "LogToolStripMenuItem"
        Me.LogToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.LogToolStripMenuItem.Text = "Logout"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Panel1.Controls.Add(Me.lblReminder)
        Me.Panel1.Controls.Add(Me.chkA)
        Me.Panel1.Controls.Add(Me.chkC)
        Me.Panel1.Controls.Add(Me.chkB)
        Me.Panel1.Controls.Add(Me.btnHelp)
        Me.Panel1.Controls.Add(Me.btnGeneralRecords)
        Me.Panel1.Controls.Add(Me.btnCalendar)
        Me.Panel1.Controls.Add(Me.btnSearch)
        Me.Panel1.Controls.Add(Me.lblNewMessages)
        Me.Panel1.Controls.Add(Me.lblGeneralRecords)
        Me.Panel1.Controls.Add(Me.lblSearch)
        Me.Panel1.Controls.Add(Me.lblCalendar)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1142, 47)
        Me.Panel1.TabIndex = 3
        '
        'lblReminder
        '
        Me.lblReminder.AutoSize = True
        Me.lblReminder.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReminder.ForeColor = System.Drawing.Color.White
        Me.lblReminder.Location = New System.Drawing.Point(3, 5)
        Me.lblReminder.Name = "lblReminder"
        Me.lblReminder.Size = New System.Drawing.Size(0, 15)
        Me.lblReminder.TabIndex = 31
        '
        'chkA
        '
        Me.chkA.AutoSize = True
        Me.chkA.Location = New System.Drawing.Point(236, 28)
        Me.chkA.Name = "chkA"
        Me.chkA.Size = New System.Drawing.Size(15, 14)
        Me.chkA.TabIndex = 30
        Me.chkA.UseVisualStyleBackColor = True
        '
        'chkC
        '
        Me.chkC.AutoSize = True
        Me.chkC.Location = New System.Drawing.Point(677, 28)
        Me.chkC.Name = "chkC"
        Me.chkC.Size = New System.Drawing.Size(15, 14)
        Me.chkC.TabIndex = 29
        Me.chkC.UseVisualStyleBackColor = True
        '
        'chkB
        '
        Me.chkB.AutoSize = True
        Me.chkB.Location = New System.Drawing.Point(428, 28)
        Me.chkB.Name = "chkB"
        Me.chkB.Size = New System.Drawing.Size(15, 14)
        Me.chkB.TabIndex = 28
        Me.chkB.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(1117, 1)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(24, 24)
        Me.btnHelp.TabIndex = 27
        Me.btnHelp.TabStop = False
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnGeneralRecords
        '
        Me.btnGeneralRecords.BackColor = System.Drawing.Color.Transparent
        Me.btnGeneralRecords.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGeneralRecords.Image = CType(resources.GetObject("btnGeneralRecords.Image"), System.Drawing.Image)
        Me.btnGeneralRecords.Location = New System.Drawing.Point(630, 3)
        Me.btnGeneralRecords.Name = "btnGeneralRecords"
        Me.btnGeneralRecords.Size = New System.Drawing.Size(41, 41)
        Me.btnGeneralRecords.TabIndex = 1
        Me.btnGeneralRecords.UseVisualStyleBackColor = False
        '
        'btnCalendar
        '
        Me.btnCalendar.BackColor = System.Drawing.Color.Transparent
        Me.btnCalendar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCalendar.Image = CType(resources.GetObject("btnCalendar.Image"), System.Drawing.Image)
        Me.btnCalendar.Location = New System.Drawing.Point(189, 3)
        Me.btnCalendar.Name = "btnCalendar"
        Me.btnCalendar.Size = New System.Drawing.Size(41, 41)
        Me.btnCalendar.TabIndex = 2
        Me.btnCalendar.UseVisualStyleBackColor = False
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.Transparent
        Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearch.Image = CType(resources.GetObject("btnSearch.Image"), System.Drawing.Image)
        Me.btnSearch.Location = New System.Drawing.Point(382, 3)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(41, 41)
        Me.btnSearch.TabIndex = 0
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'lblNewMessages
        '
        Me.lblNewMessages.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lblNewMessages.Location = New System.Drawing.Point(96, 3)
        Me.lblNewMessages.Name = "lblNewMessages"
        Me.lblNewMessages.Size = New System.Drawing.Size(87, 41)
        Me.lblNewMessages.TabIndex = 6
        Me.lblNewMessages.Text = "You have new     messages"
        Me.lblNewMessages.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblNewMessages.Visible = False
        '
        'lblGeneralRecords
        '
        Me.lblGeneralRecords.AutoSize = True
        Me.lblGeneralRecords.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGeneralRecords.ForeColor = System.Drawing.Color.White
        Me.lblGeneralRecords.Location = New System.Drawing.Point(673, 5)
        Me.lblGeneralRecords.Name = "lblGeneralRecords"
        Me.lblGeneralRecords.Size = New System.Drawing.Size(130, 20)
        Me.lblGeneralRecords.TabIndex = 5
        Me.lblGeneralRecords.Text = "General Records"
        '
        'lblSearch
        '
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearch.ForeColor = System.Drawing.Color.White
        Me.lblSearch.Location = New System.Drawing.Point(424, 5)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(152, 20)
        Me.lblSearch.TabIndex = 2
        Me.lblSearch.Text = "Search && Add Client"
        '
        'lblCalendar
        '
        Me.lblCalendar.AutoSize = True
        Me.lblCalendar.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCalendar.ForeColor = System.Drawing.Color.White
        Me.lblCalendar.Location = New System.Drawing.Point(232, 5)
        Me.lblCalendar.Name = "lblCalendar"
        Me.lblCalendar.Size = New System.Drawing.Size(63, 20)
        Me.lblCalendar.TabIndex = 0
        Me.lblCalendar.Text = "Planner"
        '
        'TimerUW
        '
        '
        'TimerCheckCalendar
        '
        Me.TimerCheckCalendar.Interval = 60000
        '
        'tmExt
        '
        '
        'lblMode
        '
        Me.lblMode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMode.AutoSize = True
        Me.lblMode.BackColor = System.Drawing.Color.White
        Me.lblMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMode.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblMode.Location = New System.Drawing.Point(963, 5)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(47, 13)
        Me.lblMode.TabIndex = 28
        Me.lblMode.Text = "Network"
        '
        'TimerBrowser
        '
        Me.TimerBrowser.Interval = 3000
        '
        'lstTimeTest
        '
        Me.lstTimeTest.Dock = System.Windows.Forms.DockStyle.Right
        Me.lstTimeTest.FormattingEnabled = True
        Me.lstTimeTest.Location = New System.Drawing.Point(942, 71)
        Me.lstTimeTest.Name = "lstTimeTest"
        Me.lstTimeTest.Size = New System.Drawing.Size(200, 405)
        Me.lstTimeTest.TabIndex = 32
        Me.lstTimeTest.TabStop = False
        Me.lstTimeTest.Visible = False
        '
        'TimerKeyboard
        '
        Me.TimerKeyboard.Interval = 500
        '
        'TimerColorChange
        '
        Me.TimerColorChange.Interval = 1000
        '
        'TimerMessage
        '
        Me.TimerMessage.Interval = 300000
        '
        'picStarRating
        '
        Me.picStarRating.Image = My.Resources.Resources.star_rating_small
        Me.picStarRating.Location = New System.Drawing.Point(12, 264)
        Me.picStarRating.Name = "picStarRating"
        Me.picStarRating.Size = New System.Drawing.Size(180, 35)
        Me.picStarRating.TabIndex = 40
        Me.picStarRating.TabStop = False
        Me.picStarRating.Visible = False
        '
        'picServiceType
        '
        Me.picServiceType.Image = My.Resources.Resources.SERVICE_ICON_STRIP
        Me.picServiceType.Location = New System.Drawing.Point(12, 185)
        Me.picServiceType.Name = "picServiceType"
        Me.picServiceType.Size = New System.Drawing.Size(309, 73)
        Me.picServiceType.TabIndex = 38
        Me.picServiceType.TabStop = False
        Me.picServiceType.Visible = False
        '
        'picContactType
        '
        Me.picContactType.Image = My.Resources.Resources.CONTACT_ICON_STRIP
        Me.picContactType.Location = New System.Drawing.Point(12, 106)
        Me.picContactType.Name = "picContactType"
        Me.picContactType.Size = New System.Drawing.Size(309, 73)
        Me.picContactType.TabIndex = 36
        Me.picContactType.TabStop = False
        Me.picContactType.Visible = False
        '
        'picCustomControl
        '
        Me.picCustomControl.BackColor = System.Drawing.Color.Transparent
        Me.picCustomControl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.picCustomControl.Image = CType(resources.GetObject("picCustomControl.Image"), System.Drawing.Image)
        Me.picCustomControl.Location = New System.Drawing.Point(12, 77)
        Me.picCustomControl.Name = "picCustomControl"
        Me.picCustomControl.Size = New System.Drawing.Size(393, 23)
        Me.picCustomControl.TabIndex = 34
        Me.picCustomControl.UseVisualStyleBackColor = False
        Me.picCustomControl.Visible = False
        '
        'TimerCloneUpdate
        '
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(327, 106)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(504, 358)
        Me.WebBrowser1.TabIndex = 42
        Me.WebBrowser1.Visible = False
        '
        'lblOffice
        '
        Me.lblOffice.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOffice.AutoSize = True
        Me.lblOffice.BackColor = System.Drawing.Color.White
        Me.lblOffice.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOffice.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblOffice.Location = New System.Drawing.Point(733, 5)
        Me.lblOffice.Name = "lblOffice"
        Me.lblOffice.Size = New System.Drawing.Size(35, 13)
        Me.lblOffice.TabIndex = 44
        Me.lblOffice.Text = "Office"
        Me.lblOffice.Visible = False
        '
        'btnDEXData
        '
        Me.btnDEXData.Location = New System.Drawing.Point(574, 0)
        Me.btnDEXData.Name = "btnDEXData"
        Me.btnDEXData.Size = New System.Drawing.Size(97, 24)
        Me.btnDEXData.TabIndex = 46
        Me.btnDEXData.Text = "Import DEX Data"
        Me.btnDEXData.UseVisualStyleBackColor = True
        Me.btnDEXData.Visible = False
        '
        'TimerWebSync
        '
        Me.TimerWebSync.Interval = 1000
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.BackColor = System.Drawing.Color.White
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.lblStatus.Location = New System.Drawing.Point(556, 5)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(37, 13)
        Me.lblStatus.TabIndex = 48
        Me.lblStatus.Text = "Status"
        Me.lblStatus.Visible = False
        '
        'UpdateToolStripMenuItem
        '
        Me.UpdateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UpdateNowToolStripMenuItem, Me.RestartUpdateToolStripMenuItem})
        Me.UpdateToolStripMenuItem.Name = "UpdateToolStripMenuItem"
        Me.UpdateToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.UpdateToolStripMenuItem.Text = "Update"
        '
        'UpdateNowToolStripMenuItem
        '
        Me.UpdateNowToolStripMenuItem.Name = "UpdateNowToolStripMenuItem"
        Me.UpdateNowToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.UpdateNowToolStripMenuItem.Text = "Update Now"
        '
        'RestartUpdateToolStripMenuItem
        '
        Me.RestartUpdateToolStripMenuItem.Name = "RestartUpdateToolStripMenuItem"
        Me.RestartUpdateToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.RestartUpdateToolStripMenuItem.Text = "Restart Update"
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(8, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(176, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1142, 476)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnDEXData)
        Me.Controls.Add(Me.lblOffice)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.picStarRating)
        Me.Controls.Add(Me.picServiceType)
        Me.Controls.Add(Me.picContactType)
        Me.Controls.Add(Me.picCustomControl)
        Me.Controls.Add(Me.lstTimeTest)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picStarRating, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picServiceType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picContactType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
