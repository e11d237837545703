Imports System.Drawing

''' <summary>
''' Turns SegmentBitmap into a Vector and cuts it into the parts OCR reads: the glyphs of a text
''' page (PG.ElementList, with their matrices in HashList) or the bar rows of a barcode (BarList).
''' Limits of 0 or less are not applied.
''' </summary>
Public NotInheritable Class Segment

    Public Abort As Boolean
    Public SetDebug As Boolean
    Public SegmentBitmap As Bitmap
    Public Brightness As Double
    Public FontColor As Color
    Public ColorContrast As Integer
    Public ThinCharacters As Boolean

    Public MaximumCharacters As Integer
    Public MaximumSize As Integer
    Public MinimumSize As Integer
    Public MaximumWidth As Integer
    Public MinimumWidth As Integer
    Public MaximumHeight As Integer
    Public MinimumHeight As Integer
    Public MaximumBarWidth As Integer
    Public MinimumBarWidth As Integer
    Public MaximumBarHeight As Integer
    Public MinimumBarHeight As Integer
    ''' <summary>
    ''' Parts no higher (RemoveHorizontal) or no wider (RemoveVertical) than this many pixels
    ''' that are lines, not glyphs, are dropped.
    ''' </summary>
    Public RemoveHorizontal As Integer
    Public RemoveVertical As Integer
    Public SectionHorizontalSpace As Double
    Public SectionVerticalSpace As Double

    ''' <summary>
    ''' Keyed 0, 1, 2 ... by HashTableIndex (glyphs) or UniqueID (bar items), each a HashValue.
    ''' </summary>
    Public HashList As Hashtable
    Public BarList As ArrayList
    Public PG As Page

    Private mVector As Vector

    ''' <summary>
    ''' pZ is the day of the month times the month, as for BPN.
    ''' </summary>
    Public Sub New(ByVal pZ As Integer)
        If pZ <> Date.Now.Day * Date.Now.Month Then Throw New OCR_RegistrationException(s.INVALIDKEY)
        FontColor = Color.Black
        Brightness = 0.5
        HashList = New Hashtable
        BarList = New ArrayList
        PG = New Page
    End Sub

#Region "Vector"

    Public Sub ToVector()
        mVector = New Vector
        mVector.Brightness = Brightness
        mVector.FontColor = FontColor
        mVector.ColorContrast = ColorContrast
        mVector.ToVector(SegmentBitmap)
    End Sub

    Public Function ToBitmap() As Bitmap
        Return mVector.GetBitmap
    End Function

    Public Function HashedOriginalMatrix(ByVal pIndex As Integer) As Vector
        Return CType(HashList(pIndex), HashValue).OriginalMatrix
    End Function

    Public Function HashedSampleMatrix(ByVal pIndex As Integer) As Vector
        Return CType(HashList(pIndex), HashValue).SampleMatrix
    End Function

    Public Sub DebugTime(ByVal pLabel As String)
        If SetDebug Then Console.WriteLine(pLabel & ": " & Date.Now.ToString(Constants.MESSAGE_TIME))
    End Sub

#End Region

#Region "Parts"

    ''' <summary>
    ''' One 8-connected group of set pixels: its box, pixel count and the first pixel met when
    ''' scanning rows from the top.
    ''' </summary>
    Private Class Part
        Public X0, Y0, X1, Y1, StartX, StartY, Count As Integer
        Public Pixels As New ArrayList

        Public ReadOnly Property Width() As Integer
            Get
                Return X1 - X0 + 1
            End Get
        End Property

        Public ReadOnly Property Height() As Integer
            Get
                Return Y1 - Y0 + 1
            End Get
        End Property

        ''' <summary>
        ''' The part alone, cut to its box.
        ''' </summary>
        Public Function ToMatrix() As Vector
            Dim lMatrix As New Vector(Width, Height)
            For Each lPixel As Point In Pixels
                lMatrix.SetIndexPixel(lPixel.X - X0, lPixel.Y - Y0, True)
            Next
            Return lMatrix
        End Function
    End Class

    ''' <summary>
    ''' Scans the vector row by row and collects its parts in the order their first pixels are met.
    ''' </summary>
    Private Function GetParts() As ArrayList
        Dim lParts As New ArrayList
        Dim w As Integer = mVector.Width, h As Integer = mVector.Height
        Dim lSeen(w - 1, h - 1) As Boolean
        For y As Integer = 0 To h - 1
            For x As Integer = 0 To w - 1
                If lSeen(x, y) OrElse Not mVector.GetIndexPixel(x, y) Then Continue For
                Dim lPart As New Part
                lPart.X0 = x : lPart.X1 = x : lPart.Y0 = y : lPart.Y1 = y
                lPart.StartX = x : lPart.StartY = y
                Dim lQueue As New Queue
                lQueue.Enqueue(New Point(x, y))
                lSeen(x, y) = True
                While lQueue.Count > 0
                    Dim p As Point = CType(lQueue.Dequeue(), Point)
                    lPart.Pixels.Add(p)
                    lPart.Count += 1
                    If p.X < lPart.X0 Then lPart.X0 = p.X
                    If p.X > lPart.X1 Then lPart.X1 = p.X
                    If p.Y > lPart.Y1 Then lPart.Y1 = p.Y
                    For dy As Integer = -1 To 1
                        For dx As Integer = -1 To 1
                            Dim nx As Integer = p.X + dx, ny As Integer = p.Y + dy
                            If nx < 0 OrElse ny < 0 OrElse nx >= w OrElse ny >= h Then Continue For
                            If lSeen(nx, ny) OrElse Not mVector.GetIndexPixel(nx, ny) Then Continue For
                            lSeen(nx, ny) = True
                            lQueue.Enqueue(New Point(nx, ny))
                        Next
                    Next
                End While
                lParts.Add(lPart)
                If Abort Then Return lParts
            Next
        Next
        Return lParts
    End Function

    Private Shared Function Outside(ByVal pValue As Integer, ByVal pMinimum As Integer, ByVal pMaximum As Integer) As Boolean
        Return (pMinimum > 0 AndAlso pValue < pMinimum) OrElse (pMaximum > 0 AndAlso pValue > pMaximum)
    End Function

    ''' <summary>
    ''' Makes a new PG whose ElementList holds one element per glyph, each with its original and
    ''' sample matrix in HashList under its HashTableIndex.
    ''' </summary>
    Public Sub GetAllCharacters_Dynamic_ScanHorizontal()
        HashList = New Hashtable
        PG = New Page
        PG.SG = Me
        PG.HashList = HashList
        PG.SectionHorizontalSpace = SectionHorizontalSpace
        PG.SectionVerticalSpace = SectionVerticalSpace
        PG.ThinCharacters = ThinCharacters
        PG.SetDebug = SetDebug

        For Each lPart As Part In GetParts()
            If Abort Then Exit For
            If MaximumCharacters > 0 AndAlso PG.ElementList.Count >= MaximumCharacters Then Exit For
            If Outside(lPart.Width, MinimumWidth, MaximumWidth) OrElse Outside(lPart.Height, MinimumHeight, MaximumHeight) _
                OrElse Outside(lPart.Count, MinimumSize, MaximumSize) Then Continue For
            If RemoveHorizontal > 0 AndAlso lPart.Height <= RemoveHorizontal AndAlso lPart.Width > lPart.Height Then Continue For
            If RemoveVertical > 0 AndAlso lPart.Width <= RemoveVertical AndAlso lPart.Height > lPart.Width Then Continue For

            Dim lCharacter As New Character(PG.ElementList.Count, ThinCharacters)
            Dim lHash As New HashValue
            lHash.OriginalMatrix = lPart.ToMatrix()
            lCharacter.ProcessSample(lHash.OriginalMatrix)
            lHash.SampleMatrix = lCharacter.SampleMatrix
            lHash.ThinnedMatrix = lCharacter.ThinnedMatrix
            HashList.Add(HashList.Count, lHash)

            Dim lElement As New Page.Element
            lElement.ID = PG.ElementList.Count
            lElement.HashTableIndex = HashList.Count - 1
            lElement.Starting_X = lPart.StartX
            lElement.Starting_Y = lPart.StartY
            lElement.X0 = lPart.X0
            lElement.Y0 = lPart.Y0
            lElement.X1 = lPart.X1
            lElement.Y1 = lPart.Y1
            lElement.SetSize()
            lElement.BlackCount = lPart.Count
            lElement.BlackCountSample = lCharacter.BlackCount(lHash.SampleMatrix)
            PG.ElementList.Add(lElement)
        Next
    End Sub

    ''' <summary>
    ''' Collects the bars (parts within the bar limits) and groups bars whose heights overlap into
    ''' rows, left to right. A gap wider than three times the widest bar so far starts a new row.
    ''' Each row's Items alternate bar and space; every item has a HashList entry under its UniqueID.
    ''' </summary>
    Public Sub GetAllBars_Dynamic_ScanHorizontal()
        HashList = New Hashtable
        BarList = New ArrayList

        Dim lBars As New ArrayList
        For Each lPart As Part In GetParts()
            If Abort Then Exit Sub
            If Outside(lPart.Width, MinimumBarWidth, MaximumBarWidth) OrElse Outside(lPart.Height, MinimumBarHeight, MaximumBarHeight) Then Continue For
            If lPart.Height <= lPart.Width Then Continue For
            lBars.Add(lPart)
        Next
        ' Left to right, so each row is built in reading order.
        lBars.Sort(New PartSort)

        Dim lRows As New ArrayList
        For Each lBar As Part In lBars
            Dim lRow As ArrayList = Nothing
            For Each lCandidate As ArrayList In lRows
                Dim lLast As Part = CType(lCandidate(lCandidate.Count - 1), Part)
                Dim lWidest As Integer = 0
                For Each lPart As Part In lCandidate
                    If lPart.Width > lWidest Then lWidest = lPart.Width
                Next
                If lBar.Y0 <= lLast.Y1 AndAlso lBar.Y1 >= lLast.Y0 AndAlso lBar.X0 - lLast.X1 - 1 <= 3 * lWidest Then
                    lRow = lCandidate
                    Exit For
                End If
            Next
            If lRow Is Nothing Then
                lRow = New ArrayList
                lRows.Add(lRow)
            End If
            lRow.Add(lBar)
        Next

        For Each lRow As ArrayList In lRows
            If lRow.Count < 2 Then Continue For
            Dim RS As New RowStatisticBar
            RS.Orientation = RowStatisticBar.RowOrientationTypes.Horizontal
            RS.RowNumber = BarList.Count
            RS.BarcodeValue = ""
            RS.BarcodeRawValue = ""
            RS.StatusMessage = ""
            RS.X1 = CType(lRow(0), Part).X0
            RS.X2 = CType(lRow(lRow.Count - 1), Part).X1
            RS.Y1 = Integer.MaxValue
            RS.Y2 = -1
            For I As Integer = 0 To lRow.Count - 1
                Dim lBar As Part = CType(lRow(I), Part)
                If lBar.Y0 < RS.Y1 Then RS.Y1 = lBar.Y0
                If lBar.Y1 > RS.Y2 Then RS.Y2 = lBar.Y1
                If I > 0 Then
                    Dim lPrevious As Part = CType(lRow(I - 1), Part)
                    AddItem(RS, False, lPrevious.X1 + 1, Math.Max(lPrevious.Y0, lBar.Y0), lBar.X0 - 1, Math.Min(lPrevious.Y1, lBar.Y1), Nothing)
                End If
                AddItem(RS, True, lBar.X0, lBar.Y0, lBar.X1, lBar.Y1, lBar)
            Next
            RS.Count = RS.Items.Count
            RS.BarCount = lRow.Count
            RS.Sequence = BarList.Count
            BarList.Add(RS)
        Next
    End Sub

    Private Sub AddItem(ByVal RS As RowStatisticBar, ByVal pBlack As Boolean, ByVal pX1 As Integer, ByVal pY1 As Integer, _
                        ByVal pX2 As Integer, ByVal pY2 As Integer, ByVal pPart As Part)
        Dim lItem As New RowStatisticBar.Item
        lItem.Black = pBlack
        lItem.Sequence = RS.Items.Count
        lItem.UniqueID = HashList.Count
        lItem.HashTableIndex = lItem.UniqueID
        lItem.X1 = pX1
        lItem.Y1 = pY1
        lItem.X2 = pX2
        lItem.Y2 = pY2
        lItem.Width = pX2 - pX1 + 1
        lItem.Height = pY2 - pY1 + 1
        lItem.TrueWidth = lItem.Width
        lItem.StatusMessage = ""
        Dim lHash As New HashValue
        If pPart IsNot Nothing Then lHash.OriginalMatrix = pPart.ToMatrix() Else lHash.OriginalMatrix = New Vector(Math.Max(lItem.Width, 1), Math.Max(lItem.Height, 1))
        HashList.Add(lItem.UniqueID, lHash)
        RS.Items.Add(lItem)
    End Sub

    Private Class PartSort
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return CType(x, Part).X0.CompareTo(CType(y, Part).X0)
        End Function
    End Class

#End Region

#Region "Debug output"

    Private Function PageCopy() As Bitmap
        Return New Bitmap(SegmentBitmap)
    End Function

    Public ReadOnly Property DebugSegmentPageBitmap() As Bitmap
        Get
            Return PG.PageBitmap(PageCopy())
        End Get
    End Property

    Public ReadOnly Property DebugSegmentSectionBitmap() As Bitmap
        Get
            Return PG.SectionBitmap(PageCopy())
        End Get
    End Property

    Public ReadOnly Property DebugSegmentRowBitmap() As Bitmap
        Get
            Return PG.RowBitmap(PageCopy())
        End Get
    End Property

    Public ReadOnly Property DebugSegmentWordBitmap() As Bitmap
        Get
            Return PG.WordBitmap(PageCopy())
        End Get
    End Property

    Public ReadOnly Property DebugSegmentColumnBitmap() As Bitmap
        Get
            Return PG.ColumnBitmap(PageCopy())
        End Get
    End Property

    ''' <summary>
    ''' The items of the horizontal bar rows, in the columns DBG.LoadBarListView2 reads.
    ''' </summary>
    Public ReadOnly Property SegementDataView1() As DataView
        Get
            Return BarView(RowStatisticBar.RowOrientationTypes.Horizontal)
        End Get
    End Property

    ''' <summary>
    ''' The same for the vertical bar rows.
    ''' </summary>
    Public ReadOnly Property SegementDataView2() As DataView
        Get
            Return BarView(RowStatisticBar.RowOrientationTypes.Vertical)
        End Get
    End Property

    Private Function BarView(ByVal pOrientation As Integer) As DataView
        Dim lTable As New DataTable
        For Each lName As String In New String() {DBG_ID, DBG_ID_BARCODE_ID, DBG_ID_SEQUENCE, DBG_ID_ORIENTATION, DBG_ID_ROW_NUMBER, _
                DBG_ID_COL_NUMBER, DBG_ID_HEIGHT, DBG_ID_WIDTH, DBG_ID_PREFIX, DBG_ID_X1, DBG_ID_Y1, DBG_ID_X2, DBG_ID_Y2, DBG_ID_HASH_TABLE_INDEX}
            lTable.Columns.Add(lName, GetType(Integer))
        Next
        For Each RS As RowStatisticBar In BarList
            If RS.Orientation <> pOrientation Then Continue For
            Dim lPrefix As Integer = 0
            For Each lItem As RowStatisticBar.Item In RS.Items
                lTable.Rows.Add(lTable.Rows.Count, RS.Sequence, lItem.Sequence, RS.Orientation, RS.RowNumber, lItem.Sequence, _
                                lItem.Height, lItem.Width, lPrefix, lItem.X1, lItem.Y1, lItem.X2, lItem.Y2, lItem.HashTableIndex)
                ' Prefix is the width of the space just before the item.
                lPrefix = If(lItem.Black, 0, lItem.Width)
            Next
        Next
        Return New DataView(lTable)
    End Function

#End Region

End Class
