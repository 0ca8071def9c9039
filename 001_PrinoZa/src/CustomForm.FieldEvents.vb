' Handles the editing events for the form's custom fields. It loads drop-down lists from stored
' field keys, opens and saves the list editor, deletes or deactivates fields, records default
' values and selects a field for editing. Most methods read and write per-field settings through
' LoadFieldKey and UpdateFieldKey, keyed by the field's ID. Several methods drive controls on the
' parent, cast to CustomContainer. Shared state ties them together: ShowListEdit sets
' mLastDropDownListID for LoadDropDownList, and ClickEdit sets nCurrentField, which DeleteClick
' clears. Each method starts with On Error Resume Next, so a failing step is skipped and the
' following steps still run.
Partial Public Class CustomForm
    Inherits System.Windows.Forms.UserControl

    Public Sub LoadDropDownCombo(ByVal sender As CustomField)
        On Error Resume Next
        sender.cmbEdit.Items.Clear()
        sender.CheckedListBox1.Items.Clear()
        sender.cmbEdit.Text = ""
        Dim nLoad As String
        Dim nCount As Long
        ' The stored count drives the loop. With a count of 3, the entries stored under indexes 0,
        ' 1 and 2 are added to both lists. A count of 0 leaves both lists empty after the clears
        ' above.
        nCount = LoadFieldKey(sender.ID, 38117, "DL_Count", -1)

        For v = 0 To nCount - 1
            nLoad = LoadFieldKey(sender.ID, 8918, "DL_", v)
            sender.cmbEdit.Items.Add(nLoad)
            sender.CheckedListBox1.Items.Add(nLoad)
            sender.cmbEdit.SelectionStart = 0
            sender.cmbEdit.SelectionLength = 0
        Next
    End Sub

    Public Sub LoadDropDownList()
        On Error Resume Next
        ' The container's list is reset before refilling, so entries from the field edited before
        ' do not stay in it.
        CType(Me.Parent, CustomContainer).RestDropDownList()
        Dim nLoad As String
        Dim nCount As Long
        ' Reads the list of the field held in mLastDropDownListID, which ShowListEdit sets before
        ' calling this method, rather than a field passed in.
        nCount = LoadFieldKey(mLastDropDownListID, 38117, "DL_Count", -1)

        For v = 0 To nCount - 1
            Dim item As New ListViewItem
            nLoad = LoadFieldKey(mLastDropDownListID, 8918, "DL_", v)
            item.Text = nLoad
            item.SubItems.Add("X")
            CType(Me.Parent, CustomContainer).lvDropDown.Items.Add(item)
        Next
        ' A trailing "[ADD TO LIST]" row, tinted pale green, is appended after the stored entries.
        ' The list therefore always holds one more row than the stored count.
        CType(Me.Parent, CustomContainer).lvDropDown.Items.Add("[ADD TO LIST]")
        CType(Me.Parent, CustomContainer).lvDropDown.Items.Item(CType(Me.Parent, CustomContainer).lvDropDown.Items.Count - 1).BackColor = Color.PaleGreen
    End Sub

    Public Sub ShowListEdit(ByVal sender As CustomField)
        On Error Resume Next
        ' The editor opens when it is hidden or when a different field asks for it. A second call
        ' from the same field while the editor is visible saves the list and updates the group
        ' instead, so repeated clicks act as a toggle.
        If CType(Me.Parent, CustomContainer).lvDropDown.Visible = False Or mLastDropDownListID <> sender.ID Then
            mLastDropDownListID = sender.ID
            LoadDropDownList()
            CurrentPosPanel2 = sender.Top + sender.cmbEdit.Bottom
            CurrentPosPanel = CurrentPosPanel2
            If sender.RightSide = False Then
                CType(Me.Parent, CustomContainer).lvDropDown.Left = sender.cmbEdit.Left
            Else
                ' For a right-side field, the left offset of its SplitterPanel is added, so the
                ' list lines up under the combo box in the container's coordinates.
                CType(Me.Parent, CustomContainer).lvDropDown.Left = CType(sender.Parent, SplitterPanel).Left + sender.cmbEdit.Left
            End If
            CType(Me.Parent, CustomContainer).lvDropDown.Width = 330
            CType(Me.Parent, CustomContainer).lvDropDown.Visible = True
            CType(Me.Parent, CustomContainer).Reposition(True)
        Else
            SaveDropDownList()
            UpdateGroup()
        End If
    End Sub

    Public Sub Activate(ByVal sender As Object)
        On Error Resume Next
        ' Writing "0" clears the delete state that DeleteClick stores as 1 or 2.
        UpdateFieldKey(sender.ID, "FieldDelete", "0", False)
    End Sub

    Public Sub DeleteClick(ByVal sender As Object)
        On Error Resume Next
        If frmCustomForm.DeletePermitted = False Then
            frmCustomForm.DeletePermitted = True
        End If
        Dim tExisted As Boolean
        Dim tColExisted As Boolean
        Dim tNotDefault As Boolean
        Dim Cancel As Int32

        ' Cancel starts at 0. A missing table or column sets it to 2, which skips every prompt and
        ' marks the field for deletion directly.
        tExisted = CheckTableExsists(nIDCode, 0)
        If tExisted = False Then
            Cancel = 2
        End If
        tColExisted = CBool(ColumnNameExists(nIDCode, LoadFieldKey(sender.ID, 65172, "FieldName", -1)))
        If tColExisted = False Then
            Cancel = 2
        End If

        If Cancel = 0 Then
            ' A field flagged Default can only be deactivated (Cancel 1) or left unchanged.
            If LoadFieldKey(sender.ID, 47264, "Default", -1) = True Then
                tNotDefault = True
            End If
            If tNotDefault = True Then
                If MsgBox("This field cannot be deleted. Do you want to deactivate Instead?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then Cancel = 1
            Else
                ' Yes here deactivates the field. No leads to a second prompt, where Yes sets 2
                ' for deletion and No leaves 0.
                If MsgBox("WARNING! Deleting this field will result in loss of data which can NOT be reversed. Do you want to deactivate this field instead?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Cancel = 1
                ElseIf MsgBox("Are you sure you want to DELETE this field?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Cancel = 2
                End If
            End If
        End If
        ' The outcome is stored as text: 0 keeps the field, 1 deactivates it and 2 deletes it.
        UpdateFieldKey(sender.ID, "FieldDelete", JStrL(Cancel), False)

        If Cancel > 0 Then
            nCurrentField = Nothing
            CType(Me.Parent, CustomContainer).pnlSettings.Visible = False
            sender.Delete = Cancel
            ' When deactivated fields are not shown, a deactivated or deleted field is hidden at
            ' once and the group layout is redone.
            If nShowDeactivated = False Then
                sender.Visible = False
                UpdateGroup()
            End If
        End If
    End Sub

    Public Sub ValueChange(ByVal sender As Object)
        On Error Resume Next
        ' Changes made while loading are ignored, so filling the controls does not rewrite
        ' defaults or totals.
        If IsLoading = True Then Exit Sub
        If sender.Type = "Date" Then
            Dim nForm As String = LoadFieldKey(sender.ID, 60411, "Format", -1)
            ' Any stored format other than Time or Date is replaced with Date.
            If nForm <> "Time" And nForm <> "Date" Then
                UpdateFieldKey(sender.ID, "Format", "Date", False)
            End If
        End If
        If gEditMode = 1 Then
            If sender.Type = "Drop Down Menu" Then
                Dim nValue As String = ""
                ' In edit mode 1, a drop-down field's default is its first stored list entry, or
                ' its typed text when the list is empty.
                If Val(LoadFieldKey(sender.ID, 38117, "DL_Count", -1)) > 0 Then
                    nValue = LoadFieldKey(sender.ID, 8918, "DL_", 0)
                Else
                    nValue = sender.txtEdit.Text
                End If
                UpdateFieldKey(sender.ID, "DefaultFieldValue", nValue, False)
            Else
                UpdateFieldKey(sender.ID, "DefaultFieldValue", sender.GetValue(0, "", Nothing), False)
            End If
        End If
        CalcTotals()
        ' Grid totals are recalculated only in edit mode 0.
        If gEditMode = 0 Then CalcGridTotals(-1)
    End Sub

    Public Sub ClickEdit(ByVal sender As Object, Optional ByVal NoLoad As Boolean = False)
        On Error Resume Next
        ' The list editor and the settings of the previously selected field are saved before
        ' nCurrentField moves to the new sender.
        SaveDropDownList()
        If Not IsNothing(nCurrentField) Then UpdateSettings(nCurrentField)
        Dim nIndex As Integer
        Dim centerChild As Integer
        nIndex = sender.Parent.Controls.GetChildIndex(sender)
        nCurrentField = sender

        UpdateSettingsPanel()

        For v = 0 To FieldCount - 1
            ' Every field on the other side is put in edit state. So is every field on the same
            ' side whose child index differs from the sender's, which leaves the sender itself
            ' out.
            If sender.RightSide <> cstField(v).RightSide Then cstField(v).IsEdit = True : GoTo GoNext
            centerChild = sender.Parent.Controls.GetChildIndex(cstField(v))
            If nIndex <> centerChild Then cstField(v).IsEdit = True
GoNext:
        Next
        ' A new field (NoLoad) has no settings to load, but its formula is still saved on it.
        CurrentField = LoadFieldKey(sender.ID, 65172, "FieldName", -1)
        CurrentFieldID = sender.ID
        If NoLoad = False Then LoadSetting(sender)
    End Sub

    Private Sub SplitContainer1_Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Paint
        On Error Resume Next
        ' Draws a solid white border around the whole client rectangle of the control.
        ControlPaint.DrawBorder(e.Graphics, ClientRectangle, Color.White, ButtonBorderStyle.Solid)
    End Sub
    Private Sub CustomField1_AddButton(ByVal sender As Object) Handles CustomFieldID.AddButton

    End Sub

    Public Sub DeleteServiceRecord()
        On Error Resume Next
        ' Rows are removed only in edit mode 0, with form type 2 and createdGroup set. The service
        ' record goes first, then the rows of the nIDCode table that carry the same group ID.
        If gEditMode = 0 And FormType = 2 And createdGroup = True Then
            ExeQuery("DELETE FROM tgservice WHERE id='" + JStrL(GroupID) + "'", 0)
            ExeQuery("DELETE FROM " + nIDCode + " WHERE group_id='" + JStrL(GroupID) + "'", 0)
        End If
    End Sub

    Public Function GetFieldFormatType(ByVal type As String)
        On Error Resume Next
        Dim nCount As Long
        ' Scans the global field list and returns the trimmed name of the first entry whose FType
        ' equals type. It returns an empty string when nothing matches or the count is 0.
        nCount = LoadFieldKey(-1, 21230, "glbField_Count", -1)
        For v = 0 To nCount - 1
            If LoadFieldKey(v, 4580, "FType", -1) = type Then
                Return Trim(LoadFieldKey(v, 65172, "FieldName", -1))
            End If
        Next
        Return ""
    End Function
End Class
