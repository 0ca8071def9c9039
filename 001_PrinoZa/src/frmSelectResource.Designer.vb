<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectResource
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectResource))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnReport = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnAdjustments = New System.Windows.Forms.Button()
        Me.lvResources = New System.Windows.Forms.ListView()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnReport)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.btnAdjustments)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 353)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(794, 55)
        Me.Panel1.TabIndex = 0
        '
        'btnReport
        '
        Me.btnReport.Image = CType(resources.GetObject("btnReport.Image"), System.Drawing.Image)
        Me.btnReport.Location = New System.Drawing.Point(737, 7)
        Me.btnReport.Name = "btnReport"
        Me.btnReport.Size = New System.Drawing.Size(45, 36)
        Me.btnReport.TabIndex = 5
        Me.btnReport.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 7)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 36)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Close"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'btnAdjustments
        '
        Me.btnAdjustments.Enabled = False
        Me.btnAdjustments.Location = New System.Drawing.Point(611, 7)
        Me.btnAdjustments.Name = "btnAdjustments"
        Me.btnAdjustments.Size = New System.Drawing.Size(120, 36)
        Me.btnAdjustments.TabIndex = 0
        Me.btnAdjustments.Text = "Adjustments"
        Me.btnAdjustments.UseVisualStyleBackColor = True
        '
        'lvResources
        '
        Me.lvResources.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvResources.Location = New System.Drawing.Point(0, 0)
        Me.lvResources.Name = "lvResources"
        Me.lvResources.Size = New System.Drawing.Size(794, 353)
        Me.lvResources.TabIndex = 1
        Me.lvResources.UseCompatibleStateImageBehavior = False
        '
        'frmSelectResource
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(794, 408)
        Me.Controls.Add(Me.lvResources)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelectResource"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " Select Resource"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Button2 As Button
    Friend WithEvents btnAdjustments As Button
    Friend WithEvents lvResources As ListView
    Friend WithEvents btnReport As Button
End Class
