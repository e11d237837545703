Partial Public NotInheritable Class Characteristics

    ''' <summary>
    ''' Matrix must still be set before any measurement.
    ''' </summary>
    Public Sub New()
        Hole1 = New HoleItem
        Hole2 = New HoleItem
        Stem = New StemItem
        Holes = New System.Collections.ArrayList
        mProcessList = New System.Collections.ArrayList
    End Sub

    ''' <summary>
    ''' Orders by y, then x.
    ''' </summary>
    Partial Public Class HoleCRD
        Implements IComparable

        Public Sub New(ByVal pX As Integer, ByVal pY As Integer)
            x = pX
            y = pY
        End Sub

        Public Sub New(ByVal pX As Integer, ByVal pY As Integer, ByVal pStatus As Byte)
            x = pX
            y = pY
            Status = pStatus
        End Sub

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Dim pItem As HoleCRD = CType(obj, HoleCRD)
            If y <> pItem.y Then Return y.CompareTo(pItem.y)
            Return x.CompareTo(pItem.x)
        End Function
    End Class

    Partial Public Class Means
        Public Sub New(ByVal pMean As Integer, ByVal pMeanCount As Integer)
            Mean = pMean
            MeanCount = pMeanCount
        End Sub
    End Class

End Class
