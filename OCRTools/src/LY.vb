''' <summary>
''' Keeps a layer's number and its node list, which starts empty; NodeList returns or replaces that
''' same list object.
''' </summary>
Public Class LY

    Private mLayerNumber As Integer
    Private mNodeList As ArrayList

    Public Sub New(ByVal pLayerNumber As Integer)
        mLayerNumber = pLayerNumber
        mNodeList = New ArrayList
    End Sub

    Public Property NodeList() As ArrayList
        Get
            Return mNodeList
        End Get
        Set(ByVal value As ArrayList)
            mNodeList = value
        End Set
    End Property

End Class
