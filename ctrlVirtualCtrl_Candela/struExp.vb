''' <summary>
''' A number above 0 split as mantissa × 10^order, with the mantissa in [1, 10).
''' </summary>
Public Structure struExp
    Public mantissa As Double
    Public order As Integer

    Public Shared Function TransExp(ByVal tValue As Double) As struExp
        Dim tExp As New struExp
        tExp.order = CInt(Math.Floor(Math.Log10(tValue)))
        tExp.mantissa = tValue / 10 ^ tExp.order
        Return tExp
    End Function

    ''' <summary>
    ''' The mantissa cut down to tDigits significant digits, times 10^order: with one digit, 3.7
    ''' gives 3 and 0.45 gives 0.4.
    ''' </summary>
    Public Function GetCloestBeautifulValue_Small(ByVal tDigits As Integer) As Double
        Dim tScale As Double = 10 ^ (tDigits - 1)
        ' The allowance keeps a mantissa that division leaves just under a whole digit, such as
        ' 2.9999999999999996, from being cut down to the digit below.
        Return Math.Floor(Me.mantissa * tScale + 0.000000001) / tScale * 10 ^ Me.order
    End Function
End Structure
