' Builds the GPS window's drop-down menus and routes their clicks to one shared GPSControl. Each
' SetMenu method that takes a control fills a menu item with localized entries, wires each entry
' to a click handler and stores that control in the shared field. The control passed last
' therefore serves every menu already built, because the handlers read the field only when
' clicked. Nested submenus are filled by calling another SetMenu method on an entry just added.
' Every handler finds the clicked entry from its position in its parent's item list, with
' separators counted, so the order of the Add calls and the Case numbers must change together.
Option Explicit On
Imports System.Windows.Forms
Imports Selrazo
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Couches
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Carte.Couches.Rasters.MyOpenStreetMap

Namespace Couches.Traces

Partial Public Class MyMenuManager

    ''' <summary>
    ''' The single control that every click handler calls. Each builder that takes a control
    ''' replaces it, and the handlers read it at click time rather than capturing it when the menu
    ''' is built.
    ''' </summary>
    Private Shared mCC As GPSControl
    ''' <summary>
    ''' Reads and writes the same field the menu builders set, so assigning it redirects every
    ''' existing menu entry to another control without rebuilding any menu.
    ''' </summary>
    Public Shared Property CarteControl() As GPSControl
        Get
            Return mCC
        End Get
        Set(ByVal value As GPSControl)
            mCC = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the file menu as four submenus at indices 0 to 3 (open, save, background maps,
    ''' print), a separator at 4 and two closing entries at 5 and 6. The submenu headers also get
    ''' MenuFichier_Click, which has no case for 0 to 3, so clicking a header only opens it. The
    ''' background submenu at index 2 is filled by SetMenuFond, which stores the same control again.
    ''' </summary>
    Public Shared Sub SetMenuFichier(ByVal miFile As Windows.Forms.MyToolStripMenuItem, ByVal CC As GPSControl)
        mCC = CC
        miFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.1"), AddressOf MenuFichier_Click, Keys.None))
        ' The first open entry carries Ctrl+O. Both open entries share one handler, which tells
        ' them apart only by index 0 or 1.
        DirectCast(miFile.DropDownItems(0), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.1.1Bis"), AddressOf MenuFichierOpen_Click, Keys.O Or Keys.Control))
        DirectCast(miFile.DropDownItems(0), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.1.1"), AddressOf MenuFichierOpen_Click, Keys.None))
        miFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.7"), AddressOf MenuFichier_Click, Keys.None))
        DirectCast(miFile.DropDownItems(1), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.3.2"), AddressOf MenuFichierSave_Click, Keys.None))
        DirectCast(miFile.DropDownItems(1), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.7.1"), AddressOf MenuFichierSave_Click, Keys.None))
        miFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.3"), AddressOf MenuFichier_Click, Keys.None))
        SetMenuFond(DirectCast(miFile.DropDownItems(2), Windows.Forms.MyToolStripMenuItem), mCC)
        miFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.3"), AddressOf MenuFichier_Click, Keys.None))
        DirectCast(miFile.DropDownItems(3), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.3.1"), AddressOf MenuFichierPrint_Click, Keys.None))
        DirectCast(miFile.DropDownItems(3), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.3.2"), AddressOf MenuFichierPrint_Click, Keys.None))
        DirectCast(miFile.DropDownItems(3), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.3.3"), AddressOf MenuFichierPrint_Click, Keys.None))
        miFile.DropDownItems.Add(New ToolStripSeparator())
        miFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.4"), AddressOf MenuFichier_Click, Keys.None))
        miFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1.5"), AddressOf MenuFichier_Click, Keys.None))
    End Sub

    ''' <summary>
    ''' Index 0 goes through MenuOuvreCARTE, which asks for a file first and checks that it exists.
    ''' Index 1 calls the control's OuvreGPX directly.
    ''' </summary>
    Private Shared Sub MenuFichierOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                MenuOuvreCARTE()
            Case 1
                mCC.OuvreGPX()
        End Select
    End Sub
    ''' <summary>
    ''' Index 0 saves the map and index 1 the traces, following the order of the two Add calls in
    ''' SetMenuFichier's save submenu.
    ''' </summary>
    Private Shared Sub MenuFichierSave_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                mCC.EnregistrerCarte()
            Case 1
                mCC.SaveTraces()
        End Select
    End Sub
    ''' <summary>
    ''' Indices 0, 1 and 2 call the control's print-configuration, preview and print routines, in
    ''' the order the three print entries were added.
    ''' </summary>
    Private Shared Sub MenuFichierPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                mCC.ConfigImprimerCARTE()
            Case 1
                mCC.ApercuImprimerCARTE()
            Case 2
                mCC.ImprimerCARTE()
        End Select
    End Sub
    ''' <summary>
    ''' Only indices 5 and 6 act. Index 5 closes the form that contains the control, and index 6
    ''' closes the form returned by its AppliForm property. Index 4 is the separator.
    ''' </summary>
    Private Shared Sub MenuFichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 5
                mCC.ParentForm.Close()
            Case 6
                mCC.AppliForm.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Shows a file dialog filtered with the localized Filtre.1 text and passes the chosen path to
    ''' the overload below. A cancelled dialog does nothing.
    ''' </summary>
    Public Shared Sub MenuOuvreCARTE()
        Dim A As New OpenFile
        A.Filter = LANGMESSAGES.GetStringByNumber("Filtre.1")
        If A.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            MenuOuvreCARTE(A.FileName)
        End If
    End Sub
    ''' <summary>
    ''' A path that does not exist is ignored without any message. Otherwise the control loads the
    ''' file and is then brought to the front of its container's z-order.
    ''' </summary>
    Public Shared Sub MenuOuvreCARTE(ByVal Path As String)
        If IO.File.Exists(Path) Then
            mCC.OuvreMIC(Path)
            mCC.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Adds ten tile-source entries with fixed English text and Bitmap as a second argument, then
    ''' one localized entry at index 10. MenuRasters_Click depends on this order: indices 0 to 9
    ''' select a tile type and 10 acts on the active raster. Inserting an entry anywhere here shifts
    ''' every later case.
    ''' </summary>
    Public Shared Sub SetMenuFond(ByVal miFond As Windows.Forms.MyToolStripMenuItem, ByVal CC As GPSControl)
        mCC = CC
        miFond.DropDownItems.Add(New MyToolStripMenuItem("Open Street Map ...", "Bitmap", AddressOf MenuRasters_Click, Keys.None))
        miFond.DropDownItems.Add(New MyToolStripMenuItem("Map Quest Routes ...", "Bitmap", AddressOf MenuRasters_Click, Keys.None))
        miFond.DropDownItems.Add(New MyToolStripMenuItem("Map Quest Satellite ...", "Bitmap", AddressOf MenuRasters_Click, Keys.None))
        miFond.DropDownItems.Add(New MyToolStripMenuItem("Virtual Earth Roads ...", "Bitmap", AddressOf MenuRasters_Click, Keys.None))
        miFond.DropDownItems.Add(New MyToolStripMenuItem("Virtual Earth Satellite ...", "Bitmap", AddressOf MenuRasters_Click, Keys.None))
        miFond.DropDownItems.Add(New MyToolStripMenuItem("Virtual Earth Hybride ...", "Bitmap", AddressOf MenuRasters_Click, Keys.None))
        miFond.DropDownItems.Add(New MyToolStripMenuItem("Here Satellite ...", "Bitmap", AddressOf MenuRasters_Click, Keys.None))
        miFond.DropDownItems.Add(New MyToolStripMenuItem("Here Terrain ...", "Bitmap", AddressOf MenuRasters_Click, Keys.None))
        miFond.DropDownItems.Add(New MyToolStripMenuItem("Here Hybrid ...", "Bitmap", AddressOf MenuRasters_Click, Keys.None))
        miFond.DropDownItems.Add(New MyToolStripMenuItem("Here Roads ...", "Bitmap", AddressOf MenuRasters_Click, Keys.None))
        miFond.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.3.1"), AddressOf MenuRasters_Click, Keys.None))
    End Sub
    ''' <summary>
    ''' Indices 0 to 5 pass their tile type to the control's ActiveOpenStreetMap, and indices 6 to 9
    ''' pass theirs to OpenStreetMap.
    ''' </summary>
    Private Shared Sub MenuRasters_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                mCC.ActiveOpenStreetMap(TileTypeEnum.OpenStreetMap)
            Case 1
                mCC.ActiveOpenStreetMap(TileTypeEnum.MapQuestRoads)
            Case 2
                mCC.ActiveOpenStreetMap(TileTypeEnum.MapQuestSatellite)
            Case 3
                mCC.ActiveOpenStreetMap(TileTypeEnum.VirtualEarthRoads)
            Case 4
                mCC.ActiveOpenStreetMap(TileTypeEnum.VirtualEarthAerial)
            Case 5
                mCC.ActiveOpenStreetMap(TileTypeEnum.VirtualEarthHybrid)
            Case 6
                mCC.OpenStreetMap(TileTypeEnum.HereSatellite)
            Case 7
                mCC.OpenStreetMap(TileTypeEnum.HereTerrain)
            Case 8
                mCC.OpenStreetMap(TileTypeEnum.HereHybride)
            Case 9
                mCC.OpenStreetMap(TileTypeEnum.HereRoads)
            Case 10
                ' Acts only while the map's OpenRaster reports itself active; it then clears every
                ' lock on the first active raster. When no raster is active, index 10 changes
                ' nothing.
                If mCC.Carte.OpenRaster.IsActive Then mCC.Carte.OpenRaster.GetFirstActiveRaster.RemoveAllLocks()
        End Select
    End Sub

    ''' <summary>
    ''' Adds three trace entries, which MenuTraces_Click dispatches at indices 0 to 2 in this Add
    ''' order.
    ''' </summary>
    Public Shared Sub SetMenuTrace(ByVal miTrace As Windows.Forms.MyToolStripMenuItem, ByVal CC As GPSControl)
        mCC = CC
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.6.1"), AddressOf MenuTraces_Click, Keys.None))
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.6.2"), AddressOf MenuTraces_Click, Keys.None))
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.6.3"), AddressOf MenuTraces_Click, Keys.None))
    End Sub
    ''' <summary>
    ''' Builds the active-trace menu: seven action entries at 0 to 6, then a table submenu at index
    ''' 7 that SetMenuTableau fills with the same control. MenuTraceActive_Click has no case 7, so
    ''' clicking that header only opens its submenu.
    ''' </summary>
    Public Shared Sub SetMenuCouchesTraceActive(ByVal miTrace As Windows.Forms.MyToolStripMenuItem, ByVal CC As GPSControl)
        mCC = CC
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.7"), AddressOf MenuTraceActive_Click, Keys.None))
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.1"), AddressOf MenuTraceActive_Click, Keys.None))
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.2"), AddressOf MenuTraceActive_Click, Keys.None))
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.3"), AddressOf MenuTraceActive_Click, Keys.None))
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.4"), AddressOf MenuTraceActive_Click, Keys.None))
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.5"), AddressOf MenuTraceActive_Click, Keys.None))
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.6"), AddressOf MenuTraceActive_Click, Keys.None))
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.8"), AddressOf MenuTraceActive_Click, Keys.None))
        SetMenuTableau(DirectCast(miTrace.DropDownItems(7), MyToolStripMenuItem), mCC)
    End Sub
    ''' <summary>
    ''' The index order matches SetMenuTrace: drawing traces, activating traces, then creating a
    ''' trace.
    ''' </summary>
    Private Shared Sub MenuTraces_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                mCC.DessinTraces()
            Case 1
                mCC.ActivationTraces()
            Case 2
                mCC.CreerTrace()
        End Select
    End Sub
    ''' <summary>
    ''' Each case calls the shared control with no argument. Indices follow the Add order in
    ''' SetMenuCouchesTraceActive, starting with save at 0 and ending with zoom to the selected
    ''' trace at 6.
    ''' </summary>
    Private Shared Sub MenuTraceActive_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                mCC.SaveTrace()
            Case 1
                mCC.ProprietesTraces()
            Case 2
                mCC.ProfilTraces()
            Case 3
                mCC.AttributsTrace()
            Case 4
                mCC.MarkTraces()
            Case 5
                mCC.SupprimerTrace()
            Case 6
                mCC.ZoomSelectedTrace()
        End Select
    End Sub

    ''' <summary>
    ''' Builds the tools menu: nine entries at 0 to 8, a separator at 9 and four entries at 10 to
    ''' 13. Entries 10 to 12 carry Ctrl+C, Ctrl+Z and Ctrl+Y. The three submenus are filled at the
    ''' end and are reached by index once every entry exists.
    ''' </summary>
    Public Shared Sub SetMenuOutils(ByVal miOutils As Windows.Forms.MyToolStripMenuItem, ByVal CC As GPSControl)
        mCC = CC
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1"), AddressOf MenuOutils_Click, Keys.None))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.2"), AddressOf MenuOutils_Click, Keys.None))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.3"), AddressOf MenuOutils_Click, Keys.None))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.4"), AddressOf MenuOutils_Click, Keys.None))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.5"), AddressOf MenuOutils_Click, Keys.None))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.10"), AddressOf MenuOutils_Click, Keys.None))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.11"), AddressOf MenuOutils_Click, Keys.None))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.6"), AddressOf MenuOutils_Click, Keys.None))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.12"), AddressOf MenuOutils_Click, Keys.None))
        miOutils.DropDownItems.Add(New ToolStripSeparator())
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.7"), AddressOf MenuOutils_Click, Keys.Control Or Keys.C))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.8"), AddressOf MenuOutils_Click, Keys.Control Or Keys.Z))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.9"), AddressOf MenuOutils_Click, Keys.Control Or Keys.Y))
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.13"), AddressOf MenuOutils_Click, Keys.None))

        ' Indices 0, 5 and 6 hold the modes, raster-layer and symbol submenus. MenuOutils_Click
        ' has no case for them, so their headers only open their submenus.
        SetMenuModes(DirectCast(miOutils.DropDownItems(0), MyToolStripMenuItem), mCC)
        SetMenuCouchesRasters(DirectCast(miOutils.DropDownItems(5), MyToolStripMenuItem), mCC)
        SetMenuSymboles(DirectCast(miOutils.DropDownItems(6), MyToolStripMenuItem), mCC)

    End Sub
    ''' <summary>
    ''' Adds two entries, which MenuSymbol_Click maps at index 0 to symbol management and at index 1
    ''' to the symbol library.
    ''' </summary>
    Public Shared Sub SetMenuSymboles(ByVal miSym As Windows.Forms.MyToolStripMenuItem, ByVal CC As GPSControl)
        mCC = CC
        miSym.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.11.1"), AddressOf MenuSymbol_Click, Keys.None))
        miSym.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.11.2"), AddressOf MenuSymbol_Click, Keys.None))
    End Sub
    ''' <summary>
    ''' Adds seven mode entries whose order matches cases 0 to 6 of MenuModes_Click.
    ''' </summary>
    Public Shared Sub SetMenuModes(ByVal miModes As Windows.Forms.MyToolStripMenuItem, ByVal CC As GPSControl)
        mCC = CC
        miModes.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.1"), AddressOf MenuModes_Click, Keys.None))
        miModes.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.2"), AddressOf MenuModes_Click, Keys.None))
        miModes.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.3"), AddressOf MenuModes_Click, Keys.None))
        miModes.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.4"), AddressOf MenuModes_Click, Keys.None))
        miModes.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.5"), AddressOf MenuModes_Click, Keys.None))
        miModes.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.6"), AddressOf MenuModes_Click, Keys.None))
        miModes.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.1.7"), AddressOf MenuModes_Click, Keys.None))
    End Sub
    ''' <summary>
    ''' Adds two entries, which MenuCouchesRasters_Click maps at index 0 to raster management and at
    ''' index 1 to image georeferencing.
    ''' </summary>
    Public Shared Sub SetMenuCouchesRasters(ByVal miRasters As Windows.Forms.MyToolStripMenuItem, ByVal CC As GPSControl)
        mCC = CC
        miRasters.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.10.1"), AddressOf MenuCouchesRasters_Click, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4.10.2"), AddressOf MenuCouchesRasters_Click, Keys.None))
    End Sub

    Private Shared Sub MenuSymbol_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                mCC.GestionSymbol()
            Case 1
                mCC.GestionBibliothequeSymbol()
        End Select
    End Sub
    ''' <summary>
    ''' The index is taken with separators counted, so the four entries after the separator at 9 are
    ''' matched as 10 to 13. Indices 0, 5 and 6 are submenu headers and have no case.
    ''' </summary>
    Private Shared Sub MenuOutils_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim B As Integer = A.GetCurrentParent().Items.IndexOf(A)
        Select Case B
            Case 1
                mCC.Titres()
            Case 2
                mCC.Echelle()
            Case 3
                mCC.GestionFlecheNord()
            Case 4
                mCC.DessinEncarts()
            Case 7
                mCC.MiseEnPage()
            Case 8
                mCC.AfficherMasquerCalques()
            Case 10
                ' A failure while copying is shown, leaving the clipboard unchanged. Nothing is
                ' copied while the map is Nothing.
                Try
                    If mCC.mCarte IsNot Nothing Then
                        Clipboard.SetDataObject(mCC.mCarte.GetBitmap(True))
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            ' Indices 11 and 12 carry Ctrl+Z and Ctrl+Y, so those shortcuts reach the control's
            ' Undo and Redo through these cases.
            Case 11
                mCC.Undo()
            Case 12
                mCC.Redo()
            Case 13
                ' Shows the proxy settings form modally and disposes of it once it closes.
                Dim fp As New Selrazo.Carte.Formes.Configuration.ProxyInternet
                fp.ShowDialog()
                fp.Dispose()
        End Select
    End Sub
    ''' <summary>
    ''' Positions follow SetMenuModes. Indices 3 and 4 enter the same zoom mode and differ only in
    ''' the direction passed, Agrandir or Reduire.
    ''' </summary>
    Private Shared Sub MenuModes_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                mCC.PassageModeNormal()
            Case 1
                mCC.PassageModeMain()
            Case 2
                mCC.ZoomFactor()
            Case 3
                mCC.PassageModeZoom(Fonctions.ZoomSens.Agrandir)
            Case 4
                mCC.PassageModeZoom(Fonctions.ZoomSens.Reduire)
            Case 5
                mCC.PassageModeDistanceLignes()
            Case 6
                mCC.PassageModeDeplacementPucesCarte()
        End Select
    End Sub
    Private Shared Sub MenuCouchesRasters_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim B As Integer = A.GetCurrentParent().Items.IndexOf(A)
        Select Case B
            Case 0
                mCC.GestionRasters()
            Case 1
                mCC.GeoReferencerImage()
        End Select
    End Sub

    ''' <summary>
    ''' Adds the first entry with no click handler; it hosts the projection submenu filled below, so
    ''' the transformation handler acts on indices 1 to 3. The projection submenu gets five entries,
    ''' a separator at index 5, then four more entries at 6 to 9.
    ''' </summary>
    Public Shared Sub SetMenuCoordonnees(ByVal miTrans As Windows.Forms.MyToolStripMenuItem, ByVal CC As GPSControl)
        mCC = CC
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1"), Nothing, Keys.None))
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.2"), AddressOf MenuTransformation_Click, Keys.None))
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.3"), AddressOf MenuTransformation_Click, Keys.None))
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.4"), AddressOf MenuTransformation_Click, Keys.None))
        ' The projection submenu is reached as index 0 after the four entries are added, so the
        ' entry without a handler must stay first.
        Dim miProj As MyToolStripMenuItem = DirectCast(miTrans.DropDownItems(0), MyToolStripMenuItem)
        miProj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.1"), AddressOf SubMenuProjection_Click, Keys.None))
        miProj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.2"), AddressOf SubMenuProjection_Click, Keys.None))
        miProj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.3"), AddressOf SubMenuProjection_Click, Keys.None))
        miProj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.4"), AddressOf SubMenuProjection_Click, Keys.None))
        miProj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.5"), AddressOf SubMenuProjection_Click, Keys.None))
        miProj.DropDownItems.Add(New ToolStripSeparator)
        miProj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.6"), AddressOf SubMenuProjection_Click, Keys.None))
        miProj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.7"), AddressOf SubMenuProjection_Click, Keys.None))
        miProj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.8"), AddressOf SubMenuProjection_Click, Keys.None))
        miProj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.5.1.9"), AddressOf SubMenuProjection_Click, Keys.None))
    End Sub

    ''' <summary>
    ''' Index 3 fits the page to the client area of the control's parent container, passing True as
    ''' the second argument.
    ''' </summary>
    Private Shared Sub MenuTransformation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 1
                mCC.DefinirCoordonnees()
            Case 2
                mCC.AjusterRapport()
            Case 3
                mCC.AjusterPage(mCC.Parent.ClientSize, True)
        End Select
    End Sub
    ''' <summary>
    ''' Indices 0 to 4 are the five entries before the separator at 5, and they are matched in their
    ''' Add order.
    ''' </summary>
    Private Shared Sub SubMenuProjection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                mCC.Projection()
            Case 1
                mCC.CreerProjection()
            Case 2
                mCC.CreerDatum()
            Case 3
                mCC.CreerEllipse()
            Case 4
                mCC.CreerPays()
            Case 9
                mCC.GestionFlecheNord()
        End Select
    End Sub

    ''' <summary>
    ''' Unlike the other builders, this one takes no control. The table submenu at index 1 receives
    ''' the field's current value, which SetMenuTableau writes back unchanged, and its entries use
    ''' whatever control the field holds when they are clicked.
    ''' </summary>
    Public Shared Sub SetMenuDonnees(ByVal miDon As Windows.Forms.MyToolStripMenuItem)
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.1"), AddressOf MenuDonnees_Click, Keys.None))
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2.8"), AddressOf MenuDonnees_Click, Keys.None))
        SetMenuTableau(DirectCast(miDon.DropDownItems(1), MyToolStripMenuItem), mCC)
        miDon.DropDownItems.Add(New ToolStripSeparator())
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.2"), AddressOf MenuDonnees_Click, Keys.None))
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.3"), AddressOf MenuDonnees_Click, Keys.None))
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.4"), AddressOf MenuDonnees_Click, Keys.None))
        miDon.DropDownItems.Add(New ToolStripSeparator())
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.5"), AddressOf MenuDonnees_Click, Keys.None))

        miDon.DropDownItems.Add(New ToolStripSeparator())
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.6"), AddressOf MenuDonnees_Click, Keys.None))

    End Sub

    ''' <summary>
    ''' The data menu (SetMenuDonnees); its indices count the table submenu at 1 and the
    ''' separators at 2, 6 and 8: the trace attributes, the Excel, CSV and DBF imports, the SQL
    ''' query wizard, and a table opened in the program's data window.
    ''' </summary>
    Private Shared Sub MenuDonnees_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                ' This case checks for a missing control and does nothing when none is stored.
                If mCC IsNot Nothing Then mCC.AttributsTrace()
            Case 3
                AssistantImportExcelDirect()
            Case 4
                ' The CSV and DBF imports are handed to the map menu manager, each with False as
                ' its argument.
                MenuCarte.MyMenuManager.AssistantImportCSVDirect(False)
            Case 5
                MenuCarte.MyMenuManager.AssistantImportDBFDirect(False)
            Case 7
                ' The query wizard is shown modally. Its Compile event runs the script through
                ' onCompileRequete, and its AffichePGM event goes to the shared program-viewer
                ' handler.
                Dim R As New Global.SELRAZO.Data.AssistREQ
                AddHandler R.Compile, AddressOf onCompileRequete
                AddHandler R.AffichePGM, AddressOf Utilities.Fonctions.EventRaiser.onVisualiserPGM
                R.ShowDialog()
            Case 9
                Dim [OF] As New OpenFile
                [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
                If [OF].ShowDialog = DialogResult.OK AndAlso IO.File.Exists([OF].FileName) Then
                    ' The table is shown in the data part's grid, in a window of its own.
                    Dim F As New Form
                    F.Text = IO.Path.GetFileName([OF].FileName)
                    ' The window is shown before the file is loaded into the grid. It is not
                    ' modal, so the menu click returns while the table window stays open.
                    F.Size = New Size(800, 500)
                    Dim DC As New Global.SELRAZO.Data.DonneeControl
                    DC.Dock = DockStyle.Fill
                    F.Controls.Add(DC)
                    F.Show()
                    DC.OuvreDonnees([OF].FileName)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The query wizard's script is run by the GPS window, with its messages shown.
    ''' </summary>
    Private Shared Sub onCompileRequete(ByVal Code As String)
        ' The script is dropped when no control is stored. Otherwise it is passed on with both
        ' flags set to False.
        If mCC IsNot Nothing Then mCC.onCompile(Code, False, False)
    End Sub

    ''' <summary>
    ''' Shows a file dialog filtered with the localized Filtre.7 text and passes the chosen Excel
    ''' file to the overload below. Cancelling does nothing.
    ''' </summary>
    Public Shared Sub AssistantImportExcelDirect()
        Dim Fichier As New OpenFile()
        Fichier.Filter = LANGMESSAGES.GetStringByNumber("Filtre.7")

        If Fichier.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            AssistantImportExcelDirect(Fichier.FileName)
        End If

    End Sub
    ''' <summary>
    ''' A missing file is ignored without any message. The wizard is modal, so the VisualiserPGM
    ''' handler is detached only after the dialog closes, and the form is then disposed at once.
    ''' </summary>
    Public Shared Sub AssistantImportExcelDirect(ByVal Path As String)
        If IO.File.Exists(Path) Then
            Dim Assist As New Data.Formes.Variables.DonneesImportExcel(Path)
            AddHandler Assist.VisualiserPGM, AddressOf Utilities.Fonctions.EventRaiser.onVisualiserPGM
            Assist.ShowDialog()
            RemoveHandler Assist.VisualiserPGM, AddressOf Utilities.Fonctions.EventRaiser.onVisualiserPGM
            Assist.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Entry texts are looked up in LANGMESSAGES. This builder fills the table submenus of both
    ''' SetMenuCouchesTraceActive and SetMenuDonnees, so reordering its entries changes both menus.
    ''' </summary>
    Public Shared Sub SetMenuTableau(ByVal miTab As Windows.Forms.MyToolStripMenuItem, ByVal CC As GPSControl)
        mCC = CC
        miTab.DropDownItems.Add(New MyToolStripMenuItem(LANGMESSAGES.GetItemByNumber("GPS.2.8.1"), AddressOf MenuTableaux_Click, Keys.None))
        miTab.DropDownItems.Add(New MyToolStripMenuItem(LANGMESSAGES.GetItemByNumber("GPS.2.8.2"), AddressOf MenuTableaux_Click, Keys.None))
        miTab.DropDownItems.Add(New MyToolStripMenuItem(LANGMESSAGES.GetItemByNumber("GPS.2.8.3"), AddressOf MenuTableaux_Click, Keys.None))
    End Sub
    ''' <summary>
    ''' Index 0 draws tables, index 1 builds a table from a trace graph and index 2 builds one from
    ''' a table, following the Add order in SetMenuTableau.
    ''' </summary>
    Private Shared Sub MenuTableaux_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim A As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case A.GetCurrentParent().Items.IndexOf(A)
            Case 0
                mCC.DessinTableaux()
            Case 1
                mCC.CreerTableauFromTraceGraph()
            Case 2
                mCC.CreerTableauFromTable()
        End Select
    End Sub

End Class
End Namespace
