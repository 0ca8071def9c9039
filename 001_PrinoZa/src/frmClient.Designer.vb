<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClient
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
        Me.components = New System.ComponentModel.Container()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.CustomContainer1 = New PrinoZa.CustomContainer()
        Me.lvHistory = New System.Windows.Forms.ListView()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnFilter = New System.Windows.Forms.Button()
        Me.cmbFilter = New System.Windows.Forms.ComboBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnReport = New System.Windows.Forms.Button()
        Me.picActive = New System.Windows.Forms.PictureBox()
        Me.btnRelated = New System.Windows.Forms.Button()
        Me.btnCaseNote = New System.Windows.Forms.Button()
        Me.btnServices = New System.Windows.Forms.Button()
        Me.btnDetails = New System.Windows.Forms.Button()
        Me.lvTotal = New System.Windows.Forms.ListView()
        Me.TimerLaunchForm = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        CType(Me.picActive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.CustomContainer1)
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvHistory)
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnlButtons)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lvTotal)
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.Size = New System.Drawing.Size(970, 560)
        Me.SplitContainer1.SplitterDistance = 250
        Me.SplitContainer1.SplitterWidth = 8
        Me.SplitContainer1.TabIndex = 0
        Me.SplitContainer1.TabStop = False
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
        Me.CustomContainer1.Size = New System.Drawing.Size(970, 250)
        Me.CustomContainer1.TabIndex = 0
        '
        'lvHistory
        '
        Me.lvHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvHistory.FullRowSelect = True
        Me.lvHistory.GridLines = True
        Me.lvHistory.HideSelection = False
        Me.lvHistory.Location = New System.Drawing.Point(0, 40)
        Me.lvHistory.MultiSelect = False
        Me.lvHistory.Name = "lvHistory"
        Me.lvHistory.Size = New System.Drawing.Size(970, 240)
        Me.lvHistory.TabIndex = 1
        Me.lvHistory.UseCompatibleStateImageBehavior = False
        Me.lvHistory.View = System.Windows.Forms.View.Details
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlButtons.Controls.Add(Me.btnFilter)
        Me.pnlButtons.Controls.Add(Me.cmbFilter)
        Me.pnlButtons.Controls.Add(Me.btnDelete)
        Me.pnlButtons.Controls.Add(Me.btnReport)
        Me.pnlButtons.Controls.Add(Me.picActive)
        Me.pnlButtons.Controls.Add(Me.btnRelated)
        Me.pnlButtons.Controls.Add(Me.btnCaseNote)
        Me.pnlButtons.Controls.Add(Me.btnServices)
        Me.pnlButtons.Controls.Add(Me.btnDetails)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlButtons.Location = New System.Drawing.Point(0, 0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(970, 40)
        Me.pnlButtons.TabIndex = 0
        '
        'btnDetails
        '
        Me.btnDetails.Location = New System.Drawing.Point(6, 6)
        Me.btnDetails.Name = "btnDetails"
        Me.btnDetails.Size = New System.Drawing.Size(100, 28)
        Me.btnDetails.TabIndex = 0
        Me.btnDetails.Text = "Client Details"
        Me.btnDetails.UseVisualStyleBackColor = True
        '
        'btnServices
        '
        Me.btnServices.Location = New System.Drawing.Point(112, 6)
        Me.btnServices.Name = "btnServices"
        Me.btnServices.Size = New System.Drawing.Size(100, 28)
        Me.btnServices.TabIndex = 1
        Me.btnServices.Text = "Services"
        Me.btnServices.UseVisualStyleBackColor = True
        '
        'btnCaseNote
        '
        Me.btnCaseNote.Location = New System.Drawing.Point(218, 6)
        Me.btnCaseNote.Name = "btnCaseNote"
        Me.btnCaseNote.Size = New System.Drawing.Size(100, 28)
        Me.btnCaseNote.TabIndex = 2
        Me.btnCaseNote.Text = "Case Note"
        Me.btnCaseNote.UseVisualStyleBackColor = True
        '
        'btnRelated
        '
        Me.btnRelated.Location = New System.Drawing.Point(324, 6)
        Me.btnRelated.Name = "btnRelated"
        Me.btnRelated.Size = New System.Drawing.Size(110, 28)
        Me.btnRelated.TabIndex = 3
        Me.btnRelated.Text = "Related Clients"
        Me.btnRelated.UseVisualStyleBackColor = True
        '
        'picActive
        '
        Me.picActive.BackColor = System.Drawing.Color.Gold
        Me.picActive.Location = New System.Drawing.Point(438, 13)
        Me.picActive.Name = "picActive"
        Me.picActive.Size = New System.Drawing.Size(14, 14)
        Me.picActive.TabIndex = 4
        Me.picActive.TabStop = False
        Me.picActive.Visible = False
        '
        'btnReport
        '
        Me.btnReport.Location = New System.Drawing.Point(458, 6)
        Me.btnReport.Name = "btnReport"
        Me.btnReport.Size = New System.Drawing.Size(80, 28)
        Me.btnReport.TabIndex = 5
        Me.btnReport.Text = "Report"
        Me.btnReport.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(544, 6)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(90, 28)
        Me.btnDelete.TabIndex = 6
        Me.btnDelete.Text = "Delete Client"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'cmbFilter
        '
        Me.cmbFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFilter.FormattingEnabled = True
        Me.cmbFilter.Location = New System.Drawing.Point(660, 10)
        Me.cmbFilter.Name = "cmbFilter"
        Me.cmbFilter.Size = New System.Drawing.Size(180, 21)
        Me.cmbFilter.TabIndex = 7
        '
        'btnFilter
        '
        Me.btnFilter.Location = New System.Drawing.Point(846, 6)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.Size = New System.Drawing.Size(110, 28)
        Me.btnFilter.TabIndex = 8
        Me.btnFilter.Text = "History Filter"
        Me.btnFilter.UseVisualStyleBackColor = True
        '
        'lvTotal
        '
        Me.lvTotal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lvTotal.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvTotal.Location = New System.Drawing.Point(0, 280)
        Me.lvTotal.Name = "lvTotal"
        Me.lvTotal.Scrollable = False
        Me.lvTotal.Size = New System.Drawing.Size(970, 22)
        Me.lvTotal.TabIndex = 2
        Me.lvTotal.TabStop = False
        Me.lvTotal.UseCompatibleStateImageBehavior = False
        Me.lvTotal.View = System.Windows.Forms.View.Details
        '
        'TimerLaunchForm
        '
        Me.TimerLaunchForm.Interval = 100
        '
        'frmClient
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(970, 560)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.Name = "frmClient"
        Me.ShowInTaskbar = False
        Me.Text = "Client"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        CType(Me.picActive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents CustomContainer1 As PrinoZa.CustomContainer
    Friend WithEvents lvHistory As System.Windows.Forms.ListView
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnDetails As System.Windows.Forms.Button
    Friend WithEvents btnServices As System.Windows.Forms.Button
    Friend WithEvents btnCaseNote As System.Windows.Forms.Button
    Friend WithEvents btnRelated As System.Windows.Forms.Button
    Friend WithEvents picActive As System.Windows.Forms.PictureBox
    Friend WithEvents btnReport As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents cmbFilter As System.Windows.Forms.ComboBox
    Friend WithEvents btnFilter As System.Windows.Forms.Button
    Friend WithEvents lvTotal As System.Windows.Forms.ListView
    Friend WithEvents TimerLaunchForm As System.Windows.Forms.Timer
End Class
