Option Strict On
Option Explicit On

Imports OCRTools.Errors

Partial Public NotInheritable Class Page

#Region " Comparer / Enumeration "

    Partial Public Class ElementSort
        Implements IComparer

        ''' <summary>
        ''' Compare reads this as a plain Integer in its Select Case, so the SortOrder values and
        ''' the Case numbers must stay in step. Renumbering the enum would change which field gets
        ''' sorted.
        ''' </summary>
        Private SortType As Integer

        Public Enum SortOrder
            SectionNumber = 0
            RowNumber = 1
            ColumnNumber = 2
            X0 = 3
        End Enum

        ''' <summary>
        ''' Case values match SortOrder, and any other value sorts by RowNumber. X0 order is the
        ''' one SetPosition, SetPrefix and ColumnsReSort rely on.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Select Case SortType

                Case 0

                    Return CType(x, Page.Element).SectionNumber. _
                        CompareTo(CType(y, Page.Element).SectionNumber)


                Case 1

                    Return CType(x, Page.Element).RowNumber. _
                        CompareTo(CType(y, Page.Element).RowNumber)

                Case 2

                    Return CType(x, Page.Element).ColumnNumber. _
                        CompareTo(CType(y, Page.Element).ColumnNumber)

                Case 3
                    ' Equal X0 values compare as 0, and ArrayList.Sort is not stable, so elements
                    ' starting in the same column can come out in either order. The casts also
                    ' accept ElementX, since it inherits Element.
                    Return CType(x, Page.Element).X0. _
                        CompareTo(CType(y, Page.Element).X0)

                Case Else

                    Return CType(x, Page.Element).RowNumber. _
                        CompareTo(CType(y, Page.Element).RowNumber)

            End Select


        End Function

    End Class

#End Region


End Class
