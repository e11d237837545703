''' <summary>
''' Reduces the matrix of one glyph to its 12 x 12 sample, the input pattern of the networks. With
''' thinning on, the strokes are first thinned to one pixel.
''' </summary>
Public Class Character

    Private Const SAMPLE_SIZE As Integer = 12

    Private mID As Integer
    Private mThin As Boolean
    Private mSampleMatrix As Vector
    Private mThinnedMatrix As Vector

    Public Sub New(ByVal pID As Integer, ByVal pThin As Boolean)
        mID = pID
        mThin = pThin
    End Sub

    ''' <summary>
    ''' A sample cell is set when any pixel of the part of pMatrix it covers is set; a glyph
    ''' smaller than the sample is stretched.
    ''' </summary>
    Public Sub ProcessSample(ByVal pMatrix As Vector)
        Dim lSource As Vector = pMatrix
        If mThin Then
            mThinnedMatrix = Thin(pMatrix)
            lSource = mThinnedMatrix
        End If
        mSampleMatrix = New Vector(SAMPLE_SIZE, SAMPLE_SIZE)
        For sy As Integer = 0 To SAMPLE_SIZE - 1
            Dim y0 As Integer = sy * lSource.Height \ SAMPLE_SIZE
            Dim y1 As Integer = Math.Max(y0, (sy + 1) * lSource.Height \ SAMPLE_SIZE - 1)
            For sx As Integer = 0 To SAMPLE_SIZE - 1
                Dim x0 As Integer = sx * lSource.Width \ SAMPLE_SIZE
                Dim x1 As Integer = Math.Max(x0, (sx + 1) * lSource.Width \ SAMPLE_SIZE - 1)
                If AnySet(lSource, x0, Math.Min(x1, lSource.Width - 1), y0, Math.Min(y1, lSource.Height - 1)) Then
                    mSampleMatrix.SetIndexPixel(sx, sy, True)
                End If
            Next
        Next
    End Sub

    Private Function AnySet(ByVal pMatrix As Vector, ByVal x0 As Integer, ByVal x1 As Integer, ByVal y0 As Integer, ByVal y1 As Integer) As Boolean
        For y As Integer = y0 To y1
            For x As Integer = x0 To x1
                If pMatrix.GetIndexPixel(x, y) Then Return True
            Next
        Next
        Return False
    End Function

    Public Function BlackCount(ByVal pMatrix As Vector) As Integer
        Dim lCount As Integer = 0
        For y As Integer = 0 To pMatrix.Height - 1
            For x As Integer = 0 To pMatrix.Width - 1
                If pMatrix.GetIndexPixel(x, y) Then lCount += 1
            Next
        Next
        Return lCount
    End Function

    ''' <summary>
    ''' Zhang-Suen thinning on a copy; pMatrix is left as it is.
    ''' </summary>
    Private Function Thin(ByVal pMatrix As Vector) As Vector
        Dim w As Integer = pMatrix.Width, h As Integer = pMatrix.Height
        Dim p(w + 1, h + 1) As Boolean
        For y As Integer = 0 To h - 1
            For x As Integer = 0 To w - 1
                p(x + 1, y + 1) = pMatrix.GetIndexPixel(x, y)
            Next
        Next
        Dim lChanged As Boolean = True
        While lChanged
            lChanged = False
            For lStep As Integer = 0 To 1
                Dim lRemove As New ArrayList
                For y As Integer = 1 To h
                    For x As Integer = 1 To w
                        If Not p(x, y) Then Continue For
                        ' Neighbours clockwise from north: P2 to P9.
                        Dim n() As Boolean = {p(x, y - 1), p(x + 1, y - 1), p(x + 1, y), p(x + 1, y + 1), _
                                              p(x, y + 1), p(x - 1, y + 1), p(x - 1, y), p(x - 1, y - 1)}
                        Dim lCount As Integer = 0, lTransitions As Integer = 0
                        For i As Integer = 0 To 7
                            If n(i) Then lCount += 1
                            If Not n(i) AndAlso n((i + 1) Mod 8) Then lTransitions += 1
                        Next
                        If lCount < 2 OrElse lCount > 6 OrElse lTransitions <> 1 Then Continue For
                        If lStep = 0 Then
                            If n(0) AndAlso n(2) AndAlso n(4) Then Continue For
                            If n(2) AndAlso n(4) AndAlso n(6) Then Continue For
                        Else
                            If n(0) AndAlso n(2) AndAlso n(6) Then Continue For
                            If n(0) AndAlso n(4) AndAlso n(6) Then Continue For
                        End If
                        lRemove.Add(New Point(x, y))
                    Next
                Next
                For Each lPoint As Point In lRemove
                    p(lPoint.X, lPoint.Y) = False
                Next
                If lRemove.Count > 0 Then lChanged = True
            Next
        End While
        Dim lResult As New Vector(w, h)
        For y As Integer = 0 To h - 1
            For x As Integer = 0 To w - 1
                If p(x + 1, y + 1) Then lResult.SetIndexPixel(x, y, True)
            Next
        Next
        Return lResult
    End Function

    Public ReadOnly Property SampleMatrix() As Vector
        Get
            Return mSampleMatrix
        End Get
    End Property

    ''' <summary>
    ''' The thinned glyph of the last ProcessSample; Nothing when thinning is off.
    ''' </summary>
    Public ReadOnly Property ThinnedMatrix() As Vector
        Get
            Return mThinnedMatrix
        End Get
    End Property

End Class
