<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNote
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
        Me.pnlNote = New System.Windows.Forms.Panel()
        Me.rtbNote = New System.Windows.Forms.RichTextBox()
        Me.pnlNoteTop = New System.Windows.Forms.Panel()
        Me.chkReadOnly = New System.Windows.Forms.CheckBox()
        Me.dtpDate = New System.Windows.Forms.DateTimePicker()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.edit_list = New System.Windows.Forms.Button()
        Me.cmbNoteTitle = New System.Windows.Forms.ComboBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.WB = New System.Windows.Forms.WebBrowser()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnExcel = New System.Windows.Forms.Button()
        Me.btnWord = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnSpell = New System.Windows.Forms.Button()
        Me.Spelling1 = New NetSpell.SpellChecker.Spelling()
        Me.pnlNote.SuspendLayout()
        Me.pnlNoteTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlNote
        '
        Me.pnlNote.Controls.Add(Me.rtbNote)
        Me.pnlNote.Controls.Add(Me.pnlNoteTop)
        Me.pnlNote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlNote.Location = New System.Drawing.Point(0, 0)
        Me.pnlNote.Name = "pnlNote"
        Me.pnlNote.Size = New System.Drawing.Size(800, 520)
        Me.pnlNote.TabIndex = 0
        '
        'rtbNote
        '
        Me.rtbNote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbNote.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbNote.Location = New System.Drawing.Point(0, 40)
        Me.rtbNote.Name = "rtbNote"
        Me.rtbNote.Size = New System.Drawing.Size(800, 480)
        Me.rtbNote.TabIndex = 1
        Me.rtbNote.Text = ""
        '
        'pnlNoteTop
        '
        Me.pnlNoteTop.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlNoteTop.Controls.Add(Me.chkReadOnly)
        Me.pnlNoteTop.Controls.Add(Me.dtpDate)
        Me.pnlNoteTop.Controls.Add(Me.lblDate)
        Me.pnlNoteTop.Controls.Add(Me.edit_list)
        Me.pnlNoteTop.Controls.Add(Me.cmbNoteTitle)
        Me.pnlNoteTop.Controls.Add(Me.lblTitle)
        Me.pnlNoteTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlNoteTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlNoteTop.Name = "pnlNoteTop"
        Me.pnlNoteTop.Size = New System.Drawing.Size(800, 40)
        Me.pnlNoteTop.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(8, 13)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(27, 13)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Title"
        '
        'cmbNoteTitle
        '
        Me.cmbNoteTitle.FormattingEnabled = True
        Me.cmbNoteTitle.Location = New System.Drawing.Point(44, 9)
        Me.cmbNoteTitle.Name = "cmbNoteTitle"
        Me.cmbNoteTitle.Size = New System.Drawing.Size(300, 21)
        Me.cmbNoteTitle.TabIndex = 1
        '
        'edit_list
        '
        Me.edit_list.Location = New System.Drawing.Point(348, 8)
        Me.edit_list.Name = "edit_list"
        Me.edit_list.Size = New System.Drawing.Size(28, 23)
        Me.edit_list.TabIndex = 2
        Me.edit_list.Text = "..."
        Me.edit_list.UseVisualStyleBackColor = True
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(392, 13)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(30, 13)
        Me.lblDate.TabIndex = 3
        Me.lblDate.Text = "Date"
        '
        'dtpDate
        '
        Me.dtpDate.CustomFormat = "d MMM yyyy  HH:mm"
        Me.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpDate.Location = New System.Drawing.Point(428, 9)
        Me.dtpDate.Name = "dtpDate"
        Me.dtpDate.Size = New System.Drawing.Size(170, 20)
        Me.dtpDate.TabIndex = 4
        '
        'chkReadOnly
        '
        Me.chkReadOnly.AutoSize = True
        Me.chkReadOnly.Location = New System.Drawing.Point(612, 11)
        Me.chkReadOnly.Name = "chkReadOnly"
        Me.chkReadOnly.Size = New System.Drawing.Size(76, 17)
        Me.chkReadOnly.TabIndex = 5
        Me.chkReadOnly.Text = "Read Only"
        Me.chkReadOnly.UseVisualStyleBackColor = True
        '
        'WB
        '
        Me.WB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WB.Location = New System.Drawing.Point(0, 0)
        Me.WB.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WB.Name = "WB"
        Me.WB.Size = New System.Drawing.Size(800, 520)
        Me.WB.TabIndex = 1
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlBottom.Controls.Add(Me.btnClose)
        Me.pnlBottom.Controls.Add(Me.btnExcel)
        Me.pnlBottom.Controls.Add(Me.btnWord)
        Me.pnlBottom.Controls.Add(Me.btnPrint)
        Me.pnlBottom.Controls.Add(Me.btnSave)
        Me.pnlBottom.Controls.Add(Me.btnSpell)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 520)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(800, 40)
        Me.pnlBottom.TabIndex = 2
        '
        'btnSpell
        '
        Me.btnSpell.Location = New System.Drawing.Point(8, 6)
        Me.btnSpell.Name = "btnSpell"
        Me.btnSpell.Size = New System.Drawing.Size(100, 28)
        Me.btnSpell.TabIndex = 0
        Me.btnSpell.Text = "Spell Check"
        Me.btnSpell.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(584, 6)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(100, 28)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(8, 6)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(100, 28)
        Me.btnPrint.TabIndex = 2
        Me.btnPrint.Text = "Print"
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'btnWord
        '
        Me.btnWord.Location = New System.Drawing.Point(114, 6)
        Me.btnWord.Name = "btnWord"
        Me.btnWord.Size = New System.Drawing.Size(100, 28)
        Me.btnWord.TabIndex = 3
        Me.btnWord.Text = "Word"
        Me.btnWord.UseVisualStyleBackColor = True
        '
        'btnExcel
        '
        Me.btnExcel.Location = New System.Drawing.Point(220, 6)
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(100, 28)
        Me.btnExcel.TabIndex = 4
        Me.btnExcel.Text = "Spreadsheet"
        Me.btnExcel.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(690, 6)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 28)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmNote
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(800, 560)
        Me.Controls.Add(Me.pnlNote)
        Me.Controls.Add(Me.WB)
        Me.Controls.Add(Me.pnlBottom)
        Me.MinimizeBox = False
        Me.Name = "frmNote"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Case Note"
        Me.pnlNote.ResumeLayout(False)
        Me.pnlNoteTop.ResumeLayout(False)
        Me.pnlNoteTop.PerformLayout()
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlNote As System.Windows.Forms.Panel
    Friend WithEvents pnlNoteTop As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cmbNoteTitle As System.Windows.Forms.ComboBox
    Friend WithEvents edit_list As System.Windows.Forms.Button
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents dtpDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkReadOnly As System.Windows.Forms.CheckBox
    Friend WithEvents rtbNote As System.Windows.Forms.RichTextBox
    Friend WithEvents WB As System.Windows.Forms.WebBrowser
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnSpell As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnWord As System.Windows.Forms.Button
    Friend WithEvents btnExcel As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Spelling1 As NetSpell.SpellChecker.Spelling
End Class
