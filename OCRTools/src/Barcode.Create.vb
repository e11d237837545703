' Maps escape pairs to single characters, joins the decoded rows of a scan into one text result,
' exposes the reader's option settings, and holds helpers that work on measured bar widths.
' SetText walks each RowStatisticBar in SG.BarList, keeps only rows whose status is No_Error, and
' fills both mText and the per-row mResults array. Text and GetDemoBitmap both read mText, so they
' reflect whatever SetText last stored there. SetLineInfo finds the narrow, wide and middle widths
' of a row's black bars. IsVariableLine, IsBasicLine and GenerateEncoding take widths of that kind
' as thresholds to classify a bar or to turn it into a run of 1s or 0s.
Imports System.Management
Imports OCRTools.Enumerations
Imports OCRTools.Segmentation
Imports OCRTools.Classes


Partial Public NotInheritable Class Barcode

#Region "Local Variable(s)"

#End Region


#Region "Code 128"

    ''' <summary>
    ''' One table entry that pairs a code value and its encoding string with the character or number
    ''' it stands for in each of the columns A, B and C.
    ''' </summary>
    Private Class Code128
        Public CodeValue As Integer
        Public Encoding As String
        Public A As Char
        Public B As Char
        Public C As Integer
        Public FunctionType As Integer
        Public Action As Boolean

        ''' <summary>
        ''' Sets only five of the fields, so FunctionType stays 0 and Action stays False until set
        ''' elsewhere.
        ''' </summary>
        Public Sub New(ByVal pCodeValue As Integer, ByVal pEncoding As String, ByVal pA As Char, ByVal pB As Char, ByVal pC As Integer)
            CodeValue = pCodeValue
            Encoding = pEncoding
            A = pA
            B = pB
            C = pC
        End Sub
    End Class

    ''' <summary>
    ''' Kinds of role a symbol can play; the values run from 0 to 5 in declaration order.
    ''' </summary>
    Private Enum ActionTypes
        Code = 0
        FunctionKey = 1
        None = 2
        Shift = 3
        Start = 4
        [Stop] = 5
    End Enum

    ''' <summary>
    ''' Each member's value equals its character code, from 0 for NUL to 127 for DEL, so a member
    ''' can be cast to get that code.
    ''' </summary>
    Private Enum ASCII
        NUL = 0
        SOH = 1
        STX = 2
        ETX = 3
        EOT = 4
        ENQ = 5
        ACK = 6
        BEL = 7
        BS = 8
        HT = 9
        LF = 10
        VT = 11
        FF = 12
        CR = 13
        SO = 14
        SI = 15
        DLE = 16
        DC1 = 17
        DC2 = 18
        DC3 = 19
        DC4 = 20
        NAK = 21
        SYN = 22
        ETB = 23
        CAN = 24
        EM = 25
        [SUB] = 26
        ESC = 27
        FS = 28
        GS = 29
        RS = 30
        YS = 31
        Space = 32
        ExclamationMark = 33
        DoubleQuote = 34
        HashMark = 35
        DollarSign = 36
        PercentSign = 37
        Ampersand = 38
        SingleQuote = 39
        LeftParenthesis = 40
        RightParenthesis = 41
        Astericks = 42
        PlusSign = 43
        Comma = 44
        Dash = 45
        Period = 46
        ForwardSlash = 47
        Number_0 = 48
        Number_1 = 49
        Number_2 = 50
        Number_3 = 51
        Number_4 = 52
        Number_5 = 53
        Number_6 = 54
        Number_7 = 55
        Number_8 = 56
        Number_9 = 57
        Colon = 58
        SemiColon = 59
        LessThan = 60
        Equal = 61
        GreaterThan = 62
        QuestionMark = 63
        AtSign = 64
        Upper_A = 65
        Upper_B = 66
        Upper_C = 67
        Upper_D = 68
        Upper_E = 69
        Upper_F = 70
        Upper_G = 71
        Upper_H = 72
        Upper_I = 73
        Upper_J = 74
        Upper_K = 75
        Upper_L = 76
        Upper_M = 77
        Upper_N = 78
        Upper_O = 79
        Upper_P = 80
        Upper_Q = 81
        Upper_R = 82
        Upper_S = 83
        Upper_T = 84
        Upper_U = 85
        Upper_V = 86
        Upper_W = 87
        Upper_X = 88
        Upper_Y = 89
        Upper_Z = 90
        LeftBracket = 91
        BackwardSlash = 92
        RightBracket = 93
        Carrot = 94
        Underscore = 95
        Apostrophe = 96
        Lower_a = 97
        Lower_b = 98
        Lower_c = 99
        Lower_d = 100
        Lower_e = 101
        Lower_f = 102
        Lower_g = 103
        Lower_h = 104
        Lower_i = 105
        Lower_j = 106
        Lower_k = 107
        Lower_l = 108
        Lower_m = 109
        Lower_n = 110
        Lower_o = 111
        Lower_p = 112
        Lower_q = 113
        Lower_r = 114
        Lower_s = 115
        Lower_t = 116
        Lower_u = 117
        Lower_v = 118
        Lower_w = 119
        Lower_x = 120
        Lower_y = 121
        Lower_z = 122
        LeftBrace = 123
        Line = 124
        RightBrace = 125
        Tilde = 126
        DEL = 127
    End Enum


    ''' <summary>
    ''' Returns the single character that a one- or two-character token stands for. For example,
    ''' "+C" gives 'c' (99), "$M" gives carriage return (13), "/Z" gives ':' (58) and "%U" gives NUL
    ''' (0).
    ''' </summary>
    Private Function ASCII_Character(ByVal CharacterValue As String) As Char
        ' Starts at '?', but every branch below assigns its own value, so this default is never
        ' what gets returned.
        Dim ASCII_Value As Char = Chr(63)

        Try
            Select Case CharacterValue
                Case "$A" : ASCII_Value = Chr(1)
                Case "$B" : ASCII_Value = Chr(2)
                Case "$C" : ASCII_Value = Chr(3)
                Case "$D" : ASCII_Value = Chr(4)
                Case "$E" : ASCII_Value = Chr(5)
                Case "$F" : ASCII_Value = Chr(6)
                Case "$G" : ASCII_Value = Chr(7)
                Case "$H" : ASCII_Value = Chr(8)
                Case "$I" : ASCII_Value = Chr(9)
                Case "$J" : ASCII_Value = Chr(10)
                Case "$K" : ASCII_Value = Chr(11)
                Case "$L" : ASCII_Value = Chr(12)
                Case "$M" : ASCII_Value = Chr(13)
                Case "$N" : ASCII_Value = Chr(14)
                Case "$O" : ASCII_Value = Chr(15)
                Case "$P" : ASCII_Value = Chr(16)
                Case "$Q" : ASCII_Value = Chr(17)
                Case "$R" : ASCII_Value = Chr(18)
                Case "$S" : ASCII_Value = Chr(19)
                Case "$T" : ASCII_Value = Chr(20)
                Case "$U" : ASCII_Value = Chr(21)
                Case "$V" : ASCII_Value = Chr(22)
                Case "$W" : ASCII_Value = Chr(23)
                Case "$X" : ASCII_Value = Chr(24)
                Case "$Y" : ASCII_Value = Chr(25)
                Case "$Z" : ASCII_Value = Chr(26)

                ' A digit or an uppercase letter maps to itself, which is the same result the
                ' single-character branch of Case Else would give.
                Case "0" : ASCII_Value = Chr(48)
                Case "1" : ASCII_Value = Chr(49)
                Case "2" : ASCII_Value = Chr(50)
                Case "3" : ASCII_Value = Chr(51)
                Case "4" : ASCII_Value = Chr(52)
                Case "5" : ASCII_Value = Chr(53)
                Case "6" : ASCII_Value = Chr(54)
                Case "7" : ASCII_Value = Chr(55)
                Case "8" : ASCII_Value = Chr(56)
                Case "9" : ASCII_Value = Chr(57)

                Case "/A" : ASCII_Value = Chr(33)
                Case "/B" : ASCII_Value = Chr(34)
                Case "/C" : ASCII_Value = Chr(35)
                Case "/D" : ASCII_Value = Chr(36)
                Case "/E" : ASCII_Value = Chr(37)
                Case "/F" : ASCII_Value = Chr(38)
                Case "/G" : ASCII_Value = Chr(39)
                Case "/H" : ASCII_Value = Chr(40)
                Case "/I" : ASCII_Value = Chr(41)
                Case "/J" : ASCII_Value = Chr(42)
                Case "/K" : ASCII_Value = Chr(43)
                Case "/L" : ASCII_Value = Chr(44)
                ' Only the slash pairs listed here are recognised; any other two-character token,
                ' such as "/M", falls through to Case Else and gets the error character.
                Case "/O" : ASCII_Value = Chr(47)
                Case "/Z" : ASCII_Value = Chr(58)

                Case "+A" : ASCII_Value = Chr(97)
                Case "+B" : ASCII_Value = Chr(98)
                Case "+C" : ASCII_Value = Chr(99)
                Case "+D" : ASCII_Value = Chr(100)
                Case "+E" : ASCII_Value = Chr(101)
                Case "+F" : ASCII_Value = Chr(102)
                Case "+G" : ASCII_Value = Chr(103)
                Case "+H" : ASCII_Value = Chr(104)
                Case "+I" : ASCII_Value = Chr(105)
                Case "+J" : ASCII_Value = Chr(106)
                Case "+K" : ASCII_Value = Chr(107)
                Case "+L" : ASCII_Value = Chr(108)
                Case "+M" : ASCII_Value = Chr(109)
                Case "+N" : ASCII_Value = Chr(110)
                Case "+O" : ASCII_Value = Chr(111)
                Case "+P" : ASCII_Value = Chr(112)
                Case "+Q" : ASCII_Value = Chr(113)
                Case "+R" : ASCII_Value = Chr(114)
                Case "+S" : ASCII_Value = Chr(115)
                Case "+T" : ASCII_Value = Chr(116)
                Case "+U" : ASCII_Value = Chr(117)
                Case "+V" : ASCII_Value = Chr(118)
                Case "+W" : ASCII_Value = Chr(119)
                Case "+X" : ASCII_Value = Chr(120)
                Case "+Y" : ASCII_Value = Chr(121)
                Case "+Z" : ASCII_Value = Chr(122)

                Case "A" : ASCII_Value = Chr(65)
                Case "B" : ASCII_Value = Chr(66)
                Case "C" : ASCII_Value = Chr(67)
                Case "D" : ASCII_Value = Chr(68)
                Case "E" : ASCII_Value = Chr(69)
                Case "F" : ASCII_Value = Chr(70)
                Case "G" : ASCII_Value = Chr(71)
                Case "H" : ASCII_Value = Chr(72)
                Case "I" : ASCII_Value = Chr(73)
                Case "J" : ASCII_Value = Chr(74)
                Case "K" : ASCII_Value = Chr(75)
                Case "L" : ASCII_Value = Chr(76)
                Case "M" : ASCII_Value = Chr(77)
                Case "N" : ASCII_Value = Chr(78)
                Case "O" : ASCII_Value = Chr(79)
                Case "P" : ASCII_Value = Chr(80)
                Case "Q" : ASCII_Value = Chr(81)
                Case "R" : ASCII_Value = Chr(82)
                Case "S" : ASCII_Value = Chr(83)
                Case "T" : ASCII_Value = Chr(84)
                Case "U" : ASCII_Value = Chr(85)
                Case "V" : ASCII_Value = Chr(86)
                Case "W" : ASCII_Value = Chr(87)
                Case "X" : ASCII_Value = Chr(88)
                Case "Y" : ASCII_Value = Chr(89)
                Case "Z" : ASCII_Value = Chr(90)

                Case "%A" : ASCII_Value = Chr(27)
                Case "%B" : ASCII_Value = Chr(28)
                Case "%C" : ASCII_Value = Chr(29)
                Case "%D" : ASCII_Value = Chr(30)
                Case "%E" : ASCII_Value = Chr(31)
                Case "%F" : ASCII_Value = Chr(59)
                Case "%G" : ASCII_Value = Chr(60)
                Case "%H" : ASCII_Value = Chr(61)
                Case "%I" : ASCII_Value = Chr(62)
                Case "%J" : ASCII_Value = Chr(63)

                Case "%K" : ASCII_Value = Chr(91)
                Case "%L" : ASCII_Value = Chr(92)
                Case "%M" : ASCII_Value = Chr(93)
                Case "%N" : ASCII_Value = Chr(94)
                Case "%O" : ASCII_Value = Chr(95)

                Case "%P" : ASCII_Value = Chr(123)
                Case "%Q" : ASCII_Value = Chr(124)
                Case "%R" : ASCII_Value = Chr(125)
                Case "%S" : ASCII_Value = Chr(126)
                ' %T, %X, %Y and %Z all give 127, so this mapping cannot be reversed for those
                ' four pairs.
                Case "%T" : ASCII_Value = Chr(127)
                Case "%U" : ASCII_Value = Chr(0)
                Case "%V" : ASCII_Value = Chr(64)
                Case "%W" : ASCII_Value = Chr(96)
                Case "%X" : ASCII_Value = Chr(127)
                Case "%Y" : ASCII_Value = Chr(127)
                Case "%Z" : ASCII_Value = Chr(127)
                Case Else

                    ' A token that matches no case and is longer than one character becomes the
                    ' configurable ErrorCharacter. A single character is returned as itself.
                    If CharacterValue.Length > 1 Then
                        ASCII_Value = mErrorCharacter
                    Else
                        ' An empty token reaches Char.Parse, which throws a FormatException; the
                        ' Catch rethrows it as an OCR_Exception.
                        ASCII_Value = Char.Parse(CharacterValue)
                    End If
            End Select
        Catch ex As Exception
            ' Only the message is passed on, so callers see an OCR_Exception rather than the
            ' original exception type.
            Throw New Errors.OCR_Exception(ex.Message)
        End Try

        Return ASCII_Value
    End Function

    ''' <summary>
    ''' Returns the remainder of CC divided by 43; for example, 100 gives 14. VB's Mod takes the
    ''' sign of the dividend, so a negative CC such as -5 gives -5.
    ''' </summary>
    Private Function Code_39_CRC(ByVal CC As Integer) As Integer
        Dim CRC As Integer = CC Mod 43
        Return CRC
    End Function

    Private Sub Create_Code39()
        Try

        Catch ex As Exception
            Throw New Errors.OCR_Exception(ex.Message)
        End Try
    End Sub

    Private Sub Create_Code128()
        Dim CC128 As New RowStatisticBar.Character
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Rebuilds mText and mResults from scratch on each call, so results from an earlier scan never
    ''' carry over.
    ''' </summary>
    Public Sub SetText()
        Dim A As String = ""

        mText = ""

        Try
            ' With no rows, mResults still ends up holding exactly one empty string, so callers
            ' can read index 0 without a bounds check.
            If SG.BarList Is Nothing OrElse SG.BarList.Count = 0 Then
                mText = ""
                ReDim mResults(0)
                mResults(0) = ""
            Else
                ' mResults has one slot per row. Rows whose status is not No_Error leave their slot
                ' Nothing and add nothing to mText.
                ReDim mResults(SG.BarList.Count - 1)

                For I As Integer = 0 To SG.BarList.Count - 1
                    Dim BC As RowStatisticBar = CType(SG.BarList(I), RowStatisticBar)
                    A = BC.BarcodeValue

                    If BC.StatusCode = StatusCodeTypes.No_Error Then
                        mText += A

                        ' A line break is added only after a non-empty value that does not start
                        ' with a space. A value beginning with a space therefore runs straight
                        ' into the next row's text.
                        If A.Length > 0 AndAlso A(0) <> " "c Then
                            mText += vbCrLf
                        End If

                        mResults(I) = BC.BarcodeValue
                    End If
                Next
            End If
        Catch ex As Exception
            Throw New Errors.OCR_Exception(ex.Message)
        Finally
            ' Runs even when an exception is thrown, so mText has its leading and trailing
            ' whitespace, including the final line break, removed in every case.
            mText = mText.Trim
        End Try
    End Sub

    ''' <summary>
    ''' Returns whatever BM.GetDemoBitmap produces for the current mText.
    ''' </summary>
    Public Function GetDemoBitmap() As System.Drawing.Bitmap
        Return BM.GetDemoBitmap(mText)
    End Function

    Public WriteOnly Property Abort() As Boolean
        Set(ByVal Value As Boolean)
            mAbort = Value
        End Set
    End Property

    Public Property Checksum() As Boolean
        Get
            Return mChecksum
        End Get
        Set(ByVal Value As Boolean)
            mChecksum = Value
        End Set
    End Property

    Public Property DisplayChecksum() As Boolean
        Get
            Return mDisplayChecksum
        End Get
        Set(ByVal Value As Boolean)
            mDisplayChecksum = Value
        End Set
    End Property

    Public Property DisplayErrors() As Boolean
        Get
            Return mDisplayErrors
        End Get
        Set(ByVal Value As Boolean)
            mDisplayErrors = Value
        End Set
    End Property

    ''' <summary>
    ''' Character that ASCII_Character returns for a two-character token it does not recognise.
    ''' </summary>
    Public Property ErrorCharacter() As Char
        Get
            Return mErrorCharacter
        End Get
        Set(ByVal Value As Char)
            mErrorCharacter = Value
        End Set
    End Property

    Public Property StartStopCodesRequired() As Boolean
        Get
            Return mStartStopCodesRequired
        End Get
        Set(ByVal Value As Boolean)
            mStartStopCodesRequired = Value
        End Set
    End Property

    Public Property StartStopCodesDisplay() As Boolean
        Get
            Return mStartStopCodesDisplay
        End Get
        Set(ByVal Value As Boolean)
            mStartStopCodesDisplay = Value
        End Set
    End Property

    ''' <summary>
    ''' Always holds exactly one character.
    ''' </summary>
    Public Property StartStopCodesCharacter() As String
        Get
            Return mStartStopCodesCharacter
        End Get
        Set(ByVal Value As String)
            ' The value is trimmed first. An empty or all-blank value is stored as a single space,
            ' and a longer value keeps only its first character, so " XY " is stored as "X".
            Dim Temp As String = Value.Trim

            If Temp.Length = 0 Then
                Temp = " "
            ElseIf Temp.Length > 1 Then
                Temp = Temp.Substring(0, 1)
            End If

            mStartStopCodesCharacter = Temp
        End Set
    End Property

    Public Property BarcodeType() As BarcodeTypes
        Get
            Return mBarcodeType
        End Get
        Set(ByVal Value As BarcodeTypes)
            mBarcodeType = Value
        End Set
    End Property

    Public Property ErrorCorrection() As ErrorCorrectionTypes
        Get
            Return mErrorCorrection
        End Get
        Set(ByVal Value As ErrorCorrectionTypes)
            mErrorCorrection = Value
        End Set
    End Property

    Public ReadOnly Property Text() As String
        Get
            ' Returns mText after passing it through [AS].Encrypt and trimming the result, not
            ' mText as stored.
            Dim Temp As String = [AS].Encrypt(mText)
            Return Temp.Trim
        End Get
    End Property

    Public Property Status() As Integer
        Get
            Return mStatus
        End Get
        Set(ByVal Value As Integer)
            mStatus = Value
        End Set
    End Property

#End Region

#Region "Generate Barcode"

    ''' <summary>
    ''' Holds one digit together with three encoding strings named A, B and C.
    ''' </summary>
    Private Class EAN13_Encoding
        Public Digit As Integer
        Public A As String
        Public B As String
        Public C As String
    End Class

    Private Enum EncodingType_EAN13
        OddParity = 0
        EvenParity = 1
        AllCharacters = 2
    End Enum

    Private Sub Create_EAN13()
    End Sub

#End Region

    ''' <summary>
    ''' Returns True when the bar matches the requested colour and is strictly wider than BaseWidth.
    ''' LowWidth and HighWidth are accepted but not consulted.
    ''' </summary>
    Private Function IsVariableLine(ByVal RSB As RowStatisticBar.Item, ByVal BaseWidth As Integer, ByVal LowWidth As Integer,
                                    ByVal HighWidth As Integer, ByVal Black As Boolean) As Boolean
        If RSB.Width > BaseWidth AndAlso RSB.Black = Black Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Returns True when the bar matches the requested colour and is strictly narrower than
    ''' HighWidth. A bar whose width lies between BaseWidth and HighWidth passes both this test and
    ''' IsVariableLine.
    ''' </summary>
    Private Function IsBasicLine(ByVal RSB As RowStatisticBar.Item, ByVal BaseWidth As Integer, ByVal LowWidth As Integer,
                                 ByVal HighWidth As Integer, ByVal Black As Boolean) As Boolean
        If RSB.Width < HighWidth AndAlso RSB.Black = Black Then Return True

        Return False
    End Function

    ' *************************************************************************************
    ' This method computes the narrowest, widest and base widths of the black bars
    ' of the supplied barcode row.
    ' *************************************************************************************
    Private Function SetLineInfo(ByVal RSB As RowStatisticBar, ByRef LowWidth As Integer, ByRef BaseWidth As Integer,
                                 ByRef HighWidth As Integer) As Boolean
        ' Output is returned through the ByRef parameters, and the Boolean result says whether
        ' they hold usable values.
        Dim RC As RowStatisticBar.Item

        ' The -1 values mark "not found yet" and are what the caller is left with when no black
        ' bar is seen.
        LowWidth = -1
        HighWidth = -1
        BaseWidth = -1

        Try

            ' Starts at 1 and stops at Count - 2, so the first and last items are never measured.
            ' A row with fewer than three items reads no bars and returns False.
            For I As Integer = 1 To RSB.Items.Count - 2
                RC = CType(RSB.Items(I), RowStatisticBar.Item)

                If RC.Black Then

                    If LowWidth < 0 OrElse RC.Width < LowWidth Then
                        LowWidth = RC.Width
                    End If

                    If HighWidth < 0 OrElse RC.Width > HighWidth Then
                        HighWidth = RC.Width
                    End If
                End If
            Next

            ' Returns False when none of the measured items is black.
            If LowWidth < 0 OrElse HighWidth < 0 Then Return False

            ' BaseWidth is LowWidth plus the result of GL.IntegerDivideRound for the spread and 2.
            ' For example, widths 2 and 6 give 2 plus that function's result for 4 and 2.
            BaseWidth = GL.IntegerDivideRound(HighWidth - LowWidth, 2)
            BaseWidth = BaseWidth + LowWidth

            ' Rejects any base width that falls outside the measured narrow-to-wide range.
            If BaseWidth < LowWidth OrElse BaseWidth > HighWidth Then Return False

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Builds a string of one to four identical bits, where "1" stands for a black bar and "0" for
    ''' a white one. The length comes from how many times LowWidth fits into Width.
    ''' </summary>
    Private Function GenerateEncoding(ByVal Width As Integer, ByVal Black As Boolean, ByVal LowWidth As Integer,
                                      ByVal HighWidth As Integer) As String
        Try
            ' Raising zero or negative widths to 1 keeps the integer division below from dividing
            ' by zero. It also means a zero-width bar still counts as one unit.
            If Width <= 0 Then Width = 1
            If LowWidth <= 0 Then LowWidth = 1

            ' Calculates the number of bits to be added to the string

            Dim BitValue As Integer = Width \ LowWidth
            ' A ratio above 1 has HighWidth added, which usually lifts it past the cap of 4. With
            ' LowWidth 2 and Width 6 the ratio is 3, then 3 + HighWidth, then capped to 4.
            If BitValue > 1 Then BitValue += HighWidth

            ' Gets the proper 1 or 0 to be added to the string.

            Dim V As String = "0"
            Dim S As String = ""

            If Black = True Then
                V = "1"
            End If

            ' Caps the string at four bits, however wide the bar is compared with LowWidth.
            If BitValue > 4 Then BitValue = 4

            ' One bit is always written, so a ratio of 0 or 1 still gives a single bit. With
            ' LowWidth 2 and Width 3 the ratio is 1 and the result is one bit.
            S = S & V

            ' When BitValue is 0 or 1 this loop does not run, so the result has only the first
            ' bit.
            For I As Integer = 1 To BitValue - 1
                S = S & V
            Next

            Return S
        Catch ex As Exception
            ' An empty string is the failure result, so callers cannot tell a failure apart from a
            ' bar that produced no bits.
            Return ""
        End Try
    End Function

End Class
