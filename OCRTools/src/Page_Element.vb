' Declares Element, the bounding box of one shape on the page together with the numbers and flags
' the Page stages write into it, plus the status enums used by elements and merge groups. SetSize
' derives Width and Height from the box, and CompareTo gives the top-to-bottom, left-to-right
' order used by plain Sort calls.
Option Strict On
Option Explicit On

Imports OCRTools.Errors

Partial Public NotInheritable Class Page


#Region " Element "

#Region " Comparer / Enumeration "

    Public Enum Element_Status
        Parsed
        Filtered
        Deleted
        [Error]
    End Enum

    Public Enum Element_Processing
        Item
        Heading
        Remove
    End Enum

    Public Enum Element_Merge_Status
        Normal
        Merged
    End Enum

#End Region


    Public Class Element
        Implements IComparable

#Region " Fields "

        Public ID As Integer
        Public HashTableIndex As Integer
        Public MergeList As New ArrayList
        Public Starting_X As Integer
        Public Starting_Y As Integer
        Public X0 As Integer
        Public Y0 As Integer
        Public X1 As Integer
        Public Y1 As Integer
        Public Height As Integer
        Public Width As Integer
        Public SectionNumber As Integer
        Public RowNumber As Integer
        Public ColumnNumber As Integer
        Public Dot As Boolean
        Public Block As Boolean
        Public Line As Boolean
        Public AlternateSection As Integer
        Public AlternateRow As Integer
        Public AlternateMargin As Integer
        Public InnerSpaceHorizontalCount As Integer
        Public InnerSpaceVerticalCount As Integer
        Public BlackCount As Integer
        Public BlackCountSample As Integer
        Public PrefixSpace As Integer
        Public Position As Integer
        Public PositionX0 As Integer
        Public PositionX1 As Integer
        Public MergeStatus As Element_Merge_Status

        Public Status As Element_Status
        Public Processing As Element_Processing


#End Region



        ''' <summary>
        ''' Inclusive size: X0 10 and X1 19 give Width 10. Reversed edges still give a positive size
        ''' through Math.Abs.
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
        ''' Orders by Y0, then X0, both ascending. Equal corners compare as 0, and because
        ''' ArrayList.Sort is not stable, such elements may swap places.
        ''' </summary>
        Public Function CompareTo(ByVal pElement As Object) As Integer Implements IComparable.CompareTo

            Dim _Element As Page.Element = DirectCast(pElement, Page.Element)

            If _Element.Y0 = Me.Y0 Then

                If _Element.X0 = Me.X0 Then
                    Return 0
                ElseIf _Element.X0 < Me.X0 Then
                    Return 1
                ElseIf _Element.X0 > Me.X0 Then
                    Return -1
                End If

            ElseIf _Element.Y0 < Me.Y0 Then
                Return 1
            ElseIf _Element.Y0 > Me.Y0 Then
                Return -1
            End If

            Return 0

        End Function

    End Class

#End Region

End Class
