Imports System

''' <summary>
''' BarWidthList is Nothing until assigned, and BarCount is kept apart from its length.
''' </summary>
Public Class WidthItem
    Public BarWidthList() As Integer
    Public BarCount As Integer
    Public CheckSum As Integer
    Public Processed As Boolean
End Class
