' Menu actions of the map control. They open backgrounds: catalogued rasters, plain images that
' may be georeferenced, MIR rasters and web tiles. They also translate, rotate and scale the map,
' define projections and geodetic data, and edit decorations such as the graticule, globe, north
' arrow, scale bar, titles, legends, borders and fills. Many methods follow one pattern: warn with
' Carte.1 when mCarte is Nothing, show a form, and on OK change the map, redraw the affected
' layer, rebuild the composite with RedrawBMPFinal and invalidate P. Draw order lives in ListeBMP
' and BmpListe, where raster layers are keyed "RASTERS " plus a group name. The map's extent is
' held as OrigineBounds (projected) and Bounds (a pixel box fitted to the control).
Option Explicit On

Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Couches.Rasters.MyOpenStreetMap
Imports Selrazo.Carte.Couches.Rasters

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

    ''' <summary>
    ''' Replaces the current map with a background file. A file the raster catalogue knows
    ''' (HasRaster) opens as a one-raster group, and its projected extent becomes the map's origin.
    ''' Any other file opens as an image that sets the control's size, and the user may then turn it
    ''' into the raster group "RASTERS1" by georeferencing it.
    ''' </summary>
    Public Sub OuvreImageFond(ByVal Path As String)

        If IO.File.Exists(Path) Then
            ' When ReinitialisationCarte(True) returns False the opening stops here, before
            ' anything is loaded.
            If Not ReinitialisationCarte(True) Then Exit Sub
            'on regarde s'il y a des rasters
            If mCarte.mRasters.HasRaster(Path) Then
                mCarte.mRasters.IsDrawOnlyIntersect = False
                ' GetRasterFile maps the chosen path to the raster file that is actually loaded,
                ' so this derived path gets its own existence check.
                Dim fi As String = mCarte.mRasters.GetRasterFile(Path)
                If IO.File.Exists(fi) Then
                    Dim rapDim As Double
                    ' A fresh MyRasters group holds just this raster; oC links the group to the
                    ' map before the MyRaster constructor receives both.
                    Dim mgr As New Couches.Rasters.MyRasters
                    mgr.oC = mCarte
                    Dim ras As New Couches.Rasters.MyRaster(fi, mCarte, mgr)
                    With ras
                        mCarte.OrigineBounds = .ImageProjectedBounds
                        ' The extent is fitted to the control's aspect. For example, an image 1000
                        ' wide and 2000 high in a 500 by 500 control gives rap1 2 and rap2 4, so
                        ' the Else branch sets rapDim to 0.5 and Bounds to 250 by 500.
                        Dim rap1 As Double = .ImageProjectedBounds.Width / Me.Width
                        Dim rap2 As Double = .ImageProjectedBounds.Height / Me.Height
                        If rap1 > rap2 Then
                            rapDim = rap2 / rap1
                            mCarte.Bounds = New Parseur.GeoProjections.MyRectangleF(0, 0, Me.Width, Me.Height * rapDim)
                        Else
                            rapDim = rap1 / rap2
                            mCarte.Bounds = New Parseur.GeoProjections.MyRectangleF(0, 0, Me.Width * rapDim, Me.Height)
                        End If
                        ' The group is registered under the upper-cased file name, the same name
                        ' the "RASTERS " key for ListeBMP is built from below.
                        mgr.Add(ras)
                        mCarte.mRasters.Add(.ImageFile.Name.ToUpper, mgr)

                        ' The frame is fitted and the layers are drawn without composing first.
                        ' The layer is then moved to position 1 of ListeBMP, and only after that
                        ' is the final bitmap built, so the composite uses the new order.
                        AjusteCarteTailleCadre()
                        mCarte.ReDrawSansBMPFinal(Me.Width, Me.Height)
                        ' The key must match the way the group's layer is listed; if Contains
                        ' fails, the order is simply left as it was.
                        If mCarte.ListeBMP.Contains("RASTERS".ToUpper & " " & .ImageFile.Name.ToUpper) Then mCarte.ListeBMP.InsertOrder(1, "RASTERS".ToUpper & " " & .ImageFile.Name.ToUpper)
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    End With
                End If
            Else
                'on regarde s'il y a des images
                Dim fi As New IO.FileInfo(Path)
                ' ConserveProportion is set before OpenImage. The control takes the image's pixel
                ' size, so the origin extent is the image in pixels and Bounds equals it, with no
                ' aspect fitting.
                Dim mi As New Couches.Images.MyImage
                mi.ConserveProportion = True
                mCarte.mImages.Add(mi)
                mi.OpenImage(Path, True)
                Me.Width = mi.Width
                Me.Height = mi.Height
                mCarte.OrigineBounds = New Parseur.GeoProjections.MyRectangleF(0, 0, Me.Width, Me.Height)
                mCarte.Bounds = mCarte.OrigineBounds
                ' Message Carte.71 asks whether to georeference. Georeferencer returns a file
                ' path, and only an existing file turns the image into a raster.
                If Déclarations.LANGMESSAGES.GetOkCancel("Carte.71") = System.Windows.Forms.DialogResult.OK Then
                    Dim fic As String = mi.Georeferencer(mCarte)
                    If IO.File.Exists(fic) Then
                        Dim mgr As New Couches.Rasters.MyRasters
                        ' The image layer is removed by its Calque and replaced by group RASTERS1
                        ' holding the georeferenced file. RedrawRasters draws it before the
                        ' reorder and the composite.
                        mCarte.mImages.Remove(mi.Calque)
                        mCarte.mRasters.Add("RASTERS1", mgr)
                        mCarte.mRasters("RASTERS1").Add(fic)
                        InitialiseProgressBar(2)
                        onDemarreProgress()
                        mCarte.RedrawRasters()
                        If mCarte.ListeBMP.Contains("RASTERS".ToUpper & " " & "RASTERS1") Then mCarte.ListeBMP.InsertOrder(1, "RASTERS".ToUpper & " " & "RASTERS1")
                        mCarte.RedrawBMPFinal()
                        onFinProgress()
                    End If
                End If
                ' The image stays in mImages when the question was cancelled or georeferencing
                ' produced no file. This redraw runs only while at least one image is left.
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

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Ajouter une image de fond à la carte
    ''' <summary>
    ''' Ajouter une image de fond à la carte
    ''' </summary>
    Public Sub AjouteImageFond(ByVal Path As String)

        ' With no map yet, adding is the same as opening, so the call goes to OuvreImageFond,
        ' which resets the map itself.
        If mCarte Is Nothing Then
            OuvreImageFond(Path)
        Else
            'instructions de chargement
            If IO.File.Exists(Path) Then
                'on regarde s'il y a des rasters
                If mCarte.mRasters.HasRaster(Path) Then
                    mCarte.mRasters.IsDrawOnlyIntersect = False
                    Dim fi As String = mCarte.mRasters.GetRasterFile(Path)
                    If IO.File.Exists(fi) Then
                        ' Unlike OuvreImageFond, the map's origin extent and Bounds are kept here;
                        ' the new raster group is drawn into the current view.
                        Dim mgr As New Couches.Rasters.MyRasters
                        mgr.oC = mCarte
                        Dim ras As New Couches.Rasters.MyRaster(fi, mCarte, mgr)
                        With ras
                            mgr.Add(ras)
                            ' GetFreeGroupe derives the group key from the upper-cased file name.
                            ' The same key gr serves Add, Redraw and the ListeBMP entry, so all
                            ' three must agree.
                            Dim gr As String = mCarte.mRasters.GetFreeGroupe(.ImageFile.Name.ToUpper)
                            mCarte.mRasters.Add(gr, mgr)
                            mCarte.mRasters(gr).Redraw(gr)
                            If mCarte.ListeBMP.Contains("RASTERS".ToUpper & " " & gr) Then mCarte.ListeBMP.InsertOrder(1, "RASTERS".ToUpper & " " & gr)
                            mCarte.RedrawBMPFinal()
                            P.Invalidate()
                        End With
                    End If
                Else
                    'on regarde s'il y a des images
                    Dim fi As New IO.FileInfo(Path)

                    ' The image opens as in OuvreImageFond and the control again takes its size,
                    ' but OrigineBounds and Bounds are not touched.
                    Dim mi As New Couches.Images.MyImage
                    mi.ConserveProportion = True
                    mCarte.mImages.Add(mi)
                    mi.OpenImage(Path, True)
                    Me.Width = mi.Width
                    Me.Height = mi.Height
                    If Déclarations.LANGMESSAGES.GetOkCancel("Carte.71") = System.Windows.Forms.DialogResult.OK Then
                        Dim fic As String = mi.Georeferencer(mCarte)
                        If IO.File.Exists(fic) Then
                            mCarte.mImages.Remove(mi.Calque)
                            ' RASTERS1 may already exist from an earlier georeferenced image, so
                            ' it is created only when missing. Each new file joins that single
                            ' group, which is then redrawn as a whole under its own key.
                            If Not mCarte.mRasters.CleExiste("RASTERS1") Then
                                Dim mgr As New Couches.Rasters.MyRasters
                                mCarte.mRasters.Add("RASTERS1", mgr)
                            End If
                            mCarte.mRasters("RASTERS1").Add(fic)
                            InitialiseProgressBar(2)
                            onDemarreProgress()
                            mCarte.mRasters("RASTERS1").Redraw("RASTERS1")
                            If mCarte.ListeBMP.Contains("RASTERS".ToUpper & " " & "RASTERS1") Then mCarte.ListeBMP.InsertOrder(1, "RASTERS".ToUpper & " " & "RASTERS1")
                            mCarte.RedrawBMPFinal()
                            onFinProgress()
                        End If
                    End If
                    ' As in OuvreImageFond, images still listed after the georeferencing question
                    ' are drawn and composed, inside a two-step progress bar.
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
        End If
    End Sub

    ''' <summary>
    ''' Adds one MIR raster file as its own layer; a missing file, or one IsMIRRasterFile rejects,
    ''' leaves the map unchanged. If the map has no origin extent yet, the raster's projected extent
    ''' becomes it and Bounds is fitted to the control. Otherwise the raster joins the existing
    ''' extent.
    ''' </summary>
    Public Sub OuvreRasterMIR(ByVal Path As String, ByVal NomCouche As String, ByVal Redessine As Boolean)
        If mCarte Is Nothing Then ReinitialisationCarte(False)
        If IO.File.Exists(Path) Then
            Dim fi As New IO.FileInfo(Path)
            If Couches.Rasters.MyGroupesRasters.IsMIRRasterFile(fi) Then
                mCarte.mRasters.IsDrawOnlyIntersect = False
                Dim mgr As New Couches.Rasters.MyRasters
                ' SetParentCarte links the group to the map before the raster is built with it.
                mgr.SetParentCarte(mCarte)
                Dim ras As New Couches.Rasters.MyRaster(Path, mCarte, mgr)
                With ras
                    mgr.Add(ras)
                    ' Only the first raster defines the extent, using the same fitting as
                    ' OuvreImageFond. For example, an extent of 3000 by 1000 in a 600 by 400
                    ' control gives rap1 5 and rap2 2.5, so rapDim is 0.5 and Bounds is 600 by
                    ' 200.
                    If mCarte.OrigineBounds Is Nothing Then
                        mCarte.OrigineBounds = .ImageProjectedBounds
                        Dim rapDim As Double
                        Dim rap1 As Double = .ImageProjectedBounds.Width / Me.Width
                        Dim rap2 As Double = .ImageProjectedBounds.Height / Me.Height
                        If rap1 > rap2 Then
                            rapDim = rap2 / rap1
                            mCarte.Bounds = New Parseur.GeoProjections.MyRectangleF(0, 0, Me.Width, Me.Height * rapDim)
                        Else
                            rapDim = rap1 / rap2
                            mCarte.Bounds = New Parseur.GeoProjections.MyRectangleF(0, 0, Me.Width * rapDim, Me.Height)
                        End If
                    End If
                    ' An empty NomCouche falls back to the file name with its extension. The key
                    ' is always upper-cased, so "roads" and "ROADS" name the same group.
                    If NomCouche = "" Then NomCouche = fi.Name
                    mCarte.mRasters.Add(NomCouche.ToUpper, mgr)
                    mCarte.mRasters(NomCouche.ToUpper).Redraw(NomCouche.ToUpper)
                    If mCarte.ListeBMP.Contains("RASTERS".ToUpper & " " & NomCouche.ToUpper) Then mCarte.ListeBMP.InsertOrder(1, "RASTERS".ToUpper & " " & NomCouche.ToUpper)
                    SetZoomPotarValue()
                    ' With Redessine False the layer is drawn but not composed or painted. This
                    ' lets a caller open several rasters and compose them once.
                    If Redessine Then
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    End If
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the tile type, zoom level and centre from MyOpenStreetMapInit and opens the tiles
    ''' through the overload that takes a zoom level.
    ''' </summary>
    Public Sub OuvreOpenStreetMap()
        Dim frmOpenSM As New Formes.Dessin.Rasters.MyOpenStreetMapInit
        If frmOpenSM.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' Enum.Parse ignores case here (last argument True) and throws when the TileType text
            ' is not a TileTypeEnum name.
            Dim TypeOpenStreetMap As MyOpenStreetMap.TileTypeEnum = CType([Enum].Parse(GetType(MyOpenStreetMap.TileTypeEnum), frmOpenSM.TileType.Text, True), MyOpenStreetMap.TileTypeEnum)
            Dim z As Integer = 7
            Integer.TryParse(frmOpenSM.ZoomLevel.Text, z)
            ' Lon1 and Lat1 become the centre longitude and latitude handed to the tile opener.
            OuvreOpenStreetMap(z, CDbl(frmOpenSM.Lon1.Value), CDbl(frmOpenSM.Lat1.Value), TypeOpenStreetMap, True)
        End If

    End Sub

    ''' <summary>
    ''' Switches the map's web-tile layer to type T. The previous active tile raster's layer is
    ''' taken out of BmpListe, and ActiveUnique(T) returns the raster used from now on. The view is
    ''' then either zoomed to the tiles' best fit or the tiles are just redrawn.
    ''' </summary>
    Public Sub OuvreOpenStreetMap(ByVal T As MyOpenStreetMap.TileTypeEnum, ByVal Redessine As Boolean, ByVal IsChangeRapport As Boolean) Implements ICarteControl.OuvreOpenStreetMap

        Dim osm As MyOpenStreetMap = mCarte.mOpenRaster.GetFirstActiveRaster
        If osm IsNot Nothing Then
            Dim NomCalqueOSM As String = osm.GetNomCalque
            If mCarte.BmpListe.Contains(NomCalqueOSM) Then mCarte.BmpListe.Remove(NomCalqueOSM)
        End If
        Dim mNewOsm As MyOpenStreetMap = mCarte.mOpenRaster.ActiveUnique(T)
        mNewOsm.SetParentCarte(mCarte)
        ' With IsChangeRapport, the zoom slider gets the raster's zoom levels for a rectangle
        ' centred on the origin, sized as the view divided by ZoomFactor. For example, mWidth 800,
        ' mHeight 600 and ZoomFactor 2 give (-200, -150, 400, 300).
        If IsChangeRapport Then SetZoomPotarValue(mNewOsm.GetListeZoomLevel(New Rectangle(CInt((0 - mCarte.mWidth) / mCarte.ZoomFactor / 2), CInt((0 - mCarte.mHeight) / mCarte.ZoomFactor / 2), CInt(mCarte.mWidth / mCarte.ZoomFactor), CInt(mCarte.mHeight / mCarte.ZoomFactor))))

        ' bst copies CadreDessin into a plain Rectangle, which GetRapportToAdjustBestZoom takes as
        ' the area the tiles must fit.
        Dim bst As Rectangle = New Rectangle(mCarte.CadreDessin.X, mCarte.CadreDessin.Y, mCarte.CadreDessin.Width, mCarte.CadreDessin.Height)

        Dim rapC As Double = mNewOsm.GetRapportToAdjustBestZoom(bst)
        ' A ratio within 5 percent of 1 counts as already fitted, so 1.03 leaves the zoom alone. A
        ' ratio of 1.2 with ZoomFactor 2 becomes 2.4, and ZoomTo receives 240. Without
        ' IsChangeRapport the zoom is never changed.
        If Math.Abs(rapC - 1) > 0.05 And IsChangeRapport Then
            rapC *= mCarte.ZoomFactor
            With New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                .ZoomTo(rapC * 100, Redessine)
                .Dispose()
            End With
            ' After zooming, the tile layer moves to position 1 of BmpListe if it is listed; the
            ' composite is rebuilt only when Redessine is set.
            Dim k As String = mNewOsm.GetNomCalque
            If mCarte.BmpListe.Contains(k) Then mCarte.BmpListe.InsertOrder(1, k)
            If Redessine Then
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            End If
        Else
            ' Without a zoom change the tiles are redrawn only with Redessine. With False this
            ' call just switches the active type and leaves drawing to the caller.
            If Redessine Then
                mNewOsm.Redraw()
                Dim k As String = mNewOsm.GetNomCalque
                If mCarte.BmpListe.Contains(k) Then mCarte.BmpListe.InsertOrder(1, k)
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A map is required. The dialog filter comes from message Filtre.6, and the chosen file goes
    ''' to OuvreDEMFile with True.
    ''' </summary>
    Public Sub OuvreDEM()
        If mCarte Is Nothing Then Exit Sub
        With New Windows.Forms.Librairies.OpenFile
            .Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.6")
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                mCarte.OuvreDEMFile(.FileName, True)
            End If
        End With
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Gestion des conversions GPS
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub GPS()

        ' IsExpire is checked first, then a map is required. Without a projection, message Carte.8
        ' offers the projection dialog, and the second test stops when the user cancels or closes
        ' it without choosing.
        If IsExpire(False) Then Exit Sub
        If mCarte Is Nothing Then Exit Sub
        'Il faut choisir la projection avant
        If mCarte.Projection Is Nothing Then
            If Déclarations.LANGMESSAGES.GetOkCancel("Carte.8") = System.Windows.Forms.DialogResult.OK Then
                Projection()
            End If
        End If
        'S'il y a toujours pas de projection, on sort
        If mCarte.Projection Is Nothing Then Exit Sub
        ' MyGPS is given AppliForm and the control and shown with Show, so it is modeless and this
        ' method returns at once.
        With New Formes.Transformations.MyGPS(AppliForm, Me)
            .Show()
        End With
    End Sub

    Public Sub ImportGPS()

        If IsExpire(False) Then Exit Sub
        If mCarte Is Nothing Then Exit Sub
        'Il faut choisir la projection avant
        If mCarte.Projection Is Nothing Then
            If Déclarations.LANGMESSAGES.GetOkCancel("Carte.8") = System.Windows.Forms.DialogResult.OK Then
                Projection()
            End If
        End If
        'S'il y a toujours pas de projection, on sort
        If mCarte.Projection Is Nothing Then Exit Sub
        ' Same guards as GPS, but the import form receives only the control and is shown modally.
        With New Formes.Transformations.MyImportGPS(Me)
            .ShowDialog()
        End With
    End Sub

    Public Sub Translate()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        ' lng is a map file path without its extension. When a SELRAZO table is loaded, the
        ' user chooses between GetPrefixMSH and the file name of the table.
        Dim lng As String = ""
        If mCarte.TableSELRAZO IsNot Nothing Then
            If Déclarations.LANGMESSAGES.GetOuiNon("Carte.30") = System.Windows.Forms.DialogResult.Yes Then
                lng = GetPrefixMSH()
            Else
                ' The table's file name minus everything from its last dot, so a table map.tab
                ' gives map.
                lng = mCarte.TableSELRAZO.Fichier.Substring(0, mCarte.TableSELRAZO.Fichier.LastIndexOf("."))
            End If
        Else
            lng = GetPrefixMSH()
        End If
        ' In Visual Basic a string equals Nothing when it is Nothing or empty, so an empty prefix
        ' also stops here with message Carte.26.
        If lng = Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.26")
            Exit Sub
        End If
        With New Formes.Transformations.Translation
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The background is translated by the entered X and Y, saved as MSH under lng,
                ' then reopened from lng.msh once FondCarteExist(lng) confirms it, so the view
                ' shows the saved result.
                mCarte.TranslateFondDeCarte(CDbl(.CoordX), CDbl(.CoordY), lng)
                mCarte.SauverMSH(lng, True)
                If FondCarteExist(lng) Then OuvreMSH(lng & ".msh", "", True)
            End If
            .Close()
        End With

    End Sub

    Public Sub Rotate()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        With New Formes.Transformations.Rotation
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Enum.Parse is called without ignoreCase, so the Rot text must match a
                ' TypeRotation name exactly. The two SansRedraw calls defer drawing to the single
                ' ReDraw at the control's size.
                mCarte.RotateSansRedraw(CType([Enum].Parse(GetType(TypeRotation), .Rot.Text), TypeRotation))
                ' The turned map's extent is its new origin: it is fitted to the drawing frame again.
                mCarte.AjusterRapportSansRedraw()
                mCarte.ReDraw(Me.Width, Me.Height)
                P.Invalidate()
            End If
            .Close()
        End With
    End Sub

    Public Sub ChangeRapportObjets()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        With New Formes.Transformations.Rapport(mCarte)
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The dot becomes the culture's decimal separator, so "1.5" is read as 1.5
                ' whatever the culture.
                Dim f As Single = CType(.Rapp.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), Single)
                ' Only the objects' ratio changes; the control keeps its size and the map is
                ' redrawn at that size.
                mCarte.ChangeRapportObjects(f)
                mCarte.ReDraw(Me.Width, Me.Height)
                P.Invalidate()
            End If
            .Close()
        End With
    End Sub

    Public Sub ChangeRapport()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        With New Formes.Transformations.Rapport(mCarte)
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Here f also resizes the control, so 1.5 turns 400 by 300 into 600 by 450, with
                ' CInt rounding. The map is rescaled without drawing, then redrawn once at the new
                ' size.
                Dim f As Single = CType(.Rapp.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), Single)
                Me.Width = CInt(Me.Width * f)
                Me.Height = CInt(Me.Height * f)
                mCarte.ChangeRapportSansRedraw(f, True, True)
                mCarte.ReDraw(Me.Width, Me.Height)
                P.Invalidate()
            End If
            .Close()
        End With
    End Sub

    Public Sub AjusterRapport()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        ' A map holding items is refitted by mCarte.AjusterRapport; an empty one is only redrawn
        ' at the control's size and repainted.
        If mCarte.Count > 0 Then
            mCarte.AjusterRapport()
        Else
            mCarte.ReDraw(Me.Width, Me.Height)
            P.Invalidate()
        End If
    End Sub

    Public Sub ChangeClockWise()
        mCarte.ChangeClockWise()
    End Sub

    Public Sub Projection() Implements ICarteControl.Projection
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        ' ChoixProjection receives the control and runs modally; a projection chosen there is what
        ' GPS and ImportGPS test again after calling this.
        With New Formes.Transformations.ChoixProjection(Me)
            .ShowDialog()
        End With
    End Sub

    Public Sub CreerProjection()
        With New Formes.Transformations.Geo.Projection
            Select Case .ShowDialog()
                Case System.Windows.Forms.DialogResult.OK
                    ' Custom projections are saved only when the editor closes with OK; any other
                    ' result leaves the saved set as it was.
                    Parseur.GeoProjections.Declarations.SaveCustomProjections()
            End Select
        End With
    End Sub

    Public Sub CreerDatum()
        With New Formes.Transformations.Geo.Datum
            Select Case .ShowDialog()
                Case System.Windows.Forms.DialogResult.OK
                    ' Same rule for datums: SaveCustomDatums runs only on OK.
                    Parseur.GeoProjections.Declarations.SaveCustomDatums()
            End Select
        End With
    End Sub

    Public Sub CreerEllipse()
        With New Formes.Transformations.Geo.Ellipse
            Select Case .ShowDialog()
                Case System.Windows.Forms.DialogResult.OK
                    ' Same rule for ellipsoids: SaveCustomEllipses runs only on OK.
                    Parseur.GeoProjections.Declarations.SaveCustomEllipses()
            End Select
        End With
    End Sub

    Public Sub CreerPays()
        With New Formes.Transformations.Geo.Pays
            Select Case .ShowDialog()
                Case System.Windows.Forms.DialogResult.OK
                    ' Same rule for countries: SaveCustomPays runs only on OK.
                    Parseur.GeoProjections.Declarations.SaveCustomPays()
            End Select
        End With
    End Sub

    Public Sub ChoixDimensions()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        ' ChoixBounds receives the control, runs modally, and is closed once ShowDialog returns.
        With New Formes.Transformations.ChoixBounds(Me)
            .ShowDialog()
            .Close()
        End With
    End Sub

    Public Sub DefinirCoordonnees()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        ' DessinCoordonnees receives AppliForm and the control and opens modeless with Show.
        With New Formes.Transformations.DessinCoordonnees(AppliForm, Me)
            .Show()
        End With
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Dessin des méridiens
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetMeridiens()
        If mCarte Is Nothing Then Exit Sub
        ' SetMeridiens returns True once settings are applied. Both the meridian and parallel
        ' layers are then redrawn before the composite is rebuilt and P repainted.
        If mCarte.mMeridiens.SetMeridiens(mCarte) Then
            mCarte.RedrawMeridiens()
            mCarte.RedrawParalleles()
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Dessin des parallèles
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetParalleles()
        If mCarte Is Nothing Then Exit Sub
        ' Same sequence as SetMeridiens, driven by the parallels' settings.
        If mCarte.mParalleles.SetParalleles(mCarte) Then
            mCarte.RedrawMeridiens()
            mCarte.RedrawParalleles()
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Dessin du globe
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub SetGlobe()
        If mCarte Is Nothing Then Exit Sub
        ' Only the globe layer is redrawn, and only when SetGlobe returns True.
        If mCarte.mGlobe.SetGlobe(mCarte) Then
            mCarte.RedrawGlobe()
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Dessin d'une flèche du nord
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function GestionFlecheNord()
        If mCarte Is Nothing Then Exit Function
        ' The anchor is read before the dialog so a move can be detected. When the arrow leaves a
        ' docked anchor (anything but Flottant), that dock block is redrawn; the dock manager then
        ' redraws the arrow at its new place.
        Dim ancienAncre As AncreEnum = mCarte.mFlecheNord.Ancre
        If mCarte.mFlecheNord.SetProprietes(mCarte) Then
            mCarte.RedrawFlecheNord()
            If ancienAncre <> mCarte.mFlecheNord.Ancre And ancienAncre <> AncreEnum.Flottant Then
                mCarte.mDockManager.RedrawByBlock(ancienAncre)
            End If
            mCarte.mDockManager.Redraw(mCarte, mCarte.mFlecheNord)
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''
    '   Gestion des automatismes lors du dessin

    Public Function Automatisation()
        If mCarte Is Nothing Then Déclarations.LANGMESSAGES.GetAvertissement("Carte.31") : Exit Function

        ' The handlers are attached before the modal ShowDialog, so Compile and CopieFicSansDecomp
        ' events raised while the form is open reach onCompile and onCopieFicSansDecomp.
        With New Formes.Automate2(Me)
            AddHandler .Compile, AddressOf onCompile
            AddHandler .CopieFicSansDecomp, AddressOf onCopieFicSansDecomp
            .ShowDialog()
        End With
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''
    '   Fenetre 3D

    Public Sub Fenetre3D()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        ' After the view dialog closes, the map is redrawn at the control's size and repainted,
        ' whatever the dialog returned.
        With New Formes.Transformations.MyVueRotation(mCarte)
            If .ShowDialog() Then
            End If
            mCarte.ReDraw(Me.Width, Me.Height)
            P.Invalidate()
        End With
    End Sub

    Public Sub ChangeVariableIdentifiant()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        ' A selected layer factory is required even though the dialog receives the whole map;
        ' without one nothing opens. ChangeID events go to onChangeID.
        Dim MyV As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If MyV Is Nothing Then Exit Sub
        With New Formes.Variables.ChangeIDIAttributable(mCarte)
            AddHandler .ChangeID, AddressOf onChangeID
            .ShowDialog()
        End With
    End Sub

    '   Dessin des titres
    Public Function Titres() As Boolean Implements ICarteControl.Titres
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
        Else
            ' Before editing, mFileIDs is rebuilt as the union of the file IDs under each title's
            ' bounds, computed from the map's width and height; with no titles it stays empty.
            mCarte.mFileIDs.Clear()
            For i As Integer = 0 To mCarte.Titres.Count - 1
                With mCarte.Titres(i)
                    mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, (MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, .GetBounds)))
                End With
            Next
            With New Formes.Dessin.Titres.DessinTitres(mCarte.Titres)
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' Each title redraws its own layer, changed in place or not moved (RedrawAll
                    ' redraws only the items that moved or have no layer yet).
                    mCarte.RedrawTitres()
                    mCarte.mDockManager.RedrawAll()
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
                .Close()
            End With
        End If
    End Function

    '   Gestion des puces
    Public Function Puces()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
        Else
            Dim pu As New Utilities.Dessin.MyPuce
            Dim MyV As Couches.MyCoucheFactory = GetCoucheFactorySelected()

            ' Bullets apply only to a selected point layer, whose settings are edited through
            ' InterieurZones; any other layer, or no selection, does nothing.
            If MyV IsNot Nothing AndAlso MyV.TypeParent = TypeDeParent.Point Then InterieurZones()
        End If
    End Function

    '   Gestion des bordures
    Public Function Bordures()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
        Else
            Dim MyV As Couches.MyCoucheFactory = GetCoucheFactorySelected()

            If MyV IsNot Nothing Then
                ' With objects selected, only those IDs get the new border settings; with none,
                ' the overload without IDs is used. In both cases the layer base is redrawn and
                ' the composite rebuilt only when the setter returns True, inside a two-step
                ' progress bar.
                If MyV.SelectedIDs.Count > 0 Then
                    If MyV.SetBordProprietes(MyV.SelectedIDs) Then
                        InitialiseProgressBar(2)
                        onDemarreProgress()
                        MyV.RedrawIABase()
                        mCarte.RedrawBMPFinal()
                        onFinProgress()
                        P.Invalidate()
                    End If
                Else
                    If MyV.SetBordProprietes Then
                        InitialiseProgressBar(2)
                        onDemarreProgress()
                        MyV.RedrawIABase()
                        mCarte.RedrawBMPFinal()
                        onFinProgress()
                        P.Invalidate()
                    End If
                End If
            End If
        End If
    End Function

    '   gestion des propriétés intérieures
    Public Function InterieurZones()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
        Else
            Dim MyV As Couches.MyCoucheFactory = GetCoucheFactorySelected()

            If MyV IsNot Nothing Then
                ' Same split as Bordures: selected IDs only, or the overload without IDs, with
                ' redraw and composite only when SetInterieurProprietes returns True.
                If MyV.SelectedIDs.Count > 0 Then
                    If MyV.SetInterieurProprietes(MyV.SelectedIDs) Then
                        InitialiseProgressBar(2)
                        onDemarreProgress()
                        MyV.RedrawIABase()
                        mCarte.RedrawBMPFinal()
                        onFinProgress()
                        P.Invalidate()
                    End If
                Else
                    If MyV.SetInterieurProprietes Then
                        InitialiseProgressBar(2)
                        onDemarreProgress()
                        MyV.RedrawIABase()
                        mCarte.RedrawBMPFinal()
                        onFinProgress()
                        P.Invalidate()
                    End If
                End If
            End If
        End If
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    '   Gestion de l'échelle
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function Echelle()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
        Else
            With New Formes.Proprietes.DefEchelle(mCarte)
                If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    ' The dialog edits its own mEchelle, and GetProprietesFrom copies it into the
                    ' map's scale only on OK, so Cancel leaves the scale as it was. The old anchor
                    ' drives the same dock-block redraw as the north arrow.
                    Dim ancienAncre As AncreEnum = mCarte.mEchelle.Ancre
                    mCarte.mEchelle.GetProprietesFrom(.mEchelle)
                    mCarte.RedrawEchelle()
                    If ancienAncre <> mCarte.mEchelle.Ancre And ancienAncre <> AncreEnum.Flottant Then
                        mCarte.mDockManager.RedrawByBlock(ancienAncre)
                    End If
                    mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
                .Close()
                ' mFileIDs is cleared after the dialog on both OK and Cancel.
                mCarte.mFileIDs.Clear()
            End With
        End If
    End Function

    '   Sauve la position des légendes sur MID
    Public Sub LegendesPositions()
        If mCarte Is Nothing Then
            Déclarations.LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        If IsExpire(False) Then Exit Sub

        Dim MyV As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If MyV IsNot Nothing Then
            If MyV.TableSELRAZO IsNot Nothing Then
                ' Legend positions need intervals; a layer without any gets message Carte.33 and
                ' nothing is saved.
                If MyV.Intervals.Count = 0 Then
                    Déclarations.LANGMESSAGES.GetAvertissement("Carte.33")
                    Exit Sub
                End If
                ' The file IDs under the legend are taken before SetPositions and merged with
                ' those after it. mFileIDs thus covers both the old and the new place when
                ' RedrawBMPFinalPartiel recomposes.
                mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, MyV.Intervals.mLegends.mLeg.GetBounds())
                MyV.Intervals.mLegends.SetPositions()
                mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, MyV.Intervals.mLegends.mLeg.GetBounds))
                MyV.RedrawLegende()
                mCarte.RedrawBMPFinalPartiel()
                P.Invalidate()

                ' The PTS data is opened next: polygon and network layers use
                ' OpenPtsGroupeSelected, and a MyCartes layer uses OpenPTS and OpenPTSItems unless
                ' IsOpenPTS is already True. Other layer types open nothing.
                If TypeOf MyV Is Couches.MyPolygones Or TypeOf MyV Is Couches.MyReseaux Then
                    OpenPtsGroupeSelected()
                ElseIf TypeOf MyV Is Base.MyCartes Then
                    If Not (mCarte.IsOpenPTS) Then
                        mCarte.OpenPTS()
                        mCarte.OpenPTSItems()
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opens the web tiles T at zoom level z (1 to 19) centred on longitude Lon and latitude Lat
    ''' in degrees. An empty map (none yet, or nothing placed) is given the tiles' Mercator (WGS84)
    ''' projection in longitude and latitude, as the tile layers ask, and the extent the control
    ''' shows at that level, 256 pixels a tile; a
    ''' map already placed is zoomed to that level and centred on the point.
    ''' </summary>
    Public Sub OuvreOpenStreetMap(ByVal z As Integer, ByVal Lon As Double, ByVal Lat As Double, ByVal T As MyOpenStreetMap.TileTypeEnum, ByVal Redessine As Boolean)
        ' z is clamped to 1 through 19, and the panel size to at least 1 pixel, so a collapsed
        ' panel still yields a non-empty extent.
        z = Math.Max(1, Math.Min(z, 19))
        Dim W As Integer = Math.Max(1, P.Width)
        Dim H As Integer = Math.Max(1, P.Height)
        If mCarte Is Nothing Then ReinitialisationCarte(False)
        ' The map counts as empty when it has no origin extent or no items; only then are extent
        ' and bounds rebuilt from the tile grid.
        Dim CarteVide As Boolean = mCarte.OrigineBounds Is Nothing OrElse mCarte.Count = 0
        If mCarte.Projection Is Nothing Then
            ' A map without a projection gets a clone of catalogue projection 1019, set to
            ' longitude and latitude coordinates.
            Dim Pr As IProjection = CType(Projections.ProjByID(1019).Clone, IProjection)
            Pr.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            mCarte.Projection = Pr
        End If

        If CarteVide Then
            ' Tile coordinates of the centre at level z, then of the two corners of the control.
            Dim n As Double = 2 ^ z
            ' Latitude is clamped to 85.05 degrees either way, where the Mercator formula is still
            ' finite; at 90 the tangent and secant diverge.
            Dim LatR As Double = Math.Max(-85.05, Math.Min(85.05, Lat)) * Math.PI / 180.0
            ' At z 2 there are 4 tiles a side, and Lon 0, Lat 0 give tx 2 and ty 2. A 512 by 512
            ' panel spans tx and ty 1 to 3, which TuileVersLongLat maps to longitudes -90 to 90
            ' and latitudes about 66.51 to -66.51.
            Dim tx As Double = (Lon + 180.0) / 360.0 * n
            Dim ty As Double = (1.0 - Math.Log(Math.Tan(LatR) + 1.0 / Math.Cos(LatR)) / Math.PI) / 2.0 * n
            ' Tiles are 256 pixels, so W / 512 is half the panel width in tiles. Tile y grows
            ' southward, making HG the north-west and BD the south-east corner.
            Dim HG As MyTriPoint = VersProjectionCarte(TuileVersLongLat(tx - W / 512.0, ty - H / 512.0, n))
            Dim BD As MyTriPoint = VersProjectionCarte(TuileVersLongLat(tx + W / 512.0, ty + H / 512.0, n))
            ' Min and Abs build a positive rectangle whatever the direction of the projected axes.
            mCarte.OrigineBounds = New MyRectangleF(Math.Min(HG.X, BD.X), Math.Min(HG.Y, BD.Y), Math.Abs(BD.X - HG.X), Math.Abs(BD.Y - HG.Y))
            ' Bounds, drawing frame and map size all equal the panel in pixels and ZoomFactor is
            ' reset. The tile layer then opens with IsChangeRapport False, so no extra zoom is
            ' applied, and the slider is synced afterwards.
            mCarte.Bounds = New MyRectangleF(0, 0, W, H)
            mCarte.CadreDessin = New Rectangle(0, 0, W, H)
            mCarte.SetSize(W, H)
            mCarte.ZoomFactor = 1
            OuvreOpenStreetMap(T, Redessine, False)
            SetZoomPotarValue()
        Else
            ' A placed map keeps its extent. The tile type is switched without drawing, then
            ' GetRapportZoom gives the ratio between the current view and level z for the panel
            ' size.
            OuvreOpenStreetMap(T, False, False)
            Dim Raster As MyOpenStreetMap = mCarte.mOpenRaster.GetFirstActiveRaster
            Dim Rapport As Double = 1
            If Raster IsNot Nothing Then Rapport = Raster.GetRapportZoom(New Rectangle(0, 0, W, H), z)
            ' A non-positive, NaN or infinite ratio falls back to 1, which keeps the current zoom.
            ' For example, ZoomFactor 1.5 and Rapport 2 send 300 to ZoomToReel.
            If Rapport <= 0 OrElse Double.IsNaN(Rapport) OrElse Double.IsInfinity(Rapport) Then Rapport = 1
            Dim Zm As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
            Zm.ZoomToReel(Lon, Lat, mCarte.ZoomFactor * Rapport * 100.0, True, Redessine)
            Zm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The longitude and latitude of the tile position (tx, ty) at a level of n tiles a side.
    ''' </summary>
    Private Shared Function TuileVersLongLat(ByVal tx As Double, ByVal ty As Double, ByVal n As Double) As PointF
        ' Inverse of the tile formulas. Longitude is linear in tx. For latitude, ty equal to n / 2
        ' gives sinh(0) = 0, the equator, and ty 0 gives about 85.05 degrees.
        Dim Lon As Double = tx / n * 360.0 - 180.0
        Dim Lat As Double = Math.Atan(Math.Sinh(Math.PI * (1.0 - 2.0 * ty / n))) * 180.0 / Math.PI
        Return New PointF(CSng(Lon), CSng(Lat))
    End Function

    ''' <summary>
    ''' A longitude and latitude in degrees (WGS84) in the coordinates of the map's projection.
    ''' </summary>
    Private Function VersProjectionCarte(ByVal LongLat As PointF) As MyTriPoint
        ' The point goes from catalogue projection 1000, in longitude and latitude, to the map's
        ' projection. If Transform throws, the input degrees are returned unchanged.
        Dim Pt As New MyTriPoint(LongLat.X, LongLat.Y)
        Dim Source As IProjection = CType(Projections.ProjByID(1000).Clone, IProjection)
        Source.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        Dim Tr As New MyProjectionTransform
        Tr.ProjectionSource = Source
        Tr.ProjectionDestination = mCarte.Projection
        Try
            Return Tr.Transform(Pt)
        Catch ex As Exception
            Return Pt
        End Try
    End Function

    ''' <summary>
    ''' Fits the map to a page of size S: the control and the drawing frame take that size and
    ''' the map is scaled and centred in the frame. Redessine redraws it at once.
    ''' </summary>
    Public Sub AjusterPage(ByVal S As Size, ByVal Redessine As Boolean)
        ' A page size with a zero or negative side is ignored.
        If mCarte Is Nothing Then Exit Sub
        If S.Width <= 0 Or S.Height <= 0 Then Exit Sub
        Me.Width = S.Width
        Me.Height = S.Height
        ' Control, map size and drawing frame are set first so AjusteCarteTailleCadre fits the map
        ' to the new frame. ZoomFactor then returns to 1 and the slider follows.
        mCarte.SetSize(S.Width, S.Height)
        mCarte.SetCadreDessin(New Rectangle(0, 0, S.Width, S.Height))
        mCarte.AjusteCarteTailleCadre()
        mCarte.ZoomFactor = 1
        SetZoomPotarValue()
        If Redessine Then
            mCarte.ReDraw(S.Width, S.Height)
            P.Invalidate()
        End If
    End Sub

End Class
