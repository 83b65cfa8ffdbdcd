' Builds the map control's right-click popup menu and handles clicks on its zoom submenu.
' MenuZOOM_Click picks an action from the clicked item's position: it either switches the
' control's mode or switches mode and then runs a one-off zoom around the mouse. ContexteMenuCarte
' builds a new ContextMenu on each call and fills it in four stages: fixed sections set up by
' MenuCarte.MyMenuManager, a layer-activation submenu listing every key of the map's five layer
' collections, and a submenu for the group type read from mPanelDC. It then replaces P's menu with
' the new one. CopieImageIL16 supplies bitmap copies from IL16 for the submenu icons.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Parseur.FileIO
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Layouts
Imports SELRAZO.Carte.Tableaux

Partial Public Class CartesControl

    Inherits System.Windows.Forms.UserControl
    '------------------------------------------------------------------------------------
#Region "CONTEXTE+"

#Region "CARTE"



#End Region

#End Region

    '---Mon pointeur sur l'objet cartes --------------------

#Region "CONTEXTE+"
#Region "LISTES"

#Region "IMAGELISTS"
#End Region

#End Region

#End Region

#Region "EVENEMENTS+"

#Region "ZOOM"

    ''' <summary>
    ''' Zoom submenu handler. The item's Index selects the action, so the order of items in the zoom
    ''' menu must stay 0 enlarge, 1 reduce, 2 hand, 3 selection, 4 normal; any other index does
    ''' nothing. sender must be a MenuItem, or DirectCast throws.
    ''' </summary>
    Private Sub MenuZOOM_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' With no selection list set, the click is ignored entirely, and the mode does not change.
        If mSelectedIDs Is Nothing Then Exit Sub
        Select Case DirectCast(sender, MenuItem).Index
            Case 0
                ' The mode is switched before zooming, so the control is already in the matching
                ' zoom mode when the temporary MyZoom object acts.
                Me.PassageModeZoom(ZoomSens.Agrandir)
                ' A short-lived MyZoom in Zoom mode performs one zoom step centred on
                ' Cursor.Position, which is in screen coordinates, and is disposed at once.
                With New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                    .ZoomReduireAgrandir(Cursor.Position.X, Cursor.Position.Y, ZoomSens.Agrandir, True)
                    .Dispose()
                End With
            Case 1
                ' Same sequence as the enlarge case, but in the Reduire direction for both the
                ' mode change and the zoom step.
                Me.PassageModeZoom(ZoomSens.Reduire)
                With New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                    .ZoomReduireAgrandir(Cursor.Position.X, Cursor.Position.Y, ZoomSens.Reduire, True)
                    .Dispose()
                End With
            Case 2
                ' Cases 2 to 4 only change the interaction mode and do not zoom.
                Me.PassageModeMain()
            Case 3
                Me.PassageModeSelection()
            Case 4
                Me.PassageModeNormal()
        End Select
    End Sub

#End Region

#End Region

#Region "MENU CONTEXTE+"
#Region "METHODES (MENU CONTEXTE CARTE)"

    ''' <summary>
    ''' Rebuilds the whole popup menu from the current map and group state, so it must run again
    ''' whenever layers or the selected group change. The first nine items are looked up by fixed
    ''' index (0 to 8) right after each Add. Inserting an item among them means shifting every later
    ''' index.
    ''' </summary>
    Private Sub ContexteMenuCarte()
        'MENU POPUP 
        Dim mn As New ContextMenu
        mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu54"), "Nouveau", Nothing)) ' Menu nouveau
        ' MyMenuManager fills in the submenu of the item just added at index 0. Each following
        ' pair works the same way with the next index.
        MenuCarte.MyMenuManager.SetMenuFichier(mn.MenuItems(0), Me)

        mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Valeurs", "TableAttributs", Nothing)) 'Menu valeur
        MenuCarte.MyMenuManager.SetMenuValeur(mn.MenuItems(1), Me)

        mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Attributs", "TableAttributs", Nothing)) 'Menu attributs
        MenuCarte.MyMenuManager.SetMenuAttributs(mn.MenuItems(2), Me)

        mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Analyses et diagrammes", "Barres3D", Nothing)) 'Menu analyses
        MenuCarte.MyMenuManager.SetMenuAnalyses(mn.MenuItems(3), Me)

        mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu55"), Nothing)) 'Menu de carte
        MenuCarte.MyMenuManager.SetMenuCarte(mn.MenuItems(4), Me)

        mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, "Couches")) 'Menu couches

        MenuCarte.MyMenuManager.SetMenuCouches(mn.MenuItems(5), Me)

        mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Coordonnées", "Distance", Nothing)) 'Menu coordonnees
        MenuCarte.MyMenuManager.SetMenuCoordonnees(mn.MenuItems(6), Me)

        mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Outils", "FlecheNormale", Nothing)) 'Menu outils
        MenuCarte.MyMenuManager.SetMenuOutils(mn.MenuItems(7), Me)

        mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Données", "TableAttributs", Nothing)) 'Menu donnees
        ' Unlike the other sections, the data menu is set up without a reference to this control.
        MenuCarte.MyMenuManager.SetMenuDonnees(mn.MenuItems(8))

        ' ICI ON GERE L'affichage du menu  contextuel des COUCHES
        Dim nt As Integer = mCarte.mReseaux.Count + mCarte.mPolygones.Count + mCarte.mVilles.Count + mCarte.mCercles.Count + mCarte.mFlux.Count
        ' nt is the total number of layers across the five collections. For example, 2 polygon
        ' layers and nothing else gives nt = 2, which produces the separator, the activation item
        ' and a single polygon title with two children. When nt is 0, neither the separator nor
        ' the activation item is added.
        If nt > 0 Then
            mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur)) 'barre de séparation
            ' The layer-activation entry is added as the last item so the next line can fetch it
            ' by Count - 1.
            mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Activation de couche", "Calques", Nothing))

            ' menuCouche holds the activation submenu. Each layer-type block below adds a title
            ' item to it and then hangs that type's layer names under that title.
            Dim menuCouche As SELRAZO.Windows.Forms.MyMenuItem = mn.MenuItems(mn.MenuItems.Count - 1)
            ' Menu Polygones
            If mCarte.mPolygones.Count > 0 Then
                ' The title is added first on purpose. The loop below adds children to the last
                ' item of menuCouche, which must be this title.
                menuCouche.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu73")))
                For Each de As DictionaryEntry In mCarte.mPolygones
                    ' Each layer key becomes a child item labelled with CStr(de.Key) and wired to
                    ' the polygon-layer handler. Items appear in the collection's enumeration
                    ' order.
                    menuCouche.MenuItems.Item(menuCouche.MenuItems.Count - 1).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, CStr(de.Key), AddressOf Me.MenuCouchePolys_Click))
                Next
            End If

            ' Menu Réseaux
            If mCarte.mReseaux.Count > 0 Then
                ' Network layers follow the same title-then-children pattern, wired to
                ' MenuCoucheReseaux_Click.
                menuCouche.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu74")))
                For Each de As DictionaryEntry In mCarte.mReseaux
                    menuCouche.MenuItems.Item(menuCouche.MenuItems.Count - 1).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, CStr(de.Key), AddressOf Me.MenuCoucheReseaux_Click))
                Next
            End If

            ' Menu Villes
            If mCarte.mVilles.Count > 0 Then
                ' Point layers from mVilles use the same pattern, wired to MenuCouchePoints_Click.
                menuCouche.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu75")))
                For Each de As DictionaryEntry In mCarte.mVilles
                    menuCouche.MenuItems.Item(menuCouche.MenuItems.Count - 1).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, CStr(de.Key), AddressOf Me.MenuCouchePoints_Click))
                Next
            End If

            ' Menu Cercles
            If mCarte.mCercles.Count > 0 Then
                ' Circle layers, wired to MenuCoucheCercles_Click.
                menuCouche.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu118")))
                For Each de As DictionaryEntry In mCarte.mCercles
                    menuCouche.MenuItems.Item(menuCouche.MenuItems.Count - 1).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, CStr(de.Key), AddressOf Me.MenuCoucheCercles_Click))
                Next
            End If

            ' Menu Flux
            If mCarte.mFlux.Count > 0 Then
                ' Flow layers, wired to MenuCoucheFlux_Click. A type with no layers gets no title,
                ' so the positions of the titles depend on which collections are non-empty.
                menuCouche.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu120")))
                For Each de As DictionaryEntry In mCarte.mFlux
                    menuCouche.MenuItems.Item(menuCouche.MenuItems.Count - 1).MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, CStr(de.Key), AddressOf Me.MenuCoucheFlux_Click))
                Next
            End If
        End If

        ' The group type comes from the text of mPanelDC.ListeGroupe, parsed as a TypeDeParent
        ' name. Text that is not a member name, including empty text, makes Enum.Parse throw.
        ' Carte, and any member not listed below, adds no type submenu.
        Select Case CType([Enum].Parse(GetType(SELRAZO.Carte.Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
            Case TypeDeParent.Carte
            Case TypeDeParent.Point
                ' The type submenu is appended after everything else and fetched back as the last
                ' item.
                mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Points", "Points", Nothing))
                Dim mm As SELRAZO.Windows.Forms.MyMenuItem = mn.MenuItems(mn.MenuItems.Count - 1)

                ' One handler serves every clickable item of the points submenu, so changing the
                ' order of these items changes what each position means to that handler.
                Dim mEvent As EventHandler = AddressOf MenuPOINTS_Click

                ' Icons are fresh copies taken from IL16, so each menu item owns its own bitmap.
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu57"), CopieImageIL16(73), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu58"), CopieImageIL16(67), mEvent))
                ' The label joins two localized fragments around the current group name from
                ' mPanelDC.NomGroupe.
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu59") & mPanelDC.NomGroupe.Text & Lang.GetString("CarteControl.Menu60"), mEvent)) 'Ajouter un point dans :
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu61") & mPanelDC.NomGroupe.Text & Lang.GetString("CarteControl.Menu62"), CopieImageIL16(65), mEvent)) 'Editer Les Points
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu63"), mEvent)) 'Supprimer tous les points
                ' The points submenu is the only one with this extra item, so it has ten entries
                ' while the other four type submenus have nine.
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu116"), mEvent)) 'Invertir
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu121"), mEvent)) 'Figer(fixer) la couche
            Case TypeDeParent.Cercle
                ' The circle submenu mirrors the points layout. Apart from its first label, it
                ' reuses the same localized keys, without the extra Menu116 item.
                mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Cercles", "Cercles", Nothing))
                Dim mm As SELRAZO.Windows.Forms.MyMenuItem = mn.MenuItems(mn.MenuItems.Count - 1)

                Dim mEvent As EventHandler = AddressOf MenuCERCLES_Click

                ' Only the first label differs from the points version. The icons at indices 73
                ' and 67 are the same.
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu119"), CopieImageIL16(73), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu58"), CopieImageIL16(67), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu59") & mPanelDC.NomGroupe.Text & Lang.GetString("CarteControl.Menu60"), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu61") & mPanelDC.NomGroupe.Text & Lang.GetString("CarteControl.Menu62"), CopieImageIL16(65), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu63"), mEvent)) 'Supprimer
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu121"), mEvent)) 'Figer(fixer) la couche
            Case TypeDeParent.Polygone
                ' The polygon submenu keeps the same nine-slot layout but uses its own creation
                ' and edit labels.
                mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Polygônes", "Polygone", Nothing))
                Dim mm As SELRAZO.Windows.Forms.MyMenuItem = mn.MenuItems(mn.MenuItems.Count - 1)

                Dim mEvent As EventHandler = AddressOf MenuPOLYS_Click

                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu64"), CopieImageIL16(73), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                ' Creation uses icon 65 here, while the network and flow submenus use 66 for the
                ' same slot.
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu65"), CopieImageIL16(65), mEvent)) 'Créer un Polygône
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu59") & mPanelDC.NomGroupe.Text & Lang.GetString("CarteControl.Menu60"), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur)) 'barre de séparation
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu66") & mPanelDC.NomGroupe.Text & Lang.GetString("CarteControl.Menu62"), CopieImageIL16(65), mEvent)) 'modifier un polygone
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu63"), mEvent)) 'Supprimer
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu121"), mEvent)) 'Figer(fixer) la couche
            Case TypeDeParent.Reseau
                ' The network submenu follows the polygon layout, with its own labels and handler.
                mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Réseaux", "Reseau", Nothing))
                Dim mm As SELRAZO.Windows.Forms.MyMenuItem = mn.MenuItems(mn.MenuItems.Count - 1)

                Dim mEvent As EventHandler = AddressOf MenuRESEAUX_Click

                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu67"), CopieImageIL16(73), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu68"), CopieImageIL16(66), mEvent)) 'Créer un réseau
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu59") & mPanelDC.NomGroupe.Text & Lang.GetString("CarteControl.Menu60"), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu69") & mPanelDC.NomGroupe.Text & Lang.GetString("CarteControl.Menu62"), CopieImageIL16(65), mEvent)) 'modifier un réseau
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu63"), mEvent)) 'Supprimer
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu121"), mEvent)) 'Figer(fixer) la couche
            Case TypeDeParent.Flux
                ' The flow submenu follows the same nine-slot layout with MenuFLUX_Click.
                mn.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Flux", "Flux", Nothing))
                Dim mm As SELRAZO.Windows.Forms.MyMenuItem = mn.MenuItems(mn.MenuItems.Count - 1)

                Dim mEvent As EventHandler = AddressOf MenuFLUX_Click

                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu70"), CopieImageIL16(73), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu71"), CopieImageIL16(66), mEvent)) 'Créer un Flux
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu59") & mPanelDC.NomGroupe.Text & Lang.GetString("CarteControl.Menu60"), mEvent))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu72") & mPanelDC.NomGroupe.Text & Lang.GetString("CarteControl.Menu62"), CopieImageIL16(65), mEvent)) 'modifier un Flux
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Separateur))
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu63"), mEvent)) 'Supprimer
                mm.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem(SELRAZO.Windows.Forms.MyMenuItem.StyleItem.Titre1, Lang.GetString("CarteControl.Menu121"), mEvent)) 'Figer(fixer) la couche
        End Select

        ' The old menu is kept aside so it can be disposed only after P has switched to the new
        ' one; P never holds a disposed menu.
        Dim ancienMenu As ContextMenu = P.ContextMenu
        P.ContextMenu = mn
        ' On the first build there is no previous menu, hence the Nothing check.
        If ancienMenu IsNot Nothing Then ancienMenu.Dispose()

    End Sub

    ''' <summary>
    ''' Returns a new Bitmap built from the IL16 image at index. The image taken from the list is
    ''' disposed by Using once the copy exists, so callers own only the returned bitmap. An index
    ''' outside the list's range throws.
    ''' </summary>
    Private Function CopieImageIL16(ByVal index As Integer) As Bitmap
        Using img As Image = IL16.Images.Item(index)
            Return New Bitmap(img)
        End Using
    End Function

#End Region

#End Region

End Class
