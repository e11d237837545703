' Shows an OCR character map and the results of a page analysis in Windows Forms list views.
' Manager reads the mapping file into a list with check boxes and writes each row's checked state
' back to the same file. DBG sets up list views, adds their column headers, and fills rows from
' three sources: the Segment's page tree (section, row, word, element), its bar list, or a
' DataView. Callers initialize the view first, then add headers, then load rows, because the
' loaders add sub-items by position and rely on the header order.
Option Explicit On
Option Strict On
Imports System.Drawing.Font
Imports System.Windows.Forms.ListView
Imports System.Windows.Forms.ColumnHeader
Imports System.Windows.Forms.ListViewItem
''' <summary>
''' Edits the enabled state of the character map. A call reads the file afresh from
''' AllCharacterMapPathFile, so that path must be set before either public method is called.
''' </summary>
Public Class Manager
  ''' <summary>
  ''' The same path is used for both reading and saving, so SetCharacterSet overwrites the file that
  ''' GetCharacterSet displayed.
  ''' </summary>
  Public AllCharacterMapPathFile As String
  Dim DB As DBG
  Dim MS As MappingSerialize
  ''' <summary>
  ''' The DBG instance supplies the list view setup and column headers used by GetCharacterSet.
  ''' </summary>
  Sub New(ByVal pDB As DBG)
    DB = pDB
    MS = New MappingSerialize
  End Sub
  ''' <summary>
  ''' Clears the view, turns on check boxes and adds the five mapping columns, then adds one row per
  ''' map item in file order. Column index 1 holds the decimal code, which SetCharacterSet later
  ''' parses back.
  ''' </summary>
  Sub GetCharacterSet(ByVal pList As Windows.Forms.ListView)
    DB.InitializeListViewMapping(pList)
    DB.SetListViewHeadersMapping(pList)
    Dim M As Mapping
    M = MS.ReadFromFile(AllCharacterMapPathFile)
    Dim MaxMapList As Integer
    MaxMapList = M.MapList.Count
    pList.Items.Clear()
    For X As Integer = 0 To MaxMapList - 1
      Dim L As ListViewItem
      Dim t As MapItem = CType(M.MapList.Item(X), MapItem)
      L = New ListViewItem(t.TargetOutput.ToString)
      L.SubItems.Add(t.CodeValue.ToString)
      ' Hex is uppercase and unpadded, so a CodeValue of 255 shows as 255 in the decimal column
      ' and FF here.
      L.SubItems.Add(t.CodeValue.ToString("X"))
      L.SubItems.Add(t.CodeChar)
      L.SubItems.Add(t.CodeDescription)
      ' A row is checked when its item is enabled. SetCharacterSet relies on this to turn the
      ' checked state back into Disable.
      If t.Disable Then
        L.Checked = False
      Else
        L.Checked = True
      End If
      pList.Items.Add(L)
    Next
  End Sub
  ''' <summary>
  ''' Writes the check boxes back into the mapping file. Any failure during reading, parsing or
  ''' saving becomes a plain Exception carrying only the original message text.
  ''' </summary>
  Sub SetCharacterSet(ByVal pList As Windows.Forms.ListView)
    Dim L As ListViewItem
    Dim vDisable As Boolean = False
    Dim vCodeValue As Integer = Nothing
    Dim vCodeChar As String = ""
    Try
      ' The file is re-read rather than cached, so fields the list does not show (description,
      ' target output) are saved exactly as they are on disk.
      Dim vMapping As Mapping = Me.MS.ReadFromFile(AllCharacterMapPathFile)
      For i As Integer = 0 To pList.Items.Count - 1
        L = pList.Items.Item(i)
        ' The variable is named for disabling but holds the checked state. SetDisableMapItem
        ' inverts it, so checked rows are saved as enabled.
        vDisable = L.Checked
        ' Sub-item 1 is the decimal code column from GetCharacterSet. Index 0 would be the target
        ' output shown as the item text.
        vCodeChar = L.SubItems(1).Text
        ' A non-numeric or empty cell makes Convert.ToInt32 throw, and no row is saved at all,
        ' because saving happens only after the loop.
        vCodeValue = Convert.ToInt32(vCodeChar)
        SetDisableMapItem(vMapping, vCodeValue, vDisable)
      Next
      ' Saved once, after every row has been applied.
      MS.SaveToFile(vMapping, AllCharacterMapPathFile)
    Catch e As System.Exception
      Throw New System.Exception("Error while saving Mapping file: " & e.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Scans the whole map and updates every item whose CodeValue matches, so duplicate codes all get
  ''' the same state. A code that is not in the map changes nothing.
  ''' </summary>
  Private Sub SetDisableMapItem(ByVal pMapping As Mapping, ByVal pCodeValue As Integer, ByVal pDisable As Boolean)
    Try
      For i As Integer = 0 To pMapping.MapList.Count - 1
        Dim mItem As MapItem = CType(pMapping.MapList.Item(i), MapItem)
        If mItem.CodeValue = pCodeValue Then
          ' Inverts the flag: pDisable True (a checked row) leaves the item enabled. With
          ' GetCharacterSet this round-trips, so checked leads to Disable False, which shows as
          ' checked again.
          If pDisable Then
            mItem.Disable = False
          Else
            mItem.Disable = True
          End If
        End If
      Next
    Catch ex As System.Exception
      Throw New System.Exception(ex.Message)
    End Try
  End Sub
End Class
''' <summary>
''' Builds and fills the debug list views. It reads the page tree through the Segment's PG and the
''' bar list through the Segment, and checks QuickVerify on the AutoScaleImage to decide whether
''' recognized text is shown.
''' </summary>
Public NotInheritable Class DBG
  Private SG As Segment
  Private [AS] As AutoScaleImage
  ''' <summary>
  ''' pZ is the day of the month times the month, as for BPN.
  ''' </summary>
  Sub New(ByVal pAS As AutoScaleImage, ByVal pSG As Segment, ByVal pZ As Integer)
    ' The check uses the clock when the object is built, so the caller must compute pZ on the same
    ' day the constructor runs.
    If pZ <> Date.Now.Day * Date.Now.Month Then Throw New OCR_RegistrationException(s.INVALIDKEY)
    [AS] = pAS
    SG = pSG
  End Sub
  ''' <summary>
  ''' Resets a list view to a single-selection details grid with no items and no columns, so the
  ''' header methods can rebuild the columns from index 0.
  ''' </summary>
  Sub InitializeListView(ByVal pListView As ListView)
    Dim f As New Drawing.Font(DefaultFontName, 8)
    pListView.View = View.Details
    pListView.Font = f
    pListView.GridLines = True
    pListView.FullRowSelect = True
    pListView.BorderStyle = BorderStyle.FixedSingle
    pListView.LabelWrap = False
    pListView.MultiSelect = False
    pListView.Scrollable = True
    pListView.Items.Clear()
    pListView.Columns.Clear()
  End Sub
  ''' <summary>
  ''' The same reset as InitializeListView but with the mapping font and check boxes on, which
  ''' GetCharacterSet needs for its enable flags.
  ''' </summary>
  Sub InitializeListViewMapping(ByVal pListView As ListView)
    Dim f As New Drawing.Font(DefaultFontNameMapping, 8)
    pListView.View = View.Details
    pListView.Font = f
    pListView.GridLines = True
    pListView.FullRowSelect = True
    pListView.BorderStyle = BorderStyle.FixedSingle
    pListView.LabelWrap = False
    pListView.MultiSelect = False
    pListView.Scrollable = True
    pListView.CheckBoxes = True
    pListView.Items.Clear()
    pListView.Columns.Clear()
  End Sub
  Public Enum HEADER
    SEQ
    BarcodeType
    Result
    O
    X1
    Y1
    Height
    Width
  End Enum
  ''' <summary>
  ''' Appends one column. Any alignment other than DBG_LEFT, including DBG_CENTER, gives right
  ''' alignment.
  ''' </summary>
  Sub CreateListViewColumnHeader(ByVal pListView As ListView, ByVal pText As String, ByVal pAlignment As String, ByVal pSize As Integer)
    Dim hd As New ColumnHeader
    With pListView
      hd.Text = pText
      If pAlignment = DBG_LEFT Then
        hd.TextAlign = HorizontalAlignment.Left
      Else
        hd.TextAlign = HorizontalAlignment.Right
      End If
      hd.Width = pSize
      .Columns.Add(hd)
    End With
  End Sub
  ''' <summary>
  ''' Adds 24 columns that match SetListViewDataOCRResults one to one: hash index, section, row and
  ''' column, the chosen character and four candidate characters, then four second-pass scores, a
  ''' separator column, four first-pass scores, the corner coordinates, height and width.
  ''' </summary>
  Sub SetListViewHeaderOCRResults(ByVal pListView As windows.forms.ListView)
    Dim mxValu As Integer = 130
    CreateListViewColumnHeader(pListView, "ID", DBG_RIGHT, 30)
    CreateListViewColumnHeader(pListView, "S", DBG_CENTER, 30)
    CreateListViewColumnHeader(pListView, "R", DBG_CENTER, 30)
    CreateListViewColumnHeader(pListView, "C", DBG_CENTER, 30)
    CreateListViewColumnHeader(pListView, "*A", DBG_CENTER, 30)
    CreateListViewColumnHeader(pListView, "U", DBG_RIGHT, 30)
    CreateListViewColumnHeader(pListView, "L", DBG_RIGHT, 30)
    CreateListViewColumnHeader(pListView, "N", DBG_RIGHT, 30)
    CreateListViewColumnHeader(pListView, "S", DBG_RIGHT, 30)
    CreateListViewColumnHeader(pListView, "U", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, "L", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, "N", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, "S", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, " ", DBG_CENTER, 20)
    CreateListViewColumnHeader(pListView, "U", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, "L", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, "N", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, "S", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, "X", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, "Y", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, "X2", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, "Y2", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, DBG_HEIGHT, DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, DBG_WIDTH, DBG_RIGHT, 50)
    Dim o As ColumnHeader = pListView.Columns(4)
  End Sub
  ''' <summary>
  ''' Adds the 13 columns filled by LoadOCRListView3: hash index, sequence, character, spacer, four
  ''' candidates, spacer and four first-pass scores.
  ''' </summary>
  Sub SetListViewHeaderOCRResults2(ByVal pListView As windows.forms.ListView)
    Dim mxValu As Integer = 130
    ' A width of 0 keeps the ID column present, so positions stay aligned, while hiding it from
    ' view.
    CreateListViewColumnHeader(pListView, "ID", DBG_RIGHT, 0)
    CreateListViewColumnHeader(pListView, "#", DBG_CENTER, 40)
    CreateListViewColumnHeader(pListView, "A", DBG_CENTER, 25)
    CreateListViewColumnHeader(pListView, " ", DBG_CENTER, 10)
    CreateListViewColumnHeader(pListView, "U", DBG_RIGHT, 25)
    CreateListViewColumnHeader(pListView, "L", DBG_RIGHT, 25)
    CreateListViewColumnHeader(pListView, "N", DBG_RIGHT, 25)
    CreateListViewColumnHeader(pListView, "S", DBG_RIGHT, 25)
    CreateListViewColumnHeader(pListView, " ", DBG_CENTER, 10)
    CreateListViewColumnHeader(pListView, "U", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, "L", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, "N", DBG_RIGHT, mxValu)
    CreateListViewColumnHeader(pListView, "S", DBG_RIGHT, mxValu)
  End Sub
  ''' <summary>
  ''' The position of each member equals the column index in SetListViewHeadersBar2 and
  ''' LoadBarListView2. For example, X1 is 9 and Hash is 13.
  ''' </summary>
  Enum HEADER2
    ID
    BarcodeID
    SEQ
    O
    Row
    Col
    Height
    Width
    Prefix
    X1
    Y1
    X2
    Y2
    Hash
  End Enum
  ''' <summary>
  ''' Eight columns. Rows from SetListViewDataOCRZones fill all eight, except section rows, which
  ''' stop after width and leave the description blank.
  ''' </summary>
  Sub SetListViewHeaderOCRZones(ByVal pListView As Windows.Forms.ListView)
    CreateListViewColumnHeader(pListView, "No.", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, "X1", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, "Y1", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, "X2", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, "Y2", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, DBG_HEIGHT, DBG_RIGHT, 75)
    CreateListViewColumnHeader(pListView, DBG_WIDTH, DBG_RIGHT, 75)
    CreateListViewColumnHeader(pListView, DBG_DESCRIPTION, DBG_LEFT, 500)
  End Sub
  ''' <summary>
  ''' Walks the page tree and adds rows only for the level chosen by pZoneType. Each level keeps its
  ''' own counter starting at 0, so numbers are contiguous within that level only.
  ''' </summary>
  Sub SetListViewDataOCRZones(ByVal pList As Windows.Forms.ListView, ByVal pZoneType As ZoneType)
    Try
      Dim L As ListViewItem
      Dim vSeq As Integer = Nothing
      Dim vSeq2 As Integer = Nothing
      Dim vSeq3 As Integer = Nothing
      Dim vSeq4 As Integer = Nothing
      ' Read once, so every row in this pass shows text, or every row shows N/A.
      Dim Verify As Boolean = Me.[AS].QuickVerify
      ' Sorting happens in place on the shared page model, so callers that later traverse
      ' SectionList see the sorted order.
      Me.SG.PG.SectionList.Sort()
      For Each S As Page.Section In Me.SG.PG.SectionList
        If pZoneType = ZoneType.Section Then
          L = New ListViewItem(vSeq.ToString)
          L.SubItems.Add(S.X0.ToString)
          L.SubItems.Add(S.Y0.ToString)
          L.SubItems.Add(S.X1.ToString)
          L.SubItems.Add(S.Y1.ToString)
          L.SubItems.Add(S.Height.ToString)
          L.SubItems.Add(S.Width.ToString)
          pList.Items.Add(L)
          vSeq += 1
        End If
        ' The second sort, with the SectionRowSort comparer, sets the final row order. Words and
        ' elements keep the order they already had.
        S.RowList.Sort()
        S.RowList.Sort(New Page.SectionRowSort(3))
        For Each R As Page.SectionRow In S.RowList
          If pZoneType = ZoneType.Row Then
            L = New ListViewItem(vSeq2.ToString)
            L.SubItems.Add(R.X0.ToString)
            L.SubItems.Add(R.Y0.ToString)
            L.SubItems.Add(R.X1.ToString)
            L.SubItems.Add(R.Y1.ToString)
            L.SubItems.Add(R.Height.ToString)
            L.SubItems.Add(R.Width.ToString)
            If Verify Then
              L.SubItems.Add(R.RowValue)
            Else
              L.SubItems.Add(DBG_N_A)
            End If
            pList.Items.Add(L)
            vSeq2 += 1
          End If
          For Each W As Page.Word In R.WordList
            If pZoneType = ZoneType.Word Then
              L = New ListViewItem(vSeq3.ToString)
              L.SubItems.Add(W.X0.ToString)
              L.SubItems.Add(W.Y0.ToString)
              L.SubItems.Add(W.X1.ToString)
              L.SubItems.Add(W.Y1.ToString)
              L.SubItems.Add(W.Height.ToString)
              L.SubItems.Add(W.Width.ToString)
              If Verify Then
                L.SubItems.Add(W.WordValue)
              Else
                L.SubItems.Add(DBG_N_A)
              End If
              pList.Items.Add(L)
              vSeq3 += 1
            End If
            For Each X As Page.ElementX In W.ElementList
              If pZoneType = ZoneType.Column Then
                L = New ListViewItem(vSeq4.ToString)
                L.SubItems.Add(X.X0.ToString)
                L.SubItems.Add(X.Y0.ToString)
                L.SubItems.Add(X.X1.ToString)
                L.SubItems.Add(X.Y1.ToString)
                L.SubItems.Add(X.Height.ToString)
                L.SubItems.Add(X.Width.ToString)
                If Verify Then
                  ' Convert.ToChar throws for a code outside the Char range. That error is wrapped
                  ' below, and rows already added stay in the list.
                  L.SubItems.Add(Convert.ToChar(X.CodeValue).ToString)
                Else
                  L.SubItems.Add(DBG_N_A)
                End If
                pList.Items.Add(L)
                vSeq4 += 1
              End If
            Next
          Next
        Next
      Next
    Catch e As System.Exception
      Throw New Errors.OCR_Exception(DBG_ERROR_WHILE_SET_LISTVIEW_DATA_OCR_ZONES & e.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Adds one row per element, with marker rows between groups. Columns line up with
  ''' SetListViewHeaderOCRResults.
  ''' </summary>
  Sub SetListViewDataOCRResults(ByVal pList As Windows.Forms.ListView)
    Try
      Dim vFirstSeq As Boolean = True
      ' When QuickVerify is false the list is left untouched and no error is raised.
      If Not Me.[AS].QuickVerify Then Exit Sub
      Dim L As ListViewItem
      For Each S As Page.Section In Me.SG.PG.SectionList
        ' Marker rows appear only once an element has been written, so nothing comes before the
        ' first element. Example: after the last element of a section, the next section's first
        ' element is preceded by S, R and W rows in that order.
        If Not vFirstSeq Then
          L = New ListViewItem("")
          L.SubItems.Add("S")
          pList.Items.Add(L)
        End If
        For Each R As Page.SectionRow In S.RowList
          If Not vFirstSeq Then
            L = New ListViewItem("")
            L.SubItems.Add("R")
            pList.Items.Add(L)
          End If
          For Each W As Page.Word In R.WordList
            If Not vFirstSeq Then
              L = New ListViewItem("")
              L.SubItems.Add("W")
              pList.Items.Add(L)
            End If
            For Each X As Page.ElementX In W.ElementList
              ' Cleared only when an element is written, so empty leading sections, rows or words
              ' add no markers.
              vFirstSeq = False
              L = New ListViewItem(X.HashTableIndex.ToString)
              L.SubItems.Add(X.SectionNumber.ToString)
              L.SubItems.Add(X.RowNumber.ToString)
              L.SubItems.Add(X.ColumnNumber.ToString)
              L.SubItems.Add(Convert.ToChar(X.CodeValue).ToString)
              L.SubItems.Add(Convert.ToChar(X.UpperCodeValue).ToString)
              L.SubItems.Add(Convert.ToChar(X.LowerCodeValue).ToString)
              L.SubItems.Add(Convert.ToChar(X.NumericCodeValue).ToString)
              L.SubItems.Add(Convert.ToChar(X.SpecialCodeValue).ToString)
              ' F12 gives twelve decimal places, so scores have a fixed width and compare easily
              ' down a column.
              L.SubItems.Add(X.UpperCodeResult2.ToString("F12"))
              L.SubItems.Add(X.LowerCodeResult2.ToString("F12"))
              L.SubItems.Add(X.NumericCodeResult2.ToString("F12"))
              L.SubItems.Add(X.SpecialCodeResult2.ToString("F12"))
              L.SubItems.Add("*")
              L.SubItems.Add(X.UpperCodeResult.ToString("F12"))
              L.SubItems.Add(X.LowerCodeResult.ToString("F12"))
              L.SubItems.Add(X.NumericCodeResult.ToString("F12"))
              L.SubItems.Add(X.SpecialCodeResult.ToString("F12"))
              L.SubItems.Add(X.X0.ToString)
              L.SubItems.Add(X.Y0.ToString)
              L.SubItems.Add(X.X1.ToString)
              L.SubItems.Add(X.Y1.ToString)
              L.SubItems.Add(X.Height.ToString)
              L.SubItems.Add(X.Width.ToString)
              pList.Items.Add(L)
            Next
          Next
        Next
      Next
    Catch e As System.Exception
      Throw New Errors.OCR_Exception(DBG_ERROR_WHILE_SET_LISTVIEW_DATA_OCR_RESULTS & e.Message)
    End Try
  End Sub
  ''' <summary>
  ''' Same traversal and marker rows as SetListViewDataOCRResults, but it fills the 13 columns of
  ''' SetListViewHeaderOCRResults2 and shows only the first-pass scores.
  ''' </summary>
  Sub LoadOCRListView3(ByVal pList As Windows.Forms.ListView)
    Try
      ' Counts elements only, starting at 1. Marker rows do not use a number.
      Dim vSeq As Integer = 1
      Dim vFirstSeq As Boolean = True
      If Not Me.[AS].QuickVerify Then Exit Sub
      Dim L As ListViewItem
      For Each S As Page.Section In Me.SG.PG.SectionList
        If Not vFirstSeq Then
          L = New ListViewItem("")
          L.SubItems.Add("S")
          pList.Items.Add(L)
        End If
        For Each R As Page.SectionRow In S.RowList
          If Not vFirstSeq Then
            L = New ListViewItem("")
            L.SubItems.Add("R")
            pList.Items.Add(L)
          End If
          For Each W As Page.Word In R.WordList
            If Not vFirstSeq Then
              L = New ListViewItem("")
              L.SubItems.Add("W")
              pList.Items.Add(L)
            End If
            For Each X As Page.ElementX In W.ElementList
              vFirstSeq = False
              L = New ListViewItem(X.HashTableIndex.ToString)
              L.SubItems.Add(vSeq.ToString)
              L.SubItems.Add(Convert.ToChar(X.CodeValue).ToString)
              L.SubItems.Add(" ")
              L.SubItems.Add(Convert.ToChar(X.UpperCodeValue).ToString)
              L.SubItems.Add(Convert.ToChar(X.LowerCodeValue).ToString)
              L.SubItems.Add(Convert.ToChar(X.NumericCodeValue).ToString)
              L.SubItems.Add(Convert.ToChar(X.SpecialCodeValue).ToString)
              L.SubItems.Add(" ")
              L.SubItems.Add(X.UpperCodeResult.ToString("F12"))
              L.SubItems.Add(X.LowerCodeResult.ToString("F12"))
              L.SubItems.Add(X.NumericCodeResult.ToString("F12"))
              L.SubItems.Add(X.SpecialCodeResult.ToString("F12"))
              pList.Items.Add(L)
              vSeq += 1
            Next
          Next
        Next
      Next
    Catch e As System.Exception
      Throw New Errors.OCR_Exception(DBG_LOAD_OCR_LIST_VIEW_3 & e.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Ten columns filled by LoadBarListView, with length before width.
  ''' </summary>
  Sub SetListViewHeadersBar(ByVal pListView As Windows.Forms.ListView)
    CreateListViewColumnHeader(pListView, "ID", DBG_RIGHT, 30)
    CreateListViewColumnHeader(pListView, DBG_BARCODE_TYPE, DBG_LEFT, 110)
    CreateListViewColumnHeader(pListView, DBG_BARCODE_VALUE, DBG_LEFT, 130)
    CreateListViewColumnHeader(pListView, DBG_ORIENTATION, DBG_LEFT, 70)
    CreateListViewColumnHeader(pListView, "X", DBG_RIGHT, 60)
    CreateListViewColumnHeader(pListView, "Y", DBG_RIGHT, 60)
    CreateListViewColumnHeader(pListView, DBG_BAR_LENG, DBG_RIGHT, 65)
    CreateListViewColumnHeader(pListView, DBG_BAR_WIDTH, DBG_RIGHT, 60)
    CreateListViewColumnHeader(pListView, DBG_STATUS_CODE, DBG_LEFT, 80)
    CreateListViewColumnHeader(pListView, DBG_STATUS, DBG_LEFT, 600)
  End Sub
  ''' <summary>
  ''' Fourteen columns in HEADER2 order, filled by LoadBarListView2.
  ''' </summary>
  Sub SetListViewHeadersBar2(ByVal pListView As Windows.Forms.ListView)
    CreateListViewColumnHeader(pListView, "ID", DBG_RIGHT, 30)
    CreateListViewColumnHeader(pListView, DBG_BARCODE_TYPE, DBG_CENTER, 40)
    CreateListViewColumnHeader(pListView, "SEQ", DBG_CENTER, 40)
    CreateListViewColumnHeader(pListView, "O", DBG_RIGHT, 40)
    CreateListViewColumnHeader(pListView, "Row", DBG_RIGHT, 40)
    CreateListViewColumnHeader(pListView, "Col", DBG_RIGHT, 40)
    CreateListViewColumnHeader(pListView, DBG_HEIGHT, DBG_RIGHT, 60)
    CreateListViewColumnHeader(pListView, DBG_WIDTH, DBG_RIGHT, 60)
    CreateListViewColumnHeader(pListView, DBG_PREFIX, DBG_LEFT, 60)

    CreateListViewColumnHeader(pListView, "X1", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, "Y1", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, "X2", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, "Y2", DBG_RIGHT, 50)
    CreateListViewColumnHeader(pListView, DBG_HASH_TABLE_INDEX, DBG_LEFT, 60)
  End Sub
  ''' <summary>
  ''' Lists the bars that are not deleted. The ID counts only shown bars, so it runs 0, 1, 2 with no
  ''' gaps even when bars in between are deleted.
  ''' </summary>
  Sub LoadBarListView(ByVal pList As Windows.Forms.ListView)
    Dim vSeq As Integer = 0
    For i As Integer = 0 To Me.SG.BarList.Count - 1
      Dim B As RowStatisticBar = CType(Me.SG.BarList.Item(i), RowStatisticBar)
      Dim vOrientation As String = "0"
      If B.Deleted Then Continue For
      Dim L As New ListViewItem(vSeq.ToString)
      L.SubItems.Add(B.BarcodeType.ToString)
      If Not Me.[AS].QuickVerify Then
        L.SubItems.Add(DBG_N_A)
      Else
        L.SubItems.Add(B.BarcodeValue)
      End If
      vOrientation = B.Orientation.ToString
      ' An orientation of 1 is shown as 90. Any other value is shown as its raw number.
      If vOrientation.Trim = "1" Then vOrientation = "90"
      L.SubItems.Add(vOrientation)
      L.SubItems.Add(B.X1.ToString)
      ' Bars with orientation 0 use the masked vertical bounds, and other bars use plain Y1 and
      ' Y2.
      If B.Orientation = 0 Then
        L.SubItems.Add(B.Y1_Mask.ToString)
        ' The bounds are inclusive, so Y1 10 and Y2 19 give a length of 10. The width below
        ' follows the same rule.
        L.SubItems.Add((B.Y2_Mask - B.Y1_Mask + 1).ToString)
      Else
        L.SubItems.Add(B.Y1.ToString)
        L.SubItems.Add((B.Y2 - B.Y1 + 1).ToString)
      End If
      L.SubItems.Add((B.X2 - B.X1 + 1).ToString)
      L.SubItems.Add(B.StatusCode.ToString)
      L.SubItems.Add(B.StatusMessage.ToString)
      pList.Items.Add(L)
      vSeq += 1
    Next
  End Sub
  ''' <summary>
  ''' Copies each DataView row into a list row in HEADER2 column order. The ID is converted to Int32
  ''' first, so a null or non-numeric ID throws. Other columns go through Convert.ToString, which
  ''' turns DBNull into an empty cell.
  ''' </summary>
  Sub LoadBarListView2(ByVal pList As Windows.Forms.ListView, ByVal pDataView As Data.DataView)
    Dim vSeq As Integer = 0
    For Each Row As Data.DataRowView In pDataView
      vSeq = Convert.ToInt32(Row.Item(DBG_ID))
      Dim L As New ListViewItem(vSeq.ToString)
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_BARCODE_ID)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_SEQUENCE)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_ORIENTATION)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_ROW_NUMBER)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_COL_NUMBER)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_HEIGHT)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_WIDTH)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_PREFIX)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_X1)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_Y1)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_X2)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_Y2)))
      L.SubItems.Add(Convert.ToString(Row.Item(DBG_ID_HASH_TABLE_INDEX)))

      pList.Items.Add(L)
    Next
  End Sub

  ''' <summary>
  ''' Five columns matching GetCharacterSet's item text and four sub-items. Index 1 is the decimal
  ''' code that SetCharacterSet reads back.
  ''' </summary>
  Sub SetListViewHeadersMapping(ByVal pListView As ListView)
    CreateListViewColumnHeader(pListView, DBG_TARGET_OUTPUT, DBG_LEFT, 70)
    CreateListViewColumnHeader(pListView, DBG_IMAGE_CODE, DBG_CENTER, 70)
    CreateListViewColumnHeader(pListView, "HEX", DBG_CENTER, 50)
    CreateListViewColumnHeader(pListView, DBG_IMAGE_CHAR, DBG_CENTER, 50)
    CreateListViewColumnHeader(pListView, DBG_DESCRIPTION, DBG_LEFT, 500)
  End Sub
End Class
