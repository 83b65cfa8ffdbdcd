' Manages a map layer made of network line items (MyReseau): it keeps them in a quad-tree spatial
' index, draws them into tiled bitmaps stored on the parent map, and keeps their attribute rows in
' a .selrazo table that it can rewrite and save next to a .msh geometry file. Most operations go
' through the parent map held in oC, so SetParentCarte must attach the layer and its items before
' drawing or indexing. Each item's IndexPostionDansFichier links it to its table row, and the save
' and export methods renumber it to match the rows they write. Code that reads item geometry first
' calls OpenPTS on the layer and on each item, then closes only what it opened itself.
' mNoeudOriIndex and mNoeudDestIndex name the table columns that hold origin and destination node
' labels, and every method that adds, removes or rebinds columns keeps them in step. The ICalque
' members expose an eleven-entry layer menu whose indexes map to dialogs, saving, sorting and
' editing.
Imports Selrazo.Parseur, Selrazo.Config, Selrazo.Data, Selrazo.Carte.Base, Selrazo.Carte.Couches.Reseaux, System.Drawing.Drawing2D
Imports Selrazo.Carte.Base.Divers, Selrazo.Parseur.GeoProjections, Selrazo.Carte.Formats.MSH, Selrazo.Windows.Forms.Librairies
Imports Selrazo.Config.Fonctions, Selrazo.Config.Index, Selrazo.Config.Symboles, Selrazo.Carte.Formes.Dessin.Reseaux
Imports Selrazo.Carte.Formes.Proprietes, Selrazo.Carte.Couches.Rapports, Selrazo.Utilities, Selrazo.Utilities.Dessin, SELRAZO.Carte.Formes.Dessin

Namespace Couches
''' <summary>
''' Classe des réseaux
''' </summary>
''' <remarks></remarks>
Public Class MyReseaux
    Inherits MyCoucheFactory
    Implements Base.Divers.ICalque, IDrawable

    ''' <summary>
    ''' Set to True by SetZCoordFromDem and SetAltitude once every item has Z values, and copied by
    ''' Clone.
    ''' </summary>
    Public mIs3D As Boolean = False
#Region "nouvelles Variables"
    ''' <summary>
    ''' Index pour le noeud d'origine du réseau
    ''' </summary>
    ''' <remarks></remarks>
    Friend mNoeudOriIndex As Integer = -1
    ''' <summary>
    ''' Index pour le noeud de destination du réseau
    ''' </summary>
    ''' <remarks></remarks>
    Friend mNoeudDestIndex As Integer = -1
    ''' <summary>
    ''' These label templates apply to the layer as a whole. SetProprietesTo clones them onto each
    ''' item without their positions, and SetParentCarte makes the layer their ParentObjet.
    ''' </summary>
    Public Property EtiquetteA As New MyEtiquette
    Public Property EtiquetteB As New MyEtiquette
#End Region
    ''' <summary>
    ''' The layer starts with a visible border, a border-based schema (Bordures), a green background
    ''' on label A and a red one on label B. The legend type is set to Reseaux so the legend draws
    ''' line samples.
    ''' </summary>
    Public Sub New()
        Back = New Utilities.Dessin.MyBackground(False)
        Back.Bord.mIsBord = True
        TypeDeSchema = TypeDeSchemaEnum.Bordures
        EtiquetteA.BackTexte.Interieur.Col1 = Color.Green
        EtiquetteB.BackTexte.Interieur.Col1 = Color.Red
        SetLegendeType()
    End Sub

#Region "Variables publiques"
    Public IsModeFenetreDijkstra As Boolean = False
    Public IsModeFenetreFordFulkerson As Boolean = False
    Public IsSommet As Boolean = False
    Public IsCapacite As Boolean = False
    Public IsFleches As Boolean = True
    Public IsRecreerSelrazo As Boolean = False
#End Region

#Region "Implémentation ICalque"
    ''' <summary>
    ''' Works out which border the item should have under the current classification, then reports
    ''' whether the item's current border differs from it. When no variable is chosen (ValeurIndex =
    ''' -1), the layer border is the target. When a matching interval uses a symbol legend, the
    ''' target stays the layer border.
    ''' </summary>
    Public Overrides Function HasBackgroundChanged(ByVal Ob As MyCoucheItemFactory) As Boolean
        Dim Trait As MyBord = Me.Trait
        If ValeurIndex > -1 Then
            ' For numeric values the first interval with VraiMin <= value < VraiMax wins. With
            ' intervals [0,10) and [10,20), a value of 10 takes the second border. A value of 20
            ' matches neither, so the target stays the layer border.
            If Me.ValueType = TypeValeur.Numerique Then
                Dim IsSymboleIntervalManquant As Boolean = False
                If Me.Intervals.Count > 0 Then
                    ' For numeric data, whether the missing-value case is skipped depends only on
                    ' the first legend entry being a symbol.
                    IsSymboleIntervalManquant = Me.Intervals.mLegends(0).IsSymbole
                End If
                If Not Ob.IsMissing Then
                    'si la valeur est numerique et pas d'intervalle adéquat
                    Dim Min As Double
                    Dim Max As Double
                    For i As Integer = 0 To (Me.Intervals.Count - 1)
                        Min = Me.Intervals.Item(i).Stat.VraiMin
                        Max = Me.Intervals.Item(i).Stat.VraiMax
                        If CDbl(Ob.Valeur) >= Min And CDbl(Ob.Valeur) < Max Then
                            If Me.Intervals.mLegends(i).IsSymbole Then
                                Exit For
                            End If
                            Trait = Me.Intervals.mLegends(i).mLeg.Back.Bord
                            Exit For
                        End If
                    Next
                Else
                    ' When the missing-value class is drawn as a symbol, the jump to the end keeps
                    ' the layer border as the target instead of BackManquant.
                    If IsSymboleIntervalManquant Then
                        GoTo Fin
                    End If
                    Trait = Me.Intervals.BackManquant.Bord
                End If
            ElseIf Me.ValueType = TypeValeur.Categorielle Then
                Dim IsSymboleIntervalManquant As Boolean = False
                ' Every interval is scanned without stopping, so when two intervals share a
                ' category the last one sets the border. Empty categories and the lone ","
                ' category are never matched.
                For i As Integer = 0 To (Me.Intervals.Count - 1)
                    If Me.Intervals.Item(i).Categorie <> "" And Me.Intervals.Item(i).Categorie <> "," Then
                        If Me.Intervals.Item(i).Categorie = Ob.Categorie Then
                            If Not Me.Intervals.mLegends(i).IsSymbole Then
                                Trait = Me.Intervals.mLegends(i).mLeg.Back.Bord
                            Else
                                ' In the categorical case the flag is raised only by a matching
                                ' category whose legend is a symbol, and it is tested below only
                                ' for missing items.
                                IsSymboleIntervalManquant = True
                            End If
                        End If
                    End If
                Next
                If Ob.IsMissing Then
                    If IsSymboleIntervalManquant Then
                        GoTo Fin
                    End If
                    Trait = Me.Intervals.BackManquant.Bord
                End If
            End If
        End If
Fin:
        ' A Nothing target counts as a change. Otherwise the item's border is compared with the
        ' target through IClipBoardable.Egale.
        Return Trait Is Nothing OrElse Not Ob.Back.Bord.Egale(CType(Trait, IClipBoardable))
    End Function
    'background des réseaux
    Public Property Trait() As MyBord
        Get
            Return Me.Back.Bord
        End Get
        Set(ByVal Value As MyBord)
            Me.Back.Bord = Value
        End Set
    End Property
#End Region

#Region "implémentation de MyCoucheFactory"
    ''' <summary>
    ''' The parent map. Almost every drawing, labelling and saving method reads it, and most of them
    ''' exit early or do nothing when it is Nothing.
    ''' </summary>
    Private oC As Base.MyCartes
    Public Overrides Property Carte() As Base.MyCartes
        Get
            Return oC
        End Get
        Set(ByVal value As Base.MyCartes)
            oC = value
        End Set
    End Property
    ''' <summary>
    ''' Passes through to the map's control. With no map the getter returns Nothing and the setter
    ''' is ignored.
    ''' </summary>
    Public Overrides Property CarteControl() As CartesControl
        Get
            If Not oC Is Nothing Then
                CarteControl = oC.CarteControl
            Else
                CarteControl = Nothing
            End If
        End Get
        Set(ByVal value As CartesControl)
            If Not oC Is Nothing Then
                oC.CarteControl = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing when the indexer finds no item at Index.
    ''' </summary>
    Public Overrides Function GetPosition(ByVal Index As Integer) As GeoProjections.MyTriPoint
        Dim R As MyReseau = Me(Index)
        If Not R Is Nothing Then
            GetPosition = R.GetPosition()
        End If
    End Function
    ''' <summary>
    ''' Bounds always come from the parent map and the setter has no effect. The getter needs oC to
    ''' be set.
    ''' </summary>
    Public Overrides Property CarteBounds() As GeoProjections.MyRectangleF
        Get
            Return oC.Bounds
        End Get
        Set(ByVal value As GeoProjections.MyRectangleF)

        End Set
    End Property
    Public Overrides ReadOnly Property TypeParent() As Selrazo.Carte.Fonctions.TypeDeParent
        Get
            Return Fonctions.TypeDeParent.Reseau
        End Get
    End Property
    ''' <summary>
    ''' R must be a MyReseau, because the label A and B casts require it. The item takes the layer
    ''' border's properties, and each label key the item already has is replaced by a position-free
    ''' clone of the map-level label with the same key, when that label exists.
    ''' </summary>
    Public Overrides Sub SetProprietesTo(ByRef R As MyCoucheItemFactory)
        R.Back.Bord.GetProprietesFromBord(Me.Trait)
        Dim oDE As DictionaryEntry
        For Each oDE In R.Etiquettes
            If Me.oC.mEtiquettes(oDE.Key) IsNot Nothing Then
                R.Etiquettes(oDE.Key) = Me.oC.mEtiquettes(oDE.Key).CloneSansPositions(R.Etiquettes(oDE.Key))
            End If
        Next
        CType(R, MyReseau).EtiquetteA = CType(Me.EtiquetteA.CloneSansPositions(CType(R, MyReseau).EtiquetteA), MyEtiquette)
        CType(R, MyReseau).EtiquetteB = CType(Me.EtiquetteB.CloneSansPositions(CType(R, MyReseau).EtiquetteB), MyEtiquette)
    End Sub
    ''' <summary>
    ''' Copies settings from the edited layer returned by the properties dialog. The border is
    ''' cloned so that the two layers do not share one MyBord. ChangeProprietesItems pushes the new
    ''' values to the items, and the analysis is rebuilt only for the two discretisation analysis
    ''' types.
    ''' </summary>
    Public Sub GetProprietesFromReseaux(ByRef R As MyReseaux)
        Me.Trait = CType(R.Trait.Clone(), MyBord)
        Me.Opacite = R.Opacite
        Me.mZoomLimiteInf = R.mZoomLimiteInf
        Me.mZoomLimiteSup = R.mZoomLimiteSup
        Me.TypeAnalyse = R.TypeAnalyse
        Me.MaxWidthObjects = R.MaxWidthObjects
        Me.MinWidthObjects = R.MinWidthObjects
        Me.ChangeProprietesItems()
        If Me.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Discret_et_Proportionnelle Or Me.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Discretisation Then
            Me.RecreerAnalyse()
        End If
    End Sub
    ''' <summary>
    ''' Adopts one item's border as the layer style, using a clone, and pushes it to all items.
    ''' </summary>
    Public Sub GetProprietesFromReseau(ByRef R As MyReseau)
        Me.Trait = CType(R.Back.Bord.Clone, MyBord)
        Me.ChangeProprietesItems()
    End Sub
    ''' <summary>
    ''' Re-links the whole object graph to Cs: legends, the layer labels, each item and its labels,
    ''' the diagrams, and every object held by the quad index. Redraw, index and save paths rely on
    ''' these back-references.
    ''' </summary>
    Public Overrides Sub SetParentCarte(ByVal Cs As MyCartes)
        oC = Cs
        Me.Intervals.mLegends.SetParent(Cs, Me)
        Me.EtiquetteA.ParentObjet = Me
        Me.EtiquetteB.ParentObjet = Me
        For Each R As MyReseau In Me
            R.Parent = Me
            R.EtiquetteA.ParentObjet = Me
            R.EtiquetteB.ParentObjet = Me
        Next
        Me.Graphs.SetParentCarte(Me)
        If Me.TreeQuadIndex IsNot Nothing Then
            For Each Ob As IQuadObject In Me.TreeQuadIndex.GetAllObjects()
                CType(Ob, MyReseau).Parent = Me
            Next
        End If
    End Sub
    ''' <summary>
    ''' Applies the scale ratio R to each item in turn.
    ''' </summary>
    Public Function ChangeRapport(ByVal R As Single)
        For Each o As MyReseau In Me
            o.ChangeRapport(R)
        Next
    End Function
    Public Sub Translate(ByVal x As Single, ByVal y As Single)
        For Each o As MyReseau In Me
            o.Translate(x, y)
        Next
    End Sub
    Public Sub Rotate(ByVal R As TypeRotation)
        For Each o As MyReseau In Me
            o.Rotate(R)
        Next
    End Sub
    ''' <summary>
    ''' Records the column index on the layer and copies it to every item, so the layer and its
    ''' items agree on where the origin node label is read.
    ''' </summary>
    Public Sub SetNoeudOriIndex(ByVal Index As Integer)
        mNoeudOriIndex = Index
        For Each o As MyReseau In Me
            o.SetNoeudOriIndex(Index)
        Next
    End Sub
    Public Sub SetNoeudDestIndex(ByVal Index As Integer)
        mNoeudDestIndex = Index
        For Each o As MyReseau In Me
            o.SetNoeudDestIndex(Index)
        Next
    End Sub
    ''' <summary>
    ''' Returns True only when a map is attached, the layer has items and the user confirms the
    ''' dialog. The dialog edits its own layer (mReseaux), whose settings are copied back here.
    ''' Callers redraw on True.
    ''' </summary>
    Public Overrides Function SetProprietes() As Boolean
        If Not Me.oC Is Nothing Then
            If Me.Count > 0 Then
                Dim R As New DessinReseauxProprietes(Me.oC, Me)
                If R.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    Me.GetProprietesFromReseaux(R.mReseaux)
                    R.Close()
                    Return True
                Else
                    R.Close()
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Friend Overrides Sub SetLegendeType()
        Me.Intervals.mLegends.mType = Legendes.MyLegends.TypeDeLegende.Reseaux
    End Sub
    ''' <summary>
    ''' Rebuilds the whole quad index synchronously. With longitude/latitude coordinates the index
    ''' is created with a factor of 100 instead of 1. The layer and each item have their points
    ''' opened for insertion and closed again only if they were closed before, so the call leaves
    ''' the loaded state as it found it.
    ''' </summary>
    Public Overrides Sub ReBuildSpatialIndex()
        Dim ZoomFactor As New GeoProjections.MyTriPoint(1, 1)
        If Not oC Is Nothing AndAlso Not oC.Projection Is Nothing Then
            If oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Or oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                ZoomFactor = New GeoProjections.MyTriPoint(100, 100)
            End If
        End If
        Me.TreeQuadIndex = New MyQuadTripointIndex(Of IQuadObject)(ZoomFactor, 0, True)
        Dim mIsOpenPTSMin As Boolean = Me.IsOpenPTS
        If Not mIsOpenPTSMin Then
            Me.OpenPTS()
        End If
        For i As Integer = 0 To Me.Count - 1
            Dim R As MyReseau = Me.Item(i)
            Dim IsOpenPTS As Boolean = R.IsOpenPTS
            If Not IsOpenPTS Then
                R.OpenPTS()
            End If
            Me.TreeQuadIndex.Insert(R)
            If Not IsOpenPTS Then
                R.ClosePTS()
            End If
        Next
        If Not mIsOpenPTSMin Then
            Me.ClosePTS()
        End If
    End Sub
    ''' <summary>
    ''' Here this simply rebuilds the index synchronously through ReBuildSpatialIndex.
    ''' </summary>
    Public Overrides Sub LoadAsyncSpatialIndex()
        ReBuildSpatialIndex()
    End Sub
    ''' <summary>
    ''' Builds into a local index and publishes it only when every item was inserted, so readers
    ''' never see a half-filled TreeQuadIndex. If an insertion throws, the old index stays in place,
    ''' the layer points are closed if they were opened here, and the method returns.
    ''' IsTreeQuadLoading is True for the duration.
    ''' </summary>
    Public Sub ReBuildSpatialIndexAsync()
        Dim ZoomFactor As New GeoProjections.MyTriPoint(1, 1)
        If Not oC Is Nothing AndAlso Not oC.Projection Is Nothing Then
            If oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Or oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                ZoomFactor = New GeoProjections.MyTriPoint(100, 100)
            End If
        End If
        IsTreeQuadLoading = True
        Dim Index As New MyQuadTripointIndex(Of IQuadObject)(ZoomFactor, 0, True)
        Dim mIsOpenPTSMin As Boolean = Me.IsOpenPTS
        If Not mIsOpenPTSMin Then
            Me.OpenPTS()
        End If
        For i As Integer = 0 To Me.Count - 1
            Try
                Dim R As MyReseau = Me.Item(i)
                Dim IsOpenPTS As Boolean = R.IsOpenPTS
                If Not IsOpenPTS Then
                    R.OpenPTS()
                End If
                Index.Insert(R)
                If Not IsOpenPTS Then
                    R.ClosePTS()
                End If
            Catch ex As Exception
                If Not mIsOpenPTSMin Then
                    Me.ClosePTS()
                End If
                IsTreeQuadLoading = False
                Exit Sub
            End Try
        Next
        If Not mIsOpenPTSMin Then
            Me.ClosePTS()
        End If
        IsTreeQuadLoading = False
        Me.TreeQuadIndex = Index
    End Sub
    ''' <summary>
    ''' With no index yet, this only starts a build (unless one is already loading) and returns. The
    ''' IsAsync True branch goes through LoadAsyncSpatialIndex and the False branch through
    ''' ReBuildSpatialIndexAsync. With an index, it is replaced by one holding only the items that
    ''' intersect VisibleReelBounds, each re-parented to Cs. Items outside those bounds leave the
    ''' index until a full rebuild.
    ''' </summary>
    Public Overrides Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As GeoProjections.MyRectangleF, ByVal IsAsync As Boolean)
        SetParentCarte(Cs)
        If Me.TreeQuadIndex Is Nothing Then
            If Not Me.IsTreeQuadLoading Then
                If IsAsync Then
                    LoadAsyncSpatialIndex()
                Else
                    ReBuildSpatialIndexAsync()
                End If
            End If
            Exit Sub
        End If
        Dim ZoomFactor As New GeoProjections.MyTriPoint(1, 1)
        If Not oC Is Nothing AndAlso Not oC.Projection Is Nothing Then
            If oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Or oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                ZoomFactor = New GeoProjections.MyTriPoint(100, 100)
            End If
        End If
        Dim Index As New MyQuadTripointIndex(Of IQuadObject)(ZoomFactor, 0, True)
        Dim ListeX As List(Of IQuadObject) = Me.TreeQuadIndex.Query(VisibleReelBounds)
        Dim mIsOpenPTSMin As Boolean = Me.IsOpenPTS
        If Not mIsOpenPTSMin Then
            Me.OpenPTS()
        End If
        For i As Integer = 0 To ListeX.Count - 1
            Dim R As MyReseau = CType(ListeX.Item(i), MyReseau)
            Dim IsOpenPTS As Boolean = R.IsOpenPTS
            If Not IsOpenPTS Then
                R.OpenPTS()
            End If
            R.ParentCarte = Cs
            Index.Insert(R)
            If Not IsOpenPTS Then
                R.ClosePTS()
            End If
        Next
        If Not mIsOpenPTSMin Then
            Me.ClosePTS()
        End If
        Me.TreeQuadIndex = Index
    End Sub
    Public Overrides Sub GetTreeQuadIndex(ByVal Cs As MyCartes)
        ' Adopts the index object of the layer with the same name in another map. Both layers then
        ' share one quad-tree.
        Dim R As MyReseaux = Cs.Reseaux(Me.NomCouche)
        If Not R Is Nothing Then
            Me.TreeQuadIndex = R.TreeQuadIndex
        End If
    End Sub
    Public Overrides Sub OrienteClockWise()

    End Sub
    ''' <summary>
    ''' Lists the names of every bitmap layer this layer owns on the map: base, labels, stats
    ''' report, diagrams, the legends, and one entry per label attached to it. The names must match
    ''' the ones the redraw methods use as ListeBMP keys.
    ''' </summary>
    Public Overrides Function GetListeCalques() As MyStringArray
        GetListeCalques = New MyStringArray
        Dim NomXXX As String = NomCouche.ToUpper

        GetListeCalques.Add(GetCalquesBase())

        '################ ETIQUETTES DES RESEAUX ####################################################################
        GetListeCalques.Add(("ETIQUETTES DES RESEAUX").ToUpper & " " & NomXXX)
        '############################################################################################################
        'rapports statistiques
        GetListeCalques.Add(("RAPPORT STAT DES RESEAUX ") & NomXXX)
        'diagrammes
        GetListeCalques.Add(Me.GetCalqueDiagrammes)
        'legende analyse
        GetListeCalques.Add(Me.GetCalqueLegendeAnalyse)
        'legende analyse histo
        GetListeCalques.Add(Me.GetCalqueLegendeAnalyseHisto)
        'legende diagrammes
        GetListeCalques.Add(("LEGENDES DU ") & Me.GetCalqueLegendeDiagramme)
        'legende diagrammes graph
        GetListeCalques.Add(("LEGENDES DU ") & Me.GetCalqueLegendeDiagrammeGraph)
        Dim oDE As DictionaryEntry
        Dim ID As MyEtiquette
        Dim XApp As IEtiquettable
        ' Map labels whose parent has this layer's name and the Reseau parent type are re-pointed
        ' to this instance first. This makes the identity test below hold after the layer object
        ' has been replaced, for example by cloning.
        For Each oDE In oC.mEtiquettes
            ID = CType(oDE.Value, MyEtiquette)
            If ID.ParentObjet.NomCouche = NomCouche And ID.ParentObjet.TypeParent = TypeDeParent.Reseau Then
                ID.ParentObjet = Me
            End If
            XApp = ID.ParentObjet
            If XApp Is Me Then
                GetListeCalques.Add(ID.ID)
            End If
        Next
    End Function
    ''' <summary>
    ''' Combines the map-space bounds of all items. Degenerate bounds (zero width or zero height)
    ''' are skipped. The result is Nothing when there is no map or no item has a non-degenerate box.
    ''' </summary>
    Public Overrides Function GetCarteBounds() As GeoProjections.MyRectangleF
        Dim R As GeoProjections.MyRectangleF
        If Not oC Is Nothing Then
            For Each o As MyReseau In Me
                Dim R2 As GeoProjections.MyRectangleF = o.GetCarteBounds
                If Not (R2.Width = 0 Or R2.Height = 0) Then
                    If R Is Nothing Then
                        R = R2
                    Else
                        R.Union(R2)
                    End If
                End If
            Next
        End If
        Return R
    End Function
    ''' <summary>
    ''' Like GetCarteBounds, but uses each item's real-coordinate Bounds.
    ''' </summary>
    Public Overrides Function GetReelBounds() As GeoProjections.MyRectangleF
        Dim R As GeoProjections.MyRectangleF
        If Not oC Is Nothing Then
            For Each o As MyReseau In Me
                Dim R2 As GeoProjections.MyRectangleF = o.Bounds
                If Not (R2.Width = 0 Or R2.Height = 0) Then
                    If R Is Nothing Then
                        R = R2
                    Else
                        R.Union(R2)
                    End If
                End If
            Next
        End If
        Return R
    End Function
    ''' <summary>
    ''' Applies the dialog's upper and lower zoom limits only on OK. IsDrawableZoom compares against
    ''' them.
    ''' </summary>
    Public Overrides Function SetZoomProprietes() As Boolean
        Dim R As New Formes.Proprietes.ZoomProprietes(Me)
        If R.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ZoomLimiteSup = R.ZoomSup.Value
            ZoomLimiteInf = R.ZoomInf.Value
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' The defaults 0 and 100000000 make the layer visible at practically every zoom.
    ''' </summary>
    Private mZoomLimiteSup As Double = 100000000
    Public Overrides Property ZoomLimiteSup() As Double
        Get
            Return mZoomLimiteSup
        End Get
        Set(ByVal value As Double)
            mZoomLimiteSup = value
        End Set
    End Property
    Private mZoomLimiteInf As Double = 0
    Public Overrides Property ZoomLimiteInf() As Double
        Get
            Return mZoomLimiteInf
        End Get
        Set(ByVal value As Double)
            mZoomLimiteInf = value
        End Set
    End Property
    ''' <summary>
    ''' True while ReBuildSpatialIndexAsync runs. The bounds-limited ReBuildSpatialIndex checks it
    ''' so that it does not start a second build.
    ''' </summary>
    Public IsTreeQuadLoading As Boolean = False
    ''' <summary>
    ''' Lie les données located associées aux réseaux dans la table selrazo aux réseaux
    ''' </summary>
    ''' <param name="Redessine">Indique si on veut redessiner le GR.</param>
    ''' <remarks></remarks>
    Public Overloads Sub DataBind(ByVal Redessine As Boolean)
        ' The origin and destination column names are captured before the base class rebinds,
        ' because rebinding can change column positions. Afterwards the indexes are found again by
        ' name. The CarteControl notifications are best-effort, and their exceptions are ignored.
        If Not TableSELRAZO Is Nothing Then
            TableSELRAZO.CloseTable()
            TableSELRAZO.Fichier = TableSELRAZO.Fichier
            Dim idOri As Integer = mNoeudOriIndex
            Dim NomVarOri As String = ""
            If idOri >= 0 Then
                NomVarOri = Me.Variables.Item(idOri).Nom
            End If
            Dim iddest As Integer = mNoeudDestIndex
            Dim NomVarDest As String = ""
            If iddest >= 0 Then
                NomVarDest = Me.Variables.Item(iddest).Nom
            End If
            MyBase.DataBind(False)
            If idOri >= 0 Then
                Try
                    CarteControl.onChangeIDORI(NomVarOri)
                Catch ex As Exception
                End Try
                mNoeudOriIndex = TableSELRAZO.mVariables.IndiceVariable(NomVarOri)
            End If
            If iddest >= 0 Then
                Try
                    ' The destination column is also announced through onChangeIDORI, the same
                    ' call used for the origin.
                    CarteControl.onChangeIDORI(NomVarDest)
                Catch ex As Exception
                End Try
                mNoeudDestIndex = TableSELRAZO.mVariables.IndiceVariable(NomVarDest)
            End If
            ' Propagates the refreshed indexes so each item reads its node labels from the correct
            ' column.
            Me.SetNoeudOriIndex(mNoeudOriIndex)
            Me.SetNoeudDestIndex(mNoeudDestIndex)
            ' A redraw redraws the layer's bitmaps, rebuilds the composed map image and
            ' invalidates the control.
            If Redessine = True Then
                ReDrawIA()
                Me.Carte.RedrawBMPFinal()
                Me.Carte.Invalidate()
            End If
        End If
    End Sub
    Public Overloads Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean)
        ' The position is read before the base deletion, while the name can still be resolved.
        ' With the origin at 5, deleting column 2 moves it to 4, deleting column 5 clears it to
        ' -1, and deleting column 7 leaves it unchanged.
        Dim VarSup As Integer = Me.Variables.IndiceVariable(NomVar)
        MyBase.SetSupprimeVar(NomVar, Redessine)
        If mNoeudOriIndex > -1 Then
            If VarSup = mNoeudOriIndex Then
                mNoeudOriIndex = -1
            ElseIf VarSup < mNoeudOriIndex Then
                mNoeudOriIndex = mNoeudOriIndex - 1
            End If
        End If
        If mNoeudDestIndex > -1 Then
            If VarSup = mNoeudDestIndex Then
                mNoeudDestIndex = -1
            ElseIf VarSup < mNoeudDestIndex Then
                mNoeudDestIndex = mNoeudDestIndex - 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does nothing unless the map has a DEM. Points are opened so each item can take its Z values,
    ''' and then the layer is written back to its current .msh source.
    ''' </summary>
    Public Sub SetZCoordFromDem()
        If Not oC.mDem Is Nothing Then
            Me.OpenPTS()
            For Each R As MyReseau In Me
                R.SetZCoordFromDem()
            Next
            mIs3D = True
            SauverMSH(Me.FichierSourceMSH)
        End If
    End Sub
    ''' <summary>
    ''' Runs only while MyTelechargement reports a connection. Otherwise it is the same sequence as
    ''' SetZCoordFromDem, with items filled by SetAltitude.
    ''' </summary>
    Public Sub SetAltitude()
        If MyTelechargement.IsConnected = True Then
            Me.OpenPTS()
            For Each R As MyReseau In Me
                R.SetAltitude()
            Next
            mIs3D = True
            SauverMSH(Me.FichierSourceMSH)
        End If
    End Sub
    ''' <summary>
    ''' Asks each item to open its path. ClosePaths has no counterpart work.
    ''' </summary>
    Public Overrides Sub OpenPaths()
        For Each R As MyReseau In Me
            R.OpenPath()
        Next
    End Sub
    Public Overrides Sub ClosePaths()

    End Sub
    ''' <summary>
    ''' A holds item indexes. Only the top-left and bottom-right corners of each item's bounds are
    ''' collected, then the array computes one enclosing rectangle.
    ''' </summary>
    Public Function GetBoundsSelection(ByVal A As MyRowIDArray) As GeoProjections.MyRectangleF
        Dim TriArray As New GeoProjections.MyTriPointArray
        For i As Integer = 0 To A.Count - 1
            Dim R As MyReseau = Me.Item(A.Item(i))
            Dim X As GeoProjections.MyRectangleF = R.Bounds
            TriArray.AddSansBounds(X.TopLeft)
            TriArray.AddSansBounds(X.BottomRight)
        Next
        TriArray.CalculBounds()
        Return CType(TriArray.Bounds, GeoProjections.MyRectangleF)
    End Function
    ''' <summary>
    ''' Returns the rows of items matched by any rectangle in RFList under the chosen rule. The
    ''' union of all rectangles serves as one query box for the quad index. Without an index, every
    ''' item is a candidate. An empty RFList selects nothing, because the inner loops never run.
    ''' </summary>
    Public Overrides Function SelectRegion(ByVal RFList As List(Of GeoProjections.MyRectangleF), ByVal Inter As TypeIntersection) As MyRowIDArray
        SelectRegion = New MyRowIDArray
        Dim Bound As New GeoProjections.MyRectangleF
        If RFList.Count > 0 Then
            Bound = CType(RFList.Item(0).Clone, GeoProjections.MyRectangleF)
        End If
        For i As Integer = 1 To (RFList.Count - 1)
            Bound.Union(RFList.Item(i))
        Next
        Dim LQ As List(Of IQuadObject)
        If Not Me.TreeQuadIndex Is Nothing Then
            LQ = Me.TreeQuadIndex.Query(Bound)
        Else
            LQ = New List(Of IQuadObject)
            For i As Integer = 0 To Me.Count - 1
                LQ.Add(Me.Item(i))
            Next
        End If
        Select Case Inter
            ' Centroid keeps an item when the centre of its bounding box lies in any rectangle.
            ' Layer points are opened around this loop.
            Case TypeIntersection.Centroid
                Me.OpenPTS()
                For i As Integer = 0 To LQ.Count - 1
                    Dim R As MyReseau = CType(LQ.Item(i), MyReseau)
                    Dim Centroid As GeoProjections.MyTriPoint = R.Bounds.Centre
                    For j As Integer = 0 To RFList.Count - 1
                        If RFList(j).Contains(Centroid) Then
                            SelectRegion.Add(LQ.Item(i).Row)
                            Exit For
                        End If
                    Next
                Next
                Me.ClosePTS()
            ' Inclusion needs the whole box inside a single rectangle. A box spanning two adjacent
            ' rectangles but contained in neither is rejected here, yet it passes Intersection.
            Case TypeIntersection.Inclusion
                For i As Integer = 0 To LQ.Count - 1
                    Dim R As MyReseau = CType(LQ.Item(i), MyReseau)
                    For j As Integer = 0 To RFList.Count - 1
                        If RFList(j).Contains(R.Bounds) Then
                            SelectRegion.Add(LQ.Item(i).Row)
                            Exit For
                        End If
                    Next
                Next
            Case TypeIntersection.Intersection
                For i As Integer = 0 To LQ.Count - 1
                    Dim R As MyReseau = CType(LQ.Item(i), MyReseau)
                    For j As Integer = 0 To RFList.Count - 1
                        ' Exit For stops after the first matching rectangle, so a row is added at
                        ' most once per item.
                        If RFList(j).IntersectWith(R.Bounds) Then
                            SelectRegion.Add(LQ.Item(i).Row)
                            Exit For
                        End If
                    Next
                Next
        End Select
        Return SelectRegion
    End Function
    ''' <summary>
    ''' Starts from an empty region and unions every item's outline. Each GraphicsPath is disposed
    ''' right after the union, because the region keeps its own copy of the shape.
    ''' </summary>
    Public Function GetRegion() As Region
        Dim R As New Region
        R.MakeEmpty()
        For Each Re As MyReseau In Me
            Dim Path As GraphicsPath = Re.GetPath()
            R.Union(Path)
            Path.Dispose()
        Next
        Return R
    End Function
    ''' <summary>
    ''' Méthode permettant de créer un MyCoucheVilleFactory à partir d'un réseau
    ''' </summary>
    ''' <returns>Retourne un MyCoucheVilleFactory</returns>
    ''' <remarks>Chaque sommet du réseau correspond à un point dans le nouveau MyCoucheVilleFactory</remarks>
    Public Function CreerPointsFromReseau() As MyVilles
        ' Builds a Ford-Fulkerson graph of this layer and converts its vertices to a point layer.
        Dim Ford As New MyFordFulkerson(Me)
        Return Me.CreerPointsFromReseau(Ford)
    End Function
    ''' <summary>
    ''' Méthode permettant de créer un MyCoucheVilleFactory à partir d'un réseau
    ''' </summary>
    ''' <returns>Retourne un MyCoucheVilleFactory</returns>
    ''' <remarks>Chaque sommet du réseau correspond à un point dans le nouveau MyCoucheVilleFactory</remarks>
    Public Function CreerPointsFromReseau(ByVal Ford As MyFordFulkerson) As MyVilles
        ' Returns Nothing, after a message, when the graph reports duplicate vertices. Otherwise
        ' each non-fictitious vertex becomes a MyVille carrying the node label, the labels of its
        ' capable successors and a new copy of its coordinates.
        Dim C As New MyVilles
        C.SetParentCarte(Me.oC)
        If Ford.mSommets.HasErreurDoublons Then
            MsgBox("Le réseau possède des sommets en doublons, il est conseillé de corriger les données (destination, origine) ou bien les coordonnées des points afin d'obtenir des résultats corrects.", MsgBoxStyle.Information, "Création de points")
            Return Nothing
        End If
        Dim DE As DictionaryEntry
        For Each DE In Ford.mSommets
            Dim S As MyFordFulkerson.MySommet = CType(DE.Value, MyFordFulkerson.MySommet)
            If Not S.IsFictif Then
                Dim V As New MyVille
                V.Identifiant = S.Noeud
                V.Successeurs = Ford.mSommets.GetSuccesseursCapables(S.Noeud)
                V.Coord = New GeoProjections.MyTriPoint(S.Coordonnees)
                C.Add(V)
            End If
        Next
        Return C
    End Function

    ''' <summary>
    ''' Gives every distinct endpoint a 1-based label, in order of first appearance. Only the first
    ''' part of an item is used, and only when it has more than one point. For example, item 1 from
    ''' A to B gets "1" and "2", and item 2 from B to C gets "2" and "3". Items without usable
    ''' points keep their old labels. The labels are then written to the table.
    ''' </summary>
    Public Sub CreerNoeuds()
        Dim mIsOpenPTS As Boolean = Me.IsOpenPTS
        If Not mIsOpenPTS Then
            Me.OpenPTS()
        End If
        Dim p As New GeoProjections.MyTriPointArray
        For i As Integer = 0 To Me.Count - 1
            Dim R As MyReseau = Me.Item(i)
            Dim IsOpenPTS As Boolean = R.IsOpenPTS
            If Not IsOpenPTS Then
                R.OpenPTS()
            End If
            If R.mPts.Count <> 0 Then
                If R.mPts.Item(0).mOp.Length > 1 Then
                    Dim pori As GeoProjections.MyTriPoint = R.mPts.Item(0).mOp(0)
                    Dim pdest As GeoProjections.MyTriPoint = R.mPts.Item(0).mOp(R.mPts.Item(0).mOp.Length - 1)
                    If p.Contains(pori) Then
                        ' GetIndexTriPoint is 0-based, hence the + 1. A new point takes the array
                        ' count after being added, which is its 1-based position.
                        R.mNoeudOri = CStr(p.GetIndexTriPoint(pori) + 1)
                    Else
                        p.Add(pori)
                        R.mNoeudOri = CStr(p.Count)
                    End If
                    If p.Contains(pdest) Then
                        R.mNoeudDest = CStr(p.GetIndexTriPoint(pdest) + 1)
                    Else
                        p.Add(pdest)
                        R.mNoeudDest = CStr(p.Count)
                    End If
                End If
            End If
            If IsOpenPTS = False Then
                R.ClosePTS()
            End If
        Next
        If mIsOpenPTS = False Then
            Me.ClosePTS()
        End If
        'enregistre les origines et destinations dans la table selrazo
        ExporterNoeudsDansTableSelrazo()
    End Sub
    ''' <summary>
    ''' Exporte les noeuds dans la table SELRAZO
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExporterNoeudsDansTableSelrazo()
        'mets à jour les noeuds dans selrazo
        If Not Me.TableSELRAZO Is Nothing Then
            ' Writes a new temporary table that repeats every row and adds two text columns,
            ' ORIGINE and DESTINATION (under free names), then copies it over the current table
            ' file. The column widths are the longest label found, with a minimum of 1.
            Dim SelrazoNouveau As New MyTable
            SelrazoNouveau.NouveauFichier = GetFreeFile("TEMP", "TempNoeuds", "selrazo")
            Dim lOri As Integer = 1
            Dim lDest As Integer = 1
            For i As Integer = 0 To Me.Count - 1
                Dim R As MyReseau = Me.Item(i)
                If lOri < R.mNoeudOri.Length Then lOri = R.mNoeudOri.Length
                If lDest < R.mNoeudDest.Length Then lDest = R.mNoeudDest.Length
            Next
            Dim TV As MyVariables = Me.TableSELRAZO.VariablesAttributs
            TV.Add(TV.GetFreeName("ORIGINE"), MyVariable.TypeDeVariable.C, "", "Noeud d'origine du réseau", lOri)
            TV.Add(TV.GetFreeName("DESTINATION"), MyVariable.TypeDeVariable.C, "", "Noeud de destination du réseau", lDest)
            ' The two new columns are the last two of the variable list, so the node indexes point
            ' at them from now on.
            mNoeudOriIndex = TV.Count - 2
            mNoeudDestIndex = TV.Count - 1
            SelrazoNouveau.InitTab(TV)
            For i As Integer = 0 To Me.Count - 1
                Dim R As MyReseau = Me.Item(i)
                ' Reads the item's row at its current position before renumbering it to its
                ' position in the new file.
                Dim Ligne() As String = Me.TableSELRAZO.RecupLigneTexte(R.IndexPostionDansFichier)
                R.IndexPostionDansFichier = i + 1
                ' ReDim to Length + 1 enlarges the array by two slots. A row of 4 fields becomes
                ' 6, and fields 4 and 5 receive the origin and destination labels.
                ReDim Preserve Ligne(Ligne.Length + 1)
                Ligne(Ligne.Length - 2) = R.mNoeudOri
                Ligne(Ligne.Length - 1) = R.mNoeudDest
                TV.SetValues(Ligne)
                SelrazoNouveau.RempliTab(TV, True)
            Next
            SelrazoNouveau.RempliFin()
            ' Both tables are closed before the file copy, so that neither holds the files while
            ' they are overwritten and deleted.
            Me.TableSELRAZO.CloseTable()
            SelrazoNouveau.CloseTable()
            System.IO.File.Copy(SelrazoNouveau.Fichier, Me.TableSELRAZO.Fichier, True)
            System.IO.File.Delete(SelrazoNouveau.Fichier)
        End If
    End Sub
    ''' <summary>
    ''' renvoit tous les points du réseau
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetPoints() As GeoProjections.MyTriPointArray
        ' Collects each distinct vertex across all parts of all items, adding clones so the caller
        ' cannot alter item geometry through the result.
        Dim P As New GeoProjections.MyTriPointArray
        Dim mIsOpenPTS As Boolean = Me.IsOpenPTS
        If Not mIsOpenPTS Then
            Me.OpenPTS()
        End If
        For Each R As MyReseau In Me
            Dim IsOpenPTS As Boolean = R.IsOpenPTS
            If Not IsOpenPTS Then
                R.OpenPTS()
            End If
            For j As Integer = 0 To R.mPts.Count - 1
                With R.mPts.Item(j)
                    For k As Integer = 0 To .mOp.Length - 1
                        If Not P.Contains(.mOp(k)) Then
                            P.Add(.mOp(k).Clone)
                        End If
                    Next
                End With
            Next
            If IsOpenPTS = False Then
                R.ClosePTS()
            End If
        Next
        If mIsOpenPTS = False Then
            Me.ClosePTS()
        End If
        Return P
    End Function
    ''' <summary>
    ''' Rewrites the table at Path with one row per item, in current item order, and renumbers the
    ''' items to match. Returns False, its default value, when there is no table or its file is
    ''' missing. SaveAs and SauverMSH then copy the existing file instead.
    ''' </summary>
    Public Overrides Function RecreerTableSELRAZO(ByVal Path As String) As Boolean
        If Not Me.TableSELRAZO Is Nothing AndAlso System.IO.File.Exists(TableSELRAZO.Fichier) Then
            Dim FichTemp As String = GetFreeFile("TEMP", "_TempReseaux", "selrazo")
            Dim MTT As New MyTable
            MTT.NouveauFichier = FichTemp
            Dim Var As MyVariables = Me.TableSELRAZO.VariablesAttributs
            If IDIndex > -1 Then
                'trouver la longueur maximale de l'identifiant
                Dim MaxCaract As Integer = Var.Item(IDIndex).Longueur
                For i As Integer = 0 To Me.Count - 1
                    Dim R As MyReseau = Me.Item(i)
                    If R.Identifiant.Length > MaxCaract Then
                        MaxCaract = R.Identifiant.Length
                    End If
                Next
                Var.Item(IDIndex).Longueur = MaxCaract
            End If
            MTT.InitTab(Var)
            For i As Integer = 0 To Me.Count - 1
                Dim R As MyReseau = Me.Item(i)
                Dim Ligne() As String
                ' Items flagged as drawn take row 1 as a template with their own identifier, and
                ' the flag is cleared. Other items reuse their own row when its position is within
                ' 1..N, and fall back to row 1 otherwise.
                If R.IsDessine Then
                    Ligne = Me.TableSELRAZO.RecupLigneTexte(1)
                    If IDIndex > -1 Then
                        Ligne(IDIndex) = R.Identifiant
                    End If
                    R.IsDessine = False
                Else
                    If R.IndexPostionDansFichier <= Me.TableSELRAZO.N And R.IndexPostionDansFichier > 0 Then
                        Ligne = Me.TableSELRAZO.RecupLigneTexte(R.IndexPostionDansFichier)
                    Else
                        Ligne = Me.TableSELRAZO.RecupLigneTexte(1)
                    End If
                End If
                R.IndexPostionDansFichier = i + 1
                If IDIndex > -1 Then
                    Ligne(IDIndex) = R.Identifiant
                End If
                Var.SetValues(Ligne)
                MTT.RempliTab(Var, True)
            Next
            MTT.RempliFin()
            Me.TableSELRAZO.CloseTable()
            System.IO.File.Copy(FichTemp, Path, True)
            System.IO.File.Delete(FichTemp)
            Return True
        End If
    End Function
    Public Overrides Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean)
        ' Asks for a target name, then saves the geometry through MyMIGtoMSH. The table is
        ' rewritten or copied beside it as the branches below decide.
        Dim SF As New SaveFile
        SF.NomFichier = NomGR
        SF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        SF.IsValideNameCouche = True
        If SF.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim Nom As String = SF.FileNameWithoutExtension
            Dim MT As New MyMIGtoMSH
            Try
                ' Every branch that has no table file to carry over renumbers the items 1 to
                ' Count, so their positions match the rows Save writes. The branches that first
                ' place a .selrazo beside the output pass False to Save.
                If Me.IsDessine Then
                    If Me.IsAllDessine Then
                        For i As Integer = 0 To Me.Count - 1
                            Me.Item(i).IndexPostionDansFichier = i + 1
                        Next
                        MT.Save(Nom, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                    ElseIf Not Me.TableSELRAZO Is Nothing Then
                        If Not System.IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                            For i As Integer = 0 To Me.Count - 1
                                Me.Item(i).IndexPostionDansFichier = i + 1
                            Next
                            MT.Save(Nom, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        Else
                            If Not Me.RecreerTableSELRAZO(Nom & ".selrazo") Then
                                System.IO.File.Copy(Me.TableSELRAZO.Fichier, Nom & ".selrazo", True)
                            End If
                            MT.Save(Nom, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else
                        For i As Integer = 0 To Me.Count - 1
                            Me.Item(i).IndexPostionDansFichier = i + 1
                        Next
                        MT.Save(Nom, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                    End If
                Else
                    If Not Me.TableSELRAZO Is Nothing Then
                        If Not System.IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                            For i As Integer = 0 To Me.Count - 1
                                Me.Item(i).IndexPostionDansFichier = i + 1
                            Next
                            MT.Save(Nom, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        Else
                            ' The table is copied only when it is not already the target file,
                            ' compared without case, so it is never copied onto itself.
                            If Me.TableSELRAZO.Fichier.ToLower <> (Nom.ToLower & ".selrazo") Then
                                System.IO.File.Copy(Me.TableSELRAZO.Fichier, Nom & ".selrazo", True)
                            End If
                            MT.Save(Nom, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else
                        For i As Integer = 0 To Me.Count - 1
                            Me.Item(i).IndexPostionDansFichier = i + 1
                        Next
                        MT.Save(Nom, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                    End If
                End If
                ' When a table now sits beside the output, the layer switches to it. With
                ' IsReInitialise, the data panel is pointed at this layer and rebound.
                If System.IO.File.Exists(Nom & ".selrazo") Then
                    Me.SetDessine(False)
                    Me.PathTableSELRAZO = Nom & ".selrazo"
                    Me.TableSELRAZO = New MyTable
                    Me.TableSELRAZO.Fichier = Nom & ".selrazo"
                    If IsReInitialise Then
                        ParentCarte.mP.mPanelDC.ListeGroupe.Text = TypeDeParent.Reseau.ToString
                        ParentCarte.mP.mPanelDC.NomGroupe.Text = NomGR
                        ParentCarte.mP.DataBind(False)
                    End If
                End If
                ' Once the .msh exists, the layer and its items drop their loaded points, take the
                ' new file as source and reload. The layer, labels and legend are then redrawn.
                ' Any exception is reported as a warning rather than thrown.
                If System.IO.File.Exists(SF.FileName) Then
                    ClosePTS()
                    ClosePTSItems()
                    FichierSourceMSH = SF.FileName
                    SetDessine(False)
                    OpenPTS()
                    OpenPTSItems()
                    RedrawReseaux()
                    RedrawEtiquettes()
                    RedrawLegende()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Path must contain a dot; the part before the last dot names both the .msh and the .selrazo
    ''' files. This follows the same branches as SaveAs, without the dialog.
    ''' </summary>
    Public Overrides Sub SauverMSH(ByVal Path As String)
        If oC Is Nothing Then Exit Sub
        ' For "roads.msh" Nom is "roads", giving roads.msh and roads.selrazo.
        Dim Nom As String = Path.Substring(0, Path.LastIndexOf("."))
        Dim MT As New MyMIGtoMSH
        Try
            If Me.IsDessine Then
                If Me.IsAllDessine Then
                    For i As Integer = 0 To Me.Count - 1
                        Me.Item(i).IndexPostionDansFichier = i + 1
                    Next
                    MT.Save(Nom, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                ElseIf Not Me.TableSELRAZO Is Nothing Then
                    If Not System.IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                        For i As Integer = 0 To Me.Count - 1
                            Me.Item(i).IndexPostionDansFichier = i + 1
                        Next
                        MT.Save(Nom, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                    Else
                        If Not Me.RecreerTableSELRAZO(Nom & ".selrazo") Then
                            System.IO.File.Copy(Me.TableSELRAZO.Fichier, Nom & ".selrazo", True)
                        End If
                        MT.Save(Nom, Me, oC.Projection, oC.OrigineBounds, False, IsOpenPTS)
                    End If
                Else
                    For i As Integer = 0 To Me.Count - 1
                        Me.Item(i).IndexPostionDansFichier = i + 1
                    Next
                    MT.Save(Nom, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                End If
            Else
                If Not Me.TableSELRAZO Is Nothing Then
                    If Not System.IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                        For i As Integer = 0 To Me.Count - 1
                            Me.Item(i).IndexPostionDansFichier = i + 1
                        Next
                        MT.Save(Nom, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                    Else
                        If Me.TableSELRAZO.Fichier.ToLower <> (Nom.ToLower & ".selrazo") Then
                            System.IO.File.Copy(Me.TableSELRAZO.Fichier, Nom & ".selrazo", True)
                        End If
                        MT.Save(Nom, Me, oC.Projection, oC.OrigineBounds, False, IsOpenPTS)
                    End If
                Else
                    For i As Integer = 0 To Me.Count - 1
                        Me.Item(i).IndexPostionDansFichier = i + 1
                    Next
                    MT.Save(Nom, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                End If
            End If
            If System.IO.File.Exists(Nom & ".selrazo") Then
                Me.SetDessine(False)
                ' The source path changes only when the current source file no longer exists and
                ' the new .msh was written.
                If Not System.IO.File.Exists(Me.FichierSourceMSH) AndAlso System.IO.File.Exists(Nom & ".msh") Then
                    Me.FichierSourceMSH = Nom & ".msh"
                End If
                Me.PathTableSELRAZO = Nom & ".selrazo"
                Me.TableSELRAZO = New MyTable
                Me.TableSELRAZO.Fichier = Nom & ".selrazo"
                ' The new table object is closed before the index is rebuilt over the renumbered
                ' items.
                Me.TableSELRAZO.CloseTable()
                Me.ReBuildSpatialIndex()
            End If
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a temporary layer holding only the selected items and copies of their table rows,
    ''' then saves it through SauverMSH under Pref. Indexes whose position + 1 exceeds the table row
    ''' count are skipped. Each copied item has its Parent set to the temporary layer.
    ''' </summary>
    Public Overrides Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As MyRowIDArray)
        If ArrayIndexSelection.Count > 0 AndAlso Me.TableSELRAZO IsNot Nothing Then
            Dim M As New MyReseaux
            M.oC = Me.oC
            M.TableSELRAZO = New MyTable
            M.TableSELRAZO.Fichier = Pref & ".selrazo"
            Dim MTV As MyVariables = Me.TableSELRAZO.VariablesAttributs
            M.TableSELRAZO.InitTab(MTV)
            M.FichierSourceMSH = Me.FichierSourceMSH
            M.Projection = Me.Projection
            For i As Integer = 0 To ArrayIndexSelection.Count - 1
                If ArrayIndexSelection(i) + 1 <= Me.TableSELRAZO.N Then
                    Dim O As MyReseau = Me.Item(ArrayIndexSelection(i))
                    If Not O Is Nothing Then
                        O.Parent = M
                        M.Add(O)
                        Dim Ligne() As String = Me.TableSELRAZO.RecupLigneTexte(O.IndexPostionDansFichier)
                        MTV.SetValues(Ligne)
                        M.TableSELRAZO.RempliTab(MTV, True)
                    End If
                End If
            Next
            M.TableSELRAZO.RempliFin()
            M.TableSELRAZO.CloseTable()
            Me.TableSELRAZO.CloseTable()
            M.SauverMSH(Pref & ".msh")
        End If
    End Sub
    ''' <summary>
    ''' The base redraw of this layer is just its line bitmaps.
    ''' </summary>
    Public Overrides Sub RedrawIABase()
        RedrawReseaux()
    End Sub
    ''' <summary>
    ''' Always redraws lines, labels and diagrams. Legends and reports are redrawn only for a full
    ''' redraw.
    ''' </summary>
    Friend Overloads Overrides Sub ReDrawIA(ByVal MovableOnly As Boolean)
        RedrawIABase()
        RedrawEtiquettes()
        RedrawDiagrammes()
        If MovableOnly = False Then
            'ATTENTIOn a l'ordre des appels !!!!
            RedrawLegendeDiagrammes()
            RedrawLegende()
            RedrawRapports()
        End If
    End Sub
    ''' <summary>
    ''' Re-parents all map layers, then redraws this one fully. An empty layer removes its bitmaps
    ''' instead. The map-wide layer legend is redrawn only when this layer was drawn and legends are
    ''' on. Otherwise that legend's bitmap and dock entry are removed.
    ''' </summary>
    Friend Overloads Overrides Sub ReDrawIA()
        If oC Is Nothing Then Exit Sub
        oC.mListeCouches.SetParentCarte(oC)
        Dim FaitRedraw As Boolean
        If Me.Count > 0 Then
            FaitRedraw = True
            Me.ReDrawIA(False)
        Else
            Me.RemoveCalques()
        End If
        If FaitRedraw = True And oC.mListeCouches.IsLegend = True Then
            oC.mListeCouches.RedrawLegende()
        Else
            oC.ListeBMP.Remove(("LEGENDE DES COUCHES").ToUpper)
            oC.mDockManager.Remove(("LEGENDE DES COUCHES").ToUpper)
        End If
    End Sub
    ''' <summary>
    ''' Renders the layer into the tile bitmaps stored under its base name, "RESEAUX &lt;NAME&gt;".
    ''' Candidate items are gathered first. Each tile is then drawn in real coordinates, and all
    ''' tiles are saved at the end.
    ''' </summary>
    Private Sub RedrawReseaux()
        If oC Is Nothing Then Exit Sub
        oC.mListeCouches.SetParentCarte(oC)
        Dim RegionCarte As Region
        If oC.mListeCouches.IsDrawOnlyIntersect = True Then
            RegionCarte = oC.GetRegion
        End If
        Dim NomX As String = NomCouche.ToUpper
        Dim NomXXX As String = Me.GetCalquesBase.Item(0)
        If Me.Count > 0 Then
            oC.onProgressInfoText("Dessin du réseau :" & NomX)
            If Not oC.ListeBMP.Contains(NomXXX) Then
                ' The bitmap layer is created on first use with the layer's opacity, and is reused
                ' on later redraws.
                oC.ListeBMP.Add(NomXXX, New MyBMPCalque(True, Me, mOpacite))
            End If
            Dim ListRowIndex As New List(Of Integer)
            Dim ListBoundsR As New List(Of GeoProjections.MyRectangleF)
            Me.OpenPTS()
            Dim Lister As List(Of IQuadObject)
            Dim ScreenReelBounds As GeoProjections.MyRectangleF
            If Not Me.TreeQuadIndex Is Nothing Then
                ' Without panning, the candidates are the items in the index that intersect the
                ' whole screen's real bounds.
                If oC.TranslateDeplacement Is Nothing Then
                    Dim R As New GeoProjections.MyRectangleF(0, 0, CDbl(oC.mWidth), CDbl(oC.mHeight))
                    ScreenReelBounds = oC.GetReelBoundsFromPTPBox(R.ToRectangleF)
                    Lister = Me.TreeQuadIndex.Query(ScreenReelBounds)
                Else
                    Dim R1 As GeoProjections.MyRectangleF
                    Dim R2 As GeoProjections.MyRectangleF
                    ' While panning, only the two screen strips uncovered by the shift are
                    ' queried. On an 800x600 screen with a shift of X = 30, Y = -20, R1 is the
                    ' left strip (0,0,30,600) and R2 is the bottom strip (30,580,770,20). An item
                    ' lying in both strips is listed twice.
                    If oC.TranslateDeplacement.X > 0 Then
                        R1 = New GeoProjections.MyRectangleF(0, 0, oC.TranslateDeplacement.X, oC.mHeight)
                        If oC.TranslateDeplacement.Y > 0 Then
                            R2 = New GeoProjections.MyRectangleF(oC.TranslateDeplacement.X, 0, oC.mWidth - oC.TranslateDeplacement.X, oC.TranslateDeplacement.Y)
                        Else
                            R2 = New GeoProjections.MyRectangleF(oC.TranslateDeplacement.X, oC.mHeight + oC.TranslateDeplacement.Y, oC.mWidth - oC.TranslateDeplacement.X, -oC.TranslateDeplacement.Y)
                        End If
                    Else
                        R1 = New GeoProjections.MyRectangleF(oC.mWidth + oC.TranslateDeplacement.X, 0, -oC.TranslateDeplacement.X, oC.mHeight)
                        If oC.TranslateDeplacement.Y > 0 Then
                            R2 = New GeoProjections.MyRectangleF(0, 0, oC.mWidth + oC.TranslateDeplacement.X, oC.TranslateDeplacement.Y)
                        Else
                            R2 = New GeoProjections.MyRectangleF(0, oC.mHeight + oC.TranslateDeplacement.Y, oC.mWidth + oC.TranslateDeplacement.X, -oC.TranslateDeplacement.Y)
                        End If
                    End If
                    Dim RB1 As GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(R1.ToRectangleF)
                    Dim RB2 As GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(R2.ToRectangleF)
                    Lister = Me.TreeQuadIndex.Query(RB1)
                    Dim V As List(Of IQuadObject) = Me.TreeQuadIndex.Query(RB2)
                    For iV As Integer = 0 To V.Count - 1
                        Lister.Add(V.Item(iV))
                    Next
                End If
                For j As Integer = 0 To Lister.Count - 1
                    Dim S As MyReseau = CType(Lister.Item(j), MyReseau)
                    If Not S.IsOpenPTS Then
                        S.OpenPTS()
                    End If
                    ListBoundsR.Add(S.Bounds)
                    ListRowIndex.Add(S.Row)
                Next
            Else
                ' Without an index every item is a candidate. Its points are opened so that its
                ' Bounds can be read.
                OpenPTSItems()
                Lister = New List(Of IQuadObject)
                For j As Integer = 0 To Me.Count - 1
                    Dim S As MyReseau = CType(Me.Item(j), MyReseau)
                    If Not S.IsOpenPTS Then
                        S.OpenPTS()
                    End If
                    ListBoundsR.Add(S.Bounds)
                    ListRowIndex.Add(S.Row)
                    Lister.Add(S)
                Next
            End If
            If Not oC.TranslateDeplacement Is Nothing Then
                ' While panning, this rectangle marks the shifted screen area already covered by
                ' the previous image.
                ScreenReelBounds = New GeoProjections.MyRectangleF(oC.TranslateDeplacement.X, oC.TranslateDeplacement.Y, CDbl(oC.mWidth), CDbl(oC.mHeight))
            End If
            Dim NbBMP As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
            Dim ListCalq As New List(Of Bitmap)
            Dim i As Integer
            For i = 1 To NbBMP
                oC.onPerformStep()
                Dim BoundsImage As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                Dim ReelBounds As GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(BoundsImage)
                Dim IsContinue As Boolean = False
                If Not oC.RectangleEncart Is Nothing AndAlso Not BoundsImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                    ' Tiles outside the inset rectangle are stored as empty (Nothing) and no
                    ' bitmap is made for them.
                    oC.SaveCalque(Nothing, NomXXX, i - 1)
                    IsContinue = True
                End If
                If Not IsContinue Then
                    Dim objBitmap As New Bitmap(BoundsImage.Width, BoundsImage.Height)
                    oC.onProgressInfoText("Dessin du réseau :" & NomX & " " & i.ToString)
                    objBitmap.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    ' ModeExport is held True only while this tile is drawn and is reset after the
                    ' Graphics is disposed.
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    Dim myGraphics As Graphics = Graphics.FromImage(objBitmap)
                    myGraphics.Clear(Color.Transparent)
                    If Not oC.TranslateDeplacement Is Nothing Then
                        ' While panning, each previous tile overlapping this one after the shift
                        ' is first copied in at its offset, so only the new strips need fresh
                        ' drawing.
                        For j As Integer = 1 To NbBMP
                            If ScreenReelBounds.IntersectWith(BoundsImage) Then
                                Dim BoundsImageInt As Rectangle = MyBMPCalques.GetBoundsImage(j, oC.mWidth, oC.mHeight)
                                BoundsImageInt.Offset(CInt(oC.TranslateDeplacement.X), CInt(oC.TranslateDeplacement.Y))
                                If BoundsImageInt.IntersectsWith(BoundsImage) Then
                                    CType(oC.ListeBMP.Item(NomXXX), MyBMPCalque).Draw(myGraphics, j - 1, CInt(oC.TranslateDeplacement.X - BoundsImage.X), CInt(oC.TranslateDeplacement.Y - BoundsImage.Y))
                                End If
                            End If
                        Next
                    End If
                    Dim tMatrix As Drawing2D.Matrix = oC.GetTransformMatrix
                    ' The map transform is followed by a shift of the tile origin, so drawing in
                    ' real coordinates lands at the tile's own pixel (0,0).
                    tMatrix.Translate(-BoundsImage.X, -BoundsImage.Y, MatrixOrder.Append)
                    myGraphics.Transform = tMatrix
                    If Me.IsDrawableZoom Then
                        ' Without panning, each tile queries the index with its own bounds. Items
                        ' whose border is named "Vierge" get no line, but their vertices and
                        ' Ford-Fulkerson flows are still drawn when those options are on.
                        If Not Me.TreeQuadIndex Is Nothing And oC.TranslateDeplacement Is Nothing Then
                            Dim ListeInt As List(Of IQuadObject) = Me.TreeQuadIndex.Query(ReelBounds)
                            For k As Integer = 0 To ListeInt.Count - 1
                                Dim SInt As MyReseau = CType(ListeInt.Item(k), MyReseau)
                                If SInt.Back.Bord.Nom <> "Vierge" Then
                                    SInt.Draw(myGraphics)
                                End If
                                If Me.IsSommet = True Then
                                    SInt.DrawSommets(myGraphics, ReelBounds)
                                End If
                                If Me.IsModeFenetreFordFulkerson = True Then
                                    SInt.DrawFlotsFordFulkerson(myGraphics, ReelBounds)
                                End If
                            Next
                        Else
                            If oC.TranslateDeplacement IsNot Nothing Then
                                ' The clip excludes the area already copied from the old tiles, so
                                ' the strip candidates are not drawn over it.
                                myGraphics.ExcludeClip(ScreenReelBounds.ToRectangle)
                            End If
                            For k As Integer = 0 To Lister.Count - 1
                                Dim SInt As MyReseau = CType(Lister.Item(k), MyReseau)
                                ' Uses the bounds captured during gathering, which line up with
                                ' Lister by position.
                                If ReelBounds.IntersectWith(ListBoundsR.Item(k)) Then
                                    If SInt.Back.Bord.Nom <> "Vierge" Then
                                        SInt.Draw(myGraphics)
                                    End If
                                    If Me.IsSommet = True Then
                                        SInt.DrawSommets(myGraphics, ReelBounds)
                                    End If
                                    If Me.IsModeFenetreFordFulkerson = True Then
                                        SInt.DrawFlotsFordFulkerson(myGraphics, ReelBounds)
                                    End If
                                End If
                            Next
                        End If
                    End If
                    myGraphics.Dispose()
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    ListCalq.Add(objBitmap)
                End If
            Next
            Dim j1 As Integer = 0
            ' j1 walks only the bitmaps actually created, since skipped tiles added none. This
            ' keeps tile numbers and list positions aligned.
            For j As Integer = 1 To NbBMP
                Dim BoundsImage As Rectangle = MyBMPCalques.GetBoundsImage(j, oC.mWidth, oC.mHeight)
                Dim ReelBounds As GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(BoundsImage)
                Dim IsContinue As Boolean = False
                If Not oC.RectangleEncart Is Nothing AndAlso Not BoundsImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                    oC.SaveCalque(Nothing, NomXXX, j - 1)
                    IsContinue = True
                End If
                If Not IsContinue Then
                    oC.SaveCalque(ListCalq.Item(j1), NomXXX, j - 1)
                    ListCalq.Item(j1).Dispose()
                    j1 += 1
                End If
            Next
        Else
            'supprimer les ECW du dossier TEMP
            Me.RemoveCalques()
        End If
        ' The layer list legend is refreshed after every redraw, including when the layer is
        ' empty.
        oC.mListeCouches.RedrawLegende()
    End Sub
    Public Overrides Function GetCalquesBase() As List(Of String)
        Dim L As New List(Of String)
        ' An empty or Nothing layer name gives an empty list, because VB treats both as equal
        ' here.
        If NomCouche = Nothing Then Return L
        L.Add("RESEAUX " & NomCouche.ToUpper)
        Return L
    End Function
    Public Overrides Function GetCalqueLegendeAnalyse() As String
        Return "ANALYSE DES RESEAUX " & NomCouche.ToUpper
    End Function
    Public Overrides Function GetCalqueLegendeAnalyseHisto() As String
        Return "ANALYSE DES RESEAUX HISTO " & NomCouche.ToUpper
    End Function
    Public Overrides Function GetCalqueLegendeDiagramme() As String
        Return "RESEAUX " & NomCouche.ToUpper
    End Function
    Public Overrides Function GetCalqueLegendeDiagrammeGraph() As String
        Return "RESEAUX GRAPH " & NomCouche.ToUpper
    End Function
    ''' <summary>
    ''' Draws every statistics report into its own tiled bitmap layer, shifting each tile so that
    ''' its top-left pixel is the origin. Reports are drawn only while the zoom is within limits.
    ''' With no reports, the bitmap layer is removed.
    ''' </summary>
    Public Overrides Sub RedrawRapports()
        If oC Is Nothing Then Exit Sub
        oC.mListeCouches.SetParentCarte(oC)
        RapportStatistiques.SetParentCarte(oC, Me)
        Dim Nom As String = NomCouche.ToUpper
        Dim NomX As String = ("RAPPORT STAT DES RESEAUX").ToUpper & " " & Nom
        If RapportStatistiques.Count > 0 Then
            If Not oC.ListeBMP.Contains(NomX) Then
                oC.ListeBMP.Add(NomX, New MyBMPCalque(False, Nothing))
            End If
            oC.onProgressInfoText("Dessin du rapport statistique des réseaux :" & Nom)
            Dim NbBMP As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
            Dim i As Integer
            For i = 1 To NbBMP
                oC.onPerformStep()
                Dim BoundsImage As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                Dim IsContinue As Boolean = False
                If Not oC.RectangleEncart Is Nothing AndAlso Not BoundsImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                    oC.SaveCalque(Nothing, NomX, i - 1)
                    IsContinue = True
                End If
                If Not IsContinue Then
                    Dim objBitmap As New Bitmap(BoundsImage.Width, BoundsImage.Height)
                    oC.onProgressInfoText("Dessin du rapport statistique des réseaux :" & Nom & " " & i.ToString)
                    objBitmap.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    Dim myGraphics As Graphics = Graphics.FromImage(objBitmap)
                    myGraphics.TranslateTransform(-BoundsImage.X, -BoundsImage.Y)
                    myGraphics.Clear(Color.Transparent)
                    Dim NomRapport As String
                    For Each ORS As MyRapportStatistique In RapportStatistiques
                        NomRapport = ORS.ID.ToUpper
                        If Me.IsDrawableZoom = True Then
                            ORS.Draw(myGraphics)
                        End If
                    Next
                    myGraphics.Dispose()
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    'sauvegarder l'image
                    oC.SaveCalque(objBitmap, NomX, i - 1)
                    objBitmap.Dispose()
                End If
            Next
        Else
            oC.ListeBMP.Remove(NomX)
        End If
    End Sub
    ''' <summary>
    ''' Draws every item onto g, with no filtering by bounds. ReelBounds only limits vertex and flow
    ''' drawing. Points are opened as needed and closed again afterwards.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal ReelBounds As System.Drawing.RectangleF)
        If IsDrawableZoom() = True Then
            Dim IsOpenPTS As Boolean = Me.IsOpenPTS
            If Not IsOpenPTS Then
                OpenPTS()
            End If
            Dim R As New GeoProjections.MyRectangleF(ReelBounds.X, ReelBounds.Y, ReelBounds.Width, ReelBounds.Height)
            For Each s As MyReseau In Me
                Dim IsOpenPTSItem As Boolean = s.IsOpenPTS
                If Not IsOpenPTSItem Then
                    s.OpenPTS()
                End If
                s.Draw(g)
                If Me.IsSommet = True Then
                    s.DrawSommets(g, R)
                End If
                If Me.IsModeFenetreFordFulkerson = True Then
                    s.DrawFlotsFordFulkerson(g, R)
                End If
                If Not IsOpenPTSItem Then
                    s.ClosePTS()
                End If
            Next
            If Not IsOpenPTS Then
                ClosePTS()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as above, but this version draws neither flows nor a vertex clip rectangle.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        If IsDrawableZoom() = True Then
            Dim mIsOpenPTS As Boolean = Me.IsOpenPTS
            If Not mIsOpenPTS Then
                OpenPTS()
            End If
            For Each R As MyReseau In Me
                Dim IsOpenPTS As Boolean = R.IsOpenPTS
                If Not IsOpenPTS Then
                    R.OpenPTS()
                End If
                R.Draw(g)
                If Me.IsSommet = True Then
                    R.DrawSommets(g)
                End If
                If IsOpenPTS = False Then
                    R.ClosePTS()
                End If
            Next

            If mIsOpenPTS = False Then
                ClosePTS()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears the label flag ID on every item, then sets it only for items found by the label index
    ''' LQE(ID) in the image bounds, as they are drawn. After the call, the flag marks exactly the
    ''' labels drawn in this pass, and it stays cleared on all items when the zoom is out of range.
    ''' </summary>
    Public Overrides Sub DrawEtiquettes(ByVal g As System.Drawing.Graphics, ByVal ID As String, ByVal RealScreenBounds As System.Drawing.RectangleF, ByVal BoundsImage As System.Drawing.Rectangle)
        For Each R As MyReseau In Me
            R(ID) = False
        Next
        If IsDrawableZoom() = True Then
            Dim IsOpenPTS As Boolean = Me.IsOpenPTS
            If Not IsOpenPTS Then
                OpenPTS()
            End If
            Dim clip As RectangleF = g.ClipBounds
            Dim Lister As List(Of IQuadObject) = Me.LQE(ID).Query(New GeoProjections.MyRectangleF(BoundsImage.X, BoundsImage.Y, BoundsImage.Width, BoundsImage.Height))
            For i As Integer = 0 To Lister.Count - 1
                Dim R As MyReseau = CType(Me.Item(Lister.Item(i).Row), MyReseau)
                Dim IsOpenPTSItem As Boolean = R.IsOpenPTS
                If Not IsOpenPTSItem Then
                    R.OpenPTS()
                End If
                R(ID) = True
                R.DrawEtiquette(g, ID, RealScreenBounds)
                If Not IsOpenPTSItem Then
                    R.ClosePTS()
                End If
            Next
            If Not IsOpenPTS Then
                ClosePTS()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Drawable when ZoomFactor x 100 is strictly between the limits. With the defaults, a factor
    ''' of 0.5 (50) is drawn. A factor of 0 is not, since 0 is not above the lower limit of 0.
    ''' Without a map the layer is always drawable.
    ''' </summary>
    Public Overrides Function IsDrawableZoom() As Boolean
        If Me.oC Is Nothing Then Return True
        If (Me.oC.ZoomFactor * 100) < ZoomLimiteSup And (Me.oC.ZoomFactor * 100) > ZoomLimiteInf Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns a clone of the whole layer as soon as any item is under the pixel, or Nothing.
    ''' </summary>
    Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As MyReseaux
        If Me.IsDrawableZoom Then
            For Each LI As MyReseau In Me
                If LI.IsOnObject(x, y) = True Then
                    Return CType(Me.Clone, MyReseaux)
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Turns a 2-pixel box around the click into real bounds, queries the index and returns the Row
    ''' of the first item hit, or -1. Each candidate gets this map as ParentCarte first so that its
    ''' hit test uses the current transform.
    ''' </summary>
    Public Function GetItemIndice(ByVal x As Integer, ByVal y As Integer) As Integer
        If Me.IsDrawableZoom Then
            Dim p As GeoProjections.MyTriPoint = oC.GetReelCoordonneesFromPTPBox(x, y)
            Dim rf As New RectangleF(x - 1, y - 1, 2, 2)
            Dim V As GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(rf)
            Dim ListeR As List(Of IQuadObject) = Me.TreeQuadIndex.Query(V)
            For i As Integer = 0 To ListeR.Count - 1
                Dim R As MyReseau = CType(ListeR.Item(i), MyReseau)
                If R.ParentCarte IsNot Me.oC Then
                    R.ParentCarte = Me.oC
                End If
                If R.IsOnObject(x, y) = True Then
                    Return CInt(ListeR.Item(i).Row)
                End If
            Next
        End If
        Return -1
    End Function
    ''' <summary>
    ''' The base clone is completed with copies of the labels, node indexes, vertex option, zoom
    ''' limits and 3D flag. Every item is cloned and added to the copy, so the two layers share no
    ''' items.
    ''' </summary>
    Public Overrides Function Clone() As MyCoucheFactory
        Dim T As MyReseaux = CType(MyBase.Clone(), MyReseaux)
        T.EtiquetteA = CType(Me.EtiquetteA.Clone(), MyEtiquette)
        T.EtiquetteB = CType(Me.EtiquetteB.Clone(), MyEtiquette)
        T.mNoeudOriIndex = Me.mNoeudOriIndex
        T.mNoeudDestIndex = Me.mNoeudDestIndex
        T.IsSommet = Me.IsSommet
        T.mZoomLimiteInf = Me.mZoomLimiteInf
        T.mZoomLimiteSup = Me.mZoomLimiteSup
        For Each R As MyReseau In Me
            T.AddMSH(R.Clone, False, False)
        Next
        T.mIs3D = Me.mIs3D
        Return T
    End Function
    ''' <summary>
    ''' Disposes the items, closes the table, releases the MSH reader and variables, then empties
    ''' the collection.
    ''' </summary>
    Public Overrides Sub Dispose()
        For Each R As MyReseau In Me
            R.Dispose()
        Next
        If Not Me.TableSELRAZO Is Nothing Then
            Me.TableSELRAZO.CloseTable()
        End If
        If Not Me.MSH Is Nothing Then
            Me.MSH.Dispose()
        End If
        Me.Variables.Dispose()
        Me.Clear()
    End Sub
    Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
        ' The count must match the indexes 0 to 10 handled by CalqueOptionName, CalqueSetOption
        ' and CalqueOptionVignette.
        CalqueNbOption = 11
    End Function
    Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
        Select Case Index
            Case 0
                '"Proprietes"
                Return "Générales"
            Case 1
                'Opacite
                Return "Opacité (" & Me.mOpacite.ToString & " %)"
            Case 2
                'trait
                Return "Bordures"
            Case 3
                'etiquettes
                Return "Etiquettes"
            Case 4
                'diagrammes
                Return "Diagrammes"
            Case 5
                'carte thematique
                Return "Discrétisation"
            Case 6
                'LEGENDE
                Return "Légende"
            Case 7
                'enregistrer
                Dim Res As String = "Enregistrer (.msh)"
                ' The asterisk flags unsaved changes.
                If Me.IsDessine Then
                    Res &= " *"
                End If
                Return Res
            Case 8
                'trier
                Return "Trier"
            Case 9
                'Modifier
                Return "Modifier"
            Case 10
                'Ajouter
                Return "Nouveau"
        End Select
    End Function
    Public Sub CalqueSetOption(ByVal Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
        If oC Is Nothing Then Exit Sub
        ' Each option runs its dialog and, only when that reports a change, redraws the affected
        ' bitmaps, rebuilds the composed map image and invalidates the control.
        Select Case Index
            Case 0
                'Proprietes
                If Me.SetProprietes() Then
                    RedrawReseaux()
                    RedrawEtiquettes()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Case 1
                'Opacité
                If Me.SetOpacite() Then
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Case 2
                'trait
                If Me.Trait.SetBordureSimple Then
                    ' A new border is applied to every item before the lines are redrawn.
                    Me.ChangeProprietesItemsBordures()
                    RedrawReseaux()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Case 3
                'etiquettes
                Me.SetEtiquettes(True)
            Case 4
                'diagrammes
                Me.SetDiagrammes(Me.Graphs.TypeGraph)
            Case 5
                'discretisation
                Dim IDisc As IDiscretisable = Me
                If IDisc.SetClasseQuartile Then
                    RedrawReseaux()
                    RedrawEtiquettes()
                    RedrawLegende()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Case 6
                'LEGENDE
                Dim IDisc As IDiscretisable = Me
                If IDisc.Intervals.SetLegende Then
                    RedrawLegende()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Case 7
                'enregistrer
                OpenPTS()
                OpenPTSItems()
                Me.SaveAs(Me.NomCouche, oC, True, False)
            Case 8
                'trier
                Me.TriMSH()
            Case 9
                'Modifier
                Me.ModifyItem()
            Case 10
                'Ajouter
                Me.AddNewItem()
        End Select
    End Sub
    Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Int16, ByVal H As Int16) As Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
        Dim Res As New Bitmap(W, H)
        Dim g As Graphics = Graphics.FromImage(Res)
        g.Clear(Color.Transparent)
        Dim R As RectangleF = New RectangleF(0, 0, W - 4, H)
        Select Case Index
            Case 0
                'Proprietes
                MySymbole.DrawMIS(g, "Reseau", True, R)
            Case 1
                'Opacité
                MySymbole.DrawMIS(g, "Loupe", True, R)
            Case 2
                'trait
                Dim Chemin As New GraphicsPath
                ' The border thumbnail strokes the layer's actual line style along the horizontal
                ' middle of the image.
                Chemin.AddLine(0, CSng(H / 2), W, CSng(H / 2))
                Me.Trait.Draw(g, Chemin, False)
                Chemin.Dispose()
            Case 3
                'etiquettes
                MySymbole.DrawMIS(g, "Texte", True, R)
            Case 4
                'diagrammes
                MySymbole.DrawMIS(g, "Barres3D", True, R)
            Case 5
                'discretisation
                MySymbole.DrawMIS(g, "Discretisation", True, R)
            Case 6
                'LEGENDE
                MySymbole.DrawMIS(g, "Legende", True, R)
            Case 7
                'enregistrer
                MySymbole.DrawMIS(g, "Disquette", True, R)
            Case 8
                'trier
                MySymbole.DrawMIS(g, "Tri", True, R)
            Case 9
                'modifier
                MySymbole.DrawMIS(g, "Reseau", True, R)
            Case 10
                'ajouter
                MySymbole.DrawMIS(g, "ReseauAdd", True, R)
        End Select
        g.Dispose()
        Return Res
    End Function
    Public Function CalqueHeight() As Int16 Implements Base.Divers.ICalque.CalqueHeight
        ' A 36-pixel header plus 16 pixels per option gives 36 + 16 x 11 = 212.
        Return 36 + 16 * CalqueNbOption()
    End Function
    Public Function CalqueOptionHeight() As Int16 Implements Base.Divers.ICalque.CalqueOptionHeight
        Return 16
    End Function
    Public Function CalqueIndexFromX(ByVal x As Int16) As Int16 Implements Base.Divers.ICalque.CalqueIndexFromX
        ' Int floors (x - 36) / 16, so x = 36..51 gives 0 and x = 60 gives 1. Points above the
        ' first row give negative indexes, for example -1 at x = 20, and no option handles those.
        Return CShort(Int((x - 36) / 16))
    End Function

#End Region
    'commande pour ajouter l'objet MSH courant à la couche
    ''' <summary>
    ''' Ajoute un nouvel objet réseau
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AddNewItem() Implements Selrazo.Carte.Base.Divers.IDrawable.AddNewItem
        ' Opens the item-entry form without waiting. The form then adds the item to this layer.
        Dim NewItem As New DessinReseauxIdentifiant(oC.mP.AppliForm, oC.mP, Me)
        NewItem.Show()
    End Sub
    Public Overloads Sub ModifyItem(ByVal ID As String) Implements Selrazo.Carte.Base.Divers.IDrawable.ModifyItem
        ' Does nothing when no item has that identifier.
        If Me.ItemExiste(ID) Then
            Dim NewItem As New DessinReseauxIdentifiant(oC.mP.AppliForm, oC.mP, Me, Me(ID))
            NewItem.Show()
        End If
    End Sub
    Public Overloads Sub ModifyItem() Implements Selrazo.Carte.Base.Divers.IDrawable.ModifyItem
        ' Editing needs exactly one selected item. Otherwise a warning is shown, with a different
        ' message for zero and for several selected items.
        If SelectedIDs.Count <> 0 Then
            If SelectedIDs.Count = 1 Then
                ModifyItem(Me.Item(SelectedIDs.Item(0)).Identifiant)
            Else
                LANGMESSAGES.GetAvertissement("Carte.169")
            End If
        Else
            LANGMESSAGES.GetAvertissement("Carte.170")
        End If
    End Sub
End Class
End Namespace
