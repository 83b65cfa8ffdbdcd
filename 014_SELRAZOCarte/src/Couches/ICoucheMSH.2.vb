' Declares the item-holding layer: removing by index or name, ID checks and free IDs, opening and
' closing point data for itself and its items, sorting, drawing the layer, labels and legends,
' hit-testing items, legends and labels, and cloning, disposal and serialization data. GetItem
' hands back an ICoucheItemMSH, which links this interface to the item one.
Imports System.Drawing
Imports System.ComponentModel
Imports SELRAZO.Data
Imports SELRAZO.Parseur.GeoProjections

Imports SELRAZO.Carte.Base.Symboles
Imports SELRAZO.Carte.Base.Symboles.Labels
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Rapports
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base

Imports SELRAZO.Carte.Couches.Graphes

Namespace Couches

Public Interface ICoucheMSH

    ReadOnly Property IsOpenPTS() As Boolean

    Sub Remove(ByVal Index As Integer)
    Sub Remove(ByVal Nom As String)
    Sub ChangeProprietesItems()
    Function ItemExiste(ByVal ID As String) As Boolean
    Function GetFreeID(ByVal Suffixe As String) As String
    Sub SetParentCarte(ByVal Cs As MyCartes)
    Sub SetIDIndex(ByVal Index As Integer)
    Sub CalculeSTATS()
    ''' <summary>
    ''' Same shape as IDiscretisable.GetVecteurValeur(Var), but names
    ''' SELRAZO.Carte.Base.Variables.MyVariable in full.
    ''' </summary>
    Function GetVecteurValeur(ByVal Var As SELRAZO.Carte.Base.Variables.MyVariable) As ArrayList

    Function RecreerTableSELRAZO(ByVal Path As String) As Boolean

    Sub SavePathSELRAZO()
    Sub SetLibrairieEtNom()
    ''' <summary>
    ''' Takes a group name and returns a Boolean, unlike ICoucheGroupeMSH's parameterless Sub of the
    ''' same name.
    ''' </summary>
    Function OpenPathMIGetMSH(ByVal GR As String) As Boolean
    ''' <summary>
    ''' Puts NomGR ahead of the three arguments that ICoucheGroupeMSH.SaveAs takes.
    ''' </summary>
    Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean)
    Function SetDessine(ByVal IsDraw As Boolean) As Boolean
    Function IsDessine() As Boolean
    Function IsAllDessine() As Boolean
    Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean
    Function GetItem(ByVal x As Integer, ByVal y As Integer) As ICoucheItemMSH
    Sub OpenPTS()
    Sub OpenPTSItems()
    Sub ClosePTS()
    Sub ClosePTSItems()
    Sub OpenPaths()

    ''' <summary>
    ''' The full TriMSH takes a path, sort variables, a MyTable and an ID index; the other overload
    ''' takes none.
    ''' </summary>
    Sub TriMSH(ByVal Path As String, ByVal ByVars As String, ByVal TaSELRAZO As MyTable, ByVal IDIndex As Integer)
    Sub TriMSH()

    Sub Draw(ByVal g As Graphics, ByVal RealScreenBounds As RectangleF)
    Sub Draw(ByVal g As Graphics)
    Sub DrawEtiquettes(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF)
    Sub DrawLegende(ByVal g As Graphics)
    Sub DrawGraphLegende(ByVal g As Graphics)
    Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
    Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean
    Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean
    Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes
    Function Clone() As Object
    Sub Dispose()

    Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

End Interface

End Namespace
