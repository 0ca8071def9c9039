' A user control that lays out custom fields in a two-panel split view and keeps form definitions
' in the shared gListForm cache, each entry matched by IDCode. The nReadFromCacheList flag decides
' where form data goes: SetClientForm sets it when a "tclientdetails" entry exists, and from then
' on LoadData and FormItemListCount use that cached entry. Otherwise both use the private
' TempForm. SaveToCache then pushes TempForm's list and header properties into the cache, either
' updating the matching entry or adding a new one. The Find functions scan field keys through
' LoadFieldKey and return the first match.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CustomForm
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base control is always disposed, even if disposing the
        ' component container throws. The container is disposed only when disposing is True.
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
        Me.CF_ServiceType = New PrinoZa.CustomField()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.CustomFieldDate = New PrinoZa.CustomField()
        Me.btnDummyL = New System.Windows.Forms.Button()
        Me.CustomFieldID = New PrinoZa.CustomField()
        Me.btnDummyR = New System.Windows.Forms.Button()
        Me.TimerUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.CF_ServiceType)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CustomFieldDate)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnDummyL)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CustomFieldID)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnDummyR)
        Me.SplitContainer1.Size = New System.Drawing.Size(562, 365)
        Me.SplitContainer1.SplitterDistance = 279
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 2
        Me.SplitContainer1.TabStop = False
        '
        'CF_ServiceType
        '
        Me.CF_ServiceType.BackColor = System.Drawing.Color.Transparent
        Me.CF_ServiceType.Delete = 0
        Me.CF_ServiceType.Dock = System.Windows.Forms.DockStyle.Top
        Me.CF_ServiceType.FieldFormat = ""
        Me.CF_ServiceType.ID = 0
        Me.CF_ServiceType.IsEdit = 0
        Me.CF_ServiceType.IsFirst = False
        Me.CF_ServiceType.IsLast = False
        Me.CF_ServiceType.Location = New System.Drawing.Point(0, 72)
        Me.CF_ServiceType.Mandatory = False
        Me.CF_ServiceType.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.CF_ServiceType.Mode = 0
        Me.CF_ServiceType.Multiline = False
        Me.CF_ServiceType.Name = "CF_ServiceType"
        Me.CF_ServiceType.RightSide = False
        Me.CF_ServiceType.Search = False
        Me.CF_ServiceType.Size = New System.Drawing.Size(279, 36)
        Me.CF_ServiceType.Summary = False
        Me.CF_ServiceType.TabIndex = 5
        Me.CF_ServiceType.Type = "Drop Down Menu"
        Me.CF_ServiceType.ValueReadOnly = False
        Me.CF_ServiceType.ValueVisible = True
        Me.CF_ServiceType.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(32, 170)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowTemplate.Height = 24
        Me.DataGridView1.Size = New System.Drawing.Size(83, 46)
        Me.DataGridView1.TabIndex = 3
        Me.DataGridView1.Visible = False
        '
        'CustomFieldDate
        '
        Me.CustomFieldDate.BackColor = System.Drawing.Color.Transparent
        Me.CustomFieldDate.Delete = 0
        Me.CustomFieldDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.CustomFieldDate.FieldFormat = ""
        Me.CustomFieldDate.ID = 0
        Me.CustomFieldDate.IsEdit = 0
        Me.CustomFieldDate.IsFirst = False
        Me.CustomFieldDate.IsLast = False
        Me.CustomFieldDate.Location = New System.Drawing.Point(0, 36)
        Me.CustomFieldDate.Mandatory = False
        Me.CustomFieldDate.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.CustomFieldDate.Mode = 0
        Me.CustomFieldDate.Multiline = False
        Me.CustomFieldDate.Name = "CustomFieldDate"
        Me.CustomFieldDate.RightSide = False
        Me.CustomFieldDate.Search = False
        Me.CustomFieldDate.Size = New System.Drawing.Size(279, 36)
        Me.CustomFieldDate.Summary = False
        Me.CustomFieldDate.TabIndex = 2
        Me.CustomFieldDate.Type = "Date"
        Me.CustomFieldDate.ValueReadOnly = False
        Me.CustomFieldDate.ValueVisible = True
        '
        'btnDummyL
        '
        Me.btnDummyL.Location = New System.Drawing.Point(12, 295)
        Me.btnDummyL.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.btnDummyL.Name = "btnDummyL"
        Me.btnDummyL.Size = New System.Drawing.Size(58, 22)
        Me.btnDummyL.TabIndex = 1
        Me.btnDummyL.Text = "Dummy"
        Me.btnDummyL.UseVisualStyleBackColor = True
        Me.btnDummyL.Visible = False
        '
        'CustomFieldID
        '
        Me.CustomFieldID.BackColor = System.Drawing.Color.Transparent
        Me.CustomFieldID.Delete = 0
        Me.CustomFieldID.Dock = System.Windows.Forms.DockStyle.Top
        Me.CustomFieldID.FieldFormat = ""
        Me.CustomFieldID.ID = 0
        Me.CustomFieldID.IsEdit = 0
        Me.CustomFieldID.IsFirst = False
        Me.CustomFieldID.IsLast = False
        Me.CustomFieldID.Location = New System.Drawing.Point(0, 0)
        Me.CustomFieldID.Mandatory = False
        Me.CustomFieldID.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.CustomFieldID.Mode = 0
        Me.CustomFieldID.Multiline = False
        Me.CustomFieldID.Name = "CustomFieldID"
        Me.CustomFieldID.RightSide = False
        Me.CustomFieldID.Search = False
        Me.CustomFieldID.Size = New System.Drawing.Size(279, 36)
        Me.CustomFieldID.Summary = False
        Me.CustomFieldID.TabIndex = 0
        Me.CustomFieldID.Type = "Text Box"
        Me.CustomFieldID.ValueReadOnly = False
        Me.CustomFieldID.ValueVisible = True
        '
        'btnDummyR
        '
        Me.btnDummyR.Location = New System.Drawing.Point(10, 295)
        Me.btnDummyR.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.btnDummyR.Name = "btnDummyR"
        Me.btnDummyR.Size = New System.Drawing.Size(58, 22)
        Me.btnDummyR.TabIndex = 0
        Me.btnDummyR.Text = "Dummy"
        Me.btnDummyR.UseVisualStyleBackColor = True
        Me.btnDummyR.Visible = False
        '
        'TimerUpdate
        '
        '
        'CustomForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Margin = New System.Windows.Forms.Padding(2, 1, 2, 1)
        Me.Name = "CustomForm"
        Me.Size = New System.Drawing.Size(562, 365)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' These controls are assigned in InitializeComponent, and WithEvents lets Handles clauses bind
    ''' to them.
    ''' </summary>
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents CustomFieldID As PrinoZa.CustomField
    Friend WithEvents btnDummyR As System.Windows.Forms.Button
    Friend WithEvents btnDummyL As System.Windows.Forms.Button
    Friend WithEvents CustomFieldDate As PrinoZa.CustomField
    Friend WithEvents TimerUpdate As System.Windows.Forms.Timer
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents CF_ServiceType As PrinoZa.CustomField

    Private gCalculateGrid As Boolean
    Private gGridRowIndex As Int32
    Private nIsStartGroup As Boolean
    Private nIsEndGroup As Boolean
    Private nIsLStartGroup As Boolean
    Private nIsLEndGroup As Boolean
    Private nIsRStartGroup As Boolean
    Private nIsREndGroup As Boolean
    Public FieldCount As Int32
    Private nSaveMode As Integer
    Private cstField As New List(Of CustomField)
    Private nFormName As String
    Private nFormType As Long
    Private nID As Long
    Private nCurrentField As CustomField    'Set current custom field
    Private nFormLoad As Boolean
    Private MaxFieldCount = 100
    Private nIDCode As String          'ID code
    Private nFormSearch As Boolean          'Display all fields or just the summary fields
    Private nSummary As Boolean          'Display all fields or just the summary fields
    Private nEmployeeID As Long
    ''' <summary>
    ''' Public, and also the storage behind the MaxHeight property, so writing either one changes
    ''' the same value.
    ''' </summary>
    Public nMaxHeight As Long = 0
    Private nCustomSearchMode As Long
    Public CustomSearchMode As Long
    Public CurrentField As String
    Private CurrentFieldID As Long
    Private IsLoading As Boolean
    Private nShowDeactivated As Boolean          'Will display the Deactivated Custom vars
    Private ActualCount As Int32
    Public CurrentPosPanel As Int32
    Public CurrentPosPanel2 As Int32
    Public QueryMode As Int32
    Public GroupID As Long
    Public SessionID As Long
    Public NewGroupID As Boolean
    Private createdGroup As Boolean
    Private mLastDropDownListID As Long
    Private SearchStartIndex As Long
    Private PreloadFieldCount As Long
    Public IsCustomReportFilter As Boolean = False
    Public WritePermission As String  'the permission(s) required to edit this form 
    Public ReadPermission As String  'the permission(s) required to view this form 
    Public AllowWrite As Boolean
    Public ClientFilterID As Long  'the current client or (0)all or (-1)none
    Public ClientFields As String   'containse different fields name per client
    Public DescriptionField As String
    Public DescriptionFieldValue As String
    Public strPrevAddress As String
    Public strAddress As String
    Public nPrevHeight As Int32
    ''' <summary>
    ''' Index into gListForm. Only read while nReadFromCacheList is True, and set only by
    ''' SetClientForm.
    ''' </summary>
    Public nFormCachIndex As Int32
    ' There from the start: LoadData gives it a list, as InitDefaultTable and others call it on a new form.
    Private TempForm As New DatabaseForm
    ''' <summary>
    ''' When True, LoadData and FormItemListCount work on gListForm(nFormCachIndex) instead of
    ''' TempForm.
    ''' </summary>
    Public nReadFromCacheList As Boolean = False
    Private FieldPositionChanged As Boolean
    Private IsResetField As Boolean = False
    Public glbActivityVisible As Boolean
    Public glbActivityID As Long
    Public glbServiceVisible As Boolean
    Public glbServiceID As Long
    Private gCustomField As CustomField
    Private ColIncrement As Integer = 0
    Private TableIncrement As Integer = 0
    Private RowIncrement As Integer = 0

    ''' <summary>
    ''' InitializeComponent must run before any designer control is touched.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Throws away the current TempForm and its list and starts with an empty FormList. It does not
    ''' touch the cache.
    ''' </summary>
    Sub InitTempForm()
        TempForm = New DatabaseForm
        TempForm.fList = New FormList
    End Sub
    ''' <summary>
    ''' Displays or Hides the Deactivated Custom Vars for this form
    ''' </summary>
    Sub ShowDeactivated(ByVal Show As Boolean)
        ' Any error raised inside UpdateGroup is swallowed here, and the flag keeps its new value.
        On Error Resume Next

        nShowDeactivated = Show

        UpdateGroup()
    End Sub

    ''' <summary>
    ''' Matches an entry by IDCode. Updating an entry and adding a new one differ: only the add path
    ''' builds Data and calls CheckFormTables.
    ''' </summary>
    Sub SaveToCache(ByVal IDCode As String)
        ' A failing statement raises to the caller, so a failed copy or load is not cached.
        On Error GoTo 0
        Dim g As Int32
        Dim DF As DatabaseForm
        ' A linear scan in which the first entry with this IDCode wins. Any later entries with the
        ' same code are left alone.
        For g = 0 To gListForm.Count - 1
            If gListForm(g).IDCode = IDCode Then
                With gListForm(g)
                    .FormName = FormName
                    .FormType = FormType
                    .WritePermission = WritePermission
                    .ReadPermission = ReadPermission
                    .ClientFields = ClientFields
                End With
                ' On this update path only fList receives TempForm's list. The entry's Data string
                ' keeps its earlier value.
                gListForm(g).fList.CopyFromList(TempForm.fList)
                Exit Sub
            End If
        Next
        ' The new entry's fList is rebuilt from the serialized string, so it is a separate
        ' FormList object from TempForm.fList.
        DF = New DatabaseForm
        DF.Data = TempForm.fList.GetData
        DF.IDCode = IDCode
        DF.FormType = FormType
        DF.FormName = FormName
        DF.WritePermission = WritePermission
        DF.ReadPermission = ReadPermission
        DF.ClientFields = ClientFields
        DF.fList = New FormList
        DF.fList.LoadData(DF.Data)
        gListForm.Add(DF)

        ' Reached only after a new entry is added, because the update path leaves at Exit Sub.
        CheckFormTables()
    End Sub

    Sub SetClientForm()
        On Error Resume Next
        Dim g As Int32
        ' The flag is set only when a "tclientdetails" entry exists and nFormCachIndex points
        ' at it.
        nReadFromCacheList = False
        ' If no entry matches, nFormCachIndex keeps its old value, which is not read while the
        ' flag is False.
        For g = 0 To gListForm.Count - 1
            If gListForm(g).IDCode = "tclientdetails" Then
                nFormCachIndex = g
                nReadFromCacheList = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Declared with no return type, so callers receive TempForm as Object.
    ''' </summary>
    Function GetTempForm()
        On Error Resume Next
        Return TempForm
    End Function

    ''' <summary>
    ''' Returns the index of the first field on the requested side (Right 0 for left, 1 for right)
    ''' whose Order key equals JStrL(Order), or -1. Example: with Right=1 and Order=3, left-side
    ''' fields are skipped and the first right-side field whose Order matches JStrL(3) is returned.
    ''' A Right value other than 0 or 1 matches nothing.
    ''' </summary>
    Function FindFieldByOrder(ByVal Right As Long, ByVal Order As Long)
        On Error Resume Next
        Dim FieldCount As Long
        Dim g As Long
        Dim R As Boolean
        ' The count is read with field index -1. If the count is zero or less the loop does not
        ' run and the result is -1.
        FieldCount = LoadFieldKey(-1, 21230, "glbField_Count", -1)
        For g = 0 To FieldCount - 1
            R = LoadFieldKey(g, 25221, "RightSide", -1)
            If ((Right = 0 And R = False) Or (Right = 1 And R = True)) Then
                If LoadFieldKey(g, 13869, "Order", -1) = JStrL(Order) Then
                    Return g
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Requires both Format "Name" and LabelName "Last Name". Returns the first such field's
    ''' trimmed FieldName, or "" when none matches.
    ''' </summary>
    Function FindLastNameField()
        On Error Resume Next
        Dim FieldCount As Long
        Dim g As Long
        Dim Password As String
        FieldCount = LoadFieldKey(-1, 21230, "glbField_Count", -1)
        For g = 0 To FieldCount - 1
            Password = LoadFieldKey(g, 60411, "Format", -1)
            If Password = "Name" And LoadFieldKey(g, 23645, "LabelName", -1) = "Last Name" Then
                Return Trim(LoadFieldKey(g, 65172, "FieldName", -1))
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Fields whose FieldDelete is not 0 are skipped, so only the first live "Date Of Birth" field
    ''' is returned.
    ''' </summary>
    Function FindDOBField()
        On Error Resume Next
        Dim FieldCount As Long
        Dim g As Long
        Dim Password As String
        FieldCount = LoadFieldKey(-1, 21230, "glbField_Count", -1)
        For g = 0 To FieldCount - 1
            Password = LoadFieldKey(g, 4580, "FType", -1)
            If Password = "Date Of Birth" And LoadFieldKey(g, 29405, "FieldDelete", -1) = 0 Then
                Return Trim(LoadFieldKey(g, 65172, "FieldName", -1))
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' In cache mode the data goes into the cached entry's list itself. Otherwise a new FormList
    ''' replaces TempForm's, so its earlier contents are dropped.
    ''' </summary>
    Sub LoadData(ByVal Data As String)
        On Error Resume Next

        If nReadFromCacheList Then
            gListForm(nFormCachIndex).fList.LoadData(Data)
        Else
            TempForm.fList = New FormList
            TempForm.fList.LoadData(Data)
        End If
    End Sub
    ''' <summary>
    ''' Has no error handler, so an nFormCachIndex outside gListForm raises to the caller.
    ''' </summary>
    Function FormItemListCount()
        If nReadFromCacheList Then
            Return gListForm(nFormCachIndex).fList.GetCount()
        Else
            Return TempForm.fList.GetCount()
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Uses the current field's ID as the key index. If nCurrentField is Nothing, the error is
    ''' swallowed and the function returns Nothing.
    ''' </summary>
    Function GetTotalStr()
        On Error Resume Next
        Return LoadFieldKey(nCurrentField.ID, 33668, "TotalCalcF", -1)
    End Function
    ''' <summary>
    ''' This and the following properties only store and return their backing fields. Setting
    ''' Summary or FormSearch does not refresh what is shown.
    ''' </summary>
    Property Summary() As Boolean
        Get
            On Error Resume Next
            Return nSummary
        End Get
        Set(ByVal nValue As Boolean)
            On Error Resume Next
            nSummary = nValue
        End Set
    End Property
    Property FormSearch() As Boolean
        Get
            On Error Resume Next
            Return nFormSearch
        End Get
        Set(ByVal search As Boolean)
            On Error Resume Next
            nFormSearch = search
        End Set
    End Property
    Public Property IDCode() As String
        Get
            On Error Resume Next
            Return nIDCode
        End Get
        Set(ByVal nValue As String)
            On Error Resume Next
            nIDCode = nValue
        End Set
    End Property
    Property FormName() As String
        Get
            On Error Resume Next
            Return nFormName
        End Get
        Set(ByVal nValue As String)
            On Error Resume Next
            nFormName = nValue
        End Set
    End Property
    Property ID() As Long
        Get
            On Error Resume Next
            Return nID
        End Get
        Set(ByVal nValue As Long)
            On Error Resume Next
            nID = nValue
        End Set
    End Property
    Property MaxHeight() As Long
        Get
            On Error Resume Next
            Return nMaxHeight
        End Get
        Set(ByVal nValue As Long)
            On Error Resume Next
            nMaxHeight = nValue
        End Set
    End Property
    Property FormType() As Long
        Get
            On Error Resume Next
            Return nFormType
        End Get
        Set(ByVal nValue As Long)
            On Error Resume Next
            nFormType = nValue
        End Set
    End Property
    Property FormLoad() As Boolean
        Get
            On Error Resume Next
            Return nFormLoad
        End Get
        Set(ByVal nValue As Boolean)
            On Error Resume Next
            nFormLoad = nValue
        End Set
    End Property

    Sub InitFormCode()

    End Sub

    Private Sub CustomForm_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave

    End Sub
End Class
