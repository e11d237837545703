' Declares Word, a run of character elements split off a row, with its box, zone margins and zone
' flags, plus correction rules applied to the recognised codes of its ElementX members. The
' SetZones methods derive word-wide flags (ZoneAExists, ZoneBExists, ZoneCExists, AFlag, BFlag,
' CFlag, HalfwayPoint) from the elements and their CodeItem zones. The Process rules read those
' flags together with each element's ZoneA, ZoneC and half marks to switch a code between twin
' readings, such as upper and lower case or digit and letter. So a SetZones method must run before
' Process_Twins, and Page.CalculateWordMargin must set the margins before Process_Zones and
' SetZones_HalfHeight.
Option Strict On
Option Explicit On

Imports OCRTools.Errors

Partial Public NotInheritable Class Page


#Region " Word "

    Partial Public Class Word
        Implements IComparable

#Region " Comparer/ Enumeration "

        Public Enum Word_Status
            Normal
            Merged
            Deleted
            Printed
        End Enum

#End Region

#Region " Fields "

        ''' <summary>
        ''' Codes compared with CodeValue and LowerCodeValue in Process_Rule_One and
        ''' Process_Twins_Rule2. The rules only test equality with them, and write C_LOWER_L_VALUE
        ''' into CodeValue.
        ''' </summary>
        Private Const C_UPPER_I_VALUE As Integer = 73
        Private Const C_LOWER_L_VALUE As Integer = 108
        Private Const C_NUMERIC_ONE_VALUE As Integer = 49
        Public ElementList As ArrayList
        Public ProcessList As ArrayList
        Public MergedList As ArrayList
        Public WordNumber As Integer
        Public WordValue As [String]
        Public X0 As Integer
        Public Y0 As Integer
        Public X1 As Integer
        Public Y1 As Integer
        Public Width As Integer
        Public Height As Integer
        ''' <summary>
        ''' Margin, TopMargin and BottomMargin are written by Page.CalculateWordMargin and mark the
        ''' inner edges of the top and bottom bands.
        ''' </summary>
        Public Margin As Integer
        Public TopMargin As Integer
        Public BottomMargin As Integer
        ''' <summary>
        ''' Set by each SetZones method to the vertical middle of the box.
        ''' </summary>
        Public HalfwayPoint As Integer
        Public ZoneAPrefixExists As Boolean
        ''' <summary>
        ''' Word-wide zone flags, written by SetZones_Zones or SetZones_Twins and read by the twin
        ''' rules.
        ''' </summary>
        Public ZoneAExists As Boolean
        Public ZoneBExists As Boolean
        Public ZoneCExists As Boolean
        Public AFlag As Boolean
        Public BFlag As Boolean
        Public CFlag As Boolean
        Public Status As Word_Status
        ''' <summary>
        ''' Used by Process_Twins_Special for map lookups. If it is Nothing, that rule throws for
        ''' each candidate element, and the exception is swallowed.
        ''' </summary>
        Public CharacterNetwork As Engine
        Public Italics As Boolean
        Private E_FORWARD_SLASH_VALUE As Integer
        Private ERROR_FORWARD_SLASH As Double
        Private ERROR_HALFHEIGHT_ZONE As Double


#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Acts only on words flagged Italics. Each element with more than one winner whose
        ''' CodeValue equals E_FORWARD_SLASH_VALUE gets ERROR_FORWARD_SLASH as SpecialCodeResult2
        ''' and is processed again through ElementX.Process.
        ''' </summary>
        Public Sub ProcessItalics()

            If Me.Italics = False Then Exit Sub

            For Each _ElementX As ElementX In ElementList

                If _ElementX.WinnerCount() > 1 AndAlso _
                   _ElementX.CodeValue = E_FORWARD_SLASH_VALUE Then

                    _ElementX.SpecialCodeResult2 = ERROR_FORWARD_SLASH
                    _ElementX.Process()

                End If
            Next

        End Sub

        ''' <summary>
        ''' Replaces a numeric-one reading with lower-case L next to lower-case text. An element
        ''' qualifies when CodeValue is C_NUMERIC_ONE_VALUE, LowerCodeValue is C_LOWER_L_VALUE,
        ''' neither the numeric nor the lower reading is ignored, and both second results are
        ''' positive. It is switched when its left neighbour (first pass) or right neighbour (second
        ''' pass) has NetworkType LowerCase. Single-element words are left alone.
        ''' </summary>
        Public Sub Process_Rule_One()
            Dim tmpElement1 As ElementX = New ElementX()
            Dim tmpElement2 As ElementX = New ElementX()
            Dim tmpElement0 As ElementX = New ElementX()

            If ElementList.Count <= 1 Then Exit Sub

            Try

                ' 1. First we analyse the string forward
                For i As Integer = 1 To ElementList.Count - 1
                    ' element 
                    tmpElement1 = DirectCast(ElementList.Item(i - 1), Page.ElementX)
                    ' element Next
                    tmpElement0 = DirectCast(ElementList.Item(i), Page.ElementX)
                    ' Is it the one we need to change
                    If tmpElement0.CodeValue = C_NUMERIC_ONE_VALUE AndAlso _
                    tmpElement0.LowerCodeValue = C_LOWER_L_VALUE AndAlso _
                    Not tmpElement0.NumericIgnore AndAlso _
                    Not tmpElement0.LowerIgnore AndAlso _
                    tmpElement0.NumericCodeResult2 > 0 AndAlso _
                    tmpElement0.LowerCodeResult2 > 0 AndAlso _
                    tmpElement1.NetworkType = CaseType.LowerCase Then
                        ' The switched element becomes LowerCase too, so in this left-to-right
                        ' pass a run of such elements after a lower-case element converts one
                        ' after another.
                        tmpElement0.NetworkType = CaseType.LowerCase
                        tmpElement0.CodeValue = C_LOWER_L_VALUE
                    End If
                Next

                ' 2. we analyse the string backwards 
                For i As Integer = 0 To ElementList.Count - 2
                    ' element Next
                    tmpElement2 = DirectCast(ElementList.Item(i + 1), Page.ElementX)
                    ' element 
                    tmpElement0 = DirectCast(ElementList.Item(i), Page.ElementX)
                    'Is it the one we need to change
                    If tmpElement0.CodeValue = C_NUMERIC_ONE_VALUE AndAlso _
                 tmpElement0.LowerCodeValue = C_LOWER_L_VALUE AndAlso _
                 Not tmpElement0.NumericIgnore AndAlso _
                 Not tmpElement0.LowerIgnore AndAlso _
                 tmpElement0.NumericCodeResult2 > 0 AndAlso _
                 tmpElement0.LowerCodeResult2 > 0 AndAlso _
                 tmpElement2.NetworkType = CaseType.LowerCase Then
                        tmpElement0.NetworkType = CaseType.LowerCase
                        tmpElement0.CodeValue = C_LOWER_L_VALUE
                    End If
                Next


            Catch ex As Exception
                ' Any exception ends the rule quietly, keeping the changes made so far.
                Dim t As [String] = ex.Message
            End Try
        End Sub


        ''' <summary>
        ''' Rechecks half-height readings of elements whose special-character result competes with
        ''' another winner. The band runs from TopMargin when ZoneAExists is set, else from Y0, down
        ''' to BottomMargin when ZoneCExists is set, else to Y1. Each qualifying element is marked
        ''' top or bottom half by where it starts. On a matching case, its upper, lower and numeric
        ''' second results are set to ERROR_HALFHEIGHT_ZONE and it is processed again.
        ''' </summary>
        Public Sub Process_Zones()

            If ElementList.Count <= 1 Then Exit Sub

            ' These starting values are replaced by the checks below.
            Dim i_A As Integer = Me.TopMargin
            Dim i_B As Integer = Me.BottomMargin
            Dim i_Halfway As Integer = 0

            If Me.ZoneAExists Then
                i_A = Me.TopMargin
            Else
                i_A = Me.Y0
            End If

            If Me.ZoneCExists Then
                i_B = Me.BottomMargin
            Else
                i_B = Me.Y1
            End If

            For Each _ElementX As ElementX In ElementList

                If Not _ElementX.SpecialIgnore AndAlso _
                     _ElementX.SpecialCodeResult2 > 0 AndAlso _
                    _ElementX.WinnerCount() > 1 AndAlso _
                    _ElementX.NetworkType <> CaseType.SpecialCharacters AndAlso _
                  (_ElementX.SpecialItem.TopHalf OrElse _ElementX.SpecialItem.BottomHalf) Then

                    _ElementX.TopHalf = False
                    _ElementX.BottomHalf = False

                    ' The half span runs between the bands that exist and is added to i_A.
                    ' Example: i_A 104 and i_B 126 give 104 + 23 \ 2 = 115, so an
                    ' element starting at 115 is in neither half.
                    i_Halfway = i_A + (((i_B - i_A) + 1) \ 2)
                    If _ElementX.Y0 < i_Halfway Then _ElementX.TopHalf = True
                    If _ElementX.Y0 > i_Halfway Then _ElementX.BottomHalf = True

                    ' The special item must have one half flag, and the element must match both
                    ' flags without being in the top half. So this holds only when the special
                    ' item is bottom-half, the element starts below the halfway line, and its
                    ' CodeItem has ZoneA.
                    If _ElementX.TopHalf = _ElementX.SpecialItem.TopHalf AndAlso _
                            _ElementX.BottomHalf = _ElementX.SpecialItem.BottomHalf AndAlso _
                            Not _ElementX.TopHalf AndAlso _
                            _ElementX.CodeItem.ZoneA Then

                        _ElementX.UpperCodeResult2 = ERROR_HALFHEIGHT_ZONE
                        _ElementX.LowerCodeResult2 = ERROR_HALFHEIGHT_ZONE
                        _ElementX.NumericCodeResult2 = ERROR_HALFHEIGHT_ZONE
                        _ElementX.Process()

                    End If

                End If

            Next

        End Sub

        ''' <summary>
        ''' Runs the four twin rules in a fixed order, so later rules see codes changed by earlier
        ''' ones. Words with one element are skipped.
        ''' </summary>
        Public Sub Process_Twins()

            If ElementList.Count <= 1 Then Exit Sub

            Process_Twins_UpperCase()
            Process_Twins_Number()
            Process_Twins_Special()
            Process_Twins_Rule2()
        End Sub

        ''' <summary>
        ''' Settles upper/lower-case twins. It applies when the character has a twin, neither the
        ''' upper nor the lower reading is ignored, NetworkType is upper or lower case, both second
        ''' results are positive, and the upper and lower readings name each other as Twin1. The
        ''' first matching branch decides, and each branch needs the chosen code to be non-zero.
        ''' Each element has its own Try, so one failure does not stop the others.
        ''' </summary>
        Private Sub Process_Twins_UpperCase()

            For Each _ElementX As ElementX In ElementList

                Try

                    If _ElementX.CodeItem.HasTwin AndAlso Not _ElementX.UpperIgnore AndAlso Not _ElementX.LowerIgnore AndAlso _
                       (_ElementX.NetworkType = CaseType.UpperCase OrElse _ElementX.NetworkType = CaseType.LowerCase) AndAlso _
                       _ElementX.UpperCodeResult2 > 0 AndAlso _
                       _ElementX.LowerCodeResult2 > 0 AndAlso _
                       _ElementX.UpperCodeValue = _ElementX.LowerItem.Twin1 AndAlso _
                       _ElementX.LowerCodeValue = _ElementX.UpperItem.Twin1 Then

                        ' Branches in order: CodeItem has ZoneA while the element lacks ZoneA and
                        ' ZoneAExists is set, giving lower; ZoneBExists and AFlag with a lower
                        ' reading, giving upper; ZoneBExists without AFlag, lower; ZoneCExists
                        ' without ZoneAExists, lower; both flags without AFlag, lower; both flags
                        ' with the element in ZoneA and a lower reading, upper; ZoneAExists alone
                        ' with the element in ZoneA and a lower reading, upper.
                        If _ElementX.CodeItem.ZoneA AndAlso Not _ElementX.ZoneA AndAlso ZoneAExists AndAlso _
                           _ElementX.LowerCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.LowerCodeTarget
                            _ElementX.CodeValue = _ElementX.LowerCodeValue
                            _ElementX.NetworkType = CaseType.LowerCase

                        ElseIf ZoneBExists AndAlso _
                                AFlag AndAlso _
                                _ElementX.NetworkType = CaseType.LowerCase AndAlso _
                                _ElementX.UpperCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.UpperCodeTarget
                            _ElementX.CodeValue = _ElementX.UpperCodeValue
                            _ElementX.NetworkType = CaseType.UpperCase

                        ElseIf ZoneBExists AndAlso _
                               Not AFlag AndAlso _
                               _ElementX.LowerCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.LowerCodeTarget
                            _ElementX.CodeValue = _ElementX.LowerCodeValue
                            _ElementX.NetworkType = CaseType.LowerCase


                        ElseIf Not ZoneAExists AndAlso _
                                ZoneCExists AndAlso _
                                _ElementX.LowerCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.LowerCodeTarget
                            _ElementX.CodeValue = _ElementX.LowerCodeValue
                            _ElementX.NetworkType = CaseType.LowerCase

                        ElseIf ZoneAExists AndAlso _
                                ZoneCExists AndAlso _
                                Not AFlag AndAlso _
                                _ElementX.LowerCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.LowerCodeTarget
                            _ElementX.CodeValue = _ElementX.LowerCodeValue
                            _ElementX.NetworkType = CaseType.LowerCase

                        ElseIf ZoneAExists AndAlso _
                                ZoneCExists AndAlso _
                                _ElementX.ZoneA AndAlso _
                                _ElementX.NetworkType = CaseType.LowerCase AndAlso _
                                _ElementX.UpperCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.UpperCodeTarget
                            _ElementX.CodeValue = _ElementX.UpperCodeValue
                            _ElementX.NetworkType = CaseType.UpperCase

                        ElseIf ZoneAExists AndAlso _
                                Not ZoneCExists AndAlso _
                                _ElementX.ZoneA AndAlso _
                                _ElementX.NetworkType = CaseType.LowerCase AndAlso _
                                _ElementX.UpperCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.UpperCodeTarget
                            _ElementX.CodeValue = _ElementX.UpperCodeValue
                            _ElementX.NetworkType = CaseType.UpperCase

                        End If

                    End If

                Catch ex As Exception
                    Dim t As [String] = ex.Message
                End Try


            Next

        End Sub

        ''' <summary>
        ''' Same branch ladder for digit/lower-case twins, with the numeric reading in place of
        ''' upper case. It applies only when NetworkType is Numeric, the lower reading is not
        ''' ignored, both second results are positive, and the lower reading is the numeric item's
        ''' Twin1.
        ''' </summary>
        Private Sub Process_Twins_Number()

            For Each _ElementX As ElementX In ElementList

                Try

                    If _ElementX.CodeItem.HasTwin AndAlso _
                       _ElementX.NetworkType = CaseType.Numeric AndAlso _
                       Not _ElementX.LowerIgnore AndAlso _
                       _ElementX.NumericCodeResult2 > 0 AndAlso _
                       _ElementX.LowerCodeResult2 > 0 AndAlso _
                       _ElementX.LowerCodeValue = _ElementX.NumericItem.Twin1 Then

                        If _ElementX.CodeItem.ZoneA AndAlso Not _ElementX.ZoneA AndAlso ZoneAExists AndAlso _
                            _ElementX.LowerCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.LowerCodeTarget
                            _ElementX.CodeValue = _ElementX.LowerCodeValue
                            _ElementX.NetworkType = CaseType.LowerCase

                        ElseIf ZoneBExists AndAlso _
                               AFlag AndAlso _
                               _ElementX.NetworkType = CaseType.LowerCase AndAlso _
                               _ElementX.NumericCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.NumericCodeTarget
                            _ElementX.CodeValue = _ElementX.NumericCodeValue
                            _ElementX.NetworkType = CaseType.Numeric

                        ElseIf ZoneBExists AndAlso _
                               Not AFlag AndAlso _
                               _ElementX.LowerCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.LowerCodeTarget
                            _ElementX.CodeValue = _ElementX.LowerCodeValue
                            _ElementX.NetworkType = CaseType.LowerCase


                        ElseIf Not ZoneAExists AndAlso _
                               ZoneCExists AndAlso _
                               _ElementX.LowerCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.LowerCodeTarget
                            _ElementX.CodeValue = _ElementX.LowerCodeValue
                            _ElementX.NetworkType = CaseType.LowerCase


                        ElseIf ZoneAExists AndAlso _
                               ZoneCExists AndAlso _
                               Not AFlag AndAlso _
                               _ElementX.LowerCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.LowerCodeTarget
                            _ElementX.CodeValue = _ElementX.LowerCodeValue
                            _ElementX.NetworkType = CaseType.LowerCase

                        ElseIf ZoneAExists AndAlso _
                               ZoneCExists AndAlso _
                               _ElementX.ZoneA AndAlso _
                               _ElementX.NetworkType = CaseType.LowerCase AndAlso _
                               _ElementX.NumericCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.NumericCodeTarget
                            _ElementX.CodeValue = _ElementX.NumericCodeValue
                            _ElementX.NetworkType = CaseType.Numeric

                        ElseIf ZoneAExists AndAlso _
                               Not ZoneCExists AndAlso _
                               _ElementX.ZoneA AndAlso _
                               _ElementX.NetworkType = CaseType.LowerCase AndAlso _
                               _ElementX.NumericCodeValue > 0 Then
                            _ElementX.CodeTarget = _ElementX.NumericCodeTarget
                            _ElementX.CodeValue = _ElementX.NumericCodeValue
                            _ElementX.NetworkType = CaseType.Numeric


                        End If
                    End If

                Catch ex As Exception
                    Dim t As [String] = ex.Message
                End Try


            Next


        End Sub

        ''' <summary>
        ''' Settles special-character twins using the network's map items for the item's Twin1 and
        ''' for its own code. lowerMap is the twin if the twin has ZoneC, otherwise the item;
        ''' upperMap is the item if the item has ZoneA, otherwise the twin. The ladder runs only
        ''' when these are different objects, lowerMap has ZoneC and upperMap has ZoneA. It changes
        ''' CodeValue alone, not the code target or network type.
        ''' </summary>
        Private Sub Process_Twins_Special()

            For Each _ElementX As ElementX In ElementList

                Try

                    If _ElementX.CodeItem.HasTwin AndAlso _
                       _ElementX.NetworkType = CaseType.SpecialCharacters AndAlso _
                       _ElementX.SpecialCodeResult2 > 0 Then

                        Dim map1 As MapItem = CharacterNetwork.GetMapItem(_ElementX.SpecialItem.Twin1)
                        Dim map2 As MapItem = CharacterNetwork.GetMapItem(_ElementX.SpecialItem.CodeValue)

                        ' A twin whose map item has CodeValue 0 is treated as missing.
                        If map1.CodeValue = 0 Then Continue For

                        Dim lowerMap As MapItem
                        Dim upperMap As MapItem

                        If map1.ZoneC Then
                            lowerMap = map1
                        Else
                            lowerMap = map2
                        End If

                        If map2.ZoneA Then
                            upperMap = map2
                        Else
                            upperMap = map1
                        End If

                        If lowerMap Is upperMap Then Continue For

                        If lowerMap.ZoneC AndAlso upperMap.ZoneA Then

                            If _ElementX.CodeItem.ZoneA AndAlso Not _ElementX.ZoneA AndAlso ZoneAExists Then
                                _ElementX.CodeValue = lowerMap.CodeValue

                            ElseIf ZoneBExists AndAlso AFlag Then
                                _ElementX.CodeValue = upperMap.CodeValue

                            ElseIf ZoneBExists AndAlso Not AFlag Then
                                _ElementX.CodeValue = lowerMap.CodeValue

                            ElseIf Not ZoneAExists AndAlso ZoneCExists Then
                                _ElementX.CodeValue = lowerMap.CodeValue

                            ElseIf ZoneAExists AndAlso ZoneCExists AndAlso Not AFlag Then
                                _ElementX.CodeValue = lowerMap.CodeValue

                            ElseIf ZoneAExists AndAlso ZoneCExists AndAlso _
                                   _ElementX.ZoneA Then
                                _ElementX.CodeValue = upperMap.CodeValue

                            ElseIf ZoneAExists AndAlso Not ZoneCExists AndAlso _
                                     _ElementX.ZoneA Then
                                _ElementX.CodeValue = upperMap.CodeValue

                            End If


                        End If

                    End If

                Catch ex As Exception
                    Dim t As [String] = ex.Message
                End Try

            Next


        End Sub

        Private Sub Process_Twins_Rule2()

            Dim _ElementX_0 As New ElementX()
            Dim i_Count As Integer = 0


            For Each _ElementX_1 As ElementX In ElementList

                Try

                    ' i_Count > 0 skips the first element, so the placeholder _ElementX_0 is never
                    ' compared.
                    If i_Count > 0 AndAlso _
                       _ElementX_1.CodeValue = C_UPPER_I_VALUE AndAlso _
                       _ElementX_1.LowerCodeValue = C_LOWER_L_VALUE AndAlso _
                       Not _ElementX_1.UpperIgnore AndAlso Not _ElementX_1.LowerIgnore AndAlso _
                       _ElementX_1.UpperCodeResult2 > 0 AndAlso _
                       _ElementX_1.LowerCodeResult2 > 0 AndAlso _
                       _ElementX_0.NetworkType = CaseType.LowerCase Then


                        _ElementX_1.CodeValue = C_LOWER_L_VALUE

                    End If

                    _ElementX_0 = _ElementX_1
                    i_Count += 1

                Catch ex As Exception
                    Dim t As [String] = ex.Message
                End Try

            Next


        End Sub

        ''' <summary>
        ''' Resets the word flags and recomputes them from the elements. ZoneAExists becomes True
        ''' when some element lacks ZoneA, and ZoneCExists when some element lacks ZoneC;
        ''' ZoneBExists stays True only when neither is set. AFlag, BFlag and CFlag collect the
        ''' zones of the elements' CodeItem. Half marks are only cleared here: BottomHalf for
        ''' elements starting above the halfway line, TopHalf for elements ending below it.
        ''' </summary>
        Public Sub SetZones_Zones()

            Me.AFlag = False
            Me.BFlag = False
            Me.CFlag = False
            Me.ZoneAExists = False
            Me.ZoneBExists = True
            Me.ZoneCExists = False

            ' Convert.ToInt32 on a Decimal rounds half to even. Y0 100 and Y1 129 give 115; Y1 128
            ' gives 114.5, which rounds to 114.
            Me.HalfwayPoint = Convert.ToInt32(Me.Y0 + (0.5D * (Me.Y1 - Me.Y0 + 1)))
            For Each _ElementX As ElementX In Me.ElementList

                If Not _ElementX.ZoneA Then Me.ZoneAExists = True
                If Not _ElementX.ZoneC Then Me.ZoneCExists = True

                If _ElementX.CodeItem.ZoneA Then Me.AFlag = True
                If _ElementX.CodeItem.ZoneB Then Me.BFlag = True
                If _ElementX.CodeItem.ZoneC Then Me.CFlag = True

                If _ElementX.Y0 < Me.HalfwayPoint Then
                    _ElementX.BottomHalf = False
                End If

                If _ElementX.Y1 > Me.HalfwayPoint Then
                    _ElementX.TopHalf = False
                End If

            Next

            If Me.ZoneAExists OrElse Me.ZoneCExists Then Me.ZoneBExists = False

        End Sub

        ''' <summary>
        ''' Same as SetZones_Zones, except that characters with twins add nothing to AFlag, BFlag
        ''' and CFlag, so an undecided twin reading does not set the flags the twin rules read.
        ''' </summary>
        Public Sub SetZones_Twins()

            Me.AFlag = False
            Me.BFlag = False
            Me.CFlag = False
            Me.ZoneAExists = False
            Me.ZoneBExists = True
            Me.ZoneCExists = False

            Me.HalfwayPoint = Convert.ToInt32(Me.Y0 + (0.5D * (Me.Y1 - Me.Y0 + 1)))
            For Each _ElementX As ElementX In Me.ElementList

                If Not _ElementX.ZoneA Then Me.ZoneAExists = True
                If Not _ElementX.ZoneC Then Me.ZoneCExists = True

                ' Rule 1
                ' If the character has twins, do not set zone
                If Not _ElementX.CodeItem.HasTwin Then
                    If _ElementX.CodeItem.ZoneA Then Me.AFlag = True
                    If _ElementX.CodeItem.ZoneB Then Me.BFlag = True
                    If _ElementX.CodeItem.ZoneC Then Me.CFlag = True
                End If

                If _ElementX.Y0 < Me.HalfwayPoint Then
                    _ElementX.BottomHalf = False
                End If

                If _ElementX.Y1 > Me.HalfwayPoint Then
                    _ElementX.TopHalf = False
                End If

            Next

            If Me.ZoneAExists OrElse Me.ZoneCExists Then Me.ZoneBExists = False

        End Sub

        ''' <summary>
        ''' Sets both half marks from scratch. TopHalf is set when the element starts at or above
        ''' the middle of the top band between Y0 and TopMargin, BottomHalf when it ends at or below
        ''' HalfwayPoint. Example: Y0 100 and TopMargin 104 give 100 + 2.5, which rounds to even as
        ''' 102, so elements starting at Y 102 or less are TopHalf.
        ''' </summary>
        Public Sub SetZones_HalfHeight()

            Me.HalfwayPoint = Convert.ToInt32(Me.Y0 + (0.5D * (Me.Y1 - Me.Y0 + 1)))
            Dim i_Counter As Integer = Convert.ToInt32(Me.Y0 + (0.5D * (Me.TopMargin - Me.Y0 + 1)))

            For Each _ElementX As ElementX In Me.ElementList

                _ElementX.TopHalf = False
                _ElementX.BottomHalf = False

                If _ElementX.Y0 <= i_Counter Then
                    _ElementX.TopHalf = True
                End If

                If _ElementX.Y1 >= Me.HalfwayPoint Then
                    _ElementX.BottomHalf = True
                End If

            Next

        End Sub

        ''' <summary>
        ''' Inclusive size, as for elements.
        ''' </summary>
        Public Sub SetSize()

            If X0 = X1 Then
                Me.Width = 1
            Else
                Me.Width = Math.Abs(X1 - X0) + 1
            End If

            If Y0 = Y1 Then
                Me.Height = 1
            Else
                Me.Height = Math.Abs(Y1 - Y0) + 1
            End If
        End Sub

        ''' <summary>
        ''' Finds pCurrent by reference, not by ID, and returns its index, or -1 when the word does
        ''' not hold that object.
        ''' </summary>
        Public Function GetIndex(ByVal pCurrent As ElementX) As Integer

            Dim index As Integer = 0

            '* iterate through the whole list checking the ID of the elements

            index = 0
            While index < Me.ElementList.Count

                If DirectCast(Me.ElementList.Item(index), Page.ElementX) Is pCurrent Then
                    Return index
                End If

                index += 1
            End While

            Return -1

        End Function

        ''' <summary>
        ''' Compares the left edge first, then the top edge, both ascending; Element, Section and
        ''' SectionRow compare top edges first.
        ''' </summary>
        Public Function CompareTo(ByVal pWord As Object) As Integer Implements IComparable.CompareTo

            Dim _Word As Page.Word = DirectCast(pWord, Page.Word)

            If _Word.X0 = Me.X0 Then

                If _Word.Y0 = Me.Y0 Then
                    Return 0
                ElseIf _Word.Y0 < Me.Y0 Then
                    Return 1
                ElseIf _Word.Y0 > Me.Y0 Then
                    Return -1
                End If

            ElseIf _Word.X0 < Me.X0 Then
                Return 1
            ElseIf _Word.X0 > Me.X0 Then
                Return -1
            End If

            Return 0

        End Function

#End Region

    End Class

#End Region

End Class
