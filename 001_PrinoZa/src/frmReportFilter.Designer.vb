<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportFilter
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabClient = New System.Windows.Forms.TabPage()
        Me.CustomContainer1 = New PrinoZa.CustomContainer()
        Me.tabService = New System.Windows.Forms.TabPage()
        Me.CustomContainer2 = New PrinoZa.CustomContainer()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tabClient.SuspendLayout()
        Me.tabService.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabClient)
        Me.TabControl1.Controls.Add(Me.tabService)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(970, 520)
        Me.TabControl1.TabIndex = 0
        '
        'tabClient
        '
        Me.tabClient.Controls.Add(Me.CustomContainer1)
        Me.tabClient.Location = New System.Drawing.Point(4, 22)
        Me.tabClient.Name = "tabClient"
        Me.tabClient.Size = New System.Drawing.Size(962, 494)
        Me.tabClient.TabIndex = 0
        Me.tabClient.Text = "Client Details"
        Me.tabClient.UseVisualStyleBackColor = True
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
        Me.CustomContainer1.Size = New System.Drawing.Size(962, 494)
        Me.CustomContainer1.TabIndex = 0
        '
        'tabService
        '
        Me.tabService.Controls.Add(Me.CustomContainer2)
        Me.tabService.Location = New System.Drawing.Point(4, 22)
        Me.tabService.Name = "tabService"
        Me.tabService.Size = New System.Drawing.Size(962, 494)
        Me.tabService.TabIndex = 1
        Me.tabService.Text = "Service"
        Me.tabService.UseVisualStyleBackColor = True
        '
        'CustomContainer2
        '
        Me.CustomContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CustomContainer2.FormName = "0"
        Me.CustomContainer2.FormType = 0
        Me.CustomContainer2.ID = CType(0, Long)
        Me.CustomContainer2.Location = New System.Drawing.Point(0, 0)
        Me.CustomContainer2.Margin = New System.Windows.Forms.Padding(2)
        Me.CustomContainer2.Name = "CustomContainer2"
        Me.CustomContainer2.Size = New System.Drawing.Size(962, 494)
        Me.CustomContainer2.TabIndex = 0
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlBottom.Controls.Add(Me.btnCancel)
        Me.pnlBottom.Controls.Add(Me.btnOK)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 520)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(970, 40)
        Me.pnlBottom.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(754, 6)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 28)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(860, 6)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'frmReportFilter
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(970, 560)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportFilter"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Custom Filter"
        Me.TabControl1.ResumeLayout(False)
        Me.tabClient.ResumeLayout(False)
        Me.tabService.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabClient As System.Windows.Forms.TabPage
    Friend WithEvents CustomContainer1 As PrinoZa.CustomContainer
    Friend WithEvents tabService As System.Windows.Forms.TabPage
    Friend WithEvents CustomContainer2 As PrinoZa.CustomContainer
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
