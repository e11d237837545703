Imports System
Imports System.Xml
Imports System.Collections
Imports System.Windows.Forms
Imports System.Xml.Serialization

''' <summary>
''' Serializable so the whole object graph, including the item ArrayList, can be written by
''' BinaryFormatter.
''' </summary>
<Serializable()> _
Public NotInheritable Class Mapping

#Region " Fields "

    Public Description As String
    Public LanguageType As LanguageType  ' File usage for library
    Public CaseType As CaseType
    Public CodePage As String
    Private mFileName As String
    ''' <summary>
    ''' Scratch count that each method refreshes from MapList before its loop; it carries nothing
    ''' between calls.
    ''' </summary>
    Private mLength As Integer
    ''' <summary>
    ''' Backing store for both MapList and MapItems; every reader casts its entries to MapItem.
    ''' </summary>
    Private mMapList As ArrayList

#End Region

    Public Sub New()
        mMapList = New ArrayList
    End Sub

#Region " Public Methods "

    ''' <summary>
    ''' Linear search that returns the first item whose CodeValue matches. When none matches it
    ''' returns a new default MapItem rather than Nothing, and that item is not added to the list.
    ''' </summary>
    Public Function GetMapItem(ByVal pCodeValue As Integer) As MapItem

        Dim i As Integer
        mLength = MapList.Count
        For i = 0 To mLength - 1
            Dim iMap As MapItem = CType(MapList.Item(i), MapItem)
            If iMap.CodeValue = pCodeValue Then
                Return iMap
            End If
        Next i

        Return New MapItem()

    End Function

#End Region

#Region " MapList Load Functions "

    Public Sub SetComboBox(ByVal pList As ComboBox)

    End Sub

    ''' <summary>
    ''' Rebuilds the view with six columns per item: row index, ID, decimal code, hex code,
    ''' character and description. CodeValue 65 at row 2 shows "002", its ID, "065", "41".
    ''' </summary>
    Public Sub SetListView(ByVal pList As ListView)

        mLength = MapList.Count

        pList.Items.Clear()
        pList.Refresh()

        Dim iItem As ListViewItem
        Dim i As Integer
        For i = 0 To mLength - 1
            Dim iMap As MapItem = CType(mMapList(i), MapItem)
            iItem = New ListViewItem(i.ToString("000"))
            iItem.SubItems.Add(iMap.ID.ToString("000"))
            iItem.SubItems.Add(iMap.CodeValue.ToString("000"))
            iItem.SubItems.Add(iMap.CodeValue.ToString("X"))
            iItem.SubItems.Add(iMap.CodeChar)
            iItem.SubItems.Add(iMap.CodeDescription)
            pList.Items.Add(iItem)
        Next

    End Sub

    Public Sub SetListBox(ByVal pList As CheckedListBox)

        mLength = MapList.Count

        pList.Items.Clear()

        Dim iMapText As String = ""

        Dim i As Integer
        For i = 0 To mLength - 1
            Dim iMap As MapItem = CType(mMapList(i), MapItem)
            ' Each line reads like "065 A description", and rows are inserted at their list
            ' position so the box order matches MapList.
            iMapText = iMap.CodeValue.ToString("000") & " " & iMap.CodeChar & " " & iMap.CodeDescription
            pList.Items.Insert(i, iMapText)
        Next

    End Sub

    Public Sub SetListBox(ByVal pList As ListBox)

        mLength = MapList.Count

        pList.Items.Clear()

        Dim iMapText As String = ""

        Dim i As Integer
        For i = 0 To mLength - 1
            Dim iMap As MapItem = CType(mMapList(i), MapItem)
            iMapText = iMap.CodeValue.ToString("000") & " " & iMap.CodeChar & " " & iMap.CodeDescription
            pList.Items.Insert(i, iMapText)
        Next

    End Sub

    ''' <summary>
    ''' Makes one blank item per output node; a count of zero or less leaves the list empty.
    ''' </summary>
    Public Sub SetMapList(ByVal pOutputNodes As Integer)

        ' Set the new mapping (0 to n) based on the neural network architecture
        mMapList.Clear()
        Dim i As Integer
        For i = 0 To pOutputNodes - 1
            Dim iMapItem As New MapItem
            iMapItem.TargetOutput = i
            mMapList.Add(iMapItem)
        Next

    End Sub

#End Region

#Region " MapList Add/Remove Functions "

    Public Sub InsertMapItem(ByVal pList As ListView)

        ' Requires a selected row; the new item goes directly after it in both the view and
        ' MapList, keeping the two in step.
        Dim iIndex As Integer = pList.SelectedIndices(0) + 1

        Dim iHighID As Integer = -1
        mLength = MapList.Count
        Dim i As Integer

        For i = 0 To mLength - 1
            Dim iMapItem As MapItem = CType(mMapList(i), MapItem)
            ' Ends as the highest ID plus one, so IDs 0, 3, 1 give 4 whatever their order.
            If iMapItem.ID >= iHighID Then iHighID = iMapItem.ID + 1
        Next

        Dim iMap As New MapItem
        iMap.ID = iHighID

        Dim iItem As New ListViewItem(iMap.ID.ToString("000"))
        iItem.SubItems.Add(iMap.ID.ToString("000"))
        iItem.SubItems.Add(iMap.CodeValue.ToString("000"))
        iItem.SubItems.Add(iMap.CodeValue.ToString("X"))
        iItem.SubItems.Add(iMap.UnicodeCharacter)
        iItem.SubItems.Add(iMap.CodeDescription)
        pList.Items.Insert(iIndex, iItem)

        MapList.Insert(iIndex, iMap)

        iItem.Selected = True

    End Sub

    Public Sub RemoveMapItem(ByVal pList As ListView)

        ' Removes the same index from MapList and the view, so both must already hold the items in
        ' the same order.
        Dim iIndex As Integer = pList.SelectedIndices(0)
        MapList.RemoveAt(iIndex)
        pList.Items.RemoveAt(iIndex)

        If pList.Items.Count = 0 Then Exit Sub

        ' Removing the last row leaves the index past the end, so the new last row is selected;
        ' otherwise the row that slid into the removed slot is selected.
        If pList.Items.Count <= iIndex Then
            pList.Items(iIndex - 1).Selected = True
        Else
            pList.Items(iIndex).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Moves the selected item one place toward the end of the list (index + 1) in MapList and the
    ''' view alike; the last row stays where it is.
    ''' </summary>
    Public Sub MoveUpMapItem(ByVal pList As ListView)

        Dim iIndex As Integer = pList.SelectedIndices(0)
        If iIndex >= pList.Items.Count - 1 Then Exit Sub

        Dim iMapItem As MapItem = CType(MapList(iIndex), MapItem)
        MapList.RemoveAt(iIndex)
        MapList.Insert(iIndex + 1, iMapItem)

        Dim iItem As ListViewItem = pList.Items(iIndex)
        pList.Items.RemoveAt(iIndex)
        pList.Items.Insert(iIndex + 1, iItem)

    End Sub

    ''' <summary>
    ''' Moves the selected item one place toward the start (index - 1); the first row stays where it
    ''' is.
    ''' </summary>
    Public Sub MoveDownMapItem(ByVal pList As ListView)

        Dim iIndex As Integer = pList.SelectedIndices(0)
        If iIndex = 0 Then Exit Sub

        Dim iMapItem As MapItem = CType(MapList(iIndex), MapItem)
        MapList.RemoveAt(iIndex)
        MapList.Insert(iIndex - 1, iMapItem)

        Dim iItem As ListViewItem = pList.Items(iIndex)
        pList.Items.RemoveAt(iIndex)
        pList.Items.Insert(iIndex - 1, iItem)

    End Sub

#End Region

#Region " Properties "

    Public ReadOnly Property FileName() As String
        Get
            Return mFileName
        End Get
    End Property

    ''' <summary>
    ''' XmlSerializer sees the items through this typed array. The getter builds a new array on each
    ''' call, but its elements are the same MapItem objects the list holds.
    ''' </summary>
    <XmlElement()> _
    Public Property MapItems() As MapItem()

        Get
            Return CType(mMapList.ToArray(GetType(MapItem)), MapItem())
        End Get

        Set(ByVal Value As MapItem())
            ' Replaces the backing list with a new ArrayList over the array's items; passing
            ' Nothing throws.
            mMapList = New ArrayList(Value)
        End Set

    End Property

    <XmlIgnore()> _
    Public Property MapList() As ArrayList
        Get
            Return mMapList
        End Get
        Set(ByVal Value As ArrayList)
            mMapList = Value
        End Set
    End Property

#End Region

End Class
