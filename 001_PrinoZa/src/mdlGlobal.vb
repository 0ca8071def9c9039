' Turns the activity XML held in gActivityData into OutletActivity objects with their service
' types and requirement codes, appending them to OutletActivityList. GetActivitData accepts two
' layouts: activities at the document root carrying their own services, or activities under an
' Organisation element whose services and requirements sit in a separate OrganisationActivity list
' joined by OrganisationActivityId. After parsing, each activity's ID is replaced by GetOldID's
' value when its name is listed there. One hard-coded activity is then appended on every call.
' gActivityData must be loaded before the call, and the list is not cleared between calls.
Partial Module mdlGlobal
   ''' <summary>
   ''' Source document, read by GetActivitData from its root for both layouts and again for the
   ''' organisation-level lookup.
   ''' </summary>
   Public gActivityData As New System.Xml.XmlDocument
   ''' <summary>
   ''' Becomes True once at least one activity node is found; nothing here sets it back to False.
   ''' </summary>
   Public OutletXML_Loaded As Boolean
   ''' <summary>
   ''' Shared result list; each call adds to it, so the hard-coded entry is added again on every
   ''' call.
   ''' </summary>
   Public OutletActivityList As New List(Of OutletActivity)


   Public Sub GetActivitData()
      Dim SList As Xml.XmlNodeList
      Dim oOutletActivity As OutletActivity
      Dim oService As ServiceType
      ' 0 means the root OutletActivities layout, 1 means the Organisation-wrapped layout; later
      ' branches choose where services are read from by this value.
      Dim nStructure As Integer = 0


      SList = gActivityData.SelectNodes("/OutletActivities/OutletActivity")
      ' The Organisation path is tried only when the root path matches nothing; if both are empty
      ' the loop is skipped and only the hard-coded entry is added.
      If SList.Count = 0 Then
         SList = gActivityData.SelectNodes("Organisation/OutletActivities/OutletActivity")
         nStructure = 1
      End If
      Dim ActList As String = ""

      For Each TNode As Xml.XmlNode In SList
         OutletXML_Loaded = True
         oOutletActivity = New OutletActivity
         ' Val yields 0 for an empty or non-numeric string and reads leading digits, so "12abc"
         ' becomes 12; this ID may be replaced later by GetOldID.
         oOutletActivity.ID = Val(GetNodeXML(TNode, "OutletActivityId"))
         If nStructure >= 1 Then
            ' Needed only in layout 1, where it is the key used to find the matching
            ' OrganisationActivity.
            oOutletActivity.OrganisationActivityId = Val(GetNodeXML(TNode, "OrganisationActivityId"))
         End If
         oOutletActivity.OutletName = Trim(GetNodeXML(TNode, "OutletName"))
         oOutletActivity.ActivityName = GetNodeXML(TNode, "ActivityName")
         ActList &= oOutletActivity.ActivityName & vbCrLf
         ' In layout 0 the flag comes from an IsAgdType element holding exactly "true"; layout 1
         ' derives it from an AGDTYPE requirement code instead.
         If nStructure = 0 AndAlso GetNodeXML(TNode, "IsAgdType") = "true" Then
            oOutletActivity.IsAgdType = True
         End If
         If nStructure = 0 Then
            oOutletActivity.ServiceList = New List(Of ServiceType)
            Dim ServList As Xml.XmlNodeList = TNode.SelectNodes("ServiceTypes/ServiceType")
            For Each SpecNode As Xml.XmlNode In ServList
               oService = New ServiceType
               oService.ID = Val(GetNodeXML(SpecNode, "ServiceTypeId"))
               oService.Name = GetNodeXML(SpecNode, "Name")
               ' Each service type collects its own requirement codes; a service with none still
               ' gets an empty list.
               Dim STSList As Xml.XmlNodeList = SpecNode.SelectNodes("ServiceTypeSpecificRequirements/ServiceTypeSpecificRequirement")
               oService.ServiceTypeSpecificRequirements = New List(Of ServiceTypeSpecificRequirement)
               For Each STSNode As Xml.XmlNode In STSList
                  Dim oSpecific As New ServiceTypeSpecificRequirement
                  oSpecific.Code = GetNodeXML(STSNode, "Code")
                  oService.ServiceTypeSpecificRequirements.Add(oSpecific)
               Next
               oOutletActivity.ServiceList.Add(oService)
            Next
            Dim ASRList As Xml.XmlNodeList = TNode.SelectNodes("ActivitySpecificRequirements/ActivitySpecificRequirement")
            oOutletActivity.ActivitySpecificRequirements = New List(Of ActivitySpecificRequirement)
            For Each ASRNode As Xml.XmlNode In ASRList
               Dim oASR As New ActivitySpecificRequirement
               oASR.Code = GetNodeXML(ASRNode, "Code")
               oOutletActivity.ActivitySpecificRequirements.Add(oASR)
            Next
         ElseIf nStructure = 1 Then
            ' The whole organisation list is queried again for every outlet activity, and the join
            ' is by numeric value, so OrganisationActivityId "0025" matches 25.
            Dim OrgList As Xml.XmlNodeList = gActivityData.SelectNodes("Organisation/OrganisationActivities/OrganisationActivity")
            For Each ACode As Xml.XmlNode In OrgList
               ' If no OrganisationActivity matches, ServiceList and ActivitySpecificRequirements
               ' are not assigned here, and IsAgdType stays as the new object set it.
               If oOutletActivity.OrganisationActivityId = Val(GetNodeXML(ACode, "OrganisationActivityId")) Then
                  oOutletActivity.ServiceList = New List(Of ServiceType)
                  Dim ServList As Xml.XmlNodeList = ACode.SelectNodes("ServiceTypes/ServiceType")
                  For Each SpecNode As Xml.XmlNode In ServList
                     oService = New ServiceType
                     oService.ID = Val(GetNodeXML(SpecNode, "ServiceTypeId"))
                     oService.Name = GetNodeXML(SpecNode, "Name")
                     Dim STSList As Xml.XmlNodeList = SpecNode.SelectNodes("ServiceTypeSpecificRequirements/ServiceTypeSpecificRequirement")
                     oService.ServiceTypeSpecificRequirements = New List(Of ServiceTypeSpecificRequirement)
                     For Each STSNode As Xml.XmlNode In STSList
                        Dim oSpecific As New ServiceTypeSpecificRequirement
                        oSpecific.Code = GetNodeXML(STSNode, "Code")
                        oService.ServiceTypeSpecificRequirements.Add(oSpecific)
                     Next
                     oOutletActivity.ServiceList.Add(oService)
                  Next

                  Dim ASRList As Xml.XmlNodeList = ACode.SelectNodes("ActivitySpecificRequirements/ActivitySpecificRequirement")
                  oOutletActivity.ActivitySpecificRequirements = New List(Of ActivitySpecificRequirement)
                  For Each ASRNode As Xml.XmlNode In ASRList
                     Dim oASR As New ActivitySpecificRequirement
                     oASR.Code = GetNodeXML(ASRNode, "Code")
                     oOutletActivity.ActivitySpecificRequirements.Add(oASR)
                     ' Exact, case-sensitive match on the code text; any other code only adds to
                     ' the requirement list.
                     If oASR.Code = "AGDTYPE" Then
                        oOutletActivity.IsAgdType = True
                     End If
                  Next

                  ' Only the first OrganisationActivity with a matching ID is used; later ones
                  ' with the same ID are ignored.
                  Exit For
               End If
            Next


         End If


         ' oldID is inferred as Object because GetOldID returns Object, so the comparison below is
         ' late-bound; for example "Reconnect" gives 24 and replaces whatever ID the XML held.
         Dim oldID = GetOldID(oOutletActivity.ActivityName)
         If oldID <> -1 Then
            oOutletActivity.ID = oldID
         End If

         ' Added after the ID remap, so the list holds the remapped ID when the name is listed.
         OutletActivityList.Add(oOutletActivity)
      Next

      ' Built outside the loop, so this entry is added whether or not the XML held anything; its
      ' ID 25 equals what GetOldID returns for this name, so a matching XML activity would carry
      ' the same ID.
      oOutletActivity = New OutletActivity
      oOutletActivity.ID = 25
      oOutletActivity.OrganisationActivityId = 25
      oOutletActivity.OutletName = "Outlet 1"
      oOutletActivity.ActivityName = "Financial Counselling, Capability and Resilience IM Hubs"

      ' These services get no ServiceTypeSpecificRequirements list, and the activity gets no
      ' ActivitySpecificRequirements list, unlike parsed entries.
      oOutletActivity.ServiceList = New List(Of ServiceType)


      '1. Education and Skills training (3)
      oService = New ServiceType
      oService.ID = 3
      oService.Name = "Education and Skills training"
      oOutletActivity.ServiceList.Add(oService)
      '2. Intake /assessment (1)
      oService = New ServiceType
      oService.ID = 1
      oService.Name = "Intake/assessment"
      oOutletActivity.ServiceList.Add(oService)
      '3. Community Capacity building & Participation in community development (10)
      oService = New ServiceType
      oService.ID = 10
      oService.Name = "Community Capacity building"
      oOutletActivity.ServiceList.Add(oService)
      '4. Information / advice / referral (2)
      oService = New ServiceType
      oService.ID = 2
      oService.Name = "Information/advice/referral"
      oOutletActivity.ServiceList.Add(oService)
      '5. Counselling (5)
      oService = New ServiceType
      oService.ID = 5
      oService.Name = "Counselling"
      oOutletActivity.ServiceList.Add(oService)
      '6. Advocacy / Support (8)
      oService = New ServiceType
      oService.ID = 8
      oService.Name = "Advocacy/Support"
      oOutletActivity.ServiceList.Add(oService)
      ' Added alongside the six numbered services above, giving seven service types for this
      ' entry.
      oService = New ServiceType
      oService.ID = 89
      oService.Name = "Access to Money - Loans"
      oOutletActivity.ServiceList.Add(oService)
      OutletActivityList.Add(oOutletActivity)


   End Sub

   ''' <summary>
   ''' Maps an activity name to a fixed numeric ID through a Select Case on the whole name; the
   ''' result is boxed in Object, so callers compare it late-bound.
   ''' </summary>
   Function GetOldID(ByVal Name As String) As Object

      Select Case Name
         Case "Children's Contact Services" : Return 8
         Case "Family Law Counselling" : Return 11
         Case "Family Dispute Resolution" : Return 4
         Case "Family Relationship Advice Line" : Return 5
         Case "Family Relationship Centres" : Return 12
         Case "Parenting Orders Programme" : Return 17
         Case "Supporting Children after Separation Programme" : Return 22
         Case "Regional Family Dispute Resolution" : Return 19
         Case "FaRS - Drought assistance" : Return 34
         Case "FaRS - Specialised Family Violence" : Return 36
         Case "FaRS - Intercountry Adoption Australia" : Return 35
         Case "Family Mental Health Support Services" : Return 33
         Case "Community Mental Health Drought Package" : Return 31
         Case "Personal Helpers and Mentors" : Return 40
         Case "Personal Helpers and Mentors: Expansion" : Return 42
         Case "Personal Helpers and Mentors: Employment" : Return 41
         Case "Mental Health Respite: Carer Support" : Return 37
         Case "Mental Health Respite: Carer Support Expansion" : Return 38
         Case "Commonwealth Respite and Carelink Centres" : Return 29
         Case "Consumer Directed Respite Care" : Return 32
         Case "Carer Information and Support Service" : Return 28
         Case "National Carer Counselling Programme" : Return 39
         Case "Community and Home Support" : Return 30
         Case "Assistance with Care and Housing" : Return 26
         Case "Care Relationships and Carer Support" : Return 27
         Case "Reconnect" : Return 24
         Case "Dementia Education and Training for Carers Programme" : Return 43
         Case "Financial Counselling, Capability and Resilience IM Hubs" : Return 25
         Case "Financial Resilience" : Return 44
         Case "Community Mental Health Drought Assistance - 2015" : Return 45
         Case "Counselling, Support, Information and Advocacy" : Return 46
         Case "Carers and Work" : Return 47
         Case "Keeping Women Safe in Homes" : Return 48
         Case "Local Support Coordinators" : Return 49
         Case "National Plan to Reduce Violence Against Women and Their Children" : Return 50
         Case "Safe Technology for Women" : Return 51
         Case "Settlement Services Youth Transition Support" : Return 52
         Case "Family and Relationship Services" : Return 10

         Case "Communities for Children - Facilitating Partners" : Return 9
         Case "Financial Crisis and Material Aid - Emergency Relief" : Return 7
         Case "Commonwealth Financial Counselling and Financial Capability" : Return 2
         Case "Financial Capability - Cape York" : Return 6

         Case "Financial Counselling Helpline" : Return 13
         Case "Problem Gambling" : Return 18

         Case "Children and Parent Support Services" : Return 1

         Case "Intensive Family Support Services" : Return 15
         Case "National Find and Connect" : Return 16
         Case "Forced Adoptions Support Services" : Return 14

         Case "Royal Commission Interim support services" : Return 20
         Case "Settlement Grants" : Return 21
         Case "Community Mental Health, Early Intervention for Children" : Return 3
         Case "Young Carer Bursary Programme" : Return 23
         Case "Individual Placement and Support Trial" : Return 53
         ' The name text holds two spaces after "Health", and a name matches only if its spacing
         ' is the same.
         Case "Community Mental Health -  A Better Life" : Return 54
         Case "External Merits Review" : Return 55
         Case "Home Interaction Program for Parents and Youngsters" : Return 56
         Case "Career Pathways Pilot for Humanitarian Entrants" : Return 57
         Case "National Community Hubs Program" : Return 58
         Case "Royal Commission Support Services NT" : Return 59

         ' -1 tells GetActivitData to keep the ID read from the XML.
         Case Else
            Return -1
      End Select

   End Function


End Module
