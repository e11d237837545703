Option Strict On

Partial Public NotInheritable Class ExceptionList

    ''' <summary>
    ''' A sample matrix is 12 x 12 = 144 bits, kept in 18 bytes most significant bit first, the
    ''' packing Vector uses.
    ''' </summary>
    Public Sub New()
        INPUT_SIZE = 144
        BYTE_ARRAY_SIZE = INPUT_SIZE \ 8
        mOR = New Byte() {&H80, &H40, &H20, &H10, &H8, &H4, &H2, &H1}
        EL = New ExceptionListClass
        EL.Exceptions = New ArrayList
    End Sub

    Partial Private Class ExceptionCharacterClass
        Public Sub New(ByVal pCodeValue As Integer)
            CodeValue = pCodeValue
        End Sub

        Public Sub New(ByVal pCodeValue As Integer, ByVal pStatus As ISA_StatusType)
            CodeValue = pCodeValue
            ISA_Status = pStatus
        End Sub
    End Class

    Partial Public Class ExceptionMatrixClass
        Public Sub New(ByVal pMatrix() As Byte)
            Matrix = pMatrix
            CharacterList = New ArrayList
        End Sub
    End Class

End Class
