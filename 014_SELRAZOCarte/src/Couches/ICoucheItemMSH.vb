' Declares an item: ID index, text and variable lookup, open and close pairs, drawing itself, its
' legend and its labels, and hit-testing the object at Single coordinates or its labels at a
' Point.
Imports System.Drawing

Imports SELRAZO.Carte.Base.Symboles
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base

Namespace Couches
Public Interface ICoucheItemMSH
    Sub SetIDIndex(ByVal Index As Integer)
    Function GetTexte(ByVal St As String) As String
    Function GetVars() As SELRAZO.Carte.Base.Variables.MyVariables
    Function GetVarsSup() As SELRAZO.Carte.Base.Variables.MyVariables
    Sub OpenPTS()
    Sub ClosePTS()
    Sub OpenPath()
    Sub DrawLegende(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.RectangleF)
    Sub Draw(ByVal g As System.Drawing.Graphics)
    ''' <summary>
    ''' The two DrawEtiquette overloads differ only in the third argument: a RectangleF bound or an
    ''' IsFiltreApplied flag.
    ''' </summary>
    Sub DrawEtiquette(ByVal g As System.Drawing.Graphics, ByVal ID As String, ByVal RealScreenBounds As System.Drawing.RectangleF)
    Sub DrawEtiquette(ByVal g As System.Drawing.Graphics, ByVal ID As String, ByVal IsFiltreApplied As Boolean)
    Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean
    Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes
    Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean

    Function Clone() As Object
    Sub Dispose()

End Interface
End Namespace
