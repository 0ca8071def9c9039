<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFind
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFind))
    Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
    Me.CheckBoxStayOpen = New System.Windows.Forms.CheckBox()
    Me.btnHelp = New System.Windows.Forms.Button()
    Me.pnlExtra = New System.Windows.Forms.Panel()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.cmbAdvancedSearch = New System.Windows.Forms.ComboBox()
    Me.lblExtraSearch = New System.Windows.Forms.Label()
    Me.cmbExtraSearch = New System.Windows.Forms.ComboBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Panel3 = New System.Windows.Forms.Panel()
    Me.DateTimeEnd = New System.Windows.Forms.DateTimePicker()
    Me.chkEnd = New System.Windows.Forms.CheckBox()
    Me.DateTimeStart = New System.Windows.Forms.DateTimePicker()
    Me.chkStart = New System.Windows.Forms.CheckBox()
    Me.CustomContainer1 = New PrinoZa.CustomContainer()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.btnReport = New System.Windows.Forms.Button()
    Me.btnAddNewClient = New System.Windows.Forms.Button()
    Me.btnFind = New System.Windows.Forms.Button()
    Me.cmbSearchOptions = New System.Windows.Forms.ComboBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.cmbActivity = New System.Windows.Forms.ComboBox()
    Me.lblActivity = New System.Windows.Forms.Label()
    Me.chkGroup = New System.Windows.Forms.CheckBox()
    Me.lvResults = New System.Windows.Forms.ListView()
    Me.PanelSummary = New System.Windows.Forms.Panel()
    Me.btnContacts = New System.Windows.Forms.Button()
    Me.lblTotal = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SplitContainer1.Panel1.SuspendLayout()
    Me.SplitContainer1.Panel2.SuspendLayout()
    Me.SplitContainer1.SuspendLayout()
    Me.pnlExtra.SuspendLayout()
    Me.Panel3.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.PanelSummary.SuspendLayout()
    Me.SuspendLayout()
    '
    'SplitContainer1
    '
    Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SplitContainer1.IsSplitterFixed = True
    Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
    Me.SplitContainer1.Name = "SplitContainer1"
    Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
    '
    'SplitContainer1.Panel1
    '
    Me.SplitContainer1.Panel1.Controls.Add(Me.CheckBoxStayOpen)
    Me.SplitContainer1.Panel1.Controls.Add(Me.btnHelp)
    Me.SplitContainer1.Panel1.Controls.Add(Me.pnlExtra)
    Me.SplitContainer1.Panel1.Controls.Add(Me.CustomContainer1)
    Me.SplitContainer1.Panel1.Controls.Add(Me.Panel1)
    Me.SplitContainer1.Panel1.Controls.Add(Me.cmbSearchOptions)
    Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
    Me.SplitContainer1.Panel1.Controls.Add(Me.cmbActivity)
    Me.SplitContainer1.Panel1.Controls.Add(Me.lblActivity)
    Me.SplitContainer1.Panel1.Controls.Add(Me.chkGroup)
    Me.SplitContainer1.Panel1MinSize = 50
    '
    'SplitContainer1.Panel2
    '
    Me.SplitContainer1.Panel2.Controls.Add(Me.lvResults)
    Me.SplitContainer1.Panel2.Controls.Add(Me.PanelSummary)
    Me.SplitContainer1.Panel2MinSize = 0
    Me.SplitContainer1.Size = New System.Drawing.Size(970, 436)
    Me.SplitContainer1.SplitterDistance = 262
    Me.SplitContainer1.TabIndex = 9
    Me.SplitContainer1.TabStop = False
    '
    'CheckBoxStayOpen
    '
    Me.CheckBoxStayOpen.AutoSize = True
    Me.CheckBoxStayOpen.Location = New System.Drawing.Point(951, 23)
    Me.CheckBoxStayOpen.Name = "CheckBoxStayOpen"
    Me.CheckBoxStayOpen.Size = New System.Drawing.Size(15, 14)
    Me.CheckBoxStayOpen.TabIndex = 31
    Me.CheckBoxStayOpen.UseVisualStyleBackColor = True
    '
    'btnHelp
    '
    Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
    Me.btnHelp.Location = New System.Drawing.Point(942, 0)
    Me.btnHelp.Name = "btnHelp"
    Me.btnHelp.Size = New System.Drawing.Size(24, 24)
    Me.btnHelp.TabIndex = 27
    Me.btnHelp.TabStop = False
    Me.btnHelp.UseVisualStyleBackColor = True
    '
    'pnlExtra
    '
    Me.pnlExtra.Controls.Add(Me.Label4)
    Me.pnlExtra.Controls.Add(Me.cmbAdvancedSearch)
    Me.pnlExtra.Controls.Add(Me.lblExtraSearch)
    Me.pnlExtra.Controls.Add(Me.cmbExtraSearch)
    Me.pnlExtra.Controls.Add(Me.Label3)
    Me.pnlExtra.Controls.Add(Me.Panel3)
    Me.pnlExtra.Location = New System.Drawing.Point(492, 43)
    Me.pnlExtra.Name = "pnlExtra"
    Me.pnlExtra.Size = New System.Drawing.Size(464, 138)
    Me.pnlExtra.TabIndex = 4
    Me.pnlExtra.Visible = False
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(47, 6)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(93, 13)
    Me.Label4.TabIndex = 25
    Me.Label4.Text = "Advanced Search"
    '
    'cmbAdvancedSearch
    '
    Me.cmbAdvancedSearch.FormattingEnabled = True
    Me.cmbAdvancedSearch.Location = New System.Drawing.Point(182, 3)
    Me.cmbAdvancedSearch.Name = "cmbAdvancedSearch"
    Me.cmbAdvancedSearch.Size = New System.Drawing.Size(270, 21)
    Me.cmbAdvancedSearch.TabIndex = 24
    '
    'lblExtraSearch
    '
    Me.lblExtraSearch.AutoSize = True
    Me.lblExtraSearch.Location = New System.Drawing.Point(62, 114)
    Me.lblExtraSearch.Name = "lblExtraSearch"
    Me.lblExtraSearch.Size = New System.Drawing.Size(80, 13)
    Me.lblExtraSearch.TabIndex = 23
    Me.lblExtraSearch.Text = "Case Note Title"
    '
    'cmbExtraSearch
    '
    Me.cmbExtraSearch.FormattingEnabled = True
    Me.cmbExtraSearch.Location = New System.Drawing.Point(182, 111)
    Me.cmbExtraSearch.Name = "cmbExtraSearch"
    Me.cmbExtraSearch.Size = New System.Drawing.Size(270, 21)
    Me.cmbExtraSearch.TabIndex = 9
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(129, 43)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(30, 13)
    Me.Label3.TabIndex = 21
    Me.Label3.Text = "Date"
    '
    'Panel3
    '
    Me.Panel3.Controls.Add(Me.DateTimeEnd)
    Me.Panel3.Controls.Add(Me.chkEnd)
    Me.Panel3.Controls.Add(Me.DateTimeStart)
    Me.Panel3.Controls.Add(Me.chkStart)
    Me.Panel3.Location = New System.Drawing.Point(182, 39)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(178, 58)
    Me.Panel3.TabIndex = 20
    '
    'DateTimeEnd
    '
    Me.DateTimeEnd.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
    Me.DateTimeEnd.Location = New System.Drawing.Point(69, 26)
    Me.DateTimeEnd.Name = "DateTimeEnd"
    Me.DateTimeEnd.Size = New System.Drawing.Size(101, 20)
    Me.DateTimeEnd.TabIndex = 8
    Me.DateTimeEnd.Visible = False
    '
    'chkEnd
    '
    Me.chkEnd.AutoSize = True
    Me.chkEnd.Location = New System.Drawing.Point(3, 27)
    Me.chkEnd.Name = "chkEnd"
    Me.chkEnd.Size = New System.Drawing.Size(45, 17)
    Me.chkEnd.TabIndex = 7
    Me.chkEnd.Text = "End"
    Me.chkEnd.UseVisualStyleBackColor = True
    '
    'DateTimeStart
    '
    Me.DateTimeStart.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
    Me.DateTimeStart.Location = New System.Drawing.Point(69, 3)
    Me.DateTimeStart.Name = "DateTimeStart"
    Me.DateTimeStart.Size = New System.Drawing.Size(101, 20)
    Me.DateTimeStart.TabIndex = 6
    Me.DateTimeStart.Visible = False
    '
    'chkStart
    '
    Me.chkStart.AutoSize = True
    Me.chkStart.Location = New System.Drawing.Point(3, 3)
    Me.chkStart.Name = "chkStart"
    Me.chkStart.Size = New System.Drawing.Size(48, 17)
    Me.chkStart.TabIndex = 5
    Me.chkStart.Text = "Start"
    Me.chkStart.UseVisualStyleBackColor = True
    '
    'CustomContainer1
    '
    Me.CustomContainer1.FormName = "0"
    Me.CustomContainer1.FormType = 0
    Me.CustomContainer1.ID = CType(0, Long)
    Me.CustomContainer1.Location = New System.Drawing.Point(8, 45)
    Me.CustomContainer1.Margin = New System.Windows.Forms.Padding(2)
    Me.CustomContainer1.Name = "CustomContainer1"
    Me.CustomContainer1.Size = New System.Drawing.Size(958, 136)
    Me.CustomContainer1.TabIndex = 0
    '
    'Panel1
    '
    Me.Panel1.BackColor = System.Drawing.Color.DeepSkyBlue
    Me.Panel1.Controls.Add(Me.btnReport)
    Me.Panel1.Controls.Add(Me.btnAddNewClient)
    Me.Panel1.Controls.Add(Me.btnFind)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel1.Location = New System.Drawing.Point(0, 216)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(966, 42)
    Me.Panel1.TabIndex = 12
    '
    'btnReport
    '
    Me.btnReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnReport.Image = CType(resources.GetObject("btnReport.Image"), System.Drawing.Image)
    Me.btnReport.Location = New System.Drawing.Point(785, 0)
    Me.btnReport.Name = "btnReport"
    Me.btnReport.Size = New System.Drawing.Size(181, 42)
    Me.btnReport.TabIndex = 7
    Me.btnReport.TabStop = False
    Me.btnReport.Text = "Table View"
    Me.btnReport.UseVisualStyleBackColor = True
    '
    'btnAddNewClient
    '
    Me.btnAddNewClient.Dock = System.Windows.Forms.DockStyle.Left
    Me.btnAddNewClient.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnAddNewClient.ForeColor = System.Drawing.Color.Black
    Me.btnAddNewClient.Image = CType(resources.GetObject("btnAddNewClient.Image"), System.Drawing.Image)
    Me.btnAddNewClient.Location = New System.Drawing.Point(195, 0)
    Me.btnAddNewClient.Name = "btnAddNewClient"
    Me.btnAddNewClient.Size = New System.Drawing.Size(195, 42)
    Me.btnAddNewClient.TabIndex = 2
    Me.btnAddNewClient.Text = "  Add Client"
    Me.btnAddNewClient.UseVisualStyleBackColor = True
    '
    'btnFind
    '
    Me.btnFind.Dock = System.Windows.Forms.DockStyle.Left
    Me.btnFind.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnFind.Image = CType(resources.GetObject("btnFind.Image"), System.Drawing.Image)
    Me.btnFind.Location = New System.Drawing.Point(0, 0)
    Me.btnFind.Name = "btnFind"
    Me.btnFind.Size = New System.Drawing.Size(195, 42)
    Me.btnFind.TabIndex = 1
    Me.btnFind.Text = "Find"
    Me.btnFind.UseVisualStyleBackColor = True
    '
    'cmbSearchOptions
    '
    Me.cmbSearchOptions.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
    Me.cmbSearchOptions.FormattingEnabled = True
    Me.cmbSearchOptions.Location = New System.Drawing.Point(102, 15)
    Me.cmbSearchOptions.Name = "cmbSearchOptions"
    Me.cmbSearchOptions.Size = New System.Drawing.Size(370, 21)
    Me.cmbSearchOptions.TabIndex = 3
    Me.cmbSearchOptions.TabStop = False
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(11, 16)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(71, 15)
    Me.Label1.TabIndex = 10
    Me.Label1.Text = "Search By"
    '
    'cmbActivity
    '
    Me.cmbActivity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbActivity.FormattingEnabled = True
    Me.cmbActivity.Location = New System.Drawing.Point(534, 15)
    Me.cmbActivity.Name = "cmbActivity"
    Me.cmbActivity.Size = New System.Drawing.Size(274, 21)
    Me.cmbActivity.TabIndex = 14
    '
    'lblActivity
    '
    Me.lblActivity.AutoSize = True
    Me.lblActivity.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblActivity.Location = New System.Drawing.Point(478, 16)
    Me.lblActivity.Name = "lblActivity"
    Me.lblActivity.Size = New System.Drawing.Size(50, 15)
    Me.lblActivity.TabIndex = 29
    Me.lblActivity.Text = "Activity"
    '
    'chkGroup
    '
    Me.chkGroup.AutoSize = True
    Me.chkGroup.Location = New System.Drawing.Point(837, 17)
    Me.chkGroup.Name = "chkGroup"
    Me.chkGroup.Size = New System.Drawing.Size(99, 17)
    Me.chkGroup.TabIndex = 30
    Me.chkGroup.Text = "Group By Client"
    Me.chkGroup.UseVisualStyleBackColor = True
    Me.chkGroup.Visible = False
    '
    'lvResults
    '
    Me.lvResults.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lvResults.HideSelection = False
    Me.lvResults.Location = New System.Drawing.Point(0, 0)
    Me.lvResults.Name = "lvResults"
    Me.lvResults.Size = New System.Drawing.Size(966, 133)
    Me.lvResults.TabIndex = 10
    Me.lvResults.UseCompatibleStateImageBehavior = False
    '
    'PanelSummary
    '
    Me.PanelSummary.BackColor = System.Drawing.Color.DeepSkyBlue
    Me.PanelSummary.Controls.Add(Me.btnContacts)
    Me.PanelSummary.Controls.Add(Me.lblTotal)
    Me.PanelSummary.Controls.Add(Me.Label2)
    Me.PanelSummary.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.PanelSummary.Location = New System.Drawing.Point(0, 133)
    Me.PanelSummary.Name = "PanelSummary"
    Me.PanelSummary.Size = New System.Drawing.Size(966, 33)
    Me.PanelSummary.TabIndex = 13
    '
    'btnContacts
    '
    Me.btnContacts.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnContacts.Image = CType(resources.GetObject("btnContacts.Image"), System.Drawing.Image)
    Me.btnContacts.Location = New System.Drawing.Point(808, 0)
    Me.btnContacts.Name = "btnContacts"
    Me.btnContacts.Size = New System.Drawing.Size(155, 33)
    Me.btnContacts.TabIndex = 11
    Me.btnContacts.TabStop = False
    Me.btnContacts.Text = " Contacts"
    Me.btnContacts.UseVisualStyleBackColor = True
    '
    'lblTotal
    '
    Me.lblTotal.AutoSize = True
    Me.lblTotal.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTotal.Location = New System.Drawing.Point(145, 8)
    Me.lblTotal.Name = "lblTotal"
    Me.lblTotal.Size = New System.Drawing.Size(15, 15)
    Me.lblTotal.TabIndex = 1
    Me.lblTotal.Text = "0"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label2.Location = New System.Drawing.Point(11, 8)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(108, 15)
    Me.Label2.TabIndex = 0
    Me.Label2.Text = "Search Results:"
    '
    'frmFind
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(970, 436)
    Me.Controls.Add(Me.SplitContainer1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
    Me.MinimizeBox = False
    Me.Name = "frmFind"
    Me.Text = "  Search"
    Me.SplitContainer1.Panel1.ResumeLayout(False)
    Me.SplitContainer1.Panel1.PerformLayout()
    Me.SplitContainer1.Panel2.ResumeLayout(False)
    CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.SplitContainer1.ResumeLayout(False)
    Me.pnlExtra.ResumeLayout(False)
    Me.pnlExtra.PerformLayout()
    Me.Panel3.ResumeLayout(False)
    Me.Panel3.PerformLayout()
    Me.Panel1.ResumeLayout(False)
    Me.PanelSummary.ResumeLayout(False)
    Me.PanelSummary.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents btnAddNewClient As System.Windows.Forms.Button
  Friend WithEvents btnFind As System.Windows.Forms.Button
  Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents btnContacts As System.Windows.Forms.Button
  Friend WithEvents CustomContainer1 As PrinoZa.CustomContainer
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents cmbSearchOptions As System.Windows.Forms.ComboBox
  Friend WithEvents PanelSummary As System.Windows.Forms.Panel
  Friend WithEvents lblTotal As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents lvResults As System.Windows.Forms.ListView
  Friend WithEvents pnlExtra As System.Windows.Forms.Panel
  Friend WithEvents lblExtraSearch As System.Windows.Forms.Label
  Friend WithEvents cmbExtraSearch As System.Windows.Forms.ComboBox
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Panel3 As System.Windows.Forms.Panel
  Friend WithEvents DateTimeEnd As System.Windows.Forms.DateTimePicker
  Friend WithEvents chkEnd As System.Windows.Forms.CheckBox
  Friend WithEvents DateTimeStart As System.Windows.Forms.DateTimePicker
  Friend WithEvents chkStart As System.Windows.Forms.CheckBox
  Friend WithEvents btnHelp As System.Windows.Forms.Button
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents cmbAdvancedSearch As System.Windows.Forms.ComboBox
  Friend WithEvents btnReport As System.Windows.Forms.Button
  Friend WithEvents lblActivity As System.Windows.Forms.Label
  Friend WithEvents cmbActivity As System.Windows.Forms.ComboBox
  Friend WithEvents chkGroup As CheckBox
  Friend WithEvents CheckBoxStayOpen As CheckBox
End Class
