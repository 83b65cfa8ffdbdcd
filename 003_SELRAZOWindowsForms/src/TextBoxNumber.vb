''' <summary>
''' Text box for a number: digits, a sign, the decimal point or comma and editing keys are typed
''' in; any other character is refused. The text is read with IsNumeric or CDbl by its forms.
''' </summary>
Public Class TextBoxNumber
    Inherits TextBox

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse "-+.,".IndexOf(e.KeyChar) >= 0) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub

    ''' <summary>
    ''' The number typed, rounded to an integer; 0 when the text is not a number.
    ''' </summary>
    Public Function GetInteger() As Integer
        If IsNumeric(Text) Then Return CInt(CDbl(Text))
        Return 0
    End Function
End Class
