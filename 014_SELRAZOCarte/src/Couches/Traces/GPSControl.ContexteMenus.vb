' Builds the right-click menus that control P shows for tables, title, scale bar, north arrow, GPS
' graph, GPS info, GPS annotation and inset, and routes their clicks to map actions. Each builder
' fills a new ContextMenuStrip with labels fetched by key from Déclarations.NEWLANG, wires every
' entry to one shared click handler, and assigns the strip to P.ContextMenuStrip. Handlers choose
' the action from the clicked item's position in its parent, so item order, separators included,
' is the contract between builder and handler. For docked objects the first entry carries an
' eleven-entry anchoring submenu whose clicks go through MenuDockableManager. That method changes
' the object's place in mCarte.mDockManager and repaints only the areas whose bounds changed.
Imports Encoder = System.Drawing.Imaging.Encoder
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Base.Geometry
Imports Selrazo.Carte.Base.Outils
Imports Selrazo.ToolKit
Imports ToolBarDockPanel = Selrazo.ToolKit.ToolBarDockPanel
Imports ContentAlignment = System.Drawing.ContentAlignment
Imports Selrazo.Config
Imports Selrazo.Graph
Imports Selrazo.Utilities
Imports Selrazo.Windows.Forms
Imports Selrazo.ImageTools
Imports Selrazo.Carte.FeuilleRoute
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches.Titres

Namespace Couches.Traces
Partial Public Class GPSControl
    Inherits UserControl
    Implements Selrazo.Carte.Base.Divers.ICarteControl

    ''' <summary>
    ''' Builds the table menu with four entries, a separator at position 4, then four more, so the
    ''' shared handler sees positions 0 to 3 and 5 to 8.
    ''' </summary>
    Public Sub ContexteMenuTableau()

        Dim handler As EventHandler = AddressOf MenuTableau_Click
        Dim o As New ContextMenuStrip
        o.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.1"), handler, Keys.None))
        o.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.2"), handler, Keys.None))
        o.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.3"), handler, Keys.None))
        o.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.4"), handler, Keys.None))
        o.Items.Add(New System.Windows.Forms.ToolStripSeparator)
        o.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.5"), handler, Keys.None))
        o.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.6"), handler, Keys.None))
        o.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.7"), handler, Keys.None))
        o.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.8"), handler, Keys.None))
        ' Assigning replaces the control's current context menu, so the menu shown on the next
        ' right-click is whichever builder ran last.
        P.ContextMenuStrip = o


    End Sub

    ''' <summary>
    ''' Title menu: position 0 holds only the anchoring submenu, and MenuTitre_Click acts on
    ''' positions 1 to 3.
    ''' </summary>
    Public Function ContexteMenuTitre()
        Dim h As EventHandler = AddressOf MenuTitre_Click
        Dim he As EventHandler = AddressOf MenuAncrageTitre_Click
        Dim m As New ContextMenuStrip
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Titre.1"), h, Keys.None))
        ' The item just added at position 0 is the one that receives the anchoring submenu; its
        ' submenu clicks go to he, not h.
        SetDockMenu(m.Items(0), he)
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Titre.2"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Titre.3"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Titre.4"), h, Keys.None))
        P.ContextMenuStrip = m
    End Function
    ''' <summary>
    ''' Scale-bar menu with the same layout as the title menu: position 0 opens the anchoring
    ''' submenu, and positions 1 to 3 map to Echelle, MasquerEchelle and the dock manager properties
    ''' in MenuEchelle_Click.
    ''' </summary>
    Public Function ContexteMenuEchelle()
        Dim h As EventHandler = AddressOf MenuEchelle_Click
        Dim he As EventHandler = AddressOf MenuAncrageEchelle_Click

        Dim m As New ContextMenuStrip
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Echelle.1"), h, Keys.None))
        SetDockMenu(m.Items(0), he)
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Echelle.2"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Echelle.3"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Echelle.4"), h, Keys.None))
        P.ContextMenuStrip = m
    End Function
    ''' <summary>
    ''' North-arrow menu with the same four-entry layout; MenuFlecheNord_Click handles positions 1
    ''' to 3.
    ''' </summary>
    Public Function ContexteMenuFlecheNord()
        Dim h As EventHandler = AddressOf MenuFlecheNord_Click
        Dim he As EventHandler = AddressOf MenuAncrageFlecheNord_Click

        Dim m As New ContextMenuStrip
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Bousole.1"), h, Keys.None))
        SetDockMenu(m.Items(0), he)
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Bousole.2"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Bousole.3"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Bousole.4"), h, Keys.None))
        P.ContextMenuStrip = m
    End Function
    ''' <summary>
    ''' Adds eleven anchoring entries to m's dropdown, all wired to h. Their positions 0 to 10 are
    ''' exactly the cases of MenuDockableManager, so inserting, removing or reordering an entry here
    ''' shifts every anchor choice; for example the fourth entry (position 3) sets AncreEnum.Haut.
    ''' </summary>
    Friend Sub SetDockMenu(ByVal m As MyToolStripMenuItem, ByVal h As EventHandler)

        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.1"), h, Keys.None))
        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.2"), h, Keys.None))
        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.3"), h, Keys.None))
        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.4"), h, Keys.None))
        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.5"), h, Keys.None))
        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.6"), h, Keys.None))
        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.7"), h, Keys.None))
        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.8"), h, Keys.None))
        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.9"), h, Keys.None))
        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.10"), h, Keys.None))
        m.DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Ancre.11"), h, Keys.None))

    End Sub

    ''' <summary>
    ''' GPS-graph menu: position 0 carries the anchoring submenu, 1 to 3 follow, a separator takes
    ''' position 4, and five entries fill positions 5 to 9.
    ''' </summary>
    Public Function ContexteMenuGRAPHGPS()
        Dim h As EventHandler = AddressOf MenuGraphGPS_Click
        Dim he As EventHandler = AddressOf MenuAncrageGraphGPS_Click
        Dim m As New ContextMenuStrip
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.1"), h, Keys.None))
        SetDockMenu(m.Items(0), he)
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.2"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.3"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.4"), h, Keys.None))
        ' The separator counts as an item, so it uses up index 4 even though it cannot be clicked.
        m.Items.Add(New ToolStripSeparator)
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.5"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.6"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.7"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.8"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.9"), h, Keys.None))

        P.ContextMenuStrip = m
    End Function


    ''' <summary>
    ''' GPS-info menu reuses the GraphGPS.5 to GraphGPS.9 labels, but after one entry and a
    ''' separator at position 1 it places them at positions 2 to 6 rather than 5 to 9. Its handler
    ''' must therefore follow this menu's own positions, and this menu has no anchoring submenu.
    ''' </summary>
    Public Function ContexteMenuInfosGPS()
        Dim h As EventHandler = AddressOf MenuInfosGPS_Click
        Dim m As New ContextMenuStrip
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.10"), h, Keys.None))

        m.Items.Add(New ToolStripSeparator)
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.5"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.6"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.7"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.8"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.GraphGPS.9"), h, Keys.None))

        P.ContextMenuStrip = m
    End Function
    ''' <summary>
    ''' Annotation menu: three entries, a separator at position 3, then five entries at positions 4
    ''' to 8, all sent to MenuANNOTATION_Click and with no anchoring submenu.
    ''' </summary>
    Public Function ContexteMenuAnnotationGPS()
        Dim h As EventHandler = AddressOf MenuANNOTATION_Click
        Dim m As New ContextMenuStrip
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.1"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.2"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.3"), h, Keys.None))
        m.Items.Add(New System.Windows.Forms.ToolStripSeparator)
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.4"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.5"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.6"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.7"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.AnnotationGPS.8"), h, Keys.None))
        P.ContextMenuStrip = m
    End Function
    ''' <summary>
    ''' Inset menu: position 0 holds the anchoring submenu routed to MenuAncrageEncart_Click, and
    ''' positions 1 to 4 go to MenuEncart_Click.
    ''' </summary>
    Public Function ContexteMenuENCART()
        Dim h As EventHandler = AddressOf MenuEncart_Click
        Dim he As EventHandler = AddressOf MenuAncrageEncart_Click
        Dim m As New ContextMenuStrip
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Encart.1"), h, Keys.None))
        SetDockMenu(m.Items(0), he)
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Encart.2"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Encart.3"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Encart.4"), h, Keys.None))
        m.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Encart.5"), h, Keys.None))
        P.ContextMenuStrip = m
    End Function

    ''' <summary>
    ''' Anchoring for the scale bar: the index is the clicked entry's position in the submenu built
    ''' by SetDockMenu, and the scale object is passed as the dockable.
    ''' </summary>
    Private Sub MenuAncrageEchelle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menuClicked As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        ' GetCurrentParent returns the dropdown that holds the entry, so the index is relative to
        ' the submenu, not the top-level menu.
        Dim index As Integer = menuClicked.GetCurrentParent().Items.IndexOf(menuClicked)
        MenuDockableManager(index, CType(mCarte.mEchelle, IDockable))

    End Sub

    ''' <summary>
    ''' Toggles scale-bar visibility, repaints its dock area and the final bitmap, then leaves
    ''' scale-moving mode and invalidates P so the change appears.
    ''' </summary>
    Public Sub MasquerEchelle()
        mCarte.mEchelle.IsAffiche = Not mCarte.mEchelle.IsAffiche
        ' The dock area is redrawn before the final bitmap is rebuilt, and P is invalidated last
        ' so the screen shows the composed result.
        mCarte.mDockManager.Redraw(mCarte, CType(mCarte.mEchelle, IDockable))
        mCarte.RedrawBMPFinal()
        ' Resetting the mode here means a toggle made during a scale move also ends that move.
        Fonctions.mModeECHELLE = Fonctions.ModeDeplacementObjets.Normal
        Reset()
        P.Invalidate()
    End Sub

    Private Sub MenuEchelle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menuClicked As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        ' Position 0 is the entry holding the anchoring submenu; it has no case, so clicking it
        ' directly does nothing.
        Select Case menuClicked.GetCurrentParent().Items.IndexOf(menuClicked)
            Case 1
                Echelle()
            Case 2
                MasquerEchelle()
            Case 3

                ' The dock manager's SetProprietes is called with no object, unlike the per-title
                ' SetProprietes in MenuTitre_Click.
                mCarte.mDockManager.SetProprietes()

        End Select
    End Sub
    ''' <summary>
    ''' Title actions: position 1 edits the properties of the title under mPoint, 2 removes it, 3
    ''' opens the dock manager properties. Cases 1 and 2 find the title again by hit-testing mPoint
    ''' and do nothing if no title is there.
    ''' </summary>
    Private Sub MenuTitre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menuClicked As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case menuClicked.GetCurrentParent().Items.IndexOf(menuClicked)
            Case 1
                Me.onTitre = Me.mCarte.mTitre2.GetTitre(Me.mPoint.X, Me.mPoint.Y)
                If Me.onTitre IsNot Nothing Then
                    ' The map is repainted only when SetProprietes returns True; a False result
                    ' leaves the map untouched but still clears onTitre below.
                    If Me.onTitre.SetProprietes() = True Then
                        mCarte.mDockManager.Redraw(mCarte, onTitre)
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()

                    End If

                    ' onTitre is cleared after each action so it never carries over to a later
                    ' click.
                    onTitre = Nothing
                End If
            Case 2

                Me.onTitre = Me.mCarte.mTitre2.GetTitre(Me.mPoint.X, Me.mPoint.Y)
                If Me.onTitre IsNot Nothing Then

                    ' Removal is keyed on the title's Calque; onTitre is still held afterwards so
                    ' the dock manager can redraw the area the title occupied.
                    Me.mCarte.mTitre2.Remove(onTitre.Calque)

                    mCarte.mDockManager.Redraw(mCarte, onTitre)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                    onTitre = Nothing
                End If
            Case 3

                mCarte.mDockManager.SetProprietes()


        End Select
    End Sub

    ''' <summary>
    ''' Anchoring for a title: the target is hit-tested at mPoint first, so a click with no title
    ''' under that point is ignored.
    ''' </summary>
    Private Sub MenuAncrageTitre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        onTitre = Me.mCarte.mTitre2.GetTitre(Me.mPoint.X, Me.mPoint.Y)
        If Me.onTitre IsNot Nothing Then

            Dim menuClicked As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            Dim index As Integer = menuClicked.GetCurrentParent().Items.IndexOf(menuClicked)
            MenuDockableManager(index, onTitre)

            ' Cleared after use, as in MenuTitre_Click, so the next anchoring click hit-tests
            ' again.
            onTitre = Nothing
        End If


    End Sub

    ''' <summary>
    ''' Anchoring for the north arrow, passed to MenuDockableManager in the same way as the scale
    ''' bar.
    ''' </summary>
    Private Sub MenuAncrageFlecheNord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menuClicked As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim index As Integer = menuClicked.GetCurrentParent().Items.IndexOf(menuClicked)
        MenuDockableManager(index, CType(mCarte.mFlecheNord, IDockable))

    End Sub
    Private Sub MenuFlecheNord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menuClicked As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Select Case menuClicked.GetCurrentParent().Items.IndexOf(menuClicked)
            Case 1
                GestionFlecheNord()
            Case 2
                ' Toggles visibility and repaints, like MasquerEchelle but without resetting a
                ' move mode or calling Reset.
                mCarte.mFlecheNord.IsAffiche = Not mCarte.mFlecheNord.IsAffiche
                mCarte.mDockManager.Redraw(mCarte, CType(Me.mCarte.mFlecheNord, IDockable))
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            Case 3

                mCarte.mDockManager.SetProprietes()


        End Select
    End Sub
    ''' <summary>
    ''' Only position 1 of this menu has an action, opening the toolbar properties; every other
    ''' position does nothing.
    ''' </summary>
    Public Sub MenuBarresOutils_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim menuClicked As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim index As Integer = menuClicked.GetCurrentParent().Items.IndexOf(menuClicked)
        Select Case index
            Case 1

                ProprietesBarreOutils()
        End Select
    End Sub
    Public Sub MenuAffichageBarresOutils_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The clicked entry's displayed text is the only thing passed on, so AfficherBarreOutils
        ' identifies the toolbar from that label.
        Dim text As String = DirectCast(DirectCast(sender, ToolStripMenuItem), MyToolStripMenuItem).Text

        AfficherBarreOutils(text)

    End Sub

    ''' <summary>
    ''' Anchoring for a GPS graph uses onGraphGPS as already stored, without a hit test; if no graph
    ''' is held, the click is ignored.
    ''' </summary>
    Private Sub MenuAncrageGraphGPS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If onGraphGPS Is Nothing Then
            Exit Sub
        End If
        Dim menuClicked As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim index As Integer = menuClicked.GetCurrentParent().Items.IndexOf(menuClicked)
        MenuDockableManager(index, CType(onGraphGPS, IDockable))

    End Sub
    ''' <summary>
    ''' Applies an anchoring-submenu choice to ID and repaints only what moved. Bounds of all docked
    ''' objects are snapshotted before and after the change and compared entry by entry; each
    ''' rectangle that differs queues both its old and new area in mCarte.FilesID before the partial
    ''' redraw. Example: moving the scale from AncreEnum.Bas to Haut changes its rectangle, so both
    ''' the bottom and top areas are queued, while unchanged objects queue nothing.
    ''' </summary>
    Public Sub MenuDockableManager(ByVal index As Integer, ByVal ID As IDockable)
        Dim l As List(Of Rectangle) = mCarte.mDockManager.GetListeBounds()
        Select Case index
            ' Indexes 0 and 1 change stacking order and redraw the block of ID's current anchor; 2
            ' to 10 choose floating or one of eight anchor positions through SetAncrage.
            Case 0
                mCarte.mDockManager.BringTofront(ID)
                mCarte.mDockManager.RedrawByBlock(ID.Ancre)
            Case 1
                mCarte.mDockManager.SendToBack(ID)
                mCarte.mDockManager.RedrawByBlock(ID.Ancre)
            Case 2
                ' No explicit redraw follows SetAncrage here; the repaint comes from the bounds
                ' comparison below.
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
        ' Taking the second snapshot after the Select lets the comparison catch any entry whose
        ' bounds changed, not only ID.
        Dim l2 As List(Of Rectangle) = mCarte.mDockManager.GetListeBounds()
        ' FilesID is cleared first so only the areas touched by this change are redrawn.
        mCarte.FilesID.Clear()
        For i As Integer = 0 To l.Count - 1


            ' Rectangles are matched by list position, which relies on GetListeBounds returning
            ' the objects in the same order both times.
            If l.Item(i).Equals(l2.Item(i)) = False Then
                mCarte.AddFilesID(l.Item(i))
                mCarte.AddFilesID(l2.Item(i))
            End If


        Next
        ' A wait cursor is shown during the partial redraw, the default cursor is restored
        ' afterwards, and then P is invalidated to show the result.
        P.Cursor = Cursors.WaitCursor
        mCarte.RedrawBMPFinalPartiel()

        P.Cursor = Cursors.Default

        P.Invalidate()
    End Sub


End Class
End Namespace
