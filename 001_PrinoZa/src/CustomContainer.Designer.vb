<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomContainer
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.pnlSettings = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btnMath = New System.Windows.Forms.Button()
        Me.cmbType = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbFormat = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.grpSettingA = New System.Windows.Forms.GroupBox()
        Me.lblDev = New System.Windows.Forms.Label()
        Me.txtDeveloper = New System.Windows.Forms.TextBox()
        Me.NumericUpDownMultiLine = New System.Windows.Forms.NumericUpDown()
        Me.chkEmployee = New System.Windows.Forms.CheckBox()
        Me.chkOrganisation = New System.Windows.Forms.CheckBox()
        Me.chkClient = New System.Windows.Forms.CheckBox()
        Me.chkDefault = New System.Windows.Forms.CheckBox()
        Me.chkMultiLine = New System.Windows.Forms.CheckBox()
        Me.chkProtect = New System.Windows.Forms.CheckBox()
        Me.chkDropDownFixed = New System.Windows.Forms.CheckBox()
        Me.chkUnique = New System.Windows.Forms.CheckBox()
        Me.chkMandatory = New System.Windows.Forms.CheckBox()
        Me.chkSearch = New System.Windows.Forms.CheckBox()
        Me.chkClientSummary = New System.Windows.Forms.CheckBox()
        Me.lvDropDown = New System.Windows.Forms.ListView()
        Me.CustomForm1 = New PrinoZa.CustomForm()
        Me.pnlSettings.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.grpSettingA.SuspendLayout()
        CType(Me.NumericUpDownMultiLine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.Location = New System.Drawing.Point(588, 0)
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(18, 709)
        Me.VScrollBar1.TabIndex = 1
        Me.VScrollBar1.Visible = False
        '
        'pnlSettings
        '
        Me.pnlSettings.BackColor = System.Drawing.Color.Orange
        Me.pnlSettings.Controls.Add(Me.GroupBox3)
        Me.pnlSettings.Controls.Add(Me.grpSettingA)
        Me.pnlSettings.Location = New System.Drawing.Point(372, 249)
        Me.pnlSettings.Margin = New System.Windows.Forms.Padding(2)
        Me.pnlSettings.Name = "pnlSettings"
        Me.pnlSettings.Size = New System.Drawing.Size(173, 370)
        Me.pnlSettings.TabIndex = 12
        Me.pnlSettings.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnMath)
        Me.GroupBox3.Controls.Add(Me.cmbType)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.cmbFormat)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(0, 234)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(173, 121)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        '
        'btnMath
        '
        Me.btnMath.Location = New System.Drawing.Point(4, 93)
        Me.btnMath.Margin = New System.Windows.Forms.Padding(2)
        Me.btnMath.Name = "btnMath"
        Me.btnMath.Size = New System.Drawing.Size(164, 28)
        Me.btnMath.TabIndex = 8
        Me.btnMath.Text = "Calculate Total"
        Me.btnMath.UseVisualStyleBackColor = True
        '
        'cmbType
        '
        Me.cmbType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Location = New System.Drawing.Point(2, 62)
        Me.cmbType.Margin = New System.Windows.Forms.Padding(2)
        Me.cmbType.Name = "cmbType"
        Me.cmbType.Size = New System.Drawing.Size(169, 21)
        Me.cmbType.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(2, 49)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Class Type"
        '
        'cmbFormat
        '
        Me.cmbFormat.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbFormat.FormattingEnabled = True
        Me.cmbFormat.Location = New System.Drawing.Point(2, 28)
        Me.cmbFormat.Margin = New System.Windows.Forms.Padding(2)
        Me.cmbFormat.Name = "cmbFormat"
        Me.cmbFormat.Size = New System.Drawing.Size(169, 21)
        Me.cmbFormat.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.Location = New System.Drawing.Point(2, 15)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Format"
        '
        'grpSettingA
        '
        Me.grpSettingA.Controls.Add(Me.lblDev)
        Me.grpSettingA.Controls.Add(Me.txtDeveloper)
        Me.grpSettingA.Controls.Add(Me.NumericUpDownMultiLine)
        Me.grpSettingA.Controls.Add(Me.chkEmployee)
        Me.grpSettingA.Controls.Add(Me.chkOrganisation)
        Me.grpSettingA.Controls.Add(Me.chkClient)
        Me.grpSettingA.Controls.Add(Me.chkDefault)
        Me.grpSettingA.Controls.Add(Me.chkMultiLine)
        Me.grpSettingA.Controls.Add(Me.chkProtect)
        Me.grpSettingA.Controls.Add(Me.chkDropDownFixed)
        Me.grpSettingA.Controls.Add(Me.chkUnique)
        Me.grpSettingA.Controls.Add(Me.chkMandatory)
        Me.grpSettingA.Controls.Add(Me.chkSearch)
        Me.grpSettingA.Controls.Add(Me.chkClientSummary)
        Me.grpSettingA.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSettingA.Location = New System.Drawing.Point(0, 0)
        Me.grpSettingA.Margin = New System.Windows.Forms.Padding(2)
        Me.grpSettingA.Name = "grpSettingA"
        Me.grpSettingA.Padding = New System.Windows.Forms.Padding(2)
        Me.grpSettingA.Size = New System.Drawing.Size(173, 234)
        Me.grpSettingA.TabIndex = 11
        Me.grpSettingA.TabStop = False
        '
        'lblDev
        '
        Me.lblDev.AutoSize = True
        Me.lblDev.Location = New System.Drawing.Point(5, 210)
        Me.lblDev.Name = "lblDev"
        Me.lblDev.Size = New System.Drawing.Size(27, 13)
        Me.lblDev.TabIndex = 24
        Me.lblDev.Text = "Dev"
        '
        'txtDeveloper
        '
        Me.txtDeveloper.Location = New System.Drawing.Point(38, 207)
        Me.txtDeveloper.Name = "txtDeveloper"
        Me.txtDeveloper.Size = New System.Drawing.Size(130, 20)
        Me.txtDeveloper.TabIndex = 13
        '
        'NumericUpDownMultiLine
        '
        Me.NumericUpDownMultiLine.Location = New System.Drawing.Point(117, 116)
        Me.NumericUpDownMultiLine.Maximum = New Decimal(New Integer() {1100, 0, 0, 0})
        Me.NumericUpDownMultiLine.Minimum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.NumericUpDownMultiLine.Name = "NumericUpDownMultiLine"
        Me.NumericUpDownMultiLine.Size = New System.Drawing.Size(51, 20)
        Me.NumericUpDownMultiLine.TabIndex = 23
        Me.NumericUpDownMultiLine.Value = New Decimal(New Integer() {110, 0, 0, 0})
        '
        'chkEmployee
        '
        Me.chkEmployee.AutoSize = True
        Me.chkEmployee.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkEmployee.Location = New System.Drawing.Point(2, 185)
        Me.chkEmployee.Margin = New System.Windows.Forms.Padding(2)
        Me.chkEmployee.Name = "chkEmployee"
        Me.chkEmployee.Size = New System.Drawing.Size(169, 17)
        Me.chkEmployee.TabIndex = 21
        Me.chkEmployee.Text = "Employee"
        Me.chkEmployee.UseVisualStyleBackColor = True
        '
        'chkOrganisation
        '
        Me.chkOrganisation.AutoSize = True
        Me.chkOrganisation.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkOrganisation.Location = New System.Drawing.Point(2, 168)
        Me.chkOrganisation.Margin = New System.Windows.Forms.Padding(2)
        Me.chkOrganisation.Name = "chkOrganisation"
        Me.chkOrganisation.Size = New System.Drawing.Size(169, 17)
        Me.chkOrganisation.TabIndex = 20
        Me.chkOrganisation.Text = "Organization"
        Me.chkOrganisation.UseVisualStyleBackColor = True
        '
        'chkClient
        '
        Me.chkClient.AutoSize = True
        Me.chkClient.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkClient.Location = New System.Drawing.Point(2, 151)
        Me.chkClient.Margin = New System.Windows.Forms.Padding(2)
        Me.chkClient.Name = "chkClient"
        Me.chkClient.Size = New System.Drawing.Size(169, 17)
        Me.chkClient.TabIndex = 19
        Me.chkClient.Text = "Client"
        Me.chkClient.UseVisualStyleBackColor = True
        '
        'chkDefault
        '
        Me.chkDefault.AutoSize = True
        Me.chkDefault.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkDefault.Location = New System.Drawing.Point(2, 134)
        Me.chkDefault.Margin = New System.Windows.Forms.Padding(2)
        Me.chkDefault.Name = "chkDefault"
        Me.chkDefault.Size = New System.Drawing.Size(169, 17)
        Me.chkDefault.TabIndex = 22
        Me.chkDefault.Text = "Default Value"
        Me.chkDefault.UseVisualStyleBackColor = True
        '
        'chkMultiLine
        '
        Me.chkMultiLine.AutoSize = True
        Me.chkMultiLine.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkMultiLine.Location = New System.Drawing.Point(2, 117)
        Me.chkMultiLine.Margin = New System.Windows.Forms.Padding(2)
        Me.chkMultiLine.Name = "chkMultiLine"
        Me.chkMultiLine.Size = New System.Drawing.Size(169, 17)
        Me.chkMultiLine.TabIndex = 18
        Me.chkMultiLine.Text = "Multiline"
        Me.chkMultiLine.UseVisualStyleBackColor = True
        '
        'chkProtect
        '
        Me.chkProtect.AutoSize = True
        Me.chkProtect.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkProtect.Location = New System.Drawing.Point(2, 100)
        Me.chkProtect.Margin = New System.Windows.Forms.Padding(2)
        Me.chkProtect.Name = "chkProtect"
        Me.chkProtect.Size = New System.Drawing.Size(169, 17)
        Me.chkProtect.TabIndex = 17
        Me.chkProtect.Text = "Protect"
        Me.chkProtect.UseVisualStyleBackColor = True
        '
        'chkDropDownFixed
        '
        Me.chkDropDownFixed.AutoSize = True
        Me.chkDropDownFixed.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkDropDownFixed.Location = New System.Drawing.Point(2, 83)
        Me.chkDropDownFixed.Margin = New System.Windows.Forms.Padding(2)
        Me.chkDropDownFixed.Name = "chkDropDownFixed"
        Me.chkDropDownFixed.Size = New System.Drawing.Size(169, 17)
        Me.chkDropDownFixed.TabIndex = 16
        Me.chkDropDownFixed.Text = "Fixed List"
        Me.chkDropDownFixed.UseVisualStyleBackColor = True
        '
        'chkUnique
        '
        Me.chkUnique.AutoSize = True
        Me.chkUnique.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkUnique.Location = New System.Drawing.Point(2, 66)
        Me.chkUnique.Margin = New System.Windows.Forms.Padding(2)
        Me.chkUnique.Name = "chkUnique"
        Me.chkUnique.Size = New System.Drawing.Size(169, 17)
        Me.chkUnique.TabIndex = 12
        Me.chkUnique.Text = "Unique"
        Me.chkUnique.UseVisualStyleBackColor = True
        '
        'chkMandatory
        '
        Me.chkMandatory.AutoSize = True
        Me.chkMandatory.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkMandatory.Location = New System.Drawing.Point(2, 49)
        Me.chkMandatory.Margin = New System.Windows.Forms.Padding(2)
        Me.chkMandatory.Name = "chkMandatory"
        Me.chkMandatory.Size = New System.Drawing.Size(169, 17)
        Me.chkMandatory.TabIndex = 0
        Me.chkMandatory.Text = "Mandatory"
        Me.chkMandatory.UseVisualStyleBackColor = True
        '
        'chkSearch
        '
        Me.chkSearch.AutoSize = True
        Me.chkSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkSearch.Location = New System.Drawing.Point(2, 32)
        Me.chkSearch.Margin = New System.Windows.Forms.Padding(2)
        Me.chkSearch.Name = "chkSearch"
        Me.chkSearch.Size = New System.Drawing.Size(169, 17)
        Me.chkSearch.TabIndex = 11
        Me.chkSearch.Text = "Search"
        Me.chkSearch.UseVisualStyleBackColor = True
        '
        'chkClientSummary
        '
        Me.chkClientSummary.AutoSize = True
        Me.chkClientSummary.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkClientSummary.Location = New System.Drawing.Point(2, 15)
        Me.chkClientSummary.Margin = New System.Windows.Forms.Padding(2)
        Me.chkClientSummary.Name = "chkClientSummary"
        Me.chkClientSummary.Size = New System.Drawing.Size(169, 17)
        Me.chkClientSummary.TabIndex = 10
        Me.chkClientSummary.Text = "Summary"
        Me.chkClientSummary.UseVisualStyleBackColor = True
        '
        'lvDropDown
        '
        Me.lvDropDown.Location = New System.Drawing.Point(94, 308)
        Me.lvDropDown.Margin = New System.Windows.Forms.Padding(2)
        Me.lvDropDown.Name = "lvDropDown"
        Me.lvDropDown.Size = New System.Drawing.Size(156, 107)
        Me.lvDropDown.TabIndex = 14
        Me.lvDropDown.UseCompatibleStateImageBehavior = False
        '
        'CustomForm1
        '
        Me.CustomForm1.FormLoad = False
        Me.CustomForm1.FormName = "0"
        Me.CustomForm1.FormSearch = False
        Me.CustomForm1.FormType = CType(0, Long)
        Me.CustomForm1.ID = CType(0, Long)
        Me.CustomForm1.IDCode = Nothing
        Me.CustomForm1.Location = New System.Drawing.Point(2, 0)
        Me.CustomForm1.Margin = New System.Windows.Forms.Padding(2)
        Me.CustomForm1.MaxHeight = CType(0, Long)
        Me.CustomForm1.Name = "CustomForm1"
        Me.CustomForm1.Size = New System.Drawing.Size(419, 228)
        Me.CustomForm1.Summary = False
        Me.CustomForm1.TabIndex = 0
        '
        'CustomContainer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlSettings)
        Me.Controls.Add(Me.lvDropDown)
        Me.Controls.Add(Me.VScrollBar1)
        Me.Controls.Add(Me.CustomForm1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "CustomContainer"
        Me.Size = New System.Drawing.Size(606, 709)
        Me.pnlSettings.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.grpSettingA.ResumeLayout(False)
        Me.grpSettingA.PerformLayout()
        CType(Me.NumericUpDownMultiLine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CustomForm1 As CustomForm
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents pnlSettings As System.Windows.Forms.Panel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFormat As System.Windows.Forms.ComboBox
    Friend WithEvents grpSettingA As System.Windows.Forms.GroupBox
    Friend WithEvents chkSearch As System.Windows.Forms.CheckBox
    Friend WithEvents chkMandatory As System.Windows.Forms.CheckBox
    Friend WithEvents chkClientSummary As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkUnique As System.Windows.Forms.CheckBox
    Friend WithEvents btnMath As System.Windows.Forms.Button
    Friend WithEvents lvDropDown As System.Windows.Forms.ListView
    Friend WithEvents chkDropDownFixed As System.Windows.Forms.CheckBox
    Friend WithEvents chkProtect As System.Windows.Forms.CheckBox
    Friend WithEvents chkMultiLine As System.Windows.Forms.CheckBox
    Friend WithEvents chkEmployee As System.Windows.Forms.CheckBox
    Friend WithEvents chkOrganisation As System.Windows.Forms.CheckBox
    Friend WithEvents chkClient As System.Windows.Forms.CheckBox
    Friend WithEvents chkDefault As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDownMultiLine As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDev As System.Windows.Forms.Label
    Friend WithEvents txtDeveloper As System.Windows.Forms.TextBox

End Class
