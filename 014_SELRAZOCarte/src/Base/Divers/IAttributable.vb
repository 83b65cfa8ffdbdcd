' Declares an indexable collection of items that must also satisfy IDiscretisable and, through it,
' IRapportable and ILegendable, as well as the non-generic IList. Implementers carry a spatial
' index, a projection, visibility, opacity and zoom limits. They also load values and variables,
' select regions and save MSH output. SelectRegion returns a MyRowIDArray, which is the type
' SauverMSHSelection accepts, so a selection can be passed straight on.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config

Namespace Base.Divers
Public Interface IAttributable
    Inherits IDiscretisable, IList

    Property CarteControl() As CartesControl
    ''' <summary>
    ''' Default indexer keyed by an Integer that returns MyCoucheItemFactory, the same type that
    ''' ICoucheItemMSH.Clone returns.
    ''' </summary>
    Default ReadOnly Property ItemByPositionDansFichier(ByVal Index As Integer) As MyCoucheItemFactory
    Property Graphs() As MyGraphs
    Property TreeQuadIndex() As MyQuadTripointIndex(Of IQuadObject)
    Property Projection() As IProjection
    ''' <summary>
    ''' A parameterized property: both the getter and the setter receive the Redraw flag, so even a
    ''' read has to pass one.
    ''' </summary>
    Property IsCoucheVisible(ByVal Redraw As Boolean) As Boolean

    Sub LoadAsyncSpatialIndex()
    Sub ReBuildSpatialIndex()
    ''' <summary>
    ''' Has the same signature as ICarte.ReBuildSpatialIndex, taking the map, its visible bounds as
    ''' a MyRectangleF and an async flag.
    ''' </summary>
    Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As MyRectangleF, ByVal IsAsync As Boolean)
    Sub SetVisible(ByVal Redraw As Boolean)
    Function GetListeCalques() As MyStringArray
    Sub RemoveCalques()

    Property Opacite() As Integer
    Function SetOpacite() As Boolean
    Property ZoomLimiteSup() As Double
    Property ZoomLimiteInf() As Double
    Function SetZoomProprietes() As Boolean

    Function GetReelBounds() As MyRectangleF
    Function GetCarteBounds() As MyRectangleF
    Function GetPosition(ByVal Index As Integer) As MyTriPoint
    Function GetIndexItem(ByVal ID As String) As Integer
    Sub ChangeRapportObjects(ByVal R As Double)
    Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
    Sub SetIDIndex(ByVal Index As Integer)
    Sub ClearVariables()
    Sub DataBind(ByVal Redessine As Boolean)
    Sub RenameCouche(ByVal NewPath As String)
    ''' <summary>
    ''' Takes Parseur.MyVariables, which is a different type from the Base.Variables.MyVariables
    ''' exposed by IDiscretisable.Variables.
    ''' </summary>
    Sub InitVariables(ByVal Vars As Parseur.MyVariables)
    Sub RedrawIABase()
    Sub RedrawIA()
    Sub RedrawIA(ByVal MovableOnly As Boolean)
    Sub OuvreValeur(ByVal Path As String, ByVal iID As Integer, ByVal iVal As Integer, ByVal Redessine As Boolean)
    Sub OuvreValeurFonction(ByVal Path As String, ByVal IndexID As Integer, ByVal Redessine As Boolean)
    Sub AddVariable(ByVal Var As Parseur.MyVariable)
    Sub SetIDVar(ByVal NomVar As String)
    Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String)
    Sub ModifieVariable(ByVal NomVar As String)
    Sub SetDiagrammesVar(ByVal NomVar As String, ByVal Forced As Boolean, ByVal Redessine As Boolean)
    Sub SetValeurVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean)
    Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean)
    Sub SetCategorieVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean)
    Sub SauverMSH(ByVal Path As String)
    Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndex As Config.Index.MyRowIDArray)
    Function SelectRegion(ByVal RF As List(Of MyRectangleF), ByVal TI As Fonctions.TypeIntersection) As Config.Index.MyRowIDArray
    Sub Rechercher()
    Sub ActiverCouche()
    Sub OrienteClockWise()
End Interface
End Namespace
