'################################################################################
'#############################  frmCustomForm  ##################################
'################################################################################
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCustomForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers on this form attach to each control's events through Handles
    ''' clauses, and reassigning one of these fields moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents cmbOutletActivity As System.Windows.Forms.ComboBox
    Friend WithEvents lblActivity As System.Windows.Forms.Label
    Friend WithEvents pnlReason As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents rdReason1 As System.Windows.Forms.RadioButton
    Friend WithEvents rdReason10 As System.Windows.Forms.RadioButton
    Friend WithEvents rdReason9 As System.Windows.Forms.RadioButton
    Friend WithEvents rdReason8 As System.Windows.Forms.RadioButton
    Friend WithEvents rdReason7 As System.Windows.Forms.RadioButton
    Friend WithEvents rdReason6 As System.Windows.Forms.RadioButton
    Friend WithEvents rdReason5 As System.Windows.Forms.RadioButton
    Friend WithEvents rdReason4 As System.Windows.Forms.RadioButton
    Friend WithEvents rdReason3 As System.Windows.Forms.RadioButton
    Friend WithEvents rdReason2 As System.Windows.Forms.RadioButton
    Friend WithEvents lblDuplicate As System.Windows.Forms.Label
    Friend WithEvents txtDuplicate As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents ComboBoxFormLink As System.Windows.Forms.ComboBox
    Friend WithEvents chkGroupClients As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonPrint As System.Windows.Forms.Button
    Friend WithEvents lblNumberClientSelected As System.Windows.Forms.Label
    Friend WithEvents chkIsSupportClient As System.Windows.Forms.CheckBox
    Friend WithEvents chkShareWithRealted As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSelectGroup As System.Windows.Forms.ComboBox
    Friend WithEvents btnScore As System.Windows.Forms.Button
    Private m_SortingColumn As System.Windows.Forms.ColumnHeader

    Public FormName As String
    Public FormType As Integer
    Public ID As Integer
    Private Saved As Boolean


    ''' <summary>
    ''' Starts at -1 rather than the Long default of 0, so -1 and 0 are distinct states before
    ''' anything assigns it.
    ''' </summary>
    Private nID As Long = -1
    Private nDate As String = ""
    Private nEmpID As Long
    Public PreLoad As Long
    Private nIsSaved As Boolean
    Public DeletePermitted As Boolean
    Private nSharedPrev As Boolean = False
    Private pnlSettingsHover As Boolean
    Public LoadFromClient As Boolean = False
    Public timeHideCheckboxList As Long
    Public timeCheckRadio As Long
    Public ClientList As String
    ''' <summary>
    ''' Created with the form instance, so it is an empty list, never Nothing, before any code adds
    ''' to it.
    ''' </summary>
    Private ComboIdCodeLinks As New List(Of String)
    ''' <summary>
    ''' Both this list and listRefSource hold the same nested ReasonsForAssistance type, so one
    ''' element type serves two separate collections.
    ''' </summary>
    Private listReasonsForAssistance As New List(Of frmCustomForm.ReasonsForAssistance)
    Private listRefSource As New List(Of frmCustomForm.ReasonsForAssistance)
    Private IsStartingRadio As Boolean

    ''' <summary>
    ''' Field initializers such as the lists above run before InitializeComponent, so they already
    ''' exist when the designer controls are created.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base Form teardown still runs if disposing the component
        ' container throws.
        Try
            ' Owned components are released only on an explicit Dispose call; when disposing is
            ' False, other managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
