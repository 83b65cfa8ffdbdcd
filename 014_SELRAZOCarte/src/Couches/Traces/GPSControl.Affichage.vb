Imports System.Xml.Serialization

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text

Imports Selrazo.Carte.Couches.Geo
Imports Selrazo.Carte.Couches.Divers

Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Carte.Couches.Rasters

Imports Selrazo.Carte.Couches.Duplication

Imports System.ComponentModel
Imports System.IO

Imports System.Xml

Imports Selrazo.Carte.Couches.Legendes

Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Symboles

Namespace Couches.Traces

    ''' <summary>
    ''' Controal affichant une carte
    ''' <para>Type contenu dans : Selrazo.Carte</para>
    ''' </summary>
    ''' <remarks>Projet SELRAZO.CARTE</remarks>
    Partial Public Class GPSControl
        Inherits System.Windows.Forms.UserControl
        Implements Selrazo.Carte.Base.Divers.ICarteControl


#Region "Objets contenus par la carte"


        'Variables de sauvegarde du dernier élément sélectionné

#End Region

#Region "Méthodes d'accès aux fonctions rapides du clavier et aux fonctions majeures du guiche"

        ''' <summary>Récupérer l'emplacement des valeurs clés intéressantes sur la trace sélectionnée et / ou créer des marques sur les points d'un échantillon pour pouvoir les cibler rapidement</summary>
        ''' <remarks></remarks>
        Public Sub ActivationTraces()
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If
            Dim frm As New Selrazo.Carte.Formes.Dessin.Traces.ActivationTrace(Me)
            frm.ShowDialog()
        End Sub

        ''' <summary>Afficher la fiche descriptive de la trace sélectionnée et mettre à jour les variables si changement</summary>
        ''' <remarks></remarks>
        Public Sub ProprietesTraces() Implements Selrazo.Carte.Base.Divers.ICarteControl.ProprietesTraces
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If
            If mSelectedTrace Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.34")
                Exit Sub
            End If
            ProprietesTrace(Me.mSelectedTrace)
        End Sub

        ''' <summary>Dessiner la trace sélectionnée sous forme de graphique</summary>
        ''' <remarks></remarks>
        Public Sub ProfilTraces() Implements Selrazo.Carte.Base.Divers.ICarteControl.ProfilTraces
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If
            If mSelectedTrace Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.34")
                Exit Sub
            End If

            ProfilTrace(mSelectedTrace)
        End Sub

        ''' <summary>Marquer les points d'échantillon de la trace sur la carte</summary>
        ''' <remarks></remarks>
        Public Sub MarkTraces()
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If
            If mSelectedTrace Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.34")
                Exit Sub
            End If
            Dim f As New Selrazo.Carte.Formes.Dessin.Traces.MarkTraceGPS(mSelectedTrace)
            If f.ShowDialog() = DialogResult.OK Then
                ' FilesID is emptied and refilled with the trace bounds before the copy.
                ' RedrawBMPFinalPartiel below then works on that area.
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(mSelectedTrace.GetCarteBounds().ToRectangle())
                mCarte.mTracesGPS(mSelectedTrace.ID).GetProprieteFrom(f.mTrace)
                ' SelectedTrace is reassigned to the entry held in mTracesGPS, so the marks
                ' redrawn next are those of the updated trace.
                Me.SelectedTrace = mCarte.mTracesGPS(mSelectedTrace.ID)

                P.Cursor = Cursors.WaitCursor
                ' The trace marks are redrawn before the partial final bitmap, which is composed
                ' from them.
                Me.mSelectedTrace.RedrawMarks()
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default

                P.Invalidate()
            End If
        End Sub

        ''' <summary>Afficher les attributs de la trace sélectionnée sous forme de boxes, colorés proportionnellement à la valeur de l'attribut</summary>
        ''' <remarks></remarks>
        Public Sub AttributsTrace()
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If
            If Me.mSelectedTrace Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.34")
                Exit Sub
            End If
            ' The trace and map are only redrawn when View returns True.
            If Me.mSelectedTrace.mAttributeSeries.View() Then
                P.Cursor = Cursors.WaitCursor
                mSelectedTrace.Redraw(False)

                mCarte.RedrawBMPFinal()
                P.Cursor = Cursors.Default

                P.Invalidate()
            End If

        End Sub

        'Supprimer la trace sélectionnée de la carte
        Public Sub SupprimerTrace()
            SupprimerTrace(Me.mSelectedTrace)
        End Sub

        'Sauvegarder la carte en cours
        Private Sub SaveXML(ByVal Path As String)
            If mCarte Is Nothing Then
                Exit Sub
            End If
            mCarte.SaveXML(Path)
        End Sub

        'Ouvre directement une carte xml
        Private Sub OuvreXML(ByVal Path As String)
            'Déclare la carte si elle n'existe pas
            If mCarte Is Nothing Then
                mCarte = New MyCarteGPS()
                mCarte.SetPictureBox(Me)
            End If
            Try
                mCarte.SetOpenXML(Path, False)
                SetZoomPotarValue()
            Catch ex As Exception
                ' On failure the map object created above is kept, and the error text is appended
                ' to the localized message.
                LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Carte.77") & ControlChars.NewLine & ex.Message)
            End Try
        End Sub

#End Region

#Region "Matrice de transformation"
        ''' <summary>Recherche le bon niveau d'agrandissement pour l'open street map.
        '''<para>Ajuste le 'height et width de la carte</para>
        '''</summary>
        ''' <param name="T"></param>
        ''' <remarks></remarks>
        Public Sub ActiveOpenStreetMap(ByVal T As Selrazo.Carte.Couches.Rasters.MyOpenStreetMap.TileTypeEnum)
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If
            'Si une projection est en cours, il s'agit de redessiner seulement la carte. Sinon on redessine tout
            If mCarte.mProjection Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.35")
                Exit Sub
            End If
            ' IsChangeRapport is only true when no tile layer is active yet. The first activation
            ' can rezoom the map; switching tile type later keeps the current zoom.
            OuvreOpenStreetMap(T, True, Not mCarte.mOpenRaster.IsActive())
        End Sub

        ''' <summary>Transforme l'open street map.
        ''' </summary>
        ''' <param name="T"></param>
        ''' <remarks></remarks>
        Public Sub OpenStreetMap(ByVal T As Selrazo.Carte.Couches.Rasters.MyOpenStreetMap.TileTypeEnum)

            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If

            'Si une projection est en cours, il s'agit de redessiner seulement la carte. Sinon on redessine tout
            If mCarte.mProjection Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.35")
                Exit Sub
            End If
            ' Tiles are only offered when the projection ID is 1019. Any other projection gets the
            ' same warning as having no projection.
            If mCarte.mProjection.ProjID <> 1019 Then
                LANGMESSAGES.GetAvertissement("Carte.35")
                Exit Sub
            End If
            Dim frm As New Selrazo.Carte.Formes.Dessin.Rasters.MyOpenStreetMap(Me, mCarte.mOpenRaster.GetRaster(T))
            frm.ShowDialog()

        End Sub

        ''' <summary>Remet à zéro tous les objets de la carte</summary>
        ''' <remarks></remarks>
        Public Sub Reset()

            ' Reset clears the selections and overlay objects and returns to Normal mode. mCarte
            ' itself is kept.
            mMode = Fonctions.ModificationMode.Normal

            SelectedTrace = Nothing

            onGraphGPS = Nothing

            onInfosGPS = Nothing

            onMark = Nothing

            mSelEncart = Nothing

            onTitre = Nothing

            onEchelle = Nothing

        End Sub

        ''' <summary>Remet à zéro tous les objets de la carte et réinitialise l'afffichage carte pour qu'il devienne nouvelle page centrée</summary>
        ''' <remarks></remarks>
        Public Function ReinitialisationCarte(ByVal msg As Boolean) As Boolean
            If mCarte IsNot Nothing Then
                If msg Then
                    If LANGMESSAGES.GetOkCancel("Carte.70") = DialogResult.Cancel Then
                        Return False
                    End If

                End If
                ' The old map is disposed before its replacement is built. A Cancel answer returns
                ' False and leaves the current map untouched.
                mCarte.Dispose()
            End If

            mCarte = New MyCarteGPS
            'Définition des états et du mode de fonctionnement
            SetFonctionnement()
            mCarte.SetPictureBox(Me)

            Return True
        End Function

        ''' <summary>Remet à zéro tous les objets de la carte et réinitialise l'afffichage carte pour qu'il devienne nouvelle page centrée</summary>
        ''' <remarks></remarks>
        Friend Sub AjusteCarteTailleCadre()
            ' The origin is reset first, because the translations at the end of this method are
            ' applied from it.
            mCarte.ReplaceALOrigineSansRedraw()
            'Ajuster la taille du controleur
            Me.Width = Déclarations.CONFIG.CARTE.CadreWidth
            Me.Height = Déclarations.CONFIG.CARTE.CadreHeight
            ' The map size and its drawing frame are both set to the new control size, starting at
            ' (0,0).
            mCarte.SetSize(Me.Width, Me.Height)
            mCarte.CadreDessin = New Rectangle(0, 0, Me.Width, Me.Height)
            'Ajuste le rapport pour afficher tout en ayant besoin d'un cadre toujours plus grand
            Dim xrapP As Double = mCarte.Bounds.Width / Déclarations.CONFIG.CARTE.CarteWidth
            Dim yrapP As Double = mCarte.Bounds.Height / Déclarations.CONFIG.CARTE.CarteHeight

            'Ici, il ne faut plus utiliser la class zoom pour passer par des buffers dépassant pas la taille de la carte...
            Dim r As Double
            If xrapP > 1 Or yrapP > 1 Then
                ' The ratio scales the larger of the two overshoots back to 1. Bounds of 2000x1000
                ' in a 1000x1000 area give 2 and 1, so r = 0.5.
                r = 1 / System.Math.Max(xrapP, yrapP)
            Else
                r = 1 / System.Math.Max(xrapP, yrapP)
            End If
            mCarte.ChangeRapportSansRedraw(r, False, False)
            '-> Cadrer au mieux la carte dans le Bmp
            mCarte.TranslateSansRedraw(Déclarations.CONFIG.CARTE.CarteLeft, Déclarations.CONFIG.CARTE.CarteTop)
            ' After moving to CarteLeft/CarteTop, this centres the map in the configured area. A
            ' 1000-wide area holding 600-wide bounds shifts right by 200.
            mCarte.TranslateSansRedraw((Déclarations.CONFIG.CARTE.CarteWidth - mCarte.Bounds.Width) / 2, (Déclarations.CONFIG.CARTE.CarteHeight - mCarte.Bounds.Height) / 2)

        End Sub

        ''' <summary>Recherche le bon niveau d'agrandissement pour l'open street map.
        '''<para>Ajuste le 'height et width de la carte et AUSSI le découpage d'image selon le protoytpe du site description.xml</para>
        '''</summary>
        ''' <remarks></remarks>
        Public Sub OuvreOpenStreetMap()

            Dim frm As New Selrazo.Carte.Formes.Dessin.Rasters.MyOpenStreetMapInit()
            If frm.ShowDialog = DialogResult.OK Then
                ' Enum.Parse ignores case here but throws if the text is not a TileTypeEnum name.
                Dim lche As Rasters.MyOpenStreetMap.TileTypeEnum = CType([System].Enum.Parse(GetType(Rasters.MyOpenStreetMap.TileTypeEnum), frm.TileType.Text, True), Rasters.MyOpenStreetMap.TileTypeEnum)
                Dim z As Integer = 7
                ' The parsed level is passed to the overload taking zoom, longitude and latitude.
                Integer.TryParse(frm.ZoomLevel.Text, z)
                OuvreOpenStreetMap(z, Convert.ToDouble(frm.Lon1.Value), Convert.ToDouble(frm.Lat1.Value), lche, True)
            End If
        End Sub

        ''' <summary>Push les options d'enregistrement de la carte en cours</summary>
        ''' <remarks></remarks>
        Public Sub EnregistrerCarte()
            If mCarte Is Nothing Then
                Exit Sub
            End If
            Dim frm As New Selrazo.Carte.Formes.Divers.ExportImage(mCarte, Selrazo.Carte.Formes.Divers.ExportImage.SaveType.All)
            frm.ShowDialog()
        End Sub

        ''' <summary>Push les options d'enregistrement de la carte en cours</summary>
        ''' <remarks></remarks>
        Public Sub EnregistrerImage()
            If mCarte Is Nothing Then
                Exit Sub
            End If
            Dim frm As New Selrazo.Carte.Formes.Divers.ExportImage(mCarte, Selrazo.Carte.Formes.Divers.ExportImage.SaveType.Image)
            frm.ShowDialog()
        End Sub

        ''' <summary>Recherche le bon niveau d'agrandissement pour l'open street map.
        '''<para>Ne touche pas à la taille des cartes</para>
        '''</summary>
        ''' <param name="T"></param>
        ''' <param name="Redessine">Redessine ou non le Bmp final de la carte</param>
        ''' <param name="IsChangeRapport">Permet de savoir faire varier le zoom du raster par rapport à la taille globale de la carte.</param>
        ''' <remarks></remarks>
        Public Sub OuvreOpenStreetMap(ByVal T As Rasters.MyOpenStreetMap.TileTypeEnum, ByVal Redessine As Boolean, ByVal IsChangeRapport As Boolean) Implements Selrazo.Carte.Base.Divers.ICarteControl.OuvreOpenStreetMap

            'Récupérer les niveaux de zoom géré par le calque
            Dim oZ As Rasters.MyOpenStreetMap = mCarte.mOpenRaster.GetFirstActiveRaster()
            If oZ IsNot Nothing Then
                Dim oldNom As String = oZ.GetNomCalque()
                ' The previous raster's layer name is removed from BmpListe before another raster
                ' is activated. This keeps the old tiles out of the final composite.
                If mCarte.BmpListe.Contains(oldNom) Then
                    mCarte.BmpListe.Remove(oldNom)
                End If
            End If

            ' The chosen tile type becomes the single active raster.
            Dim mRaster As Rasters.MyOpenStreetMap = mCarte.mOpenRaster.ActiveUnique(T)
            If IsChangeRapport Then
                ' This rectangle is centred on the origin and sized as the map divided by the
                ' zoom. For mWidth 800 and ZoomFactor 2 it is 400 wide, starting at X = -200.
                Me.SetZoomPotarValue(mRaster.GetListeZoomLevel(New Rectangle((-mCarte.mWidth) / mCarte.ZoomFactor / 2, (-mCarte.mHeight) / mCarte.ZoomFactor / 2, mCarte.mWidth / mCarte.ZoomFactor, mCarte.mHeight / mCarte.ZoomFactor)))
            End If

            'Obtenir le Rapport désiré
            Dim [oR] As New Rectangle(mCarte.CadreDessin.X, mCarte.CadreDessin.Y, mCarte.CadreDessin.Width, mCarte.CadreDessin.Height)
            ' Ratio needed for the raster to reach its best zoom inside the current drawing frame.
            Dim r As Double = mRaster.GetRapportToAdjustBestZoom([oR])
            'Si différent de 100%, changer le rapport de la carte avec autorebuild
            If Math.Abs(r - 1) > 0.05 And IsChangeRapport Then
                ' ZoomTo takes a percentage of the whole map, so the raster ratio is scaled by the
                ' current zoom. A ratio of 2 at ZoomFactor 0.5 gives ZoomTo(100).
                r *= mCarte.ZoomFactor
                Dim zoom As New Selrazo.Carte.Couches.Zoom.MyZoom(Me, Selrazo.Carte.Couches.Zoom.MyZoom.ModeEnum.Zoom)
                zoom.ZoomTo(r * 100, Redessine)
                zoom.Dispose()
                'Remonter le Bmp du calque pour que dans le redessin final, il soit intégré
                Dim nom As String = mRaster.GetNomCalque()
                If mCarte.BmpListe.Contains(nom) Then
                    ' The layer's bitmap is moved to position 1 of BmpListe so the final redraw
                    ' includes it at that level. Nothing happens if the name is absent.
                    mCarte.BmpListe.InsertOrder(1, nom)
                End If

                'Redessiner la carte
                If Redessine Then
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
            Else
                'Il faut redessiner le bmp du calque adéquat et l'intégrer au bon niveau
                If Redessine Then
                    ' Without a rezoom only this raster's bitmap is rebuilt before the final
                    ' composite.
                    mRaster.Redraw()
                    'Remonter le Bmp du calque pour que dans le redessin final, il soit intégré
                    Dim nom As String = mRaster.GetNomCalque()
                    If mCarte.BmpListe.Contains(nom) Then
                        mCarte.BmpListe.InsertOrder(1, nom)
                    End If
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
            End If

        End Sub

        ''' <summary>Effectuer une translation de la carte suivant un décalage donné:</summary>
        ''' <remarks>Agrandit le controleur pour respecter la translation</remarks>
        Public Sub Translate()
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If
            Dim frm As New Selrazo.Carte.Formes.Transformations.Translation
            frm.ShowDialog()
            'Agrandir la carte de la taille du translatement
            If frm.X.Text <> Nothing And frm.Y.Text <> Nothing Then
                'Agrandir le controleur de la taille du translatement
                Me.Width = Me.Width + CType(frm.X.Text, Integer)
                Me.Height = Me.Height + CType(frm.Y.Text, Integer)

                'Replacer la carte de la taille du translatement
                mCarte.Translate(CType(frm.X.Text, Single), CType(frm.Y.Text, Single))
                ' The map is redrawn at the new control size after the translation.
                mCarte.ReDraw(Me.Width, Me.Height)
                Me.Invalidate(True)
            End If
            frm.Close()
        End Sub

        ''' <summary>Effectuer un changement de rapport de la carte</summary>
        ''' <remarks></remarks>
        Public Sub AjusterRapport()
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If
            mCarte.ReDraw(Me.Width, Me.Height)
            P.Invalidate()
        End Sub

        ''' <summary>Permet de transformer les données de la carte suivant une projection géographique donnée</summary>
        ''' <remarks></remarks>
        Public Sub Projection() Implements Selrazo.Carte.Base.Divers.ICarteControl.Projection
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If
            'Affichage de la fenêtre ProjectionFactory pour choisir les nouveaux critères de modification
            Dim frm As New Selrazo.Carte.Formes.Transformations.ChoixProjection(Me)
            frm.ShowDialog()
        End Sub

        Public Sub CreerProjection()
            Dim frm As New Formes.Transformations.Geo.Projection
            If frm.ShowDialog = DialogResult.OK Then
                Selrazo.Parseur.GeoProjections.Declarations.SaveCustomProjections()
            End If
        End Sub

        Public Sub CreerDatum()
            Dim frm As New Formes.Transformations.Geo.Datum()
            If frm.ShowDialog = DialogResult.OK Then
                Selrazo.Parseur.GeoProjections.Declarations.SaveCustomDatums()
            End If

        End Sub

        Public Sub CreerEllipse()
            Dim frm As New Formes.Transformations.Geo.Ellipse()
            If frm.ShowDialog = DialogResult.OK Then
                Selrazo.Parseur.GeoProjections.Declarations.SaveCustomEllipses()
            End If

        End Sub

        Public Sub CreerPays()
            Dim frm As New Formes.Transformations.Geo.Pays()
            If frm.ShowDialog = DialogResult.OK Then
                Selrazo.Parseur.GeoProjections.Declarations.SaveCustomPays()
            End If

        End Sub

        ''' <summary>Permet de choisir les bornes de la carte</summary>
        ''' <remarks></remarks>
        Public Sub ChoixDimensions()
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If

            Dim frm As New Selrazo.Carte.Formes.Transformations.ChoixBounds(Me)
            'Affichage de la fenêtre BoundsFactory pour choisir les nouvelles bornes
            frm.ShowDialog()
            frm.Close()
        End Sub

#End Region

#Region "Affichage"
        'Affiche la carte 
        Friend Sub DrawLight(ByVal e As System.Windows.Forms.PaintEventArgs)

            If mCarte Is Nothing Then
                Exit Sub
            End If

            ' A zero width or height would make the Bitmap constructor throw, so an empty clip
            ' area paints nothing.
            If mClipRectangle.Height < 1 Or mClipRectangle.Width < 1 Then
                Exit Sub
            End If

            ' The bitmap spans from the control origin to the far corner of the clip area, not
            ' just the clip size, because it is drawn back at (0,0). A clip of (10,20,100,50)
            ' gives a 110x70 bitmap.
            Dim oBMP As New Bitmap(mClipRectangle.Width + mClipRectangle.X, mClipRectangle.Height + mClipRectangle.Y)
            Dim g = Graphics.FromImage(oBMP)

            'Dessiner la carte suivant la méthode choisie
            mCarte.Draw(g)

            DrawButtonBand(g)

            'Demander le dessin de la carte
            e.Graphics.DrawImage(oBMP, 0, 0)
            ' The buffer is copied to the screen before the graphics object and bitmap are
            ' disposed.
            g.Dispose()
            oBMP.Dispose()

        End Sub

        ''' <summary>
        ''' Forwards the symbol bar interface call to the map's own light redraw.
        ''' </summary>
        Private Sub IBarreSymboleControl_DrawLight(ByVal e As System.Windows.Forms.PaintEventArgs) Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.DrawLight
            Me.DrawLight(e)
        End Sub

        ''' <summary>Permet d'actualiser la carte en cours de modification</summary>
        ''' <remarks>Permet d'actualiser la carte en cours de modification</remarks>
        Friend Sub P_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)

            If mCarte Is Nothing Then
                Exit Sub
            End If

            'Défini le byffer de dessin
            mClipRectangle = e.ClipRectangle

            'Définition des états et du mode de fonctionnement
            Me.SetFonctionnement()


            Try

                'Si le mode principal est activé, seulement pendant le fonctionne, les éléments de la barre principale sont actifs
                If mMode = Fonctions.ModificationMode.Main Then
                    ' Same sizing as in DrawLight: the buffer covers the origin up to the clip
                    ' corner, because it is drawn back at (0,0).
                    Dim oBMP As New Bitmap(mClipRectangle.Width + mClipRectangle.X, mClipRectangle.Height + mClipRectangle.Y)
                    Dim g = Graphics.FromImage(oBMP)

                    ' Drawing in Main mode is clipped to the rounded outline of the map
                    ' background.
                    g.SetClip(mCarte.mBackGround.GetRoundedRectPath)
                    ' While a drag offset is pending and a tile layer is active, only the first
                    ' active raster is drawn, shifted by the offset. The other layers are left out
                    ' of this frame.
                    If mCarte.mOpenRaster.IsActive And (mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0) Then
                        'Dessiner uniquement le raster en cours, directement sur le double buffer
                        'Dessiner la carte suivant la méthode choisie
                        Dim [of] As Rasters.MyOpenStreetMap = mCarte.mOpenRaster.GetFirstActiveRaster()
                        [of].Draw(g, mTranslateItems.X, mTranslateItems.Y)

                    Else
                        'Dessiner la carte suivant la méthode choisie
                        If mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0 Then
                            ' The offset is applied to the whole map here and undone right after,
                            ' so DrawButtonBand below draws at its fixed place.
                            g.TranslateTransform(mTranslateItems.X, mTranslateItems.Y)
                        End If

                        mCarte.Draw(g)

                        If mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0 Then
                            g.TranslateTransform(-mTranslateItems.X, -mTranslateItems.Y)
                        End If
                    End If

                    DrawButtonBand(g)

                    e.Graphics.DrawImage(oBMP, 0, 0)
                    g.Dispose()
                    oBMP.Dispose()
                    ' In Main mode painting ends here. The frame, the temporary selection
                    ' rectangle and the second button band below are never drawn in this mode.
                    Exit Sub

                Else
                    'Dessiner la carte suivant la méthode choisie
                    mCarte.Draw(e.Graphics)

                    'Dessine la trace GPS en cours dessin à la souris
                    DrawSelectedTrace(e.Graphics)


                    'Dessine l'échelle temporaire en dessin
                    DrawSelectedEchelle(e.Graphics)
                    'Dessine la flèche nord temporaire en dessin
                    DrawSelectedFlecheNord(e.Graphics)

                    'Dessine le titre temporaire en dessin
                    DrawSelectedTitre(e.Graphics)

                    'Dessine l'encart temporaire en dessin
                    DrawSelectedEncart(e.Graphics)

                    'Dessine la boîte info GPS temporaire en dessin
                    DrawSelectedInfosGPS(e.Graphics)
                    'Dessine le graph GPS temporaire en dessin
                    DrawSelectedGraphGPS(e.Graphics)

                    'Dessine l'annotation graphique mise en souscription
                    DrawSelectedAnnotationGPS(e.Graphics)

                    'Dessine le tableau graphique mis en souscription
                    DrawSelectedTableau(e.Graphics)

                    'Dessine le rectangle temporaire de la fleche nord
                    DessinRectangleIsOn(e.Graphics)

                    'Dessine l'encart temporaire ancré
                    DrawPanDock(e.Graphics)

                    'Dessine les poignées de l'encart édité
                    DrawPoigneesEncart(e.Graphics)
                    'Dessine les poignées de l'annotation graphQUE GPS édité
                    DrawPoigneesGraphGPS(e.Graphics)
                    'Dessine les poignées de l'infosGPS
                    DrawPoigneesInfosGPS(e.Graphics)

                    'Dessine les poignées de l'échelle en cours de modif
                    DrawPoigneesECHELLE(e.Graphics)

                    'Dessine les poignées du titre en cours de modif
                    DrawPoigneesTITRE(e.Graphics)

                    'Dessiner les poignées d'extrémités du cadre de dessin
                    DrawPoigneesCADREDESSIN(e.Graphics)

                    'Dessine une petite croix à l'emplacement du clic
                    DrawPuceCARTECTRL(e.Graphics)

                    DrawDistanceLignes(e.Graphics)

                    DrawSelPoint(e.Graphics)

                End If
            Catch ex As Exception
                System.Diagnostics.Trace.TraceError(ex.ToString())
            End Try

            'Dessiner le cadre de la carte dernière ou d'ajout
            DrawCadre(e.Graphics)

            'Dessiner le rectangle de sélection temporaire
            DessinRectangleSelectionTemporaire(e.Graphics)

            DrawButtonBand(e.Graphics)

        End Sub

        Private Sub DrawSelectedTableau(ByVal g As Graphics)

            If mSelTableau IsNot Nothing Then
                mSelTableau.Draw(g)
                DrawPoigneesTABLEAU(g)
            End If
        End Sub

        Private Sub DrawPoigneesTABLEAU(ByVal g As Graphics)
            Dim r As Rectangle = mSelTableau.GetBounds
            Dim orange As Pen = New Pen(Drawing.Color.Orange, 1)
            g.DrawRectangle(orange, r)
            orange.Dispose()
            Dim tl As New Point(r.Left, r.Top)
            Dim tr As New Point(r.Left + r.Width, r.Top)
            Dim bl As New Point(r.Left, r.Top + r.Height)
            Dim br As New Point(r.Left + r.Width, r.Top + r.Height)
            ' The centre handle is the middle of the table bounds, converted to whole pixels.
            Dim c As New Point((r.Left + (r.Width) / 2), (r.Top + (r.Height) / 2))

            ' The move glyph and the five orange-red handles go on the four corners and the
            ' centre.
            DrawPanALL(g, c.X, c.Y)
            DrawCoin(g, RectFromCoin(tl, 3), Drawing.Color.OrangeRed)
            DrawCoin(g, RectFromCoin(tr, 3), Drawing.Color.OrangeRed)
            DrawCoin(g, RectFromCoin(bl, 3), Drawing.Color.OrangeRed)
            DrawCoin(g, RectFromCoin(br, 3), Drawing.Color.OrangeRed)
            DrawCoin(g, RectFromCoin(c, 3), Drawing.Color.OrangeRed)

        End Sub

        Private Sub DrawSelectedAnnotationGPS(ByVal g As Graphics)
            If onMark IsNot Nothing Then
                'Dessiner la ligne de lien avec la position initiale
                Dim pt As Point = onMark.mPositionTemporaire
                ' The link line runs from the temporary position to that position plus the
                ' relative offset.
                Dim pt2 As New Point(onMark.mPositionTemporaire.X + onMark.mPositionRelative.X, onMark.mPositionTemporaire.Y + onMark.mPositionRelative.Y)
                Dim pen As New Pen(Drawing.Color.Black, 1)
                g.DrawLine(pen, pt, pt2)
                pen.Dispose()

                ' The annotation is given the map's coordinate converters in both directions to
                ' place itself.
                onMark.Draw(g, mCarte.Projection, AddressOf mCarte.GetReelCoordonneesFromPTPBox, AddressOf mCarte.GetPTPBoxFromReelCoordonnees)

            End If
        End Sub

        Private Sub DrawPanDock(ByVal g As Graphics)

            ' The dock overlay and the update to NewAncrage only happen while floating bullets are
            ' on.
            If IsPucesFlottantes Then

                ' dessine le point d'ancrage de la puce (destinée à l'agrandissement au survol
                'Dessin du point d'accrochage de la puce
                Dim p1 As MySymbole = MySymbole.Open("AncrageBasDroite", True)
                Dim p2 As MySymbole = MySymbole.Open("AncrageBasGauche", True)
                Dim p3 As MySymbole = MySymbole.Open("AncrageHautGauche", True)
                Dim p4 As MySymbole = MySymbole.Open("AncrageHautDroite", True)

                Dim cl As RectangleF = g.VisibleClipBounds
                Dim centre As PointF = New PointF(cl.X + (cl.Width / 2), cl.Y + (cl.Height / 2))
                Dim ind As Integer = 40

                Dim w As Integer = 40
                ' dessiner les 4 puces d'arrière plan pour les deplacer
                Dim rec1 As New RectangleF(centre.X + ind, centre.Y + ind, w, w)
                Dim rec2 As New RectangleF(centre.X - ind, centre.Y + ind, w, w)
                Dim rec3 As New RectangleF(centre.X - ind, centre.Y - ind, w, w)
                Dim rec4 As New RectangleF(centre.X + ind, centre.Y - ind, w, w)
                ' les 4 ancrages de cadres
                Dim r1 As New RectangleF(cl.X + cl.Width - 100, cl.Y + cl.Height - 200, 100, 200)
                Dim r2 As New RectangleF(cl.X, cl.Y + cl.Height - 200, 100, 200)
                Dim r3 As New RectangleF(cl.X, cl.Y, 100, 200)
                Dim r4 As New RectangleF(cl.X + cl.Width - 100, cl.Y, 100, 200)

                p1.Draw(g, rec1)
                p2.Draw(g, rec2)
                p3.Draw(g, rec3)
                p4.Draw(g, rec4)


                Dim xsenst As Integer = mPointDock.X
                Dim ysenst As Integer = mPointDock.Y

                Dim back As New Selrazo.Utilities.Dessin.MyBackground("Vert30")

                ' The border is cloned before Bord is turned grey at width 5. The hit square keeps
                ' the original border while the corner panel gets the grey one.
                Dim bord As Selrazo.Utilities.Dessin.MyBord = back.Bord.Clone

                back.Bord.Color1 = Color.Gray
                back.Bord.DWidth1 = 5

                ' The cursor point is tested against the four dock squares in order, and the first
                ' hit wins. NewAncrage is set as a side effect of painting and falls back to
                ' Flottant when no square is hit.
                If rec1.Contains(xsenst, ysenst) Then
                    back.Interieur.DrawRectangle(g, r1)
                    back.Bord.DrawRectangle(g, r1)
                    bord.DrawRectangle(g, rec1)
                    NewAncrage = AncreEnum.BasDroite
                ElseIf rec2.Contains(xsenst, ysenst) Then
                    back.Interieur.DrawRectangle(g, r2)
                    back.Bord.DrawRectangle(g, r2)
                    bord.DrawRectangle(g, rec2)
                    NewAncrage = AncreEnum.BasGauche
                ElseIf rec3.Contains(xsenst, ysenst) Then
                    back.Interieur.DrawRectangle(g, r3)
                    back.Bord.DrawRectangle(g, r3)
                    bord.DrawRectangle(g, rec3)
                    NewAncrage = AncreEnum.HautGauche
                ElseIf rec4.Contains(xsenst, ysenst) Then
                    back.Interieur.DrawRectangle(g, r4)
                    back.Bord.DrawRectangle(g, r4)
                    bord.DrawRectangle(g, rec4)
                    NewAncrage = AncreEnum.HautDroite
                Else
                    NewAncrage = AncreEnum.Flottant
                End If
            End If
        End Sub

        ''' <summary>Dessine La flèche nord en cours de modif</summary>
        ''' <remarks></remarks>
        Private Sub DrawSelectedFlecheNord(ByVal g As Graphics)
            ' The north arrow is only drawn on top while it is being moved.
            If mMode = Fonctions.ModificationMode.DeplacementFlecheNord Then
                mCarte.mFlecheNord.Draw(g, mCarte)
            End If
        End Sub


        Private Sub DrawSelPoint(ByVal g As Graphics)
            'dessiner un point jaune sur la trace GPS
            Dim onPointGPS As New Selrazo.Utilities.Dessin.MyPuce
            onPointGPS.Back.Interieur.Col1 = Color.Red
            onPointGPS.Back.Interieur.IsDegrade = True
            onPointGPS.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Radial
            onPointGPS.Back.Interieur.IsBack = True
            onPointGPS.Back.Bord.Color1 = Color.Orange
            onPointGPS.Back.Bord.IsBord = True

            ' A point at exactly (0,0) counts as empty, so no marker is drawn for it.
            If Not mSelPoint.IsEmpty Then
                Dim ptG As PointF = mCarte.GetPTPBoxFromReelCoordonnees(New Selrazo.Parseur.GeoProjections.MyTriPoint(mSelPoint))

                ' An 8 px disc is centred on the projected point.
                Dim rec As New Rectangle(ptG.X - 4, ptG.Y - 4, 8, 8)
                ' The fill colour set above is replaced here before the disc is drawn.
                onPointGPS.Back.Interieur.Col1 = Color.LightGoldenrodYellow
                onPointGPS.Back.Interieur.DrawDisque(g, rec)

                onPointGPS.Back.Bord.DrawDisque(g, rec)

            End If

        End Sub

        Private Sub DrawDistanceLignes(ByVal g As Graphics)
            ' Drawing needs one of these three modes and at least one point. A single point gets a
            ' marker but no line.
            If (mMode = Fonctions.ModificationMode.DistanceLignes Or mMode = Fonctions.ModificationMode.Zoom Or mMode = Fonctions.ModificationMode.Main) AndAlso mDistancePts IsNot Nothing AndAlso mDistancePts.Count > 0 Then
                ' Starting at 1 joins each point to the one before it.
                For i As Integer = 1 To mDistancePts.Count - 1

                    Dim pt1 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts(i - 1))
                    Dim pt2 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts(i))

                    Dim pen As New Pen(Drawing.Color.Black, 1)
                    g.DrawLine(pen, pt1, pt2)
                    pen.Dispose()
                Next

                For i As Integer = 0 To mDistancePts.Count - 1

                    Dim pt1 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts(i))
                    Dim rec As New Rectangle(pt1.X - 2, pt1.Y - 2, 4, 4)
                    ' dessiner des marqueurs sur les points des lignes
                    g.FillEllipse(Brushes.Red, rec)

                Next

            End If
        End Sub

        ''' <summary>Dessine les poignées et l'échelle temporaire pendant sa modification</summary>
        ''' <remarks></remarks>
        Private Sub DrawSelectedEchelle(ByVal g As Graphics)
            ' The scale is drawn on top only while it is being selected or edited.
            If mMode = Fonctions.ModificationMode.SelectionEchelle Or mMode = Fonctions.ModificationMode.ModifieEchelle Then
                mCarte.mEchelle.Draw(g)
            End If
        End Sub

        Private Sub DrawSelectedTrace(ByVal g As Graphics)
            If mSelectedTrace IsNot Nothing Then

                ' The trace style and schema flag are swapped to the hover border for this draw
                ' only, then restored below. The stored trace is left as it was.
                Dim oldcol As String = mSelectedTrace.mTrait
                Dim old As Boolean = mSelectedTrace.mIsSchema
                mSelectedTrace.mIsSchema = False
                mSelectedTrace.mTrait = Déclarations.CONFIG.CARTE.SurvolBord
                ' The graphics state is saved before the map transform is set and restored after.
                ' Later overlays are drawn in control coordinates.
                Dim oState As Drawing2D.GraphicsState = g.Save()
                g.Transform = mCarte.GetTransformMatrix()
                mSelectedTrace.Draw(g)
                g.Restore(oState)
                mSelectedTrace.mTrait = oldcol
                mSelectedTrace.mIsSchema = old


            End If
        End Sub

        ''' <summary>Dessine les poignées et le titre temporaire pendant sa modification</summary>
        ''' <remarks></remarks>
        Private Sub DrawSelectedTitre(ByVal g As Graphics)
            If onTitre IsNot Nothing Then
                onTitre.Draw(g)
            End If
        End Sub

        ''' <summary>Dessine la carte temporaire pendant sa modification</summary>
        ''' <remarks></remarks>
        Private Sub DrawSelectedEncart(ByVal g As Graphics)
            ' The highlight outline is drawn only in the inset selection and edit modes, and only
            ' with a selected inset.
            If mMode = Fonctions.ModificationMode.ModifieEncart Or mMode = Fonctions.ModificationMode.SelectionEncart Then
                If mSelEncart IsNot Nothing Then

                    ' Both backgrounds are cloned before being swapped for the highlight styles at
                    ' 50% opacity. They are put back after DrawContour, so the selection look is
                    ' never kept.
                    Dim oldBackEncart As Selrazo.Utilities.Dessin.MyBackground = mSelEncart.BackEncart.Clone
                    Dim oldBackOrigine As Selrazo.Utilities.Dessin.MyBackground = mSelEncart.BackOrigine.Clone
                    mSelEncart.BackEncart = New Selrazo.Utilities.Dessin.MyBackground("BouleOrange")
                    mSelEncart.BackEncart.Interieur.Opacite = 50
                    mSelEncart.BackOrigine = New Selrazo.Utilities.Dessin.MyBackground("BouleVerte")
                    mSelEncart.BackOrigine.Interieur.Opacite = 50
                    mSelEncart.DrawContour(g)
                    mSelEncart.BackEncart = oldBackEncart
                    mSelEncart.BackOrigine = oldBackOrigine
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
