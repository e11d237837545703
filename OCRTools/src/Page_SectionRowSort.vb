Option Strict On
Option Explicit On

Imports OCRTools.Errors

Partial Public NotInheritable Class Page

#Region " Comparer / Enumeration "

    Partial Public Class SectionRowSort
        Implements IComparer

        ''' <summary>
        ''' Selects the key in Compare. The Case numbers are the SortOrder values, so the two must
        ''' change together.
        ''' </summary>
        Private SortType As Integer

        Public Enum SortOrder
            RowNumber = 0
            X0 = 1
            Y0 = 2
            PrintOrder = 3
        End Enum

        ''' <summary>
        ''' Case values match SortOrder, and any other value sorts by RowNumber. Y0 orders the
        ''' flattened page rows, and PrintOrder gives the final reading order.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Select Case SortType

                Case 0

                    Return CType(x, Page.SectionRow).RowNumber. _
                        CompareTo(CType(y, Page.SectionRow).RowNumber)

                Case 1

                    Return CType(x, Page.SectionRow).X0. _
                        CompareTo(CType(y, Page.SectionRow).X0)

                Case 2
                    ' Sorts on Y0 alone, with no X0 tie-break, and ArrayList.Sort is not stable,
                    ' so rows starting at the same height have no guaranteed order.
                    ' PageListPrintOrderRow builds the flattened row list in this order before
                    ' ColumnPrintOrderColumn assigns PrintOrder.
                    Return CType(x, Page.SectionRow).Y0. _
                        CompareTo(CType(y, Page.SectionRow).Y0)

                Case 3
                    ' ColumnPrintOrderColumn numbers the placed rows 0, 1, 2, so this sort yields
                    ' the reading order.
                    Return CType(x, Page.SectionRow).PrintOrder. _
                    CompareTo(CType(y, Page.SectionRow).PrintOrder)

                Case Else

                    Return CType(x, Page.SectionRow).RowNumber. _
                        CompareTo(CType(y, Page.SectionRow).RowNumber)


            End Select


        End Function

    End Class

#End Region


End Class
