Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
''' <summary>
''' Vector class, represents the compressed 1-bit (black & white) 
''' vectorial consistant bitmap for efficient operations (speed and resources)
''' </summary>
''' <remarks></remarks>
Public NotInheritable Class Vector : Implements System.IDisposable

    'Integer/Floating Point
    Private mStride As Integer
    ''' <summary>
    ''' Filled by ToByteArray with the row length in bytes of the 32bppArgb source.
    ''' </summary>
    Private mBitmapStride As Integer
    Private mHeight As Integer
    Private mWidth As Integer
    Private mPadding As Integer
    Private mSize As Integer

    Private mBrightness As Double

    'Color/Other
    Private mFontColor As Color
    Private mColorContrast As Integer

    'Active Working Vector
    Private mVectorData As Byte()

    'Shortcut cache variables (for speed)
    Private index As Integer, mask As Byte

    ''' <summary>
    ''' An empty vector, sized by ToVector.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' A clear vector of the given size in pixels.
    ''' </summary>
    Public Sub New(ByVal pWidth As Integer, ByVal pHeight As Integer)
        ToNewVector(pWidth, pHeight)
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' To dispose the class members and properties
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' After Dispose the data is gone, and any pixel access or ClearVector throws
        ' NullReferenceException.
        mVectorData = Nothing
    End Sub

#End Region

#Region "MAIN / VECTOR PROCESSORS / METHODS"
    ''' <summary>Convert a bitmap to vectorial format based on uintptr for processing</summary>
    ''' <param name="pBitmap">Bitmap to be processed</param>
    ''' <remarks></remarks>
    Public Sub ToVector(ByVal pBitmap As Bitmap)

        Try
            ' GetBrightness returns 0 to 1, so a threshold above 1.01 is rejected before any
            ' work.
            If mBrightness > 1.01F Then Throw New Errors.OCR_BitmapException(Tags.Exceptions.OCR_error21)

            Dim mCurrentBitmapClass As New BMP(DateTime.Now.Day * DateTime.Now.Month)

            '1. Get key informations
            Dim mClonedBitmap As Bitmap = mCurrentBitmapClass.ToStandardBitmap(pBitmap)
            Dim mBitmapHeight, mBitmapWidth, lLine, lColumn As Integer
            mBitmapHeight = mClonedBitmap.Height
            mBitmapWidth = mClonedBitmap.Width

            '2. Create a vector format using mClonedBitmap given various parameters
            ToNewVector(mBitmapWidth, mBitmapHeight)

            '3. Collapse an array of bytes from the bitmap data
            Dim mBytes As Byte() = mCurrentBitmapClass.ToByteArray(mClonedBitmap, mBitmapStride)

            '4. Check if there's color filtering to obtain from font color given contrast parameters
            If mFontColor = Color.Black Then
                For lLine = 0 To mBitmapHeight - 1

                    For lColumn = 0 To mBitmapWidth - 1
                        '1. Create new byte array index
                        index = lLine * mBitmapStride + lColumn * 4

                        'If bitmap pixel is not full (three totals not equal to 765 - white) or not totally black
                        'verify if it's under the set brightness (dark)
                        If CInt(mBytes(index + 2)) + mBytes(index + 1) + mBytes(index) = 765 Then Continue For

                        ' Pure black is always marked, whatever the Brightness threshold.
                        If CInt(mBytes(index + 2)) + mBytes(index + 1) + mBytes(index) = 0 Then
                            ' Bits are packed most-significant first. Column 10 maps to byte 1
                            ' of the row with mask &H20.
                            index = lLine * mStride + (lColumn >> 3)
                            mask = CByte(&H80 >> (lColumn And &H7))
                            mVectorData(index) = CType(mVectorData(index) Or mask, Byte)
                        ElseIf Color.FromArgb(mBytes(index + 2), mBytes(index + 1), mBytes(index)).GetBrightness <= mBrightness Then
                            index = lLine * mStride + (lColumn >> 3)
                            mask = CByte(&H80 >> (lColumn And &H7))
                            mVectorData(index) = CType(mVectorData(index) Or mask, Byte)
                        End If
                    Next
                Next
            Else
                For lLine = 0 To mBitmapHeight - 1

                    For lColumn = 0 To mBitmapWidth - 1
                        '1. Create new byte array index
                        index = lLine * mBitmapStride + lColumn * 4

                        'Color chromatic scan
                        If mBytes(index + 2) <= mFontColor.R + mColorContrast AndAlso mBytes(index + 2) >= mFontColor.R - mColorContrast _
                        AndAlso mBytes(index + 1) <= mFontColor.G + mColorContrast AndAlso mBytes(index + 1) >= mFontColor.G - mColorContrast _
                        AndAlso mBytes(index) <= mFontColor.B + mColorContrast AndAlso mBytes(index) >= mFontColor.B - mColorContrast Then
                            index = lLine * mStride + (lColumn >> 3)
                            mask = CByte(&H80 >> (lColumn And &H7))
                            mVectorData(index) = CType(mVectorData(index) Or mask, Byte)
                        End If
                    Next
                Next
            End If

            '0*. Exception Handling
        Catch ex As Exception : Throw New Errors.OCR_BitmapException(Tags.Exceptions.OCR_error9 & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a clear or filled pixel of the vector at the given coordinate
    ''' </summary>
    ''' <param name="x">X coordinate</param>
    ''' <param name="y">Y coordinate</param>
    ''' <param name="pixel">True or False (0 or 1)</param>
    ''' <remarks></remarks>
    Public Sub SetIndexPixel(ByVal x As Integer, ByVal y As Integer, ByVal pixel As Boolean)
        ' Same packing as ToVector. An index beyond the array throws IndexOutOfRangeException.
        Dim index As Integer = y * mStride + (x >> 3)
        Dim l As Byte = CByte(&H80 >> (x And &H7))
        If pixel = True Then
            mVectorData(index) = CType(mVectorData(index) Or l, Byte)
        Else
            ' Xor &HFF inverts the mask, so only the target bit is cleared.
            mVectorData(index) = CType(mVectorData(index) And (l Xor &HFF), Byte)
        End If
    End Sub

    ''' <summary>
    ''' Reads a single pixel from the vector at the given index
    ''' </summary>
    ''' <param name="x">X coordinate</param>
    ''' <param name="y">Y coordinate</param>
    ''' <returns>True or False (0 or 1)</returns>
    ''' <remarks></remarks>
    Public Function GetIndexPixel(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim index As Integer = y * mStride + (x >> 3)
        Dim mask As Byte = CByte(&H80 >> (x And &H7))
        If (mVectorData(index) And mask) = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Sets a new empty vector
    ''' </summary>
    ''' <param name="pWIDTH">Vector Width</param>
    ''' <param name="pHEIGHT">Vector Height</param>
    ''' <remarks></remarks>
    Private Sub SetEmptyVector(ByVal pWIDTH As Integer, ByVal pHEIGHT As Integer)
        mWidth = pWIDTH
        mHeight = pHEIGHT
        ' Rows are padded to whole bytes. A width below 8 takes one byte per row; width 20
        ' gives padding 4 and stride 3.
        If mWidth < 8 Then
            mPadding = 0 : mStride = 1
        Else
            mPadding = mWidth Mod 8 : mStride = (mWidth + (8 - mPadding)) \ 8
        End If
        ' The *8 and \8 cancel, so mSize = stride*height. A 20x10 vector uses 30 bytes.
        mSize = mStride * 8 * mHeight : mSize = mSize \ 8
    End Sub

    ''' <summary>
    ''' Sets to a new clear vector for processing
    ''' </summary>
    ''' <param name="pWIDTH">Vector width</param>
    ''' <param name="pHEIGHT">Vector height</param>
    ''' <remarks></remarks>
    Private Sub ToNewVector(ByVal pWIDTH As Integer, ByVal pHEIGHT As Integer)
        SetEmptyVector(pWIDTH, pHEIGHT)
        mVectorData = New Byte(mSize - 1) {}
        ClearVector()
    End Sub

    ''' <summary>
    ''' Clear the Vector in processing
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearVector()
        For i As Integer = 0 To mSize - 1
            If mVectorData(i) <> 0 Then mVectorData(i) = 0
        Next
    End Sub

    ''' <summary>
    ''' Prints vector in processing
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Print()
        For lLine As Integer = 0 To mHeight - 1

            For x As Integer = 0 To mWidth - 1

                If GetIndexPixel(x, lLine) Then
                    Console.Write("#")
                Else
                    Console.Write(".")
                End If
            Next

            Console.WriteLine("")

        Next
    End Sub

#End Region

#Region "OVERRIDES / OVERLOADS"

    ''' <summary>
    ''' Get Vector as text of marks and dots, one line per row, for printout
    ''' </summary>
    ''' <returns>string of marks and dots separated by line feeds</returns>
    ''' <remarks></remarks>
    Public Function PrintRTF() As String

        Dim lStr As String = ""

        For mLine As Integer = 0 To mHeight - 1
            For x As Integer = 0 To mWidth - 1
                If GetIndexPixel(x, mLine) Then
                    lStr += "#"
                Else
                    lStr += "."
                End If
            Next
            ' Only a line feed (Chr(10)) ends each row, with no carriage return.
            lStr += Chr(10)
        Next

        Return lStr

    End Function

    ''' <summary>
    ''' Overrides the text output
    ''' </summary>
    ''' <returns>Returns the text string of ones and zeros to print</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        Dim mStr As String = ""
        ' Rows are joined with no separator, so Width is needed to rebuild the grid. A 3x2
        ' vector gives six characters.
        If mWidth < 0 OrElse mHeight < 0 Then Return " "

        For mLine As Integer = 0 To mHeight - 1
            For mColumn As Integer = 0 To mWidth - 1
                If GetIndexPixel(mColumn, mLine) Then mStr += "1" Else mStr += "0"
            Next
        Next

        Return mStr
    End Function

#End Region

#Region "PROPERTIES"
    ''' <summary>
    ''' Sets the tolerance of the adjacent brightness pixels values from Brightness property
    ''' </summary>
    ''' <value>Integer values from 0-255</value>
    ''' <remarks>Natural degree of freedom over color / brightness (if over font and not clear tolerance)</remarks>
    Public WriteOnly Property ColorContrast() As Integer
        Set(ByVal value As Integer)
            ' Not clamped; ToVector uses the value as given.
            mColorContrast = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the font color to be extracted
    ''' </summary>
    ''' <value>Font color</value>
    ''' <remarks></remarks>
    Public WriteOnly Property FontColor() As Color
        Set(ByVal value As Color)
            mFontColor = value
        End Set
    End Property

    ''' <summary>
    ''' Sets or Gets the brightness of the white not covered at all by ink.
    ''' White pixels are usually the first used to test OCR results and increase
    ''' reliability and confidence of detection probability given the level of
    ''' tolerance (Color Contrast).
    ''' </summary>
    ''' <value>Brightness of source image (0-1)</value>
    ''' <returns>Floating point Brightness of source image</returns>
    ''' <remarks>Inked positions reliability</remarks>
    Public Property Brightness() As Double
        Get
            Return mBrightness
        End Get
        Set(ByVal value As Double)
            ' Not checked here; ToVector rejects values above 1.01.
            mBrightness = value
        End Set
    End Property

    ''' <summary>
    ''' The number of bytes that make a row of the vector
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks>
    '''  Determines total amount of bytes needed to iterate over each line over all columns
    ''' </remarks>
    Public ReadOnly Property Stride() As Integer
        Get
            Return mStride
        End Get
    End Property

    ''' <summary>
    ''' The height of the bitmap image
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Height() As Integer
        Get
            Return mHeight
        End Get
    End Property

    ''' <summary>
    ''' The width of the bitmap image
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Width() As Integer
        Get
            Return mWidth
        End Get
    End Property

    ''' <summary>
    ''' The size of the bitmap vector
    ''' </summary>
    ''' <value>Integer</value>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Size() As Integer
        Get
            Return mSize
        End Get
    End Property

    ''' <summary>
    ''' The active vector loaded, as a bitmap
    ''' </summary>
    ''' <value>Bitmap</value>
    ''' <returns>Bitmap</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property GetBitmap() As System.Drawing.Bitmap
        Get
            ' A new bitmap is built on every read, and the caller owns it.
            Dim mCurrentBitmapClass As New BMP(DateTime.Now.Day * DateTime.Now.Month)
            Return mCurrentBitmapClass.ToVectorBitmap(Me)
        End Get
    End Property

#End Region

End Class
