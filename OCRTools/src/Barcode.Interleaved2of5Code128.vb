' Decodes one scanned row of bar and space widths, held in a RowStatisticBar, as either
' Interleaved 2 of 5 or Code 128. For Interleaved 2 of 5, Process_2of5Int first checks the raw
' start, stop and narrow/wide layout. It then splits the items into a start character, bar/space
' pairs of interleaved data characters and a stop character, and runs start validation, wide-bar
' decisions, digit conversion, symbol creation and checksum validation in that order. For Code
' 128, Process_Code128 repeats Determine_Start_Characters_128 with different width offsets until
' one attempt passes. Each attempt cuts the items into six-item characters, tracks narrow widths,
' builds an 11-digit binary string per character and hands it to Code128_Character_To_Value. Every
' step reads and writes the same RowStatisticBar (Characters, StatusCode, StatusMessage,
' BarcodeValue), so later steps depend on what earlier ones left there.
Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Public NotInheritable Class Barcode


#Region "Code128"

#Region "Interleaved 2 of 5"

    ''' <summary>
    ''' Process R/S Bar to determine barcode characters (Interleaved 2 of 5).
    ''' </summary>
    Public Function Process_2of5Int(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean
        ' Sequence counter shared by every character created below: the start character gets 0,
        ' each interleaved pair takes two consecutive numbers (bar character first, then space
        ' character), and the stop character takes the next one.
        Dim StartSequence As Integer = 0
        ' Separate item counters for a pair's bar character and its space character, because their
        ' items alternate in RS.Items but each character numbers its own items from 0.
        Dim SequentialItemIndex As Integer = 0
        Dim SequentialItemIndex_White As Integer = 0
        ' False while filling the start or stop character, where every item goes to one character;
        ' True inside a data pair, where items are split by colour.
        Dim UsingMultipleCharacters As Boolean = False
        Dim I As Integer = 0
        Dim Success As Boolean = True
        Dim ReturnSuccess As Boolean = True
        Dim Character As RowStatisticBar.Character = New RowStatisticBar.Character
        Dim Character_White As RowStatisticBar.Character = New RowStatisticBar.Character
        Dim CharacterItem As RowStatisticBar.CharacterItem

        Try

            ' Rejects the row before anything is added to RS.Characters.
            Success = Determine_NarrowWide(RS)
            If Not Success Then
                Return False
            End If

            Dim ItemCount As Integer = RS.Items.Count
            ' Boundaries fall at item 0 (start), at ItemCount-3 (stop, the last three items) and
            ' at 4, 14, 24 and so on between them. With 27 items, the start takes items 0-3, pairs
            ' begin at 4 and 14 and cover items 4-23, and the stop begins at 24; 24 is kept out of
            ' the pair test by I < ItemCount-3 and is caught by the stop test instead.
            For I = 0 To ItemCount - 1

                'Obtain Characters from Item.
                If I = 0 OrElse I = (ItemCount - 3) _
                OrElse (((I - 4) Mod 10 = 0) AndAlso I > 3 AndAlso I < ItemCount - 3) Then

                    'start of character.
                    If I = 0 OrElse I = ItemCount - 3 Then
                        UsingMultipleCharacters = False
                    Else
                        UsingMultipleCharacters = True
                    End If

                    ' A fresh object is created at each boundary; later items keep appending to
                    ' whichever Character and Character_White are current until the next boundary.
                    Character = New RowStatisticBar.Character
                    Character.Sequence = StartSequence
                    StartSequence = StartSequence + 1
                    Character.CharacterType = CharacterTypes.DataCharacter

                    ' Type is only changed to start or stop outside pairs, so both members of
                    ' every pair stay data characters.
                    If Not UsingMultipleCharacters AndAlso I = 0 Then
                        Character.CharacterType = CharacterTypes.StartCharacter
                    End If
                    If Not UsingMultipleCharacters AndAlso I = ItemCount - 3 Then
                        Character.CharacterType = CharacterTypes.StopCharacter
                    End If
                    ' Reset only at a boundary; within a pair, the bar counter and the space
                    ' counter run independently.
                    SequentialItemIndex = 0
                    RS.Characters.Add(Character)

                    ' The bar character is added to RS.Characters before its space character, so
                    ' each pair appears in the list as bar-then-space with consecutive sequences.
                    If UsingMultipleCharacters Then
                        Character_White = New RowStatisticBar.Character
                        Character_White.Sequence = StartSequence
                        StartSequence = StartSequence + 1
                        Character_White.CharacterType = CharacterTypes.DataCharacter
                        SequentialItemIndex_White = 0
                        RS.Characters.Add(Character_White)
                    End If

                End If

                ' Width and colour are copied into new CharacterItems; RS.Items itself is not
                ' changed.
                Dim Item As RowStatisticBar.Item = CType(RS.Items(I), RowStatisticBar.Item)

                ' Start and stop characters keep bars and spaces together in item order.
                If Not UsingMultipleCharacters Then
                    CharacterItem = New RowStatisticBar.CharacterItem
                    CharacterItem.Sequence = SequentialItemIndex
                    SequentialItemIndex = SequentialItemIndex + 1
                    CharacterItem.Width = Item.Width
                    CharacterItem.Black = Item.Black
                    Character.CharacterItems.Add(CharacterItem)
                End If

                ' Inside a pair, bars go to the first character and spaces to the second, which
                ' separates the two digits interleaved in the ten items.
                If UsingMultipleCharacters Then
                    If Item.Black Then
                        CharacterItem = New RowStatisticBar.CharacterItem
                        CharacterItem.Sequence = SequentialItemIndex
                        SequentialItemIndex = SequentialItemIndex + 1
                        CharacterItem.Width = Item.Width
                        CharacterItem.Black = Item.Black
                        Character.CharacterItems.Add(CharacterItem)
                    Else
                        CharacterItem = New RowStatisticBar.CharacterItem
                        CharacterItem.Sequence = SequentialItemIndex_White
                        SequentialItemIndex_White = SequentialItemIndex_White + 1
                        CharacterItem.Width = Item.Width
                        CharacterItem.Black = Item.Black
                        Character_White.CharacterItems.Add(CharacterItem)
                    End If
                End If

            Next

            ' The ITF check runs only when the 2of5 start check fails, and it then overwrites
            ' that check's status. When neither matches, cleanup is skipped and the row fails.
            If Determine_Start_Characters_2of5(RS) OrElse Determine_Start_Characters_ITF(RS) Then

                'Scan for invalid items.
                DecideWideBar(RS, True)
                ' Run once per colour, True first and then False; ConvertDigits below uses the
                ' same order.
                DecideWideBar(RS, False)

                'Scan for small items that must be filtered.
                Success = ConvertDigits(RS, True, pBarcodeType)
                ' A failing step only clears ReturnSuccess; later steps still run, so each can
                ' record its own result on RS.
                If Not Success Then
                    ReturnSuccess = False
                End If

                'Scan for small items that must be filtered.
                Success = ConvertDigits(RS, False, pBarcodeType)
                If Not Success Then
                    ReturnSuccess = False
                End If

                'Scan for invalid items.
                CreateSymbols(RS)

                ' The checksum runs last, after CreateSymbols, and its failure joins the digit
                ' conversion failures in one result.
                Success = ValidateCheckSum(RS)
                If Not Success Then
                    ReturnSuccess = False
                End If

            Else
                ' No decoding steps run for a row without a recognised start pattern.
                ReturnSuccess = False
            End If

            Return ReturnSuccess

        Catch ex As System.Exception
            ' Any exception from the steps above becomes an Invalid_Barcode status carrying the
            ' exception text, so callers get False instead of an exception.
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Accepts the first character as a 2 of 5 start only if it has exactly four items, coloured
    ''' bar-space-bar-space, with no item twice as wide as another. Each failure writes its own
    ''' message to RS before returning False.
    ''' </summary>
    Private Function Determine_Start_Characters_2of5(ByVal R As RowStatisticBar) As Boolean
        Dim RS As RowStatisticBar = R
        Try
            Dim Character As RowStatisticBar.Character = CType(RS.Characters(0), RowStatisticBar.Character)
            If Character.CharacterItems.Count <> 4 Then
                RS.StatusCode = StatusCodeTypes.Invalid_Start_Character
                RS.StatusMessage = Err.Interleaved_2_of_5
                Return False
            End If

            Dim CharacterItem_1 As RowStatisticBar.CharacterItem = CType(Character.CharacterItems(0), RowStatisticBar.CharacterItem)
            Dim CharacterItem_2 As RowStatisticBar.CharacterItem = CType(Character.CharacterItems(1), RowStatisticBar.CharacterItem)
            Dim CharacterItem_3 As RowStatisticBar.CharacterItem = CType(Character.CharacterItems(2), RowStatisticBar.CharacterItem)
            Dim CharacterItem_4 As RowStatisticBar.CharacterItem = CType(Character.CharacterItems(3), RowStatisticBar.CharacterItem)

            ' Expected colours: item 1 bar, item 2 space, item 3 bar, item 4 space.
            If Not CharacterItem_1.Black OrElse CharacterItem_2.Black OrElse Not CharacterItem_3.Black OrElse CharacterItem_4.Black Then
                RS.StatusCode = StatusCodeTypes.Invalid_Start_Character
                RS.StatusMessage = Err.Start_Character_2of5
                Return False
            End If

            ' All ordered pairs are compared, skipping an item against itself by Sequence. Widths
            ' 3,3,5,3 pass because 5 < 6, while 3,3,6,3 fail because 6 >= 3*2, so every start item
            ' must be narrow compared with every other.
            For CharacterItem_1_Index As Integer = 0 To Character.CharacterItems.Count - 1
                CharacterItem_1 = CType(Character.CharacterItems(CharacterItem_1_Index), RowStatisticBar.CharacterItem)
                For CharacterItem_2_Index As Integer = 0 To Character.CharacterItems.Count - 1
                    CharacterItem_2 = CType(Character.CharacterItems(CharacterItem_2_Index), RowStatisticBar.CharacterItem)
                    If CharacterItem_1.Sequence <> CharacterItem_2.Sequence Then
                        If CharacterItem_1.Width >= CharacterItem_2.Width * 2 Then
                            RS.StatusCode = StatusCodeTypes.Invalid_Start_Character
                            RS.StatusMessage = Err.Start_Character_Width_2of5
                            Return False
                        End If
                    End If
                Next
            Next

            Return True
        Catch
            ' Any exception while reading the items is reported as an invalid barcode, not an
            ' invalid start.
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = Err.Determine_Start_Characters_2of5
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Accepts a three-item first character coloured bar-space-bar whose first bar is at least
    ''' twice as wide as each of the other two.
    ''' </summary>
    Private Function Determine_Start_Characters_ITF(ByVal R As RowStatisticBar) As Boolean
        Dim RS As RowStatisticBar = R
        Try
            Dim Character As RowStatisticBar.Character = CType(RS.Characters(0), RowStatisticBar.Character)
            If Character.CharacterItems.Count <> 3 Then
                RS.StatusCode = StatusCodeTypes.Invalid_Start_Character
                RS.StatusMessage = Err.Determine_Start_Characters_ITF1
                Return False
            End If

            Dim CharacterItem_1 As RowStatisticBar.CharacterItem = CType(Character.CharacterItems(0), RowStatisticBar.CharacterItem)
            Dim CharacterItem_2 As RowStatisticBar.CharacterItem = CType(Character.CharacterItems(1), RowStatisticBar.CharacterItem)
            Dim CharacterItem_3 As RowStatisticBar.CharacterItem = CType(Character.CharacterItems(2), RowStatisticBar.CharacterItem)

            If Not CharacterItem_1.Black OrElse CharacterItem_2.Black OrElse Not CharacterItem_3.Black Then
                RS.StatusCode = StatusCodeTypes.Invalid_Start_Character
                RS.StatusMessage = Err.Determine_Start_Characters_ITF2
                Return False
            End If

            ' Example: widths 8,3,4 pass (8 >= 6 and 8 >= 8); widths 7,4,3 fail because 7 < 4*2.
            If CharacterItem_1.Width < CharacterItem_2.Width * 2 OrElse CharacterItem_1.Width < CharacterItem_3.Width * 2 Then
                RS.StatusCode = StatusCodeTypes.Invalid_Start_Character
                RS.StatusMessage = Err.Determine_Start_Characters_ITF3
                Return False
            End If

            Return True
        Catch
            ' Exceptions here are reported as an invalid barcode rather than a start mismatch.
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = Err.Determine_Start_Characters_ITF
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Checks the raw item layout before any characters are built. The row needs enough items, the
    ''' first four and last three items must pass the narrow/wide tests, and each ten-item block
    ''' between them may hold only a limited number of wide items. Returns False without setting any
    ''' status.
    ''' </summary>
    Private Function Determine_NarrowWide(ByVal RS As RowStatisticBar) As Boolean
        ' Flags passed to IsNarrowWide: items 0 and 2 and the last item get True, and the items
        ' between them get False. The same True value selects which colour is counted in the block
        ' loop.
        Dim HasWideWhite As Boolean = True
        Dim WhiteWideSpacing As Boolean = False
        ' Index of the last item, not a count; the stop checks read ItemCount-2, ItemCount-1 and
        ' ItemCount.
        Dim ItemCount As Integer = RS.Items.Count - 1
        ' 4 start items + 10 items of one pair + 3 stop items = 17.
        Dim MinimumBarcodeItemCount As Integer = 17
        Dim NarrowWidth As Integer = 0
        Dim NarrowWidth_Black As Integer = 0
        Dim NarrowWidth_White As Integer = 0
        ' An overload with the same name supplies the three narrow widths; a negative black narrow
        ' width ends the check below.
        Determine_NarrowWide(RS, NarrowWidth, NarrowWidth_Black, NarrowWidth_White)

        'Minimum barcode requires start, stop and one character pair.
        If NarrowWidth_Black < 0 OrElse RS.Items.Count < MinimumBarcodeItemCount Then
            Return False
        End If

        'Verify Start Items.  100% of values must be exact to continue.
        If Not IsNarrowWide(CType(RS.Items(0), RowStatisticBar.Item), NarrowWidth, NarrowWidth_Black, NarrowWidth_White, HasWideWhite) _
        OrElse Not IsNarrowWide(CType(RS.Items(1), RowStatisticBar.Item), NarrowWidth, NarrowWidth_Black, NarrowWidth_White, WhiteWideSpacing) _
        OrElse Not IsNarrowWide(CType(RS.Items(2), RowStatisticBar.Item), NarrowWidth, NarrowWidth_Black, NarrowWidth_White, HasWideWhite) _
        OrElse Not IsNarrowWide(CType(RS.Items(3), RowStatisticBar.Item), NarrowWidth, NarrowWidth_Black, NarrowWidth_White, WhiteWideSpacing) Then

            'Start item does not match.
            Return False
        End If

        'Verify Stop Items.  100% of values must be exact to continue.
        If Not IsNarrowWideStop(CType(RS.Items(ItemCount - 2), RowStatisticBar.Item), NarrowWidth, NarrowWidth_Black, NarrowWidth_White, HasWideWhite) _
        OrElse Not IsNarrowWide(CType(RS.Items(ItemCount - 1), RowStatisticBar.Item), NarrowWidth, NarrowWidth_Black, NarrowWidth_White, WhiteWideSpacing) _
        OrElse Not IsNarrowWide(CType(RS.Items(ItemCount), RowStatisticBar.Item), NarrowWidth, NarrowWidth_Black, NarrowWidth_White, HasWideWhite) Then

            'Stop item does not match.
            Return False
        End If

        Dim StartChars As Integer = 4
        Dim StopChars As Integer = 3
        Dim CharItems As Integer = 10
        ' Whole ten-item blocks between start and stop. With 37 items, (37 - 7) \ 10 = 3, and
        ' leftover items past the last full block are not checked.
        Dim CharCount As Integer = (RS.Items.Count - (StartChars + StopChars)) \ CharItems
        Dim BlackWideCount As Integer = 0
        Dim WhiteWideCount As Integer = 0
        ' -1 marks "not set yet"; both values are reset for every block.
        Dim BlackNarrowWidth As Integer = -1
        Dim WhiteNarrowWidth As Integer = -1
        Dim Item As RowStatisticBar.Item
        For CharIndex As Integer = 0 To CharCount - 1
            BlackWideCount = 0
            WhiteWideCount = 0
            BlackNarrowWidth = -1
            WhiteNarrowWidth = -1
            For CharItemIndex As Integer = 0 To CharItems - 1
                Item = CType(RS.Items(CharIndex * CharItems + CharItemIndex + StartChars), RowStatisticBar.Item)
                ' BlackNarrowWidth ends as the narrowest bar in the block and WhiteNarrowWidth as
                ' the widest bar; spaces never update either value, although the width comparison
                ' is evaluated before the colour test.
                If BlackNarrowWidth < 0 OrElse Item.Width < BlackNarrowWidth Then
                    If Item.Black Then
                        BlackNarrowWidth = Item.Width
                    End If
                End If
                If WhiteNarrowWidth < 0 OrElse Item.Width > WhiteNarrowWidth Then
                    If Item.Black Then
                        WhiteNarrowWidth = Item.Width
                    End If
                End If
            Next
            For CharItemIndex As Integer = 0 To CharItems - 1
                Item = CType(RS.Items(CharIndex * CharItems + CharItemIndex + StartChars), RowStatisticBar.Item)
                ' Both thresholds sit about halfway between the narrowest and widest bar, and only
                ' bars are counted, because Item.Black is compared with HasWideWhite (True). With
                ' B=3 and W=8, (8-3)\2=2, so a bar wider than 6 counts in BlackWideCount and a bar
                ' of exactly 6 (above 3+2=5) counts in WhiteWideCount. With B=3 and W=9, both
                ' thresholds equal 6.
                If Item.Width > WhiteNarrowWidth - (WhiteNarrowWidth - BlackNarrowWidth) \ 2 AndAlso Item.Black = HasWideWhite Then
                    BlackWideCount = BlackWideCount + 1
                ElseIf Item.Width > BlackNarrowWidth + (WhiteNarrowWidth - BlackNarrowWidth) \ 2 AndAlso Item.Black = HasWideWhite Then
                    WhiteWideCount = WhiteWideCount + 1
                End If
            Next

            ' More than two in the first count or more than three in the second rejects the whole
            ' row.
            If BlackWideCount > 2 OrElse WhiteWideCount > 3 Then
                Return False
            End If
        Next

        Return True
    End Function

#End Region

#Region "Code 128"

    ''' <summary>
    ''' Process R/S Bar to determine barcode characters (Code 128, EAN128).
    ''' </summary>
    Public Function Process_Code128(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean
        ' Tries to decode the row as Code 128 by repeating a full character decode with different
        ' width corrections until one attempt passes.
        Dim Success As Boolean = True
        Try

            ' Every character is read as exactly six items, so a row whose item count is not a
            ' multiple of six is rejected before decoding.
            If RS.Items.Count Mod 6 <> 0 Then
                Return False
            End If

            Dim Item_1 As RowStatisticBar.Item = CType(RS.Items(0), RowStatisticBar.Item)
            Dim Item_3 As RowStatisticBar.Item = CType(RS.Items(2), RowStatisticBar.Item)
            ' The first item must exceed the third by more than a third of its own width. Example:
            ' widths 9 and 5 pass (9 > 5 + 3); widths 9 and 6 fail (9 <= 6 + 3).
            If Item_1.Width <= Item_3.Width + Item_1.Width \ 3 Then
                Return False
            End If

            ' For each ItemIndex from 0 to 2, six attempts run. The amounts added to bar and space
            ' widths are (ItemIndex, ItemIndex), (0, ItemIndex) and (ItemIndex, 0), each first
            ' without and then with pAddToSpaceItemWidth. At ItemIndex 0, all three pairs are (0,
            ' 0), so only the flag differs.
            For ItemIndex As Integer = 0 To 2
                Success = Determine_Start_Characters_128(RS, ItemIndex, pBarcodeType, ItemIndex, ItemIndex, False)
                If Success Then
                    Exit For
                End If

                ' Each attempt appends characters to RS.Characters and may set RS status, so
                ' ResetRow runs before the next one. A successful attempt exits without it and
                ' keeps its decoded state on RS.
                ResetRow(RS)
                Success = Determine_Start_Characters_128(RS, ItemIndex, pBarcodeType, 0, ItemIndex, False)
                If Success Then
                    Exit For
                End If

                ResetRow(RS)
                Success = Determine_Start_Characters_128(RS, ItemIndex, pBarcodeType, ItemIndex, 0, False)
                If Success Then
                    Exit For
                End If

                ResetRow(RS)
                Success = Determine_Start_Characters_128(RS, ItemIndex, pBarcodeType, ItemIndex, ItemIndex, True)
                If Success Then
                    Exit For
                End If

                ResetRow(RS)
                Success = Determine_Start_Characters_128(RS, ItemIndex, pBarcodeType, 0, ItemIndex, True)
                If Success Then
                    Exit For
                End If

                ResetRow(RS)
                Success = Determine_Start_Characters_128(RS, ItemIndex, pBarcodeType, ItemIndex, 0, True)
                If Success Then
                    Exit For
                End If

                ' The row is also reset after the last failed attempt, and Success stays False.
                ResetRow(RS)
            Next
            Return Success

        Catch ex As System.Exception
            ' Unexpected exceptions become an Invalid_Barcode status with the exception text.
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds the shared mCode128 table once; later calls return immediately because of
    ''' mCode128Initialized.
    ''' </summary>
    Private Sub InitializeItems()

        If mCode128Initialized Then
            Exit Sub
        End If

        ' Cleared first so that the 107 entries added below are the table's only contents.
        mCode128.Clear()
        ' Each entry passes the symbol value, a name from Err, two characters and the value again.
        ' For values 0-63, both characters are the same printable symbol.
        mCode128.Add(New Code128(0, Err.Code128_0, " "c, " "c, 0))
        mCode128.Add(New Code128(1, Err.Code128_1, "!"c, "!"c, 1))
        mCode128.Add(New Code128(2, Err.Code128_2, """"c, """"c, 2))
        mCode128.Add(New Code128(3, Err.Code128_3, "#"c, "#"c, 3))
        mCode128.Add(New Code128(4, Err.Code128_4, "$"c, "$"c, 4))
        mCode128.Add(New Code128(5, Err.Code128_5, "%"c, "%"c, 5))
        mCode128.Add(New Code128(6, Err.Code128_6, "&"c, "&"c, 6))
        mCode128.Add(New Code128(7, Err.Code128_7, "'"c, "'"c, 7))
        mCode128.Add(New Code128(8, Err.Code128_8, "("c, "("c, 8))
        mCode128.Add(New Code128(9, Err.Code128_9, ")"c, ")"c, 9))
        mCode128.Add(New Code128(10, Err.Code128_10, "*"c, "*"c, 10))
        mCode128.Add(New Code128(11, Err.Code128_11, "+"c, "+"c, 11))
        mCode128.Add(New Code128(12, Err.Code128_12, ","c, ","c, 12))
        mCode128.Add(New Code128(13, Err.Code128_13, "-"c, "-"c, 13))
        mCode128.Add(New Code128(14, Err.Code128_14, "."c, "."c, 14))
        mCode128.Add(New Code128(15, Err.Code128_15, "/"c, "/"c, 15))
        mCode128.Add(New Code128(16, Err.Code128_16, "0"c, "0"c, 16))
        mCode128.Add(New Code128(17, Err.Code128_17, "1"c, "1"c, 17))
        mCode128.Add(New Code128(18, Err.Code128_18, "2"c, "2"c, 18))
        mCode128.Add(New Code128(19, Err.Code128_19, "3"c, "3"c, 19))
        mCode128.Add(New Code128(20, Err.Code128_20, "4"c, "4"c, 20))
        mCode128.Add(New Code128(21, Err.Code128_21, "5"c, "5"c, 21))
        mCode128.Add(New Code128(22, Err.Code128_22, "6"c, "6"c, 22))
        mCode128.Add(New Code128(23, Err.Code128_23, "7"c, "7"c, 23))
        mCode128.Add(New Code128(24, Err.Code128_24, "8"c, "8"c, 24))
        mCode128.Add(New Code128(25, Err.Code128_25, "9"c, "9"c, 25))
        mCode128.Add(New Code128(26, Err.Code128_26, ":"c, ":"c, 26))
        mCode128.Add(New Code128(27, Err.Code128_27, ";"c, ";"c, 27))
        mCode128.Add(New Code128(28, Err.Code128_28, "<"c, "<"c, 28))
        mCode128.Add(New Code128(29, Err.Code128_29, "="c, "="c, 29))
        mCode128.Add(New Code128(30, Err.Code128_30, ">"c, ">"c, 30))
        mCode128.Add(New Code128(31, Err.Code128_31, "?"c, "?"c, 31))
        mCode128.Add(New Code128(32, Err.Code128_32, "@"c, "@"c, 32))
        mCode128.Add(New Code128(33, Err.Code128_33, "A"c, "A"c, 33))
        mCode128.Add(New Code128(34, Err.Code128_34, "B"c, "B"c, 34))
        mCode128.Add(New Code128(35, Err.Code128_35, "C"c, "C"c, 35))
        mCode128.Add(New Code128(36, Err.Code128_36, "D"c, "D"c, 36))
        mCode128.Add(New Code128(37, Err.Code128_37, "E"c, "E"c, 37))
        mCode128.Add(New Code128(38, Err.Code128_38, "F"c, "F"c, 38))
        mCode128.Add(New Code128(39, Err.Code128_39, "G"c, "G"c, 39))
        mCode128.Add(New Code128(40, Err.Code128_40, "H"c, "H"c, 40))
        mCode128.Add(New Code128(41, Err.Code128_41, "I"c, "I"c, 41))
        mCode128.Add(New Code128(42, Err.Code128_42, "J"c, "J"c, 42))
        mCode128.Add(New Code128(43, Err.Code128_43, "K"c, "K"c, 43))
        mCode128.Add(New Code128(44, Err.Code128_44, "L"c, "L"c, 44))
        mCode128.Add(New Code128(45, Err.Code128_45, "M"c, "M"c, 45))
        mCode128.Add(New Code128(46, Err.Code128_46, "N"c, "N"c, 46))
        mCode128.Add(New Code128(47, Err.Code128_47, "O"c, "O"c, 47))
        mCode128.Add(New Code128(48, Err.Code128_48, "P"c, "P"c, 48))
        mCode128.Add(New Code128(49, Err.Code128_49, "Q"c, "Q"c, 49))
        mCode128.Add(New Code128(50, Err.Code128_50, "R"c, "R"c, 50))
        mCode128.Add(New Code128(51, Err.Code128_51, "S"c, "S"c, 51))
        mCode128.Add(New Code128(52, Err.Code128_52, "T"c, "T"c, 52))
        mCode128.Add(New Code128(53, Err.Code128_53, "U"c, "U"c, 53))
        mCode128.Add(New Code128(54, Err.Code128_54, "V"c, "V"c, 54))
        mCode128.Add(New Code128(55, Err.Code128_55, "W"c, "W"c, 55))
        mCode128.Add(New Code128(56, Err.Code128_56, "X"c, "X"c, 56))
        mCode128.Add(New Code128(57, Err.Code128_57, "Y"c, "Y"c, 57))
        mCode128.Add(New Code128(58, Err.Code128_58, "Z"c, "Z"c, 58))
        mCode128.Add(New Code128(59, Err.Code128_59, "["c, "["c, 59))
        mCode128.Add(New Code128(60, Err.Code128_60, "\"c, "\"c, 60))
        mCode128.Add(New Code128(61, Err.Code128_61, "]"c, "]"c, 61))
        mCode128.Add(New Code128(62, Err.Code128_62, "^"c, "^"c, 62))
        mCode128.Add(New Code128(63, Err.Code128_63, "_"c, "_"c, 63))
        ' For 64-94, the two characters differ: the first runs through ChrW(0)-ChrW(30) and the
        ' second through backquote to tilde, matching Code 128 sets A and B.
        mCode128.Add(New Code128(64, Err.Code128_64, ChrW(0), "`"c, 64))
        mCode128.Add(New Code128(65, Err.Code128_65, ChrW(1), "a"c, 65))
        mCode128.Add(New Code128(66, Err.Code128_66, ChrW(2), "b"c, 66))
        mCode128.Add(New Code128(67, Err.Code128_67, ChrW(3), "c"c, 67))
        mCode128.Add(New Code128(68, Err.Code128_68, ChrW(4), "d"c, 68))
        mCode128.Add(New Code128(69, Err.Code128_69, ChrW(5), "e"c, 69))
        mCode128.Add(New Code128(70, Err.Code128_70, ChrW(6), "f"c, 70))
        mCode128.Add(New Code128(71, Err.Code128_71, ChrW(7), "g"c, 71))
        mCode128.Add(New Code128(72, Err.Code128_72, ChrW(8), "h"c, 72))
        mCode128.Add(New Code128(73, Err.Code128_73, ChrW(9), "i"c, 73))
        mCode128.Add(New Code128(74, Err.Code128_74, ChrW(10), "j"c, 74))
        mCode128.Add(New Code128(75, Err.Code128_75, ChrW(11), "k"c, 75))
        mCode128.Add(New Code128(76, Err.Code128_76, ChrW(12), "l"c, 76))
        mCode128.Add(New Code128(77, Err.Code128_77, ChrW(13), "m"c, 77))
        mCode128.Add(New Code128(78, Err.Code128_78, ChrW(14), "n"c, 78))
        mCode128.Add(New Code128(79, Err.Code128_79, ChrW(15), "o"c, 79))
        mCode128.Add(New Code128(80, Err.Code128_80, ChrW(16), "p"c, 80))
        mCode128.Add(New Code128(81, Err.Code128_81, ChrW(17), "q"c, 81))
        mCode128.Add(New Code128(82, Err.Code128_82, ChrW(18), "r"c, 82))
        mCode128.Add(New Code128(83, Err.Code128_83, ChrW(19), "s"c, 83))
        mCode128.Add(New Code128(84, Err.Code128_84, ChrW(20), "t"c, 84))
        mCode128.Add(New Code128(85, Err.Code128_85, ChrW(21), "u"c, 85))
        mCode128.Add(New Code128(86, Err.Code128_86, ChrW(22), "v"c, 86))
        mCode128.Add(New Code128(87, Err.Code128_87, ChrW(23), "w"c, 87))
        mCode128.Add(New Code128(88, Err.Code128_88, ChrW(24), "x"c, 88))
        mCode128.Add(New Code128(89, Err.Code128_89, ChrW(25), "y"c, 89))
        mCode128.Add(New Code128(90, Err.Code128_90, ChrW(26), "z"c, 90))
        mCode128.Add(New Code128(91, Err.Code128_91, ChrW(27), "{"c, 91))
        mCode128.Add(New Code128(92, Err.Code128_92, ChrW(28), "|"c, 92))
        mCode128.Add(New Code128(93, Err.Code128_93, ChrW(29), "}"c, 93))
        mCode128.Add(New Code128(94, Err.Code128_94, ChrW(30), "~"c, 94))
        ' Value 95 pairs ChrW(0) with ChrW(127).
        mCode128.Add(New Code128(95, Err.Code128_95, ChrW(0), ChrW(127), 95))
        ' Values 96-102 and the start and stop symbols carry ChrW(0) in both character slots,
        ' since they stand for control symbols rather than text.
        mCode128.Add(New Code128(96, Err.Code128_96, ChrW(0), ChrW(0), 96))
        mCode128.Add(New Code128(97, Err.Code128_97, ChrW(0), ChrW(0), 97))
        mCode128.Add(New Code128(98, Err.Code128_98, ChrW(0), ChrW(0), 98))
        mCode128.Add(New Code128(99, Err.Code128_99, ChrW(0), ChrW(0), 99))
        mCode128.Add(New Code128(100, Err.Code128_100, ChrW(0), ChrW(0), 100))
        mCode128.Add(New Code128(101, Err.Code128_101, ChrW(0), ChrW(0), 101))
        mCode128.Add(New Code128(102, Err.Code128_102, ChrW(0), ChrW(0), 102))
        mCode128.Add(New Code128(START_A, Err.Code128_Start_A, ChrW(0), ChrW(0), START_A))
        mCode128.Add(New Code128(START_B, Err.Code128_Start_B, ChrW(0), ChrW(0), START_B))
        mCode128.Add(New Code128(START_C, Err.Code128_Start_C, ChrW(0), ChrW(0), START_C))
        mCode128.Add(New Code128(STOP_CHARACTER, Err.Code128_Stop, ChrW(0), ChrW(0), STOP_CHARACTER))
        ' Set only after the whole table is filled.
        mCode128Initialized = True
    End Sub

    Private Function Determine_Start_Characters_128(ByVal RS As RowStatisticBar, ByVal ItemStartIndex As Integer,
     ByVal pBarcodeType As BarcodeTypes, ByVal ItemSpaceStartIndex As Integer, ByVal ItemSpaceStopIndex As Integer, ByVal pAddToSpaceItemWidth As Boolean) As Boolean

        ' Performs one full decode attempt. It splits the items into six-item characters with
        ' width offsets applied, records narrow widths, turns each character into an 11-digit
        ' binary string and then into a value, and finally checks the sequence and the assembled
        ' value.
        Dim CharacterSequence As Integer = 0
        Dim CharacterItemSequence As Integer = 0
        Dim CharacterCount As Integer = 0
        Dim CharacterSet As Integer = 0
        Dim Success As Boolean = True
        Dim Character As New Code128(0, "", " "c, " "c, 0)
        Dim Character2 As New RowStatisticBar.Character
        Dim CharacterItem As RowStatisticBar.CharacterItem
        Dim Item As RowStatisticBar.Item

        Try
            ' InitializeItems returns at once after its first run, so calling it on every attempt
            ' costs little.
            InitializeItems()
            ' -1 is the "no width yet" marker for the row minimums computed below; resetting them
            ' on each attempt keeps one attempt's offsets out of the next.
            RS.NarrowWidth = -1
            RS.NarrowWidth_Black = -1
            RS.NarrowWidth_White = -1

            For J As Integer = 0 To RS.Items.Count - 1
                Item = CType(RS.Items(J), RowStatisticBar.Item)
                ' Items 0-5 form character 0, items 6-11 character 1, and so on; Process_Code128
                ' has already ensured the count is a multiple of six.
                If J Mod 6 = 0 Then
                    Character2 = New RowStatisticBar.Character
                    Character2.Sequence = CharacterSequence
                    CharacterSequence = CharacterSequence + 1
                    CharacterItemSequence = 0
                    RS.Characters.Add(Character2)
                    Character2.NarrowWidth = -1
                    Character2.NarrowWidth_Black = -1
                    Character2.NarrowWidth_White = -1
                    Character2.WidthSum = 0
                End If
                Item = CType(RS.Items(J), RowStatisticBar.Item)

                'Obtain Character Items from Item.
                CharacterItem = New RowStatisticBar.CharacterItem
                CharacterItem.Sequence = CharacterItemSequence
                CharacterItemSequence = CharacterItemSequence + 1
                If Item.Black Then
                    ' Offsets come from Process_Code128: bars get ItemSpaceStartIndex added and
                    ' spaces get ItemSpaceStopIndex. With offsets (0, 2), a space of width 3 is
                    ' stored as 5 while bars keep their width.
                    CharacterItem.Width = Item.Width + ItemSpaceStartIndex
                Else
                    CharacterItem.Width = Item.Width + ItemSpaceStopIndex
                End If
                CharacterItem.Black = Item.Black
                Character2.CharacterItems.Add(CharacterItem)

                ' Minimums are kept at two levels, for the whole row (RS) and for this character
                ' (Character2), each overall and per colour.
                If RS.NarrowWidth < 0 OrElse CharacterItem.Width < RS.NarrowWidth Then
                    RS.NarrowWidth = CharacterItem.Width
                End If

                ' While the marker is still -1, the first item sets the value whatever its colour;
                ' after that, only items of the matching colour can lower it.
                If RS.NarrowWidth_Black < 0 OrElse (CharacterItem.Width < RS.NarrowWidth_Black AndAlso CharacterItem.Black) Then
                    RS.NarrowWidth_Black = CharacterItem.Width
                End If

                If RS.NarrowWidth_White < 0 OrElse (CharacterItem.Width < RS.NarrowWidth_White AndAlso Not CharacterItem.Black) Then
                    RS.NarrowWidth_White = CharacterItem.Width
                End If

                If Character2.NarrowWidth < 0 OrElse CharacterItem.Width < Character2.NarrowWidth Then
                    Character2.NarrowWidth = CharacterItem.Width
                End If

                If Character2.NarrowWidth_Black < 0 OrElse (CharacterItem.Width < Character2.NarrowWidth_Black AndAlso CharacterItem.Black) Then
                    Character2.NarrowWidth_Black = CharacterItem.Width
                End If

                If Character2.NarrowWidth_White < 0 OrElse (CharacterItem.Width < Character2.NarrowWidth_White AndAlso Not CharacterItem.Black) Then
                    Character2.NarrowWidth_White = CharacterItem.Width
                End If

                ' WidthSum totals this character's adjusted widths.
                Character2.WidthSum = Character2.WidthSum + CharacterItem.Width

            Next

            ' The starting set comes from the barcode type and is carried forward: after each
            ' successfully valued character, the next one starts in that character's set.
            CharacterSet = Code128_Character_Set(pBarcodeType)
            CharacterCount = RS.Characters.Count
            For J As Integer = 0 To CharacterCount - 1
                Character2 = CType(RS.Characters(J), RowStatisticBar.Character)

                Character2.CharacterSet = CharacterSet
                Character2.CharacterSet2 = CharacterSet

                'try 'standard' decode in case exact.
                Success = Determine_Character_Values_By_Widths(RS, Character2, RS.NarrowWidth, RS.NarrowWidth, pAddToSpaceItemWidth)

                ' Fallback order for the narrow widths: row narrowest for both colours; this
                ' character's narrowest, skipped when equal to the row value; row bar with
                ' character space; character bar and space; then character bar for both. The first
                ' pair that yields 11 digits is kept.
                If Not Success AndAlso RS.NarrowWidth <> Character2.NarrowWidth Then
                    Success = Determine_Character_Values_By_Widths(RS, Character2, Character2.NarrowWidth, Character2.NarrowWidth, pAddToSpaceItemWidth)
                End If

                If Not Success Then
                    Success = Determine_Character_Values_By_Widths(RS, Character2, RS.NarrowWidth_Black, Character2.NarrowWidth_White, pAddToSpaceItemWidth)
                End If

                If Not Success Then
                    Success = Determine_Character_Values_By_Widths(RS, Character2, Character2.NarrowWidth_Black, Character2.NarrowWidth_White, pAddToSpaceItemWidth)
                End If

                If Not Success Then
                    Success = Determine_Character_Values_By_Widths(RS, Character2, Character2.NarrowWidth_Black, Character2.NarrowWidth_Black, pAddToSpaceItemWidth)
                End If

                ' Conversion runs whether or not any width pair produced 11 digits. On failure,
                ' the character's status is copied to RS and decoding continues in the unchanged
                ' set, so RS keeps the status of the last failing character.
                Success = Code128_Character_To_Value(Character2)
                If Success Then
                    CharacterSet = Character2.CharacterSet
                Else
                    RS.StatusCode = Character2.StatusCode
                    RS.StatusMessage = Character2.StatusMessage
                End If

            Next

            'Scan for invalid characters.
            Success = Code128_Sequence_Valid(RS)

            ' The result of this row-level call is not used; only RS.BarcodeValue and
            ' RS.StatusCode decide the outcome below.
            Code128_Character_To_Value(RS)

            ' Even if the sequence check passed, a blank value or any non-zero status, including
            ' one copied from a single bad character, fails the attempt.
            If RS.BarcodeValue.Trim.Length = 0 OrElse RS.StatusCode <> 0 Then
                Success = False
            End If

            Return Success

        Catch ex As System.Exception
            ' Exceptions end the attempt with False and leave the RS status unchanged;
            ' Process_Code128 then resets the row and tries the next offsets.
            Dim Message As String = ex.Message
            Return False
        End Try

    End Function

    Private Function Determine_Character_Values_By_Widths(ByVal RS As RowStatisticBar, _
     ByVal Character As RowStatisticBar.Character, ByVal NarrowWidth_Black As Integer, ByVal NarrowWidth_White As Integer, ByVal pAddToSpaceItemWidth As Boolean) As Boolean
        ' Turns one character's widths into a string of binary digits, using the given narrow
        ' width for each colour. It succeeds only when exactly 11 digits result, the module count
        ' of a Code 128 character.
        Dim CharacterItem As RowStatisticBar.CharacterItem
        Dim BinaryValue As String = ""
        Dim ItemCount As Integer = Character.CharacterItems.Count

        ' TranslateBinary is tried with windows -1, 0 and 1, in that order. BinaryValues is
        ' rebuilt from empty each time, and the first window that gives 11 digits stops the loop.
        For BinaryValueWindow As Integer = -1 To 1
            Character.BinaryValues = ""
            For J As Integer = 0 To ItemCount - 1
                CharacterItem = CType(Character.CharacterItems(J), RowStatisticBar.CharacterItem)
                If CharacterItem.Black Then
                    BinaryValue = TranslateBinary(NarrowWidth_Black, CharacterItem.Black, CharacterItem.Width, BinaryValueWindow)
                Else
                    BinaryValue = TranslateBinary(NarrowWidth_White, CharacterItem.Black, CharacterItem.Width, BinaryValueWindow)
                End If
                ' Trimming both parts keeps any padding spaces from TranslateBinary out of the
                ' 11-digit count.
                Character.BinaryValues = Character.BinaryValues.Trim + BinaryValue.Trim
            Next
            If Character.BinaryValues.Trim.Length = 11 Then
                Exit For
            ElseIf pAddToSpaceItemWidth Then
                ' Used only when pAddToSpaceItemWidth is set and the direct string is not 11 long.
                ' Its result is accepted only at exactly 11 characters, in which case the method
                ' returns at once.
                BinaryValue = Get_BinaryValue(RS, Character, NarrowWidth_Black, NarrowWidth_White, BinaryValueWindow)
                If BinaryValue.Length = 11 Then
                    Character.BinaryValues = BinaryValue
                    Return True
                End If
            End If
        Next

        ' When no window matched, BinaryValues holds the result of window 1 and False is returned.
        If Character.BinaryValues.Trim.Length <> 11 Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function Get_BinaryValue(ByVal RS As RowStatisticBar, _
     ByVal Character As RowStatisticBar.Character, ByVal NarrowWidth_Black As Integer, ByVal NarrowWidth_White As Integer, ByVal BinaryValueWindow As Integer) As String
        Dim Narrow_Black As Integer = NarrowWidth_Black
        Dim Narrow_White As Integer = NarrowWidth_White
        Dim ItemCount As Integer = Character.CharacterItems.Count

        Return ""

    End Function

#End Region

#End Region

End Class
