' Groups the page's elements (pixel bounding boxes) into sections, rows, words and character
' columns, orders them for output and turns their character codes into text. The caller fills
' ElementList, HashList and the spacing factors. CalculateSections moves every element into a
' section, CalculateRows moves each section's elements into rows, CalculateWords splits rows into
' words of cloned ElementX copies, and CalculateColumns merges stacked parts within a word and
' flags their zone bands. Each stage reads the lists the previous one built, so they must run in
' that order, followed by SetPrint and ToString. The *Bitmap methods hand the current boxes to BM,
' and logEvent writes timings only while debugging is on.
Option Strict On
Option Explicit On 

Imports OCRTools.Errors
Imports OCRTools.Constants
Imports System.Drawing

Partial Public NotInheritable Class Page


#Region "Fields"

    'The border margin is used as the margin / boundary for the identification of words/lines.
    Const BORDER_MARGIN_PERCENT As Decimal = 0.14D
    ''' <summary>
    ''' Multiplier of an element's own width: CalculateSections widens each element's box by Width
    ''' times this on the left and on the right before looking for neighbours. With 0.5, a
    ''' 20-pixel-wide element reaches 10 pixels further on each side.
    ''' </summary>
    Private mSectionHorizontalSpace As Double
    ''' <summary>
    ''' Same as the horizontal factor, but applied to Height above and below the element in
    ''' CalculateSections.
    ''' </summary>
    Private mSectionVerticalSpace As Double
    ''' <summary>
    ''' Multiplier that CalculateRows applies to the larger of an element's width and height. Rows
    ''' only grow sideways, so there is no vertical counterpart.
    ''' </summary>
    Private mRowHorizontalSpace As Double
    ''' <summary>
    ''' Sections in working order. CalculateSections rebuilds the list, SectionClean drops merged
    ''' sections from it, and PageListPrintOrderRow replaces its contents with a single section.
    ''' </summary>
    Private mSectionList As ArrayList
    ''' <summary>
    ''' Input elements. CalculateSections removes each element from this list as it places it in a
    ''' section, so the list is empty once that method returns normally.
    ''' </summary>
    Private mElementList As ArrayList
    ''' <summary>
    ''' Target for the flattened row list built by PageListPrintOrderRow. It and its RowList must be
    ''' assigned before SetPrint is called with RowFormat.
    ''' </summary>
    Private mPageList As PageRow

    ''' <summary>
    ''' When True, logEvent writes each stage's start and end to the console with a timestamp.
    ''' </summary>
    Private mDebug As Boolean
    Public SG As Segment
    Public MP As Mapping
    Private BM As New BMP
    Private INVALID As Boolean
    ''' <summary>
    ''' Element bitmaps keyed by each element's HashTableIndex and stored as HashValue objects.
    ''' MergeElement_Calculate reads two entries and appends one new entry for every merge.
    ''' </summary>
    Private mHashTable As Collections.Hashtable
    ''' <summary>
    ''' Passed to each Character built in MergeElement_Calculate.
    ''' </summary>
    Private mThinCharacters As Boolean
    ''' <summary>
    ''' The four counters below are filled by CalculateCounts and keep their old values until it
    ''' runs again.
    ''' </summary>
    Public SectionCount As Integer
    Public RowCount As Integer
    Public WordCount As Integer
    Public ColumnCount As Integer

#End Region


#Region "Public Methods"

    ''' <summary>
    ''' Empties both lists through their properties, so both must already be assigned. The element
    ''' and section objects themselves are not changed.
    ''' </summary>
    Public Sub Initilialize()
        SectionList.Clear()
        ElementList.Clear()
    End Sub


    ''' <summary>
    ''' Builds sections by region growing. Each round seeds a new section with the first element
    ''' still in mElementList. It then repeatedly takes a queued member, widens its box by the
    ''' spacing factors, and moves every remaining element whose box touches the widened box into
    ''' the section and onto the queue, until the queue is empty. The next round seeds from whatever
    ''' is left. Afterwards SectionClean merges neighbouring or overlapping sections and
    ''' ReSortSections numbers them by position. Any exception is rethrown as OCR_Exception.
    ''' </summary>
    Public Function CalculateSections() As Boolean

        Dim section As Page.Section
        Dim element, element1 As Page.Element
        Dim temporaryList As New ArrayList()
        Dim b_Match As Boolean = False
        Dim b_Continue As Boolean = True
        Dim b_SectionContinue As Boolean = True
        Dim b_ElementContinue As Boolean = True

        ' Upper bound on the number of rounds. Each round removes at least its seed element, so
        ' element_total plus one rounds are always enough to empty the list.
        Dim element_total As Integer = mElementList.Count
        ' Starts at -1 so that, after the increment at the top of the loop, the first section gets
        ' number 0.
        Dim i_SectionCount As Integer = -1
        Dim i_ElementTopLeft As Integer = 0
        Dim i_X0, i_Y0, i_X1, i_Y1 As Integer 'Is for calculating the adjacent section

        logEvent(MessageType.SECTION_CALCULATION_START)

        'Initialize all ArrayLists so that they are ready to calculate.
        SectionList.Clear()
        temporaryList.Clear()

        Try

            Do While b_Continue = True

                i_SectionCount += 1
                ' The loop normally ends when every element has been placed; the comparison with
                ' element_total only caps the number of rounds.
                If i_SectionCount > element_total OrElse mElementList.Count = 0 Then Exit Do

                'This section loop continues for the passed section. It breaks when no 
                'more first level elements are identified.
                section = New Page.Section(i_SectionCount)
                ' The section is listed before it has any members. Its bounds stay unset until
                ' SortSections computes them from the elements.
                mSectionList.Add(section)

                'These lines are to load the first element
                element = CType(mElementList.Item(0), Page.Element)
                ' The seed is whichever element is currently first in mElementList, so the input
                ' order decides which element starts each section and how sections are first
                ' numbered. ReSortSections later renumbers them by position.
                element.SectionNumber = i_SectionCount
                ' temporaryList is a work queue of members whose neighbourhood has not been
                ' searched yet. An element is queued once, when it joins the section.
                temporaryList.Add(element)
                section.ElementList.Add(element)
                mElementList.Remove(element)

                ' Runs until the queue is empty. b_ElementContinue never changes, so the Exit
                ' While at the top is the only way out.
                While b_ElementContinue = True

                    If temporaryList.Count = 0 Then Exit While

                    'This outer loop continues indefinitely until 
                    'and until no other element is identified for the section

                    i_ElementTopLeft = 0
                    ' Always takes the front of the queue, so members are searched in the order
                    ' they joined (breadth first).
                    element = CType(temporaryList.Item(i_ElementTopLeft), Page.Element)
                    temporaryList.Remove(element)


                    'These lines calculate the adjacent section.
                    i_X0 = element.X0 - (Convert.ToInt32(element.Width * mSectionHorizontalSpace))
                    ' Widened search box. Example: X0 100, X1 119, Width 20, Y0 40, Y1 59, Height
                    ' 20 and both factors 0.5 give the box 90..129 by 30..69. Convert.ToInt32
                    ' rounds half to even, so with a factor of 0.25 a width of 10 adds 2, not 3.
                    i_Y0 = element.Y0 - (Convert.ToInt32(element.Height * mSectionVerticalSpace))
                    i_X1 = element.X1 + (Convert.ToInt32(element.Width * mSectionHorizontalSpace))
                    i_Y1 = element.Y1 + (Convert.ToInt32(element.Height * mSectionVerticalSpace))

                    ' Only the low edges are clamped. A box reaching past the right or bottom of
                    ' the page does no harm, because it is only compared against element
                    ' coordinates.
                    If i_X0 < 0 Then i_X0 = 0
                    If i_Y0 < 0 Then i_Y0 = 0

                    ' Scans mElementList from index i_ElementTopLeft, which restarts at 0 for each
                    ' queued member. When an element joins it is removed, so the same index then
                    ' points at the next candidate; otherwise the index advances. The scan ends at
                    ' the end of the list, since b_SectionContinue never changes.
                    While b_SectionContinue = True

                        If mElementList.Count = 0 Then Exit While

                        'This is the inner while loop that continues till the 
                        'first element of the first section doesn't have 
                        'elements near it to be associated with it.

                        element1 = CType(mElementList.Item(i_ElementTopLeft), Page.Element)

                        'This if statement checks that the element is included within
                        'the adjacent proximity calculated before
                        If element1.X1 >= i_X0 AndAlso element1.X0 <= i_X1 AndAlso element1.Y1 >= i_Y0 AndAlso _
                               element1.Y0 <= i_Y1 Then

                            ' The test above is an inclusive box intersection, so touching edges
                            ' count. Before a candidate joins, its ID is checked against the
                            ' queue, so an element whose ID is already queued is passed over
                            ' instead of being added twice.
                            b_Match = False
                            For Each element2 As Page.Element In temporaryList
                                If element2.ID = element1.ID Then
                                    b_Match = True
                                    Exit For
                                End If

                            Next

                            If Not b_Match Then
                                'Add element to list for insertion into the section
                                element1.SectionNumber = i_SectionCount
                                ' The joined element is queued as well as added, so its own
                                ' widened box is searched later. This is what lets a section grow
                                ' across a chain of neighbours far from the seed.
                                temporaryList.Add(element1)
                                section.ElementList.Add(element1)
                                mElementList.Remove(element1)


                            Else
                                'Increment the temporary list counter so that we can look at the next element
                                i_ElementTopLeft = i_ElementTopLeft + 1
                            End If

                        Else
                            'Increment the temporary list counter so that we can look at the next element
                            i_ElementTopLeft = i_ElementTopLeft + 1

                        End If

                        'First check so that we do not increment more than the total number of elements in the list.
                        If i_ElementTopLeft >= mElementList.Count Then Exit While

                    End While


                End While

            Loop

            ' SectionClean works on the raw sections and computes their bounds itself.
            ' ReSortSections must come after it, so that numbering covers only the surviving
            ' sections.
            SectionClean()
            ReSortSections()

            logEvent(MessageType.SECTION_CALCULATION_COMPLETE)

            Return True

        Catch ex As Exception
            ' Any failure, including one from SectionClean, is rethrown with ERROR_PAGE_SECTION
            ' prefixed to the original message; the inner exception is not kept.
            Throw New OCR_Exception(ERROR_PAGE_SECTION + ex.Message)
        End Try


    End Function

#End Region


#Region " SectionClean "

    ''' <summary>
    ''' Merges sections that SectionMerge, SectionOverlap or SectionHalfOverlap pair up. Each pass
    ''' recomputes every section's bounds and tests every ordered pair. On a match, the second
    ''' section's elements are copied into the first and the second is marked Deleted. Passes repeat
    ''' until one makes no merge; then the deleted sections are taken out of the list.
    ''' </summary>
    Private Sub SectionClean()

        Dim b_Continue As Boolean = True
        Dim section As Page.Section
        Dim element_Temp As Page.Element

        If mSectionList.Count = 0 Then Exit Sub

        Do While b_Continue = True

            ' Any merge in this pass sets this back to True, so the Do loop stops after the first
            ' pass without a merge.
            b_Continue = False

            ' Bounds are refreshed once per pass only. A section that absorbs another keeps its
            ' old box for the rest of the pass, and its grown box takes effect in the next pass.
            SortSections()

            For Each section2 As Page.Section In mSectionList


                For Each section1 As Page.Section In mSectionList


                    ' Both loops walk the same list, so each section meets itself. Section numbers
                    ' are unique from CalculateSections, which makes this a self test.
                    If section2.SectionNumber = section1.SectionNumber Then Continue For

                    If section2.Status = Page.Section.Section_Status.Deleted Then Continue For
                    If section1.Status = Page.Section.Section_Status.Deleted Then Continue For


                    ' The three tests are tried in this order, and OrElse stops at the first True.
                    ' section2 always survives and section1 is always the one absorbed, so
                    ' argument order matters for these asymmetric tests.
                    If SectionMerge(section2, section1) OrElse _
                   SectionOverlap(section2, section1) OrElse _
                   SectionHalfOverlap(section2, section1) Then

                        b_Continue = True
                        ' Only the status changes here. The list itself is not modified while it
                        ' is being enumerated, which For Each over an ArrayList would reject.
                        section1.Status = Page.Section.Section_Status.Deleted

                        For i As Integer = 0 To section1.ElementList.Count - 1
                            element_Temp = CType(section1.ElementList.Item(i), Page.Element)
                            section2.ElementList.Add(element_Temp)
                        Next
                        ' Keeps the survivor's elements in Element.CompareTo order: top edge
                        ' first, then left edge.
                        section2.ElementList.Sort()


                    End If

                Next

            Next

        Loop


        ' The merge loop always leaves b_Continue False, and this body sets it True at once. So
        ' this loop runs exactly once: it compacts the list and re-sorts it.
        Do While b_Continue = False

            b_Continue = True
            Dim x As Integer = 0
            Dim MaxTics As Integer = 0
            Dim TickCount As Integer = 0
            MaxTics = mSectionList.Count

            While b_Continue
                If x >= mSectionList.Count Then Exit While
                section = CType(mSectionList(x), Page.Section)
                If section.Status = Page.Section.Section_Status.Deleted Then
                    ' Removing at x shifts the next section into slot x, so x advances only past
                    ' sections that are kept.
                    mSectionList.RemoveAt(x)
                Else
                    x += 1
                End If
                TickCount += 1
            End While

            SortSections()
            mSectionList.Sort()


        Loop


    End Sub


    ''' <summary>
    ''' Sorts the sections with Section.CompareTo, then sets each one's bounds to the union of its
    ''' elements' boxes and updates Width and Height through SetSize. Example: elements
    ''' (10,5)-(30,20) and (25,18)-(60,40) give the section box (10,5)-(60,40), width 51 and height
    ''' 36.
    ''' </summary>
    Private Sub SortSections()

        Dim b_Start As Boolean = True
        Dim X0 As Integer = 0
        Dim Y0 As Integer = 0
        Dim X1 As Integer = 0
        Dim Y1 As Integer = 0
        If mSectionList.Count = 0 Then Exit Sub

        mSectionList.Sort()

        For Each section As Page.Section In mSectionList
            section.ElementList.Sort()
            ' b_Start is reset for each section, so the first element seeds the box instead of the
            ' previous section's values.
            b_Start = True
            For Each element As Page.Element In section.ElementList

                If b_Start = True Then
                    X0 = element.X0
                    Y0 = element.Y0
                    X1 = element.X1
                    Y1 = element.Y1
                    b_Start = False
                Else

                    If element.X0 < X0 Then X0 = element.X0
                    If element.Y0 < Y0 Then Y0 = element.Y0
                    If element.X1 > X1 Then X1 = element.X1
                    If element.Y1 > Y1 Then Y1 = element.Y1

                End If

            Next

            section.X0 = X0
            section.Y0 = Y0
            section.X1 = X1
            section.Y1 = Y1
            section.SetSize()

        Next


    End Sub


    ''' <summary>
    ''' Numbers the sections 0, 1, 2 and so on in Section.CompareTo order (top edge, then left
    ''' edge), then leaves the list sorted by that number, which is the same order.
    ''' </summary>
    Private Sub ReSortSections()

        Dim i_Counter As Integer = 0

        mSectionList.Sort()

        For Each section As Page.Section In mSectionList
            section.SectionNumber = i_Counter
            i_Counter = i_Counter + 1
        Next

        mSectionList.Sort(New SectionSort(SectionSort.SortOrder.SectionNumber))

    End Sub


    ''' <summary>
    ''' Passes each section's corners to BM.SetSquare with THICKNESS 1. The returned bitmap is the
    ''' same object the caller passed in, not a copy.
    ''' </summary>
    Public Function SectionBitmap(ByVal pBitmap As System.Drawing.Bitmap) As System.Drawing.Bitmap

        Dim Rtn_Bitmap As Bitmap = pBitmap

        For Each _Section As Page.Section In mSectionList
            BM.THICKNESS = 1
            BM.SetSquare(Rtn_Bitmap, _Section.X0, _Section.Y0, _Section.X1, _Section.Y1)
        Next

        Return Rtn_Bitmap

    End Function


    ''' <summary>
    ''' Computes the union box of all sections and passes it to BM.SetSquare. The -1 values mean
    ''' "not set yet", so the first section seeds all four edges; with no sections, the four -1
    ''' values are passed on unchanged.
    ''' </summary>
    Public Function PageBitmap(ByVal pBitmap As System.Drawing.Bitmap) As System.Drawing.Bitmap

        Dim Rtn_Bitmap As Bitmap = pBitmap
        Dim X0 As Integer = -1
        Dim Y0 As Integer = -1
        Dim X1 As Integer = -1
        Dim Y1 As Integer = -1

        For Each _Section As Page.Section In mSectionList

            If X0 < 0 OrElse X0 > _Section.X0 Then X0 = _Section.X0
            If Y0 < 0 OrElse Y0 > _Section.Y0 Then Y0 = _Section.Y0
            If X1 < 0 OrElse X1 < _Section.X1 Then X1 = _Section.X1
            If Y1 < 0 OrElse Y1 < _Section.Y1 Then Y1 = _Section.Y1

        Next

        BM.THICKNESS = 1
        BM.SetSquare(Rtn_Bitmap, X0, Y0, X1, Y1)

        Return Rtn_Bitmap

    End Function


    ''' <summary>
    ''' True when section1 lies inside section2 along one axis and overlaps it along the other.
    ''' Since AndAlso binds tighter than OrElse, there are five cases: full containment; X inside
    ''' with section1's top inside section2's Y span; X inside with section1 starting above and
    ''' reaching section2's top; Y inside with section1's left edge inside section2's X span; Y
    ''' inside with section1 starting left and reaching section2's left edge. Example:
    ''' (0,0)-(100,50) and (10,40)-(90,70) match the second case.
    ''' </summary>
    Private Function SectionMerge(ByVal section2 As Page.Section, ByVal section1 As Page.Section) As Boolean

        Dim b_Continue As Boolean = True

        If section1.X0 >= section2.X0 AndAlso section1.Y0 >= section2.Y0 AndAlso _
           section1.X1 <= section2.X1 AndAlso section1.Y1 <= section2.Y1 OrElse _
           section1.X0 >= section2.X0 AndAlso section1.X1 <= section2.X1 AndAlso _
           section1.Y0 >= section2.Y0 AndAlso section1.Y0 <= section2.Y1 OrElse _
           section1.X0 >= section2.X0 AndAlso section1.X1 <= section2.X1 AndAlso _
           section1.Y0 <= section2.Y0 AndAlso section1.Y1 >= section2.Y0 OrElse _
           (section1.Y0 >= section2.Y0 AndAlso section1.Y1 <= section2.Y1 AndAlso _
           section1.X0 >= section2.X0 AndAlso section1.X0 <= section2.X1 OrElse _
           section1.Y0 >= section2.Y0 AndAlso section1.Y1 <= section2.Y1 AndAlso _
           section1.X0 <= section2.X0 AndAlso section1.X1 >= section2.X0) Then


            Return True

        End If

        Return False

    End Function


    ''' <summary>
    ''' True when section1 lies wholly to the right of section2, overlaps it vertically, and the
    ''' horizontal gap is under 1.5 times the larger average element height. Example: section2.X1
    ''' 200 and section1.X0 215 give a gap of 16. Mean heights 12 and 10 give a limit of 18, so the
    ''' sections merge.
    ''' </summary>
    Private Function SectionOverlap(ByVal section2 As Page.Section, ByVal section1 As Page.Section) As Boolean

        Dim b_Continue As Boolean = True
        Dim i_Margin As Integer = 0

        ' Only the right-hand side is tested. A section lying to the left is caught when
        ' SectionClean visits the pair the other way round, since it tries both orders.
        If section1.Y0 > section2.Y1 OrElse section1.Y1 < section2.Y0 OrElse _
             section1.X0 <= section2.X1 Then Return False


        i_Margin = section1.X0 - section2.X1 + 1

        ' Convert.ToInt32 rounds half to even. A larger mean of 11 gives 16.5, which rounds to 16,
        ' so a gap of 16 would not merge.
        If i_Margin < Convert.ToInt32(GetHeightMean(section2, section1) * 1.5) Then

            Return True

        End If

        Return False

    End Function


    ''' <summary>
    ''' True when section1 sticks out of section2 only slightly. On each side where section1 extends
    ''' beyond section2, the overhang is multiplied by section1's width (left and right sides) or
    ''' height (top and bottom), and the products are summed. The pair matches when that sum is at
    ''' most a tenth of section1's area.
    ''' </summary>
    Private Function SectionHalfOverlap(ByVal section2 As Page.Section, ByVal section1 As Page.Section) As Boolean

        Dim b_Continue As Boolean = True
        Dim i_TotalArea As Integer = 0
        Dim i_Left As Integer = 0
        Dim i_Top As Integer = 0
        Dim i_Right As Integer = 0
        Dim i_Bottom As Integer = 0
        Dim i_Sum As Integer = 0
        Dim i_DoubleThreshold As Integer = 0

        Try

            ' Sections that neither touch nor intersect never match.
            If (section1.X0 > section2.X1 OrElse _
                section1.X1 < section2.X0 OrElse _
                section1.Y0 > section2.Y1 OrElse _
                section1.Y1 < section2.Y0) Then Return False

            '* Assign the four sides of element2, Left,Top,Right, Bottom
            If section1.X1 > section2.X1 Then i_Right = section1.X1 - section2.X1
            If section1.X0 < section2.X0 Then i_Left = section2.X0 - section1.X0
            If section1.Y0 < section2.Y0 Then i_Top = section2.Y0 - section1.Y0
            If section1.Y1 > section2.Y1 Then i_Bottom = section1.Y1 - section2.Y1


            ' Example: section2 (0,0)-(200,100) and section1 (10,90)-(109,109), so width 100 and
            ' height 20, with an overhang only at the bottom, by 9. The sum is 20 × 9 = 180 and
            ' the threshold is 0.1 × 2000 = 200, so the result is True.
            i_Sum = (section1.Width * i_Left) + (section1.Width * i_Right) + (section1.Height * i_Top) + _
                    (section1.Height * i_Bottom)
            i_DoubleThreshold = Convert.ToInt32(0.1 * (section1.Width * section1.Height))


            ' A sum of 0 means section1 lies entirely inside section2, which is left to
            ' SectionMerge. A threshold of 0 occurs for sections of at most 5 square pixels, where
            ' 0.1 × area rounds to 0.
            If i_Sum = 0 OrElse i_DoubleThreshold = 0 Then Return False

            '*Is the section (text) truly overlapped
            If i_Sum <= i_DoubleThreshold Then

                Return True

            End If

            Return False

        Catch exception As Exception

            ' Any exception makes the pair not match, so SectionClean carries on.
            Return False

        End Try


    End Function


    Private Function SectionInPlace(ByVal section2 As Page.Section, ByVal section1 As Page.Section) As Boolean

        Dim b_Continue As Boolean = True
        Dim i_Margin As Integer = 0

        If section1.Y1 >= section2.Y0 OrElse section1.X0 < section2.X0 OrElse _
           section1.X1 > section2.X1 OrElse section1.ElementList.Count <> 1 Then Return False

        i_Margin = section1.X0 - section2.X1 + 1

        If i_Margin < Convert.ToInt32(GetHeightMean(section2, section1) * 1.5) Then

            Return True

        End If

        Return False

    End Function


    ''' <summary>
    ''' Averages element heights in each section with integer division and returns the larger
    ''' average. Example: heights 10, 13 and 14 give 37 \ 3 = 12. Each section must hold at least
    ''' one element, or the division by a zero count throws.
    ''' </summary>
    Private Function GetHeightMean(ByVal section2 As Page.Section, ByVal section1 As Page.Section) As Integer

        Dim i_HeightMeanPast As Integer = 0
        Dim i_HeightCounter As Integer = 0
        Dim i_HeightMean As Integer = 0
        Dim i_HeightMeanCurrent As Integer = 0
        Dim i_HeightIndex As Integer = 0

        For Each _Element As Page.Element In section2.ElementList
            i_HeightMeanPast += _Element.Height
            i_HeightCounter += 1
        Next

        i_HeightMean = Convert.ToInt32((i_HeightMeanPast \ i_HeightCounter))
        i_HeightMeanPast = 0
        i_HeightCounter = 0

        For Each _Element As Page.Element In section1.ElementList
            i_HeightMeanPast += _Element.Height
            i_HeightCounter += 1
        Next

        i_HeightMeanCurrent = Convert.ToInt32((i_HeightMeanPast \ i_HeightCounter))


        If i_HeightMean >= i_HeightMeanCurrent Then
            i_HeightIndex = i_HeightMean
        Else
            i_HeightIndex = i_HeightMeanCurrent
        End If

        Return i_HeightIndex

    End Function


    Private Function GetSection(ByVal pSectionNumber As Integer, ByRef pSection As Page.Section) As Boolean


        Dim b_Continue As Boolean = False
        Dim section As Page.Section = Nothing

        For Each _section1 As Page.Section In mSectionList

            If _section1.SectionNumber = pSectionNumber Then

                section = _section1
                b_Continue = True
                Exit For

            End If

        Next

        pSection = section

        Return b_Continue

    End Function


    ''' <summary>
    ''' Splits each section into rows. Elements are sorted by ElementSort's X0 order and grown into
    ''' rows the way CalculateSections grows sections, except that the search box widens only
    ''' sideways, by the element's larger dimension times mRowHorizontalSpace, and keeps the
    ''' element's own top and bottom. Every element is moved out of section.ElementList into a row,
    ''' so afterwards sections reach their elements only through RowList. RowClean then merges rows,
    ''' and RowSort and RowReSort set their bounds and order.
    ''' </summary>
    Public Function CalculateRows() As Boolean

        Dim section As Page.Section
        Dim row As Page.SectionRow
        Dim element, element1 As Page.Element
        Dim temporaryList As New ArrayList()
        Dim b_Match As Boolean = False
        Dim b_Continue As Boolean = True
        Dim b_SectionContinue As Boolean = True
        Dim b_ElementContinue As Boolean = True

        Dim element_total As Integer = 0
        Dim i_Counter As Integer = -1
        Dim i_ElementTopLeft As Integer = 0
        Dim i_X0, i_Y0, i_X1, i_Y1 As Integer 'Is for calculating the adjacent section
        Dim i_Dimension As Integer = 0


        logEvent(MessageType.ROW_CALCULATION_START)


        'Initialize all ArrayLists so that they are ready to calculate.
        temporaryList.Clear()

        Try

            For Each section In mSectionList


                section.RowList.Clear()
                ' element_total caps the rounds per section, as in CalculateSections.
                element_total = section.ElementList.Count
                ' Sorting by X0 makes each row start from the leftmost remaining element.
                section.ElementList.Sort(New ElementSort(ElementSort.SortOrder.X0))

                ' Row numbers restart at 0 in every section. b_Continue is shared across sections
                ' but never cleared, so each section's Do loop ends only through Exit Do.
                i_Counter = -1


                Do While b_Continue = True

                    i_Counter += 1

                    If i_Counter > element_total OrElse section.ElementList.Count = 0 Then Exit Do

                    'This section loop continues for the passed section. It breaks when no more 
                    'first level elements are identified.

                    row = New Page.SectionRow(i_Counter)
                    element = CType(section.ElementList.Item(0), Page.Element)
                    element.RowNumber = i_Counter
                    section.RowList.Add(row)
                    row.ElementList.Add(element)
                    temporaryList.Add(element)
                    section.ElementList.Remove(element)

                    While b_ElementContinue = True

                        If temporaryList.Count = 0 Then Exit While

                        'This outer loop continues indefinitely until and until no other element is identified.

                        i_ElementTopLeft = 0
                        element = CType(temporaryList.Item(i_ElementTopLeft), Page.Element)

                        ' The wider of height and width sets the reach, so a tall, narrow
                        ' character still reaches its neighbours. Example: width 8, height 20 and
                        ' a factor of 1.0 extend the box 20 pixels to each side.
                        If element.Height > element.Width Then
                            i_Dimension = element.Height
                        Else
                            i_Dimension = element.Width
                        End If

                        'These lines calculate the adjacent section.
                        i_X0 = element.X0 - (Convert.ToInt32(i_Dimension * mRowHorizontalSpace))
                        ' The vertical range stays exactly the element's Y0..Y1, so a candidate
                        ' joins only if its own vertical span overlaps it. This keeps rows from
                        ' spreading up or down.
                        i_Y0 = element.Y0
                        i_X1 = element.X1 + (Convert.ToInt32(i_Dimension * mRowHorizontalSpace))
                        i_Y1 = element.Y1

                        ' The member is dequeued once its box is taken, and the index restarts at
                        ' 0 for the scan of the remaining section elements.
                        temporaryList.Remove(element)
                        i_ElementTopLeft = 0

                        While b_SectionContinue = True

                            ' Unlike the section scan, the bounds check is at the top, so an empty
                            ' list or an index past the end ends the scan before any read.
                            If section.ElementList.Count = 0 OrElse i_ElementTopLeft >= section.ElementList.Count Then Exit While

                            'This is the inner while loop that continues till the first element of the first section doesn't have 
                            'elements near it to be associated with it.

                            element1 = CType(section.ElementList.Item(i_ElementTopLeft), Page.Element)

                            If element1.X1 >= i_X0 AndAlso element1.X0 <= i_X1 AndAlso element1.Y1 >= _
                                i_Y0 AndAlso element1.Y0 <= i_Y1 Then

                                ' Same duplicate-ID guard as in CalculateSections.
                                b_Match = False
                                For Each element2 As Page.Element In temporaryList
                                    If element2.ID = element1.ID Then
                                        b_Match = True
                                        Exit For
                                    End If
                                Next

                                If Not b_Match Then
                                    'Add element to list for insertion into the section
                                    element1.RowNumber = i_Counter
                                    temporaryList.Add(element1)
                                    row.ElementList.Add(element1)
                                    section.ElementList.Remove(element1)


                                Else
                                    'Increment the temporary list counter so that we can look at the next element
                                    i_ElementTopLeft = i_ElementTopLeft + 1
                                End If

                            Else
                                'Increment the temporary list counter so that we can look at the next element
                                i_ElementTopLeft = i_ElementTopLeft + 1

                            End If


                        End While
                    End While

                Loop


                ' RowClean merges rows; RowSort gives each row its bounds, stacking positions and
                ' prefix gaps; RowReSort numbers rows by position; the final Sort uses
                ' SectionRow.CompareTo.
                RowClean(section)
                RowSort(section)
                RowReSort(section)

                section.RowList.Sort()

            Next

            logEvent(MessageType.ROW_CALCULATION_COMPLETE)

            Return True

        Catch ex As Exception

            ' Failures are rethrown with ERROR_PAGE_ROW prefixed to the message.
            Throw New OCR_Exception(ERROR_PAGE_ROW + ex.Message)

        End Try

    End Function


#End Region


#Region " RowClean "


    ''' <summary>
    ''' Merges small rows into neighbouring rows. Each pass renumbers the rows, then tries RowMerge,
    ''' RowOverlap and RowInPlace on every ordered pair of live rows. On a match, row1's elements
    ''' are copied into row2, row1 is marked Deleted, and row2's bounds are recomputed at once
    ''' through RowSort. Passes repeat until none merges; deleted rows are then removed. Returns
    ''' False only when the section has no rows.
    ''' </summary>
    Private Function RowClean(ByVal section As Page.Section) As Boolean

        Dim b_Continue As Boolean = True
        Dim element_Temp As Page.Element
        Dim privRow As Page.SectionRow
        Dim i_Index As Integer = 0
        Dim i_MaxIndex As Integer = 0
        Dim b_Tick As Boolean = True
        Dim i_TickCount As Integer = 0

        Try

            If section.RowList.Count = 0 Then Return False

            Do While b_Continue = True

                b_Continue = False

                ' Bounds must be current before the tests compare boxes. RowReSort renumbers rows
                ' by position, and RowNumber is what the self test and the alternate-row lookups
                ' compare.
                RowSort(section)
                RowReSort(section)

                For Each row2 As Page.SectionRow In section.RowList

                    For Each row1 As Page.SectionRow In section.RowList


                        If row2.RowNumber = row1.RowNumber Then Continue For

                        If row2.Status = Page.SectionRow.Row_Status.Deleted Then Continue For
                        If row1.Status = Page.SectionRow.Row_Status.Deleted Then Continue For


                        ' row2 is the survivor in every test. Each test also requires row1 to have
                        ' one or two elements, so longer rows are never absorbed.
                        If RowMerge(section, row2, row1) OrElse _
                       RowOverlap(section, row2, row1) OrElse _
                       RowInPlace(section, row2, row1) Then

                            b_Continue = True
                            row1.Status = Page.SectionRow.Row_Status.Deleted

                            For i As Integer = 0 To row1.ElementList.Count - 1
                                element_Temp = CType(row1.ElementList.Item(i), Page.Element)
                                row2.ElementList.Add(element_Temp)
                            Next
                            row2.ElementList.Sort()
                            ' Unlike SectionClean, bounds are refreshed right after each merge, so
                            ' later pairs in the same pass see row2's grown box.
                            RowSort(section)


                        End If

                    Next

                Next

            Loop

            ' Runs exactly once, because the merge loop leaves b_Continue False. It removes the
            ' deleted rows and re-sorts.
            Do While b_Continue = False

                b_Continue = True
                i_Index = 0
                i_TickCount = 0
                i_MaxIndex = section.RowList.Count

                While b_Continue

                    ' i_TickCount caps the steps at the starting count. Each step either removes
                    ' the row at i_Index or moves past it, so every row is visited once.
                    If (i_TickCount >= i_MaxIndex) OrElse (i_Index >= section.RowList.Count) Then Exit While

                    privRow = CType(section.RowList(i_Index), Page.SectionRow)

                    If privRow.Status = Page.SectionRow.Row_Status.Deleted Then
                        section.RowList.RemoveAt(i_Index)
                    Else
                        i_Index += 1
                    End If

                    i_TickCount += 1

                End While

                RowSort(section)
                section.RowList.Sort()

            Loop


            Return True
        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_ROWCLEAN + ex.Message)
        End Try


    End Function


    Private Function RowClean_Obsolete(ByVal section As Page.Section) As Boolean

        Dim b_Continue As Boolean = True
        Dim element_Temp As Page.Element
        Dim privRow As Page.SectionRow
        Dim i_Index As Integer = 0
        Dim i_MaxIndex As Integer = 0
        Dim b_Tick As Boolean = True
        Dim i_TickCount As Integer = 0

        Try

            If section.RowList.Count = 0 Then Return False

            Do While b_Continue = True

                b_Continue = False

                For Each row2 As Page.SectionRow In section.RowList

                    For Each row1 As Page.SectionRow In section.RowList


                        If row2.RowNumber = row1.RowNumber Then Continue For

                        If row2.Status = Page.SectionRow.Row_Status.Deleted Then Continue For
                        If row1.Status = Page.SectionRow.Row_Status.Deleted Then Continue For


                        If RowInPlace(section, row2, row1) Then

                            b_Continue = True
                            row1.Status = Page.SectionRow.Row_Status.Deleted

                            For i As Integer = 0 To row1.ElementList.Count - 1
                                element_Temp = CType(row1.ElementList.Item(i), Page.Element)
                                row2.ElementList.Add(element_Temp)
                            Next

                            row2.ElementList.Sort()

                        End If

                    Next

                Next

            Loop


            Do While b_Continue = False

                b_Continue = True
                i_Index = 0
                i_TickCount = 0
                i_MaxIndex = section.RowList.Count

                While b_Continue

                    If (i_TickCount >= i_MaxIndex) OrElse (i_Index >= section.RowList.Count) Then Exit While

                    privRow = CType(section.RowList(i_Index), Page.SectionRow)

                    If privRow.Status = Page.SectionRow.Row_Status.Deleted Then
                        section.RowList.RemoveAt(i_Index)
                    Else

                        i_Index += 1

                    End If

                    i_TickCount += 1

                End While

                RowSort(section)
                section.RowList.Sort()
            Loop


            Return True
        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_ROWCLEAN + ex.Message)

        End Try


    End Function


    ''' <summary>
    ''' For every row of the section: sets the bounds to the union of its element boxes, updates
    ''' Width and Height, sorts the elements by ElementSort's X0 order, then calls SetPosition and
    ''' SetPrefix, which rely on that left-to-right order. Any failure is rethrown with
    ''' ERROR_PAGE_ROWSORT prefixed.
    ''' </summary>
    Private Function RowSort(ByVal section As Page.Section) As Boolean
        Dim b_Start As Boolean = True
        Dim X0 As Integer = 0
        Dim Y0 As Integer = 0
        Dim X1 As Integer = 0
        Dim Y1 As Integer = 0

        ' This checks the page's section list, not this section's rows; an empty RowList simply
        ' skips the loop.
        If mSectionList.Count = 0 Then Return True

        Try

            For Each row As Page.SectionRow In section.RowList

                b_Start = True
                For Each element As Page.Element In row.ElementList

                    If b_Start = True Then
                        X0 = element.X0
                        Y0 = element.Y0
                        X1 = element.X1
                        Y1 = element.Y1
                        b_Start = False
                    Else

                        If element.X0 < X0 Then X0 = element.X0
                        If element.Y0 < Y0 Then Y0 = element.Y0
                        If element.X1 > X1 Then X1 = element.X1
                        If element.Y1 > Y1 Then Y1 = element.Y1

                    End If

                Next

                row.X0 = X0
                row.Y0 = Y0
                row.X1 = X1
                row.Y1 = Y1
                row.SetSize()
                row.ElementList.Sort(New ElementSort(ElementSort.SortOrder.X0))
                ' SetPosition has to run before SetPrefix, because the gaps are measured from the
                ' stacked span PositionX0..PositionX1 that it sets.
                row.SetPosition()
                row.SetPrefix()

            Next
        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_ROWSORT + ex.Message)

        End Try


        Return True


    End Function


    ''' <summary>
    ''' Numbers the rows 0, 1, 2 and so on in SectionRow.CompareTo order (top edge, then left edge),
    ''' then leaves the list sorted by that number.
    ''' </summary>
    Private Function RowReSort(ByVal section As Page.Section) As Boolean

        Dim i_Counter As Integer = 0

        If section.RowList.Count = 0 Then Return False

        section.RowList.Sort()

        For Each row As Page.SectionRow In section.RowList
            row.RowNumber = i_Counter
            i_Counter = i_Counter + 1
        Next

        section.RowList.Sort(New SectionRowSort(SectionRowSort.SortOrder.RowNumber))

        Return True

    End Function


    ''' <summary>
    ''' Passes each section's box with Color.Pink, and each of its rows' boxes without a colour, to
    ''' BM.SetSquare on the caller's bitmap, and returns that same bitmap.
    ''' </summary>
    Public Function RowBitmap(ByVal pBitmap As System.Drawing.Bitmap) As System.Drawing.Bitmap

        Dim Rtn_Bitmap As Bitmap = pBitmap


        BM.THICKNESS = 1
        For Each _Section As Page.Section In mSectionList


            BM.SetSquare(Rtn_Bitmap, _Section.X0, _Section.Y0, _Section.X1, _Section.Y1, Color.Pink)
            For Each _SectionRow As Page.SectionRow In _Section.RowList

                BM.SetSquare(Rtn_Bitmap, _SectionRow.X0, _SectionRow.Y0, _SectionRow.X1, _SectionRow.Y1)

            Next

        Next

        Return Rtn_Bitmap

    End Function


    ''' <summary>
    ''' True when row1's box lies wholly inside row2's, row1 has one or two elements, and row2 is
    ''' the row, among all others fully containing row1's first element, with the smallest
    ''' GetRowMargin to it. With nested rows, this sends the element to the closest containing row
    ''' rather than to any containing row.
    ''' </summary>
    Private Function RowMerge(ByVal section As Page.Section, ByVal pRow2 As SectionRow, ByVal pRow1 As SectionRow) As Boolean

        Dim element As Page.Element
        Dim i_AlternateRow As Integer = -1

        If pRow1.X0 >= pRow2.X0 AndAlso pRow1.X1 <= pRow2.X1 AndAlso _
            pRow1.Y0 >= pRow2.Y0 AndAlso pRow1.Y1 <= pRow2.Y1 Then

            If pRow1.ElementList.Count = 1 OrElse pRow1.ElementList.Count = 2 Then

                element = CType(pRow1.ElementList.Item(0), Page.Element)

                ' GetAlternateRow2 also writes the chosen row and margin onto the element.
                i_AlternateRow = GetAlternateRow2(section, pRow1, element)

                If i_AlternateRow = pRow2.RowNumber Then

                    Return True

                End If

            End If

        End If

        Return False

    End Function


    ''' <summary>
    ''' True when the two row boxes intersect (touching counts), row1 has one or two elements, and
    ''' row2 has the smallest GetRowMargin among all other rows that intersect row1's first element.
    ''' </summary>
    Private Function RowOverlap(ByVal section As Page.Section, ByVal pRow2 As SectionRow, ByVal pRow1 As SectionRow) As Boolean

        Dim element As Page.Element
        Dim i_AlternateRow As Integer = -1

        If pRow1.X0 <= pRow2.X1 AndAlso pRow1.X1 >= pRow2.X0 AndAlso _
           pRow1.Y0 <= pRow2.Y1 AndAlso pRow1.Y1 >= pRow2.Y0 Then

            If pRow1.ElementList.Count = 1 OrElse pRow1.ElementList.Count = 2 Then

                element = CType(pRow1.ElementList.Item(0), Page.Element)

                i_AlternateRow = GetAlternateRow(section, pRow1, element)

                If i_AlternateRow = pRow2.RowNumber Then


                    Return True

                End If

            End If

        End If

        Return False

    End Function


    ''' <summary>
    ''' True when row1 lies horizontally within row2, ends above row2's top, has one or two
    ''' elements, and the gap is at most 15% of the tallest element in row2. Example: row2.Y0 200
    ''' and a tallest element of 40 give 200 − 6 = 194, so a row1 ending at any Y1 from 194 to 199
    ''' matches.
    ''' </summary>
    Private Function RowInPlace(ByVal section As Page.Section, ByVal pRow2 As SectionRow, ByVal pRow1 As SectionRow) As Boolean


        If pRow1.X0 >= pRow2.X0 AndAlso pRow1.X1 <= pRow2.X1 AndAlso pRow1.Y1 < pRow2.Y0 Then

            If pRow1.ElementList.Count = 1 OrElse pRow1.ElementList.Count = 2 Then

                Dim i_RowAverageSpace As Integer = GetRowDimension(pRow2, pRow1)

                If pRow1.Y1 >= pRow2.Y0 - Convert.ToInt32(i_RowAverageSpace * 0.15F) Then


                    Return True


                End If

            End If

        End If

        Return False

    End Function


    Private Function RowMerge_bak(ByVal pRow2 As SectionRow, ByVal pRow1 As SectionRow) As Boolean

        Return False

    End Function


    Private Function RowOverlap_Bak(ByVal section As Page.Section, ByVal pRow2 As SectionRow, ByVal pRow1 As SectionRow) As Boolean

        Return False

    End Function


    Private Function RowMerge_Obsolete(ByVal pRow2 As SectionRow, ByVal pRow1 As SectionRow) As Boolean

        Try

            Return False

        Catch ex As Exception

            Return False

        End Try

    End Function


    ''' <summary>
    ''' Returns the tallest element height in section2_row, or -1 when that row has no elements.
    ''' RowInPlace uses this as the row height.
    ''' </summary>
    Private Function GetRowDimension(ByVal section2_row As Page.SectionRow, ByVal section1_row As Page.SectionRow) As Integer

        Dim i_RowHeight_Current As Integer = -1
        Dim i_RowHeight_Past As Integer = -1

        For Each _Element As Page.Element In section2_row.ElementList

            If _Element.Height > i_RowHeight_Current Then
                i_RowHeight_Current = _Element.Height
            End If

        Next

        For Each _Element As Page.Element In section1_row.ElementList

            If _Element.Height > i_RowHeight_Past Then
                i_RowHeight_Past = _Element.Height
            End If

        Next


        Return i_RowHeight_Current


    End Function


    Private Function GetRowAverageSpace(ByVal section2_row As Page.SectionRow, ByVal section1_row As Page.SectionRow) As Integer


        Dim i_MeanPast As Integer = 0
        Dim i_Counter As Integer = 0
        Dim i_Mean As Integer = 0
        Dim i_MeanCurrent As Integer = 0
        Dim i_RowHeight As Integer = 0

        For Each _Element As Page.Element In section2_row.ElementList
            i_MeanPast += _Element.Width
            i_Counter += 1
        Next

        i_Mean = Convert.ToInt32((i_MeanPast \ i_Counter))
        i_MeanPast = 0
        i_Counter = 0

        For Each _Element As Page.Element In section1_row.ElementList
            i_MeanPast += _Element.Width
            i_Counter += 1
        Next

        i_MeanCurrent = Convert.ToInt32((i_MeanPast \ i_Counter))

        If i_Mean >= i_MeanCurrent Then
            i_RowHeight = i_Mean
        Else
            i_RowHeight = i_MeanCurrent

        End If

        Return i_RowHeight

    End Function

#End Region


#Region " GetAlternateRow "

    Private Function GetAlternateRow_Obsolete(ByVal section As Page.Section, ByVal pSectionRow As SectionRow, ByVal pElement As Element) As Integer

        Dim i_Index As Integer = -1
        Dim i_Margin As Integer = -1
        Dim i_AlternateRow As Integer = -1
        Dim i_AlternateMargin As Integer = -1
        Dim i_CurrentMargin As Integer = -1
        Dim i_Pos As Integer = -1
        Dim elementRow As Page.SectionRow = Nothing
        Dim i_DimH As Integer = -1
        Dim i_DimH2 As Integer = -1

        For Each row As Page.SectionRow In section.RowList

            If row.RowNumber = pSectionRow.RowNumber Then Continue For

            If pElement.X0 >= row.X0 AndAlso pElement.X1 <= row.X1 AndAlso pElement.Y1 < row.Y0 Then

                i_Margin = GetRowMargin(row, pElement)

                If i_Margin <= i_AlternateMargin OrElse i_AlternateMargin < 0 Then

                    i_AlternateMargin = i_Margin
                    pElement.AlternateRow = row.RowNumber
                    pElement.AlternateMargin = i_AlternateMargin
                    i_AlternateRow = row.RowNumber


                End If

            End If

        Next

        Return i_AlternateRow


    End Function


    ''' <summary>
    ''' Searches the section's other rows whose boxes intersect pElement (touching counts) and
    ''' returns the RowNumber of the one with the smallest GetRowMargin, or -1 when none intersects.
    ''' Because the test uses &lt;=, ties go to the later row in list order. The winner's number and
    ''' margin are also written to pElement.AlternateRow and AlternateMargin.
    ''' </summary>
    Private Function GetAlternateRow(ByVal section As Page.Section, ByVal pSectionRow As SectionRow, ByVal pElement As Element) As Integer

        Dim i_Index As Integer = -1
        Dim i_Margin As Integer = -1
        Dim i_AlternateRow As Integer = -1
        Dim i_AlternateMargin As Integer = -1
        Dim i_CurrentMargin As Integer = -1
        Dim i_Pos As Integer = -1
        Dim elementRow As Page.SectionRow = Nothing
        Dim i_DimH As Integer = -1
        Dim i_DimH2 As Integer = -1

        For Each row As Page.SectionRow In section.RowList

            If row.RowNumber = pSectionRow.RowNumber Then Continue For

            If pElement.X0 <= row.X1 AndAlso pElement.X1 >= row.X0 AndAlso _
                pElement.Y0 <= row.Y1 AndAlso pElement.Y1 >= row.Y0 Then

                i_CurrentMargin = GetRowMargin(row, pElement)

                ' i_AlternateMargin starts at -1, so the first candidate is always accepted.
                If i_CurrentMargin <= i_AlternateMargin OrElse i_AlternateMargin < 0 Then

                    i_AlternateMargin = i_CurrentMargin
                    pElement.AlternateRow = row.RowNumber
                    pElement.AlternateMargin = i_AlternateMargin
                    i_AlternateRow = row.RowNumber

                End If

            End If


        Next

        Return i_AlternateRow


    End Function


    ''' <summary>
    ''' Same search as GetAlternateRow, except that a row qualifies only if its box fully contains
    ''' pElement.
    ''' </summary>
    Private Function GetAlternateRow2(ByVal section As Page.Section, ByVal pSectionRow As SectionRow, ByVal pElement As Element) As Integer

        Dim i_Index As Integer = -1
        Dim i_Margin As Integer = -1
        Dim i_AlternateRow As Integer = -1
        Dim i_AlternateMargin As Integer = -1
        Dim i_CurrentMargin As Integer = -1
        Dim i_Pos As Integer = -1
        Dim elementRow As Page.SectionRow = Nothing
        Dim i_DimH As Integer = -1
        Dim i_DimH2 As Integer = -1

        For Each row As Page.SectionRow In section.RowList

            If row.RowNumber = pSectionRow.RowNumber Then Continue For

            If pElement.X0 >= row.X0 AndAlso pElement.X1 <= row.X1 AndAlso _
                pElement.Y0 >= row.Y0 AndAlso pElement.Y1 <= row.Y1 Then

                i_CurrentMargin = GetRowMargin(row, pElement)

                If i_CurrentMargin <= i_AlternateMargin OrElse i_AlternateMargin < 0 Then

                    i_AlternateMargin = i_CurrentMargin
                    pElement.AlternateRow = row.RowNumber
                    pElement.AlternateMargin = i_CurrentMargin
                    i_AlternateRow = row.RowNumber


                End If

            End If


        Next

        Return i_AlternateRow


    End Function


    ''' <summary>
    ''' Measures how close pElement is to the nearest element of a row. For each element it takes
    ''' the absolute differences of the left, right, top and bottom edges, keeps the smaller
    ''' horizontal and the smaller vertical difference, and keeps the lesser of those two. The
    ''' result is the minimum over the row's elements, or -1 for an empty row. Example: pElement
    ''' (50,10)-(60,30) against (55,12)-(70,28) gives 5, 10, 2 and 2, so that element's margin is 2.
    ''' </summary>
    Private Function GetRowMargin(ByVal pSectionRow As Page.SectionRow, ByVal pElement As Page.Element) As Integer

        Dim element As Page.Element = pElement
        Dim i_Margin6 As Integer = -1
        Dim i_Margin1 As Integer = -1
        Dim i_Margin2 As Integer = -1
        Dim i_Margin3 As Integer = -1
        Dim i_Margin4 As Integer = -1
        Dim i_Margin7 As Integer = -1
        Dim i_Margin8 As Integer = -1
        Dim i_Margin5 As Integer = -1


        For Each m_Element As Page.Element In pSectionRow.ElementList

            '* Calculate the margin for the Row .... 
            '* First  Calculate the Left/Right distance between the 2 elements
            '* For each element that starts on the current element
            '* check the margin and assign

            If m_Element.X0 >= element.X0 Then
                i_Margin1 = m_Element.X0 - element.X0
            Else
                i_Margin1 = element.X0 - m_Element.X0
            End If

            If m_Element.X1 >= element.X1 Then
                i_Margin2 = m_Element.X1 - element.X1
            Else
                i_Margin2 = element.X1 - m_Element.X1
            End If


            '* Compare the Y0 and Y1 margin of the 2 elements...
            '* We need to single a lowest possible Y1 value
            If m_Element.Y0 >= element.Y0 Then
                i_Margin3 = m_Element.Y0 - element.Y0
            Else
                i_Margin3 = element.Y0 - m_Element.Y0
            End If

            If m_Element.Y1 >= element.Y1 Then
                i_Margin4 = m_Element.Y1 - element.Y1
            Else
                i_Margin4 = element.Y1 - m_Element.Y1

            End If

            '*  Compare the 2 lowest margins from above comparisons
            '*  Identify a value for Lowest Total
            '* If Lowest Total is less than previously found margin/ assign
            '* else
            '*   continue

            If i_Margin1 < i_Margin2 Then
                i_Margin7 = i_Margin1
            Else
                i_Margin7 = i_Margin2

            End If

            If i_Margin3 < i_Margin4 Then
                i_Margin8 = i_Margin3
            Else
                i_Margin8 = i_Margin4

            End If

            If i_Margin7 < i_Margin8 Then
                i_Margin5 = i_Margin7
            Else
                i_Margin5 = i_Margin8
            End If


            ' i_Margin6 starts at -1, so the first element's value always replaces it.
            If i_Margin5 <= i_Margin6 OrElse i_Margin6 < 0 Then
                i_Margin6 = i_Margin5
            End If

        Next

        Return i_Margin6

    End Function


#End Region


#Region "CalculateWords"

    ''' <summary>
    ''' Splits each row into words. After ordering the row's elements and setting stacking positions
    ''' and gaps, it builds a histogram of the gaps, gets a threshold from SpaceArray, and starts a
    ''' new word wherever a gap exceeds the threshold. Words hold ElementX clones, so the later
    ''' column merging can rewrite words without touching the rows' element lists. Each row's words
    ''' then get bounds, numbers and zone margins.
    ''' </summary>
    Public Function CalculateWords() As Boolean

        Dim word As Page.Word
        Dim temporaryList As New ArrayList()
        Dim i_Counter As Integer = 0 'Corresponds to the word number of the current page.
        ' Indices 0 to 99, one slot per gap width, matching the 100 slots SpaceArray works over.
        ' SetPrefix stores gaps of 100 or more as 99, so every stored gap fits.
        Dim i_SpaceData(99) As Integer

        Try
            logEvent(MessageType.WORD_CALCULATION_START)

            'Initialize all ArrayLists so that they are ready to calculate.
            temporaryList.Clear()


            For Each section As Page.Section In mSectionList
                For Each row As Page.SectionRow In section.RowList


                    ' Repeats the ordering and stacking steps, so the gaps are current before the
                    ' histogram is built.
                    row.ElementList.Sort(New ElementSort(ElementSort.SortOrder.X0))
                    row.SetPosition()
                    row.SetPrefix()

                    SpaceArray("INITIALIZE", i_SpaceData)
                    For Each _Element As Page.Element In row.ElementList
                        ' Only gaps from 1 to 99 of elements with Position 0 or 1 are counted.
                        ' Members marked 2 by SetPosition are left out, and zero or negative gaps
                        ' (overlapping elements) never enter the histogram.
                        If _Element.PrefixSpace > 0 AndAlso _Element.PrefixSpace < 100 AndAlso _
                           _Element.Position <= 1 Then
                            i_SpaceData(_Element.PrefixSpace) += +1
                        End If
                    Next
                    ' HalfSpace is the gap width above which a new word starts. A value of 99
                    ' means no gap in the row can exceed it.
                    row.HalfSpace = SpaceArray("GET", i_SpaceData)
                    ' Numbers from i_Counter are provisional; ReSort renumbers each row's words
                    ' from 0.
                    word = New Page.Word(i_Counter)

                    'This section calculates words
                    For Each _Element As Page.Element In row.ElementList

                        ' The element after a large gap opens the new word. Example: with
                        ' HalfSpace 10, gaps 3, 4, 12 and 3 on the second to fifth elements start
                        ' a new word at the fourth element.
                        If _Element.PrefixSpace > row.HalfSpace Then
                            row.WordList.Add(word)
                            word = New Page.Word(i_Counter)
                            i_Counter += +1
                        End If

                        Dim clone As Page.ElementX = CloneElement(_Element)

                        word.ElementList.Add(clone)

                    Next

                    ' The word still open when the loop ends has not been added yet; this adds it.
                    If Not row.WordList.Contains(word) Then
                        row.WordList.Add(word)
                    End If

                    ' Bounds must come first, because ReSort orders by them and
                    ' CalculateWordMargin reads Height, Y0 and Y1.
                    SetSize(row.WordList)
                    ReSort(row.WordList)
                    CalculateWordMargin(row.WordList)


                Next
            Next

            logEvent(MessageType.WORD_CALCULATION_COMPLETE)


            Return True
        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_WORD + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Copies the listed fields into a new ElementX. AlternateSection, AlternateRow,
    ''' AlternateMargin and the contents of MergeList are not carried over.
    ''' </summary>
    Private Function CloneElement(ByVal pElement As Page.Element) As Page.ElementX

        Dim element2 As New Page.ElementX

        element2.ID = pElement.ID
        element2.HashTableIndex = pElement.HashTableIndex
        element2.Starting_X = pElement.Starting_X
        element2.Starting_Y = pElement.Starting_Y
        element2.X0 = pElement.X0
        element2.Y0 = pElement.Y0
        element2.X1 = pElement.X1
        element2.Y1 = pElement.Y1
        element2.Height = pElement.Height
        element2.Width = pElement.Width
        element2.SectionNumber = pElement.SectionNumber
        element2.RowNumber = pElement.RowNumber
        element2.ColumnNumber = pElement.ColumnNumber
        element2.Dot = pElement.Dot
        element2.Block = pElement.Block
        element2.Line = pElement.Line
        element2.InnerSpaceHorizontalCount = pElement.InnerSpaceHorizontalCount
        element2.InnerSpaceVerticalCount = pElement.InnerSpaceVerticalCount
        element2.BlackCount = pElement.BlackCount
        element2.BlackCountSample = pElement.BlackCountSample
        element2.PrefixSpace = pElement.PrefixSpace
        element2.Position = pElement.Position
        element2.PositionX0 = pElement.PositionX0
        element2.PositionX1 = pElement.PositionX1
        element2.MergeStatus = pElement.MergeStatus
        element2.Status = pElement.Status
        element2.Processing = pElement.Processing

        Return element2

    End Function


    ''' <summary>
    ''' For each word: sets the bounds to the union of its element boxes, updates Width and Height,
    ''' and sorts its elements with Element.CompareTo (top edge, then left edge). Failures are
    ''' rethrown with ERROR_PAGE_WORDSIZE prefixed.
    ''' </summary>
    Private Function SetSize(ByVal pWordList As ArrayList) As Boolean

        Dim b_Start As Boolean = True
        Dim X0 As Integer = 0
        Dim Y0 As Integer = 0
        Dim X1 As Integer = 0
        Dim Y1 As Integer = 0

        If pWordList.Count = 0 Then Return True

        Try

            For Each _Word As Page.Word In pWordList

                b_Start = True
                For Each element As Page.Element In _Word.ElementList

                    If b_Start = True Then
                        X0 = element.X0
                        Y0 = element.Y0
                        X1 = element.X1
                        Y1 = element.Y1
                        b_Start = False
                    Else

                        If element.X0 < X0 Then X0 = element.X0
                        If element.Y0 < Y0 Then Y0 = element.Y0
                        If element.X1 > X1 Then X1 = element.X1
                        If element.Y1 > Y1 Then Y1 = element.Y1

                    End If

                Next

                _Word.X0 = X0
                _Word.Y0 = Y0
                _Word.X1 = X1
                _Word.Y1 = Y1
                _Word.SetSize()
                _Word.ElementList.Sort()


            Next
        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_WORDSIZE + ex.Message)
        End Try


        Return True


    End Function


    ''' <summary>
    ''' Numbers the words 0, 1, 2 and so on in Word.CompareTo order, which compares left edges
    ''' first, then leaves the list in that order.
    ''' </summary>
    Private Function ReSort(ByVal pWordList As ArrayList) As Boolean

        Dim i_Counter As Integer = 0

        If pWordList.Count = 0 Then Return False

        pWordList.Sort()

        For Each word As Page.Word In pWordList
            word.WordNumber = i_Counter
            i_Counter = i_Counter + 1
        Next

        pWordList.Sort(New WordSort(WordSort.SortOrder.WordNumber))

        Return True

    End Function

    ''' <summary>
    ''' Sets the band margins used by the zone tests. Margin is 14% of the word height, rounded half
    ''' away from zero; TopMargin lies that far below Y0 and BottomMargin that far above Y1.
    ''' Example: Y0 100 and Y1 129 (height 30) give 4.2, rounded to 4, so TopMargin 104 and
    ''' BottomMargin 125.
    ''' </summary>
    Private Function CalculateWordMargin(ByVal pWordList As ArrayList) As Boolean

        If pWordList.Count = 0 Then Return False

        For Each _Word As Page.Word In pWordList
            _Word.Margin = Convert.ToInt32(RoundValue(_Word.Height * BORDER_MARGIN_PERCENT))
            _Word.TopMargin = _Word.Y0 + _Word.Margin
            _Word.BottomMargin = _Word.Y1 - _Word.Margin

        Next

        Return True

    End Function

    ''' <summary>
    ''' Passes every word box to BM.SetSquare on the caller's bitmap and returns that same bitmap.
    ''' </summary>
    Public Function WordBitmap(ByVal pBitmap As System.Drawing.Bitmap) As System.Drawing.Bitmap

        Dim Rtn_Bitmap As Bitmap = pBitmap

        BM.THICKNESS = 1
        For Each _Section As Page.Section In mSectionList

            For Each _SectionRow As Page.SectionRow In _Section.RowList
                For Each _Word As Page.Word In _SectionRow.WordList
                    BM.SetSquare(Rtn_Bitmap, _Word.X0, _Word.Y0, _Word.X1, _Word.Y1)

                Next
            Next
        Next

        Return Rtn_Bitmap

    End Function

    ''' <summary>
    ''' The three column steps must run in this order. FindLines fills each word's MergedList,
    ''' LookLeftUp turns it into the final element list, and Filter_01 flags elements against the
    ''' word margins set by CalculateWords.
    ''' </summary>
    Public Function CalculateColumns() As Boolean

        logEvent(MessageType.COLUMN_CALCULATION_START)

        Call CalculateColumns_FindLines()
        Call CalculateColumns_LookLeftUp()
        Call CalculateColumns_Filter_01()


        logEvent(MessageType.COLUMN_CALCULATION_COMPLETE)

        Return True

    End Function

    ''' <summary>
    ''' For each element of each word, builds a MergeElement listing the word's other elements that
    ''' share horizontal space with it and are either stacked clear of it vertically or overlap it
    ''' enough to count as one shape. One MergeElement per element is appended to the word's
    ''' MergedList. Failures are rethrown with ERROR_PAGE_COLUMNS_FINDLINES prefixed.
    ''' </summary>
    Private Sub CalculateColumns_FindLines()

        Dim b_Continue As Boolean = False

        Try

            For Each _Section As Page.Section In mSectionList
                For Each _SectionRow As Page.SectionRow In _Section.RowList
                    For Each _Word As Page.Word In _SectionRow.WordList
                        For Each _ElementX As Page.ElementX In _Word.ElementList

                            Dim m_MergeElement As New MergeElement(_ElementX)

                            For Each element As Page.ElementX In _Word.ElementList

                                If _ElementX.ID <> element.ID Then

                                    b_Continue = False

                                    ' Horizontal overlap, touching included, is required for both
                                    ' kinds of partner.
                                    If element.X1 >= _ElementX.X0 AndAlso element.X0 <= _ElementX.X1 Then

                                        ' A partner lying wholly above or below, such as a
                                        ' separate mark over a stroke, joins without further
                                        ' checks.
                                        If _ElementX.Y1 < element.Y0 OrElse element.Y1 < _ElementX.Y0 Then

                                            m_MergeElement.ElementList.Add(element)
                                            b_Continue = True
                                        End If

                                        If Not b_Continue Then

                                            ' Otherwise the two also overlap vertically. They then
                                            ' join only if their shared horizontal span is at
                                            ' least half of each width.
                                            If (element.Y1 >= _ElementX.Y0 AndAlso element.Y0 <= _ElementX.Y1) Then

                                                ' Joins unless _ElementX starts above element and
                                                ' also reaches down to or past element's bottom,
                                                ' that is, unless it encloses element vertically.
                                                If _ElementX.Y0 >= element.Y0 OrElse _ElementX.Y1 < element.Y1 Then

                                                    Dim x As Integer = _ElementX.X0
                                                    Dim x1 As Integer = _ElementX.X1

                                                    If element.X0 > _ElementX.X0 Then x = element.X0
                                                    If element.X1 < _ElementX.X1 Then x1 = element.X1

                                                    Dim xx As Integer = (x1 - x)


                                                    ' Example: _ElementX spanning X 10..20 (width 11)
                                                    ' and element spanning 14..25 (width 12) share 20 −
                                                    ' 14 = 6. Since 6 ≥ 5.5 and 6 ≥ 6, element joins.
                                                    ' The shared span is counted without the +1 used for
                                                    ' widths.
                                                    If xx >= (0.5D * _ElementX.Width) AndAlso xx >= (0.5D * element.Width) Then

                                                        m_MergeElement.ElementList.Add(element)
                                                        b_Continue = True

                                                    End If

                                                End If
                                            End If

                                        End If

                                    End If

                                End If
                            Next

                            ' Every element gets an entry, even when it has no partners;
                            ' LookLeftUp relies on this to keep lone elements.
                            _Word.MergedList.Add(m_MergeElement)

                        Next

                    Next
                Next

            Next
        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_COLUMNS_FINDLINES + ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Turns each word's MergedList into its final element list. Covered groups are dropped. Each
    ''' surviving group with partners becomes one merged element; a group without partners keeps its
    ''' base element. The word's element list is rebuilt from these and renumbered by column. A
    ''' merged element whose parts overlap one another vertically is set back to Normal status but
    ''' keeps its merged box. Failures are rethrown with the FindLines error prefix.
    ''' </summary>
    Private Sub CalculateColumns_LookLeftUp()

        Dim b_Continue As Boolean = False

        Try

            For Each _Section As Page.Section In mSectionList
                For Each _SectionRow As Page.SectionRow In _Section.RowList
                    For Each _Word As Page.Word In _SectionRow.WordList
                        For Each _MergeElement As MergeElement In _Word.MergedList

                            If _MergeElement.ElementList.Count > 0 AndAlso _MergeElement.Status <> Element_Status.Deleted Then
                                For Each _MergeElement2 As MergeElement In _Word.MergedList
                                    If _MergeElement.ID <> _MergeElement2.ID AndAlso _
                                       _MergeElement.Status <> Element_Status.Deleted AndAlso _MergeElement2.Status <> Element_Status.Deleted Then

                                        For Each element As Page.ElementX In _MergeElement2.ElementList

                                            ' MergeElement IDs are compared with element IDs here.
                                            ' Group B is dropped when it lists A's element and has
                                            ' no more members than A, so of two equal groups
                                            ' covering each other, the one reached first in list
                                            ' order survives.
                                            If element.ID = _MergeElement.ID AndAlso _
                                                _MergeElement2.ElementList.Count <= _MergeElement.ElementList.Count Then

                                                _MergeElement2.Status = Element_Status.Deleted

                                            End If
                                        Next

                                    End If
                                Next

                            End If

                        Next
                        For Each _MergeElement As MergeElement In _Word.MergedList
                            If _MergeElement.Status <> Element_Status.Deleted Then
                                ' The merged element starts as a clone, so the base element in the
                                ' word's old list is not changed. Each MergeElement_Calculate call
                                ' below grows the clone and points it at a new bitmap entry, so
                                ' the partners accumulate one after another.
                                If _MergeElement.ElementList.Count > 0 Then

                                    'This basic element is the first and primary element.
                                    _MergeElement.MergedElement = CloneElement(_MergeElement.Element)


                                    For Each element As Page.ElementX In _MergeElement.ElementList

                                        MergeElement_Calculate(_MergeElement.MergedElement, element)
                                        _MergeElement.MergedElement.MergeList.Add(element)

                                    Next

                                    ' MergeList ends up holding every partner plus the base
                                    ' element.
                                    _MergeElement.MergedElement.MergeList.Add(_MergeElement.Element)
                                    _MergeElement.MergedElement.MergeStatus = Element_Merge_Status.Merged

                                Else
                                    ' With no partners, the base element object itself is reused,
                                    ' without a copy.
                                    _MergeElement.MergedElement = _MergeElement.Element

                                End If
                            End If
                        Next

                        ' The old list is replaced outright; only elements of surviving groups
                        ' remain.
                        _Word.ElementList.Clear()
                        For Each _MergeElement As MergeElement In _Word.MergedList
                            If _MergeElement.Status <> Element_Status.Deleted Then
                                _Word.ElementList.Add(_MergeElement.MergedElement)
                            End If
                        Next
                        ' Assigns ColumnNumber 0, 1, 2 and so on by left edge.
                        ColumnsReSort(_Word.ElementList)

                        For Each _ElementX1 As Page.ElementX In _Word.ElementList
                            If _ElementX1.MergeStatus = Element_Merge_Status.Merged Then
                                For Each _ElementX2 As Page.ElementX In _ElementX1.MergeList
                                    For Each elementX3 As Page.ElementX In _ElementX1.MergeList
                                        If _ElementX2 IsNot elementX3 Then
                                            ' Parts that overlap vertically sit side by side
                                            ' rather than stacked, so the element goes back to
                                            ' Normal; its merged box and bitmap stay as they are.
                                            ' Parts stacked clear of one another keep the Merged
                                            ' status.
                                            If _ElementX2.Y1 > elementX3.Y0 AndAlso _ElementX2.Y0 < elementX3.Y1 Then _ElementX1.MergeStatus = Element_Merge_Status.Normal
                                        End If
                                    Next

                                Next
                            End If
                        Next

                    Next
                Next

            Next
        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_COLUMNS_FINDLINES + ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Sets ZoneA on elements whose top reaches into the word's top band (Y0 at or above TopMargin)
    ''' and ZoneC on those reaching into the bottom band. Flags are only set here, never cleared.
    ''' Example: with TopMargin 104, an element starting at 103 gets ZoneA and one starting at 105
    ''' does not.
    ''' </summary>
    Private Sub CalculateColumns_Filter_01()

        Dim b_Continue As Boolean = False

        Try

            For Each _Section As Page.Section In mSectionList
                For Each _SectionRow As Page.SectionRow In _Section.RowList
                    For Each _Word As Page.Word In _SectionRow.WordList

                        For Each _ElementX As Page.ElementX In _Word.ElementList

                            If _ElementX.Y0 <= _Word.TopMargin Then
                                _ElementX.ZoneA = True
                            End If
                            If _ElementX.Y1 >= _Word.BottomMargin Then
                                _ElementX.ZoneC = True
                            End If

                        Next

                    Next
                Next

            Next
        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_COLUMNS_FILTER01 + ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Numbers the elements by left edge: sorts with ElementSort's X0 order, writes ColumnNumber 0,
    ''' 1, 2 and so on, then sorts by ColumnNumber. Returns False for an empty list or on any
    ''' exception, which is swallowed.
    ''' </summary>
    Private Function ColumnsReSort(ByVal pElementList As ArrayList) As Boolean

        Dim i_Counter As Integer = 0

        If pElementList.Count = 0 Then Return False

        Try

            pElementList.Sort(New ElementSort(ElementSort.SortOrder.X0))

            For Each _Element As Page.Element In pElementList
                _Element.ColumnNumber = i_Counter
                i_Counter = i_Counter + 1
            Next

            pElementList.Sort(New ElementSort(ElementSort.SortOrder.ColumnNumber))

            Return True
        Catch ex As Exception
            Dim t As [String] = ex.Message
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Passes each word's box with Color.Pink, and each of its elements' boxes without a colour, to
    ''' BM.SetSquare on the caller's bitmap, and returns that bitmap.
    ''' </summary>
    Public Function ColumnBitmap(ByVal pBitmap As System.Drawing.Bitmap) As System.Drawing.Bitmap

        Dim Rtn_Bitmap As Bitmap = pBitmap

        BM.THICKNESS = 1
        For Each _Section As Page.Section In mSectionList

            For Each _SectionRow As Page.SectionRow In _Section.RowList
                For Each _Word As Page.Word In _SectionRow.WordList

                    BM.SetSquare(Rtn_Bitmap, _Word.X0, _Word.Y0, _Word.X1, _Word.Y1, Color.Pink)

                    For Each _Element As Page.Element In _Word.ElementList
                        BM.SetSquare(Rtn_Bitmap, _Element.X0, _Element.Y0, _Element.X1, _Element.Y1)

                    Next

                Next
            Next
        Next

        Return Rtn_Bitmap

    End Function

    ''' <summary>
    ''' Merges pMergeElement into pElement in place. It computes the union box and copies both
    ''' elements' original bitmaps from mHashTable into a new matrix of the union's size. A
    ''' Character turns the result into a sample, and the pair is stored as a new HashValue whose
    ''' key becomes pElement.HashTableIndex. The counts, box and size are then updated. mHashTable
    ''' must be set and must hold both elements' indices.
    ''' </summary>
    Private Sub MergeElement_Calculate(ByVal pElement As Page.Element, ByVal pMergeElement As Page.Element)


        Dim object_Character As New Character(0, ThinCharacters)
        Dim I_X0 As Integer = pElement.X0
        Dim I_Y0 As Integer = pElement.Y0
        Dim I_X1 As Integer = pElement.X1
        Dim I_Y1 As Integer = pElement.Y1


        If pMergeElement.X0 < I_X0 Then I_X0 = pMergeElement.X0
        If pMergeElement.Y0 < I_Y0 Then I_Y0 = pMergeElement.Y0
        If pMergeElement.X1 > I_X1 Then I_X1 = pMergeElement.X1
        If pMergeElement.Y1 > I_Y1 Then I_Y1 = pMergeElement.Y1

        ' Inclusive size. Example: a union spanning X 10..29 and Y 5..24 gives a 20 by 20 matrix.
        Dim matrix As New Vector(((I_X1 - I_X0) + 1), ((I_Y1 - I_Y0) + 1))

        Dim Hash1 As HashValue = CType(mHashTable.Item(pElement.HashTableIndex), HashValue)
        Dim Hash2 As HashValue = CType(mHashTable.Item(pMergeElement.HashTableIndex), HashValue)

        Dim matrix1 As Vector = Hash1.OriginalMatrix
        Dim matrix2 As Vector = Hash2.OriginalMatrix

        ' Both sources are copied at their offsets inside the union. The second copy only adds set
        ' positions, so the result overlays both shapes.
        MergeElement_CopyVec(matrix, matrix1, I_X0, I_X1, I_Y0, I_Y1, pElement.X0, pElement.X1, pElement.Y0, pElement.Y1)
        MergeElement_CopyVec(matrix, matrix2, I_X0, I_X1, I_Y0, I_Y1, pMergeElement.X0, pMergeElement.X1, pMergeElement.Y0, pMergeElement.Y1)

        object_Character.ProcessSample(matrix)

        Dim NewHash As New HashValue
        NewHash.OriginalMatrix = matrix
        NewHash.SampleMatrix = object_Character.SampleMatrix

        ' The new key is the current entry count, which assumes keys 0 to Count − 1 are already
        ' taken; Hashtable.Add throws if the key already exists. Every merge adds one entry, and
        ' none are removed here.
        Dim HashTableCount As Integer = mHashTable.Count
        mHashTable.Add(HashTableCount, NewHash)

        pElement.HashTableIndex = HashTableCount

        pElement.BlackCountSample = object_Character.BlackCount(NewHash.SampleMatrix)


        ' BlackCount adds the two counts as they were; BlackCountSample was recomputed from the
        ' combined sample.
        pElement.BlackCount = pElement.BlackCount + pMergeElement.BlackCount

        ' The box is updated only after both copies, because the copies use pElement's old bounds
        ' as source offsets.
        pElement.X0 = I_X0
        pElement.Y0 = I_Y0
        pElement.X1 = I_X1
        pElement.Y1 = I_Y1

        pElement.SetSize()

    End Sub

    ''' <summary>
    ''' Copies the set positions of pMatrix2, which covers the source box, into pMatrix, which
    ''' covers the destination box, shifted by the distance between their top-left corners. Example:
    ''' a destination starting at (10,5) and a source at (14,5) give offsets 4 and 0, so source
    ''' position (0,0) lands on (4,0).
    ''' </summary>
    Private Sub MergeElement_CopyVec(ByRef pMatrix As Vector, ByVal pMatrix2 As Vector, ByVal pX0_DestMatrix As Integer, ByVal pX1_DestMatrix As Integer, ByVal pY0_DestMatrix As Integer, ByVal pY1_DestMatrix As Integer, ByVal pX0_SourceMatrix As Integer, ByVal pX1_SourceMatrix As Integer, ByVal pY0_SourceMatrix As Integer, ByVal pY1_SourceMatrix As Integer)

        Dim X_Dest As Integer = Math.Abs(pX0_DestMatrix - pX0_SourceMatrix)
        Dim X_Source As Integer = Math.Abs(pX1_DestMatrix - pX1_SourceMatrix)
        Dim Y_Dest As Integer = Math.Abs(pY0_DestMatrix - pY0_SourceMatrix)
        Dim Y_Source As Integer = Math.Abs(pY1_DestMatrix - pY1_SourceMatrix)
        ' Counts are the inclusive source width and height. Since the destination is the union
        ' box, every shifted position falls inside it.
        Dim X_Count As Integer = Math.Abs((pX1_SourceMatrix - pX0_SourceMatrix) + 1)
        Dim Y_Count As Integer = Math.Abs((pY1_SourceMatrix - pY0_SourceMatrix) + 1)

        For x As Integer = 0 To X_Count - 1
            For y As Integer = 0 To Y_Count - 1
                If pMatrix2.GetIndexPixel(x, y) Then pMatrix.SetIndexPixel(x + X_Dest, y + Y_Dest, True)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Runs CalculateColumnsTop, CalculateColumnsBottom and CalculateColumns_Filter_02 in that
    ''' order, between the column start and end log events.
    ''' </summary>
    Public Function CalculateColumns_Obsolete() As Boolean

        logEvent(MessageType.COLUMN_CALCULATION_START)

        CalculateColumnsTop()
        CalculateColumnsBottom()
        CalculateColumns_Filter_02()


        logEvent(MessageType.COLUMN_CALCULATION_COMPLETE)

        Return True

    End Function


    ''' <summary>
    ''' Within each word, merges into every Position 1 element each live Position 2 element that
    ''' starts below its top and whose horizontal range contains either edge of the Position 1
    ''' element. Absorbed elements are marked Deleted during the scan, removed afterwards, and the
    ''' rest are renumbered by column. Failures are rethrown with ERROR_PAGE_COLUMNS_TOP prefixed.
    ''' </summary>
    Public Function CalculateColumnsTop() As Boolean

        Dim b_Continue As Boolean = False
        Dim b_Success As Boolean = False
        Dim i_Index As Integer
        Dim i_Ticks As Integer
        Dim i_MaxTics As Integer
        Dim _ElementX_Temp As Page.Element


        Try

            For Each _Section As Page.Section In mSectionList
                For Each _SectionRow As Page.SectionRow In _Section.RowList
                    For Each _Word As Page.Word In _SectionRow.WordList
                        For Each _ElementX1 As Page.Element In _Word.ElementList

                            If _ElementX1.Position = 1 Then

                                For Each element2 As Page.Element In _Word.ElementList
                                    If element2.Position = 2 AndAlso _
                                       element2.Status <> Element_Status.Deleted Then

                                        If element2.Y0 > _ElementX1.Y0 OrElse element2.Y0 > _ElementX1.Y1 Then

                                            ' Example: a Position 1 element spanning X 12..18 and
                                            ' a Position 2 element spanning 10..20 match, because
                                            ' X1 18 lies within 10..20.
                                            If (_ElementX1.X1 >= element2.X0 AndAlso _ElementX1.X1 <= element2.X1) OrElse _
                                                (_ElementX1.X0 >= element2.X0 AndAlso _ElementX1.X0 <= element2.X1) Then

                                                '* Merge element2 into _ElementX1
                                                MergeElement_Calculate(_ElementX1, element2)
                                                _ElementX1.MergeStatus = Element_Merge_Status.Merged
                                                ' Only the status changes during the For Each;
                                                ' removing from the list being enumerated would make
                                                ' the enumerator throw.
                                                element2.Status = Element_Status.Deleted

                                            End If
                                        End If

                                    End If

                                Next

                            End If

                        Next
                        ' Compaction. Each step either removes the element at i_Index or moves
                        ' past it, and i_Ticks caps the steps at the starting count, so every
                        ' element is checked once.
                        b_Continue = True
                        i_Index = 0
                        i_Ticks = 0
                        i_MaxTics = _Word.ElementList.Count
                        While b_Continue

                            If (i_Ticks >= i_MaxTics) OrElse (i_Index >= _Word.ElementList.Count) Then Exit While

                            _ElementX_Temp = CType(_Word.ElementList.Item(i_Index), Page.Element)

                            If _ElementX_Temp.Status = Element_Status.Deleted Then
                                _Word.ElementList.RemoveAt(i_Index)
                            Else

                                i_Index = i_Index + 1

                            End If

                            i_Ticks = i_Ticks + 1

                        End While

                        ColumnsReSort(_Word.ElementList)
                    Next

                Next

            Next
            b_Success = True

        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_COLUMNS_TOP + ex.Message)
        End Try

        Return b_Success

    End Function


    ''' <summary>
    ''' Mirror of CalculateColumnsTop: each Position 2 element absorbs live Position 1 elements that
    ''' start above it and whose horizontal range contains either of its edges. Failures are
    ''' rethrown with ERROR_PAGE_COLUMNS_BOTTOM prefixed.
    ''' </summary>
    Public Function CalculateColumnsBottom() As Boolean

        Dim b_Continue As Boolean = False
        Dim b_Success As Boolean = False
        Dim i_Index As Integer
        Dim i_Ticks As Integer
        Dim i_MaxTics As Integer
        Dim _ElementX_Temp As Page.Element


        Try

            For Each _Section As Page.Section In mSectionList
                For Each _SectionRow As Page.SectionRow In _Section.RowList
                    For Each _Word As Page.Word In _SectionRow.WordList
                        For Each _ElementX1 As Page.Element In _Word.ElementList

                            If _ElementX1.Position = 2 Then

                                For Each element2 As Page.Element In _Word.ElementList
                                    If element2.Position = 1 AndAlso _
                                       element2.Status <> Element_Status.Deleted Then

                                        If element2.Y0 < _ElementX1.Y0 OrElse element2.Y1 < _ElementX1.Y0 Then

                                            If (_ElementX1.X1 >= element2.X0 AndAlso _ElementX1.X1 <= element2.X1) OrElse _
                                                (_ElementX1.X0 >= element2.X0 AndAlso _ElementX1.X0 <= element2.X1) Then

                                                '* Merge element2 into _ElementX1
                                                MergeElement_Calculate(_ElementX1, element2)
                                                _ElementX1.MergeStatus = Element_Merge_Status.Merged
                                                element2.Status = Element_Status.Deleted

                                            End If
                                        End If

                                    End If

                                Next

                            End If


                        Next

                        b_Continue = True
                        i_Index = 0
                        i_Ticks = 0
                        i_MaxTics = _Word.ElementList.Count
                        While b_Continue

                            If (i_Ticks >= i_MaxTics) OrElse (i_Index >= _Word.ElementList.Count) Then Exit While

                            _ElementX_Temp = CType(_Word.ElementList.Item(i_Index), Page.Element)

                            If _ElementX_Temp.Status = Element_Status.Deleted Then
                                _Word.ElementList.RemoveAt(i_Index)
                            Else

                                i_Index = i_Index + 1

                            End If

                            i_Ticks = i_Ticks + 1

                        End While

                        ColumnsReSort(_Word.ElementList)
                    Next

                Next

            Next
            b_Success = True
        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_COLUMNS_BOTTOM + ex.Message)

        End Try

        Return b_Success

    End Function


    ''' <summary>
    ''' Same zone flagging as CalculateColumns_Filter_01, with its own error prefix.
    ''' </summary>
    Private Sub CalculateColumns_Filter_02()

        Dim b_Continue As Boolean = False

        Try

            For Each _Section As Page.Section In mSectionList
                For Each _SectionRow As Page.SectionRow In _Section.RowList
                    For Each _Word As Page.Word In _SectionRow.WordList

                        For Each _ElementX As Page.ElementX In _Word.ElementList

                            If _ElementX.Y0 <= _Word.TopMargin Then
                                _ElementX.ZoneA = True
                            End If
                            If _ElementX.Y1 >= _Word.BottomMargin Then
                                _ElementX.ZoneC = True
                            End If

                        Next

                    Next
                Next

            Next
        Catch ex As Exception
            Throw New OCR_Exception(ERROR_PAGE_COLUMNS_FILTER02 + ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Sets the print order. ColumnFormat orders sections left to right within each band, then
    ''' orders the rows inside each section. RowFormat first gathers all rows into one section
    ''' ordered by top edge, then orders them the same way. Any other value changes nothing. Either
    ''' way, the lists end up sorted by PrintOrder.
    ''' </summary>
    Public Sub SetPrint(ByVal pFormatType As FormatType)

        If pFormatType = FormatType.ColumnFormat Then

            Call SectionPrintOrderRow()
            ColumnPrintOrderSort()

        ElseIf pFormatType = FormatType.RowFormat Then

            Call PageListPrintOrderRow()
            ColumnPrintOrderSort()

        End If

    End Sub

    ''' <summary>
    ''' Collects every row of every section, in current order, into mPageList.RowList, renumbering
    ''' the rows 0, 1, 2 and so on and clearing PrintOrder and status. It then replaces all sections
    ''' with one Section(0) holding the rows sorted by SectionRowSort's Y0 order.
    ''' </summary>
    Private Sub PageListPrintOrderRow()

        Dim i_PrintOrder As Integer = 0
        Dim m_Section As Page.Section

        mPageList.RowList.Clear()
        For Each _Section As Page.Section In mSectionList

            For Each _SectionRow As Page.SectionRow In _Section.RowList
                _SectionRow.PrintOrder = -1
                ' Resetting to Normal makes rows printed by an earlier SetPrint eligible again for
                ' ColumnPrintOrderColumn, which skips Printed rows.
                _SectionRow.Status = Page.SectionRow.Row_Status.Normal
                ' Numbers must be unique across the whole page, because ColumnPrintOrder_FindNext
                ' tells rows apart by RowNumber.
                _SectionRow.RowNumber = i_PrintOrder
                mPageList.RowList.Add(_SectionRow)
                i_PrintOrder = i_PrintOrder + 1
            Next

        Next

        ' The original sections are discarded. The single new section holds its own copy
        ' of mPageList.RowList.
        mSectionList.Clear()

        m_Section = New Page.Section(0)
        mSectionList.Add(m_Section)

        mPageList.RowList.Sort(New SectionRowSort(SectionRowSort.SortOrder.Y0))
        m_Section.RowList = New ArrayList(mPageList.RowList)


    End Sub

    Private Sub PageListPrintOrderColumn()

        Dim _Row, _Row_High As Page.SectionRow
        Dim i_PrintOrder As Integer = 0
        Dim m_Section As Page.Section


        mPageList.RowList.Sort(New SectionRowSort(SectionRowSort.SortOrder.Y0))

        For Each _Row1 As Page.SectionRow In mPageList.RowList
            _Row = _Row1
            For Each _Row2 As Page.SectionRow In mPageList.RowList

                If _Row.PrintOrder < 0 AndAlso _Row2.PrintOrder < 0 AndAlso (_Row IsNot _Row2) Then

                    If _Row.Y1 >= _Row2.Y0 AndAlso _Row.Y0 <= _Row2.Y1 AndAlso _
                       _Row2.X0 < _Row.X0 Then

                        _Row = _Row2

                    End If

                End If

            Next

            If _Row Is _Row1 Then

                For Each _Row2 As Page.SectionRow In mPageList.RowList

                    If _Row.PrintOrder < 0 AndAlso _Row2.PrintOrder < 0 AndAlso (_Row IsNot _Row2) Then

                        If _Row2.Y0 < _Row.Y0 AndAlso _Row2.X0 < _Row.X0 Then

                            _Row = _Row2
                        End If

                    End If

                Next


            End If

            _Row.PrintOrder = i_PrintOrder
            i_PrintOrder = i_PrintOrder + 1
        Next

        mSectionList.Clear()

        m_Section = New Page.Section(0)
        mSectionList.Add(m_Section)
        m_Section.RowList = mPageList.RowList
        m_Section.RowList.Sort(New SectionRowSort(SectionRowSort.SortOrder.PrintOrder))


    End Sub

    ''' <summary>
    ''' Orders sections for column output. Each iteration takes the highest unprinted section, lets
    ''' SectionPrintOrder_FindNext move to a section left of it in the same band, marks that section
    ''' Printed with the next PrintOrder, and repeats; the list is then sorted by PrintOrder.
    ''' Example: A at X 300..500, Y 10..50 and B at X 0..200, Y 20..80. A is highest, but B overlaps
    ''' it vertically and lies wholly to its left, so B gets 0 and A gets 1.
    ''' </summary>
    Private Sub SectionPrintOrderRow()

        Dim _Section As Page.Section
        Dim _Section_Next As Page.Section
        Dim i_Counter As Integer = 0
        Dim i_Start As Integer = mSectionList.Count
        Dim i_Iteration As Integer = 0
        Dim b_Set As Boolean = True
        Dim i_Order As Integer = 0


        If mSectionList.Count = 0 Then Exit Sub

        _Section = New Page.Section(-1)

        ' Each iteration with b_Set True marks exactly one unprinted section, so count plus one
        ' iterations print them all and the last iteration finds none. Sections already Printed by
        ' an earlier call are skipped and keep their old PrintOrder.
        While b_Set AndAlso i_Iteration <= i_Start


            _Section_Next = SectionPrintOrder_GetFirst(b_Set)

            If b_Set Then

                _Section_Next = SectionPrintOrder_FindNext(_Section_Next)
                _Section_Next.Status = Page.Section.Section_Status.Printed
                _Section_Next.PrintOrder = i_Order
                i_Order += 1

            End If

            i_Iteration += 1

        End While

        mSectionList.Sort(New SectionSort(SectionSort.SortOrder.PrintOrder))

    End Sub

    ''' <summary>
    ''' Returns the unprinted section with the smallest top edge and sets pValueSet; sec_X0 holds
    ''' the best top so far and sec_Y0 its bottom. On equal tops the section with the larger bottom
    ''' is kept; on fully equal spans the later one wins. When nothing is unprinted, it returns a
    ''' new Section(-1) and pValueSet stays False. Example: A (Y 50..90) followed by B (Y 50..70)
    ''' keeps A.
    ''' </summary>
    Private Function SectionPrintOrder_GetFirst(ByRef pValueSet As Boolean) As Page.Section

        Dim _Section_Next As New Page.Section(-1)

        Dim sec_X0 As Integer = -1
        Dim sec_Y0 As Integer = -1

        pValueSet = False

        For Each _Section As Page.Section In mSectionList
            If _Section.Status = Page.Section.Section_Status.Printed Then
                'Do nothing

            Else
                If sec_X0 < 0 OrElse sec_X0 >= _Section.Y0 Then
                    If (sec_X0 = _Section.Y0) AndAlso sec_Y0 > _Section.Y1 Then
                        'Do nothing
                    Else
                        sec_X0 = _Section.Y0
                        sec_Y0 = _Section.Y1
                        _Section_Next = _Section
                        pValueSet = True
                    End If

                End If
            End If

        Next

        Return _Section_Next

    End Function

    ''' <summary>
    ''' Walks left from pSection. Each pass looks for unprinted sections that overlap the current
    ''' one vertically and end before its left edge, and moves to one whose top is higher than the
    ''' last pick's top (any top for the first move). Passes repeat while a move happens. Each move
    ''' goes to a section lying wholly further left, so the walk always ends.
    ''' </summary>
    Private Function SectionPrintOrder_FindNext(ByVal pSection As Page.Section) As Page.Section


        Dim _Section_Next As Page.Section = pSection

        Dim sec2_X0 As Integer = -1
        Dim sec2_Y0 As Integer = -1
        Dim b_Match As Boolean = False
        Dim b_Continue As Boolean = True
        Dim section2 As Page.Section

        While b_Continue

            b_Continue = False

            For Each section As Page.Section In mSectionList

                If section.Status <> Page.Section.Section_Status.Printed Then

                    If section.SectionNumber <> _Section_Next.SectionNumber AndAlso _
                        section.Y0 <= _Section_Next.Y1 AndAlso _
                        section.Y1 >= _Section_Next.Y0 AndAlso _
                        section.X1 < _Section_Next.X0 Then

                        ' sec2_X0 holds the top of the last pick and is not reset between passes,
                        ' so each later move needs a strictly higher top.
                        If sec2_X0 < 0 OrElse sec2_X0 > section.Y0 Then

                            _Section_Next = section
                            sec2_X0 = _Section_Next.Y0
                            sec2_Y0 = _Section_Next.Y1

                            b_Continue = True

                        End If

                    End If
                End If

            Next

        End While


        Return _Section_Next

    End Function

    ''' <summary>
    ''' For each section, orders its rows, then sorts RowList by the resulting PrintOrder.
    ''' </summary>
    Private Sub ColumnPrintOrderSort()

        For Each _Section As Page.Section In mSectionList
            ColumnPrintOrderColumn(_Section)
            _Section.RowList.Sort(New SectionRowSort(SectionRowSort.SortOrder.PrintOrder))
        Next


    End Sub

    ''' <summary>
    ''' Same scheme as SectionPrintOrderRow, applied to one section's rows: take the highest
    ''' unprinted row, move left within its band, and mark the result Printed with the next number.
    ''' Count plus one iterations cover all rows.
    ''' </summary>
    Private Sub ColumnPrintOrderColumn(ByVal pSection As Page.Section)

        Dim _Row_Next As New Page.SectionRow(-1)
        Dim i_Counter As Integer = 0
        Dim i_Start As Integer = pSection.RowList.Count
        Dim i_Iteration As Integer = 0
        Dim b_Set As Boolean = True
        Dim i_Order As Integer = 0

        If pSection.RowList.Count = 0 Then Exit Sub

        While b_Set AndAlso i_Iteration <= i_Start

            _Row_Next = ColumnPrintOrder_GetFirst(pSection, b_Set)

            If b_Set Then

                _Row_Next = ColumnPrintOrder_FindNext(pSection, _Row_Next)
                _Row_Next.Status = Page.SectionRow.Row_Status.Printed
                _Row_Next.PrintOrder = i_Order
                i_Order += 1

            End If


            i_Iteration += 1

        End While


    End Sub


    ''' <summary>
    ''' Returns the unprinted row with the smallest top edge; because the test is strict, the first
    ''' row in list order wins on equal tops. When every row is printed, a new SectionRow(-1) is
    ''' returned and pValueSet stays False.
    ''' </summary>
    Private Function ColumnPrintOrder_GetFirst(ByVal pSection As Page.Section, ByRef pValueSet As Boolean) As Page.SectionRow

        Dim _Row_Next As New Page.SectionRow(-1)
        Dim sec_X0 As Integer = -1
        Dim sec_Y0 As Integer = -1

        pValueSet = False

        For Each _Row As Page.SectionRow In pSection.RowList

            If _Row.Status = Page.SectionRow.Row_Status.Printed Then

            Else

                If sec_X0 < 0 OrElse sec_X0 > _Row.Y0 Then

                    sec_X0 = _Row.Y0
                    sec_Y0 = _Row.Y1

                    _Row_Next = _Row
                    pValueSet = True

                End If

            End If

        Next


        Return _Row_Next

    End Function


    ''' <summary>
    ''' A single pass over the rows. It moves to any unprinted row that overlaps the current pick
    ''' vertically and starts further left, comparing each later row against the latest pick.
    ''' Example: from a row at X0 300, rows at X0 100 and then X0 0, each overlapping the previous
    ''' pick, lead to the X0 0 row.
    ''' </summary>
    Private Function ColumnPrintOrder_FindNext(ByVal pSection As Page.Section, ByVal pSectionRow As Page.SectionRow) As Page.SectionRow

        Dim _Row_Next As Page.SectionRow = pSectionRow

        For Each _Row As Page.SectionRow In pSection.RowList
            If _Row.Status <> Page.SectionRow.Row_Status.Printed AndAlso _
                _Row.RowNumber <> _Row_Next.RowNumber AndAlso _
                _Row.Y0 <= _Row_Next.Y1 AndAlso _
                _Row.Y1 >= _Row_Next.Y0 AndAlso _
                _Row.X0 < _Row_Next.X0 Then

                _Row_Next = _Row

            End If

        Next

        Return _Row_Next

    End Function

    Private Sub PrintOrderForSections()

        Console.WriteLine("Page Sorted by Print Order - Sections")

        For Each _Section As Page.Section In mSectionList
            Console.WriteLine(_Section.PrintOrder.ToString() & ":" & _Section.SectionNumber & ": (" & (_Section.X0).ToString("D5") & "," & (_Section.Y0).ToString("D5") & " [" & (_Section.X1).ToString("D5") & "," & (_Section.Y1).ToString("D5") & ") ")
        Next
        Console.WriteLine(" ")

    End Sub

    Private Sub PrintOrderForSectionRows(ByVal pSection As Page.Section)

        Console.WriteLine("Page Sorted by Print Order - Section Rows")

        For Each _Row As Page.SectionRow In pSection.RowList
            Console.WriteLine(_Row.PrintOrder.ToString() & ":" & _Row.RowNumber & ": (" & (_Row.X0).ToString("D5") & "," & (_Row.Y0).ToString("D5") & " [" & (_Row.X1).ToString("D5") & "," & (_Row.Y1).ToString("D5") & ") ")
        Next
        Console.WriteLine(" ")

    End Sub

#End Region

    ''' <summary>
    ''' Rounds half away from zero by adding or subtracting 0.5 and letting Decimal.ToInt32
    ''' truncate. Examples: 4.2 gives 4, 3.5 gives 4, −3.5 gives −4 and 0 gives 0.
    ''' </summary>
    Private Function RoundValue(ByVal pValue As Decimal) As Decimal

        Return If(pValue > 0D, Decimal.ToInt32(pValue + 0.5D), Decimal.ToInt32(pValue - 0.5D))

    End Function

    ''' <summary>
    ''' Counts sections, rows, words and word elements. ColumnCount counts the word element lists as
    ''' they stand, so after CalculateColumns each merged element counts once.
    ''' </summary>
    Public Sub CalculateCounts()

        SectionCount = 0
        RowCount = 0
        WordCount = 0
        ColumnCount = 0

        For Each _Section As Page.Section In SectionList
            SectionCount += 1
            For Each _SectionRow As Page.SectionRow In _Section.RowList
                RowCount += 1
                For Each _Word As Page.Word In _SectionRow.WordList
                    WordCount += 1
                    For Each _ElementX As Page.ElementX In _Word.ElementList
                        ColumnCount += 1
                    Next
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same half-away-from-zero rounding as RoundValue.
    ''' </summary>
    Private Function GetNumber(ByVal pValue As Decimal) As Decimal

        Return If(pValue > 0D, Decimal.ToInt32(pValue + 0.5D), Decimal.ToInt32(pValue - 0.5D))

    End Function

    ''' <summary>
    ''' Works on a 100-slot gap histogram. PRINT writes every slot to the console, INITIALIZE zeroes
    ''' all slots, and GET returns a word-break threshold; the other modes return 0. GET finds the
    ''' most frequent gap and doubles it; if no gap occurs at or beyond that point, the result is
    ''' 99. Otherwise the threshold is the mean of the distinct gap widths present plus 2, moved up
    ''' to the next empty slot when that slot is under 4 away and still below the doubled peak.
    ''' </summary>
    Private Function SpaceArray(ByVal pMode As String, ByRef pArray As Integer()) As Integer

        Dim index As Integer = 0
        Dim i_Count As Integer = 0

        If pMode = "PRINT" Then
            Console.WriteLine(" ")
            i_Count = 0
            While i_Count < 100
                Console.WriteLine(pArray(i_Count).ToString)
                i_Count += 1
            End While
        End If

        If pMode = "INITIALIZE" Then
            i_Count = 0

            While i_Count < 100
                pArray(i_Count) = 0
                i_Count += 1
            End While

        End If


        If pMode = "GET" Then


            Dim i_Max As Integer = 0
            Dim i_FirstMax As Integer = 0
            i_Count = 99

            ' The scan runs downward with >=, so on equal counts the smaller gap wins; an all-zero
            ' histogram yields 0.
            While i_Count >= 0


                If pArray(i_Count) >= i_Max Then
                    i_Max = pArray(i_Count)
                    i_FirstMax = i_Count
                End If
                i_Count = i_Count - 1
            End While

            ' Example: counts of 5 at gap 3, 2 at gap 4, and 1 each at gaps 12 and 14. The peak
            ' gap is 3, doubled to 6, and gap 12 is found beyond it.
            i_FirstMax = 2 * i_FirstMax

            Dim b_Match As Boolean = False
            i_Count = i_FirstMax

            While i_Count < 100
                If pArray(i_Count) > 0 Then

                    b_Match = True
                    Exit While

                End If

                i_Count += 1
            End While

            ' No wide gaps were found. Returning 99 means no element starts a new word, because
            ' gaps above 99 are stored as 99.
            If Not b_Match Then Return 99

            Dim i_Counter As Integer = 0
            Dim i_Sum As Integer = 0

            i_Count = 0

            ' Averages the distinct widths present, not weighted by how often they occur; slot 99
            ' is left out. In the example, widths 3, 4, 12 and 14 sum to 33, and 33 \ 4 + 2 gives
            ' 10.
            While i_Count < 99

                If pArray(i_Count) > 0 Then
                    i_Counter += 1
                    i_Sum = i_Sum + i_Count
                End If


                i_Count += 1
            End While

            Dim i_Mean As Integer = 0


            If i_Counter > 0 Then

                i_Mean = Convert.ToInt32(GetNumber(CDec(i_Sum \ i_Counter + 2)))

                i_Count = i_Mean

                ' The threshold moves only while below the doubled peak. In the example, 10 is not
                ' below 6, so the loop does not run and 10 is returned; the gaps of 12 and 14 then
                ' start new words.
                While i_Count < i_FirstMax

                    If pArray(i_Count) = 0 Then
                        Exit While
                    End If

                    i_Count += 1
                End While

                If i_Count - i_Mean < 4 Then
                    i_Mean = i_Count
                End If

            End If
            index = i_Mean


        End If

        Return index

    End Function

    ''' <summary>
    ''' Writes the message with the time in MESSAGE_TIME format, only when SetDebug has turned
    ''' debugging on.
    ''' </summary>
    Private Sub logEvent(ByVal pMessage As String)

        If mDebug = True Then
            Dim CurrentTime As DateTime = DateTime.Now
            Console.WriteLine(pMessage + ": " + CurrentTime.ToString(MESSAGE_TIME))
        End If

    End Sub

#Region " ToString "
    ''' <summary>
    ''' Builds the page text in the chosen layout; any value other than ColumnFormat uses the row
    ''' layout. In the result, a single space directly before a colon is removed.
    ''' </summary>
    Public Function ToString(ByVal pFormatType As FormatType) As [String]

        Dim s_String As [String] = ""

        If pFormatType = FormatType.ColumnFormat Then
            s_String = ToStringColumn()
        Else
            s_String = ToStringRow()
        End If

        s_String = ToString_Replace(s_String)


        Return s_String

    End Function
    Private Function ToString_Replace(ByVal pString As [String]) As [String]
        Dim ReturnString As [String] = pString
        ReturnString = ReturnString.Replace(" :", ":")
        Return ReturnString
    End Function
    ''' <summary>
    ''' Builds the text section by section. Each word is the characters of its elements' CodeValue,
    ''' skipping values of 0 or less, and words are joined by single spaces. A row stays on the
    ''' previous row's line when the previous row lies wholly to its left and overlaps it
    ''' vertically; otherwise it starts a new line. Sections end with CR LF. WordValue and RowValue
    ''' are stored along the way.
    ''' </summary>
    Public Function ToStringColumn() As [String]
        Dim ReturnString As [String] = ""
        Dim srcWord As String = ""
        Dim srcLine As String = ""
        Dim srcBlock As String = ""
        Dim srcIndent As String = ""
        Dim _Row As New Page.SectionRow(-1)


        For Each _Section As Page.Section In SectionList
            srcIndent = ""

            For Each _Row1 As Page.SectionRow In _Section.RowList
                srcBlock = ""
                For Each _Word As Page.Word In _Row1.WordList
                    srcWord = ""
                    For Each _ElementX As Page.ElementX In _Word.ElementList

                        If _ElementX.CodeValue > 0 Then
                            srcWord += (Convert.ToChar(_ElementX.CodeValue)).ToString
                        End If
                    Next

                    _Word.WordValue = srcWord.Trim()
                    srcBlock = srcBlock + " " + srcWord.Trim()

                Next
                ' _Row is the previous row and carries over from the last section into the next.
                ' The separator this adds before a section's first row is dropped by the Trim when
                ' the section text is appended.
                If _Row.RowNumber >= 0 Then

                    If _Row.X1 < _Row1.X0 AndAlso _Row.Y1 >= _Row1.Y0 AndAlso _
                        _Row.Y0 <= _Row1.Y1 Then

                        srcIndent = srcIndent + " "

                    Else
                        srcIndent = srcIndent + vbLf

                    End If

                End If
                _Row = _Row1
                _Row.RowValue = srcBlock.Trim()

                srcIndent = srcIndent + srcBlock.Trim()
            Next
            ReturnString = ReturnString + srcIndent.Trim() + Chr(13) + Chr(10)
        Next
        ReturnString = ReturnString.Trim()
        Return ReturnString
    End Function
    ''' <summary>
    ''' Like ToStringColumn, except that vertically overlapping rows share a line wherever they lie,
    ''' and rows far apart get an extra blank line.
    ''' </summary>
    Public Function ToStringRow() As [String]
        Dim ReturnString As [String] = ""
        Dim srcWord As String = ""
        Dim srcLine As String = ""
        Dim srcBlock As String = ""
        Dim srcIndent As String = ""
        Dim _Row As New Page.SectionRow(-1)
        Dim i_Distance As Integer = 0


        For Each _Section As Page.Section In SectionList
            srcIndent = ""

            For Each _Row1 As Page.SectionRow In _Section.RowList
                srcBlock = ""
                For Each _Word As Page.Word In _Row1.WordList
                    srcWord = ""
                    For Each _ElementX As Page.ElementX In _Word.ElementList

                        If _ElementX.CodeValue > 0 Then
                            srcWord += (Convert.ToChar(_ElementX.CodeValue)).ToString
                        End If
                    Next

                    _Word.WordValue = srcWord.Trim()
                    srcBlock = srcBlock + " " + srcWord.Trim()

                Next
                If _Row.RowNumber >= 0 Then

                    If _Row.Y1 >= _Row1.Y0 AndAlso _
                        _Row.Y0 <= _Row1.Y1 Then

                        srcIndent = srcIndent + " "

                    Else
                        srcIndent = srcIndent + vbLf
                        i_Distance = _Row1.Y0 - _Row.Y1

                        ' Adds a blank line when the vertical gap exceeds 1.5 times either row's
                        ' height. Example: a previous row ending at 100 with height 20 and a next
                        ' row starting at 140 give a gap of 40 > 30, so a blank line follows.
                        If i_Distance > (_Row.Height * 1.5) OrElse _
                            i_Distance > (_Row1.Height * 1.5) Then

                            srcIndent = srcIndent + vbLf

                        End If


                    End If

                End If
                _Row = _Row1
                _Row.RowValue = srcBlock.Trim()

                srcIndent = srcIndent + srcBlock.Trim()
            Next
            ReturnString = ReturnString + srcIndent.Trim() + Chr(13) + Chr(10)
        Next
        ReturnString = ReturnString.Trim()
        Return ReturnString
    End Function

#End Region

#Region " Set/Get/Test "

    ''' <summary>
    ''' Turns logEvent output on or off.
    ''' </summary>
    Public WriteOnly Property SetDebug() As Boolean
        Set(ByVal Value As Boolean)
            mDebug = Value
        End Set
    End Property

    ''' <summary>
    ''' Bitmap table read and extended by MergeElement_Calculate; it must be set before
    ''' CalculateColumns.
    ''' </summary>
    Public Property HashList() As Collections.Hashtable
        Get
            Return mHashTable
        End Get
        Set(ByVal Value As Collections.Hashtable)
            mHashTable = Value
        End Set
    End Property

    Public Property SectionList() As ArrayList
        Get
            Return mSectionList
        End Get
        Set(ByVal Value As ArrayList)
            mSectionList = Value
        End Set
    End Property

    ''' <summary>
    ''' Input list for CalculateSections, which empties it.
    ''' </summary>
    Public Property ElementList() As ArrayList
        Get
            Return mElementList
        End Get
        Set(ByVal Value As ArrayList)
            mElementList = Value
        End Set
    End Property

    Public Property SectionHorizontalSpace() As Double
        Get
            Return mSectionHorizontalSpace
        End Get
        Set(ByVal Value As Double)
            mSectionHorizontalSpace = Value
        End Set
    End Property

    Public Property SectionVerticalSpace() As Double
        Get
            Return mSectionVerticalSpace
        End Get
        Set(ByVal Value As Double)
            mSectionVerticalSpace = Value
        End Set
    End Property

    Public Property ThinCharacters() As Boolean
        Get
            Return mThinCharacters
        End Get
        Set(ByVal Value As Boolean)
            mThinCharacters = Value
        End Set
    End Property

#End Region

End Class
