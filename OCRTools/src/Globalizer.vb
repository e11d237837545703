Imports System.Globalization
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Public Class Globalizer

    'The globalizer class and function helps us to correctly convert
    'decimal values to double (avoiding misinterpreted regional conversion
    'of double values). For instance in French the number 1.5 in English means
    'an Integer value between 1 and 2, being a non .Parse-able value of a double.

    'This support helps us to avoid misinterpreted double to integer cast of values
    'and thus avoid critical Application flow errors.
    Public Function ConvertToDouble(ByVal pValue As Object) As Double
        If pValue Is Nothing Then Throw New ArgumentNullException(Tags.Bitmap.OCR_error15)
        ' With the invariant culture, "1.5" always means one and a half. A comma-decimal
        ' string such as "1,5" is not read as a fraction. Null throws ArgumentNullException.
        Return System.Convert.ToDouble(pValue, CultureInfo.InvariantCulture)
    End Function

    'This function helps built the support for convertion of double values
    'into their closest Integer values thus avoiding trunk error of
    'TrueType fonts sizes (usually Integer values) and double typed Bitmap font
    'sizes. (This function helps for Bold, Italic and Underline font attributes
    'for instance)
    Public Function IntegerDivideRound(ByVal pValue1 As Object, ByVal pValue2 As Object) As Integer
        If pValue1 Is Nothing Then Throw New ArgumentNullException(Tags.Bitmap.OCR_error16)
        If pValue2 Is Nothing Then Throw New ArgumentNullException(Tags.Bitmap.OCR_error17)

        ' DirectCast demands boxed Integers; any other boxed type throws InvalidCastException.
        Dim lValue1 As Double = ConvertToDouble(DirectCast(pValue1, Integer))
        Dim lValue2 As Double = ConvertToDouble(DirectCast(pValue2, Integer))
        Dim lPretValue As Double = lValue1 / lValue2
        ' CInt rounds half to even: 7/2 = 3.5 gives 4, 5/2 = 2.5 gives 2. A zero divisor
        ' yields Infinity, and CInt throws OverflowException.
        Dim lValue As Integer = CInt(lPretValue)

        Return lValue
    End Function

End Class
