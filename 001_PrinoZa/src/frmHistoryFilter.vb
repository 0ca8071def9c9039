''' <summary>
''' Lets the user create, edit and delete saved history filters stored in the tfilter table. Load
''' fills the date-mode combo and four checked lists (services, users, resources, outlets) and then
''' lists the saved filter names. btnAdd is a two-state button: the first click opens the editing
''' panel and the second validates the filter and writes it. On save, the date settings and each
''' checked list are packed into "Key=value;;" strings, which btnModify later unpacks through
''' InputGetFromString and SetCheckList, so writer and reader must keep the same keys. nID and
''' nDateType are form state shared by Add, Modify, the combo handler and btnAddDate.
''' </summary>
Public Class frmHistoryFilter
  ''' <summary>
  ''' Id of the filter being edited. Add resets it to 0 and Modify sets it from the loaded row, and
  ''' the save and the duplicate-name check both use it.
  ''' </summary>
  Dim nID As Long
  ''' <summary>
  ''' Date mode 0 to 5, in the same order as the cmbDates items. btnAddDate uses it to choose the
  ''' display format and the two-date limit.
  ''' </summary>
  Dim nDateType As Integer

  Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
    On Error Resume Next
    ' While the caption is "Add", the click only opens the panel and clears nID, so the later save
    ' is not tied to a previously loaded filter.
    If btnAdd.Text = "Add" Then
      pnlMain.Visible = True
      btnOK.Enabled = False
      btnAdd.Text = "Save"
      btnDelete.Enabled = False
      nID = 0
      Exit Sub
    End If

    ' An empty name aborts the save and leaves the panel open with its edits.
    If Len(txtName.Text) = 0 Then
      MsgBox("Please enter Filter Name")
      Exit Sub
    End If

    ' The duplicate-name check skips the filter being saved. nID is 0 after Add and holds the loaded
    ' id after Modify.
    If GetTotal("tfilter WHERE name='" + InputEncrypt(txtName.Text, 1, False) + "' AND id<>" + JStrL(nID), 0, 0, True) > 0 Then
      MsgBox("Filter Name already exists")
      Exit Sub
    End If

    ' The panel closes only after both checks pass.
    pnlMain.Visible = False
    btnOK.Enabled = True
    btnAdd.Text = "Add"

    Dim strDate As String = ""

    InputClear("tfilter")

    ' "None" or any unmatched text leaves nType at 0, and fdate is then saved as an empty string.
    Dim nType As Integer = 0
    If cmbDates.Text = "From fixed Date until Today" Then
      nType = 1
    ElseIf cmbDates.Text = "Days back from Today" Then
      nType = 2
    ElseIf cmbDates.Text = "Start Date until End Date" Then
      nType = 3
    ElseIf cmbDates.Text = "Anniversary of First Resource Date until Today" Then
      nType = 4
    ElseIf cmbDates.Text = "Anniversary of First Service Date until Today" Then
      nType = 5
    End If

    ' Keys are written in the order FilterType, Days, Reset, DateCount, then Date0..DateN-1, each
    ' ending in ";;". Days goes through Val, so non-numeric text is stored as 0.
    If nType > 0 Then
      strDate += "FilterType=" + JStrL(nType) + ";;"
      strDate += "Days=" + JStrL(Val(txtDays.Text)) + ";;"
      If chkReset.Checked Then
        strDate = strDate & "Reset=1;;"
      Else
        strDate = strDate & "Reset=0;;"
      End If
      strDate += "DateCount=" + JStrL(lvDates.Items.Count) + ";;"

      For n = 0 To lvDates.Items.Count - 1
        ' The Tag (yyyy-MM-dd) is stored, not the shown text, because btnModify reads it back with
        ' Date.Parse.
        strDate += "Date" + JStrL(n) + "=" + lvDates.Items(n).Tag + ";;"
      Next
    End If

    InputAdd(JStrL(gEmployeeID), "emp_id", 0, False)
    InputAdd(strDate, "fdate", 1, False)
    ' Only the user list is saved in ExtraData mode, so it stores employee ids instead of display
    ' names. SetCheckList must be called with the same mode.
    InputAdd(GetCheckListString(chkUser, "User", 1), "fuser", 1, False)
    InputAdd(GetCheckListString(chkType, "Service"), "fservice", 1, False)
    InputAdd(GetCheckListString(chkResource, "Resource"), "fresource", 1, False)
    InputAdd(GetCheckListString(chkOutlet, "Outlet"), "outlet", 1, False)

    InputAdd(txtName.Text, "name", 1, False)

    ' After the write, the name list is reloaded so a new or renamed filter appears.
    InputUpdate(nID, False, 0)

    UpdateFilterList()

  End Sub

  Private Sub frmHistoryFilter_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
    On Error Resume Next
    pnlMain.Visible = False
    btnOK.Enabled = True

    cmbDates.Items.Clear()
    cmbDates.Items.Add("None")
    cmbDates.Items.Add("From fixed Date until Today")
    cmbDates.Items.Add("Days back from Today")
    cmbDates.Items.Add("Start Date until End Date")
    cmbDates.Items.Add("Anniversary of First Resource Date until Today")
    cmbDates.Items.Add("Anniversary of First Service Date until Today")
    cmbDates.AutoCompleteMode = AutoCompleteMode.Append
    cmbDates.DropDownStyle = ComboBoxStyle.DropDownList
    cmbDates.AutoCompleteSource = AutoCompleteSource.ListItems
    cmbDates.Text = "None"

    ' In every list, "[ALL]" is added first. GetCheckListString skips index 0 and SetCheckList
    ' falls back to index 0, so it must stay first.
    chkType.Items.Clear()
    chkType.Items.Add("[ALL]")
    chkType.Items.Add("[Message]")
    chkType.Items.Add("[Calendar]")
    chkType.Items.Add("[List]")
    chkType.Items.Add("[Case Note]")
    chkType.Items.Add("[Attached File]")

    ' Service choices are the fixed bracketed entries plus the form names from tform rows whose
    ' type matches the value InputEncrypt gives for "2".
    SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt("2", 2, False) + "' ORDER BY formname", 0, 0, True)
    While slsGetRow(0)
      chkType.Items.Add(InputGet("formname", 2, False, 0))
    End While

    chkType.SetItemChecked(0, True)

    chkUser.Items.Clear()
    chkUser.Items.Add("[ALL]")

    ' Users are added as MyListBoxItem with displayname as text and id in ExtraData. The account
    ' "admin999" is left out.
    SelQuery("SELECT * FROM temployee", 0, 0, True)
    While slsGetRow(0)
      Dim nUserName As String = InputGet("username", 2, False, 0)
      If nUserName <> "admin999" Then
        Dim mItem As New MyListBoxItem
        mItem.Name = InputGet("displayname", 2, False, 0)
        mItem.ExtraData = InputGet("id", 0, False, 0)
        chkUser.Items.Add(mItem)
      End If
    End While

    chkUser.SetItemChecked(0, True)

    chkResource.Items.Clear()
    chkResource.Items.Add("[ALL]")

    SelQuery("SELECT * FROM tresources", 0, 0, True)
    While slsGetRow(0)
      chkResource.Items.Add(InputGet("resourcename", 1, False, 0))
    End While

    chkResource.SetItemChecked(0, True)

    chkOutlet.Items.Clear()

    SelQuery("SELECT * FROM toutlet", 0, 0, True)
    chkOutlet.Items.Add("[ALL]")
    While slsGetRow(0)
      chkOutlet.Items.Add(InputGet("name", 2, False, 0))
    End While

    chkOutlet.SetItemChecked(0, True)

    ' Modify and Delete stay disabled until a filter name is selected.
    btnModify.Enabled = False
    btnDelete.Enabled = False
    btnAdd.Text = "Add"
    UpdateFilterList()
  End Sub

  ''' <summary>
  ''' Delete and Modify look rows up by this displayed name text, not by id.
  ''' </summary>
  Public Sub UpdateFilterList()
    On Error Resume Next
    lstFilters.Items.Clear()
    SelQuery("SELECT * FROM tfilter", 0, 0, True)
    While slsGetRow(0)
      lstFilters.Items.Add(InputGet("name", 1, False, 0))
    End While
  End Sub

  ''' <summary>
  ''' Clear also removes the columns, so the Date column is added again after each clear.
  ''' </summary>
  Public Sub DeleteDateList()
    On Error Resume Next
    With lvDates
      .Clear()
      .View = View.Details
      .FullRowSelect = True
      .GridLines = True
      .Columns.Add("Date", 160)
    End With
  End Sub

  Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click
    On Error Resume Next
    Me.Close()
  End Sub

  ''' <summary>
  ''' Turns the combo text into nDateType and enables only the controls that mode uses. Modes 1 and
  ''' 3 use the date list, modes 2, 4 and 5 use Days, and modes 4 and 5 also use Reset.
  ''' </summary>
  Private Sub cmbDates_SelectedIndexChanged(sender As Object, e As System.EventArgs) _
Handles cmbDates.SelectedIndexChanged
    On Error Resume Next
    If cmbDates.Text = "From fixed Date until Today" Then
      nDateType = 1
    ElseIf cmbDates.Text = "Days back from Today" Then
      nDateType = 2
    ElseIf cmbDates.Text = "Start Date until End Date" Then
      nDateType = 3
    ElseIf cmbDates.Text = "Anniversary of First Resource Date until Today" Then
      nDateType = 4
    ElseIf cmbDates.Text = "Anniversary of First Service Date until Today" Then
      nDateType = 5
    Else
      nDateType = 0
    End If

    ' Mode 3 picks full dates. The other modes show only month and day, which suits the
    ' month-and-day text btnAddDate stores.
    If nDateType = 3 Then
      DateTimePicker1.CustomFormat = ""
      DateTimePicker1.Format = DateTimePickerFormat.Long
    Else
      DateTimePicker1.CustomFormat = "MMMM, d"
      DateTimePicker1.Format = DateTimePickerFormat.Custom
    End If

    If nDateType = 1 Or nDateType = 3 Then
      lvDates.Enabled = True
      btnAddDate.Enabled = True
      btnClearDates.Enabled = True
      DateTimePicker1.Enabled = True
    Else
      lvDates.Enabled = False
      DeleteDateList()
      btnAddDate.Enabled = False
      btnClearDates.Enabled = False
      DateTimePicker1.Enabled = False
    End If

    If nDateType = 2 Or nDateType = 4 Or nDateType = 5 Then
      If nDateType = 4 Or nDateType = 5 Then
        chkReset.Enabled = True
      Else
        chkReset.Enabled = False
        chkReset.Checked = False
      End If
      ' Each mode change resets Days to 365, which overwrites any loaded value.
      txtDays.Text = "365"
      txtDays.Enabled = True
    Else
      txtDays.Enabled = False
      txtDays.Text = ""
      chkReset.Enabled = False
      chkReset.Checked = False
    End If

    If nDateType > 0 Then
      pnlDate.Enabled = True
    Else
      pnlDate.Enabled = False
    End If
  End Sub


  Private Sub btnClearDates_Click(sender As System.Object, e As System.EventArgs) Handles btnClearDates.Click
    On Error Resume Next
    DeleteDateList()
  End Sub

  Private Sub Panel1_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) _
Handles Panel1.Paint

  End Sub

  Private Sub btnAddDate_Click(sender As System.Object, e As System.EventArgs) Handles btnAddDate.Click

    On Error Resume Next

    Dim mItem As New ListViewItem
    DateTimeNow()

    ' The shown text depends on the mode, but the Tag is always the full ISO date.
    If nDateType <> 3 Then
      mItem.Text = Format(DateTimePicker1.Value, "MMMM, d")
      mItem.Tag = Format(DateTimePicker1.Value, "yyyy-MM-dd")
    Else
      mItem.Text = Format(DateTimePicker1.Value, "d")
      mItem.Tag = Format(DateTimePicker1.Value, "yyyy-MM-dd")
    End If

    ' And binds tighter than Or, so this reads as (count < 2 And mode 3) Or mode not 3. In mode 3
    ' a third date is refused: count 2 gives False Or False. Other modes accept any number of
    ' dates.
    If lvDates.Items.Count < 2 And nDateType = 3 Or nDateType <> 3 Then
      lvDates.Items.Add(mItem)
    End If
  End Sub

  ''' <summary>
  ''' Reverses GetCheckListString. It reads NameCount, clears every check, then for each NameX
  ''' strips the outer brackets with Mid and checks items matching by text, or by
  ''' MyListBoxItem.ExtraData when ExtraData is nonzero. For "[Message]", Mid(s, 2, 9 - 2) gives
  ''' "Message". When nothing matches, index 0 ("[ALL]") is checked.
  ''' </summary>
  Sub SetCheckList(ByVal nList As CheckedListBox, ByVal Name As String, ByVal strData As String, _
     Optional ByVal ExtraData As Integer = 0)
    On Error Resume Next
    Dim nNum As Integer = Val(InputGetFromString(strData, Name & "Count"))
    Dim strS As String
    Dim nCount As Integer = 0

    For i As Integer = 0 To nList.Items.Count - 1
      nList.SetItemChecked(i, False)
    Next

    For x As Integer = 0 To nNum - 1
      For i As Integer = 0 To nList.Items.Count - 1
        strS = InputGetFromString(strData, Name + JStrL(x))
        If ExtraData = 0 Then
          If nList.Items(i) = Mid(strS, 2, Len(strS) - 2) Then
            nList.SetItemChecked(i, True)
            nCount += 1
          End If
        Else
          If TypeOf nList.Items(i) Is MyListBoxItem AndAlso nList.Items(i).ExtraData = Mid(strS, 2, Len(strS) - 2) Then
            nList.SetItemChecked(i, True)
            nCount += 1
          End If
        End If
      Next
    Next

    If nCount = 0 Then
      nList.SetItemChecked(0, True)
    End If
  End Sub

  ''' <summary>
  ''' Walks the items from index 1 and writes checked ones as NameN=[value];;, numbering them from 0
  ''' in check order, then prefixes NameCount. If only "[ALL]" or nothing is checked, the result is
  ''' "[ALL]=1;;" with no Count key.
  ''' </summary>
  Function GetCheckListString(ByVal nList As CheckedListBox, ByVal Name As String, Optional ByVal ExtraData As Integer = 0)
    On Error Resume Next
    Dim strData As String = ""
    Dim nCount As Integer = 0
    For n = 1 To nList.Items.Count - 1
      If ExtraData = 0 Then
        If nList.GetItemChecked(n) = True Then
          strData += Name + JStrL(nCount) + "=[" + nList.Items(n) + "];;"
          nCount += 1
        End If
      Else
        If nList.GetItemChecked(n) = True Then
          strData += Name + JStrL(nCount) + "=[" + nList.Items(n).ExtraData + "];;"
          nCount += 1
        End If
      End If
    Next

    If nCount = 0 Then
      Return "[ALL]=1;;"
    Else
      strData = Name + "Count=" + JStrL(nCount) + ";;" + strData
    End If
    Return strData
  End Function

  Private Sub chkType_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) _
Handles chkType.ItemCheck
    On Error Resume Next
    ' ItemCheck fires before the check changes, so e.NewValue carries the pending state to
    ' SelectAllList. The other three lists do the same.
    SelectAllList(e.Index, e.NewValue, chkType)
  End Sub

  Private Sub chkUser_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) _
Handles chkUser.ItemCheck
    On Error Resume Next
    SelectAllList(e.Index, e.NewValue, chkUser)
  End Sub

  Private Sub chkResource_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) _
Handles chkResource.ItemCheck
    On Error Resume Next
    SelectAllList(e.Index, e.NewValue, chkResource)
  End Sub

  Private Sub chkOutlet_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) _
Handles chkOutlet.ItemCheck
    On Error Resume Next
    SelectAllList(e.Index, e.NewValue, chkOutlet)
  End Sub

  Private Sub lstFilters_SelectedIndexChanged(sender As Object, e As System.EventArgs) _
Handles lstFilters.SelectedIndexChanged
    ' Selecting any filter closes the editing panel and drops unsaved edits. The loop only tests
    ' whether something is selected.
    On Error Resume Next
    Dim aAppt As ListBox.SelectedIndexCollection = lstFilters.SelectedIndices
    Dim aIdx As Integer
    btnModify.Enabled = False
    btnDelete.Enabled = False
    For Each aIdx In aAppt
      pnlMain.Visible = False
      btnAdd.Text = "Add"
      btnOK.Enabled = True
      btnModify.Enabled = True
      btnDelete.Enabled = True
    Next aIdx
  End Sub

  Private Sub btnDelete_Click(sender As System.Object, e As System.EventArgs) _
Handles btnDelete.Click
    On Error Resume Next
    Dim aAppt As ListBox.SelectedIndexCollection = lstFilters.SelectedIndices
    Dim aIdx As Integer
    ' Only the first selected filter is deleted, matched by its encrypted name.
    For Each aIdx In aAppt
      ExeQuery("DELETE FROM tfilter WHERE name='" + InputEncrypt(lstFilters.Items(aIdx), 1, False) + "'", 0)
      btnModify.Enabled = False
      btnDelete.Enabled = False
      UpdateFilterList()
      Exit For
    Next aIdx
  End Sub

  Private Sub btnModify_Click(sender As System.Object, e As System.EventArgs) _
Handles btnModify.Click
    On Error Resume Next
    Dim aAppt As ListBox.SelectedIndexCollection = lstFilters.SelectedIndices
    Dim aIdx As Integer
    ' Loads only the first selected filter and opens the panel in Save mode.
    For Each aIdx In aAppt
      pnlMain.Visible = True
      btnOK.Enabled = False
      btnAdd.Text = "Save"
      btnDelete.Enabled = False
      btnAdd.Enabled = True
      btnModify.Enabled = False

      SelQuery("SELECT * FROM tfilter WHERE name='" + InputEncrypt(lstFilters.Items(aIdx), 1, False) + "'", 0, 0, True)
      While slsGetRow(0)
        nID = Val(InputGet("id", 0, False, 0))
        Dim strF As String = InputGet("fdate", 1, False, 0)
        ' A missing fdate becomes "", so its keys read as absent and the mode falls to 0.
        If IsNothing(strF) Then
          strF = ""
        End If


        Dim nNum As Integer = Val(InputGetFromString(strF, "DateCount"))

        ' The list is emptied before loading so dates from a previously viewed filter are not
        ' kept.
        lvDates.Items.Clear()
        nDateType = Val(InputGetFromString(strF, "FilterType"))
        ' Setting the text selects the item at that index (the Load order) and runs
        ' cmbDates_SelectedIndexChanged. That resets Days and may clear the date list, so Days and
        ' Reset are read after this line.
        cmbDates.Text = cmbDates.Items(nDateType)
        txtDays.Text = InputGetFromString(strF, "Days")

        If InputGetFromString(strF, "Reset") = "1" Then
          chkReset.Checked = True
        Else
          chkReset.Checked = False
        End If

        For n = 0 To nNum - 1
          lvDates.Items.Add("")

          ' Each stored date goes through the picker so its text matches the format btnAddDate
          ' would produce.
          DateTimePicker1.Value = Date.Parse(InputGetFromString(strF, "Date" + JStrL(n)))
          If nDateType <> 3 Then
            lvDates.Items(lvDates.Items.Count - 1).Text = Format(DateTimePicker1.Value, "MMMM, d")
            lvDates.Items(lvDates.Items.Count - 1).Tag = Format(DateTimePicker1.Value, "yyyy-MM-dd")
          Else
            lvDates.Items(lvDates.Items.Count - 1).Text = Format(DateTimePicker1.Value, "d")
            lvDates.Items(lvDates.Items.Count - 1).Tag = Format(DateTimePicker1.Value, "yyyy-MM-dd")
          End If
        Next

        ' Users are matched by id (mode 1) because that is how btnAdd saved them.
        SetCheckList(chkUser, "User", InputGet("fuser", 1, False, 0), 1)
        SetCheckList(chkType, "Service", InputGet("fservice", 1, False, 0))
        SetCheckList(chkResource, "Resource", InputGet("fresource", 1, False, 0))
        SetCheckList(chkOutlet, "Outlet", InputGet("outlet", 1, False, 0))
        ' The name is loaded with nID set, so saving under the same name passes the duplicate
        ' check.
        txtName.Text = InputGet("name", 1, False, 0)
      End While

      Exit For
    Next aIdx
  End Sub

  Private Sub chkOutlet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkOutlet.SelectedIndexChanged

  End Sub

  Private Sub chkUser_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkUser.SelectedIndexChanged

  End Sub

  Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
    On Error Resume Next
    LaunchHelp("h_clientpanel.html#historyfilter", "")
  End Sub
End Class
