''' <summary>
''' Groups three Vector fields, the original, thinned and sample matrices, as one value.
''' </summary>
Public Class HashValue
    Public OriginalMatrix As Vector
    Public ThinnedMatrix As Vector
    Public SampleMatrix As Vector

End Class
