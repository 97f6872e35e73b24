' Computes and draws a chart of illuminance against width and depth below a light source.
' Calculation_Run gets a candela source. Calculate_DHI then lays out the plot and fills one lux
' table per azimuth that the symmetry type selects. AnalyzeLuxTable reduces those tables to ratio
' angles and iso-lux contours. DisplayRefresh_Run later redraws from this stored state, so
' calculation must run before drawing; DrawBgBmp paints the layers in a fixed order and converts
' metres to pixels through ConvertHV2Point. Table cells line up with plot pixels one to one, which
' RefreshMouseMoveString relies on to read lux under the cursor.
Imports System.Drawing
Imports ctrlVirtualCtrl_Candela

Public Class ctrlDHI


    ''' <summary>
    ''' Lux tables for φ = 0°, 90°, 180° and 270°, filled by GenLuxTable. The first index is the
    ''' column counted outward from the centre, the second is the depth row, and both step by the
    ''' metre width of one plot pixel. Only the tables the symmetry type needs are reallocated.
    ''' </summary>
    Private mDataArray_DHI_Phi_0(,) As Double
    Private mDataArray_DHI_Phi_90(,) As Double
    Private mDataArray_DHI_Phi_180(,) As Double
    Private mDataArray_DHI_Phi_270(,) As Double

    ''' <summary>
    ''' One contour per entry of mTargetLux, in that order, each a list of (horizontal, depth)
    ''' points in metres on the positive side; a list can be empty.
    ''' </summary>
    Private mLuxPath_Phi_0 As List(Of List(Of PointF))
    Private mLuxPath_Phi_90 As List(Of List(Of PointF))
    Private mLuxPath_Phi_180 As List(Of List(Of PointF))
    Private mLuxPath_Phi_270 As List(Of List(Of PointF))

    ''' <summary>
    ''' Metre positions of table columns and rows: mAxis_H runs from the centre out to half of
    ''' mWidth_H_meter, and mAxis_V runs from 0 down the plot height.
    ''' </summary>
    Private mAxis_H() As Double
    Private mAxis_V() As Double

    ''' <summary>
    ''' Radians at which lux at 1 m depth falls to mTargetRatio of the on-axis value. Only
    ''' AnalyzeLuxTable sets them, so they keep earlier values when the analysis fails or an azimuth
    ''' is unused.
    ''' </summary>
    Private mResult_ThetaRad_0 As Double
    Private mResult_ThetaRad_90 As Double
    Private mResult_ThetaRad_180 As Double
    Private mResult_ThetaRad_270 As Double

    Private mTotalFlux As Double

    ''' <summary>
    ''' Total plotted width across both sides, and plotted depth, in metres. Their ratio fixes the
    ''' plot aspect, e.g. 6 by 3 gives a plot twice as wide as deep; changes apply at the next
    ''' calculation.
    ''' </summary>
    Private mWidth_H_meter As Double = 6
    Private mWidth_V_meter As Double = 3

    ''' <summary>
    ''' Selects GetProjectedLux over intensity divided by squared distance, both for the tables and
    ''' for the ratio angles.
    ''' </summary>
    Private mIsProjectedLux As Boolean = True

    Private mSymmetryType As ctrlVirtualCtrl_Candela.enumSymmetryType.Type = ctrlVirtualCtrl_Candela.enumSymmetryType.Type.S_360
    Private mTargetRatio As Double = 0.5
    ''' <summary>
    ''' Contour levels in lux. The order here sets the order of the mLuxPath lists, while the labels
    ''' show a sorted copy.
    ''' </summary>
    Private mTargetLux() As Double = New Double() {1, 10, 50, 100, 200}

    Private mColor_Phi_0 As Color = Color.Gold
    Private mColor_Phi_90 As Color = Color.Red
    Private mColor_Phi_180 As Color = Color.LightGreen
    Private mColor_Phi_270 As Color = Color.RoyalBlue

    ''' <summary>
    ''' Set by GetDrawingElementSizeShift: the canvas is the plot plus the border, header and bottom
    ''' bands, and the shifts are pixel offsets within vBitmap2Show.
    ''' </summary>
    Private mMainPicCanvasSize As Size
    Private mMainPicCanvasShift As Point
    Private mMainPicBmpSize As Size
    Private mMainPicBmpShift As Point

    ''' <summary>
    ''' Band sizes counted in vDrawingUnite cells: the left and right widths multiply its Width, the
    ''' header and bottom heights its Height.
    ''' </summary>
    Private mLeftBorderWidth As Integer = 1
    Private mRightBorderWidth As Integer = 4
    Private mHeaderHeight As Integer = 2
    Private mBottomHeight As Integer = 3

    ''' <summary>
    ''' Returns the pixels a tick list needs, so DrawChart_GenTick can widen the step until the
    ''' ticks fit.
    ''' </summary>
    Private Delegate Function dGetDoubleStringListSizeFun(ByVal tDoubleStringList As Generic.List(Of Double)) As Double


    ''' <summary>
    ''' Each angle property converts its stored radian result to degrees with Rad2Deg.
    ''' </summary>
    Public ReadOnly Property _pResult_ThetaDeg_0() As Double
        Get
            Return Rad2Deg(Me.mResult_ThetaRad_0)
        End Get
    End Property
    Public ReadOnly Property _pResult_ThetaDeg_90() As Double
        Get
            Return Rad2Deg(Me.mResult_ThetaRad_90)
        End Get
    End Property
    Public ReadOnly Property _pResult_ThetaDeg_180() As Double
        Get
            Return Rad2Deg(Me.mResult_ThetaRad_180)
        End Get
    End Property
    Public ReadOnly Property _pResult_ThetaDeg_270() As Double
        Get
            Return Rad2Deg(Me.mResult_ThetaRad_270)
        End Get
    End Property

    Public ReadOnly Property _pTotalFlux() As Double
        Get
            Return Me.mTotalFlux
        End Get
    End Property
    Public Property _pWidth_H_meter() As Double
        Get
            Return Me.mWidth_H_meter
        End Get
        Set(ByVal value As Double)
            Me.mWidth_H_meter = value
        End Set
    End Property
    Public Property _pWidth_V_meter() As Double
        Get
            Return Me.mWidth_V_meter
        End Get
        Set(ByVal value As Double)
            Me.mWidth_V_meter = value
        End Set
    End Property
    Public Property _pIsProjectedLux() As Boolean
        Get
            Return Me.mIsProjectedLux
        End Get
        Set(ByVal value As Boolean)
            Me.mIsProjectedLux = value
        End Set
    End Property
    Public Property _pSymmetryType() As ctrlVirtualCtrl_Candela.enumSymmetryType.Type
        Get
            Return Me.mSymmetryType
        End Get
        Set(ByVal value As ctrlVirtualCtrl_Candela.enumSymmetryType.Type)
            Me.mSymmetryType = value
        End Set
    End Property
    Public Property _pTargetRatio() As Double
        Get
            Return Me.mTargetRatio
        End Get
        Set(ByVal value As Double)
            Me.mTargetRatio = value
        End Set
    End Property
    ''' <summary>
    ''' Joins the values with commas, one entry per value and no trailing comma.
    ''' </summary>
    Public Property _pTargetLux() As String
        Get
            Dim tResult As String = ""

            For i As Integer = 0 To UBound(Me.mTargetLux)
                tResult = tResult & Util.Convert._CStr(Me.mTargetLux(i))
                If i < UBound(Me.mTargetLux) Then tResult = tResult & ","
            Next i

            Return tResult
        End Get
        Set(ByVal value As String)
            Try
                Dim tStr() As String = value.Split(","c)
                ' Split on an empty string yields one empty element, so it is swapped for an empty
                ' array; setting "" therefore clears every contour level.
                If value = "" Then tStr = New String() {}
                Dim tTargetLux(UBound(tStr)) As Double

                For i As Integer = 0 To UBound(tStr)
                    tTargetLux(i) = Util.Convert._CDbl(tStr(i))
                Next i
                ' Assigned only after every entry converts, so one bad entry leaves the old list
                ' in place and surfaces as a generic exception.
                Me.mTargetLux = tTargetLux
            Catch ex As Exception
                Throw New Exception("Incorrect Value Input")
            End Try
        End Set
    End Property
    Public Property _pColor_Phi_0() As Color
        Get
            Return Me.mColor_Phi_0
        End Get
        Set(ByVal value As Color)
            Me.mColor_Phi_0 = value
        End Set
    End Property
    Public Property _pColor_Phi_90() As Color
        Get
            Return Me.mColor_Phi_90
        End Get
        Set(ByVal value As Color)
            Me.mColor_Phi_90 = value
        End Set
    End Property
    Public Property _pColor_Phi_180() As Color
        Get
            Return Me.mColor_Phi_180
        End Get
        Set(ByVal value As Color)
            Me.mColor_Phi_180 = value
        End Set
    End Property
    Public Property _pColor_Phi_270() As Color
        Get
            Return Me.mColor_Phi_270
        End Get
        Set(ByVal value As Color)
            Me.mColor_Phi_270 = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the caller's bitmap with a new one the size of the client area. Order matters:
    ''' layout first, then the path layer over the grey plot, then the ticks, whose lists the grid
    ''' and value labels both need, and the border last so it sits on top.
    ''' </summary>
    Private Sub DrawBgBmp(ByRef tBMP As Bitmap)
        tBMP = New Bitmap(Me.ClientSize.Width, Me.ClientSize.Height)

        Dim tG As Graphics = Graphics.FromImage(tBMP)
        tG.Clear(Color.White)

        ' Recomputes the layout from the current vBitmap2Show size, so drawing follows any resize
        ' since the last calculation.
        Me.GetDrawingElementSizeShift()

        Dim tTickList_H As Generic.List(Of Double) = Nothing
        Dim tTickList_V As Generic.List(Of Double) = Nothing

        ' The grey fills the whole plot; triangles painted later lighten the area inside the
        ' angles.
        Dim tBgBrush As New SolidBrush(Color.FromArgb(150, 150, 150))
        tG.FillRectangle(tBgBrush, Me.mMainPicBmpShift.X, Me.mMainPicBmpShift.Y, Me.mMainPicBmpSize.Width, Me.mMainPicBmpSize.Height)

        '' Draw Triangle and Line
        Me.DrawChart_Path(tG)

        ' Horizontal ticks cover one side only, half the width in metres against half the plot
        ' pixels, because DrawChart_Grid mirrors them about the centre.
        Me.DrawChart_GenTick(tG, tTickList_H, Me.mWidth_H_meter / 2, Me.mMainPicBmpSize.Width / 2, AddressOf Me.GetHorizontalTickListWidth)
        Me.DrawChart_GenTick(tG, tTickList_V, Me.mWidth_V_meter, Me.mMainPicBmpSize.Height, AddressOf Me.GetVerticalTickListHeight)

        '' Draw Grid
        Me.DrawChart_Grid(tG, tTickList_H, tTickList_V)

        '' Draw Label
        Me.DrawChart_Label(tG)

        '' Draw DHI value
        Me.DrawChart_ValueLabel(tG, tTickList_V)

        '' Draw Border
        Me.DrawChart_Border(tG)

        tBgBrush.Dispose()
        tG.Dispose()
    End Sub
    ''' <summary>
    ''' Fits the plot into the bitmap while keeping the mWidth_H_meter:mWidth_V_meter ratio.
    ''' Example: with a 600×400 bitmap, a 10×15 unit and default bands and widths, the width is
    ''' 600−10·5=550 and the height 550/6·3=275. Since 275+15·5=350 fits within 400, the canvas is
    ''' 600×350, centred at Y=25, and the plot starts at (10, 55).
    ''' </summary>
    Private Sub GetDrawingElementSizeShift()
        Dim tWidth As Integer = Me.vBitmap2Show.Width - Me.vDrawingUnite.Width * (Me.mLeftBorderWidth + Me.mRightBorderWidth)

        Dim tHeight As Integer = CInt(tWidth / Me.mWidth_H_meter * Me.mWidth_V_meter)

        If tHeight + Me.vDrawingUnite.Height * (Me.mHeaderHeight + Me.mBottomHeight) <= Me.vBitmap2Show.Height Then
            '' Width fit width of main picture
            Me.mMainPicCanvasSize.Width = Me.vBitmap2Show.Width
            Me.mMainPicCanvasSize.Height = tHeight + Me.vDrawingUnite.Height * (Me.mHeaderHeight + Me.mBottomHeight)

            Me.mMainPicBmpSize = New Size(tWidth, tHeight)
        Else
            ' When the plot would be too tall, the height is fixed to the bitmap instead and the
            ' width derived from it by the same ratio.
            tHeight = Me.vBitmap2Show.Height - Me.vDrawingUnite.Height * (Me.mHeaderHeight + Me.mBottomHeight)
            tWidth = CInt(tHeight / Me.mWidth_V_meter * Me.mWidth_H_meter)

            '' Height fit height of main picture
            Me.mMainPicCanvasSize.Height = Me.vBitmap2Show.Height
            Me.mMainPicCanvasSize.Width = tWidth + Me.vDrawingUnite.Width * (Me.mLeftBorderWidth + Me.mRightBorderWidth)

            Me.mMainPicBmpSize = New Size(tWidth, tHeight)
        End If

        Me.mMainPicCanvasShift.X = CInt((Me.vBitmap2Show.Width - Me.mMainPicCanvasSize.Width) / 2)
        Me.mMainPicCanvasShift.Y = CInt((Me.vBitmap2Show.Height - Me.mMainPicCanvasSize.Height) / 2)
        Me.mMainPicBmpShift.X = Me.mMainPicCanvasShift.X + Me.mLeftBorderWidth * Me.vDrawingUnite.Width
        Me.mMainPicBmpShift.Y = Me.mMainPicCanvasShift.Y + Me.mHeaderHeight * Me.vDrawingUnite.Height

        ' Forces an odd width so that (Width − 1) / 2 is a whole centre column; in the example 550
        ' becomes 551 with centre 275. This runs after the shifts, so the extra pixel extends to
        ' the right.
        If Me.mMainPicBmpSize.Width Mod 2 = 0 Then Me.mMainPicBmpSize.Width += 1
    End Sub
    Private Sub DrawChart_Path(ByVal tGraphic As Graphics)
        '' Init Values
        Dim tValueColor() As Color = New Color() {Color.FromArgb(200, 200, 200), _
                                                  Color.FromArgb(220, 220, 220), _
                                                  Color.FromArgb(240, 240, 240), _
                                                  Color.FromArgb(255, 255, 255)}

        '' Draw Triangle
        Dim tUsedRadList As New List(Of Double)
        ' A symmetry type other than these three adds nothing, so no triangles, lines or paths are
        ' drawn.
        Select Case Me.mSymmetryType
            Case ctrlVirtualCtrl_Candela.enumSymmetryType.Type.S_360
                tUsedRadList.Add(Me.mResult_ThetaRad_0)
                tUsedRadList.Add(Me.mResult_ThetaRad_90)
                tUsedRadList.Add(Me.mResult_ThetaRad_180)
                tUsedRadList.Add(Me.mResult_ThetaRad_270)
            Case ctrlVirtualCtrl_Candela.enumSymmetryType.Type.S_C180
                tUsedRadList.Add(Me.mResult_ThetaRad_0)
                tUsedRadList.Add(Me.mResult_ThetaRad_90)
            Case ctrlVirtualCtrl_Candela.enumSymmetryType.Type.S_Ax0
                tUsedRadList.Add(Me.mResult_ThetaRad_0)
        End Select

        ' Descending order draws the widest triangle first, with narrower ones on top. Colours
        ' come from the end of tValueColor at index i + (4 − count): with angles 0.6 and 0.4 rad,
        ' the wider gets (240,240,240) and the narrower white, and a single angle gets white.
        tUsedRadList.Sort()
        tUsedRadList.Reverse()

        For i As Integer = 0 To tUsedRadList.Count - 1
            Me.DrawTiltDegTriangle(tGraphic, tUsedRadList(i), tValueColor(i + (tValueColor.Length - tUsedRadList.Count)))
        Next i

        '' Draw Line
        Select Case Me.mSymmetryType
            Case ctrlVirtualCtrl_Candela.enumSymmetryType.Type.S_360
                Me.DrawTiltDegLine(tGraphic, Me.mResult_ThetaRad_0, Me.mColor_Phi_0)
                Me.DrawTiltDegLine(tGraphic, Me.mResult_ThetaRad_90, Me.mColor_Phi_90)
                Me.DrawTiltDegLine(tGraphic, Me.mResult_ThetaRad_180, Me.mColor_Phi_180)
                Me.DrawTiltDegLine(tGraphic, Me.mResult_ThetaRad_270, Me.mColor_Phi_270)
            Case ctrlVirtualCtrl_Candela.enumSymmetryType.Type.S_C180
                Me.DrawTiltDegLine(tGraphic, Me.mResult_ThetaRad_0, Me.mColor_Phi_0)
                Me.DrawTiltDegLine(tGraphic, Me.mResult_ThetaRad_90, Me.mColor_Phi_90)
            Case ctrlVirtualCtrl_Candela.enumSymmetryType.Type.S_Ax0
                Me.DrawTiltDegLine(tGraphic, Me.mResult_ThetaRad_0, Me.mColor_Phi_0)
        End Select

        '' Draw Path
        Select Case Me.mSymmetryType
            Case ctrlVirtualCtrl_Candela.enumSymmetryType.Type.S_360
                Me.DrawPath(tGraphic, Me.mLuxPath_Phi_0, Me.mColor_Phi_0)
                Me.DrawPath(tGraphic, Me.mLuxPath_Phi_90, Me.mColor_Phi_90)
                Me.DrawPath(tGraphic, Me.mLuxPath_Phi_180, Me.mColor_Phi_180)
                Me.DrawPath(tGraphic, Me.mLuxPath_Phi_270, Me.mColor_Phi_270)
            Case ctrlVirtualCtrl_Candela.enumSymmetryType.Type.S_C180
                Me.DrawPath(tGraphic, Me.mLuxPath_Phi_0, Me.mColor_Phi_0)
                Me.DrawPath(tGraphic, Me.mLuxPath_Phi_90, Me.mColor_Phi_90)
            Case ctrlVirtualCtrl_Candela.enumSymmetryType.Type.S_Ax0
                Me.DrawPath(tGraphic, Me.mLuxPath_Phi_0, Me.mColor_Phi_0)
        End Select
    End Sub
    ''' <summary>
    ''' Draws a result angle from the top-centre source point toward the lower left, at a horizontal
    ''' offset of −V·tan θ. The end point sits at twice the deepest row so the line always reaches a
    ''' plot edge, where the clip cuts it; the previous clip is then restored.
    ''' </summary>
    Private Sub DrawTiltDegLine(ByVal tGraphic As Graphics, ByVal tRad As Double, ByVal tColor As Color)
        Dim tOldClip As Region = tGraphic.Clip
        tGraphic.Clip = New Region(New Rectangle(Me.mMainPicBmpShift, Me.mMainPicBmpSize))

        ' Top centre of the plot is the source position, where every line, triangle and contour
        ' begins.
        Dim tPt1 As New Point(CInt((Me.mMainPicBmpSize.Width - 1) / 2), 0)
        tPt1 = tPt1 + Me.mMainPicBmpShift

        Dim tTargetV As Double = Me.mAxis_V(UBound(Me.mAxis_V)) * 2
        Dim tPt2 As Point = Me.ConvertHV2Point(-1 * tTargetV * Math.Tan(tRad), tTargetV)

        Dim tPen As New Pen(tColor)
        tPen.Width = 2.0!
        tGraphic.DrawLine(tPen, tPt2, tPt1)

        tGraphic.Clip = tOldClip
    End Sub
    ''' <summary>
    ''' Fills the wedge between the vertical centre line and the angle down to the deepest row,
    ''' using three points: top centre, bottom centre, and the point −V·tan θ left of centre.
    ''' </summary>
    Private Sub DrawTiltDegTriangle(ByVal tGraphic As Graphics, ByVal tRad As Double, ByVal tColor As Color)
        Dim tOldClip As Region = tGraphic.Clip
        tGraphic.Clip = New Region(New Rectangle(Me.mMainPicBmpShift, Me.mMainPicBmpSize))

        Dim tPtList As New List(Of Point)
        Dim tPt As New Point(CInt((Me.mMainPicBmpSize.Width - 1) / 2), 0)
        tPt = tPt + Me.mMainPicBmpShift
        tPtList.Add(tPt)

        tPt = New Point(CInt((Me.mMainPicBmpSize.Width - 1) / 2), Me.mMainPicBmpSize.Height)
        tPt = tPt + Me.mMainPicBmpShift
        tPtList.Add(tPt)

        tPt = Me.ConvertHV2Point(-1 * (Me.mAxis_V(UBound(Me.mAxis_V))) * Math.Tan(tRad), (Me.mAxis_V(UBound(Me.mAxis_V))))
        tPtList.Add(tPt)

        Dim tBrush As New SolidBrush(tColor)
        tGraphic.FillPolygon(tBrush, tPtList.ToArray)

        tGraphic.Clip = tOldClip
    End Sub
    ''' <summary>
    ''' Turns each contour into a polyline that starts at the source point and runs through its
    ''' metre points converted to pixels, on the right-hand side of the centre.
    ''' </summary>
    Private Sub DrawPath(ByVal tGraphic As Graphics, ByVal tPathHList As List(Of List(Of PointF)), ByVal tColor As Color)
        Dim tOldClip As Region = tGraphic.Clip
        tGraphic.Clip = New Region(New Rectangle(Me.mMainPicBmpShift, Me.mMainPicBmpSize))

        Dim tPt1 As New Point(CInt((Me.mMainPicBmpSize.Width - 1) / 2), 0)
        tPt1 = tPt1 + Me.mMainPicBmpShift

        Dim tPen As New Pen(tColor)
        tPen.Width = 1.0!
        For i As Integer = 0 To tPathHList.Count - 1
            Dim tPtList As New List(Of Point)
            tPtList.Add(tPt1)

            For j As Integer = 0 To tPathHList(i).Count - 1
                tPtList.Add(Me.ConvertHV2Point(tPathHList(i)(j).X, tPathHList(i)(j).Y))
            Next j

            ' A contour that leaves the plot on its first row has no point of its own to draw.
            If tPtList.Count > 1 Then tGraphic.DrawLines(tPen, tPtList.ToArray)
        Next i

        tGraphic.Clip = tOldClip
    End Sub

    ''' <summary>
    ''' Builds ticks from a start value that struExp derives from tMaxValue down to 0. The step goes
    ''' through 1, 2, 4, 5 and then 10 times 10^order until tGetSizeFun reports a fit within
    ''' tMaxSize or the largest step is reached. The list returns ascending through tTickValue; e.g.
    ''' start 3 with order 0 and step 1 gives 0,1,2,3.
    ''' </summary>
    Private Sub DrawChart_GenTick(ByRef tGraphic As Graphics, ByRef tTickValue As Generic.List(Of Double), ByVal tMaxValue As Double, ByVal tMaxSize As Double, ByVal tGetSizeFun As dGetDoubleStringListSizeFun)
        Dim tExp As ctrlVirtualCtrl_Candela.struExp = ctrlVirtualCtrl_Candela.struExp.TransExp(tMaxValue)
        Dim tTickStepArray() As Double = New Double() {1, 2, 4, 5, 10}
        Dim tTickStepID As Integer = 0

        Dim tCalcTick As Double = tExp.GetCloestBeautifulValue_Small(1)

        Do While True
            tTickValue = New Generic.List(Of Double)
            Dim tTickStep As Double = tTickStepArray(tTickStepID) * (10 ^ tExp.order)
            Dim i As Double = tCalcTick

            Do While i > 0
                tTickValue.Add(i)
                i -= tTickStep
            Loop

            ' The loop adds only positive values, so 0 is appended here; after sorting it is
            ' element 0, which the grid and value labels skip.
            If tTickValue(tTickValue.Count - 1) > 0 Then tTickValue.Add(0)

            '' Check if Tick Num shoudl be Decrease
            If tGetSizeFun(tTickValue) > tMaxSize And tTickStepID < (tTickStepArray.Length - 1) Then
                tTickStepID += 1
            Else
                Exit Do
            End If
        Loop

        tTickValue.Sort()
    End Sub
    ''' <summary>
    ''' Allows four unit widths per horizontal label, e.g. 4 ticks with a 10-pixel unit need 160
    ''' pixels against half the plot width.
    ''' </summary>
    Private Function GetHorizontalTickListWidth(ByVal tTickValueList As Generic.List(Of Double)) As Double
        Return tTickValueList.Count * Me.vDrawingUnite.Width * 4
    End Function
    ''' <summary>
    ''' Allows one unit height per depth label, compared against the full plot height.
    ''' </summary>
    Private Function GetVerticalTickListHeight(ByVal tTickValueList As Generic.List(Of Double)) As Double
        Return tTickValueList.Count * Me.vDrawingUnite.Height
    End Function

    ''' <summary>
    ''' Both loops skip index 0, the 0 tick; the top edge line and the centre 0 label and line are
    ''' drawn after them. Depth ticks become rows by V / mWidth_V_meter · height. Width ticks are
    ''' placed at ±x around the centre column tXO and labelled half a unit below the plot.
    ''' </summary>
    Private Sub DrawChart_Grid(ByVal tGraphic As Graphics, ByVal tTickValue_H As Generic.List(Of Double), ByVal tTickValue_V As Generic.List(Of Double))
        '' Draw V Grid
        Dim tX, tY As Double
        For i As Integer = 1 To tTickValue_V.Count - 1
            tX = Me.mMainPicBmpSize.Width
            tY = CInt(tTickValue_V(i) / Me.mWidth_V_meter * Me.mMainPicBmpSize.Height)
            MyBase.DrawDoubleString(tGraphic, New Point(CInt(tX), CInt(tY)) + Me.mMainPicBmpShift, ctrlVirtualCtrl_Candela.ctrlVirtualCtrl_Candela.DrawingStringAlign.Left_Middle, tTickValue_V(i), 1, Me.vFont, 0.6, 3, "")
            tGraphic.DrawLine(Me.vSolidPen_Grid, New Point(0, CInt(tY)) + Me.mMainPicBmpShift, New Point(CInt(tX), CInt(tY)) + Me.mMainPicBmpShift)
        Next i
        ' Reuses tX left over from the loop, which holds the plot width.
        tGraphic.DrawLine(Me.vSolidPen_Grid, New Point(0, 0) + Me.mMainPicBmpShift, New Point(CInt(tX), 0) + Me.mMainPicBmpShift)

        '' Draw H Grid
        Dim tXO As Integer = CInt((Me.mMainPicBmpSize.Width - 1) / 2)
        ' Width labels sit half a unit below the plot; the grid lines start at the plot bottom and
        ' run up to the top edge.
        tY = CInt(Me.mMainPicBmpSize.Height + 0.5 * Me.vDrawingUnite.Height)
        For i As Integer = 1 To tTickValue_H.Count - 1
            tX = CInt(tTickValue_H(i) / Me.mWidth_H_meter * Me.mMainPicBmpSize.Width)
            MyBase.DrawDoubleString(tGraphic, New Point(CInt(tXO + tX), CInt(tY)) + Me.mMainPicBmpShift, ctrlVirtualCtrl_Candela.ctrlVirtualCtrl_Candela.DrawingStringAlign.Center_Top, tTickValue_H(i), 1, Me.vFont, 0.6, 3, "")
            MyBase.DrawDoubleString(tGraphic, New Point(CInt(tXO - tX), CInt(tY)) + Me.mMainPicBmpShift, ctrlVirtualCtrl_Candela.ctrlVirtualCtrl_Candela.DrawingStringAlign.Center_Top, tTickValue_H(i), 1, Me.vFont, 0.6, 3, "")
            tGraphic.DrawLine(Me.vSolidPen_Grid, New Point(CInt(tXO + tX), CInt(tY - 0.5 * Me.vDrawingUnite.Height)) + Me.mMainPicBmpShift, New Point(CInt(tXO + tX), 0) + Me.mMainPicBmpShift)
            tGraphic.DrawLine(Me.vSolidPen_Grid, New Point(CInt(tXO - tX), CInt(tY - 0.5 * Me.vDrawingUnite.Height)) + Me.mMainPicBmpShift, New Point(CInt(tXO - tX), 0) + Me.mMainPicBmpShift)
        Next i
        MyBase.DrawDoubleString(tGraphic, New Point(tXO, CInt(tY)) + Me.mMainPicBmpShift, ctrlVirtualCtrl_Candela.ctrlVirtualCtrl_Candela.DrawingStringAlign.Center_Top, 0, 1, Me.vFont, 0.6, 3, "")
        tGraphic.DrawLine(Me.vSolidPen_Grid, New Point(tXO, CInt(tY - Me.vDrawingUnite.Height)) + Me.mMainPicBmpShift, New Point(tXO, 0) + Me.mMainPicBmpShift)
    End Sub
    Private Sub DrawChart_ValueLabel(ByVal tGraphic As Graphics, ByVal tTickValue_V As Generic.List(Of Double))
        '' Draw Phi_0/Phi_90 Label
        Dim tStr As String = ""
        Dim tX As Double = 0
        Dim tY As Double = 0
        Dim tLen As Double = 0

        tX = Me.mMainPicBmpShift.X

        For i As Integer = 1 To tTickValue_V.Count - 1
            ' Spot diameter at this depth is 2·V·tan θ, e.g. V = 2 m and θ = 30° give 2.31.
            tStr = "Ø : " & Util.Convert._CStr(2 * tTickValue_V(i) * Math.Tan(Me.mResult_ThetaRad_0), 2)
            ' Places the text half a unit above the grid line at this depth.
            tY = CInt(((tTickValue_V(i) / Me.mWidth_V_meter * Me.mMainPicBmpSize.Height) - (Me.vDrawingUnite.Height * 0.5))) + Me.mMainPicBmpShift.Y
            tLen = tGraphic.MeasureString(tStr, Me.vFont).Width
            MyBase.DrawString(tGraphic, New Point(CInt(tX), CInt(tY)), DrawingStringAlign.Left_Middle, tStr, Me.vFont, New SolidBrush(Me.mColor_Phi_0))

            If Me.mSymmetryType = enumSymmetryType.Type.S_360 Or Me.mSymmetryType = enumSymmetryType.Type.S_C180 Then
                tStr = " Ø : " & Util.Convert._CStr(2 * tTickValue_V(i) * Math.Tan(Me.mResult_ThetaRad_90), 2)
                ' The φ90 text follows the φ0 text, shifted right by its measured width.
                MyBase.DrawString(tGraphic, New Point(CInt(tX + tLen), CInt(tY)), DrawingStringAlign.Left_Middle, tStr, Me.vFont, New SolidBrush(Me.mColor_Phi_90))
            End If
        Next i

        '' Draw Value on Main Pic
        tX = Me.mMainPicBmpShift.X + (Me.mMainPicBmpSize.Width - 1) / 2
        ' Uses the same metre-per-column step as GenLuxTable, so V / step gives the table row,
        ' e.g. 2 m / (6/550) ≈ 183. Rows past the table are clamped to the last one, and the value
        ' is read from the centre column.
        Dim tStepSize As Double = Me.mWidth_H_meter / (Me.mMainPicBmpSize.Width - 1)
        For i As Integer = 1 To tTickValue_V.Count - 1
            Dim tV_ID As Integer = CInt(tTickValue_V(i) / tStepSize)
            If tV_ID > UBound(mAxis_V) Then tV_ID = UBound(mAxis_V)
            tStr = Util.Convert._CStr(Me.mDataArray_DHI_Phi_0(0, tV_ID), 1)
            tY = CInt(((tTickValue_V(i) / Me.mWidth_V_meter * Me.mMainPicBmpSize.Height) - (Me.vDrawingUnite.Height * 0.5))) + Me.mMainPicBmpShift.Y
            MyBase.DrawString(tGraphic, New Point(CInt(tX), CInt(tY)), DrawingStringAlign.Left_Middle, tStr, Me.vFont, New SolidBrush(Color.Black))
        Next i
    End Sub
    Private Sub DrawChart_Label(ByVal tGraphic As Graphics)
        '' Draw TargetLux
        Dim tTargetLuxList As New List(Of Double)
        ' Sorts a copy in descending order so the stored order, which fixes contour order, stays
        ' intact. The labels run downward one unit apart from the plot's top right.
        tTargetLuxList.AddRange(Me.mTargetLux)
        tTargetLuxList.Sort()
        tTargetLuxList.Reverse()

        Dim tX As Integer = Me.mMainPicBmpShift.X + Me.mMainPicBmpSize.Width
        Dim tY As Integer = CInt(Me.mMainPicBmpShift.Y + Me.vDrawingUnite.Height / 2)

        For i As Integer = 0 To tTargetLuxList.Count - 1
            Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Right_Middle, Util.Convert._CStr(tTargetLuxList(i), 1) & "lux", Me.vFont, Brushes.Black)
            tY = tY + Me.vDrawingUnite.Height
        Next i

        '' Draw result degree
        Dim tBrush As New SolidBrush(Me.mColor_Phi_0)

        tX = Me.mMainPicBmpShift.X
        tY = CInt(Me.mMainPicBmpShift.Y + Me.vDrawingUnite.Height / 2)
        Dim tLen As Double = 0
        Dim tStr As String

        tStr = Util.Convert._CStr(Me._pResult_ThetaDeg_0, 1) & "°"
        tLen = tGraphic.MeasureString(tStr, Me.vBigFont).Width
        Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Left_Middle, tStr, Me.vBigFont, tBrush)

        ' Each further angle starts one unit after the measured width of the previous text.
        tX = CInt(tX + (tLen + Me.vDrawingUnite.Width))
        If Me.mSymmetryType = enumSymmetryType.Type.S_C180 Or Me.mSymmetryType = enumSymmetryType.Type.S_360 Then
            tBrush.Color = Me.mColor_Phi_90

            tStr = Util.Convert._CStr(Me._pResult_ThetaDeg_90, 1) & "°"
            tLen = tGraphic.MeasureString(tStr, Me.vBigFont).Width
            Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Left_Middle, tStr, Me.vBigFont, tBrush)
            tX = CInt(tX + (tLen + Me.vDrawingUnite.Width))
        End If

        If Me.mSymmetryType = enumSymmetryType.Type.S_360 Then
            tBrush.Color = Me.mColor_Phi_180
            tStr = Util.Convert._CStr(Me._pResult_ThetaDeg_180, 1) & "°"
            tLen = tGraphic.MeasureString(tStr, Me.vBigFont).Width
            Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Left_Middle, tStr, Me.vBigFont, tBrush)
            tX = CInt(tX + (tLen + Me.vDrawingUnite.Width))

            tBrush.Color = Me.mColor_Phi_270
            tStr = Util.Convert._CStr(Me._pResult_ThetaDeg_270, 1) & "°"
            Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Left_Middle, tStr, Me.vBigFont, tBrush)
        End If

        '' Draw Unite and method
        tX = Me.mMainPicBmpShift.X + Me.mMainPicBmpSize.Width
        ' The unit and method captions sit one unit below the canvas top, in the header band above
        ' the plot.
        tY = Me.mMainPicCanvasShift.Y + Me.vDrawingUnite.Height
        tStr = "Unite : lm - m"
        tBrush.Color = Color.Black
        Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Right_Middle, tStr, Me.vBigFont, tBrush)

        tX = Me.mMainPicBmpShift.X
        tY = Me.mMainPicCanvasShift.Y + Me.vDrawingUnite.Height
        tStr = "Half Width " & Util.Convert._CStr(Me.mTargetRatio * 100, 1) & "% Maximum "
        If Me._pIsProjectedLux = True Then tStr = tStr & "(projected)"
        tBrush.Color = Color.Black
        Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Left_Middle, tStr, Me.vBigFont, tBrush)
        '' Drawi Phi Label
        tX = Me.mMainPicBmpShift.X + Me.mMainPicBmpSize.Width
        tY = CInt(Me.mMainPicBmpShift.Y + Me.mMainPicBmpSize.Height + 2.5 * Me.vDrawingUnite.Height)

        ' The legend is laid out right to left from the plot's right edge, each label moved left
        ' by its own measured width, so it reads 0°, 90°, 180°, 270° from the left.
        If Me.mSymmetryType = enumSymmetryType.Type.S_360 Then
            tBrush.Color = Me.mColor_Phi_270
            tStr = "—270° "
            tLen = tGraphic.MeasureString(tStr, Me.vFont).Width
            Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Right_Middle, tStr, Me.vFont, tBrush)
            tX = CInt(tX - (tLen))

            tBrush.Color = Me.mColor_Phi_180
            tStr = "—180° "
            tLen = tGraphic.MeasureString(tStr, Me.vFont).Width
            Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Right_Middle, tStr, Me.vFont, tBrush)
            tX = CInt(tX - (tLen))
        End If

        If Me.mSymmetryType = enumSymmetryType.Type.S_C180 Or Me.mSymmetryType = enumSymmetryType.Type.S_360 Then
            tBrush.Color = Me.mColor_Phi_90
            tStr = "—90° "
            tLen = tGraphic.MeasureString(tStr, Me.vFont).Width
            Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Right_Middle, tStr, Me.vFont, tBrush)
            tX = CInt(tX - (tLen))
        End If

        tStr = "—0° "
        tLen = tGraphic.MeasureString(tStr, Me.vFont).Width
        tBrush.Color = Me.mColor_Phi_0
        Me.DrawString(tGraphic, New Point(tX, tY), DrawingStringAlign.Right_Middle, tStr, Me.vFont, tBrush)
    End Sub
    ''' <summary>
    ''' Frames from the canvas top down through the header and plot, leaving out the bottom band; in
    ''' the layout example 350 − 45 = 305 = 30 + 275 pixels.
    ''' </summary>
    Private Sub DrawChart_Border(ByVal tGraphic As Graphics)
        Dim tPt1 As New Point(Me.mMainPicBmpShift.X, Me.mMainPicCanvasShift.Y)
        Dim tHeight As Integer = Me.mMainPicCanvasSize.Height - Me.mBottomHeight * Me.vDrawingUnite.Height

        tGraphic.DrawLine(Me.vSolidPen_Border, tPt1, New Point(Me.mMainPicBmpSize.Width, 0) + tPt1)
        tGraphic.DrawLine(Me.vSolidPen_Border, tPt1, New Point(0, tHeight) + tPt1)
        tGraphic.DrawLine(Me.vSolidPen_Border, tPt1 + New Point(Me.mMainPicBmpSize.Width, 0), New Point(Me.mMainPicBmpSize.Width, tHeight) + tPt1)
        tGraphic.DrawLine(Me.vSolidPen_Border, tPt1 + New Point(0, tHeight), New Point(Me.mMainPicBmpSize.Width, tHeight) + tPt1)
    End Sub

    ''' <summary>
    ''' Converts metres (H to the right of centre, V downward) to control pixels with one scale for
    ''' both axes: metres per pixel = mWidth_V_meter / plot height. Example for a 275-pixel height:
    ''' the scale is 3/275 ≈ 0.0109, so H = 1 and V = 1.2 give Y = 110 and X = CInt(91.67 + 275.5) =
    ''' 367, before the plot shift is added.
    ''' </summary>
    Private Function ConvertHV2Point(ByVal tH As Double, ByVal tV As Double) As Point
        Dim tUnite As Double = Me.mWidth_V_meter / Me.mMainPicBmpSize.Height
        Dim tX0 As Double = Me.mMainPicBmpSize.Width / 2
        Dim tY As Integer = CInt(tV / tUnite)
        Dim tX As Integer = CInt((tH / tUnite) + tX0)
        Return Me.mMainPicBmpShift + New Point(tX, tY)
    End Function

    ''' <summary>
    ''' Layout must come first because GenLuxTable sizes its tables from the plot bitmap.
    ''' </summary>
    Private Sub Calculate_DHI(ByVal tSrc As TP_IN_OUT_Lib.vVirtualCandelaSrc)
        Me.GetDrawingElementSizeShift()

        Me.mTotalFlux = CType(tSrc, TP_IN_OUT_Lib.cTPOutput).TotalFlux
        Me.GenLuxTable(tSrc)

        '' Check If Analysis should be fail
        If Me.mDataArray_DHI_Phi_0(0, 5) < 0.00000001 Then
            ' Fails when the centre column five rows below the source is near zero; index 5 needs
            ' at least six rows. On failure the angles and paths are not recomputed, and
            ' DisplayRefresh_Run skips drawing.
            MyBase.vAnalysisFail = True
            Exit Sub
        Else
            MyBase.vAnalysisFail = False
        End If

        Me.AnalyzeLuxTable(tSrc)
    End Sub
    Private Sub GenLuxTable(ByVal tSrc As TP_IN_OUT_Lib.vVirtualCandelaSrc)
        ' One step size, taken from the width, serves both axes, so each cell matches one plot
        ' pixel. With width 551 the step is 6/550 ≈ 0.0109 m, giving columns 0..275 out to 3 m and
        ' one row per pixel of height.
        Dim tStepSize As Double = Me.mWidth_H_meter / (Me.mMainPicBmpSize.Width - 1)

        ReDim Me.mAxis_H(CInt((Me.mMainPicBmpSize.Width - 1) / 2))
        ReDim Me.mAxis_V(Me.mMainPicBmpSize.Height - 1)

        Select Case Me.mSymmetryType
            Case enumSymmetryType.Type.S_360
                ReDim Me.mDataArray_DHI_Phi_0(UBound(Me.mAxis_H), UBound(Me.mAxis_V))
                ReDim Me.mDataArray_DHI_Phi_90(UBound(Me.mAxis_H), UBound(Me.mAxis_V))
                ReDim Me.mDataArray_DHI_Phi_180(UBound(Me.mAxis_H), UBound(Me.mAxis_V))
                ReDim Me.mDataArray_DHI_Phi_270(UBound(Me.mAxis_H), UBound(Me.mAxis_V))
            Case enumSymmetryType.Type.S_C180
                ReDim Me.mDataArray_DHI_Phi_0(UBound(Me.mAxis_H), UBound(Me.mAxis_V))
                ReDim Me.mDataArray_DHI_Phi_90(UBound(Me.mAxis_H), UBound(Me.mAxis_V))
            Case enumSymmetryType.Type.S_Ax0
                ReDim Me.mDataArray_DHI_Phi_0(UBound(Me.mAxis_H), UBound(Me.mAxis_V))
        End Select

        For i As Integer = 0 To UBound(Me.mAxis_H)
            Me.mAxis_H(i) = i * tStepSize
        Next i

        For i As Integer = 0 To UBound(Me.mAxis_V)
            Me.mAxis_V(i) = i * tStepSize
        Next i

        '' Generate Table
        Dim tThetaRad As Double
        Dim tPhiRad As Double
        Dim tDistanceSquared As Double = 0.0#

        For i As Integer = 0 To UBound(Me.mAxis_H)
            For j As Integer = 0 To UBound(Me.mAxis_V)
                ' The centre column lies straight below the source. At row 0 with H > 0, H/V is
                ' infinite and Atan returns π/2.
                If Me.mAxis_H(i) = 0 Then
                    tThetaRad = 0
                Else
                    tThetaRad = Math.Atan(Math.Abs(Me.mAxis_H(i) / Me.mAxis_V(j)))
                End If

                If Me.mIsProjectedLux = False Then
                    ' Dividing the intensity by it gives I/d². Only the non-projected branch uses it.
                    tDistanceSquared = (Me.mAxis_H(i) ^ 2 + (Me.mAxis_V(j)) ^ 2)
                End If

                ' φ = 3π/2 and π fill the 270° and 180° tables, which exist only under S_360.
                If Me.mSymmetryType = enumSymmetryType.Type.S_360 Then
                    If Me.mIsProjectedLux = True Then

                        tPhiRad = 3 / 2 * System.Math.PI
                        Me.mDataArray_DHI_Phi_270(i, j) = tSrc.GetProjectedLux(Me.mAxis_V(j), tThetaRad, tPhiRad)

                        tPhiRad = 1 * System.Math.PI
                        Me.mDataArray_DHI_Phi_180(i, j) = tSrc.GetProjectedLux(Me.mAxis_V(j), tThetaRad, tPhiRad)
                    Else

                        tPhiRad = 3 / 2 * System.Math.PI
                        Me.mDataArray_DHI_Phi_270(i, j) = tSrc.GetIntensity_Rad(tThetaRad, tPhiRad)
                        Me.mDataArray_DHI_Phi_270(i, j) = Me.mDataArray_DHI_Phi_270(i, j) / tDistanceSquared

                        tPhiRad = 1 * System.Math.PI
                        Me.mDataArray_DHI_Phi_180(i, j) = tSrc.GetIntensity_Rad(tThetaRad, tPhiRad)
                        Me.mDataArray_DHI_Phi_180(i, j) = Me.mDataArray_DHI_Phi_180(i, j) / tDistanceSquared
                    End If
                End If

                If Me.mSymmetryType = enumSymmetryType.Type.S_360 Or Me.mSymmetryType = enumSymmetryType.Type.S_C180 Then
                    tPhiRad = 1 / 2 * System.Math.PI

                    If Me.mIsProjectedLux = True Then

                        Me.mDataArray_DHI_Phi_90(i, j) = tSrc.GetProjectedLux(Me.mAxis_V(j), tThetaRad, tPhiRad)
                    Else
                        Me.mDataArray_DHI_Phi_90(i, j) = tSrc.GetIntensity_Rad(tThetaRad, tPhiRad)
                        Me.mDataArray_DHI_Phi_90(i, j) = Me.mDataArray_DHI_Phi_90(i, j) / tDistanceSquared

                    End If
                End If

                ' φ = 0 is filled for every symmetry type.
                tPhiRad = 0

                If Me.mIsProjectedLux = True Then

                    Me.mDataArray_DHI_Phi_0(i, j) = tSrc.GetProjectedLux(Me.mAxis_V(j), tThetaRad, tPhiRad)
                Else
                    Me.mDataArray_DHI_Phi_0(i, j) = tSrc.GetIntensity_Rad(tThetaRad, tPhiRad)
                    Me.mDataArray_DHI_Phi_0(i, j) = Me.mDataArray_DHI_Phi_0(i, j) / tDistanceSquared

                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' For each azimuth the symmetry type uses, the ratio angle is found from the source directly
    ''' and the contours from the stored table. Results for unused azimuths are left as they were.
    ''' </summary>
    Private Sub AnalyzeLuxTable(ByVal tSrc As TP_IN_OUT_Lib.vVirtualCandelaSrc)
        Select Case Me.mSymmetryType
            Case enumSymmetryType.Type.S_360
                Me.mResult_ThetaRad_0 = Me.GetTargetRatio_ThetaRad_Accurate(Me.mTargetRatio, tSrc, 0)
                Me.mResult_ThetaRad_90 = Me.GetTargetRatio_ThetaRad_Accurate(Me.mTargetRatio, tSrc, 1 / 2 * System.Math.PI)
                Me.mResult_ThetaRad_180 = Me.GetTargetRatio_ThetaRad_Accurate(Me.mTargetRatio, tSrc, 1 * System.Math.PI)
                Me.mResult_ThetaRad_270 = Me.GetTargetRatio_ThetaRad_Accurate(Me.mTargetRatio, tSrc, 3 / 2 * System.Math.PI)
                Me.mLuxPath_Phi_0 = Me.GetTargetLux_PathH(Me.mTargetLux, Me.mDataArray_DHI_Phi_0)
                Me.mLuxPath_Phi_90 = Me.GetTargetLux_PathH(Me.mTargetLux, Me.mDataArray_DHI_Phi_90)
                Me.mLuxPath_Phi_180 = Me.GetTargetLux_PathH(Me.mTargetLux, Me.mDataArray_DHI_Phi_180)
                Me.mLuxPath_Phi_270 = Me.GetTargetLux_PathH(Me.mTargetLux, Me.mDataArray_DHI_Phi_270)
            Case enumSymmetryType.Type.S_C180
                Me.mResult_ThetaRad_0 = Me.GetTargetRatio_ThetaRad_Accurate(Me.mTargetRatio, tSrc, 0)
                Me.mResult_ThetaRad_90 = Me.GetTargetRatio_ThetaRad_Accurate(Me.mTargetRatio, tSrc, 1 / 2 * System.Math.PI)
                Me.mLuxPath_Phi_0 = Me.GetTargetLux_PathH(Me.mTargetLux, Me.mDataArray_DHI_Phi_0)
                Me.mLuxPath_Phi_90 = Me.GetTargetLux_PathH(Me.mTargetLux, Me.mDataArray_DHI_Phi_90)
            Case enumSymmetryType.Type.S_Ax0
                Me.mResult_ThetaRad_0 = Me.GetTargetRatio_ThetaRad_Accurate(Me.mTargetRatio, tSrc, 0)
                Me.mLuxPath_Phi_0 = Me.GetTargetLux_PathH(Me.mTargetLux, Me.mDataArray_DHI_Phi_0)
        End Select
    End Sub
    ''' <summary>
    ''' Samples 900 angles from 0 to just under π/2, 0.1° apart, at 1 m depth.
    ''' MathLib.cFitting.Interpolation then gives the angle where lux equals the on-axis lux times
    ''' tTargetRatio; e.g. 100 lux on axis with ratio 0.5 targets 50 lux.
    ''' </summary>
    Private Function GetTargetRatio_ThetaRad_Accurate(ByVal tTargetRatio As Double, ByVal tSrc As TP_IN_OUT_Lib.vVirtualCandelaSrc, ByVal tPhiRad As Double) As Double
        Dim tSliceNum As Integer = 900
        Dim tThetaRadStepSize As Double = (1 / 2 * System.Math.PI) / tSliceNum

        Dim tLuxArray(tSliceNum - 1) As Double
        Dim tThetaRadArray(tSliceNum - 1) As Double
        Dim tThetaRad As Double = 0.0#

        For i As Integer = 0 To tSliceNum - 1
            tThetaRad = tThetaRadStepSize * i
            ' At 1 m below the luminaire the distance is 1/cos θ, so I·cos²θ equals the I/d² used
            ' in the table.
            Dim tCosSquared As Double = Math.Cos(tThetaRad) ^ 2

            If Me.mIsProjectedLux = True Then
                tLuxArray(i) = tSrc.GetProjectedLux(1, tThetaRad, tPhiRad)
            Else
                tLuxArray(i) = tSrc.GetIntensity_Rad(tThetaRad, tPhiRad)
                tLuxArray(i) = tLuxArray(i) * tCosSquared
            End If

            tThetaRadArray(i) = tThetaRad
        Next i

        Return MathLib.cFitting.Interpolation(tLuxArray, tThetaRadArray, tLuxArray(0) * tTargetRatio)
    End Function
    ''' <summary>
    ''' For each level, walks down the rows from row 1 while the centre-column lux exceeds it,
    ''' adding the interpolated horizontal position for each row. When the centre value no longer
    ''' exceeds the level, it adds (0, previous row depth) to close the contour on the axis and
    ''' stops. Reaching the side edge ends a contour unclosed, as does running out of rows.
    ''' </summary>
    Private Function GetTargetLux_PathH(ByVal tTargetLux() As Double, ByVal tLuxTable(,) As Double) As Generic.List(Of Generic.List(Of PointF))
        Dim tResultPath As New Generic.List(Of Generic.List(Of PointF))

        For j As Integer = 0 To tTargetLux.Length - 1
            Dim tPathPointList As New Generic.List(Of PointF)

            For i As Integer = 0 To UBound(Me.mAxis_V) - 1
                If tLuxTable(0, i + 1) > tTargetLux(j) Then
                    Dim tPt As PointF = Me.GetTargetLux_Point(tTargetLux(j), i + 1, tLuxTable)

                    ' GetTargetLux_Point clamps to the edges, so a value at an edge means the
                    ' level lies outside the plotted width in this row.
                    If tPt.X <= Me.mAxis_H(0) OrElse tPt.X >= Me.mAxis_H(UBound(Me.mAxis_H)) Then
                        Exit For
                    Else
                        tPathPointList.Add(tPt)
                    End If
                Else
                    tPathPointList.Add(New PointF(0.0!, CSng(Me.mAxis_V(i))))
                    Exit For
                End If
            Next i

            tResultPath.Add(tPathPointList)
        Next j

        Return tResultPath
    End Function
    ''' <summary>
    ''' Reads row tTargetV_ID across all columns and interpolates the H where lux equals the level,
    ''' clamped to the range from 0 to half the width.
    ''' </summary>
    Private Function GetTargetLux_Point(ByVal tTargetLux As Double, ByVal tTargetV_ID As Integer, ByVal tLuxTable(,) As Double) As PointF
        Dim tLuxArray() As Double = New Double(UBound(Me.mAxis_H)) {}
        Dim tTargetH As Double

        For i As Integer = 0 To UBound(Me.mAxis_H)
            tLuxArray(i) = tLuxTable(i, tTargetV_ID)
        Next i

        tTargetH = MathLib.cFitting.Interpolation(tLuxArray, Me.mAxis_H, tTargetLux)

        If tTargetH > Me.mAxis_H(UBound(Me.mAxis_H)) Then tTargetH = Me.mAxis_H(UBound(Me.mAxis_H))
        If tTargetH < Me.mAxis_H(0) Then tTargetH = Me.mAxis_H(0)

        Return New PointF(CSng(tTargetH), CSng(Me.mAxis_V(tTargetV_ID)))
    End Function

    Private Sub Draw_DHI_BMP(ByRef tBMP As Bitmap)
        '' Draw Background Bmp
        Me.DrawBgBmp(tBMP)
    End Sub


    ''' <summary>
    ''' Registers the name, minimum size, accepted input types and the message shown when
    ''' Calculate_DHI sets vAnalysisFail.
    ''' </summary>
    Public Overrides Sub Initialize()
        MyBase.vCtrlName = "DHI Analysis"
        MyBase.vMinimumSize = New Size(600, 400)

        '' The order main change display order on InputFileType combo in Main Form
        MyBase.vSupportInputType = New Generic.List(Of TP_IN_OUT_Lib.enumInputFileType.Type)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.TracePro_Month)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.TracePro_999)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.TracePro_NoSymmetry)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.PhotometricWeb_C0)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.PhotometricWeb_C90)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.PhotometricWeb_Cn90)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.MeasuredPoint10x10)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.MeasuredPoint2SD)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.MeasuredPoint10)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.MeasuredPoint45)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.OSRAM)
        MyBase.vSupportInputType.Add(TP_IN_OUT_Lib.enumInputFileType.Type.TracePro_summary)

        MyBase.vAnalysisFailMsg = "DHI Analysis can't analyze data whose center Lux value is 0."
    End Sub

    ''' <summary>
    ''' Builds the candela source from vTPOutput only when none exists, so an existing source is
    ''' reused across runs.
    ''' </summary>
    Protected Overrides Sub Calculation_Run()
        If MyBase.vSrc Is Nothing Then MyBase.vSrc = MyBase.vTPOutput.GenCandelaSrc()

        Me.Calculate_DHI(MyBase.vSrc)
    End Sub
    Public Overrides Function GetOptionsForm() As System.Type
        Return GetType(frmOptions_DHI)
    End Function
    ''' <summary>
    ''' The backslash escapes the 0 in each label so it prints literally, while 0.00 formats the
    ''' value; e.g. 23.456 prints as Φ(0°) = 23.46°. All four angles are listed whatever the
    ''' symmetry type.
    ''' </summary>
    Public Overrides Function GetTextResult() As Generic.List(Of String)
        Return New Generic.List(Of String) From _
        {"Direct Horizontal Illuminance", _
         "Data generated at " & DateTime.Now.ToShortTimeString & ", " & DateTime.Now.ToShortDateString, _
         Format(Me._pResult_ThetaDeg_0, "Φ(\0°) = 0.00°"), _
         Format(Me._pResult_ThetaDeg_90, "Φ(9\0°) = 0.00°"), _
         Format(Me._pResult_ThetaDeg_180, "Φ(18\0°) = 0.00°"), _
         Format(Me._pResult_ThetaDeg_270, "Φ(27\0°) = 0.00°")}
    End Function
    ''' <summary>
    ''' Table cells map one to one onto plot pixels, so the cursor's pixel distance from the centre
    ''' column and its depth below the top index the tables directly. E.g. 50 pixels from centre and
    ''' 100 down gives θ ≈ 26.6° and reads cell (50, 100). Exceptions, such as those raised when
    ''' tables are not yet built, are swallowed, leaving whatever text was built so far.
    ''' </summary>
    Protected Overrides Sub RefreshMouseMoveString(ByVal tMouseLoc As Point)
        Try
            MyBase.vMouseMoveString = ""

            '' Check if is in mMainPicBmpSize
            If tMouseLoc.X <= Me.mMainPicBmpShift.X Then Exit Sub
            ' Points on or beyond a plot edge leave the text empty; this also keeps tY above 0 for
            ' the Atan.
            If tMouseLoc.Y <= Me.mMainPicBmpShift.Y Then Exit Sub
            If tMouseLoc.X >= Me.mMainPicBmpShift.X + Me.mMainPicBmpSize.Width Then Exit Sub
            If tMouseLoc.Y >= Me.mMainPicBmpShift.Y + Me.mMainPicBmpSize.Height Then Exit Sub

            Dim tX As Integer = CInt(Math.Abs(tMouseLoc.X - Me.mMainPicBmpShift.X - ((Me.mMainPicBmpSize.Width - 1) / 2)))
            Dim tY As Integer = tMouseLoc.Y - Me.mMainPicBmpShift.Y

            Dim tDeg As Double = ctrlVirtualCtrl_Candela.ctrlVirtualCtrl_Candela.Rad2Deg(Math.Atan(tX / tY))
            MyBase.vMouseMoveString = "θ:" & Util.Convert._CStr(tDeg, 1) & "° "
            Select Case Me.mSymmetryType
                Case enumSymmetryType.Type.S_360
                    MyBase.vMouseMoveString = MyBase.vMouseMoveString & "(0°," & Util.Convert._CStr(Me.mDataArray_DHI_Phi_0(tX, tY), 2) & "Lux) "
                    MyBase.vMouseMoveString = MyBase.vMouseMoveString & "(90°," & Util.Convert._CStr(Me.mDataArray_DHI_Phi_90(tX, tY), 2) & "Lux) "
                    MyBase.vMouseMoveString = MyBase.vMouseMoveString & "(180°," & Util.Convert._CStr(Me.mDataArray_DHI_Phi_180(tX, tY), 2) & "Lux) "
                    MyBase.vMouseMoveString = MyBase.vMouseMoveString & "(270°," & Util.Convert._CStr(Me.mDataArray_DHI_Phi_270(tX, tY), 2) & "Lux)"
                Case enumSymmetryType.Type.S_C180
                    MyBase.vMouseMoveString = MyBase.vMouseMoveString & "(0°," & Util.Convert._CStr(Me.mDataArray_DHI_Phi_0(tX, tY), 2) & "Lux) "
                    MyBase.vMouseMoveString = MyBase.vMouseMoveString & "(90°," & Util.Convert._CStr(Me.mDataArray_DHI_Phi_90(tX, tY), 2) & "Lux)"
                Case enumSymmetryType.Type.S_Ax0
                    MyBase.vMouseMoveString = MyBase.vMouseMoveString & "(0°," & Util.Convert._CStr(Me.mDataArray_DHI_Phi_0(tX, tY), 2) & "Lux)"
            End Select
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Skips drawing when the last calculation failed; errors in drawing or text output are
    ''' swallowed.
    ''' </summary>
    Protected Overrides Sub DisplayRefresh_Run()
        If MyBase.vAnalysisFail = False Then
            Try
                Me.Draw_DHI_BMP(MyBase.vBitmap2Show)
                Me.PrintText(MyBase.vText2Show)
            Catch ex As Exception
            End Try
        End If
    End Sub
End Class
