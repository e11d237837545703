' Describes a rectangular space region and sorts regions in reading order: by Y ascending, then by
' X ascending.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Public Class Space
    Implements IComparable
    Public ID As Integer
    Public X As Integer
    Public Y As Integer
    Public X2 As Integer
    Public Y2 As Integer
    Public Width As Integer
    Public Height As Integer
    Public TopX As Integer
    Public TopX2 As Integer
    Public BottomX As Integer
    Public BottomX2 As Integer
    Public Count As Integer
    Public Active As Boolean

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim pItem As Space = CType(obj, Space)

        ' Regions with the same X and Y compare equal regardless of size. (5,2) sorts before (1,3)
        ' because Y decides first, and (1,3) sorts before (5,3) on X.
        If pItem.X = Me.X AndAlso pItem.Y = Me.Y Then Return 0

        If pItem.Y < Me.Y Then
            Return 1
        ElseIf pItem.Y > Me.Y Then
            Return -1
        End If
        If pItem.X < Me.X Then
            Return 1
        ElseIf pItem.X > Me.X Then
            Return -1
        End If

        Return 0
    End Function

End Class
