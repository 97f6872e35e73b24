''' <summary>
''' The photometry of a light source, read from an IES LM-63 file of type C with TILT=NONE.
''' </summary>
Public Class cTPOutput
    Inherits vVirtualCandelaSrc

    ''' <summary>
    ''' Angles in degrees: vertical from the downward axis, horizontal for the planes.
    ''' </summary>
    Private mAngle_V() As Double
    Private mAngle_H() As Double
    ''' <summary>
    ''' One array of candela values along mAngle_V for each plane of mAngle_H.
    ''' </summary>
    Private mCandela()() As Double

    Private mTotalFlux As Double

    Public Sub New(ByVal tFile As String)
        Dim tLines() As String = IO.File.ReadAllLines(tFile)
        Dim tTiltLine As Integer = Array.FindIndex(tLines, Function(tLine) tLine.Trim.StartsWith("TILT=", StringComparison.OrdinalIgnoreCase))

        ' The numbers after the TILT line, separated by blanks or commas over any number of lines.
        Dim tNum As New List(Of Double)
        For i As Integer = tTiltLine + 1 To UBound(tLines)
            For Each tStr As String In tLines(i).Split(New Char() {" "c, ","c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                tNum.Add(Util.Convert._CDbl(tStr))
            Next
        Next i

        ' The first ten numbers are the lamp count, lumens per lamp, candela multiplier, the
        ' vertical and horizontal angle counts, the photometric type, the units and the three
        ' dimensions; then come the ballast factor, a spare value and the input watts.
        Dim tMultiplier As Double = tNum(2) * tNum(10)
        Dim tID As Integer = 13

        ReDim Me.mAngle_V(CInt(tNum(3)) - 1)
        ReDim Me.mAngle_H(CInt(tNum(4)) - 1)
        ReDim Me.mCandela(UBound(Me.mAngle_H))

        For i As Integer = 0 To UBound(Me.mAngle_V)
            Me.mAngle_V(i) = tNum(tID)
            tID += 1
        Next i
        For i As Integer = 0 To UBound(Me.mAngle_H)
            Me.mAngle_H(i) = tNum(tID)
            tID += 1
        Next i
        For k As Integer = 0 To UBound(Me.mAngle_H)
            ReDim Me.mCandela(k)(UBound(Me.mAngle_V))
            For i As Integer = 0 To UBound(Me.mAngle_V)
                Me.mCandela(k)(i) = tNum(tID) * tMultiplier
                tID += 1
            Next i
        Next k

        ' Each plane is integrated over θ by trapezoids of I·sinθ; the planes are then averaged
        ' over the φ range the file gives, and that average is taken all round the axis.
        Dim tPlaneFlux(UBound(Me.mAngle_H)) As Double
        For k As Integer = 0 To UBound(Me.mAngle_H)
            For i As Integer = 0 To UBound(Me.mAngle_V) - 1
                Dim tTheta1 As Double = Me.mAngle_V(i) * Math.PI / 180
                Dim tTheta2 As Double = Me.mAngle_V(i + 1) * Math.PI / 180
                tPlaneFlux(k) += (Me.mCandela(k)(i) * Math.Sin(tTheta1) + Me.mCandela(k)(i + 1) * Math.Sin(tTheta2)) / 2 * (tTheta2 - tTheta1)
            Next i
        Next k

        If UBound(Me.mAngle_H) = 0 Then
            Me.mTotalFlux = 2 * Math.PI * tPlaneFlux(0)
        Else
            Dim tSum As Double = 0
            For k As Integer = 0 To UBound(Me.mAngle_H) - 1
                tSum += (tPlaneFlux(k) + tPlaneFlux(k + 1)) / 2 * (Me.mAngle_H(k + 1) - Me.mAngle_H(k))
            Next k
            Me.mTotalFlux = 2 * Math.PI * tSum / (Me.mAngle_H(UBound(Me.mAngle_H)) - Me.mAngle_H(0))
        End If
    End Sub

    ''' <summary>
    ''' Luminous flux in lumens.
    ''' </summary>
    Public ReadOnly Property TotalFlux() As Double
        Get
            Return Me.mTotalFlux
        End Get
    End Property

    Public Function GenCandelaSrc() As vVirtualCandelaSrc
        Return Me
    End Function

    ''' <summary>
    ''' Interpolates the table linearly in θ and then in φ; 0 outside the file's vertical angles.
    ''' </summary>
    Public Overrides Function GetIntensity_Rad(ByVal tThetaRad As Double, ByVal tPhiRad As Double) As Double
        Dim tThetaDeg As Double = tThetaRad * 180 / Math.PI
        If tThetaDeg < Me.mAngle_V(0) OrElse tThetaDeg > Me.mAngle_V(UBound(Me.mAngle_V)) Then Return 0

        If UBound(Me.mAngle_H) = 0 Then Return Me.GetPlaneIntensity(0, tThetaDeg)

        ' Folds φ onto the planes the file gives: a 0–180 file mirrors about the 0–180 plane, and
        ' a 0–90 file also about the 90–270 plane.
        Dim tLastH As Double = Me.mAngle_H(UBound(Me.mAngle_H))
        Dim tPhiDeg As Double = (tPhiRad * 180 / Math.PI) Mod 360
        If tPhiDeg < 0 Then tPhiDeg += 360
        If tLastH <= 180 AndAlso tPhiDeg > 180 Then tPhiDeg = 360 - tPhiDeg
        If tLastH <= 90 AndAlso tPhiDeg > 90 Then tPhiDeg = 180 - tPhiDeg

        Dim k As Integer = 0
        Do While k < UBound(Me.mAngle_H) - 1 AndAlso Me.mAngle_H(k + 1) < tPhiDeg
            k += 1
        Loop

        Return MathLib.cFitting.Interpolation(New Double() {Me.mAngle_H(k), Me.mAngle_H(k + 1)}, _
                                              New Double() {Me.GetPlaneIntensity(k, tThetaDeg), Me.GetPlaneIntensity(k + 1, tThetaDeg)}, tPhiDeg)
    End Function
    Private Function GetPlaneIntensity(ByVal tPlaneID As Integer, ByVal tThetaDeg As Double) As Double
        Return MathLib.cFitting.Interpolation(Me.mAngle_V, Me.mCandela(tPlaneID), tThetaDeg)
    End Function
End Class
