<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabConnection = New System.Windows.Forms.TabControl()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.pnlCloud = New System.Windows.Forms.Panel()
        Me.chkCloud = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtAccountNumber = New System.Windows.Forms.TextBox()
        Me.txtAccountPassword = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.pnlLocal = New System.Windows.Forms.Panel()
        Me.btnPath = New System.Windows.Forms.Button()
        Me.txtLocalPath = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkLocal = New System.Windows.Forms.CheckBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.chkServer = New System.Windows.Forms.CheckBox()
        Me.pnlServer = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtIPAddress = New System.Windows.Forms.TextBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkAuto = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.pnlSetting = New System.Windows.Forms.Panel()
        Me.chkClaimRecord = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtEmailGateway = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbPrinter = New System.Windows.Forms.ComboBox()
        Me.chkmessage = New System.Windows.Forms.CheckBox()
        Me.chklog = New System.Windows.Forms.CheckBox()
        Me.lblCloudLastBackupDate = New System.Windows.Forms.Label()
        Me.btnViewCloudBackup = New System.Windows.Forms.Button()
        Me.chkShared = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbLogOut = New System.Windows.Forms.ComboBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.pnlMaintenance = New System.Windows.Forms.Panel()
        Me.btnRemoveDuplicates = New System.Windows.Forms.Button()
        Me.dateTableCheck = New System.Windows.Forms.DateTimePicker()
        Me.btnCheckTable = New System.Windows.Forms.Button()
        Me.btnCheckDatabase = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.cmbMaintenance = New System.Windows.Forms.ComboBox()
        Me.cmbYears = New System.Windows.Forms.ComboBox()
        Me.btnExecute = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.pnlDeveloper = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnExeSQL = New System.Windows.Forms.Button()
        Me.txtExeSQL = New System.Windows.Forms.TextBox()
        Me.btnDecryptSyncFiles = New System.Windows.Forms.Button()
        Me.btnImportDEX_Html = New System.Windows.Forms.Button()
        Me.txtPathDEX = New System.Windows.Forms.TextBox()
        Me.btnNotes = New System.Windows.Forms.Button()
        Me.btnImportData = New System.Windows.Forms.Button()
        Me.btnView = New System.Windows.Forms.Button()
        Me.btnPatch = New System.Windows.Forms.Button()
        Me.txtReplace = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtFind = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtIDCode = New System.Windows.Forms.TextBox()
        Me.chkEditDSS = New System.Windows.Forms.CheckBox()
        Me.chkAddOutletPrefix = New System.Windows.Forms.CheckBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnReIndex = New System.Windows.Forms.Button()
        Me.btnImportSync = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabConnection.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.pnlCloud.SuspendLayout()
        Me.pnlLocal.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.pnlServer.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.pnlSetting.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.pnlMaintenance.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.pnlDeveloper.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(445, 370)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TabConnection)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(437, 344)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Connection Settings"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabConnection
        '
        Me.TabConnection.Controls.Add(Me.TabPage4)
        Me.TabConnection.Controls.Add(Me.TabPage5)
        Me.TabConnection.Location = New System.Drawing.Point(6, 6)
        Me.TabConnection.Name = "TabConnection"
        Me.TabConnection.SelectedIndex = 0
        Me.TabConnection.Size = New System.Drawing.Size(407, 329)
        Me.TabConnection.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage4.Controls.Add(Me.pnlCloud)
        Me.TabPage4.Controls.Add(Me.pnlLocal)
        Me.TabPage4.Controls.Add(Me.chkLocal)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(399, 303)
        Me.TabPage4.TabIndex = 0
        Me.TabPage4.Text = "Local Connection"
        '
        'pnlCloud
        '
        Me.pnlCloud.Controls.Add(Me.chkCloud)
        Me.pnlCloud.Controls.Add(Me.Label11)
        Me.pnlCloud.Controls.Add(Me.txtAccountNumber)
        Me.pnlCloud.Controls.Add(Me.txtAccountPassword)
        Me.pnlCloud.Controls.Add(Me.Label12)
        Me.pnlCloud.Location = New System.Drawing.Point(6, 157)
        Me.pnlCloud.Name = "pnlCloud"
        Me.pnlCloud.Size = New System.Drawing.Size(387, 122)
        Me.pnlCloud.TabIndex = 4
        '
        'chkCloud
        '
        Me.chkCloud.AutoSize = True
        Me.chkCloud.Location = New System.Drawing.Point(3, 3)
        Me.chkCloud.Name = "chkCloud"
        Me.chkCloud.Size = New System.Drawing.Size(80, 17)
        Me.chkCloud.TabIndex = 4
        Me.chkCloud.Text = "Cloud Sync"
        Me.chkCloud.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(48, 35)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(87, 13)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "Account Number"
        '
        'txtAccountNumber
        '
        Me.txtAccountNumber.Location = New System.Drawing.Point(141, 32)
        Me.txtAccountNumber.Name = "txtAccountNumber"
        Me.txtAccountNumber.Size = New System.Drawing.Size(152, 20)
        Me.txtAccountNumber.TabIndex = 6
        '
        'txtAccountPassword
        '
        Me.txtAccountPassword.Location = New System.Drawing.Point(140, 61)
        Me.txtAccountPassword.Name = "txtAccountPassword"
        Me.txtAccountPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtAccountPassword.Size = New System.Drawing.Size(153, 20)
        Me.txtAccountPassword.TabIndex = 5
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(82, 64)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 13)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "Password"
        '
        'pnlLocal
        '
        Me.pnlLocal.Controls.Add(Me.btnPath)
        Me.pnlLocal.Controls.Add(Me.txtLocalPath)
        Me.pnlLocal.Controls.Add(Me.Label2)
        Me.pnlLocal.Location = New System.Drawing.Point(6, 33)
        Me.pnlLocal.Name = "pnlLocal"
        Me.pnlLocal.Size = New System.Drawing.Size(387, 118)
        Me.pnlLocal.TabIndex = 3
        '
        'btnPath
        '
        Me.btnPath.Location = New System.Drawing.Point(326, 53)
        Me.btnPath.Name = "btnPath"
        Me.btnPath.Size = New System.Drawing.Size(42, 23)
        Me.btnPath.TabIndex = 2
        Me.btnPath.Text = "..."
        Me.btnPath.UseVisualStyleBackColor = True
        '
        'txtLocalPath
        '
        Me.txtLocalPath.Location = New System.Drawing.Point(14, 54)
        Me.txtLocalPath.Name = "txtLocalPath"
        Me.txtLocalPath.Size = New System.Drawing.Size(306, 20)
        Me.txtLocalPath.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Database Path"
        '
        'chkLocal
        '
        Me.chkLocal.AutoSize = True
        Me.chkLocal.Location = New System.Drawing.Point(6, 6)
        Me.chkLocal.Name = "chkLocal"
        Me.chkLocal.Size = New System.Drawing.Size(117, 17)
        Me.chkLocal.TabIndex = 2
        Me.chkLocal.Text = "Current Connection"
        Me.chkLocal.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TabPage5.Controls.Add(Me.chkServer)
        Me.TabPage5.Controls.Add(Me.pnlServer)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(399, 303)
        Me.TabPage5.TabIndex = 1
        Me.TabPage5.Text = "Network Connection"
        '
        'chkServer
        '
        Me.chkServer.AutoSize = True
        Me.chkServer.Location = New System.Drawing.Point(6, 6)
        Me.chkServer.Name = "chkServer"
        Me.chkServer.Size = New System.Drawing.Size(117, 17)
        Me.chkServer.TabIndex = 3
        Me.chkServer.Text = "Current Connection"
        Me.chkServer.UseVisualStyleBackColor = True
        '
        'pnlServer
        '
        Me.pnlServer.Controls.Add(Me.Label5)
        Me.pnlServer.Controls.Add(Me.txtIPAddress)
        Me.pnlServer.Controls.Add(Me.txtPort)
        Me.pnlServer.Controls.Add(Me.btnTest)
        Me.pnlServer.Controls.Add(Me.Label4)
        Me.pnlServer.Controls.Add(Me.chkAuto)
        Me.pnlServer.Location = New System.Drawing.Point(3, 33)
        Me.pnlServer.Name = "pnlServer"
        Me.pnlServer.Size = New System.Drawing.Size(390, 198)
        Me.pnlServer.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(40, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(134, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Server Name or IP address"
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Location = New System.Drawing.Point(224, 49)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(152, 20)
        Me.txtIPAddress.TabIndex = 6
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(224, 77)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(153, 20)
        Me.txtPort.TabIndex = 5
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(18, 132)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(156, 36)
        Me.btnTest.TabIndex = 4
        Me.btnTest.Text = "Test Connection"
        Me.btnTest.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(184, 77)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(26, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Port"
        '
        'chkAuto
        '
        Me.chkAuto.AutoSize = True
        Me.chkAuto.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAuto.Location = New System.Drawing.Point(48, 14)
        Me.chkAuto.Name = "chkAuto"
        Me.chkAuto.Size = New System.Drawing.Size(83, 17)
        Me.chkAuto.TabIndex = 2
        Me.chkAuto.Text = "Auto Detect"
        Me.chkAuto.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.pnlSetting)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(437, 344)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Application Settings"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'pnlSetting
        '
        Me.pnlSetting.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlSetting.Controls.Add(Me.chkClaimRecord)
        Me.pnlSetting.Controls.Add(Me.Label10)
        Me.pnlSetting.Controls.Add(Me.txtEmailGateway)
        Me.pnlSetting.Controls.Add(Me.Label6)
        Me.pnlSetting.Controls.Add(Me.cmbPrinter)
        Me.pnlSetting.Controls.Add(Me.chkmessage)
        Me.pnlSetting.Controls.Add(Me.chklog)
        Me.pnlSetting.Controls.Add(Me.lblCloudLastBackupDate)
        Me.pnlSetting.Controls.Add(Me.btnViewCloudBackup)
        Me.pnlSetting.Controls.Add(Me.chkShared)
        Me.pnlSetting.Controls.Add(Me.Label3)
        Me.pnlSetting.Controls.Add(Me.cmbLogOut)
        Me.pnlSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSetting.Location = New System.Drawing.Point(3, 3)
        Me.pnlSetting.Name = "pnlSetting"
        Me.pnlSetting.Size = New System.Drawing.Size(431, 338)
        Me.pnlSetting.TabIndex = 2
        '
        'chkClaimRecord
        '
        Me.chkClaimRecord.AutoSize = True
        Me.chkClaimRecord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkClaimRecord.Location = New System.Drawing.Point(259, 50)
        Me.chkClaimRecord.Name = "chkClaimRecord"
        Me.chkClaimRecord.Size = New System.Drawing.Size(138, 17)
        Me.chkClaimRecord.TabIndex = 12
        Me.chkClaimRecord.Text = "Claim Record (Shift + A)"
        Me.chkClaimRecord.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(17, 183)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(115, 13)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "Email to SMS Gateway"
        '
        'txtEmailGateway
        '
        Me.txtEmailGateway.Location = New System.Drawing.Point(138, 180)
        Me.txtEmailGateway.Name = "txtEmailGateway"
        Me.txtEmailGateway.Size = New System.Drawing.Size(132, 20)
        Me.txtEmailGateway.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 139)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Default Printer"
        '
        'cmbPrinter
        '
        Me.cmbPrinter.FormattingEnabled = True
        Me.cmbPrinter.Location = New System.Drawing.Point(138, 136)
        Me.cmbPrinter.Name = "cmbPrinter"
        Me.cmbPrinter.Size = New System.Drawing.Size(132, 21)
        Me.cmbPrinter.TabIndex = 8
        '
        'chkmessage
        '
        Me.chkmessage.AutoSize = True
        Me.chkmessage.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkmessage.Location = New System.Drawing.Point(110, 96)
        Me.chkmessage.Name = "chkmessage"
        Me.chkmessage.Size = New System.Drawing.Size(103, 17)
        Me.chkmessage.TabIndex = 7
        Me.chkmessage.Text = "Check Message"
        Me.chkmessage.UseVisualStyleBackColor = True
        '
        'chklog
        '
        Me.chklog.AutoSize = True
        Me.chklog.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chklog.Location = New System.Drawing.Point(144, 73)
        Me.chklog.Name = "chklog"
        Me.chklog.Size = New System.Drawing.Size(69, 17)
        Me.chklog.TabIndex = 6
        Me.chklog.Text = "User Log"
        Me.chklog.UseVisualStyleBackColor = True
        '
        'lblCloudLastBackupDate
        '
        Me.lblCloudLastBackupDate.AutoSize = True
        Me.lblCloudLastBackupDate.Location = New System.Drawing.Point(8, 308)
        Me.lblCloudLastBackupDate.Name = "lblCloudLastBackupDate"
        Me.lblCloudLastBackupDate.Size = New System.Drawing.Size(100, 13)
        Me.lblCloudLastBackupDate.TabIndex = 5
        Me.lblCloudLastBackupDate.Text = "Cloud Backup Date"
        Me.lblCloudLastBackupDate.Visible = False
        '
        'btnViewCloudBackup
        '
        Me.btnViewCloudBackup.Location = New System.Drawing.Point(11, 269)
        Me.btnViewCloudBackup.Name = "btnViewCloudBackup"
        Me.btnViewCloudBackup.Size = New System.Drawing.Size(201, 34)
        Me.btnViewCloudBackup.TabIndex = 4
        Me.btnViewCloudBackup.Text = "View Cloud Backup Details"
        Me.btnViewCloudBackup.UseVisualStyleBackColor = True
        '
        'chkShared
        '
        Me.chkShared.AutoSize = True
        Me.chkShared.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkShared.Location = New System.Drawing.Point(20, 50)
        Me.chkShared.Name = "chkShared"
        Me.chkShared.Size = New System.Drawing.Size(193, 17)
        Me.chkShared.TabIndex = 3
        Me.chkShared.Text = "Shared with Related Clients Default"
        Me.chkShared.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Auto Log Out"
        '
        'cmbLogOut
        '
        Me.cmbLogOut.FormattingEnabled = True
        Me.cmbLogOut.Location = New System.Drawing.Point(115, 10)
        Me.cmbLogOut.Name = "cmbLogOut"
        Me.cmbLogOut.Size = New System.Drawing.Size(132, 21)
        Me.cmbLogOut.TabIndex = 1
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.pnlMaintenance)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(437, 344)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Maintenance"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'pnlMaintenance
        '
        Me.pnlMaintenance.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlMaintenance.Controls.Add(Me.btnRemoveDuplicates)
        Me.pnlMaintenance.Controls.Add(Me.dateTableCheck)
        Me.pnlMaintenance.Controls.Add(Me.btnCheckTable)
        Me.pnlMaintenance.Controls.Add(Me.btnCheckDatabase)
        Me.pnlMaintenance.Controls.Add(Me.btnImport)
        Me.pnlMaintenance.Controls.Add(Me.cmbMaintenance)
        Me.pnlMaintenance.Controls.Add(Me.cmbYears)
        Me.pnlMaintenance.Controls.Add(Me.btnExecute)
        Me.pnlMaintenance.Controls.Add(Me.Label1)
        Me.pnlMaintenance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMaintenance.Location = New System.Drawing.Point(3, 3)
        Me.pnlMaintenance.Name = "pnlMaintenance"
        Me.pnlMaintenance.Size = New System.Drawing.Size(431, 338)
        Me.pnlMaintenance.TabIndex = 4
        '
        'btnRemoveDuplicates
        '
        Me.btnRemoveDuplicates.Location = New System.Drawing.Point(263, 183)
        Me.btnRemoveDuplicates.Name = "btnRemoveDuplicates"
        Me.btnRemoveDuplicates.Size = New System.Drawing.Size(153, 33)
        Me.btnRemoveDuplicates.TabIndex = 8
        Me.btnRemoveDuplicates.Text = "Merge Duplicate Records"
        Me.btnRemoveDuplicates.UseVisualStyleBackColor = True
        '
        'dateTableCheck
        '
        Me.dateTableCheck.Location = New System.Drawing.Point(13, 237)
        Me.dateTableCheck.Name = "dateTableCheck"
        Me.dateTableCheck.Size = New System.Drawing.Size(205, 20)
        Me.dateTableCheck.TabIndex = 7
        '
        'btnCheckTable
        '
        Me.btnCheckTable.Location = New System.Drawing.Point(263, 232)
        Me.btnCheckTable.Name = "btnCheckTable"
        Me.btnCheckTable.Size = New System.Drawing.Size(153, 35)
        Me.btnCheckTable.TabIndex = 6
        Me.btnCheckTable.Text = "Check Table"
        Me.btnCheckTable.UseVisualStyleBackColor = True
        '
        'btnCheckDatabase
        '
        Me.btnCheckDatabase.Location = New System.Drawing.Point(263, 289)
        Me.btnCheckDatabase.Name = "btnCheckDatabase"
        Me.btnCheckDatabase.Size = New System.Drawing.Size(153, 33)
        Me.btnCheckDatabase.TabIndex = 5
        Me.btnCheckDatabase.Text = "Check Database Integrity"
        Me.btnCheckDatabase.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(13, 289)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(121, 34)
        Me.btnImport.TabIndex = 4
        Me.btnImport.Text = "Import Data"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'cmbMaintenance
        '
        Me.cmbMaintenance.FormattingEnabled = True
        Me.cmbMaintenance.Location = New System.Drawing.Point(13, 24)
        Me.cmbMaintenance.Name = "cmbMaintenance"
        Me.cmbMaintenance.Size = New System.Drawing.Size(403, 21)
        Me.cmbMaintenance.TabIndex = 1
        '
        'cmbYears
        '
        Me.cmbYears.FormattingEnabled = True
        Me.cmbYears.Location = New System.Drawing.Point(13, 59)
        Me.cmbYears.Name = "cmbYears"
        Me.cmbYears.Size = New System.Drawing.Size(60, 21)
        Me.cmbYears.TabIndex = 3
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(130, 54)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.Size = New System.Drawing.Size(121, 33)
        Me.btnExecute.TabIndex = 0
        Me.btnExecute.Text = "Execute"
        Me.btnExecute.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(79, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Years"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.RadioButton1)
        Me.TabPage6.Controls.Add(Me.pnlDeveloper)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(437, 344)
        Me.TabPage6.TabIndex = 3
        Me.TabPage6.Text = "Developer"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(417, 6)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton1.TabIndex = 29
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'pnlDeveloper
        '
        Me.pnlDeveloper.Controls.Add(Me.btnImportSync)
        Me.pnlDeveloper.Controls.Add(Me.btnReIndex)
        Me.pnlDeveloper.Controls.Add(Me.btnExport)
        Me.pnlDeveloper.Controls.Add(Me.Button1)
        Me.pnlDeveloper.Controls.Add(Me.btnExeSQL)
        Me.pnlDeveloper.Controls.Add(Me.txtExeSQL)
        Me.pnlDeveloper.Controls.Add(Me.btnDecryptSyncFiles)
        Me.pnlDeveloper.Controls.Add(Me.btnImportDEX_Html)
        Me.pnlDeveloper.Controls.Add(Me.txtPathDEX)
        Me.pnlDeveloper.Controls.Add(Me.btnNotes)
        Me.pnlDeveloper.Controls.Add(Me.btnImportData)
        Me.pnlDeveloper.Controls.Add(Me.btnView)
        Me.pnlDeveloper.Controls.Add(Me.btnPatch)
        Me.pnlDeveloper.Controls.Add(Me.txtReplace)
        Me.pnlDeveloper.Controls.Add(Me.Label9)
        Me.pnlDeveloper.Controls.Add(Me.txtFind)
        Me.pnlDeveloper.Controls.Add(Me.Label8)
        Me.pnlDeveloper.Controls.Add(Me.Label7)
        Me.pnlDeveloper.Controls.Add(Me.txtIDCode)
        Me.pnlDeveloper.Controls.Add(Me.chkEditDSS)
        Me.pnlDeveloper.Controls.Add(Me.chkAddOutletPrefix)
        Me.pnlDeveloper.Location = New System.Drawing.Point(6, 6)
        Me.pnlDeveloper.Name = "pnlDeveloper"
        Me.pnlDeveloper.Size = New System.Drawing.Size(395, 332)
        Me.pnlDeveloper.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(172, 239)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(89, 31)
        Me.Button1.TabIndex = 18
        Me.Button1.Text = "Clear Memory "
        Me.Button1.UseVisualStyleBackColor = True
        '
        'btnExeSQL
        '
        Me.btnExeSQL.Location = New System.Drawing.Point(271, 239)
        Me.btnExeSQL.Name = "btnExeSQL"
        Me.btnExeSQL.Size = New System.Drawing.Size(91, 31)
        Me.btnExeSQL.TabIndex = 17
        Me.btnExeSQL.Text = "Execute SQL"
        Me.btnExeSQL.UseVisualStyleBackColor = True
        '
        'txtExeSQL
        '
        Me.txtExeSQL.Location = New System.Drawing.Point(14, 166)
        Me.txtExeSQL.Multiline = True
        Me.txtExeSQL.Name = "txtExeSQL"
        Me.txtExeSQL.Size = New System.Drawing.Size(349, 67)
        Me.txtExeSQL.TabIndex = 16
        '
        'btnDecryptSyncFiles
        '
        Me.btnDecryptSyncFiles.Location = New System.Drawing.Point(267, 131)
        Me.btnDecryptSyncFiles.Name = "btnDecryptSyncFiles"
        Me.btnDecryptSyncFiles.Size = New System.Drawing.Size(96, 29)
        Me.btnDecryptSyncFiles.TabIndex = 15
        Me.btnDecryptSyncFiles.Text = "Sync Decrypt"
        Me.btnDecryptSyncFiles.UseVisualStyleBackColor = True
        '
        'btnImportDEX_Html
        '
        Me.btnImportDEX_Html.Location = New System.Drawing.Point(14, 94)
        Me.btnImportDEX_Html.Name = "btnImportDEX_Html"
        Me.btnImportDEX_Html.Size = New System.Drawing.Size(105, 31)
        Me.btnImportDEX_Html.TabIndex = 14
        Me.btnImportDEX_Html.Text = "Import DEX html"
        Me.btnImportDEX_Html.UseVisualStyleBackColor = True
        '
        'txtPathDEX
        '
        Me.txtPathDEX.Location = New System.Drawing.Point(14, 67)
        Me.txtPathDEX.Name = "txtPathDEX"
        Me.txtPathDEX.Size = New System.Drawing.Size(145, 20)
        Me.txtPathDEX.TabIndex = 13
        '
        'btnNotes
        '
        Me.btnNotes.Location = New System.Drawing.Point(158, 280)
        Me.btnNotes.Name = "btnNotes"
        Me.btnNotes.Size = New System.Drawing.Size(106, 37)
        Me.btnNotes.TabIndex = 11
        Me.btnNotes.Text = "Export Notes"
        Me.btnNotes.UseVisualStyleBackColor = True
        Me.btnNotes.Visible = False
        '
        'btnImportData
        '
        Me.btnImportData.Location = New System.Drawing.Point(288, 280)
        Me.btnImportData.Name = "btnImportData"
        Me.btnImportData.Size = New System.Drawing.Size(76, 37)
        Me.btnImportData.TabIndex = 10
        Me.btnImportData.Text = "ImportData"
        Me.btnImportData.UseVisualStyleBackColor = True
        '
        'btnView
        '
        Me.btnView.Location = New System.Drawing.Point(185, 94)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(76, 31)
        Me.btnView.TabIndex = 9
        Me.btnView.Text = "View"
        Me.btnView.UseVisualStyleBackColor = True
        '
        'btnPatch
        '
        Me.btnPatch.Location = New System.Drawing.Point(267, 96)
        Me.btnPatch.Name = "btnPatch"
        Me.btnPatch.Size = New System.Drawing.Size(96, 29)
        Me.btnPatch.TabIndex = 8
        Me.btnPatch.Text = "Patch"
        Me.btnPatch.UseVisualStyleBackColor = True
        '
        'txtReplace
        '
        Me.txtReplace.Location = New System.Drawing.Point(235, 66)
        Me.txtReplace.Name = "txtReplace"
        Me.txtReplace.Size = New System.Drawing.Size(129, 20)
        Me.txtReplace.TabIndex = 7
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(182, 69)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(47, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Replace"
        '
        'txtFind
        '
        Me.txtFind.Location = New System.Drawing.Point(235, 40)
        Me.txtFind.Name = "txtFind"
        Me.txtFind.Size = New System.Drawing.Size(129, 20)
        Me.txtFind.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(202, 43)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(27, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Find"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(155, 14)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Patch IDCode"
        '
        'txtIDCode
        '
        Me.txtIDCode.Location = New System.Drawing.Point(235, 11)
        Me.txtIDCode.Name = "txtIDCode"
        Me.txtIDCode.Size = New System.Drawing.Size(129, 20)
        Me.txtIDCode.TabIndex = 2
        '
        'chkEditDSS
        '
        Me.chkEditDSS.AutoSize = True
        Me.chkEditDSS.Location = New System.Drawing.Point(14, 13)
        Me.chkEditDSS.Name = "chkEditDSS"
        Me.chkEditDSS.Size = New System.Drawing.Size(99, 17)
        Me.chkEditDSS.TabIndex = 0
        Me.chkEditDSS.Text = "Edit DSS Fields"
        Me.chkEditDSS.UseVisualStyleBackColor = True
        '
        'chkAddOutletPrefix
        '
        Me.chkAddOutletPrefix.AutoSize = True
        Me.chkAddOutletPrefix.Location = New System.Drawing.Point(14, 36)
        Me.chkAddOutletPrefix.Name = "chkAddOutletPrefix"
        Me.chkAddOutletPrefix.Size = New System.Drawing.Size(105, 17)
        Me.chkAddOutletPrefix.TabIndex = 1
        Me.chkAddOutletPrefix.Text = "Add Outlet Prefix"
        Me.chkAddOutletPrefix.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 386)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(94, 32)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(444, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(24, 24)
        Me.btnHelp.TabIndex = 27
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(14, 239)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(70, 31)
        Me.btnExport.TabIndex = 19
        Me.btnExport.Text = "ExportSync"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnReIndex
        '
        Me.btnReIndex.Location = New System.Drawing.Point(14, 280)
        Me.btnReIndex.Name = "btnReIndex"
        Me.btnReIndex.Size = New System.Drawing.Size(119, 37)
        Me.btnReIndex.TabIndex = 20
        Me.btnReIndex.Text = "ReIndex User"
        Me.btnReIndex.UseVisualStyleBackColor = True
        '
        'btnImportSync
        '
        Me.btnImportSync.Location = New System.Drawing.Point(90, 239)
        Me.btnImportSync.Name = "btnImportSync"
        Me.btnImportSync.Size = New System.Drawing.Size(76, 31)
        Me.btnImportSync.TabIndex = 21
        Me.btnImportSync.Text = "ImportSync"
        Me.btnImportSync.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(469, 424)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Settings"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabConnection.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.pnlCloud.ResumeLayout(False)
        Me.pnlCloud.PerformLayout()
        Me.pnlLocal.ResumeLayout(False)
        Me.pnlLocal.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.pnlServer.ResumeLayout(False)
        Me.pnlServer.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.pnlSetting.ResumeLayout(False)
        Me.pnlSetting.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.pnlMaintenance.ResumeLayout(False)
        Me.pnlMaintenance.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.pnlDeveloper.ResumeLayout(False)
        Me.pnlDeveloper.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents cmbYears As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbMaintenance As System.Windows.Forms.ComboBox
    Friend WithEvents btnExecute As System.Windows.Forms.Button
    Friend WithEvents TabConnection As System.Windows.Forms.TabControl
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents pnlLocal As System.Windows.Forms.Panel
    Friend WithEvents txtLocalPath As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkLocal As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents chkServer As System.Windows.Forms.CheckBox
    Friend WithEvents pnlServer As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkAuto As System.Windows.Forms.CheckBox
    Friend WithEvents btnPath As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents cmbLogOut As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlSetting As System.Windows.Forms.Panel
    Friend WithEvents pnlMaintenance As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents chkShared As System.Windows.Forms.CheckBox
    Friend WithEvents btnViewCloudBackup As System.Windows.Forms.Button
    Friend WithEvents lblCloudLastBackupDate As System.Windows.Forms.Label
    Friend WithEvents btnTest As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnCheckDatabase As System.Windows.Forms.Button
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents chkEditDSS As System.Windows.Forms.CheckBox
    Friend WithEvents chkAddOutletPrefix As System.Windows.Forms.CheckBox
    Friend WithEvents pnlDeveloper As System.Windows.Forms.Panel
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents chkmessage As System.Windows.Forms.CheckBox
    Friend WithEvents chklog As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents btnPatch As System.Windows.Forms.Button
    Friend WithEvents txtReplace As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtFind As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtIDCode As System.Windows.Forms.TextBox
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents btnImportData As System.Windows.Forms.Button
    Friend WithEvents btnNotes As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtEmailGateway As System.Windows.Forms.TextBox
    Friend WithEvents pnlCloud As System.Windows.Forms.Panel
    Friend WithEvents chkCloud As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtAccountNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtAccountPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtPathDEX As System.Windows.Forms.TextBox
    Friend WithEvents btnImportDEX_Html As System.Windows.Forms.Button
    Friend WithEvents btnDecryptSyncFiles As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnExeSQL As System.Windows.Forms.Button
    Friend WithEvents txtExeSQL As System.Windows.Forms.TextBox
    Friend WithEvents chkClaimRecord As System.Windows.Forms.CheckBox
    Friend WithEvents dateTableCheck As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnCheckTable As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Friend WithEvents btnRemoveDuplicates As Button
    Friend WithEvents btnExport As Button
    Friend WithEvents btnReIndex As Button
    Friend WithEvents btnImportSync As Button
End Class
