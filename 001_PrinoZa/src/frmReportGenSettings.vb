''' <summary>
''' Collects report options from the user and, when OK is pressed, writes them into shared global
''' variables such as gFilterSQL, gFilterDescription, gOutletFilter, gReportStartDate,
''' gReportEndDate, gFilterGroupSQL, gTimeIncType, gGraphOn and gStreetFilter, which report code
''' elsewhere reads after the form closes. The caller must set ServiceName, and frmNote.ReportID and
''' frmNote.Service must hold their values, before the form loads, because Load uses them to choose
''' which lists to fill and which groups to hide or disable. Load fills the combo boxes from
''' database tables and from the field list of the form in gListForm whose IDCode matches
''' ServiceName. btnOK_Click then turns the selections into a chain of " AND ..." SQL clauses plus a
''' readable description, and closes the form. Every handler that starts with On Error Resume Next
''' skips a failing statement and carries on with the next one.
''' </summary>
Public Class frmReportGenSettings
    Public DataReport As Integer
    Public IsGeneralAndClient As String
    ''' <summary>
    ''' Set by the caller before the form loads. It is matched against each form's IDCode, used as a
    ''' table name in SQL, and used as the prefix of every ListFields entry.
    ''' </summary>
    Public ServiceName As String
    ''' <summary>
    ''' Resource column name returned by GetResourceField during Load. When it is empty the resource
    ''' list stays empty. btnOK_Click overwrites it with "ReplaceField" for the Resource Journal
    ''' service.
    ''' </summary>
    Public nResField As String

    ''' <summary>
    ''' "[ALL]" is added first because the DropDownList style only accepts text that matches an
    ''' existing item, and btnOK_Click treats "[ALL]" as "no outlet filter".
    ''' </summary>
    Sub LoadOutlets()
        On Error Resume Next
        cmbOutlet.Items.Clear()
        cmbOutlet.Items.Add("[ALL]")
        SelQuery("SELECT * FROM toutlet", 0, 0, True)
        While slsGetRow(0)
            cmbOutlet.Items.Add(InputGet("name", 2, False, 0))
        End While
        cmbOutlet.AutoCompleteMode = AutoCompleteMode.Append
        cmbOutlet.DropDownStyle = ComboBoxStyle.DropDownList
        cmbOutlet.AutoCompleteSource = AutoCompleteSource.ListItems

        cmbOutlet.Text = "[ALL]"
    End Sub

    ''' <summary>
    ''' Kept parallel to the cmbGroupField items: entry i holds "ServiceName.FieldName" for the
    ''' label at item i. The blank item added to the combo after the loop has no entry here.
    ''' </summary>
    Public ListFields As New List(Of String)
    ''' <summary>
    ''' Each list is filled before its text is set, because a DropDownList combo cannot show text
    ''' that is not one of its items.
    ''' </summary>
    Private Sub frmReportGenSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        Dim cTMP As String
        Dim tTMP As String

        LoadOutlets()

        cmbUser.Items.Clear()
        ' Lists display names only for rows whose active and username values match the encrypted
        ' forms of the given literals. A blank item is appended so the user filter can be left
        ' off, and btnOK_Click skips it when the text is empty.
        SelQuery("SELECT * FROM temployee WHERE active='" + InputEncrypt("-1", 2, False) + "' AND username<>'" + InputEncrypt("admin999", 2, False) + "'", 0, 0, True)
        While slsGetRow(0)
            cmbUser.Items.Add(InputGet("displayname", 2, False, 0))
        End While
        cmbUser.AutoCompleteMode = AutoCompleteMode.Append
        cmbUser.DropDownStyle = ComboBoxStyle.DropDownList
        cmbUser.AutoCompleteSource = AutoCompleteSource.ListItems
        cmbUser.Items.Add("")
        cmbUser.Text = ""

        cmbGroupField.Items.Clear()
        ListFields.Clear()

        ' Only the first form whose IDCode equals ServiceName is read. Fields whose FieldDelete
        ' value is nonzero are skipped in both lists at once, so the labels and ListFields stay
        ' aligned index for index.
        For Each cForm In gListForm
            Dim F As Integer
            F = cForm.fList.GetValue(-1, 21230, "glbField_Count", -1)
            If cForm.IDCode = ServiceName Then
                For i = 0 To F - 1
                    If Val(cForm.fList.GetValue(i, 29405, "FieldDelete", -1)) = 0 Then
                        cmbGroupField.Items.Add(cForm.fList.GetValue(i, 23645, "LabelName", -1))
                        ListFields.Add(ServiceName + "." + cForm.fList.GetValue(i, 65172, "FieldName", -1))
                    End If
                Next

                Exit For
            End If
        Next

        cmbGroupField.AutoCompleteMode = AutoCompleteMode.Append
        cmbGroupField.DropDownStyle = ComboBoxStyle.DropDownList
        cmbGroupField.AutoCompleteSource = AutoCompleteSource.ListItems
        cmbGroupField.Items.Add("")
        cmbGroupField.Text = ""

        ' Saved streets are only listed when the table exists. btnOK_Click creates the table the
        ' first time a street is remembered.
        If CheckTableExsists("tstreet_filter", 0) Then
            cmbStreet.Items.Clear()
            SelQuery("SELECT * FROM tstreet_filter", 0, 0, True)
            While slsGetRow(0)
                cmbStreet.Items.Add(InputGet("street_list", 0, False, 0))
            End While
        End If

        ' For these two services the whole filter group is hidden and chkFilter is forced off, so
        ' the filter branch of btnOK_Click never runs for them.
        If ServiceName = "Case Note Summary" Or ServiceName = "Resource Summary" Then
            chkFilter.Checked = False
            chkFilter.Enabled = False
            GroupFilter.Visible = False
        Else
            chkFilter.Enabled = True
            GroupFilter.Visible = True
        End If

        If ServiceName = "Resource Journal" Then
            grpAge.Enabled = False
            grpRelationshipFilter.Enabled = False
            GroupCustom.Enabled = False
        Else
            grpAge.Enabled = True
            grpRelationshipFilter.Enabled = True
            GroupCustom.Enabled = True
        End If
        If ServiceName = "tclientdetails" Then
            grpResource.Enabled = False
        Else
            grpResource.Enabled = True
        End If

        'Resources
        chkListResources.Items.Clear()
        ' Called after chkFilter has been set, so the form height reflects whether the filter
        ' group is expanded.
        UpdatePanels()
        ' Resource Journal lists distinct names from tresources. Other services ask
        ' GetResourceField for a column and list that column's distinct values from the service's
        ' own table. Values read as Nothing are skipped.
        If ServiceName = "Resource Journal" Then
            SelQuery("SELECT DISTINCT resourcename FROM tresources", 0, 0, True)
            While slsGetRow(0)
                tTMP = InputGet("resourcename", 1, False, 0)
                If Not IsNothing(tTMP) Then
                    chkListResources.Items.Add(tTMP)
                End If
            End While
        Else
            nResField = GetResourceField(ServiceName)

            If Len(nResField) > 0 Then
                SelQuery("SELECT DISTINCT " & nResField & " FROM " & ServiceName, 0, 0, True)
                While slsGetRow(0)
                    tTMP = InputGet(nResField, 1, False, 0)
                    If Not IsNothing(tTMP) Then
                        chkListResources.Items.Add(tTMP)
                    End If
                End While
            End If
        End If

        'Relationship filter
        cmbType.Items.Clear()
        ' btnOK_Click maps these labels by exact text, so any renamed label needs the matching
        ' branch there changed as well.
        cmbType.Items.Add("[None]")
        cmbType.Items.Add("Singles")
        cmbType.Items.Add("Partners")
        cmbType.Items.Add("Dependents")
        cmbType.Items.Add("Clients with Dependents")
        cmbType.Items.Add("Singles with Dependents")
        cmbType.Items.Add("Partners with Dependents")
        cmbType.AutoCompleteMode = AutoCompleteMode.Append
        cmbType.DropDownStyle = ComboBoxStyle.DropDownList
        cmbType.AutoCompleteSource = AutoCompleteSource.ListItems
        cmbType.Text = "[None]"
        cmbDescription.Items.Clear()
        cmbDescription.Items.Add("[None]")
        ' Descriptions that are empty or start with a digit are left out. For example, "2 Partner"
        ' is skipped and "Spouse" is kept.
        SelQuery("SELECT DISTINCT description FROM tlink_client", 0, 0, True)
        While slsGetRow(0)
            cTMP = InputGet("description", 1, False, 0)
            tTMP = Mid(cTMP, 1, 1)
            If Len(cTMP) > 0 And InStr("0123456789", tTMP) = 0 Then
                cmbDescription.Items.Add(cTMP)
            End If
        End While
        cmbDescription.AutoCompleteMode = AutoCompleteMode.Append
        cmbDescription.DropDownStyle = ComboBoxStyle.DropDownList
        cmbDescription.AutoCompleteSource = AutoCompleteSource.ListItems
        cmbDescription.Text = "[None]"

        'Trends
        cmbTrend.Items.Clear()
        ' btnOK_Click turns these entries into gTimeIncType values 0 to 4, in this order.
        cmbTrend.Items.Add("[None]")
        cmbTrend.Items.Add("Daily")
        cmbTrend.Items.Add("Weekly")
        cmbTrend.Items.Add("Monthly")
        cmbTrend.Items.Add("Yearly")
        cmbTrend.AutoCompleteMode = AutoCompleteMode.Append
        cmbTrend.DropDownStyle = ComboBoxStyle.DropDownList
        cmbTrend.AutoCompleteSource = AutoCompleteSource.ListItems
        cmbTrend.Text = "[None]"

        ' Trends, other-services access and graphs are available only when frmNote.ReportID is
        ' -100. For any other value they are disabled and cleared.
        If frmNote.ReportID <> -100 Then
            cmbTrend.Enabled = False

            chkOtherServices.Checked = False
            chkOtherServices.Enabled = False

            chkGraph.Enabled = False
            chkGraph.Checked = False
        Else
            cmbTrend.Enabled = True


            chkOtherServices.Enabled = True

            chkGraph.Enabled = True
        End If
        ' The related-count option is shown, and checked by default, only for ReportID -100 or
        ' -120, and never when the service is tclientdetails.
        If (frmNote.ReportID <> -100 And frmNote.ReportID <> -120) Or (frmNote.Service = "tclientdetails") Then
            chkRelated.Checked = False
            chkRelated.Visible = False
        Else
            chkRelated.Checked = True
            chkRelated.Visible = True
        End If

        ComboBoxActivity.Items.Clear()
        ComboBoxActivity.Text = ""

        ComboBoxServiceType.Items.Clear()
        ComboBoxServiceType.Text = ""

        ' The two fixed entries are appended after the outlet activities, and btnOK_Click
        ' recognises them by their exact text.
        OutletActivitiesDropDown(ComboBoxActivity, False)
        ComboBoxActivity.Items.Add("Not a DSS Activity")
        ComboBoxActivity.Items.Add("All DSS Activities")
        ComboBoxActivity.AutoCompleteMode = AutoCompleteMode.Append
        ComboBoxActivity.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxActivity.AutoCompleteSource = AutoCompleteSource.ListItems

        ComboBoxServiceType.AutoCompleteMode = AutoCompleteMode.Append
        ComboBoxServiceType.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBoxServiceType.AutoCompleteSource = AutoCompleteSource.ListItems

    End Sub
    ''' <summary>
    ''' btnOK_Click reads EndDate only while it is visible. With this box unchecked, the report
    ''' range is the single start day.
    ''' </summary>
    Private Sub chkEndDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEndDate.CheckedChanged
        On Error Resume Next
        EndDate.Visible = chkEndDate.Checked
        If chkEndDate.Checked Then
            lblDate.Text = "Start Date"
        Else
            lblDate.Text = "      Date"
        End If
    End Sub
    ''' <summary>
    ''' The expanded height is measured from ComboBoxServiceType.Bottom. The street controls appear
    ''' only when ReportID is -140, and a height of 22 collapses the group to its caption. The OK
    ''' button and the form height are then moved to follow the group's bottom edge.
    ''' </summary>
    Sub UpdatePanels()
        On Error Resume Next
        If chkFilter.Checked Then
            If frmNote.ReportID = -140 Then
                GroupFilter.Height = ComboBoxServiceType.Bottom + 50
                Label7.Visible = True
                cmbStreet.Visible = True
                btnDeleteStreet.Visible = True
            Else
                GroupFilter.Height = ComboBoxServiceType.Bottom + 15 + 80
                Label7.Visible = False
                cmbStreet.Visible = False
                btnDeleteStreet.Visible = False
            End If
        Else
            GroupFilter.Height = 22
        End If

        btnOK.Top = GroupFilter.Bottom + 10
        Height = btnOK.Bottom + 40
        CenterToParent()
    End Sub
    Private Sub chkFilter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilter.CheckedChanged
        On Error Resume Next

        UpdatePanels()
        If chkFilter.Checked Then
        End If
    End Sub
    ''' <summary>
    ''' Subtracts Age whole years from ReportDate and returns the result as yyyy-MM-dd text, so it
    ''' compares correctly as a string. With OneYear it subtracts Age-1 years and then one day: for
    ''' Age 30, a 15 March date goes back 29 years to 14 March. A non-numeric Age gives Val 0, so
    ''' the date is not moved.
    ''' </summary>
    Public Function GetDateOffset(ByVal ReportDate As String, ByVal Age As String, Optional ByVal OneYear As Boolean = False)
        On Error Resume Next
        Dim DTE As Date
        DTE = Date.Parse(ReportDate)
        If OneYear = False Then
            DTE = DateAdd(DateInterval.Year, -Val(Age), DTE)
        Else
            DTE = DateAdd(DateInterval.Year, (-Val(Age) + 1), DTE)
            DTE = DateAdd(DateInterval.Day, -1, DTE)
        End If

        Return Format(DTE, "yyyy-MM-dd")
    End Function
    
    ''' <summary>
    ''' Rebuilds every report global from the current controls. The filter strings are cleared first
    ''' so that nothing from an earlier run is carried over.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        On Error Resume Next
        Dim CustForm(2) As CustomForm
        Dim I As Integer
        Dim DOBFld As String
        Dim tTMP As String
        Dim gSrv As String
        Dim gItemsChecked As Integer

        gFilterSQL = ""
        gFilterDescription = ""
        gOutletFilterName = ""

        gIncludeRelatedCount = chkRelated.Checked

        ' The outlet clause is stored without a leading AND, unlike gFilterSQL, and takes the form
        ' "outlet_id='<id>' " using the id of the matching toutlet row.
        If cmbOutlet.Text = "[ALL]" Then
            gOutletFilter = ""
        Else
            SelQuery("SELECT * FROM toutlet WHERE name='" + InputEncrypt(cmbOutlet.Text, 2, False) + "'", 0, 0, True)
            If slsGetRow(0) Then
                gOutletFilter = "outlet_id='" & InputGet("id", 0, False, 0) & "' "
                gOutletFilterName = cmbOutlet.Text
            End If
            InputCloseSelect(0)
        End If

        ' The end date gets " 23:59:59" appended so that text comparisons include timestamps up to
        ' the end of that day.
        gReportStartDate = Format(StartDate.Value, "yyyy-MM-dd")
        If EndDate.Visible Then
            gReportEndDate = Format(EndDate.Value, "yyyy-MM-dd") & " 23:59:59"
        Else
            gReportEndDate = Format(StartDate.Value, "yyyy-MM-dd") & " 23:59:59"
        End If
        If chkFilter.Checked Then
            ' The date-of-birth column name comes from the tclientdetails form definition loaded
            ' into CustForm(0). The age clauses below are built from it.
            For I = 0 To 2 - 1
                CustForm(I) = New CustomForm
            Next

            DOBFld = ""
            SelQuery("SELECT data FROM tform WHERE idcode='" + InputEncrypt("tclientdetails", 2, False) + "'", 0, 0, True)
            If slsGetRow(0) Then
                CustForm(0).LoadData(InputGet("data", 2, True, 0))
                DOBFld = CustForm(0).FindDOBField
            End If
            InputCloseSelect(0)

            ' Checked items are counted first so that " AND (" is only added when at least one
            ' item is ticked. With items A and C ticked, the clause becomes " AND (col='A' OR
            ' col='C' ) ", using the encrypted values.
            If chkResource.Checked Then
                If Len(nResField) > 0 Or ServiceName = "Resource Journal" Then
                    gItemsChecked = 0
                    For i = 0 To chkListResources.Items.Count - 1
                        If chkListResources.GetItemChecked(i) Then
                            gItemsChecked = gItemsChecked + 1
                        End If
                    Next
                    If gItemsChecked > 0 Then
                        If ServiceName = "Resource Journal" Then
                            gFilterDescription = gFilterDescription & "Resources; "
                            ' For Resource Journal, the literal column name "ReplaceField" is
                            ' written into the clause and also left in nResField.
                            nResField = "ReplaceField"
                        Else
                            gFilterDescription = gFilterDescription & "All clients in this service that accessed the following resources; "
                        End If

                        gFilterSQL = gFilterSQL & " AND ("
                        gItemsChecked = 0
                        For i = 0 To chkListResources.Items.Count - 1
                            If chkListResources.GetItemChecked(i) Then
                                If gItemsChecked > 0 Then
                                    gFilterSQL = gFilterSQL & " OR "
                                    gFilterDescription = gFilterDescription & ", "
                                End If
                                gFilterSQL = gFilterSQL + (nResField + "='" + InputEncrypt(chkListResources.Items(i), 1, False) + "' ")
                                gFilterDescription = gFilterDescription + chkListResources.Items(i)
                                gItemsChecked = gItemsChecked + 1
                            End If
                        Next
                        gFilterDescription = gFilterDescription & "." & vbNewLine
                        gFilterSQL = gFilterSQL & " ) "
                    End If
                End If
            End If


            ' Relation filters compare against tlink_client columns, using the encrypted
            ' description text.
            If cmbDescription.Text <> "[None]" Then

                gFilterDescription = gFilterDescription & "Filtered by relation description; " & cmbDescription.Text & vbNewLine
                gFilterSQL = gFilterSQL + (" AND tlink_client.description='" + InputEncrypt(cmbDescription.Text, 1, False) + "'")
            End If
            ' Plain types match link_type only. "with Dependents" types also require
            ' total_dep>'0'. "Clients with Dependents" has no fixed type, so it excludes Dependent
            ' instead of matching one type.
            If cmbType.Text <> "[None]" Then
                gFilterDescription = gFilterDescription & "Filtered by relation type; " & cmbType.Text & vbNewLine
                tTMP = ""
                Dim Priamry As Boolean = False
                If cmbType.Text = "Singles" Then
                    tTMP = "Single"
                ElseIf cmbType.Text = "Partners" Then
                    tTMP = "Partner"
                ElseIf cmbType.Text = "Dependents" Then
                    tTMP = "Dependent"
                ElseIf cmbType.Text = "Clients with Dependents" Then
                    tTMP = ""
                    Priamry = True
                ElseIf cmbType.Text = "Singles with Dependents" Then
                    tTMP = "Single"
                    Priamry = True
                ElseIf cmbType.Text = "Partners with Dependents" Then
                    tTMP = "Partner"
                    Priamry = True
                End If
                If Priamry = True And Len(tTMP) = 0 Then
                    gFilterSQL = gFilterSQL + (" AND tlink_client.total_dep>'0' AND tlink_client.link_type<>'" + InputEncrypt("Dependent", 1, False) + "'")
                ElseIf Priamry = True And Len(tTMP) > 0 Then
                    gFilterSQL = gFilterSQL + (" AND tlink_client.total_dep>'0' AND tlink_client.link_type='" + InputEncrypt(tTMP, 1, False) + "'")
                ElseIf Priamry = False And Len(tTMP) > 0 Then
                    gFilterSQL = gFilterSQL + (" AND tlink_client.link_type='" + InputEncrypt(tTMP, 1, False) + "'")
                End If
            End If

            If chkFromAge.Visible = True And chkFromAge.Checked = True And chkToAge.Checked = True And chkToAge.Visible = True Then
                ' Dates are compared as yyyy-MM-dd strings, whose text order matches date order.
                ' The older bound comes from the To age and the younger from the From age. With
                ' From 20 and To 30, the birth date must fall after the start date minus 31
                ' years and on or before the start date minus 20 years.
                gFilterSQL = gFilterSQL + (" AND " + DOBFld + ">'" + GetDateOffset(gReportStartDate, CStr(Val(txtToAge.Text) + 1)) + "' AND " + DOBFld + "<='" + GetDateOffset(gReportStartDate, txtFromAge.Text) + "' ")
            ElseIf chkFromAge.Visible = True And chkFromAge.Checked = True Then
                ' A single age gives a one-year window. For age 40 it runs from just after the
                ' start date minus 41 years up to the start date minus 40 years.
                gFilterSQL = gFilterSQL + (" AND " + DOBFld + ">'" + GetDateOffset(gReportStartDate, CStr(Val(txtFromAge.Text) + 1)) + "' AND " + DOBFld + "<='" + GetDateOffset(gReportStartDate, txtFromAge.Text) + "' ")
            End If
            ' The custom clauses are appended exactly as frmReportFilter left them, and only when
            ' that form produced a description.
            If chkCustom.Checked Then
                If Len(frmReportFilter.FilterDescription) > 0 Then
                    gFilterDescription = gFilterDescription & "Custom Filter;<br/>"
                    gFilterDescription = gFilterDescription & frmReportFilter.FilterDescription
                    gFilterSQL = gFilterSQL & frmReportFilter.QueryClient & frmReportFilter.QueryService
                End If
            End If
            ' This block uses frmNote.Service, not ServiceName, as the table prefix. "Not a DSS
            ' Activity" matches '0', an empty value or NULL. "All DSS Activities" matches anything
            ' above '0'. Any other entry matches the id returned by GetActivityID.
            Dim nActivityID As Long
            gSrv = frmNote.Service
            If gSrv <> "tclientdetails" Then
                If ComboBoxActivity.Text.Length > 0 Then
                    nActivityID = GetActivityID(ComboBoxActivity.Text)
                    If ComboBoxActivity.Text = "Not a DSS Activity" Then
                        gFilterSQL = gFilterSQL & " AND (" & gSrv & ".dss_outlet_activity='0' OR " & gSrv & ".dss_outlet_activity='' OR " & gSrv & ".dss_outlet_activity IS NULL )"
                    ElseIf ComboBoxActivity.Text = "All DSS Activities" Then
                        gFilterSQL = gFilterSQL & " AND " & gSrv & ".dss_outlet_activity>'0'"
                    Else
                        gFilterSQL = gFilterSQL + (" AND " + gSrv + ".dss_outlet_activity='" + JStrL(nActivityID) + "'")

                    End If
                    gFilterDescription = gFilterDescription & "Activity Filter;<br/>"
                    gFilterDescription = gFilterDescription & ComboBoxActivity.Text

                    ' A service type is only applied inside an activity selection, and it is
                    ' looked up through GetServiceID with that activity's id.
                    If ComboBoxServiceType.Text.Length > 0 Then
                        gFilterDescription = gFilterDescription & "<br/>Service Filter;<br/>"
                        gFilterDescription = gFilterDescription & ComboBoxServiceType.Text


                        gFilterSQL = gFilterSQL + (" AND " + gSrv + ".dss_service='" + JStrL(GetServiceID(nActivityID, ComboBoxServiceType.Text)) + "'")

                    End If
                End If
            End If
        Else
            gFilterSQL = ""
        End If

        ' The user filter is applied even when chkFilter is off. If several rows share the display
        ' name, the last id read wins. If none match, the clause compares emp_id with an empty
        ' string.
        If cmbUser.Text.Length > 0 Then
            Dim nUserID As String = ""
            SelQuery("SELECT id FROM temployee WHERE displayname='" + InputEncrypt(cmbUser.Text, 2, False) + "'", 0, 0, True)
            While slsGetRow(0)
                nUserID = InputGet("id", 0, False, 0)
            End While
            gFilterSQL = gFilterSQL & " AND " & ServiceName & ".emp_id='" & nUserID & "'"
            gFilterDescription = gFilterDescription & "User Filter;" & cmbUser.Text & "<br/>"
        End If
        gFilterGroupSQL = ""
        ' The loop only runs over ListFields.Count items, so the trailing blank combo item is
        ' never matched. If the text is not found, index 0 is used.
        If cmbGroupField.Text.Length > 0 Then
            Dim nGroupFieldID As Integer = 0
            For I = 0 To ListFields.Count - 1
                If cmbGroupField.Text = cmbGroupField.Items(I) Then
                    nGroupFieldID = I
                    Exit For
                End If
            Next
            gFilterGroupSQL = " GROUP BY " & ListFields.Item(nGroupFieldID)
            gFilterDescription = gFilterDescription & "Group Filter;" & cmbGroupField.Text & "<br/>"
        End If

        ' 0 means no trend, and 1 to 4 follow the Daily, Weekly, Monthly and Yearly entries.
        gTimeIncType = 0
        If cmbTrend.Text = "Daily" Then
            gTimeIncType = 1
        ElseIf cmbTrend.Text = "Weekly" Then
            gTimeIncType = 2
        ElseIf cmbTrend.Text = "Monthly" Then
            gTimeIncType = 3
        ElseIf cmbTrend.Text = "Yearly" Then
            gTimeIncType = 4
        End If
        If chkGraph.Checked Then
            gGraphOn = 1
        Else
            gGraphOn = 0
        End If
        ' A typed street is remembered for later runs. The table is created if it is missing, and
        ' a row is added only when no identical street exists; single quotes are doubled in the
        ' comparison.
        If chkFilter.Checked Then
            gStreetFilter = Trim(cmbStreet.Text)
            If gStreetFilter.Length > 0 Then
                If CheckTableExsists("tstreet_filter", 0) = False Then
                    ExeQuery("Create Table If Not Exists tstreet_filter (id INTEGER PRIMARY KEY AUTOINCREMENT, street_list)", 0)
                End If
                If GetTotal("tstreet_filter WHERE street_list='" & Replace(gStreetFilter, "'", "''") & "'", 0, 0, True) = 0 Then
                    InputClear("tstreet_filter")
                    InputAdd(gStreetFilter, "street_list", 0, False)
                    InputUpdate(0L, False, 0)
                End If
            End If
        Else
            gStreetFilter = ""
        End If

        ' The globals set above are what the caller reads once this dialog closes.
        Me.Close()
    End Sub

    ''' <summary>
    ''' btnOK_Click checks chkResource itself as well, so disabling the list only stops the user
    ''' from editing it.
    ''' </summary>
    Private Sub chkResource_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkResource.CheckedChanged
        On Error Resume Next

        If chkResource.Checked Then
            chkListResources.Enabled = True
        Else
            chkListResources.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' btnOK_Click reads the Visible and Checked state of these boxes to choose between an age
    ''' range and a single age.
    ''' </summary>
    Private Sub chkToAge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkToAge.CheckedChanged
        On Error Resume Next

        If chkToAge.Checked Then
            txtToAge.Visible = True
            chkFromAge.Text = "From"
        Else
            chkFromAge.Text = "Age"
            txtToAge.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Unchecking From hides the To box without unchecking it. That is enough, because btnOK_Click
    ''' also requires chkToAge.Visible.
    ''' </summary>
    Private Sub chkFromAge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFromAge.CheckedChanged
        On Error Resume Next

        If chkFromAge.Checked Then
            txtFromAge.Visible = True
            chkToAge.Visible = True
        Else
            txtFromAge.Visible = False
            txtToAge.Visible = False
            chkToAge.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' IDCode must be set before Preload. The resulting FilterDescription, QueryClient and
    ''' QueryService are read later in btnOK_Click.
    ''' </summary>
    Private Sub btnDefineFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefineFilter.Click
        On Error Resume Next
        frmReportFilter.IDCode = ServiceName
        frmReportFilter.Preload()
        frmReportFilter.ShowDialog(Me)
    End Sub

    Private Sub chkCustom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCustom.CheckedChanged
        On Error Resume Next

        If chkCustom.Checked Then
            btnDefineFilter.Enabled = True

        Else
            btnDefineFilter.Enabled = False
        End If
    End Sub

    Private Sub GroupFilter_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupFilter.Enter

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        On Error Resume Next
        LaunchHelp("h_setup.html#settings", "")
    End Sub

    ''' <summary>
    ''' This global is written as soon as the box changes, not when OK is pressed.
    ''' </summary>
    Private Sub chkOtherServices_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOtherServices.CheckedChanged
        On Error Resume Next
        gReportAccessOtherService = chkOtherServices.Checked
    End Sub

    Private Sub GroupCustom_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupCustom.Enter

    End Sub

    Private Sub chkRelatedGeneric_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Clearing the activity empties the service types. Otherwise ServiceTypeDropDown refills them
    ''' for the chosen activity.
    ''' </summary>
    Private Sub ComboBoxActivity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxActivity.SelectedIndexChanged
        If ComboBoxActivity.Text.Length = 0 Then
            ComboBoxServiceType.Items.Clear()
            ComboBoxServiceType.Text = 0
        Else
            ServiceTypeDropDown(ComboBoxServiceType, ComboBoxActivity.Text)
            ComboBoxServiceType.AutoCompleteMode = AutoCompleteMode.Append
            ComboBoxServiceType.DropDownStyle = ComboBoxStyle.DropDownList
            ComboBoxServiceType.AutoCompleteSource = AutoCompleteSource.ListItems
        End If

    End Sub

    ''' <summary>
    ''' Deletes the saved row matching the trimmed text, then removes only the first combo item
    ''' equal to the current text.
    ''' </summary>
    Private Sub btnDeleteStreet_Click(sender As Object, e As EventArgs) Handles btnDeleteStreet.Click
        ExeQuery("DELETE FROM tstreet_filter WHERE street_list='" & Replace(Trim(cmbStreet.Text), "'", "''") & "'", 0)
        For I = 0 To cmbStreet.Items.Count - 1
            If cmbStreet.Text = cmbStreet.Items(I) Then
                cmbStreet.Items.RemoveAt(I)
                Exit For
            End If
        Next
        cmbStreet.Text = ""
    End Sub

    Private Sub cmbStreet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStreet.SelectedIndexChanged

    End Sub
End Class
