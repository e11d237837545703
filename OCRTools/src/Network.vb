''' <summary>
''' Holds a layered network's node lists, settings and error totals, and gives callers ways to load
''' inputs, set one-hot output targets, read and rank outputs, and save the weights as XML. Inputs
''' come either from a character string or from a byte array read one bit per input node, most
''' significant bit first. Output ranking is done in rounds: GetWinnerQualify picks the best output
''' whose description is blank, SetWinnerDisqualify marks it "X", and InitializeNetworkDescriptions
''' clears the marks before the next round. SaveNetworkToXMLFilex writes a single DataTable whose
''' first row describes the layout and whose other rows hold one node each from the layer list.
''' </summary>
Public Class Network

    ''' <summary>
    ''' Node type codes; the header row written by SaveNetworkToXMLFilex uses -1 for its node type,
    ''' outside this 1 to 5 range.
    ''' </summary>
    Public Const INPUT_NODE_TYPE As Integer = 1
    Public Const LAYER_NODE_TYPE As Integer = 2
    Public Const OUTPUT_NODE_TYPE As Integer = 3
    Public Const TARGET_NODE_TYPE As Integer = 4
    Public Const BIAS_NODE_TYPE As Integer = 5

    Protected INVALID As Boolean
    Protected mNetworkType As Integer
    ''' <summary>
    ''' The four counts and mBiasValue are written, in that order with mNetworkType, into the
    ''' slash-separated declaration stored in the saved header row.
    ''' </summary>
    Protected mTotalInputNodes As Integer
    Protected mTotalOutputNodes As Integer
    Protected mTotalHiddenLayers As Integer
    Protected mTotalHiddenNodesPerLayer As Integer
    Protected mBiasValue As Double
    Protected mNetworkTableName As String
    Protected mSampleTableName As String
    Protected mInputNodeList As ArrayList
    Protected mLayerList As ArrayList
    Protected mOutputNodeList As ArrayList
    Protected mSampleList As ArrayList
    'the smaller the learning rate, the slower the learning phase
    Protected mLearningRate As Double
    'the error threshhold tells us when to stop adjusting weights
    Protected mErrorThreshHold As Double
    Protected UT As Utilities
    'The following are used to calculate average error for the
    'entire network, not just for each output node in the 
    'output layer.  All error values are collected into a total
    'error value, and then averaged.  This gives a good overall
    'network average.
    Protected mNetworkError As Double
    Protected mTotalNetworkError As Double
    Private mORGate As Byte()

    ''' <summary>
    ''' mORGate holds the bit masks most significant bit first, the packing Vector uses.
    ''' </summary>
    Public Sub New()
        mInputNodeList = New ArrayList
        mLayerList = New ArrayList
        mOutputNodeList = New ArrayList
        mSampleList = New ArrayList
        UT = New Utilities
        mORGate = New Byte() {&H80, &H40, &H20, &H10, &H8, &H4, &H2, &H1}
    End Sub

    ''' <summary>
    ''' Set DataColumn for DataTable
    ''' </summary>
    ''' <param name="pTableName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function SetDataColumnNames(ByVal pTableName As String) As DataColumn()
        ' VB array bounds are inclusive, so DC(7) gives eight columns, indexes 0 to 7.
        Dim DC(7) As DataColumn

        DC(0) = New DataColumn(NetworkColumns.TableIdColumn, GetType(Integer))
        DC(1) = New DataColumn(NetworkColumns.NodeIdColumn, GetType(Integer))
        DC(2) = New DataColumn(NetworkColumns.NodeTypeColumn, GetType(Integer))
        DC(3) = New DataColumn(NetworkColumns.KeyColumn, GetType(Integer))
        DC(4) = New DataColumn(NetworkColumns.ValueColumn, GetType(Double))
        DC(5) = New DataColumn(NetworkColumns.LayerColumn, GetType(Integer))
        DC(6) = New DataColumn(NetworkColumns.NodeColumn, GetType(Integer))
        DC(7) = New DataColumn(NetworkColumns.DescriptionColumn, GetType(String))

        Return DC
    End Function

    ''' <summary>
    ''' Creates and Saves Network to a XML File
    ''' </summary>
    ''' <param name="pFileName">File name for the pile will be saved</param>
    ''' <remarks></remarks>
    Public Sub SaveNetworkToXMLFilex(ByVal pFileName As String)
        'Invalid Network
        If INVALID Then
            ' Nothing is written and no file is created or changed while the network is flagged
            ' INVALID.
            Exit Sub
        End If

        Dim NetworkDeclaration As String = "" 'Used to save the network requirements
        Dim LY As LY
        Dim NL As New ArrayList 'Used to Save all nodes in one layer
        Dim ND As ND
        Dim aDataRow As DataRow
        Dim MasterDataTable As DataTable = New DataTable(Me.mNetworkTableName)
        Dim aDataColumn() As DataColumn = Me.SetDataColumnNames(Me.mNetworkTableName)

        'Add Network Table Structure
        MasterDataTable.Columns.AddRange(aDataColumn)

        'Now add the first row of data for the network table
        aDataRow = MasterDataTable.NewRow
        ' The -1 key and -1 node type mark this first row as the header, not a node row.
        aDataRow(NetworkColumns.HeaderKeyColumn) = -1 'Key
        aDataRow(NetworkColumns.HeaderNodeTypeColumn) = -1 'Node Type
        Dim MasterLayer As Integer
        Dim MasterNode As Integer
        Dim DS As DataSet
        ' For example, 64 inputs, 1 hidden layer, 20 nodes per layer, 10 outputs, bias 1 and type
        ' 2 give "64/1/20/10/1/2/", with a trailing slash after the last field.
        NetworkDeclaration = Me.mTotalInputNodes & _
        "/" & Me.mTotalHiddenLayers & _
        "/" & Me.mTotalHiddenNodesPerLayer & _
        "/" & Me.mTotalOutputNodes & _
        "/" & Me.mBiasValue & _
        "/" & Me.mNetworkType & _
        "/"
        aDataRow(NetworkColumns.HeaderDeclarationColumn) = NetworkDeclaration
        MasterDataTable.Rows.Add(aDataRow)

        'Now save all hidden layer knowledge
        For MasterLayer = 0 To Me.mLayerList.Count - 1

            'Get a single hidden layer
            LY = CType(Me.mLayerList(MasterLayer), LY)

            'Get each specific node stored in the layer
            NL = LY.NodeList

            ' Only nodes reached through mLayerList get a row; mInputNodeList and mOutputNodeList
            ' are not walked here.
            For MasterNode = 0 To NL.Count - 1

                'Get a single node from the layer node's array list
                ND = CType(NL(MasterNode), ND)

                'Now start adding data to the Data control table
                aDataRow = MasterDataTable.NewRow
                aDataRow(NetworkColumns.RowNodeTypeColumn) = ND.NodeType
                aDataRow(NetworkColumns.RowNodeKeyColumn) = ND.NodeKey
                ' Each node's link weights go into one column as the single value its
                ' CompressLinkWeightList returns.
                aDataRow(NetworkColumns.RowWeightsColumn) = ND.CompressLinkWeightList()
                MasterDataTable.Rows.Add(aDataRow)
            Next MasterNode
        Next MasterLayer

        'Now Save Networks to files
        DS = New DataSet(Me.mNetworkTableName)
        DS.Tables.Add(MasterDataTable)
        ' The DataSet is named after the network table, so the XML root element carries that name.
        DS.WriteXml(pFileName)

    End Sub

    Public Sub InputOneBitPatternToNetwork(ByVal pBitmap As String)
        Dim ND As ND
        Dim MasterInput As Integer = 0
        ' Character i sets input node i: "0" gives 0.0 and any other character gives 1.0, so "101"
        ' gives 1, 0, 1; pBitmap needs at least mTotalInputNodes characters or Substring throws.
        For MasterInput = 0 To Me.mTotalInputNodes - 1
            ND = CType(Me.mInputNodeList(MasterInput), ND)
            If pBitmap.Substring(MasterInput, 1) = "0" Then
                ND.NodeValue = 0.0
            Else
                ND.NodeValue = 1.0
            End If
        Next MasterInput
    End Sub

    Public Sub InputOneBitPatternToNetwork(ByVal pHashCode As Byte())
        Dim I1 As Integer = 0
        Dim I2 As Integer = 0
        Dim Count As Integer = pHashCode.Length
        Dim ND As ND
        Dim MasterInput As Integer = 0
        For MasterInput = 0 To Me.mTotalInputNodes - 1
            ND = CType(Me.mInputNodeList(MasterInput), ND)
            ' Input i reads bit i Mod 8 of byte i \ 8, most significant bit first; for input 10
            ' that is byte 1 with mask &H20, so a byte of &HA0 sets that node to 1.0. The array
            ' needs at least one byte per eight inputs, rounded up.
            I1 = MasterInput \ 8
            I2 = MasterInput Mod 8
            If (pHashCode(I1) And mORGate(I2)) > 0 Then
                ND.NodeValue = 1.0
            Else
                ND.NodeValue = 0.0
            End If
        Next MasterInput
    End Sub

    Public Sub SetNetworkInputValue(ByVal pIndex As Integer, ByVal pValue As Double)
        Dim ND As ND
        ND = CType(mInputNodeList(pIndex), ND)
        ND.NodeValue = pValue
    End Sub

    Public Sub SetNetworkOutputValue(ByVal pIndex As Integer, ByVal pValue As Double)
        Dim ND As ND
        ND = CType(Me.mOutputNodeList(pIndex), ND)
        ND.NodeValue = pValue
    End Sub

    Public Sub SetNetworkOutputTargetValue(ByVal pIndex As Integer, ByVal pValue As Double)
        Dim ND As ND
        Dim MasterOutput As Integer = 0
        ' Every target is cleared first so that exactly one output carries a target; setting index
        ' 3 to 1 gives 0, 0, 0, 1, 0 and so on.
        For MasterOutput = 0 To Me.mTotalOutputNodes - 1
            ND = CType(Me.mOutputNodeList(MasterOutput), ND)
            If ND.TargetValue <> 0 Then
                ND.TargetValue = 0
            End If
        Next MasterOutput
        ND = CType(Me.mOutputNodeList(pIndex), ND)
        ND.TargetValue = pValue
    End Sub

    Public Sub SetNetworkOutputDescription(ByVal pIndex As Integer, ByVal pDescription As String)
        Dim ND As ND
        ND = CType(Me.mOutputNodeList(pIndex), ND)
        ND.TargetDescription = pDescription
    End Sub

    Public Sub SetWinnerDisqualify(ByVal pIndex As Integer)

        Dim ND As ND
        ND = CType(Me.mOutputNodeList(pIndex), ND)
        ' A non-blank description makes GetWinnerQualify skip this output until
        ' InitializeNetworkDescriptions clears it.
        ND.TargetDescription = "X"

    End Sub

    Public Sub InitializeNetworkDescriptions()
        Dim ND As ND
        Dim MasterOutput As Integer = 0
        ' This read of item 0 is overwritten by the loop, but it still throws if there are no
        ' output nodes.
        ND = CType(Me.mOutputNodeList(0), ND)
        For MasterOutput = 0 To Me.mTotalOutputNodes - 1
            ND = CType(Me.mOutputNodeList(MasterOutput), ND)
            If ND.TargetDescription.Trim.Length > 0 Then
                ND.TargetDescription = ""
            End If
        Next MasterOutput
    End Sub

    Public Function GetNetworkOutputWithHighestValue() As Integer
        Dim ND As ND
        ' The search starts from node 0's value and uses a strict greater-than, so on a tie the
        ' lowest index wins; values 0.2, 0.9, 0.9 return 1.
        ND = CType(Me.mOutputNodeList(0), ND)
        Dim WinnerIndex As Integer = 0
        Dim WinnerValue As Double = ND.NodeValue
        Dim MasterOutput As Integer = 0
        MasterOutput = 0
        Do Until MasterOutput >= mOutputNodeList.Count
            ND = CType(Me.mOutputNodeList(MasterOutput), ND)
            If ND.NodeValue > WinnerValue Then
                WinnerIndex = MasterOutput
                WinnerValue = ND.NodeValue
            End If
            MasterOutput += 1
        Loop
        Return WinnerIndex
    End Function

    Public Function GetWinnerQualify(ByRef pNodeValue As Double) As Integer
        Dim ND As ND
        ND = CType(Me.mOutputNodeList(0), ND)
        ' Starting at -1 means that when every output is marked, or every value is -1 or less,
        ' both the returned index and pNodeValue come back as -1.
        Dim WinnerIndex As Integer = -1
        Dim WinnerValue As Double = -1
        Dim MasterOutput As Integer = 0
        For MasterOutput = 0 To Me.mTotalOutputNodes - 1
            ND = CType(Me.mOutputNodeList(MasterOutput), ND)
            ' Calling this, disqualifying the returned index and calling again yields the
            ' runner-up, so repeated rounds rank outputs from best down.
            If ND.NodeValue > WinnerValue AndAlso ND.TargetDescription.Trim.Length = 0 Then
                WinnerIndex = MasterOutput
                WinnerValue = ND.NodeValue
            End If
        Next
        pNodeValue = WinnerValue
        Return WinnerIndex
    End Function

    Public Function GetNetworkOutputWithHighestValueValue() As Double
        Dim ND As ND
        ND = CType(Me.mOutputNodeList(0), ND)
        ' Unlike GetNetworkOutputWithHighestValue, the search starts at 0 rather than node 0's
        ' value, so if every output is 0 or below the result is 0.
        Dim WinnerValue As Double = 0
        Dim MasterOutput As Integer = 0
        MasterOutput = 0
        Do Until MasterOutput >= Me.mTotalOutputNodes
            ND = CType(Me.mOutputNodeList(MasterOutput), ND)
            If ND.NodeValue > WinnerValue Then
                WinnerValue = ND.NodeValue
            End If
            MasterOutput += 1
        Loop
        Return WinnerValue
    End Function

    Public Function GetNetworkOutputValue(ByVal pIndex As Integer) As Double
        Dim ND As ND
        ND = CType(Me.mOutputNodeList(pIndex), ND)
        Return ND.NodeValue
    End Function

    Public Function GetNetworkOutputDescription(ByVal pIndex As Integer) As String
        Dim OUT As ND
        OUT = CType(Me.mOutputNodeList(pIndex), ND)
        Return OUT.TargetDescription
    End Function

    Public Sub DumpOutputValues()
        Dim MasterOutput As Integer
        Dim ND As ND
        Dim S As String = ""
        For MasterOutput = 0 To Me.mOutputNodeList.Count - 1
            ND = CType(Me.mOutputNodeList(MasterOutput), ND)
            ' Each line reads index:value rounded to five places, so output 2 holding 0.1234567
            ' prints "2:0.12346"; a blank line ends the dump.
            S = MasterOutput.ToString & ":" & Convert.ToString(Math.Round(ND.NodeValue, 5))
            Console.WriteLine(S)
        Next MasterOutput
        Console.WriteLine("")
    End Sub

    #Region "Public Property"

    ''' <summary>
    ''' Read-only here; mNetworkError is only read in this class, never assigned.
    ''' </summary>
    Public ReadOnly Property NetworkError() As Double
        Get
            Return Me.mNetworkError
        End Get
    End Property

    ''' <summary>
    ''' Writable so a caller can reset the running total, for example to 0, before gathering error
    ''' over a new set of samples.
    ''' </summary>
    Public Property TotalNetworkError() As Double
        Get
            Return Me.mTotalNetworkError
        End Get
        Set(ByVal Value As Double)
            Me.mTotalNetworkError = Value
        End Set
    End Property

    Public Property BiasValue() As Double
        Get
            Return Me.mBiasValue
        End Get
        Set(ByVal Value As Double)
            Me.mBiasValue = Value
        End Set
    End Property

    Public Property ErrorThreshHold() As Double
        Get
            Return mErrorThreshHold
        End Get
        Set(ByVal Value As Double)
            mErrorThreshHold = Value
        End Set
    End Property

    Public Property LearningRate() As Double
        Get
            Return Me.mLearningRate
        End Get
        Set(ByVal Value As Double)
            Me.mLearningRate = Value
        End Set
    End Property

    Public Property NetworkType() As Integer
        Get
            Return Me.mNetworkType
        End Get
        Set(ByVal Value As Integer)
            Me.mNetworkType = Value
        End Set
    End Property

    Public ReadOnly Property TotalInputNodes() As Integer
        Get
            Return Me.mTotalInputNodes
        End Get
    End Property

    Public ReadOnly Property TotalHiddenLayers() As Integer
        Get
            Return Me.mTotalHiddenLayers
        End Get
    End Property

    Public ReadOnly Property TotalHiddenNodesPerLayer() As Integer
        Get
            Return Me.mTotalHiddenNodesPerLayer
        End Get
    End Property

    Public ReadOnly Property TotalOutputNodes() As Integer
        Get
            Return Me.mTotalOutputNodes
        End Get
    End Property

    ''' <summary>
    ''' Returns the same ArrayList the class uses, not a copy, so changes made through it change the
    ''' network.
    ''' </summary>
    Protected ReadOnly Property LayerList() As ArrayList
        Get
            Return Me.mLayerList
        End Get
    End Property

    Protected ReadOnly Property InputNodeList() As ArrayList
        Get
            Return Me.mInputNodeList
        End Get
    End Property

    ''' <summary>
    ''' Public and live: callers get the list the ranking and target methods work on, so adding or
    ''' removing items changes what they see.
    ''' </summary>
    Public ReadOnly Property OutputNodeList() As ArrayList
        Get
            Return Me.mOutputNodeList
        End Get
    End Property

#End Region

End Class
