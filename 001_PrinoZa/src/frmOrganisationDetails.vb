''' <summary>
''' Collects the organisation's contact details and the current outlet name, and saves them locally
''' and, once an organisation record exists, to the server. Load fills the state and country lists,
''' rebuilds the outlet list, and loads any existing torganisation record, locking its name and
''' country. btnOK checks the required fields, then either inserts the first organisation record
''' locally or sends the changed fields to the server and saves locally only when the server answers
''' OK. It then adds the outlet to toutlet if it is new, stores it as the "Outlet" setting and
''' closes. AllowExit is shared state: the Closing handler cancels every close until btnOK has set
''' it.
''' </summary>
Public Class frmOrganisationDetails

    ''' <summary>
    ''' False from Load until btnOK reaches its end; while it is False the Closing handler cancels
    ''' every close, so a successful OK is the only way out of the form.
    ''' </summary>
    Dim AllowExit As Boolean

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' A failing statement does not stop this handler; execution resumes at the next statement.
        ' A failed local save of the organisation record stops before the outlet step and Me.Close.
        On Error Resume Next

        ' The checks run in screen order and stop at the first empty field, so the user sees one
        ' message at a time. Len counts raw text, so a field of only spaces passes. Fax and
        ' website are not checked and may be empty.
        If Len(txtOrgName.Text) = 0 Then
            MsgBox("Please fill in Organisation Name")
            Exit Sub
        End If

        If Len(cmbOutlet.Text) = 0 Then
            MsgBox("Please fill in Outlet Name")
            Exit Sub
        End If
        
        If Len(txtStreetAddress.Text) = 0 Then
            MsgBox("Please fill in street address")
            Exit Sub
        End If

        If Len(txtSuburb.Text) = 0 Then
            MsgBox("Please fill in suburb/town")
            Exit Sub
        End If

        If Len(txtState.Text) = 0 Then
            MsgBox("Please fill in state/province")
            Exit Sub
        End If

        If Len(txtPostcode.Text) = 0 Then
            MsgBox("Please fill in postcode")
            Exit Sub
        End If

        If Len(cmbCountry.Text) = 0 Then
            MsgBox("Please select country")
            Exit Sub
        End If

        If Len(txtemail.Text) = 0 Then
            MsgBox("Please fill in email")
            Exit Sub
        End If

        If Len(txtPhone.Text) = 0 Then
            MsgBox("Please fill in phone number")
            Exit Sub
        End If

        ' The organisation fields are staged with InputClear and InputAdd before either branch
        ' below, so the first-save and update paths both call InputUpdate on the same values,
        ' mod_date included.
        Call InputClear("torganisation")
        Call InputAdd(DateTimeNow, "mod_date")
        Call InputAdd(txtOrgName.Text, "organisation_name", 2)
        Call InputAdd(txtStreetAddress.Text, "street_address", 2)
        Call InputAdd(txtSuburb.Text, "suburb", 2)
        Call InputAdd(txtState.Text, "state", 2)
        Call InputAdd(txtPostcode.Text, "postcode", 2)

        Call InputAdd(cmbCountry.Text, "country", 2)
        Call InputAdd(txtemail.Text, "email", 2)
        Call InputAdd(txtPhone.Text, "phone_number", 2)
        Call InputAdd(txtFax.Text, "fax_number", 2)
        Call InputAdd(txtWebsite.Text, "website", 2)

        ' A count of 0 means no organisation row exists yet, so the first save goes straight to
        ' the local table without contacting the server.
        If GetTotal("torganisation") = 0 Then

            ' Err is cleared first so that, under Resume Next, Err.Number reflects only
            ' InputUpdate and not an earlier skipped statement.
            Err.Clear()
            Call InputUpdate()
            If Err.Number <> 0 Then
                MsgBox("Error: Could not save Organisation Details.")
                Exit Sub
            End If

        Else

            ' Each value is trimmed, passed through ToHex and then NoSpace before it is appended.
            ' For example, an email of " a@b " is sent as NoSpace(ToHex("a@b")). Organisation name
            ' and country are not sent; Load disables both fields once a record exists.
            Dim vData As String = gMainSite & "gcd_updatereg.php?rc="

            vData = vData + ("&idrs=" + NoSpace(ToHex(gRSID)))

            vData = vData + ("&email=" + NoSpace(ToHex(Trim(txtemail.Text))))
            vData = vData + ("&phone=" + NoSpace(ToHex(Trim(txtPhone.Text))))
            vData = vData + ("&fax=" + NoSpace(ToHex(Trim(txtFax.Text))))
            vData = vData + ("&address=" + NoSpace(ToHex(Trim(txtStreetAddress.Text))))
            vData = vData + ("&suburb=" + NoSpace(ToHex(Trim(txtSuburb.Text))))
            vData = vData + ("&state=" + NoSpace(ToHex(Trim(txtState.Text))))
            vData = vData + ("&postcode=" + NoSpace(ToHex(Trim(txtPostcode.Text))))
            vData = vData + ("&website=" + NoSpace(ToHex(Trim(txtWebsite.Text))))

            Dim vResponse As String = GetServerResponse(vData)

            ' And, not AndAlso, evaluates both sides even on an empty response. The OK value must
            ' parse to exactly 1; a missing value or any other value shows the message below. That
            ' message does not exit, so the outlet step and Me.Close still run afterwards.
            If Len(vResponse) > 0 And Val(InputGetFromString(vResponse, "OK")) = 1 Then

                Err.Clear()
                ' The update path passes 1 to InputUpdate; the first-save path above calls it with
                ' no argument.
                Call InputUpdate(1)
                If Err.Number <> 0 Then
                    MsgBox("Error: Could not save Organisation Details.")
                    Exit Sub
                End If
                ' The change is logged only after both the server update and the local save have
                ' succeeded.
                Call WriteLog("MODIFY", "Organisation Details")

            Else

                MsgBox("Error: Could not update Organisation Details.")

            End If

        End If


        ' Unlike the Len check at the top, this trims first. An outlet made only of spaces
        ' therefore stops here, after the organisation record has already been saved.
        If Trim(cmbOutlet.Text).Length = 0 Then
            MsgBox("Please enter Office Name")
            Exit Sub

        End If

        ' The name is matched in its InputEncrypt form, with single quotes doubled for the SQL
        ' literal. An existing outlet is never added twice. A new row starts with used "0", which
        ' btnDelete treats as deletable.
        If GetTotal("toutlet WHERE name='" + Replace(InputEncrypt(cmbOutlet.Text), "'", "''") + "'") = 0 And Len(Trim(cmbOutlet.Text)) > 0 Then
            Call InputClear("toutlet")
            Call InputAdd(cmbOutlet.Text, "name", 2)
            Call InputAdd("0", "used", 2)
            Call InputUpdate()
        End If

        ' The setting is written even when the outlet already existed, so UpdateOutletList shows
        ' it as the default next time.
        Call SetSetting("Outlet", cmbOutlet.Text)

        ' The flag is set just before Close so the Closing handler lets this close through.
        AllowExit = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Handles the Closing event, so the title-bar close and any other close is cancelled while
    ''' AllowExit is False.
    ''' </summary>
    Private Sub frmOrganisationDetails_FormClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        On Error Resume Next

        If Not AllowExit Then
            e.Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Public so other code can refresh the list. The items are cleared first, so repeated calls do
    ''' not add duplicates.
    ''' </summary>
    Public Sub UpdateOutletList()

        On Error Resume Next

        cmbOutlet.Items.Clear()

        Call SelQuery("SELECT * FROM toutlet")

        ' Adds one item per row returned by the query. An empty table leaves the list empty, but
        ' the saved setting is still put into the text.
        Do While slsGetRow()
            cmbOutlet.Items.Add(InputGet("name", 2))
        Loop

        ' cmbOutlet is not set to DropDownList, so this text shows even when it matches no list
        ' item, for example a saved outlet that was deleted elsewhere.
        cmbOutlet.Text = GetSetting("Outlet")

    End Sub

    Private Sub frmOrganisationDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        ' Reset on every load so a reopened form is locked again until OK succeeds.
        AllowExit = False

        txtState.Items.Clear()
        txtState.Items.Add("QLD")
        txtState.Items.Add("TAS")
        txtState.Items.Add("NSW")
        txtState.Items.Add("WA")
        txtState.Items.Add("SA")
        txtState.Items.Add("NT")
        txtState.Items.Add("ACT")
        txtState.Items.Add("VIC")
        txtState.Items.Add("OT")

        txtState.AutoCompleteMode = AutoCompleteMode.Append
        ' With DropDownList, the user can only choose listed codes. Text that matches no item
        ' leaves nothing selected, which then fails the state check in btnOK.
        txtState.DropDownStyle = ComboBoxStyle.DropDownList
        txtState.AutoCompleteSource = AutoCompleteSource.ListItems

        cmbCountry.Items.Clear()
        cmbCountry.Items.Add("Australia")
        cmbCountry.Items.Add("Canada")
        cmbCountry.Items.Add("New Zealand")
        cmbCountry.Items.Add("United Kingdom")
        cmbCountry.Items.Add("USA")
        cmbCountry.Items.Add("Albania")
        cmbCountry.Items.Add("Algeria")
        cmbCountry.Items.Add("American Samoa")
        cmbCountry.Items.Add("Andorra")
        cmbCountry.Items.Add("Angola")
        cmbCountry.Items.Add("Anguilla")
        cmbCountry.Items.Add("Antigua")
        cmbCountry.Items.Add("Argentina")
        cmbCountry.Items.Add("Armenia")
        cmbCountry.Items.Add("Aruba")
        cmbCountry.Items.Add("Austria")
        cmbCountry.Items.Add("Azerbaijan")
        cmbCountry.Items.Add("Bahamas")
        cmbCountry.Items.Add("Bahrain")
        cmbCountry.Items.Add("Bangladesh")
        cmbCountry.Items.Add("Barbados")
        cmbCountry.Items.Add("Barbuda")
        cmbCountry.Items.Add("Belgium")
        cmbCountry.Items.Add("Belize")
        cmbCountry.Items.Add("Benin")
        cmbCountry.Items.Add("Bermuda")
        cmbCountry.Items.Add("Bhutan")
        cmbCountry.Items.Add("Bolivia")
        cmbCountry.Items.Add("Bonaire")
        cmbCountry.Items.Add("Botswana")
        cmbCountry.Items.Add("Brazil")
        cmbCountry.Items.Add("Virgin islands")
        cmbCountry.Items.Add("Brunei")
        cmbCountry.Items.Add("Bulgaria")
        cmbCountry.Items.Add("Burundi")
        cmbCountry.Items.Add("Cambodia")
        cmbCountry.Items.Add("Cameroon")
        cmbCountry.Items.Add("Cape Verde")
        cmbCountry.Items.Add("Cayman isl")
        cmbCountry.Items.Add("Central African Rep")
        cmbCountry.Items.Add("Chad")
        cmbCountry.Items.Add("Channel isl")
        cmbCountry.Items.Add("Chile")
        cmbCountry.Items.Add("China")
        cmbCountry.Items.Add("Colombia")
        cmbCountry.Items.Add("Congo")
        cmbCountry.Items.Add("cook isl")
        cmbCountry.Items.Add("Costa Rica")
        cmbCountry.Items.Add("Croatia")
        cmbCountry.Items.Add("Curacao")
        cmbCountry.Items.Add("Cyprus")
        cmbCountry.Items.Add("Czech Republic")
        cmbCountry.Items.Add("Denmark")
        cmbCountry.Items.Add("Djibouti")
        cmbCountry.Items.Add("Dominica")
        cmbCountry.Items.Add("Dominican Republic")
        cmbCountry.Items.Add("Ecuador")
        cmbCountry.Items.Add("Egypt")
        cmbCountry.Items.Add("El Salvador")
        cmbCountry.Items.Add("England")
        cmbCountry.Items.Add("Equatorial Guinea")
        cmbCountry.Items.Add("Eritrea")
        cmbCountry.Items.Add("Estonia")
        cmbCountry.Items.Add("Ethiopia")
        cmbCountry.Items.Add("Faeroe isl")
        cmbCountry.Items.Add("Fiji")
        cmbCountry.Items.Add("Finland")
        cmbCountry.Items.Add("France")
        cmbCountry.Items.Add("French Guiana")
        cmbCountry.Items.Add("French Polynesia")
        cmbCountry.Items.Add("Gabon")
        cmbCountry.Items.Add("Gambia")
        cmbCountry.Items.Add("Georgia")
        cmbCountry.Items.Add("Gemany")
        cmbCountry.Items.Add("Ghana")
        cmbCountry.Items.Add("Gibraltar")
        cmbCountry.Items.Add("Great Britain")
        cmbCountry.Items.Add("Greece")
        cmbCountry.Items.Add("Greenland")
        cmbCountry.Items.Add("Grenada")
        cmbCountry.Items.Add("Guadeloupe")
        cmbCountry.Items.Add("Guam")
        cmbCountry.Items.Add("Guatemala")
        cmbCountry.Items.Add("Guinea")
        cmbCountry.Items.Add("Guinea Bissau")
        cmbCountry.Items.Add("Guyana")
        cmbCountry.Items.Add("Haiti")
        cmbCountry.Items.Add("Honduras")
        cmbCountry.Items.Add("Hong Kong")
        cmbCountry.Items.Add("Hungary")
        cmbCountry.Items.Add("Iceland")
        cmbCountry.Items.Add("India")
        cmbCountry.Items.Add("Indonesia")
        cmbCountry.Items.Add("Irak")
        cmbCountry.Items.Add("Iran")
        cmbCountry.Items.Add("Ireland")
        cmbCountry.Items.Add("Northern Ireland")
        cmbCountry.Items.Add("Israel")
        cmbCountry.Items.Add("Italy")
        cmbCountry.Items.Add("Ivory Coast")
        cmbCountry.Items.Add("Jamaica")
        cmbCountry.Items.Add("Japan")
        cmbCountry.Items.Add("Jordan")
        cmbCountry.Items.Add("Kazakhstan")
        cmbCountry.Items.Add("Kenya")
        cmbCountry.Items.Add("Kuwait")
        cmbCountry.Items.Add("Kyrgyzstan")
        cmbCountry.Items.Add("Latvia")
        cmbCountry.Items.Add("Lebanon")
        cmbCountry.Items.Add("Liberia")
        cmbCountry.Items.Add("Liechtenstein")
        cmbCountry.Items.Add("Lithuania")
        cmbCountry.Items.Add("Luxembourg")
        cmbCountry.Items.Add("Macau")
        cmbCountry.Items.Add("Macedonia")
        cmbCountry.Items.Add("Madagascar")
        cmbCountry.Items.Add("Malawi")
        cmbCountry.Items.Add("Malaysia")
        cmbCountry.Items.Add("Maldives")
        cmbCountry.Items.Add("Mali")
        cmbCountry.Items.Add("Malta")
        cmbCountry.Items.Add("Marshall isl")
        cmbCountry.Items.Add("Martinique")
        cmbCountry.Items.Add("Mauritania")
        cmbCountry.Items.Add("Mauritius")
        cmbCountry.Items.Add("Mexico")
        cmbCountry.Items.Add("Micronesia")
        cmbCountry.Items.Add("Moldova")
        cmbCountry.Items.Add("Monaco")
        cmbCountry.Items.Add("Mongolia")
        cmbCountry.Items.Add("Montserrat")
        cmbCountry.Items.Add("Morocco")
        cmbCountry.Items.Add("Mozambique")
        cmbCountry.Items.Add("Myanmar")
        cmbCountry.Items.Add("Namibia")
        cmbCountry.Items.Add("Nepal")
        cmbCountry.Items.Add("Netherlands")
        cmbCountry.Items.Add("Netherlands Antilles")
        cmbCountry.Items.Add("New Caledonia")
        cmbCountry.Items.Add("Nicaragua")
        cmbCountry.Items.Add("Niger")
        cmbCountry.Items.Add("Nigeria")
        cmbCountry.Items.Add("Norway")
        cmbCountry.Items.Add("Oman")
        cmbCountry.Items.Add("Palau")
        cmbCountry.Items.Add("Panama")
        cmbCountry.Items.Add("Papua New Guinea")
        cmbCountry.Items.Add("Paraguay")
        cmbCountry.Items.Add("Peru")
        cmbCountry.Items.Add("Philippines")
        cmbCountry.Items.Add("Poland")
        cmbCountry.Items.Add("Portugal")
        cmbCountry.Items.Add("Puerto Rico")
        cmbCountry.Items.Add("Qatar")
        cmbCountry.Items.Add("Reunion")
        cmbCountry.Items.Add("Rwanda")
        cmbCountry.Items.Add("Saba")
        cmbCountry.Items.Add("Saipan")
        cmbCountry.Items.Add("Saudi Arabia")
        cmbCountry.Items.Add("Scotland")
        cmbCountry.Items.Add("Senegal")
        cmbCountry.Items.Add("Seychelles")
        cmbCountry.Items.Add("Sierra Leone")
        cmbCountry.Items.Add("Singapore")
        cmbCountry.Items.Add("Slovac Republic")
        cmbCountry.Items.Add("Slovenia")
        cmbCountry.Items.Add("South Africa")
        cmbCountry.Items.Add("South Korea")
        cmbCountry.Items.Add("Spain")
        cmbCountry.Items.Add("Sri Lanka")
        cmbCountry.Items.Add("Sudan")
        cmbCountry.Items.Add("Suriname")
        cmbCountry.Items.Add("Swaziland")
        cmbCountry.Items.Add("Sweden")
        cmbCountry.Items.Add("Switzerland")
        cmbCountry.Items.Add("Syria")
        cmbCountry.Items.Add("Taiwan")
        cmbCountry.Items.Add("Tanzania")
        cmbCountry.Items.Add("Thailand")
        cmbCountry.Items.Add("Togo")
        cmbCountry.Items.Add("Trinidad-Tobago")
        cmbCountry.Items.Add("Tunesia")
        cmbCountry.Items.Add("Turkey")
        cmbCountry.Items.Add("Turkmenistan")
        cmbCountry.Items.Add("United Arab Emirates")
        cmbCountry.Items.Add("U.S. Virgin isl")
        cmbCountry.Items.Add("Uganda")
        cmbCountry.Items.Add("Urugay")
        cmbCountry.Items.Add("Uzbekistan")
        cmbCountry.Items.Add("Vanuatu")
        cmbCountry.Items.Add("Vatican City")
        cmbCountry.Items.Add("Venezuela")
        cmbCountry.Items.Add("Vietnam")
        cmbCountry.Items.Add("Wales")
        cmbCountry.Items.Add("Yemen")
        cmbCountry.Items.Add("Zaire")
        cmbCountry.Items.Add("Zambia")
        cmbCountry.Items.Add("Zimbabwe")

        cmbCountry.AutoCompleteMode = AutoCompleteMode.Append
        ' Same restriction as the state list: only listed countries can be chosen, and assigned
        ' text that matches no item selects nothing.
        cmbCountry.DropDownStyle = ComboBoxStyle.DropDownList
        cmbCountry.AutoCompleteSource = AutoCompleteSource.ListItems

        ' The outlet list is filled before the test values and the stored record are applied;
        ' neither of those touches cmbOutlet.
        UpdateOutletList()

        ' In test mode the fields get placeholder values. Country is then set again to
        ' "Australia", a list item, so the country check can pass; "state" matches no state code.
        If gTestInit = True Then

            txtOrgName.Text = "organisation_name"
            txtStreetAddress.Text = "street_address"
            txtSuburb.Text = "suburb"
            txtState.Text = "state"
            txtPostcode.Text = "postcode"

            cmbCountry.Text = "country"
            txtemail.Text = "email"
            txtPhone.Text = "phone_number"
            txtFax.Text = "fax_number"
            txtWebsite.Text = "website"

            cmbCountry.Text = "Australia"

        End If

        ' A stored record overrides the test values. Name and country are disabled because the
        ' server update path never sends them. InputCloseSelect runs only when the select
        ' succeeded.
        If InputSelectID("torganisation") = True Then

            txtOrgName.Text = InputGet("organisation_name", 2)
            txtOrgName.Enabled = False
            txtStreetAddress.Text = InputGet("street_address", 2)
            txtSuburb.Text = InputGet("suburb", 2)
            ' FixState's result must equal one of the codes listed above for the stored state to
            ' be selected in the DropDownList.
            txtState.Text = FixState(InputGet("state", 2))
            txtPostcode.Text = InputGet("postcode", 2)
            cmbCountry.Text = InputGet("country", 2)
            cmbCountry.Enabled = False
            txtemail.Text = InputGet("email", 2)
            txtPhone.Text = InputGet("phone_number", 2)
            txtFax.Text = InputGet("fax_number", 2)
            txtWebsite.Text = InputGet("website", 2)

            Call InputCloseSelect()

        End If

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        On Error Resume Next

        Dim vUsed As Long

        ' Counts rows with this name whose used column holds InputEncrypt("1"). Both values are
        ' compared in encrypted form, with quotes doubled as in btnOK.
        vUsed = GetTotal("toutlet WHERE name='" + Replace(InputEncrypt(cmbOutlet.Text), "'", "''") + "' AND used='" + InputEncrypt("1") + "'")

        ' An outlet that has been marked used is refused before the confirmation prompt appears.
        If vUsed > 0 Then
            MsgBox("This outlet can not be deleted.")
            Exit Sub
        End If

        If MsgBox("Do you want to Delete this outlet?", (MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then

            ' Deletes every toutlet row with this name, so duplicate rows with the same name all
            ' go together.
            ExeQuery("DELETE FROM toutlet WHERE name='" + Replace(InputEncrypt(cmbOutlet.Text), "'", "''") + "'")

        End If

        ' The setting is cleared and the list rebuilt even when the user answers No, so the outlet
        ' text is left empty either way.
        SetSetting("Outlet", "")

        UpdateOutletList()

    End Sub

    Private Sub cmbOutlet_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbOutlet.KeyUp

        On Error Resume Next

        ' Typing is passed to the shared AutoCompleteCombo_KeyUp helper. cmbOutlet stays editable,
        ' so new outlet names can still be typed.
        AutoCompleteCombo_KeyUp(cmbOutlet, e)

    End Sub

    Private Sub cmbOutlet_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOutlet.Leave

        On Error Resume Next

        ' Leaving the box is passed to the shared AutoCompleteCombo_Leave helper together with the
        ' same combo.
        AutoCompleteCombo_Leave(cmbOutlet)

    End Sub

    Private Sub cmbOutlet_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOutlet.SelectedIndexChanged

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        On Error Resume Next

        ' Opens the setup help page at the organisation-details anchor.
        LaunchHelp("h_setup.html#org_details")

    End Sub

End Class
