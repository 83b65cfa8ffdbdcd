' Builds the right-click menus for the canvas P from the current map mCarte. ContexteMenuCarte
' creates a new ContextMenuStrip on each call. It first adds nine top-level menus whose contents
' MyMenuManager fills in. If any layer exists, it then adds a submenu listing the layer keys
' grouped by kind. Last comes a submenu for the object kind named by the text of
' mPanelDC.ListeGroupe, and the finished strip replaces P.ContextMenuStrip. ContexteMenuTableau
' puts a flat grid menu on the same P, so the menu from whichever method ran last is the one
' shown.
Option Strict Off
Option Explicit On

Imports Selrazo.Graph.XYMSGeometry
Imports System.Math
Imports System.Drawing.Font
Imports Selrazo.Graph
Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Carte.MenuCarte
Imports System.Runtime.InteropServices

Partial Public Class CartesControl
    Inherits UserControl

#Region "Menus"

    ''' <summary>
    ''' Rebuilds the whole map menu from scratch, so it reflects the layers and selected group at
    ''' the moment of the call. Each label is looked up by key in Déclarations.NEWLANG.
    ''' </summary>
    Private Sub ContexteMenuCarte()

        ' Total number of layers of all five kinds. It is used only to decide whether the layers
        ' submenu is added at all.
        Dim nbrItems As Integer

        Dim menu As New ContextMenuStrip

        ' One handler instance per layer kind, shared by every layer item of that kind. The
        ' clicked item reaches the handler as the sender argument.
        Dim eventMenuCouchePolys As New EventHandler(AddressOf MenuCouchePolys_Click)
        Dim eventMenuCoucheReseaux As New EventHandler(AddressOf MenuCoucheReseaux_Click)
        Dim eventMenuCouchePoints As New EventHandler(AddressOf MenuCouchePoints_Click)
        Dim eventMenuCoucheCercles As New EventHandler(AddressOf MenuCoucheCercles_Click)
        Dim eventMenuCoucheFlux As New EventHandler(AddressOf MenuCoucheFlux_Click)

        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.1")))
        ' The fixed indices 0 to 8 below depend on the order of the Add calls. For example,
        ' Items(4) is the fifth item added, "Carte.5". Inserting a new item earlier would make
        ' every later DirectCast hand the wrong item to MyMenuManager.
        MyMenuManager.SetMenuFichier(DirectCast(menu.Items(0), ToolStripMenuItem), Me)

        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.2")))
        MyMenuManager.SetMenuValeur(DirectCast(menu.Items(1), ToolStripMenuItem), Me)

        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.3")))
        MyMenuManager.SetMenuAttributs(DirectCast(menu.Items(2), ToolStripMenuItem), Me)

        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.4")))
        MyMenuManager.SetMenuAnalyses(DirectCast(menu.Items(3), ToolStripMenuItem), Me)

        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.5")))
        MyMenuManager.SetMenuCarte(DirectCast(menu.Items(4), ToolStripMenuItem), Me)

        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6")))
        MyMenuManager.SetMenuCouches(DirectCast(menu.Items(5), ToolStripMenuItem), Me)

        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.8")))
        MyMenuManager.SetMenuCoordonnees(DirectCast(menu.Items(6), ToolStripMenuItem), Me)

        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.9")))

        MyMenuManager.SetMenuOutils(DirectCast(menu.Items(7), ToolStripMenuItem), Me)


        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.10")))
        ' Unlike the eight calls before it, this call passes no reference to the control.
        MyMenuManager.SetMenuDonnees(DirectCast(menu.Items(8), ToolStripMenuItem))



        ' Example: with 2 polygon layers and no other layers, nbrItems is 2, so the separator and
        ' layers submenu are added with only the polygon group inside.
        nbrItems = mCarte.Reseaux.Count + mCarte.Polygones.Count + mCarte.Points.Count + mCarte.Cercles.Count + mCarte.Flux.Count
        If nbrItems > 0 Then

            menu.Items.Add(New ToolStripSeparator)
            menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.14")))

            ' The item just added is always the last one, so Count - 1 reaches the layers submenu
            ' without a stored index.
            With DirectCast(menu.Items(menu.Items.Count - 1), MyToolStripMenuItem)

                ' A group is added only when its kind has at least one layer. Groups therefore
                ' have no fixed position, and each loop reaches its own group through
                ' DropDownItems.Count - 1 right after adding it. Group order is polygons,
                ' networks, points, flows, circles.
                If mCarte.Polygones.Count > 0 Then

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.1")))

                    ' Each layer collection is enumerated as DictionaryEntry, and the key text
                    ' becomes the item label. Entries appear in the collection's own enumeration
                    ' order.
                    For Each entry As DictionaryEntry In mCarte.Polygones

                        DirectCast(.DropDownItems(.DropDownItems.Count - 1), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(CStr(entry.Key), eventMenuCouchePolys))

                    Next
                End If

                ' Network layers go under "Carte.6.2", each wired to the shared network handler.
                If mCarte.Reseaux.Count > 0 Then

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.2")))

                    For Each entry As DictionaryEntry In mCarte.Reseaux

                        DirectCast(.DropDownItems(.DropDownItems.Count - 1), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(CStr(entry.Key), eventMenuCoucheReseaux))

                    Next
                End If

                ' Point layers go under "Carte.6.3", the same label the Point object submenu uses
                ' further down.
                If mCarte.Points.Count > 0 Then

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3")))

                    For Each entry As DictionaryEntry In mCarte.Points

                        DirectCast(.DropDownItems(.DropDownItems.Count - 1), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(CStr(entry.Key), eventMenuCouchePoints))

                    Next
                End If

                ' Flow layers go under "Carte.6.4" and are added before circles, unlike the kind
                ' order in the count above.
                If mCarte.Flux.Count > 0 Then

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.4")))

                    For Each entry As DictionaryEntry In mCarte.Flux

                        DirectCast(.DropDownItems(.DropDownItems.Count - 1), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(CStr(entry.Key), eventMenuCoucheFlux))

                    Next
                End If

                ' Circle layers go under "Carte.6.5", each wired to the shared circle handler.
                If mCarte.Cercles.Count > 0 Then

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.5")))

                    For Each entry As DictionaryEntry In mCarte.Cercles

                        DirectCast(.DropDownItems(.DropDownItems.Count - 1), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(CStr(entry.Key), eventMenuCoucheCercles))
                    Next
                End If
            End With
        End If
        ' The text of ListeGroupe must exactly match a member name of TypeDeParent. Otherwise
        ' Enum.Parse throws, nothing below runs, and P keeps its previous menu.
        Dim origine As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Select Case origine
            ' The Carte group adds no object submenu; the menu ends with the top-level items and
            ' the layers submenu.
            Case Fonctions.TypeDeParent.Carte
            ' The Point submenu reuses the "Carte.6.3" title of the point layer group. All its
            ' entries share MenuPOINTS_Click, so only the sender tells them apart.
            Case Fonctions.TypeDeParent.Point

                Dim eventMenuPoint As New EventHandler(AddressOf MenuPOINTS_Click)
                menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3")))

                With DirectCast(menu.Items(menu.Items.Count - 1), MyToolStripMenuItem)
                    ' The separators group the entries visually and carry no handler.
                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.9"), eventMenuPoint))


                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.2"), eventMenuPoint))


                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.4"), eventMenuPoint))


                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.8"), eventMenuPoint))

                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.16"), eventMenuPoint))

                    ' "Carte.6.3.12" appears only in the Point submenu. The two entries on either
                    ' side of it, "Carte.6.3.16" and "Carte.6.3.17", are repeated in every object
                    ' submenu below.
                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.12"), eventMenuPoint))

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.17"), eventMenuPoint))

                End With
            ' Each Case is its own block scope, so this eventMenuPoint is a separate local from
            ' the one in the Point case. Here it is bound to MenuCERCLES_Click.
            Case Fonctions.TypeDeParent.Cercle


                menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.5")))

                With DirectCast(menu.Items(menu.Items.Count - 1), MyToolStripMenuItem)

                    Dim eventMenuPoint As New EventHandler(AddressOf MenuCERCLES_Click)
                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.5.5"), eventMenuPoint))


                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.5.1"), eventMenuPoint))


                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.5.3"), eventMenuPoint))


                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.5.4"), eventMenuPoint))

                    .DropDownItems.Add(New ToolStripSeparator())

                    ' This label key comes from the point range but is routed to the circle
                    ' handler, as in the polygon, network and flow submenus.
                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.16"), eventMenuPoint))


                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.17"), eventMenuPoint))

                End With

            ' The Polygone submenu follows the same layout: one entry, separator, two entries,
            ' separator, one entry, separator, then the two shared entries.
            Case Fonctions.TypeDeParent.Polygone

                ' Every polygon entry is routed to MenuPOLYS_Click.
                Dim eventMenuPoly As New EventHandler(AddressOf MenuPOLYS_Click)
                menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.1")))

                With DirectCast(menu.Items(menu.Items.Count - 1), MyToolStripMenuItem)

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.1.6"), eventMenuPoly))

                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.1.2"), eventMenuPoly))

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.1.4"), eventMenuPoly))

                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.1.5"), eventMenuPoly))

                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.16"), eventMenuPoly))

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.17"), eventMenuPoly))

                End With

            Case Fonctions.TypeDeParent.Reseau

                ' Every network entry shares MenuRESEAUX_Click.
                Dim eventMenuRaccordement As New EventHandler(AddressOf MenuRESEAUX_Click)
                menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.2")))


                With DirectCast(menu.Items(menu.Items.Count - 1), MyToolStripMenuItem)


                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.2.6"), eventMenuRaccordement))

                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.2.2"), eventMenuRaccordement))


                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.2.4"), eventMenuRaccordement))


                    .DropDownItems.Add(New ToolStripSeparator())

                    ' As in the other object submenus, the entry with the key ending in ".5" sits
                    ' alone between separators.
                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.2.5"), eventMenuRaccordement))

                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.16"), eventMenuRaccordement))


                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.17"), eventMenuRaccordement))

                End With


            Case Fonctions.TypeDeParent.Flux

                ' Every flow entry shares MenuFLUX_Click.
                Dim eventMenuFlux As New EventHandler(AddressOf MenuFLUX_Click)
                menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.4")))


                With DirectCast(menu.Items(menu.Items.Count - 1), MyToolStripMenuItem)


                    ' Flow keys run "Carte.6.4.4", then ".1", ".2", ".3", so the first entry shown
                    ' is not the lowest key.
                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.4.4"), eventMenuFlux))

                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.4.1"), eventMenuFlux))


                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.4.2"), eventMenuFlux))


                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.4.3"), eventMenuFlux))

                    .DropDownItems.Add(New ToolStripSeparator())

                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.16"), eventMenuFlux))


                    .DropDownItems.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6.3.17"), eventMenuFlux))

                End With
        End Select


        ' The new strip is attached before the old one is disposed, so P never holds a disposed
        ' strip. On the first call there is nothing to dispose.
        Dim ancienMenu As ContextMenuStrip = P.ContextMenuStrip
        P.ContextMenuStrip = menu
        If ancienMenu IsNot Nothing Then ancienMenu.Dispose()

    End Sub

    ''' <summary>
    ''' Menu contextuel des grilles
    ''' </summary>
    Public Sub ContexteMenuTableau()

        ' All eight grid entries share MenuTableau_Click, which receives the clicked item as the
        ' sender.
        Dim event1 As New EventHandler(AddressOf MenuTableau_Click)

        Dim menu As New ContextMenuStrip

        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.1"), event1))
        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.2"), event1))
        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.3"), event1))
        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.4"), event1))
        ' The separator splits the entries into two groups of four.
        menu.Items.Add(New ToolStripSeparator())
        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.5"), event1))
        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.6"), event1))
        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.7"), event1))
        menu.Items.Add(New MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Tableaux.8"), event1))

        ' Any strip already on P is replaced here without being disposed. A strip set here is
        ' disposed the next time ContexteMenuCarte replaces it.
        P.ContextMenuStrip = menu

    End Sub

#End Region

End Class
