Public Class cFitting
    ''' <summary>
    ''' Linear interpolation of y at targetX on the first segment whose ends bracket targetX. The
    ''' x values need not be sorted. Past either end, the line of the end segment nearer to
    ''' targetX is extended.
    ''' </summary>
    Public Shared Function Interpolation(ByVal tX() As Double, ByVal tY() As Double, ByVal tTargetX As Double) As Double
        Dim tLast As Integer = UBound(tX)
        Dim tID As Integer = -1

        For i As Integer = 0 To tLast - 1
            If (tX(i) - tTargetX) * (tX(i + 1) - tTargetX) <= 0 Then
                tID = i
                Exit For
            End If
        Next i

        If tID < 0 Then
            If Math.Abs(tTargetX - tX(0)) <= Math.Abs(tTargetX - tX(tLast)) Then tID = 0 Else tID = tLast - 1
        End If

        ' A flat segment gives no slope; its start is taken.
        If tX(tID + 1) = tX(tID) Then Return tY(tID)

        Return tY(tID) + (tTargetX - tX(tID)) * (tY(tID + 1) - tY(tID)) / (tX(tID + 1) - tX(tID))
    End Function
End Class
