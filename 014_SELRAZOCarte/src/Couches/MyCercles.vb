' Manages a map layer of circle items: it holds the style and settings they share, pushes those
' settings to every item, and renders the items as tiled bitmaps on the parent map. The parent map
' (oC) must be attached through SetParentCarte or Carte before any drawing, saving or label
' listing, because nearly every method reads its control, bitmap list, projection or zoom. A
' quadtree (TreeQuadIndex) is built over the items and narrows the candidates for region selection
' and for each tile drawn. When it is absent, every item is a candidate. Saving writes a .msh
' geometry file through MyMIGtoMSH and keeps a companion .selrazo attribute table in step with
' each item's IndexPostionDansFichier. The ICalque members expose ten menu options, each of which
' edits a setting and then redraws only the bitmaps it affects.
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config

Namespace Couches
    ''' <summary>
    ''' Iterating Me or calling Item(i) yields MyCercle objects, so the collection holds circles
    ''' only. The map reference oC is shared with the items and legends through SetParentCarte.
    ''' </summary>
    Public Class MyCercles : Inherits MyCoucheFactory : Implements Base.Divers.ICalque
        ''' <summary>
        ''' Width and Tension are copied between layers by GetProprietesFromCercles and Clone. They
        ''' are not read anywhere else in this class.
        ''' </summary>
        Public Width As Integer
        Public Tension As Single
        ''' <summary>
        ''' Index into Variables of the variable that drives circle radii, or -1 when none does.
        ''' DataBind re-resolves it by variable name, and SetSupprimeVar shifts it when a variable
        ''' is deleted.
        ''' </summary>
        Public mRayonIndex As Integer
        Public IsRecreerSelrazo As Boolean
        ''' <summary>
        ''' Zoom bounds are expressed as percentages. IsDrawableZoom compares them against
        ''' ZoomFactor * 100 with strict inequalities.
        ''' </summary>
        Public mZoomLimiteSup, mZoomLimiteInf As Double
        ''' <summary>
        ''' Set only while ReBuildSpatialIndexAsync is filling a new tree. It stops
        ''' ReBuildSpatialIndex(Cs, ...) from starting a second build, and it is cleared again when
        ''' an insert fails.
        ''' </summary>
        Private IsTreeQuadLoading As Boolean
        Public Sub New()
            MyBase.New()
            Width = 1
            Tension = 0.0F
            mRayonIndex = -1
            IsRecreerSelrazo = False
            ' With these defaults the layer is drawn at any zoom percent strictly between 0 and
            ' 100000000.
            mZoomLimiteSup = 100000000.0
            mZoomLimiteInf = 0.0
            IsTreeQuadLoading = False
            ' Layer-wide background. Items receive clones of it through SetProprietesTo, and
            ' HasBackgroundChanged falls back to it when no legend class supplies one.
            Back = New MyBackground("Legende")
        End Sub
        ''' <summary>
        ''' Works out which background item Ob should carry under the current classification: a
        ''' numeric interval, a category, or the missing-value style. It returns True when the
        ''' item's own Back differs, so the caller knows the item must be restyled. The starting
        ''' value is the layer Back, which is kept when no class matches or when no classification
        ''' variable is set (ValeurIndex = -1).
        ''' </summary>
        Public Overrides Function HasBackgroundChanged(ByVal Ob As MyCoucheItemFactory) As Boolean
            Dim OldBack As MyBackground
            OldBack = Back
            If ValeurIndex > -1 Then
                If ValueType = Fonctions.TypeValeur.Numerique Then
                    Dim hasSymbole As Boolean = False
                    ' Whether missing values use the layer background depends only on the first
                    ' legend entry's IsSymbole flag.
                    If Intervals.Count > 0 Then
                        hasSymbole = Intervals.mLegends.Item(0).IsSymbole
                    End If
                    If Ob.IsMissing = False Then
                        Dim i As Integer
                        Dim Vmax As Double
                        Dim Vmin As Double
                        For i = 0 To Intervals.Count - 1
                            Vmin = Intervals.Item(i).Stat.VraiMin
                            Vmax = Intervals.Item(i).Stat.VraiMax
                            ' Intervals are half-open and the first match wins. For example, with
                            ' [0,10) and [10,20), a value of 10 falls in the second class. A value
                            ' of 20 matches neither, so OldBack stays the layer Back.
                            If CDbl(Ob.Valeur) >= Vmin And CDbl(Ob.Valeur) < Vmax Then
                                ' A legend drawn as a symbol does not colour the circle itself, so
                                ' the plain layer background is expected instead.
                                If Intervals.mLegends.Item(i).IsSymbole = False Then
                                    OldBack = Intervals.mLegends.Item(i).mLeg.Back
                                Else
                                    OldBack = Back
                                End If
                                Exit For
                            End If
                        Next
                    Else
                        If hasSymbole Then
                            OldBack = Back
                        Else
                            OldBack = Intervals.BackManquant
                        End If
                    End If
                ElseIf ValueType = Fonctions.TypeValeur.Categorielle Then
                    Dim hasSymbole As Boolean = False
                    Dim i As Integer
                    ' The loop has no Exit For, so when several intervals carry the same category,
                    ' the last matching one decides OldBack.
                    For i = 0 To Intervals.Count - 1
                        ' Blank categories and the "," entry are skipped and can never match an
                        ' item.
                        If Intervals.Item(i).Categorie <> "" And Intervals.Item(i).Categorie <> "," Then
                            If Intervals.Item(i).Categorie = Ob.Categorie Then
                                If Intervals.mLegends.Item(i).IsSymbole = False Then
                                    OldBack = Intervals.mLegends.Item(i).mLeg.Back
                                Else
                                    hasSymbole = True
                                    OldBack = Back
                                End If
                            End If
                        End If
                    Next
                    ' This check runs after the category loop, so a missing item always ends on
                    ' the missing-value or layer background. hasSymbole is only True here if a
                    ' symbol interval matched the item's category first.
                    If Ob.IsMissing Then
                        If hasSymbole Then
                            OldBack = Back
                        Else
                            OldBack = Intervals.BackManquant
                        End If
                    End If
                End If
            End If
            ' OrElse keeps Egale from being called with Nothing. A missing expected background
            ' counts as a change.
            If OldBack Is Nothing OrElse Ob.Back.Egale(OldBack) = False Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Backing field for the parent map. SauverMSHSelection also sets it directly on a
        ''' temporary layer.
        ''' </summary>
        Private oC As Base.MyCartes
        Public Overrides Property Carte() As Base.MyCartes
            Get
                Return oC
            End Get
            Set(ByVal Value As Base.MyCartes)
                oC = Value
            End Set
        End Property
        ''' <summary>
        ''' Forwards to the map's control (mP). With no map attached, the getter returns Nothing and
        ''' the setter is ignored.
        ''' </summary>
        Public Overrides Property CarteControl() As CartesControl
            Get
                If oC IsNot Nothing Then
                    Return oC.mP
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As CartesControl)
                If oC IsNot Nothing Then
                    oC.mP = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Falls back to a new, default MyTriPoint when Item gives Nothing for the index.
        ''' </summary>
        Public Overrides Function GetPosition(ByVal Index As Integer) As MyTriPoint
            Dim mC As MyCercle
            mC = Item(Index)
            If mC IsNot Nothing Then
                Return mC.GetPosition
            End If
            Return New MyTriPoint
        End Function
        ''' <summary>
        ''' When Carte is unset, the Get ends without a Return and so yields Nothing. Assignments
        ''' through the setter have no effect.
        ''' </summary>
        Public Overrides Property CarteBounds() As MyRectangleF
            Get
                If Carte IsNot Nothing Then
                    Return Carte.Bounds
                End If
            End Get
            Set(ByVal value As MyRectangleF)

            End Set
        End Property
        Public Overrides ReadOnly Property TypeParent() As Fonctions.TypeDeParent
            Get
                Return Fonctions.TypeDeParent.Cercle
            End Get
        End Property
        ''' <summary>
        ''' Gives the item its own clone of the layer background rather than the layer's instance.
        ''' </summary>
        Public Overrides Sub SetProprietesTo(ByRef R As MyCoucheItemFactory)
            R.Back = DirectCast(Back.Clone, MyBackground)
        End Sub
        ''' <summary>
        ''' Copies a whole layer's display settings, as done after the properties dialog closes with
        ''' OK. ChangeProprietesItems then pushes them to every item. Opacity is read from the
        ''' source's mOpacite field but assigned through the Opacite property.
        ''' </summary>
        Public Sub GetProprietesFromCercles(ByVal R As MyCercles)
            Back = DirectCast(R.Back.Clone, MyBackground)
            LabelCouche = R.LabelCouche
            Opacite = R.mOpacite
            mZoomLimiteInf = R.mZoomLimiteInf
            mZoomLimiteSup = R.mZoomLimiteSup
            Width = R.Width
            Tension = R.Tension
            ChangeProprietesItems()
        End Sub
        ''' <summary>
        ''' Adopts an item's background as the layer style and reapplies it to all items.
        ''' </summary>
        Public Sub GetProprietesFromCercle(ByRef R As MyCercle)
            Back = DirectCast(R.Back.Clone, MyBackground)
            ChangeProprietesItems()
        End Sub
        Public Sub Remove(ByVal Index As Integer)
            ' Out-of-range indexes are ignored, and any exception from RemoveAt is swallowed, so
            ' the call never reports failure.
            If Index >= 0 And Index < Count Then
                Try
                    RemoveAt(Index)
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Re-attaches the map and every parent pointer: legends, each item, graphs and quadtree
        ''' objects. The tree objects are covered too because GetTreeQuadIndex can borrow a tree
        ''' built by another layer, whose objects would otherwise point to that layer. RedrawCercles
        ''' and ReBuildSpatialIndex(Cs, ...) rely on this having run.
        ''' </summary>
        Public Overrides Sub SetParentCarte(ByVal Cs As Base.MyCartes)
            oC = Cs
            Intervals.mLegends.SetParent(Cs, Me)
            Dim M As MyCercle
            For Each M In Me
                M.Parent = Me
            Next
            Graphs.SetParentCarte(Me)
            If TreeQuadIndex IsNot Nothing Then
                For Each oB In TreeQuadIndex.GetAllObjects
                    DirectCast(oB, MyCercle).Parent = Me
                Next
            End If
        End Sub
        ''' <summary>
        ''' The field is always updated, but items are only told when Index &gt;= 0. Passing -1
        ''' therefore leaves every item on its previous radius variable.
        ''' </summary>
        Public Sub SetVarRayonIndex(ByVal Index As Integer)
            Dim C As MyCercle
            mRayonIndex = Index
            If Index > -1 Then
                For Each C In Me
                    C.SetVarRayonIndex(Index)
                Next
            End If
        End Sub
        Public Sub SetRayon(ByVal R As Double)
            Dim C As MyCercle
            For Each C In Me
                C.SetRayon(R)
            Next
        End Sub
        ''' <summary>
        ''' Returns the Row IDs of items that relate to any rectangle in RFList under the chosen
        ''' rule. The centroid rule tests the centre of the item's bounds, inclusion needs the whole
        ''' bounds inside one rectangle, and intersection needs any overlap. An empty RFList leaves
        ''' the inner loops with nothing to test, so the result is empty.
        ''' </summary>
        Public Overrides Function SelectRegion(ByVal RFList As List(Of MyRectangleF), ByVal Inter As Fonctions.TypeIntersection) As Config.Index.MyRowIDArray
            Dim NewArray As Index.MyRowIDArray
            NewArray = New Index.MyRowIDArray
            Dim List As List(Of IQuadObject)
            Dim RF As New MyRectangleF
            If RFList.Count > 0 Then
                ' The first rectangle is cloned so the Union calls below do not enlarge the
                ' caller's rectangle.
                RF = CType(RFList(0).Clone, MyRectangleF)
            End If
            Dim i As Integer
            For i = 1 To RFList.Count - 1
                RF.Union(RFList(i))
            Next
            ' The quadtree is queried once with the union of all rectangles as a coarse filter.
            ' The exact per-rectangle tests below then discard items that fall between separate
            ' rectangles.
            If TreeQuadIndex IsNot Nothing Then
                List = TreeQuadIndex.Query(RF)
            Else
                List = New List(Of IQuadObject)
                For i = 0 To Count - 1
                    List.Add(Item(i))
                Next
            End If
            Select Case Inter
                Case Fonctions.TypeIntersection.Centroid
                    OpenPTS()
                    Dim j As Integer
                    For i = 0 To List.Count - 1
                        Dim VC As MyCercle
                        Dim R As MyRectangleF
                        Dim G As MyTriPoint
                        VC = List(i)
                        R = VC.Bounds
                        G = R.Centre
                        For j = 0 To RFList.Count - 1
                            If RFList(j).Contains(G) = True Then
                                ' Exit For keeps each item's Row from being added more than once
                                ' when several rectangles contain it.
                                NewArray.Add(List(i).Row)
                                Exit For
                            End If
                        Next
                    Next
                    ClosePTS()
                Case Fonctions.TypeIntersection.Inclusion
                    Dim j As Integer
                    For i = 0 To List.Count - 1
                        Dim VC As MyCercle
                        Dim R As MyRectangleF
                        VC = List(i)
                        R = VC.Bounds
                        For j = 0 To RFList.Count - 1
                            If RFList(j).Contains(R) = True Then
                                NewArray.Add(List(i).Row)
                                Exit For
                            End If
                        Next
                    Next
                Case Fonctions.TypeIntersection.Intersection
                    Dim j As Integer
                    For i = 0 To List.Count - 1
                        Dim VC As MyCercle
                        Dim R As MyRectangleF
                        VC = List(i)
                        R = VC.Bounds
                        For j = 0 To RFList.Count - 1
                            If RFList(j).IntersectWith(R) = True Then
                                NewArray.Add(List(i).Row)
                                Exit For
                            End If
                        Next
                    Next
            End Select
            Return NewArray
        End Function

        ''' <summary>
        ''' Shows the properties dialog for this layer. On OK it copies the dialog's edited layer
        ''' and label text, then returns True. Cancel returns False, and with no map attached the
        ''' function ends without a Return, which also gives False.
        ''' </summary>
        Public Overrides Function SetProprietes() As Boolean
            Dim BDF As Formes.Dessin.Cercles.DessinCerclesProprietes
            If oC IsNot Nothing Then
                BDF = New Formes.Dessin.Cercles.DessinCerclesProprietes(oC, Me)
                If BDF.ShowDialog <> DialogResult.OK Then
                    BDF.Close()
                    Return False
                Else
                    GetProprietesFromCercles(BDF.mCercles)
                    LabelCouche = BDF.LabelCouche.Text
                    BDF.Close()
                    Return True
                End If
            End If
        End Function

        ''' <summary>
        ''' Rebuilds the quadtree from every item. Cells are 100 x 100 for projected east/north or
        ''' longitude/latitude coordinates and 1 x 1 otherwise. The previous tree is replaced as
        ''' soon as the new one is constructed, so queries see a partly filled tree until the
        ''' inserts finish.
        ''' </summary>
        Public Overloads Overrides Sub ReBuildSpatialIndex()
            Dim TailleCase As MyTriPoint = New MyTriPoint(1, 1)
            If oC IsNot Nothing AndAlso oC.Projection Is Nothing = False Then
                If oC.Projection.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                    TailleCase = New MyTriPoint(100, 100)
                End If
            End If
            TreeQuadIndex = New MyQuadTripointIndex(Of IQuadObject)(TailleCase, 0, True)
            OpenPTS()
            Dim j As Integer
            For j = 0 To Count - 1
                TreeQuadIndex.Insert(Item(j))
            Next
            ClosePTS()
        End Sub
        ''' <summary>
        ''' Despite the name, this runs the synchronous full rebuild on the calling thread.
        ''' </summary>
        Public Overloads Overrides Sub LoadAsyncSpatialIndex()
            ReBuildSpatialIndex()
        End Sub
        ''' <summary>
        ''' Fills a local tree and assigns TreeQuadIndex only after every insert succeeds, so
        ''' readers never see a half-built index. If an insert throws, the old index is kept and the
        ''' flag is cleared. Points are opened only when they were not already open, which leaves
        ''' the caller's open state as it found it.
        ''' </summary>
        Public Overloads Sub ReBuildSpatialIndexAsync()
            Dim TailleCase As MyTriPoint = New MyTriPoint(1, 1)
            If oC IsNot Nothing AndAlso oC.Projection Is Nothing = False Then
                If oC.Projection.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                    TailleCase = New MyTriPoint(100, 100)
                End If
            End If
            IsTreeQuadLoading = True
            Dim nTree As MyQuadTripointIndex(Of IQuadObject)
            nTree = New MyQuadTripointIndex(Of IQuadObject)(TailleCase, 0, True)
            Dim hasOpenPTS As Boolean
            hasOpenPTS = IsOpenPTS
            If Not hasOpenPTS Then
                OpenPTS()
            End If
            Dim j As Integer
            For j = 0 To Count - 1
                Try
                    nTree.Insert(Item(j))
                Catch ex As Exception
                    IsTreeQuadLoading = False
                    Exit Sub
                End Try
            Next
            If Not hasOpenPTS Then
                ClosePTS()
            End If
            IsTreeQuadLoading = False
            TreeQuadIndex = nTree
        End Sub
        ''' <summary>
        ''' Called when the view changes. Without a tree, it starts one full build unless another
        ''' build is already in progress. Note the branches: IsAsync = True leads to the plain
        ''' rebuild, and False leads to ReBuildSpatialIndexAsync. With an existing tree, it replaces
        ''' the tree with one holding only the items inside VisibleReelBounds. Items outside that
        ''' area then stay out of later queries until the index is rebuilt from all items.
        ''' </summary>
        Public Overrides Sub ReBuildSpatialIndex(ByVal Cs As Base.Divers.ICarte, ByVal VisibleReelBounds As MyRectangleF, ByVal IsAsync As Boolean)
            Dim List As List(Of IQuadObject)
            SetParentCarte(Cs)
            If TreeQuadIndex Is Nothing Then
                If Not IsTreeQuadLoading Then
                    If IsAsync Then
                        LoadAsyncSpatialIndex()
                    Else
                        ReBuildSpatialIndexAsync()
                    End If
                End If
            Else
                Dim TailleCase As MyTriPoint = New MyTriPoint(1, 1)
                If oC IsNot Nothing AndAlso oC.Projection Is Nothing = False Then
                    If oC.Projection.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                        TailleCase = New MyTriPoint(100, 100)
                    End If
                End If
                Dim nTree As MyQuadTripointIndex(Of IQuadObject)
                nTree = New MyQuadTripointIndex(Of IQuadObject)(TailleCase, 0, True)

                ' Candidates come from the current tree, which may itself already be limited to an
                ' earlier visible area.
                List = TreeQuadIndex.Query(VisibleReelBounds)
                OpenPTS()
                Dim j As Integer
                For j = 0 To List.Count - 1
                    Dim C As MyCercle
                    C = List(j)
                    nTree.Insert(C)
                Next
                ClosePTS()
                TreeQuadIndex = nTree
            End If
        End Sub
        ''' <summary>
        ''' Shares, rather than rebuilds, the tree of the same-named circle layer on another map.
        ''' When no such layer exists, the current tree is kept.
        ''' </summary>
        Public Overrides Sub GetTreeQuadIndex(ByVal Cs As Base.MyCartes)
            Dim CS2 As MyCercles
            CS2 = Cs.Cercles.Item(NomCouche)
            If CS2 IsNot Nothing Then
                TreeQuadIndex = CS2.TreeQuadIndex
            End If
        End Sub
        Public Overrides Sub OrienteClockWise()

        End Sub

        ''' <summary>
        ''' Lists the bitmap layer names this layer owns: fixed prefixes followed by the upper-cased
        ''' layer name, the analysis and diagram legend names, and the IDs of labels attached to
        ''' this layer. It requires oC to be set, because it walks oC.mEtiquettes.
        ''' </summary>
        Public Overrides Function GetListeCalques() As MyStringArray
            Dim Tab As MyStringArray
            Dim Nom As String
            Tab = New MyStringArray
            Nom = NomCouche.ToUpper
            Tab.Add("CERCLES".ToUpper & " " & Nom)
            Tab.Add("ICONES DES CERCLES".ToUpper & " " & Nom)
            Tab.Add("ETIQUETTES DES CERCLES".ToUpper & " " & Nom)
            Tab.Add("RAPPORT STAT DES CERCLES".ToUpper & " " & Nom)
            Tab.Add(GetCalqueLegendeAnalyse)
            Tab.Add(GetCalqueLegendeAnalyseHisto)
            Tab.Add("LEGENDES DU " & GetCalqueLegendeDiagramme)
            Tab.Add("LEGENDES DU " & GetCalqueLegendeDiagrammeGraph)
            Tab.Add("DIAGRAMMES DU " & GetCalqueLegendeDiagramme)
            'Autre
            Dim EtiquetteDE As DictionaryEntry
            Dim c1 As MyEtiquette
            For Each EtiquetteDE In oC.mEtiquettes
                c1 = EtiquetteDE.Value
                ' Labels whose parent has the same layer name and is a circle layer are re-pointed
                ' to this instance first. That way, labels still referring to an earlier copy of
                ' the layer, such as one made by Clone, are counted.
                If c1.ParentObjet.NomCouche = NomCouche And c1.ParentObjet.TypeParent = Fonctions.TypeDeParent.Cercle Then
                    c1.ParentObjet = Me
                End If
                Dim EI As Base.Divers.IEtiquettable
                EI = c1.ParentObjet
                If EI Is Me Then
                    Tab.Add(c1.ID)
                End If
            Next
            Return Tab
        End Function
        ''' <summary>
        ''' Unions the map-space bounds of all items, skipping degenerate ones with zero width or
        ''' height. The result is Nothing when no map is attached or no item has usable bounds. The
        ''' first usable rectangle object itself becomes the accumulator that Union grows.
        ''' </summary>
        Public Overrides Function GetCarteBounds() As MyRectangleF
            Dim B As MyRectangleF
            Dim I As MyCercle
            Dim B2 As MyRectangleF
            If oC Is Nothing = False Then
                For Each I In Me
                    B2 = I.GetCarteBounds
                    If Not (B2.Width = 0 Or B2.Height = 0) Then
                        If B Is Nothing Then
                            B = B2
                        Else
                            B.Union(B2)
                        End If
                    End If
                Next
            End If
            Return B
        End Function
        ''' <summary>
        ''' Same accumulation as GetCarteBounds, but over the items' real-coordinate Bounds.
        ''' </summary>
        Public Overrides Function GetReelBounds() As MyRectangleF
            Dim B As MyRectangleF
            Dim I As MyCercle
            Dim RB As MyRectangleF
            If oC Is Nothing = False Then
                For Each I In Me
                    RB = I.Bounds
                    If Not (RB.Width = 0 Or RB.Height = 0) Then
                        If B Is Nothing Then
                            B = RB
                        Else
                            B.Union(RB)
                        End If
                    End If
                Next
            End If
            Return B
        End Function
        ''' <summary>
        ''' Shows the zoom dialog. On OK it stores the new upper and lower bounds as entered in
        ''' percent, then returns True.
        ''' </summary>
        Public Overrides Function SetZoomProprietes() As Boolean
            Dim ZP As Formes.Proprietes.ZoomProprietes
            ZP = New Formes.Proprietes.ZoomProprietes(Me)
            If ZP.ShowDialog() <> DialogResult.OK Then
                Return False
            Else
                ZoomLimiteSup = CDbl(ZP.ZoomSup.Value)
                ZoomLimiteInf = CDbl(ZP.ZoomInf.Value)
                Return True
            End If
        End Function
        Public Overrides Property ZoomLimiteSup() As Double
            Get
                Return mZoomLimiteSup
            End Get
            Set(ByVal Value As Double)
                mZoomLimiteSup = Value
            End Set
        End Property
        Public Overrides Property ZoomLimiteInf() As Double
            Get
                Return mZoomLimiteInf
            End Get
            Set(ByVal Value As Double)
                mZoomLimiteInf = Value
            End Set
        End Property

        ''' <summary>
        ''' Reopens the attribute table and rebinds it through the base class. The radius variable
        ''' is remembered by name before the rebind and looked up again afterwards, because its
        ''' position in the new variable list can change. The control is told about the radius
        ''' variable, items get the new index, and the map is redrawn when Redessine is True. The
        ''' map is invalidated in every case where a table exists.
        ''' </summary>
        Public Overloads Sub DataBind(ByVal Redessine As Boolean)
            If TableSELRAZO Is Nothing = False Then
                TableSELRAZO.CloseTable()
                ' Assigning the path to itself runs the Fichier setter again after the table has
                ' been closed.
                TableSELRAZO.Fichier = TableSELRAZO.Fichier
                Dim IdxRayon As Integer
                Dim VarRayon As String
                IdxRayon = mRayonIndex
                VarRayon = ""
                If IdxRayon >= 0 Then
                    VarRayon = Variables.Item(IdxRayon).Nom
                End If
                MyBase.DataBind(False)
                If IdxRayon >= 0 Then
                    Try
                        ' Failures in the control notification are ignored, so the index is still
                        ' re-resolved below.
                        oC.mP.onChangeRayonCercleVar(VarRayon)
                    Catch ex As Exception

                    End Try
                    mRayonIndex = TableSELRAZO.mVariables.IndiceVariable(VarRayon)
                End If
                SetVarRayonIndex(mRayonIndex)
                If Redessine Then
                    ReDrawIA()
                    Carte.RedrawBMPFinal()
                End If
                Carte.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Keeps mRayonIndex pointing at the same variable after one is deleted. Deleting the
        ''' radius variable itself resets the index to -1, and deleting an earlier one shifts it
        ''' down. For example, with mRayonIndex = 4, deleting the variable at index 1 gives 3.
        ''' </summary>
        Public Overloads Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean)
            MyBase.SetSupprimeVar(NomVar, Redessine)
            If mRayonIndex > -1 Then
                Dim IdxIdent As Integer
                IdxIdent = Variables.IndiceVariable(NomVar)
                If IdxIdent = mRayonIndex Then
                    mRayonIndex = -1
                ElseIf IdxIdent < mRayonIndex Then
                    mRayonIndex -= 1
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes a new attribute table with one row per item in current collection order, then
        ''' copies it to Path. Returns False without writing when there is no table or its file is
        ''' missing. The new file is built under a free temporary name so the old table can still be
        ''' read row by row while it is written.
        ''' </summary>
        Public Overrides Function RecreerTableSELRAZO(ByVal Path As String) As Boolean
            Dim Fich As String
            If TableSELRAZO IsNot Nothing AndAlso IO.File.Exists(TableSELRAZO.Fichier) Then
                Fich = Config.Fonctions.GetFreeFile("TEMP", "_TempCercles", "selrazo")
                Dim TNew As Data.MyTable
                TNew = New Data.MyTable
                TNew.NouveauFichier = Fich
                Dim MyVar As Parseur.MyVariables
                MyVar = TableSELRAZO.VariablesAttributs
                If IDIndex > -1 Then
                    Dim Lg As Integer
                    ' The identifier column is widened to fit the longest identifier. For example,
                    ' a declared length of 8 with a 12-character identifier becomes 12.
                    Lg = MyVar.Item(IDIndex).Longueur
                    Dim j As Integer
                    Dim Ce As MyCercle
                    For j = 0 To Count - 1
                        Ce = Item(j)
                        If Ce.Identifiant.Length > Lg Then
                            Lg = Ce.Identifiant.Length
                        End If
                    Next
                    MyVar.Item(IDIndex).Longueur = Lg
                End If
                TNew.InitTab(MyVar)
                Dim i As Integer
                Dim C As MyCercle
                Dim str() As String
                For i = 0 To Count - 1
                    C = Item(i)
                    If C.IsDessine Then
                        ' Items flagged as drawn have no row of their own, so row 1 serves as a
                        ' template and only the identifier column is replaced. The flag is then
                        ' cleared.
                        str = TableSELRAZO.RecupLigneTexte(1)
                        If IDIndex > -1 Then
                            str(IDIndex) = C.Identifiant
                        End If
                        C.IsDessine = False
                    Else
                        ' Rows are numbered 1..N. A stored position outside that range falls back
                        ' to row 1, just as new items do.
                        If C.IndexPostionDansFichier <= TableSELRAZO.N And C.IndexPostionDansFichier > 0 Then
                            str = TableSELRAZO.RecupLigneTexte(C.IndexPostionDansFichier)
                        Else
                            str = TableSELRAZO.RecupLigneTexte(1)
                        End If
                    End If
                    ' Items are renumbered so that each item's stored position matches its row in
                    ' the new file.
                    C.IndexPostionDansFichier = i + 1
                    If IDIndex > -1 Then
                        str(IDIndex) = C.Identifiant
                    End If
                    MyVar.SetValues(str)
                    TNew.RempliTab(MyVar, True)
                Next
                TNew.RempliFin()
                TableSELRAZO.CloseTable()
                ' Overwrites any existing file at Path before the temporary copy is deleted.
                IO.File.Copy(Fich, Path, True)
                IO.File.Delete(Fich)
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Asks for a file name and exits with nothing changed on cancel. Every branch that
        ''' renumbers positions to 1..Count passes True to Save. The branches that reuse or rebuild
        ''' the .selrazo file pass False.
        ''' </summary>
        Public Overrides Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As Base.MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean)
            ' Shows a save dialog, writes the .msh file and its .selrazo table under the chosen
            ' name, then reloads the layer from what was written.
            Dim Sf As Windows.Forms.Librairies.SaveFile
            Dim ON1 As String

            Sf = New Windows.Forms.Librairies.SaveFile
            Sf.NomFichier = NomGR
            Sf.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
            Sf.IsValideNameCouche = True
            If Sf.ShowDialog <> DialogResult.OK Then
                Exit Sub
            End If
            ' Base path without extension. The .selrazo and .msh names are both derived from it.
            ON1 = Sf.FileNameWithoutExtension
            Dim Convertisseur As Formats.MSH.MyMIGtoMSH
            Convertisseur = New Formats.MSH.MyMIGtoMSH
            Try
                ' The branch depends on the drawn-item flags. If every item is new, there is no
                ' old row to keep. If only some are new and the old table file exists, the table
                ' is rebuilt row by row, falling back to copying the old file when rebuilding
                ' returns False. If none are new, the existing file is copied unchanged.
                If IsDessine() Then
                    If IsAllDessine() Then
                        Dim i As Integer
                        For i = 0 To Count - 1
                            Item(i).IndexPostionDansFichier = i + 1
                        Next
                        Convertisseur.Save(ON1, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                    Else
                        If TableSELRAZO IsNot Nothing Then
                            If IO.File.Exists(TableSELRAZO.Fichier) = False Then
                                Dim i As Integer
                                For i = 0 To Count - 1
                                    Item(i).IndexPostionDansFichier = i + 1
                                Next
                                Convertisseur.Save(ON1, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            Else
                                If RecreerTableSELRAZO(ON1 & ".selrazo") = False Then
                                    IO.File.Copy(TableSELRAZO.Fichier, ON1 & ".selrazo", True)
                                End If
                                Convertisseur.Save(ON1, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            Dim i As Integer
                            For i = 0 To Count - 1
                                Item(i).IndexPostionDansFichier = i + 1
                            Next
                            Convertisseur.Save(ON1, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                Else
                    If TableSELRAZO IsNot Nothing Then
                        If IO.File.Exists(TableSELRAZO.Fichier) = False Then
                            Dim i As Integer
                            For i = 0 To Count - 1
                                Item(i).IndexPostionDansFichier = i + 1
                            Next
                            Convertisseur.Save(ON1, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        Else
                            ' The names are compared case-insensitively so a table is not copied
                            ' onto itself when saving back to its own name.
                            If TableSELRAZO.Fichier.ToLower <> ON1.ToLower & ".selrazo" Then
                                IO.File.Copy(TableSELRAZO.Fichier, ON1 & ".selrazo", True)
                            End If
                            Convertisseur.Save(ON1, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else
                        Dim i As Integer
                        For i = 0 To Count - 1
                            Item(i).IndexPostionDansFichier = i + 1
                        Next
                        Convertisseur.Save(ON1, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                    End If
                End If
                ' After saving, the table is reopened on the new .selrazo file and the draw flags
                ' are cleared, so later edits refer to the saved file.
                If IO.File.Exists(ON1 & ".selrazo") Then
                    SetDessine(False)
                    PathTableSELRAZO = ON1 & ".selrazo"
                    TableSELRAZO = New Data.MyTable
                    TableSELRAZO.Fichier = ON1 & ".selrazo"
                    ' Only when asked, the control panel is switched to this circle group and
                    ' rebound to the new table.
                    If IsReInitialise Then
                        ParentCarte.mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Cercle.ToString
                        ParentCarte.mP.mPanelDC.NomGroupe.Text = NomGR
                        ParentCarte.mP.DataBind(False)
                    End If
                End If
                ' If the .msh was written, points are closed on the old source before
                ' FichierSourceMSH is switched, then reopened on the new file so the redraws below
                ' read the saved geometry.
                If IO.File.Exists(Sf.FileName) Then
                    ClosePTS()
                    ClosePTSItems()
                    FichierSourceMSH = Sf.FileName
                    SetDessine(False)
                    OpenPTS()
                    OpenPTSItems()
                    RedrawCercles()
                    RedrawEtiquettes()
                    RedrawLegende()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            Catch ex As Exception
                ' Any failure during saving is shown as a warning and not rethrown. Files already
                ' written by that point remain.
                LANGMESSAGES.GetAvertissement(ex.Message)
                Exit Sub
            End Try
        End Sub
        ''' <summary>
        ''' Non-interactive form of SaveAs: it follows the same decision between renumbering and
        ''' keeping rows, with the path given directly. It does nothing when no map is attached.
        ''' </summary>
        Public Overrides Sub SauverMSH(ByVal Path As String)
            If oC Is Nothing Then
                Exit Sub
            End If
            Dim ON1 As String
            Dim Convertisseur As Formats.MSH.MyMIGtoMSH
            ' Everything before the last dot becomes the base name, so Path must contain a dot.
            ' For example, dir\zone.v2.msh gives dir\zone.v2.
            ON1 = Path.Substring(0, Path.LastIndexOf("."))
            Convertisseur = New Formats.MSH.MyMIGtoMSH
            Try
                If IsDessine() Then
                    If IsAllDessine() Then
                        Dim i As Integer
                        For i = 0 To Count - 1
                            Item(i).IndexPostionDansFichier = i + 1
                        Next
                        Convertisseur.Save(ON1, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                    Else
                        If TableSELRAZO IsNot Nothing Then
                            If IO.File.Exists(TableSELRAZO.Fichier) = False Then
                                Dim i As Integer
                                For i = 0 To Count - 1
                                    Item(i).IndexPostionDansFichier = i + 1
                                Next
                                Convertisseur.Save(ON1, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                            Else
                                If RecreerTableSELRAZO(ON1 & ".selrazo") = False Then
                                    IO.File.Copy(TableSELRAZO.Fichier, ON1 & ".selrazo", True)
                                End If
                                Convertisseur.Save(ON1, Me, oC.Projection, oC.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            Dim i As Integer
                            For i = 0 To Count - 1
                                Item(i).IndexPostionDansFichier = i + 1
                            Next
                            Convertisseur.Save(ON1, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                Else
                    If TableSELRAZO IsNot Nothing Then
                        If IO.File.Exists(TableSELRAZO.Fichier) = False Then
                            Dim i As Integer
                            For i = 0 To Count - 1
                                Item(i).IndexPostionDansFichier = i + 1
                            Next
                            Convertisseur.Save(ON1, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                        Else
                            If TableSELRAZO.Fichier.ToLower <> ON1.ToLower & ".selrazo" Then
                                IO.File.Copy(TableSELRAZO.Fichier, ON1 & ".selrazo", True)
                            End If
                            Convertisseur.Save(ON1, Me, oC.Projection, oC.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else
                        Dim i As Integer
                        For i = 0 To Count - 1
                            Item(i).IndexPostionDansFichier = i + 1
                        Next
                        Convertisseur.Save(ON1, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                    End If
                End If
                If IO.File.Exists(ON1 & ".selrazo") Then
                    SetDessine(False)
                    ' The geometry source is repointed only when the current source file no longer
                    ' exists and a .msh was produced.
                    If IO.File.Exists(FichierSourceMSH) = False AndAlso IO.File.Exists(ON1 & ".msh") Then
                        FichierSourceMSH = ON1 & ".msh"
                    End If
                    PathTableSELRAZO = ON1 & ".selrazo"
                    TableSELRAZO = New Data.MyTable
                    TableSELRAZO.Fichier = ON1 & ".selrazo"
                    ' The table is reopened on the saved file and then closed, so it holds no open
                    ' handle after saving.
                    TableSELRAZO.CloseTable()
                End If
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
                Exit Sub
            End Try
        End Sub


        ''' <summary>
        ''' Exports only the selected items, given by 1-based file positions, to Pref.msh and
        ''' Pref.selrazo. A temporary layer is built holding those items and their attribute rows.
        ''' Nothing happens for an empty selection or when there is no table.
        ''' </summary>
        Public Overrides Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As Config.Index.MyRowIDArray)
            If ArrayIndexSelection.Count > 0 AndAlso TableSELRAZO IsNot Nothing Then
                Dim c1 As MyCercles
                c1 = New MyCercles
                c1.oC = oC
                c1.TableSELRAZO = New Data.MyTable
                ' The table is written straight to Pref.selrazo. When c1.SauverMSH later saves
                ' Pref.msh, its base name equals this file, so the case-insensitive comparison
                ' there skips copying the table onto itself.
                c1.TableSELRAZO.Fichier = Pref & ".selrazo"
                Dim myVar As Parseur.MyVariables
                myVar = TableSELRAZO.VariablesAttributs
                c1.TableSELRAZO.InitTab(myVar)
                c1.FichierSourceMSH = FichierSourceMSH
                c1.Projection = Projection
                Dim i As Integer
                Dim C As MyCercle
                Dim str() As String
                For i = 1 To TableSELRAZO.N
                    ' Positions beyond the item count are skipped even if selected, as are
                    ' positions that ItemByPositionDansFichier cannot resolve.
                    If ArrayIndexSelection.Contains(i) AndAlso i <= Count Then
                        C = ItemByPositionDansFichier(i)
                        If C IsNot Nothing Then
                            ' The selected item is re-parented to the temporary layer and added to
                            ' it.
                            C.Parent = c1
                            c1.Add(C)
                            If c1.Count = 1 Then
                                ' The first exported item's background becomes the style of the
                                ' temporary layer.
                                c1.Back.GetProprietesFromBackground(C.Back)
                            End If
                            str = TableSELRAZO.RecupLigneTexte(i)
                            myVar.SetValues(str)
                            c1.TableSELRAZO.RempliTab(myVar, True)
                        End If
                    End If
                Next
                c1.TableSELRAZO.RempliFin()
                c1.TableSELRAZO.CloseTable()
                TableSELRAZO.CloseTable()
                c1.SauverMSH(Pref & ".msh")
            End If
        End Sub
        ''' <summary>
        ''' Bounding box of the selected circles. Each one contributes the corners of its centre
        ''' plus or minus the radius. For example, centre (10, 5) with radius 2 adds (8, 3) and (12,
        ''' 7). Points are added without updating bounds, and the bounds are computed once at the
        ''' end. The IDs in A are used directly as Item indexes.
        ''' </summary>
        Public Function GetBoundsSelection(ByVal A As Config.Index.MyRowIDArray) As MyRectangleF
            Dim TPA As MyTriPointArray
            TPA = New MyTriPointArray
            Dim i As Integer
            Dim C As MyCercle
            Dim G As MyTriPoint
            For i = 0 To A.Count - 1
                C = Item(A.Item(i))
                G = C.GetPosition
                TPA.AddSansBounds(New MyTriPoint(G.X - C.Rayon, G.Y - C.Rayon))
                TPA.AddSansBounds(New MyTriPoint(G.X + C.Rayon, G.Y + C.Rayon))
            Next
            TPA.CalculBounds()
            Return TPA.Bounds
        End Function
        ''' <summary>
        ''' Union of all item regions, starting from an empty region. Each item region is disposed
        ''' once merged, and the caller owns the returned region.
        ''' </summary>
        Public Function GetRegion() As Drawing.Region
            Dim R As Drawing.Region
            R = New Drawing.Region
            R.MakeEmpty()
            Dim c1 As MyCercle
            Dim r2 As Drawing.Region
            For Each c1 In Me
                r2 = c1.GetRegion
                If r2 IsNot Nothing Then
                    R.Union(r2)
                    r2.Dispose()
                End If
            Next
            Return R
        End Function
        Public Overrides Sub OpenPaths()

        End Sub
        Public Overrides Sub ClosePaths()

        End Sub
        ''' <summary>
        ''' Distinct centre coordinates. A clone is added only when A.Contains does not already
        ''' report it.
        ''' </summary>
        Public Function GetPoints() As MyTriPointArray
            Dim A As MyTriPointArray
            Dim c As MyCercle
            Dim p As MyTriPoint
            A = New MyTriPointArray
            For Each c In Me
                p = c.Coord.Clone
                If A.Contains(p) = False Then
                    A.Add(p)
                End If
            Next
            Return A
        End Function
        ''' <summary>
        ''' The base redraw refreshes only the circles bitmap.
        ''' </summary>
        Public Overrides Sub RedrawIABase()
            RedrawCercles()
        End Sub
        ''' <summary>
        ''' Circles, labels and diagrams are always redrawn. Legends, diagram legends and
        ''' statistical reports are skipped when MovableOnly is True.
        ''' </summary>
        Friend Overrides Sub ReDrawIA(ByVal MovableOnly As Boolean)
            RedrawCercles()
            RedrawEtiquettes()
            RedrawDiagrammes()
            If MovableOnly = False Then
                RedrawLegendeDiagrammes()
                RedrawLegende()
                RedrawRapports()
            End If
        End Sub
        ''' <summary>
        ''' Full redraw. An empty layer removes its bitmaps instead of drawing. The shared circle
        ''' legend bitmap is redrawn only when this layer has items and legends are enabled;
        ''' otherwise it is removed from the map.
        ''' </summary>
        Friend Overrides Sub ReDrawIA()
            If oC Is Nothing Then
                Exit Sub
            End If
            oC.mListeCouches.SetParentCarte(oC)
            oC.mBackGround.Oc = oC
            Dim nm As String
            Dim c As Boolean
            nm = NomCouche.ToUpper
            If Count > 0 Then
                c = True
                ReDrawIA(False)
            Else
                RemoveCalques()
            End If
            If c And oC.mListeCouches.IsLegend Then
                oC.mListeCouches.RedrawLegende()
            Else
                oC.ListeBMP.Remove("LEGENDE DES CERCLES".ToUpper)
            End If
        End Sub
        ''' <summary>
        ''' Renders the circles into the "CERCLES &lt;NAME&gt;" bitmap, one tile at a time,
        ''' registering that bitmap with the map if needed. Items are drawn only when the zoom
        ''' percent lies within the limits. Déclarations.CONFIG.CARTE.ModeExport is a global flag
        ''' set to True while each tile is drawn and reset to False afterwards.
        ''' </summary>
        Private Sub RedrawCercles()
            If oC Is Nothing Then Exit Sub
            oC.mListeCouches.SetParentCarte(oC)
            Dim b As Boolean
            Dim RToDraw As Region
            ' When drawing is limited to the map's own region, that region is captured once and
            ' reused for every tile.
            If oC.mListeCouches.IsDrawOnlyIntersect Then
                RToDraw = oC.GetRegion()
            End If
            Dim nm As String
            nm = NomCouche.ToUpper
            Dim NomBMP As String
            NomBMP = GetCalquesBase.Item(0)
            If Count > 0 Then
                b = True
                If oC.ListeBMP.Contains(NomBMP) = False Then
                    oC.ListeBMP.Add(NomBMP, New Base.Divers.MyBMPCalque(True, Me))
                End If
                Dim AR As ArrayList
                AR = New ArrayList
                Dim list As List(Of IQuadObject)
                Dim NbImages As Integer
                Dim VisibleRective As MyRectangleF
                ' Pixel rectangle of the whole map converted to real coordinates, used to choose
                ' the candidate items.
                VisibleRective = New MyRectangleF(0, 0, oC.mWidth, oC.mHeight)
                Dim VisibleReelBounds As MyRectangleF
                VisibleReelBounds = oC.GetReelBoundsFromPTPBox(VisibleRective.ToRectangleF)
                OpenPTS()
                If TreeQuadIndex IsNot Nothing Then
                    list = TreeQuadIndex.Query(VisibleReelBounds)
                    Dim i As Integer
                    For i = 0 To list.Count - 1
                        Dim C As MyCercle
                        C = list.Item(i)
                        ' AR holds each candidate's bounds at the same index as the candidate in
                        ' list. Only the branch without a tree reads it later, since the tree
                        ' branch queries again for each tile.
                        AR.Add(C.Bounds)
                    Next
                Else
                    OpenPTSItems()
                    list = New List(Of IQuadObject)
                    Dim i As Integer
                    For i = 0 To Count - 1
                        Dim C As MyCercle
                        C = Item(i)
                        list.Add(C)
                        AR.Add(C.Bounds)
                    Next
                End If
                oC.onProgressInfoText("Dessin du groupe de Cercles :" & nm)
                NbImages = Base.Divers.MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                Dim Bc As Drawing.Bitmap
                Dim gr As Drawing.Graphics
                Dim RBounds1 As MyRectangleF
                Dim j As Integer
                Dim Bounds1 As Drawing.Rectangle
                Dim isDraw As Boolean
                Dim RealVisibleBounds As MyRectangleF
                For j = 1 To NbImages
                    oC.onPerformStep()
                    Bounds1 = Base.Divers.MyBMPCalques.GetBoundsImage(j, oC.mWidth, oC.mHeight)
                    RBounds1 = oC.GetReelBoundsFromPTPBox(Bounds1)
                    isDraw = False
                    ' Tiles that do not touch the inset rectangle are stored as Nothing. Tiles are
                    ' numbered from 1, but storage slots start at 0, hence j - 1.
                    If oC.RectangleEncart IsNot Nothing AndAlso Bounds1.IntersectsWith(oC.RectangleEncart.ToRectangle) = False Then
                        oC.SaveCalque(Nothing, NomBMP, j - 1)
                        isDraw = True
                    End If
                    If isDraw = False Then
                        Bc = New Drawing.Bitmap(Bounds1.Width, Bounds1.Height)
                        oC.onProgressInfoText("Dessin du groupe de Cercles :" & nm & " " & j.ToString)
                        Bc.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        Déclarations.CONFIG.CARTE.ModeExport = True
                        gr = Graphics.FromImage(Bc)
                        Dim myMat As System.Drawing.Drawing2D.Matrix
                        myMat = oC.GetTransformMatrix()
                        ' The translation is appended after the map transform, so the tile's
                        ' top-left pixel lands at the bitmap origin. For example, a tile starting
                        ' at X = 512 draws map pixel 512 at column 0.
                        myMat.Translate(0 - Bounds1.X, 0 - Bounds1.Y, Drawing2D.MatrixOrder.Append)
                        gr.Transform = myMat
                        gr.Clear(Color.Transparent)
                        If IsDrawableZoom() Then
                            If oC.mListeCouches.IsDrawOnlyIntersect Then
                                Dim RClip As Region
                                ' The shared region is cloned because Intersect changes it in
                                ' place and it is still needed for later tiles.
                                RClip = RToDraw.Clone()
                                RClip.Intersect(oC.mBackGround.GetRoundedReelRect)
                                gr.SetClip(RClip, Drawing2D.CombineMode.Intersect)
                                RClip.Dispose()
                            End If
                            RealVisibleBounds = oC.GetReelBoundsFromPTPBox(gr.VisibleClipBounds)
                            If TreeQuadIndex IsNot Nothing Then
                                Dim List2 As List(Of IQuadObject)
                                ' Each tile queries the tree with its own real-coordinate bounds,
                                ' so only circles that may touch the tile are drawn.
                                List2 = TreeQuadIndex.Query(RBounds1)
                                Dim i As Integer
                                For i = 0 To List2.Count - 1
                                    Dim c2 As MyCercle
                                    c2 = List2.Item(i)
                                    c2.Draw(gr)
                                Next
                            Else
                                Dim i As Integer
                                For i = 0 To list.Count - 1
                                    Dim c2 As MyCercle
                                    c2 = list.Item(i)
                                    ' Without a tree, every candidate is tested against the tile
                                    ' using its bounds stored in AR at the same index.
                                    If RBounds1.IntersectWith(CType(AR.Item(i), MyRectangleF)) Then
                                        c2.Draw(gr)
                                    End If
                                Next
                            End If
                        End If
                        Déclarations.CONFIG.CARTE.ModeExport = False
                        gr.Dispose()
                        oC.SaveCalque(Bc, NomBMP, j - 1)
                        Bc.Dispose()
                    End If
                Next
                If RToDraw IsNot Nothing Then
                    RToDraw.Dispose()
                End If
            Else
                RemoveCalques()
            End If
            ' The shared legend list is redrawn whether or not this layer has items.
            oC.mListeCouches.RedrawLegende()
        End Sub

        ''' <summary>
        ''' Renders the statistical reports of this layer into tiles under "RAPPORT STAT DES CERCLES
        ''' &lt;NAME&gt;". Only a pixel translation is applied, not the map transform. When there
        ''' are no reports, the bitmap is removed from the map.
        ''' </summary>
        Public Overrides Sub RedrawRapports()
            If oC Is Nothing Then
                Exit Sub
            End If
            oC.mListeCouches.SetParentCarte(oC)
            RapportStatistiques.SetParentCarte(oC, Me)
            Dim NomBMP As String
            Dim nm As String
            nm = NomCouche.ToUpper
            NomBMP = "RAPPORT STAT DES CERCLES".ToUpper & " " & nm
            Dim NbImages As Integer
            Dim Bounds1 As Drawing.Rectangle
            Dim isDraw As Boolean
            Dim j As Integer
            Dim Bc As Drawing.Bitmap
            Dim Gr As Drawing.Graphics
            Dim NomR As String
            If RapportStatistiques.Count > 0 Then
                If oC.ListeBMP.Contains(NomBMP) = False Then
                    oC.ListeBMP.Add(NomBMP, New Base.Divers.MyBMPCalque(False, Nothing))
                End If
                oC.onProgressInfoText("Dessin du rapport statistique des cercles :" & nm)
                NbImages = Base.Divers.MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For j = 1 To NbImages
                    oC.onPerformStep()
                    Bounds1 = Base.Divers.MyBMPCalques.GetBoundsImage(j, oC.mWidth, oC.mHeight)
                    isDraw = False
                    If oC.RectangleEncart IsNot Nothing AndAlso Bounds1.IntersectsWith(oC.RectangleEncart.ToRectangle) = False Then
                        oC.SaveCalque(Nothing, NomBMP, j - 1)
                        isDraw = True
                    End If
                    If isDraw = False Then
                        Bc = New Drawing.Bitmap(Bounds1.Width, Bounds1.Height)
                        oC.onProgressInfoText("Dessin du rapport statistique des cercles :" & nm & " " & j.ToString)
                        Bc.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        Déclarations.CONFIG.CARTE.ModeExport = True
                        Gr = Graphics.FromImage(Bc)
                        Gr.TranslateTransform(0 - Bounds1.X, 0 - Bounds1.Y)
                        Gr.Clear(Color.Transparent)
                        Dim C As Couches.Rapports.MyRapportStatistique
                        For Each C In RapportStatistiques
                            NomR = C.ID.ToUpper
                            If IsDrawableZoom() Then
                                C.Draw(Gr)
                            End If
                        Next
                        Déclarations.CONFIG.CARTE.ModeExport = False
                        Gr.Dispose()
                        oC.SaveCalque(Bc, NomBMP, j - 1)
                        Bc.Dispose()
                    End If
                Next
            Else
                oC.ListeBMP.Remove(NomBMP)
            End If
        End Sub

        ''' <summary>
        ''' Returns an empty list when NomCouche is Nothing or "", since = Nothing on a String is
        ''' true in both cases. Otherwise it returns one entry: the circles bitmap key used by
        ''' RedrawCercles.
        ''' </summary>
        Public Overrides Function GetCalquesBase() As List(Of String)
            Dim nm As String
            Dim S As List(Of String)
            S = New List(Of String)
            If NomCouche = Nothing Then
                Return S
            End If
            nm = NomCouche.ToUpper
            S.Add("CERCLES" & " " & nm)
            Return S
        End Function


        Public Overrides Function GetCalqueLegendeAnalyse() As String
            Dim Nm As String
            Nm = NomCouche.ToUpper
            Return "ANALYSE DES CERCLES" & " " & Nm
        End Function
        Public Overrides Function GetCalqueLegendeAnalyseHisto() As String
            Dim Nm As String
            Nm = NomCouche.ToUpper
            Return "ANALYSE DES CERCLES HISTO" & " " & Nm
        End Function
        ''' <summary>
        ''' Produces the same string as GetCalquesBase's first entry. GetListeCalques adds the
        ''' "LEGENDES DU " and "DIAGRAMMES DU " prefixes to it.
        ''' </summary>
        Public Overrides Function GetCalqueLegendeDiagramme() As String
            Dim Nm As String
            Nm = NomCouche.ToUpper
            Return "CERCLES" & " " & Nm
        End Function
        Public Overrides Function GetCalqueLegendeDiagrammeGraph() As String
            Dim Nm As String
            Nm = NomCouche.ToUpper
            Return "CERCLES GRAPH" & " " & Nm
        End Function

        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF)

        End Sub
        ''' <summary>
        ''' Draws every item directly onto g, without tiling or quadtree filtering, when the zoom
        ''' percent is within limits.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            Dim c As MyCercle
            If IsDrawableZoom() Then
                OpenPTS()
                For Each c In Me
                    c.Draw(g)
                Next
                ClosePTS()
            End If
        End Sub
        ''' <summary>
        ''' With no map attached, the layer is always drawable. Otherwise the zoom percent must be
        ''' strictly between the two limits. For example, ZoomFactor 1.5 gives 150, which is drawn
        ''' when Inf &lt; 150 &lt; Sup.
        ''' </summary>
        Public Overrides Function IsDrawableZoom() As Boolean
            If oC Is Nothing Then
                Return True
            Else
                If oC.ZoomFactor * 100 < ZoomLimiteSup And oC.ZoomFactor * 100 > ZoomLimiteInf Then
                    Return True
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' On the first item hit at (x, y), it returns a clone of the whole layer rather than of
        ''' the item. It returns Nothing when nothing is hit or the zoom hides the layer.
        ''' </summary>
        Public Function IsOnObjects(ByVal x As Integer, ByVal y As Integer) As MyCercles
            Dim c As MyCercle
            Dim c1 As MyCercles
            If IsDrawableZoom() Then
                For Each c In Me
                    If c.IsOnObject(x, y) Then
                        c1 = Clone()
                        Return c1
                    End If
                Next
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' True when any item's interior has icons enabled and either uses a built-in icon type
        ''' other than Aucune or names an icon file that exists.
        ''' </summary>
        Public Function HasIcones() As Boolean
            Dim C As MyCercle
            For Each C In Me
                If C.Back.Interieur.mIcone.IsIcone AndAlso (C.Back.Interieur.mIcone.Icone <> MyBackIcone.TypeIcone.Aucune Or IO.File.Exists(C.Back.Interieur.mIcone.Filename)) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Starts from the base clone and copies this class's settings. Each item is cloned and
        ''' added through AddMSH, so the copy has its own items.
        ''' </summary>
        Public Overrides Function Clone() As MyCoucheFactory
            Dim C As MyCercles
            Dim CC As MyCercle
            C = MyBase.Clone
            C.Width = Width
            C.Tension = Tension
            C.mRayonIndex = mRayonIndex
            C.mZoomLimiteInf = mZoomLimiteInf
            C.mZoomLimiteSup = mZoomLimiteSup
            For Each CC In Me
                C.AddMSH(CC.Clone, False, False)
            Next
            Return C
        End Function
        ''' <summary>
        ''' Disposes the items, closes the table, disposes the variables, clears the collection and
        ''' then forces a garbage collection.
        ''' </summary>
        Public Overrides Sub Dispose()
            Dim c As MyCercle
            For Each c In Me
                c.Dispose()
            Next c
            If TableSELRAZO IsNot Nothing Then
                TableSELRAZO.CloseTable()
            End If
            Variables.Dispose()
            Clear()
            GC.Collect()
        End Sub
        ''' <summary>
        ''' Ten options, matching cases 0 to 9 in CalqueOptionName, CalqueSetOption and
        ''' CalqueOptionVignette.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
            Return 10
        End Function
        Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
            Select Case Index
                Case 0
                    Return "Générales"
                Case 1
                    ' The caption shows the current opacity. For example, mOpacite = 80 gives
                    ' "Opacité (80 %)".
                    Return "Opacité" & " " & "(" & mOpacite.ToString & " %" & ")"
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
                    Dim Str As String
                    Str = "Enregistrer (.msh)"
                    ' The asterisk marks that some items are drawn but not yet saved.
                    If IsDessine() Then
                        Str &= " *"
                    End If
                    Return Str
                Case 9
                    Return "Trier"
            End Select
        End Function
        ''' <summary>
        ''' Runs the chosen menu option. Each editing option redraws only the bitmaps it affects,
        ''' and only when its dialog reports a change, followed by the final composite and a
        ''' repaint.
        ''' </summary>
        Public Sub CalqueSetOption(ByVal Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
            Select Case Index
                Case 0
                    If SetProprietes() Then
                        RedrawCercles()
                        RedrawEtiquettes()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 1
                    If SetOpacite() Then
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 2
                    If Back.SetInterieurSimple Then
                        ChangeProprietesItemsInterieur()
                        RedrawCercles()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 3
                    If Back.Bord.SetBordureSimple Then
                        ChangeProprietesItemsBordures()
                        RedrawCercles()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 4
                    SetEtiquettes(True)
                Case 5
                    SetDiagrammes(Graphs.TypeGraph)
                Case 6
                    Dim Dis As Base.Divers.IDiscretisable
                    Dis = Me
                    If Dis.SetClasseQuartile() Then
                        RedrawCercles()
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 7
                    Dim Dis As Base.Divers.IDiscretisable
                    Dis = Me
                    If Dis.Intervals.SetLegende() Then
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 8
                    ' Points are opened before SaveAs, which is told they are open (IsOpenPTS
                    ' True) and not to reinitialise the panel.
                    OpenPTS()
                    OpenPTSItems()
                    SaveAs(NomCouche, oC, True, False)
                Case 9
                    TriMSH()
            End Select
        End Sub

        ''' <summary>
        ''' Draws a W x H thumbnail for a menu option, leaving a 4-pixel margin on the right. The
        ''' caller owns the returned bitmap. The interior and border options draw the layer's
        ''' current style, as a filled rectangle and a mid-height line respectively.
        ''' </summary>
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Int16, ByVal H As Int16) As Drawing.Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
            Dim B As Drawing.Bitmap
            B = New Drawing.Bitmap(W, H)
            Dim G As Drawing.Graphics
            G = Drawing.Graphics.FromImage(B)
            G.Clear(Color.Transparent)
            Dim R As RectangleF
            R = New RectangleF(0, 0, W - 4, H)
            Select Case Index
                Case 0
                    Config.Symboles.MySymbole.DrawMIS(G, "Disque", True, R)
                Case 1
                    Config.Symboles.MySymbole.DrawMIS(G, "Loupe", True, R)
                Case 2
                    Dim gp2 As Drawing.Drawing2D.GraphicsPath
                    gp2 = New Drawing.Drawing2D.GraphicsPath
                    gp2.AddRectangle(R)
                    Back.Interieur.Draw(G, gp2)
                    gp2.Dispose()
                Case 3
                    Dim gp2 As Drawing.Drawing2D.GraphicsPath
                    gp2 = New Drawing.Drawing2D.GraphicsPath
                    gp2.AddLine(0, CSng(H / 2), W, CSng(H / 2))
                    Back.Bord.Draw(G, gp2, False)
                    gp2.Dispose()
                Case 4
                    Config.Symboles.MySymbole.DrawMIS(G, "Texte", True, R)
                Case 5
                    Config.Symboles.MySymbole.DrawMIS(G, "Barres3D", True, R)
                Case 6
                    Config.Symboles.MySymbole.DrawMIS(G, "Discretisation", True, R)
                Case 7
                    Config.Symboles.MySymbole.DrawMIS(G, "Legende", True, R)
                Case 8
                    Config.Symboles.MySymbole.DrawMIS(G, "Disquette", True, R)
                Case 9
                    Config.Symboles.MySymbole.DrawMIS(G, "Tri", True, R)
            End Select
            G.Dispose()
            Return B
        End Function
        Public Function CalqueHeight() As Int16 Implements Base.Divers.ICalque.CalqueHeight
            ' A 36-pixel header plus 16 pixels per option: 36 + 16 * 10 = 196.
            Return 36 + 16 * CalqueNbOption()
        End Function
        Public Function CalqueOptionHeight() As Int16 Implements Base.Divers.ICalque.CalqueOptionHeight
            Return 16
        End Function
        Public Function CalqueIndexFromX(ByVal x As Int16) As Int16 Implements Base.Divers.ICalque.CalqueIndexFromX
            ' Inverse of CalqueHeight. Int rounds down. For example, x = 70 gives (34 / 16) =
            ' 2.125, which becomes 2. Any x from 36 to 51 gives 0. Values left of the header give
            ' negative indexes, such as x = 30, which gives -1.
            Return Int((x - 36) / 16)
        End Function
    End Class
End Namespace
