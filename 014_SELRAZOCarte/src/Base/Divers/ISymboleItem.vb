' Declares a symbol shape that has an ID, a group, a shape type, points, a background, rotation,
' tension and position, and that can be drawn, moved, inflated and hit-tested.
Imports Selrazo.Parseur.GeoProjections
Imports System.Drawing

Namespace Base.Divers
''' <summary>
''' Inherits ICloneable, so implementers must also supply Clone returning Object.
''' </summary>
Public Interface ISymboleItem
    Inherits ICloneable

    Property ID() As String
    Property Groupe() As String
    ReadOnly Property TypeItem() As Utilities.Formats.MIS.MyMIS.ShapesEnum
    Property Points() As MyPoint
    Property Back() As Utilities.Dessin.MyBackground
    Property Index() As Integer
    Property Rotation() As Integer
    Property Tension() As Integer
    Property Position() As MyTriPoint
    Property Bounds() As MyRectangleF

    'Redefini Dans toute les classe
    Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As System.Drawing.Drawing2D.SmoothingMode)
    Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
    Sub Draw(ByVal g As Graphics)

    Sub Translate(ByVal x As Integer, ByVal y As Integer)
    ''' <summary>
    ''' Three Inflate overloads: by a ratio, by a ratio about a MyTriPoint centre, or by a
    ''' MyRectangleF.
    ''' </summary>
    Sub Inflate(ByVal R As Double)
    Sub Inflate(ByVal R As Double, ByVal Centre As MyTriPoint)

    Sub Inflate(ByVal R As MyRectangleF)
    ''' <summary>
    ''' Hit test at Integer coordinates, which matches the Integer offsets that Translate takes.
    ''' </summary>
    Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean
    Function SetProprietes() As Boolean
End Interface
End Namespace
