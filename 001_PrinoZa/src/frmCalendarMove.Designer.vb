<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalendarMove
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
        Me.lvCal = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'lvCal
        '
        Me.lvCal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvCal.Location = New System.Drawing.Point(0, 0)
        Me.lvCal.MultiSelect = False
        Me.lvCal.Name = "lvCal"
        Me.lvCal.Size = New System.Drawing.Size(254, 270)
        Me.lvCal.TabIndex = 1
        Me.lvCal.TabStop = False
        Me.lvCal.UseCompatibleStateImageBehavior = False
        '
        'frmCalendarMove
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(254, 270)
        Me.Controls.Add(Me.lvCal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmCalendarMove"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Calendar"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvCal As System.Windows.Forms.ListView
End Class
