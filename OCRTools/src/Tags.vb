''' <summary>
''' Message texts of the bitmap, vector and conversion helpers. Most are put in front of the inner
''' exception message, so they end with ": ".
''' </summary>
Public NotInheritable Class Tags

    ''' <summary>
    ''' Font family of the demo bitmap text.
    ''' </summary>
    Public Const Bitmap_nfofa As String = "Microsoft Sans Serif"

    Public NotInheritable Class Bitmap
        Public Const OCR_area As String = "The region lies outside the bitmap"
        Public Const OCR_error2 As String = "Bitmap file "
        Public Const OCR_error7 As String = "No bitmap is loaded"
        Public Const OCR_error15 As String = "pValue"
        Public Const OCR_error16 As String = "pValue1"
        Public Const OCR_error17 As String = "pValue2"
        Public Const OCR_sample As String = "No bitmap to take the colour sample from"
        Public Const OCR_reset As String = "reset"
        Public Const OCR_log As String = "log"
    End Class

    Public NotInheritable Class Encryption
        Public Const OCR_pFile As String = " was not found"
    End Class

    Public NotInheritable Class Exceptions
        Public Const OCR_error6 As String = "Bitmap to byte array: "
        Public Const OCR_error9 As String = "Bitmap to vector: "
        Public Const OCR_error10 As String = "Standard bitmap: "
        Public Const OCR_error11 As String = "Set bitmap: "
        Public Const OCR_error12 As String = "Bitmap file: "
        Public Const OCR_error13 As String = "Bitmap region: "
        Public Const OCR_error14 As String = "Demo bitmap: "
        Public Const OCR_error21 As String = "Brightness must lie between 0 and 1"
    End Class

End Class
