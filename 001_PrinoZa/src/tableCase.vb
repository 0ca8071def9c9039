Partial Module mdlAutoReport

    Partial Public Class tableCase
        Public CaseId As Long
        Public ParentCaseId As Long
        Public OutletActivityId As Long
        Public TotalNumberOfUnidentifiedClients As Long
        ''' <summary>
        ''' Declared without New, so the list is Nothing until assigned; check it before adding or
        ''' iterating.
        ''' </summary>
        Public LinkedClientsId As List(Of linkedClient)
        Public ReferralSourceCode As String
        Public ReasonsForAssistance As String
        Public IDCode As String
        Public IsParentingAgreementOutcome As Boolean
        Public ParentingAgreementOutcomeCode As String
        ''' <summary>
        ''' Dates are held as plain strings, so this class enforces no format or validity.
        ''' </summary>
        Public DateOfParentingAgreement As String
        Public DidLegalPractitionerAssistWithFormalisingAgreement As String
        Public IsSection60I As Boolean
        Public Section60ICertificateTypeCode As String
        Public Section60IDateIssued As String
        Public Cancel As Boolean
        ''' <summary>
        ''' Unlike the other String fields, which start as Nothing, Description and GroupDescription
        ''' start empty.
        ''' </summary>
        Public IsGeneralRecord As Boolean = False
        Public Description As String = ""
        Public GroupDescription As String = ""

    End Class

End Module
