Partial Public NotInheritable Class Characteristics
    Private Const SELDENOR_IS_GREAT As Boolean = True
    ''' <summary>
    ''' Cell values in CharacterList after GetHoles: 0 blank, 1 ink, 2 to 5 blank areas reaching an
    ''' edge, 6 and 7 the first two enclosed holes.
    ''' </summary>
    Public Const HOLE_BLANK As Byte = 0
    Public Const HOLE_FILLED As Byte = 1
    Public Const HOLE_TOP As Byte = 2
    Public Const HOLE_RIGHT As Byte = 3
    Public Const HOLE_BOTTOM As Byte = 4
    Public Const HOLE_LEFT As Byte = 5
    Public Const HOLE_ONE As Byte = 6
    Public Const HOLE_TWO As Byte = 7
    Public Const FILL_ERASE As Byte = 253
    Private mMatrix As Vector
    'Holes (Upper, Right, Lower, Left)  Filled (1), Blank (0) 
    Public HoleCount As Integer
    Public HoleTop, HoleMiddle, HoleBottom As Boolean
    Public Hole1 As HoleItem
    Public Hole2 As HoleItem
    'Stem Specifics
    Public Stem As StemItem
    Private mStemVariance As Integer
    Private Holes As System.Collections.ArrayList
    Public Width As Integer, Height As Integer
    Private Length As Integer
    Private mCharacterList() As Byte
    Private mCharacterListLength As Integer
    Private mProcessList As System.Collections.ArrayList
    Private mMiddle, mTopThird, mBottomThird As Integer
#Region " Oriented Methods "
    ''' <summary>
    ''' Resets the coordinates to reflect,
    ''' the orientation of the glyph.
    ''' By default all CheckPoint
    ''' definitions assume the orientation
    ''' is such that the top of the glyph
    ''' is at the top of the page.
    ''' When the orientation is other than
    ''' at 0 degrees then all input
    ''' coordinates are reset to the
    ''' currently oriented position.
    ''' </summary>
    ''' <param name="pOrientation">The orientation in degrees [ 0, 90, 180, 270 ]</param>
    ''' <param name="pX0">The x coordinate of the initial position.</param>
    ''' <param name="pY0">The y coordinate of the initial position.</param>
    ''' <param name="pX1">The x coordinate of the final position.</param>
    ''' <param name="pY1">The y coordinate of the final position.</param>
    Public Sub ResetCoordinateOriented(ByVal pOrientation As Integer, ByVal pMirror As Boolean, _
    ByRef pX0 As Integer, ByRef pY0 As Integer, ByRef pX1 As Integer, ByRef pY1 As Integer)
        ' Both corners are mapped first, then the pair is ordered. On return (pX0, pY0) is the
        ' top-left and (pX1, pY1) the bottom-right in page coordinates. Example with Width 10,
        ' Height 20, at 180: (1,2)-(3,5) maps to (8,17)-(6,14) and leaves as (6,14)-(8,17).
        GetCoordinateOriented(pOrientation, pMirror, pX0, pY0)
        GetCoordinateOriented(pOrientation, pMirror, pX1, pY1)
        SwapWidthHeight(pOrientation, pX0, pY0, pX1, pY1)
        ' Reset the corners
        Dim tmp As Integer = pX0
        If (pX0 > pX1) Then
            pX0 = pX1
            pX1 = tmp
        End If
        tmp = pY0
        If (pY0 > pY1) Then
            pY0 = pY1
            pY1 = tmp
        End If
    End Sub
    Private Function SwapWidthHeight(ByVal pOrientation As Integer,
    ByRef pX0 As Integer, ByRef pY0 As Integer,
    ByRef pX1 As Integer, ByRef pY1 As Integer) As Boolean
        ' Exchanges the two points for 180 and 270. The result is always True.
        If (pOrientation = 180) OrElse (pOrientation = 270) Then
            Dim tempx0 As Integer = pX1
            Dim tempy0 As Integer = pY1
            Dim tempx1 As Integer = pX0
            Dim tempy1 As Integer = pY0
            pX0 = tempx0
            pY0 = tempy0
            pX1 = tempx1
            pY1 = tempy1
        End If
        Return True
    End Function
    ''' <summary>
    ''' Sets the incoming parameters (width,height) to 
    ''' correspond to the stat's  orientation.
    ''' </summary>
    ''' <param name="pOrientation">The orientation. [0, 90, 180, 270]</param>
    ''' <param name="pWidth">The width. Passed by reference.</param>
    ''' <param name="pHeight">The height. Passed by reference.</param>
    ''' <returns>Boolean. True if successful.</returns>
    Public Function SetWidthHeightOriented(ByVal pOrientation As Integer, _
    ByRef pWidth As Integer, ByRef pHeight As Integer) As Boolean
        ' For 90 and 270 the oriented frame is the page turned on its side, so the oriented width
        ' is the page Height. Always returns True.
        If (pOrientation = 90) OrElse (pOrientation = 270) Then
            Dim tempw As Integer = Height
            pHeight = Width
            pWidth = tempw
        Else
            pHeight = Height
            pWidth = Width
        End If
        Return True
    End Function
    ''' <summary>
    ''' Gets the index of a pixel based upon the
    ''' orientation of the stat. Only 0, 90, 180, 270 
    ''' are supported so that the matix can be iterated
    ''' linearly.
    ''' </summary>
    ''' <param name="pOrientation">The pOrientation.</param>
    ''' <param name="x">The x.</param>
    ''' <param name="y">The y.</param>
    ''' <returns>Boolean. True if successful.</returns>
    Public Function GetIndexPixelOriented(ByVal pOrientation As Integer, _
    ByVal pMirror As Boolean, ByVal x As Integer, ByVal y As Integer) As Boolean
        ' x and y are ByVal, so the caller's coordinates stay unchanged.
        GetCoordinateOriented(pOrientation, pMirror, x, y)
        Return mMatrix.GetIndexPixel(x, y)
    End Function
    ''' <summary>
    ''' Resets the coordinates to reflect,
    ''' the orientation of the glyph.
    ''' By default all CheckPoint
    ''' definitions assume the orientation
    ''' is such that the top of the glyph
    ''' is at the top of the page.
    ''' When the orientation is other than
    ''' at 0 degrees then all input
    ''' coordinates are reset to the
    ''' currently oriented position.
    ''' This uses the current instanciated
    ''' matrix. Thus no parameter for the matrix
    ''' is required.
    ''' </summary>
    ''' <param name="pOrientation">The orientation in degrees [ 0, 90, 180, 270 ]</param>
    ''' <param name="pMirror">Mirrored or not.</param>
    ''' <param name="pX">The x coordinate of the initial position.</param>
    ''' <param name="pY">The y coordinate of the initial position.</param>
    Public Sub GetCoordinateOriented(ByVal pOrientation As Integer, _
    ByVal pMirror As Boolean, ByRef pX As Integer, ByRef pY As Integer)
        Dim t As Integer = 0
        ' Worked example with Width 10, Height 20: at 180, (2,3) becomes (7,16), and mirroring
        ' then gives (2,16). The 90 and 270 branches swap the axes, so oriented x runs over the
        ' page height and oriented y over the page width.
        If (pOrientation = 90) Then
            t = pX
            pX = pY
            pY = t
            pY = Height - pY - 1
        End If
        If (pOrientation = 180) Then
            pX = Width - pX - 1
            pY = Height - pY - 1
        End If
        If (pOrientation = 270) Then
            t = pX
            pX = pY
            pY = t
            pX = Width - pX - 1
        End If
        If (pMirror) Then
            pX = Width - pX - 1
        End If
    End Sub
#End Region
#Region " Line Reductions "
    ''' <summary>
    ''' Counts runs of ink in each row, where each blank-to-ink step starts one, and returns the
    ''' largest count over all rows. An empty glyph gives 0. Example: a row reading ink, blank, ink,
    ''' ink, blank, ink counts 3.
    ''' </summary>
    Public Function GetHorizontalBreaks() As Integer
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim status As Boolean = False
        Dim oldstatus As Boolean = False
        Dim cnt As Integer = 0
        Dim maxcount As Integer = 0
        For y = 0 To Height - 1
            oldstatus = False
            cnt = 0
            For x = 0 To Width - 1
                status = mMatrix.GetIndexPixel(x, y)
                If (oldstatus = False) AndAlso (status = True) Then
                    oldstatus = True
                    cnt = cnt + 1
                ElseIf (oldstatus = True) AndAlso (status = False) Then
                    oldstatus = False
                End If
            Next x
            If (cnt > maxcount) Then
                maxcount = cnt
            End If
        Next y

        Return maxcount
    End Function

    ''' <summary>
    ''' Same run count, taken per column.
    ''' </summary>
    Public Function GetVerticalBreaks() As Integer
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim status As Boolean = False
        Dim oldstatus As Boolean = False
        Dim cnt As Integer = 0
        Dim maxcount As Integer = 0
        For x = 0 To Width - 1
            oldstatus = False
            cnt = 0
            For y = 0 To Height - 1
                status = mMatrix.GetIndexPixel(x, y)
                If (oldstatus = False) AndAlso (status = True) Then
                    oldstatus = True
                    cnt = cnt + 1
                ElseIf (oldstatus = True) AndAlso (status = False) Then
                    oldstatus = False
                End If
            Next y
            If (cnt > maxcount) Then
                maxcount = cnt
            End If
        Next x

        Return maxcount
    End Function
#End Region
#Region "Line Line Check"
    ''' <summary>
    ''' Checks vertically at the one thrid of the 
    ''' character space, for the appearance of a long
    ''' horizontal line. Additionally, it checks the 
    ''' overall weidth to height ratio for at least
    ''' twice as wide as tall.
    ''' </summary>
    ''' <returns></returns>
    Public Function CheckHorizontalLine() As Boolean
        ' A zero Height makes the Decimal division throw. Example: Width 30, Height 12 gives ratio
        ' 2.5. One third rounds 3.96 to 4, so at least 4 rows must be fully inked.
        Dim ratio As Decimal = RoundZero(CDec(Width)) / RoundZero(CDec(Height))
        If (ratio < 2.0D) Then Return False
        Dim numberonethirdheight As Integer = CInt(RoundZero(0.33D * Height))
        Dim count As Integer = GetMaxForeground()
        If (count < numberonethirdheight) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Counts the rows in which every pixel is set.
    ''' </summary>
    ''' <returns></returns>
    Private Function GetMaxForeground() As Integer
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim count As Integer = 0
        Dim rowcount As Integer = 0
        Dim status As Boolean = False
        For y = 0 To Height - 1
            rowcount = 0
            For x = 0 To Width - 1
                status = mMatrix.GetIndexPixel(x, y)
                If (status) Then
                    rowcount += 1
                End If
            Next x
            ' A row counts only when every pixel across the full Width is ink; one gap drops the
            ' whole row.
            If (rowcount = Width) Then
                count += 1
            End If
        Next y
        Return count
    End Function

#End Region
#Region "Bands"
    ''' <summary>
    ''' Determines if there is a full width hotizontal 
    ''' band (stroke)  at the top of the character.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function BreakTopRight(ByVal pMargin As Decimal, ByVal pTruncate As Decimal) As Boolean
        ' Orientation 0 unmirrored reads the top rows and counts the blank run from the right
        ' edge. The mirror in BreakTopLeft makes it count from the left edge.
        Dim results As Boolean = BreakStem(0, False, pMargin, pTruncate)
        Return results
    End Function
    Public Function BreakTopLeft(ByVal pMargin As Decimal, ByVal pTruncate As Decimal) As Boolean
        Dim results As Boolean = BreakStem2(0, True, pMargin, pTruncate)
        Return results
    End Function
    ''' <summary>
    ''' Determines if there is a full width hotizontal 
    ''' band (stroke)  at the bottom of the character.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function BreakBottomRight(ByVal pMargin As Decimal, ByVal pTruncate As Decimal) As Boolean
        ' 180 mirrored reads the bottom rows counting from the right edge. 180 unmirrored in
        ' BreakBottomLeft counts from the left edge.
        Dim results As Boolean = BreakStem(180, True, pMargin, pTruncate)
        Return results
    End Function
    Public Function BreakBottomLeft(ByVal pMargin As Decimal, ByVal pTruncate As Decimal) As Boolean
        Dim results As Boolean = BreakStem(180, False, pMargin, pTruncate)
        Return results
    End Function
    ''' <summary>
    ''' Determines if there is a full width hotizontal 
    ''' band (stroke).
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Function BreakStem(ByVal pOrientation As Integer, _
    ByVal pMirror As Boolean, _
    ByVal pMargin As Decimal, ByVal pTruncate As Decimal) As Boolean
        '
        '                                           pMarging from the right
        '                                           |
        '                                           V
        '                pWidth   cnt  cnt    marginh                           
        '               #______#xxxxxx#xx#*****#
        '               |      |xxxxxx|x |     |
        '               |      |xxxxxx|  |     | 
        '               |      |xxxxxx+--#     |
        '               +------+xxxxxxxxxxxxxxxx#
        '               |      |xxxxxxxxxxxxxxxx|
        '               |      |xxxxxxxxxxxxxxxx| 
        '               #______#xxxxxxxxxxxxxxxx#
        '
        Dim pWidth As Integer = Width
        Dim pHeight As Integer = CInt(RoundZero(Height * pTruncate))
        Dim lastcnt As Integer = 0
        Dim cnt As Integer = 0
        Dim marginspixels As Integer = CInt(RoundZero(pMargin * pWidth))

        For j As Integer = 0 To pHeight - 1    ' Y Axis
            'check for edge contact, if any of the width of the 
            'band is present.  Note, we must check the pixels throughout 
            'the band. It is possible to skip a pixel
            'in the overall scan.
            cnt = 0
            ' Counts blank pixels from oriented x = Width - 1 inward up to the first ink; an empty
            ' row gives Width. The callers use only 0 and 180, where the oriented width equals
            ' Width.
            For i As Integer = pWidth - 1 To 0 Step -1
                If (GetIndexPixelOriented(pOrientation, pMirror, i, j) = True) Then Exit For
                cnt = cnt + 1
            Next i
            ' Row 0 only sets lastcnt. Returns True when the blank run grows by more than
            ' marginspixels from one row to the next. Example: Width 20 with pMargin 0.25 gives 5
            ' pixels, so blank runs of 2 then 8 differ by 6 and return True. Only the first
            ' round(Height * pTruncate) rows are examined.
            If (j > 0) AndAlso (cnt - lastcnt > marginspixels) Then
                Return True
            End If
            lastcnt = cnt
        Next j
        Return False
    End Function
    ''' <summary>
    ''' Same scan as BreakStem; only the arguments the callers pass differ.
    ''' </summary>
    Public Function BreakStem2(ByVal pOrientation As Integer, _
    ByVal pMirror As Boolean, _
    ByVal pMargin As Decimal, ByVal pTruncate As Decimal) As Boolean
        '
        'pMarging from the right
        '|
        'V
        'pWidth   cnt  cnt    marginh                           
        '+------+xxxxxx+---#___________________
        '|      |xxxxxx|   |     |
        '|      |xxxxxx|   |     | 
        '|      |xxxxxx+---#     |
        '|      +xxxxxxxxxxxxxxxx#
        '|      |xxxxxxxxxxxxxxxx|
        '|      |xxxxxxxxxxxxxxxx| 
        '+------+xxxxxxxxxxxxxxxx#
        '
        Dim pWidth As Integer = Width
        Dim pHeight As Integer = CInt(RoundZero(Height * pTruncate))
        Dim lastcnt As Integer = 0
        Dim cnt As Integer = 0
        Dim marginspixels As Integer = CInt(RoundZero(pMargin * pWidth))

        For j As Integer = 0 To pHeight - 1    ' Y Axis
            'check for edge contact, if any of the width of the 
            'band is present.  Note, we must check the pixels throughout 
            'the band. It is possible to skip a pixel
            'in the overall scan.
            cnt = 0
            For i As Integer = pWidth - 1 To 0 Step -1
                If (GetIndexPixelOriented(pOrientation, pMirror, i, j) = True) Then Exit For
                cnt = cnt + 1
            Next i
            If (j > 0) AndAlso (cnt - lastcnt > marginspixels) Then
                Return True
            End If
            lastcnt = cnt
        Next j
        Return False
    End Function
#End Region
#Region "Stems"
    ''' <summary>
    ''' Gets the top stem.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetTopStem() As Boolean
        Return GetIntersectingStem(0, False)
    End Function
    ''' <summary>
    ''' Gets the right stem.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetRightStem() As Boolean
        ' At 270, oriented row j is page column Width - 1 - j, so rows are read from the right
        ' edge inward. Mirroring in GetLeftStem turns this into column j, read from the left edge.
        Return GetIntersectingStem(270, False)
    End Function
    ''' <summary>
    ''' Gets the bottom stem.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetBottomStem() As Boolean
        ' 180 flips both axes and the mirror flips x back, so rows are read from the bottom upward
        ' with x in page order.
        Return GetIntersectingStem(180, True)
    End Function
    ''' <summary>
    ''' Gets the left stem.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetLeftStem() As Boolean
        Return GetIntersectingStem(270, True)
    End Function
    ''' <summary>
    ''' Gets the intersecting stem.
    ''' </summary>
    ''' <param name="pOrientation">The pOrientation.</param>
    ''' <param name="pMirror">if set to <c>true</c> [p mirror].</param>
    ''' <returns></returns>
    Private Function GetIntersectingStem(ByVal pOrientation As Integer, _
    ByVal pMirror As Boolean) As Boolean
        Dim left As Integer = 0
        Dim right As Integer = 0
        Dim oldleft As Integer = 0
        Dim oldright As Integer = 0
        Dim j As Integer = 0
        Dim lowerbound As Integer = 0
        Dim upperbound As Integer = 0
        ' Stem must hold an object, because Clear runs before the Try. Clear sets X0 to -1, which
        ' marks that no row has been accepted yet.
        Stem.Clear()
        Stem.Width = Width
        Stem.Height = Height
        Try
            SetWidthHeightOriented(pOrientation, Stem.Width, Stem.Height)
            Do
                left = 0
                right = 0
                Do Until (left >= Stem.Width)
                    If GetIndexPixelOriented(pOrientation, pMirror, left, j) = True Then Exit Do
                    left += 1
                Loop
                oldleft = left
                oldright = left
                Do Until (left >= Stem.Width)
                    If GetIndexPixelOriented(pOrientation, pMirror, left, j) = False Then Exit Do
                    oldright = left
                    left += 1
                Loop
                Do Until (left >= Stem.Width)
                    If GetIndexPixelOriented(pOrientation, pMirror, left, j) = True Then Exit Do
                    left += 1
                Loop
                right = left
                ' A row ends the stem when it has no ink (oldleft reaches the width) or has a
                ' second run of ink after a gap (right is inside the width). So only rows with
                ' exactly one run count, and they must follow on from oriented row 0. An empty or
                ' split first row gives Count 0.
                If (oldleft = Stem.Width) OrElse (right < Stem.Width) Then Exit Do
                If (Stem.X0 = -1) Then
                    Stem.X0 = oldleft
                    Stem.X1 = oldright
                    Dim lx0 As Integer = Stem.X0
                    Dim lx1 As Integer = Stem.X1
                    Stem.Y0 = j
                End If
                lowerbound = Stem.X0 - mStemVariance
                upperbound = Stem.X1 + mStemVariance
                ' The run must lie within the stem's current span, widened by mStemVariance on
                ' both sides. The last clause alone already exits when either end leaves that
                ' band. The span grows with each accepted row, so the tolerance is measured
                ' against the widest rows so far.
                If (oldleft < lowerbound) AndAlso (oldright < lowerbound) _
                OrElse (oldleft > upperbound) AndAlso (oldright > upperbound) _
                OrElse ((oldleft < lowerbound) OrElse (oldright > upperbound)) Then
                    Exit Do
                End If
                If (oldleft < Stem.X0) Then
                    Stem.X0 = oldleft
                End If
                If (oldright > Stem.X1) Then
                    Stem.X1 = oldright
                End If
                Stem.Y1 = j
                Stem.Count = Stem.Count + 1
                j += 1
            Loop While (j < Stem.Height)
            ' StemMeans must run before the reset, because it reads pixels through the oriented
            ' frame. Width and Height here are oriented extents, so for 270 they are swapped
            ' relative to the page. The reset then turns X0..Y1 into page coordinates with X0 <=
            ' X1 and Y0 <= Y1.
            If (Stem.Count = 0) Then
                Stem.Clear()
            Else
                StemMeans(pOrientation, pMirror, Stem)
                Stem.Width = Stem.X1 - Stem.X0 + 1
                Stem.Height = Stem.Y1 - Stem.Y0 + 1
                ResetCoordinateOriented(pOrientation, pMirror, Stem.X0, Stem.Y0, Stem.X1, Stem.Y1)
            End If
            ' True only means no exception was raised. The result is in Stem, with Count 0 when no
            ' stem touches this edge.
            Return True
        Catch ex As Exception
            Dim str As String = ex.Message
            Return False
        End Try
    End Function
    Public Function StemMeans(ByVal pOrientation As Integer, _
    ByVal pMirror As Boolean, ByRef pItem As StemItem) As Boolean
        Dim j As Integer = 0
        Dim items As New System.Collections.ArrayList
        Dim found As Boolean = False
        ' MinimumWidth starts at the box width so it can only shrink. Only ink inside X0..X1 is
        ' counted in each row.
        pItem.MinimumWidth = pItem.X1 - pItem.X0 + 1
        pItem.MaximumWidth = 0
        'Get the character means of the Horizontal groups
        'Look for the minimal width unit and longest length item.
        'This is the "stem width measure"
        Try
            For j = pItem.Y0 To pItem.Y1
                Dim ln As Integer = 0
                For k As Integer = pItem.X0 To pItem.X1
                    If (GetIndexPixelOriented(pOrientation, pMirror, k, j) = True) Then
                        ln += 1
                    End If
                Next k
                If (pItem.MinimumWidth > ln) Then pItem.MinimumWidth = ln
                If (pItem.MaximumWidth < ln) Then pItem.MaximumWidth = ln
                found = False
                ' Means is a class, so raising MeanCount on the loop variable updates the stored
                ' tally.
                For Each item As Means In items
                    If item.Mean = ln Then
                        found = True
                        item.MeanCount = item.MeanCount + 1
                        Exit For
                    End If
                Next item
                If (found = False) Then
                    items.Add(New Means(ln, 1))
                End If
            Next j
            ' MeanWidth is the most frequent row width, and a tie keeps the width met first
            ' because the comparison is strict. Example: row widths 3, 4, 3, 3 give MeanWidth 3,
            ' MeanCount 3, MinimumWidth 3, MaximumWidth 4. Relies on MeanCount starting at 0, as
            ' Clear leaves it.
            For Each item As Means In items
                If (pItem.MeanCount < item.MeanCount) Then
                    pItem.MeanWidth = item.Mean
                    pItem.MeanCount = item.MeanCount
                End If
            Next item
            Return True
        Catch ex As Exception
            Dim str As String = ex.Message
            Return False
        End Try
    End Function
#End Region
#Region "Corners"
    ''' <summary>
    ''' Gets the upper left corner.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetUpperLeftCorner() As Integer
        Return GetCorner(0, False)
    End Function
    ''' <summary>
    ''' Gets the upper right corner.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetUpperRightCorner() As Integer
        ' At 270, oriented (i, i) is page (Width - 1 - i, i), so the diagonal starts at the
        ' top-right corner. 90 starts bottom-left and 180 bottom-right.
        Return GetCorner(270, False)
    End Function
    ''' <summary>
    ''' Gets the lower left corner.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetLowerLeftCorner() As Integer
        Return GetCorner(90, False)
    End Function
    ''' <summary>
    ''' Gets the lower right corner.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetLowerRightCorner() As Integer
        Return GetCorner(180, False)
    End Function
    ''' <summary>
    ''' Gets the corner based on the orientation and mirror-
    ''' ing.
    ''' </summary>
    ''' <param name="pOrientation">The pOrientation.</param>
    ''' <param name="pMirror">if set to <c>true</c> [p mirror].</param>
    ''' <returns></returns>
    Private Function GetCorner(ByVal pOrientation As Integer, _
    ByVal pMirror As Boolean) As Integer
        Dim x As Integer = Width
        Dim y As Integer = Height
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim ctr As Integer = 0
        Dim cnt As Integer = 0
        Dim mincorner As Integer = 0
        Dim minrow As Integer = 0
        Dim maxstemcorner As Integer = 0
        Dim lastcorner As Integer = 0
        Dim cornercount As Integer = 0
        Try
            SetWidthHeightOriented(pOrientation, x, y)
            Do
                i = 0
                ' Rows are read from the corner while they start with a blank pixel. The widest
                ' blank lead-in goes to maxstemcorner and the last such row to cnt.
                If GetIndexPixelOriented(pOrientation, pMirror, i, j) = True Then Exit Do
                Do While (i < x) AndAlso GetIndexPixelOriented(pOrientation, pMirror, i, j) = False
                    lastcorner = i
                    cornercount += 1
                    i = i + 1
                Loop
                If (lastcorner > maxstemcorner) Then maxstemcorner = lastcorner
                cnt = j
                j = j + 1
            Loop While (j < Height)
            ' The returned count is the number of blank pixels on the 45-degree diagonal from the
            ' corner before the first ink, bounded by the oriented width and height. Example:
            ' first ink on the diagonal at oriented (3,3) returns 3, and ink at the corner itself
            ' returns 0. -1 means an exception.
            i = 0
            j = 0
            Do Until (i >= Width)
                j = i
                If (i >= x) OrElse (j >= y) OrElse (GetIndexPixelOriented(pOrientation, pMirror, i, j) = True) Then Exit Do
                ctr += 1
                i = i + 1
            Loop
            ResetCoordinateOriented(pOrientation, pMirror, mincorner, minrow, maxstemcorner, cnt)
            Return ctr
        Catch ex As Exception
            Dim str As String = ex.Message
            Return -1
        End Try
    End Function
#End Region
#Region "Diagonals"
    ''' <summary>
    ''' Gets the diagonal breaks left appears
    ''' </summary>
    ''' <returns></returns>
    Public Function GetDiagonalBreaksLeft() As Integer
        ' Walks the diagonal from the top-left, one row down per column, and counts ink runs along
        ' it. It stops at the bottom edge when the glyph is wider than tall.
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim status As Boolean = False
        Dim oldstatus As Boolean = False
        Dim cnt As Integer = 0
        For x = 0 To Width - 1
            If (y >= mMatrix.Height) Then Exit For
            status = mMatrix.GetIndexPixel(x, y)
            If (oldstatus = False) AndAlso (status = True) Then
                oldstatus = True
                cnt = cnt + 1
            ElseIf (oldstatus = True) AndAlso (status = False) Then
                oldstatus = False
            End If
            y = y + 1
        Next x
        Return cnt
    End Function
    ''' <summary>
    ''' Gets the diagonal breaks right
    ''' </summary>
    ''' <returns></returns>
    Public Function GetDiagonalBreaksRight() As Integer
        ' Mirror of the left walk, starting at the top-right corner and moving down-left.
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim status As Boolean = False
        Dim oldstatus As Boolean = False
        Dim cnt As Integer = 0
        For x = Width - 1 To 0 Step -1
            If (y >= mMatrix.Height) Then Exit For
            status = mMatrix.GetIndexPixel(x, y)
            If (oldstatus = False) AndAlso (status = True) Then
                oldstatus = True
                cnt = cnt + 1
            ElseIf (oldstatus = True) AndAlso (status = False) Then
                oldstatus = False
            End If
            y = y + 1
        Next x
        Return cnt
    End Function
#End Region
#Region "Grid Processing"
    ''' <summary>
    ''' Fills the grid with various distinct numbers. Catographic mapping
    ''' of the pixel relationship.
    ''' </summary>
    ''' <returns></returns>
    Public Function FillGrid() As Boolean
        Dim x As Integer = 0
        Dim y As Integer = 0
        ' Blank areas get labels from 2 upward; 0 means not yet labelled and 1 means ink.
        Dim Count As Byte = 2
        mProcessList.Clear()
        mCharacterListLength = Length
        ' Reallocated on each call, so earlier labels are discarded. Cells are row-major at y *
        ' Width + x.
        ReDim mCharacterList(Length - 1)
        For i As Integer = 0 To mCharacterListLength - 1
            mCharacterList(i) = 0
        Next i
        For y = 0 To Height - 1
            For x = 0 To Width - 1
                If (mMatrix.GetIndexPixel(x, y) = True) Then
                    ' 1 = Pixel existant
                    mCharacterList(y * Width + x) = 1
                End If
            Next x
        Next y
        '
        ' Map each pixels relationship against all other pixels. 
        '
        For y = 0 To Height - 1
            For x = 0 To Width - 1
                ' Each seed fills its whole 4-connected blank area before the scan moves on, so
                ' each area is seeded only once.
                If (mCharacterList(y * Width + x) = 0) Then
                    ' Place the target on the list.
                    SetItem2(x, y, Count)
                    ' Expand the HoleCRD list so that the status can be 
                    ' determined by the seed character.
                    ExpandCharacters()
                    ' Read until Status 250. Then inclusive info
                    ' is lost.
                    Count = Count + 1
                    ' Labels stay at or below 250, below FILL_ERASE and short of the Byte limit.
                    ' Using label 250 returns False at once, leaving any further blank areas at 0.
                    If (Count > 250) Then Return False
                End If
            Next x
        Next y
        Return True
    End Function
    '
    ' Prints the processed grid.
    '
    Public Sub FillPrintProcessedGrid()
        ' Reads mCharacterList, so FillGrid or GetHoles must have run first.
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim b As Byte = 0
        '
        ' Display the status of each pixel.
        '
        For y = 0 To Height - 1
            For x = 0 To Width - 1
                b = CByte(mCharacterList(y * Width + x))
                If (b = 0) Then
                    System.Console.Write(" ")
                ElseIf (b = 1) Then
                    System.Console.Write(".")
                ElseIf (b <= 9) Then
                    System.Console.Write(b.ToString())
                ElseIf (b >= 10) AndAlso (b <= 35) Then
                    ' Labels 10 to 35 print as letters: 10 + 55 = 65 is 'A', and 35 gives 'Z'.
                    System.Console.Write(Convert.ToChar(b + 55))
                ElseIf (b = FILL_ERASE) Then
                    System.Console.Write("#")
                Else
                    System.Console.Write("?")
                End If
            Next x
            System.Console.WriteLine("")
        Next y
        System.Console.WriteLine("")
        System.Console.WriteLine("")
    End Sub
#End Region
#Region "Hole Count"
    ''' <summary>
    ''' Get the number of character holes
    ''' </summary>
    Public Function GetHoles() As Integer
        Dim x As Integer = 0
        Dim y As Integer = 0
        Try
            HoleCount = 0
            ' Hole1 and Hole2 must hold objects. Any exception returns -1.
            Hole1.Clear()
            Hole2.Clear()
            mProcessList.Clear()
            mCharacterListLength = Length
            ReDim mCharacterList(Length - 1)
            For i As Integer = 0 To mCharacterListLength - 1
                mCharacterList(i) = 0
            Next i
            For y = 0 To Height - 1
                For x = 0 To Width - 1
                    If (mMatrix.GetIndexPixel(x, y) = True) Then
                        ' 1 = Pixel existant
                        mCharacterList(y * Width + x) = 1
                    End If
                Next x
            Next y
            ' Map the Boundary
            ' The left and right boundaries are given a 
            ' numeric value.
            ' Do the top and bottom boundaries.
            y = 0
            ' Border seeds come first, so every blank area connected to an edge is labelled 2 to 5
            ' before HoleFill runs. Whatever is still 0 afterwards is enclosed by ink. The order
            ' top, right, bottom, left decides the label of an area touching several edges, since
            ' SetItem2 never overwrites a non-zero cell.
            For x = 0 To Width - 1
                SetItem2(x, y, HOLE_TOP)
                ExpandCharacters()
            Next x
            x = Width - 1
            For y = 0 To Height - 1
                SetItem2(x, y, HOLE_RIGHT)
                ExpandCharacters()
            Next y
            y = Height - 1
            For x = 0 To Width - 1
                SetItem2(x, y, HOLE_BOTTOM)
                ExpandCharacters()
            Next x
            x = 0
            For y = 0 To Height - 1
                SetItem2(x, y, HOLE_LEFT)
                ExpandCharacters()
            Next y
            ' Only two enclosed areas get a label. A third stays 0 and is never counted, so
            ' HoleCount is at most 2. HoleFill seeds at the first 0 cell in row-major order, so
            ' Hole1 is the enclosed area that starts highest, or leftmost on a tie.
            HoleFill(HOLE_ONE)
            HoleFill(HOLE_TWO)
            CheckMatrix()
            Return HoleCount
        Catch ex As Exception
            Dim str As String = ex.Message
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Prints the processed grid.
    ''' </summary>
    Public Sub HolePrintProcessedGrid()
        Dim x As Integer = 0
        Dim y As Integer = 0
        ' Display the status of each pixel.
        For y = 0 To Height - 1
            For x = 0 To Width - 1
                ' After GetHoles every cell holds 0 to 7, one digit each, so the columns line up.
                System.Console.Write(Convert.ToInt32(mCharacterList(y * Width + x)).ToString())
            Next x
            System.Console.WriteLine("")
        Next y
        System.Console.WriteLine("")
        System.Console.WriteLine("")
    End Sub
    ''' <summary>
    ''' Checks the matrix for holes.
    ''' </summary>
    Private Sub CheckMatrix()
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim t As Integer = 0
        HoleTop = False
        HoleBottom = False
        HoleMiddle = False
        HoleCount = 0
        For y = 0 To Height - 1
            For x = 0 To Width - 1
                t = mCharacterList(y * Width + x)
                If (t = HOLE_ONE) Then
                    ' Count 0 marks the first pixel of this label, which seeds the bounding box.
                    ' This relies on GetHoles having cleared Hole1 and Hole2.
                    If (Hole1.Count = 0) Then
                        Hole1.X0 = x
                        Hole1.X1 = x
                        Hole1.Y0 = y
                        Hole1.Y1 = y
                    End If
                    If (x < Hole1.X0) Then Hole1.X0 = x
                    If (x > Hole1.X1) Then Hole1.X1 = x
                    If (y < Hole1.Y0) Then Hole1.Y0 = y
                    If (y > Hole1.Y1) Then Hole1.Y1 = y
                    Hole1.Count = Hole1.Count + 1
                End If
                If (t = HOLE_TWO) Then
                    If (Hole2.Count = 0) Then
                        Hole2.X0 = x
                        Hole2.X1 = x
                        Hole2.Y0 = y
                        Hole2.Y1 = y
                    End If
                    If (x < Hole2.X0) Then Hole2.X0 = x
                    If (x > Hole2.X1) Then Hole2.X1 = x
                    If (y < Hole2.Y0) Then Hole2.Y0 = y
                    If (y > Hole2.Y1) Then Hole2.Y1 = y
                    Hole2.Count = Hole2.Count + 1
                End If
            Next x
        Next y
        SetHoleStatus(Hole1)
        SetHoleStatus(Hole2)
    End Sub
    ''' <summary>
    ''' HoleItem is a class, so the flags set here stay on Hole1 or Hole2 even though pItem is
    ''' ByVal. An empty item is skipped and not counted.
    ''' </summary>
    Private Sub SetHoleStatus(ByVal pItem As HoleItem)
        If pItem.Count <= 0 Then Exit Sub
        ' Example with Height 20: mTopThird 6, mBottomThird 14, mMiddle 10. A hole on rows 3 to 8
        ' is Top (3 < 10, 8 < 14, 3 < 12) but neither Bottom nor Middle. Top and Bottom exclude
        ' each other, but either can come with Middle.
        If (pItem.Y0 < mMiddle) AndAlso (pItem.Y1 < mBottomThird) AndAlso (pItem.Y0 < Height - pItem.Y1) Then
            HoleTop = True
            pItem.Top = True
        End If
        If (pItem.Y1 > mMiddle) AndAlso (pItem.Y0 > mTopThird) AndAlso (Height - pItem.Y1 < pItem.Y0) Then
            HoleBottom = True
            pItem.Bottom = True
        End If
        If (pItem.Y0 < mMiddle) AndAlso (pItem.Y1 > mMiddle) Then
            HoleMiddle = True
            pItem.Middle = True
        End If
        pItem.Width = pItem.X1 - pItem.X0 + 1
        pItem.Height = pItem.Y1 - pItem.Y0 + 1
        HoleCount = HoleCount + 1
    End Sub
    ''' <summary>
    ''' Hole fills the specified grid.
    ''' </summary>
    Private Function HoleFill(ByVal ourByte As Byte) As Boolean
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim HoleChanges As Boolean = False
        For y = 0 To Height - 1
            ' Exit For leaves x and y at the cell found, and they are used as the seed after the
            ' loops. With no 0 cell they end past the grid, but HoleChanges stays False, so no
            ' seed is used.
            For x = 0 To Width - 1
                If (mCharacterList(y * Width + x) = 0) Then
                    HoleChanges = True
                    Exit For
                End If
            Next x
            If (HoleChanges = True) Then Exit For
        Next y
        If (HoleChanges = True) Then
            SetItem2(x, y, ourByte)
            ExpandCharacters()
        End If
        Return HoleChanges
    End Function
    Private Sub SetItem(ByVal pX As Integer, ByVal pY As Integer, ByVal Ourbyte As Byte)
        Dim x As Integer = pX
        Dim y As Integer = pY
        ' Neighbours off the grid are dropped, and only unlabelled cells are queued.
        If (x < 0) OrElse (x >= Width) OrElse (y < 0) OrElse (y >= Height) Then Exit Sub
        Dim hole As Integer = y * Width + x
        If (mCharacterList(hole) <> 0) Then Exit Sub
        Dim h As New HoleCRD(x, y, Ourbyte)
        mProcessList.Add(h)
    End Sub
    Private Sub SetItem2(ByVal pX As Integer, ByVal pY As Integer, ByVal Ourbyte As Byte)
        Dim x As Integer = pX
        Dim y As Integer = pY
        ' No bounds check here, unlike SetItem; callers pass cells inside the grid.
        Dim hole As Integer = y * Width + x
        If (mCharacterList(hole) = 0) Then mCharacterList(hole) = Ourbyte
        FillNeighbors(x, y, Ourbyte)
    End Sub
    ''' <summary>
    ''' Spreads only through blank pixels and only in four directions. Two blank areas that touch
    ''' only at a corner therefore get different labels. Ink (1) never spreads.
    ''' </summary>
    Private Sub FillNeighbors(ByVal pX As Integer, ByVal pY As Integer, ByVal Ourbyte As Byte)
        Dim x As Integer = pX
        Dim y As Integer = pY
        Dim hole As Integer = y * Width + x
        If (mCharacterList(hole) = 1) Then Exit Sub
        SetItem(x, y - 1, Ourbyte)
        SetItem(x + 1, y, Ourbyte)
        SetItem(x, y + 1, Ourbyte)
        SetItem(x - 1, y, Ourbyte)
    End Sub
    ''' <summary>
    ''' Breadth-first fill: mProcessList is used as a queue read from index 0. A pixel can be queued
    ''' more than once, because SetItem checks it only when queuing. The zero test here labels it
    ''' once and drops the repeats.
    ''' </summary>
    Private Sub ExpandCharacters()
        Dim x As Integer = 0
        Dim y As Integer = 0
        Dim hole As Integer = 0
        ' While we have items in the process list
        Do While (mProcessList.Count > 0)
            ' Get the top item
            Dim hi As HoleCRD = DirectCast(mProcessList(0), HoleCRD)
            x = hi.x
            y = hi.y
            hole = y * Width + x
            If (mCharacterList(hole) = 0) Then
                mCharacterList(hole) = hi.Status
                FillNeighbors(x, y, hi.Status)
            End If
            mProcessList.RemoveAt(0)
        Loop
    End Sub
    Private Function FindPixel(ByVal pX As Integer, ByVal pY As Integer) As Integer
        Dim x As Integer = pX
        Dim y As Integer = pY
        Dim c As New HoleCRD(x, y)
        ' -1 stands for no match, and an empty list returns it without searching.
        If (mProcessList.Count = 0) Then Return -1
        Dim i As Integer = mProcessList.BinarySearch(c)
        If (i < 0) Then Return -1
        Return i
    End Function
    Private Function RoundZero(ByVal dte As Decimal) As Decimal
        ' Decimal.ToInt32 cuts toward zero, so adding or subtracting 0.5 first rounds halves away
        ' from zero: 2.5 gives 3, -2.5 gives -3, 2.4 gives 2. Values outside the Int32 range throw
        ' OverflowException.
        Return If(dte > 0, Decimal.ToInt32(dte + 0.5D), Decimal.ToInt32(dte - 0.5D))
    End Function
#End Region
#Region " Properties "
    Public Property Matrix() As Vector
        Get
            Return mMatrix
        End Get
        Set(ByVal Value As Vector)
            ' Must be set before any other member is used, since they all read Width and Height
            ' from here. Assigning Nothing throws on reading Width.
            mMatrix = Value
            Width = mMatrix.Width
            Height = mMatrix.Height
            Length = Width * Height
            ' The thresholds are fixed when the matrix is assigned. CInt rounds halves to even, so
            ' Height 15 gives mMiddle 8 (7.5 rounds to 8). Height 20 gives mTopThird 6,
            ' mBottomThird 14, mMiddle 10.
            mTopThird = CInt(0.3 * Height)
            mBottomThird = Height - mTopThird
            mMiddle = CInt(Height * 0.5)
        End Set
    End Property

    Public ReadOnly Property CharacterList() As Byte()
        Get
            Return mCharacterList
        End Get
    End Property
#End Region
    Public Class HoleItem
        Public Top, Middle, Bottom As Boolean
        Public Count As Integer = 0
        Public Width, Height As Integer
        Public X0, Y0, X1, Y1 As Integer
        Public Sub Clear()
            Top = False
            Middle = False
            Bottom = False
            Count = 0
            Width = 0
            Height = 0
            X0 = 0
            Y0 = 0
            X1 = 0
            Y1 = 0
        End Sub
    End Class
    Public Class StemItem
        Public Count As Integer
        Public X0, Y0, X1, Y1 As Integer
        Public Width, Height As Integer
        Public MinimumWidth As Integer
        Public MaximumWidth As Integer
        Public MeanWidth, MeanCount As Integer
        Public Sub Clear()
            Count = 0
            ' -1 marks that GetIntersectingStem has not accepted a row yet.
            X0 = -1
            Y0 = -1
            X1 = -1
            Y1 = -1
            Width = 0
            Height = 0
            MinimumWidth = 0
            MaximumWidth = 0
            MeanWidth = 0
            MeanCount = 0
        End Sub
    End Class
    Partial Public Class HoleCRD
        Public x, y As Integer
        Public Status As Byte
    End Class
    Partial Public Class Means
        Public Mean As Integer
        Public MeanCount As Integer
    End Class
End Class
