<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHistoryFilter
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHistoryFilter))
    Me.pnlMain = New System.Windows.Forms.Panel()
    Me.Panel5 = New System.Windows.Forms.Panel()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.chkType = New System.Windows.Forms.CheckedListBox()
    Me.chkResource = New System.Windows.Forms.CheckedListBox()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.chkUser = New System.Windows.Forms.CheckedListBox()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.cmbDates = New System.Windows.Forms.ComboBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.pnlDate = New System.Windows.Forms.Panel()
    Me.chkReset = New System.Windows.Forms.CheckBox()
    Me.lvDates = New System.Windows.Forms.ListView()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.txtDays = New System.Windows.Forms.TextBox()
    Me.btnClearDates = New System.Windows.Forms.Button()
    Me.btnAddDate = New System.Windows.Forms.Button()
    Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
    Me.Panel6 = New System.Windows.Forms.Panel()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.chkOutlet = New System.Windows.Forms.CheckedListBox()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.txtName = New System.Windows.Forms.TextBox()
    Me.Panel4 = New System.Windows.Forms.Panel()
    Me.btnDelete = New System.Windows.Forms.Button()
    Me.btnAdd = New System.Windows.Forms.Button()
    Me.btnModify = New System.Windows.Forms.Button()
    Me.lstFilters = New System.Windows.Forms.ListBox()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.btnHelp = New System.Windows.Forms.Button()
    Me.btnOK = New System.Windows.Forms.Button()
    Me.pnlMain.SuspendLayout()
    Me.Panel5.SuspendLayout()
    Me.Panel2.SuspendLayout()
    Me.pnlDate.SuspendLayout()
    Me.Panel6.SuspendLayout()
    Me.Panel4.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'pnlMain
    '
    Me.pnlMain.Controls.Add(Me.Panel5)
    Me.pnlMain.Controls.Add(Me.Panel2)
    Me.pnlMain.Controls.Add(Me.Panel6)
    Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlMain.Location = New System.Drawing.Point(0, 0)
    Me.pnlMain.Name = "pnlMain"
    Me.pnlMain.Size = New System.Drawing.Size(462, 581)
    Me.pnlMain.TabIndex = 1
    Me.pnlMain.Visible = False
    '
    'Panel5
    '
    Me.Panel5.BackColor = System.Drawing.Color.Moccasin
    Me.Panel5.Controls.Add(Me.Label5)
    Me.Panel5.Controls.Add(Me.chkType)
    Me.Panel5.Controls.Add(Me.chkResource)
    Me.Panel5.Controls.Add(Me.Label4)
    Me.Panel5.Controls.Add(Me.Label3)
    Me.Panel5.Controls.Add(Me.chkUser)
    Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel5.Location = New System.Drawing.Point(0, 295)
    Me.Panel5.Name = "Panel5"
    Me.Panel5.Size = New System.Drawing.Size(462, 337)
    Me.Panel5.TabIndex = 2
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label5.Location = New System.Drawing.Point(14, 15)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(74, 20)
    Me.Label5.TabIndex = 12
    Me.Label5.Text = "Services"
    '
    'chkType
    '
    Me.chkType.FormattingEnabled = True
    Me.chkType.Location = New System.Drawing.Point(14, 38)
    Me.chkType.Name = "chkType"
    Me.chkType.Size = New System.Drawing.Size(207, 106)
    Me.chkType.TabIndex = 8
    '
    'chkResource
    '
    Me.chkResource.FormattingEnabled = True
    Me.chkResource.Location = New System.Drawing.Point(12, 183)
    Me.chkResource.Name = "chkResource"
    Me.chkResource.Size = New System.Drawing.Size(437, 89)
    Me.chkResource.TabIndex = 10
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label4.Location = New System.Drawing.Point(12, 160)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(90, 20)
    Me.Label4.TabIndex = 9
    Me.Label4.Text = "Resources"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label3.Location = New System.Drawing.Point(225, 18)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(54, 20)
    Me.Label3.TabIndex = 8
    Me.Label3.Text = "Users"
    '
    'chkUser
    '
    Me.chkUser.FormattingEnabled = True
    Me.chkUser.Location = New System.Drawing.Point(227, 38)
    Me.chkUser.Name = "chkUser"
    Me.chkUser.Size = New System.Drawing.Size(220, 106)
    Me.chkUser.TabIndex = 9
    '
    'Panel2
    '
    Me.Panel2.BackColor = System.Drawing.Color.Moccasin
    Me.Panel2.Controls.Add(Me.cmbDates)
    Me.Panel2.Controls.Add(Me.Label1)
    Me.Panel2.Controls.Add(Me.pnlDate)
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel2.Location = New System.Drawing.Point(0, 120)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(462, 175)
    Me.Panel2.TabIndex = 1
    '
    'cmbDates
    '
    Me.cmbDates.FormattingEnabled = True
    Me.cmbDates.Location = New System.Drawing.Point(12, 26)
    Me.cmbDates.Name = "cmbDates"
    Me.cmbDates.Size = New System.Drawing.Size(438, 24)
    Me.cmbDates.TabIndex = 2
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label1.Location = New System.Drawing.Point(10, 3)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(88, 20)
    Me.Label1.TabIndex = 1
    Me.Label1.Text = "Date Filter"
    '
    'pnlDate
    '
    Me.pnlDate.Controls.Add(Me.chkReset)
    Me.pnlDate.Controls.Add(Me.lvDates)
    Me.pnlDate.Controls.Add(Me.Label2)
    Me.pnlDate.Controls.Add(Me.txtDays)
    Me.pnlDate.Controls.Add(Me.btnClearDates)
    Me.pnlDate.Controls.Add(Me.btnAddDate)
    Me.pnlDate.Controls.Add(Me.DateTimePicker1)
    Me.pnlDate.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnlDate.Location = New System.Drawing.Point(0, 62)
    Me.pnlDate.Name = "pnlDate"
    Me.pnlDate.Size = New System.Drawing.Size(462, 113)
    Me.pnlDate.TabIndex = 0
    '
    'chkReset
    '
    Me.chkReset.Location = New System.Drawing.Point(132, 15)
    Me.chkReset.Name = "chkReset"
    Me.chkReset.Size = New System.Drawing.Size(67, 21)
    Me.chkReset.TabIndex = 4
    Me.chkReset.Text = "Reset"
    Me.chkReset.UseVisualStyleBackColor = True
    '
    'lvDates
    '
    Me.lvDates.Location = New System.Drawing.Point(261, 15)
    Me.lvDates.Name = "lvDates"
    Me.lvDates.Size = New System.Drawing.Size(186, 88)
    Me.lvDates.TabIndex = 4
    Me.lvDates.UseCompatibleStateImageBehavior = False
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(19, 15)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(40, 17)
    Me.Label2.TabIndex = 3
    Me.Label2.Text = "Days"
    '
    'txtDays
    '
    Me.txtDays.Location = New System.Drawing.Point(61, 13)
    Me.txtDays.Name = "txtDays"
    Me.txtDays.Size = New System.Drawing.Size(60, 22)
    Me.txtDays.TabIndex = 3
    '
    'btnClearDates
    '
    Me.btnClearDates.Location = New System.Drawing.Point(185, 75)
    Me.btnClearDates.Name = "btnClearDates"
    Me.btnClearDates.Size = New System.Drawing.Size(70, 28)
    Me.btnClearDates.TabIndex = 7
    Me.btnClearDates.Text = "Clear"
    Me.btnClearDates.UseVisualStyleBackColor = True
    '
    'btnAddDate
    '
    Me.btnAddDate.Location = New System.Drawing.Point(18, 75)
    Me.btnAddDate.Name = "btnAddDate"
    Me.btnAddDate.Size = New System.Drawing.Size(121, 28)
    Me.btnAddDate.TabIndex = 6
    Me.btnAddDate.Text = "Add Date"
    Me.btnAddDate.UseVisualStyleBackColor = True
    '
    'DateTimePicker1
    '
    Me.DateTimePicker1.Location = New System.Drawing.Point(18, 47)
    Me.DateTimePicker1.Name = "DateTimePicker1"
    Me.DateTimePicker1.Size = New System.Drawing.Size(237, 22)
    Me.DateTimePicker1.TabIndex = 5
    '
    'Panel6
    '
    Me.Panel6.BackColor = System.Drawing.Color.Moccasin
    Me.Panel6.Controls.Add(Me.Label7)
    Me.Panel6.Controls.Add(Me.chkOutlet)
    Me.Panel6.Controls.Add(Me.Label6)
    Me.Panel6.Controls.Add(Me.txtName)
    Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel6.Location = New System.Drawing.Point(0, 0)
    Me.Panel6.Name = "Panel6"
    Me.Panel6.Size = New System.Drawing.Size(462, 120)
    Me.Panel6.TabIndex = 3
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label7.Location = New System.Drawing.Point(10, 42)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(136, 20)
    Me.Label7.TabIndex = 14
    Me.Label7.Text = "Filter available to"
    '
    'chkOutlet
    '
    Me.chkOutlet.FormattingEnabled = True
    Me.chkOutlet.Location = New System.Drawing.Point(163, 42)
    Me.chkOutlet.Name = "chkOutlet"
    Me.chkOutlet.Size = New System.Drawing.Size(212, 72)
    Me.chkOutlet.TabIndex = 1
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label6.Location = New System.Drawing.Point(50, 7)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(107, 20)
    Me.Label6.TabIndex = 1
    Me.Label6.Text = "Filter Name"
    '
    'txtName
    '
    Me.txtName.Location = New System.Drawing.Point(163, 7)
    Me.txtName.MaxLength = 50
    Me.txtName.Name = "txtName"
    Me.txtName.Size = New System.Drawing.Size(212, 22)
    Me.txtName.TabIndex = 0
    '
    'Panel4
    '
    Me.Panel4.BackColor = System.Drawing.Color.Tan
    Me.Panel4.Controls.Add(Me.btnDelete)
    Me.Panel4.Controls.Add(Me.btnAdd)
    Me.Panel4.Controls.Add(Me.btnModify)
    Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel4.Location = New System.Drawing.Point(0, 581)
    Me.Panel4.Name = "Panel4"
    Me.Panel4.Size = New System.Drawing.Size(462, 44)
    Me.Panel4.TabIndex = 2
    '
    'btnDelete
    '
    Me.btnDelete.Enabled = False
    Me.btnDelete.Location = New System.Drawing.Point(132, 6)
    Me.btnDelete.Name = "btnDelete"
    Me.btnDelete.Size = New System.Drawing.Size(101, 29)
    Me.btnDelete.TabIndex = 13
    Me.btnDelete.Text = "Delete"
    Me.btnDelete.UseVisualStyleBackColor = True
    '
    'btnAdd
    '
    Me.btnAdd.Location = New System.Drawing.Point(346, 6)
    Me.btnAdd.Name = "btnAdd"
    Me.btnAdd.Size = New System.Drawing.Size(101, 29)
    Me.btnAdd.TabIndex = 11
    Me.btnAdd.Text = "Add"
    Me.btnAdd.UseVisualStyleBackColor = True
    '
    'btnModify
    '
    Me.btnModify.Enabled = False
    Me.btnModify.Location = New System.Drawing.Point(239, 6)
    Me.btnModify.Name = "btnModify"
    Me.btnModify.Size = New System.Drawing.Size(101, 29)
    Me.btnModify.TabIndex = 12
    Me.btnModify.Text = "Modify"
    Me.btnModify.UseVisualStyleBackColor = True
    '
    'lstFilters
    '
    Me.lstFilters.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lstFilters.FormattingEnabled = True
    Me.lstFilters.ItemHeight = 16
    Me.lstFilters.Location = New System.Drawing.Point(0, 625)
    Me.lstFilters.Name = "lstFilters"
    Me.lstFilters.Size = New System.Drawing.Size(462, 103)
    Me.lstFilters.TabIndex = 3
    '
    'Panel1
    '
    Me.Panel1.BackColor = System.Drawing.Color.Tan
    Me.Panel1.Controls.Add(Me.btnHelp)
    Me.Panel1.Controls.Add(Me.btnOK)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel1.Location = New System.Drawing.Point(0, 728)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(462, 44)
    Me.Panel1.TabIndex = 4
    '
    'btnHelp
    '
    Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
    Me.btnHelp.Location = New System.Drawing.Point(436, 18)
    Me.btnHelp.Name = "btnHelp"
    Me.btnHelp.Size = New System.Drawing.Size(24, 24)
    Me.btnHelp.TabIndex = 27
    Me.btnHelp.UseVisualStyleBackColor = True
    '
    'btnOK
    '
    Me.btnOK.Location = New System.Drawing.Point(3, 2)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(76, 38)
    Me.btnOK.TabIndex = 15
    Me.btnOK.Text = "Done"
    Me.btnOK.UseVisualStyleBackColor = True
    '
    'frmHistoryFilter
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.ClientSize = New System.Drawing.Size(462, 772)
    Me.Controls.Add(Me.lstFilters)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(Me.Panel4)
    Me.Controls.Add(Me.pnlMain)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.MaximizeBox = False
    Me.Name = "frmHistoryFilter"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "History Filter"
    Me.pnlMain.ResumeLayout(False)
    Me.Panel5.ResumeLayout(False)
    Me.Panel5.PerformLayout()
    Me.Panel2.ResumeLayout(False)
    Me.Panel2.PerformLayout()
    Me.pnlDate.ResumeLayout(False)
    Me.pnlDate.PerformLayout()
    Me.Panel6.ResumeLayout(False)
    Me.Panel6.PerformLayout()
    Me.Panel4.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents pnlMain As System.Windows.Forms.Panel
  Friend WithEvents Panel2 As System.Windows.Forms.Panel
  Friend WithEvents txtDays As System.Windows.Forms.TextBox
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents cmbDates As System.Windows.Forms.ComboBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents pnlDate As System.Windows.Forms.Panel
  Friend WithEvents btnClearDates As System.Windows.Forms.Button
  Friend WithEvents btnAddDate As System.Windows.Forms.Button
  Friend WithEvents DateTimePicker1 As System.Windows.Forms.DateTimePicker
  Friend WithEvents Panel4 As System.Windows.Forms.Panel
  Friend WithEvents Panel5 As System.Windows.Forms.Panel
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents chkType As System.Windows.Forms.CheckedListBox
  Friend WithEvents chkResource As System.Windows.Forms.CheckedListBox
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents chkUser As System.Windows.Forms.CheckedListBox
  Friend WithEvents Panel6 As System.Windows.Forms.Panel
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents txtName As System.Windows.Forms.TextBox
  Friend WithEvents btnDelete As System.Windows.Forms.Button
  Friend WithEvents btnAdd As System.Windows.Forms.Button
  Friend WithEvents btnModify As System.Windows.Forms.Button
  Friend WithEvents lstFilters As System.Windows.Forms.ListBox
  Friend WithEvents chkReset As System.Windows.Forms.CheckBox
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents btnOK As System.Windows.Forms.Button
  Friend WithEvents lvDates As System.Windows.Forms.ListView
  Friend WithEvents Label7 As Label
  Friend WithEvents chkOutlet As CheckedListBox
  Friend WithEvents btnHelp As Button
End Class
