' Builds the right-click menus for the parts of the map control. Each builder creates a new
' ContextMenuStrip, fills it with entries whose text is looked up by key through
' Config.Déclarations.NEWLANG, and assigns it to P.ContextMenuStrip, replacing whatever menu was
' set before. Within one menu, every top-level entry is wired to the same click handler, so those
' entries differ only by their text. Most builders also hang SetDockMenu's eleven anchoring
' choices under an entry, and those choices go to a separate anchoring handler. The builders share
' no state except P, so whichever builder ran last decides which menu P shows.
Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl

#Region "Menu contextuel"
    ''' <summary>
    ''' Report menu with four entries split into three groups by two separators, and no anchoring
    ''' submenu. Separators count as items, so the entry for key Rapport.4 ends up at Items(5), not
    ''' Items(3).
    ''' </summary>
    Friend Sub ContexteMenuRapport()
        ' One handler instance serves all four entries, so the entries can only be told apart
        ' inside MenuRapport_Click.
        Dim h As New EventHandler(AddressOf MenuRapport_Click)
        Dim t_Men As New ContextMenuStrip

        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Rapport.1"), h, Keys.None))
        t_Men.Items.Add(New ToolStripSeparator)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Rapport.2"), h, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Rapport.3"), h, Keys.None))
        t_Men.Items.Add(New ToolStripSeparator)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Rapport.4"), h, Keys.None))

        ' The strip is rebuilt on every call, so the captions reflect the language text that
        ' GetItemByNumber returns at that moment.
        P.ContextMenuStrip = t_Men
    End Sub
    ''' <summary>
    ''' Image menu with four entries. The first entry also opens the anchoring submenu, whose
    ''' choices go to MenuAncrageImage_Click instead of MenuImage_Click.
    ''' </summary>
    Public Function ContexteMenuIMAGE() As Object
        Dim Fct As New EventHandler(AddressOf MenuImage_Click)
        Dim Ancre As New EventHandler(AddressOf MenuAncrageImage_Click)
        Dim t_Men As New ContextMenuStrip

        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Image.1"), Fct, Keys.None))
        ' Items(0) exists only because the first Add ran just before. Moving this call above that
        ' Add would index an empty collection. Moving it after later Adds would still target the
        ' first entry, since Items(0) does not change.
        SetDockMenu(t_Men.Items(0), Ancre)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Image.2"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Image.3"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Image.4"), Fct, Keys.None))

        P.ContextMenuStrip = t_Men

    End Function
    ''' <summary>
    ''' Chart menu with three entries, all on MenuGraphique_Click, and no anchoring submenu.
    ''' </summary>
    Public Function ContexteMenuGRAPHIQUE() As Object
        Dim Fct As New EventHandler(AddressOf MenuGraphique_Click)
        Dim t_Men As New ContextMenuStrip
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Graphique.1"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Graphique.2"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Graphique.3"), Fct, Keys.None))

        P.ContextMenuStrip = t_Men
    End Function
    ''' <summary>
    ''' Inset menu with five entries. The first entry carries the anchoring submenu, wired to
    ''' MenuAncrageEncart_Click.
    ''' </summary>
    Public Function ContexteMenuENCART() As Object
        Dim Fct As New EventHandler(AddressOf MenuEncart_Click)
        Dim Ancre As New EventHandler(AddressOf MenuAncrageEncart_Click)
        Dim t_Men As New ContextMenuStrip

        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Encart.1"), Fct, Keys.None))
        SetDockMenu(t_Men.Items(0), Ancre)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Encart.2"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Encart.3"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Encart.4"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Encart.5"), Fct, Keys.None))

        P.ContextMenuStrip = t_Men
    End Function
    ''' <summary>
    ''' Title menu with the same layout as the image menu: four entries, with anchoring under the
    ''' first, which goes to MenuAncrageTitre_Click.
    ''' </summary>
    Public Function ContexteMenuTitre() As Object
        Dim Fct As New EventHandler(AddressOf MenuTitre_Click)
        Dim Ancre As New EventHandler(AddressOf MenuAncrageTitre_Click)
        Dim t_Men As New ContextMenuStrip

        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Titre.1"), Fct, Keys.None))
        SetDockMenu(t_Men.Items(0), Ancre)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Titre.2"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Titre.3"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Titre.4"), Fct, Keys.None))

        P.ContextMenuStrip = t_Men
    End Function
    ''' <summary>
    ''' Scale menu with four entries. The anchoring submenu under the first entry reports to
    ''' MenuAncrageEchelle_Click.
    ''' </summary>
    Public Function ContexteMenuEchelle() As Object
        Dim Fct As New EventHandler(AddressOf MenuEchelle_Click)
        Dim Ancre As New EventHandler(AddressOf MenuAncrageEchelle_Click)
        Dim t_Men As New ContextMenuStrip

        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Echelle.1"), Fct, Keys.None))
        SetDockMenu(t_Men.Items(0), Ancre)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Echelle.2"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Echelle.3"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Echelle.4"), Fct, Keys.None))

        P.ContextMenuStrip = t_Men
    End Function
    ''' <summary>
    ''' North-arrow menu with four entries. Its captions come from the keys spelled Bousole, so any
    ''' new entry must use that spelling to match the existing keys.
    ''' </summary>
    Public Function ContexteMenuFlecheNord() As Object
        Dim Fct As New EventHandler(AddressOf MenuFlecheNord_Click)
        Dim Ancre As New EventHandler(AddressOf MenuAncrageFlecheNord_Click)
        Dim t_Men As New ContextMenuStrip

        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Bousole.1"), Fct, Keys.None))
        SetDockMenu(t_Men.Items(0), Ancre)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Bousole.2"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Bousole.3"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Bousole.4"), Fct, Keys.None))

        P.ContextMenuStrip = t_Men
    End Function
    ''' <summary>
    ''' GPS chart menu with nine entries. Entries 1 to 4 sit above a separator and entries 5 to 9
    ''' below it, and all of them use MenuGraphGPS_Click. Only the first entry gets the anchoring
    ''' submenu, wired to MenuAncrageGraphGPS_Click.
    ''' </summary>
    Public Function ContexteMenuGRAPHGPS() As Object
        Dim Fct As New EventHandler(AddressOf MenuGraphGPS_Click)
        Dim Ancre As New EventHandler(AddressOf MenuAncrageGraphGPS_Click)
        Dim t_Men As New ContextMenuStrip

        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.1"), Fct, Keys.None))
        SetDockMenu(t_Men.Items(0), Ancre)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.2"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.3"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.4"), Fct, Keys.None))
        ' After this separator, the entries for keys GraphGPS.5 to GraphGPS.9 land at Items(5)
        ' through Items(9).
        t_Men.Items.Add(New ToolStripSeparator)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.5"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.6"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.7"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.8"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.9"), Fct, Keys.None))

        P.ContextMenuStrip = t_Men
    End Function
    ''' <summary>
    ''' GPS info menu. It reuses the captions GraphGPS.5 to GraphGPS.9 from the GPS chart menu but
    ''' sends them to MenuInfosGPS_Click, so the same caption can trigger different handlers
    ''' depending on which menu is shown.
    ''' </summary>
    Public Function ContexteMenuInfosGPS() As Object
        Dim Fct As New EventHandler(AddressOf MenuInfosGPS_Click)
        Dim t_Men As New ContextMenuStrip

        ' GraphGPS.10 appears only in this menu and sits alone above the separator. The reused
        ' entries follow at Items(2) through Items(6).
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.10"), Fct, Keys.None))
        t_Men.Items.Add(New ToolStripSeparator)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.5"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.6"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.7"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.8"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.9"), Fct, Keys.None))

        P.ContextMenuStrip = t_Men
    End Function
    ''' <summary>
    ''' Annotation menu with eight entries on MenuANNOTATION_Click. It has no anchoring submenu.
    ''' </summary>
    Public Function ContexteMenuAnnotationGPS() As Object
        Dim Fct As New EventHandler(AddressOf MenuANNOTATION_Click)
        Dim t_Men As New ContextMenuStrip
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.1"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.2"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.3"), Fct, Keys.None))
        ' Entries AnnotationGPS.1 to AnnotationGPS.3 occupy Items(0) to Items(2). The separator
        ' takes Items(3), so AnnotationGPS.4 to AnnotationGPS.8 sit at Items(4) to Items(8).
        t_Men.Items.Add(New ToolStripSeparator)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.4"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.5"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.6"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.7"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.8"), Fct, Keys.None))

        P.ContextMenuStrip = t_Men
    End Function
    ''' <summary>
    ''' Appends the eleven anchoring choices, keys Ancre.1 to Ancre.11, to m's dropdown, all wired
    ''' to the same handler h. Nothing is cleared first, so calling it twice on the same item gives
    ''' twenty-two choices.
    ''' </summary>
    Friend Sub SetDockMenu(ByVal m As Windows.Forms.MyToolStripMenuItem, ByVal h As EventHandler)
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.1"), h, Keys.None))
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.2"), h, Keys.None))
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.3"), h, Keys.None))
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.4"), h, Keys.None))
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.5"), h, Keys.None))
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.6"), h, Keys.None))
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.7"), h, Keys.None))
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.8"), h, Keys.None))
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.9"), h, Keys.None))
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.10"), h, Keys.None))
        m.DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.11"), h, Keys.None))
    End Sub
    ''' <summary>
    ''' Chart-and-legend menu with eight entries. The first entry opens a second level of two items,
    ''' and each of those opens its own eleven anchoring choices. One set reports to
    ''' MenuAncrageDockableLegende_Click and the other to MenuAncrageDockableGraph_Click, so the
    ''' handler that receives a click tells which part was chosen.
    ''' </summary>
    Friend Sub ContexteMenuGraph()

        Dim Fct As New EventHandler(AddressOf MenuGraph_Click)
        Dim Ancre As New EventHandler(AddressOf MenuAncrageDockableLegende_Click)
        Dim Ancre2 As New EventHandler(AddressOf MenuAncrageDockableGraph_Click)
        Dim t_Men As New ContextMenuStrip

        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphLegende.1"), Fct, Keys.None))
        ' This sub-item has no click handler of its own. It only opens the anchoring choices that
        ' are added under it next.
        CType(t_Men.Items(0), Windows.Forms.MyToolStripMenuItem).DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphLegende.1.1"), Nothing, Keys.None))
        ' DropDownItems(0) is the GraphLegende.1.1 item added just above, so this call must follow
        ' that Add.
        SetDockMenu(CType(t_Men.Items(0), Windows.Forms.MyToolStripMenuItem).DropDownItems(0), Ancre)
        ' The second sub-item becomes DropDownItems(1) because exactly one sub-item precedes it.
        ' Inserting another sub-item earlier would shift this index and attach the anchoring
        ' choices to the wrong parent.
        CType(t_Men.Items(0), Windows.Forms.MyToolStripMenuItem).DropDownItems.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphLegende.1.2"), Nothing, Keys.None))
        ' These anchoring choices go to Ancre2, MenuAncrageDockableGraph_Click, not the legend
        ' handler used above.
        SetDockMenu(CType(t_Men.Items(0), Windows.Forms.MyToolStripMenuItem).DropDownItems(1), Ancre2)
        ' Entries GraphLegende.2 to GraphLegende.8 are plain entries without submenus, sharing
        ' MenuGraph_Click with the first entry.
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphLegende.2"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphLegende.3"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphLegende.4"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphLegende.5"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphLegende.6"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphLegende.7"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphLegende.8"), Fct, Keys.None))

        P.ContextMenuStrip = t_Men
    End Sub
    ''' <summary>
    ''' Legend menu with six entries on MenuLegendeIA_Click. The first entry carries anchoring
    ''' choices wired to MenuAncrageDockableLegendeIA_Click.
    ''' </summary>
    Friend Sub ContexteMenuLegendeIA()

        Dim Fct As New EventHandler(AddressOf MenuLegendeIA_Click)
        Dim Ancre As New EventHandler(AddressOf MenuAncrageDockableLegendeIA_Click)
        Dim t_Men As New ContextMenuStrip

        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Legende.1"), Fct, Keys.None))
        ' As in the other builders, this relies on the Add just above having made the legend entry
        ' Items(0).
        SetDockMenu(t_Men.Items(0), Ancre)
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Legende.2"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Legende.3"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Legende.4"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Legende.5"), Fct, Keys.None))
        t_Men.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Legende.6"), Fct, Keys.None))
        P.ContextMenuStrip = t_Men
    End Sub

#End Region

End Class
