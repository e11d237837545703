Namespace Errors

    ''' <summary>
    ''' General failure of an OCR run; the message carries the step name and the inner message.
    ''' </summary>
    Public Class OCR_Exception
        Inherits Exception

        Public Sub New(ByVal pMessage As String)
            MyBase.New(pMessage)
        End Sub
    End Class

    ''' <summary>
    ''' Failure while loading the OCR parts, their files or settings.
    ''' </summary>
    Public Class OCR_LoadException
        Inherits Exception

        Public Sub New(ByVal pMessage As String)
            MyBase.New(pMessage)
        End Sub
    End Class

    ''' <summary>
    ''' Failure while reading, converting or drawing a bitmap.
    ''' </summary>
    Public Class OCR_BitmapException
        Inherits Exception

        Public Sub New(ByVal pMessage As String)
            MyBase.New(pMessage)
        End Sub
    End Class

End Namespace

''' <summary>
''' Raised when the registration does not allow the requested part to run.
''' </summary>
Public Class OCR_RegistrationException
    Inherits Exception

    Public Sub New(ByVal pMessage As String)
        MyBase.New(pMessage)
    End Sub
End Class
