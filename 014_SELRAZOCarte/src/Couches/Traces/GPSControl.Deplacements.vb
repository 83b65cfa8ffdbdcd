' Handles mouse-driven moving and resizing of the map's overlay objects: the north arrow, the
' scale bar, inset maps, GPS graphs, GPS info boxes, annotation marks and tables. It also shows a
' measured distance and lets the control be resized from a bottom-right grip. Hit tests (IsOnCoin,
' IsOnBorderIDockable, IsOnBorderInfosGPS, IsOnENCART) find which handle is under the cursor. The
' *EnCours methods then reshape the selected object on each mouse move, mostly through
' GetRectangleIDockableEnCours. The *Fin and Termine* methods commit any docking change, add the
' touched area to mCarte.mFileIDs and repaint. These steps share mMode, mPoint (the drag start),
' IsPucesFlottantes, oldAncrage and NewAncrage, so a drag must end through its Fin or Termine
' method for the next drag to start from the Flottant defaults.
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Data
Imports Selrazo.Graph
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Tableaux

Namespace Couches.Traces

Partial Public Class GPSControl
    Inherits UserControl
    Implements ICarteControl


#Region "ModificationMode"
#End Region

#Region "Objets de trace"
#Region "DefinitionDeplacementFlecheNordFin"
    ''' <summary>
    ''' Ends a north-arrow drag. Unlike the other Fin methods it does not test mMode first; it puts
    ''' the control back in Normal mode straight away.
    ''' </summary>
    Public Sub DefinitionDeplacementFlecheNordFin()
        P.Cursor = Cursors.Default
        mMode = ModificationMode.Normal
        Dim page As IDockable = mCarte.mFlecheNord
        ' IsPucesFlottantes is set during a drag once a docked object has been pulled loose.
        ' oldAncrage holds the dock it came from and NewAncrage the dock it was dropped on.
        If IsPucesFlottantes Then
            If oldAncrage <> NewAncrage Then
                ' The old anchor is put back briefly so SetAncrage sees a move from the old dock
                ' to the new one, not from Flottant.
                page.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(page, NewAncrage)
            End If
            page.Ancre = NewAncrage
            ' Assigning Bounds to itself runs the property setter again now that the new anchor is
            ' in place.
            page.Bounds = page.Bounds
            mCarte.RedrawBMPFinal()
            mRectIsOn = Nothing
            P.Invalidate()
            IsPucesFlottantes = False
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
        End If

        IsPucesFlottantes = False
        ' A docked arrow is redrawn by the dock manager, so only a floating arrow needs its area
        ' marked for a partial redraw.
        If mCarte.mFlecheNord.Ancre <> AncreEnum.Flottant Then Exit Sub
        ' Adds to the pending redraw set the IDs MyBMPCalques returns for the arrow's rectangle on
        ' a map of mWidth by mHeight.
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, page.Bounds))
        mCarte.mDockManager.Redraw(mCarte, DirectCast(mCarte.mFlecheNord, IDockable))

        ' If the anchor did not change, a partial redraw of the marked IDs is enough; a dock
        ' change triggers a full rebuild of the final bitmap.
        If oldAncrage = NewAncrage Then
            mCarte.RedrawBMPFinalPartiel()
        Else
            mCarte.RedrawBMPFinal()
        End If

        mRectIsOn = Nothing
        oldAncrage = AncreEnum.Flottant
        NewAncrage = AncreEnum.Flottant
        P.Invalidate()
    End Sub
#End Region

    ''' <summary>
    ''' Returns True when PtSouris falls in a square of side 2*Rayon centred on PtCoin, otherwise
    ''' the default False. For example, PtCoin (10,10) and Rayon 4 give the rectangle (6,6,8,8).
    ''' Rectangle.Contains excludes the right and bottom edges, so x runs from 6 to 13 and (14,10)
    ''' is outside.
    ''' </summary>
    Friend Function IsOnCoin(ByVal PtCoin As Point, ByVal PtSouris As Point, ByVal Rayon As Integer) As Boolean
        Dim mRectCoin As Rectangle = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        If mRectCoin.Contains(PtSouris.X, PtSouris.Y) Then Return True
    End Function
#End Region

#Region "Déplacements des objets d'annotations"
    ''' <summary>
    ''' Finds which resize handle of a dockable object the click is on. Corners are tested in order,
    ''' using a 4-pixel radius.
    ''' </summary>
    Private Function IsOnBorderIDockable(ByVal ID As IDockable, ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet
        If ID Is Nothing Then Return TypeDeBordObjet.NullePart
        Dim rectItem As Rectangle = ID.Bounds
        Dim ptClick As Point = New Point(x, y)
        Dim pCoin1, pCoin2, pCoin3, pCoin4 As Point
        Dim pMil(2) As Point
        pCoin1 = New Point(rectItem.Left, rectItem.Top)
        pCoin2 = New Point(rectItem.Left + rectItem.Width, rectItem.Top)
        pCoin3 = New Point(rectItem.Left, rectItem.Top + rectItem.Height)
        pCoin4 = New Point(rectItem.Left + rectItem.Width, rectItem.Top + rectItem.Height)
        ' Width / 2 is a Double that is converted to Integer with banker's rounding. Left 10 and
        ' Width 25 give 22.5, which becomes 22.
        pMil(0) = New Point(rectItem.Left + rectItem.Width / 2, rectItem.Top + rectItem.Height / 2)

        If IsOnCoin(pCoin1, ptClick, 4) Then
            ' A corner that touches a side the object is docked against is not offered as a
            ' handle, because that side cannot move. In that case the ElseIf chain stops here, the
            ' middle is not tested, and NullePart is returned at the end.
            If Not (ID.Ancre = AncreEnum.Haut Or ID.Ancre = AncreEnum.HautGauche Or ID.Ancre = AncreEnum.Gauche) Then
                Return TypeDeBordObjet.CoinHautGauche
            End If
        ElseIf IsOnCoin(pCoin2, ptClick, 4) Then ' Coin haut droit
            If Not (ID.Ancre = AncreEnum.Haut Or ID.Ancre = AncreEnum.HautDroite Or ID.Ancre = AncreEnum.Droite) Then
                Return TypeDeBordObjet.CoinHautDroit
            End If
        ElseIf IsOnCoin(pCoin3, ptClick, 4) Then 'Coin bas gauche
            If Not (ID.Ancre = AncreEnum.Bas Or ID.Ancre = AncreEnum.BasGauche Or ID.Ancre = AncreEnum.Gauche) Then
                Return TypeDeBordObjet.CoinBasGauche
            End If
        ElseIf IsOnCoin(pCoin4, ptClick, 4) Then 'Coin bas droit
            If Not (ID.Ancre = AncreEnum.Bas Or ID.Ancre = AncreEnum.BasDroite Or ID.Ancre = AncreEnum.Droite) Then
                Return TypeDeBordObjet.CoinBasDroit
            End If
        ElseIf IsOnCoin(pMil(0), ptClick, 4) Then 'Milieu de l'objet
            Return TypeDeBordObjet.Milieu
        Else
            Return TypeDeBordObjet.NullePart
        End If
        Return TypeDeBordObjet.NullePart
    End Function
    ''' <summary>
    ''' Works out the rectangle a dockable object would have with the cursor at (x,y) while dragging
    ''' the handle named by mode. Edges pinned by the current anchor are left unchanged. On any
    ''' exception the object's current bounds are returned.
    ''' </summary>
    Private Function GetRectangleIDockableEnCours(ByVal ID As IDockable, ByVal mode As ModeDeplacementObjet, ByVal x As Integer, ByVal y As Integer) As Rectangle

        Try
            Dim pg As Rectangle = ID.Bounds
            Select Case mode
                ' Bottom-right drag moves the bottom and right edges to the cursor. Bounds
                ' (100,50,80,40) with the cursor at (200,120) become Height 70 and Width 100.
                Case ModeDeplacementObjet.CoinBasDroit
                    If Not (ID.Ancre = AncreEnum.Bas Or ID.Ancre = AncreEnum.BasDroite Or ID.Ancre = AncreEnum.Droite) Then
                        If ID.Ancre <> AncreEnum.BasGauche Then
                            pg.Height = y - pg.Top
                        End If
                        If Not (ID.Ancre = AncreEnum.HautDroite Or ID.Ancre = AncreEnum.Haut) Then
                            pg.Width = x - pg.Left
                        End If
                    End If
                Case ModeDeplacementObjet.CoinBasGauche
                    If Not (ID.Ancre = AncreEnum.Bas Or ID.Ancre = AncreEnum.BasGauche Or ID.Ancre = AncreEnum.Gauche) Then
                        If ID.Ancre <> AncreEnum.BasDroite Then
                            pg.Height = y - pg.Top
                        End If
                        If Not (ID.Ancre = AncreEnum.HautGauche Or ID.Ancre = AncreEnum.Haut) Then
                            ' Left-edge drags shrink the width by how far the cursor moved right
                            ' and set X to the cursor, so the right edge stays put. Bounds
                            ' (100,50,80,40) with x = 90 become X 90 and Width 90, and the right
                            ' edge stays at 180.
                            pg.Width = pg.Width - (x - pg.Left)
                            pg.X = x
                        End If
                    End If
                Case ModeDeplacementObjet.CoinHautDroit
                    If Not (ID.Ancre = AncreEnum.Haut Or ID.Ancre = AncreEnum.HautDroite Or ID.Ancre = AncreEnum.Droite) Then
                        If ID.Ancre <> AncreEnum.HautGauche Then
                            pg.Height = pg.Height - (y - pg.Top) : pg.Y = y
                        End If
                        If Not (ID.Ancre = AncreEnum.BasDroite Or ID.Ancre = AncreEnum.Bas) Then
                            pg.Width = x - pg.Left
                        End If
                    End If
                Case ModeDeplacementObjet.CoinHautGauche
                    If Not (ID.Ancre = AncreEnum.Haut Or ID.Ancre = AncreEnum.HautGauche Or ID.Ancre = AncreEnum.Gauche) Then
                        If ID.Ancre <> AncreEnum.HautDroite Then
                            pg.Height = pg.Height - (y - pg.Top) : pg.Y = y
                        End If
                        If Not (ID.Ancre = AncreEnum.BasGauche Or ID.Ancre = AncreEnum.Bas) Then
                            pg.Width = pg.Width - (x - pg.Left) : pg.X = x
                        End If
                    End If
                ' VB Select Case does not fall through, so the four side-middle modes leave the
                ' rectangle unchanged.
                Case ModeDeplacementObjet.MilieuBas
                Case ModeDeplacementObjet.MilieuDroit
                Case ModeDeplacementObjet.MilieuGauche
                Case ModeDeplacementObjet.MilieuHaut
                Case ModeDeplacementObjet.Milieu
                    If ID.Ancre <> AncreEnum.Flottant Then
                        ' A docked object only comes loose once the cursor has moved more than 100
                        ' pixels from the drag start mPoint on either axis. Until then its bounds
                        ' are returned as they are.
                        If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                            ' oldAncrage is captured only on the first detach of a drag, so later
                            ' moves do not overwrite the original dock.
                            If Not (IsPucesFlottantes) Then oldAncrage = ID.Ancre
                            IsPucesFlottantes = True
                            ID.Ancre = AncreEnum.Flottant
                        Else
                            Return pg
                        End If
                    Else
                        If Not (IsPucesFlottantes) Then oldAncrage = ID.Ancre
                        IsPucesFlottantes = True
                    End If
                    If ID.Ancre = AncreEnum.Flottant Then
                        ' A floating object is centred on the cursor. A 40-pixel-high box under y
                        ' = 200 gets Y = 180.
                        pg.Y = y - pg.Height / 2
                        pg.X = x - pg.Width / 2
                    End If
            End Select
            Return pg
        Catch ex As Exception
            Return ID.Bounds
        End Try
    End Function

#Region "Déplacement de l'échelle"
    ''' <summary>
    ''' The first call outside ModifieEchelle only switches into that mode. A later call in that
    ''' mode commits the drop, using the same dock-transfer and redraw steps as the north arrow.
    ''' </summary>
    Public Sub DefinitionDeplacementEchelleFin()
        If mMode = ModificationMode.ModifieEchelle Then
            Dim page As IDockable = mCarte.mEchelle
            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    page.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(page, NewAncrage)
                End If
                page.Ancre = NewAncrage
                page.Bounds = page.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If

            IsPucesFlottantes = False
            If page.Ancre <> AncreEnum.Flottant Then Exit Sub

            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, page.Bounds))
            mCarte.mDockManager.Redraw(mCarte, DirectCast(page, IDockable))
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel()
            Else
                mCarte.RedrawBMPFinal()
            End If

            P.Invalidate()

            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
        Else
            mMode = ModificationMode.ModifieEchelle
        End If
    End Sub

    ''' <summary>
    ''' Leaves scale editing and rebuilds the whole final bitmap, not only the marked area.
    ''' </summary>
    Public Function TermineDeplacementEchelle()
        mMode = ModificationMode.Normal
        mModeECHELLE = ModeDeplacementObjets.Normal
        mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle)
        mCarte.RedrawBMPFinal()
        P.Invalidate()
    End Function
#End Region

#Region "Déplacement des encarts"
    ''' <summary>
    ''' Returns True if (x,y) is inside any inset's screen bounds, widened to include the handles.
    ''' Offset(-4,-4) then Inflate(8,8) grows the rectangle beyond its original edges. It returns
    ''' the default False when no inset matches or the list is empty.
    ''' </summary>
    Private Function IsOnENCART(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim i As Integer
        Dim Encart As MyEncart
        Dim RectOk As MyRectangleF
        For i = 0 To mCarte.mEncart.Count - 1
            Encart = mCarte.mEncart.Item(i)
            ' Each inset is given the map as parent before ScreenBounds is read.
            Encart.SetParentCarte(mCarte)
            RectOk = CType(Encart.ScreenBounds.Clone, MyRectangleF)
            RectOk.Offset(-4, -4)
            RectOk.Inflate(8, 8)
            If RectOk.Contains(x, y) Then
                Return True
            End If
        Next
    End Function

    Private Function DeplacementCoinEncartEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim page As IDockable = mSelEncart
            ' The inset mode is cast by underlying value to ModeDeplacementObjet, so the members
            ' of the two enums must line up for the right handle case to run.
            Dim pg As Rectangle = GetRectangleIDockableEnCours(page, CType(mModeENCART, ModeDeplacementObjet), x, y)


            ' For a middle drag, an inset that is still docked and within 100 pixels of mPoint
            ' returns before ScreenBounds is written, so it stays where it is.
            If mModeENCART = ModeDeplacementDupliquees.Milieu Then
                If page.Ancre <> AncreEnum.Flottant Then
                    If (Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100) Then
                        If Not (IsPucesFlottantes) Then oldAncrage = page.Ancre
                        IsPucesFlottantes = True
                        page.Ancre = AncreEnum.Flottant
                    Else
                        Return Nothing
                    End If
                Else
                    If Not (IsPucesFlottantes) Then oldAncrage = page.Ancre
                    IsPucesFlottantes = True
                End If
            End If

            ' Writes the new rectangle as screen bounds; only the control is invalidated here, and
            ' the map bitmaps are rebuilt when the drag ends.
            mSelEncart.ScreenBounds = New MyRectangleF(pg.X, pg.Y, pg.Width, pg.Height)

            P.Invalidate()
        Catch ex As Exception
            ' Any failure during the move ends the drag through the Fin method.
            DefinitionDeplacementEncartFin()
        End Try
    End Function
    ''' <summary>
    ''' Same two-step protocol as the scale bar. The first call enters ModifieEncart and a later
    ''' call commits the dock change and the redraw.
    ''' </summary>
    Public Function DefinitionDeplacementEncartFin()
        If mMode = ModificationMode.ModifieEncart Then
            Dim page As IDockable = mSelEncart
            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    page.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(page, NewAncrage)
                    mSelEncart = CType(page, MyEncart)
                End If
                page.Ancre = NewAncrage
                page.Bounds = page.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If

            IsPucesFlottantes = False
            If mSelEncart.Ancre <> AncreEnum.Flottant Then Exit Function

            ' Both the inset's original screen area and its new bounds are marked, so the vacated
            ' spot is repainted as well as the new one.
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.OrigineScreenBounds))
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.Bounds))
            mCarte.mDockManager.Redraw(mCarte, page)
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel()
            Else
                mCarte.RedrawBMPFinal()
            End If
            P.Invalidate()
        Else
            mMode = ModificationMode.ModifieEncart
        End If
    End Function

    ''' <summary>
    ''' Leaves inset editing, marks the old and new areas, and redraws. mSelEncart is cleared last,
    ''' so it must not be used after this call until a new inset is selected.
    ''' </summary>
    Public Function TermineDeplacementEncart()
        mMode = ModificationMode.Normal
        mModeENCART = ModeDeplacementDupliquees.Normal
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.OrigineScreenBounds))
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.Bounds))

        mCarte.mDockManager.Redraw(mCarte, mSelEncart)
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        mSelEncart = Nothing
    End Function
#End Region

#Region "Deplacement des Graphes GPS"
    ''' <summary>
    ''' Same as the inset move but for the GPS graph held in onGraphGPS, using mModeGRPAPHGPS cast
    ''' to ModeDeplacementObjet.
    ''' </summary>
    Private Function DeplacementCoinGraphGPSEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim Page As IDockable = onGraphGPS
            Dim pg As Rectangle = GetRectangleIDockableEnCours(Page, CType(mModeGRPAPHGPS, ModeDeplacementObjet), x, y)


            If mModeGRPAPHGPS = ModeDeplacementDupliquees.Milieu Then
                If Page.Ancre <> AncreEnum.Flottant Then
                    If (Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100) Then
                        If Not (IsPucesFlottantes) Then oldAncrage = Page.Ancre
                        IsPucesFlottantes = True
                        Page.Ancre = AncreEnum.Flottant
                    Else
                        Return Nothing
                    End If
                Else
                    If Not (IsPucesFlottantes) Then oldAncrage = Page.Ancre
                    IsPucesFlottantes = True
                End If
            End If

            ' The new size is applied before the new location.
            onGraphGPS.ChangeSize(pg.Size)
            onGraphGPS.ChangeLocation(pg.Location)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementGraphGPSFin()
        End Try
    End Function
    ''' <summary>
    ''' The first call outside ModifieGraphGPS only enters that mode. A later call commits the
    ''' docking change and marks the graph's bounds for redraw.
    ''' </summary>
    Public Function DefinitionDeplacementGraphGPSFin()
        If mMode = ModificationMode.ModifieGraphGPS Then
            Dim page As IDockable = onGraphGPS
            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    page.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(page, NewAncrage)
                End If
                page.Ancre = NewAncrage
                page.Bounds = page.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If

            IsPucesFlottantes = False
            If onGraphGPS.Ancre <> AncreEnum.Flottant Then Exit Function

            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onGraphGPS.Bounds))
            mCarte.mDockManager.Redraw(mCarte, DirectCast(page, IDockable))
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel()
            Else
                mCarte.RedrawBMPFinal()
            End If
            P.Invalidate()
        Else
            mMode = ModificationMode.ModifieGraphGPS
        End If
    End Function
    ''' <summary>
    ''' Leaves graph editing, redraws the graph's area, then clears both onGraphGPS and
    ''' SelectedTrace.
    ''' </summary>
    Public Function TermineDeplacementGraphGPS()
        mMode = ModificationMode.Normal
        mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal

        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onGraphGPS.Bounds))
        mCarte.mDockManager.Redraw(mCarte, CType(onGraphGPS, IDockable))
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        onGraphGPS = Nothing
        SelectedTrace = Nothing

    End Function
#End Region

#Region "Deplacement des InfosGPS"
    ''' <summary>
    ''' Hit test for the GPS info box. Unlike IsOnBorderIDockable it has no anchor limits, so all
    ''' four corners and the centre can be grabbed. Select Case True returns the first test that
    ''' matches, in the order listed.
    ''' </summary>
    Private Function IsOnBorderInfosGPS(ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet
        If onInfosGPS Is Nothing Then Return TypeDeBordObjet.NullePart
        Dim rectItem As Rectangle = onInfosGPS.mBounds
        Dim ptClick As Point = New Point(x, y)
        Dim pCoin1, pCoin2, pCoin3, pCoin4 As Point
        Dim pMil(2) As Point
        pCoin1 = New Point(rectItem.Left, rectItem.Top)
        pCoin2 = New Point(rectItem.Left + rectItem.Width, rectItem.Top)
        pCoin3 = New Point(rectItem.Left, rectItem.Top + rectItem.Height)
        pCoin4 = New Point(rectItem.Left + rectItem.Width, rectItem.Top + rectItem.Height)
        pMil(0) = New Point(rectItem.Left + rectItem.Width / 2, rectItem.Top + rectItem.Height / 2)

        Select Case True
            Case IsOnCoin(pCoin1, ptClick, 4)
                Return TypeDeBordObjet.CoinHautGauche
            Case IsOnCoin(pCoin2, ptClick, 4)
                Return TypeDeBordObjet.CoinHautDroit
            Case IsOnCoin(pCoin3, ptClick, 4)
                Return TypeDeBordObjet.CoinBasGauche
            Case IsOnCoin(pCoin4, ptClick, 4)
                Return TypeDeBordObjet.CoinBasDroit
            Case IsOnCoin(pMil(0), ptClick, 4)
                Return TypeDeBordObjet.Milieu
            Case Else
                Return TypeDeBordObjet.NullePart
        End Select
    End Function

    ''' <summary>
    ''' Reshapes the info box from its mBounds. It reads the handle from mModeGRPAPHGPS, which it
    ''' shares with the GPS graph drag.
    ''' </summary>
    Private Function DeplacementCoinInfosGPSEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim pg As Rectangle = onInfosGPS.mBounds
            Select Case mModeGRPAPHGPS
                Case ModeDeplacementDupliquees.CoinBasDroit
                    pg.Height = y - pg.Top
                    pg.Width = x - pg.Left
                Case ModeDeplacementDupliquees.CoinBasGauche
                    pg.Height = y - pg.Top
                    pg.Width = pg.Width - (x - pg.Left)
                    pg.X = x
                Case ModeDeplacementDupliquees.CoinHautDroit
                    pg.Width = x - pg.Left
                    pg.Height = pg.Height - (y - pg.Top)
                    pg.Y = y
                Case ModeDeplacementDupliquees.CoinHautGauche
                    pg.Height = pg.Height - (y - pg.Top)
                    pg.Y = y
                    pg.Width = pg.Width - (x - pg.Left)
                    pg.X = x
                ' Side handles move a single edge. MilieuHaut with top 50, height 40 and y = 30
                ' gives Y 30 and height 60.
                Case ModeDeplacementDupliquees.MilieuBas
                    pg.Height = y - pg.Top
                Case ModeDeplacementDupliquees.MilieuDroit
                    pg.Width = x - pg.Left
                Case ModeDeplacementDupliquees.MilieuGauche
                    pg.Width = pg.Width - (x - pg.Left)
                    pg.X = x
                Case ModeDeplacementDupliquees.MilieuHaut
                    pg.Height = pg.Height - (y - pg.Top)
                    pg.Y = y
                Case ModeDeplacementDupliquees.Milieu
                    pg.Y = y - pg.Height / 2
                    pg.X = x - pg.Width / 2
            End Select
            ' On failure the drag is ended through DefinitionDeplacementInfosGPSFin.
            onInfosGPS.ChangeBounds(pg, False)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementInfosGPSFin()
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' The first call enters ModifieInfosGPS. Later calls mark the box's current bounds, redraw its
    ''' info through oP and repaint the marked area. There is no docking step.
    ''' </summary>
    Public Function DefinitionDeplacementInfosGPSFin()
        If mMode = ModificationMode.ModifieInfosGPS Then
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onInfosGPS.mBounds))
            onInfosGPS.oP.RedrawInfo()
            mCarte.RedrawBMPFinalPartiel()
            P.Invalidate()
        Else
            mMode = ModificationMode.ModifieInfosGPS
        End If
    End Function
    ''' <summary>
    ''' Leaves info box editing, repaints its area and clears onInfosGPS, so it needs a non-null
    ''' onInfosGPS on entry.
    ''' </summary>
    Public Function TermineDeplacementInfosGPS()
        mMode = ModificationMode.Normal
        mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onInfosGPS.mBounds))

        onInfosGPS.oP.RedrawInfo()
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        onInfosGPS = Nothing
    End Function
#End Region
#End Region

#Region "Objets de texte"
#Region "Deplacement des objets graphiques (fin)"
    ''' <summary>
    ''' Ends an annotation mark drag, doing nothing if no mark is held. The mark's parent redraws
    ''' its marks, then the whole final bitmap is rebuilt.
    ''' </summary>
    Public Sub DefinitionDeplacementAnnotationFin(ByVal x As Short, ByVal y As Short)
        If onMark Is Nothing Then Exit Sub
        onMark.oParent.RedrawMarks()
        mCarte.RedrawBMPFinal()
        onMark = Nothing
        mMode = ModificationMode.Normal
        P.Invalidate()
    End Sub
#End Region
#Region "Deplacement des tableaux"
    ''' <summary>
    ''' The table's Position follows the cursor directly, so the grabbed point becomes its Position.
    ''' </summary>
    Public Sub DefinitionDeplacementTableauEnCours(ByVal x As Short, ByVal y As Short)
        P.Cursor = Cursors.SizeAll
        mSelTableau.Position = New Point(x, y)
        P.Invalidate()
    End Sub

    Public Sub DefinitionDeplacementTableauFin()
        P.Cursor = Cursors.Default

        mMode = ModificationMode.Normal

        ' Only the table's bounds at the drop position are marked, then that table alone is
        ' redrawn by its ID before a partial repaint.
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelTableau.GetBounds))
        mCarte.RedrawTableaux(mSelTableau.ID)
        mCarte.RedrawBMPFinalPartiel()
        mSelTableau = Nothing
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Adds a table under a free ID built from the prefix "Requete ", then looks it up by that key
    ''' to bind Ta as its data source before drawing it.
    ''' </summary>
    Sub AddTableauSansConnect(ByVal Ta As MyTable)
        Dim NewKey As String = mCarte.mTableaux.GetFreeID("Requete ")
        Dim mNewTableau As New MyTableau
        mNewTableau.ID = NewKey
        mCarte.mTableaux.Add(mNewTableau)
        mCarte.mTableaux.Item(NewKey).InitDatasource(Ta, False, True)
        mNewTableau.ReDraw()
    End Sub

#End Region
#End Region

#Region "Distance"

    ''' <summary>
    ''' Shows the length of the selection in the info panel. Stats.Distance is taken from (0,0) to
    ''' (Width, Height) of mTempRectSelection.
    ''' </summary>
    Sub AfficheDistancePanel()
        Dim myDistancePixel As Single = CType(Stats.Distance(New PointF(0, 0), New PointF(mTempRectSelection.Width, mTempRectSelection.Height)), Single)
        Dim a, b, myFactorPixel As Double
        If mCarte.mProjection Is Nothing Then
            ' With no projection, it reports pixels and the ratio of the distance to the map
            ' width.
            onAffichePanel(mCarte, 2, "Distance = " & Format(myDistancePixel, "0.0") & " pixels" & Lang.GetString("CarteControl.Message96") & Format(myDistancePixel / mCarte.Bounds.Width, "0.000"), ModeDonneesPanel.Normal)
        Else
            ' With a projection, the pixel length is scaled by the ratio of the real-world width
            ' to the pixel width. 50 pixels on a 500-pixel map whose OrigineBounds width is 20000
            ' gives 0.1 × 20000 = 2000 units.
            myFactorPixel = myDistancePixel / mCarte.Bounds.Width 'Recup Facteur largeur px et facteur largeur reel
            a = myFactorPixel * mCarte.OrigineBounds.Width

            Dim Maj As New MyTriPoint(a, a)
            a = Maj.X
            ' The format "# ### ##0" groups thousands with spaces and drops decimals, and the unit
            ' name comes from the projection.
            onAffichePanel(mCarte, 2, "Distance = " & Format(a, "# ### ##0") & " " & MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite), ModeDonneesPanel.Normal)
        End If


    End Sub

#End Region

#Region "Redimension et déplacement du controle lui meme"

    ''' <summary>
    ''' The resize grip is the 8-by-8 square in the control's bottom-right corner. Width 300 and
    ''' Height 200 give (292,192,8,8), which holds x from 292 to 299.
    ''' </summary>
    Private Function IsOnCoinCarte(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim mRect As Rectangle
        mRect = New Rectangle(Me.Width - 8, Me.Height - 8, 8, 8)
        If mRect.Contains(x, y) Then
            Return True
        End If
    End Function


    ''' <summary>
    ''' Mouse coordinates are relative to the control, so setting Width and Height to them makes the
    ''' bottom-right corner follow the cursor.
    ''' </summary>
    Private Sub DefinitionTailleFenetreEnCours(ByVal x As Integer, ByVal y As Integer)
        Me.Width = x
        Me.Height = y
        P.Invalidate()
    End Sub
#End Region

#Region "Main Objects"

#End Region

End Class

End Namespace
