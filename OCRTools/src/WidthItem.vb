Imports System

''' <summary>
''' BarWidthList is Nothing until assigned, and BarCount is kept apart from its length.
''' </summary>
Public Class WidthItem
    Public BarWidthList() As Integer
    Public BarCount As Integer
    Public CheckSum As Integer
    Public Processed As Boolean

    ''' <summary>
    ''' One width slot per item of the row.
    ''' </summary>
    Public Sub New(ByVal pBarCount As Integer)
        BarCount = pBarCount
        ReDim BarWidthList(pBarCount - 1)
    End Sub
End Class
