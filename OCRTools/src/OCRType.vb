''' <summary>
''' Selects whether recognition handles text (0) or barcodes (1).
''' </summary>
Public Enum OCRType
    Text = 0
    Barcode = 1
End Enum
