' Builds the right-click menus of the map control for the general view, attribute tables, titles,
' scale bar, north arrow, GPS trace graphs, info boxes, annotations and insets, and routes their
' clicks to actions on the map held in mCarte. Each builder assigns its menu to P.ContextMenu,
' replacing the previous one, so the builder that ran last decides what the user sees. Handlers
' pick the action from the clicked item's Index, so the order in which items are added is part of
' the contract between builders and handlers. Actions that move or change a docked object collect
' the rectangles it covered before and after into mCarte.FilesID, then call RedrawBMPFinalPartiel
' and invalidate P so only those areas are repainted.
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Base.Divers

Namespace Couches.Traces
    Partial Public Class GPSControl
        Inherits System.Windows.Forms.UserControl
        Implements ICarteControl

        '*********************************************************************************************************
        'Declaration des contextes menus relatifs à l'utilisation des couches
        '*********************************************************************************************************
        Public Sub ContexteMenuGeneral()
            ' The top-level items are added in a fixed order and then read back by position 0 to
            ' 5, so inserting an item earlier would hand the wrong parent item to each
            ' MyMenuManager setter.
            Dim MenuP As New ContextMenu
            'Menu Fichier
            MenuP.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Fichier", "Nouveau", Nothing, Shortcut.None))
            MyMenuManager.SetMenuFichier(MenuP.MenuItems(0), Me)
            'Menu GPS
            MenuP.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Trace", "reseau", Nothing, Shortcut.None))
            MyMenuManager.SetMenuTrace(MenuP.MenuItems(1), Me)
            'Menu GPS Trace Active
            MenuP.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Trace active", "reseau", Nothing, Shortcut.None))
            MyMenuManager.SetMenuCouchesTraceActive(MenuP.MenuItems(2), Me)
            'Menu Outils 
            MenuP.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Outils", "FlecheNormale", Nothing, Shortcut.None))
            MyMenuManager.SetMenuOutils(MenuP.MenuItems(3), Me)
            'Menu Coordonnées
            MenuP.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Coordonnées", "Distance", Nothing, Shortcut.None))
            MyMenuManager.SetMenuCoordonnees(MenuP.MenuItems(4), Me)
            'Menu Données attributaires
            MenuP.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Données", "TableAttributs", Nothing, Shortcut.None))
            ' Unlike the other setters here, SetMenuDonnees receives only the menu item and not
            ' this control.
            MyMenuManager.SetMenuDonnees(MenuP.MenuItems(5))

            ' Assigning the menu replaces any menu that another builder in this class set on P.
            P.ContextMenu = MenuP
        End Sub

        ''' <summary>
        ''' Every item shares MenuTableau_Click, which can only tell them apart by their position,
        ''' so reordering these lines changes which action runs.
        ''' </summary>
        Public Sub ContexteMenuTableau()
            Dim HandlerMenuTrace As New EventHandler(AddressOf MenuTableau_Click)

            Dim MenuTableau As New ContextMenu
            MenuTableau.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés de la cellule", "TableAttributsProrpietes", HandlerMenuTrace, Shortcut.None))
            MenuTableau.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés des cellules de la colonne", "TableAttributsColonne", HandlerMenuTrace, Shortcut.None))
            MenuTableau.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés des cellules de la ligne", "TableAttributsLigne", HandlerMenuTrace, Shortcut.None))
            MenuTableau.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés des cellules du tableau", "TableAttributsProrpietes", HandlerMenuTrace, Shortcut.None))
            ' The item built without arguments takes index 4, so the items below it sit at indices
            ' 5 to 8 rather than 4 to 7.
            MenuTableau.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem)
            MenuTableau.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés du tableau", "TableAttributsProrpietes", HandlerMenuTrace, Shortcut.None))
            MenuTableau.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Supprimer le tableau", "Supprimer", HandlerMenuTrace, Shortcut.None))
            MenuTableau.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés de la colonne", "TableAttributsColonne", HandlerMenuTrace, Shortcut.None))
            MenuTableau.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Supprimer la colonne", "Supprimer", HandlerMenuTrace, Shortcut.None))
            P.ContextMenu = MenuTableau
        End Sub

        ''' <summary>
        ''' Item 0 carries the anchoring submenu filled by SetDockMenu, whose entries go to
        ''' MenuAncrageTitre_Click; items 1 to 3 go to MenuTitre_Click, which matches properties,
        ''' hide and legend group by those indices.
        ''' </summary>
        Public Function ContexteMenuTitre()
            Dim HandlerMenuTitre As New EventHandler(AddressOf MenuTitre_Click)
            Dim HandlerMenuAncrageTitre As New EventHandler(AddressOf MenuAncrageTitre_Click)

            'Gestion du menu
            Dim MenuTitre As New ContextMenu
            MenuTitre.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage du titre", "Grouper", HandlerMenuTitre, Shortcut.None))
            ' SetDockMenu must be given item 0 right after it is added, since MenuItems(0) is read
            ' by position.
            SetDockMenu(MenuTitre.MenuItems(0), HandlerMenuAncrageTitre)
            MenuTitre.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés", "Texte", HandlerMenuTitre, Shortcut.None))
            MenuTitre.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Masquer", "Supprimer", HandlerMenuTitre, Shortcut.None))
            MenuTitre.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Groupe de légendes", "Grouper", HandlerMenuTitre, Shortcut.None))
            P.ContextMenu = MenuTitre
        End Function

        ''' <summary>
        ''' Same layout as the title menu: anchoring submenu under item 0 for
        ''' MenuAncrageEchelle_Click, and indices 1 to 3 for properties, hide toggle and the dock
        ''' manager's properties in MenuEchelle_Click.
        ''' </summary>
        Public Function ContexteMenuEchelle()
            Dim HandlerMenuEchelle As New EventHandler(AddressOf MenuEchelle_Click)
            Dim HandlerMenuAncrageEchelle As New EventHandler(AddressOf MenuAncrageEchelle_Click)

            Dim MenuEchelle As New ContextMenu
            MenuEchelle.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage de l'échelle", "Grouper", HandlerMenuEchelle, Shortcut.None))
            SetDockMenu(MenuEchelle.MenuItems(0), HandlerMenuAncrageEchelle)
            MenuEchelle.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés", "Echelle", HandlerMenuEchelle, Shortcut.None))
            MenuEchelle.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Masquer", "SupprimerEchelle", HandlerMenuEchelle, Shortcut.None))
            MenuEchelle.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Groupe d'ancres", "Grouper", HandlerMenuEchelle, Shortcut.None))
            P.ContextMenu = MenuEchelle
        End Function

        ''' <summary>
        ''' Same layout again, with anchoring entries going to MenuAncrageFlecheNord_Click and
        ''' indices 1 to 3 to MenuFlecheNord_Click.
        ''' </summary>
        Public Function ContexteMenuFlecheNord()
            Dim HandlerMenuFlecheNord As New EventHandler(AddressOf MenuFlecheNord_Click)
            Dim HandlerMenuAncrageFlecheNord As New EventHandler(AddressOf MenuAncrageFlecheNord_Click)

            Dim MenuFlecheNord As New ContextMenu
            MenuFlecheNord.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage de la bousole", "Grouper", HandlerMenuFlecheNord, Shortcut.None))
            SetDockMenu(MenuFlecheNord.MenuItems(0), HandlerMenuAncrageFlecheNord)
            MenuFlecheNord.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés", "FlecheNord", HandlerMenuFlecheNord, Shortcut.None))
            MenuFlecheNord.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Masquer", "SupprimerFlecheNord", HandlerMenuFlecheNord, Shortcut.None))
            MenuFlecheNord.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Groupe d'ancres", "Grouper", HandlerMenuFlecheNord, Shortcut.None))
            P.ContextMenu = MenuFlecheNord
        End Function

        ''' <summary>
        ''' Adds eleven entries in the exact order MenuDockableManager expects: index 0 bring to
        ''' front, 1 send to back, 2 floating, then 3 to 10 for top, top-right, top-left, bottom,
        ''' bottom-right, bottom-left, left and right. Every entry shares the handler h, so
        ''' inserting or moving a line here shifts the meaning of every entry after it.
        ''' </summary>
        Friend Sub SetDockMenu(ByVal m As MenuItem, ByVal h As EventHandler)
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Mettre au premier plan", "BringToFront", h, Shortcut.None))
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Mettre en arrière plan", "SendToBack", h, Shortcut.None))
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Flottant", "AncrageFlottant", h, Shortcut.None))
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Haut", "AncrageHaut", h, Shortcut.None))
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Haut à droite", "AncrageHautDroite", h, Shortcut.None))
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Haut à gauche", "AncrageHautGauche", h, Shortcut.None))
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Bas", "AncrageBas", h, Shortcut.None))
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Bas à droite", "AncrageBasDroite", h, Shortcut.None))
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Bas à gauche", "AncrageBasGauche", h, Shortcut.None))
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Gauche", "AncrageGauche", h, Shortcut.None))
            m.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Droite", "AncrageDroite", h, Shortcut.None))

        End Sub

        ''' <summary>
        ''' Items 0 to 3 concern the graph itself and items 5 to 9 the trace it belongs to; the
        ''' argument-less item takes index 4, so the trace actions start at index 5 for
        ''' MenuGraphGPS_Click.
        ''' </summary>
        Public Function ContexteMenuGRAPHGPS()
            Dim HandlerMenuGraphGPS As New EventHandler(AddressOf MenuGraphGPS_Click)
            Dim HandlerMenuAncrageGraphGPS As New EventHandler(AddressOf MenuAncrageGraphGPS_Click)

            Dim MenuGraphInfosGPS As New ContextMenu
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage du graphique", "Grouper", HandlerMenuGraphGPS, Shortcut.None))
            SetDockMenu(MenuGraphInfosGPS.MenuItems(0), HandlerMenuAncrageGraphGPS)
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés du graphique", "Barre3D", HandlerMenuGraphGPS, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Masquer le graphique", "Supprimer", HandlerMenuGraphGPS, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Rafraîchir", "Rafraichir", HandlerMenuGraphGPS, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem)
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés de la trace", "Valider", HandlerMenuGraphGPS, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Zoomer sur la trace", "Loupe", HandlerMenuGraphGPS, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Activer la trace", "ValiderVert", HandlerMenuGraphGPS, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Profil de la trace", "Courbe", HandlerMenuGraphGPS, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Supprimer la trace", "Supprimer", HandlerMenuGraphGPS, Shortcut.None))
            P.ContextMenu = MenuGraphInfosGPS
        End Function

        ''' <summary>
        ''' Index 0 hides the info box; the argument-less item at index 1 pushes the trace actions
        ''' to indices 2 to 6 for MenuInfosGPS_Click.
        ''' </summary>
        Public Function ContexteMenuInfosGPS()
            Dim HandlerMenuInfosGPS As New EventHandler(AddressOf MenuInfosGPS_Click)

            Dim MenuAttributsInfosGPS As New ContextMenu
            MenuAttributsInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Masquer les infos", "Supprimer", HandlerMenuInfosGPS, Shortcut.None))
            MenuAttributsInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem)
            MenuAttributsInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés de la trace", "Valider", HandlerMenuInfosGPS, Shortcut.None))
            MenuAttributsInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Zoomer sur la trace", "Loupe", HandlerMenuInfosGPS, Shortcut.None))
            MenuAttributsInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Activer la trace", "ValiderVert", HandlerMenuInfosGPS, Shortcut.None))
            MenuAttributsInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Profil de la trace", "Courbe", HandlerMenuInfosGPS, Shortcut.None))
            MenuAttributsInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Supprimer la trace", "Supprimer", HandlerMenuInfosGPS, Shortcut.None))
            P.ContextMenu = MenuAttributsInfosGPS
        End Function


        ''' <summary>
        ''' Annotation actions take indices 0 to 2 and trace actions 4 to 8, after the argument-less
        ''' item at index 3, all routed to MenuANNOTATION_Click.
        ''' </summary>
        Public Function ContexteMenuAnnotationGPS()
            Dim HandlerMenuANNOTATION As New EventHandler(AddressOf MenuANNOTATION_Click)

            Dim MenuGraphInfosGPS As New ContextMenu
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriété de l'annotation", "Etiquette", HandlerMenuANNOTATION, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés du groupe d'annotations", "Etiquette", HandlerMenuANNOTATION, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Supprimer le groupe d'annotations", "Supprimer", HandlerMenuANNOTATION, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem)
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés de la trace", "Valider", HandlerMenuANNOTATION, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Zoomer sur la trace", "Loupe", HandlerMenuANNOTATION, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Activer de la trace", "ValiderVert", HandlerMenuANNOTATION, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Profil de la trace", "Courbe", HandlerMenuANNOTATION, Shortcut.None))
            MenuGraphInfosGPS.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Supprimer la trace", "Supprimer", HandlerMenuANNOTATION, Shortcut.None))
            P.ContextMenu = MenuGraphInfosGPS
        End Function

        ''' <summary>
        ''' Follows the title layout: anchoring submenu on item 0 for MenuAncrageEncart_Click, then
        ''' properties, delete and refresh at indices 1 to 3 for MenuEncart_Click.
        ''' </summary>
        Public Function ContexteMenuENCART()
            Dim HandlerMenuEncart As New EventHandler(AddressOf MenuEncart_Click)
            Dim HandlerMenuAncrageEncart As New EventHandler(AddressOf MenuAncrageEncart_Click)

            'Gestion du menu
            Dim MenuEncart As New ContextMenu
            MenuEncart.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage de l'encart", "Grouper", HandlerMenuEncart, Shortcut.None))
            SetDockMenu(MenuEncart.MenuItems(0), HandlerMenuAncrageEncart)
            MenuEncart.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Propriétés", "Loupe", HandlerMenuEncart, Shortcut.None))
            MenuEncart.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Supprimer", "Supprimer", HandlerMenuEncart, Shortcut.None))
            MenuEncart.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Rafraîchir", "Rafraichir", HandlerMenuEncart, Shortcut.None))
            P.ContextMenu = MenuEncart
        End Function

        '*********************************************************************************************************
        'Declaration des Menus Handlers relatifs à l'utilisation des couches
        '*********************************************************************************************************
        Private Sub MenuAncrageEchelle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' Index is the entry's position inside the anchoring submenu built by SetDockMenu,
            ' which MenuDockableManager maps to an action; the scale bar is always the target
            ' here.
            Dim mIndex As Integer = CType(sender, MenuItem).Index
            MenuDockableManager(mIndex, mCarte.mEchelle)
        End Sub

        ''' <summary>
        ''' Toggles rather than hides, so a second call shows the scale bar again. The dock manager
        ''' redraws the scale's area before the final bitmap is rebuilt, and the scale's move mode
        ''' is set back to Normal before Reset and the repaint.
        ''' </summary>
        Public Sub MasquerEchelle()
            mCarte.mEchelle.IsAffiche = Not mCarte.mEchelle.IsAffiche
            mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle)
            mCarte.RedrawBMPFinal()

            mModeECHELLE = ModeDeplacementObjets.Normal
            Reset()
            P.Invalidate()
        End Sub

        Private Sub MenuEchelle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' Index 0 is the anchoring parent, whose actions arrive through
            ' MenuAncrageEchelle_Click instead, so only indices 1 to 3 are handled here.
            Select Case CType(sender, MenuItem).Index
                Case 1
                    Echelle()
                Case 2
                    MasquerEchelle()
                Case 3
                    mCarte.mDockManager.SetProprietes()
            End Select
        End Sub

        Private Sub MenuTitre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

            Select Case CType(sender, MenuItem).Index
                Case 1
                    ' The title is found by hit-testing the stored point mPoint, not the position
                    ' of the menu item; if no title lies there, nothing happens.
                    onTitre = Me.mCarte.mTitre2.GetTitre(mPoint.X, mPoint.Y)
                    If onTitre IsNot Nothing Then
                        ' The map is repainted only when the properties call returns True, while
                        ' onTitre is cleared in both cases.
                        If onTitre.SetProprietes = True Then
                            mCarte.mDockManager.Redraw(mCarte, onTitre)
                            Me.mCarte.RedrawBMPFinal()
                            P.Invalidate()
                        End If
                        onTitre = Nothing
                    End If
                Case 2
                    onTitre = Me.mCarte.mTitre2.GetTitre(mPoint.X, mPoint.Y)
                    If onTitre IsNot Nothing Then
                        ' The title is removed by its Calque, and Redraw then still receives the
                        ' removed title object before the final bitmap is rebuilt.
                        Me.mCarte.mTitre2.Remove(onTitre.Calque)
                        mCarte.mDockManager.Redraw(mCarte, onTitre)
                        Me.mCarte.RedrawBMPFinal()
                        P.Invalidate()
                        onTitre = Nothing
                    End If
                Case 3
                    ' Index 3 opens the dock manager's general properties, not anything specific
                    ' to this title.
                    Me.mCarte.mDockManager.SetProprietes()
            End Select
        End Sub

        Private Sub MenuAncrageTitre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' Same hit test at mPoint as MenuTitre_Click; the submenu entry index is passed on
            ' unchanged and onTitre is reset afterwards.
            onTitre = Me.mCarte.mTitre2.GetTitre(mPoint.X, mPoint.Y)
            If onTitre IsNot Nothing Then
                MenuDockableManager(CType(sender, MenuItem).Index, onTitre)
                onTitre = Nothing
            End If
        End Sub


        Private Sub MenuAncrageFlecheNord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim mIndex As Integer = CType(sender, MenuItem).Index
            ' The north arrow is always the target; the index comes from the SetDockMenu submenu.
            MenuDockableManager(mIndex, mCarte.mFlecheNord)
        End Sub

        Private Sub MenuFlecheNord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Select Case CType(sender, MenuItem).Index
                Case 1
                    GestionFlecheNord()
                Case 2
                    ' Same toggle as MasquerEchelle, but without resetting a move mode or calling
                    ' Reset.
                    mCarte.mFlecheNord.IsAffiche = Not mCarte.mFlecheNord.IsAffiche
                    mCarte.mDockManager.Redraw(mCarte, mCarte.mFlecheNord)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                Case 3
                    mCarte.mDockManager.SetProprietes()
            End Select
        End Sub

        Public Sub MenuBarresOutils_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim MenuBarreOutils As Integer = CType(sender, MenuItem).Index
            ' Only index 1 has an action; any other item in that menu does nothing here.
            Select Case MenuBarreOutils
                Case 1
                    ProprietesBarreOutils()
            End Select
        End Sub

        Public Sub MenuAffichageBarresOutils_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' The item's visible Text is the key passed on, so renaming a menu label changes the
            ' value AfficherBarreOutils receives.
            Dim MenuBarreOutils As String = CType(sender, MenuItem).Text
            AfficherBarreOutils(MenuBarreOutils)
        End Sub

        Private Sub MenuAncrageGraphGPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            ' onGraphGPS holds the graph selected before the menu opened; without one, the
            ' anchoring choice is ignored.
            If onGraphGPS Is Nothing Then Exit Sub
            MenuDockableManager(CType(sender, MenuItem).Index, onGraphGPS)
        End Sub

        ''' <summary>
        ''' Applies one of the eleven SetDockMenu actions to ID and repaints only what moved. It
        ''' snapshots every docked object's bounds before and after the change and pairs them by
        ''' position, so both lists must have the same length and order.
        ''' </summary>
        Sub MenuDockableManager(ByVal index As Integer, ByVal ID As IDockable)
            Dim Bounds1 As Generic.List(Of Rectangle) = mCarte.mDockManager.GetListeBounds()
            Select Case index
                Case 0
                    mCarte.mDockManager.BringTofront(ID)
                    ' For indices 0 and 1 only the z-order changes, so just the objects in ID's
                    ' anchor block are redrawn; the bounds comparison below still runs for these
                    ' cases.
                    mCarte.mDockManager.RedrawByBlock(ID.Ancre)
                Case 1
                    mCarte.mDockManager.SendToBack(ID)
                    mCarte.mDockManager.RedrawByBlock(ID.Ancre)
                Case 2
                    mCarte.mDockManager.SetAncrage(ID, AncreEnum.Flottant)
                Case 3
                    mCarte.mDockManager.SetAncrage(ID, AncreEnum.Haut)
                Case 4
                    mCarte.mDockManager.SetAncrage(ID, AncreEnum.HautDroite)
                Case 5
                    mCarte.mDockManager.SetAncrage(ID, AncreEnum.HautGauche)
                Case 6
                    mCarte.mDockManager.SetAncrage(ID, AncreEnum.Bas)
                Case 7
                    mCarte.mDockManager.SetAncrage(ID, AncreEnum.BasDroite)
                Case 8
                    mCarte.mDockManager.SetAncrage(ID, AncreEnum.BasGauche)
                Case 9
                    mCarte.mDockManager.SetAncrage(ID, AncreEnum.Gauche)
                Case 10
                    mCarte.mDockManager.SetAncrage(ID, AncreEnum.Droite)
            End Select
            ' Taken after the change so each entry can be compared with the one at the same index
            ' in Bounds1.
            Dim Bounds2 As Generic.List(Of Rectangle) = mCarte.mDockManager.GetListeBounds()

            ' FilesID is emptied first so only rectangles from this change are repainted. For each
            ' object whose rectangle changed, both the old and new ones are added: a box moving
            ' from (0,0,100,50) to (300,0,100,50) adds both, so the vacated area and the new area
            ' are redrawn. Unchanged objects add nothing.
            CType(mCarte.FilesID, ArrayList).Clear()
            For i As Integer = 0 To Bounds1.Count - 1
                If Not Bounds1(i).Equals(Bounds2(i)) Then
                    mCarte.AddFilesID(Bounds1(i))
                    mCarte.AddFilesID(Bounds2(i))
                End If
            Next i
            ' The wait cursor covers only the partial rebuild of the final bitmap.
            P.Cursor = Cursors.WaitCursor
            mCarte.RedrawBMPFinalPartiel()
            P.Cursor = Cursors.Default
            P.Invalidate()
        End Sub

        '*********************************************************************************************************
        'Proprietes de traces
        '*********************************************************************************************************
        'Proprietes des graphs GPS

        Private Sub ProprietesGraphTrace(ByVal It As MyTraceGraph)
            ' The dialog works on the graph's parent trace It.oP and on the graph It; its edited
            ' copy is read back from mGraph only when OK is returned.
            Dim TheGPSGraphFRM As New SELRAZO.Carte.Formes.Dessin.Traces.GraphTraceGPS(It.oP, It, False)
            If TheGPSGraphFRM.ShowDialog() = DialogResult.OK Then
                CType(mCarte.FilesID, ArrayList).Clear()

                ' Old areas are collected before the change: all graphs of the trace when
                ' anchoring changed, as recomputing anchoring below may move them all, otherwise
                ' only this graph at index It.Id. The trace itself is looked up in mTracesGPS by
                ' It.oP.ID.
                If TheGPSGraphFRM.HasAncrageChanged = True Then
                    For i As Integer = 0 To mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Count - 1
                        mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Item(i).Bounds)
                    Next
                Else
                    mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Item(It.Id).Bounds)
                End If

                ' The anchor is set through the dock manager before the other properties are
                ' copied onto It and the graph is rebuilt with SetGraph(False).
                mCarte.mDockManager.SetAncrage(It, TheGPSGraphFRM.mGraph.Ancre)
                It.CloneGetProprietesFrom(TheGPSGraphFRM.mGraph)
                It.SetGraph(False)
                P.Cursor = Cursors.WaitCursor
                mCarte.AddFilesID(It.Bounds)
                ' New areas mirror the old ones: after RecalculAncrage every graph's new bounds
                ' are added, otherwise only this graph's again, so FilesID ends up holding both
                ' old and new rectangles.
                If TheGPSGraphFRM.HasAncrageChanged = True Then
                    mCarte.DockManager.RecalculAncrage()
                    For i As Integer = 0 To mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Count - 1
                        mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Item(i).Bounds)
                    Next
                    mCarte.mDockManager.Redraw(mCarte, It)
                Else
                    mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Item(It.Id).Bounds)
                    mCarte.mDockManager.Redraw(mCarte, It)
                End If
                ' One partial rebuild handles all the rectangles collected above, old and new
                ' alike.
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate()
            End If
        End Sub

        Private Sub ProprietesTrace(ByVal It As MyTraceGPS) Implements ICarteControl.ProprietesTrace
            ' The dialog edits a working trace exposed as mTrace; It itself changes only after OK,
            ' when GetProprieteFrom copies the edits back.
            Dim DonneesGPSFRM As New SELRAZO.Carte.Formes.Dessin.Traces.ProprieteTraceGPS(It)
            If DonneesGPSFRM.ShowDialog() = DialogResult.OK Then
                CType(mCarte.FilesID, ArrayList).Clear()
                ' Areas before the change: the trace's own map extent, each visible graph and the
                ' info box; hidden graphs are skipped.
                mCarte.AddFilesID(It.GetCarteBounds().ToRectangle)
                For i As Integer = 0 To It.mGraphs.Count - 1
                    If It.mGraphs(i).IsAffiche Then mCarte.AddFilesID(It.mGraphs(i).Bounds)
                Next
                mCarte.AddFilesID(It.mInfos.mBounds)
                It.GetProprieteFrom(DonneesGPSFRM.mTrace)
                ' The selected graph and info box are re-pointed after the copy, the graph by its
                ' mID position in It.mGraphs and the info box as a fresh clone of It.mInfos, so
                ' they reflect the new properties.
                If onGraphGPS IsNot Nothing Then onGraphGPS = It.mGraphs(onGraphGPS.mID)
                If onInfosGPS IsNot Nothing Then onInfosGPS = CType(It.mInfos.Clone, MyTraceInfo)
                Me.SelectedTrace = It
                ' Areas after the change are added on top of the old ones; the trace's map extent
                ' is added only once, before the copy.
                For i As Integer = 0 To It.mGraphs.Count - 1
                    If It.mGraphs(i).IsAffiche Then mCarte.AddFilesID(It.mGraphs(i).Bounds)
                Next
                mCarte.AddFilesID(It.mInfos.mBounds)
                P.Cursor = Cursors.WaitCursor
                ' The trace is redrawn before the final bitmap is partially rebuilt from FilesID.
                It.Redraw(False)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate()
            End If
        End Sub

        Private Sub ProfilTrace(ByVal It As MyTraceGPS) Implements ICarteControl.ProfilTrace
            ' Same before-and-after pattern as ProprietesTrace, with the profile dialog as the
            ' source of the edited trace.
            Dim ProfilTraceGPSFRM As New SELRAZO.Carte.Formes.Dessin.Traces.ProfilTraceGPS(It)
            If ProfilTraceGPSFRM.ShowDialog() = DialogResult.OK Then
                CType(mCarte.FilesID, ArrayList).Clear()
                mCarte.AddFilesID(It.GetCarteBounds().ToRectangle)
                For i As Integer = 0 To It.mGraphs.Count - 1
                    If It.mGraphs(i).IsAffiche Then mCarte.AddFilesID(It.mGraphs(i).Bounds)
                Next
                mCarte.AddFilesID(It.mInfos.mBounds)
                It.GetProprieteFrom(ProfilTraceGPSFRM.mTrace)
                If onGraphGPS IsNot Nothing Then onGraphGPS = It.mGraphs(onGraphGPS.mID)
                If onInfosGPS IsNot Nothing Then onInfosGPS = CType(It.mInfos.Clone, MyTraceInfo)
                Me.SelectedTrace = It
                For i As Integer = 0 To It.mGraphs.Count - 1
                    If It.mGraphs(i).IsAffiche Then mCarte.AddFilesID(It.mGraphs(i).Bounds)
                    ' Unlike the visible-only bounds on the line above, every graph, hidden or
                    ' not, is refreshed in the dock manager under its Calque.
                    mCarte.mDockManager.RefreshObject(It.mGraphs(i).Calque, It.mGraphs(i))
                Next
                mCarte.AddFilesID(It.mInfos.mBounds)
                P.Cursor = Cursors.WaitCursor
                It.Redraw(False)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate()
            End If
        End Sub

    End Class

End Namespace
