' Builds the right-click menus for each kind of object on the map: tables, reports, images,
' insets, titles, scale, north arrow, GPS graphs, GPS info, annotations, and the IA legends and
' graphs. Each ContexteMenu method creates a fresh ContextMenu and fills it with MyMenuItem
' entries. It then assigns that menu to P.ContextMenu, replacing the previous one, so the builder
' matching the object must run before the menu opens. Movable objects get a first "Ancrage" entry
' whose submenu SetDockMenu fills, wired to a separate anchoring handler. Every other entry of a
' menu raises one shared click handler, so handlers must tell entries apart from the sender.
Imports System.Drawing.Drawing2D
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Images
Imports SELRAZO.Carte.Base.Shapes
Imports SELRAZO.Carte.Graph
Imports SELRAZO.Carte.GPS
Imports SELRAZO.Carte.Tableau
Imports SELRAZO.Config
Imports SELRAZO.Editeur
Imports SELRAZO.Parseur.Lexer
Imports SELRAZO.Windows.Forms

Partial Public Class CartesControl
    Inherits UserControl
    Implements ICarteControl


#Region "Evènements"


#Region "Menus Contextuels"


    '''<summary>Menu contextuel sur tableau</summary>
    Sub ContexteMenuTableau()

        ' One handler serves every entry here, so MenuTableau_Click must identify the clicked
        ' entry from the sender. The second string argument cannot do it alone:
        ' "TableAttributsProrpietes" is passed for three entries and "Supprimer" for two.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuTableau_Click)
        Dim myMenu As ContextMenu = New ContextMenu()
        'Attributs des cellules
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés de la cellule", "TableAttributsProrpietes", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés des cellules de la colonne", "TableAttributsColonne", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés des cellules de la ligne", "TableAttributsLigne", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés des cellules du tableau", "TableAttributsProrpietes", Choix, Shortcut.None))
        ' Separator entries take only the style and no handler, so clicking them raises nothing.
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Separator))
        'Tableau
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés du tableau", "TableAttributsProrpietes", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer le tableau", "Supprimer", Choix, Shortcut.None))

        ' The column entries are appended straight after the table entries with no separator, so
        ' they show as part of the same bottom group.
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés de la colonne", "TableAttributsColonne", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer la colonne", "Supprimer", Choix, Shortcut.None))

        ' Assigning replaces whatever menu P carried; the table menu stays until another
        ' ContexteMenu method runs.
        P.ContextMenu = myMenu

    End Sub


    '''<summary>Menu contextuel sur données de type rapport</summary>
    Friend Sub ContexteMenuRapport()
        ' Report entries take their labels from Lang.GetString keys rather than literal text,
        ' through the overload whose first argument is the item style.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuRapport_Click)

        Dim myMenu As ContextMenu = New ContextMenu()
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu6"), Choix, Shortcut.None))
        ' The two separators split the four entries into groups of one, two and one.
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Separator))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu7"), Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu8"), Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Separator))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu9"), Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Sub

    '''<summary>Menu contextuel sur Image</summary>
    Public Function ContexteMenuIMAGE()
        ' Two handlers are needed: Choix for the image's own entries, and ChoixAncre only for the
        ' anchoring submenu that SetDockMenu builds.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuImage_Click)
        Dim ChoixAncre As EventHandler = New EventHandler(AddressOf MenuAncrageImage_Click)
        Dim myMenu As ContextMenu = New ContextMenu()

        ' The anchoring entry must be added first, because the next line reaches it as
        ' MenuItems(0) of a fresh menu. Adding another entry ahead of it would hang the anchoring
        ' submenu under the wrong parent. The entry itself carries Choix, while its children carry
        ' ChoixAncre.
        myMenu.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage de l'image", "Grouper", Choix, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0), ChoixAncre)


        ' The properties, delete and legend-group entries all go to MenuImage_Click.
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés", "Bitmap", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer", "Supprimer", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Groupe de légendes", "Grouper", Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Function

    '''<summary>Menu contextuel sur graphiques</summary>
    Function ContexteMenuGRAPHIQUE()
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuGraphique_Click)
        Dim myMenu As ContextMenu = New ContextMenu()
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés", "ValiderVert", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Editer", "Barres3D", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer", "Supprimer", Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Function

    '''<summary>Menu contextuel sur encart</summary>
    Function ContexteMenuENCART()
        ' Same pattern as the image menu: MenuEncart_Click for the inset's own entries,
        ' MenuAncrageEncart_Click for the positions under the first entry.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuEncart_Click)
        Dim ChoixAncre As EventHandler = New EventHandler(AddressOf MenuAncrageEncart_Click)
        Dim myMenu As ContextMenu = New ContextMenu()

        myMenu.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage de l'encart", "Grouper", Choix, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0), ChoixAncre)


        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés", "Loupe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer", "Supprimer", Choix, Shortcut.None))
        ' Among the anchored menus, a refresh entry appears only here and in the two GPS graph
        ' menus.
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Rafraîchir", "Rafraichir", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Groupe de légendes", "Grouper", Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Function

    '''<summary>Menu contextuel sur titre</summary>
    Function ContexteMenuTitre()
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuTitre_Click)
        Dim ChoixAncre As EventHandler = New EventHandler(AddressOf MenuAncrageTitre_Click)
        Dim myMenu As ContextMenu = New ContextMenu()

        myMenu.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage du titre", "Grouper", Choix, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0), ChoixAncre)


        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés", "Texte", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Masquer", "Supprimer", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Groupe de légendes", "Grouper", Choix, Shortcut.None))

        P.ContextMenu = myMenu
    End Function

    ''' <summary>
    ''' Builds the scale menu with the same layout as the title and north-arrow menus: anchoring
    ''' submenu, properties, hide and legend group. MenuEchelle_Click and MenuAncrageEchelle_Click
    ''' are its handlers.
    ''' </summary>
    Function ContexteMenuEchelle()
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuEchelle_Click)
        Dim ChoixAncre As EventHandler = New EventHandler(AddressOf MenuAncrageEchelle_Click)
        Dim myMenu As ContextMenu = New ContextMenu()


        myMenu.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage de l'échelle", "Grouper", Choix, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0), ChoixAncre)

        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés", "Echelle", Choix, Shortcut.None))
        ' Hiding the scale passes its own second argument, "SupprimerEchelle", where the title's
        ' hide entry passes "Supprimer".
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Masquer", "SupprimerEchelle", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Groupe de légendes", "Grouper", Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Function

    '''<summary>Menu contextuel sur flèche du nord</summary>
    Function ContexteMenuFlecheNord()
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuFlecheNord_Click)
        Dim ChoixAncre As EventHandler = New EventHandler(AddressOf MenuAncrageFlecheNord_Click)
        Dim myMenu As ContextMenu = New ContextMenu()


        ' Again the anchoring entry is index 0 of a fresh menu, which is what the SetDockMenu call
        ' below depends on.
        myMenu.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage de la bousole", "Grouper", Choix, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0), ChoixAncre)

        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés", "FlecheNord", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Masquer", "SupprimerFlecheNord", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Groupe de légendes", "Grouper", Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Function

    '''<summary>Menu contextuel sur graphique gps</summary>
    Function ContexteMenuGRAPHGPS_()
        ' The GPS graph has two builders, this one and ContexteMenuGRAPHGPS, wired to the same
        ' pair of handlers. MenuGraphGPS_Click therefore receives entries from both layouts and
        ' cannot rely on an entry's position.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuGraphGPS_Click)
        Dim ChoixAncre As EventHandler = New EventHandler(AddressOf MenuAncrageGraphGPS_Click)
        Dim myMenu As ContextMenu = New ContextMenu()

        myMenu.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage du graphique", "Grouper", Choix, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0), ChoixAncre)

        ' In this layout, graph and trace entries follow each other with no separator, and the
        ' trace has no zoom or activate entry.
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés du graphique", "Barre3D", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés de la trace", "Loupe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Profil de la trace", "Courbe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer la trace", "Supprimer", Choix, Shortcut.None))
        ' Deleting the trace and hiding the graph both pass "Supprimer", so only the label tells
        ' them apart.
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Masquer le graphique", "Supprimer", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Rafraîchir", "Rafraichir", Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Function

    '''<summary>Menu contextuel sur infos gps</summary>
    Function ContexteMenuInfosGPS_()
        ' Both info builders, this one and ContexteMenuInfosGPS, send clicks to
        ' MenuInfosGPS_Click; this variant lists the trace entries first and puts hiding the info
        ' last.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuInfosGPS_Click)
        Dim myMenu As ContextMenu = New ContextMenu()

        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés de la trace", "Loupe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Profil de la trace", "Courbe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer la trace", "Supprimer", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Masquer les infos", "Supprimer", Choix, Shortcut.None))

        P.ContextMenu = myMenu
    End Function

    '''<summary>Menu contextuel sur graphique gps</summary>
    Function ContexteMenuGRAPHGPS()
        ' Graph entries come first, then a separator, then the trace entries, including the zoom
        ' and activate entries that ContexteMenuGRAPHGPS_ lacks.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuGraphGPS_Click)
        Dim ChoixAncre As EventHandler = New EventHandler(AddressOf MenuAncrageGraphGPS_Click)
        Dim myMenu As ContextMenu = New ContextMenu()

        myMenu.MenuItems.Add(New SELRAZO.Windows.Forms.MyMenuItem("Ancrage du graphique", "Grouper", Choix, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0), ChoixAncre)

        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés du graphique", "Barre3D", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Masquer le graphique", "Supprimer", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Rafraîchir", "Rafraichir", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Separator))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés de la trace", "Valider", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Zoomer sur la trace", "Loupe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Activer la trace", "ValiderVert", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Profil de la trace", "Courbe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer la trace", "Supprimer", Choix, Shortcut.None))

        P.ContextMenu = myMenu
    End Function

    '''<summary>Menu contextuel sur infos gps</summary>
    Function ContexteMenuInfosGPS()
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuInfosGPS_Click)

        Dim myMenu As ContextMenu = New ContextMenu()
        ' Hiding the info block comes first and the trace entries follow the separator, the
        ' reverse of ContexteMenuInfosGPS_.
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Masquer les infos", "Supprimer", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Separator))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés de la trace", "Valider", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Zoomer sur la trace", "Loupe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Activer la trace", "ValiderVert", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Profil de la trace", "Courbe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer la trace", "Supprimer", Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Function

    '''<summary>Menu contextuel sur annotations gps</summary>
    Function ContexteMenuAnnotationGPS()
        ' Annotation and annotation-group entries sit above the separator. Below it come five
        ' trace entries like those of the GPS graph and info menus, all raising
        ' MenuANNOTATION_Click.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuANNOTATION_Click)

        Dim myMenu As ContextMenu = New ContextMenu()
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriété de l'annotation", "Etiquette", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés du groupe d'annotations", "Etiquette", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer le groupe d'annotations", "Supprimer", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Separator))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés de la trace", "Valider", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Zoomer sur la trace", "Loupe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Activer de la trace", "ValiderVert", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Profil de la trace", "Courbe", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer la trace", "Supprimer", Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Function


    ''' <summary>
    ''' Fills an existing entry m with a submenu of eleven entries, all raising h: bring to front,
    ''' send to back, floating, and eight anchor positions. Callers pass the anchoring entry they
    ''' just added. Calling this twice on the same entry would add the eleven entries a second time.
    ''' </summary>
    Friend Sub SetDockMenu(m As MenuItem, h As EventHandler)
        ' These first two entries change stacking order rather than position, yet they raise the
        ' same handler h as the anchor positions.
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Mettre au premier plan", "BringToFront", h, Shortcut.None))
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Mettre en arrière plan", "SendToBack", h, Shortcut.None))

        ' Floating and the eight edge or corner positions follow, each with its own second
        ' argument, for example "AncrageHautDroite" for top right.
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Flottant", "AncrageFlottant", h, Shortcut.None))
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Haut", "AncrageHaut", h, Shortcut.None))
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Haut à droite", "AncrageHautDroite", h, Shortcut.None))
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Haut à gauche", "AncrageHautGauche", h, Shortcut.None))
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Bas", "AncrageBas", h, Shortcut.None))
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Bas à droite", "AncrageBasDroite", h, Shortcut.None))
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Bas à gauche", "AncrageBasGauche", h, Shortcut.None))
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Gauche", "AncrageGauche", h, Shortcut.None))
        m.MenuItems.Add(New Windows.Forms.MyMenuItem("Droite", "AncrageDroite", h, Shortcut.None))
    End Sub

    '''<summary>Menu contextuel sur graphiques</summary>
    Friend Sub ContexteMenuGraph()

        ' One handler serves the chart's own entries, but anchoring uses two handlers, one for the
        ' legend and one for the chart, each behind its own sub-entry.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuGraph_Click)

        Dim ChoixAncreLegende As EventHandler = New EventHandler(AddressOf MenuAncrageDockableLegende_Click)
        Dim ChoixAncreGraph As EventHandler = New EventHandler(AddressOf MenuAncrageDockableGraph_Click)

        Dim myMenu As ContextMenu = New ContextMenu()

        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Ancrage de la légende", "Grouper", Choix, Shortcut.None))

        ' This "Légende" entry has Nothing as handler; it only holds the legend's anchoring
        ' submenu.
        myMenu.MenuItems(0).MenuItems.Add(New Windows.Forms.MyMenuItem("Légende", "Legende", Nothing, Shortcut.None))
        ' MenuItems(0).MenuItems(0) is the "Légende" entry added just above. The sub-entries must
        ' keep this order because SetDockMenu receives them by index.
        SetDockMenu(myMenu.MenuItems(0).MenuItems(0), ChoixAncreLegende)

        ' "Graphique" becomes sub-entry index 1 and gets the chart's anchoring positions through
        ' ChoixAncreGraph.
        myMenu.MenuItems(0).MenuItems.Add(New Windows.Forms.MyMenuItem("Graphique", "Histogramme", Nothing, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0).MenuItems(1), ChoixAncreGraph)

        ' Labels here mix Lang.GetString keys and literal text, but every entry outside the
        ' anchoring submenus raises MenuGraph_Click.
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu12"), Choix, Shortcut.None))

        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu114"), Choix, Shortcut.None))


        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(Lang.GetString("CarteControl.Menu13"), "Histogramme", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Editer le graphique", "Histogramme", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Réinitialiser le graphique", "Histogramme", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem(MyMenuItem.StyleItem.Item, "Texte personnalisé des items", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Groupe de légendes", "Grouper", Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Sub
    '''<summary>Menu contextuel sur legende IA</summary>
    Friend Sub ContexteMenuLegendeIA()
        ' Single-anchor pattern: anchoring submenu on the first entry, then label, properties,
        ' hide, drawing and legend-group entries, all raising MenuLegendeIA_Click.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuLegendeIA_Click)
        Dim ChoixAncre As EventHandler = New EventHandler(AddressOf MenuAncrageDockableLegendeIA_Click)
        Dim myMenu As ContextMenu = New ContextMenu()
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Ancrage de la légende", "Grouper", Choix, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0), ChoixAncre)
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Libelle de la couche", "Texte", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés de la légende", "Legende", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Masquer la légende", "Lunettes", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Dessin et gestion", "Polygone", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Groupe de légendes", "Grouper", Choix, Shortcut.None))
        P.ContextMenu = myMenu
    End Sub

    '''<summary>Menu contextuel sur graphiques IA</summary>
    Friend Sub ContexteMenuGraphIA()

        ' Same two-level anchoring as ContexteMenuGraph, but with the diagram's own anchoring
        ' handlers and MenuGraphIA_Click for the other entries.
        Dim Choix As EventHandler = New EventHandler(AddressOf MenuGraphIA_Click)

        Dim ChoixAncreLegende As EventHandler = New EventHandler(AddressOf MenuAncrageDockableDiagrammeLegende_Click)
        Dim ChoixAncreGraph As EventHandler = New EventHandler(AddressOf MenuAncrageDockableDiagrammeGraph_Click)

        Dim myMenu As ContextMenu = New ContextMenu()

        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Ancrage", "Grouper", Choix, Shortcut.None))

        ' As in the chart menu, "Légende" must be added before "Graphique" so that indexes 0 and
        ' 1, used with SetDockMenu, match.
        myMenu.MenuItems(0).MenuItems.Add(New Windows.Forms.MyMenuItem("Légende", "Legende", Nothing, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0).MenuItems(0), ChoixAncreLegende)

        myMenu.MenuItems(0).MenuItems.Add(New Windows.Forms.MyMenuItem("Graphique", "Histogramme", Nothing, Shortcut.None))
        SetDockMenu(myMenu.MenuItems(0).MenuItems(1), ChoixAncreGraph)

        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés de la légende", "Disques", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Propriétés du graphique", "Histogramme", Choix, Shortcut.None))
        myMenu.MenuItems.Add(New Windows.Forms.MyMenuItem("Groupe de légendes", "Grouper", Choix, Shortcut.None))
        ' Like every builder here, the finished menu replaces P's current one rather than merging
        ' with it.
        P.ContextMenu = myMenu
    End Sub

#End Region


#End Region


End Class
