' Turns a trained network into a file and back through one shared SerialNetwork held in SN. To
' save, a caller fills SN's size and metadata fields, calls CreateNodeList, calls AddNode once per
' node in layer order and then calls SerializeNodes. To load, DeSerializeNodes replaces SN with
' the file's contents, and GetNode then reads the nodes back by index in that same order.
' NodeBinder limits deserialization to the listed types.
Option Strict On

Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Public Class Cereal

    ''' <summary>
    ''' DeSerializeNodes replaces this whole object, so any metadata set before a load is discarded.
    ''' </summary>
    Public SN As SerialNetwork
    Private Node As SerialNode


    ''' <summary>
    ''' SN.Nodes will contain all the nodes of the NN
    ''' </summary>
    Public Sub CreateNodeList()
        ' Used only as the starting capacity. For example, 3 inputs, 2 hidden layers of 4 nodes
        ' and 2 outputs give 3 + 2*4 + 2 = 13.
        Dim vNodeCount As Integer = SN.TotalInputNodes + (SN.TotalHiddenLayers * SN.TotalHiddenNodesPerLayer) + SN.TotalOutputNodes
        ' Each save starts from an empty list, so nodes from an earlier save are never written
        ' again.
        If SN.Nodes IsNot Nothing Then SN.Nodes.Clear()
        SN.Nodes = New ArrayList(vNodeCount)
    End Sub

    ''' <summary>
    '''  Adds a node with appropriate parameters into the Nodes arraylist
    ''' </summary>
    Public Sub AddNode(ByVal pNodeKey As Integer, _
                       ByVal pNodeType As Integer, _
                       ByVal pWeights As Double())
        ' A new SerialNode is made on every call so that each list entry is a separate record; the
        ' Node field is only scratch space shared with GetNode.
        Node = New SerialNode
        Node.NodeKey = pNodeKey
        Node.NodeType = pNodeType
        Node.Weights = pWeights
        ' The order of the calls becomes the index that GetNode uses later, so saving and loading
        ' must walk layers and nodes in the same order.
        SN.Nodes.Add(Node)
    End Sub

    ''' <summary>
    ''' Gets Node in SN.Nodes at pIndex and returns
    ''' Node values in passsed byref parameters
    ''' </summary>
    Public Sub GetNode(ByVal pIndex As Integer, _
                       ByRef pNodeKey As Integer, _
                       ByRef pNodeType As Integer, _
                       ByRef pWeights As Double())
        ' pIndex must be below SN.Nodes.Count, or the ArrayList throws. pWeights receives the same
        ' array object that is stored in the node, not a copy.
        Node = CType(SN.Nodes(pIndex), SerialNode)
        pNodeKey = Node.NodeKey
        pNodeType = Node.NodeType
        pWeights = Node.Weights
    End Sub

    '**********************************************************************
    ' Serialization process will put SN into fileName
    '**********************************************************************
    ''' <summary>
    ''' Serialize SN into a file
    ''' </summary>
    Public Sub SerializeNodes(ByVal pFileName As String)
        ' FileMode.Create overwrites an existing file of the same name.
        Dim vStream As Stream = New FileStream(pFileName, FileMode.Create)
        Try
            Dim vFormat As IFormatter = New BinaryFormatter
            vFormat.Serialize(vStream, SN)
        Finally
            vStream.Close()
        End Try
    End Sub

    '*********************************************
    ' Deserialization will extract SN from fileName
    '*********************************************
    ''' <summary>
    ''' Deserializes SN from pFileName
    ''' </summary>
    Public Sub DeSerializeNodes(ByVal pFileName As String)
        ' FileMode.Open throws if the file does not exist.
        Dim vStream As Stream = New FileStream(pFileName, FileMode.Open)
        Try
            Dim vFormat As IFormatter = New BinaryFormatter
            ' The formatter asks this binder about every type name it finds in the stream before
            ' it creates anything.
            vFormat.Binder = New NodeBinder
            SN = CType(vFormat.Deserialize(vStream), SerialNetwork)
        Finally
            vStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Only lets the types of a network file be read back
    ''' </summary>
    Private NotInheritable Class NodeBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim vAllowed As Type() = {GetType(SerialNetwork), GetType(SerialNode), GetType(ArrayList), _
                                      GetType(LanguageType), GetType(CaseType)}
            For Each vType As Type In vAllowed
                ' Only the full type name is compared; assemblyName is ignored.
                If vType.FullName = typeName Then Return vType
            Next
            Throw New SerializationException("Unexpected type in network file: " & typeName)
        End Function
    End Class

#Region "SERIALIZABLE CLASSES"
    <Serializable()> Public Class SerialNetwork
        Public Network_Name As String
        Public Network_Description As String
        Public Network_Notes As String
        Public Network_LanguageType As LanguageType
        Public Network_CaseType As CaseType
        Public TotalInputNodes As Integer
        Public TotalHiddenLayers As Integer
        Public TotalHiddenNodesPerLayer As Integer
        Public TotalOutputNodes As Integer
        Public BiasValue As Double
        Public LearningRate As Double
        Public DateCreated As Date
        Public DateModified As Date
        Public TotalSamples As Integer
        Public TotalSamplesUnique As Integer
        Public TotalErrors As Integer
        Public TotalNetworkErrors As Integer
        Public PreviousTotalErrors As Integer
        Public PreviousTotalNetworkErrors As Integer
        Public LastIteration As Integer
        Public IterationStart As Date
        Public IterationStop As Date
        Public Nodes As ArrayList
    End Class

    <Serializable()> Public Class SerialNode
        Public NodeType As Integer
        Public NodeKey As Integer
        Public Weights As Double()
    End Class
#End Region

End Class 'CEREAL
