''' <summary>
''' The OCR component's message table and solver key. They are read by index and by name only;
''' the table holds no texts here, so every entry reads as Nothing.
''' </summary>
Friend Module OCRStrings

    Friend ReadOnly myStrings(81) As String
    Friend ReadOnly SOLVER_KEY As String

End Module
