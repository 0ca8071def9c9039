Partial Class frmCustomForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCustomForm))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonPrint = New System.Windows.Forms.Button()
        Me.txtNumUClients = New System.Windows.Forms.TextBox()
        Me.btnViewCode = New System.Windows.Forms.Button()
        Me.lblAge = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.btnScore = New System.Windows.Forms.Button()
        Me.lblNumberClientSelected = New System.Windows.Forms.Label()
        Me.cmbSelectGroup = New System.Windows.Forms.ComboBox()
        Me.chkShareWithRealted = New System.Windows.Forms.CheckBox()
        Me.chkIsSupportClient = New System.Windows.Forms.CheckBox()
        Me.lblNumUClients = New System.Windows.Forms.Label()
        Me.edit_list = New System.Windows.Forms.PictureBox()
        Me.btnSetting = New System.Windows.Forms.Button()
        Me.txtDescription = New System.Windows.Forms.ComboBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.chkShowDeactivated = New System.Windows.Forms.CheckBox()
        Me.txtAgeBrackets = New System.Windows.Forms.TextBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnHistory = New System.Windows.Forms.Button()
        Me.btnReport = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.panelTop = New System.Windows.Forms.Panel()
        Me.chkNew = New System.Windows.Forms.CheckBox()
        Me.btnKeyboardShortcut = New System.Windows.Forms.Button()
        Me.btnSettings = New System.Windows.Forms.Button()
        Me.btnLinkClientFields = New System.Windows.Forms.Button()
        Me.btnPermission = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtServiceName = New System.Windows.Forms.TextBox()
        Me.chkGroup = New System.Windows.Forms.CheckBox()
        Me.chkGeneric = New System.Windows.Forms.CheckBox()
        Me.chkClient = New System.Windows.Forms.CheckBox()
        Me.lvGroup = New System.Windows.Forms.ListView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pnlReason = New System.Windows.Forms.Panel()
        Me.rdReason10 = New System.Windows.Forms.RadioButton()
        Me.rdReason9 = New System.Windows.Forms.RadioButton()
        Me.rdReason8 = New System.Windows.Forms.RadioButton()
        Me.rdReason7 = New System.Windows.Forms.RadioButton()
        Me.rdReason6 = New System.Windows.Forms.RadioButton()
        Me.rdReason5 = New System.Windows.Forms.RadioButton()
        Me.rdReason4 = New System.Windows.Forms.RadioButton()
        Me.rdReason3 = New System.Windows.Forms.RadioButton()
        Me.rdReason2 = New System.Windows.Forms.RadioButton()
        Me.CheckedListBoxReasonsForAssistance = New System.Windows.Forms.CheckedListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.rdReason1 = New System.Windows.Forms.RadioButton()
        Me.pnlSettings = New System.Windows.Forms.Panel()
        Me.chkGroupClients = New System.Windows.Forms.CheckBox()
        Me.chkOrganization = New System.Windows.Forms.CheckBox()
        Me.chkSearch = New System.Windows.Forms.CheckBox()
        Me.chkEmployee = New System.Windows.Forms.CheckBox()
        Me.CustomContainer1 = New PrinoZa.CustomContainer()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblDuplicate = New System.Windows.Forms.Label()
        Me.txtDuplicate = New System.Windows.Forms.TextBox()
        Me.pnlDelModAdd = New System.Windows.Forms.Panel()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnModify = New System.Windows.Forms.Button()
        Me.lvTotal = New System.Windows.Forms.ListView()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblActivity = New System.Windows.Forms.Label()
        Me.cmbOutletActivity = New System.Windows.Forms.ComboBox()
        Me.txtCaseID = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbReasonsForAssistance = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbRefSource = New System.Windows.Forms.ComboBox()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.ComboBoxFormLink = New System.Windows.Forms.ComboBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.edit_list, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelTop.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlReason.SuspendLayout()
        Me.pnlSettings.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlDelModAdd.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Panel1.Controls.Add(Me.ButtonPrint)
        Me.Panel1.Controls.Add(Me.txtNumUClients)
        Me.Panel1.Controls.Add(Me.btnViewCode)
        Me.Panel1.Controls.Add(Me.lblAge)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.txtAgeBrackets)
        Me.Panel1.Controls.Add(Me.btnHelp)
        Me.Panel1.Controls.Add(Me.btnHistory)
        Me.Panel1.Controls.Add(Me.btnReport)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnSave)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 547)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(970, 58)
        Me.Panel1.TabIndex = 1
        '
        'ButtonPrint
        '
        Me.ButtonPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonPrint.Image = CType(resources.GetObject("ButtonPrint.Image"), System.Drawing.Image)
        Me.ButtonPrint.Location = New System.Drawing.Point(946, 11)
        Me.ButtonPrint.Name = "ButtonPrint"
        Me.ButtonPrint.Size = New System.Drawing.Size(24, 24)
        Me.ButtonPrint.TabIndex = 30
        Me.ButtonPrint.TabStop = False
        Me.ButtonPrint.UseVisualStyleBackColor = True
        '
        'txtNumUClients
        '
        Me.txtNumUClients.Location = New System.Drawing.Point(324, 31)
        Me.txtNumUClients.Name = "txtNumUClients"
        Me.txtNumUClients.Size = New System.Drawing.Size(53, 20)
        Me.txtNumUClients.TabIndex = 29
        '
        'btnViewCode
        '
        Me.btnViewCode.Location = New System.Drawing.Point(690, 41)
        Me.btnViewCode.Name = "btnViewCode"
        Me.btnViewCode.Size = New System.Drawing.Size(74, 21)
        Me.btnViewCode.TabIndex = 11
        Me.btnViewCode.Text = "View Code"
        Me.btnViewCode.UseVisualStyleBackColor = True
        Me.btnViewCode.Visible = False
        '
        'lblAge
        '
        Me.lblAge.AutoSize = True
        Me.lblAge.Location = New System.Drawing.Point(791, 10)
        Me.lblAge.Name = "lblAge"
        Me.lblAge.Size = New System.Drawing.Size(71, 13)
        Me.lblAge.TabIndex = 12
        Me.lblAge.Text = "Age Brackets"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnScore)
        Me.Panel2.Controls.Add(Me.lblNumberClientSelected)
        Me.Panel2.Controls.Add(Me.cmbSelectGroup)
        Me.Panel2.Controls.Add(Me.chkShareWithRealted)
        Me.Panel2.Controls.Add(Me.chkIsSupportClient)
        Me.Panel2.Controls.Add(Me.lblNumUClients)
        Me.Panel2.Controls.Add(Me.edit_list)
        Me.Panel2.Controls.Add(Me.btnSetting)
        Me.Panel2.Controls.Add(Me.txtDescription)
        Me.Panel2.Controls.Add(Me.lblDescription)
        Me.Panel2.Controls.Add(Me.chkShowDeactivated)
        Me.Panel2.Location = New System.Drawing.Point(101, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(584, 52)
        Me.Panel2.TabIndex = 28
        '
        'btnScore
        '
        Me.btnScore.Location = New System.Drawing.Point(518, 27)
        Me.btnScore.Name = "btnScore"
        Me.btnScore.Size = New System.Drawing.Size(64, 21)
        Me.btnScore.TabIndex = 20
        Me.btnScore.Text = "Score"
        Me.btnScore.UseVisualStyleBackColor = True
        Me.btnScore.Visible = False
        '
        'lblNumberClientSelected
        '
        Me.lblNumberClientSelected.AutoSize = True
        Me.lblNumberClientSelected.ForeColor = System.Drawing.Color.Black
        Me.lblNumberClientSelected.Location = New System.Drawing.Point(302, 7)
        Me.lblNumberClientSelected.Name = "lblNumberClientSelected"
        Me.lblNumberClientSelected.Size = New System.Drawing.Size(147, 13)
        Me.lblNumberClientSelected.TabIndex = 18
        Me.lblNumberClientSelected.Text = "Number of Clients Selected: 0"
        '
        'cmbSelectGroup
        '
        Me.cmbSelectGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectGroup.FormattingEnabled = True
        Me.cmbSelectGroup.Location = New System.Drawing.Point(301, 27)
        Me.cmbSelectGroup.Name = "cmbSelectGroup"
        Me.cmbSelectGroup.Size = New System.Drawing.Size(211, 21)
        Me.cmbSelectGroup.TabIndex = 19
        '
        'chkShareWithRealted
        '
        Me.chkShareWithRealted.AutoSize = True
        Me.chkShareWithRealted.Location = New System.Drawing.Point(305, 6)
        Me.chkShareWithRealted.Name = "chkShareWithRealted"
        Me.chkShareWithRealted.Size = New System.Drawing.Size(150, 17)
        Me.chkShareWithRealted.TabIndex = 15
        Me.chkShareWithRealted.Text = "Share with Related Clients"
        Me.chkShareWithRealted.UseVisualStyleBackColor = True
        '
        'chkIsSupportClient
        '
        Me.chkIsSupportClient.AutoSize = True
        Me.chkIsSupportClient.Location = New System.Drawing.Point(305, 32)
        Me.chkIsSupportClient.Name = "chkIsSupportClient"
        Me.chkIsSupportClient.Size = New System.Drawing.Size(103, 17)
        Me.chkIsSupportClient.TabIndex = 14
        Me.chkIsSupportClient.Text = "Is Support Client"
        Me.chkIsSupportClient.UseVisualStyleBackColor = True
        '
        'lblNumUClients
        '
        Me.lblNumUClients.AutoSize = True
        Me.lblNumUClients.Location = New System.Drawing.Point(18, 33)
        Me.lblNumUClients.Name = "lblNumUClients"
        Me.lblNumUClients.Size = New System.Drawing.Size(149, 13)
        Me.lblNumUClients.TabIndex = 13
        Me.lblNumUClients.Text = "Number of Unidentified Clients"
        '
        'edit_list
        '
        Me.edit_list.Image = CType(resources.GetObject("edit_list.Image"), System.Drawing.Image)
        Me.edit_list.Location = New System.Drawing.Point(281, 2)
        Me.edit_list.Name = "edit_list"
        Me.edit_list.Size = New System.Drawing.Size(18, 22)
        Me.edit_list.TabIndex = 12
        Me.edit_list.TabStop = False
        '
        'btnSetting
        '
        Me.btnSetting.Location = New System.Drawing.Point(495, 0)
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(88, 31)
        Me.btnSetting.TabIndex = 11
        Me.btnSetting.Text = "Settings"
        Me.btnSetting.UseVisualStyleBackColor = True
        '
        'txtDescription
        '
        Me.txtDescription.FormattingEnabled = True
        Me.txtDescription.Location = New System.Drawing.Point(97, 2)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(179, 21)
        Me.txtDescription.TabIndex = 5
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(16, 7)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(60, 13)
        Me.lblDescription.TabIndex = 4
        Me.lblDescription.Text = "Description"
        '
        'chkShowDeactivated
        '
        Me.chkShowDeactivated.AutoSize = True
        Me.chkShowDeactivated.Location = New System.Drawing.Point(408, 32)
        Me.chkShowDeactivated.Name = "chkShowDeactivated"
        Me.chkShowDeactivated.Size = New System.Drawing.Size(144, 17)
        Me.chkShowDeactivated.TabIndex = 10
        Me.chkShowDeactivated.Text = "Show Deactivated Fields"
        Me.chkShowDeactivated.UseVisualStyleBackColor = True
        '
        'txtAgeBrackets
        '
        Me.txtAgeBrackets.Location = New System.Drawing.Point(794, 26)
        Me.txtAgeBrackets.Name = "txtAgeBrackets"
        Me.txtAgeBrackets.Size = New System.Drawing.Size(91, 20)
        Me.txtAgeBrackets.TabIndex = 11
        '
        'btnHelp
        '
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(946, 34)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(24, 24)
        Me.btnHelp.TabIndex = 27
        Me.btnHelp.TabStop = False
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnHistory
        '
        Me.btnHistory.Image = CType(resources.GetObject("btnHistory.Image"), System.Drawing.Image)
        Me.btnHistory.Location = New System.Drawing.Point(691, 1)
        Me.btnHistory.Name = "btnHistory"
        Me.btnHistory.Size = New System.Drawing.Size(45, 40)
        Me.btnHistory.TabIndex = 5
        Me.btnHistory.TabStop = False
        Me.btnHistory.UseVisualStyleBackColor = True
        '
        'btnReport
        '
        Me.btnReport.Image = CType(resources.GetObject("btnReport.Image"), System.Drawing.Image)
        Me.btnReport.Location = New System.Drawing.Point(735, 1)
        Me.btnReport.Name = "btnReport"
        Me.btnReport.Size = New System.Drawing.Size(45, 40)
        Me.btnReport.TabIndex = 6
        Me.btnReport.TabStop = False
        Me.btnReport.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(888, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(58, 41)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(3, 8)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(92, 38)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Save Form"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(6, 21)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(67, 19)
        Me.btnExport.TabIndex = 8
        Me.btnExport.Text = "Export Form"
        Me.btnExport.UseVisualStyleBackColor = True
        Me.btnExport.Visible = False
        '
        'panelTop
        '
        Me.panelTop.BackColor = System.Drawing.Color.LightSteelBlue
        Me.panelTop.Controls.Add(Me.chkNew)
        Me.panelTop.Controls.Add(Me.btnExport)
        Me.panelTop.Controls.Add(Me.btnKeyboardShortcut)
        Me.panelTop.Controls.Add(Me.btnSettings)
        Me.panelTop.Controls.Add(Me.btnLinkClientFields)
        Me.panelTop.Controls.Add(Me.btnPermission)
        Me.panelTop.Controls.Add(Me.Label1)
        Me.panelTop.Controls.Add(Me.txtServiceName)
        Me.panelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTop.Location = New System.Drawing.Point(0, 0)
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Size = New System.Drawing.Size(970, 43)
        Me.panelTop.TabIndex = 2
        '
        'chkNew
        '
        Me.chkNew.AutoSize = True
        Me.chkNew.Location = New System.Drawing.Point(7, 4)
        Me.chkNew.Name = "chkNew"
        Me.chkNew.Size = New System.Drawing.Size(48, 17)
        Me.chkNew.TabIndex = 12
        Me.chkNew.Text = "New"
        Me.chkNew.UseVisualStyleBackColor = True
        '
        'btnKeyboardShortcut
        '
        Me.btnKeyboardShortcut.Location = New System.Drawing.Point(460, 3)
        Me.btnKeyboardShortcut.Name = "btnKeyboardShortcut"
        Me.btnKeyboardShortcut.Size = New System.Drawing.Size(123, 34)
        Me.btnKeyboardShortcut.TabIndex = 11
        Me.btnKeyboardShortcut.Text = "Keyboard Shortcut"
        Me.btnKeyboardShortcut.UseVisualStyleBackColor = True
        '
        'btnSettings
        '
        Me.btnSettings.Location = New System.Drawing.Point(841, 4)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(126, 33)
        Me.btnSettings.TabIndex = 10
        Me.btnSettings.Text = "Settings"
        Me.btnSettings.UseVisualStyleBackColor = True
        '
        'btnLinkClientFields
        '
        Me.btnLinkClientFields.Location = New System.Drawing.Point(600, 4)
        Me.btnLinkClientFields.Name = "btnLinkClientFields"
        Me.btnLinkClientFields.Size = New System.Drawing.Size(141, 33)
        Me.btnLinkClientFields.TabIndex = 9
        Me.btnLinkClientFields.Text = "Link Client Fields"
        Me.btnLinkClientFields.UseVisualStyleBackColor = True
        '
        'btnPermission
        '
        Me.btnPermission.Location = New System.Drawing.Point(747, 4)
        Me.btnPermission.Name = "btnPermission"
        Me.btnPermission.Size = New System.Drawing.Size(89, 33)
        Me.btnPermission.TabIndex = 8
        Me.btnPermission.Text = "Permission"
        Me.btnPermission.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(85, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Service Name"
        '
        'txtServiceName
        '
        Me.txtServiceName.Location = New System.Drawing.Point(196, 7)
        Me.txtServiceName.Name = "txtServiceName"
        Me.txtServiceName.Size = New System.Drawing.Size(258, 20)
        Me.txtServiceName.TabIndex = 3
        '
        'chkGroup
        '
        Me.chkGroup.AutoSize = True
        Me.chkGroup.Location = New System.Drawing.Point(13, 71)
        Me.chkGroup.Name = "chkGroup"
        Me.chkGroup.Size = New System.Drawing.Size(94, 17)
        Me.chkGroup.TabIndex = 7
        Me.chkGroup.Text = "Group Service"
        Me.chkGroup.UseVisualStyleBackColor = True
        '
        'chkGeneric
        '
        Me.chkGeneric.AutoSize = True
        Me.chkGeneric.Location = New System.Drawing.Point(13, 42)
        Me.chkGeneric.Name = "chkGeneric"
        Me.chkGeneric.Size = New System.Drawing.Size(63, 17)
        Me.chkGeneric.TabIndex = 5
        Me.chkGeneric.Text = "General"
        Me.chkGeneric.UseVisualStyleBackColor = True
        '
        'chkClient
        '
        Me.chkClient.AutoSize = True
        Me.chkClient.Checked = True
        Me.chkClient.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkClient.Location = New System.Drawing.Point(13, 15)
        Me.chkClient.Name = "chkClient"
        Me.chkClient.Size = New System.Drawing.Size(52, 17)
        Me.chkClient.TabIndex = 2
        Me.chkClient.Text = "Client"
        Me.chkClient.UseVisualStyleBackColor = True
        '
        'lvGroup
        '
        Me.lvGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvGroup.HideSelection = False
        Me.lvGroup.Location = New System.Drawing.Point(0, 43)
        Me.lvGroup.Name = "lvGroup"
        Me.lvGroup.Size = New System.Drawing.Size(970, 127)
        Me.lvGroup.TabIndex = 3
        Me.lvGroup.TabStop = False
        Me.lvGroup.UseCompatibleStateImageBehavior = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 106)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlReason)
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlSettings)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CustomContainer1)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvGroup)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvTotal)
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.Size = New System.Drawing.Size(970, 441)
        Me.SplitContainer1.SplitterDistance = 239
        Me.SplitContainer1.SplitterWidth = 8
        Me.SplitContainer1.TabIndex = 4
        Me.SplitContainer1.TabStop = False
        '
        'pnlReason
        '
        Me.pnlReason.BackColor = System.Drawing.SystemColors.ControlLight
        Me.pnlReason.Controls.Add(Me.rdReason10)
        Me.pnlReason.Controls.Add(Me.rdReason9)
        Me.pnlReason.Controls.Add(Me.rdReason8)
        Me.pnlReason.Controls.Add(Me.rdReason7)
        Me.pnlReason.Controls.Add(Me.rdReason6)
        Me.pnlReason.Controls.Add(Me.rdReason5)
        Me.pnlReason.Controls.Add(Me.rdReason4)
        Me.pnlReason.Controls.Add(Me.rdReason3)
        Me.pnlReason.Controls.Add(Me.rdReason2)
        Me.pnlReason.Controls.Add(Me.CheckedListBoxReasonsForAssistance)
        Me.pnlReason.Controls.Add(Me.Label6)
        Me.pnlReason.Controls.Add(Me.Label5)
        Me.pnlReason.Controls.Add(Me.rdReason1)
        Me.pnlReason.Location = New System.Drawing.Point(491, 6)
        Me.pnlReason.Name = "pnlReason"
        Me.pnlReason.Size = New System.Drawing.Size(245, 208)
        Me.pnlReason.TabIndex = 6
        Me.pnlReason.Visible = False
        '
        'rdReason10
        '
        Me.rdReason10.AutoSize = True
        Me.rdReason10.Location = New System.Drawing.Point(217, 175)
        Me.rdReason10.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.rdReason10.Name = "rdReason10"
        Me.rdReason10.Size = New System.Drawing.Size(14, 13)
        Me.rdReason10.TabIndex = 16
        Me.rdReason10.TabStop = True
        Me.rdReason10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdReason10.UseVisualStyleBackColor = True
        '
        'rdReason9
        '
        Me.rdReason9.AutoSize = True
        Me.rdReason9.Location = New System.Drawing.Point(217, 159)
        Me.rdReason9.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.rdReason9.Name = "rdReason9"
        Me.rdReason9.Size = New System.Drawing.Size(14, 13)
        Me.rdReason9.TabIndex = 15
        Me.rdReason9.TabStop = True
        Me.rdReason9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdReason9.UseVisualStyleBackColor = True
        '
        'rdReason8
        '
        Me.rdReason8.AutoSize = True
        Me.rdReason8.Location = New System.Drawing.Point(217, 143)
        Me.rdReason8.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.rdReason8.Name = "rdReason8"
        Me.rdReason8.Size = New System.Drawing.Size(14, 13)
        Me.rdReason8.TabIndex = 14
        Me.rdReason8.TabStop = True
        Me.rdReason8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdReason8.UseVisualStyleBackColor = True
        '
        'rdReason7
        '
        Me.rdReason7.AutoSize = True
        Me.rdReason7.Location = New System.Drawing.Point(217, 128)
        Me.rdReason7.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.rdReason7.Name = "rdReason7"
        Me.rdReason7.Size = New System.Drawing.Size(14, 13)
        Me.rdReason7.TabIndex = 13
        Me.rdReason7.TabStop = True
        Me.rdReason7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdReason7.UseVisualStyleBackColor = True
        '
        'rdReason6
        '
        Me.rdReason6.AutoSize = True
        Me.rdReason6.Location = New System.Drawing.Point(217, 112)
        Me.rdReason6.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.rdReason6.Name = "rdReason6"
        Me.rdReason6.Size = New System.Drawing.Size(14, 13)
        Me.rdReason6.TabIndex = 12
        Me.rdReason6.TabStop = True
        Me.rdReason6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdReason6.UseVisualStyleBackColor = True
        '
        'rdReason5
        '
        Me.rdReason5.AutoSize = True
        Me.rdReason5.Location = New System.Drawing.Point(217, 96)
        Me.rdReason5.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.rdReason5.Name = "rdReason5"
        Me.rdReason5.Size = New System.Drawing.Size(14, 13)
        Me.rdReason5.TabIndex = 11
        Me.rdReason5.TabStop = True
        Me.rdReason5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdReason5.UseVisualStyleBackColor = True
        '
        'rdReason4
        '
        Me.rdReason4.AutoSize = True
        Me.rdReason4.Location = New System.Drawing.Point(217, 80)
        Me.rdReason4.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.rdReason4.Name = "rdReason4"
        Me.rdReason4.Size = New System.Drawing.Size(14, 13)
        Me.rdReason4.TabIndex = 10
        Me.rdReason4.TabStop = True
        Me.rdReason4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdReason4.UseVisualStyleBackColor = True
        '
        'rdReason3
        '
        Me.rdReason3.AutoSize = True
        Me.rdReason3.Location = New System.Drawing.Point(217, 64)
        Me.rdReason3.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.rdReason3.Name = "rdReason3"
        Me.rdReason3.Size = New System.Drawing.Size(14, 13)
        Me.rdReason3.TabIndex = 9
        Me.rdReason3.TabStop = True
        Me.rdReason3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdReason3.UseVisualStyleBackColor = True
        '
        'rdReason2
        '
        Me.rdReason2.AutoSize = True
        Me.rdReason2.Location = New System.Drawing.Point(217, 48)
        Me.rdReason2.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.rdReason2.Name = "rdReason2"
        Me.rdReason2.Size = New System.Drawing.Size(14, 13)
        Me.rdReason2.TabIndex = 8
        Me.rdReason2.TabStop = True
        Me.rdReason2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdReason2.UseVisualStyleBackColor = True
        '
        'CheckedListBoxReasonsForAssistance
        '
        Me.CheckedListBoxReasonsForAssistance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckedListBoxReasonsForAssistance.FormattingEnabled = True
        Me.CheckedListBoxReasonsForAssistance.Location = New System.Drawing.Point(7, 32)
        Me.CheckedListBoxReasonsForAssistance.Name = "CheckedListBoxReasonsForAssistance"
        Me.CheckedListBoxReasonsForAssistance.Size = New System.Drawing.Size(206, 154)
        Me.CheckedListBoxReasonsForAssistance.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(152, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(81, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Primary Reason"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(118, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Reasons for Assistance"
        '
        'rdReason1
        '
        Me.rdReason1.AutoSize = True
        Me.rdReason1.Location = New System.Drawing.Point(217, 32)
        Me.rdReason1.Margin = New System.Windows.Forms.Padding(1, 2, 1, 1)
        Me.rdReason1.Name = "rdReason1"
        Me.rdReason1.Size = New System.Drawing.Size(14, 13)
        Me.rdReason1.TabIndex = 5
        Me.rdReason1.TabStop = True
        Me.rdReason1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rdReason1.UseVisualStyleBackColor = True
        '
        'pnlSettings
        '
        Me.pnlSettings.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pnlSettings.Controls.Add(Me.chkGroupClients)
        Me.pnlSettings.Controls.Add(Me.chkOrganization)
        Me.pnlSettings.Controls.Add(Me.chkSearch)
        Me.pnlSettings.Controls.Add(Me.chkEmployee)
        Me.pnlSettings.Controls.Add(Me.chkClient)
        Me.pnlSettings.Controls.Add(Me.chkGeneric)
        Me.pnlSettings.Controls.Add(Me.chkGroup)
        Me.pnlSettings.Location = New System.Drawing.Point(812, 3)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Size = New System.Drawing.Size(152, 221)
        Me.pnlSettings.TabIndex = 2
        Me.pnlSettings.Visible = False
        '
        'chkGroupClients
        '
        Me.chkGroupClients.AutoSize = True
        Me.chkGroupClients.Location = New System.Drawing.Point(13, 191)
        Me.chkGroupClients.Name = "chkGroupClients"
        Me.chkGroupClients.Size = New System.Drawing.Size(89, 17)
        Me.chkGroupClients.TabIndex = 11
        Me.chkGroupClients.Text = "Group Clients"
        Me.chkGroupClients.UseVisualStyleBackColor = True
        '
        'chkOrganization
        '
        Me.chkOrganization.AutoSize = True
        Me.chkOrganization.Location = New System.Drawing.Point(13, 131)
        Me.chkOrganization.Name = "chkOrganization"
        Me.chkOrganization.Size = New System.Drawing.Size(85, 17)
        Me.chkOrganization.TabIndex = 10
        Me.chkOrganization.Text = "Organization"
        Me.chkOrganization.UseVisualStyleBackColor = True
        '
        'chkSearch
        '
        Me.chkSearch.AutoSize = True
        Me.chkSearch.Checked = True
        Me.chkSearch.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSearch.Location = New System.Drawing.Point(13, 160)
        Me.chkSearch.Name = "chkSearch"
        Me.chkSearch.Size = New System.Drawing.Size(60, 17)
        Me.chkSearch.TabIndex = 9
        Me.chkSearch.Text = "Search"
        Me.chkSearch.UseVisualStyleBackColor = True
        '
        'chkEmployee
        '
        Me.chkEmployee.AutoSize = True
        Me.chkEmployee.Location = New System.Drawing.Point(13, 101)
        Me.chkEmployee.Name = "chkEmployee"
        Me.chkEmployee.Size = New System.Drawing.Size(72, 17)
        Me.chkEmployee.TabIndex = 8
        Me.chkEmployee.Text = "Employee"
        Me.chkEmployee.UseVisualStyleBackColor = True
        '
        'CustomContainer1
        '
        Me.CustomContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CustomContainer1.FormName = "0"
        Me.CustomContainer1.FormType = 0
        Me.CustomContainer1.ID = CType(0, Long)
        Me.CustomContainer1.Location = New System.Drawing.Point(0, 0)
        Me.CustomContainer1.Margin = New System.Windows.Forms.Padding(2)
        Me.CustomContainer1.Name = "CustomContainer1"
        Me.CustomContainer1.Size = New System.Drawing.Size(970, 239)
        Me.CustomContainer1.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Panel3.Controls.Add(Me.lblDuplicate)
        Me.Panel3.Controls.Add(Me.txtDuplicate)
        Me.Panel3.Controls.Add(Me.pnlDelModAdd)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(970, 43)
        Me.Panel3.TabIndex = 4
        '
        'lblDuplicate
        '
        Me.lblDuplicate.AutoSize = True
        Me.lblDuplicate.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDuplicate.Location = New System.Drawing.Point(5, 16)
        Me.lblDuplicate.Name = "lblDuplicate"
        Me.lblDuplicate.Size = New System.Drawing.Size(87, 13)
        Me.lblDuplicate.TabIndex = 5
        Me.lblDuplicate.Text = "Duplicate Record"
        Me.lblDuplicate.Visible = False
        '
        'txtDuplicate
        '
        Me.txtDuplicate.Location = New System.Drawing.Point(119, 13)
        Me.txtDuplicate.Name = "txtDuplicate"
        Me.txtDuplicate.Size = New System.Drawing.Size(29, 20)
        Me.txtDuplicate.TabIndex = 4
        Me.txtDuplicate.Visible = False
        '
        'pnlDelModAdd
        '
        Me.pnlDelModAdd.Controls.Add(Me.btnDelete)
        Me.pnlDelModAdd.Controls.Add(Me.btnAdd)
        Me.pnlDelModAdd.Controls.Add(Me.btnModify)
        Me.pnlDelModAdd.Location = New System.Drawing.Point(627, 0)
        Me.pnlDelModAdd.Name = "pnlDelModAdd"
        Me.pnlDelModAdd.Size = New System.Drawing.Size(340, 43)
        Me.pnlDelModAdd.TabIndex = 3
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(13, 8)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(101, 29)
        Me.btnDelete.TabIndex = 2
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(227, 8)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(101, 29)
        Me.btnAdd.TabIndex = 0
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnModify
        '
        Me.btnModify.Location = New System.Drawing.Point(120, 8)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(101, 29)
        Me.btnModify.TabIndex = 1
        Me.btnModify.Text = "Modify"
        Me.btnModify.UseVisualStyleBackColor = True
        '
        'lvTotal
        '
        Me.lvTotal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lvTotal.HideSelection = False
        Me.lvTotal.Location = New System.Drawing.Point(0, 170)
        Me.lvTotal.Name = "lvTotal"
        Me.lvTotal.Scrollable = False
        Me.lvTotal.Size = New System.Drawing.Size(970, 24)
        Me.lvTotal.TabIndex = 5
        Me.lvTotal.TabStop = False
        Me.lvTotal.UseCompatibleStateImageBehavior = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Controls.Add(Me.lblActivity)
        Me.Panel4.Controls.Add(Me.cmbOutletActivity)
        Me.Panel4.Controls.Add(Me.txtCaseID)
        Me.Panel4.Controls.Add(Me.Label4)
        Me.Panel4.Controls.Add(Me.cmbReasonsForAssistance)
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Controls.Add(Me.Label2)
        Me.Panel4.Controls.Add(Me.cmbRefSource)
        Me.Panel4.Controls.Add(Me.Panel5)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 43)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(970, 63)
        Me.Panel4.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Label7.ForeColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(5, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "New Form"
        '
        'lblActivity
        '
        Me.lblActivity.AutoSize = True
        Me.lblActivity.Location = New System.Drawing.Point(181, 41)
        Me.lblActivity.Name = "lblActivity"
        Me.lblActivity.Size = New System.Drawing.Size(41, 13)
        Me.lblActivity.TabIndex = 6
        Me.lblActivity.Text = "Activity"
        '
        'cmbOutletActivity
        '
        Me.cmbOutletActivity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOutletActivity.FormattingEnabled = True
        Me.cmbOutletActivity.Location = New System.Drawing.Point(233, 36)
        Me.cmbOutletActivity.Name = "cmbOutletActivity"
        Me.cmbOutletActivity.Size = New System.Drawing.Size(265, 21)
        Me.cmbOutletActivity.TabIndex = 13
        '
        'txtCaseID
        '
        Me.txtCaseID.Location = New System.Drawing.Point(82, 38)
        Me.txtCaseID.Name = "txtCaseID"
        Me.txtCaseID.ReadOnly = True
        Me.txtCaseID.Size = New System.Drawing.Size(95, 20)
        Me.txtCaseID.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 16)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Case ID"
        '
        'cmbReasonsForAssistance
        '
        Me.cmbReasonsForAssistance.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbReasonsForAssistance.FormattingEnabled = True
        Me.cmbReasonsForAssistance.Location = New System.Drawing.Point(656, 36)
        Me.cmbReasonsForAssistance.Name = "cmbReasonsForAssistance"
        Me.cmbReasonsForAssistance.Size = New System.Drawing.Size(35, 21)
        Me.cmbReasonsForAssistance.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(504, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(116, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Reasons for Assistance"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(692, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Referral Source"
        '
        'cmbRefSource
        '
        Me.cmbRefSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRefSource.FormattingEnabled = True
        Me.cmbRefSource.Location = New System.Drawing.Point(794, 36)
        Me.cmbRefSource.Name = "cmbRefSource"
        Me.cmbRefSource.Size = New System.Drawing.Size(170, 21)
        Me.cmbRefSource.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.SystemColors.HotTrack
        Me.Panel5.Controls.Add(Me.ComboBoxFormLink)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(970, 32)
        Me.Panel5.TabIndex = 15
        '
        'ComboBoxFormLink
        '
        Me.ComboBoxFormLink.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxFormLink.FormattingEnabled = True
        Me.ComboBoxFormLink.Location = New System.Drawing.Point(82, 4)
        Me.ComboBoxFormLink.Name = "ComboBoxFormLink"
        Me.ComboBoxFormLink.Size = New System.Drawing.Size(416, 21)
        Me.ComboBoxFormLink.TabIndex = 16
        '
        'frmCustomForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(970, 605)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.panelTop)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmCustomForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.edit_list, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelTop.ResumeLayout(False)
        Me.panelTop.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlReason.ResumeLayout(False)
        Me.pnlReason.PerformLayout()
        Me.pnlSettings.ResumeLayout(False)
        Me.pnlSettings.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.pnlDelModAdd.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
