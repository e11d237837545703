Public Class LK

    Private Shared lID As Integer
    Private Shared mPreviousRandomDouble As Double
    Private mLinkKey As Integer

    ''' <summary>
    ''' Written directly by ND.ExpandLinkWeightList and read by CompressLinkWeightList.
    ''' </summary>
    Public LinkWeight As Double

    ''' <summary>
    ''' Each link gets the next key and a random weight between -1 and 1 that differs from the
    ''' weight given to the link made just before it.
    ''' </summary>
    Public Sub New()
        lID += 1
        mLinkKey = lID
        Do
            LinkWeight = Utilities.GetRandomDouble(1, 999, True)
        Loop While LinkWeight = mPreviousRandomDouble
        mPreviousRandomDouble = LinkWeight
    End Sub

    Public ReadOnly Property GetKey() As Integer
        Get
            Return mLinkKey
        End Get
    End Property
End Class
