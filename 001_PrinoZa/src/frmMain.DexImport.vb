' Holds one imported client record as raw strings and converts each field into the value the rest
' of the program expects. Yes/no flags become "1.00" or "0.00" by searching for "YES" in any
' letter case. Dates go through mdlDatabase converters, names and suburb are re-cased word by
' word, and the other fields pass through unchanged. The caller must set every field before
' calling a getter, because a Nothing field makes ToUpper or Length throw.
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' All fields are public strings filled in by the importer. Every getter returns Object, so
    ''' callers receive either a string or whatever the mdlDatabase converters return.
    ''' </summary>
    Public Class ClientDexImport
        Public FirstName As String
        Public LastName As String
        Public ClientID As String
        Public DateOfBirth As String
        Public Gender As String
        Public Postcode As String
        Public State As String
        Public Suburb As String
        Public StreetAddress As String
        Public DateCreated As String
        Public Countryofbirth As String
        Public LanguageAtHome As String
        Public Heritage As String
        Public EstimatedDateOfBirth As String
        Public IsPseudonym As String
        Public Intellectuallearning As String
        Public Psychiatric As String
        Public Sensoryspeech As String
        Public Physicaldiverse As String

        ''' <summary>
        ''' Returns "1.00" when any of the four disability fields contains "YES". For example,
        ''' Psychiatric "yes - mild" becomes "YES - MILD", which matches. Or does not short-circuit,
        ''' so all four fields are read and each must be non-Nothing.
        ''' </summary>
        Public Function IsDisability() As Object
            Dim result As Object
            If Intellectuallearning.ToUpper().Contains("YES") Or Psychiatric.ToUpper().Contains("YES") Or Sensoryspeech.ToUpper().Contains("YES") Or Physicaldiverse.ToUpper().Contains("YES") Then
                result = "1.00"
            Else
                result = "0.00"
            End If
            Return result
        End Function

        ''' <summary>
        ''' The single-flag getters apply the same substring test to one field. An empty string
        ''' yields "0.00".
        ''' </summary>
        Public Function GetIntellectuallearning() As Object
            Dim result As Object
            If Intellectuallearning.ToUpper().Contains("YES") Then
                result = "1.00"
            Else
                result = "0.00"
            End If
            Return result
        End Function

        Public Function GetPsychiatric() As Object
            Dim result As Object
            If Psychiatric.ToUpper().Contains("YES") Then
                result = "1.00"
            Else
                result = "0.00"
            End If
            Return result
        End Function

        Public Function GetSensoryspeech() As Object
            Dim result As Object
            If Sensoryspeech.ToUpper().Contains("YES") Then
                result = "1.00"
            Else
                result = "0.00"
            End If
            Return result
        End Function

        Public Function GetPhysicaldiverse() As Object
            Dim result As Object
            If Physicaldiverse.ToUpper().Contains("YES") Then
                result = "1.00"
            Else
                result = "0.00"
            End If
            Return result
        End Function

        ''' <summary>
        ''' The date of birth uses a different converter from DateCreated, so the two date fields
        ''' may be parsed differently.
        ''' </summary>
        Public Function GetDOB() As Object
            Return mdlDatabase.DateTimeConvertBackDOB(DateOfBirth)
        End Function

        Public Function GetDateCreated() As Object
            Return mdlDatabase.DateTimeConvertBack(DateCreated)
        End Function

        Public Function GetEstimatedDateOfBirth() As Object
            Dim result As Object
            If EstimatedDateOfBirth.ToUpper().Contains("YES") Then
                result = "1.00"
            Else
                result = "0.00"
            End If
            Return result
        End Function

        Public Function GetIsPseudonym() As Object
            Dim result As Object
            If IsPseudonym.ToUpper().Contains("YES") Then
                result = "1.00"
            Else
                result = "0.00"
            End If
            Return result
        End Function

        ''' <summary>
        ''' The Heritage text is returned unchanged as the aboriginal status value.
        ''' </summary>
        Public Function GetAboriginalStatus() As Object
            Return Heritage
        End Function

        Public Function GetState() As Object
            Return State
        End Function

        Public Function GetLanguageAtHome() As Object
            Return LanguageAtHome
        End Function

        Public Function GetCountryOfBirth() As Object
            Return Countryofbirth
        End Function

        Public Function GetStreetAddress() As Object
            Return StreetAddress
        End Function

        ''' <summary>
        ''' First name, last name and suburb pass through FormatName. The state, postcode, gender,
        ''' address, language and country fields are returned as imported.
        ''' </summary>
        Public Function GetFirstName() As Object
            Return FormatName(FirstName)
        End Function

        Public Function GetGender() As Object
            Return Gender
        End Function

        Public Function GetLastName() As Object
            Return FormatName(LastName)
        End Function

        Public Function GetSuburb() As Object
            Return FormatName(Suburb)
        End Function

        Public Function GetPostcode() As Object
            Return Postcode
        End Function

        ''' <summary>
        ''' Uppercases the first character and any character that follows a space, and lowercases
        ''' the rest. For example, "mARY  o'neil" becomes "Mary  O'neil". Only a space starts a new
        ''' word, so "anne-marie" becomes "Anne-marie". An empty string skips the loop and returns
        ''' "".
        ''' </summary>
        Public Function FormatName(Text As String) As Object
            Dim result As String = ""
            For i As Integer = 0 To Text.Length - 1
                If i = 0 Then
                    result = CStr(UCase(Text(i)))
                ElseIf CStr(Text(i - 1)) = " " Then
                    result &= CStr(UCase(Text(i)))
                Else
                    result &= CStr(LCase(Text(i)))
                End If
            Next
            Return result
        End Function
    End Class
End Class
