''' <summary>
''' Random integers for the network weights and the barcode helpers.
''' </summary>
Public Class RandomGenerator

    Private mRandom As New Random

    ''' <summary>
    ''' Both bounds are included, so RandomRange(1, 2) returns 1 or 2.
    ''' </summary>
    Public Function RandomRange(ByVal pLow As Integer, ByVal pHigh As Integer) As Integer
        Return mRandom.Next(pLow, pHigh + 1)
    End Function

End Class
