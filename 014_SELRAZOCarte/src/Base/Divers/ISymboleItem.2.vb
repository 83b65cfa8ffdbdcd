' Declares a symbol item with an ID, group, read-only MyMIS.ShapesEnum type, points, background,
' rotation, tension, MyTriPoint position and MyRectangleF bounds. It draws onto a Graphics, moves
' by integer offsets, inflates by a Double factor, a factor about a MyTriPoint centre or a
' MyRectangleF, and hit-tests integer coordinates.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SELRAZO.Utilities.Formats.MIS
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Parseur

Imports SELRAZO.Carte.Base.Symboles
Imports SELRAZO.Carte.Base.Symboles.Labels
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Rapports
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base

Namespace Base.Divers
Public Interface ISymboleItem

    Inherits ICloneable

    Property ID() As String
    Property Groupe() As String
    ReadOnly Property TypeItem() As MyMIS.ShapesEnum
    Property Points As MyPoint
    Property Back() As SELRAZO.Utilities.Dessin.MyPathBackground
    Property Index() As Integer
    Property Rotation As Integer
    Property Tension As Integer
    Property Position() As MyTriPoint
    Property Bounds As MyRectangleF

    ''' <summary>
    ''' Fullest Draw overload: two RectangleF plus an explicit SmoothingMode.
    ''' </summary>
    Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As SmoothingMode)
    Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
    Sub Draw(ByVal g As Graphics)

    Sub Translate(ByVal x As Integer, ByVal y As Integer)
    Sub Inflate(ByVal R As Double)
    Sub Inflate(ByVal R As Double, ByVal Centre As MyTriPoint)
    Sub Inflate(ByVal R As MyRectangleF)
    Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean
    Function SetProprietes() As Boolean
End Interface
End Namespace
