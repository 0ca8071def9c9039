''' <summary>
''' Computes the population standard deviation of the first Count values in an array and hands the
''' mean back through Avg. Average totals the array and divides by Count through SafeDivide, so a
''' zero total or a zero Count yields 0 rather than an error.
''' </summary>
Public Class clsStandardDeviation
    Private Function SafeDivide(ByVal dbl1 As Double,
        ByVal dbl2 As Double) As Double
        On Error Resume Next
        ' A zero denominator returns 0 instead of infinity or NaN.
        If dbl1 = 0 Or dbl2 = 0 Then
            'If the numerator or denominator is zero, it is a zero
            SafeDivide = 0
        Else
            SafeDivide = dbl1 / dbl2
        End If
    End Function

    Private Function Average(ByVal dblData() As Double,
        ByVal Count As Integer) As Double

        On Error Resume Next
        Dim dblTotal As Double
        Dim i As Integer

        dblTotal = 0
        For i = 0 To dblData.Length - 1
            dblTotal = dblTotal + dblData(i)
        Next
        Average = SafeDivide(dblTotal, Count)
    End Function

    Public Function CalculateStandardDeviation(ByVal dblData() As Double,
        ByRef Avg As Double, ByVal Count As Long) As Double
        On Error Resume Next
        Dim dblMean As Double
        Dim dblSquareOfX As Double
        Dim SumOfSquares As Double
        Dim i As Integer

        dblSquareOfX = 0
        If dblData.Length = 0 Then
            Return 0
        End If

        dblMean = Average(dblData, Count)
        Avg = dblMean


        ' Only the first Count elements are values: the callers size the array one larger.
        For i = 0 To Count - 1
            dblSquareOfX = dblSquareOfX + (dblData(i) - dblMean) ^ 2
        Next i

        ' Divides by Count, not Count - 1. For 2,4,4,4,5,5,7,9 with Count 8: the mean is 5, the
        ' squared deviations total 32, 32 / 8 is 4, and the result is 2.
        SumOfSquares = SafeDivide(dblSquareOfX, Count)

        Return Math.Sqrt(SumOfSquares)
    End Function
End Class
