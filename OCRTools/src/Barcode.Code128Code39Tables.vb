' Decodes rows of measured bars into Code 128 and Code 39 text. For Code 128, one routine matches
' each character's bar-pattern string against the mCode128 table and classifies it as data,
' function, start or stop, keeping the active character set on the character. A second routine
' verifies the weighted checksum modulo 103, and a third appends the classified characters' text
' to RS.BarcodeValue. For Code 39, Process_Code39 groups bar items into characters, marks each
' character's three wide elements, builds a 12-digit pattern and looks it up, then applies
' start/stop, count and checksum rules before assembling the raw and, optionally, extended value.
' Status codes and messages are recorded on characters and rows, and Process_Code39 turns any
' exception, including OCR_Exception rethrown by its helpers, into an Invalid_Barcode status.
Partial Public NotInheritable Class Barcode

#Region "Code128 Methods / Code 128 база данных (Permanent)"

#Region "Code128 database constants"

#End Region

#Region "Code128 database / Code 128 база данных"

#End Region

    ''' <summary>
    ''' Translates one Code 128 character by a linear search of mCode128 for the entry whose
    ''' Encoding equals the trimmed BinaryValues, then sets C.CodeIndex and classifies C.
    ''' C.CharacterSet is read as the set in force and is overwritten when the symbol is a start or
    ''' code switch, so the new set is visible on C itself. Returns False when no entry matches, the
    ''' match has a negative value, or the value is above 106.
    ''' </summary>
    Private Function Code128_Character_To_Value(ByRef C As RowStatisticBar.Character) As Boolean

        '   Purpose: Извличане стойността на кода на елемента код 128.

        Dim sEncoding As String
        Dim lcCount As Integer
        Dim lcFunctionsBegin As Integer
        Dim lcFunctionsEnd As Integer
        Dim lcDataEnd As Integer
        Dim bCharacter As Boolean
        Dim lc As Integer

        Dim Code128 As Code128

        ' The result defaults to True so the data-character path can leave early with Exit
        ' Function and still report success.
        Code128_Character_To_Value = True

        '   Изчита и съхранява символния код.

        sEncoding = C.BinaryValues.Trim

        '   Намираме броя на елементите в таблицата.

        lcCount = mCode128.Count

        '   Намираме индекса, първата стойност на функциите в таблицата.

        lcFunctionsBegin = 96

        '   Намираме индексите на символите с данни в таблицата.

        lcDataEnd = 0
        ' Values 0 to 95 are data in every set; 96 and above go to the Select below, so no
        ' non-negative value escapes both tests.
        lcFunctionsEnd = 95

        '   Избора на символ.
        '   Проверяваме за възможните кодове в таблицата.

        bCharacter = False
        lc = 0
        ' Placeholder with value -1: if the table is empty the loop never runs, and the negative
        ' value sends the character down the mismatch path.
        Code128 = New Code128(-1, "", " "c, " "c, 32)
        For lc = 0 To lcCount - 1

            '   Вземаме текущия елемент.

            Code128 = DirectCast(mCode128.Item(lc), Code128)

            '   Проверка за възможно съвпадение.

            If Code128.Encoding = sEncoding Then

                '   Критерия за възможно съвпадение е налице.

                bCharacter = True
                ' The first match wins, so if two entries shared an encoding the earlier one would
                ' be used.
                Exit For
            End If
        Next

        '   Проверка за разлика.

        If Code128.CodeValue < 0 OrElse bCharacter = False Then

            '   Грешка!!! Несъответствие.
            '   Връщане на грешно съответствие.

            C.StatusCode = StatusCodeTypes.Unable_To_Translate
            ' Reached either when nothing matched, in which case Code128 still holds the last
            ' table entry and only bCharacter reveals the miss, or when the match has a negative
            ' CodeValue.
            C.StatusMessage = T01
            ' CodeIndex 0 keeps later lookups of mCode128.Item(CodeIndex) in range for characters
            ' that failed here.
            C.CodeIndex = 0
            Code128_Character_To_Value = False
            Exit Function
        End If

        '   Път за символи с данни.

        C.CodeIndex = Code128.CodeValue

        '   Проверка за символ данни.

        If Code128.CodeValue >= lcDataEnd AndAlso Code128.CodeValue <= lcFunctionsEnd Then

            '   Символ на данни.

            C.CharacterType = CharacterTypes.DataCharacter
            Exit Function
        End If

        '   Проверка за символ функция.
        '   Път за символи на функции.

        If Code128.CodeValue >= lcFunctionsBegin Then
            ' In set C, values 96 to 99 are ordinary two-digit data, while in A and B they are
            ' function symbols; each case first assumes data and overrides it only when the active
            ' set gives the value another meaning.
            Select Case Code128.CodeValue
                Case 96
                    C.CharacterType = CharacterTypes.DataCharacter
                    If C.CharacterSet <> START_C Then
                        C.CharacterType = CharacterTypes.FunctionCharacter
                        C.ActionType = ActionTypes.FunctionKey
                        ' ActionValue records the function key number: 3 here, 2 for value 97, 4
                        ' for the function-key branches of 100 and 101, and 1 for 102.
                        C.ActionValue = 3
                    End If
                Case 97
                    C.CharacterType = CharacterTypes.DataCharacter
                    If C.CharacterSet <> START_C Then
                        C.CharacterType = CharacterTypes.FunctionCharacter
                        C.ActionType = ActionTypes.FunctionKey
                        C.ActionValue = 2
                    End If
                Case 98
                    C.CharacterType = CharacterTypes.DataCharacter
                    ' In A or B, value 98 is a shift: CharacterSet is left as it is and
                    ' CharacterSet2 takes the other set. Both tests read the unchanged
                    ' CharacterSet, so at most one of them fires.
                    If C.CharacterSet = START_A Then
                        C.CharacterType = CharacterTypes.FunctionCharacter
                        C.CharacterSet2 = START_B
                        C.ActionType = ActionTypes.Shift
                    End If
                    If C.CharacterSet = START_B Then
                        C.CharacterType = CharacterTypes.FunctionCharacter
                        C.CharacterSet2 = START_A
                        C.ActionType = ActionTypes.Shift
                    End If
                Case 99
                    C.CharacterType = CharacterTypes.DataCharacter
                    If C.CharacterSet <> START_C Then
                        C.CharacterType = CharacterTypes.FunctionCharacter
                        ' A code switch writes the new set into C.CharacterSet directly, rather
                        ' than into CharacterSet2 as the shift does.
                        C.ActionType = ActionTypes.Code
                        C.CharacterSet = START_C
                    End If
                Case 100
                    ' Value 100 is a function key in set B and a switch to B from A or C; unlike
                    ' 96 to 99 no data default is set first, so in any other set C keeps whatever
                    ' CharacterType it already had.
                    If C.CharacterSet = START_B Then
                        C.CharacterType = CharacterTypes.FunctionCharacter
                        C.ActionType = ActionTypes.FunctionKey
                        C.ActionValue = 4
                    End If
                    If C.CharacterSet = START_A OrElse C.CharacterSet = START_C Then
                        C.CharacterType = CharacterTypes.FunctionCharacter
                        C.ActionType = ActionTypes.Code
                        C.CharacterSet = START_B
                    End If
                Case 101
                    ' Mirror of value 100: a function key in set A, and a switch to A from B or C.
                    If C.CharacterSet = START_A Then
                        C.CharacterType = CharacterTypes.FunctionCharacter
                        C.ActionType = ActionTypes.FunctionKey
                        C.ActionValue = 4
                    End If
                    If C.CharacterSet = START_B OrElse C.CharacterSet = START_C Then
                        C.CharacterType = CharacterTypes.FunctionCharacter
                        C.ActionType = ActionTypes.Code
                        C.CharacterSet = START_A
                    End If
                Case 102
                    C.CharacterType = CharacterTypes.FunctionCharacter
                    C.ActionType = ActionTypes.FunctionKey
                    C.ActionValue = 1
                Case 103
                    ' Values 103 to 105 are start symbols that fix the initial set; 106 is the
                    ' stop symbol and changes no set.
                    C.CharacterType = CharacterTypes.StartCharacter
                    C.CharacterSet = START_A
                Case 104
                    C.CharacterType = CharacterTypes.StartCharacter
                    C.CharacterSet = START_B
                Case 105
                    C.CharacterType = CharacterTypes.StartCharacter
                    C.CharacterSet = START_C
                Case 106
                    C.CharacterType = CharacterTypes.StopCharacter
                Case Else

                    '   Грешка!!! Несъответствие.
                    '   Връщане на грешно съответствие.

                    C.StatusCode = StatusCodeTypes.Unable_To_Translate
                    C.StatusMessage = T02

                    ' Values above 106 end here; CodeIndex keeps the unmatched value and the
                    ' method returns False through bCharacter.
                    bCharacter = False

            End Select
        End If

        '   Връщане на резултата.

        Code128_Character_To_Value = bCharacter

    End Function

    ''' <summary>
    ''' Verifies a Code 128 row's checksum. The check character is the one before a closing stop
    ''' symbol, or the last character when no stop ends the row. The total is the leading start
    ''' symbol's table value plus each other counted character's value times its weight 1, 2, 3 and
    ''' so on, taken Mod 103. Returns True without checking when mChecksum is off, and False for
    ''' fewer than three characters or on any exception. Otherwise it sets Invalid_CheckSum_Value on
    ''' RS when the remainder differs from the check character's CodeIndex.
    ''' </summary>
    Private Function Code128_Sequence_Valid(ByVal RS As RowStatisticBar) As Boolean

        '   Purpose: Проверява последователността от кодове и части за валидност.

        Dim C As RowStatisticBar.Character
        Dim Code128 As New Code128(0, "", " "c, " "c, 0)
        Dim CS As Integer
        Dim CC As Integer
        Dim CCI As Integer
        Dim bReturn As Boolean
        Dim SC As RowStatisticBar.Character
        '   Validate the sequence in the code row and items for validity.

        Code128_Sequence_Valid = True

        '   Initial.

        CS = 0
        CC = RS.Characters.Count
        bReturn = True

        '   Проверка за контролна сума.

        If mChecksum = False Then

            '   Проверката за контролна сума не е зададена.

            Exit Function
        End If

        '   Изчисляване на контролната сума.

        Try

            '   Invalid Number of Characters.

            If CC < 3 Then
                Return False
            End If

            '   Make the check sum characters valid and workable.

            SC = CType(RS.Characters.Item(CC - 1), RowStatisticBar.Character)
            ' When the last character is not a stop symbol, it is taken as the check character
            ' itself.
            If SC.CharacterType = CharacterTypes.StopCharacter Then
                SC = CType(RS.Characters.Item(CC - 2), RowStatisticBar.Character)
            End If
            ' Marking the check character and zeroing its CheckSum before the loops keeps it out
            ' of both the weighting and the total.
            SC.CheckSum = 0
            SC.CharacterType = CharacterTypes.CheckSumCharacter

            '   Translate to a multiplied check sum value.

            Dim iWeight As Integer = 1
            ' Example: with table values 104 for the start and 33 and 34 for two data characters,
            ' the products are 104, 33×1 and 34×2, totalling 205; 205 Mod 103 is 102, so the check
            ' character's CodeIndex must be 102.
            For CCI = 0 To CC - 1
                C = CType(RS.Characters.Item(CCI), RowStatisticBar.Character)
                ' The entry is taken by position, so the entry at index CodeIndex is treated as
                ' this character's symbol.
                Code128 = CType(mCode128.Item(C.CodeIndex), Code128)
                '   Read Start Character  A,B,C
                If C.CharacterType = CharacterTypes.StartCharacter AndAlso CCI = 0 Then
                    ' A leading start symbol is added with no weight and does not advance iWeight;
                    ' a first character of any other type is weighted like the rest.
                    C.CheckSum = Code128.C
                Else
                    ' Stop and check characters receive no new product here and iWeight does not
                    ' advance past them.
                    If C.CharacterType <> CharacterTypes.StopCharacter AndAlso C.CharacterType <> CharacterTypes.CheckSumCharacter Then
                        C.CheckSum = Code128.C * iWeight
                        iWeight += 1
                    End If
                End If
            Next

            '   Get multiplied totals.

            For CCI = 0 To CC - 1
                C = CType(RS.Characters.Item(CCI), RowStatisticBar.Character)
                CS += C.CheckSum
            Next

            '   Създаване на валидна контролна сума.

            RS.CheckSum = CS Mod 103

            '   Validate the calculated check sum.

            If mChecksum Then
                ' The remainder is compared with CodeIndex, the check symbol's value, because its
                ' CheckSum field was zeroed above.
                If RS.CheckSum <> SC.CodeIndex Then
                    RS.StatusCode = StatusCodeTypes.Invalid_CheckSum_Value
                    RS.StatusMessage = T08
                    bReturn = False
                End If
            End If
            Return bReturn
        Catch ex As Exception
            Dim strMessage As String
            strMessage = ex.Message
            ' RS status is not set on this path; only the False result signals the failure.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Appends, in order, the text of each data character, and of the check character when
    ''' mDisplayChecksum is set, to RS.BarcodeValue, taking the A, B or C column of its mCode128
    ''' entry. Untranslatable data characters contribute mErrorCharacter when that is not blank, and
    ''' otherwise their existing CharacterValue. BarcodeValue is not cleared first, and the Integer
    ''' result is always 0, so the appended text is the only output.
    ''' </summary>
    Private Function Code128_Character_To_Value(ByVal RS As RowStatisticBar) As Integer

        '   Purpose: Извличане стойността на символите от код 128.

        Dim RSC As RowStatisticBar.Character
        Dim Code128 As Code128
        Dim bOmitError As Boolean
        Dim characterset2 As Integer
        Dim lcCount As Integer
        Dim cset As Integer

        '   Initial.

        Code128_Character_To_Value = 0

        bOmitError = False

        characterset2 = 0

        lcCount = RS.Characters.Count
        For lc As Integer = 0 To lcCount - 1
            RSC = CType(RS.Characters.Item(lc), RowStatisticBar.Character)
            ' Done for every character, including start, stop and failed ones, so each CodeIndex
            ' must be a valid position in mCode128.
            Code128 = CType(mCode128.Item(RSC.CodeIndex), Code128)
            '   Нулиране на символа грешка.

            If RSC.CharacterType = CharacterTypes.DataCharacter AndAlso RSC.StatusCode = StatusCodeTypes.Unable_To_Translate Then

                ' Untranslatable data characters take this first branch. Other data characters,
                ' and checksum characters when mDisplayChecksum is set, take the branch below.
                If mErrorCharacter.ToString.Trim.Length > 0 Then
                    RSC.CharacterValue = mErrorCharacter.ToString.Trim
                End If

                ' Appended even when the error character is blank, in which case the character's
                ' previous CharacterValue is what appears.
                RS.BarcodeValue = RS.BarcodeValue & RSC.CharacterValue

            ElseIf RSC.CharacterType = CharacterTypes.DataCharacter OrElse _
                (RSC.CharacterType = CharacterTypes.CheckSumCharacter AndAlso mDisplayChecksum) Then

                '   Символ данни или контролна сума.

                '   Проверка за символ грешка.

                If RSC.StatusCode = StatusCodeTypes.Unable_To_Translate Then

                    '   Не може да се проконвертира.

                    '   Поставяне стойността за грешка.
                    If mErrorCharacter.ToString.Trim.Length > 0 Then
                        ' A check character that failed translation takes the error character as
                        ' its value but is not appended to BarcodeValue.
                        RSC.CharacterValue = mErrorCharacter.ToString.Trim
                    End If
                Else

                    '   Проверка за символ данни.

                    If RSC.CharacterType = CharacterTypes.DataCharacter OrElse _
                        (RSC.CharacterType = CharacterTypes.CheckSumCharacter AndAlso mDisplayChecksum) Then

                        '   Data Character.

                        If bOmitError Then

                            '   We have found a multi-part (two-part) character.

                            cset = characterset2
                            bOmitError = False
                        Else

                            '   Обикновено съвпадение.

                            cset = RSC.CharacterSet
                        End If

                        '   Поставяне на правата стойност.
                        '   По избор.

                        Select Case cset
                            ' cset is the set in force for this character; start, stop and
                            ' function characters never reach this Select.
                            Case START_A
                                RSC.CharacterUnit = Code128.A
                            Case START_B
                                RSC.CharacterUnit = Code128.B
                            Case START_C
                                ' In set C the entry's C value is stored as a character code and
                                ' later written back as two digits, so code 7 becomes "07". The
                                ' two-digit form depends on RSC.CharacterSet, not on cset.
                                RSC.CharacterUnit = ChrW(Code128.C)
                        End Select

                        '   Обновяване на символната стойност.

                        RSC.CharacterValue = RSC.CharacterUnit.ToString

                        '   Обновяване на обекта.

                        If RSC.CharacterSet = START_C Then

                            '   Двуцифрена стойност.

                            RS.BarcodeValue = RS.BarcodeValue & (CByte(AscW(RSC.CharacterUnit))).ToString("00")
                        Else

                            '   Гладко.

                            RS.BarcodeValue = RS.BarcodeValue & RSC.CharacterUnit.ToString
                        End If
                    ElseIf RSC.ActionValue = 3 Then

                        '   Многосегментен знак.

                        bOmitError = True

                        '   Обновяване на съответния набор.

                        characterset2 = RSC.CharacterSet2
                    End If
                End If
            End If

        Next
        Exit Function
    End Function

    ''' <summary>
    ''' Maps a barcode type to its default character set: plain Code128 and Code128A give START_A,
    ''' Code128B gives START_B, Code128C gives START_C, and any other type gives 0.
    ''' </summary>
    Private Function Code128_Character_Set(ByVal pBarcodeType As BarcodeTypes) As Integer

        '   Purpose: Определя значението на символния набор по подразбиране.

        Code128_Character_Set = 0

        If pBarcodeType = BarcodeTypes.Code128 Then
            Code128_Character_Set = START_A
        End If
        If pBarcodeType = BarcodeTypes.Code128A Then
            Code128_Character_Set = START_A
        End If
        If pBarcodeType = BarcodeTypes.Code128B Then
            Code128_Character_Set = START_B
        End If
        If pBarcodeType = BarcodeTypes.Code128C Then
            Code128_Character_Set = START_C
        End If

    End Function

#End Region

#Region "Code39 Methods (Permanent)"

    ''' <summary>
    ''' Decodes one Code 39 row. Items are split into characters, each character's three wide
    ''' elements are found, and its 12-digit bar/space pattern is looked up. Start/stop,
    ''' minimum-count and optional checksum rules then run before RS.BarcodeRawValue and
    ''' RS.BarcodeValue are built. A failed translation sets RS status but decoding continues, and
    ''' any exception becomes Invalid_Barcode with its message. Returns False when any rule fails.
    ''' </summary>
    Public Function Process_Code39(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean

        '   Range: КОД 39.

        Dim lc As Integer
        Dim lcNext As Integer
        Dim lcNextValue As Integer
        Dim lcCount As Integer
        Dim lcResults As Integer
        Dim bValid As Boolean
        Dim bReturn As Boolean

        Dim RSI As RowStatisticBar.Item
        Dim RSCI As RowStatisticBar.CharacterItem
        Dim RSC As RowStatisticBar.Character

        '   Processing.

        RSC = New RowStatisticBar.Character
        lc = 0
        lcNext = 0
        lcNextValue = 0
        lcCount = 0
        lcResults = 0
        bValid = True
        bReturn = True

        Try

            '   Validate the sequence in the Code39.

            bValid = Code39ЕSequence_Valid(RS)

            '   Return False if invalid.

            If bValid = False Then
                Return False
            End If

            ' mText is emptied before each Code 39 row is decoded.
            mText = ""

            '   Създаване на символи.

            lcCount = 0
            ' Items are taken ten at a time: the item at each multiple of ten opens a new
            ' character and is itself skipped, and the nine that follow become its elements, so
            ' items 1 to 9 form the first character and 11 to 19 the second.
            For lc = 0 To RS.Count - 1

                If lc Mod 10 = 0 Then
                    RSC = New RowStatisticBar.Character
                    RSC.Sequence = lcCount
                    lcCount += 1
                    lcNext = -1
                    ' The character is added to RS.Characters at once and then filled through RSC
                    ' as the following items are read.
                    RS.Characters.Add(RSC)
                    lc += 1
                End If
                RSI = DirectCast(RS.Items.Item(lc), RowStatisticBar.Item)
                RSCI = New RowStatisticBar.CharacterItem
                ' Sequence numbering restarts at -1 for each character, so its nine elements are
                ' numbered -1 to 7.
                RSCI.Sequence = lcNext
                lcNext += 1
                RSCI.Width = RSI.Width
                RSCI.Black = RSI.Black
                RSC.CharacterItems.Add(RSCI)
            Next

            lcResults = RS.Characters.Count

            '   Поставяне на всеки символен обект.

            For lc = 0 To lcResults - 1
                RSC = DirectCast(RS.Characters.Item(lc), RowStatisticBar.Character)

                '   Съгласуване на символи.

                If RSC.CharacterItems.Count < 3 Then

                    '   Invalid Number of Items.

                    RSC.StatusCode = StatusCodeTypes.Unable_To_Translate
                    ' A character with fewer than three elements cannot have three wide ones; Exit
                    ' For stops the marking here, so later characters get no wide elements.
                    RSC.StatusMessage = T6

                    Exit For
                End If

                '   Определяне на широките елементи на кода.

                RSC.CharacterItems.Sort(New CharacterItemSort(1))

                ' The three elements that come first under CharacterItemSort(1) are marked wide;
                ' sorting again with CharacterItemSort(0) sets the order in which the pattern is
                ' read below.
                For lcNextValue = 0 To 2
                    RSCI = CType(RSC.CharacterItems.Item(lcNextValue), RowStatisticBar.CharacterItem)
                    RSCI.Wide = True
                Next
                RSC.CharacterItems.Sort(New CharacterItemSort(0))
            Next

            '   Създаване на бинарната данна.

            Dim binaryValue As String = ""
            ' Each element adds one digit, 1 for black and 0 for white, doubled when wide, so nine
            ' elements with three wide give twelve digits, for example "101001101101" for the
            ' character 0.
            For lc = 0 To lcResults - 1

                '   Вземане на символ.

                RSC = CType(RS.Characters.Item(lc), RowStatisticBar.Character)
                '   Създаване на бинарен данни.
                RSC.BinaryValues = ""
                For lcNext = 0 To RSC.CharacterItems.Count - 1
                    RSCI = CType(RSC.CharacterItems.Item(lcNext), RowStatisticBar.CharacterItem)
                    If RSCI.Black Then

                        '   Определяне на стойностите.

                        binaryValue = "1"
                    Else
                        binaryValue = "0"
                    End If
                    If RSCI.Wide Then
                        binaryValue = binaryValue.Trim & binaryValue.Trim
                    End If

                    '   Създаване на всеки символен бинарен данни.

                    RSC.BinaryValues = RSC.BinaryValues.Trim & binaryValue.Trim
                Next

                '   Извличане на всяка символна стойност.

                bValid = Code39Е_Character_To_Value(RSC)
                ' A failed character copies its status to the row and makes the result False, but
                ' the loop goes on so every character is still translated and typed.
                If Not bValid Then
                    RS.StatusCode = RSC.StatusCode
                    RS.StatusMessage = RSC.StatusMessage
                    bReturn = False
                End If

                '   Валидиране на стартиране и спиране.

                If mStartStopCodesCharacter.Trim.Length > 0 AndAlso RSC.CharacterValue = mStartStopCodesCharacter Then

                    '   Събиране на стартиране и спиране.

                    If lc = 0 Then

                        '   Стартиране.

                        RSC.CharacterType = CharacterTypes.StartCharacter
                    Else
                        ' The start/stop character counts as a stop only in the last position and
                        ' is invalid anywhere between; characters that do not match it, including
                        ' untranslated ones, are typed as data in the Else branch.
                        If lc = lcResults - 1 Then

                            '   Спиране.

                            RSC.CharacterType = CharacterTypes.StopCharacter
                        Else

                            '   Символна грешка.

                            RSC.CharacterType = CharacterTypes.InvalidCharacter
                        End If
                    End If
                Else

                    '   Символ данни.

                    RSC.CharacterType = CharacterTypes.DataCharacter
                End If

                '   Представляване на контролна сума.

                RS.CheckSum = RS.CheckSum + RSC.CheckSum
            Next

            '   Преброяване на символите.
            lcResults = CountResults(RS, DISPLAY_All_COUNT)

            '   Проверка за по-малко от три знака.

            If lcResults < 3 AndAlso RS.StatusCode = StatusCodeTypes.No_Error Then

                '   Не може да се проконвертира в случай, по-малко от три знака,

                '   Не е налице всички символи.

                RS.StatusCode = StatusCodeTypes.Results_Less_Than_Three_Characters
                ' Status is only set when no earlier error was recorded, so the first error's
                ' status and message are the ones kept on the row.
                RS.StatusMessage = ERROR04
                RS.Deleted = True
                bReturn = False
            End If

            '   Проверка на стартиращите и спиращите символи.

            ValidateStartStopCodes(RS)
            ' Any status left by the start/stop check, or by an earlier step, makes the result
            ' False.
            If RS.StatusCode <> StatusCodeTypes.No_Error Then bReturn = False

            '   Проверка за контролна сума.

            If mChecksum AndAlso RS.StatusCode = StatusCodeTypes.No_Error Then

                '   Вземане на контролната сума.

                RSC = DirectCast(RS.Characters.Item(RS.Characters.Count - 2), RowStatisticBar.Character)
                ' The check character is taken to be the second-to-last one, just before the stop
                ' position.
                RSC.CharacterType = CharacterTypes.CheckSumCharacter

                '   Извличане на правата контролна сума.

                Dim chkCheckSumValue As Integer
                ' RS.CheckSum holds the sum of all characters' table values, with '*' adding 0.
                ' Subtracting the check character's own value leaves the sum over the others,
                ' which Code_39_CRC turns into the expected value. RS.CheckSum is added to in this
                ' method but never reset here.
                chkCheckSumValue = Code_39_CRC(RS.CheckSum - RSC.CheckSum)

                '   Проверка за различна стойност.

                If chkCheckSumValue <> RSC.CheckSum Then

                    '   Не проконвертира в случай, че нищо не съответства.

                    RS.StatusCode = StatusCodeTypes.Invalid_CheckSum_Value
                    ' The message embeds the check character's value and the expected value,
                    ' joined by T1 and T2.
                    RS.StatusMessage = T1 & RSC.CheckSum.ToString & T2 & chkCheckSumValue
                    bReturn = False
                End If
            End If

            '   Изграждане на стойността на баркода.

            RS.BarcodeRawValue = ""
            For lc = 0 To lcResults - 1
                RSC = DirectCast(RS.Characters.Item(lc), RowStatisticBar.Character)
                ' Data characters always go into the raw value; start and stop characters go in
                ' only when mStartStopCodesDisplay is set, the check character only when
                ' mDisplayChecksum is set, and invalid characters never.
                If RSC.CharacterType = CharacterTypes.DataCharacter Then

                    '   Добавяне на стойността на баркода.

                    RS.BarcodeRawValue = RS.BarcodeRawValue & RSC.CharacterValue
                Else

                    '   Стартиране или спиране.

                    If mStartStopCodesDisplay Then
                        If RSC.CharacterType = CharacterTypes.StartCharacter OrElse RSC.CharacterType = CharacterTypes.StopCharacter Then

                            '   Показване на стартиране и спиране.

                            RS.BarcodeRawValue = RS.BarcodeRawValue & RSC.CharacterValue

                            ' Continue For skips the checksum test, which a start or stop
                            ' character could not pass anyway.
                            Continue For
                        End If
                    End If

                    '   Проверка за контролна сума.

                    If mDisplayChecksum AndAlso RSC.CharacterType = CharacterTypes.CheckSumCharacter Then

                        '   Показване на контролната сума.

                        RS.BarcodeRawValue = RS.BarcodeRawValue & RSC.CharacterValue
                    End If
                End If
            Next

            '   Стойност по подразбиране.

            RS.BarcodeValue = RS.BarcodeRawValue

            '   Проверки за 39 разширени кода.

            If pBarcodeType = BarcodeTypes.Code39Extended Then

                lcResults = RS.Characters.Count

                '   Изчистване на стойността.

                RS.BarcodeValue = ""

                '   Извличане на разширената стойност.

                If RS.BarcodeRawValue.Trim.Length > 0 Then

                    ' Extended decoding works on the raw value, which may include start/stop or
                    ' check characters when the display flags are set.
                    RS.BarcodeValue = Code39Е_Value(RS.BarcodeRawValue)
                End If
            End If

            Return bReturn

        Catch ex As Exception
            ' Exceptions from the helpers, including OCR_Exception from ValidateStartStopCodes and
            ' CountResults, end here as Invalid_Barcode with their message.
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Accepts every row; Process_Code39 calls it before building characters.
    ''' </summary>
    Private Function Code39ЕSequence_Valid(ByVal RS As RowStatisticBar) As Boolean

        Return True

    End Function

    ''' <summary>
    ''' Looks up the character's 12-digit pattern in a fixed table and stores its text and its
    ''' checksum value, 0 to 42, on the character, with '*' mapped to 0. An unknown pattern gives
    ''' "?", status Unable_To_Translate with the pattern appended to T9, and a False result. Status
    ''' is reset to No_Error first, so an earlier status on the character does not survive a
    ''' successful lookup.
    ''' </summary>
    Private Function Code39Е_Character_To_Value(ByVal RSC As RowStatisticBar.Character) As Boolean

        '   Транслация на символна BINARY VALUES.

        Dim sBinary As String
        Dim sCharacter As Char
        Dim CheckSum As Integer
        Dim bValid As Boolean
        Dim RSC0 As RowStatisticBar.Character

        '   Initial.

        RSC0 = RSC
        sCharacter = mErrorCharacter
        CheckSum = 0
        bValid = True
        RSC0.StatusCode = StatusCodeTypes.No_Error
        RSC0.StatusMessage = ""

        sBinary = RSC0.BinaryValues
        ' Patterns are matched whole, so a character with a missing or extra element yields a
        ' string of another length and falls to Case Else.
        Select Case sBinary
            Case "101001101101"
                sCharacter = "0"c
                CheckSum = 0
            Case "110100101011"
                sCharacter = "1"c
                CheckSum = 1
            Case "101100101011"
                sCharacter = "2"c
                CheckSum = 2
            Case "110110010101"
                sCharacter = "3"c
                CheckSum = 3
            Case "101001101011"
                sCharacter = "4"c
                CheckSum = 4
            Case "110100110101"
                sCharacter = "5"c
                CheckSum = 5
            Case "101100110101"
                sCharacter = "6"c
                CheckSum = 6
            Case "101001011011"
                sCharacter = "7"c
                CheckSum = 7
            Case "110100101101"
                sCharacter = "8"c
                CheckSum = 8
            Case "101100101101"
                sCharacter = "9"c
                CheckSum = 9
            Case "110101001011"
                sCharacter = "A"c
                CheckSum = 10
            Case "101101001011"
                sCharacter = "B"c
                CheckSum = 11
            Case "110110100101"
                sCharacter = "C"c
                CheckSum = 12
            Case "101011001011"
                sCharacter = "D"c
                CheckSum = 13
            Case "110101100101"
                sCharacter = "E"c
                CheckSum = 14
            Case "101101100101"
                sCharacter = "F"c
                CheckSum = 15
            Case "101010011011"
                sCharacter = "G"c
                CheckSum = 16
            Case "110101001101"
                sCharacter = "H"c
                CheckSum = 17
            Case "101101001101"
                sCharacter = "I"c
                CheckSum = 18
            Case "101011001101"
                sCharacter = "J"c
                CheckSum = 19
            Case "110101010011"
                sCharacter = "K"c
                CheckSum = 20
            Case "101101010011"
                sCharacter = "L"c
                CheckSum = 21
            Case "110110101001"
                sCharacter = "M"c
                CheckSum = 22
            Case "101011010011"
                sCharacter = "N"c
                CheckSum = 23
            Case "110101101001"
                sCharacter = "O"c
                CheckSum = 24
            Case "101101101001"
                sCharacter = "P"c
                CheckSum = 25
            Case "101010110011"
                sCharacter = "Q"c
                CheckSum = 26
            Case "110101011001"
                sCharacter = "R"c
                CheckSum = 27
            Case "101101011001"
                sCharacter = "S"c
                CheckSum = 28
            Case "101011011001"
                sCharacter = "T"c
                CheckSum = 29
            Case "110010101011"
                sCharacter = "U"c
                CheckSum = 30
            Case "100110101011"
                sCharacter = "V"c
                CheckSum = 31
            Case "110011010101"
                sCharacter = "W"c
                CheckSum = 32
            Case "100101101011"
                sCharacter = "X"c
                CheckSum = 33
            Case "110010110101"
                sCharacter = "Y"c
                CheckSum = 34
            Case "100110110101"
                sCharacter = "Z"c
                CheckSum = 35
            Case "100101011011"
                sCharacter = "-"c
                CheckSum = 36
            Case "110010101101"
                sCharacter = "."c
                CheckSum = 37
            Case "100110101101"
                sCharacter = " "c
                CheckSum = 38
            Case "100100100101"
                sCharacter = "$"c
                CheckSum = 39
            Case "100100101001"
                sCharacter = "/"c
                CheckSum = 40
            Case "100101001001"
                sCharacter = "+"c
                CheckSum = 41
            Case "101001001001"
                sCharacter = "%"c
                CheckSum = 42
            Case "100101101101"
                sCharacter = "*"c
                CheckSum = 0
            Case Else
                sCharacter = "?"c
                RSC0.StatusCode = StatusCodeTypes.Unable_To_Translate
                RSC0.StatusMessage = T9 & RSC0.BinaryValues
                bValid = False
        End Select
        RSC0.CharacterValue = sCharacter.ToString
        RSC0.CheckSum = CheckSum

        '   Терминиране.

        Code39Е_Character_To_Value = bValid

    End Function

#End Region

#Region "Допълнителен кодекс 39 методдов..."

    ''' <summary>
    ''' When mStartStopCodesRequired is set, records on RS that the first character is not a start
    ''' or the last is not a stop; if both fail, the row gets Invalid_Start_Stop_Characters with
    ''' message T12. Whatever that flag says, any inner character whose value equals
    ''' mStartStopCodesCharacter is retyped as invalid. Exceptions are rethrown as OCR_Exception.
    ''' </summary>
    Private Sub ValidateStartStopCodes(ByVal RS As RowStatisticBar)

        '   Проверка на стартиращите и спиращите кодове в реда.

        Try

            Dim RSC As RowStatisticBar.Character
            Dim cc As Integer
            Dim i As Integer
            cc = RS.Characters.Count
            For i = 0 To cc - 1
                RSC = DirectCast(RS.Characters.Item(i), RowStatisticBar.Character)

                '   Validate the start code (Code 39 start).

                If i = 0 AndAlso RSC.CharacterType <> CharacterTypes.StartCharacter AndAlso mStartStopCodesRequired Then
                    RSC.StatusCode = StatusCodeTypes.Invalid_Start_Character
                    RS.StatusCode = StatusCodeTypes.Invalid_Start_Character
                    RS.StatusMessage = T11
                End If

                '   Validate the stop code (Code 39 stop).

                If i = cc - 1 AndAlso RSC.CharacterType <> CharacterTypes.StopCharacter AndAlso mStartStopCodesRequired Then
                    RSC.StatusCode = StatusCodeTypes.Invalid_Stop_Character
                    ' In a one-character row both checks apply to the same character, and the row
                    ' ends with the combined status.
                    If RS.StatusCode = StatusCodeTypes.Invalid_Start_Character Then
                        RS.StatusCode = StatusCodeTypes.Invalid_Start_Stop_Characters
                    Else
                        RS.StatusCode = StatusCodeTypes.Invalid_Stop_Character
                    End If
                    RS.StatusMessage = T12
                End If

                '   Проверка за междинно стартиране или спиране.

                If i > 0 AndAlso i < cc - 1 AndAlso RSC.CharacterValue = mStartStopCodesCharacter Then
                    RSC.CharacterType = CharacterTypes.InvalidCharacter
                End If
            Next
        Catch ex As Exception
            Throw New Errors.OCR_Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Counts characters in RS: with DISPLAY_Valid_COUNT only data characters are counted, and with
    ''' DISPLAY_RAW_COUNT or any other selector every character is. Exceptions are rethrown as
    ''' OCR_Exception.
    ''' </summary>
    Private Function CountResults(ByVal RS As RowStatisticBar, ByVal pOnlyInclude As String) As Integer

        '   Purpose: Преброяване на символите в резултата.

        Dim cc As Integer
        Dim i As Integer
        Dim RSC As RowStatisticBar.Character
        Dim RSCount As Integer
        Dim RSCOT As Integer

        '   Initial.

        cc = 0
        i = 0
        RSCount = 0
        RSCOT = 0

        Try

            '   Преброяване на символите.

            cc = RS.Characters.Count
            For i = 0 To cc - 1
                RSC = DirectCast(RS.Characters.Item(i), RowStatisticBar.Character)

                '   Намира само символите данни.

                If RSC.CharacterType = CharacterTypes.DataCharacter Then
                    RSCOT = RSCOT + 1
                End If

                '   Добавяне към броя.

                RSCount += 1
            Next

            '   Резултат само от символите данни.

            If pOnlyInclude = DISPLAY_Valid_COUNT Then
                Return RSCOT
            End If

            '   Резултат от всички символи.

            If pOnlyInclude = DISPLAY_RAW_COUNT Then
                Return RSCount
            End If

            '   Резултат от всичко.

            Return RSCount

        Catch ex As Exception
            Throw New Errors.OCR_Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Turns a Code 39 raw value into extended text. A character listed in Code39Ecodes is paired
    ''' with the next character and the pair is converted as one unit by
    ''' Code39Е_Character_Extended_Value; other characters are converted alone. A listed character
    ''' in the last position has no partner and is converted alone. Input is trimmed first, so blank
    ''' text gives an empty result, and exceptions are rethrown as OCR_Exception.
    ''' </summary>
    Private Function Code39Е_Value(ByVal pBarcodeText As String) As String

        '   Взимане на разширена код 39 символна стойност.

        Dim pBarcodeValue As String = ""
        Dim ПСимвол As String
        Dim ico As Integer

        ПСимвол = mErrorCharacter.ToString
        ico = 0

        Try

            '   Проверка за празна стойност.

            pBarcodeText = pBarcodeText.Trim
            If pBarcodeText.Length = 0 Then
                Return ""
            End If

            '   Обхождане на символите.

            While ico < pBarcodeText.Length

                ПСимвол = pBarcodeText(ico).ToString

                '   Проверка за специален символ.

                If Code39Ecodes.IndexOf(pBarcodeText(ico)) >= 0 AndAlso ico + 1 < pBarcodeText.Length Then

                    '   Добавяне на следващия символ.

                    ico += 1
                    ПСимвол &= pBarcodeText(ico)
                End If

                '   Извличане на специалната стойност.

                ПСимвол = Code39Е_Character_Extended_Value(ПСимвол).ToString
                pBarcodeValue &= ПСимвол

                ' Moves past the single character, or after a pair past its second character, so
                ' no character is converted twice.
                ico += 1
            End While

            Return pBarcodeValue

        Catch ex As Exception
            Throw New Errors.OCR_Exception(ex.Message)
        End Try

    End Function

#End Region

End Class
