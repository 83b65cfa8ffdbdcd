' Handles the end of drags that move legends on the map, displays measured distances and cursor
' coordinates in the status panels, hit-tests and resizes the drawing frame, and handles wheel
' zoom and focus for the picture box P. The drag methods share state with the rest of
' CartesControl: mMode, onLegende, onGraphDiag, mPoint, mRectIsOn, the oldAncrage/NewAncrage pair
' and the IsPucesFlottantes flag. The EnCours methods run repeatedly during a drag and record the
' legend's starting anchor. The matching Fin method commits the new position to the map's own
' legend, emits a command with GenereSyntaxe, redraws, and resets all of that state to
' Flottant/Nothing. The next drag therefore starts clean.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design

Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Outils
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Parseur.GeoProjections

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements Selrazo.Carte.Base.Divers.ICarteControl


#Region "Variables membre"
    '*****************************************************************************************************************************
    '***Variables membre
    '*****************************************************************************************************************************

#End Region

#Region "DELEGUES POUR EVENTS"

#End Region

#Region "PROPRIETES D'ACCESS"
#End Region

#Region "DEPLACEMENTS"
    ''' <summary>
    ''' Commits a move of the selected layer factory's graph legend from the dragged copy
    ''' onGraphDiag, so onGraphDiag must be set before this is called. There are two exits. A legend
    ''' that ends up docked has already been redrawn in the IsPucesFlottantes block and only needs
    ''' its state cleared. A floating legend gets a partial or full redraw, depending on whether its
    ''' anchor changed.
    ''' </summary>
    Public Sub DefinitionDeplacementDiagrammeGraphFin()
        P.Cursor = Cursors.Default
        mMode = Fonctions.ModificationMode.Normal
        Dim Factory As Selrazo.Carte.Couches.MyCoucheFactory = GetCoucheFactorySelected()

        ' IsPucesFlottantes means the drag changed the docking state, so the anchor must be handed
        ' to the dock manager and the whole final bitmap rebuilt.
        If IsPucesFlottantes Then
            Factory.Graphs.GraphLegend.CenterGraph = onGraphDiag.CenterGraph
            If oldAncrage <> NewAncrage Then
                ' The original anchor is put back before SetAncrage, so the dock manager is called
                ' while the legend still carries the anchor it had before the drag.
                Factory.Graphs.GraphLegend.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(Factory.Graphs.GraphLegend, NewAncrage)
            End If
            Factory.Graphs.GraphLegend.Ancre = NewAncrage
            ' Assigning Bounds to itself runs the property setter again, with the new center and
            ' anchor already in place.
            Factory.Graphs.GraphLegend.Bounds = Factory.Graphs.GraphLegend.Bounds
            mCarte.RedrawBMPFinal()
            mRectIsOn = Nothing
            oldAncrage = Base.Divers.AncreEnum.Flottant
            NewAncrage = Base.Divers.AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False
        End If
        ' Cleared on both paths so the flag never survives into the next drag.
        IsPucesFlottantes = False

        ' A docked legend's position is owned by the dock manager, so the floating-position
        ' command and partial redraw below are skipped.
        If onGraphDiag.Ancre <> Base.Divers.AncreEnum.Flottant Then
            onGraphDiag = Nothing
            oldAncrage = Base.Divers.AncreEnum.Flottant
            NewAncrage = Base.Divers.AncreEnum.Flottant
            P.Invalidate()
            Exit Sub
        End If

        mCarte.mFileIDs = Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Factory.Graphs.GraphLegend.GetBounds())
        Factory.Graphs.GraphLegend.CenterGraph = onGraphDiag.CenterGraph
        Factory.Graphs.GraphLegend.Bounds = Factory.Graphs.GraphLegend.Bounds
        mCarte.mFileIDs = Selrazo.Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Factory.Graphs.GraphLegend.GetBounds()))
        ' CInt rounds the center to the nearest integer, with halves going to the even neighbour:
        ' a center X of 12.5 becomes 12, and 13.5 becomes 14.
        GenereSyntaxeDEPLACEMENTLEGENDE(Fonctions.TypeDeParent.Carte, "CARTE", CInt(onGraphDiag.CenterGraph.X), CInt(onGraphDiag.CenterGraph.Y), False, True)
        mCarte.mDockManager.Redraw(mCarte, Factory.Graphs.GraphLegend)
        ' An unchanged anchor means only the covered areas changed, so the partial redraw driven
        ' by mFileIDs is enough.
        If oldAncrage = NewAncrage Then
            mCarte.RedrawBMPFinalPartiel()
        Else
            mCarte.RedrawBMPFinal()
        End If
        onGraphDiag = Nothing
        oldAncrage = Base.Divers.AncreEnum.Flottant
        NewAncrage = Base.Divers.AncreEnum.Flottant
        mRectIsOn = Nothing
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Called on each mouse move while the layer legend onLegende is dragged. It decides whether a
    ''' docked legend detaches, then keeps the floating legend centred under the cursor.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeCouchesEnCours(ByVal x As Short, ByVal y As Short)
        P.Cursor = Cursors.SizeAll
        Dim Dock As Base.Divers.IDockable = onLegende
        ' With no legend under drag, the control only repaints.
        If Dock Is Nothing Then
            P.Invalidate()
            Exit Sub
        End If

        If Dock.Ancre <> Base.Divers.AncreEnum.Flottant Then
            ' A docked legend stays docked until the cursor is more than 100 pixels from the press
            ' point mPoint on either axis. For example, with mPoint at (200,200), a move to
            ' (250,320) has |dy| = 120 and detaches it, while (250,290) does not.
            If Not (Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100) Then Exit Sub
            ' oldAncrage is recorded only on the first detaching call, so later calls cannot
            ' overwrite the starting anchor with Flottant.
            If Not IsPucesFlottantes Then
                oldAncrage = Dock.Ancre
            End If
            IsPucesFlottantes = True
            Dock.Ancre = Base.Divers.AncreEnum.Flottant
        Else
            ' A legend that was already floating still sets the flag, and its oldAncrage becomes
            ' Flottant.
            If Not IsPucesFlottantes Then
                oldAncrage = Dock.Ancre
            End If
            IsPucesFlottantes = True
        End If

        If onLegende IsNot Nothing AndAlso onLegende.Ancre = Base.Divers.AncreEnum.Flottant Then
            ' The legend's top-left is offset by half its size so the cursor sits at its centre.
            ' An 80x40 legend with the cursor at (300,200) is placed at (260,180).
            Dim Position As New Point(CInt(x - onLegende.Size.Width / 2), CInt(y - onLegende.Size.Height / 2))
            onLegende.SetPosition(Position)
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Commits the layer legend drag by copying the dragged position into
    ''' mCarte.mListeCouches.Legende. It mirrors the graph-legend version: dock update and full
    ''' redraw when IsPucesFlottantes is set, early reset when the legend ends up docked, and
    ''' otherwise a position command with a partial or full redraw.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeCouchesFin()
        P.Cursor = Cursors.Default
        mMode = Fonctions.ModificationMode.Normal
        Dim Dock As Base.Divers.IDockable = onLegende
        ' Even with no legend, mode and cursor are reset and all drag state is cleared, so the
        ' control returns to Normal.
        If Dock Is Nothing Then
            onLegende = Nothing
            oldAncrage = Base.Divers.AncreEnum.Flottant
            NewAncrage = Base.Divers.AncreEnum.Flottant
            mRectIsOn = Nothing
            P.Invalidate()
            Exit Sub
        End If

        If IsPucesFlottantes Then
            mCarte.mListeCouches.Legende.mLeg.mPosition = onLegende.mLeg.mPosition
            If oldAncrage <> NewAncrage Then
                ' As for the graph legend, the original anchor is restored before SetAncrage
                ' passes the new one.
                mCarte.mListeCouches.Legende.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(mCarte.mListeCouches.Legende, NewAncrage)
            End If
            mCarte.mListeCouches.Legende.Ancre = NewAncrage
            mCarte.mListeCouches.Legende.Bounds = mCarte.mListeCouches.Legende.Bounds
            mCarte.RedrawBMPFinal()
            mRectIsOn = Nothing
            oldAncrage = Base.Divers.AncreEnum.Flottant
            NewAncrage = Base.Divers.AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False
        End If
        IsPucesFlottantes = False

        ' The null check here lets this exit also clear state when onLegende is missing.
        If onLegende Is Nothing OrElse onLegende.Ancre <> Base.Divers.AncreEnum.Flottant Then
            onLegende = Nothing
            oldAncrage = Base.Divers.AncreEnum.Flottant
            NewAncrage = Base.Divers.AncreEnum.Flottant
            P.Invalidate()
            mRectIsOn = Nothing
            Exit Sub
        End If

        mCarte.mFileIDs = Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mListeCouches.Legende.mLeg.GetBounds())
        mCarte.mListeCouches.Legende.mLeg.mPosition = onLegende.mLeg.mPosition
        mCarte.mListeCouches.Legende.Bounds = mCarte.mListeCouches.Legende.Bounds
        mCarte.mFileIDs = Selrazo.Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mListeCouches.Legende.mLeg.GetBounds()))
        ' Unlike the graph legend, the position is sent as the integer mPosition coordinates, with
        ' the Polygone parent type and the flag pair True, False.
        GenereSyntaxeDEPLACEMENTLEGENDE(Fonctions.TypeDeParent.Polygone, "POLYGONES", onLegende.mLeg.mPosition.X, onLegende.mLeg.mPosition.Y, True, False)
        mCarte.mDockManager.Redraw(mCarte, mCarte.mListeCouches.Legende)
        If oldAncrage = NewAncrage Then
            mCarte.RedrawBMPFinalPartiel()
        Else
            mCarte.RedrawBMPFinal()
        End If
        onLegende = Nothing
        oldAncrage = Base.Divers.AncreEnum.Flottant
        NewAncrage = Base.Divers.AncreEnum.Flottant
        mRectIsOn = Nothing
        ' Runs after the drag state has been reset, so it sees no legend under drag.
        OpenPtsGroupeSelected()
        P.Invalidate()
    End Sub

    Public Sub DefinitionDeplacementLegendeIconesEnCours(ByVal x As Short, ByVal y As Short)
        P.Cursor = Cursors.SizeAll
        Dim Position As New Point(CInt(x - onLegende.Size.Width / 2), CInt(y - onLegende.Size.Height / 2))
        onLegende.SetPosition(Position)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Commits the icon legend position and rebuilds the icon layer before the final bitmap,
    ''' because the final image is composed from it. Both redraws run between onDemarreProgress and
    ''' onFinProgress, so progress is reported for that work.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeIconesFin()
        P.Cursor = Cursors.Default
        mMode = Fonctions.ModificationMode.Normal
        mCarte.mIcones.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
        InitialiseProgressBar(2)
        onDemarreProgress()
        mCarte.RedrawIcones()
        mCarte.RedrawBMPFinal()
        onFinProgress()
        onLegende = Nothing
        P.Invalidate()
    End Sub
#End Region

#Region "DISTANCES"
    ''' <summary>
    ''' Shows the length of the current selection rectangle in panel 2. It gives scale units when
    ''' the scale is displayed with a positive VFinal, projection units when a projection exists,
    ''' and raw pixels when neither is available.
    ''' </summary>
    Public Sub AfficheDistancePanel()
        Dim Pixels As Single
        Dim Valeur As Single
        Dim Ratio As Single
        Dim DistanceReelle As Double
        Dim PtReel As MyTriPoint
        Dim DistanceProj As Double
        Dim PtProj As MyTriPoint

        Dim Origine As New PointF(0.0F, 0.0F)
        ' The length is the rectangle's diagonal. A 30x40 selection gives 50 pixels.
        Dim Extremite As New PointF(mTempRectSelection.Width, mTempRectSelection.Height)
        Pixels = CSng(Stats.Distance(Origine, Extremite))
        ' For a circle selection the diagonal is halved, so Pixels becomes 25 in the example
        ' above.
        If mMode = Fonctions.ModificationMode.SelectionShape And Fonctions.mSelectionMode = Fonctions.SelectionMode.Cercle Then
            Pixels /= 2.0F
        End If

        If mCarte.mEchelle.IsAffiche And mCarte.mEchelle.VFinal > 0.0F Then
            ' Ratio is the fraction of the map width that the measured length covers. Valeur
            ' converts it through the scale bar. For example, 50 px on a 500 px map gives Ratio
            ' 0.1; with VFinal 10 and PctWidth 0.2, Valeur is 10 × 0.1 / 0.2 = 5.
            Ratio = Pixels / mCarte.Bounds.Width
            Valeur = mCarte.mEchelle.VFinal * Ratio / mCarte.mEchelle.PctWidth
            If mMode = Fonctions.ModificationMode.SelectionShape And Fonctions.mSelectionMode = Fonctions.SelectionMode.Cercle Then
                Valeur *= 2.0F
            End If

            If mCarte.Projection Is Nothing Then
                ' When no VFormat is set, the value is formatted with one decimal.
                If mCarte.mEchelle.VFormat = Nothing Then
                    onAffichePanel(mCarte, 2, "Distance = " & Format$(Valeur, "0.0") & " " & mCarte.mEchelle.Unit.ToString() & Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Carte.21") & Format$(Pixels / mCarte.Bounds.Width, "0.000"), Base.Divers.ModeDonneesPanel.Normal)
                Else
                    onAffichePanel(mCarte, 2, "Distance = " & Format$(Valeur, mCarte.mEchelle.VFormat) & " " & mCarte.mEchelle.Unit.ToString() & Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Carte.21") & Format$(Ratio, "0.000"), Base.Divers.ModeDonneesPanel.Normal)
                End If
            Else
                ' The fraction of screen width is mapped onto the original extent. 50 px on a 500
                ' px map whose OrigineBounds width is 20000 gives 2000 projection units.
                DistanceReelle = Pixels / mCarte.Bounds.Width * mCarte.OrigineBounds.Width
                PtReel = New MyTriPoint(DistanceReelle, DistanceReelle)
                DistanceReelle = PtReel.X
                If mMode = Fonctions.ModificationMode.SelectionShape And Fonctions.mSelectionMode = Fonctions.SelectionMode.Cercle Then
                    DistanceReelle *= 2.0
                End If

                If mCarte.mEchelle.VFormat = Nothing Then
                    onAffichePanel(mCarte, 2, "Distance = " & Format$(Valeur, "0.0") & " " & mCarte.mEchelle.Unit.ToString() & "; Distance = " & Format$(DistanceReelle, "# ### ##0") & " " & MyProjectionFactory.ToStringUnite(mCarte.Projection.Unite), Base.Divers.ModeDonneesPanel.Normal)
                Else
                    onAffichePanel(mCarte, 2, "Distance = " & Format$(Valeur, mCarte.mEchelle.VFormat) & " " & mCarte.mEchelle.Unit.ToString() & Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Carte.21") & Format$(Ratio, "0.000") & "; Distance = " & Format$(DistanceReelle, "# ### ##0") & " " & MyProjectionFactory.ToStringUnite(mCarte.Projection.Unite), Base.Divers.ModeDonneesPanel.Normal)
                End If
            End If
        ElseIf mCarte.Projection Is Nothing Then
            ' With no scale or projection, the pixel length is shown together with its fraction of
            ' the map width.
            onAffichePanel(mCarte, 2, "Distance = " & Format$(Pixels, "0.0") & " pixels" & Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Carte.21") & Format$(Pixels / mCarte.Bounds.Width, "0.000"), Base.Divers.ModeDonneesPanel.Normal)
        Else
            DistanceProj = Pixels / mCarte.Bounds.Width * mCarte.OrigineBounds.Width
            PtProj = New MyTriPoint(DistanceProj, DistanceProj)
            DistanceProj = PtProj.X
            If mMode = Fonctions.ModificationMode.SelectionShape And Fonctions.mSelectionMode = Fonctions.SelectionMode.Cercle Then
                DistanceProj *= 2.0
            End If
            onAffichePanel(mCarte, 2, "Distance = " & Format$(DistanceProj, "# ### ##0") & " " & MyProjectionFactory.ToStringUnite(mCarte.Projection.Unite), Base.Divers.ModeDonneesPanel.Normal)
        End If
    End Sub
#End Region

#Region "CADRE DESSIN"
    ''' <summary>
    ''' True inside an 8x8 square at the control's bottom-right corner. A 400x300 control gives x
    ''' 392–399 and y 292–299, because Rectangle.Contains excludes the right and bottom edges.
    ''' </summary>
    Private Function IsOnCoinCarte(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim Coin As New Rectangle(Me.Width - 8, Me.Height - 8, 8, 8)
        Return Coin.Contains(x, y)
    End Function

    ''' <summary>
    ''' Resizes the whole control directly to the pointer coordinates, which are taken as the new
    ''' width and height.
    ''' </summary>
    Private Sub DefinitionTailleFenetreEnCours(ByVal x As Integer, ByVal y As Integer)
        Me.Width = x
        Me.Height = y
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Tests the four edges of mCadreDessin with IsOnLine. It also accepts the centre handle, which
    ''' IsOnCoinCadreDessin measures on GetBoundsAt100Pct rather than on mCadreDessin.
    ''' </summary>
    Private Function IsOnBorderCadreDessin(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim Pt As Point
        Dim HautGauche As Point
        Dim BasGauche As Point
        Dim BasDroit As Point
        Dim HautDroit As Point
        Dim Cadre As Rectangle = mCarte.mCadreDessin

        HautGauche = New Point(Cadre.X, Cadre.Y)
        BasGauche = New Point(Cadre.X, Cadre.Y + Cadre.Height)
        BasDroit = New Point(Cadre.X + Cadre.Width, Cadre.Y + Cadre.Height)
        HautDroit = New Point(Cadre.X + Cadre.Width, Cadre.Y)
        Pt = New Point(x, y)

        If Base.MyIntersection.IsOnLine(Pt, HautGauche, BasGauche) Then Return True
        If Base.MyIntersection.IsOnLine(Pt, BasGauche, BasDroit) Then Return True
        If Base.MyIntersection.IsOnLine(Pt, BasDroit, HautDroit) Then Return True
        If Base.MyIntersection.IsOnLine(Pt, HautDroit, HautGauche) Then Return True
        If IsOnCoinCadreDessin(Pt.X, Pt.Y) = Fonctions.TypeDeBordObjet.Milieu Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Classifies a point against nine handles of the frame at 100 %: four corners, the centre and
    ''' four edge midpoints, each with a tolerance of 8 passed to IsOnCoin. The handles are tested
    ''' in order and the first match wins, so corners take precedence. For a frame of (0,0,100,60),
    ''' Centre is (50,30) and MilieuBas is (50,60).
    ''' </summary>
    Private Function IsOnCoinCadreDessin(ByVal x As Integer, ByVal y As Integer) As Fonctions.TypeDeBordObjet
        Dim BasDroit As Point
        Dim BasGauche As Point
        Dim HautDroit As Point
        Dim HautGauche As Point
        Dim Centre As Point
        Dim MilieuBas As Point
        Dim MilieuDroit As Point
        Dim MilieuGauche As Point
        Dim MilieuHaut As Point
        Dim Pt As Point
        Dim Cadre As Rectangle = mCarte.GetBoundsAt100Pct()

        Pt = New Point(x, y)
        HautGauche = New Point(Cadre.Left, Cadre.Top)
        HautDroit = New Point(Cadre.Left + Cadre.Width, Cadre.Top)
        BasGauche = New Point(Cadre.Left, Cadre.Top + Cadre.Height)
        BasDroit = New Point(Cadre.Left + Cadre.Width, Cadre.Top + Cadre.Height)
        Centre = New Point(CInt(Cadre.Left + Cadre.Width / 2), CInt(Cadre.Top + Cadre.Height / 2))
        MilieuBas = New Point(CInt(Cadre.Left + Cadre.Width / 2), Cadre.Top + Cadre.Height)
        MilieuHaut = New Point(CInt(Cadre.Left + Cadre.Width / 2), Cadre.Top)
        MilieuGauche = New Point(Cadre.Left, CInt(Cadre.Top + Cadre.Height / 2))
        MilieuDroit = New Point(Cadre.Left + Cadre.Width, CInt(Cadre.Top + Cadre.Height / 2))

        If IsOnCoin(HautGauche, Pt, 8) Then Return Fonctions.TypeDeBordObjet.CoinHautGauche
        If IsOnCoin(HautDroit, Pt, 8) Then Return Fonctions.TypeDeBordObjet.CoinHautDroit
        If IsOnCoin(BasGauche, Pt, 8) Then Return Fonctions.TypeDeBordObjet.CoinBasGauche
        If IsOnCoin(BasDroit, Pt, 8) Then Return Fonctions.TypeDeBordObjet.CoinBasDroit
        If IsOnCoin(Centre, Pt, 8) Then Return Fonctions.TypeDeBordObjet.Milieu
        If IsOnCoin(MilieuBas, Pt, 8) Then Return Fonctions.TypeDeBordObjet.MilieuBas
        If IsOnCoin(MilieuHaut, Pt, 8) Then Return Fonctions.TypeDeBordObjet.MilieuHaut
        If IsOnCoin(MilieuGauche, Pt, 8) Then Return Fonctions.TypeDeBordObjet.MilieuGauche
        If IsOnCoin(MilieuDroit, Pt, 8) Then Return Fonctions.TypeDeBordObjet.MilieuDroit
        Return Fonctions.TypeDeBordObjet.NullePart
    End Function

    ''' <summary>
    ''' Works as a toggle. The first call enters ModifieCadreDessin. The next call redraws the map
    ''' at the control's size, emits the frame-size command with P's dimensions, and returns to
    ''' Normal.
    ''' </summary>
    Public Function DefinitionDeplacementCadreDessinFin() As Object
        If mMode = Fonctions.ModificationMode.ModifieCadreDessin Then
            mCarte.ReDraw(Me.Width, Me.Height)
            GenereSyntaxeTAILLECADRE(P.Width, P.Height)
            mMode = Fonctions.ModificationMode.Normal
            P.Invalidate()
        Else
            mMode = Fonctions.ModificationMode.ModifieCadreDessin
        End If
    End Function
#End Region

#Region "INTERFACES ICartesControl"
    '*******************************************************************************************
    '****Fonction d'accés direct au CarteControl
    '*******************************************************************************************
    Friend Sub AfficheDonnesPanel(ByVal Sender As Base.Divers.ICarte, ByVal x As Integer, ByVal y As Integer) Implements ICarteControl.AfficheDonnesPanel
#Region "AFFICHE DONNES PANEL"
        Dim CoordProjection As MyTriPoint
        Dim CoordLongLat As MyTriPoint
        Dim ptReel As PointF

        ' While zoom is locked, the coordinate panels are not updated.
        if (Me.IsLockZoom) then exit sub
        Try

            ' The pointer position in P is converted to map coordinates. Panel 1 then shows these
            ' coordinates, with the altitude from mDem in front when a projection and a DEM are
            ' both present.
            CoordProjection = mCarte.GetReelCoordonneesFromPTPBox(x, y)

            If Not mCarte.Projection Is Nothing Then
                CoordLongLat = GetLongLat(CoordProjection)

                If Not mCarte.mDem Is Nothing Then
                    Dim o As Short = mCarte.mDem.GetAltitude(CoordLongLat)
                    onAffichePanel(mCarte, 1, "Z= " & Format$(o, "# ##0") & " ; X= " & Format$(CoordProjection.X, "# ### ##0.00") & " " + MyProjectionFactory.ToStringUnite(mCarte.Projection.Unite) & " ; Y= " + Format$(CoordProjection.Y, "# ### ##0.00") & " " + MyProjectionFactory.ToStringUnite(mCarte.Projection.Unite), Base.Divers.ModeDonneesPanel.Normal)

                Else
                    onAffichePanel(mCarte, 1, "X= " & Format$(CoordProjection.X, "# ### ##0.00") & " " + MyProjectionFactory.ToStringUnite(mCarte.Projection.Unite) + " ; Y= " + Format$(CoordProjection.Y, "# ### ##0.00") + " " + MyProjectionFactory.ToStringUnite(mCarte.Projection.Unite), Base.Divers.ModeDonneesPanel.Normal)
                End If
            Else
                onAffichePanel(mCarte, 1, "X= " & Format$(CoordProjection.X, "# ### ##0.00") & " ;" & " Y= " & Format$(CoordProjection.Y, "# ### ##0.00"), Base.Divers.ModeDonneesPanel.Normal)
            End If

            ' Panel 3 always shows the current interaction mode's name.
            onAffichePanel(mCarte, 3, mMode.ToString(), Base.Divers.ModeDonneesPanel.Normal)

            If mCarte.Projection Is Nothing Then
                ptReel = mCarte.GetPTPBoxFromReelCoordonnees(CoordProjection)
                ' Without a projection, panel 2 shows only the pointer's pixel position. With a
                ' projection it also shows longitude and latitude to five decimals.
                RaiseEvent AffichePanel(mCarte, 2, "X= " & Format$(x, "0") & " ; Y= " & Format$(y, "0"), Base.Divers.ModeDonneesPanel.Normal)
            Else
                CoordLongLat = GetLongLat(CoordProjection)

                RaiseEvent AffichePanel(mCarte, 2, "Long= " & Format$(CoordLongLat.X, "0.00000") & " ; Lat= " & Format$(CoordLongLat.Y, "0.00000") + "  /  X= " + Format$(x, "0") & " ; Y= " & Format$(y, "0"), Base.Divers.ModeDonneesPanel.Normal)
            End If

        Catch er As Exception
        End Try

#End Region
    End Sub
#End Region

    ''' <summary>
    ''' The wheel zooms only in Zoom mode, centred on the pointer. A positive delta zooms in, a
    ''' negative delta zooms out, and zero does nothing.
    ''' </summary>
    Private Sub P_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
#Region "P MOUSEWHEEL"
        If Me.IsLockZoom then exit Sub

        If mMode = Fonctions.ModificationMode.Zoom Then
            If e.Delta > 0 Then
                mCarte.ZoomAgrandir(e.X, e.Y)
            ElseIf e.Delta < 0 Then
                mCarte.ZoomReduire(e.X, e.Y)
            End If
        End If
#End Region
    End Sub


    ''' <summary>
    ''' Gives P the focus when the pointer enters it, because WinForms routes MouseWheel to the
    ''' focused control. The control's Y position is captured before focusing and passed to
    ''' AfterFocused.
    ''' </summary>
    Private Sub P_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
#Region "PictureBox Enter"
        If Me.P.Focused Then
        Else
            Dim r As Rectangle = Me.Bounds
            RaiseEvent BeforeFocused()
            Me.P.Focus()
            RaiseEvent AfterFocused(r.Y)
        End If
#End Region
    End Sub

End Class
