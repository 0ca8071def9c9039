<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportGenSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportGenSettings))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.GroupFilter = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbGroupField = New System.Windows.Forms.ComboBox()
        Me.cmbUser = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnDeleteStreet = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cmbStreet = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxServiceType = New System.Windows.Forms.ComboBox()
        Me.ComboBoxActivity = New System.Windows.Forms.ComboBox()
        Me.chkOtherServices = New System.Windows.Forms.CheckBox()
        Me.grpRelationshipFilter = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.cmbDescription = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupCustom = New System.Windows.Forms.GroupBox()
        Me.chkCustom = New System.Windows.Forms.CheckBox()
        Me.btnDefineFilter = New System.Windows.Forms.Button()
        Me.grpAge = New System.Windows.Forms.GroupBox()
        Me.txtToAge = New System.Windows.Forms.TextBox()
        Me.chkToAge = New System.Windows.Forms.CheckBox()
        Me.txtFromAge = New System.Windows.Forms.TextBox()
        Me.chkFromAge = New System.Windows.Forms.CheckBox()
        Me.chkFilter = New System.Windows.Forms.CheckBox()
        Me.grpResource = New System.Windows.Forms.GroupBox()
        Me.chkResource = New System.Windows.Forms.CheckBox()
        Me.chkListResources = New System.Windows.Forms.CheckedListBox()
        Me.chkRelated = New System.Windows.Forms.CheckBox()
        Me.chkEndDate = New System.Windows.Forms.CheckBox()
        Me.EndDate = New System.Windows.Forms.DateTimePicker()
        Me.StartDate = New System.Windows.Forms.DateTimePicker()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkGraph = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbTrend = New System.Windows.Forms.ComboBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbOutlet = New System.Windows.Forms.ComboBox()
        Me.GroupFilter.SuspendLayout()
        Me.grpRelationshipFilter.SuspendLayout()
        Me.GroupCustom.SuspendLayout()
        Me.grpAge.SuspendLayout()
        Me.grpResource.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(12, 676)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(70, 36)
        Me.btnOK.TabIndex = 13
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'GroupFilter
        '
        Me.GroupFilter.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.GroupFilter.Controls.Add(Me.Label9)
        Me.GroupFilter.Controls.Add(Me.cmbGroupField)
        Me.GroupFilter.Controls.Add(Me.cmbUser)
        Me.GroupFilter.Controls.Add(Me.Label8)
        Me.GroupFilter.Controls.Add(Me.btnDeleteStreet)
        Me.GroupFilter.Controls.Add(Me.Label7)
        Me.GroupFilter.Controls.Add(Me.cmbStreet)
        Me.GroupFilter.Controls.Add(Me.Label6)
        Me.GroupFilter.Controls.Add(Me.Label5)
        Me.GroupFilter.Controls.Add(Me.ComboBoxServiceType)
        Me.GroupFilter.Controls.Add(Me.ComboBoxActivity)
        Me.GroupFilter.Controls.Add(Me.chkOtherServices)
        Me.GroupFilter.Controls.Add(Me.grpRelationshipFilter)
        Me.GroupFilter.Controls.Add(Me.GroupCustom)
        Me.GroupFilter.Controls.Add(Me.grpAge)
        Me.GroupFilter.Controls.Add(Me.chkFilter)
        Me.GroupFilter.Controls.Add(Me.grpResource)
        Me.GroupFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupFilter.Location = New System.Drawing.Point(0, 188)
        Me.GroupFilter.Name = "GroupFilter"
        Me.GroupFilter.Size = New System.Drawing.Size(492, 466)
        Me.GroupFilter.TabIndex = 19
        Me.GroupFilter.TabStop = False
        Me.GroupFilter.Text = "     Report Filters"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(21, 394)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 15)
        Me.Label9.TabIndex = 33
        Me.Label9.Text = "Group by Field"
        '
        'cmbGroupField
        '
        Me.cmbGroupField.FormattingEnabled = True
        Me.cmbGroupField.Location = New System.Drawing.Point(135, 391)
        Me.cmbGroupField.Name = "cmbGroupField"
        Me.cmbGroupField.Size = New System.Drawing.Size(345, 23)
        Me.cmbGroupField.TabIndex = 32
        '
        'cmbUser
        '
        Me.cmbUser.FormattingEnabled = True
        Me.cmbUser.Location = New System.Drawing.Point(135, 362)
        Me.cmbUser.Name = "cmbUser"
        Me.cmbUser.Size = New System.Drawing.Size(345, 23)
        Me.cmbUser.TabIndex = 31
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(79, 365)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(37, 15)
        Me.Label8.TabIndex = 30
        Me.Label8.Text = "User"
        '
        'btnDeleteStreet
        '
        Me.btnDeleteStreet.Location = New System.Drawing.Point(453, 331)
        Me.btnDeleteStreet.Name = "btnDeleteStreet"
        Me.btnDeleteStreet.Size = New System.Drawing.Size(27, 25)
        Me.btnDeleteStreet.TabIndex = 29
        Me.btnDeleteStreet.Text = "X"
        Me.btnDeleteStreet.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(71, 336)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(45, 15)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Street"
        '
        'cmbStreet
        '
        Me.cmbStreet.FormattingEnabled = True
        Me.cmbStreet.Location = New System.Drawing.Point(135, 333)
        Me.cmbStreet.Name = "cmbStreet"
        Me.cmbStreet.Size = New System.Drawing.Size(313, 23)
        Me.cmbStreet.TabIndex = 27
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(33, 307)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 15)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Service Type"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(71, 278)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(50, 15)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Activity"
        '
        'ComboBoxServiceType
        '
        Me.ComboBoxServiceType.FormattingEnabled = True
        Me.ComboBoxServiceType.Location = New System.Drawing.Point(135, 304)
        Me.ComboBoxServiceType.Name = "ComboBoxServiceType"
        Me.ComboBoxServiceType.Size = New System.Drawing.Size(345, 23)
        Me.ComboBoxServiceType.TabIndex = 24
        '
        'ComboBoxActivity
        '
        Me.ComboBoxActivity.FormattingEnabled = True
        Me.ComboBoxActivity.Location = New System.Drawing.Point(135, 275)
        Me.ComboBoxActivity.Name = "ComboBoxActivity"
        Me.ComboBoxActivity.Size = New System.Drawing.Size(345, 23)
        Me.ComboBoxActivity.TabIndex = 23
        '
        'chkOtherServices
        '
        Me.chkOtherServices.AutoSize = True
        Me.chkOtherServices.Location = New System.Drawing.Point(15, 427)
        Me.chkOtherServices.Name = "chkOtherServices"
        Me.chkOtherServices.Size = New System.Drawing.Size(181, 19)
        Me.chkOtherServices.TabIndex = 22
        Me.chkOtherServices.Text = "Other Services Statistics"
        Me.chkOtherServices.UseVisualStyleBackColor = True
        Me.chkOtherServices.Visible = False
        '
        'grpRelationshipFilter
        '
        Me.grpRelationshipFilter.Controls.Add(Me.Label3)
        Me.grpRelationshipFilter.Controls.Add(Me.cmbType)
        Me.grpRelationshipFilter.Controls.Add(Me.cmbDescription)
        Me.grpRelationshipFilter.Controls.Add(Me.Label2)
        Me.grpRelationshipFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpRelationshipFilter.Location = New System.Drawing.Point(415, 420)
        Me.grpRelationshipFilter.Name = "grpRelationshipFilter"
        Me.grpRelationshipFilter.Size = New System.Drawing.Size(71, 40)
        Me.grpRelationshipFilter.TabIndex = 21
        Me.grpRelationshipFilter.TabStop = False
        Me.grpRelationshipFilter.Text = "Relationship Filter"
        Me.grpRelationshipFilter.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(64, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Relation Type"
        Me.Label3.Visible = False
        '
        'cmbType
        '
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(163, 81)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(203, 21)
        Me.cmbType.TabIndex = 2
        Me.cmbType.Visible = False
        '
        'cmbDescription
        '
        Me.cmbDescription.FormattingEnabled = True
        Me.cmbDescription.Location = New System.Drawing.Point(163, 54)
        Me.cmbDescription.Name = "cmbDescription"
        Me.cmbDescription.Size = New System.Drawing.Size(203, 21)
        Me.cmbDescription.TabIndex = 1
        Me.cmbDescription.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(35, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Relation Description"
        Me.Label2.Visible = False
        '
        'GroupCustom
        '
        Me.GroupCustom.Controls.Add(Me.chkCustom)
        Me.GroupCustom.Controls.Add(Me.btnDefineFilter)
        Me.GroupCustom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupCustom.Location = New System.Drawing.Point(12, 222)
        Me.GroupCustom.Name = "GroupCustom"
        Me.GroupCustom.Size = New System.Drawing.Size(468, 53)
        Me.GroupCustom.TabIndex = 20
        Me.GroupCustom.TabStop = False
        Me.GroupCustom.Text = "      Custom Filter"
        '
        'chkCustom
        '
        Me.chkCustom.AutoSize = True
        Me.chkCustom.Location = New System.Drawing.Point(12, 0)
        Me.chkCustom.Name = "chkCustom"
        Me.chkCustom.Size = New System.Drawing.Size(15, 14)
        Me.chkCustom.TabIndex = 11
        Me.chkCustom.UseVisualStyleBackColor = True
        '
        'btnDefineFilter
        '
        Me.btnDefineFilter.Enabled = False
        Me.btnDefineFilter.Location = New System.Drawing.Point(123, 20)
        Me.btnDefineFilter.Name = "btnDefineFilter"
        Me.btnDefineFilter.Size = New System.Drawing.Size(139, 27)
        Me.btnDefineFilter.TabIndex = 0
        Me.btnDefineFilter.Text = "Define Filter"
        Me.btnDefineFilter.UseVisualStyleBackColor = True
        '
        'grpAge
        '
        Me.grpAge.Controls.Add(Me.txtToAge)
        Me.grpAge.Controls.Add(Me.chkToAge)
        Me.grpAge.Controls.Add(Me.txtFromAge)
        Me.grpAge.Controls.Add(Me.chkFromAge)
        Me.grpAge.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAge.Location = New System.Drawing.Point(12, 23)
        Me.grpAge.Name = "grpAge"
        Me.grpAge.Size = New System.Drawing.Size(468, 59)
        Me.grpAge.TabIndex = 19
        Me.grpAge.TabStop = False
        Me.grpAge.Text = "Filter Records by Age Group"
        '
        'txtToAge
        '
        Me.txtToAge.Location = New System.Drawing.Point(230, 21)
        Me.txtToAge.Name = "txtToAge"
        Me.txtToAge.Size = New System.Drawing.Size(71, 19)
        Me.txtToAge.TabIndex = 8
        Me.txtToAge.Visible = False
        '
        'chkToAge
        '
        Me.chkToAge.AutoSize = True
        Me.chkToAge.Location = New System.Drawing.Point(177, 21)
        Me.chkToAge.Name = "chkToAge"
        Me.chkToAge.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkToAge.Size = New System.Drawing.Size(39, 17)
        Me.chkToAge.TabIndex = 7
        Me.chkToAge.Text = "To"
        Me.chkToAge.UseVisualStyleBackColor = True
        Me.chkToAge.Visible = False
        '
        'txtFromAge
        '
        Me.txtFromAge.Location = New System.Drawing.Point(91, 21)
        Me.txtFromAge.Name = "txtFromAge"
        Me.txtFromAge.Size = New System.Drawing.Size(71, 19)
        Me.txtFromAge.TabIndex = 6
        Me.txtFromAge.Visible = False
        '
        'chkFromAge
        '
        Me.chkFromAge.AutoSize = True
        Me.chkFromAge.Location = New System.Drawing.Point(27, 21)
        Me.chkFromAge.Name = "chkFromAge"
        Me.chkFromAge.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkFromAge.Size = New System.Drawing.Size(45, 17)
        Me.chkFromAge.TabIndex = 5
        Me.chkFromAge.Text = "Age"
        Me.chkFromAge.UseVisualStyleBackColor = True
        '
        'chkFilter
        '
        Me.chkFilter.AutoSize = True
        Me.chkFilter.Location = New System.Drawing.Point(15, 0)
        Me.chkFilter.Name = "chkFilter"
        Me.chkFilter.Size = New System.Drawing.Size(15, 14)
        Me.chkFilter.TabIndex = 18
        Me.chkFilter.UseVisualStyleBackColor = True
        '
        'grpResource
        '
        Me.grpResource.Controls.Add(Me.chkResource)
        Me.grpResource.Controls.Add(Me.chkListResources)
        Me.grpResource.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpResource.Location = New System.Drawing.Point(12, 83)
        Me.grpResource.Name = "grpResource"
        Me.grpResource.Size = New System.Drawing.Size(468, 150)
        Me.grpResource.TabIndex = 17
        Me.grpResource.TabStop = False
        Me.grpResource.Text = "      Filter Records by Resources"
        '
        'chkResource
        '
        Me.chkResource.AutoSize = True
        Me.chkResource.Location = New System.Drawing.Point(6, 0)
        Me.chkResource.Name = "chkResource"
        Me.chkResource.Size = New System.Drawing.Size(15, 14)
        Me.chkResource.TabIndex = 10
        Me.chkResource.UseVisualStyleBackColor = True
        '
        'chkListResources
        '
        Me.chkListResources.Enabled = False
        Me.chkListResources.FormattingEnabled = True
        Me.chkListResources.Location = New System.Drawing.Point(12, 31)
        Me.chkListResources.Name = "chkListResources"
        Me.chkListResources.Size = New System.Drawing.Size(446, 102)
        Me.chkListResources.TabIndex = 9
        '
        'chkRelated
        '
        Me.chkRelated.AutoSize = True
        Me.chkRelated.Checked = True
        Me.chkRelated.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRelated.Location = New System.Drawing.Point(145, 147)
        Me.chkRelated.Name = "chkRelated"
        Me.chkRelated.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkRelated.Size = New System.Drawing.Size(220, 17)
        Me.chkRelated.TabIndex = 34
        Me.chkRelated.Text = "Include Related Clients in the Client Total"
        Me.chkRelated.UseVisualStyleBackColor = True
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
        'EndDate
        '
        Me.EndDate.Location = New System.Drawing.Point(145, 69)
        Me.EndDate.Name = "EndDate"
        Me.EndDate.Size = New System.Drawing.Size(223, 20)
        Me.EndDate.TabIndex = 3
        Me.EndDate.Visible = False
        '
        'StartDate
        '
        Me.StartDate.Location = New System.Drawing.Point(145, 32)
        Me.StartDate.Name = "StartDate"
        Me.StartDate.Size = New System.Drawing.Size(223, 20)
        Me.StartDate.TabIndex = 0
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
        Me.GroupBox2.Controls.Add(Me.chkRelated)
        Me.GroupBox2.Controls.Add(Me.chkGraph)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.cmbTrend)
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
        Me.GroupBox2.Size = New System.Drawing.Size(492, 188)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select Reporting Period"
        '
        'chkGraph
        '
        Me.chkGraph.AutoSize = True
        Me.chkGraph.Location = New System.Drawing.Point(388, 112)
        Me.chkGraph.Name = "chkGraph"
        Me.chkGraph.Size = New System.Drawing.Size(60, 17)
        Me.chkGraph.TabIndex = 23
        Me.chkGraph.Text = "Graphs"
        Me.chkGraph.UseVisualStyleBackColor = True
        Me.chkGraph.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(385, 150)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Trend"
        Me.Label4.Visible = False
        '
        'cmbTrend
        '
        Me.cmbTrend.FormattingEnabled = True
        Me.cmbTrend.Location = New System.Drawing.Point(430, 147)
        Me.cmbTrend.Name = "cmbTrend"
        Me.cmbTrend.Size = New System.Drawing.Size(50, 21)
        Me.cmbTrend.TabIndex = 31
        Me.cmbTrend.Visible = False
        '
        'btnHelp
        '
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(468, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(24, 24)
        Me.btnHelp.TabIndex = 30
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(56, 111)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 13)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Office"
        '
        'cmbOutlet
        '
        Me.cmbOutlet.FormattingEnabled = True
        Me.cmbOutlet.Location = New System.Drawing.Point(145, 108)
        Me.cmbOutlet.Name = "cmbOutlet"
        Me.cmbOutlet.Size = New System.Drawing.Size(223, 21)
        Me.cmbOutlet.TabIndex = 28
        '
        'frmReportGenSettings
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(492, 723)
        Me.Controls.Add(Me.GroupFilter)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportGenSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "  Report Settings"
        Me.GroupFilter.ResumeLayout(False)
        Me.GroupFilter.PerformLayout()
        Me.grpRelationshipFilter.ResumeLayout(False)
        Me.grpRelationshipFilter.PerformLayout()
        Me.GroupCustom.ResumeLayout(False)
        Me.GroupCustom.PerformLayout()
        Me.grpAge.ResumeLayout(False)
        Me.grpAge.PerformLayout()
        Me.grpResource.ResumeLayout(False)
        Me.grpResource.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents GroupFilter As System.Windows.Forms.GroupBox
    Friend WithEvents GroupCustom As System.Windows.Forms.GroupBox
    Friend WithEvents chkCustom As System.Windows.Forms.CheckBox
    Friend WithEvents btnDefineFilter As System.Windows.Forms.Button
    Friend WithEvents chkFilter As System.Windows.Forms.CheckBox
    Friend WithEvents grpResource As System.Windows.Forms.GroupBox
    Friend WithEvents chkResource As System.Windows.Forms.CheckBox
    Friend WithEvents chkListResources As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkEndDate As System.Windows.Forms.CheckBox
    Friend WithEvents EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents grpRelationshipFilter As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDescription As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents grpAge As System.Windows.Forms.GroupBox
    Friend WithEvents txtToAge As System.Windows.Forms.TextBox
    Friend WithEvents chkToAge As System.Windows.Forms.CheckBox
    Friend WithEvents txtFromAge As System.Windows.Forms.TextBox
    Friend WithEvents chkFromAge As System.Windows.Forms.CheckBox
    Friend WithEvents cmbOutlet As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents chkOtherServices As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbTrend As System.Windows.Forms.ComboBox
    Friend WithEvents chkGraph As System.Windows.Forms.CheckBox
    Friend WithEvents chkRelated As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxServiceType As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxActivity As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents cmbStreet As ComboBox
    Friend WithEvents btnDeleteStreet As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents cmbGroupField As ComboBox
    Friend WithEvents cmbUser As ComboBox
    Friend WithEvents Label8 As Label
End Class
