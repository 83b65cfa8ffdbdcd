' Holds the part of the map collection that handles hit-testing under the mouse, copying and
' disposal, serialization, and the layer option menu. Hit-testing works in two steps: a spatial
' index narrows the candidate labels, then each map item confirms the hit; the legend and report
' tests delegate to the layer groups and the attribute object that is passed in. The three copy
' routines build a new instance field by field and re-point each cloned layer group back at that
' new instance. GetProprietesFrom does the same copy in place into an existing instance. The
' index-based lookups only hold if the ID index and the spatial index are rebuilt after the items
' change. The ICalque members share one numbering of ten options (0–9) across the option names,
' the actions and the thumbnails.
#Region "Imports"

Imports System.Runtime.CompilerServices
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Collections
Imports System.Collections.Generic
Imports System.Runtime.Serialization
Imports SELRAZO.Carte.Tableaux
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Maps
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Fonctions
Imports SELRAZO.Carte.Base.Definitions
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base.Transformations
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Couches
	Imports SELRAZO.Carte.Formes.Dessin.Outil
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Commentaires
Imports SELRAZO.Carte.Serialisation


#End Region 'Imports

Namespace Base
Partial Public Class MyCartes
Inherits CollectionBase
Implements ICloneable
Implements IDisposable
Implements ISerializable
Implements ICalque, IDiscretisable, IAttributable, ILegendable, IEtiquettable, IDrawable, IRapportable, IRequetable, SELRAZO.Utilities.Tableaux.ITableauAble, ICarte

	#Region "Méthodes Etiquette"
	'Procédure qui calcule la ou les étiquettes sous la souris
#Region "Etiquettes"
	''' <summary>
	''' Each key of LQE is a label type that has its own spatial index. Each index is queried with a
	''' 1×1 rectangle centred on the cursor; for a cursor at (100, 40) that rectangle starts at
	''' (99.5, 39.5). Every candidate found is then checked exactly with IsOnEtiquette, and the
	''' first confirmed hit is returned. When labels overlap, the order in which LQE is enumerated
	''' and the order of the query results decide which label wins.
	''' </summary>
	Public Function GetEtiquette(ByVal PositionSouris As Point) As Couches.IEtiquettes Implements Base.Divers.IEtiquettable.GetEtiquette


		' LQE is enumerated as DictionaryEntry pairs, so the key has to be cast back to String
		' before it can be used to index LQE again.
		For Each de As DictionaryEntry In LQE
			'On récupère les éléments de l'index spatial qui sont à cet emplacement
			Dim IdxTypeEtiq As String = CType(de.Key, String)
			' The quad query only filters by bounding box; a candidate can still miss the actual
			' label shape, which is why each one is re-tested below.
			Dim IdxRes As List(Of IQuadObject) = LQE.Item(IdxTypeEtiq).Query(New MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
			For i As Integer = 0 To IdxRes.Count - 1
				' Row from the index is used directly as a position in this collection, so the
				' spatial index must be rebuilt whenever items are added, removed or reordered,
				' otherwise it points at the wrong item.
				Dim oCarte As MyCarte = Me.Item(IdxRes(i).Row)
				If oCarte.IsOnEtiquette(IdxTypeEtiq, PositionSouris) Then
					Return oCarte.GetEtiquette(IdxTypeEtiq, PositionSouris)
				End If
			Next
		Next
		' Returning Nothing means no label lies under the cursor; callers must test for it.
		Return Nothing
	End Function
#End Region '	Etiquettes
#End Region 'Méthodes Etiquette

#Region "Méthodes Setting Cartes"

	''' <summary>
	''' Each legend test accepts a null IA and returns False instead of failing. This one also
	''' returns False when there are no interval classes, before any legend geometry is consulted.
	''' </summary>
	Public Function IsOnLegendeAnalyse(ByVal IA As IAttributable, ByVal x As Integer, ByVal y As Integer) As Boolean
		If Not IA Is Nothing AndAlso Not IA.Intervals Is Nothing AndAlso IA.Intervals.Count > 0 Then
			If IA.Intervals.mLegends.IsOnObject(x, y) Then
				Return True
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' The diagram legend is only tested when it holds at least one entry.
	''' </summary>
	Public Function IsOnLegendeDiagrammes(ByVal IA As IAttributable, ByVal x As Integer, ByVal y As Integer) As Boolean
		If Not IA Is Nothing AndAlso Not IA.Graphs Is Nothing AndAlso IA.Graphs.mLegend.Count <> 0 Then
			If IA.Graphs.mLegend.IsOnObject(x, y) Then
				Return True
			End If
		End If
		Return False
	End Function

	''' <summary>
	''' Uses the same guard as the diagram legend test, a non-empty mLegend, but then tests the
	''' graph area of mGraphLegend rather than the legend entries.
	''' </summary>
	Public Function IsOnGraphDiagramme(ByVal IA As IAttributable, ByVal x As Integer, ByVal y As Integer) As Boolean
		If Not IA Is Nothing AndAlso Not IA.Graphs Is Nothing AndAlso IA.Graphs.mLegend.Count <> 0 Then
			Return IA.Graphs.mGraphLegend.IsOnGraph(x, y)
		End If
		Return False
	End Function

	''' <summary>
	''' A graph legend that is not displayed (IsAffiche False) can never be hit, even if the point
	''' lies inside it.
	''' </summary>
	Public Function IsOnLegendeGraph(ByVal IA As IAttributable, ByVal x As Integer, ByVal y As Integer) As Boolean
		If Not IA Is Nothing AndAlso Not IA.Intervals Is Nothing AndAlso IA.Intervals.Count > 0 AndAlso IA.Intervals.mGraphLegend.IsAffiche Then
			Return IA.Intervals.IsOnGraph(x, y)
		End If
		Return False
	End Function

	''' <summary>
	''' The standalone reports in mRapportStat are checked first, then the reports owned by
	''' polygons, cities, networks and flows, in that order; the first hit ends the search.
	''' </summary>
	Public Function IsOnRapport(ByVal x As Integer, ByVal y As Integer) As Boolean
		For Each ra As Couches.Rapports.MyRapportStatistique In mRapportStat
			If ra.IsOnRapport(x, y) Then
				Return True
			End If
		Next
		If mPolygones.IsOnRapport(x, y) Then Return True
		If mVilles.IsOnRapport(x, y) Then Return True
		If mReseaux.IsOnRapport(x, y) Then Return True
		If mFlux.IsOnRapport(x, y) Then Return True
		Return False
	End Function
	''' <summary>
	''' The order here differs from IsOnRapport: the layer groups are searched first and
	''' mRapportStat last. When a standalone report and a polygon report overlap, IsOnRapport is
	''' True and the polygon report is the one returned.
	''' </summary>
	Public Function GetRapport(ByVal x As Integer, ByVal y As Integer) As Couches.Rapports.MyRapportStatistique
		If mPolygones.IsOnRapport(x, y) Then Return mPolygones.GetRapport(x, y)
		If mVilles.IsOnRapport(x, y) Then Return mVilles.GetRapport(x, y)
		If mReseaux.IsOnRapport(x, y) Then Return mReseaux.GetRapport(x, y)
		If mFlux.IsOnRapport(x, y) Then Return mFlux.GetRapport(x, y)
		Return mRapportStat.GetRapport(x, y)
	End Function

	''' <summary>
	''' The layer-specific legend tests also require the attribute object to belong to the matching
	''' layer kind. For example, the network legend is only hit while IA.TypeParent is Reseau.
	''' </summary>
	Public Function IsOnLegendeReseaux(ByVal IA As IAttributable, ByVal x As Integer, ByVal y As Integer) As Boolean
		If mReseaux.mLegend.Count <> 0 AndAlso Not IA Is Nothing AndAlso IA.TypeParent = TypeDeParent.Reseau AndAlso mReseaux.mLegend.IsOnObject(x, y) Then
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' The legend must be non-empty and IA must be polygon-parented; the geometry test runs last,
	''' so it is skipped when the cheaper checks fail.
	''' </summary>
	Public Function IsOnLegendePolygones(ByVal IA As IAttributable, ByVal x As Integer, ByVal y As Integer) As Boolean
		If mPolygones.mLegend.Count <> 0 AndAlso Not IA Is Nothing AndAlso IA.TypeParent = TypeDeParent.Polygone AndAlso mPolygones.mLegend.IsOnObject(x, y) Then
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' Only a circle-parented IA can hit the circle legend.
	''' </summary>
	Public Function IsOnLegendeCercles(ByVal IA As IAttributable, ByVal x As Integer, ByVal y As Integer) As Boolean
		If mCercles.mLegend.Count <> 0 AndAlso Not IA Is Nothing AndAlso IA.TypeParent = TypeDeParent.Cercle AndAlso mCercles.mLegend.IsOnObject(x, y) Then
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' The icon legend does not depend on any attribute object, so it needs no IA parameter.
	''' </summary>
	Public Function IsOnLegendeIcones(ByVal x As Integer, ByVal y As Integer) As Boolean
		If mIcones.mLegend.Count <> 0 AndAlso mIcones.mLegend.IsOnObject(x, y) Then
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' Cities are matched against TypeDeParent.Point, not a city-specific parent type.
	''' </summary>
	Public Function IsOnLegendeVille(ByVal IA As IAttributable, ByVal x As Integer, ByVal y As Integer) As Boolean
		If mVilles.mLegend.Count <> 0 AndAlso Not IA Is Nothing AndAlso IA.TypeParent = TypeDeParent.Point AndAlso mVilles.mLegend.IsOnObject(x, y) Then
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' Flow legend hits require a flow-parented IA and a non-empty legend.
	''' </summary>
	Public Function IsOnLegendeFlux(ByVal IA As IAttributable, ByVal x As Integer, ByVal y As Integer) As Boolean
		If mFlux.mLegend.Count <> 0 AndAlso Not IA Is Nothing AndAlso IA.TypeParent = TypeDeParent.Flux AndAlso mFlux.mLegend.IsOnObject(x, y) Then
			Return True
		End If
		Return False
	End Function

#End Region



	#Region "Constructeurs"

	#Region "Clone"
	''' <summary>
	''' The full copy is made without the spatial-index step, and then the index is built for the
	''' copy. Label hit-testing on the result depends on that rebuild, since GetEtiquette maps index
	''' rows to item positions.
	''' </summary>
	Public Overloads Function Clone() As Object Implements ICloneable.Clone, ICarte.Clone

		Dim NewMyCartes As MyCartes = Me.CloneSansSpatialIndex()

		NewMyCartes.ReBuildSpatialIndex()
        Return NewMyCartes
	End Function

	''' <summary>
	''' Starts from a new MyCartes(False). Each layer group is cloned and then re-parented, through
	''' SetParentCarte or the oC field, to the new instance. Without that step the cloned groups
	''' would still report to the source map. Several fields are assigned directly instead of
	''' cloned: the schemas, mIDIndex, mValeurIndex, mCadreDessin and mLabelCouche.
	''' </summary>
	Public Function CloneSansSpatialIndex() As MyCartes
		Dim NewMyCartes As New MyCartes(False)
		NewMyCartes.onFiche = CType(Me.onFiche.Clone(), Couches.Divers.MyFiche)
		NewMyCartes.mIsUndoRedoPossible = Me.mIsUndoRedoPossible
		NewMyCartes.mIsochrone = CType(Me.mIsochrone.Clone(), Couches.Isochrones.MyIsochrones)
		NewMyCartes.mInterval = CType(Me.mInterval.Clone(), MyIntervals)
		NewMyCartes.mGraphs = CType(Me.mGraphs.Clone(), MyGraphs)
		NewMyCartes.mTitre2 = CType(Me.mTitre2.Clone(), Couches.Titres.MyTitre2s)
		NewMyCartes.mImages = CType(Me.mImages.Clone(), Couches.Images.MyImages)
		NewMyCartes.mEncart = CType(Me.mEncart.Clone(), Couches.Duplication.MyEncarts)
		' Re-parenting has to follow each Clone call, because the cloned encart group would
		' otherwise keep its link to the source map.
		NewMyCartes.mEncart.SetParentCarte(NewMyCartes)
		NewMyCartes.mReseaux = CType(Me.mReseaux.Clone(), Couches.Reseaux.MyGroupesReseaux)
		NewMyCartes.mReseaux.SetParentCarte(NewMyCartes)
		NewMyCartes.mFlux = CType(Me.mFlux.Clone(), Couches.Flux.MyGroupesFlux)
		NewMyCartes.mFlux.SetParentCarte(NewMyCartes)
		NewMyCartes.mObjets = CType(Me.mObjets.Clone(), Couches.Objets.MyGroupesObjets)
		NewMyCartes.mVilles = CType(Me.mVilles.Clone(), Couches.Points.MyGroupesVilles)
		NewMyCartes.mVilles.SetParentCarte(NewMyCartes)
		NewMyCartes.mFlecheNord = CType(Me.mFlecheNord.Clone(), Couches.Geo.MyFlecheNord)
		' The north arrow, scale and dock manager hold their map in oC rather than through
		' SetParentCarte, so that field is set by hand.
		NewMyCartes.mFlecheNord.oC = NewMyCartes
		NewMyCartes.mEchelle = CType(Me.mEchelle.Clone(), Couches.Echelle.MyEchelle)
		NewMyCartes.mEchelle.oC = NewMyCartes
		NewMyCartes.mDockManager = CType(Me.mDockManager.Clone(), Divers.MyDockManager)
		NewMyCartes.mDockManager.oC = NewMyCartes
		NewMyCartes.mPolygones = CType(Me.mPolygones.Clone(), Couches.Polygones.MyGroupesPolygones)
		NewMyCartes.mPolygones.SetParentCarte(NewMyCartes)
		NewMyCartes.mCercles = CType(Me.mCercles.Clone(), Couches.Cercles.MyGroupesCercles)
		NewMyCartes.mCercles.SetParentCarte(NewMyCartes)
		NewMyCartes.mRasters = CType(Me.mRasters.Clone(), Couches.Rasters.MyGroupesRasters)
		NewMyCartes.mRasters.SetParentCarte(NewMyCartes)
		NewMyCartes.mOpenRaster = CType(Me.mOpenRaster.Clone(), Couches.Rasters.MyOpenRaster)
		NewMyCartes.mOpenRaster.SetParentCarte(NewMyCartes)
		NewMyCartes.mIcones = CType(Me.mIcones.Clone(), Couches.Icones.MyIcones)
		NewMyCartes.mRapportStat = CType(Me.mRapportStat.Clone(), Couches.Rapports.MyRapportStatistiques)
		NewMyCartes.mMeridiens = CType(Me.mMeridiens.Clone(), Couches.Geo.MyMeridiens)
		NewMyCartes.mParalleles = CType(Me.mParalleles.Clone(), Couches.Geo.MyParalleles)
		NewMyCartes.mGlobe = CType(Me.mGlobe.Clone(), Couches.Geo.MyGlobe)
		NewMyCartes.mCarte3D = CType(Me.mCarte3D.Clone(), Couches.Carte3D.MyCarte3D)
		NewMyCartes.mTableaux = CType(Me.mTableaux.Clone(), SELRAZO.Utilities.Tableaux.MyTableaux)
		NewMyCartes.mGraphiques = CType(Me.mGraphiques.Clone(), Couches.Graphiques.MyGraphiques)
		' Each fiche is cloned one by one into the new instance's own list, so disposing one map's
		' fiches leaves the other's intact.
		For i As Integer = 0 To Me.mFiches.Count - 1
			NewMyCartes.mFiches.Add(CType(Me.mFiches(i).Clone(), Couches.Divers.MyFiche))
		Next
		' When the source has a layer-bitmap list, it is cloned, re-parented, and its add and
		' remove events are wired to the copy's ChangeCalque. When it has none,
		' InitialiseCalques(True) creates a fresh list instead.
		If Not Me.ListeBMP Is Nothing Then
			NewMyCartes.ListeBMP = CType(Me.ListeBMP.Clone(), Divers.MyBMPCalques)
			NewMyCartes.ListeBMP.SetParent(NewMyCartes)
			AddHandler NewMyCartes.ListeBMP.AddCalque, AddressOf NewMyCartes.ChangeCalque
			AddHandler NewMyCartes.ListeBMP.RemoveCalque, AddressOf NewMyCartes.ChangeCalque
		Else
			NewMyCartes.InitialiseCalques(True)
		End If
		NewMyCartes.mWidth = Me.mWidth
		NewMyCartes.mHeight = Me.mHeight
		NewMyCartes.IsBandeauIGN = Me.IsBandeauIGN
		NewMyCartes.TexteBandeauIGN = Me.TexteBandeauIGN
		NewMyCartes.OrientationBandeau = Me.OrientationBandeau
		' Font is IDisposable, so it is cloned to give each map its own Font object.
		NewMyCartes.PoliceBandeauIGN = CType(Me.PoliceBandeauIGN.Clone(), Font)
		NewMyCartes.CouleurBandeauIGN = Me.CouleurBandeauIGN
		NewMyCartes.LibelleCarte = Me.LibelleCarte
		NewMyCartes.LabelValeur = Me.LabelValeur
		NewMyCartes.NiveauCarte = Me.NiveauCarte
		NewMyCartes.NiveauDetail = Me.NiveauDetail
		NewMyCartes.IDCarte = Me.IDCarte
		NewMyCartes.ValueType = Me.ValueType
		Dim C As MyCarte
		' Items are cloned and added with False as the second argument. ConstruitIDIndex then runs
		' once, after all items are in place.
		For Each C In Me.List
			NewMyCartes.Add(C.Clone(), False)
		Next
		NewMyCartes.ConstruitIDIndex()
		NewMyCartes.mBackGround = CType(Me.mBackGround.Clone(), Divers.MyCadreBackground)
		NewMyCartes.mSchemaCouleur = Me.mSchemaCouleur
		NewMyCartes.mSchemaPuce = Me.mSchemaPuce
		NewMyCartes.mSchemaBordure = Me.mSchemaBordure
		NewMyCartes.mTypeDeSchema = Me.mTypeDeSchema
		NewMyCartes.mIsComplet = Me.mIsComplet
		NewMyCartes.mIsEvaluation = Me.mIsEvaluation
		NewMyCartes.mIsExpire = Me.mIsExpire
		NewMyCartes.Stat = CType(Me.Stat.Clone(), Variables.MyStat)
		NewMyCartes.OrigineBounds = CType(Me.OrigineBounds.Clone(), MyRectangleF)
		NewMyCartes.Bounds = CType(Me.Bounds.Clone(), MyRectangleF)
		NewMyCartes.mTransform = CType(Me.mTransform.Clone(), MyTransforms)
		If Not Me.mProjection Is Nothing Then
			NewMyCartes.mProjection = CType(Me.mProjection.Clone(), IProjection)
		End If
		' The copy gets a new MyTable pointed at the same file rather than a clone of the open
		' table. The path, library and name are then derived from that file by SetLibrairieEtNom.
		If Not Me.TaSELRAZO Is Nothing Then
			NewMyCartes.TaSELRAZO = New SELRAZO.Data.MyTable()
			NewMyCartes.TaSELRAZO.Fichier = Me.TaSELRAZO.Fichier
			NewMyCartes.PathTaSELRAZO = Me.TaSELRAZO.Fichier
			NewMyCartes.SetLibrairieEtNom()
		End If
		NewMyCartes.FichierSourceMSH = Me.FichierSourceMSH
		NewMyCartes.Vars = CType(Me.Vars.Clone(), Variables.MyVariables)
		NewMyCartes.mBack = CType(Me.mBack.Clone(), SELRAZO.Utilities.Dessin.MyPathBackground)
		NewMyCartes.mEtiquettes = CType(Me.mEtiquettes.Clone(), MyEtiquettes)
		' Re-binds the cloned label settings to the copy, so label redraws read from the new map.
		NewMyCartes.mEtiquettes.GetParentObjetFrom(NewMyCartes, False)
		NewMyCartes.mIDIndex = Me.mIDIndex
		NewMyCartes.mValeurIndex = Me.mValeurIndex
		NewMyCartes.PathTaSELRAZO = Me.PathTaSELRAZO
		NewMyCartes.LibTaSELRAZO = Me.LibTaSELRAZO
		NewMyCartes.NomFicTaSELRAZO = Me.NomFicTaSELRAZO
		NewMyCartes.mCadreDessin = Me.mCadreDessin
		NewMyCartes.mLabelCouche = Me.mLabelCouche
		NewMyCartes.mIsCoucheVisible = Me.mIsCoucheVisible
		Return NewMyCartes
	End Function

	''' <summary>
	''' A lighter copy. It clones no layer groups, fiches, bitmap layers or banner settings, and
	''' each item is copied with its own CloneOnlyCartesSansPts.
	''' </summary>
	Public Function CloneOnlyCartesSansPts() As MyCartes
		Dim NewMyCartes As New MyCartes(False)
		NewMyCartes.mWidth = Me.mWidth
		NewMyCartes.mHeight = Me.mHeight
		NewMyCartes.LibelleCarte = Me.LibelleCarte
		NewMyCartes.LabelValeur = Me.LabelValeur
		NewMyCartes.NiveauCarte = Me.NiveauCarte
		NewMyCartes.NiveauDetail = Me.NiveauDetail
		NewMyCartes.IDCarte = Me.IDCarte
		NewMyCartes.ValueType = Me.ValueType
		Dim C As MyCarte
		For Each C In Me.List
			NewMyCartes.Add(C.CloneOnlyCartesSansPts(), False)
		Next
		NewMyCartes.ConstruitIDIndex()
		NewMyCartes.mBackGround = CType(Me.mBackGround.Clone(), Divers.MyCadreBackground)
		NewMyCartes.mSchemaCouleur = Me.mSchemaCouleur
		NewMyCartes.mSchemaPuce = Me.mSchemaPuce
		NewMyCartes.mSchemaBordure = Me.mSchemaBordure
		NewMyCartes.mTypeDeSchema = Me.mTypeDeSchema
		NewMyCartes.mIsComplet = Me.mIsComplet
		NewMyCartes.mIsEvaluation = Me.mIsEvaluation
		NewMyCartes.mIsExpire = Me.mIsExpire
		NewMyCartes.Stat = CType(Me.Stat.Clone(), Variables.MyStat)
		NewMyCartes.OrigineBounds = CType(Me.OrigineBounds.Clone(), MyRectangleF)
		NewMyCartes.Bounds = CType(Me.Bounds.Clone(), MyRectangleF)
		NewMyCartes.mTransform = CType(Me.mTransform.Clone(), MyTransforms)
		If Not Me.mProjection Is Nothing Then
			NewMyCartes.mProjection = CType(Me.mProjection.Clone(), IProjection)
		End If
		If Not Me.TaSELRAZO Is Nothing Then
			NewMyCartes.TaSELRAZO = New SELRAZO.Data.MyTable()
			NewMyCartes.TaSELRAZO.Fichier = Me.TaSELRAZO.Fichier
			NewMyCartes.PathTaSELRAZO = Me.TaSELRAZO.Fichier
			NewMyCartes.SetLibrairieEtNom()
		End If
		NewMyCartes.Vars = CType(Me.Vars.Clone(), Variables.MyVariables)
		NewMyCartes.mBack = CType(Me.mBack.Clone(), SELRAZO.Utilities.Dessin.MyPathBackground)
		NewMyCartes.mEtiquettes = CType(Me.mEtiquettes.Clone(), MyEtiquettes)
		NewMyCartes.mEtiquettes.GetParentObjetFrom(NewMyCartes, False)
		NewMyCartes.mIDIndex = Me.mIDIndex
		NewMyCartes.mValeurIndex = Me.mValeurIndex
		NewMyCartes.PathTaSELRAZO = Me.PathTaSELRAZO
		NewMyCartes.LibTaSELRAZO = Me.LibTaSELRAZO
		NewMyCartes.NomFicTaSELRAZO = Me.NomFicTaSELRAZO
		NewMyCartes.mCadreDessin = Me.mCadreDessin
		NewMyCartes.mLabelCouche = Me.mLabelCouche
		NewMyCartes.mIsCoucheVisible = Me.mIsCoucheVisible
		' The spatial index is rebuilt last, from the copy and its OrigineBounds, because it
		' depends on the items and bounds set above.
		NewMyCartes.ReBuildSpatialIndex(CType(NewMyCartes, ICarte), NewMyCartes.OrigineBounds)
		Return NewMyCartes
	End Function

	''' <summary>
	''' Overwrites this instance in place with copies of Cl's state. Layer groups are cloned and
	''' re-parented to Me. Existing fiches are disposed, and the existing bitmap list is disposed
	''' when Cl supplies a new one. Existing items are cleared and replaced by clones.
	''' </summary>
	Public Sub GetProprietesFrom(ByVal Cl As MyCartes)
		Me.mEncart = CType(Cl.mEncart.Clone(), Couches.Duplication.MyEncarts)
		Me.mEncart.SetParentCarte(Me)
		Me.mIsochrone = CType(Cl.mIsochrone.Clone(), Couches.Isochrones.MyIsochrones)
		Me.mInterval = CType(Cl.mInterval.Clone(), MyIntervals)
		Me.mTitre2 = CType(Cl.mTitre2.Clone(), Couches.Titres.MyTitre2s)
		Me.mImages = CType(Cl.mImages.Clone(), Couches.Images.MyImages)
		Me.mReseaux = CType(Cl.mReseaux.Clone(), Couches.Reseaux.MyGroupesReseaux)
		Me.mReseaux.SetParentCarte(Me)
		Me.mGraphs = CType(Cl.mGraphs.Clone(), MyGraphs)
		Me.mFlux = CType(Cl.mFlux.Clone(), Couches.Flux.MyGroupesFlux)
		Me.mFlux.SetParentCarte(Me)
		Me.mObjets = CType(Cl.mObjets.Clone(), Couches.Objets.MyGroupesObjets)
		Me.mVilles = CType(Cl.mVilles.Clone(), Couches.Points.MyGroupesVilles)
		Me.mVilles.SetParentCarte(Me)
		Me.mDockManager = CType(Cl.mDockManager.Clone(), Divers.MyDockManager)
		Me.mDockManager.oC = Me
		Me.mPolygones = CType(Cl.mPolygones.Clone(), Couches.Polygones.MyGroupesPolygones)
		Me.mPolygones.SetParentCarte(Me)
		Me.mCercles = CType(Cl.mCercles.Clone(), Couches.Cercles.MyGroupesCercles)
		Me.mCercles.SetParentCarte(Me)
		Me.mEchelle = CType(Cl.mEchelle.Clone(), Couches.Echelle.MyEchelle)
		Me.mEchelle.oC = Me
		Me.mRasters = CType(Cl.mRasters.Clone(), Couches.Rasters.MyGroupesRasters)
		Me.mRasters.SetParentCarte(Me)
		Me.mOpenRaster = CType(Cl.mOpenRaster.Clone(), Couches.Rasters.MyOpenRaster)
		Me.mOpenRaster.SetParentCarte(Me)
		Me.mIcones = CType(Cl.mIcones.Clone(), Couches.Icones.MyIcones)
		Me.mRapportStat = CType(Cl.mRapportStat.Clone(), Couches.Rapports.MyRapportStatistiques)
		Me.mMeridiens = CType(Cl.mMeridiens.Clone(), Couches.Geo.MyMeridiens)
		Me.mParalleles = CType(Cl.mParalleles.Clone(), Couches.Geo.MyParalleles)
		Me.mGlobe = CType(Cl.mGlobe.Clone(), Couches.Geo.MyGlobe)
		Me.mFlecheNord = CType(Cl.mFlecheNord.Clone(), Couches.Geo.MyFlecheNord)
		Me.mFlecheNord.oC = Me
		Me.mCarte3D = CType(Cl.mCarte3D.Clone(), Couches.Carte3D.MyCarte3D)
		Me.mTableaux = CType(Cl.mTableaux.Clone(), SELRAZO.Utilities.Tableaux.MyTableaux)
		Me.mGraphiques = CType(Cl.mGraphiques.Clone(), Couches.Graphiques.MyGraphiques)
		' If Cl has no bitmap list, the current one is kept unchanged.
		If Not Cl.ListeBMP Is Nothing Then
			If Not Me.ListeBMP Is Nothing Then
				' The handlers are detached before disposal so that the old list can no longer
				' call ChangeCalque on this instance.
				RemoveHandler Me.ListeBMP.AddCalque, AddressOf Me.ChangeCalque
				RemoveHandler Me.ListeBMP.RemoveCalque, AddressOf Me.ChangeCalque
				Me.ListeBMP.Dispose()
			End If
			Me.ListeBMP = CType(Cl.ListeBMP.Clone(), Divers.MyBMPCalques)
			Me.ListeBMP.SetParent(Me)
			AddHandler Me.ListeBMP.AddCalque, AddressOf Me.ChangeCalque
			AddHandler Me.ListeBMP.RemoveCalque, AddressOf Me.ChangeCalque
		End If
		' The current fiches are disposed and the list emptied before Cl's copies are added, so
		' old fiches are not left alongside the new ones.
		For i As Integer = 0 To Me.mFiches.Count - 1
			Me.mFiches(i).Dispose()
		Next
		Me.mFiches.Clear()
		For i As Integer = 0 To Cl.mFiches.Count - 1
			Me.mFiches.Add(CType(Cl.mFiches(i).Clone(), Couches.Divers.MyFiche))
		Next
		Me.mWidth = Cl.mWidth
		Me.mHeight = Cl.mHeight
		Me.IsBandeauIGN = Cl.IsBandeauIGN
		Me.TexteBandeauIGN = Cl.TexteBandeauIGN
		Me.OrientationBandeau = Cl.OrientationBandeau
		Me.PoliceBandeauIGN = CType(Cl.PoliceBandeauIGN.Clone(), Font)
		Me.CouleurBandeauIGN = Cl.CouleurBandeauIGN
		Me.LibelleCarte = Cl.LibelleCarte
		Me.LabelValeur = Cl.LabelValeur
		Me.NiveauCarte = Cl.NiveauCarte
		Me.NiveauDetail = Cl.NiveauDetail
		Me.IDCarte = Cl.IDCarte
		Me.ValueType = Cl.ValueType
		' Clear empties the item collection before Cl's items are cloned in; ConstruitIDIndex then
		' indexes the new set.
		Me.Clear()
		Dim C As MyCarte
		For Each C In Cl
			Me.Add(C.Clone(), False)
		Next
		Me.ConstruitIDIndex()
		Me.mBackGround = CType(Cl.mBackGround.Clone(), Divers.MyCadreBackground)
		Me.mSchemaCouleur = Cl.mSchemaCouleur
		Me.mSchemaPuce = Cl.mSchemaPuce
		Me.mSchemaBordure = Cl.mSchemaBordure
		Me.mTypeDeSchema = Cl.mTypeDeSchema
		Me.OrigineBounds = CType(Cl.OrigineBounds.Clone(), MyRectangleF)
		Me.Bounds = CType(Cl.Bounds.Clone(), MyRectangleF)
		Me.FichierSourceMSH = Cl.FichierSourceMSH
		Me.mTransform = CType(Cl.mTransform.Clone(), MyTransforms)
		If Not Cl.mProjection Is Nothing Then
			Me.mProjection = CType(Cl.mProjection.Clone(), IProjection)
		End If
		If Not Cl.TaSELRAZO Is Nothing Then
			Me.TaSELRAZO = New SELRAZO.Data.MyTable()
			Me.TaSELRAZO.Fichier = Cl.TaSELRAZO.Fichier
			Me.PathTaSELRAZO = Me.TaSELRAZO.Fichier
			Me.SetLibrairieEtNom()
		End If
		Me.Vars = CType(Cl.Vars.Clone(), Variables.MyVariables)
		Me.mBack = CType(Cl.mBack.Clone(), SELRAZO.Utilities.Dessin.MyPathBackground)
		Me.mEtiquettes = CType(Cl.mEtiquettes.Clone(), MyEtiquettes)
		Me.mEtiquettes.GetParentObjetFrom(Me, False)
		Me.mIDIndex = Cl.mIDIndex
		Me.mValeurIndex = Cl.mValeurIndex
		Me.PathTaSELRAZO = Cl.PathTaSELRAZO
		Me.mCadreDessin = Cl.mCadreDessin
		Me.mLabelCouche = Cl.mLabelCouche
		Me.mIsCoucheVisible = Cl.mIsCoucheVisible
		' The spatial index is rebuilt only after the items and OrigineBounds have been replaced,
		' so it matches the new contents. Stat is copied last.
		Me.ReBuildSpatialIndex(CType(Me, ICarte), Me.OrigineBounds)
		Me.Stat = CType(Cl.Stat.Clone(), Variables.MyStat)
	End Sub

	'Procédure qui nettoie l'objet MyCartes 
	#Region "Disposes"
	''' <summary>
	''' DisposeTHUMB releases the bitmaps and fiches before the ChangeCalque handlers are detached.
	''' ListeBMP must not be Nothing at this point, or the call fails.
	''' </summary>
	Public Sub DisposeBMP()
		Me.DisposeTHUMB()
		RemoveHandler Me.ListeBMP.AddCalque, AddressOf Me.ChangeCalque
		RemoveHandler Me.ListeBMP.RemoveCalque, AddressOf Me.ChangeCalque

	End Sub

	''' <summary>
	''' Forwards to the bitmap list, which owns the temporary images.
	''' </summary>
	Private Sub EffaceImageTemporaires()
		Me.ListeBMP.EffaceImageTemporaires()
	End Sub
	''' <summary>
	''' Releases the bitmap list, the final composed bitmap if it exists, and every fiche. The fiche
	''' list is then cleared so that disposed fiches cannot be reached again.
	''' </summary>
	Private Sub DisposeTHUMB()
		Me.ListeBMP.Dispose()
		If Not (Me.BMPFinal Is Nothing) Then
			Me.BMPFinal.Dispose()
		End If
        For i As Integer = 0 To Me.mFiches.Count - 1
            Me.mFiches(i).Dispose()
        Next
        Me.mFiches.Clear()
	End Sub

	''' <summary>
	''' Releases the layer groups, each item, the helper mP, the variables and the attribute table,
	''' then clears the collection and forces a garbage collection. All exceptions are swallowed, so
	''' a failure in any step silently ends the sequence. For example, if ListeBMP is Nothing,
	''' DisposeBMP throws and nothing after it is released.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Dim C As MyCarte
		Try
			Me.DisposeBMP()
			Me.mCercles.Dispose()
			Me.mPolygones.Dispose()
			Me.mReseaux.Dispose()
			Me.mVilles.Dispose()
			Me.mFlux.Dispose()
			Me.mGraphs.Dispose()
			Me.mInterval.Dispose()
			Me.mRapportStat.Dispose()
			' These groups are only cleared here, not disposed.
			Me.mGraphiques.Clear()
			Me.mTableaux.Clear()
			Me.mEncart.Clear()
			Me.mIsochrone.Clear()
			Me.mDockManager.Clear()
			Me.mEtiquettes.Clear()
			If Not Me.mImages Is Nothing Then
				Me.mImages.Dispose()
			End If
			For Each C In Me.List
				C.Dispose()
				C = Nothing
			Next
			' mP may be Nothing, and the attribute table is only closed when one is loaded.
			If Not Me.mP Is Nothing Then
				Me.mP.Reset()
			End If
			Me.Vars.Dispose()
			If Not Me.TaSELRAZO Is Nothing Then
				Me.TaSELRAZO.CloseTable()
			End If
			Me.Clear()
			GC.Collect()
		Catch ex As Exception
		End Try
	End Sub


	#End Region 'Disposes

	#End Region 'Clone

	''' <summary>
	''' Deserialization first runs the parameterless constructor, so every field starts initialized,
	''' and then lets MySerialiseur fill the fields from info.
	''' </summary>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		Me.New()
		MySerialiseur.SetValues(Me, info, GetType(MyCarte), True, False)
	End Sub
	''' <summary>
	''' Uses the same type and flags as the deserialization constructor, so what is written can be
	''' read back.
	''' </summary>
	Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		MySerialiseur.GetValues(Me, info, GetType(MyCarte), True, False)
	End Sub

	#End Region 'Constructeurs

	#Region "Options"

	#Region "Implements Calque"
	''' <summary>
	''' The count of 10 matches indices 0–9 used by CalqueOptionName, CalqueSetOption and
	''' CalqueOptionVignette; changing one means changing all four.
	''' </summary>
	Public Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
		Return 10
	End Function
	''' <summary>
	''' Any index outside 0–9 returns an empty string.
	''' </summary>
	Public Function CalqueOptionName(ByVal Index As Integer) As String Implements ICalque.CalqueOptionName
		Select Case Index
			Case 0
				Return "Intérieur"
			Case 1
				Return "Bordures"
			Case 2
				Return "Etiquettes"
			Case 3
				Return "Diagrammes"
			Case 4
				Return "Discrétisation"
			Case 5
				Return "Légendes"
			Case 6
				Return "Icônes"
			Case 7
				Return "Trier"
			Case 8
				Return "Modifier le dessin"
			Case 9
				Return "Dessiner un nouveau polygone"
		End Select
		Return ""
	End Function
    ''' <summary>
    ''' Each option opens its own dialog or action. Where a dialog returns True, the changed part is
    ''' redrawn first, then RedrawBMPFinal recomposes the final bitmap from the parts, and
    ''' Invalidate requests a repaint. Recomposing before the part is redrawn would show stale
    ''' content.
    ''' </summary>
    Public Sub CalqueSetOption(ByVal Index As Integer) Implements ICalque.CalqueSetOption
        Select Case Index
            Case 0
                ' A change to the interior also redraws the symbols, after the item properties
                ' have been updated.
                If Me.mBack.SetInterieur() Then
                    Me.ChangeProprietesItemsInterieur()
                    Me.RedrawInterieur()
                    Me.RedrawSymboles()
                    Me.RedrawBMPFinal()
                    Me.Invalidate()
                End If
            Case 1
                If Me.mBack.Bord.SetBordure() Then
                    Me.ChangeProprietesItemsBordures()
                    Me.RedrawContours()
                    Me.RedrawBMPFinal()
                    Me.Invalidate()
                End If
            Case 2 ' ici etiquette
                Dim Vars As SELRAZO.Parseur.MyVariables
                If Not TaSELRAZO Is Nothing Then
                    Vars = TaSELRAZO.VariablesAttributs()
                End If
                ' SetProprietes receives the map itself and returns True only when the label
                ' settings changed, which triggers the label redraw.
                If Me.mEtiquettes.SetProprietes(Me) Then
                    Me.RedrawEtiquettes()
                    Me.RedrawBMPFinal()
                    Me.Invalidate()
                End If
            Case 3 ' ici diagramme
                ' The diagram dialog is closed and disposed whether or not it returned OK.
                Dim DiagrammeVSUP As Formes.Dessin.Diagrammes.DiagrammeVSUP = New Formes.Dessin.Diagrammes.DiagrammeVSUP(Me, Me)
                If DiagrammeVSUP.ShowDialog() = DialogResult.OK Then
                    Me.RedrawDiagrammes()
                    Me.RedrawBMPFinal()
                    Me.Invalidate()
                End If
                DiagrammeVSUP.Close()
                DiagrammeVSUP.Dispose()
            Case 4 ' ici discrétisation
                ' Discretisation goes through the IDiscretisable view of this object; no redraw is
                ' requested here.
                Dim I As IDiscretisable = Me
                I.SetClasseQuartile()
            Case 5
                Dim I As IDiscretisable = Me
                ' The legend editor belongs to the interval classes reached through
                ' IDiscretisable.
                If I.Intervals.SetLegende() Then
                    Me.RedrawLegende()
                    Me.RedrawBMPFinal()
                    Me.Invalidate()
                End If
            Case 6
                ' Options 6 to 9 hand off to their own routines without requesting a redraw here.
                Me.mP.DessinIcones()
            Case 7
                Me.TriMSH()
            Case 8
                Me.ModifyItem()
            Case 9
                    Me.AddNewItem()

        End Select
    End Sub

        ''' <summary>
        ''' Returns a transparent W×H preview bitmap that the caller must dispose. Only option 0,
        ''' the interior fill over the full rectangle, and option 1, the border as a horizontal
        ''' line, draw anything; every other index yields a blank bitmap.
        ''' </summary>
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Bitmap Implements ICalque.CalqueOptionVignette
            Dim bmp As New Bitmap(W, H)

            Dim oGr As Graphics = Graphics.FromImage(bmp)
            oGr.Clear(Color.Transparent)
            Select Case Index
                Case 0
                    Dim Rec As New Rectangle(0, 0, W, H)
                    Dim GP As New GraphicsPath
                    GP.AddRectangle(Rec)
                    Me.mBack.Back.Draw(oGr, GP)
                    GP.Dispose()
                Case 1
                    Dim Gp As New GraphicsPath
                    ' The line runs through the vertical middle. With W=32 and H=16 it goes from
                    ' (0, 8) to (32, 8); an odd H such as 15 gives y = 7.5, since the division is
                    ' floating-point.
                    Gp.AddLine(0, CSng(H / 2), W, CSng(H / 2))
                    Me.mBack.Bord.Draw(oGr, Gp, False)
                    Gp.Dispose()
                Case 2
                Case 3
                Case 4
                Case 5
                Case 6
                Case 7
                Case 8
                Case 9
            End Select
            ' The Graphics object is disposed before the bitmap is returned; the bitmap keeps what
            ' was drawn.
            oGr.Dispose()
            Return bmp
        End Function

#End Region '	Implements ICalque

    #End Region 'Options

End Class
End Namespace
