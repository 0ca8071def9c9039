' Holds the application's shared session state and the helpers the forms call for lookups,
' formatting, access checks, logging and opening clients. Employee data lives in gEmployeeList,
' filled by LoadEmployeeList, with gEmployeeCount as the loop bound for the lookup functions.
' Access-level options and presets are read from an embedded text resource and parsed into ALList
' and PresetList. AutoLogout and ResetAutoLogout share LogOutTime and PrevPoint, and LogTime,
' LogDebug and TrackError write timing or debug output only when their switch is on.
' EnableFeatures switches frmMain's admin menus from gAccessLevel, so that value must be set
' before it runs.
Imports System.Reflection
Imports System.IO
Partial Module mdlGlobal
    Public gEmployeeID As Long
    Public gEmployeeOldID As Long 'this is used for checking if a client is owned by a employee
    Public gAccessLevel As Long
    Public gDisplayName As String
    Public gClientID As Long
    Public gAccessLevelName As String
    Public gEmployeeCount As Long
    ''' <summary>
    ''' Number of entries filled in ALList by LoadALListFromString; the array itself holds one more
    ''' element than this.
    ''' </summary>
    Public ALCount As Long
    Public ALList() As ALDef
    ''' <summary>
    ''' Count parsed from the resource; it keeps that value even when PresetList is cut to a single
    ''' element for users above level 1.
    ''' </summary>
    Public PresetCount As Long
    Public PresetList() As AlPreset
    Public gTestInit As Boolean
    Public gRSID As String
    ''' <summary>
    ''' Moment of the last cursor movement or reset, measured against gAutoLogoutAfter by
    ''' AutoLogout.
    ''' </summary>
    Dim LogOutTime As Date
    Dim PrevPoint As Point
    ''' <summary>
    ''' Time of the previous LogTime call, so each logged entry shows the gap since the one before.
    ''' </summary>
    Dim gLogStartTime As DateTime
    Public listFields As List(Of ClientField)
    Public gEmployeeList As New List(Of Employee)
    Public gAppName As String
    Public gSettings As String
    Public gAutoLogoutAfter As Integer
    Public gVersionFeatures As String
    Public gMainSite As String
    Public gStopSearchLoad As Boolean
    Dim gTrackError As Boolean
    ''' <summary>
    ''' Value of GetTime at the previous tracked error, starting at 0, so the first logged gap is
    ''' the full GetTime value.
    ''' </summary>
    Dim TimeBefore As Long

    ''' <summary>
    ''' Searches every activity with the given ID and returns the ID of the first service whose name
    ''' matches, or 0 if nothing matches.
    ''' </summary>
    Public Function GetServiceID(ID As Long, nService As String) As Object
        For Each data As OutletActivity In OutletActivityList
            If data.ID = ID Then
                For Each sTD In data.ServiceList
                    If sTD.Name = nService Then
                        Return sTD.ID
                    End If
                Next
            End If
        Next
        Return 0
    End Function

    Public Function GetActivityID(nActivity As String) As Object
        For Each data As OutletActivity In OutletActivityList
            If data.ActivityName = nActivity Then
                Return data.ID
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' The combo is cleared even when no activity matches, and only the first activity with that
    ''' name supplies items.
    ''' </summary>
    Public Sub ServiceTypeDropDown(ByRef combo As ComboBox, Name As String)
        combo.Items.Clear()
        For Each data As OutletActivity In OutletActivityList
            If data.ActivityName = Name Then
                For Each sr In data.ServiceList
                    combo.Items.Add(sr.Name)
                Next
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Capitalises the first character and every character after a space, so "john smith" becomes
    ''' "John Smith" while other letters stay as typed. Sender is late-bound and needs Text and
    ''' SelectionStart; the caret position is saved and restored because replacing Text moves it.
    ''' </summary>
    Public Sub NameFormatField(Sender As Object)
        On Error Resume Next
        Dim Sel As Integer
        Dim Result As String
        Sel = Sender.SelectionStart
        Result = ""
        For I = 0 To Sender.Text.Length - 1
            If I = 0 Then
                Result = UCase(Sender.Text.Chars(I))
            ElseIf Sender.Text.Chars(I - 1) = " " Then
                Result = Result + UCase(Sender.Text.Chars(I))
            Else
                Result = Result + Sender.Text.Chars(I)
            End If
        Next
        Sender.Text = Result
        Sender.SelectionStart = Sel
    End Sub


    ''' <summary>
    ''' Returns the size in bytes and fills the name and extension through ByRef. For a missing
    ''' file, FileInfo.Length throws; Resume Next then leaves the return at 0 but still sets
    ''' FileName and FileType.
    ''' </summary>
    Public Function GetFileInfo(ByVal MyFilePath As String, ByRef FileName As String, ByRef FileType As String) As Long
        On Error Resume Next
        Dim MyFileInfo As System.IO.FileInfo

        MyFileInfo = New System.IO.FileInfo(MyFilePath)
        GetFileInfo = MyFileInfo.Length
        FileName = MyFileInfo.Name
        FileType = MyFileInfo.Extension
    End Function

    ''' <summary>
    ''' Returns the first field flagged as the organisation main field and passes its Encrypted
    ''' value out through the ByRef argument; when none is flagged it returns "" and leaves
    ''' Encrypted unchanged.
    ''' </summary>
    Public Function GetOrgMainField(ByRef Encrypted As Integer) As Object
        On Error Resume Next
        Dim I As Integer
        For I = 0 To listFields.Count - 1
            If listFields(I).IsOrganizationMainField Then
                Encrypted = listFields(I).Encrypted
                Return listFields(I).Field
            End If
        Next
        Return ""
    End Function

    Public Function GetVersionFeature(Type As Integer, Number As Integer, Optional ShowMessage As Boolean = True) As Object
        On Error Resume Next
        ' Val of the feature string gives the account's level, so with gVersionFeatures "2" a
        ' request for Number 3 returns False and shows the upgrade message unless ShowMessage is
        ' off.
        If Val(gVersionFeatures) < Number Then
            If ShowMessage Then
                MsgBox("This feature is only available to CSM Flex Professional. Please upgrade your account.")
            End If
            Return False
        End If
        Return True
    End Function


    Public Sub WaitCursor(nOn As Boolean)
        On Error Resume Next
        If nOn = True Then
            Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            Cursor.Current = System.Windows.Forms.Cursors.Arrow
        End If
    End Sub

    Public Sub LogTime(Description As String)
        On Error Resume Next
        If frmMain.lstTimeTest.Visible = False Then Exit Sub
        Dim Ts As TimeSpan

        If Description = "START" Then
            frmMain.lstTimeTest.Items.Add(Description)
        Else
            ' Elapsed time since the previous call, for example 250 ms between two calls appends
            ' "Step 250".
            Ts = New TimeSpan(Date.Now.Ticks - gLogStartTime.Ticks)
            frmMain.lstTimeTest.Items.Add(Description & " " & JStrL(Ts.TotalMilliseconds))
        End If
        ' Reset on every call, including START, so each entry measures only the step since the
        ' last one.
        gLogStartTime = Date.Now
    End Sub


    Public Sub LogDebug(Description As String)
        On Error Resume Next
        If frmMain.lstTimeTest.Visible = False Then Exit Sub
        frmMain.lstTimeTest.Items.Add(Description)
    End Sub

    Public Sub TrackError(nError As String)
        'When gTrackError is enabled
        'Writes an error message with time taken to error from previous error and appends it to tracklog.txt in the local path
        Dim Time As Long

        ' No Resume Next here, so an error writing the log file reaches the caller.
        If gTrackError = True Then
            Time = GetTime()
            My.Computer.FileSystem.WriteAllText(gLocalPath & "\tracklog.txt", nError & " " & (Time - TimeBefore).ToString + vbNewLine, True)
            TimeBefore = Time
        End If
    End Sub

    Public Sub ResetAutoLogout()
        On Error Resume Next
        LogOutTime = DateTime.Now
    End Sub

    Public Sub LaunchHelp(Name As String, Optional FormID As String = "")
        On Error Resume Next
        ' Each query value goes through ToHex and then NoSpace before joining the help URL, which
        ' is handed to Process.Start.
        Process.Start(gMainSite & "csmflex_help.php?rc=" & "&idrs=" & NoSpace(ToHex((gRSID))) & "&name=" + NoSpace(ToHex(Name)) & "&formid=" & NoSpace(ToHex(FormID)))
    End Sub

    Public Sub LaunchWebsite(Name As String)
        On Error Resume Next
        Process.Start(gMainSite & Name)
    End Sub


    Public Sub AutoLogout()
        On Error Resume Next
        ' Any cursor movement since the last call restarts the idle period; only a still cursor
        ' lets time count toward logout.
        If PrevPoint.X <> Cursor.Position.X Or PrevPoint.Y <> Cursor.Position.Y Then
            LogOutTime = DateTime.Now
            PrevPoint = Cursor.Position
        Else
            ' DateDiff counts minute boundaries crossed, and Math.Max makes a setting of 0 or
            ' below act as 1 minute.
            If DateDiff(DateInterval.Minute, LogOutTime, DateTime.Now) >= Math.Max(1, gAutoLogoutAfter) Then
                frmMain.Logout(False)
            End If
        End If
    End Sub

    Public Function RemoveTime(nDateTime As String) As Object
        On Error Resume Next
        ' Keeps the text before the first space, so "abc def" gives "abc"; with no space InStr is
        ' 0 and the result is empty.
        RemoveTime = Trim(Mid(nDateTime, 1, InStr(nDateTime, " ")))
    End Function

    Public Function AllowAccessLevel(StrAccess As String) As Object
        On Error Resume Next
        ' Empty access text, the "[ALL]" marker or access level 1 allow everyone; otherwise the
        ' level name must appear anywhere inside StrAccess, as in "Staff" within
        ' "[Manager][Staff]".
        If Len(StrAccess) = 0 Or InStr(StrAccess, "[ALL]") > 0 Or gAccessLevel = 1 Then
            Return True
        ElseIf InStr(StrAccess, gAccessLevelName) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function Settings(Code As String) As Object
        On Error Resume Next
        ' Substring test with both sides upper-cased, so a code matches anywhere in the settings
        ' string regardless of case.
        If InStr(UCase(gSettings), UCase(Code)) > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub SetDefaultClient(Def As Boolean)
    End Sub

    Public Sub ShowClient(tID As Long)
        On Error Resume Next
        Dim [cType] As Integer
        ' gClientID is set before the access check, so it stays changed even when the check below
        ' stops the form from opening.
        gClientID = tID

        ' ID 1 skips the client-type lookup and the extra permission check.
        If tID <> 1 Then
            SelQuery("SELECT client_type FROM tclientdetails WHERE id='" & JStrL(gClientID) & "'", 0, 0, True)
            If slsGetRow(0) Then
                ' If no row comes back, cType stays 0 and the extra check does not apply.
                [cType] = Val(InputGet("client_type", 0, False, 0))
            End If
            InputCloseSelect(0)

            ' Only this client type, for users other than level 1, must pass AccessLevelCheck with
            ' "A012"; a failed check returns before logging or showing the form.
            If [cType] = 3 And gAccessLevel <> 1 Then
                If AccessLevelCheck("A012", True) = False Then
                    Exit Sub
                End If
            End If
        End If
        WriteLog("VIEW", "CLIENT", gClientID, 0)

        frmClient.MdiParent = frmMain
        frmClient.NewClient = False
        frmClient.LoadSummary(False)
        frmClient.Show()
    End Sub

    Public Sub AddNewClient()
        On Error Resume Next
        WaitCursor(True)
        ' A client ID of 0 together with NewClient = True makes frmClient load as a blank new
        ' record.
        gClientID = 0
        WriteLog("NEW CLIENT", "", 0, 0)
        frmClient.MdiParent = frmMain
        frmClient.NewClient = True
        frmClient.LoadSummary(False)
        frmClient.Show()
        gStopSearchLoad = False
        UpdateWindows()
    End Sub


    ''' <summary>
    ''' Sums each character code times a growing weight (1, 2, 4, 7, 11... as KeyNum adds the loop
    ''' index), so "AB" gives 65*1 + 66*2 = 197. The prefix letter is "A" plus the digit in position
    ''' nine, so a "5" there yields "F" before the number.
    ''' </summary>
    Public Function ConvertCodeToNumber(Code As String) As Object
        On Error Resume Next
        Dim Num As Long
        Dim KeyNum As Long
        Num = 0
        KeyNum = 1
        For I = 1 To Len(Code)
            Num = Num + Asc(Mid(Code, I, 1)) * KeyNum
            KeyNum = KeyNum + I
        Next I
        Return Chr(Val(Mid(Code, 9, 1)) + 65) & JStrL(Num)
    End Function


    Public Sub EnableFeatures()
        On Error Resume Next
        frmMain.Text = gAppName & "    " & gDisplayName
        frmMain.LogToolStripMenuItem.Text = "Logout"
        frmMain.MainToolStripMenuItem.Enabled = True
        frmMain.ReportToolStripMenuItem.Enabled = True
        frmMain.Panel1.Visible = True
        frmMain.ResourcesToolStripMenuItem3.Enabled = True

        ' Levels above 1 lose the admin menus; level 1 and below see them and may get the reminder
        ' text.
        If gAccessLevel > 1 Then
            frmMain.ServicePermissionsToolStripMenuItem.Visible = False
            frmMain.AccessLevelsToolStripMenuItem.Visible = False
            frmMain.CreateUserToolStripMenuItem.Visible = False
            frmMain.ModifyUserToolStripMenuItem.Visible = False
            frmMain.LogToolStripMenuItem1.Visible = False
            frmMain.DesignModeToolStripMenuItem.Visible = False
            frmMain.OrganisationDetailsToolStripMenuItem2.Visible = False
            frmMain.ImportToolStripMenuItem.Visible = False
        Else
            frmMain.ServicePermissionsToolStripMenuItem.Visible = True
            frmMain.AccessLevelsToolStripMenuItem.Visible = True
            frmMain.CreateUserToolStripMenuItem.Visible = True
            frmMain.ModifyUserToolStripMenuItem.Visible = True
            frmMain.LogToolStripMenuItem1.Visible = True
            frmMain.DesignModeToolStripMenuItem.Visible = True
            frmMain.OrganisationDetailsToolStripMenuItem2.Visible = True
            frmMain.ImportToolStripMenuItem.Visible = True

            ' The import caption and reminder appear only when the table exists and holds rows.
            If CheckTableExsists("toutletactivity", 0) Then
                'Display reminder when outlet activity data is loaded in database
                If GetTotal("toutletactivity", 0, 0, True) > 0 Then
                    frmMain.ImportToolStripMenuItem.Text = "Update OutletActivtyData.xml or OrganisationData.xml"
                    If frmMain.ImportToolStripMenuItem.Text = "Update OutletActivtyData.xml or OrganisationData.xml" Then
                        ' January and July show a plain reminder until the 25th and an urgent one
                        ' from then to month end; every other month clears the label.
                        If Date.Now.Month = 1 Then
                            If Date.Now.Day >= 25 Then
                                frmMain.lblReminder.Text = "URGENT Reminder!" & vbNewLine & "Please make sure you have uploaded your DEX file."
                            Else
                                frmMain.lblReminder.Text = "January Reminder!" & vbNewLine & "Please remember to upload your DEX file."
                            End If
                        ElseIf Date.Now.Month = 7 Then
                            If Date.Now.Day >= 25 Then
                                frmMain.lblReminder.Text = "URGENT Reminder!" & vbNewLine & "Please make sure you have uploaded your DEX file."
                            Else
                                frmMain.lblReminder.Text = "July Reminder!" & vbNewLine & "Please remember to upload your DEX file."
                            End If
                        Else
                            frmMain.lblReminder.Text = ""
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Function LoadResource(Name As String) As Object
        Dim Str As String = ""
        Dim Assembly As Assembly = System.Reflection.Assembly.GetExecutingAssembly

        ' Resource names are prefixed with the root namespace and get a .txt suffix, so "Help"
        ' looks up "PrinoZa.Help.txt".
        Name = "PrinoZa." & Name & ".txt"
        ' A missing resource makes GetManifestResourceStream return Nothing and the StreamReader
        ' constructor throw; the catch then leaves the result as "".
        Try
            Using textStreamReader As New  _
              System.IO.StreamReader(Assembly.GetManifestResourceStream(Name))

                If textStreamReader.Peek <> -1 Then
                    Str = textStreamReader.ReadToEnd()
                End If
            End Using

        Catch exc As Exception
        End Try
        Assembly = Nothing
        Return Str
    End Function

    Public Sub LoadAccessLevelList()
        Dim Str As String = ""
        Dim Assembly As Assembly = System.Reflection.Assembly.GetExecutingAssembly

        ALCount = 0
        ' The reader is built outside the Try, so a missing resource here throws to the caller
        ' instead of yielding an empty list.
        Using textStreamReader As New  _
          System.IO.StreamReader(Assembly.GetManifestResourceStream("PrinoZa.AccessLevels.txt"))

            Try
                If textStreamReader.Peek <> -1 Then
                    Str = textStreamReader.ReadToEnd()
                End If

            Catch exc As Exception
            End Try
        End Using
        Assembly = Nothing
        LoadALListFromString(Str)
    End Sub


    Public Function JStrL(i As Long) As Object 'L = Long
        On Error Resume Next
        ' Str puts a leading space before non-negative numbers; Trim removes it, so 42 becomes
        ' "42".
        JStrL = Trim(Str(i))
    End Function

    Public Function JStrLP(i As Long, Pad As Long) As Object 'LP = Long with Padding
        On Error Resume Next
        If Pad = 0 Then
            JStrLP = Trim(Str(i))
        Else
            ' Zero-pads to the given width, so 7 with Pad 3 gives "007"; Pad 0 means no padding.
            JStrLP = Trim(Str(i)).PadLeft(Pad, "0")
        End If
    End Function

    Public Function JStrC(i As Double) As String 'C = Currency
        On Error Resume Next
        Dim Str As String
        ' Passing -1 for the decimal digits uses the regional default.
        Str = FormatCurrency(i, -1)
        JStrC = Str
    End Function


    Public Function JStrD(i As Double) As Object 'D = Double
        On Error Resume Next
        ' Always two decimals, so 3.456 gives "3.46" and 2 gives "2.00".
        JStrD = Trim(i.ToString("0.00"))
    End Function

    Public Sub LoadALListFromString(Str As String)
        'load access level data in Load Resource in to the list opotions
        On Error Resume Next
        Dim i As Long
        ' Keys are numbered from 0, so Option_Code0, Option_Help0 and Option_List0 describe the
        ' first entry.
        ALCount = Val(InputGetFromString(Str, "OptionCount"))
        ' ReDim sets the upper bound, so the array has ALCount + 1 elements and the last one stays
        ' empty.
        ReDim ALList(ALCount)
        For i = 0 To ALCount - 1
            ALList(i).Code = InputGetFromString(Str, "Option_Code" & JStrL(i))
            ALList(i).Description = InputGetFromString(Str, "Option_Help" & JStrL(i))
            ALList(i).DisplayName = InputGetFromString(Str, "Option_List" & JStrL(i))
        Next

        PresetCount = Val(InputGetFromString(Str, "PresetCount"))
        ' Only users at level 1 or below get the presets loaded; others get a single empty
        ' element.
        If gAccessLevel <= 1 Then
            ReDim PresetList(PresetCount)
            For i = 0 To PresetCount - 1
                PresetList(i).DisplayName = InputGetFromString(Str, "PresetName" & JStrL(i))
                PresetList(i).Data = InputGetFromString(Str, "PresetValue" & JStrL(i))
            Next
        Else
            ReDim PresetList(0)
        End If
    End Sub

    Public Function NotTodaySameEmployee(nEmployeeID As Long, FieldDate As String) As Boolean
        On Error Resume Next
        ' True only when the employee is the current or old ID and the date string differs from
        ' DateNow(); the comparison is on text, so both must use the same format.
        If (nEmployeeID = gEmployeeID Or nEmployeeID = gEmployeeOldID) And FieldDate <> DateNow() Then
            NotTodaySameEmployee = True
        Else
            NotTodaySameEmployee = False
        End If
    End Function

    Public Function GetEmployeeDisplayName(ID As Long) As Object
        On Error Resume Next
        ' Linear scan bounded by gEmployeeCount, which LoadEmployeeList keeps equal to the list
        ' length; an unknown ID gives "".
        For i = 0 To gEmployeeCount - 1
            If gEmployeeList(i).ID = ID Then
                Return gEmployeeList(i).DisplayName
            End If
        Next
        GetEmployeeDisplayName = ""
    End Function

    ''' <summary>
    ''' Returns the first employee whose display name matches; since the list is loaded by
    ''' descending id, a repeated name resolves to the highest id.
    ''' </summary>
    Public Function GetEmployeeDisplayNameID(Name As String) As Object
        On Error Resume Next
        For i = 0 To gEmployeeCount - 1
            If gEmployeeList(i).DisplayName = Name Then
                Return gEmployeeList(i).ID
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' -1 means the ID was not found in the loaded list.
    ''' </summary>
    Public Function GetAccessLevel(ID As Long) As Object
        On Error Resume Next
        For i = 0 To gEmployeeCount - 1
            If gEmployeeList(i).ID = ID Then
                Return gEmployeeList(i).AccessLevelID
            End If
        Next
        Return -1
    End Function


    Public Sub LoadEmployeeList()
        On Error Resume Next
        Dim entry As Employee
        ' Clearing the list and count first lets a reload replace rather than add to earlier data.
        gEmployeeList.Clear()
        gEmployeeCount = 0
        SelQuery("SELECT * FROM temployee ORDER BY id DESC", 0, 0, True)
        Do While slsGetRow(0)
            entry = Nothing
            entry.ID = Val(InputGet("id", 0, False, 0))
            entry.DisplayName = InputGet("displayname", 2, False, 0)
            ' Under Resume Next a failed CLng skips this assignment, leaving AccessLevelID at its
            ' default for that entry.
            entry.AccessLevelID = CLng(InputGet("accesslevel", 2, False, 0))
            gEmployeeList.Add(entry)
            gEmployeeCount = gEmployeeCount + 1
        Loop
        InputCloseSelect(0)
    End Sub

    Public Function AccessLevelPermit(strPermit) As Object
        On Error Resume Next
        ' Unlike AllowAccessLevel, any level at or below 1 passes, and "[ALL]" must be the whole
        ' string rather than contained in it.
        If gAccessLevel <= 1 Or strPermit = "[ALL]" Then
            Return True
        Else
            ' Both sides are upper-cased, so the level name matches anywhere in the permit text
            ' regardless of case.
            If InStr(UCase(strPermit), UCase(gAccessLevelName)) > 0 Then
                Return True
            End If
        End If
        Return False
    End Function

End Module
