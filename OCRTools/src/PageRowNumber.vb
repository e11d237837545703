' Holds the bounds and pixel counts of one detected page row, and sorts rows top to bottom by Y1
' alone.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Public Class PageRowNumber
    Implements IComparable
    ''' <summary>
    ''' Shared by every instance, unlike the per-row fields below.
    ''' </summary>
    Public Shared Counter As Integer
    Public ID As Integer
    Public X1 As Integer
    Public Y1 As Integer
    Public X2 As Integer
    Public Y2 As Integer
    Public FY1 As Integer
    Public FY2 As Integer
    Public BY1 As Integer
    Public BY2 As Integer
    Public HashIndex As Integer
    Public RowNumber As Integer
    Public Width As Integer
    Public Height As Integer
    Public Stride As Integer
    Public BlackCount As Integer
    Public TotalCount As Integer
    Public PercentCount As Integer
    Public Dot As Integer
    Public ColumnNumber As Integer
    Public VerticalProcessed As Integer
    Public HorizontalFront As Integer
    Public HorizontalBack As Integer
    Public CharacterMatrix As Vector


    '******************************************************************************
    '*  CompareTo (IComparable Interface)                                         *
    '******************************************************************************
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim pItem As PageRowNumber = CType(obj, PageRowNumber)

        ' Rows with the same Y1 compare equal whatever their other fields, so an unstable sort
        ' such as ArrayList.Sort may leave them in any order; rows at Y1 40 and Y1 12 sort as 12
        ' then 40.
        If pItem.Y1 = Me.Y1 Then Return 0

        If pItem.Y1 < Me.Y1 Then
            Return 1
        ElseIf pItem.Y1 > Me.Y1 Then
            Return -1
        End If

        Return 0
    End Function


End Class
