' Builds a DEX upload XML file from client, case, session and assessment lists loaded from the
' database. It then validates the file against an XSD and shows either a summary report or the
' validation output in the supplied WebBrowser. GenerateXML_DSS_Data registers report labels with
' AddReportItems, then streams Clients, Cases, Sessions, SessionAssessments and ClientAssessments
' in that order through one XmlTextWriter, handing each written value to CountItem so myItemList
' carries the summary to ShowDSSReport. Client fields are corrected on the way out by validation
' helpers and lookups, and their correction counters feed the summary. Cases, sessions and
' assessments are filtered through check functions, de-duplicated by ID and have their IDs passed
' through the remapping set up by RemapCases. Global settings such as gDexFilePath, gPostcode,
' gState and RealClientCountList are read or reset here.
Partial Module mdlAutoReport
    ''' <summary>
    ''' Takes the browser control that will show the result and returns the fixed title "DSS Data
    ''' Exchange". Opening the writer on gDexFilePath below overwrites any earlier file at that
    ''' path.
    ''' </summary>
    Public Function GenerateXML_DSS_Data(ByRef WB As System.Windows.Forms.WebBrowser)
        ShowWaitMessage("Please wait generating report...", True, "")
        ' Must run before the loops below, which read DSSClientList, DSSCaseList, DSSSessionList
        ' and the two assessment lists.
        GetDSSDataFromDatabase()
        ' The name list is held only for this run and is emptied near the end, after every client
        ' has gone through validateGender.
        gMaleNameList = LoadResource("MaleNames")
        Dim outstr As String
        Dim myItemList As New List(Of ReportNode)
        ' gDateNow, in yyyy-MM-dd form, is the cut-off used below to pull any future
        ' first-arrival, parenting-agreement or Section 60I date back to today.
        gDateNow = Format(Date.Now, "yyyy-MM-dd")
        ' Cleared so that the support-client figure in the summary reflects only the sessions
        ' written in this run.
        RealClientCountList.Clear()
        Dim lCLientIDPrefix As Integer = 0
        ' Sets an initial prefix argument for one specific gRSID value. Each client, case client,
        ' session client and client assessment below reassigns lCLientIDPrefix from the length of
        ' its own ID.
        If gRSID = "XEGQGXEL006937" Then lCLientIDPrefix = 3
        Dim sFile As String = gDexFilePath
        ' An XmlTextWriter opened on a path creates or overwrites that file.
        ' WriteStartDocument(True) then emits an XML declaration marked standalone.
        Dim writer As New System.Xml.XmlTextWriter(sFile, System.Text.Encoding.UTF8)
        writer.WriteStartDocument(True)
        writer.Formatting = System.Xml.Formatting.Indented
        writer.Indentation = 2
        ' Normalised once so that the fallback address, used for clients whose address is
        ' unusable, carries a validated postcode.
        gPostcode = validatePostcode(gPostcode)
        ' Any state outside the eight listed codes, including an empty one, is replaced by QLD, so
        ' the fallback address in the client loop always has one of these state codes.
        If UCase(gState) = "NSW" Or UCase(gState) = "NT" Or UCase(gState) = "QLD" Or UCase(gState) = "ACT" Or UCase(gState) = "VIC" Or UCase(gState) = "WA" Or UCase(gState) = "TAS" Or UCase(gState) = "SA" Then
        Else
            gState = "QLD"
        End If
        Dim ClientID As String = ""
        Dim currSLK As String
        ' The starting values of these locals are overwritten from each client row before they are
        ' used. The AddReportItems calls beside them register the labels that CountItem later
        ' receives.
        Dim ConsentToProvideDetails As String = "1.00"
        AddReportItems("Consent To Provide Details (DSS)", "boolean", True, myItemList, "", "")

        Dim ConsentedForFutureContacts As String = "0.00"
        AddReportItems("Consented For Future Contacts (DSS)", "boolean", True, myItemList, "", "")
        Dim GivenName As String = ""
        Dim FamilyName As String = ""
        Dim IsUsingPsuedonym As String = "0.00"
        AddReportItems("Using Pseudonym", "boolean", True, myItemList, "", "")
        Dim BirthDate As String = ""
        ' Registered with type "dob", and CountItem later receives the validated birth date string
        ' under this label.
        AddReportItems("Age", "dob", True, myItemList, "", "")
        Dim IsBirthDateAnEstimate As String = "0.00"
        AddReportItems("Birth Date Is Estimate", "boolean", True, myItemList, "", "")
        Dim GenderCode As String = ""
        AddReportItems("Gender", "string", True, myItemList, "", "")
        Dim CountryOfBirthCode As String = ""
        AddReportItems("Country Of Birth", "string", True, myItemList, "", "")
        Dim LanguageSpokenAtHomeCode As String = ""
        AddReportItems("Language Spoken At Home", "string", True, myItemList, "", "")
        Dim AboriginalOrTorresStraitIslanderOriginCode As String = "No"
        AddReportItems("Indigenous Status", "string", True, myItemList, "", "")
        Dim HasDisabilities As String = "1.00"
        AddReportItems("Has Disabilities", "boolean", True, myItemList, "", "")
        Dim DisabilityCode As String = "Intellectual/Learning"
        AddReportItems("Intellectual Learning", "boolean", True, myItemList, "", "")
        AddReportItems("Psychiatric", "boolean", True, myItemList, "", "")
        AddReportItems("Sensory/Speech", "boolean", True, myItemList, "", "")
        AddReportItems("Physical", "boolean", True, myItemList, "", "")
        AddReportItems("Accommodation Type", "string", True, myItemList, "", "")
        AddReportItems("DVA Card Status", "string", True, myItemList, "", "")
        AddReportItems("Has Carer", "boolean", True, myItemList, "", "")
        Dim Intellectual_Learning As String
        Dim Psychiatric As String
        Dim Sensory_speech As String
        Dim Physical As String
        Dim AccommodationTypeCode As String = ""
        Dim DVACardStatusCode As String = ""
        Dim hasCarer As String = ""
        'Accommodation Type response for DSS Data Extract and Client ID Based Report HPSC_114
        Dim DSSValueExistsFlag(3) As Boolean
        ' Each flag is decided once for the whole run. A field is written for clients only when
        ' the activity requires it and the tclientdetails column exists, so a missing column
        ' suppresses that element for every client rather than failing row by row.
        If CheckActivitySpecificRequirement("ACCOMMODATIONTYPE", "") = True And ColumnNameExists("tclientdetails", "f_cb03495ac9ecd") = True Then
            DSSValueExistsFlag(0) = True
        End If
        If CheckActivitySpecificRequirement("DVACARDSTATUS", "") = True And ColumnNameExists("tclientdetails", "f_10c97b1e5d2582") = True Then
            DSSValueExistsFlag(1) = True
        End If
        If CheckActivitySpecificRequirement("HASCARER", "") = True And ColumnNameExists("tclientdetails", "f_10c97c677eb1dd") = True Then
            DSSValueExistsFlag(2) = True
        End If

        Dim AddressLine1 As String = ""
        Dim AddressLine2 As String = ""
        Dim Suburb As String = ""
        AddReportItems("Suburb", "string", True, myItemList, "", "")
        Dim Postcode As String = ""
        AddReportItems("Postcode", "string", True, myItemList, "", "")
        Dim StateCode As String = ""
        AddReportItems("State", "string", True, myItemList, "", "")
        Dim Income_Source As String = "Renting"
        AddReportItems("Is Homeless", "boolean", True, myItemList, "", "")
        Dim IsAddressConfirmed As String
        Dim HouseholdCompositionCode As String = "Single"
        AddReportItems("Household Composition", "string", True, myItemList, "", "")
        Dim MainSourceOfIncomeCode As String = "Paid employment"
        AddReportItems("Main Source Of Income", "string", True, myItemList, "", "")
        Dim IncomeFrequencyCode As String = "Weekly"
        AddReportItems("Income Frequency", "string", True, myItemList, "", "")
        Dim IncomeAmount As String = "1000"
        AddReportItems("Income Amount (Weekly)", "decimal", True, myItemList, "", "")
        Dim FirstArrivalDate As String = "1979-10-10"
        AddReportItems("First Arrival Year", "date", True, myItemList, "", "")
        AddReportItems("First Arrival Month", "string", True, myItemList, "", "")


        AddReportItems("Migration Visa", "string", True, myItemList, "", "")
        AddReportItems("Ancestry", "string", True, myItemList, "", "")

        ' Labels registered with False from here on are the case, session and assessment items;
        ' the client labels above pass True.
        AddReportItems("Case Total Number Of Unidentified Clients", "decimal", False, myItemList, "", "")
        AddReportItems("Case Outlet Activity", "string", False, myItemList, "", "")
        AddReportItems("Case Unidentified Clients", "string", False, myItemList, "", "")
        AddReportItems("Case Unidentified Clients - Description", "string", False, myItemList, "", "")
        AddReportItems("Case Client - Groups", "string", False, myItemList, "", "")
        AddReportItems("Case Referral Source", "string", False, myItemList, "", "")
        AddReportItems("Case Reason For Assistance", "string", False, myItemList, "", "")
        AddReportItems("Case Parenting Agreement", "string", False, myItemList, "", "")
        AddReportItems("Case Section 60I Certificate", "string", False, myItemList, "", "")

        AddReportItems("Session Service", "string", False, myItemList, "", "")
        AddReportItems("External Referrals", "string", False, myItemList, "", "")
        AddReportItems("Internal Referrals", "string", False, myItemList, "", "")
        AddReportItems("Session Assessment Score Type", "string", False, myItemList, "", "")
        AddReportItems("Session Assessment Score", "string", False, myItemList, "", "")
        AddReportItems("Client Assessment Score Type", "string", False, myItemList, "", "")
        AddReportItems("Client Assessment Score", "string", False, myItemList, "", "")

        ' DEXFileUpload is the root element. Its sections are written in the order of the blocks
        ' below: Clients, Cases, Sessions, SessionAssessments, ClientAssessments.
        writer.WriteStartElement("DEXFileUpload")
        ' The Clients wrapper is opened only for a non-empty list, and the closing call after the
        ' loop uses the same test, so the two stay balanced.
        If DSSClientList.Count > 0 Then writer.WriteStartElement("Clients")
        ' The result of this query is not read within this method; it is released by
        ' InputCloseSelect(0) after the writer is closed.
        SelQuery("SELECT * FROM tclientdetails", 0, 0, True)
        Dim MigrationVisaCategoryCode As String
        Dim AncestryCode As String
        Dim d, cc As String
        ' These three counters are printed as corrections in the summary. The DOB and gender
        ' counters are passed into validateDOB and validateGender, while the postcode counter is
        ' incremented here when LookUpAddress fails.
        Dim badPostcodeCount As Integer = 0
        Dim badDOBCount As Integer = 0
        Dim badGenderCount As Integer = 0
        Dim valueOut As Integer
        Dim ClientCount As Integer = 0
        Dim RecF As Date
        Dim currDOB As Date

        For Each row In DSSClientList
            ' Client ID 1 is never exported. Every other client is written unless a filter
            ' activity is set and the row is cancelled; with gFilterActivityID at 0, for example,
            ' a cancelled client is still written.
            If row.ClientId <> 1 Then
                If gFilterActivityID = 0 Or row.Cancel = False Then
                    ' ClientCount counts every Client element written and is compared with
                    ' RealClientCountList in the summary.
                    ClientCount = ClientCount + 1
                    writer.WriteStartElement("Client")
                    IsBirthDateAnEstimate = "0.00"
                    ClientID = row.ClientId
                    GivenName = row.GivenName
                    FamilyName = row.FamilyName
                    BirthDate = row.BirthDate
                    GenderCode = row.GenderCode
                    LanguageSpokenAtHomeCode = row.LanguageSpokenAtHomeCode
                    CountryOfBirthCode = row.CountryOfBirthCode
                    AboriginalOrTorresStraitIslanderOriginCode = row.AboriginalOrTorresStraitIslanderOriginCode
                    HasDisabilities = row.HasDisabilities
                    Intellectual_Learning = row.Intellectual_Learning
                    Psychiatric = row.Psychiatric
                    Sensory_speech = row.Sensory_speech
                    Physical = row.Physical
                    ' IsAddressConfirmed is read later, together with the homeless value, to
                    ' decide HomelessIndicatorCode.
                    IsAddressConfirmed = row.IsAddress
                    AddressLine1 = row.AddressLine1
                    AddressLine2 = row.AddressLine2
                    Suburb = row.Suburb
                    StateCode = row.StateCode
                    Postcode = row.Postcode
                    ' Income_Source holds the row's IsHomeless value, not an income value.
                    Income_Source = row.IsHomeless
                    HouseholdCompositionCode = row.HouseholdCompositionCode
                    MainSourceOfIncomeCode = row.MainSourceOfIncomeCode
                    IncomeAmount = row.IncomeAmount
                    IncomeFrequencyCode = row.IncomeFrequencyCode
                    IsUsingPsuedonym = row.IsUsingPsuedonym
                    ConsentToProvideDetails = row.ConsentToProvideDetails
                    ConsentedForFutureContacts = row.ConsentedForFutureContacts
                    IsBirthDateAnEstimate = row.IsBirthDateAnEstimate
                    FirstArrivalDate = row.FirstArrivaDate
                    ' A future arrival date is pulled back to today, so the arrival year and month
                    ' written later never lie beyond the extract date.
                    If FirstArrivalDate.Length > 0 Then
                        If IsDate1NewerDate2(FirstArrivalDate, gDateNow) = True Then
                            FirstArrivalDate = gDateNow
                        End If
                    End If
                    MigrationVisaCategoryCode = row.MigrationVisaCategoryCode
                    AncestryCode = row.AncestryCode
                    'Accommodation Type response for DSS Data Extract and Client ID Based Report HPSC_114
                    AccommodationTypeCode = row.AccommodationTypeCode
                    'DVA Card Status response for DSS Data Extract and Client ID Based Report HPSC_93
                    DVACardStatusCode = row.DVACardStatusCode
                    'Has Carer Linkages response for DSS Data Extract and Client ID Based Report HPSC_95
                    hasCarer = row.HasCarer

                    'get rid of personal details at the clients choice
                    If gDeIdentifyALLClients = True Then
                        ' Forcing both consents to 0.00 withholds the names and address lines,
                        ' since those are written only when ConsentToProvideDetails is 1.00.
                        ConsentToProvideDetails = "0.00"
                        ConsentedForFutureContacts = "0.00"
                    End If

                    'if address line one is blank then switch address line two to address one 
                    If Len(AddressLine1) = 0 Then
                        AddressLine1 = AddressLine2
                        AddressLine2 = ""
                    End If
                    ' Consent to future contact cannot stand without consent to provide details.
                    ' The later name-length and missing-address checks clear both consents
                    ' together, so this rule still holds after them.
                    If ConsentToProvideDetails = "0.00" And ConsentedForFutureContacts = "1.00" Then
                        ConsentedForFutureContacts = "0.00"
                    End If
                    ' Validation comes first because the SLK, the consent checks and the written
                    ' names all use the corrected values. validateDOB may also change
                    ' IsBirthDateAnEstimate, which is passed in beside the running counter.
                    GivenName = validateName(GivenName)
                    FamilyName = validateName(FamilyName)
                    BirthDate = validateDOB(BirthDate, IsBirthDateAnEstimate, badDOBCount, GivenName, FamilyName)
                    GenderCode = validateGender(GenderCode, GivenName, badGenderCount)
                    ' A given or family name of one character or fewer, for example "J", marks the
                    ' client as using a pseudonym and withdraws both consents.
                    If Len(GivenName) <= 1 Or Len(FamilyName) <= 1 Then
                        ConsentToProvideDetails = "0.00"
                        ConsentedForFutureContacts = "0.00"
                        IsUsingPsuedonym = "1.00"

                    End If
                    ' With both address lines empty, no address can be disclosed, so both consents
                    ' are withdrawn.
                    If AddressLine1.Length = 0 And AddressLine2.Length = 0 Then
                        ConsentToProvideDetails = "0.00"
                        ConsentedForFutureContacts = "0.00"
                    End If
                    CountItem("Consent To Provide Details (DSS)", ConsentToProvideDetails, myItemList, -1, -1, 1)
                    CountItem("Consented For Future Contacts (DSS)", ConsentedForFutureContacts, myItemList, -1, -1, 1)
                    'create SLK after name validation is done
                    currSLK = GenerateSLK(GivenName, FamilyName, BirthDate, GenderCode)
                    ' Client IDs of one or two characters get prefix argument 3 and longer ones
                    ' get 0; for example "42" gives 3 and "1042" gives 0. The same length rule is
                    ' repeated wherever a client ID is written further down.
                    If ClientID.Length <= 2 Then
                        lCLientIDPrefix = 3
                    Else
                        lCLientIDPrefix = 0
                    End If
                    ' ClientID must be numeric for CLng. OUTLETPREFIX is prepended to every
                    ' client, case and session ID in the file.
                    WriteXMLString(writer, "ClientId", OUTLETPREFIX + JStrLP(CLng(ClientID), lCLientIDPrefix))

                    WriteXMLString(writer, "Slk", currSLK)
                    WriteXMLBoolean(writer, "ConsentToProvideDetails", ConsentToProvideDetails)
                    WriteXMLBoolean(writer, "ConsentedForFutureContacts", ConsentedForFutureContacts)
                    ' Names are written only with consent, after the pseudonym and address checks
                    ' have had their chance to withdraw it.
                    If ConsentToProvideDetails = "1.00" Then
                        WriteXMLString(writer, "GivenName", GivenName)
                        WriteXMLString(writer, "FamilyName", FamilyName)
                    End If

                    CountItem("Using Psuedonym", IsUsingPsuedonym, myItemList, -1, -1, 1)
                    ' IsUsingPsuedonym is written for every client, whether or not the names
                    ' themselves are written.
                    WriteXMLBoolean(writer, "IsUsingPsuedonym", IsUsingPsuedonym)

                    ' The validated birth date is written unchanged, and it is later parsed with
                    ' Date.Parse when a first arrival date is present.
                    WriteXMLString(writer, "BirthDate", BirthDate)
                    CountItem("Age", BirthDate, myItemList, -1, -1, 1)
                    WriteXMLBoolean(writer, "IsBirthDateAnEstimate", IsBirthDateAnEstimate)
                    CountItem("Birth Date Is Estimate", IsBirthDateAnEstimate, myItemList, -1, -1, 1)
                    ' The raw label is counted before LookUpCode replaces it with the code written
                    ' to the file; the other coded fields follow the same count-then-convert
                    ' order. valueOut is passed to every lookup but is not read afterwards in this
                    ' method.
                    CountItem("Gender", GenderCode, myItemList, -1, -1, 1)
                    GenderCode = LookUpCode("Gender", GenderCode, valueOut)
                    WriteXMLString(writer, "GenderCode", GenderCode)
                    CountItem("Country Of Birth", CountryOfBirthCode, myItemList, -1, -1, 1)
                    CountryOfBirthCode = LookUpCode("Country", CountryOfBirthCode, valueOut)
                    ' A country that looks up as NOTSTATED is written as the fixed code 1101
                    ' instead; language at the lines below does the same with 1201.
                    If CountryOfBirthCode = "NOTSTATED" Then CountryOfBirthCode = "1101"
                    WriteXMLString(writer, "CountryOfBirthCode", CountryOfBirthCode)
                    CountItem("Language Spoken At Home", LanguageSpokenAtHomeCode, myItemList, -1, -1, 1)
                    LanguageSpokenAtHomeCode = LookUpCode("Language", LanguageSpokenAtHomeCode, valueOut)
                    If LanguageSpokenAtHomeCode = "NOTSTATED" Then LanguageSpokenAtHomeCode = "1201"
                    WriteXMLString(writer, "LanguageSpokenAtHomeCode", LanguageSpokenAtHomeCode)
                    CountItem("Indigenous Status", AboriginalOrTorresStraitIslanderOriginCode, myItemList, -1, -1, 1)
                    AboriginalOrTorresStraitIslanderOriginCode = LookUpCode("AboriginalOrTorresStraitIslanderOrigin", AboriginalOrTorresStraitIslanderOriginCode, valueOut)
                    WriteXMLString(writer, "AboriginalOrTorresStraitIslanderOriginCode", AboriginalOrTorresStraitIslanderOriginCode)
                    ' HasDisabilities is written for every client, but the Disabilities element
                    ' follows only when the value is 1.00.
                    WriteXMLBoolean(writer, "HasDisabilities", HasDisabilities)
                    ' With at least one category flag set, one DisabilityCode is written per flag;
                    ' for example, Psychiatric and Physical both at 1.00 give two DisabilityCode
                    ' elements. Each flag is looked up under a fixed name such as
                    ' "Physical/diverse".
                    If HasDisabilities = "1.00" And (Intellectual_Learning = "1.00" Or Psychiatric = "1.00" Or Sensory_speech = "1.00" Or Physical = "1.00") Then
                        CountItem("Has Disabilities", HasDisabilities, myItemList, -1, -1, 1)
                        writer.WriteStartElement("Disabilities")

                        If Intellectual_Learning = "1.00" Then
                            CountItem("Intellectual Learning", Intellectual_Learning, myItemList, -1, -1, 1)
                            DisabilityCode = LookUpCode("Disability", "Intellectual learning", valueOut)
                            WriteXMLString(writer, "DisabilityCode", DisabilityCode)
                        End If
                        If Psychiatric = "1.00" Then
                            CountItem("Psychiatric", Psychiatric, myItemList, -1, -1, 1)
                            DisabilityCode = LookUpCode("Disability", "Psychiatric", valueOut)
                            WriteXMLString(writer, "DisabilityCode", DisabilityCode)
                        End If
                        If Sensory_speech = "1.00" Then
                            CountItem("Sensory/Speech", Sensory_speech, myItemList, -1, -1, 1)
                            DisabilityCode = LookUpCode("Disability", "Sensory/speech", valueOut)
                            WriteXMLString(writer, "DisabilityCode", DisabilityCode)
                        End If
                        If Physical = "1.00" Then
                            CountItem("Physical", Physical, myItemList, -1, -1, 1)
                            DisabilityCode = LookUpCode("Disability", "Physical/diverse", valueOut)
                            WriteXMLString(writer, "DisabilityCode", DisabilityCode)
                        End If
                        writer.WriteEndElement()
                    ElseIf HasDisabilities = "1.00" Then
                        writer.WriteStartElement("Disabilities")
                        WriteXMLString(writer, "DisabilityCode", "NOTSTATED")

                        writer.WriteEndElement()
                    End If

                    'Accommodation Type response for DSS Data Extract and Client ID Based Report HPSC_114
                    If DSSValueExistsFlag(0) = True Then
                        ' Only a non-empty raw value is counted, so blanks never reach the
                        ' summary, yet a blank is still written as NOTSTATED.
                        If Len(AccommodationTypeCode) > 0 Then
                            CountItem("Accommodation Type", AccommodationTypeCode, myItemList, -1, -1, 1)
                        End If
                        If AccommodationTypeCode.Length = 0 Then
                            AccommodationTypeCode = "NOTSTATED"
                        Else
                            ' "Homeless" is renamed before the lookup, so it is written with the
                            ' same code as "Crisis, emergency or transition".
                            If AccommodationTypeCode = "Homeless" Then AccommodationTypeCode = "Crisis, emergency or transition"
                            AccommodationTypeCode = LookUpCode("AccommodationType", AccommodationTypeCode, valueOut)
                        End If
                        WriteXMLString(writer, "AccommodationTypeCode", AccommodationTypeCode)
                    End If

                    'DVA Card Status response for DSS Data Extract and Client ID Based Report HPSC_93
                    If DSSValueExistsFlag(1) = True Then
                        If Len(DVACardStatusCode) > 0 Then
                            CountItem("DVA Card Status", DVACardStatusCode, myItemList, -1, -1, 1)
                        End If
                        ' An empty DVA card status is written as NODVA rather than being left out.
                        If DVACardStatusCode.Length = 0 Then
                            DVACardStatusCode = "NODVA"
                        Else
                            DVACardStatusCode = LookUpCode("DVACardStatus", DVACardStatusCode, valueOut)
                        End If
                        WriteXMLString(writer, "DVACardStatusCode", DVACardStatusCode)
                    End If

                    'Has Carer Linkages response for DSS Data Extract and Client ID Based Report HPSC_95
                    If DSSValueExistsFlag(2) = True Then
                        If Len(hasCarer) > 0 Then
                            CountItem("Has Carer", hasCarer, myItemList, -1, -1, 1)
                        End If
                        ' Only "1.00" yields true; an empty or any other value is written as
                        ' false, while the count above skips empty values.
                        If hasCarer = "1.00" Then
                            hasCarer = "true"
                        Else
                            hasCarer = "false"
                        End If
                        WriteXMLString(writer, "HasCarer", hasCarer)
                    End If

                    ' ResidentialAddress is always written. The street lines inside it appear only
                    ' with consent, but suburb, state and postcode are written for every client.
                    writer.WriteStartElement("ResidentialAddress")
                    If ConsentToProvideDetails = "1.00" Then
                        WriteXMLString(writer, "AddressLine1", AddressLine1)
                        WriteXMLString(writer, "AddressLine2", AddressLine2)
                    End If
                    ' A failed lookup only adds to the Address Corrections counter; on its own it
                    ' does not trigger the fallback below.
                    If LookUpAddress(StateCode, Postcode, Suburb) = False Then
                        badPostcodeCount = badPostcodeCount + 1
                    End If
                    ' A postcode of 0000 or an empty suburb replaces suburb, state and postcode
                    ' together with the global defaults checked at the top, so all three come from
                    ' one source.
                    If Postcode = "0000" Or Suburb.Length = 0 Then
                        Postcode = gPostcode
                        StateCode = gState
                        Suburb = gSuburb
                    End If
                    CountItem("Suburb", Suburb, myItemList, -1, -1, 1)
                    WriteXMLString(writer, "Suburb", Suburb)
                    CountItem("State", StateCode, myItemList, -1, -1, 1)
                    WriteXMLString(writer, "StateCode", StateCode)
                    CountItem("Postcode", Postcode, myItemList, -1, -1, 1)
                    WriteXMLString(writer, "Postcode", Postcode)
                    writer.WriteEndElement()
                    ' "Homeless" or an unconfirmed address (0.00) gives YES and is counted. "At
                    ' risk of Homelessness" with a confirmed address gives ATRISK. Any other value
                    ' writes no HomelessIndicatorCode.
                    If Income_Source = "Homeless" Or Income_Source = "At risk of Homelessness" Or IsAddressConfirmed = "0.00" Then
                        If Income_Source = "Homeless" Or IsAddressConfirmed = "0.00" Then
                            CountItem("Is Homeless", "1.00", myItemList, -1, -1, 1)
                            WriteXMLString(writer, "HomelessIndicatorCode", "YES")
                        Else
                            WriteXMLString(writer, "HomelessIndicatorCode", "ATRISK")
                        End If
                    End If
                    If Len(HouseholdCompositionCode) > 0 Then
                        CountItem("Household Composition", HouseholdCompositionCode, myItemList, -1, -1, 1)
                    End If
                    Dim skipCode As Boolean = False
                    ' The explicit "Not stated/Inadequately described" answer is noted before the
                    ' lookup so that it is still written.
                    If HouseholdCompositionCode = "Not stated/Inadequately described" Then skipCode = True
                    HouseholdCompositionCode = LookUpCode("HouseholdComposition", HouseholdCompositionCode, valueOut)
                    ' VB evaluates And before Or, so this reads as (code is not 9, not empty and
                    ' not NOTSTATED) Or skipCode. A lookup giving NOTSTATED is therefore written
                    ' only when skipCode is set.
                    If HouseholdCompositionCode <> "9" And HouseholdCompositionCode.Length > 0 And HouseholdCompositionCode <> "NOTSTATED" Or skipCode = True Then WriteXMLString(writer, "HouseholdCompositionCode", HouseholdCompositionCode)
                    If Len(MainSourceOfIncomeCode) > 0 Then
                        CountItem("Main Source Of Income", MainSourceOfIncomeCode, myItemList, -1, -1, 1)
                    End If

                    MainSourceOfIncomeCode = LookUpCode("MainSourceOfIncome", MainSourceOfIncomeCode, valueOut)
                    ' Same precedence: a usable code or NIL is written. Frequency and amount are
                    ' considered only for sources other than NIL.
                    If MainSourceOfIncomeCode <> "9" And MainSourceOfIncomeCode.Length > 0 And MainSourceOfIncomeCode <> "NOTSTATED" Or MainSourceOfIncomeCode = "NIL" Then
                        WriteXMLString(writer, "MainSourceOfIncomeCode", MainSourceOfIncomeCode)
                        ' Parsed as (MainSourceOfIncomeCode = "NIL") = False, which is true for
                        ' every code except NIL.
                        If MainSourceOfIncomeCode = "NIL" = False Then
                            IncomeFrequencyCode = LookUpCode("IncomeFrequency", IncomeFrequencyCode, valueOut)
                            If IncomeFrequencyCode.Length > 0 And IncomeFrequencyCode <> "NOTSTATED" Then
                                CountItem("Income Frequency", IncomeFrequencyCode, myItemList, -1, -1, 1)
                            End If
                            ' Frequency and amount are written only when the frequency is usable
                            ' and Val gives a positive amount. Val of an empty or non-numeric
                            ' amount is 0, which drops both.
                            If IncomeFrequencyCode <> "9" And IncomeFrequencyCode.Length > 0 And IncomeFrequencyCode <> "NOTSTATED" And Val(IncomeAmount) > 0 Then
                                WriteXMLString(writer, "IncomeFrequencyCode", IncomeFrequencyCode)
                                If Len(IncomeAmount) > 0 Then
                                    ' CorrectAmount receives the amount together with its
                                    ' looked-up frequency code, and its result is counted under
                                    ' the weekly income label.
                                    CountItem("Income Amount (Weekly)", CorrectAmount(IncomeAmount, IncomeFrequencyCode), myItemList, -1, -1, 1)
                                End If
                                If Val(IncomeAmount) > 0 Then
                                    ' The amount is truncated with Int before writing, so "250.75"
                                    ' becomes 250.
                                    WriteXMLString(writer, "IncomeAmount", JStrL(Int(IncomeAmount)))
                                End If
                            End If
                        End If
                    End If
                    If FirstArrivalDate <> "" And FirstArrivalDate.Length > 0 Then
                        ' Both the arrival date and the validated birth date must be strings that
                        ' Date.Parse accepts once an arrival date is present.
                        RecF = Date.Parse(FirstArrivalDate)
                        currDOB = Date.Parse(BirthDate)
                        ' An arrival in the same year and month as the birth takes the birth day,
                        ' so an arrival earlier in the birth month is kept. For example, born
                        ' 2001-05-20 with arrival 2001-05-03 becomes 2001-05-20; the difference is
                        ' 0, and year 2001 is written with the month name for May.
                        If RecF.Year = currDOB.Year And RecF.Month = currDOB.Month Then
                            RecF = New DateTime(RecF.Year, RecF.Month, currDOB.Day)
                        End If
                        ' An arrival still earlier than the birth date writes neither
                        ' FirstArrivalYear nor FirstArrivalMonth.
                        If DateDiff(DateInterval.Day, currDOB, RecF) >= 0 Then

                            d = JStrL(RecF.Year)
                            WriteXMLString(writer, "FirstArrivalYear", d)
                            CountItem("First Arrival Year", d, myItemList, -1, -1, 1)
                            ' MonthName gives the month's name rather than its number, for both
                            ' the XML value and the count.
                            d = MonthName(RecF.Month)
                            WriteXMLString(writer, "FirstArrivalMonth", d)
                            CountItem("First Arrival Month", d, myItemList, -1, -1, 1)

                        End If
                    End If

                    ' Migration visa and ancestry are always counted with the raw value, but they
                    ' are written only when the lookup yields a non-empty code other than
                    ' NOTSTATED.
                    CountItem("Migration Visa", MigrationVisaCategoryCode, myItemList, -1, -1, 1)
                    MigrationVisaCategoryCode = LookUpCode("MigrationVisaCategory", MigrationVisaCategoryCode, valueOut)
                    If MigrationVisaCategoryCode.Length > 0 And MigrationVisaCategoryCode <> "NOTSTATED" Then WriteXMLString(writer, "MigrationVisaCategoryCode", MigrationVisaCategoryCode)
                    CountItem("Ancestry", AncestryCode, myItemList, -1, -1, 1)
                    AncestryCode = LookUpCode("Ancestry", AncestryCode, valueOut)
                    If AncestryCode.Length > 0 And AncestryCode <> "NOTSTATED" Then WriteXMLString(writer, "AncestryCode", AncestryCode)
                    ' Closes the Client element opened at the start of this row.
                    writer.WriteEndElement()
                End If
            End If
        Next
        If DSSClientList.Count > 0 Then
            writer.WriteEndElement()
        End If
        cc = ""
        ' Runs after all clients are written and before the case, session and assessment sections.
        ' Those sections pass IDs through FindIfRemappedCaseID and FindIfRemappedSessionID.
        RemapCases()
        CheckCaseContainsAllClients()

        'CASES
        If DSSCaseList.Count > 0 Then
            Dim newCaseList As New List(Of Long)
            writer.WriteStartElement("Cases")
            For Each row In DSSCaseList
                ' newCaseList holds the case IDs already written, so a case that appears twice in
                ' DSSCaseList is exported once. Cancelled cases and cases that fail
                ' CheckCaseClients are skipped.
                If row.Cancel = False And CheckCaseClients(row) = True And newCaseList.Contains(CLng(row.GetCaseID())) = False Then
                    newCaseList.Add(CLng(row.GetCaseID()))
                    writer.WriteStartElement("Case")
                    ' Case IDs get OUTLETPREFIX but no length-based prefix argument, unlike client
                    ' IDs.
                    WriteXMLString(writer, "CaseId", OUTLETPREFIX + JStrL(CLng(row.GetCaseID())))
                    WriteXMLString(writer, "OutletActivityId", JStrL(row.OutletActivityId))
                    WriteXMLString(writer, "TotalNumberOfUnidentifiedClients", JStrL(row.TotalNumberOfUnidentifiedClients))
                    CountItem("Case Total Number Of Unidentified Clients", CStr(row.TotalNumberOfUnidentifiedClients), myItemList, -1, -1, 1)
                    CountItem("Case Outlet Activity", CStr(LookUpOrgOutletActivity(row.OutletActivityId, gOutletFilterName)), myItemList, -1, -1, 1)
                    CountItem("Case Unidentified Clients", JStrL(row.TotalNumberOfUnidentifiedClients), myItemList, -1, -1, 1)

                    ' For a general record whose linked clients exist with no unidentified
                    ' clients, the group description is counted with weight equal to the number of
                    ' linked clients. Otherwise the description is counted with weight
                    ' TotalNumberOfUnidentifiedClients.
                    If row.IsGeneralRecord = True Then
                        If row.LinkedClientsId.Count > 0 And row.TotalNumberOfUnidentifiedClients = 0 Then
                            CountItem("Case Client - Groups", row.GroupDescription, myItemList, -1, -1, row.LinkedClientsId.Count)
                        Else
                            CountItem("Case Unidentified Clients - Description", row.Description, myItemList, -1, -1, row.TotalNumberOfUnidentifiedClients)
                        End If
                    End If
                    ' Each linked client gets its own CaseClient, and the case's referral source
                    ' and reasons for assistance are repeated inside each one.
                    If row.LinkedClientsId.Count > 0 Then
                        writer.WriteStartElement("CaseClients")
                        For Each cRow In row.LinkedClientsId
                            writer.WriteStartElement("CaseClient")
                            ' Same length rule for the prefix argument as for the Client element
                            ' above.
                            If JStrL(cRow.ID).Length <= 2 Then
                                lCLientIDPrefix = 3
                            Else
                                lCLientIDPrefix = 0
                            End If
                            WriteXMLString(writer, "ClientId", OUTLETPREFIX + JStrLP(cRow.ID, lCLientIDPrefix))
                            ' An empty referral source is left out of the XML, but its LookUpName
                            ' result is still counted.
                            If row.ReferralSourceCode.Length > 0 Then
                                WriteXMLString(writer, "ReferralSourceCode", row.ReferralSourceCode)
                            End If
                            CountItem("Case Referral Source", LookUpName("ReferralSource", row.ReferralSourceCode), myItemList, -1, -1, 1)
                            Dim ptr As Integer = 0

                            Dim primaryCodeFound As Boolean = False
                            ' A reason list with no @ marker gets one at the front, so its first
                            ' code is taken as primary. The row is changed in place, and the
                            ' IndexOf test stops the marker being added again for the next linked
                            ' client.
                            If row.ReasonsForAssistance.Length > 0 And row.ReasonsForAssistance.IndexOf("@") = -1 Then
                                row.ReasonsForAssistance = "@" & row.ReasonsForAssistance
                            End If
                            ' The ReasonsForAssistance element is opened only when
                            ' getNextAssistanceCode reports a first code in cc. ptr restarts at 0
                            ' for each linked client, so every CaseClient repeats the full list.
                            If getNextAssistanceCode(ptr, row.ReasonsForAssistance, cc) = True Then
                                writer.WriteStartElement("ReasonsForAssistance")
                                Dim outItemCount As Integer = 0
                                Do
                                    Dim arrPP As Integer
                                    writer.WriteStartElement("ReasonForAssistance")
                                    ' The @ position is read before Replace strips the marker, so
                                    ' arrPP >= 0 means this code carried the primary marker.
                                    arrPP = cc.IndexOf("@")
                                    cc = Replace(cc, "@", "")
                                    WriteXMLString(writer, "ReasonForAssistanceCode", cc)
                                    CountItem("Case Reason For Assistance", LookUpName("ReasonForAssistance", cc), myItemList, -1, -1, 1)
                                    ' The look-ahead uses a copy of ptr so the loop position is
                                    ' untouched. It overwrites cc, which has already been written
                                    ' and is refilled by the Loop While call.
                                    Dim cont_ptr = ptr
                                    ' A code is primary if it carries the marker and no primary
                                    ' has been written yet for this client, or if it is the first
                                    ' code and no further code follows. For example, a single
                                    ' unmarked code finds no next code with outItemCount at 0 and
                                    ' becomes primary.
                                    If (arrPP >= 0 And primaryCodeFound = False) Or (getNextAssistanceCode(cont_ptr, row.ReasonsForAssistance, cc) = False And outItemCount = 0) Then
                                        WriteXMLString(writer, "IsPrimary", "true")
                                        primaryCodeFound = True
                                        outItemCount = outItemCount + 1
                                    Else
                                        WriteXMLString(writer, "IsPrimary", "false")
                                        outItemCount = outItemCount + 1
                                    End If
                                    writer.WriteEndElement()
                                Loop While getNextAssistanceCode(ptr, row.ReasonsForAssistance, cc) = True

                                writer.WriteEndElement()
                            End If
                            writer.WriteEndElement()
                        Next
                        writer.WriteEndElement()
                    End If

                    ' The parenting agreement and Section 60I blocks rewrite the row's code and
                    ' date fields in place, storing the looked-up code and a date no later than
                    ' today.
                    If row.IsParentingAgreementOutcome = True Then
                        writer.WriteStartElement("ParentingAgreementOutcome")
                        CountItem("Case Parenting Agreement", row.ParentingAgreementOutcomeCode, myItemList, -1, -1, 1)
                        row.ParentingAgreementOutcomeCode = LookUpCode("ParentingAgreement", row.ParentingAgreementOutcomeCode, valueOut)
                        WriteXMLString(writer, "ParentingAgreementOutcomeCode", row.ParentingAgreementOutcomeCode)
                        If row.DateOfParentingAgreement.Length > 0 Then
                            ' A future agreement date is replaced by gDateNow before it is
                            ' written; the Section 60I issue date below is treated the same way.
                            If IsDate1NewerDate2(row.DateOfParentingAgreement, gDateNow) = True Then
                                row.DateOfParentingAgreement = gDateNow
                            End If
                        End If
                        WriteXMLString(writer, "DateOfParentingAgreement", row.DateOfParentingAgreement)
                        WriteXMLString(writer, "DidLegalPractitionerAssistWithFormalisingAgreement", row.DidLegalPractitionerAssistWithFormalisingAgreement)
                        writer.WriteEndElement()
                    End If

                    'Section 60I
                    If row.IsSection60I = True Then
                        writer.WriteStartElement("Section60I")
                        CountItem("Case Section 60I Certificate", row.Section60ICertificateTypeCode, myItemList, -1, -1, 1)
                        row.Section60ICertificateTypeCode = LookUpCode("Section60ICertificateType", row.Section60ICertificateTypeCode, valueOut)
                        WriteXMLString(writer, "Section60ICertificateTypeCode", row.Section60ICertificateTypeCode)
                        If row.Section60IDateIssued.Length > 0 Then
                            If IsDate1NewerDate2(row.Section60IDateIssued, gDateNow) = True Then
                                row.Section60IDateIssued = gDateNow
                            End If
                        End If
                        WriteXMLString(writer, "DateIssued", row.Section60IDateIssued)
                        writer.WriteEndElement()
                    End If

                    writer.WriteEndElement()
                End If
            Next
            writer.WriteEndElement()
        End If

        'SESSIONS
        Try
            ' An exception anywhere in the session section shows its message and execution
            ' continues with the assessment sections.
            Dim newSessionList As New List(Of Long)
            If DSSSessionList.Count > 0 Then
                writer.WriteStartElement("Sessions")
                For Each row In DSSSessionList

                    ' A session is written only if it is not cancelled, CheckSessionClients and
                    ' CheckSessionCases accept it, and its ID has not already been written.
                    If row.Cancel = False And CheckSessionClients(row) = True And CheckSessionCases(row) = True And newSessionList.Contains(row.SessionId) = False Then
                        newSessionList.Add(row.SessionId)
                        writer.WriteStartElement("Session")
                        WriteXMLString(writer, "SessionId", OUTLETPREFIX + JStrL(row.SessionId))
                        ' CaseId goes through FindIfRemappedCaseID, so the session refers to its
                        ' case under the remapped ID.
                        WriteXMLString(writer, "CaseId", OUTLETPREFIX + JStrL(FindIfRemappedCaseID(row.CaseId)))
                        WriteXMLString(writer, "SessionDate", row.SessionDate)
                        WriteXMLString(writer, "ServiceTypeId", JStrL(row.ServiceTypeId))
                        CountItem("Session Service", LookUpOrgService(row.OutletActivityId, row.ServiceTypeId, gOutletFilterName), myItemList, -1, -1, 1)
                        WriteXMLString(writer, "TotalNumberOfUnidentifiedClients", JStrL(row.TotalNumberOfUnidentifiedClients))
                        ' When the activity makes fees mandatory, a missing FeesCharged is written
                        ' as 0. Otherwise an existing value is written only for FamilyType
                        ' sessions.
                        If CheckActivitySpecificRequirementByID("FEESCHARGEDSESSIONMANDT", row.OutletActivityId) = True Then
                            If IsNothing(row.FeesCharged) Then
                                row.FeesCharged = 0
                            End If
                            WriteXMLString(writer, "FeesCharged", row.FeesCharged)
                        ElseIf IsNothing(row.FeesCharged) = False Then
                            If row.FamilyType = True Then
                                WriteXMLString(writer, "FeesCharged", row.FeesCharged)
                            End If
                        End If
                        If IsNothing(row.MoneyBusinessCommunityEducationWorkshopCode) = False Then
                            If row.MoneyBusinessCommunityEducationWorkshopCode.Length > 0 Then
                                WriteXMLString(writer, "MoneyBusinessCommunityEducationWorkshopCode", row.MoneyBusinessCommunityEducationWorkshopCode)
                            End If
                        End If
                        If row.InterpreterPresent.Length > 0 Then
                            WriteXMLString(writer, "InterpreterPresent", row.InterpreterPresent)
                        End If
                        If row.SessionClientsID.Count > 0 Then
                            writer.WriteStartElement("SessionClients")
                            For Each cRow In row.SessionClientsID
                                writer.WriteStartElement("SessionClient")
                                ' Same length rule for the prefix argument as for clients and case
                                ' clients.
                                If JStrL(cRow.ID).Length <= 2 Then
                                    lCLientIDPrefix = 3
                                Else
                                    lCLientIDPrefix = 0
                                End If
                                WriteXMLString(writer, "ClientId", OUTLETPREFIX + JStrLP(cRow.ID, lCLientIDPrefix))
                                WriteXMLString(writer, "ParticipationCode", cRow.ParticipationTypeCode)
                                ' Each distinct client ID with participation CLIENT is added once.
                                ' The summary treats the remaining written clients as support
                                ' clients.
                                If cRow.ParticipationTypeCode = "CLIENT" And RealClientCountList.Contains(cRow.ID) = False Then
                                    RealClientCountList.Add(cRow.ID)
                                End If
                                Dim SessionReferral As New List(Of tableReferral)
                                Dim ERReferral As New List(Of tableReferral)
                                ' Referrals are fetched for each session client, passing the
                                ' session's whole client list. External referrals are written
                                ' before internal ones, each group in its own Referral element
                                ' with its TypeCode.
                                getReferralsSession(row.SessionId, row.SessionClientsID, SessionReferral, ERReferral)
                                If SessionReferral.Count > 0 Or ERReferral.Count > 0 Then
                                    writer.WriteStartElement("ClientReferralOutWithPurpose")
                                    If ERReferral.Count > 0 Then
                                        writer.WriteStartElement("Referral")
                                        WriteXMLString(writer, "TypeCode", "EXTERNAL")
                                        writer.WriteStartElement("PurposeCodes")
                                        For Each RR In ERReferral
                                            CountItem("External Referrals", RR.PurposeCode, myItemList, -1, -1, 1)
                                            Dim str As String = LookUpCode("ReferralPurpose", RR.PurposeCode, valueOut)
                                            If str = "NOTSTATED" Then
                                                MsgBox("")
                                            End If
                                            WriteXMLString(writer, "PurposeCode", str)
                                        Next
                                        writer.WriteEndElement()
                                        writer.WriteEndElement()
                                    End If
                                    If SessionReferral.Count > 0 Then
                                        writer.WriteStartElement("Referral")
                                        WriteXMLString(writer, "TypeCode", "INTERNAL")
                                        writer.WriteStartElement("PurposeCodes")


                                        For Each RR In SessionReferral
                                            CountItem("Internal Referrals", RR.PurposeCode, myItemList, -1, -1, 1)
                                            Dim str As String = LookUpCode("ReferralPurpose", RR.PurposeCode, valueOut)
                                            WriteXMLString(writer, "PurposeCode", str)
                                        Next
                                        writer.WriteEndElement()
                                        writer.WriteEndElement()
                                    End If
                                    writer.WriteEndElement()
                                End If
                                writer.WriteEndElement()
                            Next
                            writer.WriteEndElement()
                            ' TimeMinutes, TotalCost, Quantity and ExtraItems sit inside the
                            ' session-clients test, so a session with no clients writes none of
                            ' them. Each is also skipped when it is Nothing or empty.
                            If Not IsNothing(row.TimeMinutes) Then
                                If row.TimeMinutes.Length > 0 Then
                                    WriteXMLString(writer, "TimeMinutes", (row.TimeMinutes))
                                End If
                            End If
                            If Not IsNothing(row.TotalCost) Then
                                If row.TotalCost.Length > 0 Then
                                    WriteXMLString(writer, "TotalCost", (row.TotalCost))
                                End If
                            End If
                            If Not IsNothing(row.Quantity) Then
                                If row.Quantity.Length > 0 Then
                                    WriteXMLString(writer, "Quantity", (row.Quantity))
                                End If
                            End If
                            If Not IsNothing(row.ExtraItemCode) Then
                                If row.ExtraItemCode.Length > 0 Then
                                    writer.WriteStartElement("ExtraItems")
                                    WriteXMLString(writer, "ExtraItemCode", row.ExtraItemCode)
                                    writer.WriteEndElement()
                                End If
                            End If
                        End If
                        ' Closes the Session element opened when the session passed its checks.
                        writer.WriteEndElement()
                    End If
                Next
                writer.WriteEndElement()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Dim doAssessments As Boolean
        'Session Assessments
        doAssessments = False

        ' A row gets hasOneScore only if some assessment in it has at least one score code.
        ' doAssessments decides whether the SessionAssessments section is opened at all.
        For Each row In DSSSessionAssessmentList
            For Each ss In row.Assessment
                For Each scoreCode In ss.ScoreCodes
                    doAssessments = True
                    row.hasOneScore = True
                Next
            Next
        Next

        ' The section needs both a non-empty list and at least one score, so a list of unscored
        ' rows writes no empty wrapper.
        If DSSSessionAssessmentList.Count > 0 And doAssessments = True Then
            writer.WriteStartElement("SessionAssessments")
            For Each row In DSSSessionAssessmentList
                ' The remapped IDs are stored back into the row before the checks, so both the
                ' checks and the written IDs use them.
                row.CaseId = FindIfRemappedCaseID(row.CaseId)
                row.SessionId = FindIfRemappedSessionID(row.SessionId)
                If row.hasOneScore = True And CheckAssessmentSession(row) = True And CheckAssessmentCase(row) = True Then
                    writer.WriteStartElement("SessionAssessment")
                    WriteXMLString(writer, "CaseId", (OUTLETPREFIX + JStrL(row.CaseId)))
                    WriteXMLString(writer, "SessionId", OUTLETPREFIX + JStrL(row.SessionId))
                    If row.Assessment.Count > 0 Then
                        writer.WriteStartElement("Assessments")
                        For Each ss In row.Assessment
                            ' Assessments without score codes are left out, even inside a row that
                            ' has other scored assessments.
                            If ss.ScoreCodes.Count > 0 Then
                                writer.WriteStartElement("Assessment")
                                CountItem("Session Assessment Score Type", ss.ScoreTypeCode, myItemList, -1, -1, 1)
                                outstr = LookUpCode("ScoreType", ss.ScoreTypeCode, valueOut)
                                WriteXMLString(writer, "ScoreTypeCode", outstr)

                                outstr = LookUpCode("AssessmentPhase", ss.AssessmentPhaseCode, valueOut)
                                WriteXMLString(writer, "AssessmentPhaseCode", outstr)
                                If ss.AssessedBy.Length > 0 Then
                                    outstr = LookUpCode("AssessedBy", ss.AssessedBy, valueOut)
                                    WriteXMLString(writer, "AssessedByCode", outstr)
                                End If
                                If ss.ScoreCodes.Count > 0 Then
                                    writer.WriteStartElement("Scores")
                                    For Each score In ss.ScoreCodes
                                        CountItem("Session Assessment Score", LookUpScore(score), myItemList, -1, -1, 1)
                                        ' The score is counted through LookUpScore with its
                                        ' original text, and only the written code has EDUCEMPL
                                        ' replaced by EMPLOYMENT.
                                        score = score.Replace("EDUCEMPL", "EMPLOYMENT")
                                        WriteXMLString(writer, "ScoreCode", score)
                                    Next
                                    writer.WriteEndElement()
                                End If
                                writer.WriteEndElement()
                            End If
                        Next
                        writer.WriteEndElement()
                    End If
                    writer.WriteEndElement()
                End If
            Next
            writer.WriteEndElement()
        End If

        'Client Assessments
        doAssessments = False

        ' Same scan as for session assessments, run after doAssessments is reset so the earlier
        ' result does not carry over.
        For Each row In DSSClientAssessmentList
            For Each ss In row.Assessment
                For Each scoreCode In ss.ScoreCodes
                    doAssessments = True
                    row.hasOneScore = True
                Next
            Next
        Next

        If DSSClientAssessmentList.Count > 0 And doAssessments = True Then
            Dim ClientAssessmentWritten As Boolean = False
            ' CSSList keys each written client assessment by client ID, case ID and session ID
            ' joined as text, so a repeated combination is written only once.
            Dim CSSList As New List(Of String)
            For Each row In DSSClientAssessmentList
                row.CaseId = FindIfRemappedCaseID(row.CaseId)
                row.SessionId = FindIfRemappedSessionID(row.SessionId)
                If row.hasOneScore = True And CheckAssessmentSession(row) = True And CheckAssessmentCase(row) = True And CheckAssessmentClient(row) = True And CSSList.Contains(JStrLP(row.ClientId, lCLientIDPrefix) + JStrL(row.CaseId) + JStrL(row.SessionId)) = False Then
                    CSSList.Add(JStrLP(row.ClientId, lCLientIDPrefix) + JStrL(row.CaseId) + JStrL(row.SessionId))
                    ' ClientAssessments is opened on the first row that passes, so no wrapper is
                    ' opened when every row fails the checks.
                    If ClientAssessmentWritten = False Then
                        ClientAssessmentWritten = True
                        writer.WriteStartElement("ClientAssessments")
                    End If
                    writer.WriteStartElement("ClientAssessment")
                    ' Same length rule for the prefix argument as for the other client IDs.
                    If JStrL(row.ClientId).Length <= 2 Then
                        lCLientIDPrefix = 3
                    Else
                        lCLientIDPrefix = 0
                    End If
                    WriteXMLString(writer, "ClientId", (OUTLETPREFIX + JStrLP(row.ClientId, lCLientIDPrefix)))
                    WriteXMLString(writer, "CaseId", (OUTLETPREFIX + JStrL(row.CaseId)))
                    WriteXMLString(writer, "SessionId", OUTLETPREFIX + JStrL(row.SessionId))
                    If row.Assessment.Count > 0 Then
                        writer.WriteStartElement("Assessments")
                        For Each ss In row.Assessment
                            If ss.ScoreCodes.Count > 0 Then
                                writer.WriteStartElement("Assessment")
                                CountItem("Client Assessment Score Type", ss.ScoreTypeCode, myItemList, -1, -1, 1)
                                outstr = LookUpCode("ScoreType", ss.ScoreTypeCode, valueOut)
                                WriteXMLString(writer, "ScoreTypeCode", outstr)

                                outstr = LookUpCode("AssessmentPhase", ss.AssessmentPhaseCode, valueOut)
                                WriteXMLString(writer, "AssessmentPhaseCode", outstr)

                                If ss.AssessedBy.Length > 0 Then
                                    outstr = LookUpCode("AssessedBy", ss.AssessedBy, valueOut)
                                    WriteXMLString(writer, "AssessedByCode", outstr)
                                End If

                                writer.WriteStartElement("Scores")
                                For Each score In ss.ScoreCodes
                                    CountItem("Client Assessment Score", LookUpScore(score), myItemList, -1, -1, 1)
                                    score = score.Replace("EDUCEMPL", "EMPLOYMENT")
                                    WriteXMLString(writer, "ScoreCode", score)
                                Next
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                            End If
                        Next
                        If ClientAssessmentWritten = True Then writer.WriteEndElement()
                    End If
                    writer.WriteEndElement()
                End If
            Next
            writer.WriteEndElement()
        End If

        ' WriteEndDocument closes any elements still open, and Close flushes the file so it can be
        ' validated from disk.
        writer.WriteEndDocument()
        writer.Close()
        ' Pairs with the SelQuery call made with the same 0 argument before the client loop.
        InputCloseSelect(0)
        Dim outreport As String = ""
        AddTitle(outreport, 12, "Gender Corrections: " + JStrL(badGenderCount), 1)
        AddTitle(outreport, 12, "D.O.B. Corrections: " + JStrL(badDOBCount), 1)
        AddTitle(outreport, 12, "Address Corrections: " + JStrL(badPostcodeCount), 1)
        ' For example, 10 Client elements written with 7 distinct CLIENT participants gives "Total
        ' Clients: 7 Support Clients: 3". When the distinct count is not lower, ClientCount is
        ' shown on its own.
        If RealClientCountList.Count < ClientCount Then
            AddTitle(outreport, 12, "Total Clients: " + JStrL(RealClientCountList.Count) + " Support Clients: " + JStrL(ClientCount - RealClientCountList.Count), 1)
        Else
            AddTitle(outreport, 12, "Total Clients: " + JStrL(ClientCount), 1)
        End If
        Dim vXML As String
        ' DEXFileUpload.xsd is read from gLocalPath. An empty result shows the summary built from
        ' outreport and myItemList, and any other result is shown in its place.
        vXML = LoadValidatedXmlDocument(sFile, gLocalPath & "\DEXFileUpload.xsd")
        gMaleNameList = ""
        ShowWaitMessage("", False, "")
        If vXML.Length = 0 Then
            WB.DocumentText = ShowDSSReport(outreport, myItemList)
        Else
            WB.DocumentText = vXML
        End If
        ' The same title is returned whatever the validation result.
        Return ("DSS Data Exchange")

    End Function

End Module
