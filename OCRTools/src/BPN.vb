Option Strict On

Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' The network's layout and statistics live in CR.SN, so the properties below read and write the
''' same object that SaveNetworkToBinaryFile serializes.
''' </summary>
Public NotInheritable Class BPN
    Inherits Network
    Private CR As New Cereal
    Private mExceptionFlag As Boolean


    ''' <summary>
    ''' pZ must equal the current day of the month times the month number, so the accepted value
    ''' changes every day. Any other value throws OCR_RegistrationException before anything is
    ''' loaded.
    ''' </summary>
    Public Sub New(ByVal pZ As Integer, _
                   ByVal pFileName As String)
        If pZ = Date.Now.Day * Date.Now.Month Then
            'continue
        Else
            Throw New OCR_RegistrationException(s.INVALIDKEY)
        End If
        ' INVALID is cleared first because BPN_Create, which the load calls, exits without
        ' building anything while it is set.
        INVALID = False
        ' The name is upper-cased before the comparison, so it can only match if s.SERIALEXT
        ' itself is upper case.
        If pFileName.ToUpper.EndsWith(s.SERIALEXT) Then
            LoadBinaryFileToNetwork(pFileName)
        Else
            Throw New Exception(s.NNFILEEXT & pFileName)
        End If
    End Sub

#Region "FUNCTIONS"

    Public Sub BPN_Create(ByVal pTotalInputNodes As Integer, _
                          ByVal pTotalHiddenLayers As Integer, _
                          ByVal pTotalHiddenNodesPerLayer As Integer, _
                          ByVal pTotalOutputNodes As Integer, _
                          ByVal pBiasValue As Double, _
                          ByVal pNetworkType As Integer)
        If INVALID Then Exit Sub

        Dim vNodeList As New ArrayList
        Dim i As Integer = 0
        Dim vLayerIndex As Integer = 0
        Dim vNodeIndex As Integer = 0
        Dim vFirstTime As Boolean = True
        'how many links in each hidden node
        Dim vHiddenLinks As Integer = 0
        'lemme keep count of the keys
        Dim vKey As Integer = 0

        mTotalInputNodes = pTotalInputNodes
        mTotalOutputNodes = pTotalOutputNodes
        mTotalHiddenLayers = pTotalHiddenLayers
        mTotalHiddenNodesPerLayer = pTotalHiddenNodesPerLayer
        mBiasValue = pBiasValue
        mNetworkType = pNetworkType

        'INIT
        ND.nID = 0

        'create input nodes
        For i = 0 To mTotalInputNodes - 1
            ' Input nodes get node type 1 and 0 as the third argument. Hidden nodes use type 2 and
            ' output nodes type 3.
            mInputNodeList.Add(New ND(vKey, 1, 0))
        Next

        'create one InputLayer(of nodes) into the LayerList 
        mLayerList.Add(New LY(vKey))
        ' Layer 0's node list is the mInputNodeList object itself, not a copy.
        CType(mLayerList.Item(vKey), LY).NodeList = mInputNodeList
        ' vKey always equals the index of the layer just added, which Item(vKey) relies on. This
        ' holds only if mLayerList is empty on entry.
        vKey += 1

        'create other hidden layers node into them HL
        For vLayerIndex = 0 To mTotalHiddenLayers - 1
            'add a layer
            mLayerList.Add(New LY(vKey))
            'build a Layer of nodes
            vNodeList = CType(mLayerList.Item(vKey), LY).NodeList
            'pTotal is how many nodes are there in the Previous Layer
            For vNodeIndex = 0 To mTotalHiddenNodesPerLayer - 1
                ' The first hidden layer passes the input count and later hidden layers pass the
                ' per-layer hidden count. With 100 inputs and 50 per layer, layer 1 nodes get 100
                ' and layer 2 nodes get 50.
                If vFirstTime Then
                    'set total nodes node in previous layer
                    vHiddenLinks = mTotalInputNodes
                Else
                    vHiddenLinks = mTotalHiddenNodesPerLayer
                End If
                vNodeList.Add(New ND(vKey, 2, vHiddenLinks))
            Next
            vFirstTime = False
            CType(mLayerList.Item(vKey), LY).NodeList = vNodeList
            vKey += 1
        Next

        '-----------------
        '  output layer
        '-----------------
        mLayerList.Add(New LY(vKey))
        'create output nodes, one for each possible char value
        For vNodeIndex = 0 To mTotalOutputNodes - 1
            ' Output nodes pass the per-layer hidden count as their third argument.
            mOutputNodeList.Add(New ND(vKey, 3, mTotalHiddenNodesPerLayer))
        Next
        CType(mLayerList.Item(vKey), LY).NodeList = mOutputNodeList

    End Sub

    ''' <summary>
    ''' Propagates inputpattern(not for training, but only real time query)
    ''' The results remain in the Network after this is called.
    ''' </summary>
    Public Sub ForwardPropagateInputPattern()
        Dim pLayerCur As LY
        Dim pLayerCurNodeList As ArrayList
        Dim pLayerPrev As LY
        Dim pLayerPrevNodeList As ArrayList
        Dim pLinkList As ArrayList
        Dim pNodeCur As ND
        Dim pNodePrev As ND
        Dim pLink As LK
        'max links in layer type
        Dim vTotalLayers As Integer = mLayerList.Count
        Dim vTotalUnits As Integer = 0
        Dim vTotalLinks As Integer = 0
        Dim vLayerIndex As Integer = 0
        Dim vNodeIndex As Integer = 0
        Dim vLinkIndex As Integer = 0
        Dim vSum As Double = 0

        'WALK THRU EACH LAYER
        vLayerIndex = 1 'forget the InputLayer it does not have any activation function
        ' Layers are visited in increasing order because each layer's sums use the values just
        ' computed for the layer below. Layer 0's values are used as they stand.
        While vLayerIndex < vTotalLayers 'skip InputLayer
            'CAREFULL HERE ...
            'we have to access a few steps behind
            pLayerPrev = CType(mLayerList(vLayerIndex - 1), LY)
            pLayerPrevNodeList = pLayerPrev.NodeList
            pLayerCur = CType(mLayerList(vLayerIndex), LY)
            pLayerCurNodeList = pLayerCur.NodeList

            'WALK THRU EACH NODE per LAYER
            'vTotalUnits is total NODE count of specific LAYER

            vTotalUnits = pLayerCurNodeList.Count
            vNodeIndex = 0
            While vNodeIndex < vTotalUnits
                'SUM = SUM(NINPUT(L-1,J) * WINPUT(L,I,J))
                pNodeCur = CType(pLayerCurNodeList(vNodeIndex), ND)
                pLinkList = pNodeCur.LinkList
                vTotalLinks = pLinkList.Count
                'walk thru each node's links
                vSum = 0
                vLinkIndex = 0

                ' sum = input01*wt1 + input02*wt2 + ... input..n*wt..n
                While vLinkIndex < vTotalLinks
                    'grab node value form output node in previous layer
                    pNodePrev = CType(pLayerPrevNodeList(vLinkIndex), ND)
                    'grab link
                    pLink = CType(pNodeCur.LinkList(vLinkIndex), LK)
                    'accumulate sum
                    vSum = vSum + (pNodePrev.NodeValue * pLink.LinkWeight)
                    vLinkIndex = vLinkIndex + 1
                End While
                ' NINPUT(L,I) = 1 / (1+E^(-1 * SUM)) sigmoid
                pNodeCur.NodeValue = 1 / (1 + (Exp(-1 * vSum)))
                vNodeIndex = vNodeIndex + 1
            End While 'NODE


            vLayerIndex = vLayerIndex + 1
        End While 'LAYER


    End Sub

    ''' <summary>
    ''' Backpropation is for training patterns, after ForwardPropagation returns answer-patterns(classifications)
    ''' it compares them to backpropagate error based on desired output-patterns(targets).
    ''' It does not propagate any kind of answers, but adjusts weights and errors in Network.
    ''' </summary>
    Public Sub BackPropagate()
        ' ForwardPropagateInputPattern must have run, and TargetValue must be set on every output
        ' node, before this is called.
        Dim pLayerCur As LY
        Dim pLayerCurNodeList As ArrayList
        Dim pLayerPrev As LY
        Dim pLayerPrevNodeList As ArrayList
        Dim pLinkList As ArrayList
        Dim pLink As LK
        Dim pNodeCur As ND
        Dim pNodePrev As ND
        Dim vDiff As Double = 0
        Dim vTemp As Double = 0
        Dim vLayerIndex As Integer = 0
        Dim vNodeIndex As Integer = 0
        Dim vLinkIndex As Integer = 0

        ' mNetworkError is reset on each call, but mTotalNetworkError is not reset here and keeps
        ' growing across calls.
        mNetworkError = 0.0

        'ERROR IN OUTPUT LAYER
        For vNodeIndex = 0 To mOutputNodeList.Count - 1
            'ERROR(L,J) = (TARGET(K)-NOUTPUT(L,J)) * NOUTPUT(L,J) * (1-NOUTPUT(L,J))
            pNodeCur = CType(mOutputNodeList.Item(vNodeIndex), ND)

            vDiff = pNodeCur.TargetValue - pNodeCur.NodeValue
            ' For a target of 1 and an output of 0.8: 0.2 * 0.8 * 0.2 = 0.032.
            pNodeCur.OutputError = vDiff * pNodeCur.NodeValue * (1 - pNodeCur.NodeValue)
            ' Adds half the squared difference. A difference of 0.2 adds 0.02.
            mNetworkError = mNetworkError + (0.5 * (UT.Square(vDiff)))
            mTotalNetworkError = mTotalNetworkError + (0.5 * (UT.Square(vDiff)))

        Next

        'ERRORS IN HIDDEN LAYERS
        'start from "count-1" last layer, "- 1" is because we access L - 1 layer also
        For vLayerIndex = mLayerList.Count - 1 To 2 Step -1
            'CAREFULL HERE ...
            'actually we have to access a few steps behind
            pLayerPrev = CType(mLayerList(vLayerIndex - 1), LY)
            pLayerPrevNodeList = pLayerPrev.NodeList
            pLayerCur = CType(mLayerList(vLayerIndex), LY)
            pLayerCurNodeList = pLayerCur.NodeList

            For vNodeIndex = 0 To pLayerPrevNodeList.Count - 1
                'ERROR(L-1,J) = SUM(*ERROR(L,I)) * NOUTPUT(L-1,J) * (1-NOUTPUT(L-1,J))
                pNodePrev = CType(pLayerPrevNodeList(vNodeIndex), ND)
                'reset temp var as we go thru
                vTemp = 0
                ' derivative = n(1-n) where n = ND.NodeValue
                vDiff = pNodePrev.NodeValue * (1 - pNodePrev.NodeValue)

                'walk thru the nodes in Current Layer
                For vLinkIndex = 0 To pLayerCurNodeList.Count - 1
                    pNodeCur = CType(pLayerCurNodeList(vLinkIndex), ND)
                    'get link
                    pLink = CType(pNodeCur.LinkList(vNodeIndex), LK)
                    'accumalte sum of erros propagated from output layer
                    vTemp = vTemp + (pLink.LinkWeight * pNodeCur.OutputError)
                Next

                'finalize output error of node
                pNodePrev.OutputError = vDiff * vTemp
            Next
        Next

        'ADJUST WEIGHTS
        For vLayerIndex = mLayerList.Count - 1 To 1 Step -1
            pLayerPrev = CType(mLayerList(vLayerIndex - 1), LY)
            pLayerPrevNodeList = pLayerPrev.NodeList
            pLayerCur = CType(mLayerList(vLayerIndex), LY)
            pLayerCurNodeList = pLayerCur.NodeList

            For vNodeIndex = 0 To pLayerCurNodeList.Count - 1
                'WEIGHT(L,J,I) = WEIGHT(L,J,I) + LearnRate * ERROR(L,J) * NINPUT(L-1,J)
                pNodeCur = CType(pLayerCurNodeList(vNodeIndex), ND)
                pLinkList = pNodeCur.LinkList

                For vLinkIndex = 0 To pLinkList.Count - 1
                    pLink = CType(pLinkList(vLinkIndex), LK)
                    pNodePrev = CType(pLayerPrevNodeList(vLinkIndex), ND)
                    ' For a rate of 0.5, an error of 0.032 and an input value of 0.9, the weight
                    ' grows by 0.0144.
                    pLink.LinkWeight = pLink.LinkWeight + (mLearningRate * pNodeCur.OutputError * pNodePrev.NodeValue)

                Next
            Next

        Next

    End Sub

    Public Sub SaveNetworkToBinaryFile(ByVal pFileName As String)
        Try
            ' While INVALID is set, nothing is written and the file is left untouched.
            If INVALID Then Exit Sub
            Dim pLayerPrev As LY
            Dim pNodePrev As ND
            Dim pLayerPrevNodeList As New ArrayList

            'SET THE NETWORK
            CR.SN.TotalInputNodes = mTotalInputNodes
            CR.SN.TotalHiddenLayers = mTotalHiddenLayers
            CR.SN.TotalHiddenNodesPerLayer = mTotalHiddenNodesPerLayer
            CR.SN.TotalOutputNodes = mTotalOutputNodes
            CR.SN.BiasValue = mBiasValue
            ' Stored as CaseType. LoadBinaryFileToNetwork converts it back to an Integer network
            ' type.
            CR.SN.Network_CaseType = CType(NetworkType, CaseType)

            'create a node list for serialized nodes
            CR.CreateNodeList()

            Dim vTotalNodesInLayer As Integer = 0
            Dim vTotalWeights As Integer = 0

            ' Nodes are added layer by layer in mLayerList order. LoadBinaryFileToNetwork depends
            ' on this order.
            For i As Integer = 0 To mLayerList.Count - 1
                pLayerPrev = CType(mLayerList(i), LY)
                pLayerPrevNodeList = pLayerPrev.NodeList

                vTotalNodesInLayer = pLayerPrevNodeList.Count
                For j As Integer = 0 To vTotalNodesInLayer - 1
                    pNodePrev = CType(pLayerPrevNodeList(j), ND)
                    vTotalWeights = pNodePrev.LinkList.Count
                    ' A new array is made for each node because AddNode keeps the reference. A
                    ' node with no links gets an upper bound of -1, which makes an empty array.
                    Dim vWeightArray((vTotalWeights - 1)) As Double
                    For iw As Integer = 0 To vTotalWeights - 1
                        Dim pLink As LK = CType(pNodePrev.LinkList(iw), LK)
                        vWeightArray(iw) = pLink.LinkWeight
                    Next
                    'node/nodedkey/nodetype/weights
                    CR.AddNode(pNodePrev.NodeKey, pNodePrev.NodeType, vWeightArray)


                Next

            Next

            CR.SerializeNodes(pFileName)

        Catch e As OCR_RegistrationException
            ' Only OCR_RegistrationException is rewrapped. File and serialization errors reach the
            ' caller unchanged.
            Throw New Exception(s.ERRWRITINGNN & pFileName & " " & e.Message)
        End Try

    End Sub

    Public Sub LoadBinaryFileToNetwork(ByVal pFileName As String)
        Try
            Dim pNodeList As New ArrayList
            'prepare to loop thru all layers and nodes
            Dim pLayerPrev As LY
            Dim pNodePrev As ND

            'let's get the saved serialized nodes into CR
            CR.DeSerializeNodes(pFileName)

            'load inputs into network
            Dim TotalInputNodes As Integer = CR.SN.TotalInputNodes
            Dim TotalHiddenLayers As Integer = CR.SN.TotalHiddenLayers
            Dim TotalHiddenNodesPerLayer As Integer = CR.SN.TotalHiddenNodesPerLayer
            Dim TotalOutputNodes As Integer = CR.SN.TotalOutputNodes
            Dim BiasValue As Double = CR.SN.BiasValue
            Dim NetworkType As Integer = CType(CR.SN.Network_CaseType, Integer)

            'helper vars
            Dim vTotalNodesInLayer As Integer = 0
            Dim vNodeKey As Integer = 0
            Dim vNodeType As Integer = 0
            Dim vTotalWeights As Integer = 0
            Dim vWeights(0) As Double
            Dim vNodeIndex As Integer = 0

            'create the BP backprop network
            BPN_Create(TotalInputNodes, _
                       TotalHiddenLayers, _
                       TotalHiddenNodesPerLayer, _
                       TotalOutputNodes, _
                       BiasValue, _
                       NetworkType)

            'walk thru layers
            For i As Integer = 0 To mLayerList.Count - 1
                'getnodes of  layer
                pLayerPrev = CType(mLayerList(i), LY)
                pNodeList = pLayerPrev.NodeList
                'walk thru nodes
                vTotalNodesInLayer = pNodeList.Count
                For j As Integer = 0 To vTotalNodesInLayer - 1
                    pNodePrev = CType(pNodeList(j), ND)
                    'get the network´s node value
                    CR.GetNode(vNodeIndex, vNodeKey, vNodeType, vWeights)

                    'load into network nodes
                    pNodePrev.NodeKey = vNodeKey
                    pNodePrev.NodeType = vNodeType

                    'load weights into node´s links
                    vTotalWeights = vWeights.Length
                    ' The saved array sets how many links are written. A saved array longer than
                    ' the node's LinkList makes the indexing throw.
                    For i2 As Integer = 0 To vTotalWeights - 1
                        Dim pLink As LK = CType(pNodePrev.LinkList(i2), LK)
                        pLink.LinkWeight = vWeights(i2)
                    Next
                    vNodeIndex += 1
                Next
            Next

        Catch e As OCR_RegistrationException
            Throw New Exception(s.ERRLOADINGNN & pFileName)
        End Try

    End Sub

    ''' <summary>
    ''' pStartIndex must point at a "/" that opens a field. The text up to the next "/" is returned
    ''' and pStartIndex is left on that "/". For "/12/5/" starting at 0, the first call returns "12"
    ''' with pStartIndex 3, and the next returns "5" with pStartIndex 5.
    ''' </summary>
    Public Function GetNetworkParameter(ByRef pStartIndex As Integer, ByVal pRecord As String) As String
        Dim pParameter As String = ""
        Dim vEndIndex As Integer = 0

        pStartIndex = pStartIndex + 1
        ' If no "/" follows, IndexOf returns -1 and Substring throws ArgumentOutOfRangeException.
        vEndIndex = pRecord.IndexOf("/", pStartIndex)
        pParameter = pRecord.Substring(pStartIndex, vEndIndex - pStartIndex)

        pStartIndex = vEndIndex

        Return pParameter
    End Function

#End Region

#Region "PROPERTIES"


    ''' <summary>
    ''' These properties pass straight through to CR.SN. Their values are written by the next
    ''' SaveNetworkToBinaryFile and replaced by the next load.
    ''' </summary>
    Public Property Network_Name() As String
        Get
            Return CR.SN.Network_Name
        End Get
        Set(ByVal Value As String)
            CR.SN.Network_Name = Value
        End Set
    End Property


    Public Property Network_Description() As String
        Get
            Return CR.SN.Network_Description
        End Get
        Set(ByVal Value As String)
            CR.SN.Network_Description = Value
        End Set
    End Property


    Public Property Network_LanguageType() As LanguageType
        Get
            Return CR.SN.Network_LanguageType
        End Get
        Set(ByVal Value As LanguageType)
            CR.SN.Network_LanguageType = Value
        End Set
    End Property


    Public Property Network_Notes() As String
        Get
            Return CR.SN.Network_Notes
        End Get
        Set(ByVal Value As String)
            CR.SN.Network_Notes = Value
        End Set
    End Property


    Public Property Network_LearningRate() As Double
        Get
            Return CR.SN.LearningRate
        End Get
        Set(ByVal Value As Double)
            CR.SN.LearningRate = Value
        End Set
    End Property


    Public Property Network_DateCreated() As Date
        Get
            Return CR.SN.DateCreated
        End Get
        Set(ByVal Value As Date)
            CR.SN.DateCreated = Value
        End Set
    End Property


    Public Property Network_DateModified() As Date
        Get
            Return CR.SN.DateModified
        End Get
        Set(ByVal Value As Date)
            CR.SN.DateModified = Value
        End Set
    End Property


    Public Property Network_TotalSamples() As Integer
        Get
            Return CR.SN.TotalSamples
        End Get
        Set(ByVal Value As Integer)
            CR.SN.TotalSamples = Value
        End Set
    End Property


    Public Property Network_TotalSamplesUnique() As Integer
        Get
            Return CR.SN.TotalSamplesUnique
        End Get
        Set(ByVal Value As Integer)
            CR.SN.TotalSamplesUnique = Value
        End Set
    End Property


    Public Property Network_TotalErrors() As Integer
        Get
            Return CR.SN.TotalErrors
        End Get
        Set(ByVal Value As Integer)
            CR.SN.TotalErrors = Value
        End Set
    End Property


    Public Property Network_TotalNetworkErrors() As Integer
        Get
            Return CR.SN.TotalNetworkErrors
        End Get
        Set(ByVal Value As Integer)
            CR.SN.TotalNetworkErrors = Value
        End Set
    End Property


    Public Property Network_PreviousTotalErrors() As Integer
        Get
            Return CR.SN.PreviousTotalErrors
        End Get
        Set(ByVal Value As Integer)
            CR.SN.PreviousTotalErrors = Value
        End Set
    End Property


    Public Property Network_PreviousTotalNetworkErrors() As Integer
        Get
            Return CR.SN.PreviousTotalNetworkErrors
        End Get
        Set(ByVal Value As Integer)
            CR.SN.PreviousTotalNetworkErrors = Value
        End Set
    End Property


    Public Property Network_LastIteration() As Integer
        Get
            Return CR.SN.LastIteration
        End Get
        Set(ByVal Value As Integer)
            CR.SN.LastIteration = Value
        End Set
    End Property


    Public Property Network_IterationStart() As Date
        Get
            Return CR.SN.IterationStart
        End Get
        Set(ByVal Value As Date)
            CR.SN.IterationStart = Value
        End Set
    End Property


    Public Property Network_IterationStop() As Date
        Get
            Return CR.SN.IterationStop
        End Get
        Set(ByVal Value As Date)
            CR.SN.IterationStop = Value
        End Set
    End Property

    Public Property ExceptionFlag() As Boolean
        Get
            Return mExceptionFlag
        End Get
        Set(ByVal Value As Boolean)
            mExceptionFlag = Value
        End Set
    End Property

#End Region

End Class 'BPN
