' Manages a map layer of polygons: it holds MyPolygone items, keeps a quadtree spatial index over
' their real-coordinate bounds, and renders them into tiled bitmap layers registered by name in
' the parent map's ListeBMP. Selection, visible-area drawing and index rebuilds query
' TreeQuadIndex when it exists and otherwise scan every item. Polygon geometry has to be loaded
' with OpenPTS before bounds, paths or index inserts are used, and the index builders remember and
' restore each polygon's previous open state. Saving writes an .msh geometry file beside a
' .selrazo attribute table whose row order is kept in step with each polygon's
' IndexPostionDansFichier. Most work goes through the parent map oC, and several methods return
' early when it is Nothing.
Namespace Couches
''' <summary>
''' Polygon layer: the collection, legend intervals, labels, diagrams and attribute table it uses
''' come from MyCoucheFactory, while ICalque supplies the option panel entries below and IDrawable
''' the item creation and editing entry points.
''' </summary>
Public Class MyPolygones
    Inherits MyCoucheFactory
    Implements Base.Divers.ICalque, Base.Divers.IDrawable

    Public IsRecreerSelrazo As Boolean = False

    ''' <summary>
    ''' A new layer starts with a background whose border is switched on, black and 2 wide;
    ''' SetProprietesTo later gives each item Back.Clone of this background.
    ''' </summary>
    Public Sub New()
        Back = New Utilities.Dessin.MyBackground(False)
        Back.Bord.IsBord = True
        Back.Bord.mColor1 = Color.Black
        Back.Bord.DWidth1 = 2
    End Sub

    ''' <summary>
    ''' Works out which background an item should have under the current classification and returns
    ''' True when the item's own Back differs from it, so callers can tell whether the item needs
    ''' restyling.
    ''' </summary>
    Public Overrides Function HasBackgroundChanged(ByVal Ob As MyCoucheItemFactory) As Boolean
        ' Default expectation is the layer's own background; it stays so when no analysis variable
        ' is set (ValeurIndex of -1) or no interval matches.
        Dim MyBackIf As Utilities.Dessin.MyBackground = Back
        If ValeurIndex > -1 Then
            'Ajouté recherche de valeur et integration Missing
            If ValueType = Fonctions.TypeValeur.Numerique Then
                'Recherche Valeur
                'On part de principe que l'on sait dans quel interval elle se trouve
                Dim BkGIsSymbole As Boolean = False
                ' Whether the legend draws symbols instead of fills is read from the first legend
                ' only; it decides the missing-value case below.
                If Intervals.Count > 0 Then BkGIsSymbole = Intervals.mLegends(0).IsSymbole
                If Not Ob.IsMissing Then
                    ' Intervals are scanned in order and the first one holding the value wins,
                    ' thanks to Exit For.
                    For i = 0 To Intervals.Count - 1
                        Dim Vmin As Double = Intervals.Item(i).Stat.VraiMin
                        Dim Vmax As Double = Intervals.Item(i).Stat.VraiMax
                        ' Intervals are half-open, VraiMin inclusive and VraiMax exclusive: with
                        ' intervals 0 to 10 and 10 to 20, a value of 10 lands in the second. A
                        ' value equal to the last VraiMax, or outside all intervals, matches
                        ' nothing and keeps the layer's background.
                        If (CDbl(Ob.Valeur) >= Vmin And CDbl(Ob.Valeur) < Vmax) Then
                            ' A symbol legend leaves the polygon fill to the layer background, so
                            ' only a fill legend supplies its own Back.
                            If Not Intervals.mLegends(i).IsSymbole Then
                                MyBackIf = Intervals.mLegends(i).mLeg.Back
                            Else
                                MyBackIf = Me.Back
                            End If
                            Exit For
                        End If
                    Next
                Else
                    ' Missing numeric values get the layer background under a symbol legend and
                    ' the interval set's dedicated missing background otherwise.
                    If BkGIsSymbole Then
                        MyBackIf = Me.Back
                    Else
                        MyBackIf = Intervals.BackManquant
                    End If
                End If
            ElseIf ValueType = Fonctions.TypeValeur.Categorielle Then
                'Recherche une correspondance avec Categorie
                Dim MyBkMissing As Boolean = False
                For i = 0 To Intervals.Count - 1
                    ' Intervals whose category is empty or a lone comma are skipped, so they can
                    ' never match an item category.
                    If Not (Intervals.Item(i).Categorie = "" Or Intervals.Item(i).Categorie = ",") Then
                        ' No Exit For here: when several intervals carry the same category, the
                        ' last one in the list decides the background.
                        If Intervals.Item(i).Categorie = Ob.Categorie Then
                            If Not Intervals.mLegends(i).IsSymbole Then
                                MyBackIf = Intervals.mLegends(i).mLeg.Back
                            Else
                                MyBkMissing = True
                                MyBackIf = Me.Back
                            End If
                        End If
                    End If
                Next
                ' For a missing item, the layer background is used only when a symbol-legend
                ' category was matched above; otherwise BackManquant overrides any match.
                If Ob.IsMissing Then
                    If MyBkMissing Then
                        MyBackIf = Me.Back
                    Else
                        MyBackIf = Intervals.BackManquant
                    End If
                End If
            End If
        End If
        ' A Nothing expectation is treated as a change, and Egale then compares the item
        ' background with the expected one.
        Return MyBackIf Is Nothing OrElse Not Ob.Back.Egale(MyBackIf)
    End Function

    ''' <summary>
    ''' Parent map of the layer; nearly all drawing, saving and dialog code goes through it, and it
    ''' is set by Carte or SetParentCarte.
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
    ''' Passes straight through to the parent map's control; with no map the getter returns Nothing
    ''' and the setter does nothing.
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
    ''' Anchor position for the item at Index, taken as the centre of its bounding rectangle rather
    ''' than a true area centroid; Nothing when the indexer yields no polygon.
    ''' </summary>
    Public Overrides Function GetPosition(ByVal Index As Integer) As Parseur.GeoProjections.MyTriPoint
        Dim mPoly As MyPolygone = Me(Index)
        If Not mPoly Is Nothing Then Return mPoly.Bounds.Centre
        Return Nothing
    End Function

    ''' <summary>
    ''' Bounds come from the parent map, so assignments are ignored by the empty setter.
    ''' </summary>
    Public Overrides Property CarteBounds() As Parseur.GeoProjections.MyRectangleF
        Get
            If Not Me.Carte Is Nothing Then Return Me.Carte.Bounds Else : Return Nothing
        End Get
        Set(ByVal value As Parseur.GeoProjections.MyRectangleF)

        End Set
    End Property

    Public Overrides ReadOnly Property TypeParent() As Fonctions.TypeDeParent
        Get
            Return Fonctions.TypeDeParent.Polygone
        End Get
    End Property

    ''' <summary>
    ''' Gives a new or reset item the layer's current background via Back.Clone.
    ''' </summary>
    Public Overrides Sub SetProprietesTo(ByRef R As Couches.MyCoucheItemFactory)
        R.Back = Back.Clone
    End Sub

    ''' <summary>
    ''' Copies the visible settings of another polygon layer (typically the one edited in the
    ''' properties dialog) and then pushes them down to every item through ChangeProprietesItems.
    ''' </summary>
    Public Sub GetProprietesFromPolygones(ByRef R As MyPolygones)
        Back.GetProprietesFromBackground(R.Back)
        Me.LabelCouche = R.LabelCouche
        Opacite = R.Opacite
        mZoomLimiteInf = R.mZoomLimiteInf
        mZoomLimiteSup = R.mZoomLimiteSup
        ChangeProprietesItems()
    End Sub

    ''' <summary>
    ''' Adopts a single polygon's background as the layer style and reapplies it to all items.
    ''' </summary>
    Public Sub GetProprietesFromPolygone(ByRef R As MyPolygone)
        Back = R.Back.Clone
        ChangeProprietesItems()
    End Sub

    ''' <summary>
    ''' Re-links the layer after it is attached to a map: legends, every item's Parent, the diagram
    ''' set and every object in the spatial index all point back here.
    ''' </summary>
    Public Overrides Sub SetParentCarte(ByVal Cs As Base.MyCartes)
        oC = Cs
        Intervals.mLegends.SetParent(Cs, Me)
        For Each mPoly As MyPolygone In Me
            mPoly.Parent = Me
        Next
        Graphs.SetParentCarte(Me)
        If Not TreeQuadIndex Is Nothing Then
            ' The index is walked as well as the list, since it can hold polygons the list does
            ' not, for example a tree taken from another layer through GetTreeQuadIndex.
            For Each o As Parseur.GeoProjections.IQuadObject In TreeQuadIndex.GetAllObjects
                CType(o, MyPolygone).Parent = Me
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rotates each polygon in place by the given rotation type; bounds and index are not rebuilt
    ''' here.
    ''' </summary>
    Public Overloads Sub Rotate(ByVal R As Fonctions.TypeRotation)
        For Each mPoly As MyPolygone In Me
            mPoly.Rotate(R)
        Next
    End Sub

    ''' <summary>
    ''' Returns the row IDs of polygons hitting any of the rectangles in RFList, under one of three
    ''' tests: bounding-box centre inside, bounding box fully inside, or bounding box overlapping.
    ''' </summary>
    Public Overrides Function SelectRegion(ByVal RFList As List(Of Parseur.GeoProjections.MyRectangleF), ByVal Inter As Fonctions.TypeIntersection) As Config.Index.MyRowIDArray
        Dim L As New Config.Index.MyRowIDArray
        Dim QuadObjects As List(Of Parseur.GeoProjections.IQuadObject)
        Dim RF As New Parseur.GeoProjections.MyRectangleF
        ' Rectangles are merged into one envelope for a single index query; two distant rectangles
        ' give an envelope spanning the gap, so the per-rectangle tests below drop polygons lying
        ' only in between. An empty RFList leaves every loop idle and returns an empty array.
        If RFList.Count > 0 Then RF = CType(RFList.Item(0).Clone, Parseur.GeoProjections.MyRectangleF)
        For i = 1 To RFList.Count - 1
            RF.Union(RFList.Item(i))
        Next
        ' Without a spatial index every polygon becomes a candidate, which is correct but scans
        ' the whole layer.
        If TreeQuadIndex IsNot Nothing Then
            QuadObjects = TreeQuadIndex.Query(RF)
        Else
            QuadObjects = New List(Of Parseur.GeoProjections.IQuadObject)
            For i = 0 To Me.Count - 1
                QuadObjects.Add(Me(i))
            Next
        End If
        Select Case Inter
            Case Fonctions.TypeIntersection.Centroid
                ' Points are opened around the centroid test so each polygon's Bounds can be read.
                Me.OpenPTS()
                For i = 0 To QuadObjects.Count - 1
                    Dim mP As MyPolygone = QuadObjects(i)
                    Dim centroid As Parseur.GeoProjections.MyTriPoint = mP.Bounds.Centre
                    For j = 0 To RFList.Count - 1
                        ' Exit For records a polygon once even when several rectangles contain its
                        ' centre; the other two modes follow the same rule.
                        If RFList(j).Contains(centroid) Then
                            L.Add(QuadObjects(i).Row)
                            Exit For
                        End If
                    Next
                Next
                Me.ClosePTS()
            Case Fonctions.TypeIntersection.Inclusion
                For i = 0 To QuadObjects.Count - 1
                    Dim mP As MyPolygone = QuadObjects(i)
                    For j = 0 To RFList.Count - 1
                        ' Inclusion needs the whole bounding rectangle inside one single
                        ' rectangle; a polygon straddling two adjacent rectangles is not selected.
                        If RFList(j).Contains(mP.Bounds) Then
                            L.Add(QuadObjects(i).Row)
                            Exit For
                        End If
                    Next
                Next
            Case Fonctions.TypeIntersection.Intersection
                For i = 0 To QuadObjects.Count - 1
                    Dim mP As MyPolygone = QuadObjects(i)
                    For j = 0 To RFList.Count - 1
                        If RFList(j).IntersectWith(mP.Bounds) Then
                            L.Add(QuadObjects(i).Row)
                            Exit For
                        End If
                    Next
                Next
        End Select
        Return L
    End Function

    ''' <summary>
    ''' Shows the layer properties dialog; on OK the dialog's edited copy is applied and the label
    ''' text taken, returning True so the caller redraws. Cancel, or having no parent map, returns
    ''' False.
    ''' </summary>
    Public Overrides Function SetProprietes() As Boolean
        If Not oC Is Nothing Then
            Dim Form As New Formes.Dessin.Polygones.DessinPolygonesProprietes(oC, Me)
            If Form.ShowDialog = DialogResult.OK Then
                GetProprietesFromPolygones(Form.mPolys)
                LabelCouche = Form.LabelCouche.Text
                Form.Close()
                Form.Dispose()
                Return True
            Else
                Form.Close()
                Form.Dispose()
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds a fresh quadtree over every polygon, replacing TreeQuadIndex directly, so the old
    ''' index is gone even if an insert fails part way.
    ''' </summary>
    Public Overrides Sub ReBuildSpatialIndex()
        Dim UL As New Parseur.GeoProjections.MyTriPoint(1, 1)
        ' The first constructor argument of the index is (100, 100) when the map uses east-north
        ' projected or longitude-latitude coordinates and (1, 1) otherwise.
        If oC IsNot Nothing AndAlso oC.Projection IsNot Nothing AndAlso (oC.Projection.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or oC.Projection.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES) Then UL = New Parseur.GeoProjections.MyTriPoint(100, 100)
        TreeQuadIndex = New Parseur.GeoProjections.MyQuadTripointIndex(Of Parseur.GeoProjections.IQuadObject)(UL, 0, True)
        ' The layer's point state is remembered so it is closed again only if this method opened
        ' it.
        Dim B As Boolean = IsOpenPTS
        If B = False Then
            Me.OpenPTS()
        End If
        For i = 0 To Me.Count - 1
            Dim P As MyPolygone = Me(i)
            ' Each polygon is opened just for its insert and closed again only if it was closed
            ' before, keeping memory low for large layers without disturbing polygons the caller
            ' already holds open.
            Dim B2 As Boolean = P.IsOpenPTS
            If B2 = False Then
                P.OpenPTS()
            End If
            TreeQuadIndex.Insert(P)
            If B2 = False Then
                P.ClosePTS()
            End If
        Next
        If B = False Then
            Me.ClosePTS()
        End If
    End Sub

    ''' <summary>
    ''' Entry used for the IsAsync path of the three-argument rebuild; it runs the full rebuild on
    ''' the calling thread.
    ''' </summary>
    Public Overrides Sub LoadAsyncSpatialIndex()
        ReBuildSpatialIndex()
    End Sub

    ''' <summary>
    ''' Rebuilds the index into a local tree and installs it only after every polygon was inserted,
    ''' so readers keep the previous TreeQuadIndex until the new one is complete.
    ''' </summary>
    Public Sub ReBuildSpatialIndexAsync()
        Dim UL As New Parseur.GeoProjections.MyTriPoint(1, 1)
        If oC IsNot Nothing AndAlso oC.Projection IsNot Nothing AndAlso (oC.Projection.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or oC.Projection.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES) Then UL = New Parseur.GeoProjections.MyTriPoint(100, 100)
        ' IsTreeQuadLoading guards against a second build being started by the three-argument
        ' rebuild while this one runs.
        IsTreeQuadLoading = True
        Dim QuadIndex As New Parseur.GeoProjections.MyQuadTripointIndex(Of Parseur.GeoProjections.IQuadObject)(UL, 0, True)
        Dim B As Boolean = IsOpenPTS
        If B = False Then
            Me.OpenPTS()
        End If
        For i = 0 To Me.Count - 1
            Try
                Dim P As MyPolygone = Me(i)
                Dim B2 As Boolean = P.IsOpenPTS
                If B2 = False Then
                    P.OpenPTS()
                End If
                ' The Finally closes a polygon opened here even when its insert throws.
                Try
                    QuadIndex.Insert(P)
                Finally
                    If B2 = False Then P.ClosePTS()
                End Try
            Catch ex As Exception
                IsTreeQuadLoading = False
                If B = False Then Me.ClosePTS()
                Exit Sub
            End Try
        Next
        If B = False Then Me.ClosePTS()
        IsTreeQuadLoading = False
        TreeQuadIndex = QuadIndex
    End Sub

    ''' <summary>
    ''' Attaches the layer to Cs and makes sure an index exists; with no index a full build is
    ''' started unless one is already loading.
    ''' </summary>
    Public Overrides Sub ReBuildSpatialIndex(ByVal Cs As Base.Divers.ICarte, ByVal VisibleReelBounds As Parseur.GeoProjections.MyRectangleF, ByVal IsAsync As Boolean)
        Me.SetParentCarte(Cs)
        If TreeQuadIndex Is Nothing Then
            If Not IsTreeQuadLoading Then
                ' IsAsync selects LoadAsyncSpatialIndex, which writes TreeQuadIndex directly;
                ' otherwise the build goes through a local tree swapped in at the end.
                If IsAsync Then
                    Me.LoadAsyncSpatialIndex()
                Else
                    Me.ReBuildSpatialIndexAsync()
                End If
            End If
        Else
            Dim UL As New Parseur.GeoProjections.MyTriPoint(1, 1)
            If oC IsNot Nothing AndAlso oC.Projection IsNot Nothing AndAlso (oC.Projection.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or oC.Projection.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES) Then UL = New Parseur.GeoProjections.MyTriPoint(100, 100)
            Dim QuadIndex As New Parseur.GeoProjections.MyQuadTripointIndex(Of Parseur.GeoProjections.IQuadObject)(UL, 0, True)
            Dim VisibleQuad As List(Of Parseur.GeoProjections.IQuadObject) = TreeQuadIndex.Query(VisibleReelBounds)
            Dim B As Boolean = IsOpenPTS
            If B = False Then Me.OpenPTS()
            For i = 0 To VisibleQuad.Count - 1
                Dim P As MyPolygone = VisibleQuad(i)
                Dim B2 As Boolean = P.IsOpenPTS
                If B2 = False Then
                    P.OpenPTS()
                End If
                ' Each kept polygon is also pointed at the map Cs while it is reinserted.
                P.ParentCarte = Cs
                QuadIndex.Insert(P)
                If B2 = False Then
                    P.ClosePTS()
                End If
            Next
            If B = False Then Me.ClosePTS()
            TreeQuadIndex = QuadIndex
        End If
    End Sub

    ''' <summary>
    ''' Borrows the index of the layer with the same NomCouche in Cs's layer list; when there is
    ''' none, the current index stays.
    ''' </summary>
    Public Overrides Sub GetTreeQuadIndex(ByVal Cs As Base.MyCartes)
        Dim C As MyPolygones = Cs.mListeCouches.Item(NomCouche)
        If C IsNot Nothing Then
            Me.TreeQuadIndex = C.TreeQuadIndex
        End If
    End Sub

    ''' <summary>
    ''' Makes every ring of every polygon run clockwise, one ring (mOp) at a time.
    ''' </summary>
    Public Overrides Sub OrienteClockWise()
        For i = 0 To Me.Count - 1
            Dim mP As MyPolygone = Me(i)
            Dim mPts As Base.MyPoints = mP.mPts
            For j = 0 To mPts.Count - 1
                Dim mOp As Parseur.GeoProjections.MyTriPointArray = mPts(j).mOp
                mOp.OrientPolygonClockwise()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Lists the names of every bitmap layer this polygon layer can own, in drawing-panel order:
    ''' base layer, report, icons, diagrams, analysis legends, diagram legends, then the IDs of its
    ''' labels.
    ''' </summary>
    Public Overrides Function GetListeCalques() As Config.MyStringArray
        Dim Q As New Config.MyStringArray
        Dim UName As String = NomCouche.ToUpper
        Q.Add(GetCalquesBase)
        Q.Add("RAPPORT STAT DES POLYGONES " & UName)
        Q.Add("ICONES DES POLYGONES " & UName)
        Q.Add(GetCalqueDiagrammes)
        Q.Add(GetCalqueLegendeAnalyse)
        Q.Add(GetCalqueLegendeAnalyseHisto)
        Q.Add("LEGENDES DU " & GetCalqueLegendeDiagramme)
        Q.Add("LEGENDES DU " & GetCalqueLegendeDiagrammeGraph)
        For Each value As DictionaryEntry In oC.mEtiquettes
            Dim MyEtiquette As MyEtiquette = value.Value
            ' Side effect: labels whose parent is any polygon layer with the same name are
            ' re-pointed to this instance, which repairs links after the layer object was
            ' replaced, for example by Clone.
            If MyEtiquette.ParentObjet.NomCouche = NomCouche And (MyEtiquette.ParentObjet.TypeParent = Fonctions.TypeDeParent.Polygone) Then MyEtiquette.ParentObjet = Me
            Dim MyObj As Base.Divers.IEtiquettable = MyEtiquette.ParentObjet
            If MyObj Is Me Then Q.Add(MyEtiquette.ID)
        Next
        Return Q
    End Function

    ''' <summary>
    ''' Union of the items' map-space bounds; items with zero width or height are ignored. Returns
    ''' Nothing when there is no map, no item, or only degenerate items.
    ''' </summary>
    Public Overrides Function GetCarteBounds() As Parseur.GeoProjections.MyRectangleF
        Dim ResultBounds As Parseur.GeoProjections.MyRectangleF
        If Not oC Is Nothing Then
            For Each P As MyPolygone In Me
                Dim Rect As Parseur.GeoProjections.MyRectangleF = P.GetCarteBounds
                If Not (Rect.Width = 0 Or Rect.Height = 0) Then
                    If Not ResultBounds Is Nothing Then
                        ResultBounds.Union(Rect)
                    Else
                        ResultBounds = Rect
                    End If
                End If
            Next
        End If
        Return ResultBounds
    End Function

    ''' <summary>
    ''' Same union as GetCarteBounds but over the items' real-coordinate Bounds, which is the space
    ''' the spatial index uses.
    ''' </summary>
    Public Overrides Function GetReelBounds() As Parseur.GeoProjections.MyRectangleF
        Dim ResultBounds As Parseur.GeoProjections.MyRectangleF
        If Not oC Is Nothing Then
            For Each P As MyPolygone In Me
                Dim Rect As Parseur.GeoProjections.MyRectangleF = P.Bounds
                If Not (Rect.Width = 0 Or Rect.Height = 0) Then
                    If Not ResultBounds Is Nothing Then
                        ResultBounds.Union(Rect)
                    Else
                        ResultBounds = Rect
                    End If
                End If
            Next
        End If
        Return ResultBounds
    End Function

    ''' <summary>
    ''' Shows the zoom limits dialog and stores both limits on OK; they are percentages compared
    ''' with ZoomFactor * 100 in IsDrawableZoom. Cancel returns False.
    ''' </summary>
    Public Overrides Function SetZoomProprietes() As Boolean
        Dim F As New Formes.Proprietes.ZoomProprietes(Me)
        If F.ShowDialog() = DialogResult.OK Then
            ZoomLimiteSup = Convert.ToDouble(F.ZoomSup.Value)
            ZoomLimiteInf = Convert.ToDouble(F.ZoomInf.Value)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Upper zoom limit in percent; the large default means the layer is never hidden for being
    ''' zoomed in too far.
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

    ''' <summary>
    ''' Lower zoom limit in percent; since the test is strict, the default 0 still hides the layer
    ''' at a zoom factor of exactly 0.
    ''' </summary>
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
    ''' True while ReBuildSpatialIndexAsync is filling its local tree.
    ''' </summary>
    Private IsTreeQuadLoading As Boolean = False

    ''' <summary>
    ''' Writes a new attribute table at Path whose rows follow the current polygon order, then
    ''' renumbers each polygon's IndexPostionDansFichier to match. Returns True only when the source
    ''' table and its file exist; otherwise False, and the callers fall back to copying the old
    ''' file.
    ''' </summary>
    Public Overrides Function RecreerTableSELRAZO(ByVal Path As String) As Boolean
        If Not TableSELRAZO Is Nothing AndAlso IO.File.Exists(TableSELRAZO.Fichier) Then
            ' Rows are written to a free temporary file first and copied over Path only when
            ' complete, so a failure leaves Path untouched.
            Dim PathTEMP As String = Config.Fonctions.GetFreeFile("TEMP", "_TempPolygones", "selrazo")
            Dim NewMT As New Data.MyTable
            NewMT.NouveauFichier = PathTEMP
            Dim MyVarMT As Parseur.MyVariables = TableSELRAZO.VariablesAttributs
            ' The identifier column is widened to the longest identifier, e.g. from 8 to 12
            ' characters when a polygon's Identifiant has 12, so no identifier is cut when
            ' written.
            If IDIndex > -1 Then
                Dim L As Integer = MyVarMT(IDIndex).Longueur
                For i = 0 To Me.Count - 1
                    Dim P As MyPolygone = Me(i)
                    If P.Identifiant.Length > L Then L = P.Identifiant.Length
                Next
                MyVarMT(IDIndex).Longueur = L
            End If
            NewMT.InitTab(MyVarMT)
            For i = 0 To Me.Count - 1
                Dim P As MyPolygone = Me(i)
                Dim ArrayVal As String()
                ' Polygons flagged IsDessine have no row of their own yet: row 1 serves as a
                ' template with the identifier replaced, and the flag is cleared since the polygon
                ' now has a row.
                If P.IsDessine Then
                    ArrayVal = TableSELRAZO.RecupLigneTexte(1)
                    If IDIndex > -1 Then ArrayVal(IDIndex) = P.Identifiant
                    P.IsDessine = False
                Else
                    ''Modif 2011 03 23 Patch Recupligne
                    If P.IndexPostionDansFichier <= TableSELRAZO.N And P.IndexPostionDansFichier > 0 Then
                        ArrayVal = TableSELRAZO.RecupLigneTexte(P.IndexPostionDansFichier)
                    Else
                        ArrayVal = TableSELRAZO.RecupLigneTexte(1)
                    End If
                End If
                ' From here on polygon i owns row i + 1 of the new file, e.g. the third polygon
                ' gets row 3.
                P.IndexPostionDansFichier = i + 1
                If IDIndex > -1 Then ArrayVal(IDIndex) = P.Identifiant
                MyVarMT.SetValues(ArrayVal)
                NewMT.RempliTab(MyVarMT, True)
            Next
            NewMT.RempliFin()
            ' The source table is closed once every row has been read, before its replacement is
            ' copied over Path.
            TableSELRAZO.CloseTable()
            IO.File.Copy(PathTEMP, Path, True)
            IO.File.Delete(PathTEMP)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Asks for a target file name and saves geometry and attributes there, choosing how the
    ''' .selrazo is produced from the layer's IsDessine and IsAllDessine flags and from whether the
    ''' current table file exists.
    ''' </summary>
    Public Overrides Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As Base.MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean)
        Dim Sf As New Windows.Forms.Librairies.SaveFile
        Sf.NomFichier = NomGR
        ' The filter text comes from the message resources by key.
        Sf.Filter = Config.LANGMESSAGES.GetStringByNumber("Filtre.2")
        Sf.IsValideNameCouche = True
        If Sf.ShowDialog = DialogResult.OK Then
            Dim NomFichier As String = Sf.FileNameWithoutExtension
            Dim CV As New Formats.MSH.MyMIGtoMSH
            Try
                ' The fifth argument of CV.Save is True in every branch that has not placed a
                ' .selrazo next to the target and False where one was rebuilt or copied there; the
                ' True branches first renumber polygons 1..Count so positions match the rows
                ' written.
                If Me.IsDessine Then
                    If Me.IsAllDessine Then
                        For i = 0 To Me.Count - 1
                            Me(i).IndexPostionDansFichier = i + 1
                        Next
                        CV.Save(NomFichier, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                    Else
                        If Not TableSELRAZO Is Nothing Then
                            If Not IO.File.Exists(TableSELRAZO.Fichier) Then
                                For i = 0 To Me.Count - 1
                                    Me(i).IndexPostionDansFichier = i + 1
                                Next
                                CV.Save(NomFichier, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            Else
                                ' Partly changed layer with an existing table: the table is
                                ' rebuilt in polygon order, or copied unchanged when the rebuild
                                ' reports False.
                                If Not RecreerTableSELRAZO(NomFichier & ".selrazo") Then IO.File.Copy(TableSELRAZO.Fichier, NomFichier & ".selrazo", True)
                                CV.Save(NomFichier, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            'non cree nouveau selrazo
                            For i = 0 To Me.Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            CV.Save(NomFichier, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                Else
                    If Not TableSELRAZO Is Nothing Then
                        If Not IO.File.Exists(TableSELRAZO.Fichier) Then
                            For i = 0 To Me.Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            CV.Save(NomFichier, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        Else
                            ' Unchanged layer: the table file is copied to the target unless it
                            ' already is the target, compared case-insensitively.
                            If TableSELRAZO.Fichier.ToLower <> NomFichier.ToLower & ".selrazo" Then IO.File.Copy(TableSELRAZO.Fichier, NomFichier & ".selrazo", True)
                            CV.Save(NomFichier, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else
                        'non cree nouveau selrazo
                        For i = 0 To Me.Count - 1
                            Me(i).IndexPostionDansFichier = i + 1
                        Next
                        CV.Save(NomFichier, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                    End If
                End If
                ' Once a .selrazo exists at the target, the layer is switched to it and its drawn
                ' flags cleared; with IsReInitialise the data panel is also rebound to this group.
                If IO.File.Exists(NomFichier & ".selrazo") Then
                    Me.SetDessine(False)
                    PathTableSELRAZO = NomFichier & ".selrazo"
                    TableSELRAZO = New Data.MyTable
                    TableSELRAZO.Fichier = NomFichier & ".selrazo"
                    If IsReInitialise Then
                        ParentCarte.mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Polygone.ToString
                        ParentCarte.mP.mPanelDC.NomGroupe.Text = NomGR
                        ParentCarte.mP.DataBind(False)
                    End If
                End If
                ' The layer's source is switched to the saved .msh, and points are closed and
                ' reopened so geometry is read back from it before the layer is redrawn.
                If IO.File.Exists(Sf.FileName) Then
                    ClosePTS()
                    ClosePTSItems()
                    FichierSourceMSH = Sf.FileName
                    SetDessine(False)
                    OpenPTS()
                    OpenPTSItems()
                    ReDrawIA()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Catch ex As Exception
                Config.LANGMESSAGES.GetAvertissement(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Saves the layer through SaveWithRealCoord without a dialog and, when a .selrazo results,
    ''' switches the layer to it and imports its variables. Path must contain a dot: LastIndexOf
    ''' returns -1 otherwise and Substring throws.
    ''' </summary>
    Friend Sub SauverMSHWithRealCoord(ByVal Path As String)
        'modif 05 01 05
        If oC Is Nothing Then Exit Sub
        ' Pref is Path without its last extension, e.g. a path ending "zone.msh" gives a Pref
        ' ending "zone", used for both the .msh and .selrazo names.
        Dim Pref As String = Path.Substring(0, Path.LastIndexOf("."))
        Dim CV As New Formats.MSH.MyMIGtoMSH
        CV.SaveWithRealCoord(Pref, Me, oC.Projection, True, IsOpenPTS)
        If IO.File.Exists(Pref & ".selrazo") Then 'ajouté 10 01 05
            Me.SetDessine(False)
            ' The source .msh is only redirected to the new file when the current one no longer
            ' exists.
            If Not IO.File.Exists(FichierSourceMSH) Then
                If IO.File.Exists(Pref & ".msh") Then
                    FichierSourceMSH = Pref & ".msh"
                End If
            End If
            PathTableSELRAZO = Pref & ".selrazo"
            TableSELRAZO = New Data.MyTable
            TableSELRAZO.Fichier = Pref & ".selrazo"
            ' The new table object is closed right away, before its variables are handed to
            ' AddImport.
            TableSELRAZO.CloseTable()
            Variables.AddImport(TableSELRAZO.VariablesAttributs)
        End If
    End Sub

    ''' <summary>
    ''' Save without a dialog, following the same branch rules as SaveAs but writing next to Path
    ''' and then importing the new table's variables. Path must contain a dot for the Substring
    ''' below.
    ''' </summary>
    Public Overrides Sub SauverMSH(ByVal Path As String)
        'modif 05 01 05
        If oC Is Nothing Then Exit Sub
        Dim Pref As String = Path.Substring(0, Path.LastIndexOf("."))
        Dim CV As New Formats.MSH.MyMIGtoMSH
        Try
            If Me.IsDessine Then
                If Me.IsAllDessine Then
                    For i = 0 To Me.Count - 1
                        Me(i).IndexPostionDansFichier = i + 1
                    Next
                    CV.Save(Pref, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                Else
                    If Not TableSELRAZO Is Nothing Then
                        If Not IO.File.Exists(TableSELRAZO.Fichier) Then
                            For i = 0 To Me.Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            CV.Save(Pref, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                        Else
                            If Not RecreerTableSELRAZO(Pref & ".selrazo") Then IO.File.Copy(TableSELRAZO.Fichier, Pref & ".selrazo", True)
                            CV.Save(Pref, Me, oC.Projection, oC.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else
                        'non cree nouveau selrazo
                        For i = 0 To Me.Count - 1
                            Me(i).IndexPostionDansFichier = i + 1
                        Next
                        CV.Save(Pref, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                    End If
                End If
            Else
                If Not TableSELRAZO Is Nothing Then
                    If Not IO.File.Exists(TableSELRAZO.Fichier) Then
                        For i = 0 To Me.Count - 1
                            Me(i).IndexPostionDansFichier = i + 1
                        Next
                        CV.Save(Pref, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                    Else
                        ' The comparison lowercases both sides, so a table named "X.SELRAZO" and a
                        ' Pref of "x" count as the same file and no copy is made.
                        If TableSELRAZO.Fichier.ToLower <> Pref.ToLower & ".selrazo" Then IO.File.Copy(TableSELRAZO.Fichier, Pref & ".selrazo", True)
                        CV.Save(Pref, Me, oC.Projection, oC.OrigineBounds, False, IsOpenPTS)
                    End If
                Else
                    'non cree nouveau selrazo
                    For i = 0 To Me.Count - 1
                        Me(i).IndexPostionDansFichier = i + 1
                    Next
                    CV.Save(Pref, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                End If
            End If
            If IO.File.Exists(Pref & ".selrazo") Then 'ajouté 10 01 05
                Me.SetDessine(False)
                If Not IO.File.Exists(FichierSourceMSH) Then
                    If IO.File.Exists(Pref & ".msh") Then
                        FichierSourceMSH = Pref & ".msh"
                    End If
                End If
                PathTableSELRAZO = Pref & ".selrazo"
                TableSELRAZO = New Data.MyTable
                TableSELRAZO.Fichier = Pref & ".selrazo"
                TableSELRAZO.CloseTable()
                Variables.AddImport(TableSELRAZO.VariablesAttributs)
            End If
        Catch ex As Exception
            Config.LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
    End Sub
    'Sauvegarder .MSH selection
    Public Overrides Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As Config.Index.MyRowIDArray)
        ' Nothing is written for an empty selection or when the layer has no attribute table.
        If ArrayIndexSelection.Count > 0 AndAlso Not TableSELRAZO Is Nothing Then
            Dim Poly As New MyPolygones
            Poly.oC = oC
            Poly.TableSELRAZO = New Data.MyTable
            Poly.TableSELRAZO.Fichier = Pref & ".selrazo"
            Dim MyVarMT As Parseur.MyVariables = TableSELRAZO.VariablesAttributs
            Poly.TableSELRAZO.InitTab(MyVarMT)
            Poly.FichierSourceMSH = FichierSourceMSH
            Poly.Projection = Projection
            For i = 0 To ArrayIndexSelection.Count - 1
                ' Indices are 0-based while table rows are 1-based, so index i is accepted only
                ' when i + 1 is at most the row count N, e.g. index 9 needs at least 10 rows.
                If ArrayIndexSelection(i) + 1 <= TableSELRAZO.N Then
                    Dim MyP As MyPolygone = Me(ArrayIndexSelection(i))
                    If Not MyP Is Nothing Then
                        ' The selected polygons themselves are re-parented to the temporary layer
                        ' and are not cloned.
                        MyP.Parent = Poly
                        Poly.Add(MyP)
                        ' The row is fetched by the polygon's stored file position, not by its
                        ' selection index, so rows follow the polygons even after reordering.
                        Dim ArrayVal As String() = TableSELRAZO.RecupLigneTexte(MyP.IndexPostionDansFichier)
                        MyVarMT.SetValues(ArrayVal)
                        Poly.TableSELRAZO.RempliTab(MyVarMT, True)
                    End If
                End If
            Next
            Poly.TableSELRAZO.RempliFin()
            Poly.TableSELRAZO.CloseTable()
            TableSELRAZO.CloseTable()
            Poly.SauverMSH(Pref & ".msh")
        End If
    End Sub

    ''' <summary>
    ''' Smallest GetLowBounds value over all polygons, e.g. 5 and 3 give 3; -1 doubles as the start
    ''' marker and is also returned for an empty layer.
    ''' </summary>
    Friend Function GetLowBounds() As Double
        Dim L As Double = -1
        For i = 0 To Me.Count - 1
            Dim P As MyPolygone = Me(i)
            If L = -1 Then
                L = P.GetLowBounds
            Else
                L = Math.Min(L, P.GetLowBounds)
            End If
        Next
        Return L
    End Function

    ''' <summary>
    ''' True only if every polygon reports HasLowBounds; an empty layer gives True.
    ''' </summary>
    Friend Function HasLowBounds() As Boolean
        For i = 0 To Me.Count - 1
            Dim P As MyPolygone = Me(i)
            If Not P.HasLowBounds Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' True only if every polygon's bounds are valid; an empty layer gives True.
    ''' </summary>
    Friend Function IsBoundsOK() As Boolean
        For i = 0 To Me.Count - 1
            Dim P As MyPolygone = Me(i)
            If Not P.IsBoundsOK Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Bounding rectangle of the selected rows, built by collecting the two corners of each
    ''' polygon's bounds and computing the bounds once at the end instead of after every add.
    ''' </summary>
    Public Function GetBoundsSelection(ByVal A As Config.Index.MyRowIDArray) As Parseur.GeoProjections.MyRectangleF
        Dim M As New Parseur.GeoProjections.MyTriPointArray
        For i = 0 To A.Count - 1
            Dim P As MyPolygone = Me(A.Item(i))
            Dim Rect As Parseur.GeoProjections.MyRectangleF = P.Bounds
            M.AddSansBounds(Rect.TopLeft)
            M.AddSansBounds(Rect.BottomRight)
        Next
        M.CalculBounds()
        Return M.Bounds
    End Function

    ''' <summary>
    ''' Union of all polygon regions, starting from an empty region; each polygon's region is
    ''' disposed after merging and the caller owns the result.
    ''' </summary>
    Public Function GetRegion() As System.Drawing.Region
        Dim MyRegion As New System.Drawing.Region
        MyRegion.MakeEmpty()
        For Each P As MyPolygone In Me
            Dim R As System.Drawing.Region = P.GetRegion
            If Not R Is Nothing Then
                MyRegion.Union(R)
                R.Dispose()
            End If
        Next
        Return MyRegion
    End Function

    ''' <summary>
    ''' Same region as GetRegion, mapped with the map's transform matrix into display coordinates.
    ''' </summary>
    Public Function GetRegionPBox() As System.Drawing.Region
        Dim MyRegion As System.Drawing.Region = GetRegion()
        MyRegion.Transform(oC.GetTransformMatrix)
        Return MyRegion
    End Function

    ''' <summary>
    ''' Has each polygon open its path through OpenPath.
    ''' </summary>
    Public Overrides Sub OpenPaths()
        For Each P As MyPolygone In Me
            P.OpenPath()
        Next
    End Sub

    Public Overrides Sub ClosePaths()

    End Sub

    ''' <summary>
    ''' Collects each distinct vertex of the layer once, as clones; the Contains check is a linear
    ''' scan, so cost grows with the square of the vertex count. Every polygon is left with its
    ''' points closed afterwards.
    ''' </summary>
    Public Function GetPoints() As Parseur.GeoProjections.MyTriPointArray
        Dim mPTS As New Parseur.GeoProjections.MyTriPointArray
        OpenPTS()
        For Each P As MyPolygone In Me
            P.OpenPTS()
            For i = 0 To P.mPts.Count - 1
                Dim MyPts As Base.MyPoint = P.mPts.Item(i)
                For j = 0 To MyPts.mOp.Length - 1
                    Dim MyTri As Parseur.GeoProjections.MyTriPoint = MyPts.mOp(j)
                    If Not mPTS.Contains(MyTri) Then mPTS.Add(MyTri.Clone)
                Next
            Next
            P.ClosePTS()
        Next
        ClosePTS()
        Return mPTS
    End Function

    Public Overrides Sub RedrawIABase()
        RedrawPolygones()
    End Sub
    ''' <summary>
    ''' Redraws the layer's bitmap layers in order; with MovableOnly the legend, diagram legend and
    ''' report layers are left as they are.
    ''' </summary>
    Friend Overrides Sub ReDrawIA(ByVal MovableOnly As Boolean)
        RedrawIABase()
        RedrawEtiquettes()
        RedrawDiagrammes()
        RedrawIcones()
        If Not MovableOnly Then
            RedrawLegendeDiagrammes()
            RedrawLegende()
            RedrawRapports()
        End If
    End Sub

    ''' <summary>
    ''' Full redraw entry: an empty layer loses its bitmap layers, and the shared polygon legend is
    ''' redrawn only when something was drawn and the layer list shows legends; otherwise it is
    ''' removed from both ListeBMP and the dock manager.
    ''' </summary>
    Friend Overrides Sub ReDrawIA()
        If oC Is Nothing Then Exit Sub
        oC.mListeCouches.SetParentCarte(oC)
        Dim result As Boolean
        If Count > 0 Then
            result = True
            ReDrawIA(False)
        Else
            RemoveCalques()
        End If
        If result And oC.mListeCouches.IsLegend Then
            'modif 06 24 2005
            oC.mListeCouches.RedrawLegende()
        Else
            oC.ListeBMP.Remove("LEGENDE DES POLYGONES".ToUpper)
            oC.mDockManager.Remove("LEGENDE DES POLYGONES".ToUpper)
        End If
    End Sub

    ''' <summary>
    ''' Renders the polygons into the tiles of their base bitmap layer: it gathers the polygons to
    ''' draw, builds their fill and hole paths once, draws each tile, then stores the tiles and
    ''' frees the paths.
    ''' </summary>
    Private Sub RedrawPolygones()
        If oC Is Nothing Then Exit Sub
        oC.mListeCouches.SetParentCarte(oC)
        Dim ExportRegion As System.Drawing.Region
        ' With IsDrawOnlyIntersect the map's region is kept and later used to clip every tile.
        If oC.mListeCouches.IsDrawOnlyIntersect Then ExportRegion = oC.GetRegion
        Dim UName As String = NomCouche.ToUpper
        Dim Calque As String = GetCalquesBase(0)
        If Count > 0 Then
            Dim result As Boolean = True
            ' The base layer is registered on first draw with the layer's opacity.
            If Not oC.ListeBMP.Contains(Calque) Then oC.ListeBMP.Add(Calque, New Base.Divers.MyBMPCalque(True, Me, mOpacite))
            ' The four lists run in parallel: entry k of each belongs to the k-th gathered polygon
            ' (row, bounds, outer paths, hole paths).
            Dim ArrayIndex As List(Of Integer) = New List(Of Integer)
            Dim ArrayBounds As List(Of Parseur.GeoProjections.MyRectangleF) = New List(Of Parseur.GeoProjections.MyRectangleF)
            Dim ArrayPath As List(Of System.Drawing.Drawing2D.GraphicsPath()) = New List(Of System.Drawing.Drawing2D.GraphicsPath())
            Dim ArrayPathExclude As List(Of System.Drawing.Drawing2D.GraphicsPath()) = New List(Of System.Drawing.Drawing2D.GraphicsPath())
            Dim VisibleQuad As System.Collections.Generic.List(Of Parseur.GeoProjections.IQuadObject)
            OpenPTS()
            If Not TreeQuadIndex Is Nothing Then
                Dim ScreenBoundsReel As Parseur.GeoProjections.MyRectangleF
                Dim ScreenReelBounds As Parseur.GeoProjections.MyRectangleF
                Dim VisibleQuadX As System.Collections.Generic.List(Of Parseur.GeoProjections.IQuadObject)
                ' Without a pending translation the whole window is converted from screen to real
                ' coordinates and queried.
                If oC.TranslateDeplacement Is Nothing Then
                    Dim ScreenBoundsLocal As New Parseur.GeoProjections.MyRectangleF(0, 0, CDbl(oC.mWidth), CDbl(oC.mHeight))
                    ScreenReelBounds = oC.GetReelBoundsFromPTPBox(ScreenBoundsLocal.ToRectangleF)
                    VisibleQuad = TreeQuadIndex.Query(ScreenReelBounds)
                Else
                    'Test patch animation 17 08 06
                    Dim ScreenBoundsLocalX, ScreenBoundsLocal As Parseur.GeoProjections.MyRectangleF
                    If oC.TranslateDeplacement.X > 0 Then
                        ScreenBoundsLocalX = New Parseur.GeoProjections.MyRectangleF(0, 0, oC.TranslateDeplacement.X, CDbl(oC.mHeight))
                        If oC.TranslateDeplacement.Y > 0 Then
                            ScreenBoundsLocal = New Parseur.GeoProjections.MyRectangleF(oC.TranslateDeplacement.X, 0, oC.mWidth - oC.TranslateDeplacement.X, oC.TranslateDeplacement.Y)
                        Else
                            ScreenBoundsLocal = New Parseur.GeoProjections.MyRectangleF(oC.TranslateDeplacement.X, oC.mHeight + oC.TranslateDeplacement.Y, oC.mWidth - oC.TranslateDeplacement.X, -oC.TranslateDeplacement.Y)
                        End If
                    Else
                        ScreenBoundsLocalX = New Parseur.GeoProjections.MyRectangleF(oC.mWidth + oC.TranslateDeplacement.X, 0, -oC.TranslateDeplacement.X, CDbl(oC.mHeight))
                        If oC.TranslateDeplacement.Y > 0 Then
                            ScreenBoundsLocal = New Parseur.GeoProjections.MyRectangleF(0, 0, oC.mWidth + oC.TranslateDeplacement.X, oC.TranslateDeplacement.Y)
                        Else
                            ScreenBoundsLocal = New Parseur.GeoProjections.MyRectangleF(0, oC.mHeight + oC.TranslateDeplacement.Y, oC.mWidth + oC.TranslateDeplacement.X, -oC.TranslateDeplacement.Y)
                        End If
                    End If
                    ScreenReelBounds = oC.GetReelBoundsFromPTPBox(ScreenBoundsLocalX.ToRectangleF)
                    ScreenBoundsReel = oC.GetReelBoundsFromPTPBox(ScreenBoundsLocal.ToRectangleF)
                    VisibleQuad = TreeQuadIndex.Query(ScreenReelBounds)
                    VisibleQuadX = TreeQuadIndex.Query(ScreenBoundsReel)
                    For i = 0 To VisibleQuadX.Count - 1
                        VisibleQuad.Add(VisibleQuadX.Item(i))
                    Next
                End If
                For i = 0 To VisibleQuad.Count - 1
                    Dim P As MyPolygone = VisibleQuad.Item(i)
                    ' Points are opened so bounds and paths can be built; they stay open for
                    ' drawing.
                    If Not P.IsOpenPTS Then P.OpenPTS()
                    ArrayBounds.Add(P.Bounds)
                    ArrayPath.Add(P.GetPath)
                    ArrayPathExclude.Add(P.GetExcludePath)
                    ArrayIndex.Add(P.Row)
                Next
            Else
                VisibleQuad = New System.Collections.Generic.List(Of Parseur.GeoProjections.IQuadObject)
                For i = 0 To Me.Count - 1
                    Dim P As MyPolygone = Me(i)
                    If Not P.IsOpenPTS Then P.OpenPTS()
                    VisibleQuad.Add(P)
                    ArrayBounds.Add(P.Bounds)
                    ArrayPath.Add(P.GetPath)
                    ArrayPathExclude.Add(P.GetExcludePath)
                    ArrayIndex.Add(P.Row)
                Next
            End If
            oC.onProgressInfoText("Dessin du groupe de polygones :" & UName)
            Dim FirstBounds, VisibleScreenReelBounds As Parseur.GeoProjections.MyRectangleF
            ' FirstBounds is the window shifted by the translation, i.e. the area whose pixels can
            ' be reused from the previous tiles.
            If Not oC.TranslateDeplacement Is Nothing Then
                FirstBounds = New Parseur.GeoProjections.MyRectangleF(oC.TranslateDeplacement.X, oC.TranslateDeplacement.Y, CDbl(oC.mWidth), CDbl(oC.mHeight))
                VisibleScreenReelBounds = oC.GetReelBoundsFromPTPBox(FirstBounds.ToRectangleF)
            End If
            ' The window is drawn as NbImages separate tiles, each with its own bitmap.
            Dim NbImages As Integer = Base.Divers.MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
            Dim ArrayBMP As New List(Of Drawing.Bitmap)
            For i = 1 To NbImages
                oC.onPerformStep()
                Dim ScreenBounds As System.Drawing.Rectangle = Base.Divers.MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                Dim ReelBounds As Parseur.GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(ScreenBounds)
                Dim Exported As Boolean = False
                ' Tiles outside the inset rectangle are stored empty and not drawn.
                If Not oC.RectangleEncart Is Nothing Then
                    If Not ScreenBounds.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                        oC.SaveCalque(Nothing, Calque, i - 1)
                        Exported = True
                    End If
                End If
                If Not Exported Then
                    Dim MyImage As New Bitmap(ScreenBounds.Width, ScreenBounds.Height)
                    oC.onProgressInfoText("Dessin du groupe de polygones :" & UName & " " & i.ToString)
                    MyImage.SetResolution(Config.CONFIG.CARTE.ImageResolution, Config.CONFIG.CARTE.ImageResolution)
                    Config.CONFIG.CARTE.ModeExport = True
                    Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(MyImage)
                    G.Clear(Color.Transparent)
                    ' When translating, each old tile whose shifted position overlaps this tile is
                    ' redrawn at its new offset, so the previous image is reused instead of
                    ' redrawing every polygon.
                    If Not oC.TranslateDeplacement Is Nothing Then
                        For j = 1 To NbImages
                            If FirstBounds.IntersectWith(ScreenBounds) Then
                                Dim TrBound As System.Drawing.Rectangle = Base.Divers.MyBMPCalques.GetBoundsImage(j, oC.mWidth, oC.mHeight)
                                TrBound.Offset(oC.TranslateDeplacement.X, oC.TranslateDeplacement.Y)
                                If TrBound.IntersectsWith(ScreenBounds) Then CType(oC.ListeBMP.Item(Calque), Base.Divers.MyBMPCalque).Draw(G, j - 1, oC.TranslateDeplacement.X - ScreenBounds.X, oC.TranslateDeplacement.Y - ScreenBounds.Y)
                            End If
                        Next
                    End If
                    Dim My2DMatrix As System.Drawing.Drawing2D.Matrix = oC.GetTransformMatrix
                    ' Map transform first, then a shift by the tile origin, so a tile starting at
                    ' x = 512 draws real coordinates that land at screen x = 512 at its pixel 0.
                    My2DMatrix.Translate(-ScreenBounds.X, -ScreenBounds.Y, Drawing.Drawing2D.MatrixOrder.Append)
                    G.Transform = My2DMatrix
                    ' Set after the transform, this clip is in real coordinates and keeps new
                    ' drawing out of the reused shifted area.
                    If Not oC.TranslateDeplacement Is Nothing And Not TreeQuadIndex Is Nothing Then G.ExcludeClip(VisibleScreenReelBounds.ToRectangle)
                    If oC.mListeCouches.IsDrawOnlyIntersect Then
                        Dim TileRegion As System.Drawing.Region = ExportRegion.Clone
                        TileRegion.Intersect(oC.mBackGround.GetRoundedReelRect)
                        G.SetClip(TileRegion, Drawing.Drawing2D.CombineMode.Intersect)
                        TileRegion.Dispose()
                    End If
                    ' Nothing is drawn outside the zoom limits; the tiles are still stored,
                    ' cleared to transparent.
                    If IsDrawableZoom() Then
                        'Ajouté 24 02 05 modif PATCH DRAW POLY avec TRANSLATE
                        If Not TreeQuadIndex Is Nothing And oC.TranslateDeplacement Is Nothing Then
                            ' The index is queried again with this tile's real bounds, and IndexOf
                            ' on the row maps each hit back to its entry in the parallel lists.
                            Dim VisibleQuad2 As System.Collections.Generic.List(Of Parseur.GeoProjections.IQuadObject) = TreeQuadIndex.Query(ReelBounds)
                            For j As Integer = 0 To VisibleQuad2.Count - 1
                                Dim P As MyPolygone = VisibleQuad2.Item(j)
                                Dim index As Integer = ArrayIndex.IndexOf(P.Row)
                                ' Holes are cut out by excluding their paths from the clip; saving
                                ' and restoring the graphics state undoes that before the next
                                ' polygon.
                                Dim MyState As Drawing2D.GraphicsState = G.Save
                                Dim PathRegion As System.Drawing.Drawing2D.GraphicsPath()
                                PathRegion = ArrayPathExclude.Item(index)
                                For ii As Integer = 0 To PathRegion.Length - 1
                                    Dim PS As Drawing2D.GraphicsPath = PathRegion(ii)
                                    Dim RegionToClip As Region = New Region(PathRegion(ii))
                                    G.ExcludeClip(RegionToClip)
                                    RegionToClip.Dispose()
                                Next
                                ' Fills and borders whose type is named "Vierge" are skipped on
                                ' this path.
                                If Not CType(P.Back.Interieur, Utilities.MyXMLObjectFactory).Nom = "Vierge" Then P.DrawInterieur(G, ArrayPath.Item(index))
                                If Not CType(P.Back.Bord, Utilities.MyXMLObjectFactory).Nom = "Vierge" Then
                                    P.DrawBordures(G, ArrayPath.Item(index))
                                    P.DrawBordures(G, ArrayPathExclude.Item(index))
                                End If
                                G.Restore(MyState)
                            Next
                        Else
                            For j As Integer = 0 To VisibleQuad.Count - 1
                                Dim MyState As Drawing2D.GraphicsState = G.Save
                                Dim PathRegion As System.Drawing.Drawing2D.GraphicsPath()
                                PathRegion = ArrayPathExclude.Item(j)
                                For jj As Integer = 0 To PathRegion.Length - 1
                                    Dim PS As Drawing2D.GraphicsPath = PathRegion(jj)
                                    Dim RegionToClip As Region = New Region(PathRegion(jj))
                                    G.ExcludeClip(RegionToClip)
                                    RegionToClip.Dispose()
                                Next
                                Dim P As MyPolygone = VisibleQuad.Item(j)
                                ' Without a per-tile query, each gathered polygon is tested
                                ' against the tile's real bounds before drawing.
                                If ReelBounds.IntersectWith(ArrayBounds.Item(j)) Then
                                    P.DrawInterieur(G, ArrayPath.Item(j))
                                    P.DrawBordures(G, ArrayPath.Item(j))
                                    P.DrawBordures(G, ArrayPathExclude.Item(j))
                                End If
                                G.Restore(MyState)
                            Next
                        End If
                    End If
                    Config.CONFIG.CARTE.ModeExport = False
                    G.Dispose()
                    ArrayBMP.Add(MyImage)
                End If
            Next
            ' Tiles are stored only after all are drawn because the translation step above reads
            ' the layer's existing tiles; storing earlier would replace tiles later ones still
            ' read. IndexBMP steps only over drawn tiles, since skipped ones have no bitmap.
            Dim IndexBMP As Integer = 0
            For i = 1 To NbImages
                Dim ScreenBounds As System.Drawing.Rectangle = Base.Divers.MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                Dim ReelBounds As Parseur.GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(ScreenBounds)
                Dim Exported As Boolean = False
                If Not oC.RectangleEncart Is Nothing Then
                    If Not ScreenBounds.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                        oC.SaveCalque(Nothing, Calque, i - 1)
                        Exported = True
                    End If
                End If
                If Not Exported Then
                    oC.SaveCalque(ArrayBMP.Item(IndexBMP), Calque, i - 1)
                    ArrayBMP.Item(IndexBMP).Dispose()
                    IndexBMP += 1
                End If
            Next
            ' Paths built for drawing are disposed and the lists emptied from the end, keeping
            ' indices valid while removing.
            For i = VisibleQuad.Count - 1 To 0 Step -1
                Dim mPath As Drawing2D.GraphicsPath() = ArrayPath.Item(i)
                If Not mPath Is Nothing Then
                    For j = 0 To mPath.Length - 1
                        mPath(j).Dispose()
                    Next
                End If
                Dim mPathExclude As Drawing2D.GraphicsPath() = ArrayPathExclude.Item(i)
                If Not mPathExclude Is Nothing Then
                    For j = 0 To mPathExclude.Length - 1
                        mPathExclude(j).Dispose()
                    Next
                End If
                ArrayPath.RemoveAt(i)
                ArrayPathExclude.RemoveAt(i)
                ArrayBounds.RemoveAt(i)
            Next
        Else
            ' An empty layer removes its bitmap layers and the bitmaps of labels belonging to it,
            ' re-linking same-named labels first as GetListeCalques does.
            RemoveCalques()
            For Each value As DictionaryEntry In oC.mEtiquettes
                Dim MyEtiquette As MyEtiquette = value.Value
                If MyEtiquette.ParentObjet.NomCouche = NomCouche And (MyEtiquette.ParentObjet.TypeParent = Fonctions.TypeDeParent.Polygone) Then MyEtiquette.ParentObjet = Me
                Dim MyObj As Base.Divers.IEtiquettable = MyEtiquette.ParentObjet
                If MyObj Is Me Then oC.ListeBMP.Remove(MyEtiquette.ID)
            Next
        End If
        If Not ExportRegion Is Nothing Then ExportRegion.Dispose()
        oC.mListeCouches.RedrawLegende()
    End Sub

    ''' <summary>
    ''' Draws item icons into their own tiled bitmap layer; the layer is removed when no polygon has
    ''' an icon, and every named layer of this group is removed when the layer is empty.
    ''' </summary>
    Friend Sub RedrawIcones()
        If oC Is Nothing Then Exit Sub
        oC.mListeCouches.SetParentCarte(oC)
        Dim ExportRegion As System.Drawing.Region
        If oC.mListeCouches.IsDrawOnlyIntersect Then ExportRegion = oC.GetRegion
        Dim UName As String = NomCouche.ToUpper
        If Me.Count > 0 Then
            Dim result As Boolean = True
            Dim Calque As String = "ICONES DES POLYGONES " & UName
            If HasIcones() Then
                If Not oC.ListeBMP.Contains(Calque) Then oC.ListeBMP.Add(Calque, New Base.Divers.MyBMPCalque(True, Nothing))
                oC.onProgressInfoText("Dessin des icônes du groupe de polygônes: " & UName)
                Dim l As Integer = Base.Divers.MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For i = 1 To l
                    oC.onPerformStep()
                    Dim ScreenBounds As System.Drawing.Rectangle = Base.Divers.MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                    Dim Exported As Boolean = False
                    If Not oC.RectangleEncart Is Nothing Then
                        If Not ScreenBounds.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                            oC.SaveCalque(Nothing, Calque, i - 1)
                            Exported = True
                        End If
                    End If
                    If Not Exported Then
                        Dim MyImage As New Bitmap(ScreenBounds.Width, ScreenBounds.Height)
                        oC.onProgressInfoText("Dessin des icônes du groupe de polygônes: " & UName & " " & i.ToString)
                        MyImage.SetResolution(Config.CONFIG.CARTE.ImageResolution, Config.CONFIG.CARTE.ImageResolution)
                        Config.CONFIG.CARTE.ModeExport = True
                        Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(MyImage)
                        G.TranslateTransform(-ScreenBounds.X, -ScreenBounds.Y)
                        G.Clear(Color.Transparent)
                        ' After TranslateTransform the visible clip bounds are the tile rectangle
                        ' in map space, converted here to real coordinates so DrawIcones can skip
                        ' icons outside the tile.
                        Dim ReelScreenBounds As Parseur.GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(G.VisibleClipBounds)
                        G.Clear(Color.Transparent)
                        If IsDrawableZoom() Then
                            If oC.mListeCouches.IsDrawOnlyIntersect Then
                                Dim TileRegion As System.Drawing.Region = ExportRegion.Clone
                                TileRegion.Intersect(oC.mBackGround.GetRoundedRectPath)
                                G.SetClip(TileRegion, Drawing.Drawing2D.CombineMode.Intersect)
                                TileRegion.Dispose()
                            End If
                            DrawIcones(G, ReelScreenBounds.ToRectangleF)
                        End If
                        Config.CONFIG.CARTE.ModeExport = False
                        G.Dispose()
                        oC.SaveCalque(MyImage, Calque, i - 1)
                        MyImage.Dispose()
                    End If
                Next
            Else
                oC.ListeBMP.Remove(Calque)
            End If
        Else
            ' These names have to match those built by GetCalquesBase, GetListeCalques and the
            ' redraw methods, or removed layers would leave stale bitmaps.
            oC.ListeBMP.Remove("POLYGONES".ToUpper & " " & UName)
            oC.ListeBMP.Remove("ICONES DES POLYGONES".ToUpper & " " & UName)
            oC.ListeBMP.Remove("LEGENDES DU POLYGONES " & UName)
            oC.ListeBMP.Remove("DIAGRAMMES DU POLYGONES " & UName)
            oC.ListeBMP.Remove("ETIQUETTES DES POLYGONES".ToUpper & " " & UName)
            oC.ListeBMP.Remove("ANALYSE DES POLYGONES".ToUpper & " " & UName)
            oC.ListeBMP.Remove("RAPPORT STAT DES POLYGONES".ToUpper & " " & UName)
            For Each val As DictionaryEntry In oC.mEtiquettes
                Dim MyEtq As MyEtiquette = val.Value
                If MyEtq.ParentObjet.NomCouche = NomCouche And (MyEtq.ParentObjet.TypeParent = Fonctions.TypeDeParent.Polygone) Then MyEtq.ParentObjet = Me
                Dim MyObj As Base.Divers.IEtiquettable = MyEtq.ParentObjet
                If MyObj Is Me Then oC.ListeBMP.Remove(MyEtq.ID)
            Next
        End If
        If Not ExportRegion Is Nothing Then ExportRegion.Dispose()
        oC.mListeCouches.RedrawLegende()
    End Sub

    ''' <summary>
    ''' Draws every statistics report of the layer into each tile of the report bitmap layer, or
    ''' removes that layer when there are no reports.
    ''' </summary>
    Public Overrides Sub RedrawRapports()
        If oC Is Nothing Then Exit Sub
        oC.mListeCouches.SetParentCarte(oC)
        RapportStatistiques.SetParentCarte(oC, Me)
        Dim UName As String = NomCouche.ToUpper
        Dim Calque As String = "RAPPORT STAT DES POLYGONES".ToUpper & " " & UName
        If RapportStatistiques.Count > 0 Then
            If Not oC.ListeBMP.Contains(Calque) Then oC.ListeBMP.Add(Calque, New Base.Divers.MyBMPCalque(False, Nothing, mOpacite))
            oC.onProgressInfoText("Dessin du rapport statistique des polygônes :" & UName)
            Dim l As Integer = Base.Divers.MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
            For i = 1 To l
                oC.onPerformStep()
                Dim ScreenBounds As System.Drawing.Rectangle = Base.Divers.MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                Dim Exported As Boolean = False
                If Not oC.RectangleEncart Is Nothing Then
                    If Not ScreenBounds.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                        oC.SaveCalque(Nothing, Calque, i - 1)
                        Exported = True
                    End If
                End If
                If Not Exported Then
                    Dim MyImage As New Bitmap(ScreenBounds.Width, ScreenBounds.Height)
                    oC.onProgressInfoText("Dessin du rapport statistique des polygônes: " & UName & " " & i.ToString)
                    MyImage.SetResolution(Config.CONFIG.CARTE.ImageResolution, Config.CONFIG.CARTE.ImageResolution)
                    Config.CONFIG.CARTE.ModeExport = True
                    Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(MyImage)
                    G.TranslateTransform(-ScreenBounds.X, -ScreenBounds.Y)
                    G.Clear(Color.Transparent)
                    For Each s As Couches.Rapports.MyRapportStatistique In RapportStatistiques
                        Dim RName As String = s.ID.ToUpper
                        If IsDrawableZoom() Then s.Draw(G)
                    Next
                    Config.CONFIG.CARTE.ModeExport = False
                    G.Dispose()
                    oC.SaveCalque(MyImage, Calque, i - 1)
                    MyImage.Dispose()
                End If
            Next
        Else
            oC.ListeBMP.Remove(Calque)
        End If
    End Sub

    ''' <summary>
    ''' Base layer names; the list stays empty when NomCouche is Nothing or empty, since VB compares
    ''' a String with Nothing as an empty string.
    ''' </summary>
    Public Overrides Function GetCalquesBase() As System.Collections.Generic.List(Of String)
        Dim L As New Generic.List(Of String)
        If NomCouche = Nothing Then Return L
        L.Add("POLYGONES " & NomCouche.ToUpper)
        Return L
    End Function

    Public Overrides Function GetCalqueLegendeAnalyse() As String
        Return "ANALYSE DES POLYGONES " & NomCouche.ToUpper
    End Function

    Public Overrides Function GetCalqueLegendeAnalyseHisto() As String
        Return "ANALYSE DES POLYGONES HISTO " & NomCouche.ToUpper
    End Function

    ''' <summary>
    ''' Same text as the base layer name; GetListeCalques prefixes it with "LEGENDES DU " to form
    ''' the diagram legend layer name.
    ''' </summary>
    Public Overrides Function GetCalqueLegendeDiagramme() As String
        Return "POLYGONES " & NomCouche.ToUpper
    End Function

    Public Overrides Function GetCalqueLegendeDiagrammeGraph() As String
        Return "POLYGONES GRAPH " & NomCouche.ToUpper
    End Function

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF)

    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)

    End Sub

    ''' <summary>
    ''' Draws every polygon's icon when the zoom allows, opening the layer's points around the loop.
    ''' </summary>
    Public Sub DrawIcones(ByVal g As System.Drawing.Graphics)
        If IsDrawableZoom() Then
            OpenPTS()
            For Each P As MyPolygone In Me
                P.DrawIcone(g)
            Next
            ClosePTS()
        End If
    End Sub

    ''' <summary>
    ''' Same as DrawIcones(g) but hands each polygon the visible real bounds to test its icon
    ''' against.
    ''' </summary>
    Public Sub DrawIcones(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF)
        If IsDrawableZoom() Then
            OpenPTS()
            For Each P As MyPolygone In Me
                P.DrawIcone(g, RealScreenBounds)
            Next
            ClosePTS()
        End If
    End Sub

    ''' <summary>
    ''' Visible when ZoomFactor * 100 lies strictly between the two limits, e.g. 1.5 gives 150,
    ''' drawn between 0 and the upper default; without a map it is always True and otherwise falls
    ''' through to False.
    ''' </summary>
    Public Overrides Function IsDrawableZoom() As Boolean
        If oC Is Nothing Then Return True
        If oC.ZoomFactor * 100 < ZoomLimiteSup And oC.ZoomFactor * 100 > ZoomLimiteInf Then Return True
    End Function

    ''' <summary>
    ''' Returns a clone of the whole layer when any polygon lies under the point (x, y) and the zoom
    ''' allows drawing; otherwise Nothing.
    ''' </summary>
    Public Function IsOnObjects(ByVal x As Integer, ByVal y As Integer) As MyPolygones
        If IsDrawableZoom() Then
            For Each P As MyPolygone In Me
                If P.IsOnObject(x, y) Then Return Me.Clone
            Next
        End If
    End Function

    ''' <summary>
    ''' True as soon as one polygon has icons enabled with either a built-in icon type or an
    ''' existing icon file; False otherwise.
    ''' </summary>
    Public Function HasIcones() As Boolean
        For Each P As MyPolygone In Me
            If P.Back.Interieur.mIcone.IsIcone AndAlso (Not P.Back.Interieur.mIcone.Icone = Utilities.Dessin.MyBackIcone.TypeIcone.Aucune Or IO.File.Exists(P.Back.Interieur.mIcone.Filename)) Then Return True
        Next
    End Function

    ''' <summary>
    ''' Clones layer settings through the base class, copies the zoom limits, then adds a clone of
    ''' each polygon through AddMSH with both flags False.
    ''' </summary>
    Public Overrides Function Clone() As MyCoucheFactory
        Dim MyNewCouche As MyPolygones = MyBase.Clone
        MyNewCouche.mZoomLimiteInf = Me.mZoomLimiteInf
        MyNewCouche.mZoomLimiteSup = Me.mZoomLimiteSup
        For Each P As MyPolygone In Me
            MyNewCouche.AddMSH(P.Clone, False, False)
        Next
        Return MyNewCouche
    End Function

    ''' <summary>
    ''' Frees each polygon, closes the attribute table, frees the MSH source and variables, empties
    ''' the collection, then forces a garbage collection.
    ''' </summary>
    Public Overrides Sub Dispose()
        For Each P As MyPolygone In Me
            P.Dispose()
        Next
        If Not TableSELRAZO Is Nothing Then TableSELRAZO.CloseTable()
        If Not MSH Is Nothing Then MSH.Dispose()
        Variables.Dispose()
        Clear()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Applies another layer's style: diagrams, colour scheme (reopened only when it differs),
    ''' intervals and background.
    ''' </summary>
    Public Sub SetStyle(ByVal Cl As MyPolygones)
        Me.Graphs.SetStyle(Cl.Graphs)
        If Cl.SchemaDeCouleurs <> Me.SchemaDeCouleurs Then
            Me.SchemaDeCouleurs = Cl.SchemaDeCouleurs
            OuvreSchemaCouleur(Cl.SchemaDeCouleurs, False, False)
        End If
        Intervals.SetStyle(Cl.Intervals)
        Back.GetProprietesFromBackground(Cl.Back)
        ' Items are restyled from the background only when there is no classification, since
        ' intervals otherwise decide each item's background.
        If Intervals.Count = 0 Then
            ChangeProprietesItemsBordures()
            ChangeProprietesItemsInterieur()
        End If
    End Sub

    ''' <summary>
    ''' Number of entries in the layer's option panel; CalqueOptionName, CalqueSetOption and
    ''' CalqueOptionVignette handle indices 0 to 11.
    ''' </summary>
    Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
        Return 12
    End Function

    ''' <summary>
    ''' Panel label for each option; out-of-range indices return Nothing.
    ''' </summary>
    Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
        Select Case Index
            Case 0
                Return "Générales"
            Case 1
                Return "Opacité (" & mOpacite.ToString & " %)"
            Case 2
                Return "Intérieur"
            Case 3
                Return "Bordures"
            Case 4
                Return "Etiquettes"
            Case 5
                Return "Diagrammes"
            Case 6
                Return "Discrétisation"
            Case 7
                Return "Légende"
            Case 8
                ' A trailing star marks a layer with unsaved drawn changes.
                Dim s As String = "Enregistrer (.msh)"
                If IsDessine() Then
                    s &= " *"
                End If
                Return s
            Case 9
                Return "Trier"
            Case 10
                Return "Modifier"
            Case 11
                Return "Nouveau polygone"
        End Select
    End Function

    ''' <summary>
    ''' Runs the action for a panel option; dialog-based options redraw only the affected bitmap
    ''' layers and refresh the map when the dialog was accepted.
    ''' </summary>
    Public Sub CalqueSetOption(ByVal Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
        Select Case Index
            Case 0
                If Me.SetProprietes Then
                    Me.RedrawPolygones()
                    Me.RedrawEtiquettes()
                    Me.oC.RedrawBMPFinal()
                    Me.oC.Invalidate()
                End If
            Case 1
                If Me.SetOpacite Then
                    Me.oC.RedrawBMPFinal()
                    Me.oC.Invalidate()
                End If
            Case 2
                If Me.Back.SetInterieurSimple Then
                    Me.ChangeProprietesItemsInterieur()
                    Me.RedrawPolygones()
                    Me.oC.RedrawBMPFinal()
                    Me.oC.Invalidate()
                End If
            Case 3
                If Me.Back.Bord.SetBordureSimple Then
                    Me.ChangeProprietesItemsBordures()
                    Me.RedrawPolygones()
                    Me.oC.RedrawBMPFinal()
                    Me.oC.Invalidate()
                End If
            Case 4
                Me.SetEtiquettes(True)
            Case 5
                Me.SetDiagrammes(Me.Graphs.TypeGraph)
            Case 6
                If DirectCast(Me, Base.Divers.IDiscretisable).SetClasseQuartile() Then
                    Me.RedrawPolygones()
                    Me.RedrawLegende()
                    Me.oC.RedrawBMPFinal()
                    Me.oC.Invalidate()
                End If
            Case 7
                If DirectCast(Me, Base.Divers.IDiscretisable).Intervals.SetLegende Then
                    Me.RedrawLegende()
                    Me.oC.RedrawBMPFinal()
                    Me.oC.Invalidate()
                End If
            Case 8
                ' Layer and item points are opened before saving, and SaveAs is told they are
                ' open.
                Me.OpenPTS()
                Me.OpenPTSItems()
                Me.SaveAs(Me.NomCouche, Me.oC, True, False)
            Case 9
                Me.TriMSH()
            Case 10
                Me.ModifyItem()
            Case 11
                Me.AddNewItem()
        End Select
    End Sub

    ''' <summary>
    ''' Draws the W by H thumbnail shown next to a panel option, mostly a named symbol, while
    ''' options 2 and 3 preview the current fill and border.
    ''' </summary>
    Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Drawing.Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
        Dim MyBMP As Bitmap = New Bitmap(CInt(W), CInt(H))
        Dim MyG As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(MyBMP)
        MyG.Clear(Color.Transparent)
        ' The drawing zone is 4 pixels narrower than the thumbnail.
        Dim MyZone As New RectangleF(0, 0, W - 4, H)
        Select Case Index
            Case 0
                Config.Symboles.MySymbole.DrawMIS(MyG, "Polygone", True, MyZone)
            Case 1 'opacite
                Config.Symboles.MySymbole.DrawMIS(MyG, "Loupe", True, MyZone)
            Case 2
                'Rectangle et Remplissage
                Dim MyGP2 As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
                MyGP2.AddRectangle(MyZone)
                Me.Back.Interieur.Draw(MyG, MyGP2)
                MyGP2.Dispose()
            Case 3
                'Dessin d'une ligne
                Dim MyGP As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
                MyGP.AddLine(0, CSng(H / 2), W, CSng(H / 2))
                Me.Back.Bord.Draw(MyG, MyGP, False)
                MyGP.Dispose()
            Case 4
                Config.Symboles.MySymbole.DrawMIS(MyG, "Texte", True, MyZone)
            Case 5
                Config.Symboles.MySymbole.DrawMIS(MyG, "Barres3D", True, MyZone)
            Case 6
                Config.Symboles.MySymbole.DrawMIS(MyG, "Discretisation", True, MyZone)
            Case 7
                Config.Symboles.MySymbole.DrawMIS(MyG, "Legende", True, MyZone)
            Case 8
                Config.Symboles.MySymbole.DrawMIS(MyG, "Disquette", True, MyZone)
            Case 9
                Config.Symboles.MySymbole.DrawMIS(MyG, "Tri", True, MyZone)
            Case 10
                Config.Symboles.MySymbole.DrawMIS(MyG, "CarteSelection", True, MyZone)
            Case 11
                Config.Symboles.MySymbole.DrawMIS(MyG, "PolygoneAdd", True, MyZone)
        End Select
        MyG.Dispose()
        Return MyBMP
    End Function

    ''' <summary>
    ''' 36 pixels of header plus 16 per option: 36 + 16 * 12 = 228.
    ''' </summary>
    Public Function CalqueHeight() As Short Implements Base.Divers.ICalque.CalqueHeight
        Return 36 + 16 * CalqueNbOption()
    End Function

    Public Function CalqueOptionHeight() As Short Implements Base.Divers.ICalque.CalqueOptionHeight
        Return 16
    End Function

    ''' <summary>
    ''' Inverse of the layout above: x = 70 gives Int(34 / 16) = 2, the interior option; any x below
    ''' 36 gives -1, since Int rounds down.
    ''' </summary>
    Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements Base.Divers.ICalque.CalqueIndexFromX
        Return Int((x - 36) / 16)
    End Function

    ''' <summary>
    ''' Opens the non-modal drawing form to create a new polygon in this layer.
    ''' </summary>
    Public Sub AddNewItem() Implements Selrazo.Carte.Base.Divers.IDrawable.AddNewItem
        Dim Form As New Formes.Dessin.Polygones.DessinPolygonesIdentifiant(oC.CarteControl.AppliForm, oC.CarteControl, Me)
        Form.Show()
    End Sub

    ''' <summary>
    ''' Opens the drawing form on the polygon with this identifier; an unknown ID does nothing.
    ''' </summary>
    Public Sub ModifyItem(ByVal ID As String) Implements Selrazo.Carte.Base.Divers.IDrawable.ModifyItem
        If ItemExiste(ID) Then
            Dim Form As New Formes.Dessin.Polygones.DessinPolygonesIdentifiant(oC.CarteControl.AppliForm, oC.CarteControl, Me, Me.Item(ID))
            Form.Show()
        End If
    End Sub

    ''' <summary>
    ''' Editing needs exactly one selected polygon; none or several show a warning instead.
    ''' </summary>
    Public Sub ModifyItem() Implements Selrazo.Carte.Base.Divers.IDrawable.ModifyItem
        If SelectedIDs.Count = 0 Then
            Config.LANGMESSAGES.GetAvertissement("Carte.170")
        ElseIf SelectedIDs.Count = 1 Then
            ModifyItem(Me.Item(SelectedIDs(0)).Identifiant)
        Else
            Config.LANGMESSAGES.GetAvertissement("Carte.169")
        End If
    End Sub

End Class
End Namespace
