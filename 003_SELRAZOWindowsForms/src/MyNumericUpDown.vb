''' <summary>
''' Numeric up-down of the program's forms: the standard control, set by the designers through
''' its Value, Minimum, Maximum and ValueChanged. A value set out of its range takes the nearest
''' bound, as the forms show their objects' values in it (a new inset's size 0 in a box from 50).
''' </summary>
Public Class MyNumericUpDown
    Inherits NumericUpDown

    Public Shadows Property Value As Decimal
        Get
            Return MyBase.Value
        End Get
        Set(ByVal value As Decimal)
            MyBase.Value = Math.Max(Minimum, Math.Min(Maximum, value))
        End Set
    End Property
End Class
