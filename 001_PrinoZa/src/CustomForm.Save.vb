Partial Public Class CustomForm
    Inherits UserControl

    ''' <summary>
    ''' Returns True when the save ends normally and False when a check stops it. The method takes
    ''' one of three paths. Advanced edit mode hands the whole save to SaveToDatabase. Grid mode
    ''' rewrites every row of the group. Normal mode validates the fields, writes one record, then
    ''' updates the service, client-link and related-client records. Because of On Error Resume
    ''' Next, a statement that raises an error is skipped and the next one runs.
    ''' </summary>
    Public Function Save()
        On Error Resume Next

        Dim s1 As String 'value in control
        Dim i As Integer 'counter
        Dim s2 As String 'field name
        Dim sType As String = ""
        Dim sSecurity As String = ""
        Dim nQO As Double, nDB As Double
        Dim sCol As New List(Of ColumnInfo)

        Dim nIsEncrypt As Integer

        ' UpdateGroup runs before the checks so that the four group flags describe the current
        ' layout.
        If gEditMode = 1 Then 'advanced edit mode
            UpdateGroup()
            ' On each side (L and R), the start and end markers must both be present or both be
            ' absent. A start without an end, or an end without a start, shows a message and
            ' returns False before anything is written.
            If nIsLStartGroup = True And nIsLEndGroup = False Then
                ShowMessage(My.Resources.Language.msgEndGroupL, MessageType.mError)
                Return False
            End If
            If nIsRStartGroup = True And nIsREndGroup = False Then
                ShowMessage(My.Resources.Language.msgEndGroupR, MessageType.mError)
                Return False
            End If
            If nIsLStartGroup = False And nIsLEndGroup = True Then
                ShowMessage(My.Resources.Language.msgStartGroupL, MessageType.mError)
                Return False
            End If
            If nIsRStartGroup = False And nIsREndGroup = True Then
                ShowMessage(My.Resources.Language.msgStartGroupR, MessageType.mError)
                Return False
            End If
            ' In this mode the result is whatever SaveToDatabase returns, and none of the code
            ' below runs.
            Return SaveToDatabase(Me)

        End If

        ' Grid mode runs when this key reads "1". It deletes the group's rows from table nIDCode,
        ' writes one header record, then inserts each non-empty grid row again. Without the
        ' delete, every save would add a second copy of rows that already exist, and rows removed
        ' from the grid would stay in the table.
        If LoadFieldKey(-1, 33439, "glbShowGrid", -1) = "1" Then
            ShowWaitMessage(My.Resources.Language.msgSaving, True)
            ExeQuery("DELETE FROM " & nIDCode & " WHERE group_id='" & JStrL(GroupID) & "'")
            InputClear(nIDCode)
            'add the fields
            InputAdd("GLB", DataGridView1.Columns(0).Tag)  'read-only fields
            For i = 0 To FieldCount - 1
                Dim nFType As String
                ' A field whose label begins with "(R)" or "(C)" is left out of the header record.
                ' The "(C)" test ignores case, but the "(R)" test does not. Every other field is
                ' stored under its FieldName key.
                nFType = Mid(LoadFieldKey(cstField(i).ID, 23645, "LabelName", -1), 1, 3)
                If nFType = "(R)" Or UCase(nFType) = "(C)" Then
                Else
                    InputAdd(cstField(i).GetValue(), LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1))
                End If
            Next

            ' Service forms (FormType 2 and above) add group_id, and add client_id only for a new
            ' record (ID = 0). Neither is added when the current table is tgservice.
            If FormType >= 2 Then 'service form
                If CurrentTable() <> "tgservice" Then InputAdd(JStrL(GroupID), "group_id")
                If ID = 0 And CurrentTable() <> "tgservice" Then
                    InputAdd(JStrL(gClientID), "client_id")
                End If
            End If
            If CurrentTable() <> "tgservice" Then
                InputAdd(Trim(Str(gEmployeeID)), "emp_id")
                InputAdd(JStrL(gOutletID), "outlet_id")
                InputAdd(CustomFieldDate.GetValue(), "date")
            End If
            If FormType = 2 Then
                ' shared_id gets the related clients' link group when the share box is ticked and
                ' the client is not 1. Otherwise it is "0".
                If frmCustomForm.chkShareWithRealted.Checked And gClientID <> 1 Then
                    If CurrentTable() <> "tgservice" Then InputAdd(JStrL(frmRelatedClients.GetLinkGroup(gClientID)), "shared_id")
                Else
                    If CurrentTable() <> "tgservice" Then InputAdd("0", "shared_id")
                End If
            End If

            ' In web mode the record is inserted under a freshly generated ID. Otherwise
            ' InputUpdate receives 0.
            If gWebMode = 1 Then
                InputUpdate(GenerateID(), True)
            Else
                InputUpdate(0)
            End If


            ' InputClear starts each row afresh, so values from the previous row never carry into
            ' the next record.
            For i = 0 To DataGridView1.Rows.Count - 1
                'S159 - add to new table 
                InputClear(nIDCode)
                InputAdd(DateTimeNow, "mod_date")

                ' Len of Nothing is 0, so a row whose first cell is empty or unset is skipped
                ' entirely.
                If Len(DataGridView1.Rows(i).Cells(0).Value) > 0 Then
                    For j As Integer = 0 To DataGridView1.Columns.Count - 1
                        s1 = DataGridView1.Rows(i).Cells(j).Value
                        If Not IsNothing(s1) Then
                            ' The test uses the cell's own value type. A Double is formatted
                            ' through JStrD, while any other value, including Nothing, is passed
                            ' unchanged under the column's tag.
                            If DataGridView1.Rows(i).Cells(j).Value.GetType.Equals(GetType(Double)) Then
                                InputAdd(JStrD(DataGridView1.Rows(i).Cells(j).Value), DataGridView1.Columns(j).Tag)
                            Else
                                InputAdd(DataGridView1.Rows(i).Cells(j).Value, DataGridView1.Columns(j).Tag)
                            End If
                        Else
                            InputAdd(DataGridView1.Rows(i).Cells(j).Value, DataGridView1.Columns(j).Tag)
                        End If
                    Next
                ' In the per-row records, client_id for a new record is added without the
                ' tgservice check that guards it in the header record.
                If FormType >= 2 Then 'service form
                    If CurrentTable() <> "tgservice" Then InputAdd(JStrL(GroupID), "group_id")
                    If ID = 0 Then
                        InputAdd(JStrL(gClientID), "client_id")
                    End If
                End If
                If CurrentTable() <> "tgservice" Then
                    InputAdd(Trim(Str(gEmployeeID)), "emp_id")
                    InputAdd(JStrL(gOutletID), "outlet_id")
                    InputAdd(CustomFieldDate.GetValue(), "date")
                End If
                If FormType = 2 Then
                    If frmCustomForm.chkShareWithRealted.Checked And gClientID <> 1 Then
                        If CurrentTable() <> "tgservice" Then InputAdd(JStrL(frmRelatedClients.GetLinkGroup(gClientID)), "shared_id")
                    Else
                        If CurrentTable() <> "tgservice" Then InputAdd("0", "shared_id")
                    End If
                End If

                If gWebMode = 1 Then
                    InputUpdate(GenerateID(), True)
                Else
                    InputUpdate(0)
                End If
                End If
            Next

            ' After the rows are written, the tgservice record for GroupID gets its date and
            ' mod_date refreshed, and grid mode ends with True. The normal-mode code does not run.
            InputClear("tgservice")
            InputAdd(CustomFieldDate.GetValue(), "date")
            InputAdd(DateTimeNow(), "mod_date")
            InputUpdate(GroupID)

            ShowWaitMessage("", False)
            Return True
        End If

        'normal mode
        strAddress = ""
        'S186 add a CustomColumn List which will be used for each iteration of CustomForm
        InputClear(nIDCode)

        InputAdd(DateTimeNow, "mod_date")

        Dim blnRes As Boolean = False
        Dim strRes As String = ""

        ' For a client form, a date of birth that parses to at least one hour after now is
        ' rejected. For example, at 10:00 a value of 11:00 the same day gives a DateDiff of 1 and
        ' fails, while 10:30 gives 0 and passes. Text that Date.Parse cannot read raises an error
        ' that is skipped, and the default date left behind passes the check.
        If FormType = 1 Then 'client details form
            Dim nDateOfBirth = FindField("f_c4f58c79dc989")
            Dim sDateOfBirth = cstField(CInt(nDateOfBirth)).GetValue()
            Dim dDateOfBirth As Date
            If sDateOfBirth.Length > 0 Then
                dDateOfBirth = Date.Parse(sDateOfBirth)
                If DateDiff(DateInterval.Hour, Date.Now(), dDateOfBirth) >= 1 Then
                    ShowMessage(My.Resources.Language.msgInvalidDOB)
                    Return False
                End If
            End If
            Dim ncFreeLife = FindField("f_c4f58e80c8589")
            ' When that field reads "1.00", the three address parts are checked with
            ' LookUpAddress. If it returns False, the values held in the locals after the call are
            ' written back to their fields, a message is shown, and the save stops so the user can
            ' review the address before saving again.
            If cstField(CInt(ncFreeLife)).GetValue() = "1.00" Then
                Dim AdNo = FindField("f_c4f591d3057a9")
                Dim sAdNo = cstField(CInt(AdNo)).GetValue()

                Dim nRdNo = FindField("f_c4f591195a3a9")
                Dim sRdNo = cstField(CInt(nRdNo)).GetValue()

                Dim nSuburb = FindField("f_c4f590e37f1e9")
                Dim sSuburb = cstField(CInt(nSuburb)).GetValue()

                Dim result = LookUpAddress(sAdNo, sRdNo, sSuburb)
                If result = False Then
                    cstField(CInt(AdNo)).SetValue(sAdNo)
                    cstField(CInt(nSuburb)).SetValue(sSuburb)
                    cstField(CInt(nRdNo)).SetValue(sRdNo)
                    ShowMessage(My.Resources.Language.msgAddressCorrected)
                    InputCloseSelect()
                    Return False
                End If
            End If

        End If

        ' Fields are checked in order. The first mandatory or unique failure returns False before
        ' anything is written, and every later field is left unchecked.
        For i = 0 To FieldCount - 1
            nIsEncrypt = IsEncrypted(i)
            s1 = cstField(i).GetValue()

            If cstField(i).FieldName = DescriptionField And DescriptionField.Length > 0 Then
                DescriptionFieldValue = cstField(i).GetValue()
            End If

            ' Only visible fields are held to the mandatory rule, so an empty hidden mandatory
            ' field does not block the save.
            If cstField(i).Visible = True And LoadFieldKey(cstField(i).ID, 7804, "Mandatory", -1) = True And Len(s1) = 0 Then
                ShowMessage(My.Resources.Language.msgFillIn & " " & LoadFieldKey(cstField(i).ID, 23645, "LabelName", -1))
                InputCloseSelect()
                Return False
            End If

            s2 = LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1)
            sType = LoadFieldKey(cstField(i).ID, 4580, "FType", -1)

            ' Address-like fields are joined into strAddress and kept in sCol with their
            ' encryption flags. strAddress is later compared with strPrevAddress to decide whether
            ' to offer copying to related clients. For example, the type "AddressStreet" passes
            ' the Mid(sType, 1, 7) = "Address" test.
            If sType = "HomePhone" Or Mid(sType, 1, 7) = "Address" Or Mid(sType, 1, 8) = "PAddress" _
          Or s2 = "f_c54567555b640" Or s2 = "f_c5456d54c35b0" Or s2 = "f_cd185af47c980" Or s2 = "f_fe94518c0a1d9" _
          Or s2 = "f_cb03495ac9ecd" Then
                strAddress = strAddress & s1
                Dim c As New ColumnInfo
                c.IDCode = s2
                c.Value = s1
                c.Encrypted = nIsEncrypt
                sCol.Add(c)
            End If

            '########################################
            If sType = "AddressStreet" Or s2 = "f_c4f58fb876629" Then
                ' The street field also stores GetAddressKey of its text under "sad", with flag 1.
                InputAdd(GetAddressKey(s1), "sad", 1)
            End If

            ' A non-empty resource value becomes strRes, which drives the balance check and the
            ' lookup of the service ID from the resource. If more than one resource field has
            ' text, the last one wins.
            If sType = "Resource" And s1.Length > 0 Then
                sSecurity = s1
                blnRes = True
                strRes = s1
            End If

            ' Val reads only a leading number, so text such as "abc" counts as 0.
            If sType = "Quantity Out" Then nQO = Val(s1)
            If sType = "Debit" Then nDB = Val(s1)

            ' Uniqueness is checked only for a new record (ID = 0) and a non-blank value. The
            ' value is encrypted with the field's own flag before the lookup, so it is compared in
            ' the same form in which it is stored. When a match exists, the field is cleared and
            ' the save stops.
            If ID = 0 And LoadFieldKey(cstField(i).ID, 27603, "Unique", -1) = True And Trim(s1).Length > 0 Then
                'check for unique constraint
                If GetTotal(nIDCode & " WHERE " & s2 & "='" & InputEncrypt(s1, nIsEncrypt) & "'") > 0 Then
                    ShowMessage(My.Resources.Language.msgExistingRecord & " '" & s1 & "' at " & LoadFieldKey(cstField(i).ID, 23645, "LabelName", -1), MessageType.mError)
                    cstField(i).ClearValue()
                    InputCloseSelect()
                    Return False
                End If
            End If

            ' Only fields that are visible, show their value, are not deleted and are not "End
            ' Group" are written. The checks above still apply to every field. For
            ' DSS_RefFieldType 1, the result of getScore is stored in place of the raw text.
            If cstField(i).Visible = True And cstField(i).ValueVisible And cstField(i).nDelete = 0 And cstField(i).Type <> "End Group" Then
                If cstField(i).DSS_RefFieldType = 1 Then
                    s1 = getScore(s1)
                End If
                InputAdd(s1, s2, nIsEncrypt)
            End If
        Next

        Dim CreatedService = False

        If frmCustomForm.cmbOutletActivity.Text = "" And glbActivityVisible = True And OutletXML_Loaded = True And IDCode <> "tresources" Then
            ShowMessage(My.Resources.Language.msgPleaseSelAct)
            Return False
        End If

        If glbServiceVisible = True And CF_ServiceType.cmbEdit.Text = "" And CF_ServiceType.cmbEdit.Items.Count > 0 And IDCode <> "tresources" Then
            ShowMessage(My.Resources.Language.msgPleaseSelType)
            Return False
        End If

        ' A new service form (SessionID 0) gets a session ID here. CreatedService records this, so
        ' session_id and case_id are added only when the service is newly created.
        If SessionID = 0 And FormType = 2 Then
            SessionID = GetNewSessionID() 'create a new session id if the service screen is new
            CreatedService = True
        End If

        If glbActivityVisible = True Then
            glbActivityID = GetActivityID(frmCustomForm.cmbOutletActivity.Text)
        End If

        'set the outlet to 7 for assist orders
        If nFormType = 3 Then
            ' This runs after the activity lookup above, so for nFormType 3 it overrides whatever
            ' activity was selected.
            glbActivityID = 7
        End If
        ' The service ID comes from the resource only when the service box is hidden and IDCode is
        ' not the listed code. When the box is shown, it comes from the activity and the service
        ' text. Otherwise glbServiceID keeps its earlier value.
        If blnRes = True And glbServiceVisible = False And IDCode <> "cid_11c4b7aa9eacc0" Then
            glbServiceID = GetServiceIDFromResource(strRes)
        Else
            If glbServiceVisible = True Then
                glbServiceID = GetServiceID(glbActivityID, CF_ServiceType.cmbEdit.Text)
            End If
        End If

        'add activity and service id, session id
        If FormType = 2 Then
            InputAdd(JStrL(glbServiceID), "dss_service")
            InputAdd(JStrL(glbActivityID), "dss_outlet_activity")
        ElseIf (FormType = 3) Then
            InputAdd(JStrL(glbServiceID), "dss_service")
        End If

        If FormType = 2 Then
            Dim CreatedWF As Boolean = False
            Dim nRes As Long
            Dim nSessionID As Long

            'check if a workflow record has been created for the client/resource
            If CreatedService = True And (IDCode = "cid_c55b06c5c83e6" Or IDCode = "cid_fef0c13e05568") Then
                ' Only the two listed IDCode values look up a workflow session. The values
                ' FindCaseSession leaves in nSessionID and nRes are used below.
                CreatedWF = FindCaseSession(gClientID, CustomFieldDate.GetValue(), glbActivityID, nSessionID, nRes)
            End If


            ' With a workflow found, nRes becomes session_id and nSessionID becomes case_id, and a
            ' zero nSessionID stops the save with S101. Otherwise SessionID and GroupID are used,
            ' and a zero GroupID stops it with S102. Either early return happens before
            ' InputUpdate, so nothing is written.
            If CreatedService = True Then
                If CreatedWF = True Then
                    InputAdd(JStrL(nRes), "session_id")
                    If nSessionID = 0 Then
                        ShowMessage(My.Resources.Language.msgServiceError & " S101")
                        Return False
                    End If
                    InputAdd(JStrL(nSessionID), "case_id")
                Else
                    InputAdd(JStrL(SessionID), "session_id")
                    If GroupID = 0 Then
                        ShowMessage(My.Resources.Language.msgServiceError & " S102")
                        Return False
                    End If
                    InputAdd(JStrL(GroupID), "case_id")
                End If
            End If
        End If

        Dim nQty As Double, nReserved As Double, nQty2 As Double, nBalance As Double
        Dim bBalError As Boolean
        ' The group_id filter leaves this group's own records out of the totals, so re-saving does
        ' not count the record against itself. For example, with nQty 10, nReserved 7 and nQO 4,
        ' 10 - 7 - 4 = -1 is below zero, so the save is refused with a message that 3 are
        ' available. This happens only when bBalError is True.
        If Len(strRes) > 0 Then
            GetBalanceResource(strRes, nQty, nReserved, nQty2, nBalance, , , bBalError, " AND group_id<>'" & JStrL(GroupID) & "'")
            If nQty - nReserved - nQO < 0 And bBalError = True Then
                ShowMessage(My.Resources.Language.msgSaveQtyOf & " " & strRes & " " & My.Resources.Language.msgIs & " " & JStrL(nQty - nReserved) & ".", MessageType.mError)
                Return False
            End If
            If nBalance - nQty2 - nDB < 0 And bBalError = True Then
                ShowMessage(My.Resources.Language.msgSaveBalOf & " " & strRes & " " & My.Resources.Language.msgIs & " " & JStrD(nBalance - nQty2) & ".", MessageType.mError)
                Return False
            End If
        End If
        'update the GroupID, session id and mod date for service form
        If FormType >= 2 Then 'service form
            ' Every service form needs a GroupID. A zero value stops the save with S103.
            If GroupID = 0 Then
                ShowMessage(My.Resources.Language.msgServiceError & " S103")
                Return False
            End If
            If CurrentTable() <> "tgservice" Then InputAdd(JStrL(GroupID), "group_id")
            If ID = 0 Then
                InputAdd(JStrL(gClientID), "client_id")
            End If
        End If

        If CurrentTable() <> "tgservice" Then
            InputAdd(Trim(Str(gEmployeeID)), "emp_id")
            InputAdd(JStrL(gOutletID), "outlet_id")
            InputAdd(CustomFieldDate.GetValue(), "date")
        End If

        If FormType = 2 Then
            If frmCustomForm.chkShareWithRealted.Checked And gClientID <> 1 Then
                If CurrentTable() <> "tgservice" Then InputAdd(JStrL(frmRelatedClients.GetLinkGroup(gClientID)), "shared_id")
            Else
                If CurrentTable() <> "tgservice" Then InputAdd("0", "shared_id")
            End If
        End If

        ' For a new client, the ID text "NEW" generates an ID. Any other text is read with Val and
        ' refused if tclientdetails already holds that ID. The ID is cleared back to 0 on refusal,
        ' so a later save still treats the record as new.
        If nFormType = 1 And ID = 0 Then 'Saving a new client
            If CurrentTable() <> "tgservice" Then InputAdd(JStrL(ClientFilterID), "client_type")

            Dim sID As String = CustomFieldID.GetValue()
            If sID = "NEW" Then
                ID = GenerateClientID()
                gClientID = ID
            Else
                ID = Val(sID)
                'check if the ID has already been taken
                If GetTotal("tclientdetails WHERE id='" & JStrL(ID) & "'") > 0 Then
                    ID = 0
                    ShowMessage(My.Resources.Language.msgIDTaken)
                    Return False
                End If
            End If

            ' ID takes the value InputUpdate returns, so the later steps use the ID that was
            ' actually stored.
            ID = InputUpdate(ID, True)
            WriteLog("SAVE", "NEW CLIENT DETAILS", ID, 0)
        Else
            ' A new record in web mode is inserted under a generated ID. In desktop mode
            ' InputUpdate gets the current ID, which is 0 for a new record.
            If ID = 0 And gWebMode = 1 Then
                ID = InputUpdate(GenerateID(), True)
            Else
                ID = InputUpdate(ID)
            End If
            If nFormType = 1 Then
                WriteLog("SAVE", "Existing Client Details", ID, 0)
            End If
        End If

        SetOutletUsed()

        If FormType = 1 Then 'client form
            ' A client is saved to its client group here unless it was created from the find
            ' screen or gCopyClient is -1. The copy case is handled later by CreateRelatedGroup.
            If gCreatedFromFind = False And gCopyClient <> -1 Then
                gIDSelected = ID
                frmRelatedClients.SaveToClientGroup()
            End If
        ElseIf FormType = 2 Then 'service form
            InputClear("tgservice")
            InputAdd(CustomFieldDate.GetValue(), "date")
            InputAdd(DateTimeNow, "mod_date")
            If gTestInit And GroupID <= 0 Then MsgBox("Error GroupID")
            InputUpdate(GroupID)
            WriteLog("UPDATE", "Service", gClientID, GroupID)
        End If


        '#########################################################################################
        'these codes below are for main client form.
        'bypassing service form
        '#########################################################################################


        If nFormType = 1 Then
            ' gClientID is set to the stored ID before the related-client calls below, because
            ' they read it.
            gClientID = ID
            'check if its to create a copy client
            If gCopyClient = -1 Then frmRelatedClients.CreateRelatedGroup(False)

            gUpdateClientMessage = ""

            frmClient.LoadSummary(True)
            If gNewClient = 2 Then
                gIDSelected = gClientID
                frmRelatedClients.SaveToClientGroup()
            End If

            If frmRelatedClients.Visible Then
                frmRelatedClients.UpdateRList()
            End If

            ' A positive number here makes sure the client has a link group. A "Single" link row
            ' is created when none exists. When rows exist, the last one read sets gLinkGroupID.
            Dim n As Long = JStrL(frmCustomForm.txtNumUClients.Text)
            If n > 0 Then
                Dim bExisting As Boolean = False
                SelQuery(("SELECT * FROM tlink_client WHERE client_id='" & JStrL(gClientID) & "'"))
                While slsGetRow()
                    gLinkGroupID = InputGet("group_id")
                    bExisting = True
                End While

                'assign a new group id
                If bExisting = False Then
                    InputClear("tlink_client")
                    InputAdd(DateTimeNow, "mod_date")
                    InputAdd(JStrL(gClientID), "client_id")
                    gLinkGroupID = GenerateGroupID()
                    InputAdd(JStrL(gLinkGroupID), "group_id")
                    InputAdd(JStrL(gOutletID), "outlet_id")
                    InputAdd("Single", "link_type", 1)
                    InputUpdate()
                End If

                'find an existing dependent generic
                Dim ngeneric As Integer = 0, ngID As Long = 0
                ' link_type is stored encrypted with flag 1, so the search compares against the
                ' encrypted form of "Dependent".
                SelQuery(("SELECT * FROM tlink_client WHERE group_id='" & JStrL(gLinkGroupID) & "' AND client_id='GENERIC'" & " AND link_type='" & InputEncrypt("Dependent", 1) & "'"))

                While slsGetRow()
                    ngeneric += 1
                    ngID = InputGet("id")
                End While
                ' With no generic row, ngID stays 0 and InputUpdate(0) creates one. With exactly
                ' one, that row's id updates it. With two or more, nothing is changed.
                If ngeneric = 0 Or ngeneric = 1 Then
                    InputClear("tlink_client")
                    InputAdd(JStrL(n), "add_count")
                    InputAdd(JStrL(n), "total_dep")
                    InputAdd(JStrL(n), "description", 1)
                    InputAdd(JStrL(gLinkGroupID), "group_id")
                    InputAdd("GENERIC", "client_id")
                    InputAdd("Dependent", "link_type", 1)
                    InputUpdate(ngID)
                    If ngeneric = 1 Then
                        frmRelatedClients.UpdateRList()
                    End If
                    frmClient.ShowRelated()
                End If

            End If

        End If

        'do this last, after save
        Dim nIDGroup As Long
        Dim nIndex As Long
        ' This runs after all the writes. It collects the other clients in the same link group,
        ' excluding this client and GENERIC, with each ID listed once.
        nIDGroup = frmRelatedClients.GetLinkGroup(gClientID)
        Dim lArr As New List(Of Long)
        SelQuery(("SELECT * FROM tlink_client WHERE client_id<>'" & JStrL(gClientID) &
                  "' AND client_id<>'GENERIC' AND group_id='" & JStrL(nIDGroup) & "'"))
        While slsGetRow()
            nIndex = Val(InputGet("client_id"))
            If Not lArr.Contains(nIndex) Then lArr.Add(nIndex)
        End While
        InputCloseSelect()

        '##################################################
        'change address here
        'retrieve only the clients related to the select client (lArr)
        'loop into each record and then do what strAddress is doing
        '##################################################

        If strAddress <> strPrevAddress And lArr.Count > 0 And lArr.Count < 100 And sCol.Count < 30 Then
            ' Copying is offered only when the address text has changed, there are 1 to 99 related
            ' clients and fewer than 30 address columns, and no new related client is being
            ' created. Each column is written with its own encryption flag, so 3 related clients
            ' with 4 columns run 12 UPDATE statements.
            If gCreateNewRelated = False Then
                If MsgBox("Do you want to copy the address changes to the related clients?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    For i = 0 To lArr.Count - 1
                        For j2 As Integer = 0 To sCol.Count - 1
                            ExeQuery("UPDATE tclientdetails SET " & sCol(j2).IDCode & "='" & InputEncrypt(sCol(j2).Value, sCol(j2).Encrypted) & "' WHERE id='" & JStrL(lArr.Item(i)) & "'")
                        Next
                    Next
                End If
            End If
        End If

        ' Reaching this line means every check passed.
        Return True

    End Function


End Class
