''' <summary>
''' Gathers small math helpers and random helpers; every random value here comes from the one shared
''' RandomGenerator R.
''' </summary>
Public Class Utilities
    Private Shared History(0 To 4999) As Integer
    Private Shared R As New RandomGenerator

    Public Function Maximum(ByVal a As Double, ByVal b As Double) As Double
        If (a > b) Then Return a Else Return b
    End Function

    Public Function Square(ByVal i As Double) As Double
        Return i * i
    End Function

    'Channel replaces our .Random (a much more crafter and real randon generator algorithm)
    Public Shared Function GetRandomDouble(ByVal pLow As Integer, ByVal pHigh As Integer, ByVal pNegativeValue As Boolean) As Double
        Dim lValue As Double = 0

        Dim lRandomNumber As Integer = 0

        lRandomNumber = R.RandomRange(pLow, pHigh)

        lValue = Double.Parse(lRandomNumber.ToString)

        ' The draw is shrunk by tenths until below 1, always at least once: 7 gives 0.7, 456 gives
        ' 0.456.
        Do
            lValue /= 10
        Loop Until lValue < 1

        ' With pNegativeValue the sign flips when a second draw from 1 to 2 gives 1.
        If pNegativeValue Then
            lRandomNumber = R.RandomRange(1, 2)
            If lRandomNumber = 1 Then lValue *= -1
        End If

        Return lValue
    End Function

    Public Shared Function GetRandomInt(ByVal pPrevious As Integer, ByVal pLow As Integer, ByVal pHigh As Integer) As Integer
        Dim lValue As Integer = 0

        ' Both bounds zero return 0 without drawing.
        If pLow = 0 AndAlso pHigh = 0 Then Return 0

        Do : lValue = R.RandomRange(pLow, pHigh) : Loop Until lValue <> pPrevious

        ' A sign flip is only possible when pLow is negative.
        If pLow < 0 Then
            If R.RandomRange(1, 2) = 1 Then lValue *= -1
        End If

        Return lValue
    End Function

    Public Shared Sub RandomHistory(ByVal p As String)
        ' Reset zeroes all 5000 History entries; log prints only the first ten; any other text
        ' does nothing.
        If p = Tags.Bitmap.OCR_reset Then
            For Counter As Integer = 0 To History.Length - 1 : History(Counter) = 0 : Next
        ElseIf p = Tags.Bitmap.OCR_log Then
            For lCounter As Integer = 0 To 9
                Console.Write(lCounter.ToString) : Console.Write(": ") : Console.WriteLine(History(lCounter).ToString)
            Next
        End If
    End Sub

    Public Function GetRandomSeed() As Integer
        ' .Milliseconds is the millisecond part of the span, not its total, so the seed lies
        ' between 0 and 999.
        Dim ms As Long = CLng((DateTime.UtcNow - New DateTime(CInt(1970), CInt(1), CInt(1))).Milliseconds)
        Return Integer.Parse(ms.ToString)
    End Function

End Class
