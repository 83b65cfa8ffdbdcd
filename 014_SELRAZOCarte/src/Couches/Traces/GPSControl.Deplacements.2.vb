' Implements the drag-to-move and drag-to-resize interactions for the map's blocks: the scale bar,
' the insets, the GPS graph, the GPS info box, annotations and tables, plus the distance readout,
' the control's own size and the drawing frame. Most blocks follow the same sequence. An EnCours
' method runs on each pointer move and derives new bounds from the pointer. A
' DefinitionDeplacement...Fin method only switches mMode into the block's modification mode the
' first time it is called, and commits the layout on later calls. A Termine... method puts mMode
' back to Normal and releases the selection. Moves from the middle handle detach an anchored block
' only after a 100-pixel drag, keeping the old anchor in oldAncrage and raising IsPucesFlottantes;
' the Fin methods compare that anchor with NewAncrage to re-anchor the block through the dock
' manager.
Imports SELRAZO.Carte.Base

Namespace Couches.Traces
Partial Public Class GPSControl
    Inherits System.Windows.Forms.UserControl
    Implements Base.Divers.ICarteControl

#Region "Outil - Deplacement Bloc ENCART"
    ''' <summary>
    ''' Returns the bounds the dockable block would have with the pointer at (x, y), starting from
    ''' ID.Bounds. On corner modes, a side touching the block's anchor stays fixed. For example,
    ''' CoinBasDroit with anchor Haut changes only the height. The four Milieu edge modes have empty
    ''' cases, so they return the bounds unchanged. Any exception returns the current bounds, so a
    ''' drag step never fails.
    ''' </summary>
    Private Function GetRectangleIDockableEnCours(ByVal ID As Carte.Base.Divers.IDockable, ByVal mode As Fonctions.ModeDeplacementObjet, ByVal x As Integer, ByVal y As Integer) As Rectangle
        Try
            Dim oRectangle As Rectangle = ID.Bounds
            Select Case mode
                Case Fonctions.ModeDeplacementObjet.CoinBasDroit
                    ' Anchored at the bottom, bottom-right or right, the dragged corner is pinned,
                    ' so nothing changes. Otherwise, with bounds (10,20,100,50) and the pointer at
                    ' (150,90), the height becomes 90-20=70 and the width becomes 150-10=140.
                    If ID.Ancre = Base.Divers.AncreEnum.Bas Or ID.Ancre = Base.Divers.AncreEnum.BasDroite Or ID.Ancre = Base.Divers.AncreEnum.Droite Then
                    Else
                        If ID.Ancre <> Base.Divers.AncreEnum.BasGauche Then
                            oRectangle.Height = y - oRectangle.Top
                        End If
                        If ID.Ancre = Base.Divers.AncreEnum.HautDroite Or ID.Ancre = Base.Divers.AncreEnum.Haut Then
                        Else
                            oRectangle.Width = x - oRectangle.Left
                        End If
                    End If
                Case Fonctions.ModeDeplacementObjet.CoinBasGauche
                    ' Left-side corners move the left edge. The width grows by the distance the
                    ' pointer moved left of Left, and X then follows the pointer, so the right
                    ' edge stays put. For example, Left 10, Width 100 and x=0 give Width 110 and X
                    ' 0, and the right edge stays at 110.
                    If ID.Ancre = Base.Divers.AncreEnum.Bas Or ID.Ancre = Base.Divers.AncreEnum.BasGauche Or ID.Ancre = Base.Divers.AncreEnum.Gauche Then
                    Else
                        If ID.Ancre <> Base.Divers.AncreEnum.BasDroite Then
                            oRectangle.Height = y - oRectangle.Top
                        End If
                        If ID.Ancre = Base.Divers.AncreEnum.HautGauche Or ID.Ancre = Base.Divers.AncreEnum.Haut Then
                        Else
                            oRectangle.Width -= (x - oRectangle.Left)
                            oRectangle.X = x
                        End If
                    End If
                Case Fonctions.ModeDeplacementObjet.CoinHautDroit
                    ' Top corners use the same rule vertically: the height absorbs the shift of
                    ' the top edge before Y moves, so the bottom edge stays where it was.
                    If ID.Ancre = Base.Divers.AncreEnum.Haut Or ID.Ancre = Base.Divers.AncreEnum.HautDroite Or ID.Ancre = Base.Divers.AncreEnum.Droite Then
                    Else
                        If ID.Ancre <> Base.Divers.AncreEnum.HautGauche Then
                            oRectangle.Height -= (y - oRectangle.Top)
                            oRectangle.Y = y
                        End If
                        If ID.Ancre = Base.Divers.AncreEnum.BasDroite Or ID.Ancre = Base.Divers.AncreEnum.Bas Then
                        Else
                            oRectangle.Width = x - oRectangle.Left
                        End If
                    End If
                Case Fonctions.ModeDeplacementObjet.CoinHautGauche
                    If ID.Ancre = Base.Divers.AncreEnum.Haut Or ID.Ancre = Base.Divers.AncreEnum.HautGauche Or ID.Ancre = Base.Divers.AncreEnum.Gauche Then
                    Else
                        If ID.Ancre <> Base.Divers.AncreEnum.HautDroite Then
                            oRectangle.Height -= (y - oRectangle.Top)
                            oRectangle.Y = y
                        End If
                        If ID.Ancre = Base.Divers.AncreEnum.BasGauche Or ID.Ancre = Base.Divers.AncreEnum.Bas Then
                        Else
                            oRectangle.Width -= (x - oRectangle.Left)
                            oRectangle.X = x
                        End If
                    End If
                Case Fonctions.ModeDeplacementObjet.MilieuBas
                Case Fonctions.ModeDeplacementObjet.MilieuDroit
                Case Fonctions.ModeDeplacementObjet.MilieuGauche
                Case Fonctions.ModeDeplacementObjet.MilieuHaut
                Case Fonctions.ModeDeplacementObjet.Milieu
                    ' An anchored block is detached only when the pointer has gone more than 100
                    ' pixels from mPoint on either axis. A smaller drag returns the bounds
                    ' unchanged. oldAncrage is captured only on the first detaching step, so later
                    ' steps cannot overwrite the original anchor with Flottant.
                    If ID.Ancre <> Base.Divers.AncreEnum.Flottant Then
                        If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                            If Not IsPucesFlottantes Then oldAncrage = ID.Ancre
                            IsPucesFlottantes = True
                            ID.Ancre = Base.Divers.AncreEnum.Flottant
                        Else
                            Return oRectangle
                        End If
                    Else
                        If Not IsPucesFlottantes Then oldAncrage = ID.Ancre
                        IsPucesFlottantes = True
                    End If
                    ' Centres the block on the pointer. Height/2 is a Double that VB rounds back
                    ' to Integer, so height 50 and y=100 give Y=75.
                    If ID.Ancre = Base.Divers.AncreEnum.Flottant Then
                        oRectangle.Y = y - oRectangle.Height / 2
                        oRectangle.X = x - oRectangle.Width / 2
                    End If
            End Select
            Return oRectangle
        Catch ex As Exception
            Return ID.Bounds
        End Try
    End Function

    ''' <summary>
    ''' Commits a scale bar move. While the control is not yet in ModifieEchelle mode, the call only
    ''' enters that mode.
    ''' </summary>
    Public Sub DefinitionDeplacementEchelleFin()
        If mMode = Fonctions.ModificationMode.ModifieEchelle Then
            Dim ID As Base.Divers.IDockable = mCarte.mEchelle
            If IsPucesFlottantes Then
                ' When the anchor has changed, the old anchor is restored before SetAncrage, so
                ' the dock manager sees the transition from oldAncrage to NewAncrage rather than
                ' from Flottant.
                If oldAncrage <> NewAncrage Then
                    ID.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(ID, NewAncrage)
                End If
                ID.Ancre = NewAncrage
                ' Reassigning Bounds to itself runs the property setter again now that the final
                ' anchor is set.
                ID.Bounds = ID.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                ' Both anchor fields are reset to Flottant, so when the next block runs oldAncrage
                ' = NewAncrage, which chooses the partial redraw below.
                oldAncrage = Base.Divers.AncreEnum.Flottant
                NewAncrage = Base.Divers.AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            ' A block that stays floating has its screen area merged into mFileIDs before the dock
            ' manager redraws it, so that area is refreshed. An anchor change still forces a full
            ' RedrawBMPFinal.
            If ID.Ancre = Base.Divers.AncreEnum.Flottant Then
                mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, ID.Bounds))
                mCarte.mDockManager.Redraw(mCarte, ID)
                If oldAncrage = NewAncrage Then
                    mCarte.RedrawBMPFinalPartiel()
                Else
                    mCarte.RedrawBMPFinal()
                End If
                P.Invalidate()
                oldAncrage = Base.Divers.AncreEnum.Flottant
                NewAncrage = Base.Divers.AncreEnum.Flottant
            End If
        Else
            mMode = Fonctions.ModificationMode.ModifieEchelle
        End If
    End Sub

    ''' <summary>
    ''' Ends scale-bar editing by resetting both the control mode and the shared scale-drag mode,
    ''' then redraws the scale bar and the whole map.
    ''' </summary>
    Public Function TermineDeplacementEchelle()
        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeECHELLE = Fonctions.ModeDeplacementObjets.Normal
        mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle)
        mCarte.RedrawBMPFinal()
        P.Invalidate()
    End Function

#End Region

#Region "Outil - Deplacement Bloc ENCART"

#Region "Encart"
    ''' <summary>
    ''' Reports whether (x, y) falls inside the screen rectangle of any inset, checked in list
    ''' order, with the first hit returning True. Each rectangle is cloned before Offset and Inflate
    ''' widen it, so the hit margin does not change the inset's own bounds. When no inset matches,
    ''' the Boolean default False is returned.
    ''' </summary>
    Private Function IsOnENCART(ByVal x As Integer, ByVal y As Integer) As Boolean
        For i As Integer = 0 To mCarte.mEncart.Count - 1
            Dim o As Carte.Couches.Duplication.MyEncart = mCarte.mEncart.Item(i)
            ' The parent map is attached before ScreenBounds is read.
            o.SetParentCarte(mCarte)
            Dim rect As Parseur.GeoProjections.MyRectangleF = o.ScreenBounds.Clone
            rect.Offset(-4, -4)
            rect.Inflate(8, 8)
            If rect.Contains(x, y) Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Drag step for the selected inset (mSelEncart). The shared helper computes the rectangle, and
    ''' the 100-pixel detach check is repeated here so that a short middle drag exits before
    ''' ScreenBounds is written. Any error ends the drag through DefinitionDeplacementEncartFin.
    ''' </summary>
    Private Function DeplacementCoinEncartEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim ID As Base.Divers.IDockable = mSelEncart

            Dim oRectangle As Rectangle = GetRectangleIDockableEnCours(ID, Fonctions.mModeENCART, x, y)
            If Fonctions.mModeENCART = Fonctions.ModeDeplacementDupliquees.Milieu Then
                If ID.Ancre <> Base.Divers.AncreEnum.Flottant Then
                    If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                        If Not IsPucesFlottantes Then oldAncrage = ID.Ancre
                        IsPucesFlottantes = True
                        ID.Ancre = Base.Divers.AncreEnum.Flottant
                    Else
                        Exit Function
                    End If
                Else
                    If Not IsPucesFlottantes Then oldAncrage = ID.Ancre
                    IsPucesFlottantes = True
                End If
            End If
            ' Integer bounds are converted to the MyRectangleF that the inset keeps as its screen
            ' rectangle.
            mSelEncart.ScreenBounds = New Parseur.GeoProjections.MyRectangleF(oRectangle.X, oRectangle.Y, oRectangle.Width, oRectangle.Height)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementEncartFin()
        End Try
    End Function
    ''' <summary>
    ''' Commits an inset move, using the same toggle and re-anchoring sequence as the scale bar.
    ''' mSelEncart is assigned the ID again after SetAncrage.
    ''' </summary>
    Public Function DefinitionDeplacementEncartFin()
        If mMode = Fonctions.ModificationMode.ModifieEncart Then
            Dim ID As Base.Divers.IDockable = mSelEncart

            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    'Recalcule la taille
                    ID.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(ID, NewAncrage)
                    mSelEncart = ID
                End If
                ID.Ancre = NewAncrage
                ID.Bounds = ID.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = Base.Divers.AncreEnum.Flottant
                NewAncrage = Base.Divers.AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            ' Both OrigineScreenBounds and Bounds are merged into mFileIDs, so the area the inset
            ' left and the area it now covers are both redrawn.
            If mSelEncart.Ancre = Base.Divers.AncreEnum.Flottant Then
                mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.OrigineScreenBounds))
                mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.Bounds))
                mCarte.mDockManager.Redraw(mCarte, ID)
                If oldAncrage = NewAncrage Then
                    mCarte.RedrawBMPFinalPartiel()
                Else
                    mCarte.RedrawBMPFinal()
                End If
                P.Invalidate()
            End If
        Else
            mMode = Fonctions.ModificationMode.ModifieEncart
        End If
    End Function
    ''' <summary>
    ''' Ends inset editing. It refreshes the old and new areas one last time, then clears
    ''' mSelEncart, so no inset method can be called again until a new inset is selected.
    ''' </summary>
    Public Function TermineDeplacementEncart()
        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeENCART = Fonctions.ModeDeplacementDupliquees.Normal

        mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.OrigineScreenBounds))
        mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.Bounds))
        mCarte.mDockManager.Redraw(mCarte, mSelEncart)
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        mSelEncart = Nothing
    End Function
#End Region

#Region "Graph GPS"
    ''' <summary>
    ''' Drag step for the GPS graph (onGraphGPS), following the same anchor and 100-pixel rules as
    ''' the inset drag. The size is applied before the location.
    ''' </summary>
    Private Function DeplacementCoinGraphGPSEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim ID As Base.Divers.IDockable = onGraphGPS
            Dim oRectangle As Rectangle = GetRectangleIDockableEnCours(ID, Fonctions.mModeGRPAPHGPS, x, y)
            If Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Milieu Then
                If ID.Ancre <> Base.Divers.AncreEnum.Flottant Then
                    If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                        If Not IsPucesFlottantes Then oldAncrage = ID.Ancre
                        IsPucesFlottantes = True
                        ID.Ancre = Base.Divers.AncreEnum.Flottant
                    Else
                        Exit Function
                    End If
                Else
                    If Not IsPucesFlottantes Then oldAncrage = ID.Ancre
                    IsPucesFlottantes = True
                End If
            End If
            onGraphGPS.ChangeSize(oRectangle.Size)
            onGraphGPS.ChangeLocation(oRectangle.Location)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementGraphGPSFin()
        End Try
    End Function
    ''' <summary>
    ''' Commits a GPS graph move with the same toggle, re-anchor and partial-or-full redraw rules as
    ''' DefinitionDeplacementEchelleFin.
    ''' </summary>
    Public Function DefinitionDeplacementGraphGPSFin()
        If mMode = Fonctions.ModificationMode.ModifieGraphGPS Then
            Dim ID As Base.Divers.IDockable = onGraphGPS
            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    'Recalcule la taille
                    ID.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(ID, NewAncrage)
                End If
                ID.Ancre = NewAncrage
                ID.Bounds = ID.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = Base.Divers.AncreEnum.Flottant
                NewAncrage = Base.Divers.AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            If onGraphGPS.Ancre = Base.Divers.AncreEnum.Flottant Then
                mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onGraphGPS.Bounds))
                mCarte.mDockManager.Redraw(mCarte, CType(onGraphGPS, Carte.Base.Divers.IDockable))
                If oldAncrage = NewAncrage Then
                    mCarte.RedrawBMPFinalPartiel()
                Else
                    mCarte.RedrawBMPFinal()
                End If
                P.Invalidate()
            End If
        Else
            mMode = Fonctions.ModificationMode.ModifieGraphGPS
        End If
    End Function
    ''' <summary>
    ''' Ends GPS graph editing and clears both onGraphGPS and SelectedTrace after the final redraw,
    ''' so both are Nothing afterwards.
    ''' </summary>
    Public Function TermineDeplacementGraphGPS()
        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Normal
        mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onGraphGPS.Bounds))

        mCarte.mDockManager.Redraw(mCarte, CType(onGraphGPS, Carte.Base.Divers.IDockable))
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        onGraphGPS = Nothing
        SelectedTrace = Nothing
    End Function
#End Region

#Region "InfosGPS"
    'Vérifie si le point passer en paramètre est sur une bordure de la forme interne
    Private Function IsOnBorderInfosGPS(ByVal x As Integer, ByVal y As Integer) As Fonctions.TypeDeBordObjet
        ' Returns NullePart when no info box is selected. Otherwise it tests the four corners and
        ' then the centre with a tolerance of 4 pixels, and the first match wins. The local mPoint
        ' hides the field of the same name.
        If onInfosGPS Is Nothing Then Return Fonctions.TypeDeBordObjet.NullePart
        Dim mRectangle As Rectangle = onInfosGPS.mBounds
        'Coin haut gauche
        Dim mCoinHautGauche As New Point(mRectangle.Left, mRectangle.Top)
        Dim mCoinHautDroit As New Point(mRectangle.Left + mRectangle.Width, mRectangle.Top)
        Dim mCoinBasGauche As New Point(mRectangle.Left, mRectangle.Top + mRectangle.Height)
        Dim mCoinBasDroit As New Point(mRectangle.Left + mRectangle.Width, mRectangle.Top + mRectangle.Height)
        Dim mMilieu As New Point(mRectangle.Left + mRectangle.Width / 2, mRectangle.Top + mRectangle.Height / 2)
        Dim mPoint As New Point(x, y)

        If IsOnCoin(mCoinHautGauche, mPoint, 4) Then Return Fonctions.TypeDeBordObjet.CoinHautGauche
        If IsOnCoin(mCoinHautDroit, mPoint, 4) Then Return Fonctions.TypeDeBordObjet.CoinHautDroit
        If IsOnCoin(mCoinBasGauche, mPoint, 4) Then Return Fonctions.TypeDeBordObjet.CoinBasGauche
        If IsOnCoin(mCoinBasDroit, mPoint, 4) Then Return Fonctions.TypeDeBordObjet.CoinBasDroit
        If IsOnCoin(mMilieu, mPoint, 4) Then Return Fonctions.TypeDeBordObjet.Milieu

        Return Fonctions.TypeDeBordObjet.NullePart
    End Function
    'Déplace un des coins du rectangle
    Private Function DeplacementCoinInfosGPSEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            ' The info box has no anchor, so every handle, including the four edge midpoints,
            ' resizes or moves it directly. The mode is read from the same mModeGRPAPHGPS field as
            ' the GPS graph drag.
            Dim oRectangle As Rectangle = onInfosGPS.mBounds
            Select Case Fonctions.mModeGRPAPHGPS
                Case Fonctions.ModeDeplacementDupliquees.CoinBasDroit
                    oRectangle.Height = y - oRectangle.Top
                    oRectangle.Width = x - oRectangle.Left
                Case Fonctions.ModeDeplacementDupliquees.CoinBasGauche
                    oRectangle.Height = y - oRectangle.Top
                    oRectangle.Width -= (x - oRectangle.Left)
                    oRectangle.X = x
                Case Fonctions.ModeDeplacementDupliquees.CoinHautDroit
                    oRectangle.Width = x - oRectangle.Left
                    oRectangle.Height -= (y - oRectangle.Top)
                    oRectangle.Y = y
                Case Fonctions.ModeDeplacementDupliquees.CoinHautGauche
                    oRectangle.Height -= (y - oRectangle.Top)
                    oRectangle.Y = y
                    oRectangle.Width -= (x - oRectangle.Left)
                    oRectangle.X = x
                Case Fonctions.ModeDeplacementDupliquees.MilieuBas
                    oRectangle.Height = y - oRectangle.Top
                Case Fonctions.ModeDeplacementDupliquees.MilieuDroit
                    oRectangle.Width = x - oRectangle.Left
                Case Fonctions.ModeDeplacementDupliquees.MilieuGauche
                    oRectangle.Width -= (x - oRectangle.Left)
                    oRectangle.X = x
                Case Fonctions.ModeDeplacementDupliquees.MilieuHaut
                    ' Dragging the top edge from Top 20, Height 50 to y=30 gives Height 40 and Y
                    ' 30, so the bottom stays at 70.
                    oRectangle.Height -= y - oRectangle.Top
                    oRectangle.Y = y
                Case Fonctions.ModeDeplacementDupliquees.Milieu
                    oRectangle.Y = y - oRectangle.Height / 2
                    oRectangle.X = x - oRectangle.Width / 2
            End Select
            ' Errors in a step fall to DefinitionDeplacementInfosGPSFin, which commits whatever
            ' bounds were last applied.
            onInfosGPS.ChangeBounds(oRectangle, False)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementInfosGPSFin()
        End Try
    End Function
    ''' <summary>
    ''' The first call enters ModifieInfosGPS. Later calls merge the box's area into mFileIDs,
    ''' redraw its information layer and refresh that part of the map.
    ''' </summary>
    Public Function DefinitionDeplacementInfosGPSFin()
        If mMode = Fonctions.ModificationMode.ModifieInfosGPS Then
            ''Modifie la couche d'information
            mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onInfosGPS.mBounds))
            onInfosGPS.oP.RedrawInfo()
            mCarte.RedrawBMPFinalPartiel()
            P.Invalidate()
        Else
            mMode = Fonctions.ModificationMode.ModifieInfosGPS
        End If
    End Function
    ''' <summary>
    ''' Ends info box editing. It resets the shared mModeGRPAPHGPS too, does a last partial refresh
    ''' and clears onInfosGPS.
    ''' </summary>
    Public Function TermineDeplacementInfosGPS()
        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Normal
        mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onInfosGPS.mBounds))
        onInfosGPS.oP.RedrawInfo()
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        onInfosGPS = Nothing
    End Function
#End Region

#Region "Annotations"
    ''' <summary>
    ''' Ends an annotation drag. It does nothing when no mark is held, and otherwise redraws the
    ''' parent's marks and the whole map, then clears onMark and returns to Normal mode.
    ''' </summary>
    Public Sub DefinitionDeplacementAnnotationFin(ByVal x As Short, ByVal y As Short)
        If onMark Is Nothing Then Exit Sub
        onMark.oParent.RedrawMarks()
        mCarte.RedrawBMPFinal()
        onMark = Nothing
        mMode = Fonctions.ModificationMode.Normal
        P.Invalidate()
    End Sub
#End Region

#End Region

#Region "Outil - Deplacement Bloc TABLEAU"
    ''' <summary>
    ''' Moves the selected table to (x, y) on each step and shows the move cursor throughout the
    ''' drag.
    ''' </summary>
    Public Sub DefinitionDeplacementTableauEnCours(ByVal x As Short, ByVal y As Short)
        P.Cursor = Cursors.SizeAll
        mSelTableau.SetPosition(x, y)
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Restores the cursor, returns to Normal mode, merges the table's current area into mFileIDs,
    ''' redraws the table by its ID and then the affected part of the map. The selection is cleared
    ''' last because the earlier steps read it.
    ''' </summary>
    Public Sub DefinitionDeplacementTableauFin()
        P.Cursor = Cursors.Default
        mMode = Fonctions.ModificationMode.Normal
        mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelTableau.GetBounds))
        mCarte.RedrawTableaux(mSelTableau.ID)
        mCarte.RedrawBMPFinalPartiel()
        mSelTableau = Nothing
        P.Invalidate()
    End Sub
    Public Sub AddTableauSansConnect(ByVal Ta As Data.MyTable)
        ' GetFreeID returns an ID that starts with "Requete " and is not yet used in mTableaux, so
        ' the Item(ID) lookup below finds this table.
        Dim ID As String = mCarte.mTableaux.GetFreeID("Requete ")

        Dim mTab As New Utilities.Tableaux.MyTableau
        mTab.ID = ID
        mCarte.mTableaux.Add(mTab)
        mCarte.mTableaux.Item(ID).InitDatasource(Ta, False, True)
        mTab.ReDraw()
    End Sub
#End Region

#Region "Distance"
    ''' <summary>
    ''' Shows the length between (0,0) and (Width, Height) of the temporary selection rectangle,
    ''' which is its diagonal, as computed by Stats.Distance.
    ''' </summary>
    Public Sub AfficheDistancePanel()
        Dim o1 As New PointF(0, 0)
        Dim o2 As New PointF(mTempRectSelection.Width, mTempRectSelection.Height)
        Dim mDistance As Single = Stats.Distance(o1, o2)
        ' Without a projection, the value is shown in pixels, followed by its ratio to the map's
        ' on-screen width to three decimals.
        If mCarte.mProjection Is Nothing Then
            onAffichePanel(mCarte, 2, "Distance = " + Format(mDistance, "0.0") + " pixels" + Fonctions.Lang.GetString("CarteControl.Message96") + Format(mDistance / Me.mCarte.Bounds.Width, "0.000"), Base.Divers.ModeDonneesPanel.Normal)
            Exit Sub
        End If

        ' Scales the pixel length to the map's original extent. For example, 200 px on an 800 px
        ' wide map whose OrigineBounds.Width is 40000 gives 10000. That value goes through
        ' MyTriPoint and its X is read back before being shown with space-grouped digits and the
        ' projection's unit.
        Dim md As Double = (mDistance / Me.mCarte.Bounds.Width) * Me.mCarte.OrigineBounds.Width
        Dim triP As New Parseur.GeoProjections.MyTriPoint(md, md)
        md = (triP.X)

        onAffichePanel(mCarte, 2, "Distance = " + Format(md, "# ### ##0") + " " + Parseur.GeoProjections.MyProjectionFactory.ToStringUnite(Me.mCarte.mProjection.Unite), Base.Divers.ModeDonneesPanel.Normal)
    End Sub
#End Region

#Region "Dimension de zone d'affichage - Launcher"
    'Renvoi vrai si les coordonnées passées en paramètre sont sur coin de la carte
    Private Function IsOnCoinCarte(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' The resize grip is the 8×8 square in the control's bottom-right corner. With Width 400,
        ' Contains accepts x from 392 to 399.
        Dim rectangle As New Rectangle(Me.Width - 8, Me.Height - 8, 8, 8)
        Return rectangle.Contains(x, y)
    End Function
    'Défini la position lors du redimensionnement
    Private Sub DefinitionTailleFenetreEnCours(ByVal x As Integer, ByVal y As Integer)
        ' The pointer coordinates are used directly as the new width and height, so they must be
        ' relative to the control's top-left corner.
        Me.Width = x
        Me.Height = y
        P.Invalidate()
    End Sub
#End Region

#Region "Outil - Deplacement du cadre d'affichage"
    ''' <summary>
    ''' Returns True when the point lies on one of the four sides of mCadreDessin, walked from the
    ''' top-left corner down, across, up and back. It also returns True when the point is on the
    ''' centre handle. That handle is found from GetBoundsAt100Pct, not from mCadreDessin.
    ''' </summary>
    Private Function IsOnBorderCadreDessin(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim mCadre As Rectangle = mCarte.mCadreDessin
        Dim B1 As New Point(mCadre.X, mCadre.Y)
        Dim B2 As New Point(mCadre.X, mCadre.Y + mCadre.Height)
        Dim B3 As New Point(mCadre.X + mCadre.Width, mCadre.Y + mCadre.Height)
        Dim B4 As New Point(mCadre.X + mCadre.Width, mCadre.Y)
        Dim mPoint As New Point(x, y)

        If MyIntersection.IsOnLine(mPoint, B1, B2) Then Return True
        If MyIntersection.IsOnLine(mPoint, B2, B3) Then Return True
        If MyIntersection.IsOnLine(mPoint, B3, B4) Then Return True
        If MyIntersection.IsOnLine(mPoint, B4, B1) Then Return True
        If IsOnCoinCadreDessin(mPoint.X, mPoint.Y) = Fonctions.TypeDeBordObjet.Milieu Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Checks nine handles with an 8-pixel tolerance in a fixed order: the corners, then the
    ''' centre, then the edge midpoints. The first match wins. A midpoint such as Left 0 and Width
    ''' 101 gives 50.5, which VB's banker's rounding turns into 50.
    ''' </summary>
    Private Function IsOnCoinCadreDessin(ByVal x As Integer, ByVal y As Integer) As Fonctions.TypeDeBordObjet
        'Retourne les coins du cadre de dessin
        Dim mRectangle As Rectangle = mCarte.GetBoundsAt100Pct
        'Coin haut gauche
        Dim mCoinHautGauche As New Point(mRectangle.Left, mRectangle.Top)
        Dim mCoinHautDroit As New Point(mRectangle.Left + mRectangle.Width, mRectangle.Top)
        Dim mCoinBasGauche As New Point(mRectangle.Left, mRectangle.Top + mRectangle.Height)
        Dim mCoinBasDroit As New Point(mRectangle.Left + mRectangle.Width, mRectangle.Top + mRectangle.Height)
        Dim mMilieu As New Point(mRectangle.Left + mRectangle.Width / 2, mRectangle.Top + mRectangle.Height / 2)
        Dim mMilieuBas As New Point(mRectangle.Left + mRectangle.Width / 2, mRectangle.Top + mRectangle.Height)
        Dim mMilieuHaut As New Point(mRectangle.Left + mRectangle.Width / 2, mRectangle.Top)
        Dim mMilieuGauche As New Point(mRectangle.Left, mRectangle.Top + mRectangle.Height / 2)
        Dim mMilieuDroit As New Point(mRectangle.Left + mRectangle.Width, mRectangle.Top + mRectangle.Height / 2)
        Dim mPoint As New Point(x, y)

        If IsOnCoin(mCoinHautGauche, mPoint, 8) Then Return Fonctions.TypeDeBordObjet.CoinHautGauche
        If IsOnCoin(mCoinHautDroit, mPoint, 8) Then Return Fonctions.TypeDeBordObjet.CoinHautDroit
        If IsOnCoin(mCoinBasGauche, mPoint, 8) Then Return Fonctions.TypeDeBordObjet.CoinBasGauche
        If IsOnCoin(mCoinBasDroit, mPoint, 8) Then Return Fonctions.TypeDeBordObjet.CoinBasDroit
        If IsOnCoin(mMilieu, mPoint, 8) Then Return Fonctions.TypeDeBordObjet.Milieu
        If IsOnCoin(mMilieuBas, mPoint, 8) Then Return Fonctions.TypeDeBordObjet.MilieuBas
        If IsOnCoin(mMilieuHaut, mPoint, 8) Then Return Fonctions.TypeDeBordObjet.MilieuHaut
        If IsOnCoin(mMilieuGauche, mPoint, 8) Then Return Fonctions.TypeDeBordObjet.MilieuGauche
        If IsOnCoin(mMilieuDroit, mPoint, 8) Then Return Fonctions.TypeDeBordObjet.MilieuDroit
        Return Fonctions.TypeDeBordObjet.NullePart
    End Function
    ''' <summary>
    ''' The first call enters ModifieCadreDessin. The next call rebuilds the map at the control's
    ''' current size and, unlike the block Fin methods, returns to Normal mode itself.
    ''' </summary>
    Public Function DefinitionDeplacementCadreDessinFin()
        ''Modifie le cadre de dessin
        If mMode = Fonctions.ModificationMode.ModifieCadreDessin Then
            ''Recalcul le cadre de dessin en pixels
            mCarte.ReDraw(Me.Width, Me.Height)
            mMode = Fonctions.ModificationMode.Normal
            P.Invalidate()
        Else
            mMode = Fonctions.ModificationMode.ModifieCadreDessin
        End If
    End Function
#End Region


End Class
End Namespace
