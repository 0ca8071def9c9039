<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDSS_ReportSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDSS_ReportSettings))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbOutlet = New System.Windows.Forms.ComboBox()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkDeIdentify = New System.Windows.Forms.CheckBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.StartDate = New System.Windows.Forms.DateTimePicker()
        Me.EndDate = New System.Windows.Forms.DateTimePicker()
        Me.chkEndDate = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.btnFilePath = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBoxClientCount = New System.Windows.Forms.ComboBox()
        Me.chkUniqueSessionItem = New System.Windows.Forms.CheckBox()
        Me.CheckBoxERGroups = New System.Windows.Forms.CheckBox()
        Me.cmbOutletActivity = New System.Windows.Forms.ComboBox()
        Me.lblExport = New System.Windows.Forms.Label()
        Me.CheckBoxAdvanced = New System.Windows.Forms.CheckBox()
        Me.DataGridViewRemap = New System.Windows.Forms.DataGridView()
        Me.chkDuplicateFamilyScore = New System.Windows.Forms.CheckBox()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DataGridViewRemap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(56, 111)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Outlet"
        '
        'cmbOutlet
        '
        Me.cmbOutlet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOutlet.FormattingEnabled = True
        Me.cmbOutlet.Location = New System.Drawing.Point(145, 108)
        Me.cmbOutlet.Name = "cmbOutlet"
        Me.cmbOutlet.Size = New System.Drawing.Size(223, 21)
        Me.cmbOutlet.TabIndex = 28
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(56, 32)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(30, 13)
        Me.lblDate.TabIndex = 6
        Me.lblDate.Text = "Date"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkDeIdentify)
        Me.GroupBox2.Controls.Add(Me.btnHelp)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.cmbOutlet)
        Me.GroupBox2.Controls.Add(Me.lblDate)
        Me.GroupBox2.Controls.Add(Me.StartDate)
        Me.GroupBox2.Controls.Add(Me.EndDate)
        Me.GroupBox2.Controls.Add(Me.chkEndDate)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(422, 198)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select Reporting Period"
        '
        'chkDeIdentify
        '
        Me.chkDeIdentify.AutoSize = True
        Me.chkDeIdentify.Checked = True
        Me.chkDeIdentify.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDeIdentify.Location = New System.Drawing.Point(107, 152)
        Me.chkDeIdentify.Name = "chkDeIdentify"
        Me.chkDeIdentify.Size = New System.Drawing.Size(133, 17)
        Me.chkDeIdentify.TabIndex = 31
        Me.chkDeIdentify.Text = "De-Identify ALL Clients"
        Me.chkDeIdentify.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(383, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(24, 24)
        Me.btnHelp.TabIndex = 30
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'StartDate
        '
        Me.StartDate.Location = New System.Drawing.Point(145, 32)
        Me.StartDate.Name = "StartDate"
        Me.StartDate.Size = New System.Drawing.Size(223, 20)
        Me.StartDate.TabIndex = 0
        '
        'EndDate
        '
        Me.EndDate.Location = New System.Drawing.Point(145, 69)
        Me.EndDate.Name = "EndDate"
        Me.EndDate.Size = New System.Drawing.Size(223, 20)
        Me.EndDate.TabIndex = 3
        Me.EndDate.Visible = False
        '
        'chkEndDate
        '
        Me.chkEndDate.AutoSize = True
        Me.chkEndDate.Location = New System.Drawing.Point(50, 70)
        Me.chkEndDate.Name = "chkEndDate"
        Me.chkEndDate.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkEndDate.Size = New System.Drawing.Size(71, 17)
        Me.chkEndDate.TabIndex = 5
        Me.chkEndDate.Text = "End Date"
        Me.chkEndDate.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(341, 327)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(66, 33)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 201)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(174, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "DSS Data Exchange Bulk File Path"
        '
        'txtPath
        '
        Me.txtPath.Location = New System.Drawing.Point(15, 217)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(362, 20)
        Me.txtPath.TabIndex = 15
        '
        'btnFilePath
        '
        Me.btnFilePath.Location = New System.Drawing.Point(383, 216)
        Me.btnFilePath.Name = "btnFilePath"
        Me.btnFilePath.Size = New System.Drawing.Size(32, 21)
        Me.btnFilePath.TabIndex = 16
        Me.btnFilePath.Text = "..."
        Me.btnFilePath.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 252)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 13)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Change Client Count"
        '
        'ComboBoxClientCount
        '
        Me.ComboBoxClientCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxClientCount.FormattingEnabled = True
        Me.ComboBoxClientCount.Location = New System.Drawing.Point(121, 252)
        Me.ComboBoxClientCount.Name = "ComboBoxClientCount"
        Me.ComboBoxClientCount.Size = New System.Drawing.Size(200, 21)
        Me.ComboBoxClientCount.TabIndex = 32
        '
        'chkUniqueSessionItem
        '
        Me.chkUniqueSessionItem.AutoSize = True
        Me.chkUniqueSessionItem.Checked = True
        Me.chkUniqueSessionItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUniqueSessionItem.Location = New System.Drawing.Point(16, 277)
        Me.chkUniqueSessionItem.Margin = New System.Windows.Forms.Padding(2)
        Me.chkUniqueSessionItem.Name = "chkUniqueSessionItem"
        Me.chkUniqueSessionItem.Size = New System.Drawing.Size(207, 17)
        Me.chkUniqueSessionItem.TabIndex = 33
        Me.chkUniqueSessionItem.Text = "Only one unique service type per case"
        Me.chkUniqueSessionItem.UseVisualStyleBackColor = True
        '
        'CheckBoxERGroups
        '
        Me.CheckBoxERGroups.AutoSize = True
        Me.CheckBoxERGroups.Checked = True
        Me.CheckBoxERGroups.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxERGroups.Location = New System.Drawing.Point(16, 298)
        Me.CheckBoxERGroups.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxERGroups.Name = "CheckBoxERGroups"
        Me.CheckBoxERGroups.Size = New System.Drawing.Size(163, 17)
        Me.CheckBoxERGroups.TabIndex = 34
        Me.CheckBoxERGroups.Text = "No Emergency Relief Groups"
        Me.CheckBoxERGroups.UseVisualStyleBackColor = True
        '
        'cmbOutletActivity
        '
        Me.cmbOutletActivity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOutletActivity.FormattingEnabled = True
        Me.cmbOutletActivity.Location = New System.Drawing.Point(145, 339)
        Me.cmbOutletActivity.Name = "cmbOutletActivity"
        Me.cmbOutletActivity.Size = New System.Drawing.Size(176, 21)
        Me.cmbOutletActivity.TabIndex = 35
        Me.cmbOutletActivity.Visible = False
        '
        'lblExport
        '
        Me.lblExport.AutoSize = True
        Me.lblExport.Location = New System.Drawing.Point(12, 342)
        Me.lblExport.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblExport.Name = "lblExport"
        Me.lblExport.Size = New System.Drawing.Size(128, 13)
        Me.lblExport.TabIndex = 36
        Me.lblExport.Text = "Export One Outlet Activity"
        Me.lblExport.Visible = False
        '
        'CheckBoxAdvanced
        '
        Me.CheckBoxAdvanced.AutoSize = True
        Me.CheckBoxAdvanced.Location = New System.Drawing.Point(15, 317)
        Me.CheckBoxAdvanced.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxAdvanced.Name = "CheckBoxAdvanced"
        Me.CheckBoxAdvanced.Size = New System.Drawing.Size(75, 17)
        Me.CheckBoxAdvanced.TabIndex = 37
        Me.CheckBoxAdvanced.Text = "Advanced"
        Me.CheckBoxAdvanced.UseVisualStyleBackColor = True
        '
        'DataGridViewRemap
        '
        Me.DataGridViewRemap.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewRemap.Location = New System.Drawing.Point(15, 369)
        Me.DataGridViewRemap.Name = "DataGridViewRemap"
        Me.DataGridViewRemap.Size = New System.Drawing.Size(392, 88)
        Me.DataGridViewRemap.TabIndex = 38
        '
        'chkDuplicateFamilyScore
        '
        Me.chkDuplicateFamilyScore.AutoSize = True
        Me.chkDuplicateFamilyScore.Location = New System.Drawing.Point(185, 299)
        Me.chkDuplicateFamilyScore.Name = "chkDuplicateFamilyScore"
        Me.chkDuplicateFamilyScore.Size = New System.Drawing.Size(134, 17)
        Me.chkDuplicateFamilyScore.TabIndex = 39
        Me.chkDuplicateFamilyScore.Text = "Duplicate Family Score"
        Me.chkDuplicateFamilyScore.UseVisualStyleBackColor = True
        '
        'frmDSS_ReportSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 469)
        Me.Controls.Add(Me.chkDuplicateFamilyScore)
        Me.Controls.Add(Me.DataGridViewRemap)
        Me.Controls.Add(Me.CheckBoxAdvanced)
        Me.Controls.Add(Me.lblExport)
        Me.Controls.Add(Me.cmbOutletActivity)
        Me.Controls.Add(Me.CheckBoxERGroups)
        Me.Controls.Add(Me.chkUniqueSessionItem)
        Me.Controls.Add(Me.ComboBoxClientCount)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnFilePath)
        Me.Controls.Add(Me.txtPath)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "frmDSS_ReportSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DSS Report Settings"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.DataGridViewRemap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbOutlet As System.Windows.Forms.ComboBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkEndDate As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents chkDeIdentify As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents btnFilePath As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxClientCount As System.Windows.Forms.ComboBox
    Friend WithEvents chkUniqueSessionItem As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxERGroups As System.Windows.Forms.CheckBox
    Friend WithEvents cmbOutletActivity As System.Windows.Forms.ComboBox
    Friend WithEvents lblExport As System.Windows.Forms.Label
    Friend WithEvents CheckBoxAdvanced As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewRemap As System.Windows.Forms.DataGridView
    Friend WithEvents chkDuplicateFamilyScore As CheckBox
End Class
