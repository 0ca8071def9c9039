''' <summary>
''' Fills shared ListBoxes with client IDs from a given service table, limited to the report window
''' from gReportStartDate to gReportEndDate. CreateClientList must run first, because
''' CreateNewClientList walks ListFullClients and keeps only clients for whom IsNewClient finds no
''' row before the start date. ListByAgeGroup works separately and filters clients by their age on
''' each visit. Every query uses result slot 0 through SelQuery, slsGetRow, InputGet and
''' InputCloseSelect, and each query is closed before the next one opens.
''' </summary>
Module mdlFilterQuery
    ''' <summary>
    ''' These fields start as Nothing and must be assigned before any routine runs; otherwise On
    ''' Error Resume Next silently skips every statement that touches them.
    ''' </summary>
    Public ListNewClients, ListFullClients, ListAgeFilter, ListSingles, ListCouples, ListDependents, ListClientsAccessingOtherServices As ListBox
    Public Function IsNewClient(ByVal ID As String, ByVal serviceTable As String) As Boolean
        On Error Resume Next
        ' A client counts as new unless at least one row exists before the report start. For
        ' example, a row dated in 2019 with a 2020 start makes the result False.
        Dim newClientStatus As Boolean = True

        ' Single quotes in the ID are doubled so the value stays inside its SQL string literal.
        Call SelQuery("SELECT DISTINCT client_id FROM " & serviceTable & " WHERE client_id='" & Replace(ID, "'", "''") & "' AND date<'" & gReportStartDate & "'", 0, 0, True)
        Do While slsGetRow(0)
            newClientStatus = False
        Loop
        InputCloseSelect(0)
        Return newClientStatus
    End Function
    Public Sub CreateClientList(ByVal serviceTable As String)
        On Error Resume Next
        ListFullClients.Items.Clear()
        ' Both ends of the date range are inclusive, and DISTINCT adds each client once.
        Call SelQuery("SELECT DISTINCT client_id FROM " & serviceTable & " WHERE date>='" & gReportStartDate & "' AND date<='" & gReportEndDate & "'", 0, 0, True)
        Do While slsGetRow(0)
            ListFullClients.Items.Add(InputGet("client_id", 0, False, 0))
        Loop
        InputCloseSelect(0)
    End Sub
    Public Sub CreateNewClientList(ByVal serviceTable As String)
        On Error Resume Next
        ListNewClients.Items.Clear()
        ' Runs one IsNewClient query per client already in ListFullClients.
        For n As Integer = 0 To ListFullClients.Items.Count - 1
            If IsNewClient(ListFullClients.Items(n), serviceTable) Then
                ListNewClients.Items.Add(ListFullClients.Items(n))
            End If
        Next
    End Sub
    Public Sub ListByAgeGroup(ByVal serviceTable As String, ByVal StartAge As Long, ByVal EndAge As Long)
        On Error Resume Next
        ListAgeFilter.Items.Clear()
        ' DISTINCT covers the visit date too, so a client seen on several dates is returned once
        ' per date; each client is added to the list only once.
        Call SelQuery("SELECT DISTINCT client_id,dob," & serviceTable & ".date FROM " & serviceTable & ",tclientdetails WHERE tclientdetails.id=client_id AND " & serviceTable & ".date>='" & gReportStartDate & "' AND " & serviceTable & ".date<='" & gReportEndDate & "'", 0, 0, True)
        Dim DOB, DateScore As Date
        Do While slsGetRow(0)
            Dim Age As Long
            Dim DOBText As String = InputGet("dob", 0, False, 0)
            Dim DateText As String = InputGet("date", 0, False, 0)
            If Len(DOBText) > 0 And Len(DateText) > 0 AndAlso Date.TryParse(DOBText, DOB) AndAlso Date.TryParse(DateText, DateScore) Then
                ' Counts calendar-year boundaries, then takes one off when the birthday has not yet
                ' been reached by the visit date.
                Age = DateDiff(DateInterval.Year, DOB, DateScore)
                ' Example: DOB 2000-06-15 and visit 2020-03-01 give a DateDiff of 20, but
                ' 2020-06-15 falls after the visit, so Age becomes 19.
                If DOB.AddYears(CInt(Age)) > DateScore Then Age -= 1
                ' Both age bounds are inclusive.
                If Age >= StartAge And Age <= EndAge AndAlso Not ListAgeFilter.Items.Contains(InputGet("client_id", 0, False, 0)) Then
                    ListAgeFilter.Items.Add(InputGet("client_id", 0, False, 0))
                End If
            End If
        Loop
        InputCloseSelect(0)
    End Sub

End Module
