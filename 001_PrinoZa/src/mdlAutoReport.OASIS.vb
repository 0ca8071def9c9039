' Builds a comma-separated client export and a category summary for one report period in a single
' pass. GenerateOASIS resets the new-client flags in tclientdetails, registers every report
' category in ReportItems, checks the agency identifier, and gathers the clients with records
' between gReportStartDate and gReportEndDate into the shared DSSClientList. It then writes a
' header line and, for each client, runs a series of queries on cid_1193ef367d37c1 whose results
' are both appended to one fixed-order client line and tallied through CountItem. The text is
' saved only after the loop, and the summary counters and ReportItems are then rendered into the
' passed WebBrowser. All queries share result slot 0, which is closed with InputCloseSelect(0)
' between them.
Imports PrinoZa.mdlDSS_Patch2015
Imports System.Globalization

Partial Module mdlAutoReport

  ''' <summary>
  ''' Returns "OASIS" when the file has been written and the summary shown, and an empty string when
  ''' the agency identifier check fails or any exception is caught, so callers can tell success from
  ''' failure by the returned text alone. WB is only used at the end, when its DocumentText is
  ''' replaced with the rendered summary.
  ''' </summary>
  Public Function GenerateOASIS(ByRef WB As System.Windows.Forms.WebBrowser)


    ' Holds one ReportNode per registered category; every CountItem call later in the function
    ' adds to these nodes, and ShowDSSReport renders them at the end.
    Dim ReportItems As New List(Of ReportNode)


    Try

      ' Stored in the shared gDateNow as year-month-day text each time a report is generated.
      gDateNow = Format(Date.Now, "yyyy-MM-dd")

      ' Reloaded into the shared gConversionFile at the start of every run, before any per-client
      ' work begins.
      gConversionFile = ReadFileString(gLocalPath + "\Conversion.csv")

      ' Both flag columns are cleared on every client row first, so flags left by an earlier run
      ' cannot leak into this one.
      mdlDatabase.ExeQuery("UPDATE tclientdetails SET bool_op='0'", 0)
      mdlDatabase.ExeQuery("UPDATE tclientdetails SET bool_op_b='0'", 0)

      ' Clients whose date is before the report start get bool_op='1'; the rest keep '0'. The
      ' client loop later reads bool_op back and treats '0' as a new client, so this statement
      ' must run before the client query at the SelQuery on tclientdetails.
      mdlDatabase.ExeQuery("UPDATE tclientdetails SET bool_op='1' WHERE date<'" & gReportStartDate & "'", 0)

      ' Each name registered here is the exact text later passed as the first argument to
      ' CountItem, so renaming a category on only one side makes the two differ. The second
      ' argument names the value kind, such as "score", "string", "decimal2", "dob" or "boolean".
      AddReportItems("Client Needs Met", "score", False, ReportItems, "(GM07)", "")
      AddReportItems("Improved life skills", "score", False, ReportItems, "(OM2.1.08)", "")
      AddReportItems("Improved ability to access appropriate services", "score", False, ReportItems, "(OM2.1.05)", "")
      AddReportItems("Improved social connectedness", "score", False, ReportItems, "(OM2.1.06)", "")
      AddReportItems("Improved quality of life", "score", False, ReportItems, "(OM2.1.04)", "")
      AddReportItems("Improved in being safe and protected from harm", "score", False, ReportItems, "(OM2.1.01)", "")
      AddReportItems("Improved cultural identity / connectedness", "score", False, ReportItems, "(OM2.1.02)", "")
      AddReportItems("Improved family interactions/connectedness", "score", False, ReportItems, "(OM2.1.03)", "")
      AddReportItems("Improved capability", "score", False, ReportItems, "", "")
      AddReportItems("Reduced their domestic and family violence perpetrator behaviour", "score", False, ReportItems, "(OM2.1.09)", "")

      AddReportItems("Reason for Cessation of Services", "string", True, ReportItems, "", "")

      AddReportItems("Programme", "string", False, ReportItems, "", "")
      AddReportItems("Service", "string", False, ReportItems, "", "")

      AddReportItems("Information, Advice and Referral", "decimal2", False, ReportItems, "", "")

      AddReportItems("Gender", "string", True, ReportItems, "IS205", "")
      AddReportItems("Indigenous Status", "string", True, ReportItems, "(IS219)", "")
      AddReportItems("Culturally and Linguistically diverse backgrounds", "string", True, ReportItems, "(IS39)", "")
      AddReportItems("Internal Referrals", "string", False, ReportItems, "(IS148)", "")
      AddReportItems("External Referrals", "string", False, ReportItems, "(IS149)", "")
      AddReportItems("Source of Referral", "string", False, ReportItems, "", "")
      AddReportItems("Referrals Received", "string", False, ReportItems, "", "")
      AddReportItems("Country Of Birth", "string", True, ReportItems, "", "")
      AddReportItems("Language Spoken At Home", "string", True, ReportItems, "", "")
      AddReportItems("Age", "dob", True, ReportItems, "", "")
      AddReportItems("Birth Date Is Estimate", "boolean", True, ReportItems, "", "")
      AddReportItems("State", "string", True, ReportItems, "", "")
      AddReportItems("Suburb", "string", True, ReportItems, "", "")
      AddReportItems("Postcode", "string", True, ReportItems, "", "")
      AddReportItems("Living Arrangements", "string", True, ReportItems, "", "")
      AddReportItems("Government Pension/ Benefit Status", "string", True, ReportItems, "", "")
      AddReportItems("DVA Card Status", "string", True, ReportItems, "", "")
      AddReportItems("Accommodation Type", "string", True, ReportItems, "", "")
      AddReportItems("Has Carer", "boolean", True, ReportItems, "", "")
      AddReportItems("Carer Age", "dob", True, ReportItems, "", "")
      AddReportItems("Carer Birth Date Is Estimate", "boolean", True, ReportItems, "", "")
      AddReportItems("Carer Gender", "string", True, ReportItems, "", "")
      AddReportItems("Counselling /Support, Information and Advocacy – total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Respite Care – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      ' Only services whose Programme text does not contain "OASIS" get a category, with "
      ' (Hours)" appended when Cost is False and " (Cost)" when Cost is True. The per-client loops
      ' over OASISServiceList use the same filter and suffixes, so each registered name here has a
      ' matching CountItem call there. IndexOf is case-sensitive, so "oasis" in lower case does
      ' not exclude a service.
      For Each D As OASISService In OASISServiceList

        If D.Programme.IndexOf("OASIS") = -1 And D.Cost = False Then


          AddReportItems(String.Concat(D.Name, " (Hours)"), "decimal2", False, ReportItems, "", "")

        End If

        If D.Programme.IndexOf("OASIS") = -1 And D.Cost = True Then

          AddReportItems(String.Concat(D.Name, " (Cost)"), "decimal2", False, ReportItems, "", "")

        End If


      Next

      AddReportItems("Domestic Assistance – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Social Support – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Nursing Care Received at Home – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Nursing Care Received at Centre – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Allied Health Care Received at Home – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Allied Health Care Received at Centre – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Personal Care – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Centre-Based Respite Care – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Meals Received at Home – Total (Number Meals)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Meals Received at Centre – Total (Number Meals)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Other Food Services – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Assessment – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Case Management (A01.2.02) – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Client Care Coordination – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Home Maintenance – Total Time (Hours)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Home Modification – Total Cost (whole $)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Provision of Goods and Equipment", "string", True, ReportItems, "", "")
      AddReportItems("Formal Linen Service – Total (Number of Deliveries)", "decimal2", False, ReportItems, "", "")
      AddReportItems("Transport – Total (Number of One-way Trips)", "decimal2", False, ReportItems, "", "")

      AddReportItems("Time Taken to Collect Client Information (Minutes)", "decimal2", False, ReportItems, "", "")

      AddReportItems("Functional Screening Instrument - Housework", "string", False, ReportItems, "", "")
      AddReportItems("Functional Screening Instrument - Transport", "string", False, ReportItems, "", "")
      AddReportItems("Functional Screening Instrument - Shopping", "string", False, ReportItems, "", "")
      AddReportItems("Functional Screening Instrument - Medication", "string", False, ReportItems, "", "")
      AddReportItems("Functional Screening Instrument - Money", "string", False, ReportItems, "", "")
      AddReportItems("Functional Screening Instrument - Walking", "string", False, ReportItems, "", "")
      AddReportItems("Functional Screening Instrument - Bathing-Showering", "string", False, ReportItems, "", "")
      AddReportItems("Functional Screening Instrument - Memory Problems", "string", False, ReportItems, "", "")
      AddReportItems("Functional Screening Instrument - Behavioural Problems", "string", False, ReportItems, "", "")
      AddReportItems("Additional Functional Dependency - Communication", "string", False, ReportItems, "", "")
      AddReportItems("Additional Functional Dependency - Dressing", "string", False, ReportItems, "", "")
      AddReportItems("Additional Functional Dependency - Eating", "string", False, ReportItems, "", "")
      AddReportItems("Additional Functional Dependency - Toileting", "string", False, ReportItems, "", "")
      AddReportItems("Additional Functional Dependency - Mobility", "string", False, ReportItems, "", "")

      AddReportItems("(IS204) Number of cases per case worker (FTE positions)", "string", False, ReportItems, "", "")

      ' OI accumulates the whole export text, header first and then one line per client; nothing
      ' is written to disk until the loop has finished. DS is reused, first for the header and
      ' later as a scratch field value.
      Dim OI As String = ""
      Dim DS As String
      ' The three error counters are passed into the validate and lookup helpers for each client
      ' and carer, and their final values appear in the summary as the correction counts.
      Dim DOBErrors As Integer = 0
      Dim GenderErrors As Integer = 0
      Dim AddressErrors As Integer = 0

      ' newcasecount and closecasecount count individual records, whereas clientcountwithclosecase
      ' counts each client at most once.
      Dim newcasecount As Long = 0
      Dim closecasecount As Long = 0

      Dim clientcountwithclosecase As Long = 0

      Dim sessionscount As Long = 0

      Dim clientoverfifteen As Long = 0
      Dim clientRange As Long = 0
      Dim clientOverSeventyfive As Long = 0

      Dim clientsWithInfoRef As Long = 0


      ' gPostcode is validated before the loop because it becomes the fallback postcode for any
      ' client whose address is incomplete.
      gPostcode = validatePostcode(gPostcode)

      ' The state is compared in upper case against the eight listed codes; any other value,
      ' including an empty one, is replaced with "QLD". Like gPostcode, gState is the fallback for
      ' clients without a usable address.
      If UCase(gState) = "NSW" Or UCase(gState) = "NT" Or UCase(gState) = "QLD" Or UCase(gState) = "ACT" Or UCase(gState) = "VIC" Or UCase(gState) = "WA" Or UCase(gState) = "TAS" Or UCase(gState) = "SA" Then

      Else
        gState = "QLD"
      End If

      ' FieldFlag has four elements, indexes 0 to 3. Indexes 0 to 2 are set below only when both
      ' the activity requirement check passes and the matching column exists in tclientdetails, so
      ' the client query never reads a column that is absent from the table.
      Dim FieldFlag(3) As Boolean

      If CheckActivitySpecificRequirement("ACCOMMODATIONTYPE", "") = True And ColumnNameExists("tclientdetails", "f_cb03495ac9ecd") = True Then
        FieldFlag(0) = True
      End If

      If CheckActivitySpecificRequirement("DVACARDSTATUS", "") = True And ColumnNameExists("tclientdetails", "f_10c97b1e5d2582") = True Then
        FieldFlag(1) = True
      End If


      If CheckActivitySpecificRequirement("HASCARER", "") = True And ColumnNameExists("tclientdetails", "f_10c97c677eb1dd") = True Then
        FieldFlag(2) = True
      End If

      ' The header line starts with this marker; the agency identifier, period and counts are
      ' appended once the client list is known.
      DS = "STARTHEADER2,"


      ' The identifier must be exactly five characters after trimming. On failure the function
      ' returns an empty string before any client data is read, but the flag updates on
      ' tclientdetails above have already run.
      If Trim(gOASIS_AGENCY_IDENTFIER).Length <> 5 Then

        MsgBox("AGENCY IDENTFIER is incorrect length!")
        Return ""
      End If


      ' Slot 0 is closed first so the query below starts from a fresh result set rather than one
      ' left open before this function was called.
      mdlDatabase.InputCloseSelect(0)


      ' DSSCaseList and DSSClientListID are shared lists, cleared here so IDs from a previous run
      ' do not count toward this one.
      DSSCaseList.Clear()
      DSSClientListID.Clear()
      ' The date range is inclusive at both ends. Each record in range adds its client_id, so a
      ' client with several records appears in DSSClientListID several times; Val turns a
      ' non-numeric id into 0.
      mdlDatabase.SelQuery("SELECT * FROM cid_1193ef367d37c1 WHERE date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

      While slsGetRow(0) = True

        DSSClientListID.Add(Val(InputGet("client_id", 0, False, 0)))

      End While


      Dim ClientID As Long

      DSSClientList.Clear()

      ' Every client row except id '1' is examined; the checks below decide which ones join
      ' DSSClientList.
      mdlDatabase.SelQuery("SELECT * FROM tclientdetails WHERE id!='1'", 0, 0, True)

      While slsGetRow(0)

        ClientID = Val(InputGet("id", 0, False, 0))

        ' InClientList keeps a client from being added twice, and the client must also pass
        ' ClientInCaseList; only clients meeting both are loaded into tableClient objects.
        If InClientList(ClientID) = False And ClientInCaseList(ClientID) = True Then

          Dim D As New tableClient
          D.ClientId = ClientID

          D.GivenName = InputGet("f_c4f58ac347409", 1, False, 0)
          D.FamilyName = InputGet("f_c4f58b67f8629", 1, False, 0)

          ' The raw birth date passes through ClampDate before storage; validateDOB applies
          ' further checks when the line is built.
          D.BirthDate = ClampDate(InputGet("f_c4f58c79dc989", 0, False, 0))
          D.GenderCode = InputGet("f_c4f782901bf10", 1, False, 0)
          D.LanguageSpokenAtHomeCode = InputGet("f_c5456d54c35b0", 1, False, 0)

          D.CountryOfBirthCode = InputGet("f_fe94518c0a1d9", 1, False, 0)
          D.AboriginalOrTorresStraitIslanderOriginCode = InputGet("f_c54567555b640", 1, False, 0)

          D.HasDisabilities = InputGet("f_caf751c54a8b6", 0, False, 0)

          D.Intellectual_Learning = InputGet("f_fec55ef6929c7", 0, False, 0)
          D.Psychiatric = InputGet("f_fec55eeba70a8", 0, False, 0)
          D.Sensory_speech = InputGet("f_fec55edd7fc97", 0, False, 0)
          D.Physical = InputGet("f_fec55ec5b1b04", 0, False, 0)

          D.IsAddress = InputGet("f_c4f58e80c8589", 0, False, 0)

          D.AddressLine1 = InputGet("f_c4f58edecea89", 1, False, 0)

          D.AddressLine2 = InputGet("f_c4f58fb876629", 1, False, 0)
          D.Suburb = InputGet("f_c4f590e37f1e9", 1, False, 0)
          D.StateCode = InputGet("f_c4f591d3057a9", 1, False, 0)

          D.Postcode = InputGet("f_c4f591195a3a9", 1, False, 0)
          D.HouseholdCompositionCode = InputGet("f_cd185af47c980", 1, False, 0)

          ' Only when FieldFlag(3) is True is an empty household code replaced with the not-stated
          ' text; otherwise it stays empty and the export field is left blank.
          If FieldFlag(3) = True AndAlso D.HouseholdCompositionCode.Length = 0 Then
            D.HouseholdCompositionCode = "Not stated/Inadequately described"
          End If

          D.MainSourceOfIncomeCode = InputGet("f_cd031c87d1b7a", 1, False, 0)
          D.IncomeAmount = InputGet("f_cd031d0e52d6d", 0, False, 0)
          D.IncomeFrequencyCode = InputGet("f_fed2e0cde115c", 1, False, 0)

          D.IsUsingPsuedonym = InputGet("f_fe944f46b1af7", 0, False, 0)

          D.ConsentToProvideDetails = InputGet("f_fe9447149871d", 0, False, 0)
          D.ConsentedForFutureContacts = InputGet("f_fe944d9e6b131", 0, False, 0)

          D.IsBirthDateAnEstimate = InputGet("f_fe945056fe432", 0, False, 0)
          D.FirstArrivaDate = InputGet("f_fe94565c0c21b", 0, False, 0)

          D.MigrationVisaCategoryCode = InputGet("f_fe94593ae7af4", 1, False, 0)
          D.AncestryCode = InputGet("f_fe9459d65a70f", 1, False, 0)

          ' The value is always read into IsHomeless, but it is copied to AccommodationTypeCode
          ' only when FieldFlag(0) confirmed the column and requirement, so the accommodation
          ' field stays empty otherwise.
          D.IsHomeless = InputGet("f_cb03495ac9ecd", 1, False, 0)
          If FieldFlag(0) Then
            D.AccommodationTypeCode = D.IsHomeless
          End If

          If FieldFlag(1) Then
            D.DVACardStatusCode = InputGet("f_10c97b1e5d2582", 1, False, 0)
          End If

          If FieldFlag(2) Then
            D.HasCarer = InputGet("f_10c97c677eb1dd", 0, False, 0)
          End If


          D.Government_pension_benefit = InputGet("f_c54570fd25b60", 1, False, 0)

          ' A bool_op of "0" means the earlier UPDATE did not mark this client as dated before the
          ' report start, so the client counts as new; any other value leaves new_client at the
          ' tableClient default.
          If InputGet("bool_op", 0, False, 0) = "0" Then
            D.new_client = 1
          End If

          DSSClientList.Add(D)

        End If

      End While

      ' Header fields in order: trimmed agency identifier, report period, two constant "1" fields,
      ' then the client count, followed by the end marker padded with empty fields.
      DS = DS & Trim(gOASIS_AGENCY_IDENTFIER) & ","
      DS = DS & gOASIS_report_period & ","
      DS = DS & "1" & ","
      DS = DS & "1" & ","

      ' The count is taken from DSSClientList before the loop, and the loop writes one line per
      ' list item, so on a successful run it equals the number of client lines and the final
      ' TotalRequests.
      DS = DS & Trim(Str(DSSClientList.Count)) & ","
      DS = DS & "ENDHEADER2,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,," & vbNewLine

      OI = OI & DS

      ' These counters feed only the summary at the end; they are not written into the export
      ' file.
      Dim TotalRequests As Integer = 0
      Dim newclientcount As Integer = 0
      Dim totalhours As Double = 0
      Dim clientsWithInternalRef As Integer = 0
      Dim clientsWithExternalRef As Integer = 0
      Dim carercount As Integer = 0
      Dim newcaseplancount As Integer = 0
      Dim totalcost As Double = 0

      ' Each iteration builds one line in a fixed column order; the values are also tallied into
      ' ReportItems as they are produced. Inserting, removing or reordering an append changes
      ' every later column.
      For Each ClientItem As tableClient In DSSClientList

        ' CLIENT BASIC DETAIL SECTION

        Dim ClientLine As String = ""

        ClientLine = ClientLine & "STARTCLIENT2,"

        ClientID = ClientItem.ClientId

        If ClientItem.new_client = 1 Then
          newclientcount += 1
        End If

        Dim GivenName As String = ClientItem.GivenName
        Dim FamilyName As String = ClientItem.FamilyName

        GivenName = validateName(GivenName)
        FamilyName = validateName(FamilyName)

        ' Given and family names are validated separately and then combined by getOASISName into a
        ' single field.
        ClientLine = ClientLine & getOASISName(GivenName, FamilyName) & ","

        Dim datestr As String
        Dim age As Integer

        ' An empty estimate flag becomes "0.00", the same text form used for flags stored as
        ' "1.00" elsewhere in this function, so the lookup below always receives a value.
        Dim swapDOB As String = ClientItem.IsBirthDateAnEstimate

        If swapDOB.Length = 0 Then
          swapDOB = "0.00"
        End If

        datestr = ClientItem.BirthDate

        ' validateDOB receives the names and the DOBErrors counter reported later as D.O.B.
        ' Corrections. The value returned by CountItem for the "Age" category is used as the
        ' client's age, with -1 passed for both the new-client and client-ID arguments.
        datestr = validateDOB(datestr, swapDOB, DOBErrors, GivenName, FamilyName)
        age = CountItem("Age", datestr, ReportItems, -1, -1, 1)

        ' The thresholds are strict for the outer bands and inclusive for the middle one: age 16
        ' counts as over fifteen but 15 does not, 18 and 21 both count in the range, and only 76
        ' or above counts as over seventy-five.
        If age > 15 Then
          clientoverfifteen = clientoverfifteen + 1
        End If

        If age >= 18 And age <= 21 Then
          clientRange = clientRange + 1
        End If

        If age > 75 Then
          clientOverSeventyfive = clientOverSeventyfive + 1
        End If

        ' Date.Parse uses the current culture and throws on text it cannot read, which ends the
        ' whole run through the Catch. The output uses the invariant culture so the separator is
        ' always "/", giving for example 05/03/1940.
        Dim BirthDate = Date.Parse(datestr)
        ClientLine = ClientLine & BirthDate.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & ","

        CountItem("Birth Date Is Estimate", swapDOB, ReportItems, -1, -1, 1)
        ClientLine = ClientLine & LookupOASISCode("Date of birth estimate flag", swapDOB) & ","

        ' datestr is reused for the validated gender; GenderErrors is passed so the helper can
        ' count corrections for the summary.
        datestr = validateGender(ClientItem.GenderCode, GivenName, GenderErrors)
        CountItem("Gender", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
        ClientLine = ClientLine & LookupOASISCode("Gender", datestr) & ","

        Dim CLDCount As Integer = 0

        ' A country other than "Australia" marks the client as from a diverse background. The
        ' tally runs before the empty-value default, so an empty country is counted as empty in
        ' Country Of Birth while the export field receives the code for Australia.
        DS = ClientItem.CountryOfBirthCode

        If DS <> "Australia" Then
          CLDCount = 1
        End If

        CountItem("Country Of Birth", DS, ReportItems, ClientItem.new_client, ClientID, 1)
        If DS.Length = 0 Then
          DS = "Australia"
        End If

        ClientLine = ClientLine & LookupOASISCode("Country of birth", DS) & ","


        ' The language follows the same pattern as the country: any value other than "English"
        ' sets CLDCount, the tally sees the raw value, and an empty value is exported as English.
        DS = ClientItem.LanguageSpokenAtHomeCode

        If DS <> "English" Then
          CLDCount = 1
        End If


        CountItem("Language Spoken At Home", DS, ReportItems, ClientItem.new_client, ClientID, 1)
        If DS.Length = 0 Then
          DS = "English"
        End If
        ClientLine = ClientLine & LookupOASISCode("Main language spoken at home", DS) & ","

        ' CLDCount is a 0 or 1 flag, so a client who meets both the country and the language
        ' condition is still counted once in the diverse background category.
        If CLDCount = 1 Then
          CountItem("Culturally and Linguistically diverse backgrounds", "CLD", ReportItems, ClientItem.new_client, ClientID, 1)
        End If

        ' An empty Indigenous status is tallied as empty but exported as the code for "No".
        DS = ClientItem.AboriginalOrTorresStraitIslanderOriginCode
        CountItem("Indigenous Status", DS, ReportItems, ClientItem.new_client, ClientID, 1)
        If DS.Length = 0 Then
          DS = "No"
        End If

        ClientLine = ClientLine & LookupOASISCode("Indigenous status", DS) & ","

        Dim GS As String = ClientItem.StateCode
        Dim GP As String = ClientItem.Postcode
        Dim GUR As String = ClientItem.Suburb

        ' A failed address lookup only increments AddressErrors, which appears in the summary as
        ' Address Corrections; the values still go through the fallback check below.
        If LookUpAddress(GS, GP, GUR) = False Then
          AddressErrors = AddressErrors + 1
        End If

        ' A postcode of "0000" or an empty suburb replaces all three address parts with the global
        ' state, postcode and suburb, so a client with suburb but no valid postcode still gets a
        ' consistent set. Because gState was forced into the eight valid codes earlier, the state
        ' lookup always gets a known value in this case.
        If GP = "0000" Or GUR.Length = 0 Then
          GP = gPostcode
          GS = gState
          GUR = gSuburb
        End If

        CountItem("State", GS, ReportItems, ClientItem.new_client, ClientID, 1)
        ClientLine = ClientLine & LookupOASISCode("Australian State/Territory Identifier", GS) & ","

        CountItem("Suburb", GUR, ReportItems, ClientItem.new_client, ClientID, 1)
        ' The suburb is written as trimmed upper-case text, not as a looked-up code.
        ClientLine = ClientLine & Trim(UCase(GUR)) & ","

        CountItem("Postcode", GP, ReportItems, ClientItem.new_client, ClientID, 1)
        ClientLine = ClientLine & Trim(GP) & ","

        ' A constant "2" fills this column for every client.
        ClientLine = ClientLine & "2" & ","

        datestr = ClientItem.HouseholdCompositionCode

        ' Empty living arrangements leave the field blank and are not tallied; non-empty values
        ' are both tallied and converted by the lookup.
        If datestr.Length > 0 Then
          CountItem("Living Arrangements", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & LookupOASISCode("Living Arrangements", datestr) & ","
        Else
          ClientLine = ClientLine & ","
        End If

        datestr = ClientItem.Government_pension_benefit

        ' An empty pension or benefit value is exported as "9" and is not tallied.
        If datestr.Length > 0 Then
          CountItem("Government Pension/ Benefit Status", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & LookupOASISCode("Government pension/benefit", datestr) & ","
        Else
          ClientLine = ClientLine & "9" & ","
        End If

        datestr = ""

        ' The DVA value is used only when FieldFlag(1) is set; otherwise datestr stays empty and
        ' the field is left blank.
        If FieldFlag(1) = True Then
          datestr = ClientItem.DVACardStatusCode
        End If

        If datestr.Length > 0 Then
          CountItem("DVA Card Status", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & LookupOASISCode("DVA card status", datestr) & ","
        Else
          ClientLine = ClientLine & "" & ","
        End If


        datestr = ""


        ' Likewise the accommodation value is used only when FieldFlag(0) is set; an empty or
        ' unavailable value is exported as "99".
        If FieldFlag(0) = True Then
          datestr = ClientItem.AccommodationTypeCode
        End If


        If datestr.Length > 0 Then
          CountItem("Accommodation Type", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & LookupOASISCode("Accommodation Setting", datestr) & ","
        Else
          ClientLine = ClientLine & "99" & ","
        End If


        ' CarerArray uses indexes 0 to 5: 0 holds "1" for a carer or "2" for none, 1 and 2 the
        ' names, 3 the gender, 4 the birth date and 5 the estimate flag. The query sorts records
        ' newest first, so the carer details come from the latest record in the period with
        ' f_1194f2ff80f97a set to '1.00'.
        Dim CarerArray(10) As String
        SelQuery("SELECT * FROM cid_1193ef367d37c1 WHERE f_1194f2ff80f97a='1.00' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "' ORDER BY date DESC", 0, 0, True)

        If slsGetRow(0) Then
          CarerArray(0) = "1"

          CarerArray(1) = InputGet("f_1194f3191d9208", 1, False, 0)
          CarerArray(2) = InputGet("f_1194f32c5a2b79", 1, False, 0)

          CarerArray(3) = InputGet("f_1194f33ece45b3", 1, False, 0)

          CarerArray(4) = InputGet("f_1194f34d603605", 0, False, 0)
          CarerArray(5) = InputGet("f_1194f36eb4e3f2", 0, False, 0)

          ' As for the client, an empty carer estimate flag becomes "0.00" before it is tallied
          ' and written.
          If CarerArray(5).Length = 0 Then CarerArray(5) = "0.00"

          ' carercount rises once per client with at least one matching record, however many such
          ' records exist.
          carercount = carercount + 1

        Else
          CarerArray(0) = "2"
        End If


        ' When there is no carer, the name, birth date, estimate flag and gender columns below are
        ' still written as empty fields so that later columns keep their positions.
        ClientLine = ClientLine & CarerArray(0) & ","

        If CarerArray(0) = "1" Then

          CountItem("Has Carer", "1.00", ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & getOASISName(CarerArray(1), CarerArray(2)) & ","
        Else
          ClientLine = ClientLine & "" & ","
        End If

        If CarerArray(0) = "1" Then
          datestr = validateDOB(CarerArray(4), CarerArray(5), DOBErrors, CarerArray(1), CarerArray(2))

          CountItem("Carer Age", datestr, ReportItems, ClientItem.new_client, ClientID, 1)

          Dim Birthdate2 = Date.Parse(datestr)
          ClientLine = ClientLine & Birthdate2.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & ","

        Else
          ClientLine = ClientLine & "" & ","
        End If


        If CarerArray(0) = "1" Then
          CountItem("Carer Birth Date Is Estimate", CarerArray(5), ReportItems, ClientItem.new_client, ClientID, 1)
          ' The carer estimate flag is written as its stored text, for example "1.00", rather than
          ' through a code lookup as the client flag is.
          ClientLine = ClientLine & CarerArray(5) & ","
        Else
          ClientLine = ClientLine & "" & ","
        End If

        If CarerArray(0) = "1" Then
          datestr = validateGender(CarerArray(3), CarerArray(1), GenderErrors)
          CountItem("Carer Gender", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & LookupOASISCode("Gender", datestr) & ","
        Else
          ClientLine = ClientLine & "" & ","
        End If

        ' Nine empty fields keep the column count fixed before the service totals begin.
        ClientLine = ClientLine & "" & ","
        ClientLine = ClientLine & "" & ","
        ClientLine = ClientLine & "" & ","
        ClientLine = ClientLine & "" & ","
        ClientLine = ClientLine & "" & ","
        ClientLine = ClientLine & "" & ","
        ClientLine = ClientLine & "" & ","
        ClientLine = ClientLine & "" & ","
        ClientLine = ClientLine & "" & ","


        ' These per-service sums only feed CountItem and totalhours; nothing from this loop or the
        ' cost loop below is appended to ClientLine. The service name is compared through
        ' InputEncrypt with the same second argument 1 that InputGet uses when reading the column
        ' back as plain text.
        For Each ServiceTest As OASISService In OASISServiceList

          If ServiceTest.Programme.IndexOf("OASIS") = -1 And ServiceTest.Cost = False Then
            SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt(ServiceTest.Name, 1, False) & "'  AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

            If slsGetRow(0) Then

              ' The summed value is divided by 60 to give hours, so a sum of 90 becomes 1.5 before
              ' JStrD formats it. An aggregate query without GROUP BY returns one row even when no
              ' records match, and Val of an empty value is 0.
              datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

              totalhours = totalhours + Val(datestr)

              CountItem(ServiceTest.Name & " (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)

            End If

            InputCloseSelect(0)

          End If

        Next

        For Each ServiceTest As OASISService In OASISServiceList

          If ServiceTest.Programme.IndexOf("OASIS") = -1 And ServiceTest.Cost = True Then
            ' Cost services sum the cost column as is, with no division, and the raw text is
            ' tallied.
            SelQuery("SELECT sum(f_1193edc7e45fc2) as scost FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt(ServiceTest.Name, 1, False) & "'  AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

            If slsGetRow(0) Then

              datestr = InputGet("scost", 0, False, 0)

              CountItem(ServiceTest.Name & " (Cost)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)

            End If

            InputCloseSelect(0)

          End If

        Next

        ' Two service names are combined with OR, so their minutes are summed together into one
        ' hours value for this column.
        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE (f_1193ecb22809d2='" & InputEncrypt("Counselling (A01.2.08)", 1, False) & "' OR f_1193ecb22809d2='" & InputEncrypt("Information, advice, individual advocacy, engagement and/or referral (A01.1.06)", 1, False) & "') AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Counselling /Support, Information and Advocacy – total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)

        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Respite Care", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Respite Care – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)

        datestr = ""
        ' The records are sorted newest first, so the first row gives the most recent record date
        ' in the period; with no row the field is left empty.
        SelQuery("SELECT date FROM cid_1193ef367d37c1 WHERE client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "' ORDER BY date DESC", 0, 0, True)
        If slsGetRow(0) Then
          datestr = InputGet("date", 0, False, 0)

        End If
        InputCloseSelect(0)

        If datestr.Length > 0 Then


          Dim BirthDate2 = Date.Parse(datestr)
          ClientLine = ClientLine & BirthDate2.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & ","
        Else
          ClientLine = ClientLine & "" & ","
        End If


        ' The sum is tallied under Information, Advice and Referral but is not written into the
        ' client line.
        SelQuery("SELECT sum(f_119a3ea4f6429f) as ntotal FROM cid_1193ef367d37c1 WHERE client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "' ORDER BY date DESC", 0, 0, True)


        If slsGetRow(0) Then
          datestr = InputGet("ntotal", 0, False, 0)

          CountItem("Information, Advice and Referral", datestr, ReportItems, ClientItem.new_client, ClientID, 1)

        End If


        InputCloseSelect(0)

        datestr = ""
        ' The first returned row with a non-empty referral source decides the Source of Referral
        ' field; with none, "99" is written.
        SelQuery("SELECT f_1194aa6ac2123c FROM cid_1193ef367d37c1 WHERE f_1194aa6ac2123c!='' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)
        If slsGetRow(0) Then
          datestr = InputGet("f_1194aa6ac2123c", 1, False, 0)
        End If
        InputCloseSelect(0)


        If datestr.Length > 0 Then

          ' Any source other than "Self" adds the fixed value "Clients" to Referrals Received, so
          ' that category counts referred clients rather than listing sources.
          If datestr <> "Self" Then
            CountItem("Referrals Received", "Clients", ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          CountItem("Source of Referral", datestr, ReportItems, ClientItem.new_client, -1, 1)
          ClientLine = ClientLine & LookupOASISCode("Source of Referral", datestr) & ","
        Else

          ClientLine = ClientLine & "99" & ","

        End If


        datestr = ""
        Dim closedate As String = ""
        ' A non-empty close date is formatted once and used both as the fallback for the next
        ' column and for the close-date column itself.
        SelQuery("SELECT f_1193ee19b03e16 FROM cid_1193ef367d37c1 WHERE f_1193ee19b03e16!='' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then
          datestr = InputGet("f_1193ee19b03e16", 0, False, 0)

        End If
        InputCloseSelect(0)

        If datestr.Length > 0 Then


          Dim BirthDate2 = Date.Parse(datestr)
          closedate = BirthDate2.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        End If


        datestr = ""
        ' This column is the one the record loop below counts as a case opened. When it is empty
        ' for every record, the close date fills its place, and both columns are empty when
        ' neither exists.
        SelQuery("SELECT f_1193ee02614b2d FROM cid_1193ef367d37c1 WHERE f_1193ee02614b2d!='' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then
          datestr = InputGet("f_1193ee02614b2d", 0, False, 0)

        End If
        InputCloseSelect(0)

        If datestr.Length > 0 Then


          Dim BirthDate2 = Date.Parse(datestr)
          ClientLine = ClientLine & BirthDate2.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & ","

        Else
          If closedate.Length > 0 Then
            ClientLine = ClientLine & closedate & ","
          Else
            ClientLine = ClientLine & "" & ","
          End If


        End If
        If closedate.Length > 0 Then
          ClientLine = ClientLine & closedate & ","
        Else
          ClientLine = ClientLine & "" & ","
        End If

        datestr = ""
        ' OReferral, Ereferral and CloseCase are 0 or 1 flags, so a client with many referral or
        ' closing records adds at most one to each per-client total after the loop.
        Dim OReferral As Integer = 0
        Dim Ereferral As Integer = 0

        Dim CloseCase As Integer = 0

        SelQuery("SELECT * FROM cid_1193ef367d37c1 WHERE client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)
        While slsGetRow(0)

          ' totalcost sums the cost column over every record in the period, whatever the service,
          ' and feeds both the Total Cost line and the annual average.
          totalcost = totalcost + Val(InputGet("f_1193edc7e45fc2", 0, False, 0))

          datestr = InputGet("f_1193ecb22809d2", 1, False, 0)


          ' Only Case Management records of new clients add to the new case plan count; every such
          ' record counts, so a new client with three of them adds 3.
          If datestr = "Case Management (A01.2.02)" And ClientItem.new_client = 1 Then

            newcaseplancount = newcaseplancount + 1

          End If

          datestr = InputGet("f_1193ecb22809d2", 1, False, 0)

          ' This counts records, not clients, which matches the summary wording of number of
          ' occasions.
          If datestr = "Information, advice, individual advocacy, engagement and/or referral (A01.1.06)" Then

            clientsWithInfoRef = clientsWithInfoRef + 1

          End If


          ' Each outcome column is tallied only when it holds a value; one client can add several
          ' scores to the same category, one per record.
          datestr = InputGet("f_119b2cb217db43", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Client Needs Met", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_119b2cd50c8915", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Improved life skills", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_119b2cf530f82d", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Improved ability to access appropriate services", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_119b2d166d962b", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Improved social connectedness", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_119b2d3bdcd101", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Improved quality of life", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_119fcaff4b504b", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Improved in being safe and protected from harm", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_119fcb16ffdaf2", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Improved cultural identity / connectedness", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_119fcb3c507b25", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Improved family interactions/connectedness", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_119fcb4d1715ec", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Improved capability", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_119fcba832844e", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Reduced their domestic and family violence perpetrator behaviour", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If



          datestr = InputGet("f_119b2bc0456103", 1, False, 0)
          If datestr.Length > 0 Then
            OReferral = 1
            CountItem("Internal Referrals", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_119b2bd187d74e", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("External Referrals", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
            Ereferral = 1
          End If

          ' Every record with a value in this column counts as one case opened, and the case
          ' worker is tallied by the display name of the record's emp_id.
          datestr = InputGet("f_1193ee02614b2d", 1, False, 0)
          If datestr.Length > 0 Then
            newcasecount = newcasecount + 1
            CountItem("(IS204) Number of cases per case worker (FTE positions)", GetEmployeeDisplayName(Val(InputGet("emp_id", 0, False, 0))), ReportItems, ClientItem.new_client, ClientID, 1)
          End If


          ' closecasecount counts records with a close date, while CloseCase only marks the client
          ' so the client total rises by one at most.
          datestr = InputGet("f_1193ee19b03e16", 0, False, 0)
          If datestr.Length > 0 Then
            closecasecount = closecasecount + 1
            CloseCase = 1
          End If


          datestr = InputGet("f_119a2ea954832a", 1, False, 0)
          If datestr.Length > 0 Then
            CountItem("Programme", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          datestr = InputGet("f_1193ecb22809d2", 1, False, 0)

          If datestr.Length > 0 Then
            CountItem("Service", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          End If

          ' sessionscount rises once for every record of every listed client in the period.
          sessionscount = sessionscount + 1

        End While

        clientsWithInternalRef = clientsWithInternalRef + OReferral
        clientsWithExternalRef = clientsWithExternalRef + Ereferral
        clientcountwithclosecase = clientcountwithclosecase + CloseCase

        datestr = ""

        ' The value from the first returned row decides the cessation field; an empty value gives
        ' an empty field and no tally.
        SelQuery("SELECT f_1194abdfc64935 FROM cid_1193ef367d37c1 WHERE client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then
          datestr = InputGet("f_1194abdfc64935", 1, False, 0)

        End If
        InputCloseSelect(0)


        If datestr.Length > 0 Then

          CountItem("Reason for Cessation of Services", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & LookupOASISCode("Reason for cessation", datestr) & ","
        Else
          ClientLine = ClientLine & "" & ","
        End If


        ' From here each service is summed separately and appended in this fixed order: one column
        ' per service, with "0" written when no row comes back.
        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Domestic Assistance", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Domestic Assistance – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Social Support", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Social Support – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Nursing Care Received at Home", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Nursing Care Received at Home – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Nursing Care Received at Centre", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Nursing Care Received at Centre – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Allied Health Care Received at Home", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Allied Health Care Received at Home – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)

        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Allied Health Care Received at Centre", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Allied Health Care Received at Centre – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)

        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Personal Care", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Personal Care – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Centre-Based Respite Care", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Centre-Based Respite Care – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)

        ' Meal counts sum the number column, not minutes, and are not divided; a trimmed empty
        ' result is written as "0".
        SelQuery("SELECT sum(f_1193edbe800133) as snumber FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Meals Received at Home (Number of Meals)", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)


        If slsGetRow(0) Then

          datestr = Trim(InputGet("snumber", 0, False, 0))

          If datestr.Length = 0 Then datestr = "0"

          CountItem("Meals Received at Home – Total (Number Meals)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)

        SelQuery("SELECT sum(f_1193edbe800133) as snumber FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Meals Received at Centre (Number of Meals)", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)


        If slsGetRow(0) Then

          datestr = Trim(InputGet("snumber", 0, False, 0))

          If datestr.Length = 0 Then datestr = "0"

          CountItem("Meals Received at Centre – Total (Number Meals)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Other Food Services", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)


        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Other Food Services – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Assessment", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Assessment – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Case Management (A01.2.02)", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)


        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Case Management (A01.2.02) – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Client Care Coordination", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Client Care Coordination – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Home Maintenance", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)


        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Home Maintenance – Total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        ' Home Modification sums the cost column; an empty result is written as "0".
        SelQuery("SELECT sum(f_1193edc7e45fc2) as scost FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Home Modification (Total Cost)", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)


        If slsGetRow(0) Then

          datestr = InputGet("scost", 0, False, 0)

          If datestr.Length = 0 Then datestr = "0"

          CountItem("Home Modification – Total Cost (whole $)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        ' Only indexes 0 to 6 are used, one per goods category; each record adds one to its
        ' category, and names outside the seven listed are tallied but not counted here.
        Dim ServiceArray(20) As Integer

        SelQuery("SELECT f_1193efa5f9289a FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Provision of Goods and Equipment", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        While slsGetRow(0)

          datestr = InputGet("f_1193efa5f9289a", 1, False, 0)

          CountItem("Provision of Goods and Equipment", datestr, ReportItems, ClientItem.new_client, ClientID, 1)


          If datestr = "Aids Self Care" Then ServiceArray(0) += 1
          If datestr = "Aids Support Mobility" Then ServiceArray(1) += 1
          If datestr = "Aids Communication" Then ServiceArray(2) += 1
          If datestr = "Aids Reading" Then ServiceArray(3) += 1
          If datestr = "Aids Medical Care" Then ServiceArray(4) += 1
          If datestr = "Aids Car Modifications" Then ServiceArray(5) += 1
          If datestr = "Aids Other Goods" Then ServiceArray(6) += 1

        End While

        ' Each count is capped at 999 and padded to three digits, and the seven values are joined
        ' with no separator into one 21-character field. For example two self care records and one
        ' mobility record give 002001000000000000000, and 1200 records of one kind become 999.
        For d As Integer = 0 To 6

          ServiceArray(d) = Math.Min(ServiceArray(d), 999)
          ClientLine = ClientLine & ServiceArray(d).ToString("D3")

        Next

        ClientLine = ClientLine & ","

        ' Linen deliveries and transport trips sum the same number column as the meals and are
        ' written as plain counts.
        SelQuery("SELECT sum(f_1193edbe800133) as snumber FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Formal Linen Service (Number of Deliveries)", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)


        If slsGetRow(0) Then

          datestr = Trim(InputGet("snumber", 0, False, 0))

          If datestr.Length = 0 Then datestr = "0"

          CountItem("Formal Linen Service – Total (Number of Deliveries)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        SelQuery("SELECT sum(f_1193edbe800133) as snumber FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Transport (Number of One-way Trips)", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)


        If slsGetRow(0) Then

          datestr = Trim(InputGet("snumber", 0, False, 0))

          If datestr.Length = 0 Then datestr = "0"

          CountItem("Transport – Total (Number of One-way Trips)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)

        ' This sum is appended as its own column and also adds its hours to totalhours.
        SelQuery("SELECT sum(f_1193edb3001d00) as stime FROM cid_1193ef367d37c1 WHERE f_1193ecb22809d2='" & InputEncrypt("Counselling/Support, Information and Advocacy", 1, False) & "' AND client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)


        If slsGetRow(0) Then

          datestr = JStrD(Val(InputGet("stime", 0, False, 0)) / 60)

          totalhours = totalhours + Val(datestr)

          CountItem("Counselling /Support, Information and Advocacy – total Time (Hours)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","
        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)


        ' Nine screening codes and five additional dependency codes start as "9", which is what is
        ' exported for any activity with no record in the period.
        Dim funcArray(8) As String
        Dim funcArray2(4) As String

        For d As Integer = 0 To 8
          funcArray(d) = "9"
        Next

        For d As Integer = 0 To 4
          funcArray2(d) = "9"
        Next

        SelQuery("SELECT f_1193f4a1e0aa3c,f_1193f54e18279b FROM cid_1193ef367d37c1 WHERE client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        While slsGetRow(0)


          datestr = InputGet("f_1193f4a1e0aa3c", 1, False, 0)


          Dim func As String

          ' Each record names one activity; the matching code is looked up and stored at that
          ' activity's fixed position, and a later record for the same activity replaces the
          ' earlier code.
          If datestr = "Housework" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Functional Screening Instrument - Housework", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray(0) = LookupOASISCode("Functional status", func)


          End If


          If datestr = "Transport" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Functional Screening Instrument - Transport", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray(1) = LookupOASISCode("Functional status", func)

          End If

          If datestr = "Shopping" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Functional Screening Instrument - Shopping", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray(2) = LookupOASISCode("Functional status", func)

          End If

          If datestr = "Medication" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)

            CountItem("Functional Screening Instrument - Medication", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray(3) = LookupOASISCode("Functional status", func)

          End If

          If datestr = "Money" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Functional Screening Instrument - Money", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray(4) = LookupOASISCode("Functional status", func)

          End If

          If datestr = "Walking" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Functional Screening Instrument - Walking", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray(5) = LookupOASISCode("Functional status", func)

          End If

          If datestr = "Bathing-Showering" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Functional Screening Instrument - Bathing-Showering", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray(6) = LookupOASISCode("Functional status", func)


          End If

          If datestr = "Memory Problems" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Functional Screening Instrument - Memory Problems", func, ReportItems, ClientItem.new_client, ClientID, 1)

            ' Memory and behaviour use their own lookup category, and the five additional
            ' dependencies another, so the same stored text can map to different codes in each
            ' group.
            funcArray(7) = LookupOASISCode("Functional status - memory/behaviour", func)


          End If

          If datestr = "Behavioural Problems" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Functional Screening Instrument - Behavioural Problems", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray(8) = LookupOASISCode("Functional status - memory/behaviour", func)


          End If

          If datestr = "Communication" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Additional Functional Dependency - Communication", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray2(0) = LookupOASISCode("Functional status - additional", func)


          End If

          If datestr = "Dressing" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)

            CountItem("Additional Functional Dependency - Dressing", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray2(1) = LookupOASISCode("Functional status - additional", func)


          End If

          If datestr = "Eating" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)

            CountItem("Additional Functional Dependency - Eating", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray2(2) = LookupOASISCode("Functional status - additional", func)


          End If

          If datestr = "Toileting" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Additional Functional Dependency - Toileting", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray2(3) = LookupOASISCode("Functional status - additional", func)


          End If

          If datestr = "Mobility" Then

            func = InputGet("f_1193f54e18279b", 1, False, 0)


            CountItem("Additional Functional Dependency - Mobility", func, ReportItems, ClientItem.new_client, ClientID, 1)

            funcArray2(4) = LookupOASISCode("Functional status - additional", func)


          End If

        End While

        ' The codes are joined with no separator, nine as one field and five as the next, so their
        ' positions within each field identify the activity.
        For d As Integer = 0 To 8
          ClientLine = ClientLine & funcArray(d)
        Next

        ClientLine = ClientLine & ","

        For d As Integer = 0 To 4
          ClientLine = ClientLine & funcArray2(d)
        Next

        ClientLine = ClientLine & ","


        SelQuery("SELECT sum(f_1193f5fde8ce4f) as stime FROM cid_1193ef367d37c1 WHERE client_id='" & JStrL(ClientID) & "' AND date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)

        If slsGetRow(0) Then

          ' The trimmed sum is written as is, without division, in contrast to the service time
          ' columns.
          datestr = Trim(InputGet("stime", 0, False, 0))

          CountItem("Time Taken to Collect Client Information (Minutes)", datestr, ReportItems, ClientItem.new_client, ClientID, 1)
          ClientLine = ClientLine & datestr & ","

        Else
          ClientLine = ClientLine & "0" & ","
        End If

        InputCloseSelect(0)

        ClientLine = ClientLine & "ENDCLIENT2" & vbNewLine

        OI = OI & ClientLine


        ' A finished client line must contain exactly 60 commas; any other count shows the
        ' message, but the line has already been added to OI and stays in the output.
        If CountCharacter(ClientLine, ","c) <> 60 Then
          MsgBox("OASIS ERROR 002")
        End If

        TotalRequests = TotalRequests + 1

      Next

      ' The text is written once, after every client line is built, so an exception in the loop
      ' leaves no file because the Catch returns first.
      saveTextFile(gOASISFilePath, OI)

      Dim Summary As String = ""

      AddTitle(Summary, 12, "Gender Corrections: " & JStrL(GenderErrors), 1)
      AddTitle(Summary, 12, "D.O.B. Corrections: " & JStrL(DOBErrors), 1)
      AddTitle(Summary, 12, "Address Corrections: " & JStrL(AddressErrors), 1)
      AddTitle(Summary, 12, "(IS147) Total Clients: " & JStrL(TotalRequests), 1)
      AddTitle(Summary, 12, "(IS255) New Clients: " & JStrL(newclientcount), 1)
      ' Existing clients are derived as total minus new, so they always add up to TotalRequests.
      AddTitle(Summary, 12, "(IS133) Existing Clients: " & JStrL(TotalRequests - newclientcount), 1)
      AddTitle(Summary, 12, "Total Hours: " & JStrL(totalhours), 1)
      ' Total referrals add the internal and external client counts, so a client with both kinds
      ' is counted twice in this line.
      AddTitle(Summary, 12, "(IS136) Total Clients Referrals: " & JStrL(clientsWithInternalRef + clientsWithExternalRef), 1)
      AddTitle(Summary, 12, "(IS149) Total Clients with Internal Referrals: " & JStrL(clientsWithInternalRef), 1)
      AddTitle(Summary, 12, "(IS148) Total Clients with External Referrals: " & JStrL(clientsWithExternalRef), 1)
      AddTitle(Summary, 12, "Total Sessions: " & JStrL(sessionscount), 1)
      AddTitle(Summary, 12, "(IS132) Cases Opened: " & JStrL(newcasecount), 1)
      AddTitle(Summary, 12, "Cases Closed: " & JStrL(closecasecount), 1)
      AddTitle(Summary, 12, "(IS150) New Case Plan Count: " & JStrL(newcaseplancount), 1)
      AddTitle(Summary, 12, "(IS145) Client Count with Cases Closed: " & JStrL(clientcountwithclosecase), 1)
      AddTitle(Summary, 12, "(IS222) Number of carers: " & JStrL(carercount), 1)
      AddTitle(Summary, 12, "(IS207) Clients over 15 years: " & JStrL(clientoverfifteen), 1)
      AddTitle(Summary, 12, "(IS137) Clients 18 - 21 years: " & JStrL(clientRange), 1)
      AddTitle(Summary, 12, "(IS141) Clients over 75 years: " & JStrL(clientOverSeventyfive), 1)
      AddTitle(Summary, 12, "(GM01) Number of occasions that information, advice and referral services were provided: " & JStrL(clientsWithInfoRef), 1)
      AddTitle(Summary, 12, "(IS151) Total Cost: " & JStrL(totalcost), 1)

      Dim Date1 As Date
      Dim Date2 As Date
      Dim DateCount As Long
      Dim AvCost As Double

      ' The annual average scales the period cost to a year: (365 / days in range) × totalcost /
      ' clients. For example, 182 days, a total cost of 9100 and 50 clients give 365 / 182 × 182 =
      ' 365. DateDiff counts the days between the two dates, so a start and end on the same date
      ' give 0, and such a range is counted as one day.
      Date1 = Date.Parse(gReportStartDate)
      Date2 = Date.Parse(gReportEndDate)

      ' Math.Abs keeps the day count positive when the end date falls before the start, so a
      ' reversed range of ten days also gives 10.
      DateCount = Math.Abs(DateDiff(DateInterval.Day, Date1, Date2))
      If DateCount = 0 Then DateCount = 1
      AvCost = 365 / DateCount

      ' With no clients, AvCost is set to 0.
      If TotalRequests > 0 Then
        AvCost = AvCost * totalcost / TotalRequests
      Else
        AvCost = 0
      End If

      AddTitle(Summary, 12, "(IS130) Average cost per place per annum: " & JStrL(AvCost), 1)

      ' gMaleNameList is a shared list cleared once the file and summary have been built.
      gMaleNameList = ""

      ShowWaitMessage("", False, "")
      ' Setting DocumentText replaces whatever the passed WebBrowser showed with the summary and
      ' category report produced by ShowDSSReport.
      WB.DocumentText = ShowDSSReport(Summary, ReportItems)

    Catch ex As Exception
      ' ex.ToString includes the exception type, message and stack trace. Updates already made,
      ' such as the bool_op flags and the rebuilt shared lists, stay as they are when the function
      ' returns an empty string.
      MessageBox.Show(ex.ToString)
      Return ""
    End Try

    Return "OASIS"

  End Function

End Module
