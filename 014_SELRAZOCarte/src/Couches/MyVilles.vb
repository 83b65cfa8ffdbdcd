' Holds a map layer of point items (MyVille) and does its drawing, spatial indexing, selection,
' saving and routing. Item positions come from an MSH source file, which OpenPTS opens and
' ClosePTS releases, and item attributes come from a .selrazo table. Drawing goes tile by tile
' into named bitmaps on the parent map (oC), and a quad index narrows each tile to the points it
' can reach. The parent map must be set through Carte or SetParentCarte first: most methods exit
' or return Nothing when oC is missing, and SetParentCarte also re-points every item's Parent at
' this layer.
Imports Selrazo.Utilities
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Formes.Dessin.Points
Imports Selrazo.Carte.Formes.Proprietes
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Formats.GR
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Data
Imports Selrazo.Carte.Base.Projections
Imports Selrazo.Geocodage
Imports Selrazo.Carte.Couches.Rapports

Namespace Couches
    ''' <summary>
    ''' Points-layer collection: items are indexed with Me(i) and enumerated as MyVille, and the
    ''' layer's own bullet (Puce) is the template that the property dialogs push down to the items.
    ''' </summary>
    Public Class MyVilles
        Inherits MyCoucheFactory
        Implements Base.Divers.ICalque
        ''' <summary>
        ''' Set to True by SetAltitude after altitudes are fetched, and carried over by Clone.
        ''' </summary>
        Friend mIs3D As Boolean = False
        ''' <summary>
        ''' Set while ReBuildSpatialIndexAsync fills its temporary index; ReBuildSpatialIndex(Cs,
        ''' ...) checks it so that a build already under way is not started a second time.
        ''' </summary>
        Public IsTreeQuadLoading As Boolean
        Public IsRecreerSelrazo As Boolean = False
        Protected mPathEcw As String
        Protected mPathEcwCalib As String
        Protected mEcw As Object
        ''' <summary>
        ''' Zoom limits are in percent (ZoomFactor * 100); the defaults 0 and 100000000 let the
        ''' layer draw at practically any zoom.
        ''' </summary>
        Protected mZoomLimiteSup As Double = 100000000
        Protected mZoomLimiteInf As Double = 0

        ''' <summary>
        ''' The new layer starts in bullet mode (TypeDeSchemaEnum.Puces) with no map attached, so oC
        ''' stays Nothing until Carte or SetParentCarte is called.
        ''' </summary>
        Public Sub New()
            IsTreeQuadLoading = False
            Puce = New MyPuce
            ' A new layer draws with the map's default bullet, as a layer read from MSH does (MyMSH).
            Puce.mPuce = New Selrazo.Utilities.Dessin.MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautPuce)
            TypeDeSchema = TypeDeSchemaEnum.Puces
        End Sub

        ''' <summary>
        ''' Works out which background item Ob should carry under the current analysis and returns
        ''' True when that differs from the item's own bullet background; the layer's bullet
        ''' background is the fallback whenever no analysis variable is set (ValeurIndex = -1).
        ''' </summary>
        Public Overrides Function HasBackgroundChanged(ByVal Ob As MyCoucheItemFactory) As Boolean
            Dim mBack As Object
            mBack = Puce.mPuce.Back
            If ValeurIndex > -1 Then
                If ValueType = Fonctions.TypeValeur.Numerique Then
                    Dim IsUnique As Boolean = False
                    ' For numeric analyses, the symbol flag of the first legend alone decides how
                    ' a missing value is shown.
                    If Intervals.Count > 0 Then IsUnique = Intervals.mLegends(0).IsSymbole

                    If Not Ob.IsMissing Then
                        For i As Integer = 0 To Intervals.Count - 1
                            Dim Min As Double = Intervals(i).Stat.VraiMin
                            Dim Max As Double = Intervals(i).Stat.VraiMax
                            ' Intervals are half-open, Min <= value < Max, and the first hit wins:
                            ' with [0,10) and [10,20), a value of 10 takes the second class, and a
                            ' value equal to the last Max matches no class and keeps the layer
                            ' background.
                            If Ob.Valeur >= Min And Ob.Valeur < Max Then
                                ' A legend marked as symbol means the class is drawn with the
                                ' layer's own bullet, not with its legend background.
                                If Not Intervals.mLegends(i).IsSymbole Then
                                    mBack = Intervals.mLegends(i).mLeg.Back
                                Else
                                    mBack = Puce.mPuce.Back
                                End If
                                Exit For
                            End If
                        Next
                    Else
                        '30/08/2011: Delete type puces comme vignettes
                        If IsUnique Then
                            mBack = Puce.mPuce.Back
                        Else
                            ' A missing value with a non-symbol first legend gets the background
                            ' reserved for missing values.
                            mBack = Intervals.BackManquant
                        End If
                    End If
                ElseIf ValueType = Fonctions.TypeValeur.Categorielle Then
                    Dim IsUnique As Boolean = False
                    ' Unlike the numeric branch, this loop has no Exit For, so when several
                    ' intervals carry Ob's category the last matching one sets the background;
                    ' empty and "," categories are skipped.
                    For i As Integer = 0 To Intervals.Count - 1
                        If Intervals(i).Categorie <> "" And Intervals(i).Categorie <> "," Then
                            If Intervals(i).Categorie = Ob.Categorie Then
                                If Not Intervals.mLegends(i).IsSymbole Then
                                    mBack = Intervals.mLegends(i).mLeg.Back
                                Else
                                    ' IsUnique is set only when a matching category is a symbol,
                                    ' and it matters only in the missing-value test below.
                                    IsUnique = True : mBack = Puce.mPuce.Back
                                End If
                            End If
                        End If
                    Next
                    If Ob.IsMissing Then
                        '30/08/2011: Delete type puces comme vignettes
                        If IsUnique Then
                            mBack = Puce.mPuce.Back
                        Else
                            mBack = Intervals.BackManquant
                        End If
                    End If
                End If
            End If
            ' A background of Nothing counts as changed, so callers redraw rather than compare
            ' against nothing.
            If mBack Is Nothing OrElse Not Ob.Puce.mPuce.Back.Egale(CType(mBack, IClipBoardable)) Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Back, BackInterieur and Bord read and write the layer bullet's background directly;
        ''' setting one of them changes the template that ChangeProprietesItemsPuces later copies to
        ''' the items.
        ''' </summary>
        Public Overrides Property Back() As MyBackground
            Get
                Return Puce.mPuce.Back
            End Get
            Set(ByVal value As MyBackground)
                Puce.mPuce.Back = value
            End Set
        End Property
        Public Overrides Property BackInterieur() As MyInterieur
            Get
                Return Puce.mPuce.Back.Interieur
            End Get
            Set(ByVal value As MyInterieur)
                Puce.mPuce.Back.Interieur = value
            End Set
        End Property
        Public Overrides Property Bord() As MyBord
            Get
                Return Puce.mPuce.Back.Bord
            End Get
            Set(ByVal value As MyBord)
                Puce.mPuce.Back.Bord = value
            End Set
        End Property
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
        ''' Goes through the parent map: it reads Nothing and ignores writes while no map is set.
        ''' </summary>
        Public Overrides Property CarteControl() As CartesControl
            Get
                If Not oC Is Nothing Then Return oC.CarteControl
                Return Nothing
            End Get
            Set(ByVal value As CartesControl)
                If Not oC Is Nothing Then oC.CarteControl = value
            End Set
        End Property
        ''' <summary>
        ''' Returns Nothing when no item is found at Index; otherwise returns the item's own
        ''' position.
        ''' </summary>
        Public Overrides Function GetPosition(ByVal Index As Integer) As Parseur.GeoProjections.MyTriPoint
            Dim V As MyVille
            V = Me(Index)
            If Not (V Is Nothing) Then
                Return V.GetPosition
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Reports the parent map's bounds, or Nothing when the layer has no map.
        ''' </summary>
        Public Overrides Property CarteBounds() As Parseur.GeoProjections.MyRectangleF
            Get
                If Not Me.Carte Is Nothing Then
                    Return Me.Carte.Bounds
                End If
                Return Nothing
            End Get
            Set(ByVal value As Parseur.GeoProjections.MyRectangleF)

            End Set
        End Property
        Public Overrides ReadOnly Property TypeParent() As Fonctions.TypeDeParent
            Get
                Return Fonctions.TypeDeParent.Point
            End Get
        End Property
        ''' <summary>
        ''' Must run before drawing, because it attaches the legends, every listed item, each item's
        ''' bullet and the diagrams to the map, and re-points objects held by the quad index at this
        ''' layer as well.
        ''' </summary>
        Public Overrides Sub SetParentCarte(ByVal Cs As Base.MyCartes)
            oC = Cs
            Intervals.mLegends.SetParent(Cs, Me)
            Dim C As MyVille
            For Each C In Me
                C.Parent = Me
                C.Puce.oC = Cs
            Next
            Graphs.SetParentCarte(Me)
            If Not (Me.TreeQuadIndex Is Nothing) Then
                For Each C In Me.TreeQuadIndex.GetAllObjects
                    C.Parent = Me
                Next
            End If
        End Sub
        ''' <summary>
        ''' Gives the item R the layer bullet through Puce.Clone; R must actually be a MyVille or
        ''' the cast fails.
        ''' </summary>
        Public Overrides Sub SetProprietesTo(ByRef R As MyCoucheItemFactory)
            CType(R, MyVille).Puce = Puce.Clone
        End Sub
        ''' <summary>
        ''' Takes R's bullet as the layer template and then lets ChangeProprietesItems spread it
        ''' over the items.
        ''' </summary>
        Public Sub GetProprietesFromVille(ByRef R As MyVille)
            Puce = R.Puce.Clone
            ChangeProprietesItems()
        End Sub
        ''' <summary>
        ''' Copies display settings back from the working layer that the property dialog edited.
        ''' Analyses built on classes (discretisation, alone or with proportional symbols) are
        ''' rebuilt so that their legends match the copied settings.
        ''' </summary>
        Public Sub GetProprietesFromVilles(ByRef R As MyVilles)
            Puce = R.Puce.Clone
            LabelCouche = R.LabelCouche
            NomCouche = R.NomCouche
            Opacite = R.Opacite
            TypeAnalyse = R.TypeAnalyse
            Me.MaxWidthObjects = R.MaxWidthObjects
            Me.MinWidthObjects = R.MinWidthObjects
            mZoomLimiteInf = R.mZoomLimiteInf
            mZoomLimiteSup = R.mZoomLimiteSup
            ChangeProprietesItems()
            If TypeAnalyse = TypeAnalyseEnum.Discret_et_Proportionnelle Or TypeAnalyse = TypeAnalyseEnum.Discretisation Then
                RecreerAnalyse()
            End If
        End Sub
        Public Sub ChangeProprietesItemsPuces()
            For i As Integer = 0 To Me.Count - 1
                Me(i).Puce.GetProprietesFromPuce(Me.Puce)
            Next
        End Sub
        ''' <summary>
        ''' The dialog edits DC.mVilles, and its settings reach this layer only when the user
        ''' confirms with OK. The function returns False when no map is set, when the layer is
        ''' empty, or when the dialog is cancelled.
        ''' </summary>
        Public Overrides Function SetProprietes() As Boolean
            If Not (oC Is Nothing) Then
                If Count > 0 Then
                    Dim DC As New DessinVillesProprietes(oC, Me)
                    If DC.ShowDialog = DialogResult.OK Then
                        GetProprietesFromVilles(DC.mVilles)
                        DC.Close()
                        Return True
                    Else
                        DC.Close()
                        Return False
                    End If
                Else : Return False
                End If
            Else : Return False
            End If
        End Function
        ''' <summary>
        ''' Fills placeholders in St from the first row of the attribute table: "&amp;name" becomes
        ''' the variable's value and "&amp;label_name" its label. Names are lowercased and
        ''' String.Replace is case-sensitive, so placeholders must be lowercase. Example: a numeric
        ''' variable Pop whose value prints as "1234,5" turns "Pop: &amp;pop" into "Pop: 1234.5".
        ''' </summary>
        Public Overloads Function GetTexte(ByVal St As String) As String
            If St Is Nothing Then Return St
            Dim mStNom As String = St
            If Not (Me.TableSELRAZO Is Nothing) AndAlso Me.TableSELRAZO.N >= 1 AndAlso Not (Me.Variables Is Nothing) Then
                Dim TabPrem() As String = Me.TableSELRAZO.RecupLigneTexte(1)
                Dim mVars As Base.Variables.MyVariables
                ' Variables are taken in the order returned by TriVariablesLongueur and are filled
                ' with the values of table row 1.
                mVars = Me.Variables.TriVariablesLongueur
                mVars.SetValues(TabPrem, Me.TableSELRAZO.mVariables)
                For j As Integer = 0 To mVars.Count - 1
                    If mStNom = Nothing Then Return Nothing
                    Dim mV As Base.Variables.MyVariable = mVars(j)
                    If Parseur.MyVariable.IsTypeNumeric(mV.mType) Then
                        ' A numeric variable without a value removes its placeholder, and decimal
                        ' commas are written as points.
                        If mV.Valeur <> Nothing Then
                            mStNom = mStNom.Replace("&" & mV.Nom.ToLower, mV.Valeur.ToString.Replace(",", "."))
                        Else
                            mStNom = mStNom.Replace("&" & mV.Nom.ToLower, "")
                            If mStNom = Nothing Then Return Nothing
                        End If
                        mStNom = mStNom.Replace("&label_" & mV.Nom.ToLower, mV.Label)

                    Else
                        mStNom = mStNom.Replace("&" & mV.Nom.ToLower, mV.Valeur)
                        If mStNom = Nothing Then Return Nothing
                        mStNom = mStNom.Replace("&label_" & mV.Nom.ToLower, mV.Label)
                    End If
                Next
            End If
            ' "&id" is always replaced by "0" here, whatever the rows hold.
            mStNom = mStNom.Replace("&id", "0")
            mStNom = Fonctions.RemplaceFormat(mStNom)
            Return mStNom
        End Function

        ''' <summary>
        ''' Rebuilds the whole quad index from every item. The first constructor argument is
        ''' (100,100) when the map's projection is east/north or longitude/latitude and (1,1)
        ''' otherwise; the same choice is repeated in the other index builders.
        ''' </summary>
        Public Overrides Sub ReBuildSpatialIndex()
            Dim P As New MyTriPoint(1, 1)
            If Not oC Is Nothing AndAlso Not (oC.Projection Is Nothing) AndAlso _
                 (oC.Projection.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES) Then
                P = New MyTriPoint(100, 100)
            End If
            TreeQuadIndex = New MyQuadTripointIndex(Of IQuadObject)(P, 0, True)
            For i As Integer = 0 To Me.Count - 1
                TreeQuadIndex.Insert(Me(i))
            Next
        End Sub
        ''' <summary>
        ''' In this layer the "async" load just calls the full synchronous rebuild.
        ''' </summary>
        Public Overrides Sub LoadAsyncSpatialIndex()
            ReBuildSpatialIndex()
        End Sub
        ''' <summary>
        ''' Builds into a temporary index and swaps it in only after every item has been inserted,
        ''' so readers keep the previous index until then. The MSH file is opened only when it was
        ''' not already open, and only then closed again.
        ''' </summary>
        Public Sub ReBuildSpatialIndexAsync()
            Dim P As New MyTriPoint(1, 1)
            If Not oC Is Nothing AndAlso Not (oC.Projection Is Nothing) AndAlso _
                (oC.Projection.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES) Then
                P = New MyTriPoint(100, 100)
            End If
            Me.IsTreeQuadLoading = True
            Dim TreeQuadIndexTempo As New MyQuadTripointIndex(Of IQuadObject)(P, 0, True)
            Dim IsOpened As Boolean = Me.IsOpenPTS
            If Not IsOpened Then OpenPTS()
            For i As Integer = 0 To Me.Count - 1
                Try
                    TreeQuadIndexTempo.Insert(Me(i))
                Catch ex As Exception
                    Me.IsTreeQuadLoading = False
                    Exit Sub
                End Try
            Next
            If Not IsOpened Then Me.ClosePTS()
            Me.IsTreeQuadLoading = False
            Me.TreeQuadIndex = TreeQuadIndexTempo
        End Sub
        ''' <summary>
        ''' With no index yet, it starts a full build unless one is already loading; IsAsync = True
        ''' calls LoadAsyncSpatialIndex and False calls ReBuildSpatialIndexAsync. With an existing
        ''' index, it replaces that index with one holding only the objects found inside
        ''' VisibleReelBounds, so points outside that area drop out of the index until a full
        ''' rebuild.
        ''' </summary>
        Public Overrides Sub ReBuildSpatialIndex(ByVal Cs As Base.Divers.ICarte, ByVal VisibleReelBounds As Parseur.GeoProjections.MyRectangleF, ByVal IsAsync As Boolean)
            Me.SetParentCarte(Cs)
            If TreeQuadIndex Is Nothing Then
                If Not IsTreeQuadLoading Then
                    If IsAsync Then
                        Me.LoadAsyncSpatialIndex()
                    Else
                        Me.ReBuildSpatialIndexAsync()
                    End If
                End If
            Else
                Dim P As New MyTriPoint(1, 1)
                If Not oC Is Nothing AndAlso Not (oC.Projection Is Nothing) AndAlso _
                    (oC.Projection.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES) Then
                    P = New MyTriPoint(100, 100)
                End If
                Dim TreeQuadIndexTempo As New MyQuadTripointIndex(Of IQuadObject)(P, 0, True)
                Dim mList As List(Of IQuadObject) = Me.TreeQuadIndex.Query(VisibleReelBounds)
                ' Opens the MSH file before the queried items are inserted again; this branch does
                ' not close it.
                OpenPTS()
                For i As Integer = 0 To mList.Count - 1
                    Dim V As MyVille = mList(i)
                    V.Parent = Me
                    TreeQuadIndexTempo.Insert(V)
                Next
                Me.TreeQuadIndex = TreeQuadIndexTempo
            End If
        End Sub
        ''' <summary>
        ''' Shares the index object of the same-named points layer in Cs, so both layers then use
        ''' one index instance; the call does nothing when no such layer is found.
        ''' </summary>
        Public Overrides Sub GetTreeQuadIndex(ByVal Cs As Base.MyCartes)
            Dim mVils As MyVilles = Cs.mListeCouches.Item(Me.NomCouche)
            If Not mVils Is Nothing Then
                TreeQuadIndex = mVils.TreeQuadIndex
            End If
        End Sub
        Public Overrides Sub OrienteClockWise()
        End Sub
        ''' <summary>
        ''' Lists the names of every bitmap layer that this points layer may own, followed by the
        ''' IDs of its labels. The diagram legend names get the "LEGENDES DU " prefix here, which
        ''' keeps them apart from the base layer name that GetCalqueLegendeDiagramme shares.
        ''' </summary>
        Public Overrides Function GetListeCalques() As MyStringArray
            Dim mSA As New MyStringArray
            Dim nom As String = Me.NomCouche.ToUpper
            mSA.Add(GetCalquesBase())
            mSA.Add("ICONES DES POINTS".ToUpper & " " & nom)
            mSA.Add("RAPPORT STAT DES POINTS " & nom)
            mSA.Add(GetCalqueDiagrammes())
            mSA.Add(GetCalqueLegendeAnalyse())
            mSA.Add(GetCalqueLegendeAnalyseHisto())
            mSA.Add("LEGENDES DU " & GetCalqueLegendeDiagramme())
            mSA.Add("LEGENDES DU " & GetCalqueLegendeDiagrammeGraph())
            For Each mi As DictionaryEntry In oC.mEtiquettes
                Dim mEt As MyEtiquette = mi.Value
                ' Fused labels are left out. Labels whose parent is a point layer with this name
                ' are re-attached to this instance, so that labels from a reloaded or cloned layer
                ' are listed too.
                If Not oC.mEtiquettes.IsFusionned(mEt.ID) Then
                    If TypeOf mEt Is MyEtiquette AndAlso mEt.ParentObjet.NomCouche = Me.NomCouche And _
                    mEt.ParentObjet.TypeParent = Fonctions.TypeDeParent.Point Then
                        mEt.ParentObjet = Me
                    End If
                    Dim p As Base.Divers.IEtiquettable = mEt.ParentObjet
                    If p Is Me Then
                        mSA.Add(mEt.ID)
                    End If
                End If
            Next
            Return mSA
        End Function
        ''' <summary>
        ''' Union of the items' map bounds; items with zero width or height are skipped. The result
        ''' is Nothing when there is no map or when no item qualifies.
        ''' </summary>
        Public Overrides Function GetCarteBounds() As Parseur.GeoProjections.MyRectangleF
            Dim M As MyVille
            Dim R As Parseur.GeoProjections.MyRectangleF
            Dim Res As Parseur.GeoProjections.MyRectangleF
            If Not Me.oC Is Nothing Then
                For Each M In Me
                    R = M.GetCarteBounds
                    If R.Width <> 0 And R.Height <> 0 Then
                        If Res Is Nothing Then
                            Res = R
                        Else : Res.Union(R)
                        End If
                    End If
                Next
            End If
            Return Res

        End Function
        ''' <summary>
        ''' Same union as GetCarteBounds but built from the items' real-coordinate Bounds, with the
        ''' same rule of skipping items of zero size and returning Nothing.
        ''' </summary>
        Public Overrides Function GetReelBounds() As Parseur.GeoProjections.MyRectangleF
            Dim M As MyVille
            Dim R As Parseur.GeoProjections.MyRectangleF
            Dim Res As Parseur.GeoProjections.MyRectangleF
            If Not Me.oC Is Nothing Then
                For Each M In Me
                    R = M.Bounds
                    If R.Width <> 0 And R.Height <> 0 Then
                        If Res Is Nothing Then
                            Res = R
                        Else : Res.Union(R)
                        End If
                    End If
                Next
            End If
            Return Res

        End Function
        ''' <summary>
        ''' Applies the limits from the zoom dialog only when it is closed with OK; the values are
        ''' percentages compared in IsDrawableZoom.
        ''' </summary>
        Public Overrides Function SetZoomProprietes() As Boolean
            Dim C As New Formes.Proprietes.ZoomProprietes(Me)
            If C.ShowDialog = DialogResult.OK Then
                Me.ZoomLimiteSup = C.ZoomSup.Value
                Me.ZoomLimiteInf = C.ZoomInf.Value
                Return True
            Else : Return False

            End If
        End Function

        Public Overrides Property ZoomLimiteSup() As Double
            Get
                Return mZoomLimiteSup
            End Get
            Set(ByVal value As Double)
                mZoomLimiteSup = value
            End Set
        End Property
        Public Overrides Property ZoomLimiteInf() As Double
            Get
                Return mZoomLimiteInf
            End Get
            Set(ByVal value As Double)
                mZoomLimiteInf = value
            End Set
        End Property

        ''' <summary>
        ''' Does nothing unless MyTelechargement reports a connection. Otherwise every item gets its
        ''' altitude, the layer is flagged 3D and is saved back into its own MSH source file.
        ''' </summary>
        Public Sub SetAltitude()
            If MyTelechargement.IsConnected Then
                OpenPTS()
                For Each V As MyVille In Me
                    V.SetAltitude()
                Next
                mIs3D = True
                SauverMSH(FichierSourceMSH)
            End If
        End Sub
        ''' <summary>
        ''' Creates the MSH reader on first use and reads the source file's information into it;
        ''' when the source file does not exist, the call does nothing.
        ''' </summary>
        Public Overrides Sub OpenPTS()
            If IO.File.Exists(FichierSourceMSH) Then
                If MSH Is Nothing Then MSH = New MyMSH
                MSH.GetFileInfoAlaVolee(FichierSourceMSH, Projection)
            End If
        End Sub
        ''' <summary>
        ''' Disposes the reader and sets it back to Nothing, so that the next OpenPTS builds a new
        ''' one.
        ''' </summary>
        Public Overrides Sub ClosePTS()
            If IO.File.Exists(FichierSourceMSH) Then
                If Not MSH Is Nothing Then MSH.Dispose() : MSH = Nothing
            End If
        End Sub
        ''' <summary>
        ''' Points have no paths, so opening and closing paths do nothing here.
        ''' </summary>
        Public Overrides Sub OpenPaths()
            Exit Sub
        End Sub
        Public Overrides Sub ClosePaths()
            Exit Sub
        End Sub
        ''' <summary>
        ''' A holds indices into this layer. Positions are added without updating the bounds each
        ''' time, and the bounds are computed once at the end.
        ''' </summary>
        Public Function GetBoundsSelection(ByVal A As MyRowIDArray) As Parseur.GeoProjections.MyRectangleF
            Dim mPointsArray As New MyTriPointArray
            For i As Integer = 0 To A.Count - 1
                Dim mV As MyVille = Me(A(i))
                mPointsArray.AddSansBounds(mV.GetPosition)
            Next
            mPointsArray.CalculBounds()
            Return mPointsArray.Bounds
        End Function
        ''' <summary>
        ''' First narrows the candidates with the union of all rectangles (through the quad index
        ''' when there is one, otherwise all items), then keeps each item whose position lies in at
        ''' least one rectangle. Exit For stops a row from being added twice. An empty RFList
        ''' returns an empty array.
        ''' </summary>
        Public Overrides Function SelectRegion(ByVal RFList As List(Of MyRectangleF), ByVal Inter As Fonctions.TypeIntersection) As MyRowIDArray
            Dim TA As New MyRowIDArray
            Dim mList As List(Of IQuadObject)
            Dim R As New MyRectangleF
            If RFList.Count > 0 Then R = CType(RFList(0).Clone, MyRectangleF)
            For i As Integer = 1 To RFList.Count - 1
                R.Union(RFList(i))
            Next
            If Not (Me.TreeQuadIndex Is Nothing) Then
                mList = Me.TreeQuadIndex.Query(R)
            Else
                mList = New List(Of IQuadObject)
                For i As Integer = 0 To Me.Count - 1
                    mList.Add(Me(i))
                Next
            End If
            For i As Integer = 0 To mList.Count - 1
                Dim mV As MyVille = mList(i)
                Dim P As MyTriPoint = mV.GetPosition
                For j As Integer = 0 To RFList.Count - 1
                    If RFList(j).Contains(P) Then
                        TA.Add(mList(i).Row)
                        Exit For
                    End If
                Next
            Next
            Return TA
        End Function
        ''' <summary>
        ''' Asks the routing service for a road route between each pair of consecutive points, so N
        ''' points give N-1 legs. Distances, times and route geometry go into lists on CarteControl,
        ''' and the origin and destination identifiers are always rebuilt.
        ''' </summary>
        Public Function CreerRoutesFromPoints(ByVal IsRecalcul As Boolean) As Boolean
            If Déclarations.CONFIG.CARTE.HereApiID = "" Or Déclarations.CONFIG.CARTE.HereApiCode = "" Then
                LANGMESSAGES.GetAvertissement("Vous devez demander vos App ID et App Code auprès de Here Maps")
                Return False
            End If
            If Me.oC.Projection Is Nothing Then
                LANGMESSAGES.GetAvertissement("Aucune projection n'est associée à la carte, vous ne pouvez pas faire de calcul de coordonnées")
                Return False
            End If
            ' Routing is refused above 1000 points.
            If Me.Count > 1000 Then
                LANGMESSAGES.GetAvertissement("Le calcul de routes est limité à 1000 points maximum, votre couche de points comporte " & Count.ToString & " points")
                Return False
            End If
            ' Positions are converted from the map projection into mProjWGS84, which is looked up
            ' by ID 1019 and set to longitude/latitude coordinates.
            Dim mProjWGS84 As IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1019)
            mProjWGS84.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            ' Cached legs are reused only when IsRecalcul is False and the cache already holds
            ' exactly Count-1 routes; in any other case the caches are cleared and every leg is
            ' requested again.
            If IsRecalcul Or Not Me.oC.CarteControl.mSelPointsCheminLonLat.Count = Me.Count - 1 Then
                Me.oC.CarteControl.mSelPointsCheminLonLat.Clear()
                Me.oC.CarteControl.mListeDistance.Clear()
                Me.oC.CarteControl.mListeTemps.Clear()
                IsRecalcul = True
            End If
            Me.oC.CarteControl.mListeNoeudOri.Clear()
            Me.oC.CarteControl.mListeNoeudDest.Clear()
            For i As Integer = 1 To Me.Count - 1
                Dim V0 As MyVille = Me(i - 1)
                Dim V1 As MyVille = Me(i)
                Me.oC.CarteControl.mListeNoeudOri.Add(V0.Identifiant)
                Me.oC.CarteControl.mListeNoeudDest.Add(V1.Identifiant)
                If IsRecalcul Then
                    Dim mC0 As MyTriPoint = V0.GetPosition.GetTransfromProjection(oC.Projection, mProjWGS84)
                    Dim p1 As MyTriPoint = V1.GetPosition.GetTransfromProjection(oC.Projection, mProjWGS84)
                    Dim mRouter As MyNetRouteFactory = MyNetRouteFactory.GetInstance(MyNetRouteFactory.TypeGeocodeAPI.HERE)
                    ' Each end of the leg is passed as Y, then X.
                    mRouter.ChercheRoute(mC0.Y, mC0.X, p1.Y, p1.X)
                    If mRouter.IsOK Then
                        Dim mF As Single = 0
                        ' A value that does not parse leaves 0. Length is divided by 1000: "12500"
                        ' becomes 12.5.
                        Integer.TryParse(mRouter.Length, mF)
                        mF /= 1000
                        Dim mT As Integer = 0
                        Integer.TryParse(mRouter.Time, mT)
                        ' mT is an Integer, so Time/60 is rounded to even: 90 gives 1.5 and
                        ' becomes 2, while 150 gives 2.5 and also becomes 2.
                        mT /= 60
                        Me.oC.CarteControl.mListeDistance.Add(mF)
                        Me.oC.CarteControl.mListeTemps.Add(mT)
                        Me.oC.CarteControl.mSelPointsCheminLonLat.Add(mRouter.Route)
                    Else
                        ' The first failed leg ends the method with False, and the legs already
                        ' computed stay in the lists.
                        Return False
                    End If
                End If
            Next
            Return True
        End Function
        ''' <summary>
        ''' Makes one straight two-point network for every unordered pair of points, numbered from
        ''' 1: four points give 4*3/2 = 6 networks, with IDs 1 to 6. Each network stores both
        ''' identifiers and the direct distance.
        ''' </summary>
        Public Function CreerReseauxFromPoints() As MyReseaux
            'On créée des réseaux entre tous les points
            Dim mReseaux As New MyReseaux
            mReseaux.SetParentCarte(Me.oC)
            Dim IdAuto As Integer = 1
            For i As Integer = 0 To Me.Count - 2
                Dim V0 As MyVille = Me(i)
                For j As Integer = i + 1 To Me.Count - 1
                    Dim V1 As MyVille = Me(j)
                    Dim mRes As New MyReseau
                    mRes.Identifiant = IdAuto.ToString
                    mRes.mNoeudOri = V0.Identifiant
                    mRes.mNoeudDest = V1.Identifiant
                    Dim mOP As New MyTriPointArray
                    mOP.Add(V0.Coord.Clone)
                    mOP.Add(V1.Coord.Clone)
                    mRes.DistanceOriDest = Base.MyIntersection.Distance(mOP(0), mOP(1))
                    Dim mPt As New Base.MyPoint
                    mPt.mOp = mOP
                    mRes.mPts.Add(mPt)
                    mReseaux.Add(mRes)
                    IdAuto += 1
                Next
            Next
            Return mReseaux
        End Function
        ''' <summary>
        ''' Opens the MSH file and collects one clone per distinct coordinate, as judged by
        ''' MyTriPointArray.Contains. The file is left open.
        ''' </summary>
        Public Function GetPoints() As MyTriPointArray
            Dim CoordArray As New MyTriPointArray
            Me.OpenPTS()
            For Each V As MyVille In Me
                If Not CoordArray.Contains(V.Coord) Then CoordArray.Add(V.Coord.Clone)
            Next
            Return CoordArray
        End Function
        ''' <summary>
        ''' Converts every item's real coordinates into the map's screen box, in item order and
        ''' without removing duplicates.
        ''' </summary>
        Public Function GetScreenPoints(ByVal oC As Base.MyCartes) As MyTriPointArray
            Dim CoordArray As New MyTriPointArray
            Me.OpenPTS()
            For Each V As MyVille In Me
                Dim mP As PointF = oC.GetPTPBoxFromReelCoordonnees(V.Coord)
                Dim mc As New MyTriPoint(mP)
                CoordArray.AddSansBounds(mc)
            Next
            Return CoordArray
        End Function

        ''' <summary>
        ''' Writes the attribute table again in the current item order, into a temporary file that
        ''' is then copied over Path. Each item's IndexPostionDansFichier becomes its new row number
        ''' (i+1). When there is no table or its file is missing, the function returns False and
        ''' callers copy the old file instead.
        ''' </summary>
        Public Overrides Function RecreerTableSELRAZO(ByVal Path As String) As Boolean
            If Not TableSELRAZO Is Nothing AndAlso IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                Dim Temp As String = GetFreeFile("TEMP", "_TempPoints", "selrazo")
                Dim TempBase As New MyTable
                TempBase.NouveauFichier = Temp
                Dim Var As Parseur.MyVariables = TableSELRAZO.VariablesAttributs
                ' The identifier column is widened to fit the longest identifier, so new
                ' identifiers are not cut short.
                If IDIndex > -1 Then
                    Dim mLen As Integer = Var(IDIndex).Longueur
                    For i As Integer = 0 To Count - 1
                        Dim mV As MyVille = Me(i)
                        If mV.Identifiant.Length > mLen Then mLen = mV.Identifiant.Length
                    Next
                    Var(IDIndex).Longueur = mLen
                End If
                TempBase.InitTab(Var)
                For i As Integer = 0 To Me.Count - 1
                    Dim V As MyVille = Me(i)
                    Dim mS() As String
                    ' A drawn item takes row 1 as its template with its own identifier written in,
                    ' and its drawn flag is cleared. Other items keep their own row when their
                    ' stored position lies in 1..N, and fall back to row 1 otherwise.
                    If V.IsDessine Then
                        mS = TableSELRAZO.RecupLigneTexte(1)
                        If IDIndex > -1 Then mS(IDIndex) = V.Identifiant
                        V.IsDessine = False
                    ElseIf V.IndexPostionDansFichier <= TableSELRAZO.N And V.IndexPostionDansFichier > 0 Then
                        mS = TableSELRAZO.RecupLigneTexte(V.IndexPostionDansFichier)
                    Else : mS = TableSELRAZO.RecupLigneTexte(1)
                    End If
                    V.IndexPostionDansFichier = i + 1
                    If IDIndex > -1 Then mS(IDIndex) = V.Identifiant
                    Var.SetValues(mS)
                    TempBase.RempliTab(Var, True)
                Next
                TempBase.RempliFin()
                ' The source table is closed before the copy, because Path may be the table's own
                ' file.
                Me.TableSELRAZO.CloseTable()
                IO.File.Copy(Temp, Path, True)
                IO.File.Delete(Temp)
                Return True
            End If
        End Function
        ''' <summary>
        ''' Whenever all points are drawn or there is no existing table file, positions are
        ''' renumbered 1..Count and the layer is saved with True. Otherwise the table file is
        ''' rewritten or copied to Name.selrazo and the save uses False. SauverMSH follows the same
        ''' branches and the two must be kept in step.
        ''' </summary>
        Public Overrides Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As Base.MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean)
            Dim MSHC As New Selrazo.Windows.Forms.Librairies.SaveFile
            MSHC.NomFichier = NomGR
            MSHC.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
            MSHC.IsValideNameCouche = True
            MSHC.Titre = "Sauvegarde des points"
            MSHC.IsFreeName = True
            If MSHC.ShowDialog = DialogResult.OK Then
                Dim Name As String = MSHC.FileNameWithoutExtension
                Dim tm As New MyMIGtoMSH
                Try
                    ' The rows are renumbered 1..Count, and True is passed to Save, whenever no
                    ' existing table file can supply the attributes; otherwise the .selrazo file
                    ' is copied or rebuilt, and False is passed.
                    If IsDessine() Then
                        If IsAllDessine() Then
                            For i As Integer = 0 To Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            tm.Save(Name, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True)
                        Else
                            If Not Me.TableSELRAZO Is Nothing Then
                                If Not IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                                    For i As Integer = 0 To Count - 1
                                        Me(i).IndexPostionDansFichier = i + 1
                                    Next
                                    tm.Save(Name, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True)
                                Else
                                    If Not RecreerTableSELRAZO(Name & ".selrazo") Then IO.File.Copy(TableSELRAZO.Fichier, Name & ".selrazo", True)
                                    tm.Save(Name, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, False)
                                End If
                            Else
                                For i As Integer = 0 To Count - 1
                                    Me(i).IndexPostionDansFichier = i + 1
                                Next
                                tm.Save(Name, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True)
                            End If
                        End If
                    Else
                        If Not TableSELRAZO Is Nothing Then
                            If Not IO.File.Exists(TableSELRAZO.Fichier) Then
                                For i As Integer = 0 To Count - 1
                                    Me(i).IndexPostionDansFichier = i + 1
                                Next
                                tm.Save(Name, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True)
                            Else
                                ' The table is copied only when it is not already the target file,
                                ' because copying a file onto itself would fail.
                                If TableSELRAZO.Fichier.ToLower <> Name.ToLower & ".selrazo" Then IO.File.Copy(TableSELRAZO.Fichier, Name & ".selrazo", True)
                                tm.Save(Name, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, False)
                            End If
                        Else
                            For i As Integer = 0 To Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            tm.Save(Name, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True)
                        End If
                    End If
                    ' After a save that produced a table, the layer points to the new .selrazo
                    ' file, and when IsReInitialise is True the data panel is rebound to this
                    ' points group.
                    If IO.File.Exists(Name & ".selrazo") Then
                        SetDessine(False)
                        PathTableSELRAZO = Name & ".selrazo"
                        TableSELRAZO = New MyTable
                        TableSELRAZO.Fichier = Name & ".selrazo"
                        If IsReInitialise Then
                            ParentCarte.CarteControl.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Point.ToString
                            ParentCarte.CarteControl.mPanelDC.NomGroupe.Text = NomGR
                            ParentCarte.CarteControl.DataBind(False)
                        End If
                    End If
                    ' The MSH source moves to the new file only when that file exists; any
                    ' exception in the save is shown as a warning and not raised.
                    If IO.File.Exists(MSHC.FileName) Then FichierSourceMSH = MSHC.FileName
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(ex.Message)
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Saves the layer beside Path without a dialog, choosing between the same branches as
        ''' SaveAs. Path must contain a dot, because the extension is cut off at the last one before
        ''' the Try block; it does nothing when no map is set.
        ''' </summary>
        Public Overrides Sub SauverMSH(ByVal Path As String)
            If oC Is Nothing Then Exit Sub
            Dim Name As String = Path.Substring(0, Path.LastIndexOf("."))
            Dim mt As New MyMIGtoMSH
            Try
                If Me.IsDessine Then
                    If IsAllDessine() Then
                        For i As Integer = 0 To Count - 1
                            Me(i).IndexPostionDansFichier = i + 1
                        Next
                        mt.Save(Name, Me, oC.Projection, oC.OrigineBounds, True)
                    Else
                        If Not Me.TableSELRAZO Is Nothing Then
                            If Not IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                                For i As Integer = 0 To Count - 1
                                    Me(i).IndexPostionDansFichier = i + 1
                                Next
                                mt.Save(Name, Me, oC.Projection, oC.OrigineBounds, True)
                            Else
                                If Not RecreerTableSELRAZO(Name & ".selrazo") Then IO.File.Copy(TableSELRAZO.Fichier, Name & ".selrazo", True)
                                mt.Save(Name, Me, oC.Projection, oC.OrigineBounds, False)
                            End If
                        Else
                            For i As Integer = 0 To Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            mt.Save(Name, Me, oC.Projection, oC.OrigineBounds, True)
                        End If
                    End If
                Else
                    If Not TableSELRAZO Is Nothing Then
                        If Not IO.File.Exists(TableSELRAZO.Fichier) Then
                            For i As Integer = 0 To Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            mt.Save(Name, Me, oC.Projection, oC.OrigineBounds, True)
                        Else
                            If TableSELRAZO.Fichier.ToLower <> Name.ToLower & ".selrazo" Then IO.File.Copy(TableSELRAZO.Fichier, Name & ".selrazo", True)
                            mt.Save(Name, Me, oC.Projection, oC.OrigineBounds, False)
                        End If
                    Else
                        For i As Integer = 0 To Count - 1
                            Me(i).IndexPostionDansFichier = i + 1
                        Next
                        mt.Save(Name, Me, oC.Projection, oC.OrigineBounds, True)
                    End If
                End If
                If IO.File.Exists(Name & ".selrazo") Then
                    SetDessine(False)
                    ' An existing MSH source is kept; the new .msh becomes the source only when
                    ' the current one is missing.
                    If Not IO.File.Exists(FichierSourceMSH) Then
                        If IO.File.Exists(Name & ".msh") Then
                            FichierSourceMSH = Name & ".msh"
                        End If
                    End If
                    PathTableSELRAZO = Name & ".selrazo"
                    TableSELRAZO = New MyTable
                    TableSELRAZO.Fichier = Name & ".selrazo"
                    ' The table is pointed at the new file and then closed, leaving it for the
                    ' next reader to open.
                    TableSELRAZO.CloseTable()
                End If
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
            End Try

        End Sub
        ''' <summary>
        ''' Exports the selected rows as a separate points layer named Pref. The same item objects
        ''' are moved into the new layer, so their Parent points at it afterwards. The first
        ''' selected item's bullet becomes that layer's template, and each item's attribute row is
        ''' copied across.
        ''' </summary>
        Public Overrides Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As MyRowIDArray)
            If ArrayIndexSelection.Count > 0 AndAlso Not (Me.TableSELRAZO Is Nothing) Then
                Dim NewPath As String = Pref & ".msh"
                Dim mVilles As New Selrazo.Carte.Couches.MyVilles
                mVilles.oC = Me.oC
                mVilles.TableSELRAZO = New Selrazo.Data.MyTable
                mVilles.TableSELRAZO.Fichier = Pref & ".selrazo"
                Dim vrs As Selrazo.Parseur.MyVariables = Me.TableSELRAZO.VariablesAttributs
                mVilles.TableSELRAZO.InitTab(vrs)
                mVilles.FichierSourceMSH = Me.FichierSourceMSH
                mVilles.Projection = Me.Projection
                For j As Integer = 0 To ArrayIndexSelection.Count - 1

                    ' Indices past the table's row count (index + 1 > N) are skipped.
                    If ArrayIndexSelection(j) + 1 <= Me.TableSELRAZO.N Then
                        Dim mV As MyVille = Me(ArrayIndexSelection(j))
                        If Not (mV Is Nothing) Then
                            mV.Parent = mVilles
                            mVilles.Add(mV)
                            If mVilles.Count = 1 Then
                                mVilles.Puce.mPuce.GetProprietesFromPuce(mV.Puce.mPuce)
                            End If
                            Dim TabPrem() As String = Me.TableSELRAZO.RecupLigneTexte(mV.IndexPostionDansFichier)
                            vrs.SetValues(TabPrem)
                            mVilles.TableSELRAZO.RempliTab(vrs, True)
                        End If
                    End If
                Next
                ' Both tables are closed before the new layer is saved, since SauverMSH may read
                ' or replace the .selrazo file.
                mVilles.TableSELRAZO.RempliFin()
                mVilles.TableSELRAZO.CloseTable()
                Me.TableSELRAZO.CloseTable()
                mVilles.SauverMSH(Pref & ".msh")
            End If
        End Sub

        ''' <summary>
        ''' Rotates each item in place.
        ''' </summary>
        Public Sub Rotate(ByVal R As Fonctions.TypeRotation)
            For Each V As MyVille In Me
                V.Rotate(R)
            Next
        End Sub
#Region "Dessin de la couche"
        Public Overrides Sub RedrawIABase()
            RedrawVilles()
        End Sub
        ''' <summary>
        ''' Redessine la couche dans ses différents calques
        ''' </summary>
        ''' <remarks>Utilisé en mode "Déplacement des éléments"</remarks>
        Friend Overrides Sub ReDrawIA(ByVal MovableOnly As Boolean)
            ' Points, labels and diagrams are always redrawn; legends and reports only when
            ' MovableOnly is False, which keeps moves of items light.
            RedrawIABase()
            Me.RedrawEtiquettes()
            Me.RedrawDiagrammes()
            If Not MovableOnly Then
                RedrawLegendeDiagrammes()
                RedrawLegende()
                Me.RedrawRapports()
            End If
        End Sub
        ''' <summary>
        '''  Redessine la couche dans ses différents calques
        ''' </summary>
        ''' <remarks>Utilisé à l'ouverture d'une carte/couche, création d'un projet, recalcul d'analyse</remarks>
        Friend Overrides Sub ReDrawIA()
            ' Redraws everything for a non-empty layer and removes its bitmaps when it is empty.
            ' The shared layer legend is redrawn only when this layer has items and the legend is
            ' on; otherwise that legend's bitmap and docked panel are removed.
            If oC Is Nothing Then Exit Sub
            Me.SetParentCarte(oC)
            oC.mBackGround.Oc = oC
            Dim RedrawLegend As Boolean
            If Count > 0 Then
                RedrawLegend = True
                ReDrawIA(False)
            Else : RemoveCalques()
            End If

            If RedrawLegend And oC.mListeCouches.IsLegend Then
                oC.mListeCouches.RedrawLegende()
            Else
                oC.ListeBMP.Remove("LEGENDE DES COUCHES".ToUpper)
                oC.mDockManager.Remove("LEGENDE DES COUCHES".ToUpper)
            End If
        End Sub
        ''' <summary>
        ''' Paints the bullets tile by tile into the base layer bitmap. The whole view is queried
        ''' once, so that an empty view clears the layer, and each tile then draws only the points
        ''' close enough to touch it.
        ''' </summary>
        Private Sub RedrawVilles()
            'Redessine les points(simples)du calque
            If oC Is Nothing Then Exit Sub
            Dim mBound As MyRectangleF

            Me.SetParentCarte(oC)
            Dim mRegion As Region
            If oC.mListeCouches.IsDrawOnlyIntersect Then mRegion = oC.GetRegion
            Dim nom As String = NomCouche.ToUpper
            Dim NomCalque As String = GetCalquesBase()(0)

            If Count > 0 Then
                If Not oC.ListeBMP.Contains(NomCalque) Then oC.ListeBMP.Add(NomCalque, New MyBMPCalque(True, Me, mOpacite))

                Dim mListeBords As New ArrayList
                Dim MaxBound As New MyRectangleF(0, 0, oC.mWidth, oC.mHeight)
                Dim mBounds As Parseur.GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(MaxBound.ToRectangleF)
                OpenPTS()
                Dim mQuadList As List(Of IQuadObject)

                If Not (TreeQuadIndex Is Nothing) Then
                    mQuadList = TreeQuadIndex.Query(mBounds)
                    ' When the index finds no point in the current view, the layer bitmaps are
                    ' removed and nothing is drawn.
                    If mQuadList.Count = 0 Then RemoveCalques() : Exit Sub
                    For i As Integer = 0 To mQuadList.Count - 1
                        Dim V As MyVille = mQuadList(i)
                        mListeBords.Add(V.Bounds)
                    Next
                Else
                    ' Without an index, every item is a candidate, and mListeBords keeps their
                    ' bounds at the same positions so that the tile test below can pair them by
                    ' index.
                    OpenPTSItems()
                    mQuadList = New List(Of IQuadObject)
                    For i As Integer = 0 To Count - 1
                        Dim V As MyVille = Me(i)
                        mQuadList.Add(V)
                        mListeBords.Add(V.Bounds)
                    Next
                End If
                Dim xb As Integer = 0
                ' xb is half the largest bullet across all items, rounded to an Integer. Each
                ' tile's query box is grown by xb on every side so that bullets centred just
                ' outside a tile still draw their part inside it. Example: a 20x12 bullet gives xb
                ' = 10, and a 500x500 tile at (0,0) is queried as (-10,-10,520,520).
                For i As Integer = 0 To Count - 1
                    Dim V As MyVille = Me(i)
                    If Math.Max(V.Puce.mPuce.Bounds.Width / 2, V.Puce.mPuce.Bounds.Height / 2) > xb Then
                        xb = Math.Max(V.Puce.mPuce.Bounds.Width / 2, V.Puce.mPuce.Bounds.Height / 2)
                    End If
                Next

                oC.onProgressInfoText("Dessin du groupe de points: " & nom)
                Dim NbImages As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For i As Integer = 1 To NbImages
                    oC.onPerformStep()
                    Dim BoundImage As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                    Dim BoundImageB As New Rectangle(BoundImage.X - xb, BoundImage.Y - xb, BoundImage.Width + 2 * xb, BoundImage.Height + 2 * xb)
                    mBound = oC.GetReelBoundsFromPTPBox(BoundImage)
                    Dim mBoundB As Parseur.GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(BoundImageB)
                    Dim mCont As Boolean = False
                    ' Tiles outside the inset rectangle are saved as Nothing and skip drawing.
                    If Not oC.RectangleEncart Is Nothing AndAlso Not BoundImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                        oC.SaveCalque(Nothing, NomCalque, i - 1)
                        mCont = True
                    End If
                    If Not mCont Then
                        'Pour le calque
                        Dim ImCal As New Bitmap(BoundImage.Width, BoundImage.Height)
                        oC.onProgressInfoText("Dessin du groupe de points: " & nom & " " & i.ToString)
                        ImCal.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        ' ModeExport is switched on for the drawing of each tile and off again
                        ' before that tile is saved.
                        Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim GrCal As Graphics = Graphics.FromImage(ImCal)

                        Dim MTX As System.Drawing.Drawing2D.Matrix = oC.GetTransformMatrix
                        ' The tile offset is appended after the map transform, so that the tile's
                        ' top-left pixel lands at (0,0) of the bitmap.
                        MTX.Translate(-BoundImage.X, -BoundImage.Y, Drawing2D.MatrixOrder.Append)
                        GrCal.Transform = MTX
                        GrCal.SetClip(oC.mBackGround.GetRoundedReelRect)
                        GrCal.Clear(Color.Transparent)
                        ' When the zoom is outside the layer limits, the tile is still saved, but
                        ' transparent.
                        If Me.IsDrawableZoom Then
                            If oC.mListeCouches.IsDrawOnlyIntersect Then
                                ' Each tile clips with its own clone of the map region,
                                ' intersected with the rounded background rectangle, so that the
                                ' shared region is not changed.
                                Dim mRegionImage As Region = mRegion.Clone
                                mRegionImage.Intersect(oC.mBackGround.GetRoundedReelRect)
                                GrCal.SetClip(mRegionImage, Drawing2D.CombineMode.Intersect)
                                mRegionImage.Dispose()
                            End If
                            Dim RapL As Single = oC.GetTransformRapportTrait
                            If Not (TreeQuadIndex Is Nothing) Then
                                Dim mQuadList0 As List(Of IQuadObject) = TreeQuadIndex.Query(mBoundB)
                                For j As Integer = 0 To mQuadList0.Count - 1
                                    Dim PV As MyVille = mQuadList0(j)
                                    PV.DrawPuce(GrCal, True)
                                Next
                            Else
                                For j As Integer = 0 To mQuadList.Count - 1
                                    Dim PV As MyVille = mQuadList(j)
                                    If mBoundB.IntersectWith(mListeBords(j)) Then
                                        PV.DrawPuce(GrCal, True)
                                    End If
                                Next
                            End If
                        End If
                        Déclarations.CONFIG.CARTE.ModeExport = False
                        GrCal.Dispose()
                        oC.SaveCalque(ImCal, NomCalque, i - 1)
                        ImCal.Dispose()
                    End If
                Next
                If Not mRegion Is Nothing Then mRegion.Dispose()
            Else : RemoveCalques()
            End If
        End Sub
        ''' <summary>
        ''' Paints item icons into their own tiled layer, using only a translation and no map
        ''' transform. The layer is removed when no item has an icon, and all layer bitmaps are
        ''' removed when the layer is empty.
        ''' </summary>
        Friend Sub RedrawIcones()
            'Redessine les icônes des points du calque

            If oC Is Nothing Then Exit Sub
            Me.SetParentCarte(oC)
            Dim mRegion As Region
            If oC.mListeCouches.IsDrawOnlyIntersect Then mRegion = oC.GetRegion
            Dim nom As String = NomCouche.ToUpper
            If Count > 0 Then
                Dim NomCalque As String = "ICONES DES POINTS" & " " & nom
                If HasIcones() Then
                    If Not oC.ListeBMP.Contains(NomCalque) Then oC.ListeBMP.Add(NomCalque, New MyBMPCalque(True, Nothing))

                    oC.onProgressInfoText("Dessin des icônes du groupe de points: " & nom)
                    Dim NbImages As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                    For i As Integer = 1 To NbImages
                        oC.onPerformStep()
                        Dim BoundImage As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                        Dim mCont As Boolean = False
                        If Not oC.RectangleEncart Is Nothing AndAlso Not BoundImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                            oC.SaveCalque(Nothing, NomCalque, i - 1)
                            mCont = True
                        End If
                        If Not mCont Then
                            Dim ImCal As New Bitmap(BoundImage.Width, BoundImage.Height)
                            oC.onProgressInfoText("Dessin des icônes du groupe de points: " & nom & " " & i.ToString)
                            ImCal.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                            Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim GrCal As Graphics = Graphics.FromImage(ImCal)
                            GrCal.TranslateTransform(-BoundImage.X, -BoundImage.Y)
                            GrCal.Clear(Color.Transparent)
                            If oC.mListeCouches.IsDrawOnlyIntersect Then
                                Dim mRegionImage As Region = mRegion.Clone
                                mRegionImage.Intersect(oC.mBackGround.GetRoundedRectPath)
                                GrCal.SetClip(mRegionImage, Drawing2D.CombineMode.Intersect)
                                mRegionImage.Dispose()
                            End If

                            ' DrawIcones covers every item on each tile and checks the zoom limits
                            ' itself.
                            DrawIcones(GrCal)
                            Déclarations.CONFIG.CARTE.ModeExport = False
                            GrCal.Dispose()
                            oC.SaveCalque(ImCal, NomCalque, i - 1)
                            ImCal.Dispose()
                        End If
                    Next
                    If Not mRegion Is Nothing Then mRegion.Dispose()
                Else : oC.ListeBMP.Remove(NomCalque)
                End If
            Else : RemoveCalques()
            End If
        End Sub
        ''' <summary>
        ''' Returns an empty list when NomCouche is Nothing or "", because a VB comparison with
        ''' Nothing is also true for an empty string.
        ''' </summary>
        Public Overrides Function GetCalquesBase() As List(Of String)
            Dim mS As New List(Of String)
            If NomCouche = Nothing Then Return mS
            mS.Add("GROUPE DE POINTS " & NomCouche.ToUpper)
            Return mS
        End Function
        Public Overrides Function GetCalqueLegendeAnalyse() As String
            Return "ANALYSE DES POINTS " & Me.NomCouche.ToUpper
        End Function
        Public Overrides Function GetCalqueLegendeAnalyseHisto() As String
            Return "ANALYSE DES POINTS HISTO " & Me.NomCouche.ToUpper
        End Function
        Public Overrides Function GetCalqueLegendeDiagramme() As String
            Return "GROUPE DE POINTS " & NomCouche.ToUpper
        End Function
        Public Overrides Function GetCalqueLegendeDiagrammeGraph() As String
            Return "GROUPE DE POINTS GRAPH " & NomCouche.ToUpper
        End Function
        ''' <summary>
        ''' Draws every statistic report onto each tile of the report layer, after attaching the
        ''' reports to the map; with no reports, the layer's bitmap is removed.
        ''' </summary>
        Public Overrides Sub RedrawRapports()
            If oC Is Nothing Then Exit Sub
            Me.SetParentCarte(oC)
            Me.RapportStatistiques.SetParentCarte(oC, Me)
            Dim nom As String = NomCouche.ToUpper
            Dim NomCalque As String = "RAPPORT STAT DES POINTS".ToUpper & " " & nom
            If Me.RapportStatistiques.Count > 0 Then
                If Not oC.ListeBMP.Contains(NomCalque) Then oC.ListeBMP.Add(NomCalque, New MyBMPCalque(False, Nothing))

                oC.onProgressInfoText("Dessin du rapport statistique des points :" & nom)
                Dim NbImages As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For i As Integer = 1 To NbImages
                    oC.onPerformStep()
                    Dim BoundImage As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                    Dim mCont As Boolean = False
                    If Not oC.RectangleEncart Is Nothing AndAlso Not BoundImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                        oC.SaveCalque(Nothing, NomCalque, i - 1)
                        mCont = True
                    End If
                    If Not mCont Then
                        'Pour le calque
                        Dim ImCal As New Bitmap(BoundImage.Width, BoundImage.Height)
                        oC.onProgressInfoText("Dessin du rapport statistique des points :" & nom & " " & i.ToString)
                        ImCal.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim GrCal As Graphics = Graphics.FromImage(ImCal)
                        GrCal.TranslateTransform(-BoundImage.X, -BoundImage.Y)
                        GrCal.Clear(Color.Transparent)
                        Dim mKey As String
                        For Each c As MyRapportStatistique In Me.RapportStatistiques
                            mKey = c.ID.ToUpper
                            If Me.IsDrawableZoom Then
                                c.Draw(GrCal)
                            End If
                        Next
                        Déclarations.CONFIG.CARTE.ModeExport = False
                        GrCal.Dispose()
                        Me.oC.SaveCalque(ImCal, NomCalque, i - 1)
                        ImCal.Dispose()
                    End If
                Next
            Else
                oC.ListeBMP.Remove("RAPPORT STAT DES POINTS".ToUpper & " " & nom)
            End If
        End Sub
        ''' <summary>
        ''' Draws every item's bullet onto g with no tiling and no culling, within the zoom limits.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            If IsDrawableZoom() Then
                For Each V As MyVille In Me
                    V.DrawPuce(g, True)
                Next
            End If
        End Sub
        Public Sub DrawIcones(ByVal g As Graphics)
            If IsDrawableZoom() Then
                For Each V As MyVille In Me
                    V.DrawIcone(g)
                Next
            End If
        End Sub
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF)
        End Sub
        ''' <summary>
        ''' Returns False when no item qualifies, because a Boolean function that falls through
        ''' returns its default value.
        ''' </summary>
        Public Function HasIcones() As Boolean
            For Each V As MyVille In Me
                ' A point counts when its icon is of a type other than Aucune, or when the file
                ' of its icon exists.
                If V.Puce.mPuce.Back.Interieur.mIcone.IsIcone AndAlso ((Not (V.Puce.mPuce.Back.Interieur.mIcone.Icone = Dessin.MyBackIcone.TypeIcone.Aucune)) Or IO.File.Exists(V.Puce.mPuce.Back.Interieur.mIcone.Filename)) Then Return True
            Next
        End Function
#End Region

        ''' <summary>
        ''' Draws when the zoom in percent lies strictly between the limits: a ZoomFactor of 1.5
        ''' gives 150, which passes only when ZoomLimiteInf &lt; 150 &lt; ZoomLimiteSup. A layer
        ''' without a map is always drawable.
        ''' </summary>
        Public Overrides Function IsDrawableZoom() As Boolean
            If oC Is Nothing Then Return True
            If oC.ZoomFactor * 100 < (Me.ZoomLimiteSup) And oC.ZoomFactor * 100 > (Me.ZoomLimiteInf) Then
                Return True
            Else : Return False
            End If
        End Function
        ''' <summary>
        ''' The base clone is completed with the bullet template, the zoom limits, the 3D flag and a
        ''' clone of each item added through AddMSH.
        ''' </summary>
        Public Overrides Function Clone() As MyCoucheFactory
            Dim NVi As MyVilles = MyBase.Clone
            NVi.Puce = Puce.Clone
            NVi.mZoomLimiteInf = mZoomLimiteInf
            NVi.mZoomLimiteSup = mZoomLimiteSup
            For Each V As MyVille In Me
                NVi.AddMSH(V.Clone, False, False)
            Next
            NVi.mIs3D = mIs3D
            Return NVi
        End Function
        ''' <summary>
        ''' Disposes and clears the items, then closes the attribute table when there is one, and
        ''' disposes the variables and diagrams.
        ''' </summary>
        Public Overrides Sub Dispose()
            For Each V As MyVille In Me
                V.Dispose()
            Next
            Me.Clear()
            If Not TableSELRAZO Is Nothing Then
                TableSELRAZO.CloseTable()
            End If
            Me.Variables.Dispose()
            Graphs.Dispose()
        End Sub
        ''' <summary>
        ''' The nine options, 0 to 8, must stay in step with CalqueOptionName, CalqueSetOption,
        ''' CalqueOptionVignette and the height formulas.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
            Return 9
        End Function
        Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
            Select Case Index
                Case 0
                    Return "Générales"
                Case 1
                    Return "Opacité (" & mOpacite.ToString & " %)"
                Case 2
                    Return "Puces"
                Case 3
                    Return "Etiquettes"
                Case 4
                    Return "Diagrammes"
                Case 5
                    Return "Discrétisation"
                Case 6
                    Return "Légendes"
                Case 7
                    Dim text As String = "Enregistrer (.msh)"
                    ' The star marks a layer flagged as drawn, a flag that a save clears through
                    ' SetDessine(False).
                    If IsDessine Then text &= " *"
                    Return text
                Case 8
                    Return "Trier"
            End Select
        End Function
        ''' <summary>
        ''' Each option that changes what is shown redraws the affected layers and then rebuilds the
        ''' final map bitmap. Case 0 applies the general dialog, case 2 pushes the edited bullet to
        ''' every item, and case 7 saves the layer and then redraws points, labels and legend.
        ''' </summary>
        Public Sub CalqueSetOption(ByVal Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
            Select Case Index
                Case 0
                    If Me.SetProprietes Then
                        Me.ChangeProprietesItems()
                        If Not oC Is Nothing Then
                            Me.RedrawVilles()
                            Me.RedrawEtiquettes()
                            RedrawIcones()
                            oC.RedrawBMPFinal()
                            oC.Invalidate()
                        End If
                    End If

                Case 1
                    If SetOpacite() Then
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 2
                    If Me.Puce.mPuce.SetProprietes Then
                        ChangeProprietesItemsPuces()
                        If Not oC Is Nothing Then
                            RedrawVilles()
                            oC.RedrawBMPFinal()
                            oC.Invalidate()
                        End If
                    End If

                Case 3
                    SetEtiquettes(True)
                Case 4
                    SetDiagrammes(Me.Graphs.TypeGraph)
                Case 5
                    Dim v As IDiscretisable = Me
                    If v.SetClasseQuartile Then
                        Me.RedrawVilles()
                        Me.RedrawLegende()
                        RedrawIcones()
                        oC.RedrawBMPFinal()
                        oC.CarteControl.P.Invalidate()
                    End If
                Case 6
                    Dim v As IDiscretisable = Me
                    If v.Intervals.SetLegende Then
                        Me.RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 7
                    SaveAs(NomCouche, oC, False, True)
                    RedrawVilles()
                    RedrawEtiquettes()
                    Me.RedrawLegende()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                Case 8
                    TriMSH()

            End Select
        End Sub

        ''' <summary>
        ''' Returns a W x H icon for an option; option 2 paints the layer's own bullet background
        ''' inset by 3 pixels, and the others draw a named symbol in a rectangle 4 pixels narrower
        ''' than the bitmap.
        ''' </summary>
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
            Dim bmp As New Bitmap(W, H)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.Transparent)
            Dim mRect As New RectangleF(0, 0, W - 4, H)
            Select Case Index
                Case 0
                    Config.Symboles.MySymbole.DrawMIS(g, "Puce", True, mRect)
                Case 1
                    Config.Symboles.MySymbole.DrawMIS(g, "Loupe", True, mRect)
                Case 2
                    Dim mGrp As New Drawing2D.GraphicsPath
                    mGrp.AddRectangle(New Rectangle(3, 3, W - 6, H - 6))
                    Me.Puce.mPuce.Back.Draw(g, mGrp, True)
                    mGrp.Dispose()
                Case 3
                    Config.Symboles.MySymbole.DrawMIS(g, "Texte", True, mRect)
                Case 4
                    Config.Symboles.MySymbole.DrawMIS(g, "Barres3D", True, mRect)
                Case 5
                    Config.Symboles.MySymbole.DrawMIS(g, "Discretisation", True, mRect)
                Case 6
                    Config.Symboles.MySymbole.DrawMIS(g, "Legende", True, mRect)
                Case 7
                    Config.Symboles.MySymbole.DrawMIS(g, "Disquette", True, mRect)
                Case 8
                    Config.Symboles.MySymbole.DrawMIS(g, "Tri", True, mRect)
            End Select
            g.Dispose()
            Return bmp
        End Function
        ''' <summary>
        ''' A 36-pixel header plus 16 pixels per option: 36 + 16*9 = 180.
        ''' </summary>
        Public Function CalqueHeight() As Short Implements Base.Divers.ICalque.CalqueHeight
            Return CShort(36 + 16 * CalqueNbOption)
        End Function
        Public Function CalqueOptionHeight() As Short Implements Base.Divers.ICalque.CalqueOptionHeight
            Return 16
        End Function
        ''' <summary>
        ''' Turns a coordinate into an option index below the header: 60 gives Int(24/16) = 1, and
        ''' 30 gives Int(-0.375) = -1, because Int rounds down.
        ''' </summary>
        Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements Base.Divers.ICalque.CalqueIndexFromX
            Return CShort(Int((x - 36) / 16))
        End Function

    End Class

End Namespace
