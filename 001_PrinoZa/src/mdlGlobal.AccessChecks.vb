' Holds the signed-in user's permission strings and decides what that user may open, view or edit.
' It also keeps per-user message flags in backup.ini, shows the search and custom forms, and keeps
' the trial and registration record in table trwd. AccessLevelCheck underlies every record check
' (history, view, case note, date), and an access level of 1 or lower passes most checks outright.
' The flags and the registration record are both stored as "Key=value;;" text. The code reads a
' key with InputGetFromStringP, which leaves the value's index in i, then calls InputSetToString
' with that same i to replace the value in place.
Imports System.Security
Imports System.IO
Imports System.Security.Cryptography
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient

Imports System.IO.Compression
Imports Ionic.Zip

Partial Module mdlGlobal
    ''' <summary>
    ''' ShowSearchForm resets this to 0, and ShowCustomForm writes a design-mode log entry when it
    ''' is 1.
    ''' </summary>
    Public gEditMode As Integer
    ''' <summary>
    ''' Permission codes are tested against this text by case-insensitive substring search in
    ''' AccessLevelCheck.
    ''' </summary>
    Public gAccessLevelString As String
    ''' <summary>
    ''' Searched the same way as gAccessLevelString, but by ServiceLevelCheck.
    ''' </summary>
    Public gAccessLevelServicesString As String

    Public gOfficial As Integer
    Public gOfficialPass As String
    Public gCopyClient As Long
    Public gSK As Long
    ''' <summary>
    ''' CheckCaseNoteRecord looks forms up here by IDCode to read their ReadPermission text.
    ''' </summary>
    Public gListForm As New List(Of DatabaseForm)

    ''' <summary>
    ''' LoadOfficial appends a file name directly to this value with no separator, so the value must
    ''' end with one.
    ''' </summary>
    Private gCodeDir As String
    Public gLaunchServiceName As String


    ''' <summary>
    ''' TestReg sets this from the registration record's DM field, or to True when it creates a new
    ''' record.
    ''' </summary>
    Public gIsDemo As Boolean
    ''' <summary>
    ''' Hex-encoded registration text that TestReg decodes, stores and then clears, so it is applied
    ''' only once.
    ''' </summary>
    Public gRegStr As String

    Public gLinkNavigateShow As Long
    Public gConverted As Boolean
    ''' <summary>
    ''' DoCheckMessage reads the message flags only while this is False.
    ''' </summary>
    Public gInClient As Boolean

    ''' <summary>
    ''' Returns "&lt;display name&gt; is Disabled in your Access Level" for a permission code. The
    ''' lookup scans the first ALCount entries of ALList with an exact, case-sensitive match. An
    ''' unknown code leaves the name empty, so the text starts with " is Disabled".
    ''' </summary>
    Public Function AccessLevelCheckMessage(strFind As String)
        On Error Resume Next

        Dim strMessage As String = ""
        Dim i As Long

        For i = 0 To ALCount - 1

            If ALList(i).Code = strFind Then

                strMessage = ALList(i).DisplayName
                Exit For

            End If

        Next i

        AccessLevelCheckMessage = strMessage & " is Disabled in your Access Level"

    End Function

    ''' <summary>
    ''' Returns True when the user may use a permission code. If MessageBox is set, a refusal also
    ''' shows the AccessLevelCheckMessage text.
    ''' </summary>
    Public Function AccessLevelCheck(Code As String, Optional MessageBox As Boolean = False) As Boolean
        On Error Resume Next

        ' Access levels 1 and below pass every code without looking at the access string.
        If gAccessLevel <= 1 Then
            AccessLevelCheck = True
            Exit Function
        End If

        ' This is a substring test after upper-casing both sides. For example, with an access
        ' string containing "[v010]", the code "V010" is found.
        If InStr(UCase(gAccessLevelString), UCase(Code)) > 0 Then
            AccessLevelCheck = True
            Exit Function
        End If

        If MessageBox = True Then MsgBox(AccessLevelCheckMessage(Code))

        Return False

    End Function

    ''' <summary>
    ''' Returns True when backup.ini's Message entry holds the token "ID&lt;n&gt;_" for the current
    ''' or the old employee ID. FlagMessage writes those tokens. Web mode and client mode always
    ''' return False.
    ''' </summary>
    Public Function DoCheckMessage()
        If gInClient = False And gWebMode = 0 Then
            Dim strValue As String = ""

            Dim FilePath As String = ""

            ' In local mode the file sits in the local database folder; otherwise only the bare
            ' file name is passed to slsGetFile.
            If gLocalMode = True Then FilePath = gLocalDatabasePath & "\"

            Dim RegStr As String = ""

            Reconnect(0)


            slsGetFile(FilePath & "backup.ini", RegStr, "")
            strValue = InputGetFromString(RegStr, "Message")

            If VB.InStr(strValue, "ID" + JStrL(gEmployeeID) + "_") > 0 Or VB.InStr(strValue, "ID" + JStrL(gEmployeeOldID) + "_") > 0 Then
                Return True
            End If
        End If

        Return False

    End Function
    ''' <summary>
    ''' Adds or removes the token "ID&lt;UserID&gt;_" in backup.ini's Message entry and saves the
    ''' file only when bSetting ends up True.
    ''' </summary>
    Public Sub FlagMessage(UserID As Long, Add As Boolean)
        ' A user never flags themselves, but removing the current user's own flag still proceeds.
        If UserID = gEmployeeID And Add = True Then Exit Sub

        Dim i As Integer = 0
        Dim strValue As String = ""

        Dim FilePath As String = ""

        If gLocalMode = True Then FilePath = gLocalDatabasePath & "\"

        Dim RegStr As String = ""

        Reconnect(0)


        slsGetFile(FilePath & "backup.ini", RegStr, "")

        Dim bSetting As Boolean = False

        strValue = InputGetFromStringP(RegStr, "Message", i)
        ' An index of 0 means there was no Message key. A "Message=;;" line is appended and looked
        ' up again, so i points at its empty value before the write.
        If i = 0 Then
            RegStr = RegStr & vbNewLine & "Message=;;" & vbNewLine
            bSetting = True

            strValue = InputGetFromStringP(RegStr, "Message", i)
        End If

        ' Adding skips a token that is already there. For example, adding user 7 when "ID7_" is
        ' present leaves bSetting False and nothing is written.
        If Add = True And InStr(strValue, "ID" + JStrL(UserID) + "_") = 0 Then
            strValue += "ID" + JStrL(UserID) + "_"
            bSetting = True
        ElseIf Add = False Then
            ' Removal always sets bSetting, so the file is rewritten even when the token was
            ' absent.
            strValue = Replace(strValue, "ID" + JStrL(UserID) + "_", "")
            bSetting = True
        End If

        If bSetting = True Then

            RegStr = InputSetToString(RegStr, strValue, i)

            slsPutFile(FilePath & "backup.ini", RegStr, "C")

        End If


    End Sub
    ''' <summary>
    ''' Same rule as AccessLevelCheck, but matched against the services string and with a fixed
    ''' refusal message.
    ''' </summary>
    Public Function ServiceLevelCheck(Code As String, Optional MessageBox As Boolean = False) As Boolean
        On Error Resume Next

        If gAccessLevel <= 1 Then
            ServiceLevelCheck = True
            Exit Function
        End If

        If InStr(UCase(gAccessLevelServicesString), UCase(Code)) > 0 Then
            ServiceLevelCheck = True
            Exit Function
        End If

        If MessageBox = True Then MsgBox("This Service is Disabled in your Access Level")

        Return False

    End Function

    Public Function GetMainKey() As String
        On Error Resume Next

        Return "YOUR_MAIN_KEY"

    End Function

    ''' <summary>
    ''' Show=True sets both labels and shows frmWait, owned by frmMain, if it is hidden. DoEvents
    ''' lets the labels paint before the caller's long work continues. Any call with Show=False (the
    ''' default) clears the labels, restores the cursor and closes the window.
    ''' </summary>
    Public Sub ShowWaitMessage(Optional strLabel As String = "", Optional Show As Boolean = False, Optional SubLabel As String = "")
        On Error Resume Next

        If Show = True Then

            WaitCursor(True)

            frmWait.Label1.Text = strLabel
            frmWait.Label2.Text = SubLabel

            If frmWait.Visible = False Then frmWait.Show(frmMain)

            Application.DoEvents()

        Else

            frmWait.Label2.Text = ""
            frmWait.Label1.Text = ""

            WaitCursor(False)

            frmWait.Close()

        End If

    End Sub
    ''' <summary>
    ''' Returns the idcode of the first tform row whose formname equals the InputEncrypt form of
    ''' FormName, or "" when there is none.
    ''' </summary>
    Public Function GetIDCodeFromFN(FormName As String)
        On Error Resume Next

        Dim IDCode As String = ""

        SelQuery("SELECT * FROM tform WHERE formname='" + InputEncrypt(FormName, 2, False) + "'", 0, 0, True)
        If slsGetRow(0) Then
            IDCode = InputGet("idcode", 2, False, 0)
        End If

        ' Select slot 0 is released whether or not a row was read.
        InputCloseSelect(0)

        Return IDCode

    End Function
    ''' <summary>
    ''' Loads a form layout into the shared frmFind as an MDI child of frmMain. LinkType 1, 2 and 3
    ''' set CustomSearchMode to 0, 1 and 2. LinkType 0 leaves the mode unchanged. Any other value
    ''' leaves the form unshown.
    ''' </summary>
    Public Sub ShowSearchForm(Type As Integer, IDCode As String, Optional ID As Long = 0, Optional LinkType As Integer = 0)
        On Error Resume Next

        gCopyClient = -1
        gEditMode = 0
        WriteLog("SHOW", "Search Window", 0, 0)

        frmFind.CustomContainer1.CustomForm1.ID = ID

        ' When no layout loads, the type and name are still set and FormLoad is False, so the form
        ' knows what it failed to load.
        If LoadFromDatabase(Type, IDCode, frmFind.CustomContainer1.CustomForm1, "", "") = False Then
            frmFind.CustomContainer1.CustomForm1.FormType = Type
            frmFind.CustomContainer1.CustomForm1.FormName = IDCode
            frmFind.CustomContainer1.CustomForm1.FormLoad = False
        Else
            frmFind.CustomContainer1.CustomForm1.FormLoad = True
        End If

        frmFind.CustomContainer1.CustomForm1.FormSearch = True
        frmFind.LinkType = LinkType

        If IsNothing(frmFind.MdiParent) = True Then frmFind.MdiParent = frmMain
        If LinkType = 0 Then
            frmFind.Show()
        ElseIf LinkType = 1 Then
            frmFind.CustomContainer1.CustomForm1.CustomSearchMode = 0
            frmFind.Show()
        ElseIf LinkType = 2 Then
            frmFind.CustomContainer1.CustomForm1.CustomSearchMode = 1
            frmFind.Show()
        ElseIf LinkType = 3 Then
            frmFind.CustomContainer1.CustomForm1.CustomSearchMode = 2
            frmFind.Show()
        End If


    End Sub
    ''' <summary>
    ''' Type 1 opens one client record: ID is the record and GroupID is 0. Any other type treats ID
    ''' as the GroupID with record ID 0. The form opens modally over frmMain.
    ''' </summary>
    Public Sub ShowCustomForm(Type As Integer, IDCode As String, ID As Long)
        On Error Resume Next

        WaitCursor(True)
        gLaunchServiceName = ""

        If Type = 1 Then

            frmCustomForm.CustomContainer1.CustomForm1.GroupID = 0
            frmCustomForm.CustomContainer1.CustomForm1.ID = ID
            frmCustomForm.CustomContainer1.CustomForm1.Top = 0

            WriteLog("SHOW", "Client Details", ID, 0)

        Else

            frmCustomForm.CustomContainer1.CustomForm1.GroupID = ID
            frmCustomForm.CustomContainer1.CustomForm1.ID = 0
            frmCustomForm.CustomContainer1.CustomForm1.Top = 0

            WriteLog("SHOW", "Service Form", 0, 0)

        End If

        If gEditMode = 1 Then WriteLog("DESIGN MODE", "", 0, 0)

        If LoadFromDatabase(Type, IDCode, frmCustomForm.CustomContainer1.CustomForm1, "", "") = False Then
            ' A form not found starts from an empty layout, with no id (the title shows it) and no
            ' description field (its records' description), not from the one shown before it.
            frmCustomForm.CustomContainer1.CustomForm1.nReadFromCacheList = False
            frmCustomForm.CustomContainer1.CustomForm1.InitTempForm()
            frmCustomForm.CustomContainer1.CustomForm1.IDCode = ""
            frmCustomForm.CustomContainer1.CustomForm1.DescriptionField = ""
            frmCustomForm.CustomContainer1.CustomForm1.FormName = IDCode
            frmCustomForm.CustomContainer1.CustomForm1.FormLoad = False
        Else
            frmCustomForm.CustomContainer1.CustomForm1.FormLoad = True
        End If

        ' FormType is set on both paths, after LoadFromDatabase has run.
        frmCustomForm.CustomContainer1.CustomForm1.FormType = Type
        frmCustomForm.ShowDialog(frmMain)

    End Sub
    ''' <summary>
    ''' Reads key/value settings from a file in gCodeDir. Val turns a missing key into 0, and
    ''' gTestInit is set only when OF equals "1".
    ''' </summary>
    Public Sub LoadOfficial()
        On Error Resume Next

        Dim FileData As String = ReadFileString(gCodeDir & "HxHH")

        If InputGetFromString(FileData, "OF") = "1" Then gTestInit = True
        gOfficial = Val(InputGetFromString(FileData, "TI"))
        gOfficialPass = InputGetFromString(FileData, "CD")
        gSK = Val(InputGetFromString(FileData, "SK"))

        gLinkNavigateShow = Val(InputGetFromString(FileData, "NV"))


    End Sub
    ''' <summary>
    ''' Queues trwd fields without saving them. dtns is today; dtne and dtlk are today plus 15 days,
    ''' both as yyyy-MM-dd. wmsg shows the end date in the current culture's short date format. The
    ''' caller's InputUpdate writes these fields.
    ''' </summary>
    Public Sub SeprerateReg()
        On Error Resume Next

        Dim strStart As DateTime = DateTime.Now
        Dim strEnd As DateTime = DateTime.Now

        strEnd = strEnd.AddDays(15)

        InputAdd(Format(strStart, "yyyy-MM-dd"), "dtns", 2, False)
        InputAdd(Format(strEnd, "yyyy-MM-dd"), "dtne", 2, False)
        InputAdd(Format(strEnd, "yyyy-MM-dd"), "dtlk", 2, False)

        InputAdd("Please update your account by " & Format(strEnd, "d"), "wmsg", 2, False)

        InputAdd("Please update your account to continue using this software", "lkmsg", 2, False)

    End Sub
    ''' <summary>
    ''' Empty text gives 0. Spaces are removed and NumberStyles.Any is applied under the current
    ''' culture, so "$ 1,234.50" in a culture using "$" and comma grouping gives 1234.50. If parsing
    ''' fails, On Error Resume Next skips the assignment and 0 is returned.
    ''' </summary>
    Public Function strCurrencyToDecimal(Value As String) As Decimal
        On Error Resume Next

        Dim parseValue As Decimal
        Dim flags As Globalization.NumberStyles
        flags = Globalization.NumberStyles.Any


        If Value.Length = 0 Then
            parseValue = 0
        Else
            parseValue = Decimal.Parse(Value.Replace(" ", ""), flags)
        End If

        Return parseValue

    End Function
    Public Sub ChecCloudkAttachedFiles()


    End Sub
    ''' <summary>
    ''' For each trwd row whose EX value is 0, sets EX to 1, PD to now, TC to 0 and TP to 1296000.
    ''' It then saves mon together with the SeprerateReg fields.
    ''' </summary>
    Public Sub ExtReg()
        On Error Resume Next

        Dim i As Integer

        SelQuery("SELECT * FROM trwd", 0, 0, True)
        While slsGetRow(0)

            Dim strChange As String = InputGet("mon", 1, False, 0)

            ' The lookup leaves EX's index in i, so the next InputSetToString overwrites EX
            ' itself.
            If Val(InputGetFromStringP(strChange, "EX", i)) = 0 Then

                strChange = InputSetToString(strChange, "1", i)
                ' The value returned is discarded; the call only moves i onto PD before the next
                ' set.
                InputGetFromStringP(strChange, "PD", i)
                strChange = InputSetToString(strChange, DateTimeNow(), i)

                InputGetFromStringP(strChange, "TC", i)
                strChange = InputSetToString(strChange, "0", i)


                InputGetFromStringP(strChange, "TP", i)
                strChange = InputSetToString(strChange, JStrL(1296000), i)
                InputCloseSelect(0)

                ' Pending input is cleared first, so only mon and the fields added by SeprerateReg
                ' reach InputUpdate.
                InputClear("trwd")
                InputAdd(strChange, "mon", 1, False)

                SeprerateReg()

                InputUpdate(1, False, 0)
            End If

        End While

    End Sub
    ''' <summary>
    ''' Runs only for a signed-in employee. It first stores any registration text waiting in
    ''' gRegStr. It then either creates a demo record or adds the seconds elapsed since the last
    ''' stored time (PD) to the running total (CT).
    ''' </summary>
    Public Sub TestReg()
        On Error Resume Next

        Dim strAmount As String
        Dim TimeNow As Long, LastTime As Long
        Dim strDate As String
        Dim i As Integer


        If gEmployeeID > 0 Then

            'Check the registry in the file
            If Len(gRegStr) > 0 Then

                InputClear("trwd")
                gRegStr = DecodeHex(gRegStr)
                InputAdd(gRegStr, "mon", 1, False)

                Dim strMessage As String = InputGetFromString(gRegStr, "ES")

                If Len(strMessage) > 0 Then InputAdd(strMessage, "eus", 2, False)

                strMessage = InputGetFromString(gRegStr, "US")

                ' US is copied to mxu only when its value is 3 or more.
                If Val(strMessage) >= 3 Then
                    InputAdd(strMessage, "mxu", 2, False)
                End If

                InputAdd(InputGetFromString(gRegStr, "VR"), "feat", 2, False)

                InputAdd(InputGetFromString(gRegStr, "DM"), "dem", 2, False)

                InputUpdate(1, False, 0)

                UpdateRegistryCheck()

                gRegStr = ""

            End If

            SelQuery("SELECT * FROM trwd", 0, 0, True)
            If slsGetRow(0) Then


                strAmount = InputGet("mon", 1, False, 0)

                ' An empty mon builds a fresh demo record with PD and SD set to now, a counter of
                ' 0, and US of 5.
                If Len(strAmount) = 0 Then

                    gIsDemo = True

                    strAmount = "SD=" & DateTimeNow() & ";;"
                    strAmount = strAmount & "PD=" & DateTimeNow() & ";;"
                    strAmount = strAmount & "ES=0;;"
                    strAmount = strAmount & "CT=0;;"
                    strAmount += "TP=" + JStrL(5184000) + ";;"
                    strAmount = strAmount & "DM=1;;"
                    strAmount = strAmount & "EX=0;;"
                    strAmount = strAmount & "US=5;;"

                    ' The feature value comes from RandomNumber(101, 200) and is stored as VR, so
                    ' later runs read back the same value.
                    gVersionFeatures = JStrL(RandomNumber(101, 200))
                    strAmount = strAmount & "VR=" & gVersionFeatures & ";;"

                    If CheckTableExsists("tclientdetails", 0) = True And gConverted = False Then
                        GetTotal("tclientdetails", 3, 0, True)
                    End If

                    InputCloseSelect(0)


                    ' The UPDATE has no WHERE clause, so it rewrites mon in every trwd row.
                    ExeQuery("UPDATE trwd SET mon='" + InputEncrypt(strAmount, 1, False) + "'", 0)

                Else

                    If Val(InputGetFromStringP(strAmount, "DM", i)) = 1 Then
                        gIsDemo = True
                    Else
                        gIsDemo = False
                    End If

                    Dim tp As Long = Val(InputGetFromStringP(strAmount, "TP", i))
                    gVersionFeatures = InputGetFromStringP(strAmount, "VR", i)


                    ' PD is read and immediately replaced with now at the same index, so the next
                    ' run measures time from this run.
                    strDate = InputGetFromStringP(strAmount, "PD", i)
                    strAmount = InputSetToString(strAmount, DateTimeNow(), i)


                    If Len(strDate) > 0 Then

                        Dim OldDate As DateTime = DateTime.Parse(strDate)
                        ' Example: PD was one hour ago and CT is 100, so TimeNow is 3600 and CT
                        ' becomes 3700.
                        TimeNow = DateDiff(DateInterval.Second, OldDate, DateTime.Now)


                        LastTime = Val(InputGetFromStringP(strAmount, "CT", i))

                        ' If TimeNow is 0 or less (for example, a clock set back), nothing is
                        ' saved, including the new PD.
                        If TimeNow > 0 Then

                            strAmount = InputSetToString(strAmount, JStrL(LastTime + TimeNow), i)
                            InputCloseSelect(0)

                            ExeQuery("UPDATE trwd SET mon='" + InputEncrypt(strAmount, 1, False) + "'", 0)
                        End If

                    End If


                End If


            End If


        End If

    End Sub

    ''' <summary>
    ''' Returns the text between the first "=" after fieldName and the next ";;". Example:
    ''' "SD=x;;PD=2;;" with "PD" gives "2". Matching is by substring, so fieldName "D" first hits
    ''' the D in "SD" and returns "x". Any missing piece returns "".
    ''' </summary>
    Public Function InputGetFormField(Input As String, fieldName As String)
        On Error Resume Next

        Dim Result As String

        Dim pos1 As Integer = InStr(Input, fieldName)

        If pos1 = 0 Then
            Return ""
        End If

        pos1 = InStr(pos1, Input, "=")
        If pos1 = 0 Then
            Return ""
        End If

        pos1 = pos1 + 1

        Dim pos2 As Integer = InStr(pos1, Input, ";;")

        If pos2 = 0 Then
            Return ""
        End If

        Dim StrPassed As String = Mid(Input, pos1, pos2 - pos1)

        Result = StrPassed

        Return Result

    End Function

    ''' <summary>
    ''' Checks whether the user may see another employee's history, in this order: level 1;
    ''' permission V002; own record (current or old ID equals BempID); then V008 (same access level)
    ''' or, failing V008, V007.
    ''' </summary>
    Public Function CheckShowHistory(AempID As Integer, BempID As Integer)
        On Error Resume Next

        If gAccessLevel = 1 Then Return True

        If AccessLevelCheck("V002", False) = True Then

            CheckShowHistory = True
            Exit Function

        End If

        If AempID = BempID Or gEmployeeOldID = BempID Then

            CheckShowHistory = True
            Exit Function

        End If

        Dim bCheck As Boolean = False


        If AccessLevelCheck("V008", False) = True Then


            ' GetAccessLevel is called for each ID; either the given ID's level or the old ID's
            ' level must match BempID's.
            If GetAccessLevel(AempID) = GetAccessLevel(BempID) Or GetAccessLevel(gEmployeeOldID) = GetAccessLevel(BempID) Then

                bCheck = True

            End If

        ElseIf AccessLevelCheck("V007", False) = True Then

            If AempID = BempID Then

                bCheck = True

            End If

        End If

        CheckShowHistory = bCheck

    End Function
    ''' <summary>
    ''' Own records always pass. With V010, only an employee at the same access level passes, and
    ''' the ElseIf means V009 is then never tried. V009 alone allows any employee.
    ''' </summary>
    Public Function CheckViewRecord(AempID As Integer, BempID As Integer)
        On Error Resume Next

        If gAccessLevel = 1 Then Return True

        If AempID = BempID Or gEmployeeOldID = BempID Then

            CheckViewRecord = True
            Exit Function

        End If

        If AccessLevelCheck("V010", False) = True Then

            If GetAccessLevel(AempID) = GetAccessLevel(BempID) Then

                CheckViewRecord = True
                Exit Function

            End If

        ElseIf AccessLevelCheck("V009", False) = True Then

            CheckViewRecord = True
            Exit Function

        End If

        CheckViewRecord = False

    End Function
    ''' <summary>
    ''' After the same owner and level tests as CheckViewRecord (using V011), access is decided per
    ''' form from text such as "[F1][F2]". An empty string or one containing "[ALL]" passes.
    ''' </summary>
    Public Function CheckCaseNoteRecord(AempID As Integer, BempID As Integer, access As String)
        On Error Resume Next

        If gAccessLevel = 1 Then Return True

        If AempID = BempID Or gEmployeeOldID = BempID Then

            CheckCaseNoteRecord = True
            Exit Function

        End If

        If AccessLevelCheck("V011", False) = True Then

            If GetAccessLevel(AempID) = GetAccessLevel(BempID) Then

                CheckCaseNoteRecord = True
                Exit Function

            End If

        ElseIf AccessLevelCheck("V009", False) = True Then

            CheckCaseNoteRecord = True
            Exit Function

        End If

        Dim tempAC As String

        If access.Contains("[ALL]") = True Or access.Length = 0 Then Return True


        ' Example: "[F1][F2]" becomes "[F1[F2", then "F1[F2", and splitting on "[" gives F1 and
        ' F2.
        access = access.Replace("]", "")
        access = access.Substring(1)

        Dim ACTempList() As String
        ACTempList = access.Split("[")

        Dim bCheck As Boolean = True

        For i As Integer = 0 To ACTempList.Length - 1

            For i2 As Integer = 0 To gListForm.Count - 1

                If gListForm(i2).IDCode = ACTempList(i) Then

                    tempAC = gListForm(i2).ReadPermission

                    Exit For

                End If

            Next

            ' A form passes when its ReadPermission is empty, "0", "[-1]", or names the current or
            ' old employee ID, and BempID is the user or CheckViewRecord allows BempID.
            If gAccessLevel <= 1 Or ((InStr(tempAC, "[-1]") > 0 Or Len(tempAC) = 0 Or tempAC = "0" Or (InStr(tempAC, "[" + JStrL(gEmployeeID) + "]") > 0 Or InStr(tempAC, "[" + JStrL(gEmployeeOldID) + "]") > 0)) Or InStr(tempAC, "[-2]") > 0 And gAccessLevel = 1) And (gEmployeeOldID = Val(BempID) Or gEmployeeID = Val(BempID) Or CheckViewRecord(gEmployeeID, Val(BempID)) = True) Then

                ' bCheck False marks that a permitted form was found, and that result is returned
                ' as True.
                bCheck = False

                Exit For

            End If

        Next


        If bCheck = False Then Return True

        CheckCaseNoteRecord = False

    End Function
    ''' <summary>
    ''' Allows a record owned by the user (current or old ID) when strDate's date part is today in
    ''' yyyy-MM-dd form. Otherwise it falls back to the permission code in Type, showing its message
    ''' when ShowMessage is set.
    ''' </summary>
    Public Function CheckAllowDateEmp(Type As String, AempID As Integer, BempID As Integer, strDate As String, Optional ShowMessage As Boolean = True)
        On Error Resume Next

        If gAccessLevel = 1 Then Return True

        If (AempID = BempID Or AempID = gEmployeeOldID) And RemoveTime(strDate) = Format(DateTime.Now, "yyyy-MM-dd") Then

            CheckAllowDateEmp = True
            Exit Function

        End If

        If AccessLevelCheck(Type, ShowMessage) = True Then

            CheckAllowDateEmp = True
            Exit Function

        End If

        CheckAllowDateEmp = False
    End Function

End Module
