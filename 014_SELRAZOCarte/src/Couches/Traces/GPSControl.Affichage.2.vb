' Handles the map control's user commands and its painting. Most public commands first check that
' a map (mCarte) exists, and trace commands also check for a selected trace (mSelectedTrace); on
' failure they show a French warning and return, otherwise they open a modal dialog or act on
' mCarte and repaint P. Zoom commands pass a trace's map bounds to a throwaway MyZoom, and the
' OpenStreetMap methods swap the active tile layer inside mCarte.BmpListe before redrawing the
' final bitmap. P_Paint records the clip rectangle that DrawLight reuses, then either composites
' an offscreen bitmap in Main mode or draws the map followed by every selection overlay and
' handle. The painting code reads shared state (mMode, mTranslateItems, mPointDock, mSelPoint),
' and DrawPanDock also sets NewAncrage while it paints.
Imports System.IO
Imports SELRAZO.Config
Imports SELRAZO.Utilities
Imports SELRAZO.Carte.Couches.Images
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Carte.Couches.Echelle
Imports SELRAZO.Carte.Couches.Annotations
Imports SELRAZO.Carte.Couches.Lecteur_SVG
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Formes.Dessin
Imports SELRAZO.Carte.Couches.Zoom
Imports SELRAZO.Carte.Couches.Grille
Imports SELRAZO.Carte.Couches.Points.TypePoints
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Carte.Couches.Rose
Imports SELRAZO.Carte.Couches.Styles
Imports SELRAZO.Carte.Formes.Dessin.Annotations
Imports SELRAZO.Carte.Formes.Transformations
Imports SELRAZO.Carte.Couches.Rose.MyFlecheNord
Imports SELRAZO.Carte.Couches.Duplication
Imports SELRAZO.Carte.Couches.Dates
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Couches.Rasters.MyOpenStreetMap
Imports SELRAZO.Carte.Formes.Dessin.Traces
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Carte.Base.Divers

Namespace Couches.Traces
Partial Public Class GPSControl
    Inherits UserControl
    Implements ICarteControl

    ''' <summary>
    ''' Zooms onto the selected trace only after both guards pass; the trace's map-space bounds are
    ''' passed through Inflate(1.05) and then given to the zoomer as a RectangleF.
    ''' </summary>
    Public Sub ZoomSelectedTrace() Implements ICarteControl.ZoomSelectedTrace
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        Dim Rect As Parseur.GeoProjections.MyRectangleF = mSelectedTrace.GetCarteBounds
        Rect.Inflate(1.05)
        ' A new MyZoom in Zoom mode is built for this single call and disposed right after
        ' ZoomToPBox, so no zoom object outlives the command.
        Dim zoomer As New MyZoom(Me, MyZoom.ModeEnum.Zoom)

        zoomer.ZoomToPBox(Rect.ToRectangleF, True, False)
        zoomer.Dispose()
    End Sub
    ''' <summary>
    ''' Same zoom sequence as ZoomSelectedTrace but for any trace and without guards, so callers
    ''' must supply a non-Nothing trace and have a map loaded.
    ''' </summary>
    Public Sub ZoomTrace(ByVal T As MyTraceGPS)
        Dim Rect As Parseur.GeoProjections.MyRectangleF = T.GetCarteBounds
        Rect.Inflate(1.05)
        Dim zoomer As New MyZoom(Me, MyZoom.ModeEnum.Zoom)

        zoomer.ZoomToPBox(Rect.ToRectangleF, True, False)
        zoomer.Dispose()
    End Sub

    Public Sub DessinTraces()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        ' The drawing dialog is seeded with the map's longitude/latitude bounds as its default
        ' origin bounds before it is shown modally.
        Dim mydess As New DessinTraces(Me)
        mydess.DefaultOrigineBounds = GetLongLatBounds()
        mydess.ShowDialog()

    End Sub

    Public Sub ActivationTraces()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        Dim ActivationTrace As New ActivationTrace(Me)

        ActivationTrace.ShowDialog()

    End Sub

    Public Sub ProprietesTraces() Implements ICarteControl.ProprietesTraces
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        ' All checks are done here, so ProprietesTrace always receives a non-Nothing trace with a
        ' loaded map.
        ProprietesTrace(mSelectedTrace)
    End Sub
    Public Sub ProfilTraces() Implements ICarteControl.ProfilTraces
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        ProfilTrace(mSelectedTrace)
    End Sub
    ''' <summary>
    ''' Opens the mark dialog on the selected trace and, only when the user confirms with OK, copies
    ''' the edited marks back into the map and refreshes the affected area.
    ''' </summary>
    Public Sub MarkTraces()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        Dim myMark As New MarkTraceGPS(mSelectedTrace)
        If myMark.ShowDialog = DialogResult.OK Then
            ' FilesID is emptied and then given only the selected trace's bounds, so the partial
            ' redraw that follows (RedrawBMPFinalPartiel) works from this single rectangle.
            mCarte.FilesID.Clear()
            mCarte.AddFilesID(mSelectedTrace.GetCarteBounds.ToRectangle)
            ' The properties are copied from the dialog's working trace into the map's own entry,
            ' looked up by ID, and SelectedTrace is then re-pointed to that stored entry so later
            ' edits act on the map's instance.
            mCarte.mTracesGPS(mSelectedTrace.ID).GetProprieteFrom(myMark.mTrace)
            SelectedTrace = mCarte.mTracesGPS(mSelectedTrace.ID)

            ' The wait cursor covers the mark redraw and the partial rebuild; Invalidate then asks
            ' P to repaint with the new bitmap.
            P.Cursor = Cursors.WaitCursor
            mSelectedTrace.RedrawMarks()
            mCarte.RedrawBMPFinalPartiel()
            P.Cursor = Cursors.Default
            P.Invalidate()
        End If

    End Sub
    Public Sub AttributsTrace()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        ' Nothing is redrawn when the attribute series is not set to View, and no message is shown
        ' in that case; otherwise the trace and the whole final bitmap are rebuilt.
        If mSelectedTrace.mAttributeSeries.View Then
            P.Cursor = Cursors.WaitCursor
            mSelectedTrace.Redraw(False)
            mCarte.RedrawBMPFinal()
            P.Cursor = Cursors.Default
            P.Invalidate()
        End If
    End Sub

    Public Sub SupprimerTrace()
        ' Forwards the current selection without any guard, so handling of Nothing is left to the
        ' overload.
        SupprimerTrace(mSelectedTrace)
    End Sub

    Private Sub SaveXML(ByVal Path As String)
        ' Without a loaded map the save is silently skipped.
        If mCarte Is Nothing Then
            Exit Sub
        End If
        mCarte.SaveXML(Path)
    End Sub

    Private Sub OuvreXML(ByVal Path As String)
        ' A fresh map is created and bound to this control only when none exists; if loading then
        ' fails, that new empty map stays in place.
        If mCarte Is Nothing Then
            mCarte = New MyCarteGPS
            mCarte.SetPictureBox(Me)
        End If
        Try
            mCarte.SetOpenXML(Path, False)
            ' Reached only after a successful load; any exception skips the zoom-control update
            ' and shows its message instead.
            SetZoomPotarValue()

        Catch ex As Exception
            MsgBox("La carte n'est pas au bon format. Cynorel ne peut pas l'ouvrir" & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "Ouverture de carte .xml")

        End Try

    End Sub
    Public Sub ActiveOpenStreetMap(ByVal T As TileTypeEnum)
        If mCarte Is Nothing Then
            MsgBox(Fonctions.Lang.GetString("CarteControl.Message31"), MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message10"))
            Exit Sub
        End If
        ' Any non-Nothing projection is accepted here, unlike OpenStreetMap, which also demands
        ' ProjID 1019.
        If mCarte.mProjection Is Nothing Then
            MsgBox("Vous devez définir une projection de Mercator avant de pouvoir utiliser Open Street Map" & vbNewLine &
                   "Menu Coordonnées --> Projection --> Définir ou appliquer une projection", MsgBoxStyle.Exclamation, "Open Street Map")
            Exit Sub
        End If
        ' Redessine is True, so the new tile layer is drawn and the screen refreshed at once.
        OuvreOpenStreetMap(T, True)
    End Sub
    Public Sub OpenStreetMap(ByVal T As TileTypeEnum)
        If mCarte Is Nothing Then
            MsgBox(Fonctions.Lang.GetString("CarteControl.Message31"), MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message10"))
            Exit Sub
        End If
        If mCarte.mProjection Is Nothing Then
            MsgBox("Vous devez définir une projection de Mercator avant de pouvoir utiliser Open Street Map" & vbNewLine &
                   "Menu Coordonnées --> Projection --> Définir ou appliquer une projection", MsgBoxStyle.Exclamation, "Open Street Map")
            Exit Sub
        End If
        If mCarte.mProjection.ProjID <> 1019 Then
            MsgBox("Vous devez définir une projection de Mercator avant de pouvoir utiliser Open Street Map" & vbNewLine &
                   "Menu Coordonnées --> Projection --> Définir ou appliquer une projection", MsgBoxStyle.Exclamation, "Open Street Map")
            Exit Sub
        End If
        ' The settings dialog is given the raster of the requested tile type from the map's raster
        ' collection.
        Dim osm As New SELRAZO.Carte.Formes.Dessin.Rasters.MyOpenStreetMap(Me, mCarte.mOpenRaster.GetRaster(T))
        osm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Returns to Normal mode and drops the selection and every hovered or selected overlay object;
    ''' mCarte itself is kept.
    ''' </summary>
    Public Sub Reset()
        mMode = Fonctions.ModificationMode.Normal
        SelectedTrace = Nothing
        Me.onGraphGPS = Nothing
        Me.onInfosGPS = Nothing
        Me.onMark = Nothing
        Me.mSelEncart = Nothing
        Me.onTitre = Nothing
        Me.onEchelle = Nothing
    End Sub

    ''' <summary>
    ''' Returns False only when msg is True, a map exists and the user picks Cancel, leaving that
    ''' map untouched; in every other case the old map is disposed and replaced, and True is
    ''' returned.
    ''' </summary>
    Public Function ReinitialisationCarte(ByVal msg As Boolean) As Boolean
        If mCarte IsNot Nothing Then
            If msg Then If MsgBox(Fonctions.Lang.GetString("CarteControl.Message48"), MsgBoxStyle.OkCancel, Fonctions.Lang.GetString("CarteControl.Message10")) = MsgBoxResult.Cancel Then Return False
            mCarte.Dispose()
        End If
        mCarte = New MyCarteGPS
        ' SetFonctionnement runs on the new map before SetPictureBox binds it to this control.
        SetFonctionnement()
        mCarte.SetPictureBox(Me)

        Return True

    End Function

    ''' <summary>
    ''' Resizes the control to the configured frame, then scales and moves the map so its bounds fit
    ''' inside the configured map area (CarteLeft, CarteTop, CarteWidth, CarteHeight).
    ''' </summary>
    Friend Sub AjusteCarteTailleCadre()
        mCarte.ReplaceALOrigineSansRedraw()
        Me.Width = SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreWidth
        Me.Height = SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreHeight
        mCarte.SetSize(Me.Width, Me.Height)
        mCarte.CadreDessin = New Rectangle(0, 0, Me.Width, Me.Height)
        ' w and h are how many times the map bounds exceed the target area; ratio is the inverse
        ' of the larger one. Example: bounds 2000x1000 into 1000x800 give w=2, h=1.25, ratio=0.5.
        ' With empty bounds both are 0 and the Double division gives positive infinity.
        Dim w As Double = mCarte.Bounds.Width / SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteWidth
        Dim h As Double = mCarte.Bounds.Height / SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteHeight
        Dim ratio As Double
        If w > 1 Or h > 1 Then
            ratio = 1 / Math.Max(w, h)
        Else
            ratio = 1 / Math.Max(w, h)
        End If
        mCarte.ChangeRapportSansRedraw(ratio, False, False)
        mCarte.TranslateSansRedraw(SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteLeft, SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteTop)
        ' Bounds is read again after the rescale, so this centres the scaled map in the target
        ' area; if the rescale leaves 1000x500 inside 1000x800, the shift is (0, 150).
        mCarte.TranslateSansRedraw((SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteWidth - mCarte.Bounds.Width) / 2, (SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteHeight - mCarte.Bounds.Height) / 2)
    End Sub
    Public Sub OuvreOpenStreetMap()
        Dim myosm As New SELRAZO.Carte.Formes.Dessin.Rasters.MyOpenStreetMapInit
        If myosm.ShowDialog = DialogResult.OK Then
            ' The tile type is parsed case-insensitively from the dialog's text; text matching no
            ' TileTypeEnum member makes Enum.Parse throw an ArgumentException.
            Dim T As TileTypeEnum = [Enum].Parse(GetType(TileTypeEnum), myosm.TileType.Text, True)
            OuvreOpenStreetMap(myosm.Lon1.Value, myosm.Lat1.Value, myosm.Lon2.Value, myosm.Lat2.Value, T, True)

        End If
    End Sub
    Public Sub EnregistrerCarte()
        If mCarte Is Nothing Then
            Exit Sub
        End If
        Dim myexp As New SELRAZO.Carte.Formes.Divers.ExportImage(mCarte)
        myexp.ShowDialog()
    End Sub
    ''' <summary>
    ''' Swaps the active tile layer: the previous active raster's layer name is removed from
    ''' BmpListe first, then ActiveUnique activates type T. mCarte is not checked here, so callers
    ''' must ensure a map exists.
    ''' </summary>
    Public Sub OuvreOpenStreetMap(ByVal T As TileTypeEnum, ByVal Redessine As Boolean) Implements ICarteControl.OuvreOpenStreetMap
        Dim oldosm As MyOpenStreetMap = mCarte.mOpenRaster.GetFirstActiveRaster
        If oldosm IsNot Nothing Then
            Dim oldnom As String = oldosm.GetNomCalque
            If mCarte.BmpListe.Contains(oldnom) Then mCarte.BmpListe.Remove(oldnom)
        End If
        Dim newosm As MyOpenStreetMap = mCarte.mOpenRaster.ActiveUnique(T)
        newosm.SetParentCarte(mCarte)

        ' The zoom levels are computed for a rectangle centred on the origin with the control size
        ' divided by ZoomFactor; mWidth 800, mHeight 600 and ZoomFactor 2 give (-200, -150, 400,
        ' 300). The Doubles are converted to Integer with banker's rounding.
        SetZoomPotarValue(newosm.GetListeZoomLevel(New Rectangle(-mCarte.mWidth / mCarte.ZoomFactor / 2, -mCarte.mHeight / mCarte.ZoomFactor / 2, mCarte.mWidth / mCarte.ZoomFactor, mCarte.mHeight / mCarte.ZoomFactor)))

        ' When Redessine is False, the old layer has still been removed but the new one is neither
        ' drawn nor reordered into BmpListe.
        If Redessine Then
            newosm.Redraw()

            Dim nom As String = newosm.GetNomCalque
            ' After the redraw, the layer name is moved to position 1 of BmpListe, but only if it
            ' is already listed.
            If mCarte.BmpListe.Contains(nom) Then mCarte.BmpListe.InsertOrder(1, nom)

            mCarte.RedrawBMPFinal()

            P.Invalidate()
        End If
    End Sub


    Public Sub Translate()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        Dim Translation As New Translation
        Translation.ShowDialog()
        ' Text = Nothing is True for an empty string in VB, so both fields must be filled;
        ' non-numeric text makes CInt throw. Example: X "10" and Y "-5" widen the control by 10
        ' and shrink its height by 5 before the map is translated by the same amounts.
        If Not (Translation.X.Text = Nothing) And Not (Translation.Y.Text = Nothing) Then
            Me.Width += CInt(Translation.X.Text)
            Me.Height += CInt(Translation.Y.Text)

            mCarte.Translate(Translation.X.Text, Translation.Y.Text)
            mCarte.ReDraw(Me.Width, Me.Height)
            Me.Invalidate(True)

        End If
        Translation.Close()
    End Sub
    Public Sub AjusterRapport()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        ' Redraws the map at the control's current size without any dialog.
        mCarte.ReDraw(Me.Width, Me.Height)
        P.Invalidate()
    End Sub
    Public Sub Projection() Implements ICarteControl.Projection
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        Dim choixProj As New ChoixProjection(Me)
        choixProj.ShowDialog()
    End Sub
    Public Sub CreerProjection()
        Dim autreprojection As New Geo.Projection
        ' The custom projection list is saved only when the dialog returns OK; CreerDatum,
        ' CreerEllipse and CreerPays follow the same pattern for their own lists.
        If autreprojection.ShowDialog = DialogResult.OK Then Parseur.GeoProjections.Declarations.SaveCustomProjections()
    End Sub

    Public Sub CreerDatum()
        Dim autrecarte As New Geo.Datum
        If autrecarte.ShowDialog = DialogResult.OK Then Parseur.GeoProjections.Declarations.SaveCustomDatums()
    End Sub

    Public Sub CreerEllipse()
        Dim autrecarte As New Geo.Ellipse
        If autrecarte.ShowDialog = DialogResult.OK Then Parseur.GeoProjections.Declarations.SaveCustomEllipses()
    End Sub
    Public Sub CreerPays()
        Dim autrecarte As New Geo.Pays
        If autrecarte.ShowDialog = DialogResult.OK Then Parseur.GeoProjections.Declarations.SaveCustomPays()
    End Sub
    Public Sub ChoixDimensions()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        Dim choixB As New ChoixBounds(Me)
        choixB.ShowDialog()
        choixB.Close()
    End Sub
    ''' <summary>
    ''' Redraws only the map and the button band, without selection overlays, using the clip
    ''' rectangle recorded by the last P_Paint; a clip under 1 pixel in either direction does
    ''' nothing.
    ''' </summary>
    Friend Sub DrawLight(ByVal g As Graphics) Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.DrawLight
        If mCarte Is Nothing Then Exit Sub
        If mClipRectangle.Height < 1 Or mClipRectangle.Width < 1 Then Exit Sub
        ' The bitmap spans from the origin to the clip's far edge (clip X 50, width 200 gives 250
        ' pixels), so drawing it at 0,0 lines up with the control.
        Dim pic As New Bitmap(mClipRectangle.Width + mClipRectangle.X, mClipRectangle.Height + mClipRectangle.Y)
        Dim myg As Graphics = Graphics.FromImage(pic)
        mCarte.Draw(myg)
        DrawButtonBand(myg)
        g.DrawImage(pic, 0, 0)
        myg.Dispose()
        pic.Dispose()
    End Sub
    Friend Sub P_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        If mCarte Is Nothing Then Exit Sub
        ' The clip is stored for DrawLight, and SetFonctionnement is run again on every paint.
        mClipRectangle = e.ClipRectangle
        SetFonctionnement()

        Try
            ' Main mode composites into an offscreen bitmap clipped to the rounded background
            ' path, then returns early, so the frame, temporary selection and second button band
            ' below are skipped.
            If mMode = Fonctions.ModificationMode.Main Then
                Dim pic As New Bitmap(mClipRectangle.Width + mClipRectangle.X, mClipRectangle.Height + mClipRectangle.Y)
                Dim myg As Graphics = Graphics.FromImage(pic)
                myg.SetClip(mCarte.mBackGround.GetRoundedRectPath)
                ' While the map is being dragged with an active tile layer, only the first active
                ' raster is drawn at the drag offset instead of the whole map.
                If mCarte.mOpenRaster.IsActive And (mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0) Then
                    Dim T As MyOpenStreetMap = mCarte.mOpenRaster.GetFirstActiveRaster

                    T.Draw(myg, mTranslateItems.X, mTranslateItems.Y)
                Else
                    If mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0 Then
                        myg.TranslateTransform(mTranslateItems.X, mTranslateItems.Y)
                    End If
                    mCarte.Draw(myg)
                    ' The translation is undone so that DrawButtonBand draws at the fixed position
                    ' rather than at the drag offset.
                    If mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0 Then
                        myg.TranslateTransform(-mTranslateItems.X, -mTranslateItems.Y)
                    End If

                End If

                DrawButtonBand(myg)

                e.Graphics.DrawImage(pic, 0, 0)
                myg.Dispose()
                pic.Dispose()
                Exit Sub
            Else
                ' The other modes draw straight onto the control; each overlay paints over those
                ' drawn before it, so the handles and the selected point end up on top.
                mCarte.Draw(e.Graphics)
                DrawSelectedTrace(e.Graphics)
                DrawSelectedEchelle(e.Graphics)
                DrawSelectedFlecheNord(e.Graphics)
                DrawSelectedTitre(e.Graphics)
                DrawSelectedEncart(e.Graphics)
                DrawSelectedInfosGPS(e.Graphics)
                DrawSelectedGraphGPS(e.Graphics)
                DrawSelectedAnnotationGPS(e.Graphics)
                DrawSelectedTableau(e.Graphics)
                DessinRectangleIsOn(e.Graphics)
                DrawPanDock(e.Graphics)
                DrawPoigneesEncart(e.Graphics)
                DrawPoigneesGraphGPS(e.Graphics)
                DrawPoigneesInfosGPS(e.Graphics)
                DrawPoigneesECHELLE(e.Graphics)
                DrawPoigneesTITRE(e.Graphics)
                DrawPoigneesCADREDESSIN(e.Graphics)
                DrawPuceCARTECTRL(e.Graphics)
                DrawDistanceLignes(e.Graphics)
                DrawSelPoint(e.Graphics)
            End If
        Catch ex As Exception

        End Try
        ' Reached in every non-Main mode, including after an exception in the block above, because
        ' that exception is swallowed.
        DrawCadre(e.Graphics)
        DessinRectangleSelectionTemporaire(e.Graphics)

        DrawButtonBand(e.Graphics)
    End Sub

    Private Sub DrawSelectedTableau(ByVal g As Graphics)
        If mSelTableau IsNot Nothing Then
            mSelTableau.Draw(g)
            DrawPoigneesTABLEAU(g)
        End If
    End Sub
    ''' <summary>
    ''' Outlines the table bounds in orange, draws the pan symbol at the centre, then draws handles
    ''' at the four corners and the centre.
    ''' </summary>
    Private Sub DrawPoigneesTABLEAU(ByVal g As Graphics)
        Dim t As Rectangle = mSelTableau.GetBounds
        Dim Pen As New Pen(Color.Orange, 1)
        g.DrawRectangle(Pen, t)
        Pen.Dispose()
        Dim tl As New Point(t.Left, t.Top)
        Dim tr As New Point(t.Left + t.Width, t.Top)
        Dim bl As New Point(t.Left, t.Top + t.Height)
        Dim br As New Point(t.Left + t.Width, t.Top + t.Height)
        ' The halves are Doubles converted to Integer with banker's rounding: Left 10 and Width
        ' 101 give 60.5, which becomes 60.
        Dim center As New Point(t.Left + t.Width / 2, t.Top + t.Height / 2)
        DrawPanALL(g, center.X, center.Y)
        DrawCoin(g, RectFromCoin(tl, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(tr, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(bl, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(br, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(center, 3), Color.OrangeRed)
    End Sub
    Private Sub DrawSelectedAnnotationGPS(ByVal g As Graphics)
        If onMark IsNot Nothing Then
            Dim P1 As Point = onMark.mPositionTemporaire
            ' The leader line runs from the temporary position to that position plus the relative
            ' offset: temporary (100,50) and relative (20,-10) end at (120,40).
            Dim P2 As New Point(onMark.mPositionTemporaire.X + onMark.mPositionRelative.X, onMark.mPositionTemporaire.Y + onMark.mPositionRelative.Y)
            Dim linePen As New Pen(Color.Black, 1)
            g.DrawLine(linePen, P1, P2)
            linePen.Dispose()
            ' The annotation receives both coordinate converters of the map as delegates, so it
            ' can map between real and screen coordinates on its own.
            onMark.Draw(g, mCarte.Projection, New MyAnnotation.GetReelCoordonneesFromPTPBox(AddressOf mCarte.GetReelCoordonneesFromPTPBox), New MyAnnotation.GetPTPBoxFromReelCoordonnees(AddressOf mCarte.GetPTPBoxFromReelCoordonnees))
        End If
    End Sub
    ''' <summary>
    ''' Only when floating pucks are on: draws four 40x40 anchor targets around the visible centre
    ''' and tests mPointDock against them. Painting therefore also sets NewAncrage.
    ''' </summary>
    Private Sub DrawPanDock(ByVal g As Graphics)
        If IsPucesFlottantes Then
            Dim PathSymbSud = SELRAZO.Config.Symboles.MySymbole.Open("AncrageBasDroite", True)
            Dim PathSymbSud2 = SELRAZO.Config.Symboles.MySymbole.Open("AncrageBasGauche", True)
            Dim PathSymbNord = SELRAZO.Config.Symboles.MySymbole.Open("AncrageHautGauche", True)
            Dim PathSymbNord2 = SELRAZO.Config.Symboles.MySymbole.Open("AncrageHautDroite", True)
            Dim R As RectangleF = g.VisibleClipBounds
            Dim Center As PointF = New PointF(R.X + R.Width / 2, R.Y + R.Height / 2)
            Dim D As Integer = 40
            Dim Rcoin As New RectangleF(R.X + R.Width - 100, R.Y + R.Height - 200, 100, 200)
            Dim Rcoin2 As New RectangleF(R.X, R.Y + R.Height - 200, 100, 200)
            Dim Rcoin3 As New RectangleF(R.X, R.Y, 100, 200)
            Dim Rcoin4 As New RectangleF(R.X + R.Width - 100, R.Y, 100, 200)
            Dim T As Integer = 40
            ' D offsets each target from the centre; with a centre of (400,300), RectP1 is
            ' (440,340,40,40) for bottom-right and RectP3 is (360,260,40,40) for top-left.
            Dim RectP1 As New RectangleF(Center.X + D, Center.Y + D, T, T)
            Dim RectP2 As New RectangleF(Center.X - D, Center.Y + D, T, T)
            Dim RectP3 As New RectangleF(Center.X - D, Center.Y - D, T, T)
            Dim RectP4 As New RectangleF(Center.X + D, Center.Y - D, T, T)
            PathSymbSud.Draw(g, RectP1)
            PathSymbSud2.Draw(g, RectP2)
            PathSymbNord.Draw(g, RectP3)
            PathSymbNord2.Draw(g, RectP4)
            Dim Px As Integer = mPointDock.X
            Dim Py As Integer = mPointDock.Y
            Dim P As New MyPathBackground("Vert30")
            ' Bord is cloned before P.Bord is recoloured gray with width 5; the hovered target
            ' square is outlined with the clone, and the 100x200 corner zone with the modified
            ' border.
            Dim Bord As MyBordReseau = P.Bord.Clone
            P.Bord.Color1 = Color.Gray
            P.Bord.DWidth1 = 5

            If RectP1.Contains(Px, Py) Then
                P.Back.DrawRectangle(g, Rcoin)
                P.Bord.DrawRectangle(g, Rcoin)
                Bord.DrawRectangle(g, RectP1)
                NewAncrage = SELRAZO.Carte.Base.Divers.AncreEnum.BasDroite
            ElseIf RectP2.Contains(Px, Py) Then
                P.Back.DrawRectangle(g, Rcoin2)
                P.Bord.DrawRectangle(g, Rcoin2)
                Bord.DrawRectangle(g, RectP2)
                NewAncrage = SELRAZO.Carte.Base.Divers.AncreEnum.BasGauche
            ElseIf RectP3.Contains(Px, Py) Then
                P.Back.DrawRectangle(g, Rcoin3)
                P.Bord.DrawRectangle(g, Rcoin3)
                Bord.DrawRectangle(g, RectP3)
                NewAncrage = SELRAZO.Carte.Base.Divers.AncreEnum.HautGauche
            ElseIf RectP4.Contains(Px, Py) Then
                P.Back.DrawRectangle(g, Rcoin4)
                P.Bord.DrawRectangle(g, Rcoin4)
                Bord.DrawRectangle(g, RectP4)
                NewAncrage = SELRAZO.Carte.Base.Divers.AncreEnum.HautDroite
            Else
                ' A dock point outside all four targets sets the anchoring to floating, and no
                ' zone is highlighted.
                NewAncrage = SELRAZO.Carte.Base.Divers.AncreEnum.Flottant
            End If
        End If
    End Sub

    Private Sub DrawSelectedFlecheNord(ByVal g As Graphics)
        ' The north arrow is drawn over the map only while it is being moved.
        If mMode = Fonctions.ModificationMode.DeplacementFlecheNord Then
            mCarte.mFlecheNord.Draw(g, mCarte)
        End If
    End Sub
    ''' <summary>
    ''' Draws an 8x8 disk centred on mSelPoint after converting it to screen coordinates; nothing is
    ''' drawn when mSelPoint is empty.
    ''' </summary>
    Private Sub DrawSelPoint(ByVal g As Graphics)
        Dim myP As New MyPuce
        myP.mBack.Back.Col1 = Color.Red
        myP.mBack.Back.IsDegrade = True
        myP.mBack.Back.BackDegrade = IBack.TypeDegrade.Premier
        myP.mBack.Back.IsBack = True
        myP.mBack.Bord.Color1 = Color.Orange
        myP.mBack.Bord.IsBord = True
        If Not mSelPoint.IsEmpty Then
            Dim pt As PointF = Me.mCarte.GetPTPBoxFromReelCoordonnees(New Parseur.GeoProjections.MyTriPoint(mSelPoint))
            Dim r As Rectangle = New Rectangle(pt.X - 4, pt.Y - 4, 8, 8)
            ' The red fill set above is replaced just before drawing, so the disk is filled
            ' starting from LightGoldenrodYellow with the orange border.
            myP.mBack.Back.Col1 = Color.LightGoldenrodYellow
            myP.mBack.Back.DrawDisque(g, r)
            myP.mBack.Bord.DrawDisque(g, r)
        End If
    End Sub

End Class
End Namespace
