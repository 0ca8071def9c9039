' Builds the custom form from its stored configuration and fills it from the selected record.
' LoadFromList reads form-level settings through LoadFieldKey, opens the record for ID through
' InputSelectID and reads its columns with InputGet. It then creates each cstField entry from
' per-field settings, applies permissions, defaults, copied values and record values, and finally
' orders, groups, auto-fills and shows the fields. Module-level flags such as gLoadingForm,
' gNoUodateGroup, gNoControlResize, gNoReset and nSaveMode are raised around these stages and
' cleared afterwards, and the code between relies on them. ValidateAddressList trims suburb
' drop-downs during the last pass.
Partial Public Class CustomForm
    Inherits UserControl




    Public Sub LoadFromList()
        ' Any runtime error makes execution continue at the next statement, so a failed lookup
        ' leaves its variable at its prior or default value instead of stopping the load.
        On Error Resume Next

        LogTime("START")
        ' Paired with ResumeLayout near the end so the many field changes below are laid out once.
        SuspendLayout()

        Dim result As String

        Dim i, TypeCount, ServiceCount As Integer
        Dim FieldFound, IntOK, AllowModRec, AllowModDates As Boolean
        'Allow Write is True - when the current user has Write Access with relation to the current form type

        'NCrypt
        Dim FieldNCrypt As Integer

        Dim glbServiceList As New List(Of String)

        '***********************************************IMPORTANT
        ResetSearchIndex()
        ' FieldCount and ActualCount rise by one per created field; FieldCount is tested for zero
        ' after the loop to decide the date button.
        FieldCount = 0
        ActualCount = 0
        Dim OLDDATE As String = ""

        AllowModRec = True
        AllowModDates = True

        ' nSaveMode stays 0 for the whole load and is set to 1 only at the end.
        nSaveMode = 0

        CustomFieldDate.ClientFilter = "[1][2][3]"
        CustomFieldID.ClientFilter = CustomFieldDate.ClientFilter

        'Need these first to be available:
        nIDCode = LoadFieldKey(-1, 1299, "glbIDCode", -1)
        ReadPermission = LoadFieldKey(-1, 24331, "glbRead", -1)
        WritePermission = LoadFieldKey(-1, 24342, "glbWrite", -1)
        If gEditMode = 0 Then
            'No ID fields for Search Mode
            CustomFieldDate.ShowButton(1, False, 0)
            CustomFieldID.ShowButton(1, False, 0)
        End If


        ' The service list is only gathered for FormType 2 and above; otherwise glbServiceList
        ' stays empty and ServiceCount 0 when passed to SetFieldType. Single quotes are doubled so
        ' IDCode and gOutletName can sit inside the SQL literals.
        If FormType >= 2 Then
            'Tip - for manifest - use services from this field:
            SelQuery("SELECT * FROM tresources WHERE (fservices LIKE '%" & Replace(IDCode, "'", "''") & "%' OR fservices LIKE '%ALL_SERVICES%') " &
                 " AND (fservices LIKE '%[" & Replace(gOutletName, "'", "''") & "]%' OR fservices LIKE '%[[ALL]]%') AND active='1.00'", 0, 0, True)

            ServiceCount = 0

            ' Each returned row adds its resourcename, so ServiceCount always equals
            ' glbServiceList.Count.
            Do While slsGetRow(0)
                glbServiceList.Add(InputGet("resourcename", 1, False, 0))
                ServiceCount += 1

            Loop
            InputCloseSelect(0)

        End If


        ' Val turns a missing or non-numeric setting into 0, which makes every field loop below
        ' run zero times.
        TypeCount = Val(LoadFieldKey(-1, 21230, "glbField_Count", -1))

        ClientFields = LoadFieldKey(-1, 13531, "glbClientFields", -1)

        DescriptionField = LoadFieldKey(-1, 37571, "glbDescriptionField", -1)

        ' The stored value is a fraction of the control width, for example 0.3 with a width of 800
        ' gives a splitter at 240; zero or a missing value falls back to half the width.
        Dim SplitDistance As Double = Val(LoadFieldKey(-1, 58071, "glbSplitterDistance", -1))

        If SplitDistance > 0 Then
            SplitContainer1.SplitterDistance = SplitDistance * Me.Width

        Else
            SplitContainer1.SplitterDistance = 0.5 * Me.Width

        End If

        ' IntOK is True only when a record was actually selected; it decides later whether field
        ' values are read and whether the select is closed.
        If ID <> 0 Then
            'ID has been chosen
            IntOK = InputSelectID(nIDCode, ID, 0, 0)

        Else
            'Redraw everything - even if it's the same record
            IntOK = False

        End If

        Dim CopyClient As Boolean = False


        '1 = Client
        If ID = 0 And gCopyClient <> -1 And FormType = 1 And gEditMode = 0 Then
            CopyClient = InputSelectID(nIDCode, gCopyClient, 0, 0)

        End If

        ' New records and client forms start writable; the permission checks below may clear this
        ' again.
        If ID = 0 Or FormType = 1 Then
            AllowWrite = True
        End If

        If ID <> 0 And glbActivityVisible Then
            glbActivityID = InputGet("dss_outlet_activity", 0, False, 0)
            Application.DoEvents()

        End If

        If ID <> 0 And glbServiceVisible Then
            glbServiceID = InputGet("dss_service", 0, False, 0)

        End If

        If ID <> 0 Then
            CustomFieldDate.SetValue(InputGet("date", 0, False, 0))

        End If

        If ID <> 0 Then
            nEmployeeID = Val(InputGet("emp_id", 0, False, 0))
        End If

        If ID <> 0 Then
            OLDDATE = InputGet("mod_date", 0, False, 0)

        End If


        If IDCode <> "tclientdetails" And glbActivityVisible And gClientID <> 1 Then
            frmCustomForm.chkIsSupportClient.Visible = True

        Else
            frmCustomForm.chkIsSupportClient.Visible = False

        End If

        'DESCRIPTION
        If ID <> 0 And IDCode = "tclientdetails" Then
            ClientFilterID = Val(InputGet("client_type", 0, False, 0))

            Dim intTT As Integer
            Dim glbClientTypeDescriptionCount As Long = Val(LoadFieldKey(-1, 31851, "glbClientType_Count", -1))

            ' Every stored client type is scanned; when its ID matches the record's client_type
            ' the description takes its name, so with duplicates the last match wins.
            For intTT = 0 To glbClientTypeDescriptionCount - 1
                If Val(LoadFieldKey(-1, 0, "glbClientTypeID" + JStrL(intTT), -1)) = ClientFilterID Then
                    'Update the contents here for the database value
                    frmCustomForm.txtDescription.Text = LoadFieldKey(-1, 0, "glbClientTypeName" + JStrL(intTT), -1)

                End If

            Next

            frmCustomForm.txtDescription.Enabled = False

        End If


        'Results found - we have something to show.
        If ID <> 0 Then
            ' A failed M002 check on the record's employee and last modification date only clears
            ' AllowModDates, which affects fields flagged Protect.
            If CheckAllowDateEmp("M002", gEmployeeID, Val(nEmployeeID), OLDDATE, False) = False Then
                AllowModDates = False
            End If
        End If
        If ID <> 0 Then
            ' For existing records AllowModRec follows AllowWrite; on client forms a failed M004
            ' check also clears both.
            AllowModRec = AllowWrite

            If FormType = 1 Then

                If CheckAllowDateEmp("M004", gEmployeeID, Val(nEmployeeID), OLDDATE, False) = False Then
                    AllowModRec = False
                    AllowWrite = False
                End If
            End If

        End If

        ' Declared with upper bound TypeCount, so it holds TypeCount + 1 entries and every field
        ' index 0 to TypeCount - 1 fits.
        Dim FieldCrypt(TypeCount) As Integer


        If FormType = 2 And ID <> 0 Then
            If Val(InputGet("shared_id", 0, False, 0)) <> 0 Then
                frmCustomForm.chkShareWithRealted.Checked = True

            Else
                frmCustomForm.chkShareWithRealted.Checked = False
            End If
        End If

        Dim strUnMatchedFields As String = ""

        ''''''''LOADING OVER ALL THE FIELDS....
        LogTime("START_LOOP")
        ' gLoadingForm is raised only in gEditMode 0 and lowered before the second edit pass;
        ' gNoUodateGroup stays set until the loop ends and UpdateGroup runs later.
        If gEditMode = 0 Then
            gLoadingForm = True
        End If
        gNoUodateGroup = True
        ' Cleared here because the loop appends the phone and address values of the loaded record
        ' to it.
        strPrevAddress = ""

        '***********************************************IMPORTANT
        ResetSearchIndex()

        For i = 0 To TypeCount - 1

            Call CreateField(i, True)

            ' Each field is cleared first so a value from a previous load cannot survive when
            ' neither a default nor a record value is applied.
            cstField(i).SetValue("")
            cstField(i).SetLabel(FixString(LoadFieldKey(cstField(i).ID, 23645, "LabelName", -1), False))
            cstField(i).DSS_RefFieldName = FixString(LoadFieldKey(cstField(i).ID, 11238, "DSS_RefFieldName", -1), False)
            cstField(i).DSS_RefFieldType = LoadFieldKey(cstField(i).ID, 50951, "DSS_RefFieldType", -1)


            cstField(i).OnChangeUpdateForm = FixString(LoadFieldKey(cstField(i).ID, 8064, "OnChangeUpdateForm", -1), False)
            cstField(i).VisibleIf = FixString(LoadFieldKey(cstField(i).ID, 18711, "VisibleIf", -1), False)

            cstField(i).Type = LoadFieldKey(cstField(i).ID, 4725, "FieldType", -1)

            cstField(i).RightSide = LoadFieldKey(cstField(i).ID, 25221, "RightSide", -1)

            cstField(i).ClientFilter = LoadFieldKey(cstField(i).ID, 39988, "ClientFilter", -1)

            If gEditMode = 0 Then

                ' A DSS_RefFieldName of "0" selects the field's own list; any other value loads
                ' the list from the referenced source. The same test later decides whether the
                ' combo is sorted.
                If cstField(i).DSS_RefFieldName = "0" Then
                    'Fill the box with updated drop down info from the customfield fields:

                    LoadDropDownCombo(cstField(i))

                Else

                    'DSS_RefFieldName : DSS_DropDown etc.

                    LoadDSS_DropDownCombo(cstField(i), cstField(i).DSS_RefFieldName, cstField(i).DSS_RefFieldType)

                End If


            End If

            cstField(i).SetComboReadOnly(LoadFieldKey(cstField(i).ID, 3490, "FixedList", -1))

            If gEditMode = 0 And cstField(i).Type = "Label" And UCase(cstField(i).Label1.Text) = "BLANK" Then
                cstField(i).Blank = True

            End If


            cstField(i).Parent = Me
            cstField(i).MultiLineSize = LoadFieldKey(cstField(i).ID, 7963, "MultilineSize", -1)
            cstField(i).ImageIndex = LoadFieldKey(cstField(i).ID, 33625, "ImageIndex", -1)

            cstField(i).Multiline = LoadFieldKey(cstField(i).ID, 60808, "Multiline", -1)


            'Only allow on mandatory fields for Client Details:
            If FormSearch = False And nSummary = False Then
                cstField(i).Mandatory = LoadFieldKey(cstField(i).ID, 7804, "Mandatory", -1)
            End If

            ' And binds tighter than Or, so this reads (Search flag And FormSearch) Or
            ' IsCustomReportFilter: report filters mark every field searchable.
            If LoadFieldKey(cstField(i).ID, 44582, "Search", -1) = True And FormSearch Or IsCustomReportFilter Then

                cstField(i).Search = True

            Else
                cstField(i).Search = False

            End If

            ' Read-only applies outside search forms when the field is protected and dates may not
            ' be changed, or when record changes or writing are not allowed at all.
            If (LoadFieldKey(cstField(i).ID, 49179, "Protect", -1) = True And AllowModDates = False _
            Or AllowModRec = False Or AllowWrite = False) And FormSearch = False Then
                cstField(i).ValueReadOnly = True

            End If


            cstField(i).ValueVisible = True

            cstField(i).IsEdit = 0

            'GET FIELDNAME
            result = LoadFieldKey(cstField(i).ID, 4580, "FType", -1)

            If LoadFieldKey(cstField(i).ID, 16804, "Summary", -1) = True And nSummary Then
                cstField(i).Summary = True

                'Do not show middle name field
                If ClientFilterID = 2 And result = "MiddleName" Then
                    cstField(i).Summary = False
                End If

            End If

            If result = "Debit" Or result = "Credit" Then
                cstField(i).IsCurrency = True

            End If

            cstField(i).FieldFormat = LoadFieldKey(cstField(i).ID, 60411, "Format", -1)

            ' SetFieldType receives the service list gathered above; the picker format is set
            ' afterwards, with Custom for Time and Short otherwise.
            Call cstField(i).SetFieldType(result, glbServiceList, ServiceCount)

            If cstField(i).FieldFormat = "Time" Then
                cstField(i).dateEdit.Format = DateTimePickerFormat.Custom

            Else
                cstField(i).dateEdit.Format = DateTimePickerFormat.Short

            End If

            FieldNCrypt = IsEncrypted(i)

            FieldCrypt(i) = FieldNCrypt


            Dim strFieldName As String = LoadFieldKey(cstField(i).ID, 65172, "FieldName", -1)
            cstField(i).FieldName = strFieldName

            FieldFound = False
            ' The gState field takes gState but leaves FieldFound False, so a record value, even
            ' an empty one, still replaces it below; other defaults set FieldFound.
            If LoadFieldKey(cstField(i).ID, 5137, "DefaultValue", -1) = True And Not nFormSearch Then

                If cstField(i).FieldName = "f_c4f591d3057a9" Then
                    cstField(i).SetValue(gState)

                Else
                    cstField(i).SetValue(LoadFieldKey(cstField(i).ID, 36684, "DefaultFieldValue", -1))
                    FieldFound = True

                End If


            End If

            'SEARCH - Select query which matched Database field to var

            If IntOK And cstField(i).ValueVisible Then
                If LoadFieldKey(cstField(i).ID, 29405, "FieldDelete", -1) = "0" Then

                    Dim TextInput As String = InputGet(strFieldName, FieldNCrypt, False, 0)

                    ' A mandatory field that is empty in the record, apart from the four listed
                    ' field names, adds its label to the list shown in gUpdateClientMessage.
                    If LoadFieldKey(cstField(i).ID, 7804, "Mandatory", -1) = True And Len(TextInput) = 0 _
                    And strFieldName <> "f_fe9447149871d" And strFieldName <> "f_fe944d9e6b131" And
                    strFieldName <> "f_fe944f46b1af7" And strFieldName <> "f_fe945056fe432" Then
                        strUnMatchedFields = strUnMatchedFields & cstField(i).Label1.Text & ", "

                    End If

                    ' Matches HomePhone and any type starting with Address or PAddress, such as
                    ' AddressSuburb.
                    If result = "HomePhone" Or Mid(result, 1, 7) = "Address" Or Mid(result, 1, 8) = "PAddress" Then
                        strPrevAddress &= TextInput
                    End If

                    ' An empty record value does not overwrite a default: with default "X" and an
                    ' empty column the field keeps "X", while without a default it is set to "".
                    If TextInput.Length > 0 Or FieldFound = False Then
                        cstField(i).SetValue(TextInput)

                    End If
                End If
            End If

            ' Without a loaded record date fields get 1900-01-01; if the field still reads empty,
            ' a custom format of one space makes the picker show blank.
            If cstField(i).Type = "Date" Then

                If Not IntOK Then
                    cstField(i).SetValue("1900-01-01")
                End If

                If cstField(i).GetValue(0, "", Nothing) = "" Then

                    cstField(i).dateEdit.CustomFormat = " "
                    cstField(i).dateEdit.Format = DateTimePickerFormat.Custom
                End If
            End If

            ' Copying only happens on full entry forms; copied values are applied after record
            ' values and so take their place.
            If Not nSummary And Not FormSearch Then
                'IF DOING A COPY FROM EXISTING CLIENT
                If CopyClient And cstField(i).ValueVisible Then
                    cstField(i).SetValue(CopyLinkClient(i, TypeCount))

                End If

                'IF DOING A COPY ON SEARCH
                If FormType = 1 And cstField(i).ValueVisible And gCopyFromSearch And cstField(i).Type <> "Start Group" And cstField(i).Type <> "Check Box" Then

                    Dim Value As String
                    Value = CopyFromSearch(cstField(i).FieldName)
                    If Value.Length > 0 Then
                        cstField(i).SetValue(Value)

                    End If

                End If

            End If

            If gEditMode = 1 Then
                cstField(i).ComboClickOption()
            End If

            cstField(i).FieldResize()

            FieldCount += 1
            ActualCount += 1


            ' Summary views, labels and group ends are left out of tab navigation.
            If nSummary Or cstField(i).Type = "Label" Or cstField(i).Type = "End Group" Then
                cstField(i).TabStop = False
            Else
                cstField(i).TabStop = True
            End If
        Next

        gNoUodateGroup = False


        LogTime("LOADLIST")
        gNoControlResize = True

        If gEditMode = 0 Then
            gLoadingForm = False

            ' This second pass runs after gLoadingForm is cleared, so the fields switch to editing
            ' with loading finished.
            For i = 0 To TypeCount - 1

                cstField(i).EditMode()
                cstField(i).UpdateEdit()
            Next
        End If

        '***********************************************IMPORTANT
        ResetSearchIndex()

        ' The record select is only closed when one was opened successfully above.
        If IntOK Then
            InputCloseSelect(0)
        End If

        CheckGrid(IntOK, GroupID)

        ' Ordering runs twice, first with False and then with True, before the fixed Date, ID and
        ' service fields are sent behind the others.
        Call UpdateOrder(False)
        Call UpdateOrder(True)

        CF_ServiceType.SendToBack()
        CustomFieldDate.SendToBack()
        CustomFieldID.SendToBack()

        UpdateZOrder()

        ' The date button only shows in gEditMode 1 when no fields were created and the form is
        ' not a query, search or report filter.
        If FieldCount = 0 And gEditMode = 1 And QueryMode = 0 And nFormSearch = False And IsCustomReportFilter = False Then
            CustomFieldDate.ShowButton(1, True, 0)

        Else
            CustomFieldDate.ShowButton(1, False, 0)

        End If

        ' gNoReset covers the visibility changes and UpdateCF_Fields and is cleared right after.
        gNoReset = True
        If (QueryMode = 0 And IsCustomReportFilter = False And nFormType <= 2) Then
            CustomFieldID.Visible = True

        Else
            CustomFieldID.Visible = False

        End If

        If QueryMode = 0 And nSummary = False And IsCustomReportFilter = False Then
            CustomFieldDate.Visible = True

        Else
            CustomFieldDate.Visible = False

        End If

        Call UpdateCF_Fields()
        gNoReset = False

        For i = 0 To TypeCount - 1

            ' This reads (Search And FormSearch) Or Not FormSearch: on search forms only
            ' searchable fields are processed.
            If cstField(i).Type <> "" And (cstField(i).Search And FormSearch Or Not FormSearch) Then
                ' Only empty drop-downs with no autocomplete source, not of Resource type and not
                ' deleted are filled; the chosen text is then copied from txtEdit and the
                ' selection collapsed.
                If cstField(i).Type = "Drop Down Menu" And cstField(i).cmbEdit.AutoCompleteSource = AutoCompleteSource.None And cstField(i).cmbEdit.Items.Count = 0 And cstField(i).nFType <> "Resource" And cstField(i).Delete = 0 Then
                    AutoFill(cstField(i).cmbEdit, IDCode, cstField(i).FieldName, FieldCrypt(i))

                    'GET THE USER SELECTED VALUE!

                    cstField(i).cmbEdit.Text = cstField(i).txtEdit.Text
                    cstField(i).cmbEdit.SelectionStart = 0
                    cstField(i).cmbEdit.SelectionLength = 0

                End If
            End If

            If cstField(i).DSS_RefFieldName = "0" Then
                'VALIDATING:
                SortCombo(cstField(i).cmbEdit)
            End If

            ' Suburb lists for both address kinds are trimmed to entries that pass CheckSuburb.
            If cstField(i).nFType = "AddressSuburb" Or cstField(i).nFType = "PAddressSuburb" Then
                ValidateAddressList(cstField(i).cmbEdit)

            End If

        Next

        ' Groups are updated once here, after gNoUodateGroup was cleared, and each field then runs
        ' its load-time form update.
        Call UpdateGroup()

        For i = 0 To TypeCount - 1
            cstField(i).UpdateFormOnLoad()
        Next

        nSaveMode = 1
        ' The update timer is only started once the whole load has finished.
        TimerUpdate.Enabled = True

        ResumeLayout()

        gNoControlResize = False

        LogTime("FINISH_LOADLIST")

        ' Mid drops the trailing ", " of the collected labels, so "Phone, Email, " becomes "Phone,
        ' Email"; the message is only set for tclientdetails and is cleared otherwise.
        If Len(strUnMatchedFields) > 0 And IDCode = "tclientdetails" Then
            gUpdateClientMessage = " - PLEASE UPDATE!  " & Mid(strUnMatchedFields, 1, Len(strUnMatchedFields) - 2)

        Else
            gUpdateClientMessage = ""

        End If


    End Sub

    ''' <summary>
    ''' Removes from the combo every item that fails CheckSuburb.
    ''' </summary>
    Public Sub ValidateAddressList(ByRef sender As ComboBox)
        Dim j As Integer = 0
        Do While j < sender.Items.Count
            If CheckSuburb(sender.Items(j)) = False Then
                sender.Items.RemoveAt(j)
                ' Stepping back after RemoveAt lets the increment revisit the same index: removing
                ' item 1 of [A, B, C] sets j to 0, then 1, which now holds C.
                j = j - 1

            End If

            j = j + 1
        Loop


    End Sub

End Class
