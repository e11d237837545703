''' <summary>
''' Orders RowStatisticBar.CharacterItem objects by a key chosen from the integer passed to the
''' constructor. The keys are ascending Sequence, or descending Width, which comes from swapping the
''' operands. Any other value falls back to Sequence order, and arguments of any other type make the
''' casts throw.
''' </summary>
Public Class CharacterItemSort
    Implements IComparer

    Private SortType As Integer

    Public Sub New(ByVal pSortType As Integer)
        SortType = pSortType
    End Sub
    Public Enum SortOrder
        SequenceAsc
        WidthDesc
    End Enum


    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Select Case SortType
            Case SortOrder.SequenceAsc
                Return CType(x, RowStatisticBar.CharacterItem).Sequence.CompareTo(CType(y, RowStatisticBar.CharacterItem).Sequence)

            Case SortOrder.WidthDesc
                Return CType(y, RowStatisticBar.CharacterItem).Width.CompareTo(CType(x, RowStatisticBar.CharacterItem).Width)

            Case Else
                Return CType(x, RowStatisticBar.CharacterItem).Sequence.CompareTo(CType(y, RowStatisticBar.CharacterItem).Sequence)

        End Select
    End Function

End Class
