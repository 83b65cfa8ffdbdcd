' Lets the user place a second map over the map shown by a CartesControl, then writes the result
' to MSH files and reloads it in the control. The constructor opens the added map and reprojects
' it to the base map's projection when the two differ. Load swaps the control's mouse and paint
' handlers for this form's, and the Add1 to Add4 radio buttons choose a placement mode. In modes 2
' to 4 a clone, CsToAddEnCours, is moved or resized as a pixel frame through the mouse handlers,
' and Appliquer converts its points back to real coordinates through the base map. Every close
' goes through Fermeture, which gives the picture box back to the control.
Imports System.ComponentModel
Imports Selrazo.Carte.Couches.Zoom
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur.GeoProjections

Namespace Formes.Transformations
Partial Public Class AjoutFondCarte
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Placement modes. The Add1 to Add4 handlers assign 1 to 4, so Add1 gives PositionDimension
    ''' and Add4 gives LibreSansProportions.
    ''' </summary>
    Friend Enum ModeEnum
        Aucun = 0
        PositionDimension = 1
        Position = 2
        LibreProportions = 3
        LibreSansProportions = 4
    End Enum
    ''' <summary>
    ''' The map control whose picture box P is drawn on, and whose own handlers are detached while
    ''' this form is open.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' The added map as received, reprojected in the constructor. Its OrigineBounds hold its extent
    ''' in real coordinates, and PositionDimension mode uses it directly.
    ''' </summary>
    Private CsToAddOri As MyCartes
    ''' <summary>
    ''' Working clone of CsToAddOri for modes 2 to 4. Its Bounds is the pixel rectangle the mouse
    ''' edits. It is Nothing until one of those modes is chosen, and it is disposed on each mode
    ''' change and on close.
    ''' </summary>
    Private CsToAddEnCours As MyCartes

    ''' <summary>
    ''' Start value only; Load moves the form to PositionDimension through Add1.
    ''' </summary>
    Friend Mode As ModeEnum = ModeEnum.Position
    ''' <summary>
    ''' Starts True so the Add handlers do nothing before Load. It is cleared there once the
    ''' handlers have been swapped.
    ''' </summary>
    Private Lock As Boolean = True

    Public Sub New(ByVal Appliform As System.Object, ByVal CC As CartesControl, ByVal CsToAdd As MyCartes)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        mCC = CC
        CsToAddOri = CsToAdd
        ' Points and items are opened and the origin bounds recorded before the projection check,
        ' because later steps read OrigineBounds.
        CsToAddOri.OpenPTS()
        CsToAddOri.OpenPTSItems()
        CsToAddOri.SetOrigineBounds()
        ' Points are reprojected only when both maps have a projection and those projections
        ' differ by ID or by coordinate type. Otherwise the points are kept unchanged.
        If Not mCC.mCarte.Projection Is Nothing And Not CsToAddOri.Projection Is Nothing Then
            If mCC.mCarte.Projection.ProjID <> CsToAddOri.Projection.ProjID Or mCC.mCarte.Projection.TypeCoord <> CsToAddOri.Projection.TypeCoord Then
                ' Transforms from the added map's projection to the base map's, applied to the
                ' points without a redraw.
                Dim T As New Selrazo.Parseur.GeoProjections.MyProjectionTransform
                T.ProjectionSource = CsToAddOri.Projection
                T.ProjectionDestination = mCC.mCarte.Projection
                CsToAddOri.ProjectSansRedraw(T)
            End If
        End If
        ' Assigned whenever the base map has a projection, so the added map carries it whether or
        ' not its points were transformed above.
        If Not CC.mCarte.Projection Is Nothing Then CsToAddOri.Projection = CC.mCarte.Projection.Clone
        ' The form stays on top and is owned by the application form, so it floats over the map
        ' while the user works on the picture box.
        TopMost = True
        Me.Owner = Appliform
    End Sub

    ''' <summary>
    ''' Setting Checked to a value it already has raises no CheckedChanged event. So when Add1 is
    ''' already checked, its handler is called directly.
    ''' </summary>
    Private Sub AjoutFondCarte_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        mCC.RemoveHandlers()
        Me.AddHandlers()
        Lock = False
        If Add1.Checked Then
            Add1_CheckedChanged(Add1, EventArgs.Empty)
        Else
            Add1.Checked = True
        End If
    End Sub

    Private Sub Add1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add1.CheckedChanged
        If Lock Then Exit Sub
        If Add1.Checked = True Then
            Me.Mode = 1
            ' In PositionDimension mode the added map keeps its real extent. Only its pixel Bounds
            ' is recomputed from OrigineBounds through the base map's current view.
            CsToAddOri.Bounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(CsToAddOri.OrigineBounds))
            mCC.P.Invalidate()
        End If
    End Sub

    Private Sub Add2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add2.CheckedChanged
        If Lock Then Exit Sub
        If Add2.Checked = True Then
            Me.Mode = 2
            ' Each mode change starts from a fresh clone of the original, so moves or resizes made
            ' in the previous mode are discarded.
            If Not CsToAddEnCours Is Nothing Then CsToAddEnCours.Dispose()
            CsToAddEnCours = CsToAddOri.CloneSansSpatialIndex
            ' The new frame starts at the pixel rectangle of the clone's real extent in the
            ' current view.
            CsToAddEnCours.Bounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(CsToAddEnCours.OrigineBounds))
            mCC.P.Invalidate()
        End If
    End Sub

    Private Sub Add3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add3.CheckedChanged
        If Lock Then Exit Sub
        If Add3.Checked = True Then
            Me.Mode = 3
            If Not CsToAddEnCours Is Nothing Then CsToAddEnCours.Dispose()
            CsToAddEnCours = CsToAddOri.CloneSansSpatialIndex
            CsToAddEnCours.Bounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(CsToAddEnCours.OrigineBounds))
            mCC.P.Invalidate()
        End If
    End Sub

    Private Sub Add4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add4.CheckedChanged
        If Lock Then Exit Sub
        If Add4.Checked = True Then
            Me.Mode = 4
            If Not CsToAddEnCours Is Nothing Then CsToAddEnCours.Dispose()
            CsToAddEnCours = CsToAddOri.CloneSansSpatialIndex
            CsToAddEnCours.Bounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(CsToAddEnCours.OrigineBounds))
            mCC.P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Closing raises Closing, so Fermeture runs after Appliquer.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Appliquer()
        Me.Close()
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Button 4, button 3 and the window's close box all reach Fermeture through this handler.
    ''' </summary>
    Private Sub DessinPolygonesScinder_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Me.Fermeture()
    End Sub
    ''' <summary>
    ''' Detaches this form's handlers, which also reattaches the control's own. It then disposes the
    ''' clone, clears any drag state and puts the control back in normal mode.
    ''' </summary>
    Private Sub Fermeture()
        Me.RemoveHandlers()
        If Not CsToAddEnCours Is Nothing Then
            CsToAddEnCours.Dispose()
            CsToAddEnCours = Nothing
        End If
        mModeDUPLIQUEES = ModeDeplacementDupliquees.Normal
        mCC.Mode = ModificationMode.Normal
    End Sub

    Private Sub AddHandlers()
        ' The control's handlers are removed first, so they do not also respond to the same mouse
        ' and paint events.
        mCC.RemoveHandlers()
        AddHandler mCC.P.MouseDown, AddressOf P_MouseDown
        AddHandler mCC.P.MouseMove, AddressOf P_MouseMove
        AddHandler mCC.P.MouseUp, AddressOf P_MouseUp
        AddHandler mCC.P.Paint, AddressOf P_Paint
    End Sub
    Private Sub RemoveHandlers()
        RemoveHandler mCC.P.MouseDown, AddressOf P_MouseDown
        RemoveHandler mCC.P.MouseMove, AddressOf P_MouseMove
        RemoveHandler mCC.P.MouseUp, AddressOf P_MouseUp
        RemoveHandler mCC.P.Paint, AddressOf P_Paint
        ' Hands the picture box back to the control's own handlers.
        mCC.SetHandlers()
    End Sub


    Private Sub Appliquer()
        ' F is the output prefix: files are written as F.msh, and tables as F.selrazo. With no
        ' prefix, warning Carte.26 is shown and nothing is written.
        Dim F As String = mCC.SaveDialog_Prefixe
        If F = Nothing Then
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.26")
            Exit Sub
        End If
        If Mode = ModeEnum.PositionDimension Then
            ' Save1 fuses the two source MSH files into F and opens the result with OuvreMSH.
            ' Save2 writes only the added map and passes it to AjouteMSH.
            If Save1.Checked = True Then
                'On doit ouvrir le fichier MSH
                Dim Fi, S As String
                Fi = mCC.mCarte.FichierSourceMSH
                S = CsToAddOri.FichierSourceMSH
                Dim FS As New Selrazo.Carte.Formats.MSH.MyFusionMSH
                FS.Lance(Fi, S, F)
                ' The result is opened only when a map exists for prefix F, so a failed write
                ' leaves the current map in place.
                If Selrazo.Config.Fonctions.FondCarteExist(F) Then
                    mCC.OuvreMSH(F & ".msh", "", True)
                End If
            ElseIf Save2.Checked Then
                'On doit ouvrir le fichier MSH
                CsToAddOri.SauverMSH(F & ".msh", True)
                If Selrazo.Config.Fonctions.FondCarteExist(F) Then
                    mCC.AjouteMSH(F & ".msh", "", True)
                End If
            End If
        ElseIf Mode = ModeEnum.Position OrElse Mode = ModeEnum.LibreProportions Or Mode = ModeEnum.LibreSansProportions Then
            Dim C As MyCarte
            For Each C In CsToAddEnCours
                Dim P As MyPoint
                For Each P In C.mPts
                    Dim j As Integer
                    For j = 0 To P.mOp.Count - 1
                        Dim p0 As Selrazo.Parseur.GeoProjections.MyTriPoint = P.mOp(j)
                        Dim p1 As PointF = CsToAddEnCours.GetPTPBoxFromReelCoordonnees(p0)
                        P.mOp(j) = mCC.mCarte.GetReelCoordonneesFromPTPBox(p1)
                    Next
                Next
            Next
            ' Recomputed from the rewritten points, so the clone's real extent matches its new
            ' placement.
            CsToAddEnCours.SetOrigineBounds()
            'Si on doit ajouter en premier
            If Save1.Checked = True Then
                'On ajoute l'archive à la carte d'origine
                Dim BoundsAvant As MyRectangleF = mCC.mCarte.OrigineBounds
                ' The union is set ahead of the add. If the clone is still present afterwards, the
                ' add did not happen: the earlier extent is restored and nothing is saved.
                mCC.mCarte.OrigineBounds = Selrazo.Parseur.GeoProjections.MyRectangleF.Union(mCC.mCarte.OrigineBounds, CsToAddEnCours.OrigineBounds)
                ' Must run before SauverMSH, since it appends the items and table. When it adds
                ' them it also disposes CsToAddEnCours and sets it to Nothing.
                AddCSToCartes(F)
                If Not CsToAddEnCours Is Nothing Then
                    mCC.mCarte.OrigineBounds = BoundsAvant
                    Exit Sub
                End If
                ' Only the outlines are written: the stacked table is already F.selrazo.
                Dim MSH As New Selrazo.Carte.Formats.MSH.MyMIGtoMSH
                ' Writes the base map, which now holds the added items, to F as polygons.
                MSH.Save(F, mCC.mCarte, Selrazo.Carte.Formats.MSH.MyMIGtoMSH.ShapesEnum.Polygon, False)

                If Selrazo.Config.Fonctions.FondCarteExist(F) Then
                    mCC.OuvreMSH(F & ".msh", "", True)
                End If
            ElseIf Save2.Checked Then
                ' Writes only the repositioned clone and adds it to the control as a further map.
                CsToAddEnCours.SauverMSH(F & ".msh", True)
                If Selrazo.Config.Fonctions.FondCarteExist(F) Then
                    mCC.AjouteMSH(F & ".msh", "", True)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does nothing when the added map has no table. If the base map has a table, both are stacked
    ''' into Pref.selrazo and each added item's row index is shifted by the base row count. With N =
    ''' 120, index 3 becomes 123.
    ''' </summary>
    Friend Sub AddCSToCartes(ByVal Pref As String)
        If CsToAddEnCours.TableSELRAZO Is Nothing Then
            Exit Sub
        End If
        If mCC.mCarte.TableSELRAZO Is Nothing = False Then
            MyFichier.SetHandle(mCC)
            MyFichier.EmpileTables(mCC.mCarte.TableSELRAZO.Fichier, CsToAddEnCours.TableSELRAZO.Fichier, Pref & ".selrazo")
            MyFichier.RemoveHandle(mCC)
            ' If no stacked file was produced, the method stops before shifting indexes. The clone
            ' is left in place, and Appliquer treats that as failure.
            If Not IO.File.Exists(Pref & ".selrazo") Then Exit Sub
            'Must increment refs
            Dim C As MyCarte
            For Each C In CsToAddEnCours
                C.IndexPostionDansFichier += mCC.mCarte.TableSELRAZO.N
            Next
        Else
            ' Without a base table, the added table is adopted and its file copied, overwriting
            ' any existing Pref.selrazo.
            mCC.mCarte.TableSELRAZO = CsToAddEnCours.TableSELRAZO
            ' The third argument allows the copy to overwrite an existing file.
            IO.File.Copy(CsToAddEnCours.TableSELRAZO.Fichier, Pref & ".selrazo", True)
        End If
        ' The base map's points and items are opened before the clone is added. Its origin bounds
        ' are then recomputed to cover the new items.
        mCC.mCarte.OpenPTS()
        mCC.mCarte.OpenPTSItems()
        mCC.mCarte.Add(CsToAddEnCours.CloneSansSpatialIndex, True, True)
        mCC.mCarte.SetOrigineBounds()
        ' Clearing the clone here is what tells Appliquer the add succeeded.
        CsToAddEnCours.Dispose()
        CsToAddEnCours = Nothing
    End Sub
    ''' <summary>
    ''' Drawing goes into a bitmap that reaches from the origin to the clip rectangle's far corner,
    ''' and the bitmap is copied at (0,0) so its coordinates match the picture box. For example, a
    ''' 200x80 clip at (100,50) gives a 300x130 bitmap. Drawing is limited to the background's
    ''' rounded outline.
    ''' </summary>
    Friend Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If mCC.mCarte Is Nothing Then Exit Sub
        Dim C As Rectangle = e.ClipRectangle
        Dim B As New Bitmap(C.Width + C.X, C.Height + C.Y)
        Dim g As Graphics = Graphics.FromImage(B)
        g.SetClip(mCC.mCarte.mBackGround.GetRoundedRectPath)
        mCC.mCarte.Draw(g)
        Me.DrawCSToAdd(g)

        e.Graphics.DrawImage(B, 0, 0)
        g.Dispose()
        B.Dispose()
    End Sub
    Private Sub DrawCSToAdd(ByVal g As Graphics)
        ' In modes 2 to 4 the clone is drawn in red with a black frame and five handles. In the
        ' other modes the original is drawn in navy inside the pixel rectangle of its real extent.
        If CsToAddEnCours Is Nothing = False And (Add2.Checked Or Add3.Checked Or Add4.Checked) Then
            CsToAddEnCours.Back.Bord = New Selrazo.Utilities.Dessin.MyBord("Rouge")
            ' The graphics state is restored after the contours, so the frame and handles are
            ' drawn in plain pixels, the same units as the Bounds the mouse edits.
            Dim gs As System.Drawing.Drawing2D.GraphicsState = g.Save
            g.Transform = CsToAddEnCours.GetTransformMatrix()
            Dim CC As Selrazo.Carte.Base.MyCarte
            For Each CC In CsToAddEnCours
                CC.Back = CsToAddEnCours.Back
                CC.DrawContour(g, CC.GetPath)
            Next
            g.Restore(gs)

            Dim myRectf As RectangleF
            myRectf = CsToAddEnCours.Bounds.ToRectangleF
            Dim myRect As Rectangle = Rectangle.Round(myRectf)

            Dim PenRect As New Pen(Color.Black, 1)
            g.DrawRectangle(PenRect, myRect)
            PenRect.Dispose()
            Dim p1, p2, p3, p4, p5 As Point
            p1 = New Point(myRect.Left, myRect.Top)
            p2 = New Point(myRect.Left + myRect.Width, myRect.Top)
            p3 = New Point(myRect.Left, myRect.Top + myRect.Height)
            p4 = New Point(myRect.Left + myRect.Width, myRect.Top + myRect.Height)
            ' Halves are rounded to even when converted to Integer. With Left 10 and Width 25, X
            ' is 10 + 12.5 = 22.5, which becomes 22.
            p5 = New Point(myRect.Left + myRect.Width / 2, myRect.Top + myRect.Height / 2)

            ' Handles are drawn as 6x6 squares, but hit testing uses a radius of 4, so each
            ' clickable zone is 8x8.
            DrawCoin(g, RectFromCoin(p1, 3), Color.Maroon)
            DrawCoin(g, RectFromCoin(p2, 3), Color.Maroon)
            DrawCoin(g, RectFromCoin(p3, 3), Color.Maroon)
            DrawCoin(g, RectFromCoin(p4, 3), Color.Maroon)
            DrawCoin(g, RectFromCoin(p5, 3), Color.Maroon)
        Else
            CsToAddOri.Back.Bord = New Selrazo.Utilities.Dessin.MyBord("Navy")
            'Construct rect

            Dim myRectf As RectangleF = mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(CsToAddOri.OrigineBounds)
            Dim myRect As Rectangle = Rectangle.Round(myRectf)

            ' The frame is drawn before the base map's matrix is set, so it stays in pixels while
            ' the contours use that matrix.
            Dim PenRect As New Pen(Color.Black, 1)
            g.DrawRectangle(PenRect, myRect)
            PenRect.Dispose()
            Dim CC As Selrazo.Carte.Base.MyCarte
            g.Transform = mCC.mCarte.GetTransformMatrix()
            For Each CC In CsToAddOri
                CC.Back = CsToAddOri.Back
                CC.DrawContour(g, CC.GetPath)
            Next
        End If
    End Sub
    ''' <summary>
    ''' A square with sides of 2 * Rayon centred on the point. Rayon 3 gives a 6x6 square.
    ''' </summary>
    Private Function RectFromCoin(ByVal PtCoin As Point, ByVal Rayon As Integer) As Rectangle
        Return New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
    End Function
    Private Sub DrawCoin(ByVal g As Graphics, ByVal R As Rectangle, ByVal C As Color)
        Dim sb As New SolidBrush(Color.White)
        g.FillRectangle(sb, R)
        sb.Dispose()
        Dim p As New Pen(C, 1)
        g.DrawRectangle(p, R)
        p.Dispose()
    End Sub

    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The handler returns at once while the mode is Aucun.
        If Me.Mode = ModeEnum.Aucun Then Exit Sub
        If e.Button = MouseButtons.Left Then
            Dim tdb As TypeDeBordObjet = Me.IsOnBorderCSTOADD(e.X, e.Y)
            ' In the free modes any left press starts a drag, and
            ' DefinitionDeplacementCSTOADDDebut decides what moves. In Position mode only the
            ' centre handle starts one, and in PositionDimension mode nothing does.
            If Mode = ModeEnum.LibreProportions Or Mode = ModeEnum.LibreSansProportions Then
                Me.DefinitionDeplacementCSTOADDDebut(CShort(e.X), CShort(e.Y))
            ElseIf Mode = ModeEnum.Position AndAlso tdb = TypeDeBordObjet.Milieu Then
                Me.DefinitionDeplacementCSTOADDDebut(CShort(e.X), CShort(e.Y))
            End If
        End If
    End Sub

    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.Mode = ModeEnum.Aucun Then Exit Sub
        If e.Button = MouseButtons.Left Then
            If Mode = ModeEnum.LibreProportions Or Mode = ModeEnum.LibreSansProportions Then
                Me.DefinitionDeplacementCSTOADDFin()
            ElseIf Mode = ModeEnum.Position Then
                Me.DefinitionDeplacementCSTOADDFin()
            End If
        End If
        ' Repaints on every release, even when no drag was active.
        mCC.P.Invalidate()
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.Mode = ModeEnum.Aucun Then Exit Sub
        ' Updates the control's data panel with the position under the cursor on every move.
        mCC.AfficheDonnesPanel(mCC.mCarte, e.X, e.Y)
        If e.Button = MouseButtons.Left Then
            If Mode = ModeEnum.LibreProportions Or Mode = ModeEnum.LibreSansProportions Then
                ' With the button held, the current drag updates the frame. When the press missed
                ' the frame, mModeDUPLIQUEES stays Normal and the frame keeps its position and
                ' size.
                Me.DeplacementCoinCSTOADDEnCours(e.X, e.Y)
            ElseIf Mode = ModeEnum.Position Then
                Me.DeplacementCoinCSTOADDEnCours(e.X, e.Y)
            End If
        ElseIf e.Button = MouseButtons.None Then
            ' With no button pressed, the cursor shape shows which handle is under the mouse.
            If Mode = ModeEnum.LibreProportions Or Mode = ModeEnum.LibreSansProportions Then
                Dim tdb As TypeDeBordObjet = Me.IsOnBorderCSTOADD(e.X, e.Y)
                If tdb = TypeDeBordObjet.CoinBasDroit Or tdb = TypeDeBordObjet.CoinHautGauche Then
                    mCC.P.Cursor = Cursors.SizeNWSE
                ElseIf tdb = TypeDeBordObjet.CoinBasGauche Or tdb = TypeDeBordObjet.CoinHautDroit Then
                    mCC.P.Cursor = Cursors.SizeNESW
                ElseIf tdb = TypeDeBordObjet.MilieuBas Or tdb = TypeDeBordObjet.MilieuHaut Then
                    mCC.P.Cursor = Cursors.SizeNS
                ElseIf tdb = TypeDeBordObjet.MilieuDroit Or tdb = TypeDeBordObjet.MilieuGauche Then
                    mCC.P.Cursor = Cursors.SizeWE
                ElseIf tdb = TypeDeBordObjet.Milieu Then
                    mCC.P.Cursor = Cursors.SizeAll
                Else
                    mCC.P.Cursor = Cursors.Default
                End If
            ElseIf Mode = ModeEnum.Position Then
                Dim tdb As TypeDeBordObjet = Me.IsOnBorderCSTOADD(e.X, e.Y)
                If tdb = TypeDeBordObjet.Milieu Then
                    mCC.P.Cursor = Cursors.SizeAll
                Else
                    mCC.P.Cursor = Cursors.Default
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the mouse lies in the square of half-size Rayon around the point.
    ''' Otherwise the function returns its default, False.
    ''' </summary>
    Private Function IsOnCoin(ByVal PtCoin As Point, ByVal PtSouris As Point, ByVal Rayon As Integer) As Boolean
        Dim R As New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        If R.Contains(PtSouris.X, PtSouris.Y) = True Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Handles are tested in the order top-left, top-right, bottom-left, bottom-right, centre, and
    ''' the first match wins. On a 4x4 frame at the origin, a mouse at (0,0) falls inside all five
    ''' zones, and CoinHautGauche is returned.
    ''' </summary>
    Private Function IsOnBorderCSTOADD(ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet
        If CsToAddEnCours Is Nothing Then Return TypeDeBordObjet.NullePart
        If CsToAddEnCours.Count = 0 Then Return TypeDeBordObjet.NullePart
        Dim B As MyRectangleF
        B = CsToAddEnCours.Bounds
        ' The float bounds are converted to Point inside the Try, so a failed conversion, such as
        ' a value beyond the Integer range, returns NullePart.
        Try
            Dim MouseP, p1, p2, p3, p4, p5 As Point
            MouseP = New Point(x, y)
            p1 = New Point(B.Left, B.Top)
            p2 = New Point(B.Left + B.Width, B.Top)
            p3 = New Point(B.Left, B.Top + B.Height)
            p4 = New Point(B.Left + B.Width, B.Top + B.Height)
            p5 = New Point(B.Left + B.Width / 2, B.Top + B.Height / 2)
            If Me.IsOnCoin(p1, MouseP, 4) = True Then
                Return TypeDeBordObjet.CoinHautGauche
            ElseIf Me.IsOnCoin(p2, MouseP, 4) = True Then
                Return TypeDeBordObjet.CoinHautDroit
            ElseIf Me.IsOnCoin(p3, MouseP, 4) = True Then
                Return TypeDeBordObjet.CoinBasGauche
            ElseIf Me.IsOnCoin(p4, MouseP, 4) = True Then
                Return TypeDeBordObjet.CoinBasDroit
            ElseIf Me.IsOnCoin(p5, MouseP, 4) = True Then
                Return TypeDeBordObjet.Milieu
            Else
                Return TypeDeBordObjet.NullePart
            End If
        Catch ex As Exception
            Return TypeDeBordObjet.NullePart
        End Try
    End Function
    ''' <summary>
    ''' Tests whether the point lies inside the pixel frame. With no clone, it returns the default,
    ''' False.
    ''' </summary>
    Private Function IsOnCSTOADD(ByVal x As Integer, ByVal y As Integer) As Boolean
        If Me.CsToAddEnCours Is Nothing = False Then
            Dim B As MyRectangleF = CsToAddEnCours.Bounds
            Return B.Contains(x, y)
        End If
    End Function
    Private Function DeplacementCoinCSTOADDEnCours(ByVal x As Integer, ByVal y As Integer)

        Try
            ' The new frame is built on a copy, so the current Bounds is still read while it
            ' changes. A corner drag keeps the opposite corner fixed. With Bounds (10,10,100,50),
            ' dragging the top-left to (20,30) gives (20,30,90,30), and the bottom-right stays at
            ' (110,60).
            Dim B As MyRectangleF = DirectCast(CsToAddEnCours.Bounds.Clone, MyRectangleF)
            Dim BOrigine As MyRectangleF = DirectCast(CsToAddEnCours.Bounds.Clone, MyRectangleF)
            Select Case mModeDUPLIQUEES
                Case ModeDeplacementDupliquees.CoinBasDroit
                    B.Height = y - B.Top
                    B.Width = x - B.Left
                Case ModeDeplacementDupliquees.CoinBasGauche
                    B.Height = y - B.Top
                    B.Width = B.Width - (x - B.Left)
                    B.X = x
                Case ModeDeplacementDupliquees.CoinHautDroit
                    B.Width = x - B.Left
                    B.Height = B.Height - (y - B.Top)
                    B.Y = y
                Case ModeDeplacementDupliquees.CoinHautGauche
                    B.Height = B.Height - (y - B.Top)
                    B.Y = y
                    B.Width = B.Width - (x - B.Left)
                    B.X = x
                Case ModeDeplacementDupliquees.Milieu
                    B.Y = y - B.Height / 2
                    B.X = x - B.Width / 2
            End Select

            ' A width or height of zero or less is clamped to 1 instead of flipping the frame when
            ' a corner crosses the opposite side.
            If B.Width <= 0 Then B.Width = 1
            If B.Height <= 0 Then B.Height = 1
            If Me.Mode = ModeEnum.LibreProportions Then
                ' Width is taken from the new height and the ratio before this move. A 100x50
                ' frame given a new height of 30 becomes 60 wide.
                B.Width = B.Height * (BOrigine.Width / BOrigine.Height)
            End If
            Me.CsToAddEnCours.Bounds = B
            mCC.P.Invalidate()
        Catch ex As Exception
            ' Any error while updating the frame ends the drag.
            DefinitionDeplacementCSTOADDFin()
        End Try
    End Function

    ''' <summary>
    ''' Starts a drag of the added map's frame: a handle under the mouse gives the corner or centre
    ''' that DeplacementCoinCSTOADDEnCours moves; elsewhere inside the frame the whole frame moves.
    ''' </summary>
    Public Sub DefinitionDeplacementCSTOADDDebut(ByVal x As Short, ByVal y As Short)
        Dim tdb As TypeDeBordObjet = Me.IsOnBorderCSTOADD(x, y)
        If tdb <> TypeDeBordObjet.NullePart Then
            ' The value is matched by name, so each hit-test result other than NullePart must also
            ' exist by name in ModeDeplacementDupliquees.
            mModeDUPLIQUEES = [Enum].Parse(GetType(ModeDeplacementDupliquees), tdb.ToString)
        ElseIf Me.IsOnCSTOADD(x, y) Then
            mModeDUPLIQUEES = ModeDeplacementDupliquees.Milieu
        Else
            mModeDUPLIQUEES = ModeDeplacementDupliquees.Normal
        End If
    End Sub
    Public Function DefinitionDeplacementCSTOADDFin()
        ' Ends any drag and repaints.
        mModeDUPLIQUEES = ModeDeplacementDupliquees.Normal
        mCC.P.Invalidate()
    End Function
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim B As MyRectangleF
        If Mode = ModeEnum.PositionDimension Then
            ' Fits the view to the base map plus the added map's frame, then rebuilds that frame
            ' from its real extent in the new view. In modes 2 to 4 this returns the frame to the
            ' clone's OrigineBounds, dropping moves that have not been applied.
            B = MyRectangleF.Union(mCC.mCarte.Bounds, CsToAddOri.Bounds)
        Else
            B = MyRectangleF.Union(mCC.mCarte.Bounds, CsToAddEnCours.Bounds)
        End If
        Dim R As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
        R.ZoomToPBox(B, True, False)
        R.Dispose()
        If Mode = ModeEnum.PositionDimension Then
            CsToAddOri.Bounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(CsToAddOri.OrigineBounds))
        Else
            CsToAddEnCours.Bounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(CsToAddEnCours.OrigineBounds))
        End If
        mCC.P.Invalidate()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Fits the view to the base map only. The added frame is rebuilt from its real extent in
        ' the same way, so moves that have not been applied are dropped here too.
        Dim B As MyRectangleF = mCC.mCarte.Bounds
        Dim R As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
        R.ZoomToPBox(B, True, False)
        R.Dispose()
        If Mode = ModeEnum.PositionDimension Then
            CsToAddOri.Bounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(CsToAddOri.OrigineBounds))
        Else
            CsToAddEnCours.Bounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(CsToAddEnCours.OrigineBounds))
        End If
        mCC.P.Invalidate()
    End Sub
 End Class
End Namespace
