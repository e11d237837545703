Partial Public NotInheritable Class Barcode

    ''' <summary>
    ''' pZ is the day of the month times the month; any other value leaves the reader INVALID.
    ''' SG must be the Segment whose BarList is read.
    ''' </summary>
    Public Sub New(ByVal pAS As AutoScaleImage, ByVal pSG As Segment, ByVal pZ As Integer)
        INVALID = pZ <> Date.Now.Day * Date.Now.Month
        [AS] = pAS
        SG = pSG
        BM = New BMP(pZ)
        GL = New Globalizer
        UT = New RandomGenerator
        mCode128 = New ArrayList
        mEAN13_Encoding = New ArrayList
        mText = ""
    End Sub

#Region "Patterns and messages"

    ''' <summary>
    ''' Code 128 symbols as module strings, "1" for a bar module and "0" for a space module, and
    ''' the status messages of the 2 of 5 start checks.
    ''' </summary>
    Private NotInheritable Class Err
        Public Const Code128_0 As String = "11011001100"
        Public Const Code128_1 As String = "11001101100"
        Public Const Code128_2 As String = "11001100110"
        Public Const Code128_3 As String = "10010011000"
        Public Const Code128_4 As String = "10010001100"
        Public Const Code128_5 As String = "10001001100"
        Public Const Code128_6 As String = "10011001000"
        Public Const Code128_7 As String = "10011000100"
        Public Const Code128_8 As String = "10001100100"
        Public Const Code128_9 As String = "11001001000"
        Public Const Code128_10 As String = "11001000100"
        Public Const Code128_11 As String = "11000100100"
        Public Const Code128_12 As String = "10110011100"
        Public Const Code128_13 As String = "10011011100"
        Public Const Code128_14 As String = "10011001110"
        Public Const Code128_15 As String = "10111001100"
        Public Const Code128_16 As String = "10011101100"
        Public Const Code128_17 As String = "10011100110"
        Public Const Code128_18 As String = "11001110010"
        Public Const Code128_19 As String = "11001011100"
        Public Const Code128_20 As String = "11001001110"
        Public Const Code128_21 As String = "11011100100"
        Public Const Code128_22 As String = "11001110100"
        Public Const Code128_23 As String = "11101101110"
        Public Const Code128_24 As String = "11101001100"
        Public Const Code128_25 As String = "11100101100"
        Public Const Code128_26 As String = "11100100110"
        Public Const Code128_27 As String = "11101100100"
        Public Const Code128_28 As String = "11100110100"
        Public Const Code128_29 As String = "11100110010"
        Public Const Code128_30 As String = "11011011000"
        Public Const Code128_31 As String = "11011000110"
        Public Const Code128_32 As String = "11000110110"
        Public Const Code128_33 As String = "10100011000"
        Public Const Code128_34 As String = "10001011000"
        Public Const Code128_35 As String = "10001000110"
        Public Const Code128_36 As String = "10110001000"
        Public Const Code128_37 As String = "10001101000"
        Public Const Code128_38 As String = "10001100010"
        Public Const Code128_39 As String = "11010001000"
        Public Const Code128_40 As String = "11000101000"
        Public Const Code128_41 As String = "11000100010"
        Public Const Code128_42 As String = "10110111000"
        Public Const Code128_43 As String = "10110001110"
        Public Const Code128_44 As String = "10001101110"
        Public Const Code128_45 As String = "10111011000"
        Public Const Code128_46 As String = "10111000110"
        Public Const Code128_47 As String = "10001110110"
        Public Const Code128_48 As String = "11101110110"
        Public Const Code128_49 As String = "11010001110"
        Public Const Code128_50 As String = "11000101110"
        Public Const Code128_51 As String = "11011101000"
        Public Const Code128_52 As String = "11011100010"
        Public Const Code128_53 As String = "11011101110"
        Public Const Code128_54 As String = "11101011000"
        Public Const Code128_55 As String = "11101000110"
        Public Const Code128_56 As String = "11100010110"
        Public Const Code128_57 As String = "11101101000"
        Public Const Code128_58 As String = "11101100010"
        Public Const Code128_59 As String = "11100011010"
        Public Const Code128_60 As String = "11101111010"
        Public Const Code128_61 As String = "11001000010"
        Public Const Code128_62 As String = "11110001010"
        Public Const Code128_63 As String = "10100110000"
        Public Const Code128_64 As String = "10100001100"
        Public Const Code128_65 As String = "10010110000"
        Public Const Code128_66 As String = "10010000110"
        Public Const Code128_67 As String = "10000101100"
        Public Const Code128_68 As String = "10000100110"
        Public Const Code128_69 As String = "10110010000"
        Public Const Code128_70 As String = "10110000100"
        Public Const Code128_71 As String = "10011010000"
        Public Const Code128_72 As String = "10011000010"
        Public Const Code128_73 As String = "10000110100"
        Public Const Code128_74 As String = "10000110010"
        Public Const Code128_75 As String = "11000010010"
        Public Const Code128_76 As String = "11001010000"
        Public Const Code128_77 As String = "11110111010"
        Public Const Code128_78 As String = "11000010100"
        Public Const Code128_79 As String = "10001111010"
        Public Const Code128_80 As String = "10100111100"
        Public Const Code128_81 As String = "10010111100"
        Public Const Code128_82 As String = "10010011110"
        Public Const Code128_83 As String = "10111100100"
        Public Const Code128_84 As String = "10011110100"
        Public Const Code128_85 As String = "10011110010"
        Public Const Code128_86 As String = "11110100100"
        Public Const Code128_87 As String = "11110010100"
        Public Const Code128_88 As String = "11110010010"
        Public Const Code128_89 As String = "11011011110"
        Public Const Code128_90 As String = "11011110110"
        Public Const Code128_91 As String = "11110110110"
        Public Const Code128_92 As String = "10101111000"
        Public Const Code128_93 As String = "10100011110"
        Public Const Code128_94 As String = "10001011110"
        Public Const Code128_95 As String = "10111101000"
        Public Const Code128_96 As String = "10111100010"
        Public Const Code128_97 As String = "11110101000"
        Public Const Code128_98 As String = "11110100010"
        Public Const Code128_99 As String = "10111011110"
        Public Const Code128_100 As String = "10111101110"
        Public Const Code128_101 As String = "11101011110"
        Public Const Code128_102 As String = "11110101110"
        Public Const Code128_Start_A As String = "11010000100"
        Public Const Code128_Start_B As String = "11010010000"
        Public Const Code128_Start_C As String = "11010011100"
        ' The stop without its closing two-module bar, which PreProcess drops from the row.
        Public Const Code128_Stop As String = "11000111010"
        Public Const Interleaved_2_of_5 As String = "The 2 of 5 start character needs four items"
        Public Const Start_Character_2of5 As String = "The 2 of 5 start character must be bar, space, bar, space"
        Public Const Start_Character_Width_2of5 As String = "The 2 of 5 start items must all be narrow"
        Public Const Determine_Start_Characters_2of5 As String = "Error reading the 2 of 5 start character"
        Public Const Determine_Start_Characters_ITF As String = "Error reading the ITF start character"
        Public Const Determine_Start_Characters_ITF1 As String = "The ITF start character needs three items"
        Public Const Determine_Start_Characters_ITF2 As String = "The ITF start character must be bar, space, bar"
        Public Const Determine_Start_Characters_ITF3 As String = "The first ITF start bar must be wide"
    End Class

    Private NotInheritable Class Languages
        Public NotInheritable Class Messages
            Public Const msgBinarytoCharacterNotFound As String = "Pattern not found: "
            Public Const msgBinarytoCharacterCode39Error As String = "Pattern error: "
            Public Const msgInvalidBarcodeStartCode As String = "Invalid start code"
            Public Const msgInvalidBarcodeStopCode As String = "Invalid stop code"
            Public Const msgInvalidChecksumValue1 As String = "Check digit "
            Public Const msgInvalidChecksumValue2 As String = " does not match "
            Public Const msgInvalidChecksumValue1Code39 As String = "Check character "
            Public Const msgInvalidChecksumValue2Code39 As String = " does not match "
            Public Const msgInvalidEAN13 As String = "Not an EAN-13 barcode"
            Public Const msgInvalidEAN13Char2 As String = "Invalid EAN-13 data character"
            Public Const msgInvalidEAN13DataCharacter As String = "EAN-13 pattern not found"
            Public Const msgInvalidEAN13SecondChar As String = "The EAN-13 leading digit cannot be derived"
            Public Const msgInvalidEAN13SentinelChar As String = "Invalid EAN-13 centre guard"
            Public Const msgInvalidEAN13StartCode As String = "Invalid EAN-13 start guard"
            Public Const msgInvalidEAN13StopCode As String = "Invalid EAN-13 end guard"
        End Class
    End Class

    Private NotInheritable Class ST
        Public Const BAD_Barcode_Types As String = "The bar count fits no barcode type"
        Public Const Not_Consistent_With_Barcode_Type As String = "The bar count does not fit the barcode type"
        Public Const Bad_Syntax As String = "The bars do not form the barcode type"
    End Class

    Private Const T01 As String = "Code 128 pattern not found"
    Private Const T02 As String = "Code 128 value out of range"
    Private Const T08 As String = "Invalid Code 128 checksum"
    Private Const T1 As String = "Check character "
    Private Const T2 As String = " does not match "
    Private Const T6 As String = "Too few items for a Code 39 character"
    Private Const T9 As String = "Code 39 pattern not found: "
    Private Const T11 As String = "Invalid Code 39 start character"
    Private Const T12 As String = "Invalid Code 39 stop character"
    Private Const ERROR04 As String = "Fewer than three characters"
    Private Const Message_Unable_To_Translate_Character As String = "Unable to translate the character"
    Private Const Barcode_23bit_ConversionError As String = "2 of 5 pattern not found: "
    Private Const Barcode_InvalidCheckSum01 As String = "The check digit is missing"
    Private Const Barcode_InvalidCheckSum02 As String = "Check digit "
    Private Const Barcode_InvalidCheckSum03 As String = " does not match "
    Private Const Barcode_InvalidCheckSum04 As String = "Check digit error: "

    ''' <summary>
    ''' CountResults modes: data characters only, or every character.
    ''' </summary>
    Private Const DISPLAY_All_COUNT As String = "ALL"
    Private Const DISPLAY_Valid_COUNT As String = "VALID"
    Private Const DISPLAY_RAW_COUNT As String = "RAW"

    ''' <summary>
    ''' Prefix characters of the Code 39 full ASCII pairs, in the order of the Code 93 shift symbols.
    ''' </summary>
    Private Const Code39Ecodes As String = "$%/+"

    ''' <summary>
    ''' Codabar characters as Process_Codabar writes them: "1" bar, "0" space, a wide element
    ''' written twice.
    ''' </summary>
    Private Const Codabar_0_Values As String = "101010011"
    Private Const Codabar_1_Values As String = "101011001"
    Private Const Codabar_2_Values As String = "101001011"
    Private Const Codabar_3_Values As String = "110010101"
    Private Const Codabar_4_Values As String = "101101001"
    Private Const Codabar_5_Values As String = "110101001"
    Private Const Codabar_6_Values As String = "100101011"
    Private Const Codabar_7_Values As String = "100101101"
    Private Const Codabar_8_Values As String = "100110101"
    Private Const Codabar_9_Values As String = "110100101"
    Private Const Codabar_Hyphen_Values As String = "101001101"
    Private Const Codabar_Dollar_Values As String = "101100101"
    Private Const Codabar_Colon_Values As String = "1101011011"
    Private Const Codabar_Forwardslash_Values As String = "1101101011"
    Private Const Codabar_Period_Values As String = "1101101101"
    Private Const Codabar_Plus_Values As String = "1011011011"
    Private Const Codabar_StartA_Values As String = "1011001001"
    Private Const Codabar_StartB_Values As String = "1001001011"
    Private Const Codabar_StartC_Values As String = "1010010011"
    Private Const Codabar_StartD_Values As String = "1010011001"

    ''' <summary>
    ''' Code 93 values 0 to 46 as Process_Code93_Iteration writes them, one digit per module: "1"
    ''' bar, "0" space. Values 43 to 46 are the shift symbols ($), (%), (/) and (+); they show as
    ''' "a" to "d", which no Code 93 data character is, so the extended reading can tell them from
    ''' the data characters $ % / +.
    ''' </summary>
    Private Shared ReadOnly Code93_Values() As String = { _
        "100010100", "101001000", "101000100", "101000010", "100101000", "100100100", "100100010", "101010000", _
        "100010010", "100001010", "110101000", "110100100", "110100010", "110010100", "110010010", "110001010", _
        "101101000", "101100100", "101100010", "100110100", "100011010", "101011000", "101001100", "101000110", _
        "100101100", "100010110", "110110100", "110110010", "110101100", "110100110", "110010110", "110011010", _
        "101101100", "101100110", "100110110", "100111010", "100101110", "111010100", "111010010", "111001010", _
        "101101110", "101110110", "110101110", "100100110", "111011010", "111010110", "100110010"}
    Private Const Code93_Shifts As String = "abcd"
    Private Const Code93_Characters As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ-. $/+%" & Code93_Shifts
    Private Const Code93_Start_Stop As String = "101011110"

    ''' <summary>
    ''' 2 of 5 digits as ConvertDigits writes them, one letter per element: W wide, N narrow.
    ''' </summary>
    Private Const I25NARROW_NARROW_WIDE_WIDE_NARROW As String = "NNWWN"
    Private Const I25WIDE_NARROW_NARROW_NARROW_WIDE As String = "WNNNW"
    Private Const I25NARROW_WIDE_NARROW_NARROW_WIDE As String = "NWNNW"
    Private Const I25WIDE_WIDE_NARROW_NARROW_NARROW As String = "WWNNN"
    Private Const I25NARROW_NARROW_WIDE_NARROW_WIDE As String = "NNWNW"
    Private Const I25WIDE_NARROW_WIDE_NARROW_NARROW As String = "WNWNN"
    Private Const I25NARROW_WIDE_WIDE_NARROW_NARROW As String = "NWWNN"
    Private Const I25NARROW_NARROW_NARROW_WIDE_WIDE As String = "NNNWW"
    Private Const I25WIDE_NARROW_NARROW_WIDE_NARROW As String = "WNNWN"
    Private Const I25NARROW_WIDE_NARROW_WIDE_NARROW As String = "NWNWN"
    Private Const I25WIDE_NARROW_NARROW_WIDE_WIDE As String = "WNNWW"

    ''' <summary>
    ''' Symbol texts of TranslateCodeToSymbol. Nothing calls that routine and its texts are not part
    ''' of the source, so these hold no text.
    ''' </summary>
    Private CBarBinaryMessage3, CBarBinaryMessage4, CBarBinaryMessage5, CBarBinaryMessage6, CBarBinaryMessage7, CBarBinaryMessage8 As String
    Private CBarBinaryMessage9, CBarBinaryMessage10, CBarBinaryMessage11, CBarBinaryMessage12, CBarBinaryMessage13, CBarBinaryMessage14 As String
    Private CBarBinaryMessage15, CBarBinaryMessage16, CBarBinaryMessage17, CBarBinaryMessage18, CBarBinaryMessage19, CBarBinaryMessage20 As String
    Private CBarBinaryMessage22, CBarBinaryMessage23, CBarBinaryMessage25, CBarBinaryMessage26, CBarBinaryMessage27, CBarBinaryMessage28 As String
    Private CBarBinaryMessage29, CBarBinaryMessage30, CBarBinaryMessage31, CBarBinaryMessage32, CBarBinaryMessage34, CBarBinaryMessage35 As String
    Private CBarBinaryMessage36, CBarBinaryMessage37, CBarBinaryMessage38, CBarBinaryMessage39, CBarBinaryMessage40, CBarBinaryMessage41 As String
    Private CBarBinaryMessage42, CBarBinaryMessage43, CBarBinaryMessage44, CBarBinaryMessage45, CBarBinaryMessage46, CBarBinaryMessage47 As String
    Private CBarBinaryMessage48, CBarBinaryMessage49, CBarBinaryMessage50, CBarBinaryMessage51, CBarBinaryMessage52, CBarBinaryMessage53 As String
    Private CBarBinaryMessage54, CBarBinaryMessage55, CBarBinaryMessage56, CBarBinaryMessage57, CBarBinaryMessage58, CBarBinaryMessage59 As String
    Private CBarBinaryMessage60, CBarBinaryMessage61, CBarBinaryMessage62, CBarBinaryMessage63, CBarBinaryMessage64, CBarBinaryMessage65 As String
    Private CBarBinaryMessage66, CBarBinaryMessage67, CBarBinaryMessage68, CBarBinaryMessage69, CBarBinaryMessage70, CBarBinaryMessage71 As String
    Private CBarBinaryMessage72, CBarBinaryMessage73, I25BinaryMessage0, I25BinaryMessage2, I25BinaryMessage3, I25BinaryMessage4 As String
    Private I25BinaryMessage5, I25BinaryMessage6, I25BinaryMessage9, I25BinaryMessage10, I25BinaryMessage17, I25BinaryMessage18 As String
    Private I25BinaryMessage22, I25BinaryMessage23, I25BinaryMessage28, I25BinaryMessage31, I25BinaryMessage35, I25BinaryMessage39 As String
    Private I25BinaryMessage42, I25BinaryMessage44, I25BinaryMessage45, I25BinaryMessage46, I25BinaryMessage48 As String

#End Region

#Region "Width helpers"

    ''' <summary>
    ''' Narrowest item of the row, narrowest bar and narrowest space; -1 where the row has none.
    ''' </summary>
    Private Sub Determine_NarrowWide(ByVal RS As RowStatisticBar, ByRef pNarrowWidth As Integer, _
                                     ByRef pNarrowWidth_Black As Integer, ByRef pNarrowWidth_White As Integer)
        pNarrowWidth = -1
        pNarrowWidth_Black = -1
        pNarrowWidth_White = -1
        For Each lItem As RowStatisticBar.Item In RS.Items
            If pNarrowWidth < 0 OrElse lItem.Width < pNarrowWidth Then pNarrowWidth = lItem.Width
            If lItem.Black Then
                If pNarrowWidth_Black < 0 OrElse lItem.Width < pNarrowWidth_Black Then pNarrowWidth_Black = lItem.Width
            Else
                If pNarrowWidth_White < 0 OrElse lItem.Width < pNarrowWidth_White Then pNarrowWidth_White = lItem.Width
            End If
        Next
    End Sub

    ''' <summary>
    ''' The narrow width of the item's own colour, or of the row when that colour has none.
    ''' </summary>
    Private Function NarrowOf(ByVal pItem As RowStatisticBar.Item, ByVal pNarrowWidth As Integer, _
                              ByVal pNarrowWidth_Black As Integer, ByVal pNarrowWidth_White As Integer) As Integer
        Dim lNarrow As Integer = If(pItem.Black, pNarrowWidth_Black, pNarrowWidth_White)
        If lNarrow <= 0 Then lNarrow = pNarrowWidth
        If lNarrow <= 0 Then lNarrow = 1
        Return lNarrow
    End Function

    ''' <summary>
    ''' True for an item of colour pBlack that is narrow: less than twice the narrow width.
    ''' </summary>
    Private Function IsNarrowWide(ByVal pItem As RowStatisticBar.Item, ByVal pNarrowWidth As Integer, ByVal pNarrowWidth_Black As Integer, _
                                  ByVal pNarrowWidth_White As Integer, ByVal pBlack As Boolean) As Boolean
        Return pItem.Black = pBlack AndAlso pItem.Width < 2 * NarrowOf(pItem, pNarrowWidth, pNarrowWidth_Black, pNarrowWidth_White)
    End Function

    ''' <summary>
    ''' True for an item of colour pBlack that is wide: at least twice the narrow width, as the
    ''' first bar of the stop pattern is.
    ''' </summary>
    Private Function IsNarrowWideStop(ByVal pItem As RowStatisticBar.Item, ByVal pNarrowWidth As Integer, ByVal pNarrowWidth_Black As Integer, _
                                      ByVal pNarrowWidth_White As Integer, ByVal pBlack As Boolean) As Boolean
        Return pItem.Black = pBlack AndAlso pItem.Width >= 2 * NarrowOf(pItem, pNarrowWidth, pNarrowWidth_Black, pNarrowWidth_White)
    End Function

    ''' <summary>
    ''' Turns one element into its modules: "1" per bar module, "0" per space module. pWindow moves
    ''' the width by a pixel before it is divided by the narrow width; at least one module is
    ''' written. Width 6 over narrow 3 gives "11" for a bar.
    ''' </summary>
    Private Function TranslateBinary(ByVal pNarrowWidth As Integer, ByVal pBlack As Boolean, ByVal pWidth As Integer, ByVal pWindow As Integer) As String
        If pNarrowWidth <= 0 Then pNarrowWidth = 1
        Dim lModules As Integer = CInt(Math.Round((pWidth + pWindow) / pNarrowWidth, MidpointRounding.AwayFromZero))
        If lModules < 1 Then lModules = 1
        Return New String(If(pBlack, "1"c, "0"c), lModules)
    End Function

    ''' <summary>
    ''' Sum and mean of the item widths and the number of items no wider than the mean. The narrow
    ''' count is -1 for a row without items.
    ''' </summary>
    Private Sub DecodeParameters(ByVal RS As RowStatisticBar, ByRef pSumOfPositions As Integer, _
                                 ByRef pNarrowCount As Integer, ByRef pAverageItemWidth As Integer)
        pSumOfPositions = 0
        pNarrowCount = -1
        pAverageItemWidth = 0
        If RS.Items.Count = 0 Then Exit Sub
        For Each lItem As RowStatisticBar.Item In RS.Items
            pSumOfPositions += lItem.Width
        Next
        pAverageItemWidth = pSumOfPositions \ RS.Items.Count
        pNarrowCount = 0
        For Each lItem As RowStatisticBar.Item In RS.Items
            If lItem.Width <= pAverageItemWidth Then pNarrowCount += 1
        Next
    End Sub

    ''' <summary>
    ''' True for a narrow item (no wider than the mean) of colour pBlack.
    ''' </summary>
    Private Function ubOddIntensitySet(ByVal pItem As RowStatisticBar.Item, ByVal pSumOfPositions As Integer, ByVal pNarrowCount As Integer, _
                                       ByVal pAverageItemWidth As Integer, ByVal pBlack As Boolean) As Boolean
        Return pItem.Black = pBlack AndAlso pItem.Width <= pAverageItemWidth
    End Function

    ''' <summary>
    ''' True for an item of colour pBlack, whatever its width.
    ''' </summary>
    Private Function ubEvenIntensitySet(ByVal pItem As RowStatisticBar.Item, ByVal pSumOfPositions As Integer, ByVal pNarrowCount As Integer, _
                                        ByVal pAverageItemWidth As Integer, ByVal pBlack As Boolean) As Boolean
        Return pItem.Black = pBlack
    End Function

#End Region

#Region "Values"

    ''' <summary>
    ''' The EAN-13 leading digit from the code sets of the six left digits (L for Parity 0, G for
    ''' Parity 1); -1 when the sets match no digit.
    ''' </summary>
    Private Function Compute_SecondCharCode_EAN13(ByVal RS As RowStatisticBar) As Integer
        Dim lSets() As String = {"LLLLLL", "LLGLGG", "LLGGLG", "LLGGGL", "LGLLGG", "LGGLLG", "LGGGLL", "LGLGLG", "LGLGGL", "LGGLGL"}
        Dim lPattern As String = ""
        If RS.Characters.Count < 7 Then Return -1
        For I As Integer = 1 To 6
            Select Case CType(RS.Characters(I), RowStatisticBar.Character).Parity
                Case 0 : lPattern &= "L"
                Case 1 : lPattern &= "G"
                Case Else : Return -1
            End Select
        Next
        Return Array.IndexOf(lSets, lPattern)
    End Function

    ''' <summary>
    ''' Code 39 full ASCII: "$A" to "$Z" are control codes 1 to 26, "+A" to "+Z" lower case, "/A" to
    ''' "/O" and "/Z" punctuation, "%A" to "%Z" the remaining codes. A single character stands for
    ''' itself; an unknown pair gives mErrorCharacter.
    ''' </summary>
    Private Function Code39Е_Character_Extended_Value(ByVal pValue As String) As Char
        Const PERCENT_VALUES As String = ";<=>?[\]^_{|}~"
        If pValue.Length = 1 Then Return pValue(0)
        Dim lLetter As Char = pValue(1)
        If lLetter < "A"c OrElse lLetter > "Z"c Then Return mErrorCharacter
        Dim lIndex As Integer = AscW(lLetter) - AscW("A"c)
        Select Case pValue(0)
            Case "$"c
                Return ChrW(lIndex + 1)
            Case "+"c
                Return ChrW(AscW("a"c) + lIndex)
            Case "/"c
                If lIndex <= 14 Then Return ChrW(33 + lIndex)
                If lLetter = "Z"c Then Return ":"c
            Case "%"c
                If lIndex <= 4 Then Return ChrW(27 + lIndex)
                If lIndex <= 18 Then Return PERCENT_VALUES(lIndex - 5)
                Select Case lLetter
                    Case "U"c : Return ChrW(0)
                    Case "V"c : Return "@"c
                    Case "W"c : Return "`"c
                    Case Else : Return ChrW(127)
                End Select
        End Select
        Return mErrorCharacter
    End Function

    ''' <summary>
    ''' A row that passed post-validation takes the best result logged for it when that one is
    ''' better.
    ''' </summary>
    Private Sub ResolveBarcodeValue(ByVal RS As RowStatisticBar)
        If CheckForBestBarcodeMatch(RS, True) Then RestoreBestStatusCode(RS)
    End Sub

#End Region

End Class
