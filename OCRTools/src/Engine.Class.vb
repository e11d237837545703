Public NotInheritable Class Engine

#Region " Private Members "

    Private mNN As BPN                                          'Neural-Network
    Private mMP As Mapping                                      'Map
    Private mMS As MappingSerialize                             'Mapping serialized
    Private mNetworkType As Integer                             'Network type: 0=Backpropagation
    Private mErrorNumber As Integer                             'Errors
    Private mErrorMessage As String                             'Error message returned
    Private mLength As Integer                                  'Ubication on file or map
    Private mTargetOutput As Integer                            'What character I have recognized
    Private mTargetResult As Double                             'I save the value because when I close the network, it's reload, moving all values
    Private mMapArray() As Integer
    Private mASCIIArray() As Integer
    Private mExceptionFlag As Boolean

#End Region

#Region " Constructors And Destructors "

    ''' <summary>
    ''' Loads the network and the character map file; the map keeps the items of the network's
    ''' case type, or all of them for a complete character-set network.
    ''' </summary>
    Public Sub New(ByVal pZ As Integer, ByVal pNetworkFile As String, ByVal pMapFile As String)
        mNN = New BPN(pZ, pNetworkFile)
        mNetworkType = mNN.NetworkType
        mMS = New MappingSerialize
        mMP = mMS.ReadFromFile(pMapFile, mNetworkType)
        SetMapArray()
    End Sub

    ''' <summary>
    ''' Loads the network and shares the map of the complete character-set network.
    ''' </summary>
    Public Sub New(ByVal pZ As Integer, ByVal pNetworkFile As String, ByVal pMapping As Mapping)
        mNN = New BPN(pZ, pNetworkFile)
        mNetworkType = mNN.NetworkType
        mMP = pMapping
        SetMapArray()
    End Sub

    ''' <summary>
    ''' mMapArray(output node) is the code of the map item that node stands for: the items of the
    ''' network's case type in map order.
    ''' </summary>
    Private Sub SetMapArray()
        Dim lCodes As New ArrayList
        For Each lItem As MapItem In mMP.MapList
            If mNetworkType = OCRNetworkType.CombineAll OrElse lItem.NetworkType = mNetworkType Then lCodes.Add(lItem.CodeValue)
        Next
        mLength = lCodes.Count
        mMapArray = CType(lCodes.ToArray(GetType(Integer)), Integer())
    End Sub


    Public Sub Dispose()



    End Sub

#End Region

#Region " Methods "

    Public Sub ClearExceptions()

        Dim n As ND

        For a As Integer = 0 To NN.TotalOutputNodes - 1
            n = CType(NN.OutputNodeList(a), ND)
            ' "E" marks an excluded output node. Only those descriptions are cleared, and other
            ' descriptions are kept.
            If n.TargetDescription = "E" Then
                n.TargetDescription = ""
            End If
        Next

        mExceptionFlag = False

    End Sub
    Public Sub SetException(ByVal pCodeValue As Integer)

        Dim n As ND
        Dim lMapItem As MapItem

        ' The flag is set before the lookup, so it stays True even if the lookup throws.
        mExceptionFlag = True

        lMapItem = GetMapItem(pCodeValue)

        If lMapItem.CodeValue <> pCodeValue Then
            Throw New ArgumentException("Code value not found in map: " & pCodeValue.ToString(), "pCodeValue")
        End If

        n = CType(NN.OutputNodeList(lMapItem.ID), ND)

        n.TargetDescription = "E"

    End Sub
    Public Sub CreateASCIIArray()

        Dim lMaxCount As Integer = 0

        'CALCULO QUE VALOR MAXIMO ES EL CODIGO
        For a As Integer = 0 To Me.mMP.MapList.Count - 1
            If CType(Me.mMP.MapList(a), MapItem).CodeValue > lMaxCount Then
                lMaxCount = CType(mMP.MapList(a), MapItem).CodeValue
            End If
        Next

        lMaxCount += 1
        ' Sized to the largest code plus one, so any code indexes directly; codes 65 and 97 give
        ' 98 slots. An empty map still gives one slot, and a negative code fails on the fill
        ' below.
        ReDim mASCIIArray(lMaxCount - 1)

        For a As Integer = 0 To lMaxCount - 1
            mASCIIArray(a) = 0
        Next

        ' Codes missing from the map read 0, the same as the first map entry. When a code appears
        ' twice, the later position wins.
        For a As Integer = 0 To mMP.MapList.Count - 1

            'ahora creo el array que necesitaré para verificar: (recordar que una vez que conforme la red, tengo que crear el mapeo de nuevo
            mASCIIArray(CType(mMP.MapList(a), MapItem).CodeValue) = a
        Next

    End Sub
    Public Function ToChar(ByVal pTargetOutput As Integer) As Char

        ' The mapped code must fit a Char (0 to 65535), or the conversion throws
        ' OverflowException.
        Return System.Convert.ToChar(mMapArray(pTargetOutput))

    End Function
    Public Function ToCode() As Integer

        ' Reads the node chosen by the last GetTargetValue call, and node 0 before any call.
        Return mMapArray(mTargetOutput)

    End Function
    Public Function GetResultFromIndex(ByVal pIndex As Integer) As Double

        Dim lValue As Double

        lValue = mNN.GetNetworkOutputValue(pIndex)

        Return lValue

    End Function

#End Region

#Region " Functions "

    Public Function GetMapItem(ByVal pCodeValue As Integer) As MapItem

        Dim lMapItem As MapItem

        ' Only the first mLength entries are searched. With no match, a new MapItem is returned
        ' rather than Nothing.
        For n As Integer = 0 To mLength - 1 'This is auxiliar boundaries more bigger

            lMapItem = CType(mMP.MapList.Item(n), MapItem)

            If lMapItem.CodeValue = pCodeValue Then
                Return lMapItem
            End If

        Next

        Return New MapItem()

    End Function
    Public Function GetTargetValue(ByRef pNodeValue As Double) As Integer

        'me devuelve sobre la capa de salida cual es el codigo ganador. Posterior me habilita el uso del mapeo con su correspondiente codigo ganador
        Me.mTargetOutput = mNN.GetWinnerQualify(pNodeValue)
        ' Stored so the overload without arguments can qualify the winner again with this value
        ' rather than a fresh one.
        Me.mTargetResult = pNodeValue

        Return Me.mTargetOutput

    End Function
    Public Function GetTargetValue() As Integer

        'me devuelve sobre la capa de salida cual es el codigo ganador. Posterior me habilita el uso del mapeo con su correspondiente codigo ganador
        Me.mTargetOutput = mNN.GetWinnerQualify(Me.mTargetResult)

        Return Me.mTargetOutput

    End Function
    Public Function GetResultFromCode(ByVal pCodeValue As Integer) As Double
        'me devuelve el valor que resulto de la propagacion, dado un código
        'Way to obtain, excited output neurons
        Dim lValue As Double = 0.0

        ' The first matching position wins, and an unmapped code yields 0.0.
        For u As Integer = 0 To mLength - 1
            If mMapArray(u) = pCodeValue Then
                Return mNN.GetNetworkOutputValue(u)
            End If
        Next

        Return lValue

    End Function

#End Region

#Region " Properties "

    Public ReadOnly Property MP() As Mapping
        Get
            Return Me.mMP
        End Get
    End Property

    Public ReadOnly Property NN() As BPN
        Get
            Return Me.mNN
        End Get
    End Property

    Public ReadOnly Property ErrorNumber() As Integer
        Get
            Return Me.mErrorNumber
        End Get
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.mErrorMessage
        End Get
    End Property
    Public ReadOnly Property NetworkType() As Integer
        Get
            Return Me.mNetworkType
        End Get
    End Property
    Public ReadOnly Property ASCIIArray() As Integer()
        Get
            Return Me.mASCIIArray
        End Get
    End Property
    Public Property ExceptionFlag() As Boolean
        Get
            Return Me.mExceptionFlag
        End Get
        Set(ByVal Value As Boolean)
            Me.mExceptionFlag = Value
        End Set
    End Property

#End Region

End Class
