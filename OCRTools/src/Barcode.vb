' Decodes one row of segmented bar and space items as a barcode, working from measured widths
' rather than from the image directly. ProcessOneBarcode checks the item count against each
' symbology's bar-count rule and trims end items in PreProcess. It then hands the row to
' ProcessOneBarcodeType, which asks CreateWidthList for candidate width vectors and feeds them one
' at a time through GetOneWidth and ProcessBarcode until a decoder succeeds. Candidates come from
' each item's stored TrueWidth and, for horizontal rows, from per-scan-row pixel measurements and
' their mean, minimum and maximum, with duplicates dropped by WidthExists. The width methods share
' per-item state on RowStatisticBar.Item (Width, the masked edges and the accumulators), and white
' widths depend on black edges computed earlier in the same pass. When BarcodeType is All, every
' plausible type is tried on restored items and each outcome is kept in its own holder row.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Diagnostics
Imports GlblVBTools
Partial Public NotInheritable Class Barcode
#Region "       DECLARATION     SUB/FUNCTION"
    ''' <summary>
    ''' Code 128 symbol values fixed by the Code 128 standard: 103, 104 and 105 are the Start A,
    ''' Start B and Start C characters, and 106 is the Stop character.
    ''' </summary>
    Private Const START_A As Integer = 103
    Private Const START_B As Integer = 104
    Private Const START_C As Integer = 105
    Private Const STOP_CHARACTER As Integer = 106
    ''' <summary>
    ''' The four shift characters of full-ASCII Code 39, where each one prefixes a following
    ''' character to stand for a character outside the basic set.
    ''' </summary>
    Private Const SHIFT_CHARACTERS As String = "/+%$"
#End Region
#Region "       DECLARATION     VARIABLES"
    Public SG As Segment
    Private BM As BMP
    Public DB As DBG
    Private [AS] As AutoScaleImage
    Private GL As Globalizer
    Private UT As RandomGenerator
    Private mDebug As Boolean
    ''' <summary>
    ''' Checked at the start of ProcessOneBarcode; when it is set, that method returns False without
    ''' touching the row.
    ''' </summary>
    Private mAbort As Boolean
    Private INVALID As Boolean
    Private mBarcodeType As BarcodeTypes
    Private mResults As String()
    Private mText As String
    Private mCode128 As ArrayList
    Private mEAN13_Encoding As ArrayList
    Private mDisplayErrors As Boolean
    Private mErrorCharacter As Char
    Private mEAN_Encoding_Initialized As Boolean
    Private mCode128Initialized As Boolean
    Private mStatus As Integer
    Private mErrorCorrection As ErrorCorrectionTypes
    Private mChecksum As Boolean
    Private mDisplayChecksum As Boolean
    Private mStartStopCodesRequired As Boolean
    Private mStartStopCodesDisplay As Boolean
    Private mStartStopCodesCharacter As String
#End Region
#Region "       PUBLIC  PROPERTIES"
    Public Overrides Function ToString() As String
        Return Text
    End Function
    ''' <summary>
    ''' Accepts a BarCount that is a multiple of 4 and at least 12. Example: 12 and 16 pass, and 14
    ''' fails because 14 Mod 4 = 2. A count of 8 divides by 4 but is below the minimum.
    ''' </summary>
    Private Function Validate_Codabar(ByVal RS As RowStatisticBar) As Boolean
        '-------------------------------------------------------------------------------------------
        'Minimum   12 Bars
        'Restrictions    bars = 4 * chars   ; [(bars mod 4) = 0]
        '-------------------------------------------------------------------------------------------
        If (RS.BarCount Mod 4 = 0) AndAlso (RS.BarCount >= 12) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Accepts a BarCount of the form 1 + 3k with at least 16 items. Example: 16 passes because (16
    ''' - 1) Mod 3 = 0, and 17 fails with remainder 1. A count of 13 fits the form but is below the
    ''' minimum.
    ''' </summary>
    Private Function Validate_Code93(ByVal RS As RowStatisticBar) As Boolean
        '-------------------------------------------------------------------------------------------
        'Minimum   16 Bars
        'Restrictions    bars = 1 + ( 3 * chars)    ; [((bars - 1)mod 3) = 0]
        '-------------------------------------------------------------------------------------------
        If ((RS.BarCount - 1) Mod 3 = 0) AndAlso (RS.BarCount >= 16) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Only an exact count of 30 passes. ValidateBarcodeType applies this same test to UPC-A as
    ''' well as EAN-13.
    ''' </summary>
    Private Function Validate_EAN13(ByVal RS As RowStatisticBar) As Boolean
        '-------------------------------------------------------------------------------------------
        'Minimum   30 Bars
        'Restrictions    bars = 3 + (6 * chars)    ; [bars = 30]
        '-------------------------------------------------------------------------------------------
        If (RS.BarCount = 30) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Accepts 6 + 5k items with at least 11, so k must be at least 1. Example: 11 and 16 pass, and
    ''' 12 fails with (12 - 6) Mod 5 = 1. A count of 6 fits the form but is below the minimum.
    ''' </summary>
    Private Function Validate_2of5(ByVal RS As RowStatisticBar) As Boolean
        '-------------------------------------------------------------------------------------------
        'Minimum   11 Bars
        'Restrictions    bars = 6 + (5 * chars)    ; [((bars - 6) Mod 5) = 0]
        '-------------------------------------------------------------------------------------------
        If ((RS.BarCount - 6) Mod 5 = 0) AndAlso (RS.BarCount >= 11) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Accepts 4 + 5k items with at least 9. Example: 9 passes since (9 - 4) Mod 5 = 0, 14 also
    ''' passes, and 10 fails with remainder 1.
    ''' </summary>
    Private Function Validate_2of5Int(ByVal RS As RowStatisticBar) As Boolean
        '-------------------------------------------------------------------------------------------
        'Minimum   9 Bars
        'Restrictions    bars = 4 + (5 * chars)    ; [((bars - 4) Mod 5) = 0]
        '-------------------------------------------------------------------------------------------
        If ((RS.BarCount - 4) Mod 5 = 0) AndAlso (RS.BarCount >= 9) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Accepts 1 + 3k items with at least 4. Example: 4 and 7 pass, and 5 fails with (5 - 1) Mod 3
    ''' = 1. A count of 1 fits the form and is stopped only by the minimum.
    ''' </summary>
    Private Function Validate_Code128(ByVal RS As RowStatisticBar) As Boolean
        '-------------------------------------------------------------------------------------------
        'Minimum   4 Bars
        'Restrictions    bars = 1 + (3 * chars)    ; [((bars - 1) Mod 3) = 0]
        '-------------------------------------------------------------------------------------------
        If ((RS.BarCount - 1) Mod 3 = 0) AndAlso (RS.BarCount >= 4) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Unlike the other validators, this one accepts by default and rejects a single case: a count
    ''' below 8 that is not a multiple of 5. Traced: 10 passes in the first branch, and 7 is
    ''' rejected since 7 Mod 5 = 2 and 7 &lt; 8. A count of 12 reaches the final True because it is
    ''' at least 8. Counts of 5 and 0 also reach it, because their remainder is 0.
    ''' </summary>
    Private Function Validate_Code39(ByVal RS As RowStatisticBar) As Boolean
        '-------------------------------------------------------------------------------------------
        'Rejected   fewer than 8 Bars when (bars Mod 5) <> 0
        '-------------------------------------------------------------------------------------------
        If (RS.BarCount Mod 5 = 0) AndAlso (RS.BarCount >= 8) Then
            Return True
        Else
            If (RS.BarCount Mod 5 > 0) AndAlso (RS.BarCount < 8) Then
                Return False
            End If
        End If
        Return True
    End Function


#End Region
#Region "       PUBLIC  FUNCTIONS"
    ''' <summary>
    ''' Builds the first width candidate directly from each item's TrueWidth, in item order, and
    ''' appends it to pWidthList unless an equal vector is already there. CreateWidthList calls this
    ''' on a new empty list, so a successful call puts this candidate at index 0, and it is the
    ''' first one ProcessOneBarcodeType tries. An exception, such as an element that is not a
    ''' RowStatisticBar.Item, yields False before anything is added.
    ''' </summary>
    Public Function Process_Width_Initial(ByVal RS As RowStatisticBar, ByVal pWidthList As ArrayList) As Boolean
        Dim X As Integer = 0
        Dim lSuccess As Boolean = True
        Dim lCount As Integer = RS.Items.Count
        Try
            Dim lWidthItem As New WidthItem(lCount)
            X = 0
            While (X < lCount)
                Dim lOne As RowStatisticBar.Item = CType(RS.Items(X), RowStatisticBar.Item)
                lWidthItem.BarWidthList(X) = lOne.TrueWidth
                X += 1
            End While
            If (Not WidthExists(lWidthItem, pWidthList)) Then
                pWidthList.Add(lWidthItem)
            End If
            Return lSuccess
        Catch ex As Exception
            Dim lMessage As String = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs Get_Width_Statistics over scan rows pY1 to pY2 - 1. It then turns each item's
    ''' accumulators into three candidates: the per-item value from GL.IntegerDivideRound of
    ''' WidthSum by WidthCount, the per-item minimum, and the per-item maximum. Each candidate is
    ''' appended only if no equal vector exists, so bars of constant width do not multiply entries.
    ''' The return of Get_Width_Statistics is not checked, so the vectors are built from whatever
    ''' the accumulators hold afterwards.
    ''' </summary>
    Public Function Process_Width_Statistics(ByVal RS As RowStatisticBar, ByVal pWidthList As ArrayList, ByVal pY1 As Integer, ByVal pY2 As Integer) As Boolean
        Dim X As Integer = 0
        Dim Y As Integer = 0
        Dim lSuccess As Boolean = False
        Dim RSC As Integer = RS.Items.Count
        Dim lOne As RowStatisticBar.Item
        Dim lSumWidthList As New WidthItem(RS.Items.Count)
        Dim lMinWidthList As New WidthItem(RS.Items.Count)
        Dim lMaxWidthList As New WidthItem(RS.Items.Count)
        Try
            Get_Width_Statistics(RS, pWidthList, pY1, pY2)
            X = 0
            While (X < RSC)
                lOne = CType(RS.Items(X), RowStatisticBar.Item)
                ' An item that gathered no samples reaches this point with WidthCount 0, for
                ' example a white first item, which the measuring pass never samples. The outcome
                ' is left to GL.IntegerDivideRound, and any exception it raises makes this method
                ' return False.
                Dim lWeight As Integer = GL.IntegerDivideRound(lOne.WidthSum, lOne.WidthCount)
                lSumWidthList.BarWidthList(X) = lWeight
                lMinWidthList.BarWidthList(X) = lOne.MinimumWidth
                lMaxWidthList.BarWidthList(X) = lOne.MaximumWidth
                X += 1
            End While
            ' lSuccess serves only as the duplicate test here; the method reports True once all
            ' three candidates have been considered.
            lSuccess = WidthExists(lSumWidthList, pWidthList)
            If Not lSuccess Then
                pWidthList.Add(lSumWidthList)
            End If
            lSuccess = WidthExists(lMinWidthList, pWidthList)
            If Not lSuccess Then
                pWidthList.Add(lMinWidthList)
            End If
            lSuccess = WidthExists(lMaxWidthList, pWidthList)
            If Not lSuccess Then
                pWidthList.Add(lMaxWidthList)
            End If
            Return True
        Catch ex As Exception
            Dim lMessage As String = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Measures every item on each scan row from pY1 up to but not including pY2, and accumulates
    ''' per-item WidthSum, WidthCount, MinimumWidth and MaximumWidth for Process_Width_Statistics to
    ''' read. Black items are measured from their own pixel matrices. White items are measured as
    ''' the gap between the masked edges of their black neighbours, so the white pass depends on the
    ''' black pass of the same scan row. Rows with fewer than 3 items are refused with False before
    ''' any accumulator is reset.
    ''' </summary>
    Public Function Get_Width_Statistics(ByVal RS As RowStatisticBar, ByVal pWidthList As ArrayList, ByVal pY1 As Integer, ByVal pY2 As Integer) As Boolean
        Dim X As Integer = 0
        Dim Y As Integer = 0
        Dim lW As Integer = 0
        Dim lXF As Integer = 0
        Dim lY As Integer = 0
        Dim lXFirstBlack As Integer = 0
        Dim lXLastBlack As Integer = 0
        Dim lSuccess As Boolean = True
        Dim RSC As Integer = RS.Items.Count
        Dim lHV As New HashValue
        Try
            If (RSC < 3) Then
                Return False
            End If
            X = 0
            While (X < RSC)
                Dim lOne As RowStatisticBar.Item = CType(RS.Items(X), RowStatisticBar.Item)
                ' Clear the accumulators so that an earlier range does not mix into this one.
                ' CreateWidthList runs the whole-height pass before the two half-height passes on
                ' the same items.
                lOne.WidthSum = 0
                lOne.WidthCount = 0
                lOne.MinimumWidth = 0
                lOne.MaximumWidth = 0
                X += 1
            End While
            'BarLoop******************************************************************************************************'
            Y = pY1
            'YLoop*******************************************************************************************************'
            While (Y < pY2)
                'Init Loop'
                Dim A As New WidthItem(RSC)
                X = 0
                While (X < RSC)
                    Dim lCurrentItem As RowStatisticBar.Item = CType(RS.Items(X), RowStatisticBar.Item)
                    'Mask real Width'
                    If (lCurrentItem.Black) Then
                        ' Each black item has its own pixel matrix in SG.HashList, keyed by
                        ' UniqueID. Coordinates in that matrix are local, so the scan row is
                        ' shifted by the item's Y1, and columns run from 0 to the box width minus
                        ' 1.
                        lHV = SG.HashList(lCurrentItem.UniqueID)
                        lY = (Y - lCurrentItem.Y1)
                        lCurrentItem.Width = (lCurrentItem.X2 - lCurrentItem.X1) + 1
                        lW = 0
                        ' Scan from the left for the first set pixel in this row of the box; if no
                        ' pixel is set, the loop ends with lW equal to the box width.
                        While (lW < lCurrentItem.Width)
                            If (lHV.OriginalMatrix.GetIndexPixel(lW, lY)) Then
                                Exit While
                            End If
                            lW += 1
                        End While
                        lXFirstBlack = lW
                        lW = lCurrentItem.Width - 1
                        ' Scan from the right for the last set pixel; if no pixel is set, lW ends
                        ' at -1.
                        While (lW >= 0)
                            If (lHV.OriginalMatrix.GetIndexPixel(lW, lY)) Then
                                Exit While
                            End If
                            lW -= 1
                        End While
                        lXLastBlack = lW
                        ' Masked edges in image coordinates and the ink width on this scan row.
                        ' Example: X1 = 10 and X2 = 15 give a 6-pixel box; first ink at 1 and last
                        ' at 4 give X1_Mask = 11, X2_Mask = 14 and Width = 4. A row with no ink
                        ' gives first = 6 and last = -1, so Width = -6.
                        lCurrentItem.X1_Mask = lCurrentItem.X1 + lXFirstBlack
                        lCurrentItem.X2_Mask = lCurrentItem.X1 + lXLastBlack
                        lCurrentItem.Width = lXLastBlack - lXFirstBlack + 1
                        lCurrentItem.WidthSum += lCurrentItem.Width
                        lCurrentItem.WidthCount += 1
                        ' Zero means no sample yet for both bounds, so the first measured width
                        ' seeds them. Example: widths 4, 5 and 3 over three rows give MinimumWidth
                        ' 3, MaximumWidth 5, WidthSum 12 and WidthCount 3.
                        If (lCurrentItem.MinimumWidth = 0) OrElse (lCurrentItem.MinimumWidth > lCurrentItem.Width) Then
                            lCurrentItem.MinimumWidth = lCurrentItem.Width
                        End If
                        If (lCurrentItem.MaximumWidth = 0) OrElse (lCurrentItem.MaximumWidth < lCurrentItem.Width) Then
                            lCurrentItem.MaximumWidth = lCurrentItem.Width
                        End If
                    End If
                    X += 1
                End While
                X = 0
                ' Second pass over the same scan row. It must follow the black pass because each
                ' white gap is derived from the X1_Mask and X2_Mask just set on its neighbours.
                While (X < RSC)
                    Dim lCI As RowStatisticBar.Item = CType(RS.Items(X), RowStatisticBar.Item)
                    If (Not lCI.Black) Then
                        lCI.Width = 0
                        ' Only interior white items with black on both sides are measured. The
                        ' first item, and any white item next to a non-black item, keeps Width 0
                        ' and gains no sample on this row.
                        If (X >= 1) AndAlso (X <= RSC - 2) Then
                            Dim L1 As RowStatisticBar.Item = CType(RS.Items(X - 1), RowStatisticBar.Item)
                            Dim L2 As RowStatisticBar.Item = CType(RS.Items(X + 1), RowStatisticBar.Item)
                            If (L1.Black AndAlso L2.Black) Then
                                ' The gap excludes both edge pixels. Example: a left neighbour
                                ' X2_Mask of 14 and a right neighbour X1_Mask of 18 leave columns
                                ' 15 to 17, so Width = 18 - 14 - 1 = 3.
                                lCI.Width = L2.X1_Mask - L1.X2_Mask - 1
                                lCI.WidthSum += lCI.Width
                                lCI.WidthCount += 1
                                If (lCI.MinimumWidth = 0) OrElse (lCI.MinimumWidth > lCI.Width) Then
                                    lCI.MinimumWidth = lCI.Width
                                End If
                                If (lCI.MaximumWidth = 0) OrElse (lCI.MaximumWidth < lCI.Width) Then
                                    lCI.MaximumWidth = lCI.Width
                                End If
                            End If
                        End If
                    End If
                    X += 1
                End While
                ' A trailing white item has no right neighbour to measure against, so its
                ' statistics are pinned to TrueWidth. They are overwritten on every scan row,
                ' which leaves a count of 1 rather than one per row; index RSC - 1 exists because
                ' of the earlier check for at least 3 items.
                Dim T As RowStatisticBar.Item = CType(RS.Items(RSC - 1), RowStatisticBar.Item)
                If (Not T.Black) Then
                    T.WidthSum = T.TrueWidth
                    T.WidthCount = 1
                    T.MinimumWidth = T.TrueWidth
                    T.MaximumWidth = T.TrueWidth
                End If
                Y += 1
            End While
            Return lSuccess
        Catch ex As Exception
            Dim lMessage As String = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Repeats the per-row measurement of Get_Width_Statistics over RS.Y1_Mask to RS.Y2_Mask - 1.
    ''' Instead of accumulating, it keeps each scan row's complete width vector as its own candidate
    ''' in pWidthList when no equal vector is present. A barcode whose rows all measure alike
    ''' therefore adds one entry, while a row that measures differently adds its own. Like the
    ''' statistics pass, it refuses rows with fewer than 3 items.
    ''' </summary>
    Public Function Process_Width_Iterate(ByVal RS As RowStatisticBar, ByVal pWidthList As ArrayList) As Boolean
        Dim X As Integer = 0
        Dim Y As Integer = 0
        Dim lW As Integer = 0
        Dim lXF As Integer = 0
        Dim lY As Integer = 0
        Dim lXFirstBlack As Integer = 0
        Dim lXLastBlack As Integer = 0
        Dim lSuccess As Boolean = False
        Dim RSC As Integer = RS.Items.Count
        Dim lHV As New HashValue
        Try
            If (RSC < 3) Then
                Return False
            End If
            'BarLoop******************************************************************************************************'
            Y = RS.Y1_Mask
            'YLoop*******************************************************************************************************'
            While (Y < RS.Y2_Mask)
                'Init Loop'
                Dim A As New WidthItem(RSC)
                ' Each scan row gets a fresh WidthItem, so every candidate added below is a
                ' separate object. Entries for items not measured on this row keep WidthItem's
                ' initial values.
                X = 0
                While (X < RSC)
                    Dim lCurrentItem As RowStatisticBar.Item = CType(RS.Items(X), RowStatisticBar.Item)
                    'Mask real Width'
                    If (lCurrentItem.Black) Then
                        lHV = SG.HashList(lCurrentItem.UniqueID)
                        lY = (Y - lCurrentItem.Y1)
                        lCurrentItem.Width = (lCurrentItem.X2 - lCurrentItem.X1) + 1
                        lW = 0
                        While (lW < lCurrentItem.Width)
                            If (lHV.OriginalMatrix.GetIndexPixel(lW, lY)) Then
                                Exit While
                            End If
                            lW += 1
                        End While
                        lXFirstBlack = lW
                        lW = lCurrentItem.Width - 1
                        While (lW >= 0)
                            If (lHV.OriginalMatrix.GetIndexPixel(lW, lY)) Then
                                Exit While
                            End If
                            lW -= 1
                        End While
                        lXLastBlack = lW
                        lCurrentItem.X1_Mask = lCurrentItem.X1 + lXFirstBlack
                        lCurrentItem.X2_Mask = lCurrentItem.X1 + lXLastBlack
                        lCurrentItem.Width = lXLastBlack - lXFirstBlack + 1
                        A.BarWidthList(X) = lCurrentItem.Width
                    End If
                    X += 1
                End While
                X = 0
                While (X < RSC)
                    Dim lCI As RowStatisticBar.Item = CType(RS.Items(X), RowStatisticBar.Item)
                    If (Not lCI.Black) Then
                        lCI.Width = 0

                        If (X >= 1) AndAlso (X <= RSC - 2) Then
                            Dim L1 As RowStatisticBar.Item = CType(RS.Items(X - 1), RowStatisticBar.Item)
                            Dim L2 As RowStatisticBar.Item = CType(RS.Items(X + 1), RowStatisticBar.Item)
                            If (L1.Black AndAlso L2.Black) Then
                                lCI.Width = L2.X1_Mask - L1.X2_Mask - 1
                                A.BarWidthList(X) = lCI.Width
                            End If
                        End If
                    End If
                    X += 1
                End While
                ' The trailing white item takes its TrueWidth, the same rule the statistics pass
                ' uses.
                Dim T As RowStatisticBar.Item = CType(RS.Items(RSC - 1), RowStatisticBar.Item)
                If (Not T.Black) Then
                    T.Width = T.TrueWidth
                    A.BarWidthList(RSC - 1) = T.Width
                End If
                ' Rows that produce a vector equal to one already stored are dropped, comparing
                ' entry by entry.
                Dim lExists As Boolean = WidthExists(A, pWidthList)
                If Not lExists Then
                    pWidthList.Add(A)
                End If
                Y += 1
            End While
            Return lSuccess
        Catch ex As Exception
            Dim lMessage As String = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Recomputes only the white gaps and writes them into pWidthItem, using the X1_Mask and
    ''' X2_Mask already stored on the black items. It applies the same neighbour rule and gap
    ''' formula as the width passes above. No pixels are scanned, so the result reflects whichever
    ''' scan row last set the masks. Exceptions are swallowed, and the method returns True in every
    ''' case.
    ''' </summary>
    Private Function GetWidthsDimension2(ByVal RS As RowStatisticBar, ByVal pWidthItem As WidthItem) As Boolean
        Dim X As Integer = 0
        Dim RSC As Integer = RS.Items.Count
        Dim lHV As New HashValue
        Try
            X = 0
            While (X < RSC)
                Dim lCI As RowStatisticBar.Item = CType(RS.Items(X), RowStatisticBar.Item)
                If (Not lCI.Black) Then
                    lCI.Width = 0
                    If (X >= 1) AndAlso (X <= RSC - 2) Then
                        Dim L1 As RowStatisticBar.Item = CType(RS.Items(X - 1), RowStatisticBar.Item)
                        Dim L2 As RowStatisticBar.Item = CType(RS.Items(X + 1), RowStatisticBar.Item)
                        If (L1.Black AndAlso L2.Black) Then
                            lCI.Width = L2.X1_Mask - L1.X2_Mask - 1
                            pWidthItem.BarWidthList(X) = lCI.Width
                        End If
                    End If
                End If
                X += 1
            End While
        Catch ex As Exception
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Loads candidate pIndex into the items' Width fields, which are what ProcessBarcode decodes
    ''' from. It returns False without changes for a null list, an index at or past the end, or a
    ''' candidate whose length differs from the item count. A negative index raises inside the Try
    ''' and also yields False. Example: a list of 5 candidates accepts pIndex 0 to 4.
    ''' </summary>
    Public Function GetOneWidth(ByVal RS As RowStatisticBar, ByVal pWidthlist As ArrayList, ByVal pIndex As Integer) As Boolean
        Dim X As Integer = 0
        Dim W As Integer = 0
        Dim WC As Integer = 0
        Dim RSC As Integer = 0
        Dim lWidth As Integer = 0
        Dim lItem As RowStatisticBar.Item
        Try
            If (pWidthlist Is Nothing) Then
                Return False
            End If
            If (pWidthlist.Count <= pIndex) Then
                Return False
            End If
            Dim lWidthItem As WidthItem = CType(pWidthlist(pIndex), WidthItem)
            WC = lWidthItem.BarWidthList.Length
            RSC = RS.Items.Count
            If (WC <> RSC) Then
                Return False
            End If
            X = 0
            While (X < WC)
                lWidth = lWidthItem.BarWidthList(X)
                lItem = CType(RS.Items(X), RowStatisticBar.Item)
                lItem.Width = lWidth
                X += 1
            End While
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Compares pWidthItem by value against each stored vector, entry by entry over the stored
    ''' vector's length, and returns True on the first full match. An empty list returns False at
    ''' once. Any exception, such as a stored vector longer than pWidthItem, returns True, so
    ''' callers treat the candidate as a duplicate and do not add it.
    ''' </summary>
    Public Function WidthExists(ByVal pWidthItem As WidthItem, ByVal pWidthList As ArrayList) As Boolean
        Dim X As Integer = 0
        Dim W1 As Integer = 0
        Dim W2 As Integer = 0
        Dim lWidthItem As WidthItem
        Dim lExists As Boolean = False
        Dim lW As Integer = 0
        Try
            If (pWidthList.Count = 0) Then
                Return False
            End If
            X = 0
            While (X < pWidthList.Count)
                lWidthItem = CType(pWidthList(X), WidthItem)
                lExists = True
                lW = 0
                While (lW < lWidthItem.BarWidthList.Length)
                    W1 = pWidthItem.BarWidthList(lW)
                    W2 = lWidthItem.BarWidthList(lW)
                    If (W1 <> W2) Then
                        lExists = False
                        Exit While
                    End If
                    lW += 1
                End While
                If (lExists) Then
                    Return True
                End If
                X += 1
            End While
            Return False
        Catch ex As Exception
            Dim lMessage As String = ex.Message
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Replaces pWidthList with a new list of width candidates for ProcessOneBarcodeType to try in
    ''' order. The TrueWidth candidate comes first. Only horizontal rows get measured candidates:
    ''' statistics over the full mask height, then the upper half, then the lower half, then one
    ''' candidate per distinct scan row. Example: Y1_Mask = 20 and Y2_Mask = 31 give lY = 20 + 11 \
    ''' 2 = 25, so the halves cover rows 20 to 24 and 25 to 30. The list is handed back through
    ''' ByRef even when the result is False.
    ''' </summary>
    Public Function CreateWidthList(ByVal RS As RowStatisticBar, ByRef pWidthList As ArrayList) As Boolean
        pWidthList = New ArrayList
        Dim lSuccess As Boolean = True
        Dim lSuccessA As Boolean = True
        Dim lSuccessB As Boolean = True
        Dim lY As Integer = 0
        Try
            lSuccess = Process_Width_Initial(RS, pWidthList)
            If (RS.Orientation = RowStatisticBar.RowOrientationTypes.Horizontal) Then
                If (lSuccess) Then
                    lY = RS.Y2_Mask - RS.Y1_Mask
                    lY = lY \ 2
                    lY = RS.Y1_Mask + lY
                    ' Each call resets the accumulators, so the three ranges yield independent
                    ' mean, minimum and maximum candidates. Only the last call's result remains in
                    ' lSuccessA and gates the per-row pass.
                    lSuccessA = Process_Width_Statistics(RS, pWidthList, RS.Y1_Mask, RS.Y2_Mask)
                    lSuccessA = Process_Width_Statistics(RS, pWidthList, RS.Y1_Mask, lY)
                    GL.IntegerDivideRound(RS.Y2_Mask, 2)
                    lSuccessA = Process_Width_Statistics(RS, pWidthList, lY, RS.Y2_Mask)
                    If (lSuccessA) Then
                        lSuccessB = Process_Width_Iterate(RS, pWidthList)
                    End If
                End If
            End If
            ' Success needs every stage that ran to succeed. For a non-horizontal row, lSuccessA
            ' and lSuccessB keep their initial True, so only the initial candidate decides.
            If lSuccess AndAlso lSuccessA AndAlso lSuccessB Then
            Else
                Return False
            End If
            If (pWidthList Is Nothing) Then
                Return False
            End If
            If (pWidthList.Count = 0) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Applies the bar-count test that matches pBarcodeType. The Code 128 variants share one test,
    ''' as do the two Code 39 types, the two Code 93 types, and EAN-13 with UPC-A. A passing test
    ''' jumps to MySubEnd so no later block runs; a failing one falls through to checks keyed to
    ''' other types. A type without a test here, including All, returns False.
    ''' </summary>
    Public Function ValidateBarcodeType(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean
        Dim lSuccess As Boolean = False
        Try
            '-----------------------------------------------------------------------------------------------------------------'
            '   Stage 1:  Determine Validity of Barcode                                                                       '
            'Validate_Codabar()            ; Minimum  12 Bars       ;bars = 4 * cnt               ; [(bars mod 4) = 0]           '
            'Validate_Code128()            ; Minimum   4 Bars       ;bars = 1 + (3 * cnt)         ; [((bars - 1) mod 3) = 0]     '
            'Validate_Code39()             ; Rejected below 8 Bars when (bars mod 5) <> 0                                        '
            'Validate_Code93()             ; Minimum  16 Bars       ;bars = 1 + (3 * cnt)         ; [((bars - 1) mod 3) = 0]     '
            'Validate_EAN13()              ; Minimum  30 Bars       ;bars = 3 + (6 * cnt)         ; [bars = 30]                  '
            'Validate_2of5Int()            ; Minimum   9 Bars       ;bars = 4 + (5 * cnt)         ; [((bars - 4) mod 5) = 0]     '
            'Validate_2of5()               ; Minimum  11 Bars       ;bars = 6 + (5 * cnt)         ; [((bars - 6) mod 5) = 0]     '
            '-----------------------------------------------------------------------------------------------------------------'
            If (pBarcodeType = BarcodeTypes.Codabar) Then
                If (Validate_Codabar(RS)) Then
                    lSuccess = True
                End If
            Else
                If (pBarcodeType = BarcodeTypes.Code128) OrElse _
                    (pBarcodeType = BarcodeTypes.Code128A) OrElse _
                    (pBarcodeType = BarcodeTypes.Code128B) OrElse _
                    (pBarcodeType = BarcodeTypes.Code128C) Then
                    If (Validate_Code128(RS)) Then
                        lSuccess = True
                        GoTo MySubEnd
                    End If
                End If
                If (pBarcodeType = BarcodeTypes.Code39) OrElse (pBarcodeType = BarcodeTypes.Code39Extended) Then
                    If (Validate_Code39(RS)) Then
                        lSuccess = True
                        GoTo MySubEnd
                    End If
                End If
                If (pBarcodeType = BarcodeTypes.Code93) OrElse (pBarcodeType = BarcodeTypes.Code93Extended) Then
                    If (Validate_Code93(RS)) Then
                        lSuccess = True
                        GoTo MySubEnd
                    End If
                End If
                If (pBarcodeType = BarcodeTypes.EAN_13) OrElse (pBarcodeType = BarcodeTypes.UPC_A) Then
                    If (Validate_EAN13(RS)) Then
                        lSuccess = True
                        GoTo MySubEnd
                    End If
                End If
                If (pBarcodeType = BarcodeTypes.Interleaved2of5) Then
                    If (Validate_2of5Int(RS)) Then
                        lSuccess = True
                    End If
                ElseIf (pBarcodeType = BarcodeTypes.Standard2of5) Then
                    If (Validate_2of5(RS)) Then
                        lSuccess = True
                    End If
                ElseIf (pBarcodeType = BarcodeTypes.UPC_A) Then
                    If (Validate_EAN13(RS)) Then
                        lSuccess = True
                    End If
                End If
            End If
MySubEnd:
            Return lSuccess
        Catch ex As Exception
            Dim lEx As String = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Trims end items from RS.Items in place before decoding. Code 93 and Code 128 lose the first
    ''' and last item, and EAN-13 and UPC-A lose the first item. The two 2 of 5 types lose an end
    ''' item only when it is white, and Code 39 and Codabar are left as they are. Because the
    ''' removal is permanent, ProcessOneBarcode restores the items before each type it tries.
    ''' </summary>
    Public Function PreProcess(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean
        Try
            '-----------------------------------------------------------------------------------------------------------------'
            'TYPE   TEMPLATE                OPERATION         MINIMUM   BARS          PROCESS IDENTIFIER                       '
            '-----------------------------------------------------------------------------------------------------------------'
            '       SPACE|* * *   BARS       DELETE SPACES     12 BARS   BARS         ATTENTION CHARACTERS  *        *  *      '
            'Codabar GUARDIAN              DELETE END PAIR            5 PAIRS                                       *  *  *  *'
            '                                                                                               G   U   A   R   D'
            'Code128     START  BARS  STOP    Trim begin and end    8 BARS        START A  START B  START C  Each 6 BARS      '
            '-----------------------------------------------------------------------------------------------------------------'
            '                                 DELETE WHITE SPACE                      FDEFh  Bah  58Gh  F...   LP...           ' 
            'Code 39                          OPTIONAL DELETE SPACE   4 BARS        * F D D D D F D D D * D D F F D D D F Ah  '
            'Code 93                          DELETE START STOP       4 BARS         D D D  [ }                               '
            '-----------------------------------------------------------------------------------------------------------------'
            'EAN-13      !           BARS     Delete white box        27 BARS    Start  Center  Stop       Each       27 BARS  '
            '-----------------------------------------------------------------------------------------------------------------'
            'Int 2 OF 5    BARS   STOP        Verify start and end    9 BARS            Start   Stop                           '
            'N 2 OF 5                         Verify start and end   11 BARS            Start   Stop                           '
            'UPC-A  Band   BARS   Band        Verify first band bar  12 BARS                             IGNORE             P12 '
            '-----------------------------------------------------------------------------------------------------------------'
            If (pBarcodeType = BarcodeTypes.Code93) OrElse (pBarcodeType = BarcodeTypes.Code93Extended) Then
                ' A row with fewer than 2 items is left untouched rather than partly trimmed.
                If (RS.Items.Count >= 2) Then
                    RS.Items.RemoveAt(RS.Items.Count - 1)
                    RS.Items.RemoveAt(0)
                End If
            End If
            If (pBarcodeType = BarcodeTypes.EAN_13) OrElse (pBarcodeType = BarcodeTypes.UPC_A) Then
                If (RS.Items.Count >= 1) Then
                    RS.Items.RemoveAt(0)
                End If
            End If
            If (pBarcodeType = BarcodeTypes.Code128) OrElse _
               (pBarcodeType = BarcodeTypes.Code128A) OrElse _
               (pBarcodeType = BarcodeTypes.Code128B) OrElse _
               (pBarcodeType = BarcodeTypes.Code128C) Then
                If (RS.Items.Count >= 2) Then
                    RS.Items.RemoveAt(RS.Items.Count - 1)
                    RS.Items.RemoveAt(0)
                End If
            End If
            ' Each end is tested on its own, so a row that already starts and ends on black items
            ' is unchanged. With exactly 2 white items, both are removed and the list becomes
            ' empty.
            If (pBarcodeType = BarcodeTypes.Interleaved2of5) OrElse (pBarcodeType = BarcodeTypes.Standard2of5) Then
                If (RS.Items.Count >= 2) Then
                    Dim lItem As RowStatisticBar.Item
                    lItem = CType(RS.Items(RS.Items.Count - 1), RowStatisticBar.Item)
                    If (Not lItem.Black) Then
                        RS.Items.RemoveAt(RS.Items.Count - 1)
                    End If
                    lItem = CType(RS.Items(0), RowStatisticBar.Item)
                    If (Not lItem.Black) Then
                        RS.Items.RemoveAt(0)
                    End If
                End If
            End If
            ' RS.Count is set from the trimmed list so that both report the same size.
            RS.Count = RS.Items.Count
            Return True
        Catch ex As Exception
            Dim lx As String = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Clears every decode output before a candidate is tried, so characters, values, checksums and
    ''' status left by a failed candidate do not carry into the next one.
    ''' </summary>
    Private Sub ResetRow(ByVal RS As RowStatisticBar)
        RS.Characters.Clear()
        RS.BarcodeValue = ""
        RS.BarcodeRawValue = ""
        RS.StatusCode = StatusCodeTypes.No_Error
        RS.StatusMessage = ""
        RS.CheckSum = 0
        RS.CheckSum2 = 0
    End Sub
    ''' <summary>
    ''' Marks the row Deleted when the type was undefined, when the trimmed value has at most one
    ''' character, or when it is no longer than InvalidCount. Example: a value of "AB3" with
    ''' InvalidCount 3 is deleted, while with InvalidCount 2 it survives. This method sets Deleted
    ''' but never clears it, so a row deleted earlier stays rejected. True means the row survives
    ''' and its StatusCode is No_Error.
    ''' </summary>
    Public Function PostValidateBarcode(ByVal RS As RowStatisticBar) As Boolean
        '----------------------------------------------------------------------------------'
        '   Stage 2:  Lettering Validity.                                                  '
        '      Post Processing of RowStatisticBar Item                                     '
        '   Remove SubStandard Codes.                                                      '
        '----------------------------------------------------------------------------------'
        If (RS.StatusCode = StatusCodeTypes.Undefined_Barcode) Then
            RS.Deleted = True
        End If
        If (RS.BarcodeValue.Trim.Length <= 1) Then
            RS.Deleted = True
        End If
        If (RS.BarcodeValue.Trim.Length <= RS.InvalidCount) Then
            RS.Deleted = True
        End If
        If (RS.Deleted) Then
            Return False
        Else
            If (RS.StatusCode = StatusCodeTypes.No_Error) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Decodes one row as the configured BarcodeType or, when that is All, as every type whose
    ''' bar-count test passes. A row rejected outright is marked Undefined_Barcode and Deleted, and
    ''' the method still returns True, so True alone does not mean a value was read. In the All path
    ''' the result is AutoProcessValidator's verdict over the per-type rows; in the single-type path
    ''' it is ProcessOneBarcodeType's decode result. Exceptions return False.
    ''' </summary>
    Public Function ProcessOneBarcode(ByVal pRS As RowStatisticBar) As Boolean
        Dim lSuccess As Boolean = False
        Dim lBValid As Boolean = False
        Dim lCancelled As Boolean = False
        If (mAbort) Then
            Return False
        End If
        Try
            If (Me.BarcodeType = BarcodeTypes.All) Then
                ' Scratch holders, one per type. Each receives its type's Valid flag now and,
                ' after decoding, the outcome copied from pRS, because pRS is overwritten by every
                ' later trial.
                Dim lRSCode39 As New RowStatisticBar
                Dim lRSCode93 As New RowStatisticBar
                Dim lRSCodabar As New RowStatisticBar
                Dim lRSCode2of5 As New RowStatisticBar
                Dim lRSCode2of5Int As New RowStatisticBar
                Dim lRSEAN13 As New RowStatisticBar
                Dim lRSCode128 As New RowStatisticBar
                lRSCode39.Valid = Validate_Code39(pRS)
                lRSCode128.Valid = Validate_Code128(pRS)
                lRSCode2of5.Valid = Validate_2of5(pRS)
                lRSCode2of5Int.Valid = Validate_2of5Int(pRS)
                lRSCode93.Valid = Validate_Code93(pRS)
                lRSCodabar.Valid = Validate_Codabar(pRS)
                lRSEAN13.Valid = Validate_EAN13(pRS)
                ' Because of the nesting, the row is rejected here only when all seven tests fail.
                If (lRSCode128.Valid = False) Then
                    If (lRSCode39.Valid = False) Then
                        If (lRSCode2of5.Valid = False) Then
                            If (lRSCode2of5Int.Valid = False) Then
                                If (lRSCode93.Valid = False) Then
                                    If (lRSCodabar.Valid = False) Then
                                        If (lRSEAN13.Valid = False) Then
                                            pRS.StatusCode = StatusCodeTypes.Undefined_Barcode
                                            pRS.StatusMessage = ST.BAD_Barcode_Types
                                            pRS.Deleted = True
                                            Return True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' PreProcess removes items in place, so the items are backed up once here and
                ' RestoreItems is called before each trial.
                pRS.BackupItems()
                If (lRSCode39.Valid) Then
                    pRS.RestoreItems()
                    lBValid = PreProcess(pRS, BarcodeTypes.Code39)
                    If (lBValid) Then
                        ' In this path Code 39 is decoded as Code39Extended and Code 93 as
                        ' Code93Extended, although PreProcess receives the plain type, which it
                        ' trims the same way.
                        lSuccess = ProcessOneBarcodeType(pRS, BarcodeTypes.Code39Extended)
                        CopyResults(lRSCode39, pRS)
                    End If
                End If
                If (lRSCode128.Valid) Then
                    pRS.RestoreItems()
                    lBValid = PreProcess(pRS, BarcodeTypes.Code128)
                    If (lBValid) Then
                        lSuccess = ProcessOneBarcodeType(pRS, BarcodeTypes.Code128)
                        CopyResults(lRSCode128, pRS)
                    End If
                End If
                If (lRSCode2of5.Valid) Then
                    pRS.RestoreItems()
                    lBValid = PreProcess(pRS, BarcodeTypes.Standard2of5)
                    If (lBValid) Then
                        lSuccess = ProcessOneBarcodeType(pRS, BarcodeTypes.Standard2of5)
                        CopyResults(lRSCode2of5, pRS)
                    End If
                End If
                If (lRSCode2of5Int.Valid) Then
                    pRS.RestoreItems()
                    lBValid = PreProcess(pRS, BarcodeTypes.Interleaved2of5)
                    If (lBValid) Then
                        lSuccess = ProcessOneBarcodeType(pRS, BarcodeTypes.Interleaved2of5)
                        CopyResults(lRSCode2of5Int, pRS)
                    End If
                End If
                If (lRSCode93.Valid) Then
                    pRS.RestoreItems()
                    lBValid = PreProcess(pRS, BarcodeTypes.Code93)
                    If (lBValid) Then
                        lSuccess = ProcessOneBarcodeType(pRS, BarcodeTypes.Code93Extended)
                        CopyResults(lRSCode93, pRS)
                    End If
                End If
                If (lRSCodabar.Valid) Then
                    pRS.RestoreItems()
                    lBValid = PreProcess(pRS, BarcodeTypes.Codabar)
                    If (lBValid) Then
                        lSuccess = ProcessOneBarcodeType(pRS, BarcodeTypes.Codabar)
                        CopyResults(lRSCodabar, pRS)
                    End If
                End If
                If (lRSEAN13.Valid) Then
                    pRS.RestoreItems()
                    lBValid = PreProcess(pRS, BarcodeTypes.EAN_13)
                    If (lBValid) Then
                        lSuccess = ProcessOneBarcodeType(pRS, BarcodeTypes.EAN_13)
                        CopyResults(lRSEAN13, pRS)
                    End If
                End If
                ' The individual trial results in lSuccess do not decide the return. The row
                ' counts as read if any tried type ended with No_Error, and pRS keeps whatever the
                ' last trial left.
                lCancelled = AutoProcessValidator(pRS, lRSCode39, lRSCode128, lRSCode2of5, lRSCode2of5Int, lRSCode93, lRSCodabar, lRSEAN13)
            Else
                ' A single configured type must pass its bar-count test and then PreProcess.
                ' Either failure deletes the row with its own StatusMessage and returns True.
                lBValid = ValidateBarcodeType(pRS, Me.BarcodeType)
                If (lBValid = False) Then
                    pRS.StatusCode = StatusCodeTypes.Undefined_Barcode
                    pRS.StatusMessage = ST.Not_Consistent_With_Barcode_Type
                    pRS.Deleted = True
                    Return True
                End If
                lBValid = PreProcess(pRS, Me.BarcodeType)
                If (lBValid = False) Then
                    pRS.StatusCode = StatusCodeTypes.Undefined_Barcode
                    pRS.StatusMessage = ST.Bad_Syntax
                    pRS.Deleted = True
                    Return True
                End If
                lCancelled = ProcessOneBarcodeType(pRS, Me.BarcodeType)
            End If
            Return lCancelled
        Catch ex As Exception
            Dim lMessage As String = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Copies the decode outcome from the working row into a per-type holder: type, value, status
    ''' and the valid and invalid counts. Items and characters are not copied.
    ''' </summary>
    Private Sub CopyResults(ByVal pRSTarget As RowStatisticBar, ByVal pRSSource As RowStatisticBar)
        pRSTarget.BarcodeType = pRSSource.BarcodeType
        pRSTarget.BarcodeValue = pRSSource.BarcodeValue
        pRSTarget.StatusCode = pRSSource.StatusCode
        pRSTarget.StatusMessage = pRSSource.StatusMessage
        pRSTarget.ValidCount = pRSSource.ValidCount
        pRSTarget.InvalidCount = pRSSource.InvalidCount
    End Sub
    ''' <summary>
    ''' True when any holder both passed its bar-count test and ended with No_Error. AndAlso binds
    ''' tighter than OrElse, so each Valid check pairs with its own StatusCode. By position, the
    ''' arguments are the caller's Code 39, Code 128, standard 2 of 5, interleaved 2 of 5, Code 93,
    ''' Codabar and EAN-13 rows, whatever the parameter names suggest.
    ''' </summary>
    Private Function AutoProcessValidator(ByVal pRSFinal As RowStatisticBar, ByVal pRS39 As RowStatisticBar, ByVal pRS128 As RowStatisticBar, ByVal pRSI2OF5 As RowStatisticBar, ByVal pRS92 As RowStatisticBar, ByVal pRS93 As RowStatisticBar, ByVal pRSA As RowStatisticBar, ByVal pRSAUTOUPCEAN13 As RowStatisticBar) As Boolean
        If (pRS39.Valid) AndAlso (pRS39.StatusCode = StatusCodeTypes.No_Error) OrElse _
        (pRS128.Valid AndAlso pRS128.StatusCode = StatusCodeTypes.No_Error) OrElse _
        (pRSI2OF5.Valid AndAlso pRSI2OF5.StatusCode = StatusCodeTypes.No_Error) OrElse _
        (pRS92.Valid AndAlso pRS92.StatusCode = StatusCodeTypes.No_Error) OrElse _
        (pRS93.Valid AndAlso pRS93.StatusCode = StatusCodeTypes.No_Error) OrElse _
        (pRSA.Valid AndAlso pRSA.StatusCode = StatusCodeTypes.No_Error) OrElse _
        (pRSAUTOUPCEAN13.Valid AndAlso pRSAUTOUPCEAN13.StatusCode = StatusCodeTypes.No_Error) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds the width candidates, then for each one in order resets the row's outputs, loads the
    ''' widths and decodes, stopping at the first success. Post-validation then judges the state the
    ''' last attempt left, and only a surviving row goes on to ResolveBarcodeValue. The return is
    ''' the decode result alone, so it can be True for a row that PostValidateBarcode deletes.
    ''' CreateWidthList's result does not stop the loop, which runs over however many candidates the
    ''' list holds.
    ''' </summary>
    Private Function ProcessOneBarcodeType(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean
        Dim lGood As Boolean = False
        Dim lSuccess As Boolean = False
        Dim X As Integer = 0
        Dim lWidthList As New ArrayList
        lGood = CreateWidthList(RS, lWidthList)
        ' The type is set before the loop as well as in ProcessBarcode, so the row carries it even
        ' when the list is empty and no candidate is tried.
        RS.BarcodeType = pBarcodeType
        X = 0
        While (X < lWidthList.Count)
            ResetRow(RS)
            lGood = GetOneWidth(RS, lWidthList, X)
            lSuccess = ProcessBarcode(RS, pBarcodeType)
            If (lSuccess) Then
                Exit While
            End If
            X += 1
        End While
        lGood = PostValidateBarcode(RS)
        If lGood Then
            ResolveBarcodeValue(RS)
        End If

        Return lSuccess
    End Function
    ''' <summary>
    ''' Dispatches to the decoder for pBarcodeType. Variants of one family share a decoder that
    ''' receives the exact type, except Codabar, whose decoder takes only the row. An unlisted type,
    ''' including All, is marked Undefined_Barcode and returns False.
    ''' </summary>
    Private Function ProcessBarcode(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean
        Dim lGood As Boolean = False
        Dim lSuccess As Boolean = False
        RS.BarcodeType = pBarcodeType
        Select Case pBarcodeType
            Case BarcodeTypes.Code39, BarcodeTypes.Code39Extended
                lSuccess = Process_Code39(RS, pBarcodeType)
            Case BarcodeTypes.Code128, BarcodeTypes.Code128A, BarcodeTypes.Code128B, BarcodeTypes.Code128C
                lSuccess = Process_Code128(RS, pBarcodeType)
            Case BarcodeTypes.Standard2of5
                lSuccess = Process_2of5(RS, pBarcodeType)
            Case BarcodeTypes.Interleaved2of5
                lSuccess = Process_2of5Int(RS, pBarcodeType)
            Case BarcodeTypes.Code93, BarcodeTypes.Code93Extended
                lSuccess = Process_Code93(RS, pBarcodeType)
            Case BarcodeTypes.Codabar
                lSuccess = Process_Codabar(RS)
            Case BarcodeTypes.EAN_13, BarcodeTypes.UPC_A
                lSuccess = Process_EAN13(RS, pBarcodeType)
            Case Else
                RS.StatusCode = StatusCodeTypes.Undefined_Barcode
                lSuccess = False
        End Select
        ' LogStatusCode runs whether or not the decode succeeded.
        LogStatusCode(RS, pBarcodeType)
        Return lSuccess
    End Function
#End Region
End Class
