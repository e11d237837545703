' Represents a point that sorts column by column: CompareTo orders by X ascending and, for equal
' X, by Y ascending, so (2,5) sorts before (3,1) and (3,1) before (3,4). Equal X and Y compare as
' 0.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Public Class Coordinate
    Implements IComparable
    Public X, Y As Integer
    Public Processed As Boolean
    Private mCharacterList As Byte()
    Private mCharacterListLength As Integer

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim pItem As Coordinate = CType(obj, Coordinate)


        If pItem.X = Me.X AndAlso pItem.Y = Me.Y Then Return 0

        If pItem.X < Me.X Then
            Return 1
        ElseIf pItem.X > Me.X Then
            Return -1
        End If

        If pItem.Y < Me.Y Then
            Return 1
        ElseIf pItem.Y > Me.Y Then
            Return -1
        End If

        Return 0
    End Function


End Class
