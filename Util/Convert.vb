''' <summary>
''' Number and text conversions that do not depend on the machine's culture.
''' </summary>
Public Class Convert
    Public Shared Function _CStr(ByVal tValue As Double) As String
        Return tValue.ToString(CultureInfo.InvariantCulture)
    End Function
    ''' <summary>
    ''' The value with that many decimals, for example 32.7634 with 2 gives "32.76".
    ''' </summary>
    Public Shared Function _CStr(ByVal tValue As Double, ByVal tDigits As Integer) As String
        Return tValue.ToString("F" & tDigits, CultureInfo.InvariantCulture)
    End Function
    ''' <summary>
    ''' Throws a FormatException on text that is no number.
    ''' </summary>
    Public Shared Function _CDbl(ByVal tText As String) As Double
        Return Double.Parse(tText, NumberStyles.Float, CultureInfo.InvariantCulture)
    End Function
End Class
