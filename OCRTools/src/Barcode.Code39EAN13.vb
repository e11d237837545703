' Decodes rows of measured bars and spaces into barcode text for two layouts: a 12-module table
' lookup with start/stop and two mod-47 check characters, and EAN-13. For EAN-13, Process_EAN13
' retries Process_EAN13_Iteration with width offsets 0, 1 and 2. Each pass groups the row's items
' into 15 characters, turns their widths into module strings, and looks each one up, then checks
' the guard layout and the check digit. Verify_String_EAN13 must run before Verify_CheckSum_EAN13,
' because it retypes the guards and the second character and stores the check digit that the
' checksum is compared with. Class fields such as mChecksum, mDisplayChecksum and mErrorCharacter
' control both validation and the text that is built.
Imports System.Math
Imports System.Management

Partial Public NotInheritable Class Barcode

#Region " Internal Code "

    ''' <summary>
    ''' Looks up the character's BinaryValues in a fixed table of 12-digit module strings. A match
    ''' sets the printed unit and a checksum weight from 0 to 46, and "*" becomes a start/stop
    ''' character with weight 0. An unmatched string records Unable_To_Translate, with the pattern
    ''' appended to the message. Returns True only when the status is still No_Error.
    ''' </summary>
    Private Function Translate_Binary_to_Char_CODE39(ByRef pCharacterString As RowStatisticBar.Character) As Boolean
        Dim vCharacterString As RowStatisticBar.Character = pCharacterString

        With vCharacterString
            ' Defaults are set before the lookup so that a table miss leaves mErrorCharacter as
            ' the unit and a weight of 0, not values from an earlier lookup.
            .CharacterUnit = mErrorCharacter
            .CheckSum = 0
            .CharacterType = CharacterTypes.DataCharacter
            .StatusCode = StatusCodeTypes.No_Error

            Try
                Select Case .BinaryValues
                    Case "101001101101" : .CharacterUnit = "0"c : .CheckSum = 0
                    Case "110100101011" : .CharacterUnit = "1"c : .CheckSum = 1
                    Case "101100101011" : .CharacterUnit = "2"c : .CheckSum = 2
                    Case "110110010101" : .CharacterUnit = "3"c : .CheckSum = 3
                    Case "101001101011" : .CharacterUnit = "4"c : .CheckSum = 4
                    Case "110100110101" : .CharacterUnit = "5"c : .CheckSum = 5
                    Case "101100110101" : .CharacterUnit = "6"c : .CheckSum = 6
                    Case "101001011011" : .CharacterUnit = "7"c : .CheckSum = 7
                    Case "110100101101" : .CharacterUnit = "8"c : .CheckSum = 8
                    Case "101100101101" : .CharacterUnit = "9"c : .CheckSum = 9
                    Case "110101001011" : .CharacterUnit = "A"c : .CheckSum = 10
                    Case "101101001011" : .CharacterUnit = "B"c : .CheckSum = 11
                    Case "110110100101" : .CharacterUnit = "C"c : .CheckSum = 12
                    Case "101011001011" : .CharacterUnit = "D"c : .CheckSum = 13
                    Case "110101100101" : .CharacterUnit = "E"c : .CheckSum = 14
                    Case "101101100101" : .CharacterUnit = "F"c : .CheckSum = 15
                    Case "101010011011" : .CharacterUnit = "G"c : .CheckSum = 16
                    Case "110101001101" : .CharacterUnit = "H"c : .CheckSum = 17
                    Case "101101001101" : .CharacterUnit = "I"c : .CheckSum = 18
                    Case "101011001101" : .CharacterUnit = "J"c : .CheckSum = 19
                    Case "110101010011" : .CharacterUnit = "K"c : .CheckSum = 20
                    Case "101101010011" : .CharacterUnit = "L"c : .CheckSum = 21
                    Case "110110101001" : .CharacterUnit = "M"c : .CheckSum = 22
                    Case "101011010011" : .CharacterUnit = "N"c : .CheckSum = 23
                    Case "110101101001" : .CharacterUnit = "O"c : .CheckSum = 24
                    Case "101101101001" : .CharacterUnit = "P"c : .CheckSum = 25
                    Case "101010110011" : .CharacterUnit = "Q"c : .CheckSum = 26
                    Case "110101011001" : .CharacterUnit = "R"c : .CheckSum = 27
                    Case "101101011001" : .CharacterUnit = "S"c : .CheckSum = 28
                    Case "101011011001" : .CharacterUnit = "T"c : .CheckSum = 29
                    Case "110010101011" : .CharacterUnit = "U"c : .CheckSum = 30
                    Case "100110101011" : .CharacterUnit = "V"c : .CheckSum = 31
                    Case "110011010101" : .CharacterUnit = "W"c : .CheckSum = 32
                    Case "100101101011" : .CharacterUnit = "X"c : .CheckSum = 33
                    Case "110010110101" : .CharacterUnit = "Y"c : .CheckSum = 34
                    Case "100110110101" : .CharacterUnit = "Z"c : .CheckSum = 35
                    Case "100101011011" : .CharacterUnit = "-"c : .CheckSum = 36
                    Case "110010101101" : .CharacterUnit = "."c : .CheckSum = 37
                    Case "100110101101" : .CharacterUnit = " "c : .CheckSum = 38
                    Case "100100100101" : .CharacterUnit = "$"c : .CheckSum = 39
                    Case "100100101001" : .CharacterUnit = "/"c : .CheckSum = 40
                    Case "100101001001" : .CharacterUnit = "+"c : .CheckSum = 41
                    Case "101001001001" : .CharacterUnit = "%"c : .CheckSum = 42
                    ' Weights 43 to 46 print the same symbols as weights 39 to 42. They add
                    ' different amounts to the check sums even though the text is identical.
                    Case "100100101101" : .CharacterUnit = "$"c : .CheckSum = 43
                    Case "101010010101" : .CharacterUnit = "%"c : .CheckSum = 44
                    Case "101001001011" : .CharacterUnit = "/"c : .CheckSum = 45
                    Case "100101001011" : .CharacterUnit = "+"c : .CheckSum = 46
                    ' The start/stop pattern has weight 0, so when it sits at index 0 it adds
                    ' nothing to the weighted sums in Verify_CheckSum_CODE93.
                    Case "100101101101" : .CharacterUnit = "*"c : .CharacterType = CharacterTypes.StartStopCharacter : .CheckSum = 0
                    Case Else
                        .StatusCode = StatusCodeTypes.Unable_To_Translate
                        .StatusMessage = Languages.Messages.msgBinarytoCharacterNotFound & .BinaryValues
                End Select

            Catch ex As Exception
                .StatusCode = StatusCodeTypes.Unable_To_Translate
                .StatusMessage = Languages.Messages.msgBinarytoCharacterCode39Error & ex.Message
            End Try
            If .StatusCode = StatusCodeTypes.No_Error Then Return True Else Return False

        End With
    End Function

    ''' <summary>
    ''' Retypes the first and last characters as start and stop. A missing code sets its status on
    ''' the character and the row. When mStartStopCodesRequired is off, missing codes pass and those
    ''' characters keep their types. An empty character list throws on index 0.
    ''' </summary>
    Private Function Verify_Start_Stop_CODE39(ByVal pRowStatisticBar As RowStatisticBar) As Boolean
        Dim vRowStatisticBar As RowStatisticBar = pRowStatisticBar
        Dim UpdateOK As Boolean = True

        With vRowStatisticBar
            ' Only the first and last entries are inspected. Any inner "*" keeps the
            ' StartStopCharacter type, and CleanUp_Data_Code39 later skips it, because that method
            ' shows only characters retyped to start or stop.
            Dim vBarcodeCharacter As RowStatisticBar.Character = CType(.Characters(0), RowStatisticBar.Character)
            If vBarcodeCharacter.CharacterType = CharacterTypes.StartStopCharacter Then
                vBarcodeCharacter.CharacterType = CharacterTypes.StartCharacter
            Else
                If mStartStopCodesRequired Then
                    vBarcodeCharacter.StatusCode = StatusCodeTypes.Invalid_Start_Character
                    vBarcodeCharacter.StatusMessage = Languages.Messages.msgInvalidBarcodeStartCode
                    .StatusCode = vBarcodeCharacter.StatusCode
                    .StatusMessage = vBarcodeCharacter.StatusMessage
                    Return False
                End If
            End If

            ' With a single character this reads the same entry again. That entry was just retyped
            ' to StartCharacter, so when start/stop codes are required a one-character row fails
            ' the stop check.
            vBarcodeCharacter = CType(.Characters(.Characters.Count - 1), RowStatisticBar.Character)
            If vBarcodeCharacter.CharacterType = CharacterTypes.StartStopCharacter Then
                vBarcodeCharacter.CharacterType = CharacterTypes.StopCharacter
            Else
                If mStartStopCodesRequired Then
                    vBarcodeCharacter.StatusCode = StatusCodeTypes.Invalid_Stop_Character
                    vBarcodeCharacter.StatusMessage = Languages.Messages.msgInvalidBarcodeStopCode
                    .StatusCode = vBarcodeCharacter.StatusCode
                    .StatusMessage = vBarcodeCharacter.StatusMessage
                    Return False
                End If
            End If

            Return UpdateOK
        End With

    End Function

    ''' <summary>
    ''' Treats the two characters before the last (the stop) as check characters and compares them
    ''' with weighted sums of the translated weights. The first sum runs from the fourth-last
    ''' character down to index 0, with weights 1 to 20 repeating. The second starts one character
    ''' later, at the first check character, with weights 1 to 15 repeating. Each sum is taken mod
    ''' 47. Example for start, A(10), B(11), C1, C2, stop: the first sum is 11*1 + 10*2 + 0*3 = 31.
    ''' If C1 is 31, the second is 31*1 + 11*2 + 10*3 + 0 = 83, and 83 mod 47 = 36.
    ''' </summary>
    Private Function Verify_CheckSum_CODE93(ByVal pRowStatisticBar As RowStatisticBar) As Boolean
        Dim vRowStatisticBar As RowStatisticBar = pRowStatisticBar

        With vRowStatisticBar
            Dim vCharacterCount As Integer = .Characters.Count
            Dim vMultipConstant As Integer
            Dim vBarcodeCharacter, vCharacture, vBarcodeCharacter1 As RowStatisticBar.Character

            vMultipConstant = 1
            ' Both stored sums are zeroed before the mChecksum test, so a row read with checksums
            ' off ends with CheckSum and CheckSum2 at 0.
            .CheckSum = 0
            .CheckSum2 = 0
            If mChecksum = False Then Return True
            ' A row with fewer than three characters makes this index negative and the lookup
            ' fails. There is no Try here, so the exception goes to the caller.
            vBarcodeCharacter = CType(.Characters(.Characters.Count - 3), RowStatisticBar.Character)
            vCharacture = CType(.Characters(.Characters.Count - 2), RowStatisticBar.Character)
            ' The check characters are retyped before either comparison. This is what lets
            ' CleanUp_Data_Code39 show them only when mDisplayChecksum is set, and it happens even
            ' when the values mismatch.
            vBarcodeCharacter.CharacterType = CharacterTypes.CheckSumCharacter
            vCharacture.CharacterType = CharacterTypes.CheckSumCharacter
            'Compute first checksum value
            For ii As Integer = vCharacterCount - 4 To 0 Step -1
                vBarcodeCharacter1 = CType(.Characters(ii), RowStatisticBar.Character)
                .CheckSum = .CheckSum + (vBarcodeCharacter1.CheckSum * vMultipConstant)
                vMultipConstant += 1
                If vMultipConstant > 20 Then vMultipConstant = 1
            Next ii
            .CheckSum = .CheckSum Mod 47

            vMultipConstant = 1
            'Compute second checksum value
            For ii As Integer = vCharacterCount - 3 To 0 Step -1
                vBarcodeCharacter1 = CType(.Characters(ii), RowStatisticBar.Character)
                .CheckSum2 = .CheckSum2 + (vBarcodeCharacter1.CheckSum * vMultipConstant)
                vMultipConstant += 1
                If vMultipConstant > 15 Then vMultipConstant = 1
            Next ii
            .CheckSum2 = .CheckSum2 Mod 47

            ' The first check character is compared before the second, so when both are wrong the
            ' message reports only the first.
            If vBarcodeCharacter.CheckSum <> .CheckSum Then
                .StatusCode = StatusCodeTypes.Invalid_CheckSum_Value
                .StatusMessage = Languages.Messages.msgInvalidChecksumValue1Code39 & vBarcodeCharacter.CheckSum.ToString & Languages.Messages.msgInvalidChecksumValue2Code39 & .CheckSum.ToString
                Return False
            End If

            If vCharacture.CheckSum <> .CheckSum2 Then
                .StatusCode = StatusCodeTypes.Invalid_CheckSum_Value
                .StatusMessage = Languages.Messages.msgInvalidChecksumValue1Code39 & vCharacture.CheckSum.ToString & Languages.Messages.msgInvalidChecksumValue2Code39 & .CheckSum2.ToString
                Return False
            End If

            Return True
        End With

    End Function

    ''' <summary>
    ''' Builds BarcodeValue by appending, in list order: each translated data character's unit, the
    ''' start and stop units when mStartStopCodesDisplay is set, and the check characters when
    ''' mDisplayChecksum is set. Untranslated data characters show mErrorCharacter in CharacterValue
    ''' when mDisplayErrors is set, but they never enter BarcodeValue. The text can therefore be
    ''' shorter than the character list. Text is appended to whatever BarcodeValue already holds,
    ''' and the result is copied to BarcodeRawValue.
    ''' </summary>
    Private Sub CleanUp_Data_Code39(ByVal pBarcodeRowStat As RowStatisticBar)

        With pBarcodeRowStat
            Dim vCharacterCount As Integer = .Characters.Count
            Dim vBarcodeCharacter As RowStatisticBar.Character
            For ii As Integer = 0 To vCharacterCount - 1
                vBarcodeCharacter = CType(.Characters(ii), RowStatisticBar.Character)

                If vBarcodeCharacter.CharacterType = CharacterTypes.DataCharacter Then 'data character
                    If vBarcodeCharacter.StatusCode = StatusCodeTypes.Unable_To_Translate Then
                        If mDisplayErrors Then
                            vBarcodeCharacter.CharacterValue = mErrorCharacter.ToString.Trim
                        End If
                    Else
                        vBarcodeCharacter.CharacterValue = vBarcodeCharacter.CharacterUnit.ToString
                        .BarcodeValue &= vBarcodeCharacter.CharacterUnit.ToString
                    End If
                Else
                    ' When display of start/stop codes is off, those characters fall through to
                    ' the checksum test. They fail it by type and add no text.
                    If mStartStopCodesDisplay = True Then
                        If vBarcodeCharacter.CharacterType = CharacterTypes.StartCharacter OrElse vBarcodeCharacter.CharacterType = CharacterTypes.StopCharacter Then
                            vBarcodeCharacter.CharacterValue = vBarcodeCharacter.CharacterUnit.ToString
                            .BarcodeValue &= vBarcodeCharacter.CharacterUnit.ToString
                            Continue For
                        End If
                    End If

                    If vBarcodeCharacter.CharacterType = CharacterTypes.CheckSumCharacter Then
                        If mDisplayChecksum = True Then
                            vBarcodeCharacter.CharacterValue = vBarcodeCharacter.CharacterUnit.ToString
                            .BarcodeValue &= vBarcodeCharacter.CharacterUnit.ToString
                        End If
                    End If
                End If

            Next ii
            .BarcodeRawValue = .BarcodeValue
        End With
    End Sub
#End Region

#Region " EAN13 "

    ''' <summary>
    ''' Runs up to three passes, adding 0, then 1, then 2 to every bar and space width, and stops at
    ''' the first pass that returns True. ResetRow runs after each failed pass, including the third.
    ''' If all three fail, the result is the third pass's False. Each pass traps its own exceptions,
    ''' so this Catch covers failures outside them, such as in ResetRow.
    ''' </summary>
    Public Function Process_EAN13(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean
        Process_EAN13 = True
        Dim vIteration As Integer = 0

        Try
            For vIteration = 0 To 2
                Process_EAN13 = Process_EAN13_Iteration(RS, pBarcodeType, vIteration, vIteration)
                If Process_EAN13 = True Then Exit For
                ResetRow(RS)
            Next vIteration
        Catch ex As Exception
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' One decoding pass with the given width offsets. It groups items into characters, finds for
    ''' each character a module string of the length its position needs, translates it, and then
    ''' runs the structure check and the checksum. A failed translation does not stop the loop.
    ''' Failures are collected in vOK2 so that every character still gets its own status.
    ''' </summary>
    Public Function Process_EAN13_Iteration(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes, ByVal pBlackOffset As Integer, ByVal pWhiteOffset As Integer) As Boolean

        Dim vItemCount As Integer = 0
        Dim vCharacterCount As Integer = 0
        Dim vItemPart As String = ""
        Dim vOK As Boolean = True
        Dim vOK2 As Boolean = True
        Dim vParity As Integer = -1
        Dim vBinaryOffset As Integer = 0
        Dim vFirstStartCode As Integer = 0
        Dim vSecondStartCode As Integer = 7
        Dim vFirstStopCode As Integer = 14

        Try

            Dim vBarcodeCharacter As New RowStatisticBar.Character
            Dim vCharacterItem As RowStatisticBar.CharacterItem
            Dim vCodeOffset As Integer
            Dim vEANCodeItemCount As Integer
            Dim vFirstGuardCount As Integer
            Dim vCharacterIndex As Integer
            Dim vPreviousParity As Integer
            Dim vNextParity As Integer

            'Remove any start, stop, sentinal characters
            ResetRow(RS)

            ' Establish barcode character boundries
            vEANCodeItemCount = 3
            vFirstGuardCount = 5
            vCodeOffset = 4
            vCharacterIndex = 0
            ' The items are cut into four runs. Items 0-2 form one 3-item start guard, items 3-26
            ' form six 4-item digits, and items 27-31 form one 5-item middle guard. Items 32-58
            ' are grouped by 4: those 27 items give six digits of 4 plus a final 3-item end guard.
            ' That makes 15 characters from 59 items. A row with fewer items fails inside
            ' Move_Items_to_Characters, and the Catch reports it as Invalid_Barcode.
            vItemCount = vEANCodeItemCount - 1
            Move_Items_to_Characters(RS, vCharacterIndex, vItemCount, 3, pBlackOffset, pWhiteOffset)
            vCharacterIndex = vItemCount + 1
            vItemCount = vCharacterIndex + (6 * vCodeOffset) - 1
            Move_Items_to_Characters(RS, vCharacterIndex, vItemCount, 4, pBlackOffset, pWhiteOffset)
            vCharacterIndex = vItemCount + 1
            vItemCount = vCharacterIndex + vFirstGuardCount - 1
            Move_Items_to_Characters(RS, vCharacterIndex, vItemCount, 5, pBlackOffset, pWhiteOffset)
            vCharacterIndex = vItemCount + 1
            vItemCount = vCharacterIndex + (6 * vCodeOffset) + vEANCodeItemCount - 1
            Move_Items_to_Characters(RS, vCharacterIndex, vItemCount, 4, pBlackOffset, pWhiteOffset)

            'Get the binary values for each character
            vItemPart = ""

            'Convert each character to characters/numbers
            vItemCount = RS.Characters.Count
            If vItemCount <> 15 Then
                RS.StatusCode = StatusCodeTypes.Invalid_Barcode
                RS.StatusMessage = Languages.Messages.msgInvalidEAN13
                Return False
            Else
                For vItemIndex As Integer = 0 To vItemCount - 1
                    vBarcodeCharacter = CType(RS.Characters(vItemIndex), RowStatisticBar.Character)
                    vBarcodeCharacter.BinaryValues = ""
                    vPreviousParity = vParity - 1
                    vNextParity = vParity + 1
                    If vPreviousParity <= 0 Then vPreviousParity = 1
                    If vNextParity <= 0 Then vNextParity = 1

                    vCharacterCount = vBarcodeCharacter.CharacterItems.Count
                    ' Each character is rebuilt with binary offsets -1, 0 and 1 in turn, stopping
                    ' at the first module string of the expected length: 3 at index 0 and 14, 5 at
                    ' index 7, and 7 at any index. If no offset fits, the loop ends after offset
                    ' 1, and that string is the one translated.
                    vBinaryOffset = -1
                    Do While vBinaryOffset <= 1
                        vBarcodeCharacter.BinaryValues = ""
                        For vCharacterItemIndex As Integer = 0 To vCharacterCount - 1
                            vCharacterItem = CType(vBarcodeCharacter.CharacterItems.Item(vCharacterItemIndex), RowStatisticBar.CharacterItem)
                            ' The reference width is the row's smallest adjusted width, set by
                            ' Move_Items_to_Characters, so it already includes this pass's
                            ' offsets.
                            vItemPart = TranslateBinary(RS.NarrowWidth, vCharacterItem.Black, vCharacterItem.Width, vBinaryOffset)
                            vBarcodeCharacter.BinaryValues = vBarcodeCharacter.BinaryValues.Trim & vItemPart.Trim
                        Next vCharacterItemIndex
                        If (vItemIndex = vFirstStartCode AndAlso vBarcodeCharacter.BinaryValues.Trim.Length = 3) _
                        OrElse (vItemIndex = vFirstStopCode AndAlso vBarcodeCharacter.BinaryValues.Trim.Length = 3) _
                        OrElse (vItemIndex = vSecondStartCode AndAlso vBarcodeCharacter.BinaryValues.Trim.Length = 5) _
                        OrElse (vBarcodeCharacter.BinaryValues.Trim.Length = 7) Then
                            Exit Do
                        End If

                        vBinaryOffset += 1
                    Loop

                    'Translate the binary values to numbers
                    vOK = Translate_Binary_to_Num_EAN13(vBarcodeCharacter)
                    ' A failed character copies its status to the row, but the loop goes on. The
                    ' row keeps the last failure's status unless a later check writes its own.
                    If vOK = False Then
                        RS.StatusCode = vBarcodeCharacter.StatusCode
                        RS.StatusMessage = vBarcodeCharacter.StatusMessage
                        vOK2 = False
                    End If
                Next vItemIndex

                'Check the start/stop and sentinal characters
                vOK = Verify_String_EAN13(RS, pBarcodeType)
                ' On a failed structure check the row code becomes Undefined_Barcode, replacing the code
                ' Verify_String_EAN13 set; its message is left in place.
                If vOK = False Then
                    RS.StatusCode = StatusCodeTypes.Undefined_Barcode
                    Return False
                End If

                ' Verify_CheckSum_EAN13 is the left operand, so it runs even after a translation
                ' failure. Its message can replace one copied from a character.
                vOK2 = Verify_CheckSum_EAN13(RS) AndAlso vOK2
                Return vOK2
            End If
        Catch ex As Exception
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Appends characters to the row's Characters list, starting a new one each time
    ''' pItemsPerCharacter items have been placed. Each item's color is copied, and its width plus
    ''' the offset for that color. A range whose length is not a multiple of the group size leaves a
    ''' shorter last character: 27 items in groups of 4 give six of 4 and one of 3. Sequence numbers
    ''' restart at 0 on every call.
    ''' </summary>
    Private Sub Move_Items_to_Characters(ByVal pRowStatisticBar As RowStatisticBar, ByVal pStartItem As Integer, ByVal pEndItem As Integer, ByVal pItemsPerCharacter As Integer, ByVal pBlackOffset As Integer, ByVal pWhiteOffset As Integer)
        Dim vBarcodeCharacterIndex As Integer = 0
        Dim vCharacterItemIndex As Integer = 0
        Dim vTempVariable1 As Integer = 0
        Dim vRowStatisticBar As RowStatisticBar = pRowStatisticBar

        With vRowStatisticBar
            Dim vBarcodeCharacter As New RowStatisticBar.Character
            Dim vCharacterItem As RowStatisticBar.CharacterItem
            Dim vItem As RowStatisticBar.Item

            For vItemIndex As Integer = pStartItem To pEndItem
                vItem = CType(.Items(vItemIndex), RowStatisticBar.Item)
                ' vTempVariable1 counts the items in the current character. It starts at 0, so the
                ' first item in the range always opens a new character.
                If vTempVariable1 Mod pItemsPerCharacter = 0 Then
                    vTempVariable1 = 0
                    vBarcodeCharacter = New RowStatisticBar.Character
                    vBarcodeCharacter.Sequence = vBarcodeCharacterIndex
                    vBarcodeCharacterIndex += 1
                    vCharacterItemIndex = 0
                    .Characters.Add(vBarcodeCharacter)
                End If

                vItem = CType(.Items(vItemIndex), RowStatisticBar.Item)
                vCharacterItem = New RowStatisticBar.CharacterItem
                vCharacterItem.Sequence = vCharacterItemIndex
                vCharacterItemIndex += 1
                If vItem.Black = False Then
                    vCharacterItem.Width = vItem.Width + pWhiteOffset
                Else
                    vCharacterItem.Width = vItem.Width + pBlackOffset
                End If
                vCharacterItem.Black = vItem.Black
                vBarcodeCharacter.CharacterItems.Add(vCharacterItem)
                ' A negative NarrowWidth counts as unset and takes the first width. After that, it
                ' only moves down to smaller adjusted widths.
                If .NarrowWidth < 0 OrElse vCharacterItem.Width < .NarrowWidth Then .NarrowWidth = vCharacterItem.Width
                vTempVariable1 += 1

            Next vItemIndex
        End With
    End Sub

    ''' <summary>
    ''' Resets the character to data type and no error, then maps its module string. "101" marks a
    ''' start/stop guard and "01010" the middle sentinel. A 7-digit string gives a digit from 0 to 9
    ''' and a parity group of 0, 1 or 2, taken from the three tables. Guards and unmatched strings
    ''' never assign NumberValue here, so CharacterValue and CheckSum copy whatever NumberValue
    ''' already held. Returns True only when no error was set.
    ''' </summary>
    Private Function Translate_Binary_to_Num_EAN13(ByVal pBarcodeCharacter As RowStatisticBar.Character) As Boolean
        Dim vBarcodeCharacter As RowStatisticBar.Character = pBarcodeCharacter
        Translate_Binary_to_Num_EAN13 = True
        Dim vMod2Parity1 As Integer = 0
        Dim vMod2Parity2 As Integer = 1
        Dim vMod2Parity3 As Integer = 2

        With vBarcodeCharacter
            Try
                .CharacterType = CharacterTypes.DataCharacter
                .StatusCode = StatusCodeTypes.No_Error

                Select Case .BinaryValues
                    Case "101" : .CharacterType = CharacterTypes.StartStopCharacter
                    Case "01010" : .CharacterType = CharacterTypes.SentinalCharacter

                        ' CHECKED
                    Case "0001101" : .NumberValue = 0 : .Parity = vMod2Parity1
                    Case "0011001" : .NumberValue = 1 : .Parity = vMod2Parity1
                    Case "0010011" : .NumberValue = 2 : .Parity = vMod2Parity1
                    Case "0111101" : .NumberValue = 3 : .Parity = vMod2Parity1
                    Case "0100011" : .NumberValue = 4 : .Parity = vMod2Parity1
                    Case "0110001" : .NumberValue = 5 : .Parity = vMod2Parity1
                    Case "0101111" : .NumberValue = 6 : .Parity = vMod2Parity1
                    Case "0111011" : .NumberValue = 7 : .Parity = vMod2Parity1
                    Case "0110111" : .NumberValue = 8 : .Parity = vMod2Parity1
                    Case "0001011" : .NumberValue = 9 : .Parity = vMod2Parity1

                        ' CHECKED
                    Case "0100111" : .NumberValue = 0 : .Parity = vMod2Parity2
                    Case "0110011" : .NumberValue = 1 : .Parity = vMod2Parity2
                    Case "0011011" : .NumberValue = 2 : .Parity = vMod2Parity2
                    Case "0100001" : .NumberValue = 3 : .Parity = vMod2Parity2
                    Case "0011101" : .NumberValue = 4 : .Parity = vMod2Parity2
                    Case "0111001" : .NumberValue = 5 : .Parity = vMod2Parity2
                    Case "0000101" : .NumberValue = 6 : .Parity = vMod2Parity2
                    Case "0010001" : .NumberValue = 7 : .Parity = vMod2Parity2
                    Case "0001001" : .NumberValue = 8 : .Parity = vMod2Parity2
                    Case "0010111" : .NumberValue = 9 : .Parity = vMod2Parity2

                        ' CHECKED
                    Case "1110010" : .NumberValue = 0 : .Parity = vMod2Parity3
                    Case "1100110" : .NumberValue = 1 : .Parity = vMod2Parity3
                    Case "1101100" : .NumberValue = 2 : .Parity = vMod2Parity3
                    Case "1000010" : .NumberValue = 3 : .Parity = vMod2Parity3
                    Case "1011100" : .NumberValue = 4 : .Parity = vMod2Parity3
                    Case "1001110" : .NumberValue = 5 : .Parity = vMod2Parity3
                    Case "1010000" : .NumberValue = 6 : .Parity = vMod2Parity3
                    Case "1000100" : .NumberValue = 7 : .Parity = vMod2Parity3
                    Case "1001000" : .NumberValue = 8 : .Parity = vMod2Parity3
                    Case "1110100" : .NumberValue = 9 : .Parity = vMod2Parity3
                    Case Else
                        .StatusCode = StatusCodeTypes.Unable_To_Translate
                        .StatusMessage = Languages.Messages.msgInvalidEAN13DataCharacter
                End Select

                .CharacterValue = .NumberValue.ToString
                ' The digit is stored as the character's CheckSum so that Verify_CheckSum_EAN13
                ' can weight it directly.
                .CheckSum = .NumberValue

                If .StatusCode = StatusCodeTypes.No_Error Then Return True Else Return False
            Catch ex As Exception
                .StatusCode = StatusCodeTypes.Unable_To_Translate
                .StatusMessage = Languages.Messages.msgInvalidEAN13DataCharacter
                Return False
            End Try
        End With

    End Function

    ''' <summary>
    ''' Returns True at once when mChecksum is off. Otherwise it marks the plain data and second
    ''' characters alternately odd and even, starting with odd at the right, and weights the odd
    ''' ones by 3. It adds the result of Compute_SecondCharCode_EAN13 at weight 1 and derives the
    ''' digit that brings the total to a multiple of 10. That digit is compared with the row's
    ''' CheckSum, which Verify_String_EAN13 stored from the character before the stop guard.
    ''' </summary>
    Private Function Verify_CheckSum_EAN13(ByVal pRowStatisticBar As RowStatisticBar) As Boolean
        Dim vRowStatisticBar As RowStatisticBar = pRowStatisticBar
        With vRowStatisticBar

            Dim vCharacterCount As Integer = .Characters.Count
            Dim vBarcodeCharacter As RowStatisticBar.Character
            Dim vMod2Parity As Boolean = False
            Dim vOddSum As Integer = 0
            Dim vEvenSum As Integer = 0

            Dim vTotalSum As Integer = 0
            Dim vCheckSum As Integer
            Dim vOK As Boolean = True
            If mChecksum = False Then Return True

            'Compute Odd vs Even parity
            For vCharacterIndex As Integer = vCharacterCount - 1 To 0 Step -1
                vBarcodeCharacter = CType(.Characters(vCharacterIndex), RowStatisticBar.Character)
                If vBarcodeCharacter.CharacterType = CharacterTypes.DataCharacter OrElse vBarcodeCharacter.CharacterType = CharacterTypes.SecondCharacter Then
                    vBarcodeCharacter.Even = vMod2Parity
                    vMod2Parity = Not vMod2Parity
                End If
            Next vCharacterIndex

            'Compute the value of both all but the last character
            For vCharacterIndex As Integer = 0 To vCharacterCount - 2
                vBarcodeCharacter = CType(.Characters(vCharacterIndex), RowStatisticBar.Character)

                If vBarcodeCharacter.CharacterType = CharacterTypes.DataCharacter OrElse vBarcodeCharacter.CharacterType = CharacterTypes.SecondCharacter Then
                    If vBarcodeCharacter.Even = True Then
                        vEvenSum += vBarcodeCharacter.CheckSum
                    Else
                        'if an ODD character then multiply the value by 3
                        vOddSum += vBarcodeCharacter.CheckSum * 3
                    End If
                End If
            Next vCharacterIndex

            Dim vSecondCharCode As Integer = Compute_SecondCharCode_EAN13(vRowStatisticBar)
            vTotalSum = vEvenSum + vOddSum + vSecondCharCode
            ' The outer Mod 10 turns a total that is already divisible by 10 into 0 instead of 10.
            ' A total of 57 gives (10 - 7) Mod 10 = 3, and a total of 60 gives 10 Mod 10 = 0.
            vCheckSum = (10 - (vTotalSum Mod 10)) Mod 10

            If .CheckSum <> vCheckSum Then
                .StatusCode = StatusCodeTypes.Invalid_CheckSum_Value
                ' The message puts the computed digit first and the digit read from the symbol
                ' second.
                .StatusMessage = Languages.Messages.msgInvalidChecksumValue1 & vCheckSum.ToString & Languages.Messages.msgInvalidChecksumValue2 & .CheckSum.ToString
                vOK = False
            End If

            Return vOK
        End With
    End Function

    ''' <summary>
    ''' Requires 15 characters with guards at indices 0, 7 and 14, and retypes the two ends as start
    ''' and stop. It builds BarcodeValue from the digits at 1-6 and 8-12, plus the check digit at 13
    ''' when shown. A wrong count, start or stop returns at once. Data and sentinel failures set
    ''' False and carry on, so later failures overwrite the message. For EAN_13, the digit from
    ''' Compute_SecondCharCode_EAN13 leads the text, giving 1 + 6 + 5 = 12 digits, or 13 with the
    ''' check digit; other types leave it out.
    ''' </summary>
    Private Function Verify_String_EAN13(ByVal pRowStatisticBar As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean
        Dim vRowStatisticBar As RowStatisticBar = pRowStatisticBar
        Verify_String_EAN13 = True

        With vRowStatisticBar
            If .Characters.Count <> 15 Then
                .StatusCode = StatusCodeTypes.Undefined_Barcode
                .StatusMessage = Languages.Messages.msgInvalidEAN13
                Return False
            End If

            Dim vBarcodeCharacter As RowStatisticBar.Character = CType(.Characters(0), RowStatisticBar.Character)

            If vBarcodeCharacter.CharacterType <> CharacterTypes.StartStopCharacter Then
                .StatusCode = StatusCodeTypes.Invalid_Start_Character
                .StatusMessage = Languages.Messages.msgInvalidEAN13StartCode
                Return False
            End If

            vBarcodeCharacter.CharacterType = CharacterTypes.StartCharacter

            vBarcodeCharacter = CType(.Characters(.Characters.Count - 1), RowStatisticBar.Character)

            If vBarcodeCharacter.CharacterType <> CharacterTypes.StartStopCharacter Then
                .StatusCode = StatusCodeTypes.Invalid_Stop_Character
                .StatusMessage = Languages.Messages.msgInvalidEAN13StopCode
                Return False
            End If

            vBarcodeCharacter.CharacterType = CharacterTypes.StopCharacter

            For ii As Integer = 1 To 6
                vBarcodeCharacter = CType(.Characters(ii), RowStatisticBar.Character)
                If vBarcodeCharacter.CharacterType <> CharacterTypes.DataCharacter Then
                    .StatusCode = StatusCodeTypes.Invalid_Data_Character
                    .StatusMessage = Languages.Messages.msgInvalidEAN13Char2
                    Verify_String_EAN13 = False
                ElseIf ii = 1 Then
                    ' Index 1 is retyped before Compute_SecondCharCode_EAN13 is called. A negative
                    ' result counts as a failure, and mErrorCharacter goes into the text in place
                    ' of both digits.
                    vBarcodeCharacter.CharacterType = CharacterTypes.SecondCharacter
                    'Compute Second Character Code
                    Dim vSecondCharCode As Integer = Compute_SecondCharCode_EAN13(vRowStatisticBar)
                    If vSecondCharCode >= 0 Then
                        If pBarcodeType = BarcodeTypes.EAN_13 Then .BarcodeValue &= vSecondCharCode.ToString
                        .BarcodeValue &= vBarcodeCharacter.NumberValue.ToString
                    Else
                        .BarcodeValue &= mErrorCharacter
                        .StatusCode = StatusCodeTypes.Invalid_Data_Character
                        .StatusMessage = Languages.Messages.msgInvalidEAN13SecondChar
                        Verify_String_EAN13 = False
                    End If
                Else
                    .BarcodeValue &= vBarcodeCharacter.NumberValue.ToString
                End If
            Next ii

            ' The sentinel at index 7 adds no text. A failure here does not return, so the
            ' right-half digits are still appended.
            vBarcodeCharacter = CType(.Characters(7), RowStatisticBar.Character)
            If vBarcodeCharacter.CharacterType <> CharacterTypes.SentinalCharacter Then
                .StatusCode = StatusCodeTypes.Invalid_Data_Character
                .StatusMessage = Languages.Messages.msgInvalidEAN13SentinelChar
                Verify_String_EAN13 = False
            End If

            For vItemIndex As Integer = 8 To 12
                vBarcodeCharacter = CType(.Characters(vItemIndex), RowStatisticBar.Character)
                If vBarcodeCharacter.CharacterType <> CharacterTypes.DataCharacter Then
                    .StatusCode = StatusCodeTypes.Invalid_Data_Character
                    .StatusMessage = Languages.Messages.msgInvalidEAN13Char2
                    Verify_String_EAN13 = False
                Else
                    .BarcodeValue &= vBarcodeCharacter.NumberValue.ToString
                End If
            Next vItemIndex

            ' Index 13 is retyped as the check character whatever type its translation gave. Its
            ' digit is stored in the row's CheckSum for Verify_CheckSum_EAN13 even when the digit
            ' is not displayed.
            vBarcodeCharacter = CType(.Characters(.Characters.Count - 2), RowStatisticBar.Character)
            vBarcodeCharacter.CharacterType = CharacterTypes.CheckSumCharacter
            .CheckSum = vBarcodeCharacter.NumberValue
            If mChecksum = True AndAlso mDisplayChecksum = True Then .BarcodeValue &= vBarcodeCharacter.NumberValue.ToString
        End With

    End Function

#End Region ' EAN13

End Class
