' Keeps an in-memory list of exception entries and saves and loads it with BinaryFormatter. Each
' entry is a packed bit pattern (matrix) with a sorted list of character codes marked IsA or
' IsNotA. ConvertStringToBytes packs pattern strings of '1' and '0' into bytes, and
' ConvertBytesToString unpacks them; both use the shared mOR masks and size fields, which must be
' set before they are called. Lookups use binary search, so the add, delete and sort steps keep
' the matrix list and each character list in ascending order. The other methods fill Windows Forms
' ListViews from EL, using MP to turn code values into characters, and draw a matrix as a 12 by 12
' text grid.
Option Strict On
Imports System.Windows.Forms
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization

Partial Public NotInheritable Class ExceptionList
#Region "Declarations"
    ''' <summary>
    ''' The list every method reads and changes. DeSerializeExceptions replaces it as a whole, so
    ''' any reference to EL taken earlier keeps the old object.
    ''' </summary>
    Public EL As ExceptionListClass
    ''' <summary>
    ''' Both LoadListView methods look up code values here and leave out entries whose returned
    ''' CodeValue is not positive.
    ''' </summary>
    Public MP As Mapping

    ''' <summary>
    ''' Length of every byte array ConvertStringToBytes builds. It must be at least the pattern
    ''' length divided by 8, rounded up, or the packing loop runs past the array.
    ''' </summary>
    Private BYTE_ARRAY_SIZE As Integer
    ''' <summary>
    ''' Number of characters ConvertBytesToString keeps. It can be no more than BYTE_ARRAY_SIZE
    ''' times 8, since that is the length of the unpacked string before it is cut.
    ''' </summary>
    Private INPUT_SIZE As Integer
    ''' <summary>
    ''' Bit masks indexed by position 0 to 7 within a byte. Packing, unpacking and GetBit all use
    ''' them, so all three agree on which bit holds which character.
    ''' </summary>
    Private mOR() As Byte

    ''' <summary>
    ''' Values are 0 and 1 in declaration order. Code that tests for IsA treats every other value as
    ''' IsNotA.
    ''' </summary>
    Public Enum ISA_StatusType
        IsA '0
        IsNotA '1
    End Enum
    <Serializable()> Partial Private Class ExceptionCharacterClass
        Implements IComparable
        Public ISA_Status As ISA_StatusType
        Public CodeValue As Integer

        ''' <summary>
        ''' Orders characters by CodeValue alone. A probe built from a code value therefore finds an
        ''' entry whatever its ISA_Status, and two entries with the same code compare equal.
        ''' </summary>
        Private Function IComparable_CompareTo(ByVal Obj As Object) As Integer Implements System.IComparable.CompareTo
            Dim obj2 As ExceptionCharacterClass
            obj2 = CType(Obj, ExceptionCharacterClass)

            If CodeValue > obj2.CodeValue Then
                Return 1
            ElseIf CodeValue < obj2.CodeValue Then
                Return -1
            Else
                Return 0
            End If
        End Function

    End Class
    <Serializable()> Partial Public Class ExceptionMatrixClass
        Implements IComparable
        Public Matrix() As Byte
        Public CharacterList As ArrayList

        ''' <summary>
        ''' Compares byte by byte in array order, and the first differing byte decides. The loop
        ''' runs to the length of the other matrix, so this one must be at least as long.
        ''' </summary>
        Private Function IComparable_CompareTo(ByVal Obj As Object) As Integer Implements System.IComparable.CompareTo
            Dim i As Integer, Count As Integer
            Dim obj2 As ExceptionMatrixClass
            obj2 = CType(Obj, ExceptionMatrixClass)

            Count = obj2.Matrix.Length
            For i = 0 To Count - 1
                If Me.Matrix(i) > obj2.Matrix(i) Then
                    Return 1
                ElseIf Me.Matrix(i) < obj2.Matrix(i) Then
                    Return -1
                End If
            Next
            Return 0
        End Function
    End Class
    ''' <summary>
    ''' The root object written to and read from the file. Exceptions holds ExceptionMatrixClass
    ''' items in the order kept by Sort.
    ''' </summary>
    <Serializable()> Public Class ExceptionListClass
        Public LanguageValue As LanguageType
        Public Comments As String
        Public DateCreated As Date
        Public DateModified As Date
        Public Exceptions As ArrayList
    End Class

    'Only lets the exception list types through when reading a file
    Private NotInheritable Class ExceptionListBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' Matches on the full type name only and ignores assemblyName. Object() is listed because
        ''' ArrayList keeps its items in an object array. Any other type stops the read with a
        ''' SerializationException.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim mAllowed() As Type = {GetType(ExceptionListClass), GetType(ExceptionMatrixClass), _
                GetType(ExceptionCharacterClass), GetType(ISA_StatusType), GetType(LanguageType), _
                GetType(ArrayList), GetType(Byte()), GetType(Object())}

            For Each mType As Type In mAllowed
                If mType.FullName = typeName Then Return mType
            Next
            Throw New SerializationException("Unexpected type in exception list file: " & typeName)
        End Function
    End Class
#End Region 'Declarations

#Region "Methods"

#Region "Public Methods"

    ''' <summary>
    ''' Returns False only if the clear throws, for example when EL or its list is Nothing. The
    ''' matrices are dropped but EL itself is kept.
    ''' </summary>
    Public Function ClearList() As Boolean
        Try
            EL.Exceptions.Clear()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the BinarySearch result: the index when an equal matrix exists, otherwise the
    ''' bitwise complement of the insertion point (a negative number), or -2 when the search throws.
    ''' The result is correct only while Exceptions is sorted.
    ''' </summary>
    Public Function FindMatrix(ByVal pMatrix() As Byte) As Integer
        Dim mIndex As Integer

        Try
            mIndex = EL.Exceptions.BinarySearch(New ExceptionMatrixClass(pMatrix))
            Return mIndex
        Catch
            Return -2
        End Try
    End Function

    ''' <summary>
    ''' Packs the pattern string first, so a string and its packed bytes find the same entry.
    ''' </summary>
    Public Function FindMatrix(ByVal pMatrix As String) As Integer
        Dim mIndex As Integer, mMatrix() As Byte
        Try
            mMatrix = ConvertStringToBytes(pMatrix)
            mIndex = EL.Exceptions.BinarySearch(New ExceptionMatrixClass(mMatrix))
            Return mIndex
        Catch
            Return -2
        End Try
    End Function

    ''' <summary>
    ''' Both arrays get one slot per character of the matching matrix, with 0 in the other array's
    ''' slot. For a list of IsA 65 and IsNotA 66 the results are pIsA = {65, 0} and pIsNotA = {0,
    ''' 66}. When no matrix matches, the flags stay False and the arrays are left as passed.
    ''' </summary>
    Public Sub GetExceptionList(ByVal pMatrix As String, ByRef pIsA() As Integer, ByRef pIsNotA() As Integer, _
                        ByRef pIsAExists As Boolean, ByRef pIsNotAExists As Boolean)
        Dim mExceptionMatrix As ExceptionMatrixClass, mIndex As Integer, mMatrix() As Byte
        Dim mCount As Integer = 0
        Dim mCharacter As ExceptionCharacterClass

        Try
            pIsAExists = False
            pIsNotAExists = False

            mMatrix = ConvertStringToBytes(pMatrix)
            mIndex = EL.Exceptions.BinarySearch(New ExceptionMatrixClass(mMatrix))

            ' A negative result means no match; its complement is only an insertion point, not
            ' this pattern.
            If mIndex < 0 Then Exit Sub

            mExceptionMatrix = CType(EL.Exceptions(mIndex), ExceptionMatrixClass)
            ReDim pIsA(mExceptionMatrix.CharacterList.Count - 1)
            ReDim pIsNotA(mExceptionMatrix.CharacterList.Count - 1)
            For Each mCharacter In mExceptionMatrix.CharacterList
                If mCharacter.ISA_Status = ISA_StatusType.IsA Then
                    pIsA(mCount) = mCharacter.CodeValue
                    pIsNotA(mCount) = 0
                    pIsAExists = True
                Else
                    pIsNotA(mCount) = mCharacter.CodeValue
                    pIsA(mCount) = 0
                    pIsNotAExists = True
                End If
                mCount += 1
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Appends the matrix, then re-sorts the whole list so later binary searches keep working. An
    ''' equal matrix already in the list is not checked for, so both can stay and FindMatrix returns
    ''' either one.
    ''' </summary>
    Public Function AddMatrix(ByVal pMatrix() As Byte) As Boolean
        Dim mExceptionMatrix As ExceptionMatrixClass

        Try
            mExceptionMatrix = New ExceptionMatrixClass(pMatrix)
            EL.Exceptions.Add(mExceptionMatrix)
            EL.Exceptions.Sort()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' RemoveAt keeps the remaining order, so the list stays sorted, and an out-of-range index
    ''' returns False. Later matrices move down by one index, and the row numbers from
    ''' LoadListView_Matrix shift with them.
    ''' </summary>
    Public Function DeleteMatrix(ByVal pMatrixIndex As Integer) As Boolean
        Try
            EL.Exceptions.RemoveAt(pMatrixIndex)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same return values as FindMatrix, applied to one matrix's character list. A bad
    ''' matrix index gives -2.
    ''' </summary>
    Public Function FindCharacter(ByVal pMatrixIndex As Integer, ByVal pCodeValue As Integer) As Integer
        Dim mExceptionMatrix As ExceptionMatrixClass, mIndex As Integer = -1

        Try
            mExceptionMatrix = CType(EL.Exceptions.Item(pMatrixIndex), ExceptionMatrixClass)
            mIndex = mExceptionMatrix.CharacterList.BinarySearch(New ExceptionCharacterClass(pCodeValue))
            Return mIndex
        Catch
            Return -2
        End Try
    End Function

    ''' <summary>
    ''' Adding a code value already in the list adds a second entry and does not change the existing
    ''' status. The sort keeps the character list searchable.
    ''' </summary>
    Public Function AddCharacter(ByVal pMatrixIndex As Integer, ByVal pCodeValue As Integer, _
                    ByVal pStatus As ISA_StatusType) As Boolean
        Dim mExceptionMatrix As ExceptionMatrixClass, mExceptionCharacter As ExceptionCharacterClass

        Try
            mExceptionMatrix = CType(EL.Exceptions.Item(pMatrixIndex), ExceptionMatrixClass)
            mExceptionCharacter = New ExceptionCharacterClass(pCodeValue, pStatus)
            mExceptionMatrix.CharacterList.Add(mExceptionCharacter)
            mExceptionMatrix.CharacterList.Sort()
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True even when the code is not in the list. With pDeleteMatrix set, removing the
    ''' last character removes the matrix too, which moves later matrix indexes down by one.
    ''' </summary>
    Public Function DeleteCharacter(ByVal pMatrixIndex As Integer, ByVal pCodeValue As Integer, _
                    ByVal pDeleteMatrix As Boolean) As Boolean
        Dim mExceptionMatrix As ExceptionMatrixClass, mIndex As Integer = -1

        Try
            mExceptionMatrix = CType(EL.Exceptions.Item(pMatrixIndex), ExceptionMatrixClass)
            mIndex = mExceptionMatrix.CharacterList.BinarySearch(New ExceptionCharacterClass(pCodeValue))
            If mIndex >= 0 Then
                mExceptionMatrix.CharacterList.RemoveAt(mIndex)
                mExceptionMatrix.CharacterList.Sort()
                If mExceptionMatrix.CharacterList.Count = 0 Then
                    If pDeleteMatrix = True Then
                        DeleteMatrix(pMatrixIndex)
                        EL.Exceptions.Sort()
                    End If
                End If
            End If
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' FileMode.Create overwrites an existing file, and the whole EL object graph is written. The
    ''' Finally closes the stream again on both paths, which does nothing if it is already closed.
    ''' </summary>
    Public Function SerializeExceptions(ByVal pFileName As String) As Boolean
        Dim mStream As System.IO.Stream = Nothing
        Dim mFormatter As IFormatter

        Try
            mStream = New System.IO.FileStream(pFileName, System.IO.FileMode.Create)
            mFormatter = New BinaryFormatter
            mFormatter.Serialize(mStream, EL)
            mStream.Close()
            Return True
        Catch
            Return False
        Finally
            If mStream IsNot Nothing Then mStream.Close()
        End Try
    End Function

    ''' <summary>
    ''' EL is assigned only after Deserialize succeeds. On a missing file, bad data or a blocked
    ''' type the method returns False and the current list is kept.
    ''' </summary>
    Public Function DeSerializeExceptions(ByVal pFileName As String) As Boolean
        Dim mStream As System.IO.Stream = Nothing
        Dim mFormatter As IFormatter

        Try
            mStream = New System.IO.FileStream(pFileName, System.IO.FileMode.Open)
            mFormatter = New BinaryFormatter
            ' Without the binder the formatter would build whatever types the file names.
            mFormatter.Binder = New ExceptionListBinder
            EL = CType(mFormatter.Deserialize(mStream), ExceptionListClass)
            mStream.Close()
            Return True
        Catch
            Return False
        Finally
            If mStream IsNot Nothing Then mStream.Close()
        End Try
    End Function

    'Convert hashcode 12X12 string to 144 bits
    Public Function ConvertStringToBytes(ByVal pHashCode As String) As Byte()
        ' Character i goes to byte i \ 8 under mask mOR(i Mod 8); for i = 10 that is byte 1 with
        ' mask mOR(2). Any character other than "1" leaves its bit clear, and 144 characters fill
        ' 18 bytes.
        Dim i As Integer
        Dim mMaxLen As Integer = pHashCode.Length
        Dim mByte As Integer = 0, mBit As Integer = 0

        ' Bytes beyond the string's length stay zero, so a shorter string is padded with cleared
        ' bits.
        Dim mData(BYTE_ARRAY_SIZE - 1) As Byte
        Dim j As Integer = mData.Length

        'Initialize mData array
        For i = 0 To j - 1
            mData(i) = 0
        Next

        For i = 0 To mMaxLen - 1
            mByte = i \ 8
            mBit = i Mod 8

            'Set bit
            If pHashCode.Substring(i, 1) = "1" Then
                mData(mByte) = mData(mByte) Or mOR(mBit)
            End If
        Next
        Return mData
    End Function

    'Convert 144 bits to hashcode 12X12 string
    Public Function ConvertBytesToString(ByVal b() As Byte) As String
        ' Unpacks every bit of b in the order ConvertStringToBytes packs them, giving b.Length
        ' times 8 characters, then keeps the first INPUT_SIZE. For example, 18 bytes give 144
        ' characters before the cut, so padding bits past INPUT_SIZE are dropped.
        Dim i As Integer
        Dim mByte As Integer = 0
        Dim mBit As Integer = 0

        i = b.Length

        Dim mOutput As String = ""
        Dim mMaxLen As Integer = i * 8

        For i = 0 To mMaxLen - 1
            mByte = i \ 8
            mBit = i Mod 8
            ' Testing for > 0 works because And with a single-bit mask gives either zero or that
            ' mask.
            If (b(mByte) And mOR(mBit)) > 0 Then
                mOutput &= "1"
            Else
                mOutput &= "0"
            End If
        Next

        'Return 12X12 string
        mOutput = mOutput.Substring(0, INPUT_SIZE)
        Return mOutput
    End Function

    ''' <summary>
    ''' Reads one bit using the same byte and mask layout as the converters. b is passed ByRef but
    ''' is only read.
    ''' </summary>
    Public Function GetBit(ByRef b() As Byte, ByVal i As Integer) As String
        Dim mByte As Integer = 0, mBit As Integer = 0
        mByte = i \ 8
        mBit = i Mod 8
        If (b(mByte) And mOR(mBit)) > 0 Then
            Return "1"
        Else
            Return "0"
        End If
    End Function

#End Region 'Public Methods

#Region "ListView Management"

    ''' <summary>
    ''' The header is left-aligned only when pAlignment equals ᙵ.ᤞᙄ; any other value gives Right.
    ''' </summary>
    Public Sub CreateListViewColumnHeader(ByVal pListView As ListView, _
        ByVal pText As String, ByVal pAlignment As String, ByVal pSize As Integer)
        Dim mHeader As New ColumnHeader

        mHeader.Text = pText
        If pAlignment = ᙵ.ᤞᙄ Then
            mHeader.TextAlign = HorizontalAlignment.Left
        Else
            mHeader.TextAlign = HorizontalAlignment.Right
        End If
        mHeader.Width = pSize
        pListView.Columns.Add(mHeader)
    End Sub

    ''' <summary>
    ''' Resets the view to an empty details grid with no columns, so SetListViewHeader_Matrix must
    ''' run afterwards to add them.
    ''' </summary>
    Public Sub InitializeListView_Matrix(ByVal pListView As ListView)
        Dim mFont As New System.Drawing.Font(ᙵ.vp, 8!)

        pListView.View = View.Details
        pListView.Font = mFont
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
    ''' The three columns match the row layout LoadListView_Matrix writes: position, IsA characters,
    ''' then the other characters.
    ''' </summary>
    Public Sub SetListViewHeader_Matrix(ByVal pListView As ListView)
        CreateListViewColumnHeader(pListView, "ID", ᙵ.vr, 50)
        CreateListViewColumnHeader(pListView, "IsA", ᙵ.vt, 200)
        CreateListViewColumnHeader(pListView, ᙵ.vv, ᙵ.vx, 200)
    End Sub

    ''' <summary>
    ''' Adds one row per matrix in list order, so the ID column equals the index that FindCharacter,
    ''' LoadListView_Assigned and the other index-based methods expect.
    ''' </summary>
    Public Function LoadListView_Matrix(ByVal pList As ListView) As Boolean
        Dim mCount As Integer, mMatrix As String = "", mLang As String = ""
        Dim mItem As ListViewItem
        Dim mExceptionMatrix As ExceptionMatrixClass, mCharacter As ExceptionCharacterClass
        Dim mMapItem As MapItem
        Dim mEnum As IEnumerator

        Try
            mCount = 0
            mMatrix = ""
            mLang = ""
            pList.Items.Clear()
            mEnum = EL.Exceptions.GetEnumerator
            While mEnum.MoveNext
                mExceptionMatrix = CType(mEnum.Current, ExceptionMatrixClass)
                mItem = New ListViewItem(mCount.ToString)
                ' Reset for each matrix so characters from one row do not carry into the next.
                mMatrix = ""
                mLang = ""
                For Each mCharacter In mExceptionMatrix.CharacterList
                    mMapItem = MP.GetMapItem(mCharacter.CodeValue)
                    ' Codes without a positive mapped CodeValue are skipped, so a row can show
                    ' empty columns while its matrix still has characters.
                    If mMapItem.CodeValue > 0 Then
                        If mCharacter.ISA_Status = ISA_StatusType.IsA Then
                            mMatrix &= " " & mMapItem.CodeChar
                        Else
                            mLang &= " " & mMapItem.CodeChar
                        End If
                    End If
                Next
                mItem.SubItems.Add(mMatrix)
                mItem.SubItems.Add(mLang)
                pList.Items.Add(mItem)
                mCount += 1
            End While

            ' Selects the first row when there is one; an empty list leaves nothing selected.
            If pList.Items.Count > 0 Then pList.Items(0).Selected = True
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Does the same reset as InitializeListView_Matrix but with the ᙵ.vz font.
    ''' SetListViewHeader_Assigned then adds the four columns.
    ''' </summary>
    Public Sub InitializeListView_Assigned(ByVal pListView As ListView)
        Dim mFont As New System.Drawing.Font(ᙵ.vz, 8!)

        pListView.View = View.Details
        pListView.Font = mFont
        pListView.GridLines = True
        pListView.FullRowSelect = True
        pListView.BorderStyle = BorderStyle.FixedSingle
        pListView.LabelWrap = False
        pListView.MultiSelect = False
        pListView.Scrollable = True

        pListView.Items.Clear()
        pListView.Columns.Clear()
    End Sub
    Public Sub SetListViewHeader_Assigned(ByVal pListView As ListView)
        CreateListViewColumnHeader(pListView, ᙵ.wb, ᙵ.wd, 50)
        CreateListViewColumnHeader(pListView, ᙵ.wf, ᙵ.wh, 50)
        CreateListViewColumnHeader(pListView, ᙵ.wj, ᙵ.wl, 70)
        CreateListViewColumnHeader(pListView, ᙵ.wn, ᙵ.wp, 300)
    End Sub

    ''' <summary>
    ''' Adds one row per character of the chosen matrix, in CodeValue order: code value, mapped
    ''' character, status name ("IsA" or "IsNotA" from the enum) and description. An invalid index
    ''' is caught and returns False after the list has already been cleared.
    ''' </summary>
    Public Function LoadListView_Assigned(ByVal pMatrixIndex As Integer, ByVal pList As ListView) As Boolean
        Dim mMatrix As ExceptionMatrixClass, mCharacter As ExceptionCharacterClass
        Dim mItem As ListViewItem, mMapItem As MapItem

        Try
            pList.Items.Clear()
            mMatrix = CType(EL.Exceptions.Item(pMatrixIndex), ExceptionMatrixClass)
            For Each mCharacter In mMatrix.CharacterList
                mMapItem = MP.GetMapItem(mCharacter.CodeValue)
                If mMapItem.CodeValue > 0 Then
                    mItem = New ListViewItem(mCharacter.CodeValue.ToString)
                    mItem.SubItems.Add(mMapItem.CodeChar)
                    mItem.SubItems.Add(mCharacter.ISA_Status.ToString)
                    mItem.SubItems.Add(mMapItem.CodeDescription)
                    pList.Items.Add(mItem)
                End If
            Next

            If pList.Items.Count > 0 Then pList.Items(0).Selected = True
            Return True
        Catch
            Return False
        End Try

    End Function

#End Region 'ListView Management

#Region "Training"
    ''' <summary>
    ''' Returns "" for an index outside the list or when the unpacked pattern is not 144 characters
    ''' long, so INPUT_SIZE must be 144 for any sample to show.
    ''' </summary>
    Public Function GetSampleString(ByVal pMatrixIndex As Integer) As String
        Dim i As Integer
        Dim mString As String = ""
        Dim mMatrix As String = ""
        Dim mExceptionMatrix As ExceptionMatrixClass

        If pMatrixIndex < 0 OrElse pMatrixIndex >= EL.Exceptions.Count Then
            Return ""
        End If

        mExceptionMatrix = CType(EL.Exceptions(pMatrixIndex), ExceptionMatrixClass)
        mMatrix = ConvertBytesToString(mExceptionMatrix.Matrix)
        If mMatrix.Length <> 144 Then Return ""

        For i = 0 To 143
            If mMatrix.Substring(i, 1) = "1" Then
                mString &= "#"
            Else
                mString &= "."
            End If
            ' A line feed after every 12th character makes 12 rows of 12. Trim then drops only the
            ' final line feed, since '#' and '.' are not whitespace.
            If (i + 1) Mod 12 = 0 Then mString &= vbLf
        Next

        Return mString.Trim
    End Function
#End Region

#End Region 'Methods

End Class 'ExceptionList
