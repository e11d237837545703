' Models one scanned barcode row: its bounding and mask boxes, the elements found along it in
' Items, the decoded characters, and the value and status, with a parallel set of Best fields
' holding a preferred result. BackupItems and RestoreItems let a caller snapshot Items before
' changing the list and put it back afterwards. Both copy references only, so edits made to an
' Item object show in both lists. CompareTo sorts rows into reading order while treating
' vertically overlapping rows as one line, and the nested classes describe the elements and the
' sort used on CharacterItem lists.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

''' <summary>
''' A 'RowStatisticBar' contains all the information for every bar and space found in a barcode row.
''' </summary>
''' 
Public Class RowStatisticBar
    Implements IComparable
    Public IsolatedImage As Bitmap
    Public Characters As New ArrayList
    ''' arrayList class is to hold all of the bar and space elements as 'Items', 
    ''' that were found when coding the row statistic bar.
    Public Items As New ArrayList
    ''' <summary>
    ''' Filled by BackupItems and read back by RestoreItems; both call Clear on it.
    ''' </summary>
    Public ItemsBackup As New ArrayList
    Public Sequence As Integer
    Public Count As Integer
    Public BarCount As Integer
    Public CharacterLength As Integer
    Public OrderNumber As Integer
    Public BarcodeFunction As Integer
    Public RowNumber As Integer
    Public Orientation As Integer
    Public BorderTop As Integer
    Public BorderBottom As Integer
    Public BorderLeft As Integer
    Public BorderRight As Integer
    Public X1 As Integer
    Public Y1 As Integer
    Public X2 As Integer
    Public Y2 As Integer
    Public X1_Mask As Integer
    Public Y1_Mask As Integer
    Public X2_Mask As Integer
    Public Y2_Mask As Integer
    Public BorderMargin As Integer
    Public BarcodeRawValue As String
    Public Processed As Boolean
    Public BarcodeValue As String
    Public BarcodeType As BarcodeTypes
    Public BestBarcodeValue As String
    Public BestBarcodeType As BarcodeTypes
    Public BestLength As Integer
    Public BestValidCount As Integer
    Public BestInvalidCount As Integer
    Public BestStatusCode As StatusCodeTypes
    Public BestStatusMessage As String
    Public ValidCount As Integer
    Public InvalidCount As Integer
    Public StatusCode As StatusCodeTypes
    Public StatusMessage As String
    Public CheckSum As Integer
    Public CheckSum2 As Integer
    Public Deleted As Boolean
    Public NarrowWidth As Integer
    Public NarrowWidth_Black As Integer
    Public NarrowWidth_White As Integer
    Public Valid As Boolean

    ''' <summary>
    ''' Values of Orientation: rows scanned across (0) and rows scanned down (1).
    ''' </summary>
    Public Enum RowOrientationTypes
        Horizontal = 0
        Vertical = 1
    End Enum


    ''' <summary>
    ''' Save all statistic bar items into memory
    ''' </summary>
    ''' 
    Public Sub BackupItems()
        Dim pItem As RowStatisticBar.Item
        Dim loop1 As Integer

        'backup statistic characters into memory
        ItemsBackup.Clear()
        For loop1 = 0 To Items.Count - 1
            pItem = CType(Items.Item(loop1), RowStatisticBar.Item)
            ItemsBackup.Add(pItem)
        Next loop1
    End Sub


    ''' <summary>
    ''' Restore all statistic bar items from memory
    ''' </summary>
    ''' 
    Public Sub RestoreItems()
        Dim pItem As RowStatisticBar.Item
        Dim loop1 As Integer

        'restore statistic characters from memory
        Items.Clear()
        For loop1 = 0 To ItemsBackup.Count - 1
            pItem = CType(ItemsBackup.Item(loop1), RowStatisticBar.Item)
            Items.Add(pItem)
        Next loop1
    End Sub

    ''' <summary>
    ''' Rows whose Y1..Y2 ranges overlap are treated as one line and ordered by X1; otherwise the
    ''' smaller Y1 comes first, then the smaller X1.
    ''' </summary>
    Public Function CompareTo(ByVal pObject As Object) As Integer Implements IComparable.CompareTo
        Dim pItem As RowStatisticBar = CType(pObject, RowStatisticBar)

        If pItem.X1 = Me.X1 AndAlso pItem.Y1 = Me.Y1 Then Return 0

        ' Overlap test on closed ranges: Me at Y1 10..30 with X1 100 and another row at 20..40
        ' with X1 50 overlap, since 40 >= 10 and 20 <= 30. The result is 1, so Me sorts after it
        ' despite its smaller Y1.
        If pItem.Y2 >= Me.Y1 AndAlso pItem.Y1 <= Me.Y2 Then
            If pItem.X1 < Me.X1 Then
                Return 1
            ElseIf pItem.X1 > Me.X1 Then
                Return -1
            End If
        End If

        ' Reached when the rows do not overlap, or when they overlap with equal X1; Y1 then
        ' decides.
        If pItem.Y1 < Me.Y1 Then
            Return 1
        ElseIf pItem.Y1 > Me.Y1 Then
            Return -1
        End If
        If pItem.X1 < Me.X1 Then
            Return 1
        ElseIf pItem.X1 > Me.X1 Then
            Return -1
        End If

        Return 0
    End Function


    ''' <summary>
    ''' Record type held in Items and ItemsBackup; BackupItems and RestoreItems cast each entry to
    ''' this type, so any other object in Items makes them throw.
    ''' </summary>
    Public Class Item
        Public CharacterID As Integer
        Public CharacterIndex As Integer
        Public Sequence As Integer
        Public UniqueID As Integer
        Public HashTableIndex As Integer
        Public Black As Boolean
        Public Width As Integer
        Public Height As Integer
        Public Thick As Boolean
        Public Processed As Boolean

        'top left
        Public X1 As Integer
        Public Y1 As Integer

        'bottom right
        Public X2 As Integer
        Public Y2 As Integer
        Public X1_Mask As Integer
        Public Y1_Mask As Integer
        Public X2_Mask As Integer
        Public Y2_Mask As Integer


        Public TrueLeft As Integer
        Public TrueRight As Integer
        Public TrueWidth As Integer
        Public WidthSum As Integer
        Public WidthCount As Integer
        Public MinimumWidth As Integer
        Public MaximumWidth As Integer
        Public StatusCode As StatusCodeTypes
        Public StatusMessage As String
    End Class


    ''' <summary>
    ''' CharacterItems is an untyped ArrayList; the nested CharacterItemSort casts entries to
    ''' CharacterItem, so a list sorted with it must contain only that type.
    ''' </summary>
    Public Class Character 
        Public CharacterItems As New ArrayList
        Public Sequence As Integer
        Public UniqueID As Integer
        Public Bar As Boolean
        Public Width As Integer
        Public CheckSum As Integer
        Public Processed As Boolean
        Public BinaryValues As String
        Public CharacterValue As String
        Public CharacterUnit As Char
        Public ExtendedValue As String
        Public CharacterType As CharacterTypes
        Public StatusCode As StatusCodeTypes
        Public StatusMessage As String
        Public CharacterSet As Integer
        Public CodeIndex As Integer
        Public NumberValue As Integer
        Public Parity As Integer
        Public Even As Boolean
        Public ActionType As Integer
        Public ActionValue As Integer
        Public CharacterSet2 As Integer
        Public NarrowWidth As Integer
        Public NarrowWidth_Black As Integer
        Public NarrowWidth_White As Integer
        Public WidthSum As Integer
    End Class


    ''' <summary>
    ''' Element record read by CharacterItemSort: Sequence is its ascending key and Width its
    ''' descending one.
    ''' </summary>
    Public Class CharacterItem
        Public Sequence As Integer
        Public Width As Integer
        Public Black As Boolean
        Public Wide As Boolean
        Public LowWidth As Integer
        Public HighWidth As Integer
        Public CalculatedWidth As Integer
        Public Parity As Integer
        Public StatusCode As StatusCodeTypes
        Public StatusMessage As String
    End Class


    ''' <summary>
    ''' Declares no constructor, so SortType keeps its Integer default of 0, which selects
    ''' SequenceAsc; Case Else also falls back to Sequence order.
    ''' </summary>
    Public Class CharacterItemSort
        Implements IComparer

        Private SortType As Integer
        Public Enum SortOrder
            SequenceAsc
            WidthDesc
        End Enum


        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Select Case SortType
                Case SortOrder.SequenceAsc
                    Return CType(x, RowStatisticBar.CharacterItem).Sequence.CompareTo(CType(y, RowStatisticBar.CharacterItem).Sequence)

                Case SortOrder.WidthDesc
                    ' Swapping y and x gives descending Width, widest element first.
                    Return CType(y, RowStatisticBar.CharacterItem).Width.CompareTo(CType(x, RowStatisticBar.CharacterItem).Width)

                Case Else
                    Return CType(x, RowStatisticBar.CharacterItem).Sequence.CompareTo(CType(y, RowStatisticBar.CharacterItem).Sequence)

            End Select
        End Function

    End Class


End Class
