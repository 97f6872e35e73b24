''' <summary>
''' A light source known by its intensity in every direction. θ is measured from the downward
''' axis and φ is the plane angle, both in radians.
''' </summary>
Public MustInherit Class vVirtualCandelaSrc
    ''' <summary>
    ''' Intensity in candela.
    ''' </summary>
    Public MustOverride Function GetIntensity_Rad(ByVal tThetaRad As Double, ByVal tPhiRad As Double) As Double

    ''' <summary>
    ''' Illuminance in lux on the horizontal plane tV metres below the source, where the ray at θ
    ''' meets it: I·cos³θ / V².
    ''' </summary>
    Public Function GetProjectedLux(ByVal tV As Double, ByVal tThetaRad As Double, ByVal tPhiRad As Double) As Double
        Return Me.GetIntensity_Rad(tThetaRad, tPhiRad) * Math.Cos(tThetaRad) ^ 3 / tV ^ 2
    End Function
End Class
