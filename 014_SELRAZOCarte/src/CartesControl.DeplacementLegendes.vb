' Handles moving and resizing of the map's dockable overlays (title, scale, interval and diagram
' legends, graph legend, diagram graph) and of report and table blocks. EnCours methods run while
' the pointer moves, and Fin or Termine methods commit the drop. The in-progress methods share
' mPoint as the drag origin. A docked object becomes floating only once the pointer has moved more
' than 100 pixels from that origin on either axis; IsPucesFlottantes then marks the detach, and
' oldAncrage holds the anchor from before it. The Fin methods pass oldAncrage and NewAncrage to
' mCarte.mDockManager.SetAncrage when they differ, reset both to Flottant, merge the affected
' region into mCarte.mFileIDs, choose a partial or full redraw and invalidate P.
Imports Selrazo.Utilities
Imports Selrazo.Data
Imports System.Drawing.Drawing2D
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Geocodage
Imports Selrazo.Graph
Imports Selrazo.Parseur
Imports Selrazo.Carte.DatasourceMgr
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Utilities.Colour
Imports Selrazo.Carte.Legendes
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Editeur
Imports Selrazo.Editeur.DescriptionLibelle
Imports Selrazo.Carte.Couches.MaillageHoneycomb

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements Selrazo.Carte.Base.Divers.ICarteControl
#Region "Deplacements"
    ''' <summary>
    ''' Returns the rectangle a dockable would have with the handle named by mode dragged to (x, y),
    ''' starting from ID.Bounds. For corner handles the opposite edges stay put, and any edge the
    ''' current anchor glues to the border is left unchanged. Any exception returns the original
    ''' bounds.
    ''' </summary>
    Private Function GetRectangleIDockableEnCours(ID As IDockable, mode As Selrazo.Carte.Fonctions.ModeDeplacementObjet, x As Integer, y As Integer) As Rectangle
        Try
            Dim Rect As Rectangle = ID.Bounds
            Select Case mode
                Case Selrazo.Carte.Fonctions.ModeDeplacementObjet.CoinBasDroit
                    ' A Bas, BasDroite or Droite anchor pins the bottom or right edge, so this
                    ' handle does nothing. Otherwise Top and Left stay fixed: Left 100 and Top 50
                    ' dragged to (300, 200) give Width 200 and Height 150.
                    If Not (ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Bas Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.BasDroite Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Droite) Then
                        If ID.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.BasGauche Then Rect.Height = y - Rect.Top
                        If Not (ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.HautDroite Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Haut) Then Rect.Width = x - Rect.Left
                    End If
                Case Selrazo.Carte.Fonctions.ModeDeplacementObjet.CoinBasGauche
                    If Not (ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Bas Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.BasGauche Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Gauche) Then
                        If ID.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.BasDroite Then Rect.Height = y - Rect.Top
                        If Not (ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.HautGauche Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Haut) Then
                            ' Shrinking the width by the same amount that X moves keeps the right
                            ' edge fixed: Left 100, Width 200 and x 120 give X 120 and Width 180,
                            ' with the right edge still at 300.
                            Rect.Width -= x - Rect.Left
                            Rect.X = x
                        End If
                    End If
                Case Selrazo.Carte.Fonctions.ModeDeplacementObjet.CoinHautDroit
                    If Not (ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Haut Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.HautDroite Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Droite) Then
                        If ID.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.HautGauche Then
                            ' Same idea vertically: the bottom edge stays where it was while the
                            ' top follows y.
                            Rect.Height -= y - Rect.Top
                            Rect.Y = y
                        End If
                        If Not (ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.BasDroite Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Bas) Then Rect.Width = x - Rect.Left
                    End If
                Case Selrazo.Carte.Fonctions.ModeDeplacementObjet.CoinHautGauche
                    If Not (ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Haut Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.HautGauche Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Gauche) Then
                        If ID.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.HautDroite Then
                            Rect.Height -= y - Rect.Top
                            Rect.Y = y
                        End If
                        If Not (ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.BasGauche Or ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Bas) Then
                            Rect.Width -= x - Rect.Left
                            Rect.X = x
                        End If
                    End If
                Case Selrazo.Carte.Fonctions.ModeDeplacementObjet.MilieuBas
                Case Selrazo.Carte.Fonctions.ModeDeplacementObjet.MilieuDroit
                Case Selrazo.Carte.Fonctions.ModeDeplacementObjet.MilieuGauche
                Case Selrazo.Carte.Fonctions.ModeDeplacementObjet.MilieuHaut
                Case Selrazo.Carte.Fonctions.ModeDeplacementObjet.Milieu
                    ' A docked object detaches only after the pointer has gone more than 100
                    ' pixels from mPoint on either axis. For example, moving from (200, 150) to
                    ' (250, 260) gives a Y distance of 110, which crosses the threshold. This step
                    ' changes ID.Ancre itself, not just the returned rectangle.
                    If (ID.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.Flottant) Then
                        If Math.Abs((mPoint.X) - x) > 100 Or Math.Abs((mPoint.Y) - y) > 100 Then
                            ' oldAncrage is captured only on the first detach of a drag, so it
                            ' keeps the anchor held before the object started floating.
                            If Not IsPucesFlottantes Then oldAncrage = ID.Ancre
                            IsPucesFlottantes = True
                            ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
                        Else
                            Return Rect
                        End If
                    Else
                        If Not IsPucesFlottantes Then oldAncrage = ID.Ancre
                        IsPucesFlottantes = True
                    End If
                    ' A floating object is centred on the pointer: an 80 by 40 rectangle at (250,
                    ' 260) gets X 210 and Y 240.
                    If ID.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant Then
                        Rect.Y = CInt(y - Rect.Height / 2)
                        Rect.X = CInt(x - Rect.Width / 2)
                    End If
            End Select
            Return Rect
        Catch ex As Exception
            Return ID.Bounds
        End Try
    End Function
    ''' <summary>
    ''' Live update of the title while one of its handles is dragged. It stores the computed
    ''' rectangle straight into onTitre.mBounds and repaints P; any error ends the drag through
    ''' DefinitionDeplacementTitreFin.
    ''' </summary>
    Private Function DeplacementCoinTitreEnCours(x As Integer, y As Integer)
        Try
            Dim dck As IDockable = onTitre
            Dim Rect As Rectangle
            Rect = GetRectangleIDockableEnCours(dck, mModeTITRE, x, y)

            ' The helper may already have set the anchor to floating, in which case the Else
            ' branch runs. While still under the 100-pixel threshold, the function leaves without
            ' storing Rect.
            If mModeTITRE = ModeDeplacementObjets.Milieu Then
                If (dck.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.Flottant) Then
                    If Math.Abs((mPoint.X) - x) > 100 Or Math.Abs((mPoint.Y) - y) > 100 Then
                        If Not IsPucesFlottantes Then oldAncrage = dck.Ancre
                        IsPucesFlottantes = True
                        dck.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
                    Else
                        Exit Function
                    End If
                Else
                    If Not IsPucesFlottantes Then oldAncrage = dck.Ancre
                    IsPucesFlottantes = True
                End If
            End If
            onTitre.mBounds = Rect
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementTitreFin()
        End Try
    End Function
    ''' <summary>
    ''' With mMode not yet ModifieTitre, a call only enters that mode; once in it, each call commits
    ''' the drop of onTitre.
    ''' </summary>
    Public Sub DefinitionDeplacementTitreFin()
        If mMode = Selrazo.Carte.Fonctions.ModificationMode.ModifieTitre Then
            Dim dck As IDockable = onTitre
            If IsPucesFlottantes Then
                ' The old anchor is put back first so that SetAncrage sees the move from
                ' oldAncrage to NewAncrage; the new anchor is then assigned directly.
                If oldAncrage <> NewAncrage Then
                    dck.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(dck, NewAncrage)
                End If
                dck.Ancre = NewAncrage
                ' Reassigning Bounds runs the property setter so the object recomputes its
                ' placement for the new anchor.
                dck.Bounds = dck.Bounds 'setter
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
                NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            ' A docked title needs nothing more; only a floating one has its area merged into
            ' mCarte.mFileIDs and redrawn.
            If dck.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.Flottant Then
                IsPucesFlottantes = False
                oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
                NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
                Exit Sub
            End If
            ' Adds the IDs that MyBMPCalques returns for the title's rectangle to mCarte.mFileIDs,
            ' so the redraw below covers that area.
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, dck.Bounds))
            mCarte.mDockManager.Redraw(mCarte, dck)
            ' If the floating branch above ran, both anchors are now Flottant and the partial
            ' redraw is chosen. A full redraw happens only when the anchors still differ.
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel()
            Else
                mCarte.RedrawBMPFinal()
            End If
            P.Invalidate()
            oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
        Else
            mMode = Selrazo.Carte.Fonctions.ModificationMode.ModifieTitre
        End If
    End Sub
    ''' <summary>
    ''' Leaves title editing: both mode flags return to Normal, the title is redrawn if one was
    ''' selected, and onTitre is cleared.
    ''' </summary>
    Public Function TermineDeplacementTitre()
        mMode = Selrazo.Carte.Fonctions.ModificationMode.Normal
        Selrazo.Carte.Fonctions.mModeTITRE = Selrazo.Carte.Fonctions.ModeDeplacementObjets.Normal
        If Not onTitre Is Nothing Then
            mCarte.mDockManager.Redraw(mCarte, onTitre)
            mCarte.RedrawBMPFinal()
        End If
        onTitre = Nothing
        P.Invalidate()
    End Function
    ''' <summary>
    ''' Same enter-or-commit cycle as the title, applied to mCarte.mEchelle under ModifieEchelle.
    ''' </summary>
    Public Sub DefinitionDeplacementEchelleFin()
        If mMode = Selrazo.Carte.Fonctions.ModificationMode.ModifieEchelle Then
            Dim dck As IDockable = mCarte.mEchelle
            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    dck.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(dck, NewAncrage)
                End If
                dck.Ancre = NewAncrage
                dck.Bounds = dck.Bounds 'setter
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
                NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            If dck.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.Flottant Then Exit Sub
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, dck.Bounds))
            mCarte.mDockManager.Redraw(mCarte, dck)
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel()
            Else
                mCarte.RedrawBMPFinal()
            End If

            P.Invalidate()
            oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
        Else
            mMode = Selrazo.Carte.Fonctions.ModificationMode.ModifieEchelle
        End If
    End Sub
    ''' <summary>
    ''' Leaves scale editing, resetting both mode flags, redrawing the scale through the dock
    ''' manager and forcing a full bitmap redraw.
    ''' </summary>
    Public Function TermineDeplacementEchelle()
        mMode = Selrazo.Carte.Fonctions.ModificationMode.Normal
        Selrazo.Carte.Fonctions.mModeECHELLE = Selrazo.Carte.Fonctions.ModeDeplacementObjets.Normal
        mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle)
        mCarte.RedrawBMPFinal()
        P.Invalidate()
    End Function
    ''' <summary>
    ''' Puts the selected report's Position at the pointer; nothing is committed until
    ''' DefinitionDeplacementRapportFin.
    ''' </summary>
    Public Sub DefinitionDeplacementRapportEnCours(x As Short, y As Short)
        P.Cursor = Cursors.SizeAll
        mSelRapp.Position = New Point(x, y)
        P.Invalidate()
    End Sub
    Public Sub DefinitionDeplacementRapportFin()
        P.Cursor = Cursors.Default
        mMode = Fonctions.ModificationMode.Normal
        Dim Cf As MyCoucheFactory = GetCoucheFactorySelected()
        ' The report's rectangle at its new position is merged into mCarte.mFileIDs for the
        ' partial redraw.
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelRapp.GetBounds()))
        ' mSelRapp must be an element of the factory's RapportStatistiques, since IndexOf supplies
        ' the slot. A clone is stored there because mSelRapp is disposed further down.
        Cf.RapportStatistiques(Cf.RapportStatistiques.IndexOf(mSelRapp)) = mSelRapp.Clone()
        ' Records the move as syntax built from the layer's parent type, the layer name, the
        ' report ID and the new position.
        GenereSyntaxeDEPLACEMENTRAPPORT(Cf.TypeParent, Cf.NomCouche, mSelRapp.ID, mSelRapp.Position.X, mSelRapp.Position.Y)
        mCarte.onInitialiseProgressBar(2)
        onDemarreProgress()
        Cf.RedrawRapports()
        mCarte.RedrawBMPFinalPartiel()
        mSelRapp.Dispose()
        mSelRapp = Nothing
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Puts the selected table's Position at the pointer until DefinitionDeplacementTableauFin
    ''' commits it.
    ''' </summary>
    Public Sub DefinitionDeplacementTableauEnCours(x As Short, y As Short)
        P.Cursor = Cursors.SizeAll
        mSelTableau.Position = New Point(x, y)
        P.Invalidate()
    End Sub
    Public Sub DefinitionDeplacementTableauFin()
        P.Cursor = Cursors.Default
        mMode = Fonctions.ModificationMode.Normal
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelTableau.GetBounds()))
        ' Only the table matching mSelTableau.ID is redrawn before the selection is cleared.
        mCarte.RedrawTableaux(mSelTableau.ID)
        mCarte.RedrawBMPFinalPartiel()
        mSelTableau = Nothing
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Creates a table for Ta under the first free ID built from the "Requete " prefix and adds it
    ''' to mCarte.mTableaux. Its data source is initialised through a collection lookup by that ID,
    ''' and then it is drawn.
    ''' </summary>
    Public Sub AddTableauSansConnect(Ta As MyTable)
        Dim id As String = mCarte.mTableaux.GetFreeID("Requete ")
        Dim Tab As MyTableau = New MyTableau()
        Tab.ID = id
        mCarte.mTableaux.Add(Tab)
        mCarte.mTableaux(id).InitDatasource(Ta, False, True)
        Tab.ReDraw()
    End Sub
    ''' <summary>
    ''' While the interval legend is dragged, onLegende stays docked until the 100-pixel threshold
    ''' is crossed; from then on it floats, centred on the pointer.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeEnCours(x As Short, y As Short)
        P.Cursor = Cursors.SizeAll
        If onLegende Is Nothing Then Exit Sub
        Dim dck As IDockable
        dck = onLegende
        If dck Is Nothing Then
            P.Invalidate()
            Exit Sub
        End If
        If (dck.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.Flottant) Then
            If Math.Abs((mPoint.X) - x) > 100 Or Math.Abs((mPoint.Y) - y) > 100 Then
                If Not IsPucesFlottantes Then
                    oldAncrage = dck.Ancre
                End If
                IsPucesFlottantes = True
                dck.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            Else
                Exit Sub
            End If
        Else
            If Not IsPucesFlottantes Then
                oldAncrage = dck.Ancre
            End If
            IsPucesFlottantes = True
        End If
        If onLegende IsNot Nothing Then
            If onLegende.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant Then
                ' Centring subtracts half the size: a 120 by 60 legend at (400, 300) gets its
                ' position set to (340, 270).
                onLegende.SetPosition(New Point(CInt(x - (onLegende.Size.Width / 2)), CInt(y - (onLegende.Size.Height / 2))))
                P.Invalidate()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Commits the legend drag by writing onLegende's position and anchor back to the selected
    ''' layer's Cf.Intervals.mLegends before redrawing. mMode becomes Normal on every call.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeFin()
        P.Cursor = Cursors.Default
        mMode = Fonctions.ModificationMode.Normal
        Dim Cf As MyCoucheFactory = GetCoucheFactorySelected()
        Dim dck As IDockable
        dck = onLegende
        If dck Is Nothing Then
            onLegende = Nothing
            oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            mRectIsOn = Nothing
            P.Invalidate()
            Exit Sub
        End If
        ' Runs when the legend detached during this drag, except when both anchors are Flottant;
        ' that case falls through to the floating position update below.
        If IsPucesFlottantes And Not (oldAncrage = NewAncrage And NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant) Then
            Cf.Intervals.mLegends.mLeg.mPosition = onLegende.mLeg.mPosition
            If oldAncrage <> NewAncrage Then
                Cf.Intervals.mLegends.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(Cf.Intervals.mLegends, NewAncrage)
            End If
            Cf.Intervals.mLegends.Ancre = NewAncrage
            Cf.Intervals.mLegends.Bounds = Cf.Intervals.mLegends.Bounds 'setter
            mCarte.RedrawBMPFinal()
            mRectIsOn = Nothing
            onLegende = Nothing
            oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False
            Exit Sub
        End If
        ' A legend that never crossed the threshold is still docked here, so the layer legend is
        ' left as it was.
        IsPucesFlottantes = False
        If onLegende Is Nothing Then GoTo SortieNR
        If dck.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant Then
            ' mFileIDs is first replaced by the region of the old legend bounds and then merged
            ' with the new bounds, so both the vacated area and the new area are redrawn.
            mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Cf.Intervals.mLegends.GetBounds)
            Cf.Intervals.mLegends.mLeg.mPosition = onLegende.mLeg.mPosition
            Cf.Intervals.mLegends.Bounds = Cf.Intervals.mLegends.Bounds
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Cf.Intervals.mLegends.GetBounds()))
            mCarte.mDockManager.Redraw(mCarte, Cf.Intervals.mLegends)
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel()
            Else
                mCarte.RedrawBMPFinal()
            End If
            ' Records the final legend position as syntax for the layer.
            GenereSyntaxeDEPLACEMENTLEGENDE(Cf.TypeParent, Cf.NomCouche, onLegende.mLeg.mPosition.X, onLegende.mLeg.mPosition.Y)
        End If
SortieNR:
        onLegende = Nothing
        oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
        NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Returns True when PtSouris lies in the square of side 2*Rayon centred on PtCoin; otherwise
    ''' the function ends without a return and yields False. With PtCoin at (50, 50) and Rayon 4,
    ''' the square spans 46 to 53 on each axis, because Rectangle.Contains excludes the right and
    ''' bottom edges.
    ''' </summary>
    Friend Function IsOnCoin(PtCoin As Point, PtSouris As Point, Rayon As Integer) As Boolean
        Dim RectCoin = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        If RectCoin.Contains(PtSouris.X, PtSouris.Y) Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns True only when the layer has at least one interval, its graph legend is shown, and
    ''' (x, y) falls in the SizeGraph rectangle centred on CenterGraph. Every other case yields
    ''' False.
    ''' </summary>
    Private Function IsOnGraph(IA As MyCoucheFactory, x As Integer, y As Integer) As Boolean
        Dim Rect As Rectangle
        Dim Point As PointF
        Dim Taille As Size
        ' si Graph est activee
        If Not IA Is Nothing AndAlso Not IA.Intervals Is Nothing AndAlso IA.Intervals.Count > 0 AndAlso IA.Intervals.mGraphLegend.IsAffiche Then
            Point = IA.Intervals.mGraphLegend.CenterGraph
            Taille = IA.Intervals.mGraphLegend.SizeGraph
            Rect = New Rectangle(CInt(Point.X - Taille.Width / 2), CInt(Point.Y - Taille.Height / 2), Taille.Width, Taille.Height)
            If Rect.Contains(x, y) Then
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Same enter-or-commit cycle as the title, applied to the selected layer's
    ''' Cf.Intervals.mGraphLegend under ModifieGraphLegende.
    ''' </summary>
    Public Sub DefinitionDeplacementGraphLegendeFin()
        If mMode = Selrazo.Carte.Fonctions.ModificationMode.ModifieGraphLegende Then
            Dim Cf As MyCoucheFactory = GetCoucheFactorySelected()
            Dim dck As IDockable = Cf.Intervals.mGraphLegend
            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    dck.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(dck, NewAncrage)
                End If
                dck.Ancre = NewAncrage
                dck.Bounds = dck.Bounds 'setter
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
                NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            If Cf.Intervals.mGraphLegend.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.Flottant Then Exit Sub
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Cf.Intervals.mGraphLegend.GetBounds()))
            mCarte.mDockManager.Redraw(mCarte, Cf.Intervals.mGraphLegend)
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel()
            Else
                mCarte.RedrawBMPFinal()
            End If

            P.Invalidate()
            oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
        Else
            mMode = Selrazo.Carte.Fonctions.ModificationMode.ModifieGraphLegende
        End If
    End Sub
    ''' <summary>
    ''' Leaves graph-legend editing, merges the legend's current bounds into mCarte.mFileIDs and
    ''' does a partial redraw.
    ''' </summary>
    Public Function TermineDeplacementGraphLegende()
        mMode = Selrazo.Carte.Fonctions.ModificationMode.Normal
        mModeGRAPHLEGENDE = Selrazo.Carte.Fonctions.ModeDeplacementObjets.Normal
        Dim Cf As MyCoucheFactory = GetCoucheFactorySelected()
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Cf.Intervals.mGraphLegend.GetBounds()))
        mCarte.mDockManager.Redraw(mCarte, Cf.Intervals.mGraphLegend)
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
    End Function
    ''' <summary>
    ''' Same detach-then-centre behaviour as the interval legend, applied to the diagram legend held
    ''' in onLegende.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeDiagrammesEnCours(x As Short, y As Short)
        P.Cursor = Cursors.SizeAll
        If onLegende Is Nothing Then Exit Sub
        Dim dck As IDockable
        dck = onLegende
        If (dck.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.Flottant) Then
            If Math.Abs((mPoint.X) - x) > 100 Or Math.Abs((mPoint.Y) - y) > 100 Then
                If Not IsPucesFlottantes Then
                    oldAncrage = dck.Ancre
                End If
                IsPucesFlottantes = True
                dck.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            Else
                Exit Sub
            End If
        Else
            If Not IsPucesFlottantes Then
                oldAncrage = dck.Ancre
            End If
            IsPucesFlottantes = True
        End If
        If onLegende.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant Then
            onLegende.SetPosition(New Point(CInt(x - (onLegende.Size.Width / 2)), CInt(y - (onLegende.Size.Height / 2))))
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Commits the diagram legend drag into Cf.Graphs.Legend. Unlike the interval legend, the
    ''' detach branch does not return, so a floating legend also goes through the position update
    ''' below.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeDiagrammesFin()
        P.Cursor = Cursors.Default
        mMode = Fonctions.ModificationMode.Normal
        If onLegende Is Nothing Then Exit Sub
        Dim Cf As MyCoucheFactory = GetCoucheFactorySelected()
        Dim dck As IDockable = onLegende

        If IsPucesFlottantes Then
            Cf.Graphs.Legend.mLeg.mPosition = onLegende.mLeg.mPosition
            If oldAncrage <> NewAncrage Then
                Cf.Graphs.Legend.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(Cf.Graphs.Legend, NewAncrage)
            End If

            Cf.Graphs.Legend.Ancre = NewAncrage
            Cf.Graphs.Legend.Bounds = Cf.Graphs.Legend.Bounds 'setter
            mCarte.RedrawBMPFinal()
            mRectIsOn = Nothing
            oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False
        End If
        IsPucesFlottantes = False
        ' Old and new legend areas are both collected, as for the interval legend. If the legend
        ' detached, the anchors were reset to Flottant above, which gives a partial redraw.
        If Cf.Graphs.Legend.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant Then
            mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Cf.Graphs.Legend.mLeg.GetBounds)
            Cf.Graphs.Legend.mLeg.mPosition = onLegende.mLeg.mPosition
            Cf.Graphs.Legend.Bounds = Cf.Graphs.Legend.Bounds
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Cf.Graphs.Legend.mLeg.GetBounds()))
            mCarte.mDockManager.Redraw(mCarte, Cf.Graphs.Legend)
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel()
            Else
                mCarte.RedrawBMPFinal()
            End If
        Else
            ' A docked diagram legend gets no redraw; only the shared drag state is reset.
            onLegende = Nothing
            oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            P.Invalidate()
            Exit Sub
        End If
        onLegende = Nothing
        oldAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
        NewAncrage = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
        P.Invalidate()
    End Sub


    ''' <summary>
    ''' Moves the diagram graph onGraphDiag, which must be set. It detaches after the 100-pixel
    ''' threshold, and its CenterGraph then follows the pointer directly, so no half-size offset is
    ''' applied.
    ''' </summary>
    Public Sub DefinitionDeplacementDiagrammeGraphEnCours(x As Short, y As Short)
        P.Cursor = Cursors.SizeAll

        Dim dck As IDockable
        dck = onGraphDiag

        If (dck.Ancre <> Selrazo.Carte.Base.Divers.AncreEnum.Flottant) Then
            If Math.Abs((mPoint.X) - x) > 100 Or Math.Abs((mPoint.Y) - y) > 100 Then
                If Not IsPucesFlottantes Then
                    oldAncrage = dck.Ancre
                End If
                IsPucesFlottantes = True
                dck.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant
            Else
                Exit Sub
            End If
        Else
            If Not IsPucesFlottantes Then
                oldAncrage = dck.Ancre
            End If
            IsPucesFlottantes = True
        End If
        If onGraphDiag.Ancre = Selrazo.Carte.Base.Divers.AncreEnum.Flottant Then
            onGraphDiag.CenterGraph = New PointF(x, y)
            P.Invalidate()
        End If
    End Sub
#End Region
End Class
