' Decodes one scanned row of 2-of-5 bars. Process_2of5 first checks the start and stop items and
' the bar widths of each data block. It then groups the row's width items into characters, flags
' the two widest bars of each character as wide, and turns each character's wide/narrow pattern
' into a digit. Finally it joins the data digits into BarcodeValue and, when mChecksum is set,
' checks the weighted check digit. The RowStatisticBar passed in is the shared state: its
' Characters list is built here, and each step reads and rewrites the Wide flags, BinaryValues,
' CharacterType, CharacterValue and status fields the step before left, so the steps must run in
' that order. Failures come back as False, with a status code and message set on the row or
' character wherever a step records one.
Imports OCRTools.RowStatisticBar
Imports OCRTools.Errors

Partial Public NotInheritable Class Barcode


#Region "--Module level variables--"
#End Region

    ''' <summary>
    ''' Checks the encoded digit in the binary value, translates it accordingly.
    ''' </summary>
    Private Function ChecknTranslateDigitToValue(ByVal RSBar As RowStatisticBar) As Integer
        ' Builds one string of "0" and "1" flags from the items of every data and second
        ' character, in list order, and returns the digit 0 to 9 whose I25 pattern constant equals
        ' that whole string, or -1 when none does. An item with Parity 1 adds "0" and one with
        ' Parity 0 adds "1"; any other parity adds nothing, so such an item shortens the string
        ' instead of failing at once.
        Dim rsCharacter As RowStatisticBar.Character
        Dim rsCharacterItem As RowStatisticBar.CharacterItem
        Dim lCount As Integer
        Dim mWideBar As String = ""
        Dim maxchar As Integer
        Dim lcv As Integer
        Dim mWideBarParity As Integer
        Dim mNarrowBarParity As Integer
        Dim maxWideItem As Integer
        Dim mValue As Integer


        With RSBar
            maxchar = .Characters.Count
            mWideBar = ""
            mNarrowBarParity = 0
            mWideBarParity = 1

            For lcv = 0 To maxchar - 1
                rsCharacter = CType(.Characters(lcv), RowStatisticBar.Character)
                If rsCharacter.CharacterType = CharacterTypes.DataCharacter Or _
                    rsCharacter.CharacterType = CharacterTypes.SecondCharacter Then

                    maxWideItem = rsCharacter.CharacterItems.Count
                    For lCount = 0 To maxWideItem - 1
                        rsCharacterItem = CType(rsCharacter.CharacterItems(lCount), RowStatisticBar.CharacterItem)
                        If rsCharacterItem.Parity = mWideBarParity Then
                            mWideBar = mWideBar + "0"
                        End If
                        If rsCharacterItem.Parity = mNarrowBarParity Then
                            mWideBar = mWideBar + "1"
                        End If
                    Next lCount


                End If
            Next lcv

            ' mWideBar is built once across all qualifying characters, so a match needs the joined
            ' flags of all of them to equal a single pattern constant.
            mValue = 0
            ' interleaved codes are 'BINARY' based (common/uncommon)
            Select Case mWideBar
                Case I25WIDE_NARROW_NARROW_WIDE_WIDE
                    mValue = 0
                Case I25NARROW_WIDE_WIDE_NARROW_NARROW
                    mValue = 1
                Case I25NARROW_WIDE_NARROW_WIDE_NARROW
                    mValue = 2
                Case I25WIDE_NARROW_WIDE_NARROW_NARROW
                    mValue = 3
                Case I25NARROW_WIDE_NARROW_NARROW_WIDE
                    mValue = 4
                Case I25WIDE_NARROW_NARROW_WIDE_NARROW
                    mValue = 5
                Case I25NARROW_NARROW_WIDE_NARROW_WIDE
                    mValue = 6
                Case I25NARROW_NARROW_WIDE_WIDE_NARROW
                    mValue = 7
                Case I25NARROW_NARROW_NARROW_WIDE_WIDE
                    mValue = 8
                Case I25WIDE_WIDE_NARROW_NARROW_NARROW
                    mValue = 9
                ' -1 covers any string that is none of the ten constants, including the empty
                ' string left when no item qualified.
                Case Else
                    mValue = -1
            End Select

        End With
        Return mValue
    End Function


    ''' <summary>
    ''' Returns the I25 pattern constant for a digit 0 to 9, using the same digit-to-constant
    ''' pairing as ChecknTranslateDigitToValue; any other value falls through the Select and returns
    ''' the empty string set above.
    ''' </summary>
    Private Function TranslateNumToCode(ByVal lcv As Integer) As String
        'ASSUMING 4 BITS OF BINARY INFO IS USED TO CODE 10 NUMBERS!!!
        Dim mbinary As String = ""

        Select Case lcv
            Case 0
                mbinary = I25WIDE_NARROW_NARROW_WIDE_WIDE
            Case 1
                mbinary = I25NARROW_WIDE_WIDE_NARROW_NARROW
            Case 2
                mbinary = I25NARROW_WIDE_NARROW_WIDE_NARROW
            Case 3
                mbinary = I25WIDE_NARROW_WIDE_NARROW_NARROW
            Case 4
                mbinary = I25NARROW_WIDE_NARROW_NARROW_WIDE
            Case 5
                mbinary = I25WIDE_NARROW_NARROW_WIDE_NARROW
            Case 6
                mbinary = I25NARROW_NARROW_WIDE_NARROW_WIDE
            Case 7
                mbinary = I25NARROW_NARROW_WIDE_WIDE_NARROW
            Case 8
                mbinary = I25NARROW_NARROW_NARROW_WIDE_WIDE
            Case 9
                mbinary = I25WIDE_WIDE_NARROW_NARROW_NARROW
        End Select
        Return mbinary
    End Function

    ''' <summary>
    ''' Maps a numeric code to one I25 or Codabar message constant through single values and ranges,
    ''' where a whole range such as 0 to 13 or 80 to 83 shares one message. A code in no case, for
    ''' example 14 or 100, returns the empty string. The cases do not overlap, so their order, such
    ''' as 955 listed after 981, does not change the result.
    ''' </summary>
    Private Function TranslateCodeToSymbol(ByVal lcv As Integer) As String
        'ASSUMING 4 BITS OF BINARY INFO IS USED TO CODE 10 NUMBERS!!!
        Dim msymbol As String = ""

        Try
            Select Case lcv
                'data digits
                Case 0 To 13
                    msymbol = I25BinaryMessage0
                Case 20 To 29
                    msymbol = I25BinaryMessage2
                Case 30 To 37
                    msymbol = I25BinaryMessage3
                Case 40 To 44
                    msymbol = I25BinaryMessage4
                Case 45
                    msymbol = I25BinaryMessage5
                Case 46
                    msymbol = I25BinaryMessage6
                Case 49
                    msymbol = I25BinaryMessage9
                Case 50
                    msymbol = I25BinaryMessage10

                    'symbols
                Case 54
                    msymbol = I25BinaryMessage17
                Case 57
                    msymbol = I25BinaryMessage18

                    'delete characters [ +SP ]
                Case 64
                    msymbol = I25BinaryMessage22
                Case 70
                    msymbol = I25BinaryMessage23

                Case 73
                    msymbol = I25BinaryMessage28
                Case 76
                    msymbol = I25BinaryMessage31
                Case 80 To 83
                    msymbol = I25BinaryMessage35
                Case 84
                    msymbol = I25BinaryMessage39
                Case 87
                    msymbol = I25BinaryMessage42
                Case 90, 91
                    msymbol = I25BinaryMessage44
                Case 93
                    msymbol = I25BinaryMessage45
                Case 94
                    msymbol = I25BinaryMessage46
                Case 99
                    msymbol = I25BinaryMessage48
                    '###CODABAR SYMBOLS GO HERE
                Case 471
                    msymbol = CBarBinaryMessage60
                Case 474
                    msymbol = CBarBinaryMessage3
                Case 475
                    msymbol = CBarBinaryMessage61
                Case 477
                    msymbol = CBarBinaryMessage4
                Case 479
                    msymbol = CBarBinaryMessage5
                Case 480
                    msymbol = CBarBinaryMessage62
                Case 482
                    msymbol = CBarBinaryMessage6
                Case 484
                    msymbol = CBarBinaryMessage7
                Case 485
                    msymbol = CBarBinaryMessage8
                Case 486
                    msymbol = CBarBinaryMessage9
                Case 487
                    msymbol = CBarBinaryMessage10
                Case 489
                    msymbol = CBarBinaryMessage11
                Case 520
                    msymbol = CBarBinaryMessage12
                Case 528
                    msymbol = CBarBinaryMessage13
                Case 529
                    msymbol = CBarBinaryMessage14
                Case 531
                    msymbol = CBarBinaryMessage63
                Case 535
                    msymbol = CBarBinaryMessage15
                Case 539
                    msymbol = CBarBinaryMessage16
                Case 560
                    msymbol = CBarBinaryMessage64
                Case 569
                    msymbol = CBarBinaryMessage17
                Case 590
                    msymbol = CBarBinaryMessage18
                Case 594
                    msymbol = CBarBinaryMessage19
                Case 599
                    msymbol = CBarBinaryMessage20
                Case 600, 601
                    msymbol = CBarBinaryMessage65
                Case 609
                    msymbol = CBarBinaryMessage66
                Case 611
                    msymbol = CBarBinaryMessage67
                Case 613
                    msymbol = CBarBinaryMessage68
                Case 619
                    msymbol = CBarBinaryMessage22
                Case 622
                    msymbol = CBarBinaryMessage23
                Case 625
                    msymbol = CBarBinaryMessage25
                Case 626
                    msymbol = CBarBinaryMessage69
                Case 690 To 692
                    msymbol = CBarBinaryMessage26
                Case 729
                    msymbol = CBarBinaryMessage27
                Case 740
                    msymbol = CBarBinaryMessage28
                Case 741
                    msymbol = CBarBinaryMessage29
                Case 742
                    msymbol = CBarBinaryMessage70
                Case 743
                    msymbol = CBarBinaryMessage30
                Case 744
                    msymbol = CBarBinaryMessage31
                Case 746
                    msymbol = CBarBinaryMessage32
                Case 750
                    msymbol = CBarBinaryMessage71
                Case 759
                    msymbol = CBarBinaryMessage34
                Case 770
                    msymbol = CBarBinaryMessage35
                Case 773
                    msymbol = CBarBinaryMessage36
                Case 775
                    msymbol = CBarBinaryMessage37
                Case 777
                    msymbol = CBarBinaryMessage38
                Case 779
                    msymbol = CBarBinaryMessage39
                Case 780
                    msymbol = CBarBinaryMessage40
                Case 784
                    msymbol = CBarBinaryMessage41
                Case 785
                    msymbol = CBarBinaryMessage42
                Case 786
                    msymbol = CBarBinaryMessage43
                Case 789
                    msymbol = CBarBinaryMessage44
                Case 850
                    msymbol = CBarBinaryMessage45
                Case 858
                    msymbol = CBarBinaryMessage46
                Case 859
                    msymbol = CBarBinaryMessage47
                Case 860
                    msymbol = CBarBinaryMessage48
                Case 869
                    msymbol = CBarBinaryMessage49
                Case 880
                    msymbol = CBarBinaryMessage50
                Case 885
                    msymbol = CBarBinaryMessage51
                Case 888
                    msymbol = CBarBinaryMessage52
                Case 890
                    msymbol = CBarBinaryMessage53
                Case 899
                    msymbol = CBarBinaryMessage54
                Case 978
                    msymbol = CBarBinaryMessage72
                Case 981, 982
                    msymbol = CBarBinaryMessage55
                Case 955
                    msymbol = CBarBinaryMessage56
                Case 979
                    msymbol = CBarBinaryMessage57
                Case 893
                    msymbol = CBarBinaryMessage59
                Case 977
                    msymbol = CBarBinaryMessage58
                Case 980
                    msymbol = CBarBinaryMessage73

            End Select

        Catch ex As Exception
            ' Any failure inside the lookup is rethrown as OCR_Exception carrying only the
            ' original message.
            Throw New Errors.OCR_Exception(ex.Message)

        End Try
        Return msymbol
    End Function
    ''' <summary>
    ''' Runs the whole decode for one row and returns True only when every stage passes: start/stop
    ''' and width validation, grouping into characters, wide-bar marking, digit conversion, joining
    ''' and the optional checksum. An early False leaves whatever status the failing stage wrote. An
    ''' exception from any stage is caught here and recorded as Invalid_Barcode with its message.
    ''' </summary>
    Public Function Process_2of5(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean

        'for interleaved I25, ODD positions are "narrow", otherwise, "wide'

        Dim rsCharacter As RowStatisticBar.Character
        Dim rsCharacterItem As RowStatisticBar.CharacterItem
        Dim rsI25Item As RowStatisticBar.Item
        Dim lcv As Integer 'row item count
        Dim mValidateStartStopChars As Boolean
        Dim mCharacterSequence As Integer
        Dim mCharacterItemSequence As Integer


        mValidateStartStopChars = True

        Try
            'first: remap rowstatbar items (widths) to rowstatbar characters:

            mValidateStartStopChars = ValidateStartStopC25(RS)
            ' Nothing has been added to RS.Characters yet, so a row rejected here leaves no
            ' partial characters behind.
            If mValidateStartStopChars = False Then Return False

            ' Only a placeholder: lcv = 0 always opens a fresh character before the first item is
            ' added.
            rsCharacter = New RowStatisticBar.Character
            'remapping here...
            'item+item to char map
            mCharacterSequence = 0
            mCharacterItemSequence = 0
            ' Items are cut into characters at index 0, at 6, at Count - 6, and at every tenth
            ' index after 6 that is below Count - 6. With the minimum 22 items the cuts fall at 0,
            ' 6 and 16, giving a 6-item start character, one 10-item data block and a 6-item end
            ' character. With 32 items they fall at 0, 6, 16 and 26, giving blocks of 6, 10, 10
            ' and 6 items.
            For lcv = 0 To RS.Count - 1
                'start reserved item, check digit, stop chars and every data character begin a new character
                If lcv = 0 OrElse lcv = 6 OrElse lcv = RS.Count - 6 OrElse _
                    ((lcv - 6) Mod 10 = 0 And lcv > 6 And lcv < RS.Count - 6) Then
                    rsCharacter = New RowStatisticBar.Character
                    rsCharacter.Sequence = mCharacterSequence
                    mCharacterSequence += 1
                    mCharacterItemSequence = 0
                    ' Characters are appended as they are opened, so list order is scan order,
                    ' which ValidateCheckSum's right-to-left weighting and CreateSymbols' joining
                    ' both depend on.
                    RS.Characters.Add(rsCharacter)
                End If
                rsI25Item = CType(RS.Items(lcv), RowStatisticBar.Item)

                rsCharacterItem = New RowStatisticBar.CharacterItem
                ' Item sequence restarts at 0 in each character; DecideWideBar sorts back on it to
                ' restore scan order after sorting by width.
                rsCharacterItem.Sequence = mCharacterItemSequence
                mCharacterItemSequence += 1
                ' Only width and colour are copied here; whether an item is wide is decided later
                ' per character by DecideWideBar, not from the raw item.
                rsCharacterItem.Width = rsI25Item.Width
                rsCharacterItem.Black = rsI25Item.Black
                rsCharacter.CharacterItems.Add(rsCharacterItem)

            Next lcv


            'special second pass --- "wide bar" switching, watch for overage
            DecideWideBar(RS, True)

            'now decode codes, remove virtual char columns
            If ConvertDigits(RS, True, pBarcodeType) = False Then Return False

            'into symbols, append values, etc.
            CreateSymbols(RS)

            'if so desired, check the checksum value
            If ValidateCheckSum(RS) = False Then Return False

            ' Reaching this line means all stages passed; ValidateCheckSum also returns True
            ' without checking anything when mChecksum is off.
            Return True

        Catch ex As Exception
            ' Exceptions that escape a stage, such as the OCR_Exception that DecideWideBar
            ' rethrows, end here and make the whole row invalid.
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = ex.Message
            Return False

        End Try
    End Function


    ''' <summary>
    ''' Rejects a row before any grouping. The row must have at least 22 width items and a
    ''' non-negative narrow count, and the first six items and last five items must pass the
    ''' alternating odd and even intensity checks. Each full 10-item data block after the first six
    ''' items may hold no more than two clearly wide and three middling items of the checked colour.
    ''' Returns False on the first failed test and sets no status itself.
    ''' </summary>
    Private Function ValidateStartStopC25(ByVal RS As RowStatisticBar) As Boolean

        Dim mValidated As Boolean = True
        Dim mBarSpaceInterLocking As Boolean = False
        Dim r, c As Integer

        'if odd ("0'S") narrow and 1 = wide
        'if even ("1'S") narrow and 0 = wide

        'translation="11211"  'start or stop character
        'start character = "odd set" "even set" "odd" "even" "odd"  OR 11000 01100 01100
        'stop character = "odd set" "even set" "odd" "even" "odd"   OR 10100 01010 00011

        Dim mCount As Integer = RS.Items.Count - 1
        ' 22 equals six start items, one 10-item data block and six end items, the smallest row
        ' Process_2of5 groups into three characters.
        Dim minlength As Integer = 22
        Dim msumOfpositions As Integer = 0
        Dim wNarrowCount As Integer = 0
        Dim mAverageItemWidth As Integer = 0

        ' The same three accumulators go to DecodeParameters and then to every intensity check
        ' below, so each check works from the same sum, narrow count and average width.
        DecodeParameters(RS, msumOfpositions, wNarrowCount, mAverageItemWidth)

        If wNarrowCount < 0 Or RS.Items.Count < minlength Then
            Return False
        End If

        'if no mnemonic, then start at beginning and try to match
        '=========================================================================
        'check mnemonic first, cut to "money", check for Checksum (for now)
        '=========================================================================
        If ubOddIntensitySet(CType(RS.Items(0), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mValidated) = False Then Return False 'start "odd set" narrow
        ' Items 0 to 5 alternate odd and even checks. The odd checks receive mValidated, whose
        ' value is also the colour the block test below counts, and the even checks receive
        ' mBarSpaceInterLocking.
        If ubEvenIntensitySet(CType(RS.Items(1), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mBarSpaceInterLocking) = False Then Return False 'start "even set" wide
        If ubOddIntensitySet(CType(RS.Items(2), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mValidated) = False Then Return False 'start "odd set" narrow
        If ubEvenIntensitySet(CType(RS.Items(3), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mBarSpaceInterLocking) = False Then Return False 'start "even set" narrow
        If ubOddIntensitySet(CType(RS.Items(4), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mValidated) = False Then Return False 'start "odd set" narrow
        If ubEvenIntensitySet(CType(RS.Items(5), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mBarSpaceInterLocking) = False Then Return False 'start "even set" narrow

        'note from study: this check for undersize stop char IS very important
        'lets it read underranged barcodes!
        If ubOddIntensitySet(CType(RS.Items(mCount - 4), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mValidated) = False Then Return False 'stop "odd set" narrow
        ' Stop items are indexed back from the last item, mCount - 4 through mCount, so they are
        ' found whatever the number of data blocks.
        If ubEvenIntensitySet(CType(RS.Items(mCount - 3), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mBarSpaceInterLocking) = False Then Return False 'stop "even set" narrow
        If ubOddIntensitySet(CType(RS.Items(mCount - 2), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mValidated) = False Then Return False 'stop "odd set" narrow
        If ubEvenIntensitySet(CType(RS.Items(mCount - 1), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mBarSpaceInterLocking) = False Then Return False 'stop "even set" narrow
        If ubOddIntensitySet(CType(RS.Items(mCount), RowStatisticBar.Item), msumOfpositions, wNarrowCount, mAverageItemWidth, mValidated) = False Then Return False 'stop "odd set" narrow

        'validate -----check for ability to filter out "mess" (thick with item)
        'easy way to down weight high/low charaters in a set...
        Dim rsI25Item As Item
        Dim startchars As Integer = 6
        Dim stopchars As Integer = 5
        Dim elementsPerCharacter As Integer = 10
        ' Counts whole 10-item blocks between six start and five stop items by integer division:
        ' 22 items give (22 - 11) \ 10 = 1 block and 31 give 2. Items beyond the last whole block
        ' are not tested.
        Dim datachars As Integer = (RS.Items.Count - (startchars + stopchars)) \ elementsPerCharacter
        Dim maxw As Integer = 0
        Dim minw As Integer = 0
        Dim r1 As Integer = -1
        Dim r2 As Integer = -1

        For r = 0 To datachars - 1
            maxw = 0
            minw = 0
            r1 = -1
            r2 = -1
            ' The first pass finds the narrowest (r1) and widest (r2) black item in the block. A
            ' non-black item never sets either value, so both stay -1 only when the block has no
            ' black item.
            For c = 0 To elementsPerCharacter - 1
                rsI25Item = CType(RS.Items(r * elementsPerCharacter + c + startchars), RowStatisticBar.Item)
                If r1 < 0 OrElse rsI25Item.Width < r1 Then
                    If rsI25Item.Black = True Then r1 = rsI25Item.Width
                End If
                If r2 < 0 OrElse rsI25Item.Width > r2 Then
                    If rsI25Item.Black = True Then r2 = rsI25Item.Width
                End If
            Next c

            ' The second pass counts items of colour mValidated above two cut points. An item
            ' above r2 - (r2 - r1) \ 2 is wide (maxw); otherwise an item above r1 + (r2 - r1) \ 2
            ' is middling (minw). With r1 = 2 and r2 = 7 the cuts are 5 and 4, so widths 6 and 7
            ' count as wide and 5 as middling. With r1 = 2 and r2 = 6 both cuts are 4, so minw
            ' stays 0.
            For c = 0 To elementsPerCharacter - 1
                rsI25Item = CType(RS.Items(r * elementsPerCharacter + c + startchars), RowStatisticBar.Item)
                If rsI25Item.Width > r2 - ((r2 - r1) \ 2) AndAlso rsI25Item.Black = mValidated Then
                    maxw = maxw + 1
                ElseIf rsI25Item.Width > r1 + ((r2 - r1) \ 2) AndAlso rsI25Item.Black = mValidated Then
                    minw = minw + 1
                End If
            Next c
            ' More than two wide or more than three middling items in any one block rejects the
            ' whole row; two is also the number of wide flags DecideWideBar assigns per character.
            If maxw > 2 OrElse minw > 3 Then
                Return False
            End If
        Next r

        Return True

    End Function

    ''' <summary>
    ''' Marks as Wide the two widest items of colour BarValue in each character. The items are
    ''' sorted by width, largest first, and the first two matching ones get Wide = True. The list is
    ''' then sorted back by Sequence, so ConvertDigits reads the flags in scan order. A character
    ''' with fewer than two matching items gets only as many flags. Nothing here sets Wide to False.
    ''' </summary>
    Private Sub DecideWideBar(ByVal RS As RowStatisticBar, ByVal BarValue As Boolean)

        Dim rsCharacter As RowStatisticBar.Character
        Dim rsCharacterItem As RowStatisticBar.CharacterItem
        Dim maxchar As Integer
        Dim lcv As Integer
        Dim lcvb As Integer
        Dim midx As Integer

        Try
            With RS
                maxchar = .Characters.Count

                For lcv = 0 To maxchar - 1
                    rsCharacter = CType(.Characters(lcv), RowStatisticBar.Character)

                    'sort first two items (everything rotated around)

                    rsCharacter.CharacterItems.Sort(New CharacterItemSort(CharacterItemSort.SortOrder.WidthDesc))


                    midx = 0
                    For lcvb = 0 To rsCharacter.CharacterItems.Count - 1
                        rsCharacterItem = CType(rsCharacter.CharacterItems(lcvb), RowStatisticBar.CharacterItem)

                        'set limit to 2 (i25 has two wide bars in each char set)
                        If rsCharacterItem.Black = BarValue AndAlso midx < 2 Then
                            ' In a 6-item start character whose three black items are 4, 4 and 2
                            ' wide in scan order, the first two get Wide, which ConvertDigits then
                            ' reads as WWN.
                            rsCharacterItem.Wide = True
                            midx = midx + 1
                        End If
                    Next lcvb
                    'resort

                    rsCharacter.CharacterItems.Sort(New CharacterItemSort(CharacterItemSort.SortOrder.SequenceAsc))

                Next lcv

            End With

        Catch ex As Exception
            ' A sort or cast failure is rethrown as OCR_Exception, which Process_2of5 records as
            ' Invalid_Barcode.
            Throw New Errors.OCR_Exception(ex.Message)

        End Try
    End Sub


    ''' <summary>
    ''' Writes each character's BinaryValues as one W or N per item of colour BarValue, in sequence
    ''' order, then has ConvertBinaryToChar translate it. For Interleaved2of5 only characters
    ''' already typed DataCharacter are translated; other types translate every character with at
    ''' least one matching item. A failed translation copies that character's status onto the row
    ''' and the loop goes on, so the row keeps the status of the last failure and the method returns
    ''' False. An exception also gives False, with no status written.
    ''' </summary>
    Private Function ConvertDigits(ByVal RS As RowStatisticBar, ByVal BarValue As Boolean, _
                                   ByVal pBarcodeType As BarcodeTypes) As Boolean
        Dim rsCharacter As RowStatisticBar.Character
        Dim rsCharacterItem As RowStatisticBar.CharacterItem
        Dim maxchar As Integer
        Dim lcv As Integer
        Dim maxcitem As Integer
        Dim lcvb As Integer
        Dim mBuffer As String = ""
        Dim mItemFound As Boolean = False
        Dim mValidationError As Boolean = False
        Dim mstatus As Boolean = False

        Try
            With RS
                maxchar = .Characters.Count

                For lcv = 0 To maxchar - 1
                    mItemFound = False
                    mBuffer = ""
                    rsCharacter = CType(.Characters(lcv), RowStatisticBar.Character)
                    ' Cleared first so a repeated pass does not append to an earlier pattern.
                    rsCharacter.BinaryValues = ""
                    maxcitem = rsCharacter.CharacterItems.Count

                    For lcvb = 0 To maxcitem - 1
                        rsCharacterItem = CType(rsCharacter.CharacterItems(lcvb), RowStatisticBar.CharacterItem)

                        If rsCharacterItem.Black = BarValue Then
                            mItemFound = True

                            If rsCharacterItem.Wide = True Then
                                mBuffer = "W"
                            Else
                                mBuffer = "N"
                            End If
                            ' A 10-item block with five black items, two of them Wide, yields a
                            ' five-letter pattern such as NWWNN. A character with no black item
                            ' keeps an empty pattern and is skipped below.
                            rsCharacter.BinaryValues = rsCharacter.BinaryValues.Trim + mBuffer.Trim
                        End If
                    Next lcvb

                    If mItemFound = True Then
                        If pBarcodeType <> BarcodeTypes.Interleaved2of5 OrElse rsCharacter.CharacterType = CharacterTypes.DataCharacter Then
                            ' ConvertBinaryToChar retypes the character itself, so the type test
                            ' above uses the type the character had before this call.
                            mstatus = ConvertBinaryToChar(rsCharacter)
                            If mstatus = False Then
                                .StatusCode = rsCharacter.StatusCode
                                .StatusMessage = rsCharacter.StatusMessage
                                mValidationError = True
                            End If
                        End If
                    End If  'if ammended true where valid character found

                Next lcv

                Return Not mValidationError
            End With
        Catch
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Rebuilds BarcodeValue from scratch as the CharacterValue of every DataCharacter, in list
    ''' order. Start and stop characters retyped by ConvertBinaryToChar are left out. The check
    ''' character is still typed DataCharacter at this point, so it stays in the value until
    ''' ValidateCheckSum rebuilds it.
    ''' </summary>
    Private Sub CreateSymbols(ByVal RS As RowStatisticBar)
        Dim rsCharacter As RowStatisticBar.Character
        Dim lcv As Integer
        Dim maxchar As Integer

        With RS

            maxchar = .Characters.Count
            .BarcodeValue = ""

            For lcv = 0 To maxchar - 1
                rsCharacter = CType(.Characters(lcv), RowStatisticBar.Character)
                If rsCharacter.CharacterType = CharacterTypes.DataCharacter Then
                    .BarcodeValue = .BarcodeValue + rsCharacter.CharacterValue
                End If

            Next lcv

        End With
    End Sub

    ''' <summary>
    ''' With mChecksum off this accepts the row at once. Otherwise the second-to-last character is
    ''' taken as the check digit and retyped CheckSumCharacter, which drops it from every
    ''' DataCharacter loop that follows. Data digits are weighted from the right as 3, 1, 3 and so
    ''' on, then summed. For example, data digits 1 2 give 2 x 3 + 1 = 7.
    ''' </summary>
    Private Function ValidateCheckSum(ByVal RS As RowStatisticBar) As Boolean
        If mChecksum = False Then
            Return True
        End If

        Dim rsCharacter As RowStatisticBar.Character
        Dim rsCharacterCheckSum As RowStatisticBar.Character
        Dim lcv As Integer
        Dim mCheckSumValue As Integer = 0
        Dim wMultiWeightChar As Boolean = True  'SWITCH{TRUE = EVEN/FALSE=ODDS}
        ' Counted from the right: Count - 2 is the character just before the last one.
        Dim mCheckSumCharacterLoc As Integer = 2 'defined as right to left character(s)
        Dim lValidatedCheckSum As Boolean = True
        Const mWeightFactor As Integer = 3  '3 money
        Dim lcv1 As Integer
        Dim lcv2 As Integer

        Try
            With RS
                'check the CHECKSUM CHARACTER FIRST 
                'UPC, UCC BARCODES ARE ALWAYS EVEN/ODD MULTIPLIE WITH ONE ONE CHECKSUM WEIGHT

                rsCharacterCheckSum = CType(.Characters(.Characters.Count - mCheckSumCharacterLoc), RowStatisticBar.Character)
                rsCharacterCheckSum.CharacterType = CharacterTypes.CheckSumCharacter
                ' A character whose translation failed holds mErrorCharacter as its value, so this
                ' rejects a check digit that never decoded, without writing a status.
                If rsCharacterCheckSum.CharacterValue.ToString = mErrorCharacter.ToString Then
                    Return False
                End If


                'then validate/calculate barcode value in reverse byte order
                For lcv = .Characters.Count - 1 To 0 Step -1
                    rsCharacter = CType(.Characters(lcv), RowStatisticBar.Character)
                    If rsCharacter.CharacterType = CharacterTypes.DataCharacter Then
                        If rsCharacter.CharacterValue.ToString = mErrorCharacter.ToString Then
                            Return False
                        End If
                        ' wMultiWeightChar starts True, so the rightmost data digit gets weight 3.
                        ' Integer.Parse throws on a non-digit value, which lands in the Catch
                        ' below.
                        If wMultiWeightChar = True Then
                            rsCharacter.CheckSum = Integer.Parse(rsCharacter.CharacterValue) * _
                                mWeightFactor
                            wMultiWeightChar = False
                        Else
                            rsCharacter.CheckSum = Integer.Parse(rsCharacter.CharacterValue)
                            wMultiWeightChar = True
                        End If
                    End If
                Next lcv

                'calculate checksum value by summing all digits
                For lcv1 = 0 To .Characters.Count - 1
                    rsCharacter = CType(.Characters(lcv1), RowStatisticBar.Character)
                    If rsCharacter.CharacterType = CharacterTypes.DataCharacter Then
                        mCheckSumValue = mCheckSumValue + rsCharacter.CheckSum
                    End If
                Next lcv1

                ' The check is 10 minus the sum's last digit, or 0 when that digit is 0. A sum of
                ' 7 gives 3 and a sum of 30 gives 0, so the result is always 0 to 9.
                .CheckSum = mCheckSumValue Mod 10
                If .CheckSum > 0 Then
                    .CheckSum = 10 - .CheckSum
                End If

                ' An empty check character records Invalid_CheckSum_Value but does not return yet;
                ' the value is still rebuilt below, and False comes back through
                ' lValidatedCheckSum.
                If rsCharacterCheckSum.CharacterValue.Trim.Length = 0 Then
                    .StatusCode = StatusCodeTypes.Invalid_CheckSum_Value
                    .StatusMessage = Barcode_InvalidCheckSum01
                    lValidatedCheckSum = False
                End If

                'compare to checksum character
                If rsCharacterCheckSum.CharacterValue.Trim.Length > 0 AndAlso .CheckSum <> _
                        Integer.Parse(rsCharacterCheckSum.CharacterValue) Then
                    ' A check digit that differs from the computed one puts both values in the
                    ' message and rejects the row before BarcodeValue is rebuilt.
                    .StatusCode = StatusCodeTypes.Invalid_CheckSum_Value
                    .StatusMessage = Barcode_InvalidCheckSum02 & _
                        rsCharacterCheckSum.CharacterValue & _
                        Barcode_InvalidCheckSum03 & .CheckSum.ToString
                    Return False
                End If


                ' Rebuilt after the retyping above, so the value CreateSymbols built, which still
                ' held the check digit, becomes the data digits alone.
                .BarcodeValue = ""
                For lcv2 = 0 To .Characters.Count - 1
                    rsCharacter = CType(.Characters(lcv2), RowStatisticBar.Character)
                    If rsCharacter.CharacterType = CharacterTypes.DataCharacter Then
                        .BarcodeValue = .BarcodeValue + rsCharacter.CharacterValue
                    End If
                Next lcv2

                Return lValidatedCheckSum

            End With
        Catch ex As Exception
            ' A non-digit value, or fewer than two characters for the Count - 2 lookup, ends here
            ' as Invalid_CheckSum_Value with the exception text appended.
            RS.StatusCode = StatusCodeTypes.Invalid_CheckSum_Value
            RS.StatusMessage = Barcode_InvalidCheckSum04 & ex.Message
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Translates one character's W/N pattern. The character is first typed DataCharacter with
    ''' No_Error status. WWN and WNW retype it as start and stop with a blank value, and each of the
    ''' ten digit constants gives its digit. The assignment after the Select always writes msymbol,
    ''' so an unmatched pattern ends with mErrorCharacter as its value, Unable_To_Translate status,
    ''' a message carrying the pattern, and a False result.
    ''' </summary>
    Private Function ConvertBinaryToChar(ByVal RSCharacter As RowStatisticBar.Character) As Boolean
        Dim mStatus As Boolean = True
        Dim rsChar As RowStatisticBar.Character
        Dim msymbol As Char
        Dim mbinary As String

        rsChar = RSCharacter

        Try
            msymbol = mErrorCharacter
            rsChar.CharacterType = CharacterTypes.DataCharacter
            rsChar.StatusCode = StatusCodeTypes.No_Error

            'examine buffer to determine character...

            With rsChar
                mbinary = .BinaryValues

                Select Case mbinary
                    'start/stop chars
                    Case "WWN"
                        ' A blank value and a non-data type make CreateSymbols and
                        ' ValidateCheckSum skip start and stop characters.
                        msymbol = " "c
                        .CharacterType = CharacterTypes.StartCharacter
                    Case "WNW"
                        msymbol = " "c
                        .CharacterType = CharacterTypes.StopCharacter

                        'data digits
                    Case I25NARROW_NARROW_WIDE_WIDE_NARROW
                        msymbol = "0"c
                    Case I25WIDE_NARROW_NARROW_NARROW_WIDE
                        msymbol = "1"c
                    Case I25NARROW_WIDE_NARROW_NARROW_WIDE
                        msymbol = "2"c
                    Case I25WIDE_WIDE_NARROW_NARROW_NARROW
                        msymbol = "3"c
                    Case I25NARROW_NARROW_WIDE_NARROW_WIDE
                        msymbol = "4"c
                    Case I25WIDE_NARROW_WIDE_NARROW_NARROW
                        msymbol = "5"c
                    Case I25NARROW_WIDE_WIDE_NARROW_NARROW
                        msymbol = "6"c
                    Case I25NARROW_NARROW_NARROW_WIDE_WIDE
                        msymbol = "7"c
                    Case I25WIDE_NARROW_NARROW_WIDE_NARROW
                        msymbol = "8"c
                    Case I25NARROW_WIDE_NARROW_WIDE_NARROW
                        msymbol = "9"c

                    Case Else
                        .CharacterValue = "?"
                        .StatusCode = StatusCodeTypes.Unable_To_Translate
                        .StatusMessage = Barcode_23bit_ConversionError & .BinaryValues
                        mStatus = False
                End Select

                .CharacterValue = msymbol.ToString
            End With

            Return mStatus

        Catch
            ' Any exception gives False and leaves the status fields as they were when it was
            ' thrown.
            Return False

        End Try

    End Function

End Class
