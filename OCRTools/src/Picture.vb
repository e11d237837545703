' Wraps a WinForms PictureBox so an image can be loaded, rescaled, and cropped by a rectangle the
' user drags with the mouse. Two bitmaps are kept: mOriginalBitmap is the fixed source for every
' resize and crop, and mCurrentBitmap is what the control shows. The mouse handlers record the
' drag in the m_Old and m_New fields, MouseUp normalizes it through CalculateNormalCoordinates,
' and Copy reads those same fields to cut the region out of the original and then zeroes them.
' Resizes always resample from the original, and requests larger than the original are not
' applied. Close detaches the handlers that the constructor attaches.
Imports System
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Public NotInheritable Class Picture
    Private mPictureBox As PictureBox
    ''' <summary>
    ''' Set once in the constructor. When True, both loaders exit, the image functions return a new
    ''' 1x1 bitmap, and GetScale returns 0x0.
    ''' </summary>
    Private INVALID As Boolean
    ''' <summary>
    ''' True from MouseDown until MouseUp. MouseMove only redraws the frame while it is set, and
    ''' MouseDown ignores presses that arrive while it is set.
    ''' </summary>
    Private m_Tracking As Boolean
    ''' <summary>
    ''' The selection mapped into original-image pixels by CalculateNormalCoordinates and read
    ''' through the X, Y, Width and Height properties.
    ''' </summary>
    Private m_X As Integer
    Private m_Y As Integer
    Private m_Width As Integer
    Private m_Height As Integer
    ''' <summary>
    ''' The latest mouse position in control pixels. After normalization it holds the bottom-right
    ''' corner, so a repeated normalization gives the same result.
    ''' </summary>
    Private m_NewX As Integer
    Private m_NewY As Integer
    ''' <summary>
    ''' The drag origin in control pixels. After MouseUp it is the top-left corner of the selection.
    ''' </summary>
    Private m_OldX As Integer
    Private m_OldY As Integer
    ''' <summary>
    ''' The drag extent. It can be negative while dragging left or up, and it is non-negative after
    ''' normalization; Copy resets it to zero once it is used.
    ''' </summary>
    Private m_OldWidth As Integer
    Private m_OldHeight As Integer
    ''' <summary>
    ''' The ratio between the current and original bitmap sizes, taken as the larger dimension over
    ''' the smaller, so it is at least 1 whenever the sizes differ.
    ''' </summary>
    Private m_ScaleWidth As Double
    Private m_ScaleHeight As Double
    ''' <summary>
    ''' The source for scaling and cropping. A resize replaces only mCurrentBitmap and leaves this
    ''' bitmap unchanged.
    ''' </summary>
    Private mOriginalBitmap As Bitmap
    ''' <summary>
    ''' The bitmap shown in the control. After a load it is the same instance as the original, until
    ''' a resize creates a new one.
    ''' </summary>
    Private mCurrentBitmap As Bitmap
    ''' <summary>
    ''' Read only by MouseUp. When True, the final frame is drawn once more, which erases it,
    ''' because a reversible frame inverts the screen.
    ''' </summary>
    Private mRubberBandReset As Boolean

    ''' <summary>
    ''' pZ is the day of the month times the month; any other value leaves the picture INVALID.
    ''' The drag handlers attached here are removed again by Close.
    ''' </summary>
    Public Sub New(ByVal pZ As Integer, ByVal pPictureBox As PictureBox)
        INVALID = pZ <> Date.Now.Day * Date.Now.Month
        mPictureBox = pPictureBox
        AddHandler mPictureBox.MouseDown, New MouseEventHandler(AddressOf MouseDown)
        AddHandler mPictureBox.MouseMove, New MouseEventHandler(AddressOf MouseMove)
        AddHandler mPictureBox.MouseUp, New MouseEventHandler(AddressOf MouseUp)
    End Sub

    Public Sub Close()

        ' RemoveHandler with a new delegate still detaches, because delegates compare equal by
        ' target and method.
        RemoveHandler mPictureBox.MouseDown, New MouseEventHandler(AddressOf MouseDown)
        RemoveHandler mPictureBox.MouseMove, New MouseEventHandler(AddressOf MouseMove)
        RemoveHandler mPictureBox.MouseUp, New MouseEventHandler(AddressOf MouseUp)

        ' With both bitmaps cleared, the image functions and the Image getter return 1x1
        ' placeholders until the next load.
        mOriginalBitmap = Nothing
        mCurrentBitmap = Nothing

        mPictureBox.Image = Nothing

    End Sub
    ''' <summary>
    ''' Does nothing when the path is empty or the file does not exist; the previous image stays in
    ''' place.
    ''' </summary>
    Public Sub LoadPictureBox(ByVal pFileName As String)
        Try

            If INVALID Then Exit Sub

            'check for the valid image
            If pFileName.Length > 0 AndAlso System.IO.File.Exists(pFileName) Then
                ' Image.FromStream needs its stream to stay open for the life of the image. The
                ' code therefore copies it into a new Bitmap before the stream closes, and only
                ' then disposes the loaded image.
                Using fs As New System.IO.FileStream(pFileName, IO.FileMode.Open, IO.FileAccess.Read)

                    ' AutoSize makes the control match the image size, so mouse coordinates
                    ' correspond one to one with the pixels of the displayed bitmap.
                    If mPictureBox.SizeMode <> PictureBoxSizeMode.AutoSize Then
                        mPictureBox.SizeMode = PictureBoxSizeMode.AutoSize
                    End If

                    'load the image
                    Dim loaded As Image = Image.FromStream(fs)
                    mPictureBox.Image = loaded

                    ' The path is read back by the Tag property, and only this overload sets it.
                    mPictureBox.Tag = pFileName

                    ' The copy becomes both the original and the current bitmap, so the two share
                    ' one instance until a resize.
                    mOriginalBitmap = New Bitmap(mPictureBox.Image)

                    mCurrentBitmap = mOriginalBitmap

                    mPictureBox.Image = CType(mCurrentBitmap, Image)
                    loaded.Dispose()
                End Using
                mPictureBox.Refresh()

            End If

        Catch ex As Exception

            ' Any failure reaches the caller as a plain Exception that carries only the message.
            Throw New Exception(ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Uses the caller's bitmap instance as both the original and the current bitmap, so the
    ''' caller's object is the one that is later cropped and resampled.
    ''' </summary>
    Public Sub LoadPictureBox(ByVal pBitmap As Bitmap)
        Try

            If INVALID Then Exit Sub

            mOriginalBitmap = Nothing
            mCurrentBitmap = Nothing

            mPictureBox.Image = Nothing

            mOriginalBitmap = pBitmap
            mCurrentBitmap = pBitmap

            mPictureBox.Image = CType(mCurrentBitmap, Image)

        Catch ex As Exception

            Throw New Exception(ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Turns a drag that may run left or up into a top-left origin with a positive size, then maps
    ''' it into original-image pixels. For example, a drag from (50,40) to (20,10) gives an origin
    ''' of (20,10) and a size of 30x30. With an 800-wide original shown at 400 wide, the width ratio
    ''' is 2, so m_X becomes 40 and m_Width becomes 60.
    ''' </summary>
    Private Sub CalculateNormalCoordinates()
        Dim intWidth As Integer
        Dim intHeight As Integer


        ' calculate pixel coordinates
        ' to handle selection in
        ' "negative direction"
        m_OldWidth = Math.Abs(m_NewX - m_OldX)
        m_OldHeight = Math.Abs(m_NewY - m_OldY)

        'calculate new origin
        If m_NewX < m_OldX Then
            m_OldX = m_NewX
        End If
        If m_NewY < m_OldY Then
            m_OldY = m_NewY
        End If
        ' Resetting the end point to the normalized corner makes later calls idempotent. This
        ' matters because each of the X, Y, Width and Height getters runs this method again.
        m_NewX = m_OldX + m_OldWidth
        m_NewY = m_OldY + m_OldHeight

        'calculate scaling ratios
        m_ScaleWidth = 1 ' use 1 as default
        m_ScaleHeight = 1 ' use 1 as default
        m_X = 0
        m_Y = 0
        m_Width = 0
        m_Height = 0

        ' An empty selection leaves X, Y, Width and Height at zero and never touches the bitmaps.
        If m_OldWidth = 0 OrElse m_OldHeight = 0 Then Exit Sub

        ' A non-empty selection needs both bitmaps loaded, because their sizes are read here.
        If Not mCurrentBitmap.Width = mOriginalBitmap.Width OrElse Not mCurrentBitmap.Height = mOriginalBitmap.Height Then
            If mCurrentBitmap.Width > mOriginalBitmap.Width Then
                m_ScaleWidth = CDbl(mCurrentBitmap.Width) / CDbl(mOriginalBitmap.Width)
            Else
                m_ScaleWidth = CDbl(mOriginalBitmap.Width) / CDbl(mCurrentBitmap.Width)
            End If

            If mCurrentBitmap.Height > mOriginalBitmap.Height Then
                m_ScaleHeight = CDbl(mCurrentBitmap.Height) / CDbl(mOriginalBitmap.Height)
            Else
                m_ScaleHeight = CDbl(mOriginalBitmap.Height) / CDbl(mCurrentBitmap.Height)
            End If
        End If

        'get the scaled rectangle
        m_X = CInt(Fix(m_OldX * m_ScaleWidth))
        m_Y = CInt(Fix(m_OldY * m_ScaleHeight))
        m_Width = CInt(Fix(m_OldWidth * m_ScaleWidth))
        m_Height = CInt(Fix(m_OldHeight * m_ScaleHeight))
    End Sub
    ''' <summary>
    ''' Crops the normalized selection out of mOriginalBitmap at original resolution. It scales the
    ''' m_Old fields in place by the same ratio that CalculateNormalCoordinates uses, so it depends
    ''' on MouseUp having run first.
    ''' </summary>
    Public Function Copy() As Bitmap
        If INVALID Then Return New Bitmap(1, 1)

        If mCurrentBitmap Is Nothing Then
            Return New Bitmap(1, 1)
        End If

        'handle rectangles with zero width
        m_ScaleWidth = 0 'use 0 as default
        m_ScaleHeight = 0 'use 0 as default

        Try
            ' This covers both a missing selection and one already used by an earlier Copy; in
            ' either case a 1x1 bitmap is returned.
            If m_OldWidth = 0 OrElse m_OldHeight = 0 Then Return New Bitmap(1, 1)

            If Not mCurrentBitmap.Width = mOriginalBitmap.Width OrElse Not mCurrentBitmap.Height = mOriginalBitmap.Height Then
                If mCurrentBitmap.Width > mOriginalBitmap.Width Then
                    m_ScaleWidth = CDbl(mCurrentBitmap.Width) / CDbl(mOriginalBitmap.Width)
                Else
                    m_ScaleWidth = CDbl(mOriginalBitmap.Width) / CDbl(mCurrentBitmap.Width)
                End If

                If mCurrentBitmap.Height > mOriginalBitmap.Height Then
                    m_ScaleHeight = CDbl(mCurrentBitmap.Height) / CDbl(mOriginalBitmap.Height)
                Else
                    m_ScaleHeight = CDbl(mOriginalBitmap.Height) / CDbl(mCurrentBitmap.Height)
                End If

                'get the scaled rectangle
                m_OldX = CInt(Fix(m_OldX * m_ScaleWidth))
                m_OldY = CInt(Fix(m_OldY * m_ScaleHeight))
                m_OldWidth = CInt(Fix(m_OldWidth * m_ScaleWidth))
                m_OldHeight = CInt(Fix(m_OldHeight * m_ScaleHeight))
            End If

            ' Repainting the control paints over the dashed frame that the drag left on screen.
            mPictureBox.Invalidate()
            mPictureBox.Refresh()

            ' Create the new bitmap and associated graphics object
            Dim bmp As Bitmap
            Dim gc_bmp As Bitmap = mOriginalBitmap
            ' The source rectangle is in original pixels. DrawImage copies it to (0,0) at the same
            ' size, so with a ratio of 2 the selection (20,10,30,30) becomes a 60x60 crop taken
            ' from (40,20).
            Dim currentRectangle As Rectangle = New Rectangle(m_OldX, m_OldY, m_OldWidth, m_OldHeight)
            bmp = New Bitmap(currentRectangle.Width, currentRectangle.Height)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.DrawImage(gc_bmp, 0, 0, currentRectangle, GraphicsUnit.Pixel)
            g.Dispose()

            ' Clearing the selection means that a second Copy returns 1x1 until a new drag is
            ' made.
            m_OldX = 0
            m_OldY = 0
            m_OldWidth = 0
            m_OldHeight = 0

            Return bmp
        Catch ex As Exception
            Dim ss As String = ex.Message

            Return New Bitmap(1, 1)
        End Try

    End Function
    ''' <summary>
    ''' Shows the original instance again and makes it current, which undoes any resize.
    ''' </summary>
    Public Function ScaleImageOriginalSize() As Bitmap
        Try

            If INVALID Then Return New Bitmap(1, 1)

            If mCurrentBitmap Is Nothing Then
                Return New Bitmap(1, 1)
            End If

            mCurrentBitmap = mOriginalBitmap
            mPictureBox.Image = CType(mCurrentBitmap, Image)

            Return mOriginalBitmap
        Catch

            Return New Bitmap(1, 1)

        End Try
    End Function
    ''' <summary>
    ''' Grows or shrinks the current size by pZoom pixels on both axes, then fits the image inside
    ''' the new box while keeping its aspect ratio. Because ScaleImage may shrink one side further,
    ''' the result is often smaller than width plus pZoom.
    ''' </summary>
    Public Function Zoom(ByVal pZoom As Integer) As Bitmap
        Try

            If INVALID Then Return New Bitmap(1, 1)

            If mCurrentBitmap Is Nothing Then
                Return New Bitmap(1, 1)
            End If

            Dim x As Integer = mCurrentBitmap.Width
            Dim y As Integer = mCurrentBitmap.Height

            x += pZoom
            y += pZoom

            ' A zoom past the original size on either axis leaves the image unchanged and returns
            ' the current bitmap.
            If x > mOriginalBitmap.Width OrElse y > mOriginalBitmap.Height Then
                Return mCurrentBitmap
            End If


            mCurrentBitmap = ScaleImage(x, y)
            mPictureBox.Image = CType(mCurrentBitmap, Image)

            Return mCurrentBitmap
        Catch

            Return New Bitmap(1, 1)

        End Try
    End Function
    ''' <summary>
    ''' Fits the image to a requested width, with the height derived from the original's
    ''' proportions. For an 800x600 original and pWidth 400, y is 400*600\800 = 300, GetScale gives
    ''' 400x300, and the loop exits on its first pass.
    ''' </summary>
    Public Function ScaleImageWidth(ByVal pWidth As Integer) As Bitmap
        Try

            Dim x As Integer = pWidth
            Dim y As Integer = 0

            If INVALID Then Return New Bitmap(1, 1)

            If mCurrentBitmap Is Nothing Then
                Return New Bitmap(1, 1)
            End If
            Dim original As Bitmap = mOriginalBitmap

            If pWidth > mOriginalBitmap.Width Then
                Return mOriginalBitmap
            End If

            ' Integer division truncates, so an odd ratio rounds the height down.
            y = pWidth * mOriginalBitmap.Height \ mOriginalBitmap.Width

            Dim resize As Size
            Do While True
                resize = GetScale(original.Width, original.Height, x, y)
                If resize.Width > pWidth Then
                    y -= 1
                ElseIf resize.Height > y Then
                    x -= 1
                End If
                If resize.Width <= x AndAlso resize.Height <= y Then
                    Exit Do
                End If
            Loop

            If resize.Width > 0 AndAlso resize.Height > 0 Then
                mCurrentBitmap = Nothing
                mCurrentBitmap = New Bitmap(original, resize.Width, resize.Height)
            End If
            mPictureBox.Image = Nothing
            mPictureBox.Image = CType(mCurrentBitmap, Image)

            Return mCurrentBitmap
        Catch

            Return New Bitmap(1, 1)

        End Try

    End Function
    ''' <summary>
    ''' Fits the original inside pWidth x pHeight while keeping its aspect ratio, and stores and
    ''' shows the result. For an 800x600 original and a 420x320 box, GetScale first gives 426x320.
    ''' That is too wide, so pHeight drops one at a time until 315, where the factor 0.525 gives
    ''' exactly 420x315.
    ''' </summary>
    Public Function ScaleImage(ByVal pWidth As Integer, ByVal pHeight As Integer) As Bitmap
        Try

            If INVALID Then Return New Bitmap(1, 1)

            If mCurrentBitmap Is Nothing Then
                Return New Bitmap(1, 1)
            End If

            Dim original As Bitmap = mOriginalBitmap

            ' A target larger than the original returns the original instance without changing the
            ' current bitmap or the display.
            If pWidth > mOriginalBitmap.Width OrElse pHeight > mOriginalBitmap.Height Then
                Return mOriginalBitmap
            End If

            Dim resize As Size
            ' Each pass shrinks only the bound on the other axis, and the loop ends once the
            ' computed size fits both bounds.
            Do While True
                resize = GetScale(original.Width, original.Height, pWidth, pHeight)
                If resize.Width > pWidth Then
                    pHeight -= 1
                ElseIf resize.Height > pHeight Then
                    pWidth -= 1
                End If
                If resize.Width <= pWidth AndAlso resize.Height <= pHeight Then
                    Exit Do
                End If
            Loop

            ' A size of zero or less keeps the previous current bitmap, although it is still shown
            ' again.
            If resize.Width > 0 AndAlso resize.Height > 0 Then
                mCurrentBitmap = Nothing
                mCurrentBitmap = New Bitmap(original, resize.Width, resize.Height)
            End If

            mPictureBox.Image = Nothing
            mPictureBox.Image = CType(mCurrentBitmap, Image)

            Return mCurrentBitmap
        Catch

            Return New Bitmap(1, 1)

        End Try
    End Function
    ''' <summary>
    ''' Returns the size that scales the current dimensions by a single factor. When the desired box
    ''' is taller than it is wide, the factor is desired width over current width; otherwise it is
    ''' desired height over current height. Both sides are truncated with Fix.
    ''' </summary>
    Public Overloads Function GetScale(ByVal currentImageWidth As Integer, ByVal currentImageHeight As Integer, ByVal desiredImageWidth As Integer, ByVal desiredImageHeight As Integer) As Size
        If INVALID Then Return New Size(0, 0)

        Dim factor As Double = 0.0
        ' Both branches use the same formulas, so only the shape of the desired box decides which
        ' axis sets the factor.
        If currentImageHeight > currentImageWidth Then
            If desiredImageHeight > desiredImageWidth Then
                factor = CDbl(desiredImageWidth) / CDbl(currentImageWidth)
            Else
                factor = CDbl(desiredImageHeight) / CDbl(currentImageHeight)
            End If
        Else
            If desiredImageHeight > desiredImageWidth Then
                factor = CDbl(desiredImageWidth) / CDbl(currentImageWidth)
            Else
                factor = CDbl(desiredImageHeight) / CDbl(currentImageHeight)
            End If
        End If
        Return New Size((CInt(Fix(currentImageWidth * factor))), (CInt(Fix(currentImageHeight * factor))))
    End Function
    ''' <summary>
    ''' Any mouse button starts a selection, as a 1x1 frame at the press point.
    ''' </summary>
    Public Sub MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If m_Tracking = False Then
            ' beginning of tracking sequence
            mPictureBox.Invalidate()
            m_Tracking = True
            m_NewX = e.X
            m_NewY = e.Y
            m_OldX = e.X
            m_OldY = e.Y
            m_OldWidth = 1
            m_OldHeight = 1

            ' draw the rectangle
            Dim r As Rectangle = mPictureBox.RectangleToScreen(New Rectangle(m_OldX, m_OldY, m_OldWidth, m_OldHeight))
            ' The frame is drawn in screen coordinates by inverting pixels, so drawing the same
            ' rectangle again erases it; MouseMove relies on this.
            ControlPaint.DrawReversibleFrame(r, Color.Black, FrameStyle.Dashed)
        End If
    End Sub
    ''' <summary>
    ''' Erases the previous frame by drawing it again, then draws the frame from the fixed origin to
    ''' the pointer. Exceptions here are swallowed.
    ''' </summary>
    Public Sub MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim p1 As Point
        Dim r As Rectangle
        Try
            If m_Tracking = True Then
                r = mPictureBox.RectangleToScreen(New Rectangle(m_OldX, m_OldY, m_OldWidth, m_OldHeight))
                ControlPaint.DrawReversibleFrame(r, Color.Black, FrameStyle.Dashed)

                p1 = mPictureBox.PointToScreen(New Point(e.X, e.Y))

                ' The extent is not normalized here, so dragging left or up gives a negative width
                ' or height until MouseUp.
                m_NewX = e.X
                m_NewY = e.Y

                ' define new region
                m_OldWidth = CInt((e.X - m_OldX))
                m_OldHeight = CInt((e.Y - m_OldY))

                ' draw the new rectangle by calling DrawReversibleFrame again
                r = mPictureBox.RectangleToScreen(New Rectangle(m_OldX, m_OldY, m_OldWidth, m_OldHeight))
                ControlPaint.DrawReversibleFrame(r, Color.Black, FrameStyle.Dashed)
            End If
        Catch ex As Exception
            Dim s = ex.Message
        End Try

    End Sub
    ''' <summary>
    ''' Normalizes the selection before tracking ends, so that X, Y, Width, Height and Copy see a
    ''' top-left origin.
    ''' </summary>
    Public Sub MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If m_Tracking = True Then
            ' set tracking to false
            CalculateNormalCoordinates()
            m_Tracking = False
            ' The erasing frame uses the normalized rectangle, not the one last drawn during the
            ' drag.
            If mRubberBandReset Then
                ' erase the rectangle on the screen
                Dim r As Rectangle = mPictureBox.RectangleToScreen(New Rectangle(m_OldX, m_OldY, m_OldWidth, m_OldHeight))
                ControlPaint.DrawReversibleFrame(r, Color.Black, FrameStyle.Dashed)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The getter returns a new 1x1 bitmap while nothing is loaded. The setter ignores Nothing and
    ''' replaces only the displayed bitmap, so crops still come from the original, scaled by the
    ''' size ratio.
    ''' </summary>
    Public Property Image() As Bitmap
        Get
            If mCurrentBitmap Is Nothing Then
                Return New Bitmap(1, 1)
            Else
                Return mCurrentBitmap
            End If
        End Get
        Set(ByVal Value As Bitmap)
            If Not Value Is Nothing Then
                mCurrentBitmap = Value
                mPictureBox.Image = CType(mCurrentBitmap, Image)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Changes the source for later resizes and crops without updating the display; Nothing is
    ''' ignored.
    ''' </summary>
    Public Property ImageOriginal() As Bitmap
        Get
            If mOriginalBitmap Is Nothing Then
                Return New Bitmap(1, 1)
            Else
                Return mOriginalBitmap
            End If
        End Get
        Set(ByVal Value As Bitmap)
            If Not Value Is Nothing Then
                mOriginalBitmap = Value
            End If
        End Set
    End Property
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return mPictureBox
        End Get
    End Property
    ''' <summary>
    ''' This getter and the three after it each run the normalization again and return
    ''' original-image pixels.
    ''' </summary>
    Public ReadOnly Property X() As Integer
        Get
            CalculateNormalCoordinates()
            Return m_X
        End Get
    End Property
    Public ReadOnly Property Y() As Integer
        Get
            CalculateNormalCoordinates()
            Return m_Y
        End Get
    End Property
    Public ReadOnly Property Width() As Integer
        Get
            CalculateNormalCoordinates()
            Return m_Width
        End Get
    End Property
    Public ReadOnly Property Height() As Integer
        Get
            CalculateNormalCoordinates()
            Return m_Height
        End Get
    End Property
    Public Sub Refresh()
        mPictureBox.Invalidate()
        mPictureBox.Refresh()
    End Sub
    ''' <summary>
    ''' Requires a prior load by file path, because only that overload sets Tag; otherwise Tag is
    ''' Nothing and ToString fails.
    ''' </summary>
    Public ReadOnly Property Tag() As String
        Get
            Return mPictureBox.Tag.ToString()
        End Get
    End Property

End Class 'Picture
