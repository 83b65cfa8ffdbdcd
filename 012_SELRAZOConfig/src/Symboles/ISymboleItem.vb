' Declares a drawable symbol element with an identifier, group, shape kind, points, background,
' index, rotation, rounding tension, position and bounds. Callers draw it with or without two
' rectangles and a smoothing mode, and move it by x and y. They resize it through Inflate with a
' factor, a factor and a centre, or a rectangle, and test whether a point lies on it.
Namespace Symboles

    Public Interface ISymboleItem
        Inherits ICloneable

        Property ID As String
        Property Groupe As String
        ReadOnly Property TypeItem() As Formats.MIS.MyMIS.ShapesEnum
        Property Points() As MyPoint
        Property Back() As MyBackground
        Property Index() As Integer

        Property Rotation() As Integer
        Property Tension() As Integer ' Type d'arrondi
        Property Position() As MyTriPoint
        Property Bounds() As MyRectangleF

        Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As Drawing2D.SmoothingMode)
        Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
        Sub Draw(ByVal g As Graphics)
        Sub Translate(ByVal x As Integer, ByVal y As Integer)
        Sub Inflate(ByVal R As Double)
        Sub Inflate(ByVal R As Double, ByVal Centre As MyTriPoint)
        Sub Inflate(ByVal R As MyRectangleF)

        Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean

    End Interface

End Namespace
