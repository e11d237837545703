Public Class BarcodeTests

    ' A Code 93 row as the bar scan finds it, 3 pixels a module: quiet space, start, the characters,
    ' stop and termination bar. PreProcess drops the quiet space and the termination bar.
    Private Shared Function Read(ByVal pModules As String, ByVal pType As BarcodeTypes, ByRef pValue As String) As StatusCodeTypes
        Dim RS As RowStatisticBar = Row("0101011110" & pModules & "1010111101")
        Dim BC As Barcode = NewBarcode()
        Assert.True(BC.PreProcess(RS, pType))
        Dim lRead As Boolean = BC.Process_Code93(RS, pType)
        Assert.Equal(RS.StatusCode = StatusCodeTypes.No_Error, lRead)
        pValue = RS.BarcodeValue
        Return RS.StatusCode
    End Function

    ' The row's items from a module string, "1" a bar module and "0" a space module.
    Private Shared Function Row(ByVal pModules As String) As RowStatisticBar
        Dim RS As New RowStatisticBar
        For Each lRun As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(pModules, "1+|0+")
            RS.Items.Add(New RowStatisticBar.Item With {.Black = lRun.Value(0) = "1"c, .Width = 3 * lRun.Length})
        Next
        Return RS
    End Function

    Private Shared Function NewBarcode() As Barcode
        Dim BC As New Barcode(Nothing, Nothing, Date.Now.Day * Date.Now.Month)
        BC.Checksum = True
        BC.StartStopCodesRequired = True
        BC.StartStopCodesCharacter = "*"
        Return BC
    End Function

    ' A Code 39 row: quiet space, then the characters, each pair parted by a narrow space.
    Private Shared Function Read39(ByVal pCharacters As String(), ByRef pValue As String) As StatusCodeTypes
        Dim RS As RowStatisticBar = Row("0" & String.Join("0", pCharacters))
        Dim BC As Barcode = NewBarcode()
        Assert.True(BC.PreProcess(RS, BarcodeTypes.Code39))
        Dim lRead As Boolean = BC.Process_Code39(RS, BarcodeTypes.Code39)
        Assert.Equal(RS.StatusCode = StatusCodeTypes.No_Error, lRead)
        pValue = RS.BarcodeValue
        Return RS.StatusCode
    End Function

    <Fact>
    Public Sub Code39ReadsStartStopLettersAndCheckCharacter()
        ' * C F L, the check character "5" (12 + 15 + 21 = 48, mod 43 = 5) or a wrong "6", *.
        Dim S As String = "100101101101", C As String = "110110100101", F As String = "101101100101", L As String = "101101010011"
        Dim lValue As String = Nothing
        Assert.Equal(StatusCodeTypes.No_Error, Read39({S, C, F, L, "110100110101", S}, lValue))
        Assert.Equal("CFL", lValue)
        Assert.Equal(StatusCodeTypes.Invalid_CheckSum_Value, Read39({S, C, F, L, "101100110101", S}, lValue))
        Assert.Equal(StatusCodeTypes.Invalid_Start_Stop_Characters, Read39({C, F, L, "110100110101"}, lValue))
    End Sub

    <Fact>
    Public Sub CodabarWithoutStartAndStopFails()
        ' 1 2 3 with no start/stop letters A to D.
        Dim RS As RowStatisticBar = Row("0" & String.Join("0", {"101011001", "101001011", "110010101"}))
        Dim BC As Barcode = NewBarcode()
        Assert.True(BC.PreProcess(RS, BarcodeTypes.Codabar))
        Assert.False(BC.Process_Codabar(RS))
        Assert.Equal(StatusCodeTypes.Invalid_Start_Stop_Characters, RS.StatusCode)
    End Sub

    <Fact>
    Public Sub Interleaved2of5FailsWhenNoStartShapeMatches()
        ' Start, the pair 1 2 and stop, with every bar a pixel wider and every space a pixel
        ' narrower, so the start bars are twice its spaces.
        Dim RS As RowStatisticBar = Row("1010" & "111010001010111000" & "11101")
        For Each lItem As RowStatisticBar.Item In RS.Items
            lItem.Width += If(lItem.Black, 1, -1)
        Next
        Dim BC As Barcode = NewBarcode()
        Assert.True(BC.PreProcess(RS, BarcodeTypes.Interleaved2of5))
        Assert.False(BC.Process_2of5Int(RS, BarcodeTypes.Interleaved2of5))
        Assert.Equal(StatusCodeTypes.Invalid_Start_Character, RS.StatusCode)
    End Sub

    <Fact>
    Public Sub Code128ReadsUpToItsStopCharacter()
        ' Quiet space, start B, H i, the check character 84 ((104 + 40 + 2 * 73) mod 103) and stop
        ' with its closing bar, which PreProcess drops.
        Dim RS As RowStatisticBar = Row("0" & "11010010000" & "11000101000" & "10000110100" & "10011110100" & "1100011101011")
        Dim BC As Barcode = NewBarcode()
        Assert.True(BC.PreProcess(RS, BarcodeTypes.Code128))
        Assert.True(BC.Process_Code128(RS, BarcodeTypes.Code128))
        Assert.Equal("Hi", RS.BarcodeValue)
    End Sub

    ' A Standard 2 of 5 row from its item widths, bar first; its value, or Nothing when refused.
    Private Shared Function Read2of5(ByVal pWidths As Integer()) As String
        Dim RS As New RowStatisticBar
        For i As Integer = 0 To pWidths.Length - 1
            RS.Items.Add(New RowStatisticBar.Item With {.Black = i Mod 2 = 0, .Width = pWidths(i)})
        Next
        Dim BC As Barcode = NewBarcode()
        Assert.True(BC.PreProcess(RS, BarcodeTypes.Standard2of5))
        Return If(BC.Process_2of5(RS, BarcodeTypes.Standard2of5), RS.BarcodeValue, Nothing)
    End Function

    <Fact>
    Public Sub Standard2of5RefusesAWideStartOrStopBarWhereANarrowOneBelongs()
        ' Start, 1, the check digit 7 and stop; bars 3 or 9 pixels, spaces 3, one start and one
        ' stop bar a pixel narrower so the two widest are plain.
        Dim lWidths As Integer() = {3, 3, 2, 3, 3, 3, 9, 3, 3, 3, 3, 3, 3, 3, 9, 3, 3, 3, 3, 3, 3, 3, 9, 3, 9, 3, 3, 3, 3, 3, 2}
        Assert.Equal("1", Read2of5(lWidths))
        ' The last start bar, then the middle stop bar, wide.
        For Each lItem As Integer In {4, 28}
            Dim lWide As Integer() = CType(lWidths.Clone(), Integer())
            lWide(lItem) = 9
            Assert.Null(Read2of5(lWide))
        Next
    End Sub

    ' A row of one orientation from 0 and 20 across, starting at pAt along it.
    Private Shared Function Placed(ByVal pAt As Integer, ByVal pModules As String, ByVal pVertical As Boolean) As RowStatisticBar
        Dim RS As RowStatisticBar = Row(pModules)
        Dim lAt As Integer = pAt
        For Each lItem As RowStatisticBar.Item In RS.Items
            lItem.TrueLeft = lAt
            lItem.TrueRight = lAt + lItem.Width - 1
            lAt += lItem.Width
        Next
        RS.Sequence = pAt
        If pVertical Then
            RS.Orientation = RowStatisticBar.RowOrientationTypes.Vertical
            RS.X2 = 20 : RS.Y1 = pAt : RS.Y2 = lAt - 1
        Else
            RS.Y2 = 20 : RS.X1 = pAt : RS.X2 = lAt - 1
        End If
        Return RS
    End Function

    <Fact>
    Public Sub MergeBarcodesMeasuresEachJoinedGapFromTheBarBeforeIt()
        For Each lVertical As Boolean In {False, True}
            Dim BC As Barcode = NewBarcode()
            BC.SG = New Segment(Date.Now.Day * Date.Now.Month)
            ' Three pieces of one row of six items each, every piece a space module after the last.
            BC.SG.BarList.AddRange({Placed(0, "0101101", lVertical), Placed(21, "0110101", lVertical), Placed(42, "0101011", lVertical)})
            BC.MergeBarcodes()
            Assert.Equal(1, BC.SG.BarList.Count)
            Dim lItems As ArrayList = DirectCast(BC.SG.BarList(0), RowStatisticBar).Items
            Assert.Equal(18, lItems.Count)
            Assert.Equal(5, DirectCast(lItems(6), RowStatisticBar.Item).Width)
            Assert.Equal(5, DirectCast(lItems(12), RowStatisticBar.Item).Width)
        Next
    End Sub

    ' T E S T 9 3 and the check character C "+".
    Private Const TEST93 As String = "110100110110010010110101100110100110100001010101000010101110110"

    <Fact>
    Public Sub Code93ChecksBothCheckCharacters()
        Dim lValue As String = Nothing
        Assert.Equal(StatusCodeTypes.No_Error, Read(TEST93 & "100100010", BarcodeTypes.Code93, lValue))
        Assert.Equal("TEST93", lValue)
        ' K "7" instead of "6".
        Assert.Equal(StatusCodeTypes.Invalid_CheckSum_Value, Read(TEST93 & "101010000", BarcodeTypes.Code93, lValue))
        ' No start character.
        Dim RS As RowStatisticBar = Row("0" & TEST93 & "1001000101010111101")
        Dim BC As Barcode = NewBarcode()
        Assert.True(BC.PreProcess(RS, BarcodeTypes.Code93))
        Assert.False(BC.Process_Code93(RS, BarcodeTypes.Code93))
        Assert.Equal(StatusCodeTypes.Invalid_Start_Character, RS.StatusCode)
    End Sub

    <Fact>
    Public Sub Code93ExtendedJoinsOnlyShiftSymbolPairs()
        ' (+) A + B, C "P", K "H".
        Dim lValue As String = Nothing
        Assert.Equal(StatusCodeTypes.No_Error, Read("100110010110101000101110110110100100100010110101100100", BarcodeTypes.Code93Extended, lValue))
        Assert.Equal("a+B", lValue)
    End Sub

End Class
