' Plain data holders for the report module: cases, sessions, assessments, scores, referrals,
' service records, services, client-case links, and small string structures for date ranges, list
' rows and forms. Callers fill the public fields directly. The lists declared here are not created
' by their declarations. The only logic is in GetCaseID and GetSessionID, which return a parent ID
' in place of the record's own ID whenever the parent ID is nonzero.
Partial Module mdlAutoReport
    Partial Public Class tableCase
        ''' <summary>
        ''' Declared without an As clause, so it returns Object. ParentCaseId is tested as a
        ''' Boolean, so any nonzero value wins, negatives included: ParentCaseId 7 with CaseId 42
        ''' gives 7, and ParentCaseId 0 with CaseId 42 gives 42.
        ''' </summary>
        Public Function GetCaseID()
            If Me.ParentCaseId Then
                GetCaseID = Me.ParentCaseId
            Else
                GetCaseID = Me.CaseId
            End If
        End Function
    End Class

    Public Class tableSession
        Public ParentSessionId As Long
        Public SessionId As Long
        Public CaseId As Long
        Public SessionDate As String
        Public ServiceTypeId As Long
        Public OutletActivityId As Long
        Public TotalNumberOfUnidentifiedClients As Long
        Public FeesCharged As String
        Public InterpreterPresent As String
        ''' <summary>
        ''' Declared but not created, so a list must be assigned before clients can be added.
        ''' </summary>
        Public SessionClientsID As List(Of linkedClient)
        Public FamilyType As Boolean
        Public MoneyBusinessCommunityEducationWorkshopCode As String
        Public TimeMinutes As String
        Public TotalCost As String
        Public Quantity As String
        Public ExtraItemCode As String

        Public Cancel As Boolean
        Public IsParent As Boolean

        Public IsGeneralRecord As Boolean = False
        ''' <summary>
        ''' Follows the same rule as GetCaseID and also returns Object: ParentSessionId 0 with
        ''' SessionId 15 gives 15, and ParentSessionId 9 gives 9.
        ''' </summary>
        Public Function GetSessionID()
            If Me.ParentSessionId Then
                GetSessionID = Me.ParentSessionId
            Else
                GetSessionID = Me.SessionId
            End If
        End Function
    End Class

    Public Class tableAssessment
        Public ScoreTypeCode As String
        Public AssessmentPhaseCode As String
        Public AssessedBy As String
        Public ScoreCodes As List(Of String)
    End Class

    Public Class tableScore
        Public ClientId As Long
        Public CaseId As Long
        Public SessionId As Long
        ''' <summary>
        ''' Not created here, so a caller must assign the list before adding assessments.
        ''' </summary>
        Public Assessment As List(Of tableAssessment)
        Public hasOneScore As Boolean
    End Class

    Public Class tableReferral
        Public ClientId As Long
        Public CaseId As Long
        Public SessionId As Long
        Public TypeCode As String
        Public PurposeCode As String
    End Class

    ''' <summary>
    ''' CaseID and SessionID are Strings here, unlike the Long IDs in the table classes, so values
    ''' copied between them need conversion.
    ''' </summary>
    Public Class DSSCaseServiceRecord
        Public form_idcode As String
        Public Outlet_activity_ID As Long
        Public CaseID As String
        Public SessionID As String
        Public nDate As Date
        Public ID As String
        Public service_record As Boolean
        Public ClientID As Long
    End Class

    Public Class OASISService
        Public Name As String
        Public Programme As String
        Public Cost As Boolean
    End Class

    Public Class ClientCase
        Public CaseID As Long
        Public ClientID As Long
        Public ActivityID As Long
    End Class

    ''' <summary>
    ''' The start and end of the range are held as text, not as Date values.
    ''' </summary>
    Public Structure DateInc
        Dim nStart As String
        Dim nEnd As String
    End Structure

    Public Structure NewOptimiseList
        Dim strA As String
        Dim strB As String
        Dim strC As String
        Dim strD As String
        Dim strE As String
        Dim count As Integer
    End Structure

    Public Structure tForm
        Dim inqty As String
        Dim outqty As String
        Dim debit As String
        Dim credit As String
        Dim invoice As String
        Dim resource As String
        Dim idcode As String
        Dim formname As String
    End Structure
End Module
