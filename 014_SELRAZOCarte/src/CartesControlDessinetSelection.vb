' Builds the selection menu of the map control and routes its clicks according to the kind of
' object selected. SetItemsMenuSELECTION fills a given item collection with common entries, a data
' submenu, a queries submenu and a tail specific to the type named in mPanelDC.ListeGroupe.
' ContexteMenuSELECTION uses it to rebuild the panel's context menu. The per-type click handlers,
' reached directly or through MenuSELECTIONDISPATCH_Click, choose an action from the clicked
' item's position in its parent menu, so the order of Add calls in the builder and the Case values
' in the handlers must change together. mSelectionActive records the type the menu was last built
' or dispatched for.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Base.Interfaces
Imports SELRAZO.Parseur
Imports SELRAZO.Config
Imports SELRAZO.Utilities
Imports SELRAZO.Geocodage
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Graph
Imports SELRAZO.Stat
Imports VB = Microsoft.VisualBasic
Imports SELRAZO.Config.Index
Imports SELRAZO.Data.Database

Partial Public Class CartesControl
    Inherits UserControl
    Implements ICarteControl

#Region "Selection"
    ''' <summary>
    ''' Rebuilds M from scratch. With IsContext False and nothing selected, it only calls
    ''' onSelectionDeActivated and leaves M untouched. With IsContext True the menu is built even
    ''' without a selection, and the handlers' own empty-selection check is what guards it.
    ''' </summary>
    Public Sub SetItemsMenuSELECTION(ByVal M As System.Windows.Forms.Menu.MenuItemCollection, ByVal IsContext As Boolean)
        If IsContext Then
        Else
            If HasSelection() = False Then
                onSelectionDeActivated()
                Exit Sub
            End If
        End If


        Dim Ecouteur As EventHandler = AddressOf MenuRequetes_Click
        Dim Ecouteur2 As EventHandler = AddressOf MenuSelDonnees_Click
        Dim Ecouteur3 As EventHandler = AddressOf MenuSelZones_Click
        Dim Ecouteur4 As EventHandler = AddressOf MenuSelDessin_Click
        Dim Ecouteur5 As EventHandler = AddressOf MenuSelRegrouper_Click

        ' Every Données entry shares MenuSelDonnees_Click; the entries differ only by text and by
        ' position inside this submenu.
        Dim MyMenu As New MyMenuItem("Données", "TableAttributs")
        MyMenu.MenuItems.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu77"), "TableAttributs", Ecouteur2))
        MyMenu.MenuItems.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu149"), "TableAttributsLigne", Ecouteur2))
        MyMenu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu78"), Ecouteur2))
        MyMenu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu112"), Ecouteur2))
        MyMenu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu113"), Ecouteur2))


        Dim MyMenu2 As New MyMenuItem("Requêtes", "SQL")
        MyMenu2.MenuItems.Add(New MyMenuItem("Propriétés", "Databases", Ecouteur))
        ' Query entries are listed only for the selected object's own table: a stored request is
        ' kept when its TABLE_ID equals the ID_OBJECT of the object's DatabaseTable. If the object
        ' is not an IRequetable, or anything in the loop throws, the exception is swallowed. The
        ' submenu then keeps Propriétés plus whatever entries were added before the failure.
        Dim Ia = GetIAttributableSelected()
        If Ia IsNot Nothing Then
            Try
                Dim oIQ As IRequetable = Ia
                For Each de As DictionaryEntry In oIQ.Requetes
                    Dim dr As MyDatabaseRequete = de.Value
                    If dr.TABLE_ID = oIQ.DatabaseTable.ID_OBJECT Then
                        MyMenu2.MenuItems.Add(New MyMenuItem(dr.KeyName, "SQL", Ecouteur))
                    End If
                Next
            Catch ex As Exception
            End Try
        End If
        ' Dessiner, Regrouper and Zones are created for every type but are added to M only in the
        ' Carte case.
        Dim MyMenu3 As New MyMenuItem("Dessiner", "Crayon")
        Dim MyMenu4 As New MyMenuItem("Regrouper", "CarteSelection")
        Dim MyMenu5 As New MyMenuItem("Zones", "FondCarte")


        Dim EcouteurCommun As EventHandler = AddressOf MenuSELECTIONCOMMUN_Click
        ' Clearing first fixes the top-level layout: the five common entries take indexes 0 to 4,
        ' Données takes 5 and Requêtes takes 6, so every type-specific tail starts at index 7.
        M.Clear()
        M.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu76"), "ValiderRouge", EcouteurCommun))
        M.Add(New MyMenuItem("Créer un tableau", "TableAttributs", EcouteurCommun))
        M.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu115"), "Sigma", EcouteurCommun))
        M.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu79"), "CarteSelection", EcouteurCommun))
        M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu111"), EcouteurCommun))
        M.Add(MyMenu)
        M.Add(MyMenu2)

        ' Enum.Parse needs the group list text to be a TypeDeParent member name, matched
        ' case-sensitively by default. Any other text throws ArgumentException here, after the
        ' common part is already in M but before the tail is added.
        Dim TDP = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
        mSelectionActive = TDP
        Select Case TDP
            Case TypeDeParent.Carte
                Dim EcouteurC As EventHandler = AddressOf MenuSELECTIONZONE_Click
                ' In map mode the separator lands at 7 and Menu80 at 8. The Zones, Regrouper and
                ' Dessiner submenus follow at 9, 10 and 11, each with its own handler.
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu80"), "Loupe", EcouteurC))

                MyMenu5.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu85"), Ecouteur3))
                MyMenu5.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu84"), Ecouteur3))
                MyMenu5.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu86"), Ecouteur3))
                MyMenu5.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu89"), Ecouteur3))
                MyMenu5.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Voir les coordonnées", Ecouteur3))
                M.Add(MyMenu5)
                MyMenu4.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu81"), Ecouteur5))
                MyMenu4.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu82"), Ecouteur5))
                MyMenu4.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu83"), Ecouteur5))
                M.Add(MyMenu4)
                MyMenu3.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu87"), Ecouteur4))
                MyMenu3.MenuItems.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu88"), "PolygoneScinder", Ecouteur4))
                MyMenu3.MenuItems.Add(New MyMenuItem("Splitter le polygone", "PolygoneScinder", Ecouteur4))
                MyMenu3.MenuItems.Add(New MyMenuItem("Modifier le voisinage des zones", "PolygoneScinder", Ecouteur4))
                M.Add(MyMenu3)


            Case TypeDeParent.Point
                Dim EcouteurP As EventHandler = AddressOf MenuSELECTEDVILLES_Click
                ' MenuSELECTEDVILLES_Click relies on this point layout: separator 7, Menu117 at 8,
                ' Menu90 at 9, separator 10, Menu91 and Menu92 at 11 and 12, separator 13, Menu93
                ' and Menu94 at 14 and 15, separator 16, Menu95 at 17.
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu117"), EcouteurP))
                ' A new Bitmap is made from the image list entry on every rebuild of the menu.
                M.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu90"), New Bitmap(IL16.Images(73)), EcouteurP))

                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu91"), EcouteurP))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu92"), EcouteurP))

                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu93"), EcouteurP))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu94"), EcouteurP))

                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu95"), EcouteurP))

            Case TypeDeParent.Polygone
                Dim EcouteurS As EventHandler = AddressOf MenuSELECTEDPOLYGONES_Click
                ' Polygons use the same head as points (Menu117 at 8, Menu103 at 9). Menu104 to
                ' Menu106 sit at 11 to 13, and Menu107, the split entry and Menu108 sit at 15 to
                ' 17, all routed to MenuSELECTEDPOLYGONES_Click by index.
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu117"), EcouteurS))
                M.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu103"), New Bitmap(IL16.Images(73)), EcouteurS))

                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu104"), EcouteurS))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu105"), EcouteurS))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu106"), EcouteurS))


                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu107"), "PolygoneScinder", EcouteurS))
                M.Add(New MyMenuItem("Splitter le polygone", "PolygoneScinder", EcouteurS))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu108"), EcouteurS))

            Case TypeDeParent.Cercle
                Dim EcouteurS As EventHandler = AddressOf MenuSELECTEDCERCLES_Click
                ' The circle layout matches the polygon one without the split entry, so Menu107
                ' sits at 15 and Menu108 moves up to 16.
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu117"), EcouteurS))
                M.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu103"), New Bitmap(IL16.Images(73)), EcouteurS))


                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu104"), EcouteurS))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu105"), EcouteurS))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu106"), EcouteurS))

                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu107"), EcouteurS))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu108"), EcouteurS))

            Case TypeDeParent.Reseau
                Dim EcouteurR As EventHandler = AddressOf MenuSELECTEDRESEAUX_Click
                ' The network layout mirrors the point layout index for index. This lets
                ' MenuSELECTEDRESEAUX_Click use the same Case values as MenuSELECTEDVILLES_Click.
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu117"), EcouteurR))
                M.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu96"), New Bitmap(IL16.Images(73)), EcouteurR))

                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu97"), EcouteurR))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu98"), EcouteurR))

                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu99"), EcouteurR))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu100"), EcouteurR))

                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu101"), EcouteurR))


            Case TypeDeParent.Flux
                Dim EcouteurS As EventHandler = AddressOf MenuSELECTEDFLUX_Click
                ' Flux stops after index 9, with Menu117 at 8 and Menu102 at 9, the only two
                ' indexes MenuSELECTEDFLUX_Click acts on.
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.LigneHorizontale))
                M.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu117"), EcouteurS))
                M.Add(New MyMenuItem(Lang.GetString("CarteControl.Menu102"), New Bitmap(IL16.Images(73)), EcouteurS))

        End Select

    End Sub
    ''' <summary>
    ''' Builds a fresh context menu through SetItemsMenuSELECTION with IsContext True. The new menu
    ''' is attached to P before the previous one is disposed, so P never points at a disposed menu.
    ''' The field then keeps the new menu so the next call can dispose it.
    ''' </summary>
    Function ContexteMenuSELECTION()
        Dim MAC As New ContextMenu
        ' The MenuItemCollection constructed on MAC wraps MAC's own item list, so the items the
        ' builder adds become MAC's items.
        SetItemsMenuSELECTION(New System.Windows.Forms.Menu.MenuItemCollection(MAC), True)
        P.ContextMenu = MAC
        If mMenuContexteSelectionPrecedent IsNot Nothing Then mMenuContexteSelectionPrecedent.Dispose()
        mMenuContexteSelectionPrecedent = MAC
    End Function

    ''' <summary>
    ''' Holds the last context menu handed to P, so each rebuild can release the one it replaces. It
    ''' is Nothing until the first call.
    ''' </summary>
    Private mMenuContexteSelectionPrecedent As ContextMenu

#Region "données"

    ''' <summary>
    ''' Re-reads the group type at click time instead of using mSelectionActive, and forwards the
    ''' original sender. The target handler therefore sees the clicked item's own Index and reads it
    ''' against the type selected in the group list at that moment. Unparsable group text throws
    ''' here just as it does in the builder.
    ''' </summary>
    Private Sub MenuSELECTIONDISPATCH_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim TDP = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
        mSelectionActive = TDP
        Select Case TDP
            Case TypeDeParent.Carte
                MenuSELECTIONZONE_Click(sender, e)
            Case TypeDeParent.Cercle
                MenuSELECTEDCERCLES_Click(sender, e)
            Case TypeDeParent.Flux
                MenuSELECTEDFLUX_Click(sender, e)
            Case TypeDeParent.Point
                MenuSELECTEDVILLES_Click(sender, e)
            Case TypeDeParent.Polygone
                MenuSELECTEDPOLYGONES_Click(sender, e)
            Case TypeDeParent.Reseau
                MenuSELECTEDRESEAUX_Click(sender, e)
        End Select
    End Sub

#Region "SELECTED"
    ''' <summary>
    ''' After the empty-selection guard, the action comes from the clicked item's Index, its
    ''' position in the top-level menu built by SetItemsMenuSELECTION. For example, Menu93 sits at
    ''' 14 in the point layout and runs AnalyseDistancesZonesCarte with Centroid. The sender must be
    ''' a MenuItem, or DirectCast throws InvalidCastException.
    ''' </summary>
    Private Sub MenuSELECTEDVILLES_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If mSelectedIDs.Count = 0 Then
            MsgBox("Aucun point n'est sélectionné !", MsgBoxStyle.Information, "Sélections")
            Exit Sub
        End If
        Select Case DirectCast(sender, MenuItem).Index
            Case 8 'exporter msh
                SauverMSHSelectedIAttributable()
            Case 9 'Gestion points
                DessinGestionVilles()
            Case 11 'intersection avec carte
                ' Indexes 11 and 12 run the same intersection in its two TypeIntersection modes,
                ' and 14 and 15 pair the distance analysis the same way.
                SelectionIntersectionAvecCarte(TypeIntersection.Centroid)
            Case 12 'intersection carte avec Ville
                SelectionIntersectionAvecCarte(TypeIntersection.Intersection)
            Case 14 'analyse de distance avec carte commune
                AnalyseDistancesZonesCarte(TypeIntersection.Centroid)
            Case 15 'analyse de distance avec carte intersection 
                AnalyseDistancesZonesCarte(TypeIntersection.Intersection)
            Case 16
            Case 17
        End Select
    End Sub



    ''' <summary>
    ''' Network counterpart of MenuSELECTEDVILLES_Click, with the same empty-selection guard and the
    ''' same index table. It differs only in the message text and in running DessinDeReseaux at
    ''' index 9.
    ''' </summary>
    Private Sub MenuSELECTEDRESEAUX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If mSelectedIDs.Count = 0 Then
            MsgBox("Aucun réseau n'est sélectionné !", MsgBoxStyle.Information, "Sélections")
            Exit Sub
        End If
        Select Case DirectCast(sender, MenuItem).Index
            Case 8 'exporter msh
                SauverMSHSelectedIAttributable()
            Case 9 'Gestion réseau
                DessinDeReseaux()
            Case 11 'intersection avec carte
                SelectionIntersectionAvecCarte(TypeIntersection.Centroid)
            Case 12 'intersection carte avec Ville
                SelectionIntersectionAvecCarte(TypeIntersection.Intersection)
            Case 14 'analyse de distance avec carte commune
                AnalyseDistancesZonesCarte(TypeIntersection.Centroid)
            Case 15 'analyse de distance avec carte intersection 
                AnalyseDistancesZonesCarte(TypeIntersection.Intersection)
            Case 16
            Case 17
        End Select
    End Sub


    ''' <summary>
    ''' Only indexes 8 and 9 act. Any other index falls through the Select and nothing is done.
    ''' </summary>
    Private Sub MenuSELECTEDFLUX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If mSelectedIDs.Count = 0 Then
            MsgBox("Aucun flux n'est sélectionné !", MsgBoxStyle.Information, "Sélections")
            Exit Sub
        End If
        Select Case DirectCast(sender, MenuItem).Index
            Case 8 'sauver msh
                SauverMSHSelectedIAttributable()
            Case 9 'Gestion flux
                DessinFlux()
        End Select
    End Sub

#End Region


#End Region

#End Region

End Class
