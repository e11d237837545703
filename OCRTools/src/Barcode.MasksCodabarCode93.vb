Imports OCRTools.Segment
Imports OCRTools.RowStatisticBar

Partial Public NotInheritable Class Barcode

#Region "Class Variables"

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' This processing will evaluation the black and white pixels and will set the row mask values to make these portions invalid, while shrinking the barcode
    ''' valid line to only include barcode ink.  This is used to correctly identify like barcodes where items overlap rows.  The black portions of the parent 
    ''' row in which a portion goes beyond the parent can be invalid.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CalculateBarcodeMasks()

        Try
            SG.BarList.Sort()
            Dim sRSB As RowStatisticBar                                                 'Row Statistics object for current row data
            Dim RSBI As RowStatisticBar.Item
            For x = 0 To SG.BarList.Count - 1                                           'Step through each row evaluation object

                sRSB = DirectCast(SG.BarList(x), RowStatisticBar)                      'Convert current row object to a row statistic bar object

                ' The mask starts as the row bounds and only shrinks. Each black item raises the
                ' left and top edges and lowers the right and bottom edges, so the mask ends as
                ' the area common to all black items. A row with no black items keeps its full
                ' bounds.
                sRSB.X1_Mask = sRSB.X1                                                  'Set the left mask
                sRSB.X2_Mask = sRSB.X2                                                  'Set the Right side of the mask
                sRSB.Y1_Mask = sRSB.Y1                                                  'Set the top of the mask
                sRSB.Y2_Mask = sRSB.Y2                                                  'Set the bottom of the mask

                For y = 0 To sRSB.Items.Count - 1                                       'Step through each item within the current row
                    RSBI = CType(sRSB.Items(y), RowStatisticBar.Item)                   'Convert the item object to a row item object
                    ' Every item, black or white, gets TrueWidth equal to its measured Width here.
                    RSBI.TrueWidth = RSBI.Width                                         'Set the true width to the required width

                    If RSBI.Black Then
                        If RSBI.X1 > sRSB.X1_Mask Then sRSB.X1_Mask = RSBI.X1           'Set the left mask
                        If RSBI.X2 < sRSB.X2_Mask Then sRSB.X2_Mask = RSBI.X2           'Set the right side of the mask
                        If RSBI.Y1 > sRSB.Y1_Mask Then sRSB.Y1_Mask = RSBI.Y1           'Set the top of the mask
                        If RSBI.Y2 < sRSB.Y2_Mask Then sRSB.Y2_Mask = RSBI.Y2           'Set the lower value for the mask
                    End If
                Next y
            Next x
        Catch ex As Exception
            ' Any exception ends the pass for the remaining rows and is not raised to the caller.
            Dim msg As String = ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' This processing will search through the Row Statistic Bar objects and looks to merge small barcodes with one or more letter characters together.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub MergeBarcodes()

        SG.BarList.Sort()                                                               'Sort the Row statistics bar list
        Dim RSB_Current As RowStatisticBar                                              'Primary Current Row Statistic Bar Object (Barcode)
        Dim RSB_Search As RowStatisticBar                                               'Search Row statistic bar object
        Dim RSBI_Last_Current As RowStatisticBar.Item                                   'Last item of the current bar
        Dim RSBI_First_Compare As RowStatisticBar.Item
        Dim RSBI_Last_Compare As RowStatisticBar.Item
        Dim RSBI_Insert As RowStatisticBar.Item
        Dim CurrentFirstBarWidth As Integer                                             'Current first bar width
        Dim CompareFirstBarWidth As Integer                                             'Compare first bar width
        Dim MinFirstBarWidth As Integer                                                 'Minimum first bar width
        Dim DistanceBetween As Integer                                                  'Track the distance between bars
        Dim Current_Height As Integer                                                   'Height of current bar
        Dim Compare_Height As Integer                                                   'Height of Compare Row
        Dim ItemCountt As Integer                                                       'Number of items in compare row
        Dim ItemSequence As Integer                                                     'Current row item sequence number

        For x = 0 To SG.BarList.Count - 1                                               'Step through each recorded bar

            RSB_Current = DirectCast(SG.BarList(x), RowStatisticBar)                    'Convert currently selected row object
            ' Every row must hold at least one item. A row whose last item is white is never
            ' extended.
            RSBI_Last_Current = DirectCast(RSB_Current.Items(RSB_Current.Items.Count - 1), RowStatisticBar.Item)                        'Get the last row item of the current bar
            CurrentFirstBarWidth = VerifyCompleteness(RSB_Current)

            If RSB_Current.Orientation = RowStatisticBar.RowOrientationTypes.Horizontal Then                                            'Only process horizontal orientation bars
                If (RSB_Current.Deleted = False) Then                               'Only process non deleted bar objects

                    For y = 0 To SG.BarList.Count - 1                               'Begin stepping through each bar from the beginning looking for compatible bars

                        RSB_Search = DirectCast(SG.BarList(y), RowStatisticBar)    'Convert searched row object
                        RSBI_First_Compare = DirectCast(RSB_Search.Items(0), RowStatisticBar.Item)                  'Get the first row item in the searched bar
                        RSBI_Last_Compare = DirectCast(RSB_Search.Items(1), RowStatisticBar.Item)                   'Get the second row item of the the searched bar

                        ' A searched row of this orientation is dropped outright if it starts with
                        ' a black item or its second item is white. Only rows that open
                        ' white-then-black can be appended. Reading Items(0) and Items(1) requires
                        ' every row in the list to hold at least two items. Rows of the other
                        ' orientation fall to the else branch, where the orientation test leaves
                        ' them untouched.
                        If (RSBI_First_Compare.Black = True OrElse RSBI_Last_Compare.Black = False) AndAlso RSB_Search.Orientation = RowStatisticBar.RowOrientationTypes.Horizontal Then                'Is the searched start or stop bar mark as valid or is the last row not black
                            RSB_Search.Count = 0                                        'Set the searched row item count to 0
                            RSB_Search.BarCount = 0                                     'Set the searched row bar count to 0
                            RSB_Search.Deleted = True                                   'Mark row as deleted
                        Else                                                            'Searched bar has a valid start and does have a valid stop bar.

                            If RSBI_Last_Current.Black AndAlso RSB_Search.Orientation = RowStatisticBar.RowOrientationTypes.Horizontal AndAlso
                                RSB_Search.Deleted = False Then                         'Is the current last black bar black?
                                CompareFirstBarWidth = VerifyCompleteness(RSB_Search)
                                ' The smaller of the two narrowest black widths sets the gap limit
                                ' below. A row with no black item gives -1, so the limit is
                                ' negative and no gap can pass.
                                If CurrentFirstBarWidth < CompareFirstBarWidth Then
                                    MinFirstBarWidth = CurrentFirstBarWidth
                                Else
                                    MinFirstBarWidth = CompareFirstBarWidth
                                End If

                                ' This is the gap when the searched row starts after the current
                                ' one ends, and the overlap otherwise. Either result is at least
                                ' 1.
                                If RSB_Search.X1 > RSB_Current.X2 Then
                                    DistanceBetween = (RSB_Search.X1 - RSB_Current.X2) + 1
                                Else
                                    DistanceBetween = (RSB_Current.X2 - RSB_Search.X1) + 1
                                End If

                                ' Only distinct, live rows are joined, and only when their
                                ' vertical ranges overlap and the gap or overlap is under five
                                ' narrowest bars. Example: a narrowest bar of 3 allows at most 14
                                ' pixels.
                                If RSB_Current.Sequence <> RSB_Search.Sequence AndAlso                                 'Is this a different bar
                                RSB_Search.Deleted = False AndAlso                                      'Is this a deleted row
                                RSB_Current.Y2 > RSB_Search.Y1 AndAlso                                  'Searched row bottom evaluation
                                RSB_Current.Y1 < RSB_Search.Y2 AndAlso                                  'Searched row top evaluation
                                DistanceBetween < MinFirstBarWidth * 5 Then                             'Distance between less than minimum black width

                                    Current_Height = (RSB_Current.Y2 - RSB_Current.Y1) + 1              'Get the current height
                                    Compare_Height = (RSB_Search.Y2 - RSB_Search.Y1) + 1                'Get the compare height

                                    ' Both rows must reach past each other's middle. Each row's
                                    ' band, from 49% of its height below its top to 49% above its
                                    ' bottom, must lie inside the other row's span. Example: a
                                    ' current row at Y 10..29 has height 20, so the searched row
                                    ' must start at or above 19.8 and end at or below... at or
                                    ' beyond 19.2. These comparisons are made in Double.
                                    If RSB_Current.Y1 + (0.49 * Current_Height) >= RSB_Search.Y1 AndAlso
                                        RSB_Current.Y2 - (0.49 * Current_Height) <= RSB_Search.Y2 AndAlso
                                        RSB_Search.Y1 + (0.49 * Compare_Height) >= RSB_Current.Y1 AndAlso
                                        RSB_Search.Y2 - (0.49 * Compare_Height) <= RSB_Current.Y2 Then      'New criteria rows must cross into the paret row over

                                        ' The current row's bounds grow to enclose both rows.
                                        If RSB_Search.X1 < RSB_Current.X1 Then RSB_Current.X1 = RSB_Search.X1   'Set parent X1 value
                                        If RSB_Search.X2 > RSB_Current.X2 Then RSB_Current.X2 = RSB_Search.X2   'Set parent X2 value
                                        If RSB_Search.Y1 < RSB_Current.Y1 Then RSB_Current.Y1 = RSB_Search.Y1   'Set parent Y1 Value
                                        If RSB_Search.Y2 > RSB_Current.Y2 Then RSB_Current.Y2 = RSB_Search.Y2   'Set parent Y2 value

                                        ItemCountt = RSB_Search.Items.Count                                     'Set total item count
                                        ' Appended items are numbered from the current item count
                                        ' plus 100000. The vertical pass uses 10000.
                                        ItemSequence = RSB_Current.Items.Count + 100000                         'Set current item sequence
                                        RSBI_First_Compare.Sequence = ItemSequence                             'Set item sequence value
                                        ItemSequence += 1
                                        ' The searched row's leading white item becomes the gap
                                        ' between the two rows, from the current row's last bar to
                                        ' the searched row's first bar. Example: a last bar with
                                        ' TrueRight 120 and a next bar with TrueLeft 130 give a
                                        ' width of 11.
                                        RSBI_First_Compare.Width = RSBI_Last_Compare.TrueLeft - RSBI_Last_Current.TrueRight + 1    'Set item width
                                        ' Both Width and TrueWidth hold the gap, as in the vertical
                                        ' pass.
                                        RSBI_First_Compare.TrueWidth = RSBI_First_Compare.Width                                     'Set item width
                                        RSB_Current.Items.Add(RSBI_First_Compare)                                                'Add item to barcode
                                        RSB_Current.Count += 1                                                                  'Increase item count

                                        ' Item 0 was already added as the gap, and the else branch
                                        ' guarantees it is white. BarCount is therefore only
                                        ' counted from item 1 on.
                                        For i = 1 To ItemCountt - 1                                                 'Step through each item within the deleted row

                                            RSBI_Insert = DirectCast(RSB_Search.Items(i), RowStatisticBar.Item)        'Get next search bar item
                                            RSBI_Insert.Sequence = ItemSequence                                     'Set item sequence value
                                            ItemSequence += 1
                                            RSB_Current.Items.Add(RSBI_Insert)                                            'Add item to row collection
                                            If RSBI_Insert.Black = True Then RSB_Current.BarCount += 1             'Increase bar count
                                            RSB_Current.Count += 1                                                  'Increase item count
                                        Next i
                                        RSBI_Last_Current = DirectCast(RSB_Current.Items(RSB_Current.Items.Count - 1), RowStatisticBar.Item)    'Get the new last row item of the current bar

                                        ' The emptied row stays in the list, marked deleted, until
                                        ' the removal loop at the end. The Deleted checks keep it
                                        ' out of later matches.
                                        RSB_Search.BarCount = 0                                                     'Set deleted row bar count to 0
                                        RSB_Search.Count = 0                                                        'Set deleted row item count
                                        RSB_Search.Deleted = True                                                   'Delete row
                                    End If
                                End If
                            End If
                        End If
                    Next y                                                                              'Get next compare row object
                End If
            End If
        Next x                                                                          'Move to next row to see if it can be hooked into an existing bar

        SG.BarList.Sort()                                                               'Search the bar list collection

        For x = 0 To SG.BarList.Count - 1                                               'Move through each bar

            RSB_Current = DirectCast(SG.BarList(x), RowStatisticBar)                    'Convert currently selected row object
            RSBI_Last_Current = DirectCast(RSB_Current.Items(RSB_Current.Items.Count - 1), RowStatisticBar.Item)                        'Get the last row item of the current bar
            CurrentFirstBarWidth = VerifyCompleteness(RSB_Current)

            ' This repeats the horizontal joining with X and Y swapped and runs after the
            ' horizontal rows are joined. There is no half-height crossing test in this pass.
            If RSB_Current.Orientation = RowStatisticBar.RowOrientationTypes.Vertical AndAlso RSB_Current.Deleted = False Then                                            'Only process vertical orientation bars

                For y = 0 To SG.BarList.Count - 1                               'Begin stepping through each bar from the beginning looking for compatible bars

                    RSB_Search = DirectCast(SG.BarList(y), RowStatisticBar)    'Convert searched row object
                    RSBI_First_Compare = DirectCast(RSB_Search.Items(0), RowStatisticBar.Item)                  'Get the first row item in the searched bar
                    RSBI_Last_Compare = DirectCast(RSB_Search.Items(1), RowStatisticBar.Item)                   'Get the second row item of the the searched bar

                    If (RSBI_First_Compare.Black = True OrElse RSBI_Last_Compare.Black = False) AndAlso RSB_Search.Orientation = RowStatisticBar.RowOrientationTypes.Vertical Then                'Is the searched start or stop bar mark as valid or is the last row not black
                        RSB_Search.Count = 0                                        'Set the searched row item count to 0
                        RSB_Search.BarCount = 0                                     'Set the searched row bar count to 0
                        RSB_Search.Deleted = True                                   'Mark row as deleted
                    Else                                                            'Searched bar has a valid start and does have a valid stop bar.

                        If RSBI_Last_Current.Black AndAlso
                            RSB_Search.Orientation = RowStatisticBar.RowOrientationTypes.Vertical AndAlso
                            RSB_Search.Deleted = False Then                         'Is the current last black bar black?
                            CompareFirstBarWidth = VerifyCompleteness(RSB_Search)
                            If CurrentFirstBarWidth < CompareFirstBarWidth Then
                                MinFirstBarWidth = CurrentFirstBarWidth
                            Else
                                MinFirstBarWidth = CompareFirstBarWidth
                            End If

                            If RSB_Search.Y1 > RSB_Current.Y2 Then
                                DistanceBetween = (RSB_Search.Y1 - RSB_Current.Y2) + 1                                     'Set distance between value
                            Else
                                DistanceBetween = (RSB_Current.Y2 - RSB_Search.Y1) + 1                                     'Set distance between value
                            End If

                            If RSB_Current.Sequence <> RSB_Search.Sequence AndAlso                                      'Is this a different bar
                                RSB_Search.Deleted = False AndAlso                  'Is this a deleted row
                                RSB_Current.X2 > RSB_Search.X1 AndAlso            'Searched row bottom evaluation
                                 RSB_Current.X1 < RSB_Search.X2 AndAlso              'Searched row top evaluation
                                DistanceBetween < MinFirstBarWidth * 5 Then         'Distance between less than minimum black width
                                If RSB_Search.Y1 < RSB_Current.Y1 Then RSB_Current.Y1 = RSB_Search.Y1           'Set parent Y1 Value
                                If RSB_Search.Y2 > RSB_Current.Y2 Then RSB_Current.Y2 = RSB_Search.Y2           'Set parent Y2 value
                                If RSB_Search.X1 < RSB_Current.X1 Then RSB_Current.X1 = RSB_Search.X1           'Set parent X1 value
                                If RSB_Search.X2 > RSB_Current.X2 Then RSB_Current.X2 = RSB_Search.X2           'Set parent X2 value

                                ItemCountt = RSB_Search.Items.Count                                             'Set total item count
                                ItemSequence = RSB_Current.Items.Count + 10000                                  'Set current item sequence
                                RSBI_First_Compare.Sequence = ItemSequence                                      'Set item sequence value
                                ItemSequence += 1                                                               'Increase sequence value
                                ' The gap is measured from the current row's last bar to the
                                ' searched row's first bar, as in the horizontal pass.
                                RSBI_First_Compare.Width = RSBI_Last_Compare.TrueLeft - RSBI_Last_Current.TrueRight + 1    'Set item width
                                ' Both Width and TrueWidth hold the gap here.
                                RSBI_First_Compare.TrueWidth = RSBI_First_Compare.Width                                    'Set item width
                                RSB_Current.Items.Add(RSBI_First_Compare)                                                'Add item to barcode
                                RSB_Current.Count += 1                                                                  'Increase item count

                                For i = 1 To ItemCountt - 1                                                         'Step through each item within the deleted row

                                    RSBI_Insert = DirectCast(RSB_Search.Items(i), RowStatisticBar.Item)                'Get next search bar item
                                    RSBI_Insert.Sequence = ItemSequence                                             'Set item sequence value
                                    ItemSequence += 1                                                               'Increase sequence counter
                                    RSB_Current.Items.Add(RSBI_Insert)                                              'Add item to row collection
                                    If RSBI_Insert.Black = True Then RSB_Current.BarCount += 1                      'Increase bar count
                                    RSB_Current.Count += 1                                                          'Increase item count
                                Next i
                                RSBI_Last_Current = DirectCast(RSB_Current.Items(RSB_Current.Items.Count - 1), RowStatisticBar.Item)    'Get the new last row item of the current bar

                                RSB_Search.BarCount = 0                                                             'Set deleted row bar count to 0
                                RSB_Search.Count = 0                                                                'Set deleted row item count
                                RSB_Search.Deleted = True                                                           'Delete row
                            End If
                        End If
                    End If

                Next
            End If
        Next x                                                                          'Move to next row to see if it can be hooked into an existing bar

        SG.BarList.Sort()                                                               'Search the bar list collection

        ' Rows left with 8 or fewer items after joining are discarded.
        For x = SG.BarList.Count - 1 To 0 Step -1
            RSB_Current = DirectCast(SG.BarList(x), RowStatisticBar)                    'Convert currently selected row object
            If RSB_Current.Items.Count <= 8 Then RSB_Current.Deleted = True                 'Mark item as being deleted.
        Next

        ' One deleted row is removed per scan and the scan restarts, because RemoveAt shifts the
        ' later indexes. The loop ends when a full scan finds no deleted row.
        Dim Found As Boolean = True                 'Flag - Delete row found
        Dim Index As Integer = 0                    'Track total number of iterations
        Do While Found = True
            If Index > SG.BarList.Count Then Found = False          'If the index counter is larger than the number of bars in the bar list then exit
            Index += 1                                      'Increase the index counter

            For i = 0 To SG.BarList.Count - 1               'Process through each bar line

                Found = False                               'Set found flag to false
                If i < SG.BarList.Count Then                 'Is index value within proper boundaries

                    RSB_Current = DirectCast(SG.BarList(i), RowStatisticBar)           'Convert the object to a row statistic bar object
                    If RSB_Current.Deleted Then                    'Is this object marked as deleted
                        SG.BarList.RemoveAt(i)                       'Remove the item from the list
                        Found = True                            'Set the found flag to true
                        Exit For                                'Exit the current for loop and try again
                    End If
                End If
            Next
        Loop
    End Sub

    ''' <summary>
    ''' Returns the narrowest black item's width, and white items never count. Returns -1 when the
    ''' row has no items or no black item. Example: black 4, white 2, black 3 gives 3.
    ''' </summary>
    Private Function VerifyCompleteness(ByVal RSB As RowStatisticBar) As Integer
        Dim RCD As RowStatisticBar.Item
        Dim MinimumWidth As Integer = -1

        For x = 0 To RSB.Items.Count - 1                                                      'Step through each collected row item
            RCD = DirectCast(RSB.Items(x), RowStatisticBar.Item)                                     'Convert the item to a Row Character Data Object
            If MinimumWidth < 0 OrElse MinimumWidth > RCD.Width Then                  'Be sure the minimum width is within boundaries or set
                If RCD.Black = True Then MinimumWidth = RCD.Width                       'If the current item is black then mark the bar width
            End If
        Next x

        Return MinimumWidth
    End Function

    ''' <summary>
    ''' Any status other than No_Error counts as invalid. The counts cover the Characters collection
    ''' as it stands.
    ''' </summary>
    Private Sub DocumentQuantityCounts(ByVal RSB As RowStatisticBar)
        Dim RSC As RowStatisticBar.Character                                             'Row Statistic Character objecj
        Dim Total As Integer = RSB.Characters.Count                                 'Total number of collected characters line
        Dim ValidCount As Integer = 0                                               'Valid character count
        Dim InvalidCount As Integer = 0                                             'Invalid character count

        For x = 0 To Total - 1                                                      'Step through each item
            RSC = DirectCast(RSB.Characters(x), RowStatisticBar.Character)                       'Convert the current object to a row character object
            If RSC.StatusCode = StatusCodeTypes.No_Error Then                   'Is the character valid
                ValidCount = ValidCount + 1                             'Increase the valid character count
            Else                                                            'Invalid character was captured
                InvalidCount = InvalidCount + 1                         'Increase the invalid character count
            End If
        Next x

        RSB.ValidCount = ValidCount                                                 'Set the line valid character count
        RSB.InvalidCount = InvalidCount                                             'Set the invalid line character count

    End Sub

    ''' <summary>
    ''' Returns True when the stored best result beats the current one. The checks run in priority
    ''' order: a value beats a blank, error-free beats an error, any status beats Undefined_Barcode,
    ''' and then fewer invalid characters win. A best result with Undefined_Barcode never wins once
    ''' the first three checks pass.
    ''' </summary>
    Private Function CheckForBestBarcodeMatch(ByVal RSB As RowStatisticBar, first_located As Boolean) As Boolean

        If RSB.BarcodeValue.Trim.Length = 0 AndAlso RSB.BestBarcodeValue.Trim.Length > 0 Then Return True                  'Replace no value item with a value item
        If RSB.StatusCode <> StatusCodeTypes.No_Error AndAlso RSB.BestStatusCode = StatusCodeTypes.No_Error Then Return True        'Replace error with no error
        If RSB.StatusCode = StatusCodeTypes.Undefined_Barcode AndAlso RSB.BestStatusCode <> StatusCodeTypes.Undefined_Barcode Then Return True
        If RSB.BestStatusCode = StatusCodeTypes.Undefined_Barcode Then Return False
        If RSB.InvalidCount > RSB.BestInvalidCount Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Counts are refreshed first, even when the result is not recorded. Blank values and
    ''' Undefined_Barcode results are never recorded.
    ''' </summary>
    Private Sub LogStatusCode(ByVal RSB As RowStatisticBar, pBarcodeType As BarcodeTypes)

        DocumentQuantityCounts(RSB)                                                 'Count valid and invalid characters of current row
        If RSB.BarcodeValue.Trim.Length = 0 Then Return                 'Undefined bar objects
        If RSB.StatusCode = StatusCodeTypes.Undefined_Barcode Then Return

        ' An error-free result replaces a best result that has an error. Otherwise a result is
        ' recorded only if it has fewer invalid characters, or failing that more valid characters,
        ' than the best.
        If RSB.StatusCode = StatusCodeTypes.No_Error AndAlso ((RSB.BestStatusCode <> StatusCodeTypes.No_Error)) Then        'Is this a valid barcode value
            LogBestStatusCode(RSB, pBarcodeType)                      'Log the best status code
            Return                                                    'Exit the processing of the function
        End If

        If RSB.BestInvalidCount > RSB.InvalidCount Then LogBestStatusCode(RSB, pBarcodeType) : Return                               'Is this item a better match?
        If RSB.BestValidCount < RSB.ValidCount Then LogBestStatusCode(RSB, pBarcodeType) : Return
    End Sub

    Private Sub LogBestStatusCode(ByVal RSB As RowStatisticBar, pBarcodeType As BarcodeTypes)

        RSB.BestBarcodeValue = RSB.BarcodeValue                                     'Get the row value
        RSB.BestStatusCode = RSB.StatusCode                                         'Set the row status code
        RSB.BestStatusMessage = RSB.StatusMessage                                   'Set the status code message
        ' BestLength is the total number of characters, valid or not.
        RSB.BestLength = RSB.ValidCount + RSB.InvalidCount                          'Set the length of the barcode
        RSB.BestBarcodeType = pBarcodeType                                          'Set the barcode type
        RSB.BestValidCount = RSB.ValidCount                                         'Set the best valid count
        RSB.BestInvalidCount = RSB.InvalidCount                                     'Set the best invalid count
    End Sub

    ''' <summary>
    ''' This is the reverse of LogBestStatusCode, except that CharacterLength receives BestLength.
    ''' </summary>
    Private Sub RestoreBestStatusCode(ByVal RSB As RowStatisticBar)

        RSB.BarcodeValue = RSB.BestBarcodeValue                                     'Get the row value
        RSB.StatusCode = RSB.BestStatusCode                                         'Set the row status code
        RSB.StatusMessage = RSB.BestStatusMessage                                   'Set the status code message
        RSB.CharacterLength = RSB.BestLength                                        'Set the length of the barcode
        RSB.BarcodeType = RSB.BestBarcodeType                                       'Set the barcode type
        RSB.ValidCount = RSB.BestValidCount                                         'Set the valid count
        RSB.InvalidCount = RSB.BestInvalidCount                                     'Set the invalid count


    End Sub

    '*************************************************************************** 
    'Routine:   Process_Codabar                                                  
    'Purpose:   Processes Codabar characters and stores them in the collection.  
    '***************************************************************************  
    Public Function Process_Codabar(ByVal RS As RowStatisticBar) As Boolean

        Dim Seq_Char As Integer = 0                                                 'Character sequence number
        Dim Seq_Item As Integer                                                     'Character Item sequence
        Dim Min_Width As Integer                                                    'Minimum Character Width
        Dim Item_Value As String = ""                                               'Row Value
        Dim Status_Counter As Integer = 0                                           'Counts total number of character items
        Dim Status_1 As Boolean = True                                              'Character Quality Status Code
        Dim Status_2 As Boolean = True                                              'checksum status
        Dim RSC As New RowStatisticBar.Character()                                           'Create a new character
        Dim RCID As RowStatisticBar.[CharacterItem]                                                'Row character item data
        Dim RSCI As RowStatisticBar.Item                                                'Row Statistic character item object

        Try

            'Character breaks for codabar
            For x = 0 To RS.Count - 1                                               'Step through each row item
                ' Every eighth item starts a new character and is itself skipped as the space
                ' between characters. Each character takes the 7 items after it: items 1–7 form
                ' character 0 and items 9–15 form character 1. Changing x inside the For also
                ' advances the loop. Because Seq_Item restarts at -1, the first stored item of
                ' each character gets sequence -1.
                If x Mod 8 = 0 Then
                    RSC = New RowStatisticBar.Character()                                      'Create a new character
                    RSC.Sequence = Seq_Char                                     'Set the character sequence
                    Seq_Char += 1                                               'Increment sequence counter
                    Seq_Item = -1                                               'Reset seq_item to -1
                    RS.Characters.Add(RSC)                                      'Add the sequence value to the
                    x += 1                                                      'Skip first row item.  Represents spacing between codes
                End If

                RSCI = DirectCast(RS.Items(x), RowStatisticBar.Item)                             'Convert the current item into a row item
                RCID = New RowStatisticBar.[CharacterItem]()                                 'Create a new rowcharacter data object
                RCID.Sequence = Seq_Item                                        'Set the character data sequence
                Seq_Item += 1                                                   'Increase the number of items
                RCID.Width = RSCI.Width                                         'Set the current items width
                RCID.Black = RSCI.Black                                         'Set the current items black
                RSC.CharacterItems.Add(RCID)                                  'Add the object to the character collection

            Next

            ' Min_Width is the narrowest black item of the whole row, and an item at least twice
            ' that wide writes its digit twice. Example: with Min_Width 3, a black item of width 7
            ' gives "11" and a white item of width 2 gives "0". If the row has no black item,
            ' Min_Width is -1 and every item is doubled.
            Min_Width = VerifyCompleteness(RS)                                          'Verify the minimum width
            Item_Value = ""                                                             'Set a blank item value
            Status_Counter = RS.Characters.Count                                        'Get total number of characters

            For x = 0 To Status_Counter - 1                                             'Step through each character

                RSC = DirectCast(RS.Characters(x), RowStatisticBar.Character)                          'Convert the current object to a character
                RSC.BinaryValues = ""                                                   'Reset the binary values
                For y = 0 To RSC.CharacterItems.Count - 1                 ' Process each character item
                    RCID = DirectCast(RSC.CharacterItems(y), RowStatisticBar.[CharacterItem])          'Convert the current object to a row character data object
                    Item_Value = "0"                                                    'Set the build item value to 0
                    If RCID.Black Then Item_Value = "1"                                 'If the bar processed was determined to be black then set to 1
                    If RCID.Width >= Min_Width * 2 Then Item_Value += Item_Value        ' and set the next bit to a one if x is a double width bar. Easier to write out. 
                    RSC.BinaryValues = RSC.BinaryValues.Trim + Item_Value.Trim          'Add the current value to the binary values for the column item
                Next

                ' A failing character records its status on the row, so the row keeps the status
                ' of the last failing character.
                Status_2 = Process_Codabar_Character(RSC)                               'Create the character in the chh_character object and set status value
                If Status_2 = False Then                                                  'If the character was invalid then
                    RS.StatusCode = RSC.StatusCode                                      'Set the status code and set the status_1 to false
                    RS.StatusMessage = RSC.StatusMessage
                    Status_1 = False
                End If

            Next x

            ' Valid data characters are always appended. Start characters are added only when
            ' mStartStopCodesDisplay is set. Invalid characters become mErrorCharacter only when
            ' mDisplayErrors is set and are dropped otherwise.
            RS.BarcodeValue = ""

            ' Build the string from within the characters
            For a = 0 To Status_Counter - 1
                RSC = DirectCast(RS.Characters(a), RowStatisticBar.Character)
                If RSC.StatusCode = StatusCodeTypes.No_Error Then
                    If RSC.CharacterType = CharacterTypes.DataCharacter OrElse (RSC.CharacterType = CharacterTypes.StartCharacter AndAlso Me.mStartStopCodesDisplay) Then
                        RS.BarcodeValue += RSC.CharacterValue
                    End If
                ElseIf mDisplayErrors = True Then
                    RS.BarcodeValue = RS.BarcodeValue & Me.mErrorCharacter.ToString
                End If
            Next

            ' Codabar uses A–D for both start and stop, so the first and last characters must both
            ' decode as StartCharacter. This check runs only when no character failed. The
            ' returned value also reflects the start and stop statuses set here.
            If RS.StatusCode = StatusCodeTypes.No_Error AndAlso Me.mStartStopCodesRequired Then

                RSC = DirectCast(RS.Characters(0), RowStatisticBar.Character)
                If RSC.CharacterType <> CharacterTypes.StartCharacter Then RS.StatusCode = StatusCodeTypes.Invalid_Start_Character

                RSC = DirectCast(RS.Characters(RS.Characters.Count - 1), RowStatisticBar.Character)
                If RSC.CharacterType <> CharacterTypes.StartCharacter Then
                    If RS.StatusCode = StatusCodeTypes.Invalid_Start_Character Then
                        RS.StatusCode = StatusCodeTypes.Invalid_Start_Stop_Characters
                    Else
                        RS.StatusCode = StatusCodeTypes.Invalid_Stop_Character
                    End If

                End If
                If RS.StatusCode <> StatusCodeTypes.No_Error Then Status_1 = False
            End If
            Return Status_1                                                              'Return the status code.

        Catch ex As Exception
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = ex.Message
            Return False

        End Try

    End Function
    '*************************************************************************** 
    'Routine:   Process_Codabar_Character                                        
    'Purpose:   Translates a Codabar character from its binary values.           
    '***************************************************************************  
    Private Function Process_Codabar_Character(ByRef RSC As RowStatisticBar.Character) As Boolean

        ' Temp_Error holds the decoded character and starts as mErrorCharacter. An unmatched
        ' pattern therefore still gets the error character as its value, typed as DataCharacter,
        ' with Unable_To_Translate.
        Dim Temp_Error As Char = mErrorCharacter                                    'Current Error Character
        Dim Temp_Type As CharacterTypes = CharacterTypes.DataCharacter              'Current Character Type
        RSC.StatusCode = StatusCodeTypes.No_Error                                   'Assume that there is no error character
        Try
            ' Patterns are matched as whole strings of binary digits built by Process_Codabar,
            ' where a wide element has its digit written twice.
            Select Case RSC.BinaryValues

                Case Codabar_0_Values
                    Temp_Error = "0"
                Case Codabar_1_Values
                    Temp_Error = "1"
                Case Codabar_2_Values
                    Temp_Error = "2"
                Case Codabar_3_Values
                    Temp_Error = "3"
                Case Codabar_4_Values
                    Temp_Error = "4"
                Case Codabar_5_Values
                    Temp_Error = "5"
                Case Codabar_6_Values
                    Temp_Error = "6"
                Case Codabar_7_Values
                    Temp_Error = "7"
                Case Codabar_8_Values
                    Temp_Error = "8"
                Case Codabar_9_Values
                    Temp_Error = "9"
                Case Codabar_Hyphen_Values
                    Temp_Error = "-"
                Case Codabar_Dollar_Values
                    Temp_Error = "$"
                Case Codabar_Colon_Values
                    Temp_Error = ":"
                Case Codabar_Forwardslash_Values
                    Temp_Error = "/"
                Case Codabar_Period_Values
                    Temp_Error = "."
                Case Codabar_Plus_Values
                    Temp_Error = "+"
                Case Codabar_StartA_Values
                    Temp_Error = "A"
                    Temp_Type = CharacterTypes.StartCharacter
                Case Codabar_StartB_Values
                    Temp_Error = "B"
                    Temp_Type = CharacterTypes.StartCharacter
                Case Codabar_StartC_Values
                    Temp_Error = "C"
                    Temp_Type = CharacterTypes.StartCharacter
                Case Codabar_StartD_Values
                    Temp_Error = "D"
                    Temp_Type = CharacterTypes.StartCharacter
                Case Else
                    RSC.StatusCode = StatusCodeTypes.Unable_To_Translate
                    RSC.StatusMessage = Message_Unable_To_Translate_Character

            End Select

            RSC.CharacterValue = Temp_Error.ToString
            RSC.CharacterType = Temp_Type

            If RSC.StatusCode = StatusCodeTypes.No_Error Then
                Return True
            End If

            Return False

        Catch
            RSC.StatusCode = StatusCodeTypes.Unable_To_Translate
            RSC.StatusMessage = Message_Unable_To_Translate_Character
            Return False

        End Try

    End Function

    ''' <summary>
    ''' This processing routine will process a row collection only and return Code 93 or 93 Extended values.
    ''' </summary>
    ''' <param name="RS">Row Statistic Bar Object</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Process_Code93(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes) As Boolean

        Dim Status_1 As Boolean = True 'Character Quality Status Code

        Try
            ' Width offsets of 2, 1 and then 0 are added to every black and white item. The first
            ' attempt that decodes without error ends the search.
            Dim best_count As Integer = 0
            For i As Integer = 2 To 0 Step -1
                Status_1 = Process_Code93_Iteration(RS, pBarcodeType, i, i)
                If Status_1 = True Then Exit For
                If RS.BarcodeValue.Trim().Length > best_count Then
                    best_count = RS.BarcodeValue.Trim().Length
                End If
                ' Each failed attempt goes to LogStatusCode with the requested barcode type. A
                ' successful attempt is not logged. After three failures RS holds the offset-0
                ' attempt.
                LogStatusCode(RS, pBarcodeType)
            Next

            Return Status_1
        Catch ex As Exception
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = ex.Message
            Return False
        End Try


    End Function
    '*************************************************************************** 
    'Routine:   Process_Code93_Iteration                                         
    'Purpose:   Processes Code93 characters and stores them in the collection.   
    '***************************************************************************  

    Public Function Process_Code93_Iteration(ByVal RS As RowStatisticBar, ByVal pBarcodeType As BarcodeTypes, ByVal pBlackOffset As Integer, ByVal pWhiteOffset As Integer) As Boolean

        Dim Seq_Char As Integer = 0                                                 'Character sequence number
        Dim Seq_Item As Integer = 0                                                 'Character Item sequence
        Dim Status_Counter As Integer = 0                                           'Counts total number of character items
        Dim Status_1 As Boolean = True                                              'Character Quality Status Code
        Dim Status_2 As Boolean = True                                              'checksum status
        Dim RSC As New RowStatisticBar.Character()                                           'Create a new character
        Dim RCID As RowStatisticBar.[CharacterItem]                                                'Row character item data
        Dim RSCI As RowStatisticBar.Item                                                'Row Statistic character item object
        Dim RowBlack As Integer = -1                                                'Minimum Item Width
        Dim CharacterValue As String = ""                                           'Track Character value information

        Try
            ResetRow(RS)
            For x = 0 To RS.Items.Count - 1                                      'Step through each row item
                RSCI = DirectCast(RS.Items(x), RowStatisticBar.Item)                            'Convert the current item into a row item

                ' Every six items form one character of three bars and three spaces. Unlike
                ' Codabar, there is no separating item to skip.
                If x Mod 6 = 0 Then
                    RSC = New RowStatisticBar.Character()                                     'Create a new character
                    RSC.Sequence = Seq_Char                                     'Set the character sequence
                    Seq_Char += 1                                               'Increment sequence counter
                    Seq_Item = 0                                                'Reset seq_item to 0
                    RS.Characters.Add(RSC)                                      'Add the sequence value to the 
                End If

                RSCI = DirectCast(RS.Items(x), RowStatisticBar.Item)                            'Convert the current item into a row item
                RCID = New RowStatisticBar.[CharacterItem]()                                'Create a new rowcharacter data object
                RCID.Sequence = Seq_Item                                    'Set the character data sequence
                Seq_Item += 1                                               'Increase the number of items

                If RSCI.Black = False Then                                  'Determine if item is black
                    ' Offsets are applied before any width is compared, so narrow and wide
                    ' decisions use the adjusted widths.
                    RCID.Width = RSCI.Width + pWhiteOffset
                Else
                    RCID.Width = RSCI.Width + pBlackOffset
                End If
                RCID.Black = RSCI.Black                                     'Set the current items black
                RSC.CharacterItems.Add(RCID)                              'Add the object to the character collection


                ' A negative NarrowWidth is treated as unset.
                If RSC.NarrowWidth < 0 OrElse RCID.Width < RSC.NarrowWidth Then
                    RSC.NarrowWidth = RCID.Width                    'Set narrow width
                End If

                ' RowBlack is the narrowest adjusted item over the whole row, white items
                ' included. Every item of every character is measured against it.
                If RowBlack < 0 OrElse RCID.Width < RowBlack Then
                    RowBlack = RCID.Width                           'Set the current row black value
                End If

                RSC.WidthSum += RCID.Width

            Next

            CharacterValue = ""                                                         'Set a blank item value
            Status_Counter = RS.Characters.Count                                        'Get total number of characters

            For x = 0 To Status_Counter - 1                                             'Step through each character

                RSC = DirectCast(RS.Characters(x), RowStatisticBar.Character)                          'Convert the current object to a character
                RSC.BinaryValues = ""                                                   'Set the binary values to nothing


                Dim lowerspa As Integer = RowBlack - 1
                Dim higherspa As Integer = RowBlack + 1
                If lowerspa <= 0 Then lowerspa = 1
                If higherspa <= 0 Then higherspa = 1

                Dim max As Integer = RSC.CharacterItems.Count

                ' Tolerances -1, 0 and 1 are tried in that order until the character's string has
                ' 9 digits, since a Code 93 character is nine modules wide. If no tolerance gives
                ' 9, the string from z = 1 is passed on.
                For z As Integer = -1 To 1 'Low, medium, high

                    RSC.BinaryValues = ""
                    For y = 0 To max - 1                 ' Process each character item
                        RCID = DirectCast(RSC.CharacterItems(y), RowStatisticBar.[CharacterItem])    'Convert the current object to a row character data object
                        CharacterValue = TranslateBinary(RowBlack, RCID.Black, RCID.Width, z) 'Get the current character items width
                        RSC.BinaryValues = RSC.BinaryValues.Trim + CharacterValue.Trim          'Add the current value to the binary values for the column item
                    Next

                    If RSC.BinaryValues.Trim.Length = 9 Then Exit For
                Next

                Status_2 = Process_Code93_Character(RSC)                                      'Create the character in the chh_character object and set status value
                If Status_2 = False Then                                                  'If the character was invalid then
                    RS.StatusCode = RSC.StatusCode                                      'Set the status code and set the status_1 to false
                    RS.StatusMessage = RSC.StatusMessage
                    Status_1 = False
                End If

            Next x

            ' A checksum failure overwrites the status left by a failed character with
            ' Invalid_CheckSum_Value.
            Status_2 = Verify_CheckSum_CODE93(RS)                                      'Verify the code 93 checksums
            If Status_2 = False Then                                                    'If the check sums dont match then write out a failure
                RS.StatusCode = StatusCodeTypes.Invalid_CheckSum_Value
                Status_1 = False
            End If

            Status_2 = Verify_Start_Stop_CODE39(RS)                                    'Get the start and stop code errors
            If Status_2 = False Then                                                    'If the character was invalid then
                Status_1 = False
            End If


            CleanUp_Data_Code39(RS)                                                    'Handle grouping items together and converting to asterisk values.

            ' Extended conversion runs last and replaces BarcodeValue with the converted
            ' BarcodeRawValue.
            If pBarcodeType = BarcodeTypes.Code93Extended Then RS.BarcodeValue = Code93_Extended_Characters(RS.BarcodeRawValue)

            Return Status_1                                                             'Return the status code.

        Catch ex As Exception
            RS.StatusCode = StatusCodeTypes.Invalid_Barcode
            RS.StatusMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks up a character's nine modules in Code93_Values; the value is also its checksum weight.
    ''' The start/stop pattern is typed StartStopCharacter with checksum 0, as Verify_Start_Stop_CODE39
    ''' and Verify_CheckSum_CODE93 expect. An unknown pattern keeps mErrorCharacter and returns False.
    ''' </summary>
    Private Function Process_Code93_Character(ByRef RSC As RowStatisticBar.Character) As Boolean
        Dim lValue As Integer = Array.IndexOf(Code93_Values, RSC.BinaryValues)
        RSC.CharacterUnit = mErrorCharacter
        RSC.CheckSum = 0
        RSC.CharacterType = CharacterTypes.DataCharacter
        RSC.StatusCode = StatusCodeTypes.No_Error
        If RSC.BinaryValues = Code93_Start_Stop Then
            RSC.CharacterUnit = "*"c
            RSC.CharacterType = CharacterTypes.StartStopCharacter
        ElseIf lValue >= 0 Then
            RSC.CharacterUnit = Code93_Characters(lValue)
            RSC.CheckSum = lValue
        Else
            RSC.StatusCode = StatusCodeTypes.Unable_To_Translate
            RSC.StatusMessage = Languages.Messages.msgBinarytoCharacterNotFound & RSC.BinaryValues
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Code 93 full ASCII: a shift symbol (Code93_Shifts) and the character after it form one of the
    ''' Code 39 full ASCII pairs, so "dA" ((+)A) gives "a". The data characters $ % / + stand for
    ''' themselves; a shift symbol at the end gives mErrorCharacter.
    ''' </summary>
    Private Function Code93_Extended_Characters(ByVal pText As String) As String
        Dim lValue As String = ""
        Dim I As Integer = 0
        While I < pText.Length
            Dim lShift As Integer = Code93_Shifts.IndexOf(pText(I))
            If lShift < 0 Then
                lValue &= pText(I)
            ElseIf I + 1 < pText.Length Then
                I += 1
                lValue &= ASCII_Character(Code39Ecodes(lShift) & pText(I))
            Else
                lValue &= mErrorCharacter
            End If
            I += 1
        End While
        Return lValue
    End Function

#End Region

End Class
