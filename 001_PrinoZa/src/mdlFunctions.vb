Imports System.IO

''' <summary>
''' Shared helpers for forms, reports and the DSS export.
''' </summary>
Module mdlFunctions

    ''' <summary>
    ''' Parsed rows of gAddressCheck, each {postcode, SUBURB, STATE, Suburb as written}, rebuilt
    ''' whenever gAddressCheck is replaced.
    ''' </summary>
    Private AddressRows As List(Of String())
    Private AddressSource As String

#Region "Forms"

    ''' <summary>
    ''' Returns the stored layout text of the tform row with this idcode and sets ID to that row's
    ''' id, or to -1 with "" returned when there is no such row.
    ''' </summary>
    Public Function GetServiceForm(ByRef ID As Long, ByVal IDCode As String) As String
        On Error Resume Next
        Dim Data As String = ""
        ID = -1
        SelQuery("SELECT * FROM tform WHERE idcode='" + InputEncrypt(IDCode, 2, False) + "'", 0, 0, True)
        If slsGetRow(0) Then
            ID = Val(InputGet("id", 0, False, 0))
            Data = InputGet("data", 2, True, 0)
        End If
        InputCloseSelect(0)
        Return Data
    End Function

    Public Function GetClientDetails(ByRef ID As Long) As String
        Return GetServiceForm(ID, "tclientdetails")
    End Function

    Public Function GetFormNameFromIDCode(ByVal IDCode As String) As String
        On Error Resume Next
        Dim ID As Long
        Dim FL As New FormList
        FL.LoadData(GetServiceForm(ID, IDCode))
        If ID = -1 Then Return ""
        Return FL.GetValue(-1, 52547, "glbFormName", -1)
    End Function

    ''' <summary>
    ''' Loads a form layout into cf's own list (not the shared cache, so SaveToCache can copy it
    ''' back). Data, when given, is used as the layout; otherwise the tform row of IDCode is read,
    ''' found through FormName when IDCode is empty. Resources (type 3) come from the program's
    ''' resource. Returns False, leaving cf as it was, when there is no layout.
    ''' </summary>
    Public Function LoadFromDatabase(ByVal Type As Integer, ByVal IDCode As String, ByVal cf As CustomForm, ByVal Data As String, ByVal FormName As String) As Boolean
        On Error Resume Next
        Dim ID As Long
        If Len(Data) = 0 And Type = 3 Then Return LoadFromResource(Type, IDCode, cf)
        If Len(IDCode) = 0 And Len(FormName) > 0 Then IDCode = GetIDCodeFromFN(FormName)
        If Len(IDCode) = 0 And Type = 1 Then IDCode = "tclientdetails"
        If Len(Data) = 0 Then Data = GetServiceForm(ID, IDCode)
        If Len(Data) = 0 Then Return False

        cf.nReadFromCacheList = False
        cf.InitTempForm()
        cf.LoadData(Data)
        cf.FormType = Type
        cf.FormName = cf.LoadFieldKeyNull(-1, 52547, "glbFormName", -1)
        cf.IDCode = cf.LoadFieldKeyNull(-1, 1299, "glbIDCode", -1)
        If Len(cf.IDCode) = 0 Then cf.IDCode = IDCode
        ' Set on every load, so a form never keeps the permissions of the form shown before it.
        cf.ReadPermission = cf.LoadFieldKeyNull(-1, 24331, "glbRead", -1)
        cf.WritePermission = cf.LoadFieldKeyNull(-1, 24342, "glbWrite", -1)
        cf.ClientFields = cf.LoadFieldKeyNull(-1, 13531, "glbClientFields", -1)
        cf.DescriptionField = cf.LoadFieldKeyNull(-1, 37571, "glbDescriptionField", -1)
        cf.glbActivityVisible = cf.LoadFieldKey(-1, 64604, "glbActivityVisible", -1)
        cf.glbActivityID = Val(cf.LoadFieldKey(-1, 45421, "glbActivityID", -1))
        cf.glbServiceVisible = cf.LoadFieldKey(-1, 62510, "glbServiceVisible", -1)
        cf.glbServiceID = Val(cf.LoadFieldKey(-1, 18411, "glbServiceID", -1))
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds listFields from the live (not deleted) fields of the client details form.
    ''' </summary>
    Public Sub GetClientFields()
        On Error Resume Next
        Dim cf As New CustomForm
        Dim F() As CustomForm.ColumnInfo = Nothing
        Dim FC As Integer
        Dim Index As Integer
        Dim C As ClientField

        listFields = New List(Of ClientField)
        If LoadFromDatabase(1, "tclientdetails", cf, "", "") = False Then Exit Sub
        cf.GetFields(F, FC)
        For i As Integer = 0 To FC - 1
            Index = cf.FindField(F(i).IDCode)
            C = New ClientField
            C.Field = F(i).IDCode
            C.Label = F(i).Name
            C.Type = cf.LoadFieldKeyNull(Index, 4580, "FType", -1)
            C.Encrypted = cf.IsEncryptedIndex(Index)
            C.IsOrganizationMainField = (C.Type = "Organization")
            C.OnChangeUpdateForm = Val(F(i).OnChangeUpdateForm)
            C.VisibleIf = F(i).VisibleIf
            C.DSS_RefFieldName = F(i).DSS_RefFieldName
            C.DSS_RefFieldType = F(i).DSS_RefFieldType
            listFields.Add(C)
        Next
        cf.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the client details column whose field type is FType, such as "FirstName", and sets
    ''' Encrypted for reading it. Returns "" and leaves Encrypted when there is none.
    ''' </summary>
    Public Function GetFieldOfType(ByVal FType As String, ByRef Encrypted As Integer) As String
        On Error Resume Next
        If listFields Is Nothing Then GetClientFields()
        For Each C As ClientField In listFields
            If C.Type = FType Then
                Encrypted = C.Encrypted
                Return C.Field
            End If
        Next
        Return ""
    End Function

#End Region

#Region "Windows and messages"

    Public Sub ShowMessage(ByVal Text As String, Optional ByVal Type As MessageType = MessageType.mInformation)
        If Type = MessageType.mError Then
            MsgBox(Text, MsgBoxStyle.Exclamation)
        Else
            MsgBox(Text, MsgBoxStyle.Information)
        End If
    End Sub

    Public Sub UpdateSatusLabel(ByVal Text As String)
        On Error Resume Next
        frmMain.lblStatus.Text = Text
        frmMain.lblStatus.Visible = Len(Text) > 0
        frmMain.lblStatus.Refresh()
    End Sub

    ''' <summary>
    ''' Asks for one RepositionWindows: restarting the timer folds calls made in a row into one.
    ''' </summary>
    Public Sub UpdateWindows()
        On Error Resume Next
        frmMain.TimerUW.Enabled = False
        frmMain.TimerUW.Enabled = True
    End Sub

    ''' <summary>
    ''' Places the showing windows in order: the search window, the client below it, the related
    ''' clients below the client, and the calendar.
    ''' </summary>
    Public Sub RepositionWindows()
        On Error Resume Next
        If frmFind.Visible Then frmFind.Reposition()
        If frmClient.Visible Then frmClient.Reposition(True)
        If frmRelatedClients.Visible Then frmRelatedClients.Reposition(True)
        If frmCalendar.Visible Then frmCalendar.Reposition(True)
    End Sub

    ''' <summary>
    ''' Item 0 of each such list is "[ALL]": ticking it clears the other items, and ticking any
    ''' other item clears it. Called from ItemCheck with the value about to be set.
    ''' </summary>
    Public Sub SelectAllList(ByVal Index As Integer, ByVal NewValue As CheckState, ByVal List As CheckedListBox)
        On Error Resume Next
        If NewValue <> CheckState.Checked Then Exit Sub
        If Index = 0 Then
            For i As Integer = 1 To List.Items.Count - 1
                List.SetItemChecked(i, False)
            Next
        Else
            List.SetItemChecked(0, False)
        End If
    End Sub

    ''' <summary>
    ''' Opens the general records, which belong to client 1, with no date filter.
    ''' </summary>
    Public Sub GeneralRecords()
        On Error Resume Next
        If AccessLevelCheck("A006", True) = False Then Exit Sub
        gEditMode = 0
        gGeneric = 1
        gGenericFilterDate = ""
        frmClient.Hide()
        frmRelatedClients.Close()
        ShowClient(1)
        UpdateWindows()
    End Sub

#End Region

#Region "Values and files"

    ''' <summary>
    ''' True for "True" and any non-zero number, such as the "-1" GetBoolStr writes.
    ''' </summary>
    Public Function GetBool(ByVal Value As Object) As Boolean
        On Error Resume Next
        Dim S As String = UCase(Trim(CStr(Value)))
        Return S = "TRUE" Or Val(S) <> 0
    End Function

    Public Function ReadFileString(ByVal FileName As String) As String
        On Error Resume Next
        ReadFileString = ""
        ReadFileString = File.ReadAllText(FileName)
    End Function

    Public Function GetNodeXML(ByVal Node As Xml.XmlNode, ByVal Name As String) As String
        On Error Resume Next
        Dim N As Xml.XmlNode = Node.SelectSingleNode(Name)
        If N Is Nothing Then Return ""
        Return N.InnerText
    End Function

    ''' <summary>
    ''' A stable 32-bit key of the text, the same on every computer.
    ''' </summary>
    Public Function functionGetKeyFromString(ByVal Value As String) As UInteger
        Dim Hash() As Byte = New System.Security.Cryptography.MD5CryptoServiceProvider().ComputeHash(System.Text.Encoding.UTF8.GetBytes(Value & ""))
        Return BitConverter.ToUInt32(Hash, 0)
    End Function

    ''' <summary>
    ''' Export (True) hides commas and line breaks so a value stays one cell of a CSV line that is
    ''' split on commas; import (False) restores them.
    ''' </summary>
    Public Function CorrectDataInput(ByVal Value As String, ByVal Export As Boolean) As String
        On Error Resume Next
        If Export Then
            Value = Replace(Replace(Value, vbCrLf, "<br />"), vbLf, "<br />")
            Return Replace(Replace(Value, vbCr, "<br />"), ",", "&#44;")
        End If
        Return Replace(Replace(Value, "&#44;", ","), "<br />", vbCrLf)
    End Function

    ''' <summary>
    ''' Number of single-character insertions, deletions and changes that turn A into B.
    ''' </summary>
    Public Function SimilarEdits(ByVal A As String, ByVal B As String) As Integer
        Dim D(Len(A), Len(B)) As Integer
        For i As Integer = 0 To Len(A)
            D(i, 0) = i
        Next
        For j As Integer = 0 To Len(B)
            D(0, j) = j
        Next
        For i As Integer = 1 To Len(A)
            For j As Integer = 1 To Len(B)
                D(i, j) = Math.Min(Math.Min(D(i - 1, j), D(i, j - 1)) + 1, D(i - 1, j - 1) + If(Mid(A, i, 1) = Mid(B, j, 1), 0, 1))
            Next
        Next
        Return D(Len(A), Len(B))
    End Function

    ''' <summary>
    ''' True when Date1 is a later day than Date2; False when either is not a date.
    ''' </summary>
    Public Function IsDate1NewerDate2(ByVal Date1 As String, ByVal Date2 As String) As Boolean
        Dim D1, D2 As Date
        If Date.TryParse(Date1, D1) And Date.TryParse(Date2, D2) Then Return D1.Date > D2.Date
        Return False
    End Function

#End Region

#Region "Users"

    ''' <summary>
    ''' The licence allows mx + 2 active users, mx being the registered user count (at least 3),
    ''' unless eus is set; the same rule CheckLogin applies. False, with a message, when one more
    ''' active user would pass it.
    ''' </summary>
    Public Function CheckMaxUsers() As Boolean
        On Error Resume Next
        Dim mx As Long = 0
        Dim mxt As Long = 0
        SelQuery("SELECT * FROM trwd", 0, 0, True)
        If slsGetRow(0) Then
            mx = Math.Max(3, Val(InputGet("mxu", 2, False, 0)))
            mxt = Val(InputGet("eus", 2, False, 0))
        End If
        InputCloseSelect(0)
        If mxt = 0 And GetTotal("temployee WHERE active='" & InputEncrypt("-1", 2) & "'", 0, 0, True) >= mx + 2 Then
            MsgBox("The maximum number of users for your account has been reached. Please upgrade your account.")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The id of a new user comes from the user name, so the same name gives the same id on every
    ''' computer; 1000 keeps it above the ids the admin row and imported users get.
    ''' </summary>
    Public Function GenerateUserID(ByVal UserName As String) As Long
        Dim CRC As New Crc16Ccitt(InitialCrcValue.Zeros)
        Return 1000 + CLng(CRC.ComputeChecksum(StrToByteArray(UserName)))
    End Function

    ''' <summary>
    ''' True when the employee created any client, service, case note, adjustment or form record.
    ''' </summary>
    Public Function CheckEmployeeRecord(ByVal EmpID As Long) As Boolean
        On Error Resume Next
        Dim Tables As New List(Of String)(New String() {"tclientdetails", "tgservice", "tcasenote", "tadjustments", "tcalitem"})
        SelQuery("SELECT idcode FROM tform", 0, 0, True)
        While slsGetRow(0)
            Tables.Add(InputGet("idcode", 2, False, 0))
        End While
        InputCloseSelect(0)
        For Each T As String In Tables
            If CheckTableExsists(T, 0) Then
                If GetTotal(T & " WHERE emp_id='" & JStrL(EmpID) & "'", 0, 0, True) > 0 Then Return True
            End If
        Next
        Return False
    End Function

#End Region

#Region "Reports"

    ''' <summary>
    ''' Clears what the previous report left: its spreadsheet copy and its filters.
    ''' </summary>
    Public Sub ResetReport()
        gExcelReport = ""
        gFilterSQL = ""
        gFilterGroupSQL = ""
        gFilterDescription = ""
        gOutletFilter = ""
        gOutletFilterName = ""
        gStreetFilter = ""
    End Sub

    ''' <summary>
    ''' Writes one report node: its name, then a table of its values and counts with a total row.
    ''' Age nodes list ages; decimal nodes give their total, count, smallest and largest value.
    ''' </summary>
    Public Sub AddListItem(ByRef HTML As String, ByRef Pos As Long, ByVal Node As ReportNode)
        On Error Resume Next
        AddText(HTML, Pos, 12, Node.NodeName, 1)
        If Node.Type = "decimal" Or Node.Type = "decimal2" Then
            AddText(HTML, Pos, 10, "Total: " & JStrD(Node.Total) & "   Count: " & JStrL(Node.Count) & "   Min: " & JStrD(Node.nMin) & "   Max: " & JStrD(Node.nMax))
            Exit Sub
        End If
        Dim LV As New ListView
        LV.View = View.Details
        LV.Columns.Add(Node.NodeName)
        LV.Columns.Add("Count")
        LV.Columns.Add("No.")
        For i As Integer = 0 To Node.nList.Count - 1
            Dim Item As New ListViewItem(CStr(If(Node.Type = "dob", JStrL(Node.nList(i).Age), Node.nList(i).Name)))
            Item.SubItems.Add(JStrL(Node.nList(i).Count))
            Item.SubItems.Add(JStrL(i + 1))
            LV.Items.Add(Item)
        Next
        If LV.Items.Count > 0 Then AddTotals(LV)
        BuildTable(LV, HTML)
    End Sub

    ''' <summary>
    ''' The page shown after a DSS or OASIS export: the summary lines, then every counted node.
    ''' </summary>
    Public Function ShowDSSReport(ByVal Summary As String, ByVal Items As List(Of ReportNode)) As String
        On Error Resume Next
        Dim HTML As String = InitHTMLStyles() & Summary
        For Each Node As ReportNode In Items
            AddListItem(HTML, 0, Node)
        Next
        Return HTML
    End Function

    Public Function PatchEDUCEMPL(ByVal Reasons As String) As String
        Return If(Reasons, "").Replace("EDUCEMPL", "EMPLOYMENT")
    End Function

    ''' <summary>
    ''' Reads the organisation's own activity files (toutletactivity) into OutletActivityOrgList,
    ''' with the real activity ids, and lists their outlet names in g_oulet_name_list. The DSS
    ''' outlet names of this outlet (toutlet) go to gDSSOutletName.
    ''' </summary>
    Public Sub GetOrganisationActivitData()
        On Error Resume Next
        Dim Sources As New List(Of String)
        OutletActivityOrgList = New List(Of OutletActivity)
        gDSSOutletName = New List(Of String)
        g_oulet_name_list.Clear()
        If CheckTableExsists("toutletactivity", 0) Then
            SelQuery("SELECT * FROM toutletactivity", 0, 0, True)
            While slsGetRow(0)
                Sources.Add(InputGet("outlet_activity_data", 1, True, 0))
            End While
            InputCloseSelect(0)
        End If
        For Each Source As String In Sources
            Dim Doc As New Xml.XmlDocument
            ' Rows hold "[FILEPATH]" and the file's path; older rows hold the file itself.
            If Mid(Source, 1, 10) = "[FILEPATH]" Then Doc.Load(Mid(Source, 11)) Else Doc.LoadXml(Source)
            gOutletActivityData = Doc
            For Each TNode As Xml.XmlNode In Doc.SelectNodes("//OutletActivities/OutletActivity")
                Dim A As New OutletActivity
                A.ID = Val(GetNodeXML(TNode, "OutletActivityId"))
                A.OrganisationActivityId = Val(GetNodeXML(TNode, "OrganisationActivityId"))
                A.OutletName = Trim(GetNodeXML(TNode, "OutletName"))
                A.ActivityName = GetNodeXML(TNode, "ActivityName")
                A.IsAgdType = GetNodeXML(TNode, "IsAgdType") = "true"
                ' In the Organisation layout the services sit on the matching OrganisationActivity.
                Dim SNode As Xml.XmlNode = Nothing
                If TNode.SelectSingleNode("ServiceTypes") Is Nothing Then
                    SNode = Doc.SelectSingleNode("Organisation/OrganisationActivities/OrganisationActivity[OrganisationActivityId='" & JStrL(A.OrganisationActivityId) & "']")
                End If
                If SNode Is Nothing Then SNode = TNode
                A.ServiceList = New List(Of ServiceType)
                A.ActivitySpecificRequirements = New List(Of ActivitySpecificRequirement)
                For Each N As Xml.XmlNode In SNode.SelectNodes("ServiceTypes/ServiceType")
                    Dim S As New ServiceType
                    S.ID = Val(GetNodeXML(N, "ServiceTypeId"))
                    S.Name = GetNodeXML(N, "Name")
                    S.ServiceTypeSpecificRequirements = New List(Of ServiceTypeSpecificRequirement)
                    For Each R As Xml.XmlNode In N.SelectNodes("ServiceTypeSpecificRequirements/ServiceTypeSpecificRequirement")
                        S.ServiceTypeSpecificRequirements.Add(New ServiceTypeSpecificRequirement With {.Code = GetNodeXML(R, "Code")})
                    Next
                    A.ServiceList.Add(S)
                Next
                For Each R As Xml.XmlNode In SNode.SelectNodes("ActivitySpecificRequirements/ActivitySpecificRequirement")
                    A.ActivitySpecificRequirements.Add(New ActivitySpecificRequirement With {.Code = GetNodeXML(R, "Code")})
                    If GetNodeXML(R, "Code") = "AGDTYPE" Then A.IsAgdType = True
                Next
                OutletActivityOrgList.Add(A)
                If Len(A.OutletName) > 0 And Not g_oulet_name_list.Contains(A.OutletName) Then g_oulet_name_list.Add(A.OutletName)
            Next
        Next
        ' This computer's office, chosen in the organisation details (setting "Outlet").
        gOutletName = GetSetting("Outlet")
        SelQuery("SELECT * FROM toutlet WHERE name='" & InputEncrypt(gOutletName, 2) & "'", 0, 0, True)
        If slsGetRow(0) Then
            gOutletID = Val(InputGet("id", 0, False, 0))
            For Each Name As String In New String() {InputGet("dss_outlet_name", 2, False, 0), InputGet("dss_outlet_name2", 2, False, 0)}
                If Len(Name) > 0 Then gDSSOutletName.Add(Name)
            Next
        End If
        InputCloseSelect(0)
    End Sub

#End Region

#Region "DSS checks"

    ''' <summary>
    ''' Keeps letters, spaces, hyphens and apostrophes, the characters a DSS name may hold.
    ''' </summary>
    Public Function validateName(ByVal Name As String) As String
        Dim Result As String = ""
        For Each C As Char In Trim(Name)
            If Char.IsLetter(C) Or C = " "c Or C = "-"c Or C = "'"c Then Result &= C
        Next
        Do While InStr(Result, "  ") > 0
            Result = Replace(Result, "  ", " ")
        Loop
        Return Trim(Result)
    End Function

    ''' <summary>
    ''' Returns the birth date as yyyy-MM-dd. A missing, future or older than 120 years date is
    ''' counted as an error and replaced by the estimate GenerateSLK uses for a missing date.
    ''' </summary>
    Public Function validateDOB(ByVal DOB As String, ByRef IsEstimate As String, ByRef ErrorCount As Integer, ByVal GivenName As String, ByVal FamilyName As String) As String
        Dim D As Date
        If Date.TryParse(DOB, D) AndAlso D <= Date.Today AndAlso D.Year >= Date.Today.Year - 120 Then Return Format(D, "yyyy-MM-dd")
        ErrorCount += 1
        IsEstimate = "1.00"
        Return "2000-10-01"
    End Function

    ''' <summary>
    ''' A gender the DSS knows is kept. Any other is counted as an error and taken from the given
    ''' name: Male when gMaleNameList holds it, otherwise Female, or not stated without a list.
    ''' </summary>
    Public Function validateGender(ByVal Gender As String, ByVal GivenName As String, ByRef ErrorCount As Integer) As String
        Dim n As Integer
        Gender = Trim(Gender)
        If Len(Gender) > 0 And (UCase(Gender) = "MALE" Or UCase(Gender) = "FEMALE" Or LookUpCode("Gender", Gender, n) <> "NOTSTATED" Or Gender = "Not stated/Inadequately described") Then Return Gender
        ErrorCount += 1
        If Len(gMaleNameList) = 0 Then Return "Not stated/Inadequately described"
        Dim Names As String = " " & UCase(Replace(Replace(Replace(gMaleNameList, vbCr, " "), vbLf, " "), ",", " ")) & " "
        If InStr(Names, " " & UCase(Trim(GivenName)) & " ") > 0 And Len(Trim(GivenName)) > 0 Then Return "Male"
        Return "Female"
    End Function

    ''' <summary>
    ''' Four digits, a leading zero added to three; "0000" for anything else.
    ''' </summary>
    Public Function validatePostcode(ByVal Postcode As String) As String
        Dim S As String = Trim(Postcode)
        If S Like "###" Then S = "0" & S
        If S Like "####" Then Return S
        Return "0000"
    End Function

    Private Function GetAddressRows() As List(Of String())
        On Error Resume Next
        If AddressRows IsNot Nothing And Object.ReferenceEquals(AddressSource, gAddressCheck) Then Return AddressRows
        AddressRows = New List(Of String())
        AddressSource = gAddressCheck
        If Len(gAddressCheck) = 0 Then Return AddressRows
        For Each Line As String In gAddressCheck.Split(New Char() {vbCr})
            If Len(Trim(Line)) > 1 Then
                Dim Suburb As String = GetSuburbInLine(Line, 0, Len(Line))
                AddressRows.Add(New String() {GetPostCodeInLine(Line, 0, Len(Line)), UCase(Suburb), UCase(GetStateInLine(Line, 0, Len(Line))), Suburb})
            End If
        Next
        Return AddressRows
    End Function

    ''' <summary>
    ''' Checks an address against the address list (gAddressCheck). True when it is listed, or
    ''' when there is no list. Otherwise the closest listed address replaces it, a matching suburb
    ''' weighing most, then postcode, then state; with neither suburb nor postcode listed the
    ''' postcode becomes "0000". Both cases return False.
    ''' </summary>
    Public Function LookUpAddress(ByRef State As String, ByRef Postcode As String, ByRef Suburb As String) As Boolean
        On Error Resume Next
        Dim Rows As List(Of String()) = GetAddressRows()
        If Rows.Count = 0 Then Return True
        Dim P As String = validatePostcode(Postcode)
        Dim S As String = UCase(Trim(Suburb))
        Dim St As String = UCase(Trim(State))
        Dim Best() As String = Nothing
        Dim BestScore As Integer = 1
        Dim Score As Integer
        For Each R As String() In Rows
            Score = If(R(1) = S, 4, 0) + If(R(0) = P, 2, 0) + If(R(2) = St, 1, 0)
            If Score = 7 Then Return True
            If Score > BestScore Then
                BestScore = Score
                Best = R
            End If
        Next
        If Best Is Nothing Then
            Postcode = "0000"
        Else
            Postcode = Best(0)
            Suburb = Best(3)
            State = Best(2)
        End If
        Return False
    End Function

    ''' <summary>
    ''' The postcode of the suburb, in State when one is given; "0000" when it is not listed.
    ''' </summary>
    Public Function GetPostcode(ByVal State As String, ByVal Suburb As String) As String
        On Error Resume Next
        For Each R As String() In GetAddressRows()
            If R(1) = UCase(Trim(Suburb)) And (Len(Trim(State)) = 0 Or R(2) = UCase(Trim(State))) Then Return R(0)
        Next
        Return "0000"
    End Function

    ''' <summary>
    ''' True when the suburb is in the address list, or when there is no list.
    ''' </summary>
    Public Function CheckSuburb(ByVal Suburb As String) As Boolean
        On Error Resume Next
        Dim Rows As List(Of String()) = GetAddressRows()
        If Rows.Count = 0 Then Return True
        For Each R As String() In Rows
            If R(1) = UCase(Trim(Suburb)) Then Return True
        Next
        Return False
    End Function

#End Region

End Module
