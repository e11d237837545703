Public Class ImageTests

    <Fact>
    Public Sub VectorMarksPixelsAtOrBelowTheBrightness()
        Using lBitmap As New Bitmap(10, 2)
            Graphics.FromImage(lBitmap).Clear(Color.White)
            lBitmap.SetPixel(1, 0, Color.Black)
            lBitmap.SetPixel(2, 0, Color.FromArgb(100, 100, 100))
            lBitmap.SetPixel(9, 1, Color.FromArgb(200, 200, 200))
            Dim V As New Vector
            V.FontColor = Color.Black
            V.Brightness = 0.5
            V.ToVector(lBitmap)
            Assert.Equal("01100000000000000000", V.ToString())
            V.SetIndexPixel(9, 1, True)
            Assert.True(V.GetIndexPixel(9, 1))
            Assert.Equal(4, V.Stride * V.Height)
            V.Brightness = 2
            Assert.Throws(Of Errors.OCR_BitmapException)(Sub() V.ToVector(lBitmap))
        End Using
    End Sub

    <Fact>
    Public Sub CharacteristicsCountsEnclosedHoles()
        Dim V As New Vector(5, 5)
        For i As Integer = 0 To 4
            V.SetIndexPixel(i, 0, True) : V.SetIndexPixel(i, 4, True)
            V.SetIndexPixel(0, i, True) : V.SetIndexPixel(4, i, True)
        Next
        Dim CS As New Characteristics
        CS.Matrix = V
        CS.GetHoles()
        Assert.Equal(1, CS.HoleCount)
    End Sub

    <Fact>
    Public Sub ExceptionListFindsTheCodesOfAMatrix()
        Dim EL As New ExceptionList
        Dim lKey As String = New String("1"c, 12) & New String("0"c, 132)
        Assert.Equal(lKey, EL.ConvertBytesToString(EL.ConvertStringToBytes(lKey)))
        Assert.True(EL.AddMatrix(EL.ConvertStringToBytes(lKey)))
        Dim lIndex As Integer = EL.FindMatrix(lKey)
        EL.AddCharacter(lIndex, 65, ExceptionList.ISA_StatusType.IsA)
        EL.AddCharacter(lIndex, 66, ExceptionList.ISA_StatusType.IsNotA)

        Dim lFile As String = Path.GetTempFileName()
        Assert.True(EL.SerializeExceptions(lFile))
        Dim EL2 As New ExceptionList
        Assert.True(EL2.DeSerializeExceptions(lFile))
        Dim lIsA(0), lIsNotA(0) As Integer, lIsAExists, lIsNotAExists As Boolean
        EL2.GetExceptionList(lKey, lIsA, lIsNotA, lIsAExists, lIsNotAExists)
        Assert.Equal(New Integer() {65, 0}, lIsA)
        Assert.Equal(New Integer() {0, 66}, lIsNotA)
        Assert.True(lIsAExists And lIsNotAExists)
        Assert.True(EL2.FindMatrix(New String("0"c, 144)) < 0)
    End Sub

    <Fact>
    Public Sub AnArgbImageFileLoadsIntoAUsableBitmap()
        Dim lFile As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
        Using lBitmap As New Bitmap(4, 3, Imaging.PixelFormat.Format32bppArgb)
            lBitmap.SetPixel(1, 1, Color.FromArgb(128, 255, 0, 0))
            lBitmap.Save(lFile, Imaging.ImageFormat.Png)
        End Using
        Using lLoaded As Bitmap = New BMP(Date.Now.Day * Date.Now.Month).SetBitmapFile(lFile)
            Assert.Equal(New Size(4, 3), lLoaded.Size)
        End Using
    End Sub

    <Fact>
    Public Sub PictureKeepsAFrameDraggedUpLeftAndScalesALandscapeToAWidth()
        Using lBox As New Windows.Forms.PictureBox, lBitmap As New Bitmap(200, 100)
            Dim P As New Picture(Date.Now.Day * Date.Now.Month, lBox)
            P.LoadPictureBox(lBitmap)
            P.MouseDown(lBox, New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 120, 80, 0))
            P.MouseMove(lBox, New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 0, 40, 20, 0))
            P.MouseUp(lBox, New Windows.Forms.MouseEventArgs(Windows.Forms.MouseButtons.Left, 1, 40, 20, 0))
            Assert.Equal(New Integer() {40, 20, 80, 60}, New Integer() {P.X, P.Y, P.Width, P.Height})
            Assert.Equal(New Size(100, 50), P.ScaleImageWidth(100).Size)
        End Using
    End Sub

End Class
