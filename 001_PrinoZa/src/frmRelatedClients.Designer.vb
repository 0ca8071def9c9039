<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRelatedClients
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRelatedClients))
        Me.lvLink = New System.Windows.Forms.ListView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.AddRelatedClientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddNewClientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchForClientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddGenericPartnerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddGenericDependentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditRelationshipToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveSelectedClientToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvLink
        '
        Me.lvLink.Location = New System.Drawing.Point(9, 31)
        Me.lvLink.Name = "lvLink"
        Me.lvLink.Size = New System.Drawing.Size(961, 106)
        Me.lvLink.TabIndex = 17
        Me.lvLink.UseCompatibleStateImageBehavior = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.AllowMerge = False
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddRelatedClientToolStripMenuItem, Me.EditRelationshipToolStripMenuItem, Me.RemoveSelectedClientToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(982, 24)
        Me.MenuStrip1.TabIndex = 18
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AddRelatedClientToolStripMenuItem
        '
        Me.AddRelatedClientToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewClientToolStripMenuItem, Me.SearchForClientToolStripMenuItem, Me.AddGenericPartnerToolStripMenuItem, Me.AddGenericDependentsToolStripMenuItem})
        Me.AddRelatedClientToolStripMenuItem.Name = "AddRelatedClientToolStripMenuItem"
        Me.AddRelatedClientToolStripMenuItem.Size = New System.Drawing.Size(109, 20)
        Me.AddRelatedClientToolStripMenuItem.Text = "Add Relationship"
        '
        'AddNewClientToolStripMenuItem
        '
        Me.AddNewClientToolStripMenuItem.Name = "AddNewClientToolStripMenuItem"
        Me.AddNewClientToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.AddNewClientToolStripMenuItem.Text = "Add New Client"
        '
        'SearchForClientToolStripMenuItem
        '
        Me.SearchForClientToolStripMenuItem.Name = "SearchForClientToolStripMenuItem"
        Me.SearchForClientToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.SearchForClientToolStripMenuItem.Text = "Search For Client"
        '
        'AddGenericPartnerToolStripMenuItem
        '
        Me.AddGenericPartnerToolStripMenuItem.Name = "AddGenericPartnerToolStripMenuItem"
        Me.AddGenericPartnerToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.AddGenericPartnerToolStripMenuItem.Text = "Add Unidentified Partner"
        '
        'AddGenericDependentsToolStripMenuItem
        '
        Me.AddGenericDependentsToolStripMenuItem.Name = "AddGenericDependentsToolStripMenuItem"
        Me.AddGenericDependentsToolStripMenuItem.Size = New System.Drawing.Size(230, 22)
        Me.AddGenericDependentsToolStripMenuItem.Text = "Add Unidentified Dependents"
        '
        'EditRelationshipToolStripMenuItem
        '
        Me.EditRelationshipToolStripMenuItem.Enabled = False
        Me.EditRelationshipToolStripMenuItem.Name = "EditRelationshipToolStripMenuItem"
        Me.EditRelationshipToolStripMenuItem.Size = New System.Drawing.Size(107, 20)
        Me.EditRelationshipToolStripMenuItem.Text = "Edit Relationship"
        '
        'RemoveSelectedClientToolStripMenuItem
        '
        Me.RemoveSelectedClientToolStripMenuItem.Enabled = False
        Me.RemoveSelectedClientToolStripMenuItem.Name = "RemoveSelectedClientToolStripMenuItem"
        Me.RemoveSelectedClientToolStripMenuItem.Size = New System.Drawing.Size(130, 20)
        Me.RemoveSelectedClientToolStripMenuItem.Text = "Remove Relationship"
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Location = New System.Drawing.Point(12, 140)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(39, 13)
        Me.lblCount.TabIndex = 19
        Me.lblCount.Text = "Label1"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(958, 0)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(24, 24)
        Me.btnHelp.TabIndex = 27
        Me.btnHelp.UseVisualStyleBackColor = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(138, 140)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.TabIndex = 28
        Me.TextBox1.Visible = False
        '
        'frmRelatedClients
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(982, 166)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblCount)
        Me.Controls.Add(Me.lvLink)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmRelatedClients"
        Me.ShowInTaskbar = False
        Me.Text = " Related Clients"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvLink As System.Windows.Forms.ListView
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents AddRelatedClientToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SearchForClientToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddNewClientToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveSelectedClientToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditRelationshipToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents AddGenericPartnerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddGenericDependentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
End Class
