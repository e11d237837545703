Imports System

''' <summary>
''' All fields are public and unchecked, so nothing keeps Y1 and Y2 in order.
''' </summary>
Public Class RowNumber
    Public Row As Integer
    Public Y1 As Integer
    Public Y2 As Integer
    Public Orientation As Integer
    Public Merged As Boolean

    '***********************************************************************************************************************************
    Sub New()
        ' These assignments repeat each field's default value.
        Row = 0
        Y1 = 0
        Y2 = 0
        Orientation = 0
        Merged = False
    End Sub
End Class
