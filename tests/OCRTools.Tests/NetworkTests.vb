Public Class NetworkTests

    ' The value every caller of BPN passes.
    Private Shared ReadOnly Z As Integer = Date.Now.Day * Date.Now.Month

    ' Writes a network layout through Cereal; the nodes carry no weights, so BPN keeps the random
    ' weights its links start with.
    Private Shared Function NewNetworkFile(ByVal pInputs As Integer, ByVal pHidden As Integer, ByVal pOutputs As Integer) As String
        Dim lFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & s_SERIALEXT)
        Dim CR As New Cereal
        CR.SN = New Cereal.SerialNetwork With {.TotalInputNodes = pInputs, .TotalHiddenLayers = 1,
            .TotalHiddenNodesPerLayer = pHidden, .TotalOutputNodes = pOutputs, .Nodes = New ArrayList}
        For i As Integer = 0 To pInputs + pHidden + pOutputs - 1
            CR.AddNode(i, 0, New Double() {})
        Next
        CR.SerializeNodes(lFile)
        Return lFile
    End Function

    Private Const s_SERIALEXT As String = ".NN"

    Private Shared ReadOnly Patterns() As String = {"1000", "0100", "0010", "0001"}

    Private Shared Function Winners(ByVal NN As BPN) As Integer()
        Return Array.ConvertAll(Patterns, Function(p)
                                              NN.InputOneBitPatternToNetwork(p)
                                              NN.ForwardPropagateInputPattern()
                                              Return NN.GetNetworkOutputWithHighestValue()
                                          End Function)
    End Function

    <Fact>
    Public Sub LearnsPatternsAndReloadsWithTheSameOutput()
        Dim NN As New BPN(Z, NewNetworkFile(4, 6, 4))
        NN.LearningRate = 0.5
        For lEpoch As Integer = 1 To 2000
            For i As Integer = 0 To Patterns.Length - 1
                NN.InputOneBitPatternToNetwork(Patterns(i))
                NN.ForwardPropagateInputPattern()
                NN.SetNetworkOutputTargetValue(i, 1)
                NN.BackPropagate()
            Next
        Next
        Assert.Equal(New Integer() {0, 1, 2, 3}, Winners(NN))

        Dim lSaved As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & s_SERIALEXT)
        NN.SaveNetworkToBinaryFile(lSaved)
        Dim NN2 As New BPN(Z, lSaved)
        NN.InputOneBitPatternToNetwork("0010")
        NN.ForwardPropagateInputPattern()
        NN2.InputOneBitPatternToNetwork("0010")
        NN2.ForwardPropagateInputPattern()
        For i As Integer = 0 To 3
            Assert.Equal(NN.GetNetworkOutputValue(i), NN2.GetNetworkOutputValue(i))
        Next
    End Sub

    <Fact>
    Public Sub BPNRefusesAWrongKeyAndAForeignFile()
        Dim lFile As String = NewNetworkFile(2, 2, 2)
        Assert.Throws(Of OCR_RegistrationException)(Function() New BPN(Z + 1, lFile))
        Assert.Throws(Of Exception)(Function() New BPN(Z, Path.ChangeExtension(lFile, ".txt")))

        ' A file holding any other type is refused by Cereal's binder.
        Dim lOther As String = Path.ChangeExtension(lFile, ".other" & s_SERIALEXT)
        Using lStream As New FileStream(lOther, FileMode.Create)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(lStream, New Hashtable)
        End Using
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() New BPN(Z, lOther))
    End Sub

    <Fact>
    Public Sub GetWinnerQualifySkipsDisqualifiedOutputs()
        Dim NN As New BPN(Z, NewNetworkFile(2, 2, 3))
        NN.SetNetworkOutputValue(0, 0.9)
        NN.SetNetworkOutputValue(1, 0.5)
        NN.SetNetworkOutputValue(2, 0.1)
        NN.SetWinnerDisqualify(0)
        Dim lValue As Double
        Assert.Equal(1, NN.GetWinnerQualify(lValue))
        Assert.Equal(0.5, lValue)
        NN.InitializeNetworkDescriptions()
        Assert.Equal(0, NN.GetWinnerQualify(lValue))
    End Sub

    <Fact>
    Public Sub BackPropagateAddsEachOutputErrorOnceToTheTotal()
        Dim NN As New BPN(Z, NewNetworkFile(2, 2, 3))
        NN.InputOneBitPatternToNetwork("10")
        NN.ForwardPropagateInputPattern()
        NN.SetNetworkOutputTargetValue(0, 1)
        NN.BackPropagate()
        Assert.Equal(NN.NetworkError, NN.TotalNetworkError, 12)
    End Sub

    <Fact>
    Public Sub AMappingSavedAsOcrIsReadBackAndSearched()
        Dim MP As New Mapping
        MP.SetMapList(3)
        For i As Integer = 0 To 2
            CType(MP.MapList(i), MapItem).CodeValue = 65 + i
        Next
        Dim lFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".OCR")
        Dim MS As New MappingSerialize
        MS.SaveToFile(MP, lFile)
        Dim MP2 As Mapping = MS.ReadFromFile(lFile, OCRNetworkType.CombineAll)
        Assert.Equal(66, MP2.GetMapItem(66).CodeValue)
        Assert.Equal(67, MS.ReadFromFile(lFile).GetMapItem(67).CodeValue)
    End Sub

    <Fact>
    Public Sub AMappingFileHoldingAnotherTypeIsRefused()
        Dim MP As New Mapping
        MP.MapList.Add(New Version(1, 2))
        Dim lFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".OCR")
        Using lStream As New FileStream(lFile, FileMode.Create)
            Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(lStream, MP)
        End Using
        Assert.Throws(Of Exception)(Function() New MappingSerialize().ReadFromFile(lFile))
    End Sub

End Class
