' Window-level map operations for a user control that owns one map object, mCarte, and paints it
' through P. The operations import object groups from a text table, reset the map, load background
' rasters, plain images, raster folders, OpenStreetMap tiles and DEM files, and apply
' translations, rotations, scale changes, projections, graticules, globe and north-arrow settings.
' Most operations reject a missing map with a warning. They then change mCarte, redraw the
' affected layers, rebuild the final composite with RedrawBMPFinal and invalidate P. Loading a new
' background goes through ReinitialisationCarte, which may ask the user to confirm discarding the
' current map, and then through AjusteCarteTailleCadre, which fits the map into the configured
' frame.
Imports SELRAZO.Carte.Couches.Grille
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Automate
Imports SELRAZO.Carte.Formes.Automate.FastScript
Imports SELRAZO.Carte.Formes.Transformations
Imports SELRAZO.Carte.Formes.Transformations.Geo
Imports SELRAZO.Carte.ImportExport.ePub

Imports SELRAZO.Carte.Formes.Dessin
Imports SELRAZO.Carte.Formes.Dessin.Symboles

Imports SELRAZO.Tools
Imports SELRAZO.Config
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Parseur.GeoProjections

Imports System.Drawing
Imports System.IO
Imports System.Xml.Serialization
Imports System.Windows.Forms.BorderStyle
Imports System.Windows.Forms.DockStyle

Imports SELRAZO.Data
Imports SELRAZO.Utilities

Partial Public Class CartesControl
    Inherits UserControl
    Implements Carte.Base.Divers.ICarteControl


#Region "Attributs"

#End Region

#Region "Touches Controles"

    Public Sub OuvreGroupeMMT(ByVal Path As String)

        'Cette procedure permet l'importation de groupes depuis un fichier texte (lignes = ID + Groupe dans deux
        'colonnes différentes). Le fichier texte doit être un fichier du type MMT ou TAB avec deux colonnes
        'Séparatrices: comma, tabulation, point virgule ou espace

        Dim Groupe As String, iGroupe As Short
        ' Column indices come back 1-based from IndiceVar, so each is reduced by one when indexing
        ' the split row. For example, an ID in the first column is read from Ligne(0).
        Dim ID As String, iID As Short
        Dim Ligne() As String

        Dim oCarte As MyCarte


        ' Groups are attached to existing map objects, so there is nothing to import into before a
        ' map exists.
        If Me.mCarte Is Nothing Then
            MsgBox(Fonctions.Lang.GetString("CarteControl.Message41") & vbCrLf & _
               Fonctions.Lang.GetString("CarteControl.Message44"), MsgBoxStyle.Exclamation, _
               Fonctions.Lang.GetString("CarteControl.Message10"))
            Exit Sub
        End If

        Dim InfoGroupes As New MyTable

        InfoGroupes.Fichier = Path

        ' When Groupe is non-empty after this call, the import stops with a warning before any row
        ' is read.
        InfoGroupes.IsVarInTab("ID GROUPE", Groupe)

        If Groupe <> "" Then
            MsgBox(Fonctions.Lang.GetString("CarteControl.Message45") & vbCrLf & _
               Fonctions.Lang.GetString("CarteControl.Message33"), MsgBoxStyle.Exclamation, _
               Fonctions.Lang.GetString("CarteControl.Message34"))
            Exit Sub
        End If

        iID = InfoGroupes.IndiceVar("ID")

        iGroupe = InfoGroupes.IndiceVar("GROUPE")

        Try
        ' Rows are numbered from 1 to N. Rows whose ID matches no map object are skipped silently.
        For i = 1 To InfoGroupes.N
            Ligne = InfoGroupes.RecupLigneTexte(i)

            ID = Ligne(iID - 1)

            Groupe = Ligne(iGroupe - 1)

            If mCarte.IDExiste(ID) Then

                oCarte = mCarte(ID)

                ' Backticks become apostrophes before the duplicate check, so "a`b" and "a'b"
                ' count as the same group and are stored once.
                If oCarte.mGroupes.Contains(Groupe.Replace("`", "'")) = False Then
                    oCarte.mGroupes.Add(Groupe.Replace("`", "'"))
                End If

            End If
        Next i
        Finally
            ' The table is closed in Finally, so a row with too few columns still releases the
            ' file after the index error.
            InfoGroupes.CloseTable()
        End Try
    End Sub

#End Region

#Region "Appli"


    ''' <summary>
    ''' Replaces the current map with an empty one. With msg True, the user can cancel, and the
    ''' result is then False with the old map untouched. With msg False, there is no prompt and the
    ''' result is always True.
    ''' </summary>
    Public Function ReinitialisationCarte(ByVal msg As Boolean) As Boolean

        If mCarte IsNot Nothing Then
            If msg Then
                If MsgBox(Fonctions.Lang.GetString("CarteControl.Message48"), MsgBoxStyle.OkCancel, _
                    Fonctions.Lang.GetString("CarteControl.Message10")) = MsgBoxResult.Cancel Then
                    Return False
                End If
            End If

            ' The old map is disposed before the reference is overwritten, so its resources are
            ' released rather than left to the new instance.
            mCarte.Dispose()

        End If
        mCarte = New Base.MyCartes()

        ' The new map must be configured and bound to this control before any caller loads layers
        ' into it.
        SetFonctionnement()

        mCarte.SetPictureBox(Me)

        mDC.Close()

        Return True
    End Function

    ''' <summary>
    ''' Resizes the control to the configured frame, then scales and shifts the map so it fits
    ''' inside the configured map area, all without redrawing.
    ''' </summary>
    Friend Sub AjusteCarteTailleCadre()


        mCarte.ReplaceALOrigineSansRedraw()

        Me.Width = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreWidth
        Me.Height = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreHeight
        mCarte.CadreDessin = New Rectangle(0, 0, Width, Height)

        mCarte.SetSize(Width, Height)

        ' Each ratio measures how far the map extent overflows the target area along one axis.
        Dim RapportX As Double = mCarte.Bounds.Width / Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteWidth
        Dim RapportY As Double = mCarte.Bounds.Height / Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteHeight

        Dim Rapport As Double

        ' Dividing by the larger ratio makes the tighter axis fit exactly. For example, bounds of
        ' 2000x1000 in a 1000x800 area give RX=2 and RY=1.25, so Rapport is 0.5.
        If RapportX > 1 Or RapportY > 1 Then
            Rapport = 1 / Math.Max(RapportX, RapportY)
        Else
            Rapport = 1 / Math.Max(RapportX, RapportY)
        End If

        mCarte.ChangeRapportSansRedraw(Rapport, False, False)

        ' The first translation moves the map to the configured top-left corner of the map area.
        mCarte.TranslateSansRedraw(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteLeft, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteTop)

        ' The second translation centres the scaled extent in the spare space. Continuing the
        ' example, a 1000x500 result in a 1000x800 area shifts by 0 horizontally and 150
        ' vertically.
        mCarte.TranslateSansRedraw((Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteWidth - mCarte.Bounds.Width) / 2, (Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteHeight - mCarte.Bounds.Height) / 2)

    End Sub

    Public Sub OuvreRepertoireRasterVierge()

        Dim f As New FolderBrowserDialog()


        ' The dialog starts at the last folder used. That folder is updated and the configuration
        ' saved only when the user confirms.
        f.SelectedPath = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited

        If f.ShowDialog() = DialogResult.OK Then

            OuvreRepertoireRasterVierge(f.SelectedPath)

            Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = f.SelectedPath

            ClasseCONFIG.Save()
        End If

    End Sub

    ''' <summary>
    ''' A path that is not an existing directory is ignored. Otherwise the map is reset, with a
    ''' confirmation prompt that can abort the load.
    ''' </summary>
    Public Sub OuvreRepertoireRasterVierge(ByVal Path As String)

        Dim d As DirectoryInfo
        Dim [oR] As DictionaryEntry

        If Directory.Exists(Path) Then

            If ReinitialisationCarte(True) = False Then
                Exit Sub
            End If

            d = New DirectoryInfo(Path)

            mCarte.mRasters.IsDrawOnlyIntersect = False


            ' All rasters in the folder are opened into the map's raster collection, and the map
            ' extent is then taken from their combined bounds.
            mCarte.mRasters.Open(Path, mCarte, True, "")

            mCarte.OrigineBounds = mCarte.mRasters.GetBounds()


            mCarte.Bounds = mCarte.OrigineBounds


            ' Fitting must happen before the layer bitmaps are drawn, because the drawing uses the
            ' final control size.
            AjusteCarteTailleCadre()

            mCarte.ReDrawSansBMPFinal(Me.Width, Me.Height)

            Dim i As Integer = 1
            ' Each raster group's bitmap key ("RASTERS " plus the upper-cased group key) is moved
            ' to the 1-based position of that group in the collection. For example, groups A and B
            ' take positions 1 and 2. Keys absent from ListeBMP are left alone.
            For Each [oR] In mCarte.mRasters
                If mCarte.ListeBMP.Contains(("RASTERS").ToUpper & " " & CStr([oR].Key).ToUpper) Then mCarte.ListeBMP.InsertOrder(i, ("RASTERS").ToUpper & " " & CStr([oR].Key).ToUpper)
                i += 1
            Next

            ' The composite is rebuilt only after the layer order is set, so the rasters stack in
            ' the order just applied.
            mCarte.RedrawBMPFinal()

            P.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Opens a file as a new background after resetting the map. Georeferenced rasters are loaded
    ''' directly. Other images are loaded as plain pictures and may be georeferenced into a raster.
    ''' </summary>
    Public Sub OuvreImageFond(ByVal Path As String)

        If File.Exists(Path) Then

            If ReinitialisationCarte(True) = False Then
                Exit Sub
            End If

            If mCarte.mRasters.HasRaster(Path) = True Then

                mCarte.mRasters.IsDrawOnlyIntersect = False

                Dim RasterPath As String = mCarte.mRasters.GetRasterFile(Path)

                If File.Exists(RasterPath) Then

                    ' A one-raster group keyed by the upper-cased file name becomes the map's
                    ' background.
                    Dim mRasters As New MyRasters
                    mRasters.oC = mCarte
                    Dim mR As New MyRaster(RasterPath, mCarte, mRasters)

                    mCarte.OrigineBounds = mR.ImageProjectedBounds


                    ' RX and RY compare the projected extent with the control size. The axis with
                    ' the smaller ratio is shrunk so that Bounds keeps the image's aspect. For
                    ' example, a 4000x2000 extent in an 800x800 control gives RX=5 and RY=2.5, so
                    ' Bounds becomes 800x400.
                    Dim RX As Double = mR.ImageProjectedBounds.Width / Me.Width
                    Dim RY As Double = mR.ImageProjectedBounds.Height / Me.Height

                    Dim R As Double
                    If RX > RY Then
                        R = RY / RX
                        mCarte.Bounds = New MyRectangleF(0, 0, Me.Width, Me.Height * R)
                    Else
                        R = RX / RY
                        mCarte.Bounds = New MyRectangleF(0, 0, Me.Width * R, Me.Height)
                    End If

                    mRasters.Add(mR)

                    mCarte.mRasters.Add(mR.ImageFile.Name.ToUpper, mRasters)

                    AjusteCarteTailleCadre()


                    mCarte.ReDrawSansBMPFinal(Me.Width, Me.Height)

                    If mCarte.ListeBMP.Contains(("RASTERS").ToUpper & " " & mR.ImageFile.Name.ToUpper) Then mCarte.ListeBMP.InsertOrder(1, ("RASTERS").ToUpper & " " & mR.ImageFile.Name.ToUpper)


                    mCarte.RedrawBMPFinal()

                    P.Invalidate()

                End If

            Else

                ' Plain-image branch: the control takes the image's pixel size, and the map extent
                ' equals that size.
                Dim f As New FileInfo(Path)

                Dim I As New Couches.Images.MyImage

                I.ConserveProportion = True

                mCarte.mImages.Add(I)
                I.OpenImage(Path, True)

                Me.Width = I.Width
                Me.Height = I.Height

                mCarte.OrigineBounds = New MyRectangleF(0, 0, Me.Width, Me.Height)

                mCarte.Bounds = mCarte.OrigineBounds

                If MsgBox(Fonctions.Lang.GetString("CarteControl.Message49") & vbCrLf & _
                      Fonctions.Lang.GetString("CarteControl.Message50"), MsgBoxStyle.OkCancel, _
                      Fonctions.Lang.GetString("CarteControl.Message10")) = MsgBoxResult.Ok Then

                    ' Georeferencing returns the path of a produced file. The image layer is
                    ' swapped for a raster group only when that file exists.
                    Dim fichierOut As String = I.Georeferencer(mCarte)

                    If File.Exists(fichierOut) Then
                        Dim mRasters As New MyRasters
                        mCarte.mImages.Remove(I.Calque)
                        ' This branch runs on a freshly reset map, so "RASTERS1" is added without
                        ' checking for an existing key.
                        mCarte.mRasters.Add("RASTERS1", mRasters)
                        mCarte.mRasters.Item("RASTERS1").Add(fichierOut)
                        InitialiseProgressBar(2)
                        onDemarreProgress()
                        mCarte.RedrawRasters()
                        If mCarte.ListeBMP.Contains(("RASTERS").ToUpper & " " & "RASTERS1") Then mCarte.ListeBMP.InsertOrder(1, ("RASTERS").ToUpper & " " & "RASTERS1")
                        mCarte.RedrawBMPFinal()

                        onFinProgress()
                    End If
                End If

                ' Images still in the collection are redrawn, for example when the user declined
                ' georeferencing or no output file was produced.
                If mCarte.mImages.Count > 0 Then
                    InitialiseProgressBar(2)
                    onDemarreProgress()
                    mCarte.RedrawImage()
                    mCarte.RedrawBMPFinal()
                    onFinProgress()

                    P.Invalidate()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds a background layer to the current map without resetting it or changing its extent. With
    ''' no map yet, it falls back to OuvreImageFond.
    ''' </summary>
    Public Sub AjouteImageFond(ByVal Path As String)

        If mCarte Is Nothing Then
            OuvreImageFond(Path)
            Exit Sub
        End If

        If File.Exists(Path) Then

            If mCarte.mRasters.HasRaster(Path) = True Then

                mCarte.mRasters.IsDrawOnlyIntersect = False

                Dim RasterPath As String = mCarte.mRasters.GetRasterFile(Path)

                If File.Exists(RasterPath) Then

                    Dim mRasters As New MyRasters
                    mRasters.oC = mCarte
                    Dim mR As New MyRaster(RasterPath, mCarte, mRasters)

                    mRasters.Add(mR)

                    ' The group key comes from GetFreeGroupe instead of the bare file name used by
                    ' OuvreImageFond, since the current map may already hold groups.
                    Dim grp As String = mCarte.mRasters.GetFreeGroupe(mR.ImageFile.Name.ToUpper)


                    mCarte.mRasters.Add(grp, mRasters)


                    ' Only the new group is redrawn. The other layers keep their existing bitmaps,
                    ' and the composite is then rebuilt.
                    mCarte.mRasters(grp).Redraw(grp)

                    If mCarte.ListeBMP.Contains(("RASTERS").ToUpper & " " & grp) Then mCarte.ListeBMP.InsertOrder(1, ("RASTERS").ToUpper & " " & grp)


                    mCarte.RedrawBMPFinal()

                    P.Invalidate()

                End If

            Else

                Dim f As New FileInfo(Path)

                Dim I As New Couches.Images.MyImage

                I.ConserveProportion = True

                mCarte.mImages.Add(I)
                I.OpenImage(Path, True)

                ' The control is resized to the image here, although the map extent is left as it
                ' was.
                Me.Width = I.Width
                Me.Height = I.Height

                If MsgBox(Fonctions.Lang.GetString("CarteControl.Message49") & vbCrLf & _
                      Fonctions.Lang.GetString("CarteControl.Message50"), MsgBoxStyle.OkCancel, _
                      Fonctions.Lang.GetString("CarteControl.Message10")) = MsgBoxResult.Ok Then

                    Dim fichierOut As String = I.Georeferencer(mCarte)

                    If File.Exists(fichierOut) Then

                        mCarte.mImages.Remove(I.Calque)

                        ' Georeferenced images share one group: "RASTERS1" is created on first use
                        ' and reused afterwards.
                        If Not mCarte.mRasters.CleExiste("RASTERS1") Then
                            Dim mRasters As New MyRasters
                            mCarte.mRasters.Add("RASTERS1", mRasters)
                        End If

                        mCarte.mRasters.Item("RASTERS1").Add(fichierOut)

                        InitialiseProgressBar(2)
                        onDemarreProgress()

                        mCarte.mRasters.Item("RASTERS1").Redraw("RASTERS1")

                        If mCarte.ListeBMP.Contains(("RASTERS").ToUpper & " " & "RASTERS1") Then
                            mCarte.ListeBMP.InsertOrder(1, ("RASTERS").ToUpper & " " & "RASTERS1")
                        End If


                        mCarte.RedrawBMPFinal()

                        onFinProgress()
                    End If
                End If

                If mCarte.mImages.Count > 0 Then
                    InitialiseProgressBar(2)
                    onDemarreProgress()
                    mCarte.RedrawImage()
                    mCarte.RedrawBMPFinal()
                    onFinProgress()

                    P.Invalidate()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads a MIR raster as a named layer. A missing map is created without a prompt. A missing or
    ''' non-MIR file is ignored.
    ''' </summary>
    Public Sub OuvreRasterMIR(ByVal Path As String, ByVal NomCouche As String, ByVal Redessine As Boolean)


        If mCarte Is Nothing Then
            ReinitialisationCarte(False)
        End If

        If Not File.Exists(Path) Then
            Exit Sub
        End If

        Dim fichier As New FileInfo(Path)

        If MyGroupesRasters.IsMIRRasterFile(fichier) Then

            mCarte.mRasters.IsDrawOnlyIntersect = False

            Dim rs As New MyRasters()
            rs.SetParentCarte(mCarte)
            Dim r As New MyRaster(Path, mCarte, rs)
            rs.Add(r)

            ' Only the first raster on a map sets its extent. Later rasters are added inside the
            ' existing extent, using the same aspect-preserving fit as OuvreImageFond.
            If mCarte.OrigineBounds Is Nothing Then
                mCarte.OrigineBounds = r.ImageProjectedBounds


                Dim Ratio As Double

                Dim RX As Double = r.ImageProjectedBounds.Width / Me.Width
                Dim RY As Double = r.ImageProjectedBounds.Height / Me.Height


                If RX > RY Then
                    Ratio = RY / RX
                    mCarte.Bounds = New MyRectangleF(0, 0, Me.Width, Me.Height * Ratio)
                Else
                    Ratio = RX / RY
                    mCarte.Bounds = New MyRectangleF(0, 0, Me.Width * Ratio, Me.Height)
                End If

            End If


            ' An empty layer name falls back to the file name. The key is always stored
            ' upper-cased.
            If NomCouche = "" Then NomCouche = fichier.Name

            mCarte.mRasters.Add(NomCouche.ToUpper, rs)
            mCarte.mRasters(NomCouche.ToUpper).Redraw(NomCouche.ToUpper)


            If mCarte.ListeBMP.Contains(("RASTERS").ToUpper & " " & NomCouche.ToUpper) Then mCarte.ListeBMP.InsertOrder(1, ("RASTERS").ToUpper & " " & NomCouche.ToUpper)


            ' The zoom control is refreshed for every loaded layer. The final composite and
            ' repaint depend on Redessine, so callers loading several layers can composite once at
            ' the end.
            SetZoomPotarValue()

            If Redessine Then
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            End If
        End If
    End Sub

    Public Sub OuvreOpenStreetMap()
        Dim op As New Formes.Dessin.Rasters.MyOpenStreetMapInit()

        If op.ShowDialog() = DialogResult.OK Then
            ' The tile type text is matched to the enum name case-insensitively. Enum.Parse throws
            ' when the text matches no member.
            Dim tileType As MyOpenStreetMap.TileTypeEnum = [Enum].Parse(GetType(MyOpenStreetMap.TileTypeEnum), op.TileType.Text, True)
            OuvreOpenStreetMap(op.Lon1.Value, op.Lat1.Value, op.Lon2.Value, op.Lat2.Value, tileType, True)
        End If
    End Sub

    ''' <summary>
    ''' Expects mCarte to be set. ActiveUnique returns the OpenStreetMap layer of the requested tile
    ''' type.
    ''' </summary>
    Public Sub OuvreOpenStreetMap(ByVal T As MyOpenStreetMap.TileTypeEnum, ByVal Redessine As Boolean) Implements ICarteControl.OuvreOpenStreetMap
        Dim op As MyOpenStreetMap = mCarte.mOpenRaster.ActiveUnique(T)
        op.SetParentCarte(mCarte)
        ' The zoom levels are computed for a rectangle centred on the origin and the size of the
        ' view divided by ZoomFactor. For example, a view of 800x600 at ZoomFactor 2 gives
        ' (-200,-150,400,300).
        SetZoomPotarValue(op.GetListeZoomLevel(New Rectangle(CInt(-mCarte.mWidth / mCarte.ZoomFactor / 2), CInt(-mCarte.mHeight / mCarte.ZoomFactor / 2), CInt(mCarte.mWidth / mCarte.ZoomFactor), CInt(mCarte.mHeight / mCarte.ZoomFactor))))
        If Redessine Then
            op.Redraw()
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub

    Public Sub OuvreDEM()
        If mCarte Is Nothing Then Exit Sub

        Dim d As New Windows.Forms.Librairies.OpenFile()
        ' The dialog starts at the last folder used. Unlike the folder dialog, this path does not
        ' update it.
        d.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        d.Filter = "Fichier DEM (*.dem)|*.dem"

        If d.ShowDialog() = DialogResult.OK Then
            mCarte.OuvreDEMFile(d.FileName, True)
        End If
    End Sub

#End Region


#Region "Coordonnées"


    ''' <summary>
    ''' Opens the modeless GPS window for a map with a projection. If none is set, the user may
    ''' attach one, and the projection is checked again because that dialog can be closed without
    ''' choosing.
    ''' </summary>
    Public Sub GPS()

        If IsExpire(False) Then Exit Sub

        If mCarte Is Nothing Then Exit Sub

        If mCarte.mProjection Is Nothing Then
            If MsgBox("Vous devez d'abord associer une projection à la carte." & vbCrLf & _
         "Voulez-vous associer une projection maintenant ?", MsgBoxStyle.OkCancel, _
         "Avertissement") = MsgBoxResult.Ok Then
                Projection()
            End If
        End If

        If mCarte.mProjection Is Nothing Then Exit Sub

        Dim f As New Formes.Transformations.MyGPS(Me.AppliForm, Me)
        f.Show()

    End Sub

    ''' <summary>
    ''' Same preconditions as GPS, but the import window is modal.
    ''' </summary>
    Public Sub ImportGPS()
        If IsExpire(False) Then Exit Sub

        If mCarte Is Nothing Then Exit Sub

        If mCarte.mProjection Is Nothing Then
            If MsgBox("Vous devez d'abord associer une projection à la carte." & vbCrLf & _
         "Voulez-vous associer une projection maintenant ?", MsgBoxStyle.OkCancel, _
         "Avertissement") = MsgBoxResult.Ok Then
                Projection()
            End If
        End If

        If mCarte.mProjection Is Nothing Then Exit Sub

        Dim f As New Formes.Transformations.MyImportGPS(Me)
        f.ShowDialog()
    End Sub

#End Region

#Region "Transformations"

    ''' <summary>
    ''' Moves the background and saves it under an MSH prefix before reopening it. The prefix is
    ''' chosen before the translation dialog, so cancelling that dialog leaves the map unchanged.
    ''' </summary>
    Public Sub Translate()

        If mCarte Is Nothing Then

            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", _
                   MsgBoxStyle.Exclamation, "Avertissement")

            Exit Sub

        End If

        Dim PrefixMSH As String

        If mCarte.TaSELRAZO IsNot Nothing Then

            If MsgBox("Voulez-vous enregistrer le fond de carte sous un nouveau nom ?" & vbCrLf & vbCrLf & _
          "Ne pas sauvegarder sous un autre nom engendre la perte du fond de carte d'origine." _
              , MsgBoxStyle.YesNo, "Sauvegarde") = MsgBoxResult.Yes Then
                PrefixMSH = GetPrefixMSH()
            Else
                ' Keeping the current name reuses the loaded file path without its extension. For
                ' example, "fond.msh" gives "fond", and the saved background overwrites the loaded
                ' one.
                PrefixMSH = mCarte.TaSELRAZO.Fichier.Substring(0, mCarte.TaSELRAZO.Fichier.LastIndexOf("."))
            End If
        Else
            PrefixMSH = GetPrefixMSH()
        End If

        ' An empty prefix cancels the operation. This is what happens when GetPrefixMSH returns
        ' nothing.
        If PrefixMSH = vbNullString Then
            MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Sauvegarde")
            Exit Sub
        End If


        Dim f As New Formes.Transformations.Translation()


        If f.ShowDialog() = DialogResult.OK Then

            mCarte.TranslateFondDeCarte(f.CoordX, f.CoordY, PrefixMSH)

            EnregistrerMSHSous(PrefixMSH)

            ' The saved background is reopened only if the files under the prefix exist.
            If FondCarteExist(PrefixMSH) Then OuvreMSH(PrefixMSH & ".msh", "", True)

        End If

        f.Close()

    End Sub

    Public Sub Rotate()

        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", _
                  MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If

        Dim f As New Formes.Transformations.Rotation
        If f.ShowDialog() = DialogResult.OK Then

        ' The rotation name is parsed case-sensitively from the dialog text. Enum.Parse throws
        ' when the text matches no member.
        mCarte.RotateSansRedraw([Enum].Parse(GetType(TypeRotation), f.Rot.Text))

        mCarte.ReDraw(Me.Width, Me.Height)

        P.Invalidate()

        End If

        f.Close()

    End Sub

    Public Sub ChangeRapportObjets()

        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", _
                  MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If

        Dim f As New Formes.Transformations.Rapport(mCarte)
        If f.ShowDialog() = DialogResult.OK Then

            ' The conversion follows the current culture. The replacement turns a typed point
            ' into the culture's decimal separator, so "1.5" is read as 1.5.
            ' Text that is not a number throws an InvalidCastException.
            Dim R As String = f.Rapp.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            Dim Rapport As Single

            Rapport = CType(R, Single)

            ' Only the objects are rescaled. The control keeps its size, and the whole map is
            ' redrawn at that size.
            mCarte.ChangeRapportObjects(Rapport)

            mCarte.ReDraw(Me.Width, Me.Height)

            P.Invalidate()

        End If

        f.Close()

    End Sub

    Public Sub ChangeRapport()

        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", _
                  MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If

        Dim f As New Formes.Transformations.Rapport(mCarte)

        If f.ShowDialog() = DialogResult.OK Then

            Dim R As String = f.Rapp.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            Dim Rapport As Single

            Rapport = CType(R, Single)

            ' The control is scaled by the same factor before the map is rescaled, so the redraw
            ' uses the new size. For example, 800x600 at 1.5 becomes 1200x900.
            Width = Width * Rapport
            Height = Height * Rapport

            mCarte.ChangeRapportSansRedraw(Rapport, True, True)

            mCarte.ReDraw(Me.Width, Me.Height)

            P.Invalidate()

        End If

        f.Close()

    End Sub

    Public Sub AjusterRapport()

        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", _
                  MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If

        ' A map with objects delegates to its own adjustment. An empty map is only redrawn and
        ' repainted.
        If mCarte.Count > 0 Then
            mCarte.AjusterRapport()
        Else
            mCarte.ReDraw(Me.Width, Me.Height)
            P.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Expects mCarte to be set, because this method has no guard.
    ''' </summary>
    Public Sub ChangeClockWise()
        mCarte.ChangeClockWise()
    End Sub

    ''' <summary>
    ''' Opens the modal projection chooser. GPS and ImportGPS call this method when the map has no
    ''' projection.
    ''' </summary>
    Public Sub Projection() Implements ICarteControl.Projection

        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", _
                  MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If

        Dim f As New Formes.Transformations.ChoixProjection(Me)
        f.ShowDialog()

    End Sub

    Public Sub CreerProjection()

        Dim f As New Formes.Transformations.Geo.Projection()


        ' Custom projections, datums, ellipsoids and countries are persisted only when their
        ' dialog is confirmed with OK.
        If f.ShowDialog() = DialogResult.OK Then
            Parseur.GeoProjections.Declarations.SaveCustomProjections()
        End If


    End Sub

    Public Sub CreerDatum()

        Dim f As New Formes.Transformations.Geo.Datum()


        If f.ShowDialog() = DialogResult.OK Then
            Parseur.GeoProjections.Declarations.SaveCustomDatums()
        End If


    End Sub

    Public Sub CreerEllipse()

        Dim f As New Formes.Transformations.Geo.Ellipse()


        If f.ShowDialog() = DialogResult.OK Then
            Parseur.GeoProjections.Declarations.SaveCustomEllipses()
        End If


    End Sub

    Public Sub CreerPays()

        Dim f As New Formes.Transformations.Geo.Pays()


        If f.ShowDialog() = DialogResult.OK Then
            Parseur.GeoProjections.Declarations.SaveCustomPays()
        End If

    End Sub

    Public Sub ChoixDimensions()

        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", _
                  MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If

        Dim f As New Formes.Transformations.ChoixBounds(Me)
        f.ShowDialog()
        f.Close()

    End Sub

    Public Sub DefinirCoordonnees()

        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de définir des coordonnées.", _
                  MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If

        ' The coordinate window is modeless and owned by the application form, so it stays open
        ' while the map is used.
        Dim f As New Formes.Transformations.DessinCoordonnees(Me.AppliForm, Me)
        f.Show()

    End Sub

    Public Sub SetMeridiens()
        If mCarte Is Nothing Then Exit Sub
        ' Redrawing happens only when the settings call returns True. Both meridians and parallels
        ' are redrawn in either case before the composite is rebuilt.
        If mCarte.mMeridiens.SetMeridiens(mCarte) Then
            mCarte.RedrawMeridiens()
            mCarte.RedrawParalleles()
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub

    Public Sub SetParalleles()
        If mCarte Is Nothing Then Exit Sub
        If mCarte.mParalleles.SetParalleles(mCarte) Then
            mCarte.RedrawMeridiens()
            mCarte.RedrawParalleles()
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub


    Public Sub SetGlobe()
        If mCarte Is Nothing Then Exit Sub
        ' The globe layer is redrawn and composited only when its settings call returns True.
        If mCarte.mGlobe.SetGlobe(mCarte) Then
            mCarte.RedrawGlobe()
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub

    Public Function GestionFlecheNord()
        If mCarte Is Nothing Then Exit Function
        ' The anchor is read before editing. If it changes from a docked position, the old dock
        ' block is redrawn so the arrow is removed from its former place. A floating arrow needs
        ' no block redraw.
        Dim ancre As AncreEnum = mCarte.mFlecheNord.Ancre
        If mCarte.mFlecheNord.SetProprietes(mCarte) Then
            If ancre <> mCarte.mFlecheNord.Ancre And ancre <> AncreEnum.Flottant Then mCarte.mDockManager.RedrawByBlock(ancre)
            mCarte.mDockManager.Redraw(mCarte, mCarte.mFlecheNord)
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Function

#End Region


    ''' <summary>
    ''' Opens the modal automation dialog on an existing template map.
    ''' </summary>
    Public Function Automatisation()

        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir ou créer une carte modèle avec une variable de classe permettant de créer les sous-cartes" _
                   & " avant de lancer l'automatisation", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Function

        End If

        Dim f As New Formes.Automate2(Me)
        ' The handlers are attached before ShowDialog, so the Compile and CopieFicSansDecomp
        ' events raised while the dialog is open reach onCompile and onCopieFicSansDecomp.
        AddHandler f.Compile, AddressOf onCompile
        AddHandler f.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp

        f.ShowDialog()

    End Function


End Class
