Public Class LK

    Private Shared lID As Integer
    Private Shared mPreviousRandomDouble As Double
    Private mLinkKey As Integer

    ''' <summary>
    ''' Written directly by ND.ExpandLinkWeightList and read by CompressLinkWeightList.
    ''' </summary>
    Public LinkWeight As Double

    Public ReadOnly Property GetKey() As Integer
        Get
            Return mLinkKey
        End Get
    End Property
End Class
