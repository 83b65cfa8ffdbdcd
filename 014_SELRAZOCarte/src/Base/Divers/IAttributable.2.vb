' Declares a list (it inherits IList) that is also discretisable, and through IDiscretisable also
' legendable. Its members cover layer visibility, rebuilding a spatial index, bounds in Reel and
' carte terms, item positions and indices found by ID or selection phrase, variables handled by
' name, selection into row ID arrays, querying and saving to MSH paths. Several members take a
' Redraw or Redessine Boolean, so each call site states its own choice.
Imports SELRAZO.Data.Database.Index
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Parseur
Imports SELRAZO.Config
Imports SELRAZO.Geocodage
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base.Symboles.Labels
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Rapports
Imports SELRAZO.Carte.Base

Imports System.IO
Imports System.Xml.XPath
Imports System.Xml.Serialization

Namespace Base.Divers
Public Interface IAttributable
    Inherits IDiscretisable, IList

    ''' <summary>
    ''' Parameterised property: both reading and assigning it pass a Redraw argument, as in
    ''' IsCoucheVisible(False) = True.
    ''' </summary>
    Property IsCoucheVisible(ByVal Redraw As Boolean) As Boolean
    Sub ReBuildSpatialIndex()
    ''' <summary>
    ''' Matches ICarte.ReBuildSpatialIndex exactly, taking an ICarte and a MyRectangleF of visible
    ''' Reel bounds.
    ''' </summary>
    Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As MyRectangleF)
    Sub SetVisible(ByVal Redraw As Boolean)
    Function GetListeCalques() As MyStringArray
    Sub RemoveCalques()
    Function SetZoomProprietes() As Boolean
    Function GetReelBounds() As MyRectangleF
    Function GetCarteBounds() As MyRectangleF
    Function GetPosition(ByVal Index As Integer) As MyTriPoint
    Function GetIndexItem(ByVal ID As String) As Integer
    Function GetArrayIndexFromSelection(ByVal Phrase As String) As ArrayList
    Sub ChangeRapportObjects(ByVal R As Double)
    Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
    Sub SetIDIndex(ByVal Index As Integer)
    Sub ClearVariables()
    Sub DataBind(ByVal Redessine As Boolean)
    Sub RenameCouche(ByVal NewPath As String)
    ''' <summary>
    ''' Fully qualified because MyVariables and MyVariable also exist in the imported
    ''' SELRAZO.Carte.Base.Variables.
    ''' </summary>
    Sub InitVariables(ByVal Vars As SELRAZO.Parseur.MyVariables)
    Sub Redraw()
    Sub AddVariable(ByVal Var As SELRAZO.Parseur.MyVariable)
    ''' <summary>
    ''' Takes SELRAZO.Data.Database.Index.MyRowIDArray, whereas SelectRegion and SelectALL return
    ''' SELRAZO.Config.Index.MyRowIDArray; the namespaces differ, so these are distinct types
    ''' despite the shared name.
    ''' </summary>
    Sub SetResultatRechercheMultiple(ByVal A As SELRAZO.Data.Database.Index.MyRowIDArray)
    Sub SetIDVar(ByVal NomVar As String)
    Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String)
    Sub ModifieVariable(ByVal NomVar As String)
    Sub SetDiagrammesVar(ByVal NomVar As String, ByVal Forced As Boolean, ByVal Redessine As Boolean)
    Sub SetValeurVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean)
    Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean)
    Sub SetCategorieVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean)
    Sub SauverMSH(ByVal Path As String)
    Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndex As ArrayList)
    Function SelectRegion(ByVal R As Region, ByVal TI As Fonctions.TypeIntersection) As SELRAZO.Config.Index.MyRowIDArray
    Function SelectALL() As SELRAZO.Config.Index.MyRowIDArray
    Sub Rechercher()
    Sub ActiverCouche()
    Sub OrienteClockWise()

End Interface
End Namespace
