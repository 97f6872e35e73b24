Imports System.Globalization

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Writes the IES files that the tests read, and joins ctrlDHI to them as the start does.
''' </summary>
Module Sources
    ''' <summary>
    ''' A type C file with vertical angles 0° to 90° in 1° steps and the planes tAngles_H, whose
    ''' candela values tCandela gives from the plane's index and the vertical angle in degrees.
    ''' </summary>
    Public Function WriteIes(ByVal tAngles_H() As Double, ByVal tCandela As Func(Of Integer, Double, Double)) As String
        Dim tAngles_V As IEnumerable(Of Integer) = Enumerable.Range(0, 91)
        Dim tLines As New List(Of String) From {"IESNA:LM-63-2002", "[TEST] test source", "TILT=NONE",
                                                "1 -1 1 91 " & tAngles_H.Length & " 1 2 0 0 0", "1 1 0",
                                                String.Join(" ", tAngles_V),
                                                String.Join(" ", tAngles_H.Select(Function(tH) tH.ToString(CultureInfo.InvariantCulture)))}
        For k As Integer = 0 To UBound(tAngles_H)
            Dim tPlane As Integer = k
            tLines.Add(String.Join(" ", tAngles_V.Select(Function(tV) tCandela(tPlane, tV).ToString("0.######", CultureInfo.InvariantCulture))))
        Next k

        Dim tFile As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(tFile, tLines)
        Return tFile
    End Function

    ''' <summary>
    ''' I = 1000 cd · cos^n θ in each plane, n taken from tExponents plane by plane.
    ''' </summary>
    Public Function CosineSource(ByVal tAngles_H() As Double, ByVal tExponents() As Double) As String
        Return WriteIes(tAngles_H, Function(k, tV) 1000 * Math.Cos(tV * Math.PI / 180) ^ tExponents(k))
    End Function

    ''' <summary>
    ''' A 600×400 ctrlDHI, initialized, set up by tSetup, then calculated and drawn from tFile.
    ''' </summary>
    Public Function NewDHI(ByVal tFile As String, Optional ByVal tSetup As Action(Of ctrlDHI.ctrlDHI) = Nothing) As ctrlDHI.ctrlDHI
        Dim tCtrl As New ctrlDHI.ctrlDHI With {.Size = New Size(600, 400)}
        tCtrl.Initialize()
        tSetup?.Invoke(tCtrl)
        tCtrl.vTPOutput = New TP_IN_OUT_Lib.cTPOutput(tFile)
        tCtrl.DoCalculation()
        tCtrl.DoDisplayRefresh()
        Return tCtrl
    End Function

    ''' <summary>
    ''' The angle at which the projected lux of I0·cos^n θ, I0·cos^(n+3) θ on the plane, falls to
    ''' tRatio of its value on the axis.
    ''' </summary>
    Public Function HalfAngleDeg(ByVal tExponent As Double, ByVal tRatio As Double) As Double
        Return Math.Acos(tRatio ^ (1 / (tExponent + 3))) * 180 / Math.PI
    End Function

    ''' <summary>
    ''' The mouse moving over the control to the point, as WinForms tells the control.
    ''' </summary>
    Public Sub MoveMouse(ByVal tCtrl As Control, ByVal tX As Integer, ByVal tY As Integer)
        Dim tOnMouseMove As Reflection.MethodInfo = GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        tOnMouseMove.Invoke(tCtrl, {New MouseEventArgs(MouseButtons.None, 0, tX, tY, 0)})
    End Sub

    Public Function CountColor(ByVal tBmp As Bitmap, ByVal tColor As Color) As Integer
        Dim tCount As Integer = 0
        For x As Integer = 0 To tBmp.Width - 1
            For y As Integer = 0 To tBmp.Height - 1
                If tBmp.GetPixel(x, y).ToArgb() = tColor.ToArgb() Then tCount += 1
            Next y
        Next x
        Return tCount
    End Function

    ''' <summary>
    ''' The plot's grey fill: the rows and columns that hold more than 20 of its pixels, so that
    ''' the few pixels of the same grey at the edges of text do not count.
    ''' </summary>
    Public Function PlotBounds(ByVal tBmp As Bitmap) As Rectangle
        Dim tGrey As Integer = Color.FromArgb(150, 150, 150).ToArgb()
        Dim tColumns(tBmp.Width - 1) As Integer
        Dim tRows(tBmp.Height - 1) As Integer
        For x As Integer = 0 To tBmp.Width - 1
            For y As Integer = 0 To tBmp.Height - 1
                If tBmp.GetPixel(x, y).ToArgb() = tGrey Then
                    tColumns(x) += 1
                    tRows(y) += 1
                End If
            Next y
        Next x

        Dim tX As List(Of Integer) = Enumerable.Range(0, tBmp.Width).Where(Function(x) tColumns(x) > 20).ToList()
        Dim tY As List(Of Integer) = Enumerable.Range(0, tBmp.Height).Where(Function(y) tRows(y) > 20).ToList()
        Return Rectangle.FromLTRB(tX.First(), tY.First(), tX.Last() + 1, tY.Last() + 1)
    End Function
End Module
