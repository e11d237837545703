' Declares SectionRow, one line of elements within a section, with its box, words, numbers and
' stacking data. SetPosition marks elements that sit above or below one another and gives each
' such pair a shared horizontal span; SetPrefix then measures the gap before each element using
' that span. Both need ElementList sorted by left edge, which Page.RowSort and Page.CalculateWords
' do first, and SetPrefix needs SetPosition's results.
Option Strict On
Option Explicit On

Imports OCRTools.Errors

Partial Public NotInheritable Class Page


#Region " SectionRow "

    Partial Public Class SectionRow
        Implements IComparable

#Region " Comparer / Enumeration "

        Public Enum Row_Status
            Normal
            Merged
            Deleted
            Printed
        End Enum

#End Region

#Region " Fields "

        Public ElementList As ArrayList
        Public WordList As ArrayList
        Public RowNumber As Integer
        Public RowValue As [String]
        Public PrintOrder As Integer
        Public X0 As Integer
        Public Y0 As Integer
        Public X1 As Integer
        Public Y1 As Integer
        Public Width As Integer
        Public Height As Integer
        Public HalfSpace As Integer
        Public Position As Integer
        Public AverageSpace As Integer
        Public Status As Row_Status


#End Region

#Region " Public Methods "

        ''' <summary>
        ''' Compares every ordered pair of elements, including each element with itself. When either
        ''' horizontal edge of one lies within the other's range, and one lies strictly higher at
        ''' both top and bottom, the higher gets Position 1 and the lower Position 2. The row's
        ''' Position sums the Position of the first element of each horizontally overlapping pair.
        ''' </summary>
        Public Sub SetPosition()

            Me.Position = 0
            For Each _Element As Page.Element In ElementList
                For Each _Element1 As Page.Element In ElementList
                    If (_Element.X1 >= _Element1.X0 AndAlso _Element.X1 <= _Element1.X1) OrElse _
                       (_Element.X0 >= _Element1.X0 AndAlso _Element.X0 <= _Element1.X1) Then

                        ' Partial vertical overlap still counts, since only both edges being
                        ' higher is required. An element that encloses the other vertically gets
                        ' no position from that pair.
                        If _Element.Y0 < _Element1.Y0 AndAlso _Element.Y1 < _Element1.Y1 Then

                            SetPositionX(_Element, _Element1, 1)

                        ElseIf _Element1.Y0 < _Element.Y0 AndAlso _Element1.Y1 < _Element.Y1 Then

                            SetPositionX(_Element, _Element1, 2)

                        End If

                        Me.Position += _Element.Position

                    End If
                Next
            Next


        End Sub

        ''' <summary>
        ''' Marks the pair and widens both spans to their union. A PositionX0 or PositionX1 of 0
        ''' counts as unset and is first taken from the box. Example: an upper element at X 10..14
        ''' and a lower one at X 12..20 both end with PositionX0 10 and PositionX1 20.
        ''' </summary>
        Public Sub SetPositionX(ByVal pElement As Page.Element, ByVal pElement2 As Page.Element, ByVal pPosition As Integer)

            If pPosition = 1 Then
                pElement.Position = 1
                pElement2.Position = 2

            End If

            If pPosition = 2 Then
                pElement.Position = 2
                pElement2.Position = 1

            End If


            If pElement.PositionX0 = 0 Then
                pElement.PositionX0 = pElement.X0
            End If
            If pElement.PositionX1 = 0 Then
                pElement.PositionX1 = pElement.X1
            End If

            If pElement2.PositionX0 = 0 Then
                pElement2.PositionX0 = pElement2.X0
            End If
            If pElement2.PositionX1 = 0 Then
                pElement2.PositionX1 = pElement2.X1
            End If


            If pElement.PositionX0 < pElement2.PositionX0 Then
                pElement2.PositionX0 = pElement.PositionX0
            End If

            If pElement2.PositionX0 < pElement.PositionX0 Then
                pElement.PositionX0 = pElement2.PositionX0
            End If

            If pElement.PositionX1 > pElement2.PositionX1 Then
                pElement2.PositionX1 = pElement.PositionX1
            End If

            If pElement2.PositionX1 > pElement.PositionX1 Then
                pElement.PositionX1 = pElement2.PositionX1
            End If


        End Sub

        ''' <summary>
        ''' For each element after the first, stores the gap from the previous element's right edge,
        ''' counted inclusively as X0 − previous X1 + 1; stacked elements use their shared span.
        ''' Example: a previous X1 of 40 and a next X0 of 46 give 7. Gaps of 100 or more are stored
        ''' as 99, and elements overlapping by two or more columns get 0 or less. The first
        ''' element's PrefixSpace is left as it was.
        ''' </summary>
        Public Sub SetPrefix()

            Dim b_Start As Boolean = True
            Dim i_PreviousX1 As Integer = 0
            Dim i_CurrentX1 As Integer = 0

            For Each _Element As Page.Element In ElementList

                If Not b_Start Then

                    i_CurrentX1 = 0

                    If _Element.Position = 0 Then
                        i_CurrentX1 = _Element.X0 - i_PreviousX1 + 1
                    Else
                        i_CurrentX1 = _Element.PositionX0 - i_PreviousX1 + 1
                    End If

                    If i_CurrentX1 < 100 Then
                        _Element.PrefixSpace = i_CurrentX1
                    Else
                        _Element.PrefixSpace = 99
                    End If

                End If

                ' For a stacked pair the span end is shared, so the next element's gap is measured
                ' from the pair's common right edge.
                If _Element.Position = 0 Then
                    i_PreviousX1 = _Element.X1
                Else
                    i_PreviousX1 = _Element.PositionX1
                End If

                b_Start = False

            Next


        End Sub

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
        ''' Compares the top edge first, then the left edge, both ascending.
        ''' </summary>
        Public Function CompareTo(ByVal pSectionRow As Object) As Integer Implements IComparable.CompareTo

            Dim _SectionRow As Page.SectionRow = DirectCast(pSectionRow, Page.SectionRow)

            If _SectionRow.Y0 = Me.Y0 Then

                If _SectionRow.X0 = Me.X0 Then
                    Return 0
                ElseIf _SectionRow.X0 < Me.X0 Then
                    Return 1
                ElseIf _SectionRow.X0 > Me.X0 Then
                    Return -1
                End If

            ElseIf _SectionRow.Y0 < Me.Y0 Then
                Return 1
            ElseIf _SectionRow.Y0 > Me.Y0 Then
                Return -1
            End If

            Return 0

        End Function

#End Region


    End Class


#End Region

End Class
