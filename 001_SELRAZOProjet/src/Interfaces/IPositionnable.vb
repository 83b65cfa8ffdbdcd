Imports System.Drawing
Namespace Interfaces
    Public Interface IPositionnable
        'Methode de déplacement d'un outil
        Property PositionObjet() As Point
    End Interface
End Namespace
