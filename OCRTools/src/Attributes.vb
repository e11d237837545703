Option Strict On
Option Explicit On

Public NotInheritable Class Attributes

    ''' <summary>
    ''' Upper bound of the pass counter in Process_Attributes, so there are Iteration + 1 scoring
    ''' passes and Iteration replacement rounds; a negative value runs no pass at all.
    ''' </summary>
    Public Iteration As Integer
    ''' <summary>
    ''' Height ratio used by the orientation methods: one part counts as base character only when it
    ''' is taller than this many times the other part or the marks' span. With 0, the first height
    ''' test always succeeds.
    ''' </summary>
    Public mBaseCharacterProportion As Integer

    ''' <summary>
    ''' These four engines are asked for a replacement code whenever CheckTargetCounter finds the
    ''' matching slot rejected.
    ''' </summary>
    Public UpperCaseCharacterNetwork As Engine
    Public LowerCaseCharacterNetwork As Engine
    Public NumericCharacterNetwork As Engine
    Public SpecialCharacterNetwork As Engine
    ''' <summary>
    ''' Maps a code from any of the four engines to the MapItem whose feature flags (holes, stems,
    ''' breaks, custom rules) the checks compare against.
    ''' </summary>
    Public CharacterSetNetwork As Engine

    ''' <summary>
    ''' Each flag records that the matching measurement was already taken on CS for the current
    ''' element. All are cleared at the start of Process_Attributes and stay set across its passes,
    ''' so each measurement runs at most once per element.
    ''' </summary>
    Private mHoles_Processed As Boolean
    Private mTopStem_Processed As Boolean
    Private mBottomStem_Processed As Boolean

    Private mVerticalBreaks_Processed As Boolean
    Private mHorizontalBreaks_Processed As Boolean

    Private mHorizontalLine_Processed As Boolean
    Private mDiacriticalMark_Processed As Boolean
    Private mFlanges_Processed As Boolean

    ''' <summary>
    ''' Cached results of the measurements guarded by the flags above; they are only meaningful once
    ''' the matching flag is set.
    ''' </summary>
    Private mVerticalBreaks As Integer
    Private mHorizontalBreaks As Integer
    Private mTopStemFound As Boolean
    Private mBottomStemFound As Boolean
    Private mHorizontalLineFound As Boolean

    ''' <summary>
    ''' Each holds the score written into a candidate's CodeResult2 when the named check rejects it.
    ''' All are set to the same value, so the score itself does not tell which check failed.
    ''' </summary>
    Private ERROR_DISJOINT1 As Double
    Private ERROR_DISJOINT2 As Double
    Private ERROR_BREAKS As Double
    Private ERROR_DISJOINT_ACCUTE As Double
    Private ERROR_DISJOINT_GRAVE As Double
    Private ERROR_DISJOINT_DIAERESIS As Double
    Private ERROR_CUSTOM_01 As Double
    Private ERROR_CUSTOM_02 As Double
    Private ERROR_CUSTOM_07 As Double
    Private ERROR_HOLES As Double
    Private ERROR_STEM_TOP As Double
    Private ERROR_STEM_BOTTOM As Double
    Private ERROR_FLANGE As Double
    Private ERROR_HALFHEIGHT As Double
    Private ERROR_DISQUALIFIED As Double

    ''' <summary>
    ''' Supplies the per-element bitmap, looked up by the element's HashTableIndex, that is loaded
    ''' into CS before measuring.
    ''' </summary>
    Private SG As Segment
    Private [AS] As AutoScaleImage
    ''' <summary>
    ''' Shared measurement object: whatever matrix was last assigned to CS.Matrix is what every Get
    ''' call below measures, so the order of assignments matters.
    ''' </summary>
    Private CS As Characteristics

    ''' <summary>
    ''' pZ is the day of the month times the month, as for BPN. Every ERROR_ score is negative, so
    ''' writing one rejects the candidate.
    ''' </summary>
    Public Sub New(ByVal pAS As AutoScaleImage, ByVal pSG As Segment, ByVal pZ As Integer)
        ' The key is compared with the clock when the object is built; a mismatch throws before
        ' any field is set, and a key computed on one day fails if construction happens on the
        ' next.
        If pZ <> Date.Now.Day * Date.Now.Month Then Throw New OCR_RegistrationException(s.INVALIDKEY)
        [AS] = pAS
        SG = pSG
        CS = New Characteristics
        ERROR_DISJOINT1 = -1
        ERROR_DISJOINT2 = -1
        ERROR_BREAKS = -1
        ERROR_DISJOINT_ACCUTE = -1
        ERROR_DISJOINT_GRAVE = -1
        ERROR_DISJOINT_DIAERESIS = -1
        ERROR_CUSTOM_01 = -1
        ERROR_CUSTOM_02 = -1
        ERROR_CUSTOM_07 = -1
        ERROR_HOLES = -1
        ERROR_STEM_TOP = -1
        ERROR_STEM_BOTTOM = -1
        ERROR_FLANGE = -1
        ERROR_HALFHEIGHT = -1
        ERROR_DISQUALIFIED = -1
    End Sub


    ''' <summary>
    ''' Only elements whose merge status is not Normal are handled. Such an element is flagged
    ''' Disjoint, which makes Disqualify skip it and lets Check_Attributes_Diacritical_mark run on
    ''' it later.
    ''' </summary>
    Public Sub Process_DiacriticalMarks(ByVal pElement As Page.ElementX, ByVal pLanguageType As LanguageType)
        Try

            If pElement.MergeStatus = Page.Element_Merge_Status.Normal Then Exit Sub

            pElement.Disjoint = True

            ' Sets InvalidDisjointConfiguration when the language allows fewer parts than the
            ' element has; otherwise labels the parts as marks or base.
            ValidateNumberOfParts(pElement, pLanguageType)

            If pElement.InvalidDisjointConfiguration Then Exit Sub


        Catch ex As Exception
            ' Any failure is rethrown as a plain System.Exception carrying only the message, so
            ' callers cannot catch it by its original type.
            Dim e As String
            e = ex.Message
            Throw New System.Exception(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Languages not listed in either case leave the element untouched, with no part count limit
    ''' and no orientation labels.
    ''' </summary>
    Public Sub ValidateNumberOfParts(ByVal pElement As Page.ElementX, ByVal pLanguageType As LanguageType)

        Select Case pLanguageType

            ' At most two parts are allowed here, so only the two-part orientation can run; a
            ' single part reaches SetDiametrialMarkOrientation but matches none of its cases.
            Case LanguageType.English, LanguageType.Italian
                If pElement.MergeList.Count > 2 Then
                    pElement.InvalidDisjointConfiguration = True
                    Exit Sub
                End If
                SetDiametrialMarkOrientation(pElement)


            ' Up to three parts are allowed here, which allows a base character with two marks
            ' side by side.
            Case LanguageType.Spanish, LanguageType.French, LanguageType.German, LanguageType.Swedish

                Select Case pElement.MergeList.Count
                    Case Is > 3
                        pElement.InvalidDisjointConfiguration = True
                        Exit Sub
                End Select
                SetDiametrialMarkOrientation(pElement)


        End Select


    End Sub


    ''' <summary>
    ''' Part counts other than 2 and 3 are ignored.
    ''' </summary>
    Public Sub SetDiametrialMarkOrientation(ByVal pElement As Page.ElementX)

        Select Case pElement.MergeList.Count

            Case 2 : SetDiamatricalMarkOrientation2(pElement)
            Case 3 : SetDiamatricalMarkOrientation3(pElement)


        End Select

    End Sub

    ''' <summary>
    ''' Smaller Y is higher on the page here: a part whose Y1 is below the other's Y0 is taken as
    ''' the top one.
    ''' </summary>
    Public Sub SetDiamatricalMarkOrientation2(ByVal pElement As Page.ElementX)

        Dim Part1 As Page.ElementX
        Dim Part2 As Page.ElementX

        Dim TopElement As Page.ElementX
        Dim BottomElement As Page.ElementX

        Part1 = CType(pElement.MergeList(0), Page.ElementX)
        Part2 = CType(pElement.MergeList(1), Page.ElementX)

        ' The parts must be strictly separated vertically; if they overlap or touch on a row, the
        ' method exits without setting any flag.
        If Part1.Y1 < Part2.Y0 Then
            TopElement = Part1 : BottomElement = Part2

        ElseIf Part2.Y1 < Part1.Y0 Then
            TopElement = Part2 : BottomElement = Part1
        Else
            Exit Sub

        End If

        ' The half flags are set even when neither height test below succeeds, so Check_HalfHeight
        ' can still use them.
        TopElement.TopHalf = True
        BottomElement.BottomHalf = True

        ' Example with proportion 2: top height 8 and bottom height 30 fail this test (8 > 60 is
        ' false) but pass the next one (30 > 16), so the bottom part becomes the base and the mark
        ' is on top. If neither part is tall enough, no base or mark is named.
        If TopElement.Height > mBaseCharacterProportion * BottomElement.Height Then
            pElement.DiacriticalMarkTypeOnBottom = True
            TopElement.BaseCharacter = True
            BottomElement.DiacriticalMark = True

        ElseIf BottomElement.Height > mBaseCharacterProportion * TopElement.Height Then
            pElement.DiacriticalMarkTypeOnTop = True
            BottomElement.BaseCharacter = True
            TopElement.DiacriticalMark = True
        End If

    End Sub

    ''' <summary>
    ''' Expects two marks side by side above or below one base part, as in a two-dot mark; the shape
    ''' is recognised by which pair of parts overlaps vertically.
    ''' </summary>
    Public Sub SetDiamatricalMarkOrientation3(ByVal pElement As Page.ElementX)

        Dim Part1 As Page.ElementX
        Dim Part2 As Page.ElementX
        Dim Part3 As Page.ElementX

        Part1 = CType(pElement.MergeList(0), Page.ElementX)
        Part2 = CType(pElement.MergeList(1), Page.ElementX)
        Part3 = CType(pElement.MergeList(2), Page.ElementX)

        Dim DM1 As New Page.ElementX
        Dim DM2 As New Page.ElementX
        Dim BaseCharacter As Page.ElementX

        Dim SS As Integer
        Dim MM As Integer
        Dim LL As Integer

        MM = 0 : SS = 0 : LL = 0

        ' Overlap uses strict comparisons on Y0 and Y1, so parts that only touch on a single row
        ' do not overlap. If all three pairs overlap, the parts sit in one row and no base can be
        ' picked.
        If Part1.Y0 < Part2.Y1 AndAlso _
           Part1.Y1 > Part2.Y0 AndAlso _
           Part1.Y0 < Part3.Y1 AndAlso _
           Part1.Y1 > Part3.Y0 AndAlso _
           Part2.Y0 < Part3.Y1 AndAlso _
           Part2.Y1 > Part3.Y0 Then
            Exit Sub
        End If


        ' The first overlapping pair in the order (1,2), (1,3), (2,3) becomes the marks and the
        ' remaining part the base; if no pair overlaps, nothing is labelled.
        If Part1.Y0 < Part2.Y1 AndAlso _
           Part1.Y1 > Part2.Y0 Then
            DM1 = Part1 : DM2 = Part2 : BaseCharacter = Part3

        ElseIf Part1.Y0 < Part3.Y1 AndAlso _
           Part1.Y1 > Part3.Y0 Then

            DM1 = Part1 : DM2 = Part3 : BaseCharacter = Part2


        ElseIf Part2.Y0 < Part3.Y1 AndAlso _
                   Part2.Y1 > Part3.Y0 Then

            DM1 = Part2 : DM2 = Part3 : BaseCharacter = Part1

        Else
            Exit Sub
        End If

        ' Both marks must lie fully above the base or fully below it; mixed placement exits before
        ' any mark flag is set.
        If DM1.Y1 < BaseCharacter.Y0 AndAlso DM2.Y1 < BaseCharacter.Y0 Then
            DM1.TopHalf = True
            DM2.TopHalf = True
            BaseCharacter.BottomHalf = True

        ElseIf DM1.Y0 > BaseCharacter.Y1 AndAlso DM2.Y0 > BaseCharacter.Y1 Then
            DM1.BottomHalf = True
            DM2.BottomHalf = True
            BaseCharacter.TopHalf = True
        Else
            Exit Sub

        End If


        ' SS is the top row and LL the bottom row of the two marks taken together.
        If DM1.Y0 < DM2.Y0 Then
            SS = DM1.Y0
        Else
            SS = DM2.Y0
        End If

        If DM1.Y1 > DM2.Y1 Then
            LL = DM1.Y1
        Else
            LL = DM2.Y1
        End If

        ' Inclusive row span of both marks; for marks covering rows 2..6 and 3..7, SS = 2, LL = 7
        ' and MM = 6.
        MM = LL - SS + 1

        ' Marks are labelled only when their span is below proportion times the base height. With
        ' MM = 6, base height 20 and proportion 1, 6 < 20, so both are marked; with proportion 0
        ' the test never passes.
        If Not MM >= mBaseCharacterProportion * BaseCharacter.Height Then
            ' A base in the top half means the marks were found below it.
            If BaseCharacter.TopHalf Then
                pElement.DiacriticalMarkTypeOnTop = False
                pElement.DiacriticalMarkTypeOnBottom = True
            Else
                pElement.DiacriticalMarkTypeOnTop = True
                pElement.DiacriticalMarkTypeOnBottom = False
            End If

            DM1.DiacriticalMark = True
            DM2.DiacriticalMark = True
            BaseCharacter.BaseCharacter = True

        End If


    End Sub

    ''' <summary>
    ''' Only three-part elements with marks on top are examined; any other shape leaves
    ''' DiacriticalMarkTypeOnTopType unchanged.
    ''' </summary>
    Public Sub SetDiacriticalMark_Diaeresis(ByVal pElement As Page.ElementX)

        Try

            Select Case pElement.MergeList.Count
                Case 3
                    Dim Part1 As Page.ElementX
                    Dim Part2 As Page.ElementX
                    Dim Part3 As Page.ElementX

                    Dim DM1 As Page.ElementX
                    Dim DM2 As Page.ElementX

                    Part1 = CType(pElement.MergeList(0), Page.ElementX)
                    Part2 = CType(pElement.MergeList(1), Page.ElementX)
                    Part3 = CType(pElement.MergeList(2), Page.ElementX)

                    ' DiacriticalMarkTypeOnTop is set by the orientation methods, so they must run
                    ' before this is reached.
                    If pElement.DiacriticalMarkTypeOnTop = True Then

                        If Part1.DiacriticalMark = True Then
                            DM1 = Part1
                        ElseIf Part2.DiacriticalMark = True Then
                            DM1 = Part2
                        ElseIf Part3.DiacriticalMark = True Then
                            DM1 = Part3
                        Else
                            Exit Sub
                        End If

                        ' The second mark is the next flagged part that is a different object from
                        ' DM1; Is compares references, so two distinct parts count separately even
                        ' if their data match.
                        If Part1.DiacriticalMark = True AndAlso Not CType(Part1, Page.ElementX) Is CType(DM1, Page.ElementX) Then
                            DM2 = Part1
                        ElseIf Part2.DiacriticalMark AndAlso Not CType(Part2, Page.ElementX) Is CType(DM1, Page.ElementX) Then
                            DM2 = Part2
                        ElseIf Part3.DiacriticalMark AndAlso Not CType(Part3, Page.ElementX) Is CType(DM1, Page.ElementX) Then
                            DM2 = Part3
                        Else
                            Exit Sub
                        End If

                        ' ContainsDot is true for a part without holes, so the diaeresis type
                        ' needs at least one of the two marks to be hole-free.
                        If Not ContainsDot(CType(DM1, Page.ElementX)) AndAlso Not ContainsDot(CType(DM2, Page.ElementX)) Then
                            Exit Sub
                        End If


                        If pElement.DiacriticalMarkTypeOnTop = True Then
                            pElement.DiacriticalMarkTypeOnTopType = DotType.Diaeresis
                        End If

                    End If

                Case 2


            End Select

        Catch ex As Exception
            Dim e As String
            e = ex.Message
            Throw New System.Exception(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Returns True when the part's bitmap has no holes. It overwrites CS.Matrix with the part's
    ''' bitmap, so any CS measurement afterwards describes the part until the element's matrix is
    ''' reloaded.
    ''' </summary>
    Private Function ContainsDot(ByVal pElement As Page.ElementX) As Boolean

        CS.Matrix = SG.HashedOriginalMatrix(pElement.HashTableIndex)

        CS.GetHoles()
        ' The hole result now describes the part, so the flag is cleared to make the next hole
        ' check rerun GetHoles on the element's matrix. The other cached measurements are left as
        ' they are.
        mHoles_Processed = False

        If CS.HoleCount = 0 Then Return True

        Return False

    End Function


    Private Sub SetDiacriticalMark_Accute(ByVal pElement As Page.ElementX, ByVal pDM1 As Page.ElementX)

    End Sub


    Private Sub SetDiacriticalMark_Grave(ByVal pElement As Page.ElementX, ByVal pDM1 As Page.ElementX)

    End Sub


    Private Sub SetDiacriticalMark_Cedilla(ByVal pElement As Page.ElementX, ByVal pDM1 As Page.ElementX)

    End Sub


    Private Sub SetDiacriticalMark_Spanish(ByVal pElement As Page.ElementX, ByVal pDM1 As Page.ElementX)

    End Sub


    Private Sub SetDiacriticalMark_tilda(ByVal pElement As Page.ElementX, ByVal pDM1 As Page.ElementX)

    End Sub


    ''' <summary>
    ''' Rejected candidates are marked with negative CodeResult2 values. Between passes
    ''' CheckTargetCounter swaps each rejected slot for the engine's next code, and the new
    ''' candidate is checked again. Example with Iteration = 2: passes 0 and 1 each score and then
    ''' replace, and pass 2 scores only.
    ''' </summary>
    Public Sub Process_Attributes(ByVal pElement As Page.ElementX, ByVal pWord As Page.Word, ByVal pLanguageType As LanguageType)

        ' The caches belong to one element, so they are cleared before a new element is measured;
        ' they are not cleared between passes because the matrix stays the same.
        mHoles_Processed = False
        mTopStem_Processed = False
        mBottomStem_Processed = False

        mHorizontalBreaks_Processed = False
        mVerticalBreaks_Processed = False

        mHorizontalLine_Processed = False
        mDiacriticalMark_Processed = False

        mFlanges_Processed = False

        Try

            Dim a As Integer

            For a = 0 To Iteration

                ' Each pass begins with Disqualify, so a replacement code that is itself a
                ' disjoint character is rejected again before any feature check runs.
                Disqualify(pElement)

                ' The disjoint check runs before the feature checks, so a candidate whose part
                ' structure does not match is never measured.
                Check_Attributes_Disjoint(pElement)

                ' This check may call ContainsDot, which leaves a part's matrix in CS, so it has
                ' to stay before the reload below.
                Check_Attributes_Diacritical_mark(pElement, pLanguageType)
                Process_Attributes_Segments(pElement)

                ' Reloads the element's own bitmap; every CS measurement that follows depends on
                ' this assignment.
                CS.Matrix = SG.HashedOriginalMatrix(pElement.HashTableIndex)

                ' The break and line checks test candidates whose scores may already be negative;
                ' another rejection value does not change the outcome.
                Process_Attributes_HorizontalBreaks(pElement)
                Process_Attributes_VerticalBreaks(pElement)
                Process_Attributes_HorizontalLine(pElement)

                Check_Attributes_Special_Exceptions(pElement)
                Check_Attributes_Holes(pElement)
                Check_Attributes_Special_Hole_Middle(pElement)

                ' The stem checks come after the hole checks and only test candidates that are
                ' still positive.
                Process_Attributes_TopStem(pElement)
                Process_Attributes_BottomStem(pElement)

                ' The half-height and dot checks only concern the special candidate.
                Check_HalfHeight(pElement, pWord)
                Check_Dot(pElement)

                pElement.Process()

                ' On the final pass the loop exits before any replacement, so rejections from the
                ' last checks stay in place for the caller.
                If a = Iteration Then Exit For

                ' Every slot with a negative score gets a new code from its engine here; the next
                ' pass runs the same checks on it.
                Dim b As Boolean = CheckTargetCounter(pElement)

                pElement.Process()

                If b = True Then Exit For


            Next a

        Catch ex As Exception
            Dim e As String
            e = ex.Message
            Throw New System.Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' A single-part element cannot be a character that is drawn in separate pieces. Upper and
    ''' lower candidates whose map item is disjoint are therefore rejected and replaced, again and
    ''' again.
    ''' </summary>
    Public Sub Disqualify(ByVal pElement As Page.ElementX)

        Dim a As Integer
        Dim b As Integer

        ' Elements flagged Disjoint by Process_DiacriticalMarks are exempt.
        If pElement.Disjoint Then Exit Sub

        a = 1
        b = 0

        ' The loop ends when a round rejects nothing or after 20 rounds. If the upper engine's
        ' next two codes are disjoint characters, rounds 1 and 2 reject them and round 3 stops.
        ' The cap limits how long the engines can keep offering disjoint items.
        While a > 0 AndAlso b < 20

            a = 0

            If Not pElement.UpperItem Is Nothing Then
                If pElement.UpperItem.Disjoint Then
                    pElement.UpperCodeResult2 = CDbl(ERROR_DISQUALIFIED)
                    a += 1
                End If
            End If

            If Not pElement.LowerItem Is Nothing Then
                If pElement.LowerItem.Disjoint Then
                    pElement.LowerCodeResult2 = CDbl(ERROR_DISQUALIFIED)
                    a += 1
                End If
            End If

            If Not pElement.SpecialItem Is Nothing Then
                If pElement.SpecialItem.Disjoint Then
                End If

            End If

            ' CheckTargetCounter replaces every slot that currently has a negative score, not only
            ' the ones rejected in this round.
            If a > 0 Then
                CheckTargetCounter(pElement)
                pElement.Process()
            End If

            b += 1

        End While


    End Sub

    ''' <summary>
    ''' Relies on CS holding the element's matrix; the hole count is taken here if no earlier check
    ''' needed it.
    ''' </summary>
    Public Sub Check_Dot(ByVal pElement As Page.ElementX)

        If pElement.SpecialIgnore Then Exit Sub

        If Not mHoles_Processed Then
            CS.GetHoles()
            mHoles_Processed = True
        End If

        ' A one-part special candidate whose dot sits at the bottom is rejected when the bitmap
        ' has any hole. Its SpecialItem must exist whenever the special slot is not ignored.
        If pElement.SpecialCodeResult2 > 0.0 AndAlso pElement.SpecialItem.Parts = 1 _
            AndAlso pElement.SpecialItem.DotConfigurationType = DotType.Dot _
             AndAlso pElement.SpecialItem.DotBottom _
                 AndAlso CS.HoleCount > 0 Then

            pElement.SpecialCodeResult2 = ERROR_HALFHEIGHT
        End If

    End Sub

    ''' <summary>
    ''' The candidate's half placement must match the element's TopHalf and BottomHalf flags set by
    ''' the orientation methods.
    ''' </summary>
    Public Sub Check_HalfHeight(ByVal pElement As Page.ElementX, ByVal pWord As Page.Word)

        If pElement.SpecialIgnore Then Exit Sub

        ' Items with neither half flag have no placement rule.
        If Not pElement.SpecialItem.TopHalf AndAlso Not pElement.SpecialItem.BottomHalf Then
            Exit Sub
        End If

        If pElement.SpecialIgnore Then Exit Sub
        If Not pElement.SpecialCodeResult2 > 0.0 Then Exit Sub

        ' Both flags must match exactly. For an item with TopHalf True and BottomHalf False, an
        ' element with TopHalf False is rejected, and so is one with both flags True.
        If Not (pElement.TopHalf = pElement.SpecialItem.TopHalf AndAlso _
                pElement.BottomHalf = pElement.SpecialItem.BottomHalf) Then

            pElement.SpecialCodeResult2 = ERROR_HALFHEIGHT
        End If

    End Sub

    Public Sub Process_Attributes_Required(ByVal pElement As Page.ElementX)

    End Sub

    ''' <summary>
    ''' A slot is replaced only when it is not ignored and its score is negative, so positive and
    ''' zero scores are kept.
    ''' </summary>
    Private Function CheckTargetCounter(ByVal pElement As Page.ElementX) As Boolean

        Dim a As Integer

        a = 0

        If Not pElement.UpperIgnore AndAlso pElement.UpperCodeResult2 < 0 Then a += 1
        If Not pElement.LowerIgnore AndAlso pElement.LowerCodeResult2 < 0 Then a += 1
        If Not pElement.SpecialIgnore AndAlso pElement.SpecialCodeResult2 < 0 Then a += 1
        If Not pElement.NumericIgnore AndAlso pElement.NumericCodeResult2 < 0 Then a += 1

        If Not pElement.UpperIgnore AndAlso pElement.UpperCodeResult2 < 0 Then a += 1

        ' The rejected code is passed to SetException before GetTargetValue and ToCode are
        ' queried. The map item is then refreshed from CharacterSetNetwork, so the next pass tests
        ' the new code's features, and CodeResult2 is copied from CodeResult, which drops the
        ' rejection mark.
        If Not pElement.UpperIgnore AndAlso pElement.UpperCodeResult2 < 0 Then
            UpperCaseCharacterNetwork.SetException(pElement.UpperCodeValue)
            pElement.UpperCodeTarget = UpperCaseCharacterNetwork.GetTargetValue(pElement.UpperCodeResult)
            pElement.UpperCodeValue = UpperCaseCharacterNetwork.ToCode
            pElement.UpperItem = CharacterSetNetwork.GetMapItem(pElement.UpperCodeValue)
            pElement.UpperCodeResult2 = CDbl(pElement.UpperCodeResult)
        End If

        If Not pElement.LowerIgnore AndAlso pElement.LowerCodeResult2 < 0 Then
            LowerCaseCharacterNetwork.SetException(pElement.LowerCodeValue)
            pElement.LowerCodeTarget = LowerCaseCharacterNetwork.GetTargetValue(pElement.LowerCodeResult)
            pElement.LowerCodeValue = LowerCaseCharacterNetwork.ToCode
            pElement.LowerItem = CharacterSetNetwork.GetMapItem(pElement.LowerCodeValue)
            pElement.LowerCodeResult2 = CDbl(pElement.LowerCodeResult)
        End If

        If Not pElement.SpecialIgnore AndAlso pElement.SpecialCodeResult2 < 0 Then
            SpecialCharacterNetwork.SetException(pElement.SpecialCodeValue)
            pElement.SpecialCodeTarget = SpecialCharacterNetwork.GetTargetValue(pElement.SpecialCodeResult)
            pElement.SpecialCodeValue = SpecialCharacterNetwork.ToCode
            pElement.SpecialItem = CharacterSetNetwork.GetMapItem(pElement.SpecialCodeValue)
            pElement.SpecialCodeResult2 = CDbl(pElement.SpecialCodeResult)
        End If

        If Not pElement.NumericIgnore AndAlso pElement.NumericCodeResult2 < 0 Then
            NumericCharacterNetwork.SetException(pElement.NumericCodeValue)
            pElement.NumericCodeTarget = NumericCharacterNetwork.GetTargetValue(pElement.NumericCodeResult)
            pElement.NumericCodeValue = NumericCharacterNetwork.ToCode
            pElement.NumericItem = CharacterSetNetwork.GetMapItem(pElement.NumericCodeValue)
            pElement.NumericCodeResult2 = CDbl(pElement.NumericCodeResult)
        End If

        Return False

    End Function

    ''' <summary>
    ''' Looks for a top stem only when a still-positive candidate's item asks for one, then rejects
    ''' each such candidate when none is found.
    ''' </summary>
    Private Sub Process_Attributes_TopStem(ByVal pElement As Page.ElementX)

        ' With one winner or none there is nothing to choose between, so no check runs; all the
        ' other feature checks use the same guard.
        If pElement.WinnerCount <= 1 Then Exit Sub
        ' In VB AndAlso binds tighter than OrElse, so this is true when any one of the four slots
        ' is live, positive and requires a top stem.
        If Not pElement.UpperIgnore AndAlso pElement.UpperCodeResult2 > 0.0 AndAlso pElement.UpperItem.StemTop OrElse _
        Not pElement.LowerIgnore AndAlso pElement.LowerCodeResult2 > 0.0 AndAlso pElement.LowerItem.StemTop OrElse _
        Not pElement.SpecialIgnore AndAlso pElement.SpecialCodeResult2 > 0.0 AndAlso pElement.SpecialItem.StemTop OrElse _
         Not pElement.NumericIgnore AndAlso pElement.NumericCodeResult2 > 0.0 AndAlso pElement.NumericItem.StemTop Then
            If Not mTopStem_Processed Then
                mTopStemFound = CS.GetTopStem()
                mTopStem_Processed = True
            End If
        End If
        ' mTopStemFound is read only for candidates that require a stem, and for those the block
        ' above has already filled it.
        If Not pElement.UpperIgnore AndAlso pElement.UpperCodeResult2 > 0.0 AndAlso pElement.UpperItem.StemTop Then If Not mTopStemFound Then pElement.UpperCodeResult2 = ERROR_STEM_TOP
        If Not pElement.LowerIgnore AndAlso pElement.LowerCodeResult2 > 0.0 AndAlso pElement.LowerItem.StemTop Then If Not mTopStemFound Then pElement.LowerCodeResult2 = ERROR_STEM_TOP
        If Not pElement.SpecialIgnore AndAlso pElement.SpecialCodeResult2 > 0.0 AndAlso pElement.SpecialItem.StemTop Then If Not mTopStemFound Then pElement.SpecialCodeResult2 = ERROR_STEM_TOP
        If Not pElement.NumericIgnore AndAlso pElement.NumericCodeResult2 > 0.0 AndAlso pElement.NumericItem.StemTop Then If Not mTopStemFound Then pElement.NumericCodeResult2 = ERROR_STEM_TOP
        pElement.Process()
    End Sub
    ''' <summary>
    ''' Bottom counterpart of the top stem check, with its own cache and rejection value.
    ''' </summary>
    Private Sub Process_Attributes_BottomStem(ByVal pElement As Page.ElementX)

        If pElement.WinnerCount <= 1 Then Exit Sub
        If Not pElement.UpperIgnore AndAlso pElement.UpperCodeResult2 > 0.0 AndAlso pElement.UpperItem.StemBottom OrElse Not pElement.LowerIgnore AndAlso pElement.LowerCodeResult2 > 0.0 AndAlso pElement.LowerItem.StemBottom _
        OrElse Not pElement.SpecialIgnore AndAlso pElement.SpecialCodeResult2 > 0.0 AndAlso pElement.SpecialItem.StemBottom OrElse Not pElement.NumericIgnore AndAlso pElement.NumericCodeResult2 > 0.0 AndAlso pElement.NumericItem.StemBottom Then
            If Not mBottomStem_Processed Then
                mBottomStemFound = CS.GetBottomStem()
                mBottomStem_Processed = True
            End If
        End If
        If Not pElement.UpperIgnore AndAlso pElement.UpperCodeResult2 > 0.0 AndAlso pElement.UpperItem.StemBottom Then If Not mBottomStemFound Then pElement.UpperCodeResult2 = ERROR_STEM_BOTTOM
        If Not pElement.LowerIgnore AndAlso pElement.LowerCodeResult2 > 0.0 AndAlso pElement.LowerItem.StemBottom Then If Not mBottomStemFound Then pElement.LowerCodeResult2 = ERROR_STEM_BOTTOM
        If Not pElement.SpecialIgnore AndAlso pElement.SpecialCodeResult2 > 0.0 AndAlso pElement.SpecialItem.StemBottom Then If Not mBottomStemFound Then pElement.SpecialCodeResult2 = ERROR_STEM_BOTTOM
        If Not pElement.NumericIgnore AndAlso pElement.NumericCodeResult2 > 0.0 AndAlso pElement.NumericItem.StemBottom Then If Not mBottomStemFound Then pElement.NumericCodeResult2 = ERROR_STEM_BOTTOM
        pElement.Process()
    End Sub

    ''' <summary>
    ''' Diagonal break counts are measured once per element and turned into flange flags; the flags
    ''' are only ever set True here.
    ''' </summary>
    Private Sub Process_Attributes_Flanges(ByVal pElement As Page.ElementX)

        Dim left As Integer
        Dim right As Integer


        If pElement.WinnerCount <= 1 Then Exit Sub
        If mFlanges_Processed Then Exit Sub
        mFlanges_Processed = True

        left = CS.GetDiagonalBreaksLeft()
        right = CS.GetDiagonalBreaksRight()

        ' Example: left 2 and right 3 set Flange_Top; left 2 and right 1 set only Flange_TopLeft
        ' and Flange_BottomRight, which both depend on the left count alone.
        If left > 1 AndAlso right > 1 Then
            pElement.Flange_Top = True
        End If

        If left > 1 Then
            pElement.Flange_TopLeft = True
            pElement.Flange_BottomRight = True
        End If

    End Sub


    ''' <summary>
    ''' True when at least one live, positive candidate expects holes, in which case the hole
    ''' measurement has been made; False means no hole comparison is needed.
    ''' </summary>
    Private Function has_holes(ByVal pElement As Page.ElementX) As Boolean

        Dim b As Boolean

        b = False

        If pElement.WinnerCount <= 1 Then
            Return b
        End If

        If Not pElement.UpperIgnore AndAlso pElement.UpperCodeResult2 > 0.0 AndAlso pElement.UpperItem.Holes > 0 OrElse _
        Not pElement.LowerIgnore AndAlso pElement.LowerCodeResult2 > 0.0 AndAlso pElement.LowerItem.Holes > 0 OrElse _
        Not pElement.SpecialIgnore AndAlso pElement.SpecialCodeResult2 > 0.0 AndAlso pElement.SpecialItem.Holes > 0 OrElse _
        Not pElement.NumericIgnore AndAlso pElement.NumericCodeResult2 > 0.0 AndAlso pElement.NumericItem.Holes > 0 Then

            If Not mHoles_Processed Then
                CS.GetHoles()
                mHoles_Processed = True
            End If
            b = True

        Else : b = False : Return b
        End If

        Return b

    End Function


    ''' <summary>
    ''' The counting rule for candidates that expect no middle hole; middle-hole candidates are
    ''' handled by Check_Attributes_Special_Hole_Middle.
    ''' </summary>
    Private Sub Check_Attributes_Holes(ByVal pElement As Page.ElementX)

        Dim b As Boolean

        b = False

        b = has_holes(pElement)

        If b = False Then Exit Sub


        If Not pElement.UpperIgnore AndAlso pElement.UpperCodeResult2 > 0.0 Then
            ' Fewer holes than expected rejects the candidate; more holes than expected passes,
            ' and the position test is skipped.
            If CS.HoleCount < pElement.UpperItem.Holes Then
                pElement.UpperCodeResult2 = ERROR_HOLES
            ElseIf Not pElement.UpperItem.HoleMiddle Then
                If CS.HoleCount = pElement.UpperItem.Holes Then
                    If CS.HoleTop <> pElement.UpperItem.HoleTop OrElse _
                        CS.HoleBottom <> pElement.UpperItem.HoleBottom Then
                        ' Items that state no hole position accept any position.
                        If pElement.UpperItem.HoleTop OrElse _
                            pElement.UpperItem.HoleMiddle OrElse _
                            pElement.UpperItem.HoleBottom Then

                            pElement.UpperCodeResult2 = ERROR_HOLES

                        End If
                    End If
                End If
            End If

        End If


        If Not pElement.LowerIgnore AndAlso pElement.LowerCodeResult2 > 0.0 Then
            If CS.HoleCount < pElement.LowerItem.Holes Then
                pElement.LowerCodeResult2 = ERROR_HOLES
            ElseIf Not pElement.LowerItem.HoleMiddle Then
                If CS.HoleCount = pElement.LowerItem.Holes Then
                    If CS.HoleTop <> pElement.LowerItem.HoleTop OrElse _
                        CS.HoleBottom <> pElement.LowerItem.HoleBottom Then
                        If pElement.LowerItem.HoleTop OrElse _
                            pElement.LowerItem.HoleMiddle OrElse _
                            pElement.LowerItem.HoleBottom Then

                            pElement.LowerCodeResult2 = ERROR_HOLES

                        End If
                    End If
                End If
            End If

        End If

        If Not pElement.SpecialIgnore AndAlso pElement.SpecialCodeResult2 > 0.0 Then

            If CS.HoleCount < pElement.SpecialItem.Holes Then
                pElement.SpecialCodeResult2 = ERROR_HOLES
            ElseIf Not pElement.SpecialItem.HoleMiddle Then
                If CS.HoleCount = pElement.SpecialItem.Holes Then
                    If CS.HoleTop <> pElement.SpecialItem.HoleTop OrElse _
                        CS.HoleBottom <> pElement.SpecialItem.HoleBottom Then
                        If pElement.SpecialItem.HoleTop OrElse _
                            pElement.SpecialItem.HoleMiddle OrElse _
                            pElement.SpecialItem.HoleBottom Then

                            pElement.SpecialCodeResult2 = ERROR_HOLES

                        End If
                    End If
                End If
            End If

        End If


        If Not pElement.NumericIgnore AndAlso pElement.NumericCodeResult2 > 0.0 Then

            If CS.HoleCount < pElement.NumericItem.Holes Then
                pElement.NumericCodeResult2 = ERROR_HOLES
            ElseIf Not pElement.NumericItem.HoleMiddle Then
                If CS.HoleCount = pElement.NumericItem.Holes Then
                    If CS.HoleTop <> pElement.NumericItem.HoleTop OrElse _
                        CS.HoleBottom <> pElement.NumericItem.HoleBottom Then
                        If pElement.NumericItem.HoleTop OrElse _
                            pElement.NumericItem.HoleMiddle OrElse _
                            pElement.NumericItem.HoleBottom Then

                            pElement.NumericCodeResult2 = ERROR_HOLES

                        End If
                    End If
                End If
            End If

        End If

        pElement.Process()

    End Sub

    ''' <summary>
    ''' For items that expect a middle hole, the bitmap must report a middle hole and at least as
    ''' many holes as the item expects.
    ''' </summary>
    Private Sub Check_Attributes_Special_Hole_Middle(ByVal pElement As Page.ElementX)

        Dim b As Boolean

        b = has_holes(pElement)


        If b = False Then Exit Sub


        If Not pElement.UpperIgnore AndAlso pElement.UpperCodeResult2 > 0.0 Then
            If CS.HoleCount < pElement.UpperItem.Holes Then
                pElement.UpperCodeResult2 = ERROR_HOLES
            ElseIf pElement.UpperItem.HoleMiddle AndAlso Not CS.HoleMiddle Then
                If pElement.UpperItem.HoleTop OrElse _
                    pElement.UpperItem.HoleMiddle OrElse _
                    pElement.UpperItem.HoleBottom Then
                    pElement.UpperCodeResult2 = ERROR_HOLES
                End If
            End If
        End If

        If Not pElement.LowerIgnore AndAlso pElement.LowerCodeResult2 > 0.0 Then
            If CS.HoleCount < pElement.LowerItem.Holes Then
                pElement.LowerCodeResult2 = ERROR_HOLES
            ElseIf pElement.LowerItem.HoleMiddle AndAlso Not CS.HoleMiddle Then
                If pElement.LowerItem.HoleTop OrElse _
                    pElement.LowerItem.HoleMiddle OrElse _
                    pElement.LowerItem.HoleBottom Then
                    pElement.LowerCodeResult2 = ERROR_HOLES
                End If
            End If
        End If
        If Not pElement.SpecialIgnore AndAlso pElement.SpecialCodeResult2 > 0.0 Then
            If CS.HoleCount < pElement.SpecialItem.Holes Then
                pElement.SpecialCodeResult2 = ERROR_HOLES
            ElseIf pElement.SpecialItem.HoleMiddle AndAlso Not CS.HoleMiddle Then
                If pElement.SpecialItem.HoleTop OrElse _
                    pElement.SpecialItem.HoleMiddle OrElse _
                    pElement.SpecialItem.HoleBottom Then
                    pElement.SpecialCodeResult2 = ERROR_HOLES
                End If
            End If
        End If
        If Not pElement.NumericIgnore AndAlso pElement.NumericCodeResult2 > 0.0 Then
            If CS.HoleCount < pElement.NumericItem.Holes Then
                pElement.NumericCodeResult2 = ERROR_HOLES
            ElseIf pElement.NumericItem.HoleMiddle AndAlso Not CS.HoleMiddle Then
                If pElement.NumericItem.HoleTop OrElse _
                    pElement.NumericItem.HoleMiddle OrElse _
                    pElement.NumericItem.HoleBottom Then
                    pElement.NumericCodeResult2 = ERROR_HOLES
                End If
            End If
        End If
        pElement.Process()


    End Sub

    Private Sub Check_Attributes_Numeric_whole(ByVal pElement As Page.ElementX)

        If pElement.MergeStatus = Page.Element_Merge_Status.Merged Then Exit Sub
        If pElement.NumericCodeResult2 > 0.0 Then
            If Not mHoles_Processed Then
                CS.GetHoles()
                mHoles_Processed = True
            End If
        End If
        If Not pElement.NumericCodeResult2 > 0.0 Then Exit Sub
        If pElement.NumericCodeResult2 > 0.0 Then
            If CS.HoleCount <> pElement.NumericItem.Holes Then
                pElement.NumericCodeResult2 = ERROR_HOLES
            ElseIf _
                Not pElement.NumericItem.HoleMiddle AndAlso _
                CS.HoleCount = pElement.NumericItem.Holes AndAlso _
                (CS.HoleTop <> pElement.NumericItem.HoleTop OrElse _
                CS.HoleBottom <> pElement.NumericItem.HoleBottom) Then
                pElement.NumericCodeResult2 = ERROR_HOLES
            End If
        End If

        pElement.Process()

    End Sub

    ''' <summary>
    ''' Applies per-item custom rules. Each slot that is not ignored must have an item here, because
    ''' the CustomRule tests read it without a null check.
    ''' </summary>
    Private Sub Check_Attributes_Special_Exceptions(ByVal pElement As Page.ElementX)

        Dim b As Boolean

        b = False

        If pElement.WinnerCount <= 1 Then Exit Sub

        Dim d As Integer

        ' Corner threshold: a corner measure at or below d breaks a corner rule; bitmaps 12 rows
        ' high or less use 1 instead of 4.
        d = 4
        If CS.Height <= 12 Then d = 1

        ' The flange rules run even for candidates already rejected; they only overwrite one
        ' negative score with another.
        If Not pElement.UpperIgnore AndAlso pElement.UpperItem.CustomRule = Convert.ToInt32(RuleType.Flange_TopMiddle) Then
            Process_Attributes_Flanges(pElement)
            If Not pElement.Flange_Top Then pElement.UpperCodeResult2 = ERROR_FLANGE
        End If
        If Not pElement.UpperIgnore AndAlso pElement.UpperItem.CustomRule = Convert.ToInt32(RuleType.Flange_BottomRight) Then
            Process_Attributes_Flanges(pElement)
            If Not pElement.Flange_BottomRight Then pElement.UpperCodeResult2 = ERROR_FLANGE
        End If
        If Not pElement.NumericIgnore AndAlso pElement.NumericItem.CustomRule = Convert.ToInt32(RuleType.Flange_TopLeft) Then
            Process_Attributes_Flanges(pElement)
            If Not pElement.Flange_TopLeft Then pElement.NumericCodeResult2 = ERROR_FLANGE
        End If
        ' Rule 1 needs both the upper-right and the lower-left corner measures above d. Example:
        ' height 10 gives d = 1, so a measure of 1 rejects the candidate.
        If Not pElement.SpecialIgnore AndAlso pElement.SpecialItem.CustomRule = 1 Then
            Dim a As Integer
            Dim e As Integer
            a = CS.GetUpperRightCorner
            e = CS.GetLowerLeftCorner
            If a <= d OrElse e <= d Then
                pElement.SpecialCodeResult2 = ERROR_CUSTOM_01
            End If
        End If
        ' Rule 2 is the mirror image, using the upper-left and lower-right corners.
        If Not pElement.SpecialIgnore AndAlso pElement.SpecialItem.CustomRule = 2 Then
            Dim a As Integer
            Dim e As Integer
            a = CS.GetUpperLeftCorner
            e = CS.GetLowerRightCorner
            If a <= d OrElse e <= d Then
                pElement.SpecialCodeResult2 = ERROR_CUSTOM_02
            End If
        End If
        ' The LowerCase_a rule is tested only while the lower candidate is still positive.
        If Not pElement.LowerIgnore AndAlso pElement.LowerItem.CustomRule = Convert.ToInt32(RuleType.LowerCase_a) Then
            If pElement.LowerCodeResult2 > 0.0 Then
                b = Check_Attributes_Holes_CustomRule_a(pElement)
                If Not b Then pElement.LowerCodeResult2 = ERROR_CUSTOM_07
            End If
        End If
        pElement.Process()

    End Sub

    ''' <summary>
    ''' Passes when a live candidate expects holes. Otherwise the shape must have a hole in a place
    ''' that fits its vertical break count.
    ''' </summary>
    Private Function Check_Attributes_Holes_CustomRule_a(ByVal pElement As Page.ElementX) As Boolean

        Dim b As Boolean

        b = has_holes(pElement)
        If b Then Return True
        ' Shares the vertical break cache with Process_Attributes_VerticalBreaks, so whichever
        ' runs first does the measurement.
        If Not mVerticalBreaks_Processed Then
            mVerticalBreaks = CS.GetVerticalBreaks()
            mVerticalBreaks_Processed = True
        End If
        ' The rule needs at least one hole in the bitmap.
        If CS.HoleCount = 0 Then Return False

        ' Two vertical breaks need a middle hole; more than two need a bottom hole. One break, or
        ' none, always fails.
        If mVerticalBreaks = 2 AndAlso CS.HoleMiddle Then Return True
        If mVerticalBreaks > 2 AndAlso CS.HoleBottom = True Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Measures whether the mark part of a disjoint element is a dot, then lets the language choose
    ''' which mark kinds to test. The processed flag is set only when the method gets this far, so
    ''' an early exit makes the next pass try again.
    ''' </summary>
    Private Sub Check_Attributes_Diacritical_mark(ByVal pElement As Page.ElementX, ByVal pLanguage As LanguageType)

        If mDiacriticalMark_Processed Then Exit Sub


        If pElement.WinnerCount <= 1 Then Exit Sub
        ' Exits when only the numeric slot is live.
        If pElement.UpperIgnore AndAlso pElement.LowerIgnore AndAlso pElement.SpecialIgnore AndAlso Not pElement.NumericIgnore Then Exit Sub
        If Not pElement.Disjoint Then Exit Sub
        If pElement.InvalidDisjointConfiguration Then Exit Sub

        ' Only the first two parts are searched for a mark, and the first part flagged
        ' DiacriticalMark wins.
        If pElement.MergeList.Count < 2 Then Exit Sub

        Dim Part1 As Page.ElementX
        Dim Part2 As Page.ElementX
        Dim DM As Page.ElementX

        Part1 = CType(pElement.MergeList(0), Page.ElementX)
        Part2 = CType(pElement.MergeList(1), Page.ElementX)

        If Part1.DiacriticalMark Then
            DM = Part1
        ElseIf Part2.DiacriticalMark Then
            DM = Part2
        Else
            Exit Sub
        End If

        ' ContainsDot swaps the part's matrix into CS; Process_Attributes reloads the element's
        ' matrix afterwards.
        pElement.Dot = ContainsDot(CType(DM, Page.ElementX))


        ' Only Spanish, French, German and Swedish reach the diaeresis check; English and unlisted
        ' languages do no language-specific work.
        Select Case pLanguage
            Case LanguageType.Spanish : SetDiacriticalMark_Accute(pElement, DM) : SetDiacriticalMark_Spanish(pElement, DM) : SetDiacriticalMark_Diaeresis(pElement)
            Case LanguageType.Italian : SetDiacriticalMark_Accute(pElement, DM) : SetDiacriticalMark_Grave(pElement, DM)
            Case LanguageType.French : SetDiacriticalMark_Accute(pElement, DM) : SetDiacriticalMark_Grave(pElement, DM) : SetDiacriticalMark_Cedilla(pElement, DM) : SetDiacriticalMark_Diaeresis(pElement)
            Case LanguageType.German : SetDiacriticalMark_Accute(pElement, DM) : SetDiacriticalMark_Grave(pElement, DM) : SetDiacriticalMark_Cedilla(pElement, DM) : SetDiacriticalMark_Diaeresis(pElement)
            Case LanguageType.Swedish : SetDiacriticalMark_Accute(pElement, DM) : SetDiacriticalMark_Grave(pElement, DM) : SetDiacriticalMark_tilda(pElement, DM) : SetDiacriticalMark_Diaeresis(pElement)


        End Select

        mDiacriticalMark_Processed = True

    End Sub

    Private Sub Process_Attributes_Segments(ByVal pElement As Page.ElementX)

    End Sub


    Private Function Check_diacritical_mark_accute_h(ByVal pElement As Page.ElementX, ByVal pItem As MapItem) As Double

        Return ERROR_DISJOINT_GRAVE

    End Function

    ''' <summary>
    ''' A candidate's part structure must match the element's. Single-part elements (Normal) reject
    ''' disjoint characters. Merged elements reject characters that are not disjoint. Other merge
    ''' statuses are left alone.
    ''' </summary>
    Private Sub Check_Attributes_Disjoint(ByVal pElement As Page.ElementX)

        If pElement.WinnerCount <= 1 Then Exit Sub
        If pElement.MergeStatus = Page.Element_Merge_Status.Normal Then
            If Not pElement.UpperIgnore AndAlso pElement.UpperItem.Disjoint Then pElement.UpperCodeResult2 = ERROR_DISJOINT1
            If Not pElement.LowerIgnore AndAlso pElement.LowerItem.Disjoint Then pElement.LowerCodeResult2 = ERROR_DISJOINT1
            If Not pElement.NumericIgnore AndAlso pElement.NumericItem.Disjoint Then pElement.NumericCodeResult2 = ERROR_DISJOINT1
            If Not pElement.SpecialIgnore AndAlso pElement.SpecialItem.Disjoint Then pElement.SpecialCodeResult2 = ERROR_DISJOINT1
        End If

        If pElement.MergeStatus = Page.Element_Merge_Status.Merged Then
            If Not pElement.UpperIgnore AndAlso Not pElement.UpperItem.Disjoint Then pElement.UpperCodeResult2 = ERROR_DISJOINT2
            If Not pElement.LowerIgnore AndAlso Not pElement.LowerItem.Disjoint Then pElement.LowerCodeResult2 = ERROR_DISJOINT2
            If Not pElement.NumericIgnore AndAlso Not pElement.NumericItem.Disjoint Then pElement.NumericCodeResult2 = ERROR_DISJOINT2
            If Not pElement.SpecialIgnore AndAlso Not pElement.SpecialItem.Disjoint Then pElement.SpecialCodeResult2 = ERROR_DISJOINT2
            pElement.Process()
        End If

    End Sub

    ''' <summary>
    ''' Rejects candidates whose item asks for more horizontal breaks than the bitmap has. A
    ''' MinHorizontalBreaks of 0 means no requirement.
    ''' </summary>
    Private Sub Process_Attributes_HorizontalBreaks(ByVal pElement As Page.ElementX)

        If pElement.WinnerCount <= 1 Then Exit Sub

        If Not mHorizontalBreaks_Processed Then
            mHorizontalBreaks = CS.GetHorizontalBreaks()
            mHorizontalBreaks_Processed = True
        End If

        ' Example: an item needing 2 breaks on a bitmap with 1 break is rejected; the same item on
        ' a bitmap with 3 breaks passes.
        If Not pElement.UpperIgnore AndAlso _
            pElement.UpperItem.MinHorizontalBreaks > 0 AndAlso _
                 pElement.UpperItem.MinHorizontalBreaks > mHorizontalBreaks Then

            pElement.UpperCodeResult2 = ERROR_BREAKS

        End If

        If Not pElement.LowerIgnore AndAlso _
            pElement.LowerItem.MinHorizontalBreaks > 0 AndAlso _
                 pElement.LowerItem.MinHorizontalBreaks > mHorizontalBreaks Then

            pElement.LowerCodeResult2 = ERROR_BREAKS
        End If

        If Not pElement.NumericIgnore AndAlso _
            pElement.NumericItem.MinHorizontalBreaks > 0 AndAlso _
                 pElement.NumericItem.MinHorizontalBreaks > mHorizontalBreaks Then
            pElement.NumericCodeResult2 = ERROR_BREAKS

        End If

        If Not pElement.SpecialIgnore AndAlso _
            pElement.SpecialItem.MinHorizontalBreaks > 0 AndAlso _
                 pElement.SpecialItem.MinHorizontalBreaks > mHorizontalBreaks Then


            pElement.SpecialCodeResult2 = ERROR_BREAKS

        End If

        pElement.Process()

    End Sub

    ''' <summary>
    ''' Same rule for vertical breaks; the count may already be cached by the LowerCase_a custom
    ''' rule.
    ''' </summary>
    Private Sub Process_Attributes_VerticalBreaks(ByVal pElement As Page.ElementX)
        If pElement.WinnerCount <= 1 Then Exit Sub


        If Not mVerticalBreaks_Processed Then
            mVerticalBreaks = CS.GetVerticalBreaks()
            mVerticalBreaks_Processed = True
        End If


        If Not pElement.UpperIgnore AndAlso _
            pElement.UpperItem.MinVerticalBreaks > 0 AndAlso _
                 pElement.UpperItem.MinVerticalBreaks > mVerticalBreaks Then

            pElement.UpperCodeResult2 = ERROR_BREAKS

        End If


        If Not pElement.LowerIgnore AndAlso _
            pElement.LowerItem.MinVerticalBreaks > 0 AndAlso _
                 pElement.LowerItem.MinVerticalBreaks > mVerticalBreaks Then

            pElement.LowerCodeResult2 = ERROR_BREAKS

        End If

        If Not pElement.NumericIgnore AndAlso _
            pElement.NumericItem.MinVerticalBreaks > 0 AndAlso _
                 pElement.NumericItem.MinVerticalBreaks > mVerticalBreaks Then
            pElement.NumericCodeResult2 = ERROR_BREAKS

        End If


        If Not pElement.SpecialIgnore AndAlso _
            pElement.SpecialItem.MinVerticalBreaks > 0 AndAlso _
                 pElement.SpecialItem.MinVerticalBreaks > mVerticalBreaks Then


            pElement.SpecialCodeResult2 = ERROR_BREAKS

        End If
        pElement.Process()


    End Sub

    ''' <summary>
    ''' When the bitmap shows a horizontal line, every live candidate whose item is not marked as
    ''' having one is rejected. Items marked as having a line are not required to show one.
    ''' </summary>
    Private Sub Process_Attributes_HorizontalLine(ByVal pElement As Page.ElementX)

        If pElement.WinnerCount <= 1 Then Exit Sub


        If Not mHorizontalLine_Processed Then
            mHorizontalLineFound = CS.CheckHorizontalLine
            mHorizontalLine_Processed = True
        End If

        ' These literal scores are negative, so CheckTargetCounter treats them like the ERROR_
        ' values.
        If Not pElement.UpperIgnore AndAlso Not pElement.UpperItem.HorizontalLine AndAlso mHorizontalLineFound Then pElement.UpperCodeResult2 = -4.2

        If Not pElement.LowerIgnore AndAlso Not pElement.LowerItem.HorizontalLine AndAlso mHorizontalLineFound Then pElement.LowerCodeResult2 = -4.1
        If Not pElement.NumericIgnore AndAlso Not pElement.NumericItem.HorizontalLine AndAlso mHorizontalLineFound Then pElement.NumericCodeResult2 = -4.1
        If Not pElement.SpecialIgnore AndAlso Not pElement.SpecialItem.HorizontalLine AndAlso mHorizontalLineFound Then pElement.SpecialCodeResult2 = -4.1

        pElement.Process()
    End Sub

End Class
