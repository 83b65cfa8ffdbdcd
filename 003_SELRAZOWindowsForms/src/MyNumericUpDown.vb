''' <summary>
''' Numeric up-down of the program's forms: the standard control, set by the designers through
''' its Value, Minimum, Maximum and ValueChanged.
''' </summary>
Public Class MyNumericUpDown
    Inherits NumericUpDown
End Class
