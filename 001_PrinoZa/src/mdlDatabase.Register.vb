Imports System.IO

Partial Module mdlDatabase

    ''' <summary>
    ''' Loads settings from the trwd row and either registers a new install or reports status to the
    ''' server. It stores the server reply back into trwd, then applies the date, lock and internet
    ''' checks. It returns False to block the caller; all other outcomes, including any exception,
    ''' return True.
    ''' </summary>
    Public Function CheckSendRegister()
        Try
            Dim mStr As String = ""
            Dim mIDRS As String
            Dim mResponse As String = ""

            Dim mUpdate As String = ""
            Dim mVerUpdate As Double

            Dim mV As Double
            Dim mDateServer As Date
            Dim mD2 As String
            Dim mDate1 As String
            Dim mDate2 As String
            Dim mDateB As Date
            Dim mDateE As Date
            Dim LookBack As Boolean = False

            ' The stg setting holds "key=value;;" lines. Missing keys are appended with defaults
            ' before the values are read, so a missing AutoLogOut, for example, gives
            ' gAutoLogoutAfter = 10. The extended string is not written back here.
            If InputSelectID("trwd") = True Then
                gVersionDatabase = InputGet("ver", 2)
                Dim mSTG = InputGet("stg", 2, True)
                If mSTG.IndexOf("AutoLogOut") = -1 Then mSTG = mSTG & "AutoLogOut=10;;" & vbNewLine
                If mSTG.IndexOf("DefaultShareService") = -1 Then mSTG = mSTG & "DefaultShareService=1;;" & vbNewLine
                If mSTG.IndexOf("CheckMessage") = -1 Then mSTG = mSTG & "CheckMessage=0;;" & vbNewLine
                If mSTG.IndexOf("RegisterLog") = -1 Then mSTG = mSTG & "RegisterLog=0;;" & vbNewLine
                gAutoLogoutAfter = Val(InputGetFromString(mSTG, "AutoLogOut"))
                gDefaultShareService = Val(InputGetFromString(mSTG, "DefaultShareService"))
                gMessagesIsOn = Val(InputGetFromString(mSTG, "CheckMessage"))
                gLogIsOn = Val(InputGetFromString(mSTG, "RegisterLog"))
                gEmail2SMS = InputGetFromString(mSTG, "Email2SMS")

                gClaimRecord = Val(InputGetFromString(mSTG, "ClaimRecord"))

                ' On a network database, slGetStatus(70) gives the server version. A server at
                ' 2.17 or older whose status 51 value exceeds 419430400 (400 × 1024 × 1024) opens
                ' an information page in the browser.
                If gLocalMode = False Then
                    gVersionServer = Val(slGetStatus(70))
                    If gVersionServer <= 2.17 And slGetStatus(51) > 419430400 Then
                        Process.Start("microsoft-edge:https:\\www.vendor.example\server_update_info.html")
                    End If
                Else
                    gVersionServer = 0
                End If

                ' An idrs of "0" means the install has not been registered yet, so the first
                ' branch sends the registration request; otherwise the second branch sends a
                ' status report.
                If InputGet("idrs", 2) = "0" Then
                    InputCloseSelect()
                    If InputSelectID("torganisation") = True Then
                        ' Every value is passed through ToHex and NoSpace before being added to
                        ' the query string.
                        mStr = gMainSite & "gcd_getreg.php?rc="
                        mStr = mStr + "&orgname=" & NoSpace(ToHex(InputGet("organisation_name", 2)))
                        mStr = mStr + "&username=" & NoSpace(ToHex(cMSI.GetUserName))
                        mStr = mStr + "&regorg=" & NoSpace(ToHex(cMSI.GetCompanyName))
                        mStr = mStr + "&email=" & NoSpace(ToHex(InputGet("email", 2)))
                        mStr = mStr + "&phone=" & NoSpace(ToHex(InputGet("phone_number", 2)))
                        mStr = mStr + "&fax=" & NoSpace(ToHex(InputGet("fax_number", 2)))
                        mStr = mStr + "&address=" & NoSpace(ToHex(InputGet("street_address", 2)))
                        mStr = mStr + "&suburb=" & NoSpace(ToHex(InputGet("suburb", 2)))
                        mStr = mStr + "&state=" & NoSpace(ToHex(InputGet("state", 2)))
                        mStr = mStr + "&postcode=" & NoSpace(ToHex(InputGet("postcode", 2)))
                        mStr = mStr + "&country=" & NoSpace(ToHex(InputGet("country", 2)))
                        mStr = mStr + "&website=" & NoSpace(ToHex(InputGet("website", 2)))
                        ' The generated password is sent to the server and also becomes the
                        ' password of the admin account created below on success.
                        Dim mPassword As String = GeneratePassword()
                        mStr = mStr + "&temp=" & NoSpace(ToHex(mPassword))
                        mStr = mStr + "&language=" & NoSpace(ToHex(gLanguage))
                        mStr = mStr + "&pass=" & NoSpace(ToHex(gOfficialPass))

                        InputCloseSelect()
                        If InputSelectID("trwd") = True Then
                            mStr = mStr + "&startdate=" & NoSpace(ToHex(InputGet("dts", 2)))
                            mStr = mStr + "&enddate=" & NoSpace(ToHex(InputGet("dtlk", 2)))
                            ' 2.7692 is this build's version number, and the same constant is
                            ' reused in the status report and in the stored "ver" check.
                            mStr = mStr + "&version=" & NoSpace(ToHex(Trim(Str(2.7692))))
                            InputCloseSelect()

                            ' Access levels are stored encrypted, so the filter compares against
                            ' InputEncrypt("1"). The first matching employee supplies the contact
                            ' fields.
                            SelQuery("SELECT * FROM temployee WHERE accesslevel='" & InputEncrypt("1") & "'")
                            If slsGetRow() Then
                                mStr = mStr + "&cname=" & NoSpace(ToHex(InputGet("firstname", 2) & " " & InputGet("lastname", 2)))
                                mStr = mStr + "&cnumber=" & NoSpace(ToHex(InputGet("phone", 2)))
                                mStr = mStr + "&cemail=" & NoSpace(ToHex(InputGet("email", 2)))
                            End If
                            InputCloseSelect()

                            ShowWaitMessage("Please wait intializing software...", True)

                            mResponse = GetServerResponse(mStr)

                            ShowWaitMessage("")
                            ' The reply must be non-empty with OK=1. gRSID is set from idrs before
                            ' the length test, so an empty idrs clears it and nothing is saved.
                            If (Len(mResponse) > 0) And (Val(InputGetFromString(mResponse, "OK")) = 1) Then
                                mIDRS = InputGetFromString(mResponse, "idrs")
                                gRSID = mIDRS
                                If Len(mIDRS) > 0 Then

                                    ' The new registration id and today's date are written to trwd
                                    ' row 1.
                                    InputClear("trwd")
                                    InputAdd(DateTimeNow, "mod_date", 0)
                                    InputAdd(DateNow, "dtint", 2)
                                    InputAdd(Trim(mIDRS), "idrs", 2)
                                    InputUpdate(1)

                                    UpdateRegistryCheck()

                                    ' Creates an "admin999" account at access level -1. The
                                    ' generated password is stored twice under different keys in
                                    ' pass_word and nx.
                                    InputClear("temployee")
                                    InputAdd(DateTimeNow, "mod_date", 0)
                                    InputAdd(DateNow(), "date", 0)
                                    InputAdd(DateTimeNow, "mod_date", 0)
                                    InputAdd("admin", "firstname", 2)
                                    InputAdd("admin", "lastname", 2)
                                    InputAdd("admin", "displayname", 2)
                                    InputAdd("admin999", "username", 2)
                                    InputAddPassword(mPassword, "admin999", "pass_word")
                                    InputAddPassword(mPassword, g2ndKey, "nx")
                                    InputAdd("-1", "accesslevel", 2)
                                    InputAdd("-1", "active", 2)
                                    InputUpdate()


                                End If
                            End If
                        End If
                    End If

                Else
                    Dim ClientMessage = ""
                    mStr = gMainSite & "gcd_getresponse.php?rc="

                    gRSID = InputGet("idrs", 2)
                    ' Records this build's version under the Update setting for this RSID.
                    SetSetting2("Update", gRSID, "Version", 2.7692)


                    mStr = mStr + "&idrs=" & NoSpace(ToHex(gRSID))


                    ' The hours since the last full report come from dtscmp. An empty value leaves
                    ' the reference at now, which gives 0 hours, and "0000-00-00" is mapped to a
                    ' much earlier date, which forces a full report.
                    mDateServer = Date.Now


                    mDate1 = InputGet("dtscmp", 2)
                    If Len(mDate1) > 0 Then
                        If mDate1 = "0000-00-00" Then mDate1 = "2000-01-01"
                        mDateServer = Date.Parse(mDate1)
                    End If


                    gTimeBetweenServerResonse = DateDiff(DateInterval.Hour, mDateServer, Date.Now)


                    ' The detailed parameters are added only when 24 or more hours have passed.
                    ' Otherwise the request carries just the idrs.
                    If gTimeBetweenServerResonse >= 24 Then
                        ClientMessage = InputGet("cmsg", 2)
                        InputCloseSelect()

                        frmLog.DeleteOldLog()

                        ' The user count includes active employees whose access level is not -1.
                        mStr = mStr + "&usercount=" & NoSpace(ToHex(Trim(Str(GetTotal("temployee WHERE active='" & InputEncrypt("-1") & "' AND accesslevel!='" & InputEncrypt("-1") & "'")))))

                        SelQuery("SELECT * FROM temployee WHERE active='" & InputEncrypt("-1") & "' AND accesslevel='" & InputEncrypt("1") & "'")
                        Dim mAdmin = ""
                        If slsGetRow() Then
                            mAdmin = InputGet("firstname", 2) & " " & InputGet("lastname", 2)
                            InputCloseSelect()
                        End If

                        ' Sends the build, database and server versions as one comma-separated
                        ' value.
                        mStr = mStr + "&version=" & NoSpace(ToHex(JStrD(2.7692) + "," + JStrD(gVersionDatabase) + "," + JStrD(gVersionServer) + ",")) 'added gVersionServer Ver 2.7692
                        mStr = mStr + "&username=" & NoSpace(ToHex("cuser: " & cMSI.GetUserName() & " suser: " & mAdmin))
                        mStr = mStr + "&regorg=" & NoSpace(ToHex(cMSI.GetCompanyName))
                        If CheckTableExsists("tclientdetails") Then
                            mStr = mStr + "&ccount=" & NoSpace(ToHex(JStrL(GetTotal("tclientdetails"))))
                        Else
                            mStr = mStr + "&ccount="
                        End If
                        mStr = mStr + "&scount=" & NoSpace(ToHex(JStrL(GetTotal("tgservice"))))
                        mStr = mStr + "&services="
                        Dim mSev As String = ""
                        ' Lists each form as name(code), with a comma after every entry.
                        SelQuery("SELECT * FROM tform")
                        Do While slsGetRow()
                            mSev = mSev + InputGet("formname", 2) & "(" & ConvertCodeToNumber(InputGet("idcode", 2)) & "),"
                        Loop
                        mStr = mStr + NoSpace(ToHex(mSev))
                        ' Local mode reports the sizes of the backup files, using -1 for the file
                        ' size when the new file system is in use or files00.bak is absent.
                        ' Network mode reports slGetStatus values 50 and 51 instead.
                        If gLocalMode = True Then
                            mStr = mStr + "&datsize=" & NoSpace(ToHex(GetFileSize(gLocalDatabasePath & "\backup\database00.bak")))
                            If gNewFileSyetm = False Then
                                If File.Exists(gLocalDatabasePath & "\backup\files00.bak") = True Then
                                    mStr = mStr + "&filesize=" & NoSpace(ToHex(GetFileSize(gLocalDatabasePath & "\backup\files00.bak")))
                                Else
                                    mStr = mStr + "&filesize=" & NoSpace(ToHex("-1"))
                                End If
                            Else
                                mStr = mStr + "&filesize=" & NoSpace(ToHex("-1"))
                            End If

                            mStr = mStr + "&settings=" & NoSpace(ToHex("Local:" & gLocalDatabasePath))
                        Else
                            mStr = mStr + "&datsize=" & NoSpace(ToHex(slGetStatus(50)))
                            If gNewFileSyetm = False Then
                                mStr = mStr + "&filesize=" & NoSpace(ToHex(slGetStatus(51)))
                            Else
                                mStr = mStr + "&filesize=" & NoSpace(ToHex("-1"))
                            End If
                            mStr = mStr + "&settings=" & NoSpace(ToHex("Network:" & lsServer & "|" & lsPort))
                        End If

                        If IsNothing(ClientMessage) = False Then
                            mStr = mStr + "&cmsg=" & NoSpace(ToHex(ClientMessage))
                        Else
                            mStr = mStr + "&cmsg="
                        End If

                        mDateB = Date.Now
                        mDateB = mDateB.AddDays(-7)

                        If mDate1 = "0000-00-00" Then
                            LookBack = True
                        Else
                            If DateDiff(DateInterval.Day, Date.Parse(mDate1), Date.Now) > 1 Then
                                LookBack = True
                            Else
                                LookBack = False
                            End If
                        End If

                    End If


                    ShowWaitMessage("Please wait intializing software...", True)

                    ' mCheck is the hours since the last successful reply and stays 0 when
                    ' gInitCheck is Nothing. The request goes out only when gSK is under 1000 and
                    ' either 8 or more hours have passed or the install is a demo; otherwise
                    ' mResponse stays empty and the reply block is skipped.
                    Dim mCheck As Long = 0
                    If Not IsNothing(gInitCheck) Then
                        mCheck = DateDiff(DateInterval.Hour, gInitCheck, Date.Now)
                    End If

                    If gSK < 1000 Then
                        If (mCheck >= 8) Or gIsDemo Then
                            mResponse = GetServerResponse(mStr)
                        End If
                    End If

                    ShowWaitMessage("")

                    If (Len(mResponse) > 0) And (Val(InputGetFromString(mResponse, "OK")) = 1) Then
                        ' Stamping gInitCheck here is what lets later calls within 8 hours skip
                        ' the request.
                        gInitCheck = Date.Now

                        Dim mPromoWeb As String = InputGetFromString(mResponse, "Promo")
                        Dim mPromoVer As String = InputGetFromString(mResponse, "PromoVer")
                        If (Len(mPromoWeb) > 0) And CheckVersionConditions(mPromoVer) = True Then
                            Dim mPromoUri As Uri = Nothing
                            ' The promo is opened only when the version conditions pass and the
                            ' text parses as an absolute http or https URI.
                            If Uri.TryCreate(mPromoWeb, UriKind.Absolute, mPromoUri) AndAlso (mPromoUri.Scheme = Uri.UriSchemeHttp OrElse mPromoUri.Scheme = Uri.UriSchemeHttps) Then
                                Process.Start("microsoft-edge:" & mPromoUri.AbsoluteUri)
                            End If
                        End If

                        ' Log sending is turned on when this RSID appears anywhere in the SendLog
                        ' value.
                        If InStr(InputGetFromString(mResponse, "SendLog"), gRSID) > 0 Then gSendLog = True

                        ' Reply fields are queued into a trwd update. Dates that are empty or
                        ' "0000-00-00" are not queued, so the stored values stay as they were.
                        InputClear("trwd")
                        InputAdd(DateTimeNow, "mod_date", 0)
                        InputAdd(DateNow(), "dtint", 2)

                        mDate1 = InputGetFromString(mResponse, "dtns")
                        If (mDate1 <> "0000-00-00") And Len(mDate1) > 0 Then
                            InputAdd(mDate1, "dtns", 2)
                        End If

                        mDate1 = InputGetFromString(mResponse, "dtne")
                        If (mDate1 <> "0000-00-00") And Len(mDate1) > 0 Then
                            InputAdd(mDate1, "dtne", 2)
                        End If

                        mDate1 = InputGetFromString(mResponse, "wmsg")
                        If Len(mDate1) > 0 Then
                            InputAdd(mDate1, "wmsg", 2)
                        End If

                        mDate1 = InputGetFromString(mResponse, "dtlk")
                        If (mDate1 <> "0000-00-00") And Len(mDate1) > 0 Then
                            InputAdd(mDate1, "dtlk", 2)
                        End If

                        mDate1 = InputGetFromString(mResponse, "lkmsg")
                        If Len(mDate1) > 0 Then
                            InputAdd(mDate1, "lkmsg", 2)
                        End If

                        mDate1 = InputGetFromString(mResponse, "cmsg")
                        If Len(mDate1) > 0 Then
                            InputAdd(mDate1, "cmsg", 2)
                        End If

                        gRegStr = InputGetFromString(mResponse, "reg")
                        Dim cbresup As Boolean = False
                        mDate1 = InputGetFromString(mResponse, "backup")
                        ' A backup value must start with "A" or "B" to be stored. A new backup
                        ' password is made when the value changed or the current one is 5
                        ' characters or fewer, with up to 11 attempts to get more than 5 non-space
                        ' characters, and backv is reset to "0".
                        If (Len(mDate1) > 0) And (((Mid(mDate1, 1, 1) = "A") Or (Mid(mDate1, 1, 1) = "B"))) Then
                            If InputSelectID("trwd", , 2) = True Then

                                If InputGet("back", 2, False, 2) <> mDate1 Then cbresup = True
                                InputAdd(mDate1, "back", 2)

                                If (Len(InputGet("backp", 2, False, 2)) <= 5) Or cbresup = True Then
                                    For i = 0 To 10
                                        mDate1 = GenerateBackupPassword()
                                        If Trim(mDate1).Length > 5 Then
                                            Exit For
                                        End If
                                    Next
                                    InputAdd(mDate1, "backp", 2)
                                    InputAdd("0", "backv", 2)
                                End If

                                InputCloseSelect(2)
                            End If
                        End If


                        ' dtscmp advances only after a full report, so the next detailed report
                        ' waits another 24 hours.
                        If (Len(mResponse) > 0) And (gTimeBetweenServerResonse >= 24) Then
                            InputAdd(DateTimeNow(), "dtscmp", 2)
                        End If

                        InputCloseSelect()
                        ' Writes all the queued trwd fields to row 1 in one update.
                        InputUpdate(1)

                        UpdateRegistryCheck()

                        mUpdate = InputGetFromString(mResponse, "update")

                        mDate1 = InputGetFromString(mResponse, "update_ver")
                        If Len(mDate1) > 0 Then
                            mVerUpdate = Val(mDate1)
                        End If

                        ' If the server's date differs from the local date by more than 2 days,
                        ' the user is told to fix the clock. gInitCheck is cleared so the next
                        ' call contacts the server again, and False is returned.
                        mD2 = InputGetFromString(mResponse, "date")
                        If (Len(mD2) > 0) Then
                            mDateServer = Date.Parse(mD2)
                            If Math.Abs(DateDiff(DateInterval.Day, mDateServer, Date.Now)) > 2 Then
                                MsgBox("Please correct the system date.")
                                gInitCheck = Nothing
                                Return False
                            End If
                        End If
                    End If
                End If
            End If


            ' Organisation details are loaded into the globals on every call, whichever branch ran
            ' above.
            If InputSelectID("torganisation") = True Then
                gOrgName = InputGet("organisation_name", 2)
                gCountry = InputGet("country", 2)
                gState = InputGet("state", 2)
                gState = FixState(gState)
                gPostcode = InputGet("postcode", 2)
                gSuburb = InputGet("suburb", 2)
            End If
            InputCloseSelect()

            If InputSelectID("trwd") = True Then
                mV = Val(InputGet("ver", 2))
                InputCloseSelect()
                ' A stored version older than this build is raised to 2.7692 and then read back.
                If 2.7692 > (mV) Then
                    InputClear("trwd")
                    InputAdd(DateTimeNow(), "mod_date", 0)

                    InputAdd(Trim(Str(2.7692)), "ver", 2)
                    InputUpdate(1)
                    If InputSelectID("trwd") = True Then
                        mV = Val(InputGet("ver", 2))
                        InputCloseSelect()
                    End If
                End If
            End If

            FixSub()

            ' The date, lock and internet checks are skipped when the override or public-domain
            ' flag is set.
            If gOverideDateCheck = False And gPublicDomain = False Then
                If InputSelectID("trwd") = True Then
                    Dim mds As String
                    Dim newDate As Date
                    mds = InputGet("dts", 2)
                    If (mds <> "0000-00-00") And Len(mds) > 0 Then
                        newDate = Date.Parse(mds)

                        ' A start date (dts) in the future blocks startup without any message.
                        If DateDiff(DateInterval.Day, newDate, Date.Now) < 0 Then
                            InputCloseSelect()
                            gInitCheck = Nothing
                            Return False
                        End If
                    End If

                    LookBack = False

                    mds = InputGet("dtlk", 2)
                    If (mds <> "0000-00-00") And Len(mds) > 0 Then
                        newDate = Date.Parse(mds)

                        ' A lock date (dtlk) of today or earlier shows lkmsg, calls TestReg and
                        ' returns False.
                        If DateDiff(DateInterval.Day, newDate, Date.Now) >= 0 Then
                            LookBack = True
                        End If
                    End If

                    Dim mDateV As String
                    mDateV = InputGet("dtint", 2)

                    If LookBack = True Then
                        MsgBox(InputGet("lkmsg", 2))
                        InputCloseSelect()
                        TestReg()
                        gInitCheck = Nothing
                        Return False
                    End If

                    mDate1 = InputGet("dtns", 2)
                    mDate2 = InputGet("dtne", 2)

                    If ((mDate1 <> "0000-00-00") And Len(mDate1) > 0) And ((mDate2 <> "0000-00-00") And Len(mDate2) > 0) Then
                        mDateB = Date.Parse(mDate1)
                        mDateE = Date.Parse(mDate2)
                        ' The warning message is shown while today falls between dtns and dtne,
                        ' both days included.
                        If (DateDiff(DateInterval.Day, mDateB, Date.Now) >= 0) And (DateDiff(DateInterval.Day, mDateE, Date.Now) <= 0) Then
                            MsgBox(InputGet("wmsg", 2))
                        End If
                    End If


                    ' dtint is the date of the last successful contact, and "0000-00-00" is
                    ' treated as 30 days ago. At 23 or more days, two public sites are fetched,
                    ' and this happens only then because of AndAlso. If both return nothing, 30 or
                    ' more days blocks startup, while, for example, 25 days only shows a warning.
                    If (mDateV = "0000-00-00") And Len(mDateV) > 0 Then
                        mDateB = Date.Now
                        mDateB = mDateB.AddDays(-30)
                    Else
                        mDateB = Date.Parse(mDateV)
                    End If
                    If (DateDiff(DateInterval.Day, mDateB, Date.Now) >= 23) AndAlso (GetServerResponse("https://www.microsoft.com") = "") AndAlso (GetServerResponse("https://www.google.com") = "") Then
                        If (DateDiff(DateInterval.Day, mDateB, Date.Now) >= 30) Then
                            MsgBox("This software requires internet access.")
                            InputCloseSelect()
                            gInitCheck = Nothing
                            Return False
                        Else
                            MsgBox("Please make sure this computer has internet access")
                        End If
                    End If

                    InputCloseSelect()
                End If
            End If

            If gEmployeeID > 0 Then
                If gAccessLevel = 1 Then

                    ' An administrator (access level 1) whose backup password exists but is not
                    ' yet verified (backv not "1") is shown the cloud details dialog.
                    If InputSelectID("trwd") = True Then
                        gBackupPassword2 = InputGet("backp", 2)
                        If (Len(gBackupPassword2) > 0) AndAlso InputGet("backv", 2) <> "1" Then
                            InputCloseSelect()
                            frmCloudDetails.ShowDialog(frmMain)
                        End If
                    End If
                End If

                InputCloseSelect()
                ' The calendar timer starts for any logged-in employee.
                frmMain.TimerCheckCalendar.Enabled = True
            End If

            Return True
        Catch ex As Exception
            ' Any exception is shown as a message, and True is still returned, so an error here
            ' does not block startup.
            MsgBox("Error Reg: " & ex.Message)
            Return True
        End Try
    End Function


End Module
