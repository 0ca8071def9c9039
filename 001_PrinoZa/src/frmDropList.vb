''' <summary>
''' Keeps a per-category list of entries in the tdlist table, chosen by ListID, and pushes changes
''' back to a drop-down on another form. On load, UpdateList fills the ListView with this list's
''' rows, storing each row id in the item's Tag. If the list is empty, the table is seeded from the
''' items already in the matching drop-down. Add and Delete change tdlist and then call UpdateList,
''' which rebuilds the view and calls UpdateDropDown to refresh the matching control. ListID must be
''' set before the form loads, because both Load and every query read it.
''' </summary>
Public Class frmDropList

    'Loads form with list_id
    Public ListID As Integer
    ''' <summary>
    ''' Set from GetIDSelected on each selection change, where -1 means no row; btnDelete deletes by
    ''' this id.
    ''' </summary>
    Public IDSelected As Long
    ''' <summary>
    ''' True only while Load runs, so the UpdateDropDown call at the end of UpdateList does nothing
    ''' during loading.
    ''' </summary>
    Private Loading As Boolean
    Public Sub UpdateList()

        Dim lstufoItem As ListViewItem

        ' Clear removes the columns as well as the items, so the single column is added again on
        ' every rebuild.
        ListView1.Clear()
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        ListView1.GridLines = True
        ListView1.Columns.Add("List Item", 250)
        SelQuery("SELECT * FROM tdlist WHERE list_id='" & JStrL(ListID) & "'", 0, 0, True)

        While slsGetRow(0)

            lstufoItem = New ListViewItem
            lstufoItem.Text = InputGet("list_item", 1, False, 0)
            ' The row id kept in Tag is what GetIDSelected later reads back; Val gives 0 for text
            ' that is not numeric.
            lstufoItem.Tag = Val(InputGet("id", 0, False, 0))
            ListView1.Items.Add(lstufoItem)

        End While

        UpdateDropDown()

    End Sub

    Private Sub frmDropList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim luRows As Integer
        Dim luNewRow As Long
        Dim lstufoItem As ListViewItem

        Loading = True
        Call UpdateList()

        ' An empty list is seeded from the current items of the drop-down that matches ListID (1
        ' service description, 2 calendar subject, 3 link description, 4 note title), with the
        ' value InputUpdate returns kept as each item's Tag.
        If ListView1.Items.Count = 0 Then
            'Add items not in database

            If ListID = 1 Then
                'Add service description
                For luRows = 0 To frmCustomForm.txtDescription.Items.Count - 1
                    InputClear("tdlist")
                    InputAdd(frmCustomForm.txtDescription.Items(luRows), "list_item", 1, False)
                    InputAdd(JStrL(ListID), "list_id", 0, False)
                    luNewRow = InputUpdate(0, False, 0)
                    lstufoItem = New ListViewItem
                    lstufoItem.Text = frmCustomForm.txtDescription.Items(luRows)
                    lstufoItem.Tag = luNewRow
                    ListView1.Items.Add(lstufoItem)
                Next luRows
            ElseIf ListID = 2 Then
                'Add event subject
                For luRows = 0 To frmCalendar.cmbSubject.Items.Count - 1
                    InputClear("tdlist")
                    InputAdd(frmCalendar.cmbSubject.Items(luRows), "list_item", 1, False)
                    InputAdd(JStrL(ListID), "list_id", 0, False)
                    luNewRow = InputUpdate(0, False, 0)
                    lstufoItem = New ListViewItem
                    lstufoItem.Text = frmCalendar.cmbSubject.Items(luRows)
                    lstufoItem.Tag = luNewRow
                    ListView1.Items.Add(lstufoItem)
                Next luRows
            ElseIf ListID = 3 Then
                'Add link description
                For luRows = 0 To frmLinkDetails.txtDescription.Items.Count - 1
                    InputClear("tdlist")
                    InputAdd(frmLinkDetails.txtDescription.Items(luRows), "list_item", 1, False)
                    InputAdd(JStrL(ListID), "list_id", 0, False)
                    luNewRow = InputUpdate(0, False, 0)
                    lstufoItem = New ListViewItem
                    lstufoItem.Text = frmLinkDetails.txtDescription.Items(luRows)
                    lstufoItem.Tag = luNewRow
                    ListView1.Items.Add(lstufoItem)
                Next luRows
            ElseIf ListID = 4 Then
                'Add note title
                For luRows = 0 To frmNote.cmbNoteTitle.Items.Count - 1
                    InputClear("tdlist")
                    InputAdd(frmNote.cmbNoteTitle.Items(luRows), "list_item", 1, False)
                    InputAdd(JStrL(ListID), "list_id", 0, False)
                    luNewRow = InputUpdate(0, False, 0)
                    lstufoItem = New ListViewItem
                    lstufoItem.Text = frmNote.cmbNoteTitle.Items(luRows)
                    lstufoItem.Tag = luNewRow
                    ListView1.Items.Add(lstufoItem)
                Next luRows

            End If


        End If
        ' Reset only after seeding, so the other form's drop-down is not refreshed for the rows
        ' just added.
        Loading = False
    End Sub

    Public Sub UpdateDropDown()

        If Loading = False Then

            ' A ListID outside 1 to 4 refreshes nothing; list 3 goes through
            ' frmLinkDetails.UpdateDescription rather than AutoFill.
            If ListID = 1 Then
                AutoFill(frmCustomForm.txtDescription, "tgservice", "description", 1)
            ElseIf ListID = 2 Then
                AutoFill(frmCalendar.cmbSubject, "tcalitem", "subject", 1)
            ElseIf ListID = 3 Then
                Call frmLinkDetails.UpdateDescription()
            ElseIf ListID = 4 Then
                AutoFill(frmNote.cmbNoteTitle, "tcasenote", "title", 1)
            End If
        End If
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click

        ' Empty text is ignored. The count compares the stored list_item with the text as
        ' InputEncrypt returns it, so a duplicate in this list is skipped without a message and
        ' the text box keeps its text.
        If Len(txtListItem.Text) <> 0 Then
            If GetTotal("tdlist WHERE list_item='" & InputEncrypt(txtListItem.Text, 1, False) & "' AND list_id='" & JStrL(ListID) & "'", 0, 0, True) = 0 Then
                InputClear("tdlist")
                InputAdd(txtListItem.Text, "list_item", 1, False)
                InputAdd(JStrL(ListID), "list_id", 0, False)
                InputUpdate(0, False, 0)
                UpdateList()
                txtListItem.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' No return type is declared, so the result is an Object. It is -1 when nothing is selected;
    ''' with several rows selected, the loop leaves the id of the last one.
    ''' </summary>
    Public Function GetIDSelected()
        'Return ID for selected item on listview

        Dim luIDSelected As Long = -1
        Dim lnuListIndex As Object

        For Each lnuListIndex In ListView1.SelectedIndices

            luIDSelected = Val(ListView1.Items.Item(lnuListIndex).Tag)

        Next lnuListIndex

        Return luIDSelected

    End Function

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        ' After the delete, UpdateList rebuilds the view, which drops the old selection, so the
        ' button stays disabled until a row is chosen again.
        If IDSelected >= 0 Then
            ExeQuery("DELETE FROM tdlist WHERE id='" & JStrL(IDSelected) & "'", 0)

            'Disable button
            btnDelete.Enabled = False

            'Update list
            UpdateList()
        End If

    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged

        IDSelected = GetIDSelected()

        ' The button is only enabled here, once a selection yields an id of 0 or more.
        If IDSelected >= 0 Then btnDelete.Enabled = True

    End Sub

    Private Sub txtListItem_TextChanged(sender As Object, e As EventArgs) Handles txtListItem.TextChanged

        NameFormatField(txtListItem)

    End Sub
End Class
