''' <summary>
''' Declares an Outlook routine whose body only sets On Error Resume Next.
''' </summary>
Module mdlContact
    Public Sub Outlook()
        On Error Resume Next
    End Sub

End Module
