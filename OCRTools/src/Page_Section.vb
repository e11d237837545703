' Declares Section, a group of elements with its bounding box, rows, number, print order and
' status, and SectionSort, which orders sections by number or by print order. Section.CompareTo
' orders by top edge, then left edge, and drives the position sorts in Page; SectionSort is used
' once numbers or print orders have been assigned.
Option Strict On
Option Explicit On

Imports OCRTools.Errors

Partial Public NotInheritable Class Page


#Region " Section "

    Partial Public Class Section
        Implements IComparable

#Region " Comparer / Enumeration "

        Public Enum Section_Status

            Normal
            Merged
            Deleted
            Printed

        End Enum

#End Region


#Region " Fields "

        Public RowList As ArrayList
        Public ElementList As ArrayList
        Public SectionNumber As Integer
        Public PrintOrder As Integer
        Public X0 As Integer
        Public Y0 As Integer
        Public X1 As Integer
        Public Y1 As Integer
        Public Width As Integer
        Public Height As Integer
        Public Status As Section_Status


#End Region

#Region " Public Methods "


        Public Overrides Function ToString() As String

            Return "Section Number=" + SectionNumber.ToString() + "  [" + ElementList.Count.ToString() + "]"

        End Function

        ''' <summary>
        ''' Inclusive size, as in Element.SetSize; Page.SortSections calls it after setting the box.
        ''' </summary>
        Public Sub SetSize()

            If X0 = X1 Then
                Me.Width = 1
            Else
                Me.Width = Math.Abs(X1 - X0) + 1
            End If

            If Y0 = Y1 Then
                Me.Height = 1
            Else
                Me.Height = Math.Abs(Y1 - Y0) + 1
            End If
        End Sub

        ''' <summary>
        ''' Compares the top edge first, then the left edge, both ascending; equal corners compare
        ''' as 0.
        ''' </summary>
        Public Function CompareTo(ByVal pSection As Object) As Integer Implements IComparable.CompareTo

            Dim _Section As Page.Section = DirectCast(pSection, Page.Section)

            If _Section.Y0 = Me.Y0 Then

                If _Section.X0 = Me.X0 Then
                    Return 0
                ElseIf _Section.X0 < Me.X0 Then
                    Return 1
                ElseIf _Section.X0 > Me.X0 Then
                    Return -1
                End If

            ElseIf _Section.Y0 < Me.Y0 Then
                Return 1
            ElseIf _Section.Y0 > Me.Y0 Then
                Return -1
            End If

            Return 0

        End Function

#End Region

    End Class

#End Region


#Region " SectionSort "


    Partial Public Class SectionSort

        Implements IComparer

        Private SortType As Integer

        Public Enum SortOrder
            SectionNumber = 0
            PrintOrder = 1
        End Enum


        ''' <summary>
        ''' SortType selects the key: 0 compares SectionNumber, 1 compares PrintOrder, and any other
        ''' value falls back to SectionNumber.
        ''' </summary>
        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Select Case SortType

                Case 0

                    Return CType(x, Page.Section).SectionNumber. _
                        CompareTo(CType(y, Page.Section).SectionNumber)

                Case 1

                    Return CType(x, Page.Section).PrintOrder. _
                        CompareTo(CType(y, Page.Section).PrintOrder)

                Case Else

                    Return CType(x, Page.Section).SectionNumber. _
                        CompareTo(CType(y, Page.Section).SectionNumber)


            End Select



        End Function

    End Class

#End Region

End Class
