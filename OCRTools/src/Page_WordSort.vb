Option Strict On
Option Explicit On

Imports OCRTools.Errors

Partial Public NotInheritable Class Page

#Region " Comparer / Enumeration "

    Partial Public Class WordSort
        Implements IComparer

        Private SortType As Integer

        Public Enum SortOrder
            WordNumber = 0
        End Enum

        ''' <summary>
        ''' Orders by WordNumber; every SortType case does the same.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
            Implements IComparer.Compare

            Select Case SortType

                Case 0

                    ' ReSort gives the words unique numbers 0, 1, 2 in CompareTo order just before
                    ' this sort, so the sort leaves that order in place. Duplicate numbers would
                    ' have no guaranteed order.
                    Return CType(x, Page.Word).WordNumber. _
                        CompareTo(CType(y, Page.Word).WordNumber)

                Case Else

                    ' A list item that is not a Word makes CType throw an InvalidCastException.
                    Return CType(x, Page.Word).WordNumber. _
                        CompareTo(CType(y, Page.Word).WordNumber)

            End Select



        End Function

    End Class

#End Region


End Class
