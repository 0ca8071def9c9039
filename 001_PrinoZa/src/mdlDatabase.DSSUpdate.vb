' Adds DSS-related columns to the service, resource and form tables, fills them in, and then maps
' each resource to a service-type number that is copied onto the form rows. DSSMajorUpdate adds
' any missing columns, gives every form row a session_id from one shared counter, copies group_id
' into case_id, and computes num_u_clients for tgservice from tlink_client. It then aligns the
' case and session IDs of two form tables with same-day rows of a third. It sets
' gUpdateDSSResource, and DSSResourceUpdate does nothing until that flag is set. DSSResourceUpdate
' classifies resources by name, reloads ResourceList through LoadResourceList, and pushes the
' service types out through UpdateEmergencyReliefServiceType. Row writes made while gBulkEnter is
' True are followed by RunBulkQuery calls, mostly every 100 rows and once more for the remainder.
Imports System.Data.OleDb
Imports Ionic.Zip

Partial Module mdlDatabase

    Public Sub DSSMajorUpdate()
        ShowWaitMessage("Please wait updating...", True, "")
        ' Every row's count is reset first, and each tgservice row is written again further down
        ' from the tlink_client totals.
        ExeQuery("UPDATE tgservice SET num_u_clients='0'", 0)
        ' Each column is added only when ColumnNameExists reports it missing, so running the
        ' routine again leaves existing columns as they are.
        If CheckTableExsists("tgservice", 0) = True Then
            If ColumnNameExists("tgservice", "dss_outlet_activity") = False Then
                ExeQuery("ALTER TABLE tgservice ADD dss_outlet_activity", 0)
            End If

            If ColumnNameExists("tgservice", "ref_source") = False Then
                ExeQuery("ALTER TABLE tgservice ADD ref_source", 0)
            End If

            If ColumnNameExists("tgservice", "reasons_for_assistance") = False Then
                ExeQuery("ALTER TABLE tgservice ADD reasons_for_assistance", 0)
            End If
        End If

        If CheckTableExsists("tresources", 0) = True Then
            If ColumnNameExists("tresources", "dss_outlet_activity") = False Then
                ExeQuery("ALTER TABLE tresources ADD dss_outlet_activity", 0)
            End If
        End If
        If CheckTableExsists("tresources", 0) = True Then
            If ColumnNameExists("tresources", "dss_service") = False Then
                ExeQuery("ALTER TABLE tresources ADD dss_service", 0)
            End If
        End If


        If ColumnNameExists("tclientdetails", "participation_type") = False Then
            'changes to main database table
            ExeQuery("ALTER TABLE tclientdetails ADD participation_type", 0)
        End If

        ' form_idcode is compared with the InputEncrypt output rather than the raw form id, so the
        ' literal has to go through the same encoding to match the stored value.
        ExeQuery("UPDATE tgservice SET dss_outlet_activity='7' WHERE form_idcode='" + InputEncrypt("cid_c4f8151a57020", 2, False) + "'", 0)
        ExeQuery("UPDATE tgservice SET dss_outlet_activity='7' WHERE form_idcode='" + InputEncrypt("cid_c55b06c5c83e6", 2, False) + "'", 0)
        ExeQuery("UPDATE tgservice SET dss_outlet_activity='7' WHERE form_idcode='" + InputEncrypt("cid_fef0c13e05568", 2, False) + "'", 0)

        'calculate the num_u_clients
        SelQuery("SELECT * FROM tform", 0, 0, True)
        ' Each tform idcode except tclientdetails goes into this list, and the loop below uses it
        ' directly as a table name.
        Dim FormList As New List(Of String)
        Dim Formidcode As String
        While slsGetRow(0)
            Formidcode = InputGet("idcode", 2, False, 0)
            If Formidcode <> "tclientdetails" Then
                FormList.Add(Formidcode)
            End If
        End While

        'groups approach
        gSessionAutoID = 1000000
        ' gSessionAutoID is set once before this loop and never reset inside it, so session IDs
        ' keep counting across tables: if the first table has 3 rows and the second has 2, they
        ' get 1000000–1000002 and 1000003–1000004.
        For i = 0 To FormList.Count - 1
            'add session_id and case_id field
            If ColumnNameExists(FormList(i), "dss_outlet_activity") = False Then
                ExeQuery("ALTER TABLE " & FormList(i) & " ADD dss_outlet_activity", 0)
            End If
            If ColumnNameExists(FormList(i), "dss_service") = False Then
                ExeQuery("ALTER TABLE " & FormList(i) & " ADD dss_service", 0)
            End If
            If ColumnNameExists(FormList(i), "session_id") = False Then
                ExeQuery("ALTER TABLE " & FormList(i) & " ADD session_id", 0)
            End If
            If ColumnNameExists(FormList(i), "case_id") = False Then
                ExeQuery("ALTER TABLE " & FormList(i) & " ADD case_id", 0)
            End If

            'get the case_id from group_id
            SelQuery("SELECT id,group_id FROM " & FormList(i), 0, 0, True)
            ' GroupList and IDList are filled in step, so index j in both refers to the same row.
            Dim GroupList As New List(Of Long)
            Dim IDList As New List(Of Long)
            While slsGetRow(0)
                GroupList.Add(Val(InputGet("group_id", 0, False, 0)))
                IDList.Add(Val(InputGet("id", 0, False, 0)))
            End While

            gBulkEnter = True
            Dim tCount As Long = 0
            For j = 0 To GroupList.Count - 1
                InputClear(FormList(i))
                InputAdd(JStrL(gSessionAutoID), "session_id", 0, False)
                ' Only these two tables get a fixed dss_service value (2 and 1), and rows in other
                ' form tables keep whatever dss_service they already had.
                If "cid_c55b06c5c83e6" = FormList(i) Then
                    InputAdd("2", "dss_service", 0, False)
                ElseIf "cid_fef0c13e05568" = FormList(i) Then
                    InputAdd("1", "dss_service", 0, False)
                End If
                InputAdd(JStrL(GroupList(j)), "case_id", 0, False)
                InputUpdate(IDList(j), False, 0)
                gSessionAutoID += 1

                tCount += 1
                If tCount >= 100 Then
                    RunBulkQuery(0)
                    tCount = 0
                End If
            Next j

            If tCount > 0 Then RunBulkQuery(0)
            ' The flag is cleared before the set-based UPDATE below, which is therefore run
            ' directly through ExeQuery rather than batched.
            gBulkEnter = False

            ' One statement sets case_id to group_id for every row of the table, after that
            ' table's per-row batch has been flushed.
            ExeQuery("UPDATE " & FormList(i) & " SET case_id=group_id", 0)
        Next i

        ExeQuery("UPDATE cid_c55b06c5c83e6 SET dss_outlet_activity='7'", 0)
        ExeQuery("UPDATE cid_fef0c13e05568 SET dss_outlet_activity='7'", 0)
        ExeQuery("UPDATE cid_c4f8151a57020 SET dss_outlet_activity='7'", 0)


        Dim CIDList As New List(Of ClientRecord)
        SelQuery("SELECT * FROM tlink_client", 0, 0, True)
        While slsGetRow(0)
            ' Math.Max turns an add_count of 0, or an empty value that Val reads as 0, into 1, so
            ' each GENERIC row adds at least one client.
            addToClientListGenericCount(CIDList, InputGet("client_id", 0, False, 0), Val(InputGet("group_id", 0, False, 0)), Math.Max(1, Val(InputGet("add_count", 0, False, 0))))
        End While


        Dim SerList As New List(Of ServiceRecord)
        Dim Ser As ServiceRecord
        SelQuery("SELECT * FROM tgservice", 0, 0, True)
        While slsGetRow(0)
            Ser = New ServiceRecord
            Ser.ID = Val(InputGet("id", 0, False, 0))
            Ser.ClientID = Val(InputGet("client_id", 0, False, 0))
            Ser.nDate = ReturnDateTime(InputGet("date", 0, False, 0))
            ' A service's count is the GENERIC total of the first group whose client list contains
            ' its client_id.
            Ser.num_u_clients = getNum_U_Clients(CIDList, Ser.ClientID)
            SerList.Add(Ser)
        End While

        gBulkEnter = True
        Dim tCount1 As Long = 0
        For Each ss In SerList
            InputClear("tgservice")
            InputAdd(ss.num_u_clients, "num_u_clients", 0, False)
            InputUpdate(ss.ID, False, 0)
            If tCount1 >= 100 Then
                RunBulkQuery(0)
                tCount1 = 0
            End If
            tCount1 += 1
        Next
        If tCount1 > 0 Then RunBulkQuery(0)
        gBulkEnter = False

        ' This table's rows are the source of case and session IDs for the two tables aligned
        ' below, and they are matched by calendar date only.
        Dim DriverList As New List(Of SessionRecord)
        Dim tSession As SessionRecord
        SelQuery("SELECT * FROM cid_c4f8151a57020", 0, 0, True)
        While slsGetRow(0)
            tSession = New SessionRecord
            tSession.ID = Val(InputGet("id", 0, False, 0))
            tSession.SessionID = Val(InputGet("session_id", 0, False, 0))
            tSession.CaseID = Val(InputGet("case_id", 0, False, 0))
            tSession.nDate = ReturnDateTime(InputGet("date", 0, False, 0))
            DriverList.Add(tSession)
        End While

        Dim BreakfastList As New List(Of SessionRecord)
        SelQuery("SELECT * FROM cid_c55b06c5c83e6", 0, 0, True)
        While slsGetRow(0)
            tSession = New SessionRecord
            tSession.ID = Val(InputGet("id", 0, False, 0))
            tSession.SessionID = Val(InputGet("session_id", 0, False, 0))
            tSession.CaseID = Val(InputGet("case_id", 0, False, 0))
            tSession.nDate = ReturnDateTime(InputGet("date", 0, False, 0))
            BreakfastList.Add(tSession)
        End While

        ' One found_s instance is refilled by each successful findDateMatch and read straight
        ' after, so its values always come from the latest match.
        Dim found_s As New SessionRecord
        gBulkEnter = True
        Dim tCount2 As Long = 0
        For Each s In BreakfastList
            ' Rows with no same-day row in DriverList keep the session_id and case_id they were
            ' given earlier. Where several driver rows share a date, the first one in list order
            ' is used.
            If findDateMatch(DriverList, found_s, s.nDate) = True Then
                InputClear("cid_c55b06c5c83e6")
                InputAdd(found_s.CaseID, "case_id", 0, False)
                InputAdd(found_s.SessionID, "session_id", 0, False)
                InputUpdate(s.ID, False, 0)
                tCount2 += 1
                If tCount2 >= 100 Then
                    RunBulkQuery(0)
                    tCount2 = 0
                End If
            End If
        Next
        If tCount2 > 0 Then RunBulkQuery(0)
        gBulkEnter = False

        Dim ClothingList As New List(Of SessionRecord)
        SelQuery("SELECT * FROM cid_fef0c13e05568", 0, 0, True)
        While slsGetRow(0)
            tSession = New SessionRecord
            tSession.ID = Val(InputGet("id", 0, False, 0))
            tSession.SessionID = Val(InputGet("session_id", 0, False, 0))
            tSession.CaseID = Val(InputGet("case_id", 0, False, 0))
            tSession.nDate = ReturnDateTime(InputGet("date", 0, False, 0))
            ClothingList.Add(tSession)
        End While

        gBulkEnter = True
        Dim tCount3 As Long = 0
        For Each s In ClothingList
            ' Same alignment as above, using DriverList as the source again, so both tables end up
            ' with the same-day driver row's IDs.
            If findDateMatch(DriverList, found_s, s.nDate) = True Then
                InputClear("cid_fef0c13e05568")
                InputAdd(found_s.CaseID, "case_id", 0, False)
                InputAdd(found_s.SessionID, "session_id", 0, False)
                InputUpdate(s.ID, False, 0)
                tCount3 += 1
                If tCount3 >= 100 Then
                    RunBulkQuery(0)
                    tCount3 = 0
                End If
            End If
        Next
        If tCount3 > 0 Then RunBulkQuery(0)
        gBulkEnter = False

        ' Setting this flag is what lets DSSResourceUpdate run; without it, that routine exits at
        ' once.
        gUpdateDSSResource = True
        ShowWaitMessage("", False, "")
    End Sub

    ''' <summary>
    ''' Keeps one ClientRecord per group ID. For example, the rows (5, GENERIC, 3), (5, A, 1) and
    ''' (5, GENERIC, 2) give one record with ID 5, ClientIDs "GENERIC,A" and num_u_clients 5,
    ''' because only GENERIC rows add to the count.
    ''' </summary>
    Public Sub addToClientListGenericCount(ByRef nCList As List(Of ClientRecord), ClientID As String, GroupID As Long, Count As Integer)
        For i = 0 To nCList.Count - 1
            If nCList(i).ID = GroupID Then
                If ClientID = "GENERIC" Then
                    nCList(i).num_u_clients += Count
                End If
                ' The list is split on commas and matched as whole entries, so an existing "123"
                ' does not stop "12" from being appended.
                If Array.IndexOf(nCList(i).ClientIDs.Split(","c), ClientID) = -1 Then
                    nCList(i).ClientIDs &= "," & ClientID
                End If
                ' The method returns after the first record with a matching group, so the
                ' new-record code below runs only for a group not seen before.
                Exit Sub
            End If
        Next

        Dim Rec As New ClientRecord
        Rec.ID = GroupID
        Rec.ClientIDs = ClientID
        If ClientID = "GENERIC" Then
            Rec.num_u_clients = Count
        End If
        nCList.Add(Rec)
    End Sub

    ''' <summary>
    ''' The first record whose comma-joined ClientIDs list ClientID as a whole entry wins, and 0 is
    ''' returned when none does.
    ''' </summary>
    Public Function getNum_U_Clients(ByRef nCList As List(Of ClientRecord), ClientID As String)
        For i = 0 To nCList.Count - 1
            If Array.IndexOf(nCList(i).ClientIDs.Split(","c), ClientID) >= 0 Then
                ' The value returned is the group's GENERIC total, so a client listed only in
                ' groups that have no GENERIC rows gets 0.
                Return nCList(i).num_u_clients
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' In web mode the ID comes from GetTimeID. Otherwise the result is one more than the largest
    ''' session_id of at least seven characters across the form tables, with a floor of 1000000: a
    ''' maximum of 1000042 returns 1000043, and no such values returns 1000001. gSessionAutoID is
    ''' left at the maximum found, not at the value returned.
    ''' </summary>
    Public Function GetNewSessionID()
        If gWebMode = 1 Then
            Return GetTimeID(False)
        Else
            gSessionAutoID = 1000000
            For Each form In gListForm
                If form.IDCode <> "tclientdetails" Then
                    ' The LENGTH filter leaves out shorter session_id values, so IDs below seven
                    ' digits never raise the maximum.
                    SelQuery("SELECT max(session_id) as nid FROM " & form.IDCode & " WHERE LENGTH(session_id)>=7", 0, 0, True)
                    While slsGetRow(0)
                        gSessionAutoID = Math.Max(Val(InputGet("nid", 0, False, 0)), gSessionAutoID)
                    End While
                    ' The select on slot 0 is closed before the next table's query reuses that
                    ' slot.
                    InputCloseSelect(0)
                End If
            Next

            Return gSessionAutoID + 1
        End If

    End Function

    ''' <summary>
    ''' With Check = 1 the form is imported first, and afterwards the report page, the message box
    ''' and the resource editor are shown. With Check = 2 only the message box and the editor are
    ''' shown, and any other value shows nothing.
    ''' </summary>
    Public Sub DSSResourceUpdate(Optional Check As Integer = 1)
        If gUpdateDSSResource = False Then Exit Sub
        If Check = 1 Then
            ImportForm("", "A58400", "", False)
        End If

        ShowWaitMessage("Please wait updating...", True, "")
        SelQuery("SELECT * FROM tresources", 0, 0, True)
        Dim rid As Long
        Dim rName As String
        Dim nid As Integer
        gBulkEnter = True
        While slsGetRow(0)
            rid = InputGet("id", 0, False, 0)
            rName = InputGet("resourcename", 1, False, 0)
            nid = 0
            ' The branches are tested in order and the first match wins, with substring tests that
            ' ignore case. "Rent and Food" gets 15, not 20, and "Care package" falls through to
            ' the "Car" test and gets 18. Names that match no branch keep nid = 0.
            If UCase(rName) = UCase("Food Voucher") Or rName.IndexOf("Food", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Meal", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Coles", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Woolworths", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '15 
                nid = 15
            ElseIf UCase(rName) = UCase("Food Parcel") Or rName.IndexOf("Parcel", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '15 
                nid = 15
            ElseIf UCase(rName) = UCase("Rent Assistance") Or rName.IndexOf("Mortgage", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Rent", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '20 
                nid = 20
            ElseIf UCase(rName) = UCase("Telephone") Or rName.IndexOf("Telstra", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Utility", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '19
                nid = 19
            ElseIf UCase(rName) = UCase("Material Aid") Or rName.IndexOf("Material", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '16 
                nid = 16
            ElseIf UCase(rName) = UCase("Medicine") Or rName.IndexOf("Health", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Chemist", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Medical", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '17
                nid = 17
            ElseIf UCase(rName) = UCase("Electricity/Gas") Or rName.IndexOf("Electricity", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Gas", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '19
                nid = 19
            ElseIf UCase(rName) = UCase("Petrol") Or rName.IndexOf("Fuel", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Car", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '18 Petrol/car
                nid = 18
            ElseIf UCase(rName) = UCase("Bus/Train Ticket") Or rName.IndexOf("Bus", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Train", StringComparison.OrdinalIgnoreCase) >= 0 Or rName.IndexOf("Taxi", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '18 Petrol/car 
                nid = 18
            ElseIf UCase(rName) = UCase("Miscellaneous") Then
                '1 Advice
                nid = 1
            ElseIf UCase(rName) = UCase("Centrelink/Centrepay assistance") Then
                '1 Advice
                nid = 1
            ElseIf rName.IndexOf("Education", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '3 Group/Educational Development
                nid = 3
            ElseIf rName.IndexOf("Budgeting", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '8 Budgeting
                nid = 8
            ElseIf UCase(rName) = UCase("Advocacy with creditors") Or rName.IndexOf("Advocacy", StringComparison.OrdinalIgnoreCase) >= 0 Then
                '8 Budgeting
                nid = 8
            End If
            ' Every resource row is written, including unmatched ones with dss_service 0, and each
            ' one gets dss_outlet_activity '7'.
            InputClear("tresources")
            InputAdd(JStrL(nid), "dss_service", 0, False)
            InputAdd("7", "dss_outlet_activity", 0, False)
            InputUpdate(rid, False, 0)
        End While
        ' There is no 100-row batching here, so all resource updates are sent in this single
        ' flush.
        RunBulkQuery(0)
        gBulkEnter = False

        ' The reload must come after the flush so that ResourceList picks up the new dss_service
        ' values before they are copied onto form rows.
        LoadResourceList()
        UpdateEmergencyReliefServiceType()

        ShowWaitMessage("", False, "")
        If Check = 1 Or Check = 2 Then
            If Check = 1 Then LaunchWebsite("dss_update_report.html")
            MsgBox("Please check each Emergency Relief Resource has been matched with a correct DSS Service Type.")
            frmMain.ShowResourceEdit()
        End If
    End Sub

    ''' <summary>
    ''' Compares year, month and day only, so the time of day is ignored. On a match it copies ID,
    ''' CaseID and SessionID into found_item and returns True. With no match it returns False and
    ''' leaves found_item untouched.
    ''' </summary>
    Public Function findDateMatch(nSessionList As List(Of SessionRecord), ByRef found_item As SessionRecord, nDate As Date)
        For Each item In nSessionList
            If item.nDate.Year = nDate.Year And item.nDate.Month = nDate.Month And item.nDate.Day = nDate.Day Then
                found_item.ID = item.ID
                found_item.CaseID = item.CaseID
                found_item.SessionID = item.SessionID
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the ServiceID of the first record in the list with the same ClientID, or -1 when
    ''' none matches.
    ''' </summary>
    Public Function FindCaseID(ByVal record As ServiceRecord, ByRef nSRList As List(Of ServiceRecord))
        For Each item In nSRList
            If record.ClientID = item.ClientID Then
                Return item.ServiceID
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Name holds the value read through InputGet mode 1, and Encrypted is that value passed back
    ''' through InputEncrypt, which is the form the SQL WHERE clauses compare against.
    ''' </summary>
    Public Sub LoadResourceList()
        If CheckTableExsists("tresources", 0) = True Then
            SelQuery("SELECT * FROM tresources", 0, 0, True)
            Dim nRes As ResourceLookup
            ' The clear is inside the table check, so if tresources is missing, ResourceList keeps
            ' its previous contents.
            ResourceList.Clear()
            While slsGetRow(0)
                nRes = New ResourceLookup
                nRes.Name = InputGet("resourcename", 1, False, 0)
                nRes.Encrypted = InputEncrypt(nRes.Name, 1, False)
                nRes.ServiceTypeID = Val(InputGet("dss_service", 0, False, 0))
                ResourceList.Add(nRes)
            End While
        End If

        ' While DoPostUpdateD is set, service type 20 is remapped to 158, and so is any resource
        ' whose name contains the listed words. The list is then reloaded so that ServiceTypeID
        ' reflects the remap, and the flag is cleared so this runs once per time it is set.
        If DoPostUpdateD = True Then
            ExeQuery("UPDATE tresources SET dss_service='158' WHERE dss_service='20'", 0)
            For Each s In ResourceList
                ' Contains is case-sensitive, so only the exact spellings listed match. A name
                ' such as "RENT" is not remapped here.
                If s.Name.Contains("Accommodation") Or s.Name.Contains("Rent") Or s.Name.Contains("accommodation") Or s.Name.Contains("rent") Then
                    ExeQuery("UPDATE tresources SET dss_service='158' WHERE resourcename='" & s.Encrypted & "'", 0)
                End If
            Next
            ResourceList.Clear()

            If CheckTableExsists("tresources", 0) = True Then
                SelQuery("SELECT * FROM tresources", 0, 0, True)
                Dim nRes As ResourceLookup
                ResourceList.Clear()
                While slsGetRow(0)
                    nRes = New ResourceLookup
                    nRes.Name = InputGet("resourcename", 1, False, 0)
                    nRes.Encrypted = InputEncrypt(nRes.Name, 1, False)
                    nRes.ServiceTypeID = Val(InputGet("dss_service", 0, False, 0))
                    ResourceList.Add(nRes)
                End While
            End If
            DoPostUpdateD = False
        End If
    End Sub

    Public Sub UpdateEmergencyReliefServiceType()
        gBulkEnter = True
        For Each item In ResourceList
            ' Form rows are matched on f_c4f7ef9720280 equal to the encrypted resource name, so a
            ' row changes only when its stored value has the same encoding.
            ExeQuery("UPDATE cid_c4f8151a57020 SET dss_service='" + JStrL(item.ServiceTypeID) + "' WHERE f_c4f7ef9720280='" + item.Encrypted + "'", 0)
        Next
        RunBulkQuery(0)
        gBulkEnter = False
    End Sub

    ''' <summary>
    ''' Compares against the plain Name with case-sensitive equality. It returns 0 when nothing
    ''' matches, the same value an unclassified resource is given.
    ''' </summary>
    Public Function GetServiceIDFromResource(Name As String)
        For Each res In ResourceList
            If res.Name = Name Then
                Return res.ServiceTypeID
            End If
        Next
        Return 0
    End Function
End Module
