Imports System.Drawing
Namespace Interfaces
    ''' <summary>
    ''' A tool the canvas resizes by its corner handles instead of moving it by its centre.
    ''' </summary>
    Public Interface IBoundable
        Property Bounds() As Rectangle
    End Interface
End Namespace
