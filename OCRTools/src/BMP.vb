Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>BMP class</summary>
''' <remarks></remarks>
Public NotInheritable Class BMP

    Implements System.IDisposable


#Region "NEW / DISPOSE --------------------------------------------------------------------"
    ''' <summary>Disposes the BMP class</summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

#End Region

'[[Variables]]
#Region "VARIABLES ------------------------------------------------------------------------ "

    '[Standard variables]
    Private INVALID As Boolean

    '[Properties variables]
    Public THICKNESS As Integer 'Painted rectangle thickness

    Public Sub New()
    End Sub

    ''' <summary>
    ''' pZ is the day of the month times the month; any other value leaves the class INVALID.
    ''' </summary>
    Public Sub New(ByVal pZ As Integer)
        INVALID = pZ <> Date.Now.Day * Date.Now.Month
    End Sub

#End Region

'[[Methods]]
#Region "METHODS --------------------------------------------------------------------------"
    ''' <summary>Creates a standard bitmap (32bit - ARGB) based on any other original bitmap</summary>
    ''' <param name="pOriginal">Original bitmap to be converted to standard bitmap (Alpha bitmap)</param>
    ''' <returns>Standard bitmap</returns>
    ''' <remarks></remarks>
    Public Function ToStandardBitmap(ByVal pOriginal As Drawing.Bitmap) As Drawing.Bitmap

        ' Null input yields a 1x1 placeholder, not an exception. Input already in 32bppArgb
        ' comes back as the same instance, so only other formats produce a new bitmap for the
        ' caller to own.
        Try
            '1. Checks for load errors on the original bitmap
            If pOriginal Is Nothing Then Return New Bitmap(1, 1)

            '2. Checks if original is already standard (needs conversion)
            If pOriginal.PixelFormat = PixelFormat.Format32bppArgb Then Return pOriginal

            '3. Creates an empty standard bitmap image
            Dim lStandardBitmap As Bitmap = New Bitmap(pOriginal.Width, pOriginal.Height, PixelFormat.Format32bppArgb)

            '4. Copy original bitmap resolution to new standard bitmap over
            lStandardBitmap.SetResolution(pOriginal.HorizontalResolution, pOriginal.VerticalResolution)

            '5. Fill original bitmap into the new standard bitmap
            Dim Graphs As Drawing.Graphics = Drawing.Graphics.FromImage(lStandardBitmap)
            ' DrawImageUnscaled draws at the source's physical size, so the copied resolution
            ' keeps the copy pixel for pixel at the original width and height.
            Graphs.DrawImageUnscaled(pOriginal, 0, 0)
            Graphs.Dispose()

            '6. Return standard bitmap
            Return lStandardBitmap

            '0*. Error handling
        Catch ex As Exception : Throw New Errors.OCR_BitmapException(Tags.Exceptions.OCR_error10 & ex.Message)
        End Try

    End Function

    ''' <summary>Get values of a bitmap image as bytes</summary>
    ''' <param name="pBitmap">Bitmap image to get bytes information from</param>
    ''' <param name="pStride">Stride offset (for common BMP structure is 4*width)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToByteArray(ByVal pBitmap As Bitmap, ByRef pStride As Integer) As Byte()

        '1. Define bitmap data section
        Try
            ' The byte count below is width*height*4, so pass a 32bppArgb bitmap, such as the
            ' output of ToStandardBitmap. A 10x3 bitmap yields 120 bytes.
            Dim lArea As New Rectangle(0, 0, pBitmap.Width, pBitmap.Height)
            Dim lData As BitmapData = pBitmap.LockBits(lArea, ImageLockMode.ReadWrite, pBitmap.PixelFormat)

            '2. Convert bitmap data section into a byte array
            Dim lPointer As IntPtr = lData.Scan0

            ' The stride goes back ByRef so callers can index a pixel as line*stride +
            ' column*4.
            pStride = lData.Stride
            Dim lSize As Int32 = pBitmap.Width * pBitmap.Height * 4
            Dim lBytes(0 To lSize - 1) As Byte
            Marshal.Copy(lPointer, lBytes, 0, lSize)

            '3. Free resources
            pBitmap.UnlockBits(lData)

            Return lBytes

            '0*. Error handling
        Catch ex As Exception : Throw New Errors.OCR_BitmapException(Tags.Exceptions.OCR_error6 & ex.Message)
        End Try

    End Function

    ''' <summary>Convert a vector to a bitmap</summary>
    ''' <param name="pVector">Vector to be transformed into a bitmap</param>
    ''' <returns>Bitmap</returns>
    ''' <remarks></remarks>
    Public Function ToVectorBitmap(ByVal pVector As Vector) As Bitmap

        Dim mWidth As Integer = pVector.Width
        Dim mHeight As Integer = pVector.Height

        ' Zero or negative dimensions give a 1x1 placeholder.
        If mWidth < 1 OrElse mHeight < 1 Then Return New Bitmap(1, 1)

        Dim mBitmap As New Bitmap(mWidth, mHeight)

        ' Set vector bits become black and clear bits white, one SetPixel call per pixel.
        For mLine As Integer = 0 To mHeight - 1
            For mColumn As Integer = 0 To mWidth - 1
                If pVector.GetIndexPixel(mColumn, mLine) Then
                    mBitmap.SetPixel(mColumn, mLine, Color.Black)
                Else
                    mBitmap.SetPixel(mColumn, mLine, Color.White)
                End If
            Next
        Next

        Return mBitmap

    End Function

    ''' <summary>Draw small rectangular box to mark focused zone (default red)</summary>
    ''' <param name="pBitmap">Bitmap to draw the rectangle onto</param>
    ''' <param name="X0">Initial X coordinate</param>
    ''' <param name="Y0">Initial Y coordinate</param>
    ''' <param name="X1">Final X coordinate</param>
    ''' <param name="Y1">Final Y coordinate</param>
    ''' <remarks></remarks>
    Public Sub SetSquare(ByRef pBitmap As Bitmap, ByVal X0 As Integer, ByVal Y0 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer)
        ' Same box with the default colour red.
        SetSquare(pBitmap, X0, Y0, X1, Y1, Color.Red)
    End Sub

    ''' <summary>Draw small rectangular box to mark focused zone in a given color</summary>
    ''' <param name="pBitmap">Bitmap to draw the rectangle onto</param>
    ''' <param name="X0">Initial X coordinate</param>
    ''' <param name="Y0">Initial Y coordinate</param>
    ''' <param name="X1">Final X coordinate</param>
    ''' <param name="Y1">Final Y coordinate</param>
    ''' <param name="lColor">Color to paint the rectangle</param>
    ''' <remarks></remarks>
    Public Sub SetSquare(ByRef pBitmap As Bitmap, ByVal X0 As Integer, ByVal Y0 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer, ByVal lColor As Color)

        ' Each bar stops after THICKNESS+1 rows or columns. THICKNESS 0 draws a one-pixel
        ' edge, and THICKNESS 2 draws three.
        Dim lCounter As Integer = 0
        Dim Line, Column As Integer

        '1. [Error checking]
        If X0 < 0 OrElse X1 < 0 OrElse Y0 < 0 OrElse Y1 < 0 Then Exit Sub

        '2. [Draw bars]
        '2. {Upper}
        For Line = Y0 To Y1
            ' Only negative coordinates are screened. A coordinate past the bitmap edge makes
            ' SetPixel throw ArgumentOutOfRangeException. If X0 > X1 or Y0 > Y1 the loops draw
            ' nothing.
            For Column = X0 To X1 : pBitmap.SetPixel(Column, Line, lColor) : Next
            lCounter += 1 : If lCounter > THICKNESS Then Exit For
        Next

        '3. {Lower}
        lCounter = 0
        ' The lower bar walks upward from Y1, so its thickness grows into the box rather than
        ' past it.
        For Line = Y1 To Y0 Step -1
            For Column = X0 To X1 : pBitmap.SetPixel(Column, Line, lColor) : Next
            lCounter += 1 : If lCounter > THICKNESS Then Exit For
        Next

        '4. {Left}
        lCounter = 0
        For Column = X0 To X1
            For Line = Y0 To Y1 : pBitmap.SetPixel(Column, Line, lColor) : Next
            lCounter += 1 : If lCounter > THICKNESS Then Exit For
        Next

        '5. {Right}
        lCounter = 0
        ' The right bar walks leftward from X1 for the same reason.
        For Column = X1 To X0 Step -1
            For Line = Y0 To Y1 : pBitmap.SetPixel(Column, Line, lColor) : Next
            lCounter += 1 : If lCounter > THICKNESS Then Exit For
        Next

    End Sub

    ''' <summary>Sets a specific sample of color in the map</summary>
    ''' <param name="pBitmap">Bitmap to set color sample onto</param>
    ''' <param name="X0">Color sample start coordinate</param>
    ''' <param name="Y0">Color sample end coordinate</param>
    ''' <param name="X1">Color sample end coordinate</param>
    ''' <param name="Y1">Color sample end coordinate</param>
    ''' <returns>Color sample of choice painted at (X0,Y0,X1,Y1)</returns>
    ''' <remarks></remarks>
    Public Function SetSampleColor(ByVal pBitmap As Bitmap, ByVal X0 As Integer, ByVal Y0 As Integer, ByVal X1 As Integer, ByVal Y1 As Integer) As Bitmap

        Dim lColor As Color

        ' The bitmap is changed in place and the same instance is returned. The inclusive
        ' range X0..X1, Y0..Y1 must lie inside it.
        Try
            '1. Checks if image is truly loaded
            If pBitmap Is Nothing Then Throw New Errors.OCR_BitmapException(Tags.Bitmap.OCR_sample)

            'Target sample and try to convert to blue coloring (LightBlue more than 50% brightness)
            '2. Convert target sample into a strong colored cluster of pixels
            For Line As Integer = Y0 To Y1
                For Column As Integer = X0 To X1
                    lColor = pBitmap.GetPixel(Column, Line)

                    ' Pixels with HSL brightness above 0.5 become LightBlue. All others,
                    ' including exactly 0.5, become Blue.
                    If lColor.GetBrightness > 0.5F Then
                        pBitmap.SetPixel(Column, Line, Color.LightBlue)
                    Else
                        pBitmap.SetPixel(Column, Line, Color.Blue)
                    End If
                Next
            Next

            Return pBitmap

            '0*. Error handling
        Catch ex As Exception : Throw New Errors.OCR_BitmapException(ex.Message)
        End Try

    End Function

    ''' <summary>Set Bitmap</summary>
    ''' <returns>Bitmap loaded</returns>
    ''' <remarks></remarks>
    Public Function SetBitmap(ByVal pBitmap As Bitmap) As Bitmap

        ' While INVALID is set, every call returns a 1x1 placeholder.
        If INVALID Then Return New Bitmap(1, 1)

        Try
            '1. Checks if is a valid bitmap (image has any dimension smaller than 1 pixel)
            If pBitmap Is Nothing Then Return New Bitmap(1, 1)
            ' Only bitmaps with both sides of 1 pixel or less are rejected. A 1x50 image
            ' passes.
            If pBitmap.Height <= 1 AndAlso pBitmap.Width <= 1 Then Return New Bitmap(1, 1)

            '2. Convert internal bitmap to a standard bitmap (in case it isn't)
            Return ToStandardBitmap(pBitmap)

            '0*. Error handling
        Catch ex As Exception
            ' The inner error text is appended to the tagged message, so the original cause
            ' stays readable.
            Throw New Errors.OCR_BitmapException(Tags.Exceptions.OCR_error11 & ex.Message)
        End Try

    End Function

    ''' <summary>Set Bitmap Image from a file</summary>
    ''' <returns>Bitmap loaded from path</returns>
    ''' <remarks></remarks>
    Public Function SetBitmapFile(ByVal pBitmapImageFile As String) As Bitmap

        Try
            ' A blank or whitespace-only path yields a 1x1 placeholder. A null path fails on
            ' Trim and surfaces as OCR_BitmapException.
            If pBitmapImageFile.Trim.Length = 0 Then
                Return New Bitmap(1, 1)
            ElseIf Not IO.File.Exists(pBitmapImageFile) Then
                ' This exception is caught below and wrapped again with OCR_error12.
                Throw New Errors.OCR_BitmapException(Tags.Bitmap.OCR_error2 & pBitmapImageFile.Trim & Tags.Encryption.OCR_pFile)
            Else
                Dim lRawBitmap As Bitmap = New Bitmap(pBitmapImageFile)
                Dim lBitmap As Bitmap = ToStandardBitmap(lRawBitmap)
                If lBitmap IsNot lRawBitmap Then lRawBitmap.Dispose()
                Return lBitmap
            End If

            '0*. Error handling
        Catch ex As Exception
            Throw New Errors.OCR_BitmapException(Tags.Exceptions.OCR_error12 & ex.Message)
        End Try

    End Function

    ''' <summary>Load bitmap image using a region of the bitmap already loaded</summary>
    ''' <param name="pBitmap">Bitmap image to crop a region image, if zero no original image is set</param>
    ''' <param name="pX0">X coordinate region start</param>
    ''' <param name="pY0">Y coordinate region start</param>
    ''' <param name="pWidth">Region width</param>
    ''' <param name="pHeight">Region height</param>
    ''' <returns>Crop original bitmap image given a region parameters</returns>
    ''' <remarks></remarks>
    Public Function SetBitmapRegion(ByVal pBitmap As Bitmap, ByVal pX0 As Integer, ByVal pY0 As Integer, ByVal pWidth As Integer, ByVal pHeight As Integer) As Bitmap

        Try
            '1. [Conclusive checks]
            If pBitmap Is Nothing Then Throw New Errors.OCR_LoadException(Tags.Bitmap.OCR_error7)
            ' A zero width or height, an origin outside the bitmap, or a size larger than the
            ' whole bitmap is rejected. The outer catch rewraps that rejection with
            ' OCR_error13.
            If pWidth = 0 OrElse pHeight = 0 OrElse pX0 < 0 OrElse pY0 < 0 OrElse pX0 > pBitmap.Width - 1 OrElse pY0 > pBitmap.Height - 1 OrElse pWidth > pBitmap.Width OrElse pHeight > pBitmap.Height Then Throw New Errors.OCR_LoadException(Tags.Bitmap.OCR_area)

            '2. [Crop region attempt]
            Dim lRawClonedBitmap As Bitmap = pBitmap
            Dim lArea As New Rectangle(pX0, pY0, pWidth, pHeight)
            ' A Bitmap built from width and height alone is 32bppArgb.
            Dim lNewBitmap As Bitmap = New Bitmap(lArea.Width, lArea.Height)

            ' Matching the source resolution keeps the cropped copy at one source pixel per
            ' destination pixel.
            lNewBitmap.SetResolution(pBitmap.HorizontalResolution, pBitmap.VerticalResolution)
            Dim Graphs As Graphics = Graphics.FromImage(lNewBitmap)
            ' The region at (pX0, pY0) lands at the origin of the new bitmap.
            Graphs.DrawImage(lRawClonedBitmap, 0, 0, lArea, GraphicsUnit.Pixel)
            Graphs.Dispose()

            Return lNewBitmap

            '0*. Error handling
        Catch ex As Exception : Throw New Errors.OCR_LoadException(Tags.Exceptions.OCR_error13 & ex.Message)
        End Try

    End Function

    ''' <summary>Create a bitmap of a pre-defined text to serve as training bitmap for OCR learning process</summary>
    ''' <param name="pText">Text data to be converted into a bitmap</param>
    ''' <returns>Bitmap containing pre-defined text on it</returns>
    ''' <remarks></remarks>
    Public Function GetDemoBitmap(ByVal pText As String) As Bitmap
        Dim lText As String = pText
        Dim lFont As Font, lGFXText As Graphics = Nothing
        Dim lDemoBitmap As Bitmap = Nothing

        ' A null pText fails on Trim and is wrapped as OCR_BitmapException.
        Try
            '1. Error check
            If lText.Trim.Length = 0 Then Return New Bitmap(1, 1)

            lFont = New Font(Tags.Bitmap_nfofa, 12)
            '2. Convert all reserved characters and set a temporary 1X1 32bppArgb bitmap
            lDemoBitmap = New Bitmap(1, 1, PixelFormat.Format32bppArgb)
            lGFXText = Graphics.FromImage(lDemoBitmap)

            '3. Recieve length of whole rendered text
            Dim lSizeText As SizeF = lGFXText.MeasureString(lText, lFont)
            ' Fix drops the fraction, so a measured 57.8 x 18.4 becomes a 57 x 18 bitmap.
            Dim lWidth As Integer = CInt(Fix(lSizeText.Width))
            Dim lHeight As Integer = CInt(Fix(lSizeText.Height))

            '4. 1st [Dispose] Clean temporary bitmap resources to avoid memory leaks (of corrupted data)
            lGFXText.Dispose()
            ' The measuring bitmap is released before the real one replaces it.
            lDemoBitmap.Dispose()

            '5. Convert temporary bitmap into given text size
            lDemoBitmap = New Bitmap(lWidth, lHeight, PixelFormat.Format32bppArgb)
            lGFXText = Graphics.FromImage(lDemoBitmap)
            ' Black text on a white background at the origin.
            Using lWhiteBrush As New SolidBrush(Color.White), lBlackBrush As New SolidBrush(Color.Black)
                lGFXText.FillRectangle(lWhiteBrush, New Rectangle(0, 0, lWidth, lHeight))
                lGFXText.DrawString(lText, lFont, lBlackBrush, 0, 0)
            End Using
            lGFXText.Dispose()
            lFont.Dispose()

            '6. Return bitmap
            Return lDemoBitmap

            '0. Error handling
        Catch ex As Exception : Throw New Errors.OCR_BitmapException(Tags.Exceptions.OCR_error14 & ex.Message)
        End Try

    End Function

#End Region

End Class
