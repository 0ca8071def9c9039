''' <summary>
''' Clones the records shown in Table View's service grid to the date in DateTimePicker1, for every
''' client or only for the clients ticked in chkClients. On load, the list gets an [ALL] item and
''' then one line for each distinct client id found in grid column 2, read from tclientdetails. On
''' OK, each case id in column 0 whose row date differs from the chosen date gets a fresh id, and
''' its tgservice record is copied under that id. Then every grid row of a selected client is read
''' from frmEditMode.ServiceIDCode, and the rows of those cases are saved under the new case with
''' their form fields and a new session id. The ItemCheck handler keeps [ALL] and the single clients
''' apart.
''' </summary>
Public Class frmCloneRecords

    Private Sub frmCloneRecords_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        chkClients.Items.Clear()

        Dim ListCaseID As List(Of Long) = New List(Of Long)
        Dim CaseID As Long
        Dim TempQuery As String = ""


        ' Column 2 holds the row's client id, and duplicates are skipped so each client is listed
        ' once.
        For i = 0 To frmEditMode.DataGridView2.RowCount - 1
            CaseID = Val(frmEditMode.DataGridView2.Rows(i).Cells(2).Value)
            If ListCaseID.Contains(CaseID) = False Then
                ListCaseID.Add(CaseID)
            End If
        Next

        For i = 0 To ListCaseID.Count - 1
            ' With ids 7 and 9 this builds "id='7' OR id='9'", because the separator is left off
            ' after the last id.
            TempQuery = TempQuery + "id='" + JStrL(ListCaseID(i)) + "'"
            If i <> (ListCaseID.Count - 1) Then
                TempQuery = TempQuery + " OR "
            End If
        Next


        ' Item 0 is always [ALL], and btnOK_Click and chkClients_ItemCheck both depend on that
        ' index.
        chkClients.Items.Add("[ALL]")
        ' With an empty grid TempQuery stays empty, so the query is skipped rather than run with a
        ' bare WHERE.
        If ListCaseID.Count > 0 Then
            SelQuery("SELECT id,f_c4f58ac347409,f_c4f58b67f8629 FROM tclientdetails WHERE " + TempQuery)
            Do While slsGetRow()
                CaseID = InputGet("id")
                ' Each item starts with the client id followed by spaces, which lets btnOK_Click
                ' read the id back with Val.
                chkClients.Items.Add(JStrL(CaseID) + "  " + InputGet("f_c4f58ac347409", 1) + "  " + InputGet("f_c4f58b67f8629", 1))
            Loop
        End If

        ' This raises ItemCheck for index 0, so the list opens with [ALL] ticked and no client
        ' ticked.
        chkClients.SetItemCheckState(0, CheckState.Checked)

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ShowWaitMessage("Please Wait...", True)

        Dim AllClients As Boolean = False
        Dim TargetCaseID As Long = 0
        ' This is the date-only text of the target date, compared with each row's date so that
        ' cases already on that date are left out.
        Dim TempDate As String = Trim(Format(DateTimePicker1.Value, "yyyy-MM-dd"))

        Dim CaseID As Long
        Dim ServiceID As Long
        Dim GroupID As Long
        Dim ClientID As Long

        If chkClients.GetItemChecked(0) = True Then
            AllClients = True
        End If

        Dim TempCaseDate As String
        Dim tempcount As Integer
        Dim SessionID As Long
        Dim tempint As Integer

        Dim TempListCaseID As List(Of Long) = New List(Of Long)

        For I = 1 To chkClients.Items.Count - 1
            If chkClients.GetItemChecked(I) Then
                ' Val stops at the first non-numeric character, so an item "1234  A  B" yields
                ' client id 1234.
                TempListCaseID.Add(Val(chkClients.Items(I)))
            End If
        Next


        Dim ListCaseID As List(Of Long) = New List(Of Long)
        Dim ListIDCase As List(Of Long) = New List(Of Long)

        ' Table View's service grid starts with case, record and client; where the date created and
        ' the form's fields follow depends on whether it was built for a client or from a search.
        Dim DateColumn As Integer
        ' If several columns carry the tag "date", the last one wins; if none does, DateColumn
        ' stays 0.
        For II = 0 To frmEditMode.DataGridView2.ColumnCount - 1
            If frmEditMode.DataGridView2.Columns(II).Tag = "date" Then DateColumn = II
        Next

        For i = 0 To frmEditMode.DataGridView2.RowCount - 1
            CaseID = Val(frmEditMode.DataGridView2.Rows(i).Cells(0).Value)
            GroupID = Val(frmEditMode.DataGridView2.Rows(i).Cells(2).Value)
            TempCaseDate = Trim(Format(frmEditMode.DataGridView2.Rows(i).Cells(DateColumn).Value, "yyyy-MM-dd"))


            ' A case is taken once, only if its client is selected (or [ALL] is) and its row date
            ' differs from the target; a case dated the same day as the target is not cloned.
            If ListCaseID.Contains(CaseID) = False And (AllClients = True Or TempListCaseID.Contains(GroupID) = True) And TempDate <> TempCaseDate Then
                ListCaseID.Add(CaseID)
            End If
        Next

        ' ListIDCase runs parallel to ListCaseID, so index k holds the new id for the old case at
        ' index k. The regeneration loop only avoids clashes within this batch.
        For i = 0 To ListCaseID.Count - 1
            CaseID = GenerateServiceID()
            Do While ListIDCase.Contains(CaseID)
                CaseID = GenerateServiceID()
            Loop
            ListIDCase.Add(CaseID)
        Next

        For i = 0 To ListIDCase.Count - 1

            ' The old case's tgservice record is loaded so InputGet can read its values back, with
            ' the date, employee and outlet replaced.
            If InputSelectID("tgservice", ListCaseID(i)) = True Then
                InputClear("tgservice")
                InputAdd(InputGet("description", 1), "description", 1)
                InputAdd(Trim(Format(DateTimePicker1.Value, "yyyy-MM-dd HH:mm:ss")), "date")
                InputAdd(DateTimeNow(), "mod_date")
                InputAdd(InputGet("shared_id"), "shared_id")
                InputAdd(Trim(Str(gEmployeeID)), "emp_id")
                InputAdd(JStrL(gOutletID), "outlet_id")
                InputAdd(InputGet("client_id"), "client_id")
                InputAdd(InputGet("form_idcode", 2), "form_idcode", 2)
                InputAdd(InputGet("inqty"), "inqty")
                InputAdd(InputGet("outqty"), "outqty")
                InputAdd(InputGet("debit"), "debit")
                InputAdd(InputGet("credit"), "credit")
                InputAdd(InputGet("res_info", 1), "res_info", 1)
                InputAdd(InputGet("num_u_clients"), "num_u_clients")
                InputAdd(InputGet("dss_outlet_activity"), "dss_outlet_activity")
                InputAdd(InputGet("ref_source"), "ref_source")
                InputAdd(InputGet("reasons_for_assistance"), "reasons_for_assistance")
                InputCloseSelect()
                ' The copy is written with the new id taken from the parallel list.
                InputUpdate(ListIDCase(i), True)

            End If

        Next

        tempcount = 0
        Dim tempstring As String
        Dim NewCase As Boolean = False

        For i = 0 To frmEditMode.DataGridView2.RowCount - 1

            NewCase = False
            CaseID = Val(frmEditMode.DataGridView2.Rows(i).Cells(2).Value)
            ServiceID = Val(frmEditMode.DataGridView2.Rows(i).Cells(0).Value)

            ' Rows are filtered by client only, so a row whose case was skipped in the first pass
            ' is still loaded here.
            If AllClients = True Or TempListCaseID.Contains(CaseID) = True Then

                ' Every copied row gets its own session id.
                SessionID = GetNewSessionID()


                If InputSelectID(frmEditMode.ServiceIDCode, Val(frmEditMode.DataGridView2.Rows(i).Cells(1).Value)) = True Then


                    InputClear(frmEditMode.ServiceIDCode)

                    InputAdd(Trim(Format(DateTimePicker1.Value, "yyyy-MM-dd HH:mm:ss")), "date")
                    InputAdd(DateTimeNow(), "mod_date")
                    InputAdd(Trim(Str(gEmployeeID)), "emp_id")
                    InputAdd(JStrL(gOutletID), "outlet_id")

                    For k = 0 To ListCaseID.Count - 1

                        ' This maps the old case id to its new one, and NewCase records whether
                        ' the row's case was cloned in the first pass.
                        If ServiceID = ListCaseID(k) Then
                            ServiceID = ListIDCase(k)
                            NewCase = True
                            Exit For
                        End If

                    Next

                    ' group_id and case_id both take the new case id, while client_id keeps the
                    ' row's client.
                    InputAdd(JStrL(ServiceID), "group_id")
                    InputAdd(JStrL(ServiceID), "case_id")
                    InputAdd(JStrL(CaseID), "client_id")
                    InputAdd(InputGet("shared_id"), "shared_id")
                    InputAdd(InputGet("dss_outlet_activity"), "dss_outlet_activity")
                    InputAdd(InputGet("dss_service"), "dss_service")

                    InputAdd(JStrL(SessionID), "session_id")

                    Dim ColTempName As String
                    Dim ColIsEncrypt As Integer

                    ' The columns that are the form's fields are copied by the field name held in each
                    ' column's Tag, with its encryption flag.
                    For II = 0 To frmEditMode.DataGridView2.ColumnCount - 1
                        ColTempName = frmEditMode.DataGridView2.Columns(II).Tag
                        ColIsEncrypt = frmEditMode.FL_Service.IsEncryptedName(frmEditMode.DataGridView2.Columns(II).Tag)
                        ' A column is copied only when FL_Service finds its Tag as a field, using
                        ' that field's encryption flag for both read and write.
                        If frmEditMode.FL_Service.FindField(ColTempName) >= 0 Then InputAdd(InputGet(ColTempName, ColIsEncrypt), ColTempName, ColIsEncrypt)
                    Next

                    InputCloseSelect()


                    ' Rows whose case got no new id are read but not saved, so they are not
                    ' duplicated.
                    If NewCase = True Then
                        InputUpdate(0, False)
                    End If

                    tempcount += 1
                End If


            End If


        Next


        ' The chosen date is kept in gDateClone before frmMain's TimerCloneUpdate is enabled.
        gDateClone = DateTimePicker1.Value
        frmMain.TimerCloneUpdate.Enabled = True

        Me.Close()

        ShowWaitMessage()


    End Sub


    Private Sub brnCancel_Click(sender As Object, e As EventArgs) Handles brnCancel.Click
        Me.Close()


    End Sub


    Private Sub chkClients_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkClients.ItemCheck

        ' ItemCheck fires before the state changes. Any change on [ALL] unticks every client, and
        ' any change on a client unticks [ALL], so btnOK_Click sees either [ALL] or single
        ' clients. The 0 passed is CheckState.Unchecked.
        If e.Index = 0 Then
            For i = 1 To chkClients.Items.Count - 1
                chkClients.SetItemCheckState(i, 0)
            Next
        Else
            chkClients.SetItemCheckState(0, 0)
        End If

    End Sub


    Private Sub chkClients_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkClients.SelectedIndexChanged

    End Sub
End Class
