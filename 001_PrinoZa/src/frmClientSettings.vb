''' <summary>
''' Keeps a list of client types in CustomForm1's field-key store and lets the user pick which form
''' field serves as each type's ID. Each type is stored as three keys ending in its position i, plus
''' a count key. UpdateList rebuilds nClientType and the checked list from those keys, so a list
''' index equals that entry's i. On load, the available fields are read into nFieldList. Its label
''' and code pairs let FindFieldIDCode and FindIDCodeName translate in either direction. Creating,
''' deleting and changing an ID field each write to the store first, then reload or update the
''' cached list.
''' </summary>
Public Class frmClientSettings

    ''' <summary>
    ''' Number of stored types as last read by UpdateList; it bounds that method's reload loop.
    ''' </summary>
    Private Count As Integer
    Structure ClientType
        Dim i As Integer
        Dim ID As Integer
        Dim Name As String
        Dim IDField As String
    End Structure
    ''' <summary>
    ''' Cached copy of the stored types, in the same order as chkClientType's items, so a selected
    ''' index points straight at its entry.
    ''' </summary>
    Private nClientType As New List(Of ClientType)

    Structure TmpField
        Dim Label As String
        Dim IDCode As String
    End Structure
    ''' <summary>
    ''' Label and field-name pairs read on load; labels fill cmbIDField, while the codes are what
    ''' gets stored.
    ''' </summary>
    Private nFieldList As New List(Of TmpField)

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        On Error Resume Next

        Dim i As Integer

        ' The text box is kept upper-case by its TextChanged handler, so this compares against the
        ' same case as the stored names.
        For i = 0 To nClientType.Count - 1
            If nClientType(i).Name = txtClientType.Text Then
                MsgBox("Name already exists.")
                Exit Sub
            End If
        Next

        Dim TC As New ClientType

        TC.Name = UCase(txtClientType.Text)
        ' The three built-in names get fixed IDs 1 to 3; any other name gets 100 plus the current
        ' count, raised above any existing ID, so with two existing types the new one gets at least 102.
        If TC.Name = "CLIENT" Then
            TC.ID = 1
        ElseIf TC.Name = "ORGANIZATION" Then
            TC.ID = 2
        ElseIf TC.Name = "EMPLOYEE" Then
            TC.ID = 3
        Else
            TC.ID = 100 + nClientType.Count
            For i = 0 To nClientType.Count - 1
                If nClientType(i).ID >= TC.ID Then TC.ID = nClientType(i).ID + 1
            Next
        End If
        ' The new type takes the next free position; with three types stored it is saved under
        ' suffix 3 and the count becomes 4.
        TC.i = nClientType.Count
        TC.IDField = ""

        SaveClientType(TC)

        ' The count is raised only after the keys are saved, so the reload below finds the new
        ' entry.
        frmCustomForm.CustomContainer1.CustomForm1.UpdateFieldKey(-1, "glbClientType_Count", JStrL(nClientType.Count + 1), 0)

        UpdateList()

    End Sub

    ''' <summary>
    ''' Writes one type's three keys under suffix ct.i, replacing whatever was stored at that
    ''' position. Creating, renumbering and ID-field edits all save through here.
    ''' </summary>
    Public Sub SaveClientType(ct As ClientType)
        On Error Resume Next

        frmCustomForm.CustomContainer1.CustomForm1.UpdateFieldKey(-1, "glbClientTypeName" + JStrL(ct.i), ct.Name, 0)
        frmCustomForm.CustomContainer1.CustomForm1.UpdateFieldKey(-1, "glbClientTypeIDField" + JStrL(ct.i), ct.IDField, 0)
        frmCustomForm.CustomContainer1.CustomForm1.UpdateFieldKey(-1, "glbClientTypeID" + JStrL(ct.i), JStrL(ct.ID), 0)

    End Sub

    Public Sub UpdateList()
        On Error Resume Next

        Count = Val(frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(-1, 31851, "glbClientType_Count", -1))
        chkClientType.Items.Clear()
        ' Both are cleared so they are rebuilt in step with the stored keys.
        nClientType.Clear()
        Dim i As Integer, nCT As ClientType


        For i = 0 To Count - 1
            nCT = New ClientType
            nCT.i = i
            nCT.Name = frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(-1, 0, "glbClientTypeName" + JStrL(i), -1)
            nCT.ID = frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(-1, 0, "glbClientTypeID" + JStrL(i), -1)
            nCT.IDField = frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(-1, 0, "glbClientTypeIDField" + JStrL(i), -1)

            nClientType.Add(nCT)

            chkClientType.Items.Add(nCT.Name)
        Next

    End Sub

    Private Sub frmClientSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim nTotal, i As Integer
        Dim nField As TmpField

        cmbIDField.Items.Clear()
        cmbIDField.Text = ""
        nFieldList.Clear()

        nTotal = Val(frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(-1, 21230, "glbField_Count", -1))

        ' Position i is passed as the first argument here, unlike the -1 used for the client-type
        ' keys.
        For i = 0 To nTotal - 1
            nField = New TmpField
            nField.Label = frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(i, 23645, "LabelName", -1)
            nField.IDCode = frmCustomForm.CustomContainer1.CustomForm1.LoadFieldKey(i, 65172, "FieldName", -1)
            nFieldList.Add(nField)
            cmbIDField.Items.Add(nField.Label)
        Next
        cmbIDField.AutoCompleteMode = AutoCompleteMode.Append
        ' DropDownList limits the choice to loaded labels, so FindFieldIDCode finds a code for any
        ' picked item.
        cmbIDField.DropDownStyle = ComboBoxStyle.DropDownList
        cmbIDField.AutoCompleteSource = AutoCompleteSource.ListItems

        UpdateList()
    End Sub

    Private Sub txtClientType_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtClientType.TextChanged
        On Error Resume Next
        ' Setting Text moves the caret, so its position is saved and put back to let typing go on
        ' in place.
        Dim nPos As Integer = sender.SelectionStart
        txtClientType.Text = UCase(txtClientType.Text)
        sender.SelectionStart = nPos
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        On Error Resume Next
        If chkClientType.SelectedIndex = -1 Then Exit Sub

        Dim i As Integer, nCT As ClientType

        ' The highest-numbered keys are removed and the count lowered, then the remaining entries
        ' are rewritten under suffixes 0 to n-1. Deleting index 1 of four moves entries 2 and 3
        ' down to 1 and 2, and suffix 3 is gone.
        frmCustomForm.CustomContainer1.CustomForm1.DeleteFieldKey(-1, "glbClientTypeName" + JStrL(nClientType.Count - 1))
        frmCustomForm.CustomContainer1.CustomForm1.DeleteFieldKey(-1, "glbClientTypeIDField" + JStrL(nClientType.Count - 1))
        frmCustomForm.CustomContainer1.CustomForm1.DeleteFieldKey(-1, "glbClientTypeID" + JStrL(nClientType.Count - 1))

        frmCustomForm.CustomContainer1.CustomForm1.UpdateFieldKey(-1, "glbClientType_Count", JStrL(nClientType.Count - 1), 0)

        nClientType.RemoveAt(chkClientType.SelectedIndex)

        For i = 0 To nClientType.Count - 1
            nCT = nClientType(i)
            ' Reading a structure from the list gives a copy, so the renumbered copy is what gets
            ' saved.
            nCT.i = i
            SaveClientType(nCT)
        Next

        UpdateList()

    End Sub

    Private Sub chkClientType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClientType.Click

    End Sub

    Private Sub chkClientType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkClientType.SelectedIndexChanged
        On Error Resume Next
        If chkClientType.SelectedIndex = -1 Then
            btnDelete.Enabled = False
        Else
            btnDelete.Enabled = True
            ' Shows the label whose code matches the stored ID field, or blank when none does.
            cmbIDField.Text = FindIDCodeName(nClientType(chkClientType.SelectedIndex).IDField)
        End If
    End Sub

    ''' <summary>
    ''' Linear search by label that returns its field code, or an empty string when no label
    ''' matches.
    ''' </summary>
    Public Function FindFieldIDCode(Name As String)
        On Error Resume Next
        Dim i As Integer

        For i = 0 To nFieldList.Count - 1
            If Name = nFieldList(i).Label Then Return nFieldList(i).IDCode
        Next

        Return ""
    End Function
    ''' <summary>
    ''' Reverse of FindFieldIDCode: it maps a stored field code back to its label.
    ''' </summary>
    Public Function FindIDCodeName(Name As String)
        On Error Resume Next
        Dim i As Integer

        For i = 0 To nFieldList.Count - 1
            If Name = nFieldList(i).IDCode Then Return nFieldList(i).Label
        Next

        Return ""
    End Function

    Public Sub UpdateIDField()
        On Error Resume Next

        If chkClientType.SelectedIndex = -1 Then Exit Sub

        Dim nCT As ClientType
        ' The entry is a structure, so it is copied, changed, written back to the list and then
        ' saved.
        nCT = nClientType(chkClientType.SelectedIndex)
        nCT.IDField = FindFieldIDCode(cmbIDField.Text)
        nClientType(chkClientType.SelectedIndex) = nCT

        SaveClientType(nCT)
    End Sub
    ''' <summary>
    ''' Click and SelectedIndexChanged both call UpdateIDField, so one choice can save the same
    ''' value twice.
    ''' </summary>
    Private Sub cmbIDField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIDField.Click
        On Error Resume Next

        UpdateIDField()
    End Sub

    Private Sub cmbIDField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIDField.SelectedIndexChanged
        On Error Resume Next

        UpdateIDField()
    End Sub

    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        On Error Resume Next
        Me.Close()

    End Sub
End Class
