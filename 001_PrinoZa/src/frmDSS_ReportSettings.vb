' Collects the settings for a DEX export and publishes them into global variables for use
' elsewhere. These settings are the outlet, an optional activity, the date range, the client-count
' and de-identification options, the per-activity remap flags and the output file path. Load fills
' the outlet and activity lists from toutlet, builds the remap grid from OutletActivityOrgList and
' the stored tremap rows, and proposes a path through GeneratePath. btnOK validates the outlet,
' writes every grid row back to tremap, rebuilds RemapList, derives the outlet prefix, the period
' dates and an SQL outlet filter, then sets OK and closes. Callers read OK after the form closes.
Imports System.IO
Public Class frmDSS_ReportSettings
    ''' <summary>
    ''' Set to True only at the end of a completed btnOK_Click and set to False when no outlet is
    ''' chosen; nothing in this form resets it on load.
    ''' </summary>
    Public OK As Boolean
    ''' <summary>
    ''' Base file name without folder or extension, rebuilt by GeneratePath each time the outlet or
    ''' folder changes.
    ''' </summary>
    Public Name As String
    ''' <summary>
    ''' Once the folder dialog returns OK, GeneratePath uses PathSelected instead of the desktop
    ''' folder for every later rebuild.
    ''' </summary>
    Dim PathChanged As Boolean
    Dim PathSelected As String


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If cmbOutlet.Text.Length = 0 Then
            MsgBox("Please Select an Outlet.")
            OK = False
            Exit Sub
        End If
        ' Both filters are emptied first so that the early return for a single outlet leaves no
        ' filter from an earlier run.
        gOutletFilter = ""
        gFilterSQL = ""
        gClientCountSetting = ComboBoxClientCount.Text
        gUniqueSessionItem = chkUniqueSessionItem.Checked
        gNoGroupsER = CheckBoxERGroups.Checked
        gDuplicateClientScore = chkDuplicateFamilyScore.Checked
        Call GetOrganisationActivitData()

        ' RemapList is rebuilt from scratch from the grid, and only rows with at least one box
        ' ticked are added to it.
        RemapList.Clear()
        Dim rm As ActivityRemap
        For i = 0 To DataGridViewRemap.Rows.Count - 1
            rm = New ActivityRemap
            ' The Tag holds the activity ID as text, set in Load; Val turns it back into a number.
            rm.ActivityID = Val(DataGridViewRemap.Rows(i).Tag)
            ' A checkbox cell that was never ticked holds Nothing, which does not compare equal to
            ' True, so it yields 0.
            If DataGridViewRemap.Rows(i).Cells(1).Value = True Then
                rm.RemapCase = 1
            Else
                rm.RemapCase = 0
            End If
            If DataGridViewRemap.Rows(i).Cells(2).Value = True Then
                rm.RemapSession = 1
            Else
                rm.RemapSession = 0
            End If


            ' Every grid row is saved to tremap, ticked or not. Whether a row with this ID already
            ' exists decides which form of InputUpdate is called.
            InputClear("tremap")
            Call InputAdd(DataGridViewRemap.Rows(i).Cells(0).Value, "activity_name",,)
            Call InputAdd(JStrL(rm.ActivityID), "activity_id",,)
            Call InputAdd(JStrL(rm.RemapCase), "remap_case",,)
            Call InputAdd(JStrL(rm.RemapSession), "remap_session",,)

            If GetTotal("tremap WHERE id='" + JStrL(rm.ActivityID) + "'") = 0 Then
                InputUpdate(rm.ActivityID)
            Else
                InputUpdate(rm.ActivityID, False)
            End If

            If rm.RemapCase = 1 Or rm.RemapSession = 1 Then
                RemapList.Add(rm)
            End If

        Next

        ' The prefix starts empty and can take the override. With more than one outlet name it
        ' becomes the hex of a key derived from the outlet text. The gRSID checks below can then
        ' replace or clear it again.
        OUTLETPREFIX = ""
        If gOveridePrefix.Length > 0 Then OUTLETPREFIX = gOveridePrefix

        If g_oulet_name_list.Count > 1 Then
            OUTLETPREFIX = Hex(functionGetKeyFromString(cmbOutlet.Text))
        End If

        'CHANGE ACTIVITY ID
        If Not IsNothing(gRSID) AndAlso gRSID = "BTNIZIWN957159" Then
            ' For this gRSID the prefix is kept only when the emergency relief activity is
            ' selected. In that case every list entry with that name gets a fixed ID; otherwise
            ' the prefix is cleared.
            If cmbOutletActivity.Text = "Financial Crisis and Material Aid - Emergency Relief" Then
                OUTLETPREFIX = Hex(functionGetKeyFromString(cmbOutlet.Text))
                For i = 0 To OutletActivityOrgList.Count - 1
                    If OutletActivityOrgList.Item(i).ActivityName = "Financial Crisis and Material Aid - Emergency Relief" Then
                        OutletActivityOrgList.Item(i).ID = 45882
                    End If
                Next
            Else
                OUTLETPREFIX = ""
            End If
        End If

        'CHANGE ACTIVITY ID
        If Not IsNothing(gRSID) AndAlso gRSID = "ZZDGONAP872030" Then
            ' For these gRSID values the prefix is always cleared, whatever the outlet count or
            ' override set above.
            OUTLETPREFIX = ""
        End If

        'CHANGE ACTIVITY ID
        If Not IsNothing(gRSID) AndAlso gRSID = "MGYDSVVE724698" Then
            OUTLETPREFIX = ""
        End If

        'CHANGE ACTIVITY ID
        If Not IsNothing(gRSID) AndAlso gRSID = "FFUVWFTE638815" Then
            OUTLETPREFIX = ""
        End If
        ' EndDec is a midnight value, so any time later on its own day already falls outside the
        ' window checked below.
        Dim StartOct As DateTime = New Date(2019, 12, 1)
        Dim EndDec As DateTime = New Date(2020, 2, 29)

        If (DateTime.Now >= StartOct) And (DateTime.Now <= EndDec) Then
            'CHANGE ACTIVITY ID
            If Not IsNothing(gRSID) AndAlso gRSID = "VESWCXQR299308" Then
                ' Each gRSID here rewrites the ID of every emergency relief entry to its own fixed
                ' value. Because the remap loop has already run, the tremap rows and RemapList
                ' keep the IDs from before this rewrite.
                For i = 0 To OutletActivityOrgList.Count - 1
                    If OutletActivityOrgList.Item(i).ActivityName = "Financial Crisis and Material Aid - Emergency Relief" Then
                        OutletActivityOrgList.Item(i).ID = 41710
                    End If
                Next
            End If

            'CHANGE ACTIVITY ID
            If Not IsNothing(gRSID) AndAlso gRSID = "FFUVWFTE638815" Then
                For i = 0 To OutletActivityOrgList.Count - 1
                    If OutletActivityOrgList.Item(i).ActivityName = "Financial Crisis and Material Aid - Emergency Relief" Then
                        OutletActivityOrgList.Item(i).ID = 41663
                    End If
                Next
            End If

            'CHANGE ACTIVITY ID
            If Not IsNothing(gRSID) AndAlso gRSID = "RVMEZFRP713325" Then
                For i = 0 To OutletActivityOrgList.Count - 1
                    If OutletActivityOrgList.Item(i).ActivityName = "Financial Crisis and Material Aid - Emergency Relief" Then
                        OutletActivityOrgList.Item(i).ID = 41451
                    End If
                Next
            End If

            'CHANGE ACTIVITY ID
            If Not IsNothing(gRSID) AndAlso gRSID = "LYXBIQKY168396" Then
                For i = 0 To OutletActivityOrgList.Count - 1
                    If OutletActivityOrgList.Item(i).ActivityName = "Financial Crisis and Material Aid - Emergency Relief" Then
                        OutletActivityOrgList.Item(i).ID = 38763
                    End If
                Next
            End If
        End If

        gDeIdentifyALLClients = chkDeIdentify.Checked
        ' The month of StartDate picks the half-year, which starts on the 1st. A start on day 5 of
        ' month 8 gives a period from "<year>-07-01" to "<year>-12-31".
        If StartDate.Value.Month >= 1 And StartDate.Value.Month <= 6 Then
            gReportStartReportPeriodDate = StartDate.Value.Year.ToString & "-01-01"
            gReportEndReportPeriodDate = StartDate.Value.Year.ToString & "-06-30"
        Else
            gReportStartReportPeriodDate = StartDate.Value.Year.ToString & "-07-01"
            gReportEndReportPeriodDate = StartDate.Value.Year.ToString & "-12-31"
        End If

        ' The end date gets " 23:59:59" so the whole last day is included. When EndDate is hidden,
        ' the range is the single start day up to 23:59:59.
        gReportStartDate = Format(StartDate.Value, "yyyy-MM-dd")
        If EndDate.Visible = True Then
            gReportEndDate = Format(EndDate.Value, "yyyy-MM-dd") + " 23:59:59"
        Else
            gReportEndDate = Format(StartDate.Value, "yyyy-MM-dd") + " 23:59:59"
        End If

        If Trim(cmbOutletActivity.Text).Length > 0 Then
            ' Every ".xml" in the path gets the activity appended, with spaces turned into
            ' underscores. For example, "X.xml" with activity "A B" becomes "X_A_B.xml".
            txtPath.Text = Replace(txtPath.Text, ".xml", "_" & Replace(cmbOutletActivity.Text, " ", "_") & ".xml")
        End If

        gDexFilePath = txtPath.Text

        ' Counts the rows returned by the distinct query, which gives the number of distinct
        ' outlet names.
        Dim l = 0

        SelQuery("SELECT DISTINCT name FROM toutlet")
        Do While slsGetRow(0)
            l = l + 1
        Loop
        ' With exactly one outlet, no filter is needed. Close does not end this handler, so OK and
        ' the activity lookup are still set before returning.
        If l = 1 And cmbOutlet.Items.Count = 1 Then
            gOutletFilter = ""
            gOutletFilterName = cmbOutlet.Items(0)
            Me.Close()
            OK = True
            Call lookupFilterID()
            Exit Sub
        End If

        Dim IDArr As New List(Of String)
        ' Collects the IDs of outlets whose encoded name matches either name column, plus outlets
        ' with no name, doubling quotes inside the SQL literal.
        SelQuery("SELECT * FROM toutlet WHERE dss_outlet_name2='" + Replace(InputEncrypt(cmbOutlet.Text, 2), "'", "''") + "' or dss_outlet_name='" + Replace(InputEncrypt(cmbOutlet.Text, 2), "'", "''") + "' or dss_outlet_name is null or dss_outlet_name=''")
        Do While slsGetRow(0)
            IDArr.Add(InputGet("id"))
        Loop

        ' Builds the filter from the IDs. For IDs 3 and 7 the result is "AND
        ' (tgservice.outlet_id='3' OR tgservice.outlet_id='7' )"; "OR " is added only once the
        ' text is longer than the opening "AND (". If no ID matches, the filter stays empty.
        If IDArr.Count >= 1 Then
            gOutletFilter = "AND ("
            gOutletFilterName = cmbOutlet.Text
            For Each r As String In IDArr
                If gOutletFilter.Length > 5 Then
                    gOutletFilter = gOutletFilter & "OR "
                End If
                gOutletFilter = gOutletFilter & "tgservice.outlet_id='" & r & "' "
            Next
            gOutletFilter = gOutletFilter & ")"
        End If

        OK = True
        Call lookupFilterID()


        Me.Close()
    End Sub
    ''' <summary>
    ''' With no activity chosen, both IDs are 0. Otherwise the org-outlet ID depends on
    ''' gOutletFilterName, so this must run after that name is set in btnOK_Click.
    ''' </summary>
    Sub lookupFilterID()
        If cmbOutletActivity.Text.Length = 0 Then
            gFilterActivityID = 0
            gFilterActivityOrgID = 0
            Exit Sub
        End If
        gFilterActivityID = GetActivityID(cmbOutletActivity.Text)
        gFilterActivityOrgID = LookUpOrgOutletActivityID(cmbOutletActivity.Text, gOutletFilterName)
    End Sub
    Private Sub frmDSS_ReportSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This is only an initial height; the end of Load recomputes it so the advanced area
        ' starts hidden.
        Me.Height = 408
        gFilterActivityID = 0
        PathChanged = False

        cmbOutletActivity.Items.Clear()
        Call OutletActivitiesDropDown(cmbOutletActivity)

        'CHANGE ACTIVITY ID
        Dim i As Integer
        ' For this gRSID the emergency relief activity is added to the dropdown if the list lacks
        ' it, and it is never added twice.
        If Not IsNothing(gRSID) AndAlso gRSID = "BTNIZIWN957159" Then
            Dim found As Boolean = False
            For i = 0 To cmbOutletActivity.Items.Count - 1
                If cmbOutletActivity.Items(i) = "Financial Crisis and Material Aid - Emergency Relief" Then
                    found = True
                End If
            Next
            If found = False Then
                cmbOutletActivity.Items.Add("Financial Crisis and Material Aid - Emergency Relief")
            End If
        End If

        cmbOutlet.Items.Clear()
        ' Both outlet name columns are read for each row, trimmed, and added only if they are
        ' non-blank and not yet in the list.
        SelQuery("SELECT * FROM toutlet")
        Dim outletName = ""
        Do While slsGetRow(0)
            outletName = Trim(InputGet("dss_outlet_name", 2))
            If outletName.Length > 0 And cmbOutlet.Items.Contains(outletName) = False Then cmbOutlet.Items.Add(outletName)
            outletName = Trim(InputGet("dss_outlet_name2", 2))
            If outletName.Length > 0 And cmbOutlet.Items.Contains(outletName) = False Then cmbOutlet.Items.Add(outletName)
            i = i + 1
        Loop
        InputCloseSelect()
        ' The outlet is preselected before GeneratePath so that the proposed file name uses it.
        cmbOutlet.Text = GetDSSOutletName(gOutletName)

        GeneratePath()

        DataGridViewRemap.Columns.Clear()
        DataGridViewRemap.Rows.Clear()
        DataGridViewRemap.AllowUserToAddRows = False
        DataGridViewRemap.Columns.Add("Activity", "Activity")
        DataGridViewRemap.Columns(0).ReadOnly = True
        DataGridViewRemap.Columns(0).Width = 130

        Dim RemapCaseCol As New DataGridViewCheckBoxColumn()
        RemapCaseCol.HeaderText = "Remap to one Case per Client"
        DataGridViewRemap.Columns.Add(RemapCaseCol)

        Dim RemapSessionCol As New DataGridViewCheckBoxColumn()
        RemapSessionCol.HeaderText = "Remap to one Session per Day"
        DataGridViewRemap.Columns.Add(RemapSessionCol)

        ' Each row is inserted at the top, so the grid shows the list in reverse order and row 0
        ' is always the row being filled. tremap is scanned until the first row with a matching
        ' activity_id, and that row sets the ticks.
        For i = 0 To OutletActivityOrgList.Count - 1
            DataGridViewRemap.Rows.Insert(0)
            DataGridViewRemap.Rows(0).Tag = OutletActivityOrgList.Item(i).ID.ToString
            DataGridViewRemap.CurrentCell = DataGridViewRemap.Item(0, 0)
            DataGridViewRemap.Rows(0).Cells(0).Value = OutletActivityOrgList.Item(i).ActivityName
            SelQuery("SELECT * FROM tremap")
            Do While slsGetRow(0)
                If InputGet("activity_id", 0) = Val(DataGridViewRemap.Rows(0).Tag) Then
                    If InputGet("remap_case") = "1" Then
                        DataGridViewRemap.Rows(0).Cells(1).Value = True
                    End If
                    If InputGet("remap_session") = "1" Then
                        DataGridViewRemap.Rows(0).Cells(2).Value = True
                    End If
                    Exit Do
                End If
            Loop
            InputCloseSelect()
        Next

        ' Preselects one option; btnOK_Click copies this text into gClientCountSetting.
        ComboBoxClientCount.Items.Clear()
        ComboBoxClientCount.Items.Add("Default")
        ComboBoxClientCount.Items.Add("Only 1 Client For Each ER Case")
        ComboBoxClientCount.Items.Add("Only 1 Client For Each DSS Case")
        ComboBoxClientCount.Text = "Only 1 Client For Each ER Case"

        ' w is the border and title height, so the client area ends exactly at the grid's top and
        ' hides the advanced controls.
        Dim w = Me.Height - Me.ClientSize.Height
        Me.Height = DataGridViewRemap.Top + w
    End Sub
    ''' <summary>
    ''' Strips characters that are unsafe in a file name and turns spaces into underscores, so "Main
    ''' St/North" becomes "Main_StNorth". It then builds "DEX_&lt;outlet&gt;_&lt;today as
    ''' yyyy-MM-dd&gt;.xml" in the chosen folder or on the desktop, and mirrors the result into
    ''' gDexFilePath.
    ''' </summary>
    Sub GeneratePath()
        Dim path As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
        Dim outlet As String = cmbOutlet.Text
        outlet = outlet.Replace(" ", "_")
        outlet = outlet.Replace("\", "")
        outlet = outlet.Replace("/", "")
        outlet = outlet.Replace("..", "")
        outlet = outlet.Replace(":", "")
        outlet = outlet.Replace("#", "")
        outlet = outlet.Replace("<", "")
        outlet = outlet.Replace(">", "")
        outlet = outlet.Replace("!", "")

        outlet = outlet.Replace("%", "")
        outlet = outlet.Replace("&", "")
        outlet = outlet.Replace("*", "")
        outlet = outlet.Replace("'", "")
        outlet = outlet.Replace("|", "")
        outlet = outlet.Replace("&", "")
        outlet = outlet.Replace("{", "")
        outlet = outlet.Replace("}", "")
        outlet = outlet.Replace("@", "")
        outlet = outlet.Replace("+", "")
        outlet = outlet.Replace("`", "")
        outlet = outlet.Replace("""", "") 'replace a quote

        Name = "DEX_" & outlet & "_" & Format(Date.Now, "yyyy-MM-dd")
        If PathChanged = True Then
            txtPath.Text = PathSelected & "\" & Name & ".xml"
        Else
            txtPath.Text = path & "\" & Name & ".xml"
        End If
        gDexFilePath = txtPath.Text
    End Sub
    ''' <summary>
    ''' Cancelling the dialog keeps any earlier folder choice, but the path is still regenerated,
    ''' which also refreshes the date in the name.
    ''' </summary>
    Private Sub btnFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilePath.Click

        Dim FileSelection As New FolderBrowserDialog
        FileSelection.RootFolder = Environment.SpecialFolder.Desktop
        FileSelection.SelectedPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
        FileSelection.Description = "Select Destination Path"
        If FileSelection.ShowDialog() = Windows.Forms.DialogResult.OK Then
            PathSelected = FileSelection.SelectedPath
            PathChanged = True
        End If
        GeneratePath()
    End Sub

    Private Sub chkEndDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEndDate.CheckedChanged
        ' btnOK_Click reads this visibility to decide whether EndDate or StartDate ends the range.
        If chkEndDate.Checked = True Then
            EndDate.Visible = True
        Else
            EndDate.Visible = False
        End If
    End Sub

    Private Sub CheckBoxAdvanced_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBoxAdvanced.CheckedChanged
        ' The form height grows to show the whole grid or shrinks to end at the grid's top, with
        ' the window border added back via w.
        Dim w = Me.Height - Me.ClientSize.Height
        If CheckBoxAdvanced.Checked = True Then
            cmbOutletActivity.Visible = True
            lblExport.Visible = True
            DataGridViewRemap.Visible = True
            Me.Height = DataGridViewRemap.Top + DataGridViewRemap.Height + w
        Else
            cmbOutletActivity.Visible = False
            lblExport.Visible = False
            DataGridViewRemap.Visible = False
            Me.Height = DataGridViewRemap.Top + w

        End If
    End Sub

    Private Sub cmbOutletActivity_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbOutletActivity.SelectedIndexChanged

    End Sub

    Private Sub frmDSS_ReportSettings_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        If Me.Visible = True Then
            ' Each showing starts with the advanced area collapsed; unticking a ticked box runs
            ' CheckBoxAdvanced_CheckedChanged, which resizes the form.
            CheckBoxAdvanced.Checked = False
        End If
    End Sub

    Private Sub cmbOutlet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOutlet.SelectedIndexChanged
        ' Changing the outlet regenerates the file name, which overwrites any manual edit in
        ' txtPath.
        GeneratePath()
    End Sub
End Class
