<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdjustments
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdjustments))
        Me.lvAdjustment = New System.Windows.Forms.ListView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.lblBalance = New System.Windows.Forms.Label()
        Me.lblQuantity = New System.Windows.Forms.Label()
        Me.pnlAdjustment = New System.Windows.Forms.Panel()
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtQuantity = New System.Windows.Forms.TextBox()
        Me.cmbQuantity = New System.Windows.Forms.ComboBox()
        Me.txtCreditDebit = New System.Windows.Forms.TextBox()
        Me.RecordDate = New System.Windows.Forms.DateTimePicker()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbCreditDebit = New System.Windows.Forms.ComboBox()
        Me.txtNumber = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.btnReport = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.pnlAdjustment.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvAdjustment
        '
        Me.lvAdjustment.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvAdjustment.Location = New System.Drawing.Point(0, 37)
        Me.lvAdjustment.Name = "lvAdjustment"
        Me.lvAdjustment.Size = New System.Drawing.Size(970, 305)
        Me.lvAdjustment.TabIndex = 0
        Me.lvAdjustment.UseCompatibleStateImageBehavior = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnHelp)
        Me.Panel1.Controls.Add(Me.lblBalance)
        Me.Panel1.Controls.Add(Me.lblQuantity)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(970, 37)
        Me.Panel1.TabIndex = 1
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(945, 1)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(24, 24)
        Me.btnHelp.TabIndex = 26
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'lblBalance
        '
        Me.lblBalance.AutoSize = True
        Me.lblBalance.Location = New System.Drawing.Point(292, 9)
        Me.lblBalance.Name = "lblBalance"
        Me.lblBalance.Size = New System.Drawing.Size(83, 13)
        Me.lblBalance.TabIndex = 1
        Me.lblBalance.Text = "Current Balance"
        '
        'lblQuantity
        '
        Me.lblQuantity.AutoSize = True
        Me.lblQuantity.Location = New System.Drawing.Point(3, 9)
        Me.lblQuantity.Name = "lblQuantity"
        Me.lblQuantity.Size = New System.Drawing.Size(83, 13)
        Me.lblQuantity.TabIndex = 0
        Me.lblQuantity.Text = "Current Quantity"
        '
        'pnlAdjustment
        '
        Me.pnlAdjustment.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlAdjustment.Controls.Add(Me.txtID)
        Me.pnlAdjustment.Controls.Add(Me.Label11)
        Me.pnlAdjustment.Controls.Add(Me.txtQuantity)
        Me.pnlAdjustment.Controls.Add(Me.cmbQuantity)
        Me.pnlAdjustment.Controls.Add(Me.txtCreditDebit)
        Me.pnlAdjustment.Controls.Add(Me.RecordDate)
        Me.pnlAdjustment.Controls.Add(Me.Label8)
        Me.pnlAdjustment.Controls.Add(Me.cmbCreditDebit)
        Me.pnlAdjustment.Controls.Add(Me.txtNumber)
        Me.pnlAdjustment.Controls.Add(Me.Label6)
        Me.pnlAdjustment.Controls.Add(Me.txtDescription)
        Me.pnlAdjustment.Controls.Add(Me.Label7)
        Me.pnlAdjustment.Controls.Add(Me.btnSave)
        Me.pnlAdjustment.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAdjustment.Location = New System.Drawing.Point(0, 342)
        Me.pnlAdjustment.Name = "pnlAdjustment"
        Me.pnlAdjustment.Size = New System.Drawing.Size(970, 79)
        Me.pnlAdjustment.TabIndex = 2
        Me.pnlAdjustment.Visible = False
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(52, 10)
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(96, 20)
        Me.txtID.TabIndex = 21
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(25, 12)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(18, 13)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "ID"
        '
        'txtQuantity
        '
        Me.txtQuantity.Location = New System.Drawing.Point(385, 35)
        Me.txtQuantity.Name = "txtQuantity"
        Me.txtQuantity.Size = New System.Drawing.Size(78, 20)
        Me.txtQuantity.TabIndex = 5
        '
        'cmbQuantity
        '
        Me.cmbQuantity.FormattingEnabled = True
        Me.cmbQuantity.ItemHeight = 13
        Me.cmbQuantity.Location = New System.Drawing.Point(243, 33)
        Me.cmbQuantity.Name = "cmbQuantity"
        Me.cmbQuantity.Size = New System.Drawing.Size(138, 21)
        Me.cmbQuantity.TabIndex = 17
        '
        'txtCreditDebit
        '
        Me.txtCreditDebit.Location = New System.Drawing.Point(613, 35)
        Me.txtCreditDebit.Name = "txtCreditDebit"
        Me.txtCreditDebit.Size = New System.Drawing.Size(78, 20)
        Me.txtCreditDebit.TabIndex = 7
        '
        'RecordDate
        '
        Me.RecordDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.RecordDate.Location = New System.Drawing.Point(52, 35)
        Me.RecordDate.Name = "RecordDate"
        Me.RecordDate.Size = New System.Drawing.Size(96, 20)
        Me.RecordDate.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 38)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(30, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Date"
        '
        'cmbCreditDebit
        '
        Me.cmbCreditDebit.FormattingEnabled = True
        Me.cmbCreditDebit.ItemHeight = 13
        Me.cmbCreditDebit.Location = New System.Drawing.Point(469, 33)
        Me.cmbCreditDebit.Name = "cmbCreditDebit"
        Me.cmbCreditDebit.Size = New System.Drawing.Size(138, 21)
        Me.cmbCreditDebit.TabIndex = 13
        '
        'txtNumber
        '
        Me.txtNumber.Location = New System.Drawing.Point(471, 7)
        Me.txtNumber.Name = "txtNumber"
        Me.txtNumber.Size = New System.Drawing.Size(132, 20)
        Me.txtNumber.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(395, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "# Number"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(243, 7)
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(136, 20)
        Me.txtDescription.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(158, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Description"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(866, 35)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(92, 31)
        Me.btnSave.TabIndex = 8
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnReport)
        Me.Panel3.Controls.Add(Me.btnDelete)
        Me.Panel3.Controls.Add(Me.btnAdd)
        Me.Panel3.Controls.Add(Me.Button2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 421)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(970, 54)
        Me.Panel3.TabIndex = 3
        '
        'btnReport
        '
        Me.btnReport.Image = CType(resources.GetObject("btnReport.Image"), System.Drawing.Image)
        Me.btnReport.Location = New System.Drawing.Point(866, 10)
        Me.btnReport.Name = "btnReport"
        Me.btnReport.Size = New System.Drawing.Size(45, 36)
        Me.btnReport.TabIndex = 4
        Me.btnReport.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(728, 10)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(109, 36)
        Me.btnDelete.TabIndex = 3
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(613, 10)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(109, 36)
        Me.btnAdd.TabIndex = 1
        Me.btnAdd.Text = "Add"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(11, 10)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(109, 36)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "Close"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'frmAdjustments
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(970, 475)
        Me.Controls.Add(Me.lvAdjustment)
        Me.Controls.Add(Me.pnlAdjustment)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmAdjustments"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Adjustments"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlAdjustment.ResumeLayout(False)
        Me.pnlAdjustment.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lvAdjustment As Windows.Forms.ListView
    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents pnlAdjustment As Windows.Forms.Panel
    Friend WithEvents Panel3 As Windows.Forms.Panel
    Friend WithEvents lblBalance As Windows.Forms.Label
    Friend WithEvents lblQuantity As Windows.Forms.Label
    Friend WithEvents txtQuantity As Windows.Forms.TextBox
    Friend WithEvents cmbQuantity As Windows.Forms.ComboBox
    Friend WithEvents txtCreditDebit As Windows.Forms.TextBox
    Friend WithEvents RecordDate As Windows.Forms.DateTimePicker
    Friend WithEvents Label8 As Windows.Forms.Label
    Friend WithEvents cmbCreditDebit As Windows.Forms.ComboBox
    Friend WithEvents txtNumber As Windows.Forms.TextBox
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents txtDescription As Windows.Forms.TextBox
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents btnSave As Windows.Forms.Button
    Friend WithEvents btnDelete As Windows.Forms.Button
    Friend WithEvents btnAdd As Windows.Forms.Button
    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents txtID As Windows.Forms.TextBox
    Friend WithEvents Label11 As Windows.Forms.Label
    Friend WithEvents btnReport As Windows.Forms.Button
    Friend WithEvents btnHelp As Windows.Forms.Button
End Class
