''' <summary>
''' Works out the formula of a total field once its field names are replaced by numbers:
''' + - * / ^, signs and brackets, spaces ignored, "." or "," as the decimal point. Division
''' follows Double rules, so a zero divisor gives Infinity or NaN.
''' </summary>
Public Class mcCalc

    Private mText As String
    Private mPos As Integer
    Private mOK As Boolean

    ''' <summary>
    ''' OK is set True when the whole text is a valid formula; otherwise it is False and 0 is
    ''' returned.
    ''' </summary>
    Public Function evaluate(ByVal Expression As String, ByRef OK As Boolean) As Double
        mText = Replace(Replace(Expression & "", " ", ""), ",", ".")
        mPos = 1
        mOK = Len(mText) > 0
        Dim Result As Double = ParseSum()
        If mPos <= Len(mText) Then mOK = False
        OK = mOK
        If Not OK Then Return 0
        Return Result
    End Function

    Private Function NextChar() As String
        Return Mid(mText, mPos, 1)
    End Function

    Private Function ParseSum() As Double
        Dim V As Double = ParseProduct()
        Do While mOK And (NextChar() = "+" Or NextChar() = "-")
            mPos += 1
            If Mid(mText, mPos - 1, 1) = "+" Then V += ParseProduct() Else V -= ParseProduct()
        Loop
        Return V
    End Function

    Private Function ParseProduct() As Double
        Dim V As Double = ParseSigned()
        Do While mOK And (NextChar() = "*" Or NextChar() = "/")
            mPos += 1
            If Mid(mText, mPos - 1, 1) = "*" Then V *= ParseSigned() Else V /= ParseSigned()
        Loop
        Return V
    End Function

    Private Function ParseSigned() As Double
        If NextChar() = "-" Then
            mPos += 1
            Return -ParseSigned()
        ElseIf NextChar() = "+" Then
            mPos += 1
            Return ParseSigned()
        End If
        Dim V As Double = ParseValue()
        If mOK And NextChar() = "^" Then
            mPos += 1
            V = V ^ ParseSigned()
        End If
        Return V
    End Function

    Private Function ParseValue() As Double
        Dim V As Double
        If NextChar() = "(" Then
            mPos += 1
            V = ParseSum()
            If NextChar() <> ")" Then mOK = False
            mPos += 1
            Return V
        End If
        Dim Start As Integer = mPos
        Do While NextChar() Like "[0-9.]"
            mPos += 1
        Loop
        If mPos = Start Then mOK = False
        Return Val(Mid(mText, Start, mPos - Start))
    End Function

End Class
