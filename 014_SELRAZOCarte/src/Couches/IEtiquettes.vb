' Declares a label: copying properties from another label or a clipboard object, producing its
' syntax string, drawing at a point, by default or along a GraphicsPath, hit-testing, and cloning
' with or without positions.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SELRAZO.Parseur

Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Symboles.Labels
Imports SELRAZO.Carte.Base.Symboles
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base

Namespace Couches
Public Interface IEtiquettes
    Sub GetProprietesFromSansTexte(ByVal B As IEtiquettes)
    Sub GetProprietesFrom(ByVal Ob As SELRAZO.Utilities.Dessin.IClipBoardable)

    Function GetSyntaxeCOUCHEMSH() As String
    ''' <summary>
    ''' Takes SELRAZO.Parseur variables and returns a Boolean.
    ''' </summary>
    Function SetEtiquette(ByVal Vars As SELRAZO.Parseur.MyVariables) As Boolean
    Sub Draw(ByVal g As Graphics, ByVal x As Double, ByVal y As Double)
    Sub Draw(ByVal g As Graphics)
    Sub Draw(ByVal g As Graphics, ByVal Pa As GraphicsPath)
    Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean
    Sub SetRetiquette(ByVal g As System.Drawing.Graphics, ByVal Texte As String)
    Function Clone() As Object
    ''' <summary>
    ''' CloneSansPositions and CloneAvecPositionsRelative take an Object argument besides the
    ''' instance and return Object, so callers cast.
    ''' </summary>
    Function CloneSansPositions(ByVal Ob As Object) As Object
    Function CloneAvecPositionsRelative(ByVal Ob As Object) As Object
    Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
End Interface
End Namespace
