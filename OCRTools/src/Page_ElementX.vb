Option Strict On
Option Explicit On

Imports OCRTools.Errors

Partial Public NotInheritable Class Page

    ''' <summary>
    ''' Holds the recognition result for one glyph on top of Element's layout fields. Each of the
    ''' four candidate families (upper, lower, numeric, special) carries an item, a target, a value,
    ''' two scores and an Ignore flag. Process_V2 copies the winning family into CodeTarget,
    ''' CodeValue, CodeItem and NetworkType. CalculateWords builds these through CloneElement, which
    ''' copies only Element fields, so the scoring fields start at their defaults.
    ''' </summary>
    Public Class ElementX
        Inherits Page.Element


#Region " Fields "

        ''' <summary>
        ''' Points at the winning family's item after Process_V2 or Process_V1. The Word twin rules
        ''' read its HasTwin and zone marks but change only CodeValue, CodeTarget and NetworkType,
        ''' so CodeItem can lag behind CodeValue after them.
        ''' </summary>
        Public CodeItem As MapItem
        ''' <summary>
        ''' These per-family items are copied into CodeItem when that family wins. The Word twin
        ''' rules read Twin1 from them, and Process_Zones reads SpecialItem's TopHalf and
        ''' BottomHalf.
        ''' </summary>
        Public UpperItem As MapItem
        Public LowerItem As MapItem
        Public NumericItem As MapItem
        Public SpecialItem As MapItem

        Public Disjoint As Boolean
        Public NumberOfParts As Integer
        Public InvalidDisjointConfiguration As Boolean

        Public DiacriticalMark As Boolean
        Public DiacriticalMarkTypeOnTopType As DotType
        Public DiacriticalMarkTypeOnBottomType As DotType
        Public DiacriticalMarkTypeOnTop As Boolean
        Public DiacriticalMarkTypeOnBottom As Boolean
        Public BaseCharacter As Boolean
        Public HoleCount As Integer
        Public DiacriticalMarkType_None As Boolean
        Public DiacriticalMarkType_Dot As Boolean
        Public DiacriticalMarkType_Circumflex As Boolean
        Public DiacriticalMarkType_Grave As Boolean
        Public DiacriticalMarkType_Acute As Boolean
        Public DiacriticalMarkType_Diaeresis As Boolean
        Public DiacriticalMarkType_Tilde As Boolean
        Public DiacriticalMarkType_Ring As Boolean
        Public DiacriticalMarkType_Comma As Boolean
        Public DiacriticalMark_HorizontalBreaks As Integer
        Public DiacriticalMark_VerticalBreaks As Integer

        Public Flange_Top As Boolean
        Public Flange_BottomRight As Boolean
        Public Flange_TopLeft As Boolean

        ''' <summary>
        ''' Word.SetZones_HalfHeight and Process_Zones write these. SetZones_Zones and
        ''' SetZones_Twins only clear them. Process_Zones compares them with SpecialItem's halves.
        ''' </summary>
        Public TopHalf As Boolean
        Public BottomHalf As Boolean
        ''' <summary>
        ''' Set by CalculateColumns_Filter_01 when the element reaches the word's top band
        ''' (ZoneA) or bottom band (ZoneC).
        ''' </summary>
        Public ZoneA As Boolean
        Public ZoneB As Boolean
        Public ZoneC As Boolean


        ''' <summary>
        ''' True after Process_V2 or Process_V1 finds a winner. When it is False, the Code fields
        ''' still hold the previous winner, so CodeValue alone does not show whether this pass
        ''' decided anything.
        ''' </summary>
        Public ResultFound As Boolean

        Public CodeTarget As Integer
        ''' <summary>
        ''' The winning reading. A value of 0 or below is left out of the page text.
        ''' </summary>
        Public CodeValue As Integer
        Public CodeChar As String
        ''' <summary>
        ''' Family of the current winner. ElementReset uses it to choose which score to knock down,
        ''' and Word.Process_Rule_One and Process_Twins_Rule2 test it on a neighbouring element.
        ''' </summary>
        Public NetworkType As CaseType

        Public UpperCodeTarget As Integer
        Public UpperCodeValue As Integer
        ''' <summary>
        ''' Only Process_V1 reads this. That fallback runs when all four Result2 scores are tiny
        ''' positives.
        ''' </summary>
        Public UpperCodeResult As Double
        ''' <summary>
        ''' Result2 scores decide the winner in Process_V2, and only values above 0 count.
        ''' PreProcess forces them to 1 or -3, and ElementReset to -1.
        ''' </summary>
        Public UpperCodeResult2 As Double
        Public UpperCodeChar As String
        ''' <summary>
        ''' An ignored family can never win and is left out of WinnerCount, whatever its score.
        ''' PreProcess both sets and clears these flags.
        ''' </summary>
        Public UpperIgnore As Boolean

        Public LowerCodeTarget As Integer
        Public LowerCodeValue As Integer
        Public LowerCodeResult As Double
        Public LowerCodeResult2 As Double
        Public LowerCodeChar As String
        Public LowerIgnore As Boolean

        Public NumericCodeTarget As Integer
        Public NumericCodeValue As Integer
        Public NumericCodeResult As Double
        Public NumericCodeResult2 As Double
        Public NumericCodeChar As String
        Public NumericIgnore As Boolean

        Public SpecialCodeTarget As Integer
        Public SpecialCodeValue As Integer
        Public SpecialCodeResult As Double
        Public SpecialCodeResult2 As Double
        Public SpecialCodeChar As String
        Public SpecialIgnore As Boolean

#End Region

#Region " Public Methods "

        ''' <summary>
        ''' If any live family's reading is in pIsAList, every family whose reading is in the
        ''' list is revived with score 1 and every other family is ignored with score -3.
        ''' Otherwise nothing changes. An empty list returns at once.
        ''' </summary>
        Public Sub PreProcess(ByVal pIsAList As Integer())

            Dim bIsANumber As Boolean = False
            Dim bIsALetter As Boolean = False
            Dim bIsAUpperLetter As Boolean = False
            Dim bIsAnotherKind As Boolean = False
            ' Reading Length throws when pIsAList is Nothing. Only an empty array takes the early
            ' exit.
            Dim iValuesCount As Integer = pIsAList.Length

            If iValuesCount = 0 Then
                'OK we have not data, we end here
                Exit Sub
            End If

            Dim i As Integer = 0
            ' Flags each family whose current value appears anywhere in the list. Example: a list
            ' {7, 9} with NumericCodeValue 7 and LowerCodeValue 9 flags both numeric and lower.
            While i < iValuesCount
                If UpperCodeValue = pIsAList(i) Then
                    bIsAUpperLetter = True
                End If
                If LowerCodeValue = pIsAList(i) Then
                    bIsALetter = True
                End If
                If NumericCodeValue = pIsAList(i) Then
                    bIsANumber = True
                End If
                If SpecialCodeValue = pIsAList(i) Then
                    bIsAnotherKind = True
                End If
                i = i + 1
            End While

            ' The change happens only if at least one matched family is not already ignored. If
            ' the only matches are ignored families, every flag and score stays as it was.
            If (bIsAUpperLetter AndAlso Not UpperIgnore) _
                OrElse (bIsALetter AndAlso Not LowerIgnore) _
                OrElse (bIsANumber AndAlso Not NumericIgnore) _
                OrElse (bIsAnotherKind AndAlso Not SpecialIgnore) Then
                ' Everything is ignored first and the matched families are revived afterwards. So
                ' once any live family matches, a matched family that was ignored before comes
                ' back live with score 1.
                UpperIgnore = True
                LowerIgnore = True
                NumericIgnore = True
                SpecialIgnore = True
                UpperCodeResult2 = -3
                LowerCodeResult2 = -3
                NumericCodeResult2 = -3
                SpecialCodeResult2 = -3
                If bIsAUpperLetter Then
                    UpperIgnore = False
                    UpperCodeResult2 = 1
                End If

                If bIsALetter Then
                    LowerIgnore = False
                    LowerCodeResult2 = 1
                End If

                If bIsANumber Then
                    NumericIgnore = False
                    NumericCodeResult2 = 1
                End If

                If bIsAnotherKind Then
                    SpecialIgnore = False
                    SpecialCodeResult2 = 1
                End If

            End If

        End Sub

        ''' <summary>
        ''' Public entry point for deciding. PreProcess does not call it, so callers run it again
        ''' after changing scores, as ElementReset and the Word rules do.
        ''' </summary>
        Public Sub Process()

            Process_V2()

        End Sub

        Public Sub AttributeReset()

        End Sub

        ''' <summary>
        ''' Number of non-ignored families with a positive Result2. A count above 1 means the
        ''' reading is still ambiguous.
        ''' </summary>
        Public Function WinnerCount() As Integer

            Dim i_Count As Integer = 0

            ' The four tests are independent, so the count runs from 0 to 4. A family that
            ' ElementReset has knocked to -1 no longer counts.
            If Not UpperIgnore AndAlso Me.UpperCodeResult2 > 0 Then
                i_Count += 1
            End If
            If Not LowerIgnore AndAlso Me.LowerCodeResult2 > 0 Then
                i_Count += 1
            End If
            If Not SpecialIgnore AndAlso Me.SpecialCodeResult2 > 0 Then
                i_Count += 1
            End If
            If Not NumericIgnore AndAlso Me.NumericCodeResult2 > 0 Then
                i_Count += 1
            End If

            Return i_Count


        End Function

        ''' <summary>
        ''' Knocks the current winning family down to -1 when another family also has a positive
        ''' score, then decides again, so the next best family wins. With no rival, the same
        ''' family wins again.
        ''' </summary>
        Public Sub ElementReset()

            If NetworkType = CaseType.UpperCase Then

                ' The rival test looks only at scores, not at the Ignore flags. Example: upper
                ' wins with 0.8 and lower has 0.5, so upper drops to -1 and Process picks lower.
                ' If the only positive rival is ignored, upper still drops and Process can find no
                ' winner.
                If Me.LowerCodeResult2 > 0 OrElse _
                   Me.NumericCodeResult2 > 0 OrElse _
                   Me.SpecialCodeResult2 > 0 Then

                    ' A score of -1 keeps the family out of every positive-score test in
                    ' Process_V2, so it cannot win again until something sets its score above 0.
                    Me.UpperCodeResult2 = -1


                End If

            End If

            If NetworkType = CaseType.LowerCase Then

                If Me.UpperCodeResult2 > 0 OrElse _
                   Me.NumericCodeResult2 > 0 OrElse _
                   Me.SpecialCodeResult2 > 0 Then

                    Me.LowerCodeResult2 = -1


                End If

            End If


            If NetworkType = CaseType.Numeric Then

                If Me.UpperCodeResult2 > 0 OrElse _
                   Me.LowerCodeResult2 > 0 OrElse _
                   Me.SpecialCodeResult2 > 0 Then

                    Me.NumericCodeResult2 = -1


                End If

            End If

            If NetworkType = CaseType.SpecialCharacters Then

                If Me.UpperCodeResult2 > 0 OrElse _
                   Me.LowerCodeResult2 > 0 OrElse _
                   Me.NumericCodeResult2 > 0 Then

                    Me.SpecialCodeResult2 = -1


                End If

            End If

            Process()

        End Sub

        ''' <summary>
        ''' Picks the highest positive Result2 among the non-ignored families. On equal scores
        ''' upper beats lower, lower beats numeric, and numeric beats special. When nothing
        ''' wins, ResultFound is False and the Code fields keep their old values.
        ''' </summary>
        Private Sub Process_V2()

            ' Preset to True. Only the final fall-through sets it back to False, and the
            ' Process_V1 path sets it again itself.
            ResultFound = True

            ' When all four scores are positive but below 1e-11, the Result scores decide
            ' instead.
            If (Me.UpperCodeResult2 < 0.00000000001 AndAlso Me.UpperCodeResult2 > 0) AndAlso _
                (Me.LowerCodeResult2 < 0.00000000001 AndAlso Me.LowerCodeResult2 > 0) AndAlso _
                (Me.NumericCodeResult2 < 0.00000000001 AndAlso Me.NumericCodeResult2 > 0) AndAlso _
                (Me.SpecialCodeResult2 < 0.00000000001 AndAlso Me.SpecialCodeResult2 > 0) Then

                ' Process_V1 also skips ignored families. Process_V2 exits here without trying its
                ' own branches.
                Process_V1()
                Exit Sub

            End If

            ' Each branch requires its score to be at least each of the three others, ignored or
            ' not. An ignored family with the top score therefore blocks every branch: upper at
            ' 0.9 ignored and lower at 0.5 live gives no winner. PreProcess sets ignored scores to
            ' -3, which keeps them below any live positive score.
            If Me.UpperCodeResult2 > 0 AndAlso _
               Me.UpperCodeResult2 >= Me.LowerCodeResult2 AndAlso _
               Me.UpperCodeResult2 >= Me.NumericCodeResult2 AndAlso _
               Me.UpperCodeResult2 >= Me.SpecialCodeResult2 AndAlso _
               Not UpperIgnore Then

                CodeTarget = UpperCodeTarget
                CodeValue = UpperCodeValue
                CodeItem = UpperItem
                NetworkType = CaseType.UpperCase
                Exit Sub

            ElseIf Me.LowerCodeResult2 > 0 AndAlso _
                   Me.LowerCodeResult2 >= Me.UpperCodeResult2 AndAlso _
                   Me.LowerCodeResult2 >= Me.NumericCodeResult2 AndAlso _
                   Me.LowerCodeResult2 >= Me.SpecialCodeResult2 AndAlso _
                   Not LowerIgnore Then

                CodeTarget = LowerCodeTarget
                CodeValue = LowerCodeValue
                CodeItem = LowerItem
                NetworkType = CaseType.LowerCase
                Exit Sub


            ElseIf Me.NumericCodeResult2 > 0 AndAlso _
                   Me.NumericCodeResult2 >= Me.UpperCodeResult2 AndAlso _
                   Me.NumericCodeResult2 >= Me.LowerCodeResult2 AndAlso _
                   Me.NumericCodeResult2 >= Me.SpecialCodeResult2 AndAlso _
                   Not NumericIgnore Then

                CodeTarget = NumericCodeTarget
                CodeValue = NumericCodeValue
                CodeItem = NumericItem
                NetworkType = CaseType.Numeric
                Exit Sub


            ElseIf Me.SpecialCodeResult2 > 0 AndAlso _
                   Me.SpecialCodeResult2 >= Me.UpperCodeResult2 AndAlso _
                   Me.SpecialCodeResult2 >= Me.LowerCodeResult2 AndAlso _
                   Me.SpecialCodeResult2 >= Me.NumericCodeResult2 AndAlso _
                   Not SpecialIgnore Then

                CodeTarget = SpecialCodeTarget
                CodeValue = SpecialCodeValue
                CodeItem = SpecialItem
                NetworkType = CaseType.SpecialCharacters
                Exit Sub

            End If


            ' Reached only when no branch exits. CodeValue keeps its previous value, which
            ' ToStringColumn and ToStringRow still print when it is above 0.
            ResultFound = False

        End Sub

        ''' <summary>
        ''' Applies the Process_V2 rule to the Result scores.
        ''' </summary>
        Private Sub Process_V1()

            ResultFound = True
            If Me.UpperCodeResult > 0 AndAlso Me.UpperCodeResult >= Me.LowerCodeResult AndAlso Me.UpperCodeResult >= Me.NumericCodeResult AndAlso Me.UpperCodeResult >= Me.SpecialCodeResult AndAlso _
               Not UpperIgnore Then
                CodeTarget = UpperCodeTarget
                CodeValue = UpperCodeValue
                CodeItem = UpperItem
                NetworkType = CaseType.UpperCase
                Exit Sub
            ElseIf Me.LowerCodeResult > 0 AndAlso Me.LowerCodeResult >= Me.UpperCodeResult AndAlso Me.LowerCodeResult >= Me.NumericCodeResult AndAlso Me.LowerCodeResult >= Me.SpecialCodeResult AndAlso _
                   Not LowerIgnore Then
                CodeTarget = LowerCodeTarget
                CodeValue = LowerCodeValue
                CodeItem = LowerItem
                NetworkType = CaseType.LowerCase
                Exit Sub

            ElseIf Me.NumericCodeResult > 0 AndAlso Me.NumericCodeResult >= Me.UpperCodeResult AndAlso Me.NumericCodeResult >= Me.LowerCodeResult AndAlso Me.NumericCodeResult >= Me.SpecialCodeResult AndAlso _
                   Not NumericIgnore Then
                CodeTarget = NumericCodeTarget
                CodeValue = NumericCodeValue
                CodeItem = NumericItem
                NetworkType = CaseType.Numeric
                Exit Sub

            ElseIf Me.SpecialCodeResult > 0 AndAlso Me.SpecialCodeResult >= Me.UpperCodeResult AndAlso Me.SpecialCodeResult >= Me.LowerCodeResult AndAlso Me.SpecialCodeResult >= Me.NumericCodeResult AndAlso _
                   Not SpecialIgnore Then
                CodeTarget = SpecialCodeTarget
                CodeValue = SpecialCodeValue
                CodeItem = SpecialItem
                NetworkType = CaseType.SpecialCharacters
                Exit Sub
            End If

            ResultFound = False
        End Sub

#End Region


    End Class

End Class
