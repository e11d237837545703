''' <summary>
''' Models one network node with its layer, type, key, activation, error and target, plus one LK per
''' incoming link. Keys come from the shared counter nID, one per node in creation order.
''' CompressLinkWeightList and ExpandLinkWeightList turn the weights into slash-ended text and back,
''' both walking mLinkList in the same order. A saved string therefore only fits a node with the
''' same link count.
''' </summary>
Public Class ND

    Private GL As Globalizer

    Public Shared nID As Integer = 0

    'External variables
    Public NodeValue As Double

    Private mNodeLayer As Integer
    Private mNodeType As Integer
    Private mNodeKey As Integer
    Private mTargetValue As Double
    Private mTargetDescription As String
    Private mOutputError As Double
    Private mActivation As Double

    Public mLinkList As ArrayList

    'Shared complete node list which helds all network nodes
    Public Shared CompleteNodeList As New ArrayList

    ''' <summary>
    ''' Takes the next key from nID and gives the node one link, with a random weight, per node of
    ''' the layer below. Input nodes pass 0 links.
    ''' </summary>
    Public Sub New(ByVal pNodeLayer As Integer, ByVal pNodeType As Integer, ByVal pLinkCount As Integer)
        GL = New Globalizer
        mNodeLayer = pNodeLayer
        mNodeType = pNodeType
        ' The key is read before nID is increased, so the first node built gets 0, the next 1, and
        ' so on.
        mNodeKey = nID
        nID += 1
        mTargetDescription = ""
        ' Each new LK draws its own random weight; a pLinkCount of 0 leaves the list empty.
        mLinkList = New ArrayList(pLinkCount)
        For i As Integer = 0 To pLinkCount - 1
            mLinkList.Add(New LK)
        Next
    End Sub

    Public Function CompressLinkWeightList() As String
        Dim mLink As LK, mIndex As Integer

        Dim mLinkList As String = ""
        For mIndex = 0 To Me.mLinkList.Count - 1
            mLink = CType(Me.mLinkList(mIndex), LK)
            ' Invariant culture keeps '.' as the decimal mark, and every weight, the last
            ' included, ends in '/': weights 0.5 and -0.25 give "0.5/-0.25/".
            mLinkList += mLink.LinkWeight.ToString(System.Globalization.CultureInfo.InvariantCulture) + "/"
        Next

        Return mLinkList
    End Function

    Public Sub ExpandLinkWeightList(ByVal pLinkWeightList As String)
        Dim mLink As LK, mLW As String = ""
        Dim mLastIndex As Integer = -1, mNextIndex As Integer = 0

        ' An empty string leaves all current weights as they are.
        If pLinkWeightList.Length > 0 Then
            For mLWIndex As Integer = 0 To Me.mLinkList.Count - 1
                mLink = CType(Me.mLinkList(mLWIndex), LK)

                ' mLastIndex starts at -1 and then holds the last '/', so adding one moves to the
                ' next value; for "0.5/-0.25/" the first pass reads 0 to 3, "0.5", and the second
                ' 4 to 9, "-0.25".
                mLastIndex += 1
                mNextIndex = pLinkWeightList.IndexOf("/", mLastIndex)
                mLW = pLinkWeightList.Substring(mLastIndex, mNextIndex - mLastIndex)
                mLastIndex = mNextIndex
                ' Parsed with invariant culture to match the writer.
                mLink.LinkWeight = Me.GL.ConvertToDouble(mLW)
            Next
        End If
    End Sub

    Public Property OutputError() As Double
        Get
            Return mOutputError
        End Get
        Set(ByVal value As Double)
            mOutputError = value
        End Set
    End Property

    Public Property Activation() As Double
        Get
            Return mActivation
        End Get
        Set(ByVal value As Double)
            mActivation = value
        End Set
    End Property

    Public Property TargetValue() As Double
        Get
            Return mTargetValue
        End Get
        Set(ByVal value As Double)
            mTargetValue = value
        End Set
    End Property

    Public Property TargetDescription() As String
        Get
            Return mTargetDescription
        End Get
        Set(ByVal value As String)
            mTargetDescription = value
        End Set
    End Property

    Public Property NodeLayer() As Integer
        Get
            Return mNodeLayer
        End Get
        Set(ByVal value As Integer)
            mNodeLayer = value
        End Set
    End Property

    Public Property NodeType() As Integer
        Get
            Return mNodeType
        End Get
        Set(ByVal pValue As Integer)
            mNodeType = pValue
        End Set
    End Property

    Public Property NodeKey() As Integer
        Get
            Return mNodeKey
        End Get
        Set(ByVal value As Integer)
            mNodeKey = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only only as to the reference; callers can still add or change links in the returned
    ''' list.
    ''' </summary>
    Public ReadOnly Property LinkList() As ArrayList
        Get
            Return mLinkList
        End Get
    End Property
End Class
