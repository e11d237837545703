''' <summary>
''' Orders PageRowNumber objects by the key that SortType selects: ascending ID, Y1 or RowNumber, or
''' descending BlackCount.
''' </summary>
Public Class PageRowNumberSort
    Implements IComparer

    Private SortType As Integer
    Public Enum SortOrder
        ID_Asc
        Y1_Asc
        RowNumber_Asc
        BlackCount_Desc
    End Enum


    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' SortType values outside the enum fall back to ID order.
        Select Case SortType
            Case SortOrder.ID_Asc
                Return (CType(x, PageRowNumber).ID.CompareTo(CType(y, PageRowNumber).ID))

            Case SortOrder.Y1_Asc
                Return (CType(x, PageRowNumber).Y1.CompareTo(CType(y, PageRowNumber).Y1))

            Case SortOrder.RowNumber_Asc
                Return (CType(x, PageRowNumber).RowNumber.CompareTo(CType(y, PageRowNumber).RowNumber))

            Case SortOrder.BlackCount_Desc
                ' Swapping x and y reverses the order, so a row with BlackCount 90 sorts before
                ' one with 30.
                Return (CType(y, PageRowNumber).BlackCount.CompareTo(CType(x, PageRowNumber).BlackCount))

            Case Else
                Return (CType(x, PageRowNumber).ID.CompareTo(CType(y, PageRowNumber).ID))

        End Select
    End Function

End Class
