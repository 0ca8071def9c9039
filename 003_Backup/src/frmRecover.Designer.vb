<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRecover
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRecover))
        Me.btnRecoverFromFile = New System.Windows.Forms.Button()
        Me.btnRecoverFromInternalBackup = New System.Windows.Forms.Button()
        Me.btnRecoverCloudBackup = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnRecoverFromFile
        '
        Me.btnRecoverFromFile.Location = New System.Drawing.Point(12, 95)
        Me.btnRecoverFromFile.Name = "btnRecoverFromFile"
        Me.btnRecoverFromFile.Size = New System.Drawing.Size(258, 47)
        Me.btnRecoverFromFile.TabIndex = 0
        Me.btnRecoverFromFile.Text = "Recover From File"
        Me.btnRecoverFromFile.UseVisualStyleBackColor = True
        '
        'btnRecoverFromInternalBackup
        '
        Me.btnRecoverFromInternalBackup.Location = New System.Drawing.Point(12, 148)
        Me.btnRecoverFromInternalBackup.Name = "btnRecoverFromInternalBackup"
        Me.btnRecoverFromInternalBackup.Size = New System.Drawing.Size(258, 47)
        Me.btnRecoverFromInternalBackup.TabIndex = 1
        Me.btnRecoverFromInternalBackup.Text = "Recover From Internal Backup"
        Me.btnRecoverFromInternalBackup.UseVisualStyleBackColor = True
        '
        'btnRecoverCloudBackup
        '
        Me.btnRecoverCloudBackup.Location = New System.Drawing.Point(12, 201)
        Me.btnRecoverCloudBackup.Name = "btnRecoverCloudBackup"
        Me.btnRecoverCloudBackup.Size = New System.Drawing.Size(258, 47)
        Me.btnRecoverCloudBackup.TabIndex = 2
        Me.btnRecoverCloudBackup.Text = "Recover From Cloud Backup"
        Me.btnRecoverCloudBackup.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(68, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(151, 17)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "IMPORTANT NOTE:"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(277, 61)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Please make sure CSM Flex is not running on all the computers before performing o" & _
    "ne of the following options."
        '
        'btnQuit
        '
        Me.btnQuit.Location = New System.Drawing.Point(12, 254)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(258, 47)
        Me.btnQuit.TabIndex = 5
        Me.btnQuit.Text = "Exit"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'frmRecover
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(282, 320)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnRecoverCloudBackup)
        Me.Controls.Add(Me.btnRecoverFromInternalBackup)
        Me.Controls.Add(Me.btnRecoverFromFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRecover"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " CSM Flex Recover"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnRecoverFromFile As System.Windows.Forms.Button
    Friend WithEvents btnRecoverFromInternalBackup As System.Windows.Forms.Button
    Friend WithEvents btnRecoverCloudBackup As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnQuit As System.Windows.Forms.Button
End Class
