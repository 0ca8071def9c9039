' Lays out and loads a form of user-defined fields inside a UserControl: it sets up the fixed ID,
' date and service-type fields, reads field definitions and values from a keyed list, and shows
' them through a pool of CustomField controls. LoadForm drives the sequence. It resets state,
' calls UpdateDateID (which ends by calling UpdateCF_Fields), detaches the pooled fields, may look
' up the record for the current group in the database, then calls LoadFromList and, for a new
' session, creates a group record. Reads and writes of field settings go through LoadFieldKey and
' UpdateFieldKey. These use the cached entry gListForm(nFormCachIndex) when nReadFromCacheList is
' set and TempForm otherwise. The control pool is filled by PreloadFields and grown by CreateField
' on demand, and each pooled control's events are wired to handler methods. Writes are ignored
' while IsResetField is set and happen only when nSaveMode equals cDBYes.
Imports PrinoZa.mdlGlobal
Imports PrinoZa.mdlDatabase
Imports System.Drawing.Drawing2D
Imports System.Data
Imports System.Runtime.InteropServices

Partial Public Class CustomForm
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Sets the visibility and contents of the activity combo on frmCustomForm, the activity filter
    ''' on frmFind and the service-type field, according to form type, IDCode and the global
    ''' visibility flags. Client forms hide all of them. Session and Resource forms fill the lists
    ''' and preselect from glbActivityID and glbServiceID. Any other type hides the main-form
    ''' controls.
    ''' </summary>
    Public Sub UpdateCF_Fields()
        If nFormType = EnumFormType.Client Then
            frmCustomForm.cmbOutletActivity.Visible = False
            frmCustomForm.lblActivity.Visible = False
            CF_ServiceType.Visible = False

            frmFind.cmbActivity.Visible = False
            frmFind.lblActivity.Visible = False
        ElseIf nFormType = EnumFormType.Session Or nFormType = EnumFormType.Resource Then
            frmCustomForm.cmbOutletActivity.Text = "Outlet Activity"
            CF_ServiceType.SetLabel("Service Type")

            ' bln is passed to OutletActivitiesDropDown for both the main and search combos. It
            ' turns False for the listed IDCodes, for "tresources", or whenever glbActivityVisible
            ' is False.
            Dim bln As Boolean = True
            If IDCode = "cid_fef0c13e05568" Or IDCode = "cid_c4f8151a57020" Or IDCode = "cid_c55b06c5c83e6" Or IDCode = "tresources" Or glbActivityVisible = False Then
                bln = False
            End If

            'UPDATES MAIN FORM
            With frmCustomForm
                OutletActivitiesDropDown(.cmbOutletActivity, bln)
            End With

            ' Appended after the list is filled, so for this IDCode it sits after any loaded
            ' activities.
            If IDCode = "cid_c55b06c5c83e6" Then frmCustomForm.cmbOutletActivity.Items.Add("Not a DSS Activity")

            'UPDATES SEARCH
            If nFormSearch = True And glbActivityVisible = True Then
                If glbActivityVisible = True Then
                    frmFind.cmbActivity.Visible = True
                    frmFind.lblActivity.Visible = True
                Else
                    frmFind.cmbActivity.Visible = False
                    frmFind.lblActivity.Visible = False
                End If
                With frmFind
                    OutletActivitiesDropDown(.cmbActivity, bln)
                End With
            End If

            ' The service-type field becomes a read-only drop-down before ServiceTypeDropDown
            ' fills it below.
            CF_ServiceType.Type = "Drop Down Menu"
            CF_ServiceType.SetComboReadOnly(True)

            'AUTO POPULATE ACTIVITY AND SERVICE
            If glbActivityID > 0 Then
                frmCustomForm.cmbOutletActivity.Text = GetOutletActivity(glbActivityID)
                frmCustomForm.cmbOutletActivity.Enabled = False
            Else
                frmCustomForm.cmbOutletActivity.Text = ""
                frmCustomForm.cmbOutletActivity.Enabled = True
            End If

            ' For this IDCode, an existing group with no activity shows "Not a DSS Activity".
            ' Otherwise Items(0) is chosen, which is the first loaded activity, or that appended
            ' entry when none were loaded.
            If GroupID <> 0 And glbActivityID = 0 And IDCode = "cid_c55b06c5c83e6" Then
                frmCustomForm.cmbOutletActivity.Text = "Not a DSS Activity"
            ElseIf IDCode = "cid_c55b06c5c83e6" Then
                frmCustomForm.cmbOutletActivity.Text = frmCustomForm.cmbOutletActivity.Items(0)
            End If

            ' Resource forms get a blank entry and then the services under the fixed activity
            ' name. glbActivityID is forced to 7, so the GetServiceActivity lookup below always
            ' uses 7 for them.
            If nFormType = EnumFormType.Resource Then
                CF_ServiceType.cmbEdit.Items.Add("")
                With CF_ServiceType
                    ServiceTypeDropDown(.cmbEdit, "Financial Crisis and Material Aid - Emergency Relief")
                End With
                glbActivityID = 7
            End If

            ' A preset service selects its name, but unlike the activity combo the field is not
            ' disabled.
            If glbServiceID > 0 Then
                CF_ServiceType.cmbEdit.Text = GetServiceActivity(glbActivityID, glbServiceID)
            Else
                CF_ServiceType.cmbEdit.Text = ""
                CF_ServiceType.cmbEdit.Enabled = True
            End If

            If glbActivityVisible = True Then
                frmCustomForm.cmbOutletActivity.Visible = True
                frmCustomForm.lblActivity.Visible = True
                ' When no activity is preset, nothing is chosen and the list holds exactly one
                ' entry, that entry is selected. For example, Items.Count = 1 and Text = "" gives
                ' Text = Items(0).
                If glbActivityID = 0 And frmCustomForm.cmbOutletActivity.Text = "" _
                    And frmCustomForm.cmbOutletActivity.Items.Count = 1 And frmCustomForm.cmbOutletActivity.Text <> "Financial Crisis and Material Aid - Emergency Relief" Then
                    frmCustomForm.cmbOutletActivity.Text = frmCustomForm.cmbOutletActivity.Items(0)
                End If
            Else
                frmCustomForm.cmbOutletActivity.Visible = False
                frmCustomForm.lblActivity.Visible = False
            End If

            If glbServiceVisible = True Then
                Me.CF_ServiceType.Visible = True
            Else
                Me.CF_ServiceType.Visible = False
            End If
        Else
            frmCustomForm.cmbOutletActivity.Visible = False
            frmCustomForm.lblActivity.Visible = False
            CF_ServiceType.Visible = False
        End If

        ' The service-type field's group header is hidden on every path.
        CF_ServiceType.ShowGroup(False)
    End Sub

    ''' <summary>
    ''' Labels and fills the fixed ID and "Date Created" fields, then refreshes the activity and
    ''' service fields. Under On Error Resume Next a failing step is skipped and the rest still
    ''' runs.
    ''' </summary>
    Public Sub UpdateDateID()
        On Error Resume Next

        CustomFieldID.IsFirst = False
        CustomFieldID.IsLast = False

        CF_ServiceType.IsFirst = False
        CF_ServiceType.IsLast = False

        ' Numeric form types are used here: 1 gives "Client ID", 2 gives "Session ID" (or "Case
        ' ID" in search) and 3 gives "Resource ID".
        If nFormType = 1 Then
            CustomFieldID.SetLabel("Client ID")
        ElseIf nFormType = 2 Then
            If FormSearch = False Then
                CustomFieldID.SetLabel("Session ID")
            Else
                CustomFieldID.SetLabel("Case ID")
            End If
        ElseIf nFormType = 3 Then
            CustomFieldID.SetLabel("Resource ID")
        End If
        CustomFieldID.UpdatePositionSize()

        CustomFieldDate.Type = "Date"
        CustomFieldDate.SetLabel("Date Created")
        CustomFieldDate.UpdatePositionSize()
        CustomFieldDate.Summary = nSummary
        CustomFieldID.Summary = nSummary

        ' Outside search the ID is display-only. The query/search branch below reopens it.
        If FormSearch = False Then CustomFieldID.ValueReadOnly = True
        If nSummary = True Then CustomFieldDate.Visible = False

        CustomFieldDate.ShowGroup(False)
        CustomFieldID.ShowGroup(False)

        ' When editing, a new record (ID = 0 for clients, GroupID = 0 otherwise) shows "NEW",
        ' today's date and SessionID 0. Existing records show their number through Trim(Str()),
        ' because Str(42) gives " 42" with a leading space.
        If nFormSearch = False Then
            If Me.FormType = 1 Then  'Client
                If ID = 0 Then
                    frmCustomForm.txtNumUClients.Text = "0"
                    CustomFieldDate.SetValue(DateNow)
                    CustomFieldID.SetValue("NEW")
                    SessionID = 0
                Else
                    CustomFieldID.SetValue(Trim(Str(ID)))
                End If
            Else
                If GroupID <> 0 Then
                    CustomFieldID.SetValue(Trim(Str(SessionID)))
                    frmCustomForm.txtCaseID.Text = Trim(Str(GroupID))

                Else
                    CustomFieldID.SetValue("NEW")
                    frmCustomForm.txtCaseID.Text = "NEW"
                    CustomFieldDate.SetValue(DateNow)
                    SessionID = 0
                End If
            End If
        End If

        ' The creation date is editable only when the M001 access check passes and writing is
        ' allowed.
        If AccessLevelCheck("M001", False) = False Or AllowWrite = False Then
            CustomFieldDate.ValueReadOnly = True
        Else
            CustomFieldDate.ValueReadOnly = False
        End If
        CustomFieldDate.Search = nFormSearch

        ' Runs after the values above are set, so in query or search mode any "NEW" or numeric ID
        ' is replaced by a blank, editable value.
        If QueryMode > 0 Or nFormSearch = True Or gEditMode = EnumEditMode.Search Then    'make it writable to update the value
            CustomFieldID.ValueReadOnly = False
            CustomFieldID.SetValue("")
        End If

        ' Called last so the activity and service fields are set up after the ID and date fields.
        UpdateCF_Fields() 'integration Procedure Call
    End Sub

    ''' <summary>
    ''' Blanks, hides and detaches (ID -1) every pooled field. IsResetField is set for the whole
    ''' loop so any UpdateFieldKey call made meanwhile is ignored.
    ''' </summary>
    Public Sub FullResetFields()
        On Error Resume Next
        Me.SuspendLayout()
        IsResetField = True
        ID = 0
        For i As Integer = 0 To cstField.Count - 1
            cstField(i).ResetFields()
            cstField(i).SetValue("")
            ' Tab order starts at 2, so field 0 gets 2 and field 1 gets 3.
            cstField(i).TabIndex = i + 2
            cstField(i).Visible = False
            cstField(i).ID = -1
        Next
        UpdateGroup()
        Me.ResumeLayout()
        IsResetField = False
    End Sub

    ''' <summary>
    ''' A lighter reset that clears values and tab order only. Visibility and IDs are kept, and
    ''' IsResetField is not set, so writes are not suppressed.
    ''' </summary>
    Public Sub ResetFields()
        On Error Resume Next
        ID = 0
        For i As Integer = 0 To cstField.Count - 1
            cstField(i).SetValue("")
            cstField(i).TabIndex = i + 2
        Next
        UpdateGroup()
    End Sub

    ''' <summary>
    ''' List-wide keys such as glbField_Count are read with index -1. A field takes its stored
    ''' default only when its DefaultValue key reads back as Boolean True, and never in search mode.
    ''' </summary>
    Public Sub LoadDefaults()
        On Error Resume Next
        Dim fldCount As Integer = Val(LoadFieldKey(-1, EnumKey.glbField_Count, "glbField_Count"))

        For i As Integer = 0 To fldCount - 1
            If LoadFieldKey(cstField(i).ID, EnumKey.DefaultValue, "DefaultValue") = True And nFormSearch = False Then
                cstField(i).SetValue(LoadFieldKey(cstField(i).ID, EnumKey.DefaultFieldValue, "DefaultFieldValue"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Scans positions 0 to glbField_Count - 1 by FieldName and returns the position, not a control
    ''' ID. It returns -1 when no field matches.
    ''' </summary>
    Public Function GetIndex(FieldName As String)
        On Error Resume Next
        Dim fldCount As Integer = Val(LoadFieldKey(-1, EnumKey.glbField_Count, "glbField_Count"))

        For i As Integer = 0 To fldCount - 1
            If LoadFieldKey(i, EnumKey.FieldName, "FieldName") = FieldName Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Prepares the form for the current record: fixed fields first, then pooled fields detached,
    ''' optional group lookup, list load and, for a new session, group creation. Totals are computed
    ''' last.
    ''' </summary>
    Public Sub LoadForm()
        On Error Resume Next
        Dim tStart As Long = System.DateTime.Now.Ticks

        mLastDropDownListID = -1
        IsLoading = True

        Dim bln As Boolean = gEditMode = EnumEditMode.Search And gTestInit = True And gOfficial = 1
        If gEditMode = EnumEditMode.Search Then
            If QueryMode = 0 Then
                If nFormSearch = False Then CustomFieldDate.ShowButton(1, True, 0)
            End If
        End If
        ' FieldCount restarts at 0 before the list is loaded.
        FieldCount = 0

        ' With cDBYes in place, UpdateFieldKey calls made during loading, such as those from
        ' CreateField, are stored.
        nSaveMode = Constants.cDBYes    'Automatically Saves first time

        If FormType = EnumFormType.Client Then
            If gEditMode = EnumEditMode.Add Then
                frmCustomForm.txtNumUClients.Text = JStrL(frmRelatedClients.GetGenericCount) 'Reset related client count
            End If
        End If

        UpdateDateID()

        CustomFieldID.Text = "Default"
        CustomFieldDate.Text = "Default"
        frmCustomForm.cmbOutletActivity.Text = "Default"
        CF_ServiceType.Text = "Default"

        Dim strText As String

        ' Every pooled control is detached first, so controls the load does not reuse keep no
        ' stale definition.
        For i As Long = 0 To PreloadFieldCount - 1
            cstField(i).ID = -1
        Next

        If nFormLoad = True Then

            ' For session or resource forms opened on a group without a record ID, the first row
            ' of the IDCode table with that group_id supplies ID. ID is assigned even when the
            ' "Error 0044" message is shown.
            If FormType >= EnumFormType.Session And GroupID <> 0 And ID = 0 Then
                SelQuery("SELECT * FROM " & IDCode & " WHERE group_id='" & JStrL(GroupID) + "'", 0, 0, True)
                If slsGetRow(0) Then
                    strText = InputGet("id", 0, False, 0)
                    If Len(strText) = 0 Then MsgBox("Error 0044")
                    ID = InputGet("id", 0, False, 0)
                    If FormType = 2 Then
                        ' The ID field was filled before this row was read: it shows the record's own session.
                        SessionID = InputGet("session_id", 0, False, 0)
                        CustomFieldID.SetValue(Trim(Str(SessionID)))
                    End If
                    InputCloseSelect(0)
                End If
            End If

            ' The globals are copied after the lookup above, so they carry the resolved ID.
            gServiceID = ID
            gGroupServiceID = GroupID

            NewGroupID = False
            LoadFromList()

            createdGroup = False
            ' Adding a new session with no group creates a service record to get a GroupID,
            ' retrying once if the first call returns 0. NewGroupID and createdGroup record that
            ' the group was made here.
            If (gEditMode = EnumEditMode.Add And FormType = EnumFormType.Session And GroupID = 0 And nFormSearch = False) Then
                createdGroup = True

                GroupID = CreateServiceRecord(IDCode, False)
                If GroupID = 0 Then
                    GroupID = CreateServiceRecord(IDCode, False)
                End If

                NewGroupID = True
            End If

        End If
        IsLoading = False

        ' Totals are skipped while preloading. Grid totals are recalculated, with -1, only in add
        ' mode.
        If gPreloading = 0 Then
            CalcTotals()
            If gEditMode = EnumEditMode.Add Then CalcGridTotals(-1)
        End If
    End Sub

    ''' <summary>
    ''' nPrevHeight stores the height reached after loading as a baseline.
    ''' </summary>
    Private Sub CustomForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        LoadForm()
        nPrevHeight = Me.Height
    End Sub

    ''' <summary>
    ''' Line breaks are kept in the list as "&lt;br /&gt;". Save True encodes, so "a" &amp; vbCrLf
    ''' &amp; "b" becomes "a&lt;br /&gt;b", and False reverses it. UpdateFieldKey always encodes.
    ''' </summary>
    Public Function FixString(str As String, Save As Boolean)
        On Error Resume Next
        If Save = True Then
            FixString = Replace(str, vbCrLf, "<br />")
        Else
            FixString = Replace(str, "<br />", vbCrLf)
        End If
    End Function

    ''' <summary>
    ''' Returns the text before the first "=". For example "Name=Bob" gives "Name", and a line
    ''' without "=" gives "".
    ''' </summary>
    Private Function GetKey(strLine As String)
        On Error Resume Next
        Dim c As Long = InStr(strLine, "=")
        If c > 0 Then
            GetKey = Mid(strLine, 1, c - 1)
        Else
            GetKey = ""
        End If
    End Function

    ''' <summary>
    ''' Finds the list position of a field ID and makes it the active list's start index.
    ''' keepPrevindex matters only if FindArrayIndex raises: the assignment is then skipped, leaving
    ''' either the previous index or 0.
    ''' </summary>
    Private Sub DefineSearchIndex(ID As Long, Optional keepPrevindex As Boolean = False)
        On Error Resume Next
        If keepPrevindex = False Then SearchStartIndex = 0

        If nReadFromCacheList = True Then
            SearchStartIndex = gListForm(nFormCachIndex).fList.FindArrayIndex(ID) 'all client forms
        Else
            SearchStartIndex = TempForm.fList.FindArrayIndex(ID) 'temp form
        End If

        If nReadFromCacheList = True Then
            gListForm(nFormCachIndex).fList.SetStartIndex(SearchStartIndex)
        Else
            TempForm.fList.SetStartIndex(SearchStartIndex)
        End If
    End Sub

    ''' <summary>
    ''' Returns the active list's start index to 0. AddButton calls this after adding a field.
    ''' </summary>
    Private Sub ResetSearchIndex()
        On Error Resume Next
        SearchStartIndex = 0

        If nReadFromCacheList = True Then
            gListForm(nFormCachIndex).fList.SetStartIndex(SearchStartIndex)
        Else
            TempForm.fList.SetStartIndex(SearchStartIndex)
        End If
    End Sub

    ''' <summary>
    ''' Forwards to the active list. False is returned only when the forwarded call raises and
    ''' execution falls through to the final Return.
    ''' </summary>
    Public Function DeleteFieldKey(Index As Integer, Key As String)
        On Error Resume Next
        If nReadFromCacheList = True Then
            Return gListForm(nFormCachIndex).fList.DeleteFieldKey(Index, Key)
        Else
            Return TempForm.fList.DeleteFieldKey(Index, Key)
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads a key from the active list. "True" and "False" come back as Booleans, and any other
    ''' text comes back unchanged, so callers compare with True or wrap the result in Val. If
    ''' GetValue raises, "" is returned.
    ''' </summary>
    Public Function LoadFieldKey(Index As Long, nKey As Key, Optional strKey As String = "", Optional nDLIndex As Integer = -1)
        On Error Resume Next
        Dim obj As String = ""
        If nReadFromCacheList = True Then
            obj = gListForm(nFormCachIndex).fList.GetValue(Index, nKey, strKey, nDLIndex)
        Else
            obj = TempForm.fList.GetValue(Index, nKey, strKey, nDLIndex)
        End If

        If obj = "True" Then Return True
        If obj = "False" Then Return False

        Return obj
        Return "0"
    End Function

    ''' <summary>
    ''' Works like LoadFieldKey except that a stored "0" is returned as "".
    ''' </summary>
    Public Function LoadFieldKeyNull(Index As Long, nKey As Key, Optional strKey As String = "", Optional nDLIndex As Integer = -1)
        On Error Resume Next
        Dim obj As String = ""
        If nReadFromCacheList = True Then
            obj = gListForm(nFormCachIndex).fList.GetValue(Index, nKey, strKey, nDLIndex)
        Else
            obj = TempForm.fList.GetValue(Index, nKey, strKey, nDLIndex)
        End If

        If obj = "True" Then Return True
        If obj = "False" Then Return False
        If obj = "0" Then Return ""

        Return obj
    End Function

    ''' <summary>
    ''' Writes are dropped during a full reset and unless nSaveMode is cDBYes. The value is
    ''' line-break encoded first, and IfNewAdd is passed to the list's Update.
    ''' </summary>
    Public Sub UpdateFieldKey(Index As Integer, Key As String, Value As String, Optional ByVal IfNewAdd As Boolean = False)
        On Error Resume Next
        If IsResetField = True Then Exit Sub

        Value = FixString(Value, True)

        If nSaveMode = cDBYes Then
            If nReadFromCacheList = True Then
                gListForm(nFormCachIndex).fList.Update(Index, Key, Value, IfNewAdd)
            Else
                TempForm.fList.Update(Index, Key, Value, IfNewAdd)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Builds keys such as "F5_Label" for ID 5 and name "Label". Trim removes the leading space
    ''' that Str adds.
    ''' </summary>
    Public Function FieldKey(ID As Integer, Name As String)
        On Error Resume Next
        Return "F" & Trim(Str(ID)) & "_" & Trim(Name)
    End Function

    ''' <summary>
    ''' A field whose label starts with "(R)", or "(C)" in either case, marks the form as a grid and
    ''' is blanked in add mode. The glbShowGrid flag is written whatever the current save mode, by
    ''' forcing cDBYes and then restoring it.
    ''' </summary>
    Public Sub CheckGrid(Load As Boolean, nGroupID As Long)
        Dim IsGrid As Boolean = False
        For i As Integer = 0 To CInt(Val(LoadFieldKey(-1, EnumKey.glbField_Count, "glbField_Count"))) - 1
            Dim chk As String = Mid(LoadFieldKey(i, EnumKey.LabelName, "LabelName"), 1, 3)
            If chk = "(R)" Or UCase(chk) = "(C)" Then
                IsGrid = True
                If gEditMode = EnumEditMode.Add Then
                    cstField(i).Blank = True
                End If
            End If
        Next

        Dim tmp As Integer = nSaveMode

        If IsGrid = True Then
            nSaveMode = Constants.cDBYes
            UpdateFieldKey(-1, "glbShowGrid", "1")
            nSaveMode = tmp
            ShowDataGrid(True, Load, nGroupID)
        Else
            nSaveMode = Constants.cDBYes
            UpdateFieldKey(-1, "glbShowGrid", "0")
            nSaveMode = tmp
            ShowDataGrid(False, False, 0)
        End If
    End Sub

    ''' <summary>
    ''' Writes a field's definition keys. FType is written only while the container's type combo is
    ''' enabled. A new name from GenerateFieldName is assigned and stored on every call, with
    ''' IfNewAdd True. Me.Parent must be a CustomContainer; otherwise the cast fails and that line
    ''' is skipped.
    ''' </summary>
    Private Sub UpdateFieldDetails(sender As CustomField)
        On Error Resume Next
        If CType(Me.Parent, CustomContainer).cmbType.Enabled = True Then UpdateFieldKey(sender.ID, "FType", CType(Me.Parent, CustomContainer).cmbType.Text)
        UpdateFieldKey(sender.ID, "LabelName", sender.Label1.Text)
        sender.FieldName = GenerateFieldName()
        UpdateFieldKey(sender.ID, "FieldName", sender.FieldName, True)
        UpdateFieldKey(sender.ID, "FieldType", sender.Type)
        UpdateFieldKey(sender.ID, "FieldDelete", "0")
        UpdateFieldKey(sender.ID, "RightSide", sender.RightSide)
    End Sub

    ''' <summary>
    ''' Hides and detaches every pooled control and moves each to child index 0 in its parent.
    ''' FieldCount is reset but ActualCount is not.
    ''' </summary>
    Public Sub DeleteAllFileds()
        On Error Resume Next
        Me.Visible = False
        Me.SuspendLayout()
        For i As Long = 0 To PreloadFieldCount - 1
            cstField(i).Visible = False
            cstField(i).ID = -1
            cstField(i).Parent.Controls.SetChildIndex(cstField(i), 0)
        Next
        FieldCount = 0
        Me.ResumeLayout()
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Runs UpdateGroup with layout suspended, auto-validation disabled and gNoControlResize set,
    ''' restoring each afterwards. Fields call it through their UpdateVisibleGroup event.
    ''' </summary>
    Public Sub SUpdateGroup(state As Boolean)
        On Error Resume Next
        Me.SuspendLayout()
        Me.AutoValidate = AutoValidate.Disable
        gNoControlResize = True
        UpdateGroup()
        gNoControlResize = False
        Me.ResumeLayout()
        Me.AutoValidate = AutoValidate.Inherit
    End Sub

    Public Sub UpdateSizes()

    End Sub


    Public Sub Check()

    End Sub

    ''' <summary>
    ''' PreloadFieldCount is both the pool size and the index of the next control, so it must stay
    ''' in step with cstField. With addNew False, the caller must already have appended the control.
    ''' </summary>
    Public Sub PreloadField(Optional addNew As Boolean = True)
        On Error Resume Next
        If addNew = True Then
            Dim cstf As New CustomField
            cstField.Add(cstf)
        End If
        Me.Controls.Add(cstField(PreloadFieldCount))

        AddHandler cstField(PreloadFieldCount).AddButton, AddressOf AddButton
        AddHandler cstField(PreloadFieldCount).MoveDown, AddressOf MoveDown
        AddHandler cstField(PreloadFieldCount).MoveUp, AddressOf MoveUp
        AddHandler cstField(PreloadFieldCount).SwapSides, AddressOf SwapSides
        AddHandler cstField(PreloadFieldCount).ClickEdit, AddressOf ClickEdit
        AddHandler cstField(PreloadFieldCount).ClickSave, AddressOf ClickSave
        AddHandler cstField(PreloadFieldCount).ClickSaveSetting, AddressOf ClickSaveSetting
        AddHandler cstField(PreloadFieldCount).UpdateVisibleGroup, AddressOf SUpdateGroup
        AddHandler cstField(PreloadFieldCount).ValueChange, AddressOf ValueChange
        AddHandler cstField(PreloadFieldCount).DeleteClick, AddressOf DeleteClick
        AddHandler cstField(PreloadFieldCount).Activate, AddressOf Activate
        AddHandler cstField(PreloadFieldCount).ShowListEdit, AddressOf ShowListEdit
        AddHandler cstField(PreloadFieldCount).SaveGroup, AddressOf SaveGroup
        AddHandler cstField(PreloadFieldCount).ClickDropDown, AddressOf ClickDropDown
        AddHandler cstField(PreloadFieldCount).UpdateForm, AddressOf UpdateForm
        AddHandler cstField(PreloadFieldCount).RepositionScroll, AddressOf RepositionScroll
        AddHandler cstField(PreloadFieldCount).Enter, AddressOf PressEnter
        AddHandler cstField(PreloadFieldCount).SelectSuburb, AddressOf SelectSuburb

        ' A new control starts hidden, detached (ID -1) and docked to the top until CreateField
        ' activates it.
        cstField(PreloadFieldCount).AutoValidate = AutoValidate.Inherit
        cstField(PreloadFieldCount).Visible = False
        cstField(PreloadFieldCount).ID = -1
        cstField(PreloadFieldCount).Dock = DockStyle.Top
        PreloadFieldCount += 1
    End Sub

    ''' <summary>
    ''' Builds 61 controls (0 To 60) ahead of use, with gNoReset set while they are created.
    ''' </summary>
    Public Sub PreloadFields()
        On Error Resume Next
        PreloadFieldCount = 0
        LogTime("PRELOAD-A")

        gNoReset = True
        For i As Integer = 0 To 60
            PreloadField(True)
        Next

        gNoReset = False

        LogTime("PRELOAD-C")
    End Sub

    ''' <summary>
    ''' Activates pooled control i, growing the pool when i is past its end. The ID is
    ''' Math.Min(FieldCount, ActualCount), so FieldCount 4 and ActualCount 3 give ID 3. Top is one
    ''' ID-field height per slot, so i = 0 sits one height down.
    ''' </summary>
    Private Sub CreateField(ByVal i As Integer, IsLoad As Boolean)
        On Error Resume Next
        If i >= PreloadFieldCount Then PreloadField(True)

        cstField(i).Visible = True

        cstField(i).LoadField()

        cstField(i).Name = "ButtonYes"
        cstField(i).Text = "YES"

        cstField(i).Top = CustomFieldID.Height * (i + 1)

        CustomFieldDate.IsLast = False

        cstField(i).Mode = gEditMode
        If AllowWrite = False Then cstField(i).ValueReadOnly = True

        cstField(i).ID = Math.Min(FieldCount, ActualCount)

        ' When loading, the list's start index is moved to this field's ID. When adding, the new
        ' control takes focus instead.
        If IsLoad = True Then
            DefineSearchIndex(cstField(i).ID, True)
        Else
            cstField(i).Focus()
        End If
        cstField(i).Delete = Val(LoadFieldKey(cstField(i).ID, EnumKey.FieldDelete, "FieldDelete"))

        UpdateFieldDetails(cstField(i))

        nCurrentField = Nothing
        ' glbField_Count becomes i + 1, so creating index 4 records 5 fields.
        If nSaveMode = cDBYes Then UpdateFieldKey(-1, "glbField_Count", Trim(Str(i + 1)))
    End Sub


    ''' <summary>
    ''' Handles a field's add button. It saves the field being edited, creates a field at FieldCount
    ''' on the sender's side, opens it for editing and sets container defaults, then advances both
    ''' counters.
    ''' </summary>
    Private Sub AddButton(ByVal sender As Object)
        On Error Resume Next
        FieldPositionChanged = True
        If IsNothing(nCurrentField) = False Then
            UpdateSettings(nCurrentField)
        End If

        CreateField(FieldCount, False)
        cstField(FieldCount).RightSide = CType(sender, CustomField).RightSide
        If cstField(FieldCount).RightSide Then
            cstField(FieldCount).Parent = btnDummyR.Parent
        Else
            cstField(FieldCount).Parent = btnDummyL.Parent
        End If
        cstField(FieldCount).BringToFront()

        UpdateFieldKey(cstField(FieldCount).ID, "Format", "Alphanumeric")

        cstField(FieldCount).UpdateEditButton(0)
        cstField(FieldCount).UpdateEdit()

        ' The type combo is cleared on both sides of ClickEdit, so whatever ClickEdit loads into
        ' it is discarded before "None" is set.
        CType(Me.Parent, CustomContainer).cmbType.Text = ""
        ClickEdit(cstField(FieldCount), True)
        CType(Me.Parent, CustomContainer).cmbType.Text = ""

        ' The first four fields (FieldCount 0 to 3) are also ticked for the client summary and for
        ' search.
        If FieldCount <= 3 Then
            CType(Me.Parent, CustomContainer).chkClientSummary.Checked = True
            CType(Me.Parent, CustomContainer).chkSearch.Checked = True
        End If
        CType(Me.Parent, CustomContainer).chkClient.Checked = True
        CType(Me.Parent, CustomContainer).cmbType.Text = "None"
        CType(Me.Parent, CustomContainer).cmbFormat.Text = "Alphanumeric"

        FieldCount += 1
        ActualCount += 1

        UpdateGroup()
        ResetSearchIndex()
    End Sub

    Private Sub CustomField1_AddButton() Handles CustomFieldID.AddButton
    End Sub

    Private Sub CustomField1_Load(sender As Object, e As EventArgs) Handles CustomFieldID.Load

    End Sub

    ''' <summary>
    ''' Draws a white border around this control's client rectangle, not the split container's.
    ''' </summary>
    Private Sub SplitContainer1_Panel2_Paint(sender As Object, e As PaintEventArgs) Handles SplitContainer1.Paint
        On Error Resume Next
        ControlPaint.DrawBorder(e.Graphics, Me.ClientRectangle, Color.White, ButtonBorderStyle.Solid)
    End Sub

    Private Sub CustomField1_MouseDown(sender As Object, e As MouseEventArgs) Handles CustomFieldID.MouseDown

    End Sub


End Class
