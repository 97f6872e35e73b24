''' <summary>
''' A text box for a number above 0. When the user leaves it, a valid text calls dAction; an
''' invalid one shows mErrMsg and puts back the text that the box had when it was entered.
''' </summary>
Public Class TextBox_Postive
    Inherits TextBox

    Public mErrMsg As String = ""
    Public dAction As Action

    Private mOldText As String = ""

    Protected Overrides Sub OnEnter(ByVal e As EventArgs)
        MyBase.OnEnter(e)
        Me.mOldText = Me.Text
    End Sub

    Protected Overrides Sub OnLeave(ByVal e As EventArgs)
        MyBase.OnLeave(e)

        Dim tValue As Double
        If Double.TryParse(Me.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, tValue) AndAlso Me.IsValid(tValue) Then
            Me.dAction?.Invoke()
        Else
            MessageBox.Show(Me.mErrMsg)
            Me.Text = Me.mOldText
        End If
    End Sub

    Protected Overridable Function IsValid(ByVal tValue As Double) As Boolean
        Return tValue > 0
    End Function
End Class

''' <summary>
''' A text box for a whole number above 0.
''' </summary>
Public Class TextBox_PostiveInteger
    Inherits TextBox_Postive

    Protected Overrides Function IsValid(ByVal tValue As Double) As Boolean
        Return tValue > 0 AndAlso tValue = Math.Floor(tValue)
    End Function
End Class

''' <summary>
''' A text box for a number strictly between mMinValue and mMaxValue.
''' </summary>
Public Class TextBox_InRangeNotEqual
    Inherits TextBox_Postive

    Public mMinValue As Double
    Public mMaxValue As Double

    Protected Overrides Function IsValid(ByVal tValue As Double) As Boolean
        Return tValue > Me.mMinValue AndAlso tValue < Me.mMaxValue
    End Function
End Class
