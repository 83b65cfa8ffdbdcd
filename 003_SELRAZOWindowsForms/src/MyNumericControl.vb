''' <summary>
''' Number input of the DIALOG procedure's window, between MinValue and MaxValue. A text that is
''' not a number leaves the value as it is; a number outside the bounds is brought back to them.
''' </summary>
Public Class MyNumericControl
    Inherits MyTextControl

    Public Sub New()
        MyBase.New(New NumericUpDown)
    End Sub

    Private ReadOnly Property Nombre As NumericUpDown
        Get
            Return CType(Saisie, NumericUpDown)
        End Get
    End Property
    Public Property MinValue As Integer
        Get
            Return CInt(Nombre.Minimum)
        End Get
        Set(ByVal value As Integer)
            Nombre.Minimum = value
        End Set
    End Property
    Public Property MaxValue As Integer
        Get
            Return CInt(Nombre.Maximum)
        End Get
        Set(ByVal value As Integer)
            Nombre.Maximum = value
        End Set
    End Property
    Public Overrides Property ControlText As String
        Get
            Return Nombre.Value.ToString
        End Get
        Set(ByVal value As String)
            If IsNumeric(value) Then Nombre.Value = Math.Max(Nombre.Minimum, Math.Min(Nombre.Maximum, CDec(value)))
        End Set
    End Property
End Class
