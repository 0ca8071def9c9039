Imports System.Drawing.Imaging
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CustomField
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' InitializeComponent must run before anything touches the child controls, because every
    ''' designer field stays Nothing until it is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' InitializeComponent as shown never assigns components, so it stays Nothing and this
            ' check is what keeps Dispose from throwing; when disposing is False the call comes
            ' from finalization, where other managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sits in Finally so the base control still releases its handle even if disposing the
            ' component list throws.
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtEdit = New System.Windows.Forms.TextBox()
        Me.cmbEdit = New System.Windows.Forms.ComboBox()
        Me.dateEdit = New System.Windows.Forms.DateTimePicker()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.chkEdit = New System.Windows.Forms.CheckBox()
        Me.lblMandatory = New System.Windows.Forms.Label()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape4 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape3 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.chkStartDate = New System.Windows.Forms.CheckBox()
        Me.PanelDate = New System.Windows.Forms.Panel()
        Me.EndDate = New System.Windows.Forms.DateTimePicker()
        Me.chkEndDate = New System.Windows.Forms.CheckBox()
        Me.StartDate = New System.Windows.Forms.DateTimePicker()
        Me.PanelMinMax = New System.Windows.Forms.Panel()
        Me.txtMax = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtMin = New System.Windows.Forms.TextBox()
        Me.picButtons = New System.Windows.Forms.PictureBox()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.PanelDate.SuspendLayout()
        Me.PanelMinMax.SuspendLayout()
        CType(Me.picButtons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(88, 5)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label"
        '
        'txtEdit
        '
        Me.txtEdit.BackColor = System.Drawing.SystemColors.Window
        Me.txtEdit.Location = New System.Drawing.Point(131, 29)
        Me.txtEdit.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.txtEdit.Name = "txtEdit"
        Me.txtEdit.Size = New System.Drawing.Size(192, 20)
        Me.txtEdit.TabIndex = 1
        Me.txtEdit.Visible = False
        '
        'cmbEdit
        '
        Me.cmbEdit.FormattingEnabled = True
        Me.cmbEdit.Location = New System.Drawing.Point(131, 5)
        Me.cmbEdit.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.cmbEdit.MaxLength = 50
        Me.cmbEdit.Name = "cmbEdit"
        Me.cmbEdit.Size = New System.Drawing.Size(192, 21)
        Me.cmbEdit.TabIndex = 2
        Me.cmbEdit.Visible = False
        '
        'dateEdit
        '
        Me.dateEdit.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dateEdit.Location = New System.Drawing.Point(131, 53)
        Me.dateEdit.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.dateEdit.Name = "dateEdit"
        Me.dateEdit.Size = New System.Drawing.Size(95, 20)
        Me.dateEdit.TabIndex = 4
        Me.dateEdit.Visible = False
        '
        'txtLabel
        '
        Me.txtLabel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtLabel.Location = New System.Drawing.Point(62, 12)
        Me.txtLabel.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.Size = New System.Drawing.Size(59, 13)
        Me.txtLabel.TabIndex = 0
        Me.txtLabel.Visible = False
        '
        'chkEdit
        '
        Me.chkEdit.AutoSize = True
        Me.chkEdit.Location = New System.Drawing.Point(136, 77)
        Me.chkEdit.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.chkEdit.Name = "chkEdit"
        Me.chkEdit.Size = New System.Drawing.Size(15, 14)
        Me.chkEdit.TabIndex = 11
        Me.chkEdit.UseVisualStyleBackColor = True
        Me.chkEdit.Visible = False
        '
        'lblMandatory
        '
        Me.lblMandatory.AutoSize = True
        Me.lblMandatory.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMandatory.ForeColor = System.Drawing.Color.Red
        Me.lblMandatory.Location = New System.Drawing.Point(327, 29)
        Me.lblMandatory.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMandatory.Name = "lblMandatory"
        Me.lblMandatory.Size = New System.Drawing.Size(24, 29)
        Me.lblMandatory.TabIndex = 12
        Me.lblMandatory.Text = "*"
        Me.lblMandatory.Visible = False
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape4, Me.LineShape3, Me.LineShape2, Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(444, 207)
        Me.ShapeContainer1.TabIndex = 16
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape4
        '
        Me.LineShape4.BorderColor = System.Drawing.Color.Black
        Me.LineShape4.BorderWidth = 2
        Me.LineShape4.Name = "LineShape4"
        Me.LineShape4.X1 = 51
        Me.LineShape4.X2 = 51
        Me.LineShape4.Y1 = 0
        Me.LineShape4.Y2 = 126
        '
        'LineShape3
        '
        Me.LineShape3.BorderColor = System.Drawing.Color.Black
        Me.LineShape3.BorderWidth = 2
        Me.LineShape3.Name = "LineShape3"
        Me.LineShape3.X1 = 33
        Me.LineShape3.X2 = 33
        Me.LineShape3.Y1 = 0
        Me.LineShape3.Y2 = 126
        '
        'LineShape2
        '
        Me.LineShape2.BorderColor = System.Drawing.Color.DarkGray
        Me.LineShape2.BorderWidth = 2
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 1
        Me.LineShape2.X2 = 592
        Me.LineShape2.Y1 = 33
        Me.LineShape2.Y2 = 33
        '
        'LineShape1
        '
        Me.LineShape1.BorderColor = System.Drawing.Color.Black
        Me.LineShape1.BorderWidth = 3
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 0
        Me.LineShape1.X2 = 591
        Me.LineShape1.Y1 = 0
        Me.LineShape1.Y2 = 0
        '
        'chkStartDate
        '
        Me.chkStartDate.AutoSize = True
        Me.chkStartDate.Location = New System.Drawing.Point(2, 3)
        Me.chkStartDate.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.chkStartDate.Name = "chkStartDate"
        Me.chkStartDate.Size = New System.Drawing.Size(48, 17)
        Me.chkStartDate.TabIndex = 17
        Me.chkStartDate.Text = "Start"
        Me.chkStartDate.UseVisualStyleBackColor = True
        '
        'PanelDate
        '
        Me.PanelDate.Controls.Add(Me.EndDate)
        Me.PanelDate.Controls.Add(Me.chkEndDate)
        Me.PanelDate.Controls.Add(Me.StartDate)
        Me.PanelDate.Controls.Add(Me.chkStartDate)
        Me.PanelDate.Location = New System.Drawing.Point(47, 110)
        Me.PanelDate.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.PanelDate.Name = "PanelDate"
        Me.PanelDate.Size = New System.Drawing.Size(134, 47)
        Me.PanelDate.TabIndex = 18
        Me.PanelDate.Visible = False
        '
        'EndDate
        '
        Me.EndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.EndDate.Location = New System.Drawing.Point(52, 21)
        Me.EndDate.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.EndDate.Name = "EndDate"
        Me.EndDate.Size = New System.Drawing.Size(77, 20)
        Me.EndDate.TabIndex = 20
        Me.EndDate.Visible = False
        '
        'chkEndDate
        '
        Me.chkEndDate.AutoSize = True
        Me.chkEndDate.Location = New System.Drawing.Point(2, 22)
        Me.chkEndDate.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.chkEndDate.Name = "chkEndDate"
        Me.chkEndDate.Size = New System.Drawing.Size(45, 17)
        Me.chkEndDate.TabIndex = 19
        Me.chkEndDate.Text = "End"
        Me.chkEndDate.UseVisualStyleBackColor = True
        '
        'StartDate
        '
        Me.StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.StartDate.Location = New System.Drawing.Point(52, 1)
        Me.StartDate.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.StartDate.Name = "StartDate"
        Me.StartDate.Size = New System.Drawing.Size(77, 20)
        Me.StartDate.TabIndex = 18
        Me.StartDate.Visible = False
        '
        'PanelMinMax
        '
        Me.PanelMinMax.Controls.Add(Me.txtMax)
        Me.PanelMinMax.Controls.Add(Me.Label3)
        Me.PanelMinMax.Controls.Add(Me.Label2)
        Me.PanelMinMax.Controls.Add(Me.txtMin)
        Me.PanelMinMax.Location = New System.Drawing.Point(232, 157)
        Me.PanelMinMax.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.PanelMinMax.Name = "PanelMinMax"
        Me.PanelMinMax.Size = New System.Drawing.Size(132, 47)
        Me.PanelMinMax.TabIndex = 19
        Me.PanelMinMax.Visible = False
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(29, 21)
        Me.txtMax.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(102, 20)
        Me.txtMax.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(2, 25)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Max"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 5)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Min"
        '
        'txtMin
        '
        Me.txtMin.Location = New System.Drawing.Point(29, 1)
        Me.txtMin.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(102, 20)
        Me.txtMin.TabIndex = 0
        '
        'picButtons
        '
        Me.picButtons.BackColor = System.Drawing.Color.Maroon
        Me.picButtons.Location = New System.Drawing.Point(237, 61)
        Me.picButtons.Name = "picButtons"
        Me.picButtons.Size = New System.Drawing.Size(178, 23)
        Me.picButtons.TabIndex = 27
        Me.picButtons.TabStop = False
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(232, 100)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(132, 21)
        Me.CheckedListBox1.TabIndex = 28
        '
        'CustomField
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Controls.Add(Me.picButtons)
        Me.Controls.Add(Me.cmbEdit)
        Me.Controls.Add(Me.PanelMinMax)
        Me.Controls.Add(Me.PanelDate)
        Me.Controls.Add(Me.lblMandatory)
        Me.Controls.Add(Me.chkEdit)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.dateEdit)
        Me.Controls.Add(Me.txtEdit)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Name = "CustomField"
        Me.Size = New System.Drawing.Size(444, 207)
        Me.PanelDate.ResumeLayout(False)
        Me.PanelDate.PerformLayout()
        Me.PanelMinMax.ResumeLayout(False)
        Me.PanelMinMax.PerformLayout()
        CType(Me.picButtons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Assigning these WithEvents fields in InitializeComponent is what attaches any Handles-clause
    ''' handlers, so replacing a control instance re-targets its handlers.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' txtEdit, cmbEdit, dateEdit, chkEdit and txtLabel all start with Visible = False, so none of
    ''' them appears until other code shows it.
    ''' </summary>
    Friend WithEvents txtEdit As System.Windows.Forms.TextBox
    Friend WithEvents cmbEdit As System.Windows.Forms.ComboBox
    Friend WithEvents dateEdit As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtLabel As System.Windows.Forms.TextBox
    Friend WithEvents chkEdit As System.Windows.Forms.CheckBox
    Friend WithEvents lblMandatory As System.Windows.Forms.Label
    ''' <summary>
    ''' ShapeContainer1 has the same 444 by 207 size as the control and is added to Controls last,
    ''' which puts it at the back of the z-order, so its lines are drawn behind every other child
    ''' control.
    ''' </summary>
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    ''' <summary>
    ''' LineShape1 and LineShape2 run to x 591 and 592, wider than the control's 444 width, so they
    ''' are clipped at the right edge unless the control is made wider; LineShape3 and LineShape4
    ''' are vertical, at x 33 and 51.
    ''' </summary>
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape4 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents chkStartDate As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' PanelDate starts hidden. Inside it, chkStartDate and chkEndDate are visible but the
    ''' StartDate and EndDate pickers start hidden, so making the panel visible shows only the two
    ''' check boxes.
    ''' </summary>
    Friend WithEvents PanelDate As System.Windows.Forms.Panel
    Friend WithEvents EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkEndDate As System.Windows.Forms.CheckBox
    Friend WithEvents StartDate As System.Windows.Forms.DateTimePicker
    ''' <summary>
    ''' PanelMinMax starts hidden, but txtMin, txtMax and their labels are visible inside it, so
    ''' showing the panel shows all four at once.
    ''' </summary>
    Friend WithEvents PanelMinMax As System.Windows.Forms.Panel
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    ''' <summary>
    ''' picButtons has TabStop False, so keyboard focus never moves onto it with Tab.
    ''' </summary>
    Friend WithEvents picButtons As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' CheckedListBox1 has no Visible = False in InitializeComponent, so unlike the other editors
    ''' it is shown from construction.
    ''' </summary>
    Friend WithEvents CheckedListBox1 As CheckedListBox

    Private nMode As Integer
    Private nType As String

    Private nIsFirst As Boolean
    Private nIsLast As Boolean
    Private nIsEdit As Boolean
    Private nRightSide As Boolean
    Private nSearch As Boolean
    Private nReadOnly As Boolean
    Private nDropDownSelectOnly As Boolean
    ''' <summary>
    ''' As a Color structure, nBackColor starts as Color.Empty until it is assigned.
    ''' </summary>
    Private nBackColor As Color
    Private nID As Integer
    Private nSummary As Boolean
    ''' <summary>
    ''' This is the only flag here that starts True; every other Boolean field starts False.
    ''' </summary>
    Private nValueVisible As Boolean = True
    Private nMandatory As Boolean

    Public TotalCalcOrder As Long
    Public nDelete As Integer
    Private nQueryMode As Integer
    ''' <summary>
    ''' The name is used as declared; it starts at 0, which is also a valid first index.
    ''' </summary>
    Private indexImageItemSlected As Integer
    Private labelText As String
    Private nFormat As String


    Private IsSetValue As Boolean
    Public nFType As String
    Public FieldName As String
    Public AccessLevels As String
    Public Confidential As Boolean
    Public Blank As Boolean
    Public ImageIndex As Integer
    Public OnChangeUpdateForm As Integer
    Public VisibleIf As String
    Public DSS_RefFieldName As String
    Public DSS_RefFieldType As Integer

    Private nMultiline As Boolean
    Public ClientFilter As String 

    Private PushDown As Integer
    ''' <summary>
    ''' LabelT is created along with each instance, but InitializeComponent does not add it to
    ''' Controls, so it is not drawn on the control as constructed.
    ''' </summary>
    Private LabelT As Label = New Label

    ''' <summary>
    ''' PrevColor also starts as Color.Empty.
    ''' </summary>
    Private PrevColor As Color
    Public IsCurrency As Boolean
    Public IsRed As Boolean

    Public MultiLineSize As Long

    ''' <summary>
    ''' TimePressDelete starts at DateTime.MinValue, while nTimeKeyPrev below starts at creation
    ''' time, so the two timestamps begin far apart.
    ''' </summary>
    Dim TimePressDelete As DateTime

    ''' <summary>
    ''' Most of these delegates take only the sender. MoveUp, MoveDown and SwapSides also take
    ''' EventArgs, and UpdateVisibleGroup takes a Boolean state with no sender.
    ''' </summary>
    Public Delegate Sub DeleteClickEventHandler(ByVal sender As Object)
    Public Delegate Sub AddButtonEventHandler(ByVal sender As Object)
    Public Delegate Sub MoveUpEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub MoveDownEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub SwapSidesEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub ShowListEditEventHandler(ByVal sender As Object)
    Public Delegate Sub ClickEditEventHandler(ByVal sender As Object)
    Public Delegate Sub ValueChangeEventHandler(ByVal sender As Object)
    Public Delegate Sub ClickSaveEventHandler(ByVal sender As Object)
    Public Delegate Sub ClickSaveSettingEventHandler(ByVal sender As Object)
    Public Delegate Sub ActivateEventHandler(ByVal sender As Object)
    Public Delegate Sub UpdateVisibleGroupEventHandler(ByVal state As Boolean)
    Public Delegate Sub SaveGroupEventHandler(ByVal sender As Object)
    Public Delegate Sub ClickDropDownEventHandler(ByVal sender As Object)
    Public Delegate Sub RepositionScrollEventHandler(ByVal sender As Object)
    Public Delegate Sub EnterEventHandler(ByVal sender As Object)
    Public Delegate Sub UpdateFormEventHandler(ByVal sender As Object)
    Public Delegate Sub SelectSuburbEventHandler(ByVal sender As Object)

    ''' <summary>
    ''' The state field in button_image is a plain Integer, so these members are stored there as 0
    ''' and 1.
    ''' </summary>
    Private Enum ButtonState
        Up = 0
        Down = 1
    End Enum

    ''' <summary>
    ''' Because button_image is a Structure, copying an array element into a local makes a separate
    ''' copy, and changes to that copy do not reach button_image_list.
    ''' </summary>
    Private Structure button_image
        Dim visible As Boolean
        Dim state As Integer
        Dim xStart As Integer
        Dim xEnd As Integer
    End Structure

    ''' <summary>
    ''' In Visual Basic, RaiseEvent on an event with no attached handlers does nothing, so raising
    ''' any of these needs no Nothing check.
    ''' </summary>
    Public Event DeleteClick As DeleteClickEventHandler
    Public Event AddButton As AddButtonEventHandler
    Public Event MoveUp As MoveUpEventHandler
    Public Event MoveDown As MoveDownEventHandler
    Public Event SwapSides As SwapSidesEventHandler
    Public Event ShowListEdit As ShowListEditEventHandler

    Public Event ClickEdit As ClickEditEventHandler
    Public Event ValueChange As ValueChangeEventHandler
    Public Event ClickSave As ClickSaveEventHandler
    Public Event ClickSaveSetting As ClickSaveSettingEventHandler
    Public Event Activate As ActivateEventHandler
    Public Event UpdateVisibleGroup As UpdateVisibleGroupEventHandler
    Public Event SaveGroup As SaveGroupEventHandler
    Public Event ClickDropDown As ClickDropDownEventHandler
    Public Event RepositionScroll As RepositionScrollEventHandler
    ''' <summary>
    ''' The inherited Control.Enter event is hidden by this declaration. Code holding a CustomField
    ''' reference gets this event, not the focus event.
    ''' </summary>
    Public Event Enter As EnterEventHandler
    Public Event UpdateForm As UpdateFormEventHandler
    Public Event SelectSuburb As SelectSuburbEventHandler

    ''' <summary>
    ''' With the upper bound of 10, the array below has 11 slots, indices 0 through 10.
    ''' </summary>
    Private Const button_count As Integer = 10
    ''' <summary>
    ''' Every slot starts with visible False and state, xStart and xEnd at 0, so each button begins
    ''' with a state equal to ButtonState.Up.
    ''' </summary>
    Private button_image_list(button_count) As button_image

    ''' <summary>
    ''' Set when the instance is created, before the constructor body runs, so it holds the creation
    ''' time until it is reassigned.
    ''' </summary>
    Dim nTimeKeyPrev As DateTime = DateTime.Now()
End Class
