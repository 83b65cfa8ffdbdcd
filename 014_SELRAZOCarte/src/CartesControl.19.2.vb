' Resolves the layer chosen in the data panel and rebuilds the context menu for a map selection.
' The three Get functions parse the group-type text of mPanelDC.ListeGroupe into a TypeDeParent
' value. For the Carte type they return the map itself; for other types they look up the layer
' named in mPanelDC.NomGroupe within the matching collection of mCarte. SetMenuSelectionDispatch
' clears a menu collection, refills it, and adds the stored queries that belong to the object
' returned by GetIAttributableSelected. Every path reads mCarte and the two panel texts, so these
' must be set before any call.
#Region "Imports"
Option Strict On
Option Explicit On
Imports System.Drawing
Imports System.Windows.Forms
Imports SELRAZO.Carte.Composants
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Config.MyLicenceProvider
Imports SELRAZO.Windows.Forms

#End Region

Partial Public Class CartesControl
    Inherits UserControl

#Region "Declaration des variables"
#End Region

#Region "Propriétés"
    ' Retourne la couche sélectionnée

    Public Function GetIEtiquettable() As IEtiquettable
        ' With no map loaded the result is Nothing; otherwise ListeGroupe gives the kind of layer
        ' and NomGroupe gives its name, and both texts decide the result.
        If mCarte Is Nothing Then Return Nothing
        Dim T As Fonctions.TypeDeParent
        Try
            ' This Enum.Parse overload is case-sensitive and throws on text that names no
            ' TypeDeParent member; the catch turns such text into a Nothing result instead of an
            ' error.
            T = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Catch ex As Exception
            Return Nothing
        End Try
        ' Example: with ListeGroupe "Flux" and NomGroupe "A", the Flux branch looks up
        ' mCarte.mFlux("A") and returns that layer. Any TypeDeParent value not listed here falls
        ' through to Nothing.
        Select Case T
            Case Fonctions.TypeDeParent.Carte
                ' For the Carte type the name in NomGroupe is ignored and the map object itself is
                ' returned.
                Return mCarte
            Case Fonctions.TypeDeParent.Point
                Dim mCouche As Points.MyVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)
                ' A Nothing lookup result does not return here; it falls through to the final
                ' Return Nothing after the Select.
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Flux
                Dim mCouche As Flux.MyFlux = mCarte.mFlux(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Polygone
                Dim mCouche As Polygones.MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Cercle
                Dim mCouche As Cercles.MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Reseau
                Dim mCouche As Reseaux.MyReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
        End Select
        Return Nothing
    End Function

    Public Function GetIDiscretisableSelected() As IDiscretisable
        ' Resolves the selection with the same rules as GetIEtiquettable but returns it as
        ' IDiscretisable. Any change to the lookup rules has to be made in all three functions to
        ' keep them in step.
        If mCarte Is Nothing Then Return Nothing
        Dim T As Fonctions.TypeDeParent
        Try
            T = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Catch ex As Exception
            Return Nothing
        End Try
        Select Case T
            Case Fonctions.TypeDeParent.Carte
                Return mCarte
            Case Fonctions.TypeDeParent.Point
                Dim mCouche As Points.MyVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Flux
                Dim mCouche As Flux.MyFlux = mCarte.mFlux(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Polygone
                Dim mCouche As Polygones.MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Cercle
                Dim mCouche As Cercles.MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Reseau
                Dim mCouche As Reseaux.MyReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
        End Select
        Return Nothing
    End Function

    Public Function GetIRapportableSelected() As IRapportable
        ' Resolves the selection with the same parse-then-lookup rules as the two functions above,
        ' typed as IRapportable.
        If mCarte Is Nothing Then Return Nothing
        Dim T As Fonctions.TypeDeParent
        Try
            T = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Catch ex As Exception
            Return Nothing
        End Try
        Select Case T
            Case Fonctions.TypeDeParent.Carte
                Return mCarte
            Case Fonctions.TypeDeParent.Point
                Dim mCouche As Points.MyVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Flux
                Dim mCouche As Flux.MyFlux = mCarte.mFlux(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Polygone
                Dim mCouche As Polygones.MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Cercle
                Dim mCouche As Cercles.MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
            Case Fonctions.TypeDeParent.Reseau
                Dim mCouche As Reseaux.MyReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                If mCouche IsNot Nothing Then Return mCouche
        End Select
        Return Nothing
    End Function

#End Region

    Public Sub SetMenuSelectionDispatch(ByVal M As System.Windows.Forms.Menu.MenuItemCollection)
        ' Clearing first means each call rebuilds the whole menu rather than adding to what an
        ' earlier call left.
        M.Clear()

        ' Données
        Dim MenuSD As New MyMenuItem("Données", "TableAttributs", Nothing, Shortcut.None)
        ' All five data items go to MenuSelDonnees_Click, so within this submenu they differ only
        ' by their text and icon key.
        MenuSD.MenuItems.Add(New MyMenuItem(Fonctions.Lang.GetString("CarteControl.Menu77"), "TableAttributs", AddressOf MenuSelDonnees_Click, Shortcut.None))
        MenuSD.MenuItems.Add(New MyMenuItem(Fonctions.Lang.GetString("CarteControl.Menu149"), "TableAttributsLigne", AddressOf MenuSelDonnees_Click, Shortcut.None))
        MenuSD.MenuItems.Add(New MyMenuItem(Fonctions.Lang.GetString("CarteControl.Menu78"), "CarteSelection", AddressOf MenuSelDonnees_Click, Shortcut.None))
        MenuSD.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu112"), AddressOf MenuSelDonnees_Click, Shortcut.None))
        MenuSD.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu113"), AddressOf MenuSelDonnees_Click, Shortcut.None))

        ' Unlike the other submenu parents, which have no handler, the Requêtes parent has its own
        ' click handler. Its first child, Propriétés, goes to the same handler as the query items.
        Dim MenuSQL As New MyMenuItem("Requêtes", "SQL", AddressOf MenuSELECTIONDISPATCH_Click, Shortcut.None)
        Dim MenuP As New MyMenuItem("Propriétés", "DatabaseProprietes", AddressOf MenuRequetes_Click, Shortcut.None)
        MenuSQL.MenuItems.Add(MenuP)

        ' Query items are added only when an attributable object is selected; otherwise Requêtes
        ' holds only Propriétés.
        Dim IA As Base.Divers.IAttributable = Me.GetIAttributableSelected()
        If IA IsNot Nothing Then
            Try
                ' Ajout des requêtes
                Dim IR As Base.Divers.IRequetable = CType(IA, IRequetable)

                ' If IA does not implement IRequetable, the CType above throws and the empty catch
                ' skips every query. If a later step throws partway through the loop, items
                ' already added stay in the menu.
                For Each o As DictionaryEntry In IR.Requetes
                    Dim Q As SELRAZO.Data.Database.MyDatabaseRequete = CType(o.Value, SELRAZO.Data.Database.MyDatabaseRequete)
                    ' A query is listed only when its TABLE_ID equals the ID_OBJECT of the
                    ' selected object's database table. The item shows the query's KeyName and
                    ' goes to MenuRequetes_Click.
                    If Q.TABLE_ID = IR.DatabaseTable.ID_OBJECT Then MenuSQL.MenuItems.Add(New MyMenuItem(Q.KeyName, "SQL", AddressOf MenuRequetes_Click, Shortcut.None))
                Next
            Catch ex As Exception
            End Try
        End If

        ' Validation
        M.Add(New MyMenuItem(Fonctions.Lang.GetString("CarteControl.Menu76"), "ValiderRouge", AddressOf MenuSELECTIONCOMMUN_Click, Shortcut.None))
        ' Créer un tableau
        M.Add(New MyMenuItem("Créer un tableau", "TableAttributs", AddressOf MenuSELECTIONCOMMUN_Click, Shortcut.None))
        ' The validation, table, Sigma and the next two items all share MenuSELECTIONCOMMUN_Click.
        M.Add(New MyMenuItem(Fonctions.Lang.GetString("CarteControl.Menu115"), "Sigma", AddressOf MenuSELECTIONCOMMUN_Click, Shortcut.None))

        M.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu79"), AddressOf MenuSELECTIONCOMMUN_Click, Shortcut.None))
        M.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu111"), AddressOf MenuSELECTIONCOMMUN_Click, Shortcut.None))

        ' The order of the Add calls sets the display order, so the Données and Requêtes submenus,
        ' though built first, appear after the common items.
        M.Add(MenuSD)
        M.Add(MenuSQL)

        ' Séparateur
        M.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))

        ' Placed after the first separator, the zoom item goes to the same dispatch handler as the
        ' Requêtes parent.
        M.Add(New MyMenuItem(Fonctions.Lang.GetString("CarteControl.Menu80"), "Loupe", AddressOf MenuSELECTIONDISPATCH_Click, Shortcut.None))
        ' Dessiner-----------------
        Dim MenuDR As New MyMenuItem(MyMenuItem.StyleItem.Item, "Dessiner", Nothing, Shortcut.None)
        'Regrouper-----------------
        Dim MenuRE As New MyMenuItem(MyMenuItem.StyleItem.Item, "Regrouper", Nothing, Shortcut.None)
        'Zones-----------------
        Dim MenuZones As New MyMenuItem(MyMenuItem.StyleItem.Item, "Zones", Nothing, Shortcut.None)

        ' The Zones submenu is filled and added before Regrouper and Dessiner, so the menu shows
        ' them in the reverse of the order they were declared.
        MenuZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu85"), AddressOf MenuSelZones_Click, Shortcut.None))
        MenuZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu84"), AddressOf MenuSelZones_Click, Shortcut.None))
        MenuZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu86"), AddressOf MenuSelZones_Click, Shortcut.None))
        MenuZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu89"), AddressOf MenuSelZones_Click, Shortcut.None))
        'affichage des coordonnées des sommets
        MenuZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, "Voir les coordonnées", AddressOf MenuSelZones_Click, Shortcut.None))
        M.Add(MenuZones)

        ' The three grouping items share MenuSelRegrouper_Click and carry no icon key.
        MenuRE.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu81"), AddressOf MenuSelRegrouper_Click, Shortcut.None))
        MenuRE.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu82"), AddressOf MenuSelRegrouper_Click, Shortcut.None))
        MenuRE.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu83"), AddressOf MenuSelRegrouper_Click, Shortcut.None))
        M.Add(MenuRE)

        MenuDR.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Fonctions.Lang.GetString("CarteControl.Menu87"), AddressOf MenuSelDessin_Click, Shortcut.None))
        MenuDR.MenuItems.Add(New MyMenuItem(Fonctions.Lang.GetString("CarteControl.Menu88"), "PolygoneScinder", AddressOf MenuSelDessin_Click, Shortcut.None))
        ' Three drawing items share the PolygoneScinder icon key and MenuSelDessin_Click, so only
        ' their text tells them apart.
        MenuDR.MenuItems.Add(New MyMenuItem("Splitter le polygone", "PolygoneScinder", AddressOf MenuSelDessin_Click, Shortcut.None))
        MenuDR.MenuItems.Add(New MyMenuItem("Modifier le voisinage des zones", "PolygoneScinder", AddressOf MenuSelDessin_Click, Shortcut.None))
        M.Add(MenuDR)

        ' Séparateurs
        M.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        ' These separators come after the last item, so nothing follows them at the end of the
        ' menu.
        M.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        M.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        M.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        M.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        M.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
    End Sub

End Class
