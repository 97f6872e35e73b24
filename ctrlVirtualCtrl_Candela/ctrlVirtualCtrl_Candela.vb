''' <summary>
''' Base of the analysis controls. A control calculates from vTPOutput, draws its result on
''' vBitmap2Show and writes its text result to vText2Show; this class paints the bitmap and the
''' mouse readout, and calculates and draws anew when the control is resized.
''' </summary>
Public MustInherit Class ctrlVirtualCtrl_Candela
    Inherits UserControl

    Public Enum DrawingStringAlign
        Left_Middle
        Center_Top
        Right_Middle
    End Enum

    Public vCtrlName As String
    Public vMinimumSize As Size
    Public vSupportInputType As List(Of TP_IN_OUT_Lib.enumInputFileType.Type)
    Public vAnalysisFailMsg As String
    Public vAnalysisFail As Boolean
    Public vTPOutput As TP_IN_OUT_Lib.cTPOutput
    Public vBitmap2Show As Bitmap
    Public vText2Show As New List(Of String)
    Public vMouseMoveString As String = ""

    Protected vSrc As TP_IN_OUT_Lib.vVirtualCandelaSrc
    Protected vFont As New Font(FontFamily.GenericSansSerif, 8.25!)
    Protected vBigFont As New Font(FontFamily.GenericSansSerif, 9.75!)
    Protected vSolidPen_Grid As New Pen(Color.DimGray)
    Protected vSolidPen_Border As New Pen(Color.Black, 2.0!)
    ''' <summary>
    ''' Size of one text cell of vFont, the unit of the drawings' margins.
    ''' </summary>
    Protected vDrawingUnite As Size

    Public MustOverride Sub Initialize()
    Protected MustOverride Sub Calculation_Run()
    Public MustOverride Function GetOptionsForm() As System.Type
    Public MustOverride Function GetTextResult() As List(Of String)
    Protected MustOverride Sub RefreshMouseMoveString(ByVal tMouseLoc As Point)
    Protected MustOverride Sub DisplayRefresh_Run()

    Public Sub New()
        Me.DoubleBuffered = True
        Me.vBitmap2Show = Me.NewClientBitmap()

        Using tG As Graphics = Graphics.FromImage(Me.vBitmap2Show)
            Me.vDrawingUnite = Size.Ceiling(tG.MeasureString("0", Me.vFont))
        End Using
    End Sub

    Public Shared Function Rad2Deg(ByVal tRad As Double) As Double
        Return tRad * 180 / Math.PI
    End Function

    Public Sub DoCalculation()
        Me.Calculation_Run()
    End Sub

    ''' <summary>
    ''' Draws the result, or the failure message on a blank bitmap when the analysis failed.
    ''' </summary>
    Public Sub DoDisplayRefresh()
        If Me.vAnalysisFail Then
            Me.vBitmap2Show = Me.NewClientBitmap()
            Using tG As Graphics = Graphics.FromImage(Me.vBitmap2Show)
                tG.Clear(Color.White)
                Me.DrawString(tG, New Point(CInt(Me.vBitmap2Show.Width / 2), CInt(Me.vBitmap2Show.Height / 2)), DrawingStringAlign.Center_Top, Me.vAnalysisFailMsg, Me.vBigFont, Brushes.Black)
            End Using
        Else
            Me.DisplayRefresh_Run()
        End If

        Me.Invalidate()
    End Sub

    Protected Sub PrintText(ByVal tText As List(Of String))
        tText.Clear()
        tText.AddRange(Me.GetTextResult())
    End Sub

    ''' <summary>
    ''' Draws the text with tPt as its anchor: the middle of its left or right side, or the middle
    ''' of its top.
    ''' </summary>
    Protected Sub DrawString(ByVal tGraphic As Graphics, ByVal tPt As Point, ByVal tAlign As DrawingStringAlign, ByVal tStr As String, ByVal tFont As Font, ByVal tBrush As Brush)
        tGraphic.DrawString(tStr, tFont, tBrush, Me.GetTopLeft(tPt, tGraphic.MeasureString(tStr, tFont), tAlign))
    End Sub

    ''' <summary>
    ''' Draws the value with tDigits decimals and the unit. From 10^tExpOrder up the value is
    ''' drawn as mantissa ×10 with the order as a raised exponent, in tExpFontScale times the
    ''' font's size.
    ''' </summary>
    Protected Sub DrawDoubleString(ByVal tGraphic As Graphics, ByVal tPt As Point, ByVal tAlign As DrawingStringAlign, ByVal tValue As Double, ByVal tDigits As Integer, ByVal tFont As Font, ByVal tExpFontScale As Double, ByVal tExpOrder As Integer, ByVal tUnit As String)
        Dim tExp As struExp
        If tValue <> 0 Then tExp = struExp.TransExp(Math.Abs(tValue))

        If tValue = 0 OrElse tExp.order < tExpOrder Then
            Me.DrawString(tGraphic, tPt, tAlign, Util.Convert._CStr(tValue, tDigits) & tUnit, tFont, Brushes.Black)
            Exit Sub
        End If

        Dim tExpFont As New Font(tFont.FontFamily, CSng(tFont.Size * tExpFontScale))
        Dim tMainStr As String = Util.Convert._CStr(Math.Sign(tValue) * tExp.mantissa, tDigits) & "×10"
        Dim tExpStr As String = tExp.order.ToString()

        Dim tMainSize As SizeF = tGraphic.MeasureString(tMainStr, tFont)
        Dim tExpSize As SizeF = tGraphic.MeasureString(tExpStr, tExpFont)
        Dim tUnitSize As SizeF = tGraphic.MeasureString(tUnit, tFont)
        Dim tTopLeft As PointF = Me.GetTopLeft(tPt, New SizeF(tMainSize.Width + tExpSize.Width + tUnitSize.Width, tMainSize.Height), tAlign)

        tGraphic.DrawString(tMainStr, tFont, Brushes.Black, tTopLeft)
        tGraphic.DrawString(tExpStr, tExpFont, Brushes.Black, tTopLeft.X + tMainSize.Width, tTopLeft.Y - tExpSize.Height / 3)
        tGraphic.DrawString(tUnit, tFont, Brushes.Black, tTopLeft.X + tMainSize.Width + tExpSize.Width, tTopLeft.Y)
    End Sub

    Private Function GetTopLeft(ByVal tPt As Point, ByVal tSize As SizeF, ByVal tAlign As DrawingStringAlign) As PointF
        Select Case tAlign
            Case DrawingStringAlign.Left_Middle
                Return New PointF(tPt.X, tPt.Y - tSize.Height / 2)
            Case DrawingStringAlign.Center_Top
                Return New PointF(tPt.X - tSize.Width / 2, tPt.Y)
            Case Else
                Return New PointF(tPt.X - tSize.Width, tPt.Y - tSize.Height / 2)
        End Select
    End Function

    Private Function NewClientBitmap() As Bitmap
        Return New Bitmap(Math.Max(1, Me.ClientSize.Width), Math.Max(1, Me.ClientSize.Height))
    End Function

    ''' <summary>
    ''' The result tables have one cell per pixel, so a new size means a new calculation.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        Me.vBitmap2Show = Me.NewClientBitmap()

        If Me.vTPOutput IsNot Nothing Then
            Me.DoCalculation()
            Me.DoDisplayRefresh()
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.DrawImageUnscaled(Me.vBitmap2Show, 0, 0)
        e.Graphics.DrawString(Me.vMouseMoveString, Me.vFont, Brushes.Black, 0, Me.ClientSize.Height - Me.vDrawingUnite.Height)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        Me.RefreshMouseMoveString(e.Location)
        Me.Invalidate()
    End Sub
End Class
