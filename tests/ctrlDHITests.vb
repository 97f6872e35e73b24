Imports System.Text.RegularExpressions
Imports ctrlVirtualCtrl_Candela

''' <summary>
''' Each test except the first and last reads a temporary IES file written by Sources and builds its
''' control through NewDHI at 600×400.
''' </summary>
Public Class ctrlDHITests
    <Fact>
    Public Sub Initialize_NamesTheAnalysisItsSizeInputsAndFailure()
        Dim tCtrl As New ctrlDHI.ctrlDHI
        tCtrl.Initialize()

        Assert.Equal("DHI Analysis", tCtrl.vCtrlName)
        Assert.Equal(New Size(600, 400), tCtrl.vMinimumSize)
        ' The enum has 12 members, so 12 distinct entries mean the list holds every input kind.
        Assert.Equal(12, tCtrl.vSupportInputType.Distinct().Count())
        Assert.Contains(TP_IN_OUT_Lib.enumInputFileType.Type.PhotometricWeb_C0, tCtrl.vSupportInputType)
        Assert.Equal("DHI Analysis can't analyze data whose center Lux value is 0.", tCtrl.vAnalysisFailMsg)
    End Sub

    <Theory>
    <InlineData(True, 32.77)>
    <InlineData(False, 37.47)>
    Public Sub Calculation_CosineLawSourceGivesItsHalfAngleAndFlux(ByVal tProjected As Boolean, ByVal tExpectedDeg As Double)
        ' The file has one plane with n = 1. Projected lux follows cos⁴θ, which halves at
        ' acos(0.5^(1/4)) ≈ 32.77°, while 37.47° is where cos³θ halves.
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource({0}, {1}), Sub(c) c._pIsProjectedLux = tProjected)

        Assert.False(tCtrl.vAnalysisFail)
        Assert.InRange(tCtrl._pResult_ThetaDeg_0, tExpectedDeg - 0.2, tExpectedDeg + 0.2)
        ' A file with one plane gives the same intensity at every φ, so the 270° plane must match
        ' the 0° one.
        Assert.InRange(tCtrl._pResult_ThetaDeg_270, tExpectedDeg - 0.2, tExpectedDeg + 0.2)
        ' ∫∫ I0·cosθ·sinθ dθ dφ over the lower half is π·I0.
        Assert.InRange(tCtrl._pTotalFlux, 1000 * Math.PI * 0.99, 1000 * Math.PI * 1.01)
    End Sub

    ''' <summary>
    ''' The planes a file gives serve the four planes of S_360: 0–90 and 0–180 mirrored, 0–360 as
    ''' they are (one plane all round is the cosine-law source's case).
    ''' </summary>
    <Theory>
    <InlineData(New Double() {0, 90}, New Double() {1, 2}, New Double() {1, 2, 1, 2})>
    <InlineData(New Double() {0, 90, 180}, New Double() {1, 2, 4}, New Double() {1, 2, 4, 2})>
    <InlineData(New Double() {0, 90, 180, 270, 360}, New Double() {1, 2, 4, 8, 1}, New Double() {1, 2, 4, 8})>
    Public Sub Calculation_EachPlaneGetsTheAngleOfItsOwnIntensity(ByVal tAngles_H() As Double, ByVal tExponents() As Double, ByVal tExpected() As Double)
        ' GetIntensity_Rad folds φ onto the file's planes. In a 0–90 file, 180° becomes 360−180 =
        ' 180 and then 180−180 = 0, and 270° becomes 90, giving {1, 2, 1, 2}. In a 0–180 file,
        ' 270° becomes 90.
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource(tAngles_H, tExponents))
        Dim tResults() As Double = {tCtrl._pResult_ThetaDeg_0, tCtrl._pResult_ThetaDeg_90, tCtrl._pResult_ThetaDeg_180, tCtrl._pResult_ThetaDeg_270}

        For i As Integer = 0 To 3
            ' The expectations use cos^(n+3), the projected law, so they hold only while the
            ' control's default is projected lux.
            Dim tDeg As Double = HalfAngleDeg(tExpected(i), 0.5)
            Assert.InRange(tResults(i), tDeg - 0.2, tDeg + 0.2)
        Next i
    End Sub

    <Fact>
    Public Sub Failure_NoIntensityOnTheAxisShowsTheMessageInsteadOfAChart()
        ' I = 1000·sinθ is 0 at θ = 0, so the lux on the axis is 0 and the analysis fails.
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(WriteIes({0}, Function(k, tV) 1000 * Math.Sin(tV * Math.PI / 180)))

        Assert.True(tCtrl.vAnalysisFail)
        ' DoDisplayRefresh clears a new bitmap to white and draws only the message in black, so
        ' nearly every pixel stays white.
        Assert.InRange(CountColor(tCtrl.vBitmap2Show, Color.White), 600 * 400 * 0.95, 600 * 400)
        Assert.NotEqual(0, CountColor(tCtrl.vBitmap2Show, Color.Black))
    End Sub

    <Theory>
    <InlineData(enumSymmetryType.Type.S_360, 4)>
    <InlineData(enumSymmetryType.Type.S_C180, 2)>
    <InlineData(enumSymmetryType.Type.S_Ax0, 1)>
    Public Sub Display_DrawsTheChartWithTheColoursOfTheSymmetrysPlanes(ByVal tSymmetry As enumSymmetryType.Type, ByVal tPlanes As Integer)
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource({0, 90, 180, 270, 360}, {1, 2, 4, 8, 1}), Sub(c) c._pSymmetryType = tSymmetry)
        ' The colours go in the order of the 0°, 90°, 180° and 270° planes; the i-th must appear
        ' exactly when i is below the symmetry's plane count.
        Dim tColors() As Color = {Color.Gold, Color.Red, Color.LightGreen, Color.RoyalBlue}

        ' NewDHI sets Size before vTPOutput exists, so OnResize only makes a bitmap of the client
        ' size.
        Assert.Equal(tCtrl.ClientSize, tCtrl.vBitmap2Show.Size)
        For i As Integer = 0 To 3
            Assert.Equal(i < tPlanes, CountColor(tCtrl.vBitmap2Show, tColors(i)) > 0)
        Next i
    End Sub

    ''' <summary>
    ''' A height-limited map, a narrow one whose contours leave the plot on its first row, and a
    ''' width-limited one of odd width: the plot keeps the map's proportions inside the bitmap, the
    ''' drawing runs to its end (the text is printed after it) and the centre line of the grid is
    ''' vertical.
    ''' </summary>
    <Theory>
    <InlineData(2, 10)>
    <InlineData(1, 3)>
    <InlineData(7, 3)>
    Public Sub Display_PlotKeepsTheMapProportionsAndAVerticalCentreLine(ByVal tWidth As Double, ByVal tHeight As Double)
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource({0}, {1}), Sub(c)
                                                                           c._pWidth_H_meter = tWidth
                                                                           c._pWidth_V_meter = tHeight
                                                                       End Sub)
        Dim tBmp As Bitmap = tCtrl.vBitmap2Show
        Dim tPlot As Rectangle = PlotBounds(tBmp)

        Assert.Equal(6, tCtrl.vText2Show.Count)
        Assert.True(New Rectangle(Point.Empty, tBmp.Size).Contains(tPlot))
        ' A map of 2 by 10 has a ratio of 0.2, so a plot ratio from 0.19 to 0.21 passes.
        Assert.InRange(tPlot.Width / tPlot.Height, tWidth / tHeight * 0.95, tWidth / tHeight * 1.05)

        ' For a plot 7 pixels wide, (7 − 1) \ 2 = 3 picks the middle column. For an even width it
        ' picks the left of the two middle columns.
        Dim tCentreX As Integer = tPlot.Left + (tPlot.Width - 1) \ 2
        Dim tGridPixels As Integer = Enumerable.Range(tPlot.Top, tPlot.Height).Count(Function(y) tBmp.GetPixel(tCentreX, y).ToArgb() = Color.DimGray.ToArgb())
        ' The column counts as a vertical centre line when at least 80% of the plot's rows are
        ' DimGray there, the grid pen's colour.
        Assert.InRange(tGridPixels, CInt(tPlot.Height * 0.8), tPlot.Height)
    End Sub

    ''' <summary>
    ''' The tables have one cell per pixel: a point at the far corner of the larger plot must find
    ''' its cell.
    ''' </summary>
    <Fact>
    Public Sub Display_ResizingRecalculatesAndRedrawsAtTheNewSize()
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource({0}, {1}))
        ' With vTPOutput set, the new size makes OnResize recalculate and redraw at 900×600
        ' without any further call.
        tCtrl.Size = New Size(900, 600)
        Dim tPlot As Rectangle = PlotBounds(tCtrl.vBitmap2Show)

        Assert.Equal(tCtrl.ClientSize, tCtrl.vBitmap2Show.Size)
        Assert.InRange(tPlot.Width, 800, 900)
        ' Rectangle.Right and Bottom lie one past the plot, so this point is two pixels in from
        ' its last column and row.
        MoveMouse(tCtrl, tPlot.Right - 3, tPlot.Bottom - 3)
        Assert.Matches("^θ:[\d.]+° \(0°,[\d.]+Lux\)", tCtrl.vMouseMoveString)
    End Sub

    <Fact>
    Public Sub Display_TargetLuxAboveTheOnAxisValueStillDrawsTheWholeChart()
        ' The second target lies above the on-axis value, yet the chart must still draw the 0°
        ' plane in Gold and print all six lines.
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource({0}, {1}), Sub(c) c._pTargetLux = "50,1000000")

        Assert.Equal(6, tCtrl.vText2Show.Count)
        Assert.NotEqual(0, CountColor(tCtrl.vBitmap2Show, Color.Gold))
    End Sub

    <Fact>
    Public Sub TextResult_TitleTimeAndTheFourAnglesInTwoDecimals()
        Dim tText As List(Of String) = NewDHI(CosineSource({0}, {1})).vText2Show

        Assert.Equal(6, tText.Count)
        Assert.Equal("Direct Horizontal Illuminance", tText(0))
        Assert.StartsWith("Data generated at ", tText(1))
        Dim tPlanes() As String = {"0", "90", "180", "270"}
        For i As Integer = 0 To 3
            ' From index 2 on, the lines must read Φ(plane°) with exactly two decimals, in plane
            ' order 0, 90, 180, 270.
            Dim tMatch As Match = Regex.Match(tText(i + 2), "^Φ\(" & tPlanes(i) & "°\) = (\d+\.\d\d)°$")
            Assert.True(tMatch.Success, tText(i + 2))
            Assert.InRange(Double.Parse(tMatch.Groups(1).Value, Globalization.CultureInfo.InvariantCulture), 32.75, 32.77)
        Next i
    End Sub

    ''' <summary>
    ''' With I0·cos^n θ and n = 1, 2, 4, 8 in the 0°, 90°, 180° and 270° planes, the readout off
    ''' the axis falls from plane to plane in that order.
    ''' </summary>
    <Fact>
    Public Sub MouseReadout_GivesThetaAndTheLuxOfEachPlaneInsideThePlotOnly()
        Dim tCtrl As ctrlDHI.ctrlDHI = NewDHI(CosineSource({0, 90, 180, 270, 360}, {1, 2, 4, 8, 1}))
        Dim tPlot As Rectangle = PlotBounds(tCtrl.vBitmap2Show)

        MoveMouse(tCtrl, tPlot.Left + tPlot.Width \ 3, tPlot.Top + tPlot.Height \ 2)
        Dim tMatch As Match = Regex.Match(tCtrl.vMouseMoveString, "^θ:(\d+\.\d)° \(0°,([\d.]+)Lux\) \(90°,([\d.]+)Lux\) \(180°,([\d.]+)Lux\) \(270°,([\d.]+)Lux\)$")
        Assert.True(tMatch.Success, tCtrl.vMouseMoveString)
        Dim tLux() As Double = Enumerable.Range(2, 4).Select(Function(i) Double.Parse(tMatch.Groups(i).Value, Globalization.CultureInfo.InvariantCulture)).ToArray()
        ' At θ = 30°, cos^(n+3)θ is about 0.56, 0.49, 0.37 and 0.21 for n = 1, 2, 4 and 8.
        Assert.True(tLux(0) > tLux(1) AndAlso tLux(1) > tLux(2) AndAlso tLux(2) > tLux(3), tCtrl.vMouseMoveString)

        ' Two pixels left of the grey fill, the readout must be cleared rather than keep its last
        ' value.
        MoveMouse(tCtrl, tPlot.Left - 2, tPlot.Top + 5)
        Assert.Equal("", tCtrl.vMouseMoveString)
    End Sub

    <Fact>
    Public Sub Settings_TargetLuxReadsBackAndRefusesTextThatIsNoListOfNumbers()
        ' The setter takes a comma-separated list of numbers, and the getter gives back the same
        ' text.
        Dim tCtrl As New ctrlDHI.ctrlDHI With {._pTargetLux = "1,10,50.5"}
        Assert.Equal("1,10,50.5", tCtrl._pTargetLux)

        ' Assert.Throws demands the exact type, so a FormatException or any other subclass would
        ' fail this test.
        Dim tError As Exception = Assert.Throws(Of Exception)(Sub() tCtrl._pTargetLux = "1,ten")
        Assert.Equal("Incorrect Value Input", tError.Message)
    End Sub
End Class
