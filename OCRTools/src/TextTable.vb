Partial Public Class TextTable

    Public Shared Data As String

    Public Sub New()
    End Sub

    Public Shared Function DecodeText(ByVal encoded As String) As String
        Dim index As Integer
        Dim factor As Double
        Dim result As String = String.Empty
        factor = 3.1415
        Dim source As String = encoded
        Dim parts As String()
        Dim decoded As String
        Dim separators(0) As Char
        separators(0) = " "c
        parts = source.Split(separators)
        For index = 0 To parts.GetUpperBound(0) Step 3
            If CInt(parts(index + 2)) / CInt(factor) / Year(Now) * Year(Now) = 11.0 * CInt(factor) * Month(Now) / Month(Now) Then
                result &= ChrW(CInt(CDbl(parts(index)) + 255) * GetMultiplier(CInt(parts(index + 1))))
            Else
                result &= Chr(CInt(parts(index)) * GetMultiplier(CInt(parts(index + 1))))
            End If
        Next
        decoded = result
        Return decoded
    End Function

    Public Shared Function GetMultiplier(ByVal value As Integer) As Integer
        Dim multiplier As Integer = CInt(IIf(value / 2 = CInt(value / 2), 2, 1))
        Return multiplier
    End Function

End Class
