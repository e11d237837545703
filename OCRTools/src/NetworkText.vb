''' <summary>
''' Texts of the network files. SERIALEXT is upper case because BPN compares it with the upper-cased
''' file name.
''' </summary>
Friend NotInheritable Class s
    Public Const SERIALEXT As String = ".NN"
    Public Const INVALIDKEY As String = "Invalid network key"
    Public Const NNFILEEXT As String = "A network file must end with " & SERIALEXT & ": "
    Public Const ERRWRITINGNN As String = "Error writing network file "
    Public Const ERRLOADINGNN As String = "Error loading network file "
End Class

''' <summary>
''' Columns of the network table written by Network.SaveNetworkToXMLFilex. The header row keeps the
''' layout declaration in the description column and the node rows keep their weights there.
''' </summary>
Public NotInheritable Class NetworkColumns
    Public Const TableIdColumn As String = "TableID"
    Public Const NodeIdColumn As String = "NodeID"
    Public Const NodeTypeColumn As String = "NodeType"
    Public Const KeyColumn As String = "Key"
    Public Const ValueColumn As String = "Value"
    Public Const LayerColumn As String = "Layer"
    Public Const NodeColumn As String = "Node"
    Public Const DescriptionColumn As String = "Description"

    Public Const HeaderKeyColumn As String = KeyColumn
    Public Const HeaderNodeTypeColumn As String = NodeTypeColumn
    Public Const HeaderDeclarationColumn As String = DescriptionColumn
    Public Const RowNodeTypeColumn As String = NodeTypeColumn
    Public Const RowNodeKeyColumn As String = KeyColumn
    Public Const RowWeightsColumn As String = DescriptionColumn
End Class
