' Builds the map application's menus and routes their clicks to a GPSControl. The menus cover
' file, background tiles, tracks, the active track, tools, modes, coordinates and data tables.
' Each Set method stores the control in the shared field mCC, adds child items in a fixed order
' and attaches one click handler per menu level; several also call other Set methods to fill
' submenus. Every handler casts the sender to MenuItem and switches on its Index, which is its
' position in the parent's item list, so inserting, removing or reordering items changes which
' action runs. Because mCC is shared, the control passed to the latest Set call receives all later
' clicks from every menu built here.
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Carte.Formes.Configuration
Imports SELRAZO.Windows.Forms.Librairies
Imports SELRAZO.Windows.Forms.Fonctions
Imports SELRAZO.Config.Déclarations

Namespace Couches.Traces
    Partial Public Class MyMenuManager

#Region "Définition des menus principaux"

        ''' <summary>
        ''' Exposes the shared mCC field used by every click handler; assigning it redirects all
        ''' menus already built by this class to another control.
        ''' </summary>
        Public Shared Property CarteControl() As GPSControl
            Get
                Return mCC
            End Get
            Set(ByVal value As GPSControl)
                mCC = value
            End Set
        End Property

        Public Shared Sub SetMenuFichier(ByVal miFile As MyMenuItem, ByVal CC As GPSControl)

            ' Stores the control before building, because the nested SetMenuFond call and every
            ' handler act through mCC.
            mCC = CC
            ' mc1 is attached to the top-level items; its handler acts only at indexes 5 and 6, so
            ' clicks on the submenu headers at 0 to 3 do nothing there.
            Dim mc1 As New EventHandler(AddressOf MenuFichier_Click)

            ' Both Open entries share mc2, so their order (map file first, track second) must
            ' match the cases in MenuFichierOpen_Click; the same holds for the two Save entries
            ' and mc3.
            Dim mc2 As New EventHandler(AddressOf MenuFichierOpen_Click)
            Dim mc3 As New EventHandler(AddressOf MenuFichierSave_Click)
            Dim mc4 As New EventHandler(AddressOf MenuFichierPrint_Click)

            miFile.MenuItems.Add(New MyMenuItem("Ouvrir ...", "Reseau", mc1))
            ' Ctrl+O is bound to opening a map file, the item at index 0 of the Open submenu.
            miFile.MenuItems(0).MenuItems.Add(New MyMenuItem("Ouvrir une carte MGP Track (.mic)", "Mic", mc2, Shortcut.CtrlO))
            miFile.MenuItems(0).MenuItems.Add(New MyMenuItem("Ouvrir une trace", "Reseau", mc2))
            miFile.MenuItems.Add(New MyMenuItem("Enregistrer ...", "Disquette", mc1))
            miFile.MenuItems(1).MenuItems.Add(New MyMenuItem("Exporter la carte (Cynorel, bmp, jpg, ...)", "Bitmap", mc3))
            miFile.MenuItems(1).MenuItems.Add(New MyMenuItem("Enregistrer la trace active", "Reseau", mc3))
            miFile.MenuItems.Add(New MyMenuItem("Fond cartographique ...", "Bitmap", mc1))
            ' The background header sits at index 2, so SetMenuFond fills it with the tile
            ' sources; that call also reassigns mCC to the same control.
            SetMenuFond(miFile.MenuItems(2), mCC)
            miFile.MenuItems.Add(New MyMenuItem("Impression ...", "Imprimer", mc1))
            ' The three print entries take indexes 0, 1 and 2, which MenuFichierPrint_Click maps
            ' to print setup, preview and direct print.
            miFile.MenuItems(3).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu29"), "Imprimer", mc4))
            miFile.MenuItems(3).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu30"), "Imprimer", mc4))
            miFile.MenuItems(3).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu31"), "Imprimer", mc4))
            ' The separator takes index 4, which places the two final items at 5 and 6 as
            ' MenuFichier_Click expects.
            miFile.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Sep))

            miFile.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu32"), "Valider", mc1))
            miFile.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu33"), "Supprimer", mc1))

        End Sub

        Private Shared Sub MenuFichierOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Index is relative to the Open submenu: 0 shows the map file dialog, 1 opens a GPX
            ' track on the control.
            Select Case DirectCast(sender, MenuItem).Index
                Case 0
                    MenuOuvreCARTE()
                Case 1
                    mCC.OuvreGPX()
            End Select
        End Sub

        Private Shared Sub MenuFichierSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Index 0 exports the map through EnregistrerCarte, index 1 saves the tracks through
            ' SaveTraces.
            Select Case DirectCast(sender, MenuItem).Index
                Case 0
                    mCC.EnregistrerCarte()
                Case 1
                    mCC.SaveTraces()
            End Select
        End Sub

        Private Shared Sub MenuFichierPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Example: choosing the second print entry gives Index 1 and opens the print preview.
            Select Case DirectCast(sender, MenuItem).Index
                Case 0
                    mCC.ConfigImprimerCARTE()
                Case 1
                    mCC.ApercuImprimerCARTE()
                Case 2
                    mCC.ImprimerCARTE()
            End Select
        End Sub

        Private Shared Sub MenuFichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Index 5 closes the control's parent form and index 6 closes the application form;
            ' headers and the separator fall through with no action.
            Select Case DirectCast(sender, MenuItem).Index
                Case 5 : mCC.ParentForm.Close()
                Case 6 : mCC.AppliForm.Close()
            End Select
        End Sub

        ''' <summary>
        ''' Ouvre une carte
        ''' </summary>
        Public Shared Sub MenuOuvreCARTE()
            ' The dialog starts in the last visited directory from the general configuration and
            ' uses a file filter read from the LANG resources; cancelling leaves the current map
            ' unchanged.
            Dim OFD As New OpenFile
            OFD.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            OFD.Filter = LANG.GetString("Filtre4")
            If OFD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Delegates to the path overload so dialog and direct calls share the same
                ' existence check.
                MenuOuvreCARTE(OFD.FileName)
            End If
        End Sub

        ''' <summary>
        ''' Ouvre une carte
        ''' </summary>
        Public Shared Sub MenuOuvreCARTE(ByVal Path As String)
            ' A path that does not exist is ignored without a message; otherwise the map is loaded
            ' into mCC and the control is raised above its siblings so it is visible.
            If System.IO.File.Exists(Path) Then
                mCC.OuvreMIC(Path)
                mCC.BringToFront()
            End If
        End Sub

        ''' <summary>
        ''' Ajouter Fonds 
        ''' </summary>
        Public Shared Sub SetMenuFond(ByVal miFond As MyMenuItem, ByVal CC As GPSControl)
            mCC = CC
            ' All nine items share one handler, so indexes 0 to 7 must stay in the same order as
            ' the tile types chosen in MenuRasters_Click, with the lock reset at index 8.
            Dim mc As New EventHandler(AddressOf MenuRasters_Click)
            miFond.MenuItems.Add(New MyMenuItem("Open Street Map ...", "Bitmap", mc))
            miFond.MenuItems.Add(New MyMenuItem("Map Quest Routes ...", "Bitmap", mc))
            miFond.MenuItems.Add(New MyMenuItem("Map Quest Satellite ...", "Bitmap", mc))
            miFond.MenuItems.Add(New MyMenuItem("Virtual Earth Roads ...", "Bitmap", mc))
            miFond.MenuItems.Add(New MyMenuItem("Virtual Earth Satellite ...", "Bitmap", mc))
            miFond.MenuItems.Add(New MyMenuItem("Virtual Earth Hybride ...", "Bitmap", mc))
            miFond.MenuItems.Add(New MyMenuItem("Yahoo Satellite ...", "Bitmap", mc))
            miFond.MenuItems.Add(New MyMenuItem("Yahoo Roads ...", "Bitmap", mc))
            miFond.MenuItems.Add(New MyMenuItem("Réinitialiser les verrous", "PrimaryKey", mc))
        End Sub

#End Region

#Region "Méthodes de définitions des menus des traces"

        Private Shared Sub MenuRasters_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Indexes 0 to 7 select a tile source for the OpenStreetMap raster layer; for example
            ' the fifth item, Index 4, selects VirtualEarthAerial.
            Select Case DirectCast(sender, MenuItem).Index
                Case 0 : mCC.ActiveOpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.OpenStreetMap)
                Case 1 : mCC.ActiveOpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.MapQuestRoads)
                Case 2 : mCC.ActiveOpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.MapQuestSatellite)
                Case 3 : mCC.ActiveOpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.VirtualEarthRoads)
                Case 4 : mCC.ActiveOpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.VirtualEarthAerial)
                Case 5 : mCC.ActiveOpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.VirtualEarthHybrid)
                Case 6 : mCC.ActiveOpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.YahooSatellite)
                Case 7 : mCC.ActiveOpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.YahooMaps)
                Case 8
                    ' Locks are cleared only when the OpenRaster layer is active, and only on the
                    ' first active raster it returns.
                    If (mCC.Carte.OpenRaster.IsActive) Then
                        mCC.Carte.OpenRaster.GetFirstActiveRaster.RemoveAllLocks()
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Menu pour la gestion des Traces
        ''' </summary>
        Public Shared Sub SetMenuTrace(ByVal miTrace As MyMenuItem, ByVal CC As GPSControl)
            mCC = CC
            ' Three entries share one handler: index 0 draws the track management view, 1 the
            ' activation view, 2 creates a new track.
            Dim mc As New EventHandler(AddressOf MenuTraces_Click)
            miTrace.MenuItems.Add(New MyMenuItem("Gestion des traces", "Reseau", mc))
            miTrace.MenuItems.Add(New MyMenuItem("Activation", "ValiderVert", mc))
            miTrace.MenuItems.Add(New MyMenuItem("Créer une trace", "ReseauAdd", mc))
        End Sub

        ''' <summary>
        ''' Menu pour la gestion de la trace active
        ''' </summary>
        Public Shared Sub SetMenuCouchesTraceActive(ByVal miTrace As MyMenuItem, ByVal CC As GPSControl)
            mCC = CC
            ' All eight entries share one handler, so their order defines the actions in
            ' MenuTraceActive_Click.
            Dim mc As New EventHandler(AddressOf MenuTraceActive_Click)
            miTrace.MenuItems.Add(New MyMenuItem("Enregistrer la trace", "Reseau", mc))
            miTrace.MenuItems.Add(New MyMenuItem("Propriétés", "Reseau", mc))
            miTrace.MenuItems.Add(New MyMenuItem("Profil", "Courbe", mc))
            miTrace.MenuItems.Add(New MyMenuItem("Attributs", "DatabaseConnect", mc))
            miTrace.MenuItems.Add(New MyMenuItem("Annotations", "Texte", mc))
            miTrace.MenuItems.Add(New MyMenuItem("Supprimer", "Supprimer", mc))
            miTrace.MenuItems.Add(New MyMenuItem("Zoomer", "Loupe", mc))
            miTrace.MenuItems.Add(New MyMenuItem("Tableaux ...", "TableAttributs", mc))
            ' The table header at index 7 is filled by SetMenuTableau; MenuTraceActive_Click has
            ' no case for 7, so clicking the header only opens its submenu.
            SetMenuTableau(miTrace.MenuItems(7), mCC)
        End Sub

        Private Shared Sub MenuTraces_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Example: clicking "Créer une trace" gives Index 2 and calls CreerTrace on mCC.
            Select Case DirectCast(sender, MenuItem).Index
                Case 0 : mCC.DessinTraces()
                Case 1 : mCC.ActivationTraces()
                Case 2 : mCC.CreerTrace()
            End Select
        End Sub

        Private Shared Sub MenuTraceActive_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Indexes 0 to 6 follow the order of the items added in SetMenuCouchesTraceActive,
            ' from saving the track to zooming on the selected track.
            Select Case DirectCast(sender, MenuItem).Index
                Case 0 : mCC.SaveTrace()
                Case 1 : mCC.ProprietesTraces()
                Case 2 : mCC.ProfilTraces()
                Case 3 : mCC.AttributsTrace()
                Case 4 : mCC.MarkTraces()
                Case 5 : mCC.SupprimerTrace()
                Case 6 : mCC.ZoomSelectedTrace()
            End Select
        End Sub

#End Region

#Region "Méthodes de définitions des menus Outils, Donnees et Aide"

        ''' <summary>
        ''' Items at 0, 5 and 6 become submenu headers; the separator at index 9 pushes the
        ''' clipboard, undo, redo and proxy entries to indexes 10 to 13.
        ''' </summary>
        Public Shared Sub SetMenuOutils(ByVal miOutils As MyMenuItem, ByVal CC As GPSControl)

            mCC = CC
            Dim mc As New EventHandler(AddressOf MenuOutils_Click)

            miOutils.MenuItems.Add(New MyMenuItem("Modes", "FlecheNormale", mc))
            miOutils.MenuItems.Add(New MyMenuItem("Titres", "Texte", mc))
            miOutils.MenuItems.Add(New MyMenuItem("Echelle", "Echelle", mc))
            miOutils.MenuItems.Add(New MyMenuItem("Bousole", "FlecheNord", mc))
            miOutils.MenuItems.Add(New MyMenuItem("Encarts", "Loupe", mc))
            miOutils.MenuItems.Add(New MyMenuItem("Rasters", "Bitmap", mc))
            miOutils.MenuItems.Add(New MyMenuItem("Symboles", "Symboles", mc))
            miOutils.MenuItems.Add(New MyMenuItem("Mise en page", "MiseEnPage", mc))
            miOutils.MenuItems.Add(New MyMenuItem("Afficher / Masquer les Calques", "Calques", mc))
            miOutils.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Sep))

            ' Ctrl+C, Ctrl+Z and Ctrl+Y are bound here, so these keys trigger the menu actions
            ' while the menu is active.
            miOutils.MenuItems.Add(New MyMenuItem("Copier la carte dans le presse papier", "Bitmap", mc, Shortcut.CtrlC))
            miOutils.MenuItems.Add(New MyMenuItem("Annuler", "Undo", mc, Shortcut.CtrlZ))
            miOutils.MenuItems.Add(New MyMenuItem("Refaire", "Redo", mc, Shortcut.CtrlY))
            miOutils.MenuItems.Add(New MyMenuItem("Paramétrage du proxy", "Internet", mc))

            ' Submenus are filled only after all items are added, so MenuItems(0), (5) and (6)
            ' refer to Modes, Rasters and Symboles.
            SetMenuModes(miOutils.MenuItems(0), mCC)
            SetMenuCouchesRasters(miOutils.MenuItems(5), mCC)
            SetMenuSymboles(miOutils.MenuItems(6), mCC)

        End Sub

        Public Shared Sub SetMenuSymboles(ByVal miSym As MyMenuItem, ByVal CC As GPSControl)
            mCC = CC
            ' Index 0 opens symbol drawing and index 1 the symbol library, as MenuSymbol_Click
            ' expects.
            Dim mc As New EventHandler(AddressOf MenuSymbol_Click)
            miSym.MenuItems.Add(New MyMenuItem("Dessiner des symboles", "Symboles", mc))
            miSym.MenuItems.Add(New MyMenuItem("Bibliothèque de symboles", "Librairies", mc))
        End Sub

        Public Shared Sub SetMenuModes(ByVal miModes As MyMenuItem, ByVal CC As GPSControl)
            mCC = CC
            ' Seven modes in a fixed order; MenuModes_Click maps index 0 to normal and 1 to hand,
            ' 2 to 4 to the zoom variants, 5 to distance measurement and 6 to moving the map
            ' frame.
            Dim mc As New EventHandler(AddressOf MenuModes_Click)
            miModes.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu161"), "FlecheNormale", mc))
            miModes.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu154"), "Main", mc))
            miModes.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu162"), "Loupe", mc))
            miModes.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu152"), "LoupePlus", mc))
            miModes.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu153"), "LoupeMoins", mc))
            miModes.MenuItems.Add(New MyMenuItem("Calcul de distances", "Distance", mc))
            miModes.MenuItems.Add(New MyMenuItem("Déplacement du cadre de la carte", "Main", mc))
        End Sub

        Public Shared Sub SetMenuCouchesRasters(ByVal miRasters As MyMenuItem, ByVal CC As GPSControl)
            mCC = CC
            Dim mc As New EventHandler(AddressOf MenuCouchesRasters_Click)
            ' The first entry uses the StyleItem constructor with a localized label and no image
            ' name, unlike the second.
            miRasters.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, LANG.GetString("Carte.Menu100"), mc))
            miRasters.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu101"), "Bitmap", mc))
        End Sub

        Private Shared Sub MenuSymbol_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Select Case DirectCast(sender, MenuItem).Index
                Case 0 : mCC.GestionSymbol()
                Case 1 : mCC.GestionBibliothequeSymbol()
            End Select
        End Sub

        Private Shared Sub MenuOutils_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            ' Indexes 0, 5 and 6 are submenu headers and 9 is the separator, so they have no case
            ' here.
            Select Case DirectCast(sender, MenuItem).Index
                Case 1 : mCC.Titres()
                Case 2 : mCC.Echelle()
                Case 3 : mCC.GestionFlecheNord()
                Case 4 : mCC.DessinEncarts()
                Case 7 : mCC.MiseEnPage()
                Case 8 : mCC.AfficherMasquerCalques()
                Case 10
                    Try
                        ' The copy is skipped when mCarte is Nothing, and any exception from
                        ' building the bitmap or writing the clipboard is shown in a message box
                        ' instead of propagating.
                        If mCC.mCarte IsNot Nothing Then
                            Clipboard.SetDataObject(mCC.mCarte.GetBitmap())
                        End If
                    Catch ex As Exception
                        System.Windows.Forms.MessageBox.Show(ex.Message)
                    End Try
                Case 11 : mCC.Undo()
                Case 12 : mCC.Redo()
                Case 13
                    ' The proxy dialog is modal; Using disposes the form once it closes.
                    Using frm As New ProxyInternet
                        frm.ShowDialog()
                    End Using
            End Select

        End Sub

        Private Shared Sub MenuModes_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Select Case DirectCast(sender, MenuItem).Index
                Case 0 : mCC.PassageModeNormal()
                Case 1 : mCC.PassageModeMain()
                Case 2
                    ' Index 2 calls ZoomFactor, while indexes 3 and 4 switch to zoom mode with
                    ' ZoomSens.Agrandir or ZoomSens.Reduire.
                    mCC.ZoomFactor()
                Case 3
                    mCC.PassageModeZoom(ZoomSens.Agrandir)
                Case 4
                    mCC.PassageModeZoom(ZoomSens.Reduire)
                Case 5 : mCC.PassageModeDistanceLignes()
                Case 6 : mCC.PassageModeDeplacementPucesCarte()

            End Select
        End Sub

        Private Shared Sub MenuCouchesRasters_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Index 0 opens raster management and index 1 georeferences an image.
            Select Case DirectCast(sender, MenuItem).Index
                Case 0 : mCC.GestionRasters()
                Case 1 : mCC.GeoReferencerImage()
            End Select
        End Sub

#End Region

#Region "Menu transformation des coordonnées"

        Public Shared Sub SetMenuCoordonnees(ByVal miTrans As MyMenuItem, ByVal CC As GPSControl)
            mCC = CC
            Dim smpc As New EventHandler(AddressOf SubMenuProjection_Click)
            Dim mtc As New EventHandler(AddressOf MenuTransformation_Click)
            ' The Projections header gets no handler, so clicking it only opens its submenu; the
            ' three transformation entries share mtc and sit at indexes 1 to 3, matching
            ' MenuTransformation_Click.
            miTrans.MenuItems.Add(New MyMenuItem("Projections", "Distance", Nothing))
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, "Définir des coordonnées", mtc))
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, "Ajuster à la taille de la page", mtc))
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, "Ajuster à la taille du cadre", mtc))
            miTrans.MenuItems.Item(0).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu142"), "Distance", smpc))
            miTrans.MenuItems.Item(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, LANG.GetString("Carte.Menu143"), smpc))
            miTrans.MenuItems.Item(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, LANG.GetString("Carte.Menu144"), smpc))
            miTrans.MenuItems.Item(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, LANG.GetString("Carte.Menu145"), smpc))
            miTrans.MenuItems.Item(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, LANG.GetString("Carte.Menu146"), smpc))
            ' The separator takes index 5 of the Projections submenu, so the four entries added
            ' after it sit at indexes 6 to 9.
            miTrans.MenuItems.Item(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Sep))
            miTrans.MenuItems.Item(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, LANG.GetString("Carte.Menu147"), smpc))
            miTrans.MenuItems.Item(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, LANG.GetString("Carte.Menu148"), smpc))
            miTrans.MenuItems.Item(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, LANG.GetString("Carte.Menu149"), smpc))
            miTrans.MenuItems.Item(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, LANG.GetString("Carte.Menu206"), smpc))
        End Sub

        Private Shared Sub MenuTransformation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Index 1 defines coordinates, 2 fits the map to the page and 3 fits it to the frame;
            ' index 0 is the Projections header and falls through.
            Select Case DirectCast(sender, MenuItem).Index
                Case 1
                    mCC.DefinirCoordonnees()
                Case 2
                    mCC.AjusterRapport()
                Case 3
                    ' The frame fit uses the client size of the control's parent, passed with
                    ' True.
                    mCC.AjusterPage(mCC.Parent.ClientSize, True)
            End Select
        End Sub

        Private Shared Sub SubMenuProjection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Indexes 0 to 4 match the entries added before the separator: projection choice, then
            ' creation of a projection, datum, ellipsoid and country.
            Select Case DirectCast(sender, MenuItem).Index
                Case 0 : mCC.Projection()
                Case 1 : mCC.CreerProjection()
                Case 2 : mCC.CreerDatum()
                Case 3 : mCC.CreerEllipse()
                Case 4 : mCC.CreerPays()
            End Select
        End Sub

#End Region

#Region "Menu des outils tableaux"

        ''' <summary>
        ''' Takes no control and never assigns mCC, so the table submenu and its clicks use whatever
        ''' control an earlier Set call stored; call it after one of them.
        ''' </summary>
        Public Shared Sub SetMenuDonnees(ByVal miDon As MyMenuItem)

            Dim mc As New EventHandler(AddressOf MenuDonnees_Click)

            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu4"), "TableAttributsProprietes", mc))
            miDon.MenuItems.Add(New MyMenuItem("Tableaux ...", "TableAttributs", mc))
            ' The table header is at index 1; passing mCC back into SetMenuTableau reassigns the
            ' field to the same control.
            SetMenuTableau(miDon.MenuItems(1), mCC)
            ' Separators take indexes 2, 6 and 8, so the entries after them sit at 3 to 5, 7 and
            ' 9.
            miDon.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Sep))
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu5"), "TableAttributsExcel", mc))
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu6"), "SQL", mc))
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu7"), "TableAttributs", mc))
            miDon.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Sep))
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu8"), "TableAttributsExcel", mc))
            miDon.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Sep))
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu9"), "VariableAnalyse", mc))

        End Sub

        Public Shared Sub SetMenuTableau(ByVal miTab As MyMenuItem, ByVal CC As GPSControl)

            ' Reassigns mCC, which also redirects every menu built earlier to this control.
            mCC = CC
            Dim mc As New EventHandler(AddressOf MenuTableaux_Click)

            miTab.MenuItems.Add(New MyMenuItem("Gestion des tableaux", "TableAttributs", mc))
            miTab.MenuItems.Add(New MyMenuItem("Tableau des intervalles (graphique actif)", "Sigma", mc))
            miTab.MenuItems.Add(New MyMenuItem("Importer une table", "TableAttributs", mc))

        End Sub

        Private Shared Sub MenuTableaux_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Index 0 draws the table management view, 1 builds an interval table from the active
            ' track graph, 2 imports a table.
            Select Case DirectCast(sender, MenuItem).Index
                Case 0 : mCC.DessinTableaux()
                Case 1 : mCC.CreerTableauFromTraceGraph()
                Case 2 : mCC.CreerTableauFromTable()
            End Select
        End Sub

#End Region

    End Class

End Namespace
