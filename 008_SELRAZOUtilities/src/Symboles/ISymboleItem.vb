' Declares a cloneable shape item. It carries identity (ID, Groupe, Index), a read-only MyMIS
' shape type, and geometry in Points, Position, Bounds, Rotation and Tension, plus a background.
' It draws with or without target rectangles and a SmoothingMode, moves by integer offsets, and is
' inflated by a Double, by a Double about a centre, or to a MyRectangleF. IsOnItem hit-tests
' integer coordinates.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Dessin

Namespace Symboles
Public Interface ISymboleItem
    Inherits ICloneable
    Property ID() As String
    Property Groupe() As String
    ReadOnly Property TypeItem() As Utilities.Formats.MIS.MyMIS.ShapesEnum
    Property Points() As MyPoint
    Property Back() As MyBackground
    Property Index() As Int32
    Property Rotation() As Int32
    Property Tension() As Int32
    Property Position() As Parseur.GeoProjections.MyTriPoint
    Property Bounds() As Parseur.GeoProjections.MyRectangleF
    Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As SmoothingMode)
    Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As RectangleF, ByVal R As System.Drawing.RectangleF)
    Overloads Sub Draw(ByVal g As System.Drawing.Graphics)
    Sub Translate(ByVal x As Int32, ByVal y As Int32)
    Sub Inflate(ByVal R As Double)
    Sub Inflate(ByVal R As Double, ByVal Centre As Parseur.GeoProjections.MyTriPoint)
    Sub Inflate(ByVal R As Parseur.GeoProjections.MyRectangleF)
    Function IsOnItem(ByVal x As Int32, ByVal y As Int32) As Boolean
    Function SetProprietes() As Boolean
End Interface
End Namespace
