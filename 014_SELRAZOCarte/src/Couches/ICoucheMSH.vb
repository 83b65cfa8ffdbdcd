' Declares four contracts. ICoucheMSH is an IList-based collection of items with text elements,
' and ICoucheItemMSH is one of those items. IEtiquettes is a single element carrying text, font,
' background, arrow and position properties. ICoucheGroupeMSH is a String-keyed group.
' ICoucheMSH.GetItem returns an ICoucheItemMSH, an item's GetEtiquette returns an IEtiquettes, and
' both ICoucheItemMSH.Parent and IEtiquettes.ParentObjet lead back to a MyCoucheFactory.
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Fichiers
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Carte.Couches.Etiquettes
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Carte.Legendes
Imports Selrazo.Config

Namespace Couches
''' <summary>
''' Through IEtiquettable, it also carries IAttributable, IDiscretisable, IRapportable, ILegendable
''' and IList, so an implementer must supply all of their members.
''' </summary>
Public Interface ICoucheMSH
    Inherits Base.Divers.IEtiquettable


    ''' <summary>
    ''' Read-only here, but read-write on ICoucheItemMSH.
    ''' </summary>
    ReadOnly Property IsOpenPTS() As Boolean
    Property FichierSourceMSH() As String

    Sub ChangeProprietesItems()

    Function ItemExiste(ByVal ID As String) As Boolean
    Function GetFreeID(ByVal Suffixe As String) As String
    Function RecreerTableSELRAZO(ByVal Path As String) As Boolean
    Sub SavePathSELRAZO()
    Sub SetLibrairieEtNom()
    Function OpenPathMIGetMSH(ByVal GR As String) As Boolean
    ''' <summary>
    ''' Takes an IsDraw flag and returns a Boolean, like the parameterless IsDessine and
    ''' IsAllDessine declared after it.
    ''' </summary>
    Function SetDessine(ByVal IsDraw As Boolean) As Boolean
    Function IsDessine() As Boolean
    Function IsAllDessine() As Boolean
    Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean
    Function GetItem(ByVal x As Integer, ByVal y As Integer) As ICoucheItemMSH

    ''' <summary>
    ''' Open and Close members come in pairs for PTS, PTS items and paths.
    ''' </summary>
    Sub OpenPTS()
    Sub ClosePTS()
    Sub OpenPTSItems()
    Sub ClosePTSItems()
    Sub OpenPaths()
    Sub ClosePaths()
    ''' <summary>
    ''' The full overload takes the path, ByVars, a MyTable and an ID index explicitly, although
    ''' IRapportable also exposes TableSELRAZO and IDIndex as properties.
    ''' </summary>
    Sub TriMSH(ByVal Path As String, ByVal ByVars As String, ByVal TableSELRAZO As MyTable, ByVal IDIndex As Integer)
    Sub TriMSH()
    Sub Draw(ByVal g As Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF)
    Sub Draw(ByVal g As Graphics)
    Sub DrawLegende(ByVal g As Graphics)
    Sub DrawGraphLegende(ByVal g As Graphics)
    Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
    Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
    ''' <summary>
    ''' A plain Sub rather than IDisposable.Dispose, because nothing in this interface's inheritance
    ''' chain is IDisposable, so a Using block cannot take an ICoucheMSH reference.
    ''' </summary>
    Sub Dispose()
End Interface

''' <summary>
''' Its Clone returns MyCoucheItemFactory, which is the type IAttributable's default indexer yields.
''' </summary>
Public Interface ICoucheItemMSH
    Inherits Base.Divers.IItemDiscretisable

    Property Parent() As MyCoucheFactory
    Property Identifiant() As String
    Property IndexPostionDansFichier() As Integer
    Property IsMissing() As Boolean
    Property IsOpenPTS() As Boolean
    Property Valeur() As String
    ''' <summary>
    ''' Has the same signature as IAttributable.SetIDIndex.
    ''' </summary>
    Sub SetIDIndex(ByVal Index As Integer)
    Function GetTexte(ByVal St As String) As String
    Function GetVars() As Base.Variables.MyVariables
    Function GetVarsSup() As Base.Variables.MyVariables

    Sub OpenPTS()
    Sub ClosePTS()
    Sub OpenPath()
    Sub DrawLegende(ByVal g As Graphics, ByVal R As RectangleF)
    ''' <summary>
    ''' One overload takes a RealScreenBounds RectangleF and the other takes an IsFiltreApplied
    ''' flag.
    ''' </summary>
    Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF)
    Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal IsFiltreApplied As Boolean)
    ''' <summary>
    ''' Reports its outcome through the ByRef Resultat, so the caller reads it from the variable it
    ''' passed in.
    ''' </summary>
    Sub Etiquette_ResFiltre(ByVal Filtre As String, ByRef Resultat As Boolean)
    ''' <summary>
    ''' Hit tests come with or without an ID, and the GetEtiquette overloads follow the same
    ''' pattern.
    ''' </summary>
    Function IsOnEtiquette(ByVal ID As String, ByVal PositionSouris As Point) As Boolean
    Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean
    Function GetEtiquette(ByVal ID As String, ByVal PositionSouris As Point) As IEtiquettes
    Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes
    ''' <summary>
    ''' Needs a Graphics to produce the Region.
    ''' </summary>
    Function GetRegionEtiquette(ByVal g As Graphics, ByVal ID As String) As Region
    Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
    Sub SetValeurIndex()
    Sub SetCategorieIndex()

    Function Clone() As MyCoucheItemFactory
    Sub Dispose()
End Interface

''' <summary>
''' A standalone interface that inherits none of the others; IEtiquettable's default property and
''' its GetEtiquette return this type.
''' </summary>
Public Interface IEtiquettes
    Property oCartes() As Base.MyCartes
    Property TypeParent() As Fonctions.TypeDeParent
    Property ParentObjet() As Couches.MyCoucheFactory
    Property ID() As String
    Property FusionID() As String
    Property NomCoucheParent() As String
    Property Label() As String
    Property REtiquette() As System.Drawing.RectangleF
    Property T() As Selrazo.Utilities.Dessin.MyTexte
    Property PositionTemporaire() As System.Drawing.Point
    Property PositionRelative() As System.Drawing.Point
    Property Marge() As System.Drawing.Size
    Property MacroTexte() As String
    Property Texte() As String
    Property F() As System.Drawing.Font
    Property BackTexte() As Selrazo.Utilities.Dessin.MyBackground
    Property IsAffiche() As Boolean
    Property EpObjet() As Integer
    Property Angle() As Integer
    Property TriIndex() As Integer
    Property IsTriAscendant() As Boolean
    Property Back() As Selrazo.Utilities.Dessin.MyBackground
    Property Fleche() As Selrazo.Utilities.Dessin.MyFleche
    Property PosText() As Selrazo.Utilities.Dessin.MyTexte.TypePositionTexte
    Property Filtre() As String
    Property IsArc() As Boolean
    Property Arc() As Selrazo.Utilities.Titres.MyTexteArc
    Property IsChevauchement() As Boolean
    Property IsFusionFond() As Boolean
    Property Opacite() As Integer

    ''' <summary>
    ''' GetProprietesFromSansTexte takes a concrete MyEtiquette, whereas GetProprietesFrom accepts
    ''' any IClipBoardable.
    ''' </summary>
    Sub GetProprietesFromSansTexte(ByVal B As MyEtiquette)
    Sub GetProprietesFrom(ByVal Ob As Utilities.Dessin.IClipBoardable)
    Function GetSyntaxeCOUCHEMSH() As String
    Function SetEtiquette(ByVal Vars As Parseur.MyVariables) As Boolean
    Function SetOpacite() As Boolean

    ''' <summary>
    ''' Five Draw overloads: plain, at x and y, with a list of MyEtiquette children, at x and y with
    ''' children, or along a GraphicsPath.
    ''' </summary>
    Sub Draw(ByVal g As Graphics, ByVal x As Double, ByVal y As Double)
    Sub Draw(ByVal g As Graphics, ByVal x As Double, ByVal y As Double, ByVal ListeChilds As List(Of MyEtiquette))
    Sub Draw(ByVal g As Graphics, ByVal ListeChilds As List(Of MyEtiquette))
    Sub Draw(ByVal g As Graphics)
    Sub Draw(ByVal g As Graphics, ByVal Pa As Drawing2D.GraphicsPath)

    Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean
    ''' <summary>
    ''' Takes a Graphics together with the text, although REtiquette can also be assigned directly.
    ''' </summary>
    Sub SetRetiquette(ByVal g As Graphics, ByVal Texte As String)

    ''' <summary>
    ''' All three clone variants return Object, and the two named ones also take an Object argument.
    ''' </summary>
    Function Clone() As Object
    Function CloneSansPositions(ByVal Ob As Object) As Object
    Function CloneAvecPositionsRelative(ByVal Ob As Object) As Object
End Interface

''' <summary>
''' A standalone String-keyed contract; its Clone returns Object, and its Dispose is a plain Sub
''' rather than IDisposable.Dispose.
''' </summary>
Public Interface ICoucheGroupeMSH
    Sub Remove(ByVal Cle As String)
    Function CleExiste(ByVal Cle As String) As Boolean
    Sub OpenPathMIGetMSH()
    Sub SavePathSELRAZO()
    Function EnregistrerGroupeSous(ByVal NomGR As String) As Boolean
    Sub Draw(ByVal g As Graphics)
    Sub DrawLegende(ByVal g As Graphics)
    Function Clone() As Object
    Sub Dispose()

End Interface
End Namespace
