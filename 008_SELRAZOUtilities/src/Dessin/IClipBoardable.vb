' Declares drawing and copying for shareable objects: draw along one GraphicsPath, along an array
' of paths or at an x, y point; take properties from another instance; compare with Egale; and
' clone fully or through CloneSansPositions.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Dessin

Namespace Dessin
Public Interface IClipBoardable
    Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As GraphicsPath, ByVal Closed As Boolean)
    Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As GraphicsPath, ByVal Closed As Boolean)
    Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double)
    Sub GetProprietesFrom(ByVal Ob As IClipBoardable)
    Function Egale(ByVal Ob As IClipBoardable) As Boolean
    Function Clone() As Object
    Function CloneSansPositions(ByVal Ob As Object) As Object
End Interface
End Namespace
