Public Class RegistrationTests

    <Fact>
    Public Sub OCRRefusesWithoutRegistration()
        Assert.Throws(Of OCR_RegistrationException)(Function() New OCR())
    End Sub

End Class
