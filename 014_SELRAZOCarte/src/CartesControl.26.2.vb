' Handles interactive editing of the elements laid over the map in this partial CartesControl. It
' converts points between the map projection and the projection registered under ID 1000. It also
' hit-tests, drags, resizes and finally redraws the north arrow, objects, graphs, city markers,
' insets, images and GPS graphs. Editing follows a staged flow: a hit test finds what the cursor
' touches, an …EnCours method reshapes the selected element on each mouse move and only
' invalidates P, and a …Fin or Termine… method commits by redrawing layers and the final bitmap.
' Shared fields carry a drag between calls: mMode, the per-kind Fonctions.mMode… fields, the
' selected-element fields, mPoint, and IsPucesFlottantes with oldAncrage and NewAncrage for
' detaching and re-anchoring dockable elements.
Imports SELRAZO.Parseur.Reseau
Imports SELRAZO.Utilities
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization.Formatters.Binary
Imports SELRAZO.Config
Imports SELRAZO.Graph
Imports SELRAZO.Geocodage
Imports SELRAZO.Config.Index
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config.Projections
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Outils
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formes.Dessin

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements SELRAZO.Carte.Base.Divers.ICarteControl

    ''' <summary>
    ''' Converts a point from the map's projection into the projection registered under ID 1000, set
    ''' to radian coordinates. Returns (0,0) when the map has no projection or the transform throws,
    ''' so callers cannot tell a failure from a true origin point.
    ''' </summary>
    Friend Function GetLongLat(ByVal Coord As MyTriPoint) As MyTriPoint
        Dim MyTransform As New MyProjectionTransform
        If mCarte.mProjection Is Nothing Then Return New MyTriPoint(0, 0)
        ' The target projection is fetched and its TypeCoord set on every call; a new MyTriPoint
        ' is then built from Coord.X and Coord.Y alone.
        Dim mProjDefault As IProjection = SELRAZO.Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
        mProjDefault.TypeCoord = IProjection.TypeCoordonnees.Radian
        MyTransform.ProjectionSource = mCarte.mProjection
        MyTransform.ProjectionDestination = mProjDefault
        Try
            Return MyTransform.Transform(New MyTriPoint(Coord.X, Coord.Y))
        Catch ex As Exception
            Return New MyTriPoint(0, 0)
        End Try
    End Function
    ''' <summary>
    ''' Reverse of GetLongLat: projection 1000 in radians is the source and the map projection is
    ''' the destination, with the same (0,0) fallback. Taking a PointF means the input values arrive
    ''' as single precision.
    ''' </summary>
    Friend Function FromLongLat(ByVal Coord As System.Drawing.PointF) As MyTriPoint
        Dim MyTransform As New MyProjectionTransform
        If mCarte.mProjection Is Nothing Then Return New MyTriPoint(0, 0)
        Dim mProjDefault As IProjection = SELRAZO.Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
        mProjDefault.TypeCoord = IProjection.TypeCoordonnees.Radian
        MyTransform.ProjectionSource = mProjDefault
        MyTransform.ProjectionDestination = mCarte.mProjection
        Try
            Return MyTransform.Transform(New MyTriPoint(Coord.X, Coord.Y))
        Catch ex As Exception
            Return New MyTriPoint(0, 0)
        End Try
    End Function
    ''' <summary>
    ''' Ends a drag of the north arrow (mCarte.mFlecheNord). It resets the cursor and mode,
    ''' re-anchors the arrow through the dock manager if the drag detached it, and then redraws
    ''' where the arrow floats.
    ''' </summary>
    Public Sub DefinitionDeplacementFlecheNordFin()
        P.Cursor = Cursors.Default
        Me.mMode = Fonctions.ModificationMode.Normal
        Dim idok As IDockable = mCarte.mFlecheNord
        If IsPucesFlottantes Then
            If oldAncrage <> NewAncrage Then
                ' Ancre is put back to oldAncrage before SetAncrage, so the dock manager receives
                ' the arrow with the anchor it had before the drag rather than Flottant.
                idok.Ancre = oldAncrage
                Me.mCarte.mDockManager.SetAncrage(idok, NewAncrage)
            End If
            idok.Ancre = NewAncrage
            ' The self-assignment runs the Bounds setter again with the anchor just set.
            idok.Bounds = idok.Bounds
            mCarte.RedrawBMPFinal()
            mRectIsOn = New Rectangle
            P.Invalidate()
            IsPucesFlottantes = False
            ' Both anchors are reset to Flottant, so the comparison in the next block finds them
            ' equal and takes the partial redraw.
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
        End If
        IsPucesFlottantes = False
        If mCarte.mFlecheNord.Ancre = AncreEnum.Flottant Then
            ' The IDs that MyBMPCalques.GetFileIDs returns for the arrow's bounds at the map size
            ' are merged into mFileIDs before the dock manager and final-bitmap redraws run.
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, idok.Bounds))
            mCarte.mDockManager.Redraw(mCarte, mCarte.mFlecheNord)
            ' Equal anchors mean the arrow stayed floating, so only a partial redraw of the final
            ' bitmap is done; otherwise the whole bitmap is redrawn.
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel()
            Else
                mCarte.RedrawBMPFinal()
            End If
            Me.mRectIsOn = New Rectangle
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
        End If
    End Sub
    'Objets

#Region "Objets"
#End Region

    'Villes

#Region "Villes"
#End Region

    'Encart

#Region "Objets sur la carte"


    ''' <summary>
    ''' Selects the first object under (x,y), scanning every layer in mCarte.mObjets in order. The
    ''' current selection is skipped, so clicking where several objects overlap moves the selection
    ''' to another one. Returns True and repaints on a hit; otherwise it ends without Return, yields
    ''' False and leaves mSelObjet unchanged.
    ''' </summary>
    Public Function SelectionneObjet(ByVal x As Integer, ByVal y As Integer) As Boolean
        For Each de As DictionaryEntry In mCarte.mObjets
            Dim mObjets As Couches.Objets.MyObjets = DirectCast(de.Value, Couches.Objets.MyObjets)
            For i As Integer = 0 To mObjets.Count - 1
                If mObjets(i) Is mSelObjet Then Continue For
                If DirectCast(mObjets.Item(i), Couches.Objets.MyObjet).IsOnObject(x, y) Then mSelObjet = mObjets.Item(i) : P.Invalidate() : Return True
            Next
        Next
    End Function
    ''' <summary>
    ''' Reshapes mSelObjet on each mouse move according to Fonctions.mModeOBJET: the dragged corner
    ''' follows the cursor while the opposite corner stays put. For example, CoinBasGauche with
    ''' bounds (10,20,100,50) and cursor x=30 gives Width 100-(30-10)=80 and X=30, so the right edge
    ''' stays at 110. Declared without a return type, it returns Nothing.
    ''' </summary>
    Private Function DeplacementCoinObjetEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim Rect As Rectangle = mSelObjet.GetBounds
            Select Case Fonctions.mModeOBJET
                Case Fonctions.ModeDeplacementObjets.CoinBasDroit
                    ' Bottom-right is measured from the fixed top-left corner: bounds
                    ' (10,20,100,50) with cursor (150,90) give Width 140 and Height 70.
                    Rect.Height = y - Rect.Top
                    Rect.Width = x - Rect.Left
                Case Fonctions.ModeDeplacementObjets.CoinBasGauche
                    Rect.Height = y - Rect.Top
                    Rect.Width -= (x - Rect.Left)
                    Rect.X = x
                Case Fonctions.ModeDeplacementObjets.CoinHautDroit
                    Rect.Width = x - Rect.Left
                    Rect.Height -= (y - Rect.Top)
                    Rect.Y = y
                Case Fonctions.ModeDeplacementObjets.CoinHautGauche
                    ' Each size is reduced by the cursor's offset from the old Top or Left before
                    ' Y and X move to the cursor. Reversing the order would make that offset zero.
                    Rect.Height -= (y - Rect.Top)
                    Rect.Y = y
                    Rect.Width -= (x - Rect.Left)
                    Rect.X = x
                Case Fonctions.ModeDeplacementObjets.MilieuBas
                Case Fonctions.ModeDeplacementObjets.MilieuDroit
                Case Fonctions.ModeDeplacementObjets.MilieuGauche
                Case Fonctions.ModeDeplacementObjets.MilieuHaut
                ' Milieu drags the whole object by centring it on the cursor: Width 100, Height 50
                ' and cursor (200,100) give X=150, Y=75.
                Case Fonctions.ModeDeplacementObjets.Milieu
                    Rect.Y = CInt(y - Rect.Height / 2)
                    Rect.X = CInt(x - Rect.Width / 2)
            End Select
            mSelObjet.SetBounds(Rect)
            P.Invalidate()
        Catch ex As Exception
            ' Any exception while reshaping ends the move through DefinitionDeplacementOBJETFin
            ' instead of propagating to the mouse handler.
            DefinitionDeplacementOBJETFin()
        End Try
    End Function
    ''' <summary>
    ''' Tells which handle of mSelObjet is under (x,y), testing the four corners and then the
    ''' centre, each with a tolerance of 4 passed to IsOnCoin. Corners are tested first, so on a
    ''' rectangle small enough for a corner and the centre to be in reach of the same point, the
    ''' corner wins. Returns NullePart when there is no selection or no handle is hit.
    ''' </summary>
    Private Function IsOnBorderOBJET(ByVal x As Integer, ByVal y As Integer) As Fonctions.TypeDeBordObjet
        If mSelObjet Is Nothing Then Return Fonctions.TypeDeBordObjet.NullePart
        Dim ptG_Sup As Point
        Dim ptD_Sup As Point
        Dim ptG_Inf As Point
        Dim ptD_Inf As Point
        Dim ptMilieu As Point
        Dim R As Rectangle = mSelObjet.GetBounds
        Dim ptn As New Point(x, y)
        ptG_Sup = New Point(R.Left, R.Top)
        ptD_Sup = New Point(R.Left + R.Width, R.Top)
        ptG_Inf = New Point(R.Left, R.Top + R.Height)
        ptD_Inf = New Point(R.Left + R.Width, R.Top + R.Height)
        ptMilieu = New Point(CInt(R.Left + R.Width / 2), CInt(R.Top + R.Height / 2))
        If IsOnCoin(ptG_Sup, ptn, 4) Then Return Fonctions.TypeDeBordObjet.CoinHautGauche
        If IsOnCoin(ptD_Sup, ptn, 4) Then Return Fonctions.TypeDeBordObjet.CoinHautDroit
        If IsOnCoin(ptG_Inf, ptn, 4) Then Return Fonctions.TypeDeBordObjet.CoinBasGauche
        If IsOnCoin(ptD_Inf, ptn, 4) Then Return Fonctions.TypeDeBordObjet.CoinBasDroit
        If IsOnCoin(ptMilieu, ptn, 4) Then Return Fonctions.TypeDeBordObjet.Milieu

        Return Fonctions.TypeDeBordObjet.NullePart
    End Function

    ''' <summary>
    ''' True when (x,y) lies on any object of any layer. Unlike SelectionneObjet, it does not skip
    ''' the selected object and changes no state; it falls through to False.
    ''' </summary>
    Private Function IsOnOBJET(ByVal x As Integer, ByVal y As Integer) As Boolean
        For Each de As DictionaryEntry In mCarte.mObjets
            Dim mObjets As Couches.Objets.MyObjets = DirectCast(de.Value, Couches.Objets.MyObjets)
            For i As Integer = 0 To mObjets.Count - 1
                If DirectCast(mObjets.Item(i), Couches.Objets.MyObjet).IsOnObject(x, y) Then Return True
            Next
        Next
    End Function

    ''' <summary>
    ''' Has two roles. Outside ModifieObjets it only switches into that mode. Inside it commits by
    ''' redrawing the objects layer and then the final bitmap under a two-step progress bar, keeping
    ''' both the mode and the selection.
    ''' </summary>
    Public Function DefinitionDeplacementOBJETFin()
        If Me.mMode = Fonctions.ModificationMode.ModifieObjets Then
            Me.InitialiseProgressBar(2)
            Me.onDemarreProgress()
            ' Objects layer first, then the final bitmap. This path redraws in full and does not
            ' touch mFileIDs, unlike the graph and docked-element paths.
            mCarte.RedrawObjets()
            mCarte.RedrawBMPFinal()
            Me.onFinProgress()
            Me.P.Invalidate()
        Else
            Me.mMode = Fonctions.ModificationMode.ModifieObjets
        End If
    End Function

    ''' <summary>
    ''' Leaves object editing: restores Normal mode and move type, redraws objects and the final
    ''' bitmap in full, and only then clears mSelObjet.
    ''' </summary>
    Public Function TermineDeplacementOBJET()
        Me.mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeOBJET = Fonctions.ModeDeplacementObjets.Normal
        Me.InitialiseProgressBar(2)
        Me.onDemarreProgress()
        Me.mCarte.RedrawObjets()
        Me.mCarte.RedrawBMPFinal()
        Me.onFinProgress()
        mSelObjet = Nothing
        P.Invalidate()
    End Function
#End Region
#Region "Graphique sur la carte"

    ''' <summary>
    ''' Applies the same reshaping rules as DeplacementCoinObjetEnCours to mSelGraphique, driven by
    ''' Fonctions.mModeGRAPHIQUE. An exception ends the move through
    ''' DefinitionDeplacementGRAPHIQUEFin.
    ''' </summary>
    Private Function DeplacementCoinGraphiqueEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim Rect As Rectangle = mSelGraphique.GetBounds
            Select Case Fonctions.mModeGRAPHIQUE
                Case Fonctions.ModeDeplacementObjets.CoinBasDroit
                    Rect.Height = y - Rect.Top
                    Rect.Width = x - Rect.Left
                Case Fonctions.ModeDeplacementObjets.CoinBasGauche
                    Rect.Height = y - Rect.Top
                    Rect.Width -= (x - Rect.Left)
                    Rect.X = x
                Case Fonctions.ModeDeplacementObjets.CoinHautDroit
                    Rect.Width = x - Rect.Left
                    Rect.Height -= (y - Rect.Top)
                    Rect.Y = y
                Case Fonctions.ModeDeplacementObjets.CoinHautGauche
                    Rect.Height -= (y - Rect.Top)
                    Rect.Y = y
                    Rect.Width -= (x - Rect.Left)
                    Rect.X = x
                Case Fonctions.ModeDeplacementObjets.MilieuBas
                Case Fonctions.ModeDeplacementObjets.MilieuDroit
                Case Fonctions.ModeDeplacementObjets.MilieuGauche
                Case Fonctions.ModeDeplacementObjets.MilieuHaut
                Case Fonctions.ModeDeplacementObjets.Milieu
                    ' Centring example: bounds 80 wide and 40 high with cursor (300,200) give
                    ' X=260, Y=180.
                    Rect.Y = CInt(y - Rect.Height / 2)
                    Rect.X = CInt(x - Rect.Width / 2)
            End Select
            mSelGraphique.SetBounds(Rect)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementGRAPHIQUEFin()
        End Try
    End Function
    ''' <summary>
    ''' Handle test for mSelGraphique, using the same order and 4-pixel tolerance as
    ''' IsOnBorderOBJET.
    ''' </summary>
    Private Function IsOnBorderGRAPHIQUE(ByVal x As Integer, ByVal y As Integer) As Fonctions.TypeDeBordObjet
        If mSelGraphique Is Nothing Then Return Fonctions.TypeDeBordObjet.NullePart
        Dim ptG_Sup As Point
        Dim ptD_Sup As Point
        Dim ptG_Inf As Point
        Dim ptD_Inf As Point
        Dim ptMilieu As Point
        Dim R As Rectangle = mSelGraphique.GetBounds
        Dim ptn As New Point(x, y)
        ptG_Sup = New Point(R.Left, R.Top)
        ptD_Sup = New Point(R.Left + R.Width, R.Top)
        ptG_Inf = New Point(R.Left, R.Top + R.Height)
        ptD_Inf = New Point(R.Left + R.Width, R.Top + R.Height)
        ptMilieu = New Point(CInt(R.Left + R.Width / 2), CInt(R.Top + R.Height / 2))
        If IsOnCoin(ptG_Sup, ptn, 4) Then Return Fonctions.TypeDeBordObjet.CoinHautGauche
        If IsOnCoin(ptD_Sup, ptn, 4) Then Return Fonctions.TypeDeBordObjet.CoinHautDroit
        If IsOnCoin(ptG_Inf, ptn, 4) Then Return Fonctions.TypeDeBordObjet.CoinBasGauche
        If IsOnCoin(ptD_Inf, ptn, 4) Then Return Fonctions.TypeDeBordObjet.CoinBasDroit
        If IsOnCoin(ptMilieu, ptn, 4) Then Return Fonctions.TypeDeBordObjet.Milieu

        Return Fonctions.TypeDeBordObjet.NullePart
    End Function
    ''' <summary>
    ''' Outside ModifieGraphique it only enters that mode. Inside, it merges the IDs for the graph's
    ''' current bounds into mFileIDs, redraws the graphs layer, then does a partial final-bitmap
    ''' redraw. Because the bounds of mSelGraphique are read first, it must be set in that mode.
    ''' </summary>
    Public Sub DefinitionDeplacementGRAPHIQUEFin()
        If Me.mMode = Fonctions.ModificationMode.ModifieGraphique Then
            Me.mCarte.mFileIDs = MyRowIDArray.Union(Me.mCarte.mFileIDs, MyBMPCalques.GetFileIDs(Me.mCarte.mWidth, Me.mCarte.mHeight, Me.mSelGraphique.GetBounds))
            Me.InitialiseProgressBar(2)
            Me.onDemarreProgress()
            Me.mCarte.RedrawGraphiques()
            Me.mCarte.RedrawBMPFinalPartiel()
            Me.onFinProgress()
            Me.P.Invalidate()
        Else
            Me.mMode = Fonctions.ModificationMode.ModifieGraphique
        End If
    End Sub
    ''' <summary>
    ''' Commits and leaves graph editing. mSelGraphique is read for its bounds before being cleared
    ''' at the end, so it must still be set when this is called.
    ''' </summary>
    Public Function TermineDeplacementGRAPHIQUE()
        Me.mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeGRAPHIQUE = Fonctions.ModeDeplacementObjets.Normal
        Me.mCarte.mFileIDs = MyRowIDArray.Union(Me.mCarte.mFileIDs, MyBMPCalques.GetFileIDs(Me.mCarte.mWidth, Me.mCarte.mHeight, Me.mSelGraphique.GetBounds))
        Me.InitialiseProgressBar(2)
        Me.onDemarreProgress()
        Me.mCarte.RedrawGraphiques()
        Me.mCarte.RedrawBMPFinalPartiel()
        Me.onFinProgress()
        mSelGraphique = Nothing
        P.Invalidate()
    End Function

#End Region
#Region "Villes sur la carte"

    ''' <summary>
    ''' Runs on each mouse move while placing a city. It moves the selected city marker to the map
    ''' coordinates that mCarte.GetReelCoordonneesFromPTPBox gives for the picture-box point (x,y),
    ''' then repaints.
    ''' </summary>
    Public Sub DessinVillesEnCours(ByVal x As Integer, ByVal y As Integer)
        Dim r As MyRectangleF = mCarte.Bounds
        Dim wy As Double = (x - r.Left) / (r.Width)
        Dim hx As Double = (y - r.Top) / (r.Height)
        mSelVille.Coord = mCarte.GetReelCoordonneesFromPTPBox(x, y)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Final placement of the city: applies the same coordinate conversion, invokes
    ''' DVilles.Button3_Click with no sender or arguments, and shows DVilles.
    ''' </summary>
    Public Sub DessinVillesFin(ByVal x As Integer, ByVal y As Integer)
        Dim r As MyRectangleF = mCarte.Bounds
        Dim wy As Double = (x - r.Left) / (r.Width)
        Dim hx As Double = (y - r.Top) / (r.Height)
        mSelVille.Coord = mCarte.GetReelCoordonneesFromPTPBox(x, y)
        DVilles.Button3_Click(Nothing, Nothing)
        DVilles.Visible = True
    End Sub

#End Region
#Region "Encart sur la carte"
    ''' <summary>
    ''' True when (x,y) falls within the screen bounds of any inset, widened into a grab margin.
    ''' SetParentCarte is called on each inset before its ScreenBounds are read.
    ''' </summary>
    Private Function IsOnENCART(ByVal x As Integer, ByVal y As Integer) As Boolean
        For i As Integer = 0 To mCarte.mEncart.Count - 1
            Dim mEncart As Couches.Duplication.MyEncart = mCarte.mEncart.Item(i)
            mEncart.SetParentCarte(mCarte)
            Dim r As MyRectangleF = DirectCast(mEncart.ScreenBounds.Clone, MyRectangleF)
            ' Offset and then Inflate are applied to the result of Clone, and that rectangle is
            ' tested rather than ScreenBounds.
            r.Offset(-4, -4) : r.Inflate(8, 8)
            If r.Contains(x, y) Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Moves or resizes mSelEncart per Fonctions.mModeENCART, using the rectangle from
    ''' GetRectangleIDockableEnCours. A docked inset dragged by its middle stays put until the
    ''' cursor is more than 100 pixels from mPoint on either axis; it is then switched to Flottant
    ''' and follows the cursor. Returns Nothing.
    ''' </summary>
    Private Function DeplacementCoinEncartEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim idoc As IDockable = mSelEncart
            Dim R As Rectangle = GetRectangleIDockableEnCours(idoc, Fonctions.mModeENCART, x, y)
            If Fonctions.mModeENCART = Fonctions.ModeDeplacementDupliquees.Milieu Then
                If idoc.Ancre <> AncreEnum.Flottant Then
                    ' Example: with mPoint at (200,200), a cursor at (250,320) is 120 away on Y,
                    ' so the inset detaches. A cursor at (250,290) stays within 100 on both axes,
                    ' so the move is ignored.
                    If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                        'Declache le changement d'ancrage
                        If Not IsPucesFlottantes Then
                            oldAncrage = idoc.Ancre
                        End If
                        IsPucesFlottantes = True
                        idoc.Ancre = AncreEnum.Flottant
                    Else
                        Return Nothing
                    End If
                Else
                    ' An inset that was already floating also flags the drag, with oldAncrage
                    ' recording Flottant.
                    If Not IsPucesFlottantes Then
                        oldAncrage = idoc.Ancre
                    End If
                    IsPucesFlottantes = True
                End If
            End If
            ' Corner resizes skip the 100-pixel rule and apply R at once.
            mSelEncart.ScreenBounds = New MyRectangleF(R.X, R.Y, R.Width, R.Height)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementEncartFin()
        End Try
    End Function
    ''' <summary>
    ''' Outside ModifieEncart it only enters that mode. Inside, it ends the drag: a detached inset
    ''' is re-anchored as for the north arrow, and a floating inset has its original and current
    ''' screen areas marked before redrawing.
    ''' </summary>
    Public Function DefinitionDeplacementEncartFin()
        If Me.mMode = Fonctions.ModificationMode.ModifieEncart Then
            Dim idok As IDockable = mSelEncart
            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    idok.Ancre = oldAncrage
                    Me.mCarte.mDockManager.SetAncrage(idok, NewAncrage)
                    mSelEncart = DirectCast(idok, Couches.Duplication.MyEncart)
                End If
                idok.Ancre = NewAncrage
                idok.Bounds = idok.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            If mSelEncart.Ancre = AncreEnum.Flottant Then
                ' Both the area the inset came from (OrigineScreenBounds) and its current bounds
                ' are merged into mFileIDs, so the vacated area is included along with the new
                ' one.
                mCarte.mFileIDs = MyRowIDArray.Union(Me.mCarte.mFileIDs, MyBMPCalques.GetFileIDs(Me.mCarte.mWidth, Me.mCarte.mHeight, Me.mSelEncart.OrigineScreenBounds))
                mCarte.mFileIDs = MyRowIDArray.Union(Me.mCarte.mFileIDs, MyBMPCalques.GetFileIDs(Me.mCarte.mWidth, Me.mCarte.mHeight, Me.mSelEncart.Bounds))
                mCarte.mDockManager.Redraw(mCarte, mSelEncart)
                ' After the re-anchoring block both anchors are Flottant, so the partial redraw is
                ' chosen there; a full redraw happens only when they still differ.
                If oldAncrage <> NewAncrage Then
                    Me.mCarte.RedrawBMPFinal()
                Else
                    Me.mCarte.RedrawBMPFinalPartiel()
                End If
                P.Invalidate()
            End If
        Else
            Me.mMode = Fonctions.ModificationMode.ModifieEncart
        End If
    End Function

    ''' <summary>
    ''' Commits and leaves inset editing without a progress bar: merges the old and new areas, lets
    ''' the dock manager redraw the inset, does a partial redraw, then clears mSelEncart, which must
    ''' be set on entry.
    ''' </summary>
    Public Function TermineDeplacementEncart()
        Me.mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeENCART = Fonctions.ModeDeplacementDupliquees.Normal
        Me.mCarte.mFileIDs = MyRowIDArray.Union(Me.mCarte.mFileIDs, MyBMPCalques.GetFileIDs(Me.mCarte.mWidth, Me.mCarte.mHeight, Me.mSelEncart.OrigineScreenBounds))
        Me.mCarte.mFileIDs = MyRowIDArray.Union(Me.mCarte.mFileIDs, MyBMPCalques.GetFileIDs(Me.mCarte.mWidth, Me.mCarte.mHeight, Me.mSelEncart.Bounds))
        Me.mCarte.mDockManager.Redraw(Me.mCarte, Me.mSelEncart)
        Me.mCarte.RedrawBMPFinalPartiel()
        Me.P.Invalidate()
        mSelEncart = Nothing
    End Function

#End Region

#Region "Image sur la carte"
    ''' <summary>
    ''' Hit test over mCarte.mImages, calling SetParentCarte on each image before GetBounds.
    ''' </summary>
    Private Function IsOnIMAGE(ByVal x As Integer, ByVal y As Integer) As Boolean
        For i As Integer = 0 To mCarte.mImages.Count - 1
            Dim imag As Couches.Images.MyImage = DirectCast(mCarte.mImages.Item(i), Couches.Images.MyImage)
            imag.SetParentCarte(mCarte)
            Dim r As RectangleF = imag.GetBounds
            ' On a System.Drawing.RectangleF, Offset(-4,-4) then Inflate(8,8) turns
            ' (100,100,50,50) into (88,88,66,66). That gives a grab margin of 12 pixels on the
            ' left and top and 4 on the right and bottom.
            r.Offset(-4, -4)
            r.Inflate(8, 8)
            If r.Contains(x, y) Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Image version of the docked drag, driven by Fonctions.mModeIMAGE and applied through
    ''' onImage.SetBounds. It uses the same 100-pixel detach rule around mPoint and the same
    ''' oldAncrage capture. Exceptions end the move via DefinitionDeplacementImageFin.
    ''' </summary>
    Private Function DeplacementCoinImageEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim idoc As IDockable = onImage
            Dim R As Rectangle = GetRectangleIDockableEnCours(idoc, Fonctions.mModeIMAGE, x, y)
            If Fonctions.mModeIMAGE = Fonctions.ModeDeplacementImage.Milieu Then
                If idoc.Ancre <> AncreEnum.Flottant Then
                    If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                        If Not IsPucesFlottantes Then
                            oldAncrage = idoc.Ancre
                        End If
                        IsPucesFlottantes = True
                        idoc.Ancre = AncreEnum.Flottant
                    Else
                        Return Nothing
                    End If
                Else
                    If Not IsPucesFlottantes Then
                        oldAncrage = idoc.Ancre
                    End If
                    IsPucesFlottantes = True
                End If
            End If
            onImage.SetBounds(R)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementImageFin()
        End Try
    End Function
    ''' <summary>
    ''' Enter-or-commit for images, mirroring DefinitionDeplacementEncartFin except that only the
    ''' image's current bounds are merged into mFileIDs.
    ''' </summary>
    Public Function DefinitionDeplacementImageFin()
        If Me.mMode = Fonctions.ModificationMode.ModifieImage Then
            Dim idok As IDockable = onImage
            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    idok.Ancre = oldAncrage
                    Me.mCarte.mDockManager.SetAncrage(idok, NewAncrage)
                    onImage = DirectCast(idok, Couches.Images.MyImage)
                End If
                idok.Ancre = NewAncrage
                idok.Bounds = idok.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            If onImage.Ancre = AncreEnum.Flottant Then
                mCarte.mFileIDs = MyRowIDArray.Union(Me.mCarte.mFileIDs, MyBMPCalques.GetFileIDs(Me.mCarte.mWidth, Me.mCarte.mHeight, Me.onImage.Bounds))
                mCarte.mDockManager.Redraw(mCarte, onImage)
                If oldAncrage <> NewAncrage Then
                    Me.mCarte.RedrawBMPFinal()
                Else
                    Me.mCarte.RedrawBMPFinalPartiel()
                End If
                P.Invalidate()
            End If
        Else
            Me.mMode = Fonctions.ModificationMode.ModifieImage
        End If
    End Function

    ''' <summary>
    ''' Leaves image editing: merges the current bounds, has the dock manager redraw, does a partial
    ''' redraw, then clears onImage, which must be set on entry.
    ''' </summary>
    Public Function TermineDeplacementImage()
        Me.mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeIMAGE = Fonctions.ModeDeplacementImage.Normal
        Me.mCarte.mFileIDs = MyRowIDArray.Union(Me.mCarte.mFileIDs, MyBMPCalques.GetFileIDs(Me.mCarte.mWidth, Me.mCarte.mHeight, Me.onImage.Bounds))
        Me.mCarte.mDockManager.Redraw(Me.mCarte, Me.onImage)
        Me.mCarte.RedrawBMPFinalPartiel()
        Me.P.Invalidate()
        onImage = Nothing
    End Function

#End Region

#Region "GraphGPS"
    ''' <summary>
    ''' GPS-graph version of the docked drag, driven by Fonctions.mModeGRPAPHGPS. The rectangle is
    ''' applied with onGraphGPS.ChangeBounds(R, False).
    ''' </summary>
    Private Function DeplacementCoinGraphGPSEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim idoc As IDockable = onGraphGPS
            Dim R As Rectangle = GetRectangleIDockableEnCours(idoc, Fonctions.mModeGRPAPHGPS, x, y)
            If Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Milieu Then
                If idoc.Ancre <> AncreEnum.Flottant Then
                    If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                        'Declache le changement d'ancrage
                        If Not IsPucesFlottantes Then
                            oldAncrage = idoc.Ancre
                        End If
                        IsPucesFlottantes = True
                        idoc.Ancre = AncreEnum.Flottant
                    Else
                        Return Nothing
                    End If
                Else
                    If Not IsPucesFlottantes Then
                        oldAncrage = idoc.Ancre
                    End If
                    IsPucesFlottantes = True
                End If
            End If
            onGraphGPS.ChangeBounds(R, False)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementGraphGPSFin()
        End Try
    End Function
    ''' <summary>
    ''' Enter-or-commit for the GPS graph, using the same re-anchor and redraw sequence as for
    ''' images, with the bounds of onGraphGPS merged into mFileIDs.
    ''' </summary>
    Public Function DefinitionDeplacementGraphGPSFin()
        If Me.mMode = Fonctions.ModificationMode.ModifieGraphGPS Then
            Dim idok As IDockable = onGraphGPS
            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    idok.Ancre = oldAncrage
                    Me.mCarte.mDockManager.SetAncrage(idok, NewAncrage)
                End If
                idok.Ancre = NewAncrage
                idok.Bounds = idok.Bounds
                mCarte.RedrawBMPFinal() 'Trace les traces graphs
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            If onGraphGPS.Ancre = AncreEnum.Flottant Then
                mCarte.mFileIDs = MyRowIDArray.Union(Me.mCarte.mFileIDs, MyBMPCalques.GetFileIDs(Me.mCarte.mWidth, Me.mCarte.mHeight, Me.onGraphGPS.Bounds))
                Me.mCarte.mDockManager.Redraw(Me.mCarte, Me.onGraphGPS)
                If oldAncrage <> NewAncrage Then
                    Me.mCarte.RedrawBMPFinal()
                Else
                    Me.mCarte.RedrawBMPFinalPartiel()
                End If
                P.Invalidate()
            End If
        Else
            Me.mMode = Fonctions.ModificationMode.ModifieGraphGPS
        End If
    End Function

    ''' <summary>
    ''' Leaves GPS-graph editing and clears both onGraphGPS and SelectedTrace after the redraw. The
    ''' bounds of onGraphGPS are read first, so it must be set on entry.
    ''' </summary>
    Public Function TermineDeplacementGraphGPS()
        Me.mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Normal
        Me.mCarte.mFileIDs = MyRowIDArray.Union(Me.mCarte.mFileIDs, MyBMPCalques.GetFileIDs(Me.mCarte.mWidth, Me.mCarte.mHeight, Me.onGraphGPS.Bounds))
        Me.mCarte.mDockManager.Redraw(Me.mCarte, Me.onGraphGPS)
        Me.mCarte.RedrawBMPFinalPartiel()
        Me.P.Invalidate()
        onGraphGPS = Nothing
        SelectedTrace = Nothing
    End Function

#End Region
End Class
