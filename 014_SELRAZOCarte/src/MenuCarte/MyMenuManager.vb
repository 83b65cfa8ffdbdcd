' Builds the map window's menus from NEWLANG.GetItemByNumber keys and turns their clicks into
' calls on one map control kept in the shared field mCC. The builders append items to a dropdown
' that must be empty on entry, then fetch parents back by position to fill their submenus, and
' wire each menu level to one shared handler. Most handlers find the clicked item from its
' position among its siblings with IndexOf, separators included, then call a method of the control
' or a helper here. Those helpers show an open or save dialog, check that the file exists and pass
' the path on. So the order of items in a builder and the case numbers in its handler must change
' together, and a control must be stored before any item is clicked.
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Graph.GraphModel
Imports Selrazo.Carte.Formes.Tools
Imports Selrazo.Carte.Formes.Viewers
Imports Selrazo.Carte.Attributs
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.ActionBoutons
Imports Selrazo.Utilities
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.[Lib]
Imports Selrazo.Windows.Forms.Librairies


Namespace MenuCarte

Partial Public Class MyMenuManager
    ''' <summary>
    ''' Shared by every menu built here and by all their handlers. Each builder that takes a
    ''' CartesControl overwrites it, so if menus are built for more than one control, every item
    ''' acts on the control stored last. Handlers read it at click time and mostly use it without a
    ''' Nothing check, so a control must be stored before the first click.
    ''' </summary>
    Shared mCC As CartesControl

    ''' <summary>
    ''' Forwards a script to the stored control for display. With no control stored, the call is
    ''' dropped instead of raising. The wizards opened from this class wire their AffichePGM event
    ''' to it.
    ''' </summary>
    Protected Shared Sub onAffichePGM(ByVal Code As String)
        If mCC IsNot Nothing Then mCC.onAffichePGM(Code)
    End Sub

    ''' <summary>
    ''' Reads or replaces the same shared field that the builders set. Replacing it redirects every
    ''' menu item already built, because handlers read the field when clicked, not when built.
    ''' MenuOuvreMSHDirect goes through this property rather than the field.
    ''' </summary>
    Public Shared Property CarteControl() As CartesControl
        Get
            Return mCC
        End Get
        Set(ByVal Value As CartesControl)
            mCC = Value
        End Set
    End Property

    ''' <summary>
    ''' Fills the Open submenu with seven entries sharing MenuFichierOpen_Click, which maps
    ''' positions 0 to 6 to one opener each. Only the first entry carries a shortcut. The collection
    ''' must be empty on entry, since the handler counts positions from its first item.
    ''' </summary>
    Public Shared Sub SetMenuFichierOuvrir(ByVal mi1 As ToolStripItemCollection)
        Dim a As New EventHandler(AddressOf MenuFichierOpen_Click)
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.2.1"), a, (Keys.Control Or Keys.O)))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.2.2"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.2.3"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.2.4"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.2.5"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.2.6"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.2.7"), a, Keys.None))
    End Sub

    ''' <summary>
    ''' Seven Save entries in the order MenuFichierSave_Click matches. Ctrl+S sits on position 0,
    ''' which calls MenuEnregistreCARTE, the same method as the Tools menu's position 14.
    ''' </summary>
    Public Shared Sub SetMenuFichierSave(ByVal mi2 As ToolStripItemCollection)
        Dim a As New EventHandler(AddressOf MenuFichierSave_Click)
        mi2.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.3.1"), a, (Keys.Control Or Keys.S)))
        mi2.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.3.2"), a, Keys.None))
        mi2.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.3.3"), a, Keys.None))
        mi2.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.3.4"), a, Keys.None))
        mi2.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.3.5"), a, Keys.None))
        mi2.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.3.6"), a, Keys.None))
        mi2.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.3.7"), a, Keys.None))
    End Sub

    ''' <summary>
    ''' Five base-map entries for MenuFichierFondCarte_Click. The last reuses the Carte.6.0 key of
    ''' the layer menu's first entry, and like that entry it leads to GestionCouches on the control.
    ''' </summary>
    Public Shared Sub SetMenuFichierFondCarte(ByVal mi3 As ToolStripItemCollection)
        Dim a As New EventHandler(AddressOf MenuFichierFondCarte_Click)
        mi3.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.4.0.1"), a, Keys.None))
        mi3.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.4.0.2"), a, Keys.None))
        mi3.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.4.1"), a, Keys.None))
        mi3.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.4.2"), a, Keys.None))
        mi3.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.0"), a, Keys.None))
    End Sub

    ''' <summary>
    ''' Setup, preview and print, at positions 0 to 2 of MenuFichierPrint_Click. Ctrl+P is bound to
    ''' the third, so the shortcut goes to ImprimerCARTE, not to setup or preview.
    ''' </summary>
    Public Shared Sub SetMenuFichierPrint(ByVal mi5 As ToolStripItemCollection)
        Dim a As New EventHandler(AddressOf MenuFichierPrint_Click)
        mi5.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.6.1"), a, Keys.None))
        mi5.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.6.2"), a, Keys.None))
        mi5.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.1.6.3"), a, Keys.P Or Keys.Control))
    End Sub

    ''' <summary>
    ''' Builds the File menu and stores CC for every handler. The resulting top level is: 0 new, 1
    ''' open, 2 save, 3 base map, 4 external import, 5 print, 6 separator, then 7 and 8, which
    ''' MenuFichier_Click acts on. Each parent is fetched back by a fixed index right after it is
    ''' added, so miFile must start empty. If it already held items, DirectCast would pick an
    ''' earlier entry or fail.
    ''' </summary>
    Public Shared Sub SetMenuFichier(ByVal miFile As ToolStripMenuItem, ByVal CC As CartesControl)
        mCC = CC
        ' Serves the whole top level, including the five submenu parents. A click on a parent also
        ' reaches this handler, and its Select Case has no action for those positions.
        Dim a As New EventHandler(AddressOf MenuFichier_Click)
        ' Only the six external-import entries use this second handler. Its positions 0 to 5
        ' choose a wizard or an opener.
        Dim a2 As New EventHandler(AddressOf MenuFichierExterne_Click)
        With NEWLANG
            miFile.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.1"), a, (Keys.Control Or Keys.N))) 'Nouveau, nouvelle carte
            miFile.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.2"), a, Keys.None))
            ' Position 1 is the Open entry just added. Its dropdown is filled by
            ' SetMenuFichierOuvrir before the next top-level entry is added, and the same
            ' add-then-fetch step repeats for positions 2, 3, 4 and 5.
            Dim mi1 = DirectCast(miFile.DropDownItems(1), MyToolStripMenuItem)
            SetMenuFichierOuvrir(mi1.DropDownItems)
            '###########################
            miFile.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.3"), a, Keys.None))
            Dim mi2 = DirectCast(miFile.DropDownItems(2), MyToolStripMenuItem)
            SetMenuFichierSave(mi2.DropDownItems)
            '###########################
            miFile.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.4"), a, Keys.None))
            Dim mi3 = DirectCast(miFile.DropDownItems(3), MyToolStripMenuItem)
            SetMenuFichierFondCarte(mi3.DropDownItems)
            '###########################
            miFile.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.5"), a, Keys.None))
            Dim mi4 = DirectCast(miFile.DropDownItems(4), MyToolStripMenuItem)
            ' The import entries are written inline rather than by a helper, so their order has to
            ' be kept in step with the case numbers in MenuFichierExterne_Click by hand.
            mi4.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.5.1"), a2, Keys.None))
            mi4.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.5.2"), a2, Keys.None))
            mi4.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.5.3"), a2, Keys.None))
            mi4.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.5.4"), a2, Keys.None))
            mi4.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.5.5"), a2, Keys.None))
            mi4.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.5.6"), a2, Keys.None))
            '###########################
            miFile.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.6"), a, Keys.None))
            Dim mi5 = DirectCast(miFile.DropDownItems(5), MyToolStripMenuItem)
            SetMenuFichierPrint(mi5.DropDownItems)
            '###########################
            miFile.DropDownItems.Add(New ToolStripSeparator)
            miFile.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.7"), a, Keys.None))
            miFile.DropDownItems.Add(New MyToolStripMenuItem(.GetItemByNumber("Carte.1.8"), a, Keys.None))
        End With
    End Sub

    ''' <summary>
    ''' Positions 0, 1, 2, 4 and 6 go through dialog helpers of this class that ask for a file
    ''' first; 3 and 5 call the control directly. The assignment from Object to ToolStripMenuItem
    ''' relies on implicit narrowing (Option Strict Off) and throws if sender is any other type, a
    ''' pattern shared by nearly every handler here.
    ''' </summary>
    Private Shared Sub MenuFichierOpen_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' GetCurrentParent returns the dropdown that holds the item, so IndexOf gives its position
        ' among its siblings, separators included.
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 : MenuOuvreCARTE()
            Case 1 : MenuOuvreMSH()
            Case 2 : MenuOuvreStyleCARTE()
            Case 3 : mCC.OuvreOpenStreetMap()
            Case 4 : MenuOuvreImageFond()
            Case 5 : mCC.OuvreRepertoireRasterVierge()
            Case 6 : MenuOuvreMMT()
        End Select
    End Sub

    ''' <summary>
    ''' Each entry goes straight to the control; nothing here checks that a map is open.
    ''' </summary>
    Private Shared Sub MenuFichierPrint_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 : mCC.ConfigImprimerCARTE()
            Case 1 : mCC.ApercuImprimerCARTE()
            Case 2 : mCC.ImprimerCARTE()
        End Select
    End Sub

    ''' <summary>
    ''' Only positions 7 and 8 act: 7 closes the control's ParentForm, 8 closes its AppliForm.
    ''' Position 0, the new-map entry, is matched but runs nothing, and the submenu parents at 1 to
    ''' 5 fall through.
    ''' </summary>
    Private Shared Sub MenuFichier_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
            Case 7                                              'Fermer
                mCC.ParentForm.Close()
            Case 8                                              'Quitter
                mCC.AppliForm.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Cases 1 and 6 check their own preconditions. The export needs a loaded map. The selection
    ''' save needs an active layer with at least one selected item, and otherwise shows the Carte.2
    ''' warning.
    ''' </summary>
    Private Shared Sub MenuFichierSave_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Indices 0 to 6 match the seven entries added in SetMenuFichierSave.
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 : MenuEnregistreCARTE()
            Case 1
                ' With no map loaded, the export window is not opened at all.
                If mCC.mCarte Is Nothing Then Exit Sub
                ' The export window receives the map and SaveType.All. ShowDialog blocks until the
                ' window is closed.
                Dim F As New Formes.Divers.ExportImage(mCC.mCarte, Formes.Divers.ExportImage.SaveType.All)
                F.ShowDialog()
            Case 2 : MenuSaveMSH()
            Case 3 : MenuSauverFondDeCarteSELRAZO()
            Case 4 : MenuSauverTableAttributs()
            Case 5 : MenuEnregistreImage()
            Case 6
                ' Without an active layer the click does nothing. An empty selection shows the
                ' same warning used by the base-map case and by MenuSelDonnees_Click.
                Dim CF As Couches.MyCoucheFactory = mCC.GetCoucheFactorySelected()
                If CF Is Nothing Then Exit Sub
                If CF.SelectedIDs.Count = 0 Then
                    LANGMESSAGES.GetAvertissement("Carte.2")
                Else
                    ' No name is passed here. The base-map case in MenuFichierFondCarte_Click
                    ' calls the overload that takes a prefix it got from a dialog.
                    CF.SauverMSHSelection()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Copies the active layer's attribute table under the name chosen; the layer keeps its own.
    ''' </summary>
    Public Shared Sub MenuSauverTableAttributs()
        ' With no active layer, or no table attached to it, there is nothing to copy, so the
        ' method returns before any dialog is shown.
        Dim CF As Couches.MyCoucheFactory = mCC.GetCoucheFactorySelected()
        If CF Is Nothing OrElse CF.TableSELRAZO Is Nothing Then Exit Sub
        Dim SF As New SaveFile
        SF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        ' Both names go through ToLower before they are compared, so choosing the table's own file
        ' in any letter case copies nothing. Any other existing file is overwritten, because the
        ' last argument of File.Copy is True.
        If SF.ShowDialog = DialogResult.OK AndAlso SF.FileName.ToLower <> CF.TableSELRAZO.Fichier.ToLower Then
            IO.File.Copy(CF.TableSELRAZO.Fichier, SF.FileName, True)
        End If
    End Sub

    Private Shared Sub MenuFichierFondCarte_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Indices 0 to 4 match the five entries added in SetMenuFichierFondCarte.
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            ' Position 0 asks for an MSH file through MenuAjouterFondDeCarteMSH. Positions 1 and 2
            ' both take MMT tables but send them to different control methods.
            Case 0 : MenuAjouterFondDeCarteMSH()
            Case 1
                Dim [OF] As New OpenFile
                [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
                ' AndAlso keeps File.Exists from running after a cancel, and a file that vanished
                ' meanwhile is skipped.
                If [OF].ShowDialog = DialogResult.OK AndAlso IO.File.Exists([OF].FileName) Then mCC.AjouterFondDeCarteMMT([OF].FileName)
            ' Position 2 is the same call the point menu makes at its position 5, with Direct set
            ' to True.
            Case 2 : MenuAjouterVillesMMT(True)
            Case 3
                ' The selected items of the active layer become a base map of their own, added
                ' to the map.
                Dim CF As Couches.MyCoucheFactory = mCC.GetCoucheFactorySelected()
                If CF Is Nothing Then Exit Sub
                If CF.SelectedIDs.Count = 0 Then
                    LANGMESSAGES.GetAvertissement("Carte.2")
                    Exit Sub
                End If
                ' The save dialog only supplies a name. Pref is derived from it by
                ' GetFullPathWithOutExtension, the selection is written under Pref, and the same
                ' text with ".msh" appended is then added as a layer.
                Dim SF As New SaveFile
                SF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
                SF.IsValideNameCouche = True
                If SF.ShowDialog = DialogResult.OK Then
                    Dim Pref As String = Selrazo.Config.Fonctions.GetFullPathWithOutExtension(SF.FileName)
                    CF.SauverMSHSelection(Pref)
                    ' MenuAjouteMSH checks that the file exists, so if nothing was written under
                    ' Pref & ".msh", no layer is added and no message is shown.
                    MenuAjouteMSH(Pref & ".msh")
                End If
            Case 4 : mCC.GestionCouches()
        End Select
    End Sub

    ''' <summary>
    ''' Entries 0 to 3 open the wizards that turn a Shape, MapInfo, E00 or Illustrator file into a
    ''' base map; their script is run by the program. 4 makes a base map from a table of ID, X and
    ''' Y columns, 5 opens an elevation model.
    ''' </summary>
    Private Shared Sub MenuFichierExterne_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' F stays Nothing for positions 4 and 5, which act at once, so only the four wizards reach
        ' ShowDialog at the end.
        Dim F As Form = Nothing
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                Dim A0 As New Formes.Assistants.AssistSHPTOMSH
                ' AddressOf onCompile binds to the overload of onCompile that fits the delegate of
                ' the wizard's Compile event, and onAffichePGM is bound the same way. A script the
                ' wizard raises therefore reaches the stored control while the dialog is still
                ' open.
                AddHandler A0.Compile, AddressOf onCompile
                AddHandler A0.AffichePGM, AddressOf onAffichePGM
                F = A0
            Case 1
                Dim A1 As New Formes.Assistants.AssistMIFTOMSH
                AddHandler A1.Compile, AddressOf onCompile
                AddHandler A1.AffichePGM, AddressOf onAffichePGM
                F = A1
            Case 2
                Dim A2 As New Formes.Assistants.AssistE00toMSH
                AddHandler A2.Compile, AddressOf onCompile
                AddHandler A2.AffichePGM, AddressOf onAffichePGM
                F = A2
            Case 3
                Dim A3 As New Formes.Assistants.AssistAItoMSH
                AddHandler A3.Compile, AddressOf onCompile
                AddHandler A3.AffichePGM, AddressOf onAffichePGM
                F = A3
            Case 4 : MenuOuvreMMT()
            Case 5 : mCC.OuvreDEM()
        End Select
        ' The wizard is modal, so its Compile and AffichePGM events fire before this method
        ' returns.
        If F IsNot Nothing Then F.ShowDialog()
    End Sub

    'Ouverture Directe d'un fichier MSH
    Public Shared Function MenuOuvreMSHDirect() As Carte.Couches.MyCoucheFactory
        ' Opens one MSH file and returns the MyCoucheFactory produced by OuvreMSH. A cancelled
        ' dialog returns Nothing, so callers must test the result.
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        Dim retour As Couches.MyCoucheFactory
        If [OF].ShowDialog = DialogResult.OK Then
            ' The empty second argument and False are passed as they stand. No existence check is
            ' made here, unlike the single-path MenuOuvreMSH.
            retour = CarteControl.OuvreMSH([OF].FileName, "", False)
            Return retour
        End If
        Return Nothing
    End Function

    'Ouverture d'un ou de plusieurs fichier MSH
    Public Shared Sub MenuOuvreMSH()
        ' Multi-select dialog. One file goes to the single-path overload, which checks that it
        ' exists; several go to the list overload together.
        Dim [OF] As New OpenFile
        [OF].MultiSelect = True
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        Dim Retour As DialogResult = [OF].ShowDialog()
        If Retour = DialogResult.OK Then
            ' An empty FileName after OK is treated as nothing chosen.
            If [OF].FileName <> "" Then
                ' With exactly one file, FileName is enough; the count only selects which overload
                ' runs.
                If [OF].FileNames.Count > 1 Then
                    MenuOuvreMSH([OF].FileNames)
                Else
                    MenuOuvreMSH([OF].FileName)
                End If
            End If
        End If
        [OF].MultiSelect = False
    End Sub

    'Ouverture Directe d'un fichier MSH
    Public Shared Sub MenuOuvreMSH(ByVal Path As String)
        ' A missing path is ignored without a message. Otherwise OuvreChoixMSH is called with
        ' True, as for the list.
        If IO.File.Exists(Path) Then mCC.OuvreChoixMSH(Path, True)
    End Sub

    'Ouverture Directe d'un fichier MSH
    Public Shared Sub MenuOuvreMSH(ByVal Path As List(Of String))
        ' The list is passed on as is, so checking that each path exists is left to OuvreChoixMSH.
        mCC.OuvreChoixMSH(Path, True)
    End Sub

    'Ajoute Directe d'un fichier MSH
    Public Shared Sub MenuAjouteMSH()
        ' Serves the Open entries of the polygon, point and network menus and the first circle
        ' entry. The chosen MSH file goes through the path overload below.
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        If [OF].ShowDialog = DialogResult.OK Then
            If [OF].FileName <> "" Then MenuAjouteMSH([OF].FileName)
        End If
    End Sub

    'Ajoute Directe d'un fichier MSH
    Public Shared Sub MenuAjouteMSH(ByVal Path As String)
        ' Adds the file with an empty second argument and True. A missing file is ignored, which
        ' also covers the base-map case where SauverMSHSelection wrote nothing.
        If IO.File.Exists(Path) Then mCC.AjouteMSH(Path, "", True)
    End Sub

    Public Shared Sub MenuSaveMSH()
        ' Same dialog setup as the other MSH saves here: filter Filtre.2 and IsValideNameCouche
        ' set. A cancel writes nothing.
        Dim SF As New SaveFile
        SF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        SF.IsValideNameCouche = True
        ' The chosen FileName is handed to SauverMSH unchanged.
        If SF.ShowDialog = DialogResult.OK Then mCC.SauverMSH(SF.FileName)
    End Sub

    ''' <summary>
    ''' Reached from the Open submenu at position 6 and from the external import menu at position 4.
    ''' Both ask for the MMT table first and then, through the path overload, for a destination
    ''' name.
    ''' </summary>
    Public Shared Sub MenuOuvreMMT()
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        Dim Retour As DialogResult = [OF].ShowDialog()
        If Retour = DialogResult.OK Then
            MenuOuvreMMT([OF].FileName)
        End If
    End Sub

    'Ouverture d'un fichier MMT avec Choix de la Couche MSH de destination
    Public Shared Sub MenuOuvreMMT(ByVal Path As String)
        ' If the table is missing, no second dialog appears. The destination comes from a save
        ' dialog, so it may name a file that does not exist yet. Both flags are passed as True.
        If IO.File.Exists(Path) Then
            Dim sf As New SaveFile
            sf.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
            sf.IsValideNameCouche = True
            If sf.ShowDialog = DialogResult.OK Then mCC.OuvreMMT(Path, sf.FileName, True, True)
        End If
    End Sub

    'Ouverture d'un ou de plusieurs fichier MSH
    Public Shared Sub MenuAjouterFondDeCarteMSH()
        ' Uses the non-short-circuit And, so both tests run, but the call happens only when a name
        ' was chosen and the result is OK.
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        Dim Retour As DialogResult = [OF].ShowDialog()
        If [OF].FileName <> "" And Retour = DialogResult.OK Then
            MenuAjouterFondDeCarteMSH([OF].FileName)
        End If
    End Sub

    'Ajouter un fond de carte MSH
    Public Shared Sub MenuAjouterFondDeCarteMSH(ByVal Path As String)
        ' The empty second argument is passed as is; a missing path is ignored.
        If IO.File.Exists(Path) Then mCC.AjouterFondDeCarteMSH(Path, "")
    End Sub

    'Import de données Excel dans l'état actuel de la carte 
    Public Shared Sub MenuImportDonneesCarte()
        ' Reached from the Values menu at position 2. No dialog is shown here; the control's
        ' OuvreValeur is called with True.
        mCC.OuvreValeur(True)
    End Sub

    'Import de données (Fonctions) dans l'état actuel de la carte 
    Public Shared Sub MenuImportDonneesFonctionCarte()
        ' Asks for an MMT table and hands its path to the overload below. A cancelled dialog does
        ' nothing.
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        Dim Retour As DialogResult = [OF].ShowDialog()
        If Retour = DialogResult.OK Then MenuImportDonneesFonctionCarte([OF].FileName)
    End Sub

    'Import de données (Fonctions) dans l'état actuel de la carte 
    Public Shared Sub MenuImportDonneesFonctionCarte(ByVal Path As String)
        ' Missing files are ignored. An existing path goes to OuvreValeurFonction with True.
        If IO.File.Exists(Path) Then mCC.OuvreValeurFonction(Path, True)
    End Sub

    Public Shared Sub MenuOuvreValeursResidusMMT()
        ' Called from the Values menu at position 5 and from MenuAnalyses_Click at position 4. In
        ' the second case CreeClasseQuartiles runs next whether or not a file was chosen here.
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        If [OF].ShowDialog = DialogResult.OK Then MenuOuvreValeursResidusMMT([OF].FileName)
    End Sub

    Public Shared Sub MenuOuvreValeursResidusMMT(ByVal Path As String)
        ' Missing files are ignored, so a cancelled or mistyped choice leaves the map unchanged.
        If IO.File.Exists(Path) Then mCC.OuvreValeursResidusMMT(Path)
    End Sub

    'Ouverture d'un ou de plusieurs fichier CARTE
    Public Shared Sub MenuOuvreCARTE()
        ' Picks one map file with the Filtre.1 filter. The path overload checks that it exists
        ' before opening.
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.1")
        Dim Retour As DialogResult = [OF].ShowDialog()
        If [OF].FileName <> "" And Retour = DialogResult.OK Then
            MenuOuvreCARTE([OF].FileName)
        End If
    End Sub

    'Ouverture d'un ou de plusieurs fichier CARTE
    Public Shared Sub MenuOuvreCARTE(ByVal Path As String)
        If IO.File.Exists(Path) Then
            ' After OuvreMIC, the control is brought to the front of its siblings so the newly
            ' opened map is visible.
            mCC.OuvreMIC(Path, True, True)
            mCC.BringToFront()
        End If
    End Sub


    'Ouverture d'un Style de Carte Memoire
    Public Shared Sub MenuOuvreStyleCARTE()
        ' Same Filtre.1 dialog as MenuOuvreCARTE, but the file goes to OuvreStyleCARTE instead of
        ' OuvreMIC.
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.1")
        Dim Retour As DialogResult = [OF].ShowDialog()
        If [OF].FileName <> "" And Retour = DialogResult.OK Then
            MenuOuvreStyleCARTE([OF].FileName)
        End If
    End Sub

    'Ouverture d'un Style de Carte Memoire
    Public Shared Sub MenuOuvreStyleCARTE(ByVal Path As String)
        If IO.File.Exists(Path) Then
            ' Same two flags and the same BringToFront step as MenuOuvreCARTE.
            mCC.OuvreStyleCARTE(Path, True, True)
            mCC.BringToFront()
        End If
    End Sub

    'Sauvegarde automatique sans dialogue d'une carte memoire
    Public Shared Sub MenuEnregistreCARTE()
        ' Shared by the File > Save position 0 and the Tools position 14. It adds nothing to the
        ' control's EnregistrerCarte.
        mCC.EnregistrerCarte()
    End Sub

    'Sauvegarde automatique sans dialogue d'une carte memoire
    Public Shared Sub MenuEnregistreImage()
        ' Shared by the File > Save position 5 and the Tools position 13.
        mCC.EnregistrerImage()
    End Sub

    Public Shared Sub MenuSauverFondDeCarteSELRAZO()
        ' Writes through ExportXY to the chosen name, using the table filter Filtre.8 and with
        ' IsValideNameCouche set.
        Dim SF As New SaveFile
        SF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        SF.IsValideNameCouche = True
        If SF.ShowDialog = DialogResult.OK Then mCC.ExportXY(SF.FileName)
    End Sub

    'Ouverture d'un ou de plusieurs fichiers RASTER
    Public Shared Sub MenuOuvreImageFond()
        Dim [OF] As New OpenFile
        ' The dialog starts in the folder that CONFIG.GENERAL.Libs holds under the IMAGES key.
        [OF].InitialDirectory = Déclarations.CONFIG.GENERAL.Libs.Item("IMAGES")
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.18")
        Dim Retour As DialogResult = [OF].ShowDialog()
        If [OF].FileName <> "" And Retour = DialogResult.OK Then
            MenuOuvreImageFond([OF].FileName)
        End If
    End Sub

    'Ouverture d'un ou de plusieurs fichiers RASTER
    Public Shared Sub MenuOuvreImageFond(ByVal Path As String)
        If IO.File.Exists(Path) Then
            ' Missing files are ignored; existing ones go to OuvreImageFond unchanged.
            mCC.OuvreImageFond(Path)
        End If
    End Sub

    ''' <summary>
    ''' The layout MenuValeurs_Click depends on: entry 0, separator at 1, entries 2 to 5, separator
    ''' at 6, entries 7 to 9. This overload does not store a control.
    ''' </summary>
    Public Shared Sub SetMenuValeur(ByVal miVal As ToolStripItemCollection)
        Dim a As New EventHandler(AddressOf MenuValeurs_Click)
        miVal.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.2.1"), a, Keys.None))
        miVal.Add(New ToolStripSeparator)
        miVal.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.2.2"), a, Keys.None))
        miVal.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.2.3"), a, Keys.None))
        miVal.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.2.4"), a, Keys.None))
        miVal.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.2.5"), a, Keys.None))
        miVal.Add(New ToolStripSeparator)
        miVal.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.2.6"), a, Keys.None))
        miVal.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.2.7"), a, Keys.None))
        miVal.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.2.8"), a, Keys.None))
    End Sub

    ''' <summary>
    ''' Stores CC before filling the submenu. The collection overload alone leaves mCC unchanged and
    ''' relies on another builder having stored it.
    ''' </summary>
    Public Shared Sub SetMenuValeur(ByVal miVal As ToolStripMenuItem, ByVal CC As CartesControl)
        mCC = CC
        SetMenuValeur(miVal.DropDownItems)
    End Sub

    ''' <summary>
    ''' Positions 1 and 6 are separators and never click. Position 0 is the same
    ''' ChangeVariableIdentifiant call as the map menu's position 1. Position 3 passes IsCarte as
    ''' True, so the Excel table goes to the map form. Positions 7 to 9 call the three
    ''' AjouteVariable methods in item order.
    ''' </summary>
    Private Shared Sub MenuValeurs_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                mCC.ChangeVariableIdentifiant()
            Case 2
                MenuImportDonneesCarte()
            Case 3
                AssistantImportExcelDirect(True)
            Case 4
                MenuImportDonneesFonctionCarte()
            Case 5
                MenuOuvreValeursResidusMMT()
            Case 7
                mCC.AjouteVariableAires()
            Case 8
                mCC.AjouteVariablePerimetres()
            Case 9
                mCC.AjouteVariableDeniveles()
        End Select
    End Sub

    Public Shared Sub AssistantImportExcelDirect(ByVal IsCarte As Boolean)
        ' The three dialog helpers differ only in filter (Filtre.7, Filtre.20, Filtre.21) and in
        ' the overload they call. Each passes IsCarte through unchanged.
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.7")
        If [OF].ShowDialog = DialogResult.OK Then AssistantImportExcelDirect([OF].FileName, IsCarte)
    End Sub

    Public Shared Sub AssistantImportCSVDirect(ByVal IsCarte As Boolean)
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.20")
        If [OF].ShowDialog = DialogResult.OK Then AssistantImportCSVDirect([OF].FileName, IsCarte)
    End Sub

    Public Shared Sub AssistantImportDBFDirect(ByVal IsCarte As Boolean)
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.21")
        If [OF].ShowDialog = DialogResult.OK Then AssistantImportDBFDirect([OF].FileName, IsCarte)
    End Sub

    ''' <summary>
    ''' A missing file is ignored. With IsCarte the file is joined to the active layer of the map
    ''' control; otherwise, or with no control, it opens in the import window of the data part.
    ''' </summary>
    Public Shared Sub AssistantImportExcelDirect(ByVal Path As String, ByVal IsCarte As Boolean)
        If Not IO.File.Exists(Path) Then Exit Sub
        If IsCarte AndAlso mCC IsNot Nothing Then
            ' Two classes share the name DonneesImportExcel. The one under Formes.Variables takes
            ' the control and the path; the one in Global.SELRAZO.Data takes only the path.
            Dim F As New Formes.Variables.DonneesImportExcel(mCC, Path)
            F.ShowDialog()
        Else
            Dim F As New Global.SELRAZO.Data.Formes.Variables.DonneesImportExcel(Path)
            F.ShowDialog()
        End If
    End Sub

    Public Shared Sub AssistantImportCSVDirect(ByVal Path As String, ByVal IsCarte As Boolean)
        ' Same rule as the Excel import: a missing file does nothing; with IsCarte and a stored
        ' control the map's form opens; otherwise the Global.SELRAZO.Data form opens with the path
        ' alone.
        If Not IO.File.Exists(Path) Then Exit Sub
        If IsCarte AndAlso mCC IsNot Nothing Then
            Dim F As New Formes.Variables.DonneesImportCSV(mCC, Path)
            F.ShowDialog()
        Else
            Dim F As New Global.SELRAZO.Data.Formes.Variables.DonneesImportCSV(Path)
            F.ShowDialog()
        End If
    End Sub

    Public Shared Sub AssistantImportDBFDirect(ByVal Path As String, ByVal IsCarte As Boolean)
        ' Same three-way choice for DBF tables, with the same pair of like-named forms.
        If Not IO.File.Exists(Path) Then Exit Sub
        If IsCarte AndAlso mCC IsNot Nothing Then
            Dim F As New Formes.Variables.DonneesImportDBF(mCC, Path)
            F.ShowDialog()
        Else
            Dim F As New Global.SELRAZO.Data.Formes.Variables.DonneesImportDBF(Path)
            F.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Opens the export wizard on the table at Path; the script it writes is run and shown as the
    ''' map's other scripts are.
    ''' </summary>
    Public Shared Sub AssistantExporter(ByVal Path As String)
        If Not IO.File.Exists(Path) Then Exit Sub
        ' Both events are wired before ShowDialog because the wizard can raise them while it is
        ' modal. Without a stored control, onCompile and onAffichePGM drop what they receive.
        Dim A As New Global.SELRAZO.Data.AssistEXPORTER(Path)
        AddHandler A.Compile, AddressOf onCompile
        AddHandler A.AffichePGM, AddressOf onAffichePGM
        A.ShowDialog()
    End Sub

    Protected Shared Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        ' Forwards the script with both flags unchanged. With no control stored, the script is
        ' dropped rather than raising.
        If mCC IsNot Nothing Then mCC.onCompile(Code, Silent, Forced)
    End Sub

    ''' <summary>
    ''' The wizards of this menu hand over their script alone: it is run as a script typed by the
    ''' user is, with its messages shown.
    ''' </summary>
    Protected Shared Sub onCompile(ByVal Code As String)
        onCompile(Code, False, True)
    End Sub

    Public Shared Sub ReinitMenuAttributs(ByVal miAttrib As ToolStripMenuItem)
        ' Adjusts the menu built by SetMenuAttributs and indexes its layout directly, so mCC and
        ' mCC.mDC must exist. With no pending changes, entries 0 and 1 are disabled; when there
        ' are changes, their state is left as it is.
        If Not mCC.mDC.HasChanges Then
            miAttrib.DropDownItems(0).Enabled = False
            miAttrib.DropDownItems(1).Enabled = False
        End If
        ' The layer kind decides entries 10 and 11 of the column submenu. IsFlux, IsReseaux and
        ' IsCercle are tested in that order, so the first true one wins.
        If mCC.mDC.IsFlux Then
            ' The nested DirectCast calls assume entry 10 is a menu item with at least twelve
            ' MyToolStripMenuItem children, as SetMenuAttributs creates it. Any other layout
            ' throws here.
            With DirectCast(DirectCast(miAttrib.DropDownItems(10), ToolStripMenuItem).DropDownItems(10), MyToolStripMenuItem)
                Dim Lang = NEWLANG.GetItemByNumber("Carte.3.10.10")
                ' Text and ImageString both come from the same NEWLANG item, so the label and the
                ' image always change together.
                .Text = Lang.ToString
                .ImageString = Lang.ImageString
                .Visible = True
            End With
            With DirectCast(DirectCast(miAttrib.DropDownItems(10), ToolStripMenuItem).DropDownItems(11), MyToolStripMenuItem)
                Dim Lang = NEWLANG.GetItemByNumber("Carte.3.10.11")
                .Text = Lang.ToString
                .ImageString = Lang.ImageString
                .Visible = True
            End With
        ElseIf mCC.mDC.IsReseaux Then
            With DirectCast(DirectCast(miAttrib.DropDownItems(10), ToolStripMenuItem).DropDownItems(10), MyToolStripMenuItem)
                ' Network layers use the ".2" variants of both keys and show both entries.
                Dim Lang = NEWLANG.GetItemByNumber("Carte.3.10.10.2")
                .Text = Lang.ToString
                .ImageString = Lang.ImageString
                .Visible = True
            End With
            With DirectCast(DirectCast(miAttrib.DropDownItems(10), ToolStripMenuItem).DropDownItems(11), MyToolStripMenuItem)
                Dim Lang = NEWLANG.GetItemByNumber("Carte.3.10.11.2")
                .Text = Lang.ToString
                .ImageString = Lang.ImageString
                .Visible = True
            End With
        ElseIf mCC.mDC.IsCercle Then
            With DirectCast(DirectCast(miAttrib.DropDownItems(10), ToolStripMenuItem).DropDownItems(10), MyToolStripMenuItem)
                ' Circle layers use the ".3" variant for entry 10 only and hide entry 11.
                Dim Lang = NEWLANG.GetItemByNumber("Carte.3.10.10.3")
                .Text = Lang.ToString
                .ImageString = Lang.ImageString
                .Visible = True
            End With
            With DirectCast(DirectCast(miAttrib.DropDownItems(10), ToolStripMenuItem).DropDownItems(11), MyToolStripMenuItem)
                .Visible = False
            End With
        Else
            With DirectCast(DirectCast(miAttrib.DropDownItems(10), ToolStripMenuItem).DropDownItems(10), MyToolStripMenuItem)
                ' Any other kind hides both entries.
                .Visible = False
            End With
            With DirectCast(DirectCast(miAttrib.DropDownItems(10), ToolStripMenuItem).DropDownItems(11), MyToolStripMenuItem)
                .Visible = False
            End With
        End If
    End Sub

    ''' <summary>
    ''' Handles the tables submenu at position 11 of the layer menu. Position 1 calls
    ''' CreerTableauFromIA; the trace tables submenu uses CreerTableauFromTraceGraph at that
    ''' position instead.
    ''' </summary>
    Private Shared Sub MenuTableaux_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                mCC.DessinTableaux()
            Case 1
                mCC.CreerTableauFromIA()
            Case 2
                mCC.CreerTableauFromTable()
        End Select
    End Sub

    ''' <summary>
    ''' Reached only from the attribute menu items built with handler c: position 8 and positions 12
    ''' to 15. The other positions go to the grid through MenuAttributsDonnees_Click.
    ''' </summary>
    Private Shared Sub MenuDonneesAttributs_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 8
                mCC.AfficherEditeurLigne()
            Case 12
                'Panel Données Coucge
                mCC.mPanelDC.SetVisibility(Not mCC.mPanelDC.Visible)
            Case 13
                'Panel Données Carte
                mCC.AfficherPanelDonnees()
            Case 14
                'Panel Calques
                mCC.AfficherCalques()
            Case 15
                'Panel Projection
                mCC.AfficherProjections()
        End Select
    End Sub

    Public Shared Sub SetMenuDiscretisation(ByVal mi0 As ToolStripItemCollection)
        ' Order must match cases 0 to 4 of MenuDiscretisation_Click. Like the other
        ' collection-only builders, it does not store a control.
        Dim a As New EventHandler(AddressOf MenuDiscretisation_Click)
        mi0.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.1.1"), a, Keys.None)) 'Discretisation
        mi0.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.1.2"), a, Keys.None)) 'Choix des variables
        mi0.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.1.3"), a, Keys.None)) 'Style des classes
        mi0.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.1.5"), a, Keys.None)) 'Légendes
        mi0.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.1.6"), a, Keys.None)) 'Effacer valeurs 
    End Sub

    Public Shared Sub SetMenuDiagrammes(ByVal mi1 As ToolStripItemCollection)
        ' Eight entries, one per case of MenuDiagrammes_Click. The last clears diagrams instead of
        ' adding a kind.
        Dim a As New EventHandler(AddressOf MenuDiagrammes_Click)
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.2.1"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.2.2"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.2.3"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.2.4"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.2.5"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.2.6"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.2.7"), a, Keys.None))
        mi1.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.2.8"), a, Keys.None))
    End Sub

    Public Shared Sub SetMenuAnalyses(ByVal miAna As ToolStripMenuItem, ByVal CC As CartesControl)
        ' The two first entries are submenu parents that share MenuAnalyses_Click with the plain
        ' entries, so a click on a parent also runs that handler's case 0 or 1. Separators sit at
        ' positions 2 and 7.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuAnalyses_Click)
        miAna.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.1"), a, Keys.None)) 'Discretisation
        Dim mi0 = DirectCast(miAna.DropDownItems(0), MyToolStripMenuItem)
        SetMenuDiscretisation(mi0.DropDownItems)
        '###########################
        miAna.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.2"), a, Keys.None)) 'Diagrammes
        Dim mi1 = DirectCast(miAna.DropDownItems(1), MyToolStripMenuItem)
        SetMenuDiagrammes(mi1.DropDownItems)
        '###########################
        miAna.DropDownItems.Add(New ToolStripSeparator)
        miAna.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.3"), a, Keys.None)) 'Tableaux de Données
        miAna.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.4"), a, Keys.None)) 'Etiquettes
        miAna.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.5"), a, Keys.None)) 'Zones tampons
        miAna.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.6"), a, Keys.None)) 'Potentiel commercial
        miAna.DropDownItems.Add(New ToolStripSeparator)
        miAna.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.4.7"), a, Keys.None)) 'Réinit. Couche
    End Sub

    Private Shared Sub MenuAnalyses_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 'Variable d'analyse	 
                ' Position 0 is the discretisation parent. Its click calls
                ' ChangerDeVariableDAnalyse, the same call as position 1 inside that submenu.
                mCC.ChangerDeVariableDAnalyse()
            Case 1 'Retractables 	 
                ' Position 1 is the diagrams parent. Its click runs Analyse with
                ' TypeDiagramme.Disques, the same as position 1 inside that submenu.
                mCC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques)
            Case 3 'Etiquettes
                mCC.Etiquettes()
            Case 4 'Zones tampons
                ' Position 4 asks for a table first, then builds quartile classes even if that
                ' dialog is cancelled.
                MenuOuvreValeursResidusMMT()
                mCC.CreeClasseQuartiles()
            Case 5 'Zones tampons
                mCC.DistancesZonesPoints()
            Case 6 'Potentiel Commercial	 
                mCC.Potentiels()
            Case 8 'ReInitialisation de la couche
                mCC.ReInitCouche()
        End Select
    End Sub

    Private Shared Sub MenuDiscretisation_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Dim x As Integer = a.GetCurrentParent.Items.IndexOf(a)
        Select Case x
            Case 0 'Discretisation	 
                mCC.CreeClasseQuartiles()
            Case 1 'Choix des variables	 
                mCC.ChangerDeVariableDAnalyse()
            Case 2 'Style des clases	 
                mCC.SetSchema()
            Case 3 'Legendes 	 
                mCC.Legendes()
            Case 4 'Effacer les Valeurs 	 
                Dim CF = mCC.GetCoucheFactorySelected
                ' Values are cleared only when an active layer exists; True is passed to
                ' ClearValeurs as given.
                If CF IsNot Nothing Then CF.ClearValeurs(True)
        End Select
    End Sub

    Private Shared Sub MenuDiagrammes_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Dim x As Integer = a.GetCurrentParent.Items.IndexOf(a)
        Select Case x
            Case 0 'Diag Batons
                ' Positions 0 to 6 each pass one TypeDiagramme value to the control's Analyse, in
                ' the order the builder added the entries.
                mCC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Batons)
            Case 1 'Disques
                mCC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques)
            Case 2 'Secteurs
                mCC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Secteurs)
            Case 3 'SecteurAfrontes
                mCC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.SecteursAffrontes)
            Case 4 'Etiquettes proporttionnelles
                mCC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.TailleEtiquettes)
            Case 5 'Etiquettes variables
                mCC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.CouleurEtiquettes)
            Case 6 'Symboles
                mCC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Symboles)
            Case 7 'Effacer les Diagrammes 	 
                Dim CF = mCC.GetCoucheFactorySelected
                ' Diagrams are cleared only when an active layer exists.
                If CF IsNot Nothing Then CF.ClearDiagrammes(True)
        End Select
    End Sub

    Public Shared Sub SetMenuCarte(ByVal miCarte As ToolStripMenuItem, ByVal CC As CartesControl)
        ' Nineteen entries at positions 0 to 18, a separator at 19 and a last entry at 20, which
        ' is the number MenuCartes_Click matches for it.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuCartes_Click)
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.1"), a, Keys.None)) 'Style Par Défaut
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.2"), a, Keys.None)) 'Variable Identifiant
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.3"), a, Keys.None)) 'Titres
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.4"), a, Keys.None)) 'Intérieur Zones
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.5"), a, Keys.None)) 'Bordures
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.6"), a, Keys.None)) 'Puces
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.7"), a, Keys.None)) 'Legendes
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.8"), a, Keys.None)) 'Mise en Page 
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.9"), a, Keys.None)) 'Rapport des Objets 	
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.10"), a, Keys.None)) 'Style Par Défaut
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.12"), a, Keys.None)) 'Infos-Bulles
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.13"), a, Keys.None)) 'Affichage Bandeau
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.14"), a, Keys.None)) 'Arrière Plan 
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.15"), a, Keys.None)) 'Images 	
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.16"), a, Keys.None)) 'Automatisation
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.17"), a, Keys.None)) 'Echelle
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.18"), a, Keys.None)) 'Sens du Nord
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.19"), a, Keys.None)) 'Lissage des Couleurs
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.20"), a, Keys.None)) 'Carroyage
        '###########################
        miCarte.DropDownItems.Add(New ToolStripSeparator)
        miCarte.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.5.21"), a, Keys.None)) 'Propriétés
    End Sub

    Private Shared Sub MenuCartes_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 'Style par Défaut
                ' Only position 0 asks first. The Carte.101 OK/Cancel message must return OK
                ' before LoadCarteDefaut runs; Cancel leaves the map untouched.
                If LANGMESSAGES.GetOkCancel("Carte.101") = DialogResult.OK Then
                    mCC.LoadCarteDefaut()
                End If
            Case 1 'Variable Identifiant
                mCC.ChangeVariableIdentifiant()
            Case 2 'Titres 	 
                mCC.Titres()
            Case 3 'Intérieur Zones
                mCC.InterieurZones()
            Case 4 'Bordures
                mCC.Bordures()
            Case 5 'Puces 	 
                mCC.Puces()
            Case 6 'Legendes 	 
                mCC.Legendes()
            Case 7 'Mise en page 	 
                mCC.MiseEnPage()
            Case 8 'Rapport
                mCC.ChangeRapportObjets()
            Case 9
                mCC.SetSchema()
            Case 10
                mCC.InfosBulles()
            Case 11
                mCC.AffichageBandeau()
            Case 12
                mCC.GestionArrierePlan()
            Case 13 'Images  	 
                mCC.GestionImages()
            Case 14 'Automatsation
                mCC.Automatisation()
            Case 15 'Echelle	 
                mCC.Echelle()
            Case 16 'Sens du Nord
                mCC.GestionFlecheNord()
            Case 17
                mCC.LissageCouleurs()
            Case 18 'Carroyage
                mCC.Carroyage()
            Case 20
                ' Position 20, past the separator, calls Fenetre3D.
                mCC.Fenetre3D()
        End Select
    End Sub

    Public Shared Sub SetMenuCouchesPolygones(ByVal miPolygones As ToolStripMenuItem, ByVal CC As CartesControl)
        ' Layout 0 to 3, separator at 4, then 5 and 6, which are the positions MenuPolygones_Click
        ' matches.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuPolygones_Click)
        miPolygones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.1.1"), a, Keys.None)) 'Créer Un Fichier 	 
        miPolygones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.1.2"), a, Keys.None)) 'Ouvrir
        miPolygones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.1.3"), a, Keys.None)) 'Enregistrer
        miPolygones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.1.4"), a, Keys.None)) 'Enregistrer Sous
        miPolygones.DropDownItems.Add(New ToolStripSeparator)
        miPolygones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.1.5"), a, Keys.None)) 'Ouvrir 	 
        miPolygones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.1.6"), a, Keys.None)) 'Enregistrer
    End Sub

    Public Shared Sub SetMenuCouchesReseaux(ByVal miReseaux As MyToolStripMenuItem, ByVal CC As CartesControl)
        ' Layout 0 to 3, separators at 4 and 7, then 5, 6 and 8 to 12, the positions
        ' MenuReseaux_Click matches.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuReseaux_Click)
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.1"), a, Keys.None)) 'Créer Un Fichier
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.2"), a, Keys.None)) 'Ouvrir
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.3"), a, Keys.None)) 'Enregistrer
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.4"), a, Keys.None)) 'Enregistrer sous
        miReseaux.DropDownItems.Add(New ToolStripSeparator)
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.5"), a, Keys.None)) 'Ouvrir
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.6"), a, Keys.None)) 'Enregistrer
        miReseaux.DropDownItems.Add(New ToolStripSeparator)
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.7"), a, Keys.None)) 'Ouvrir
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.8"), a, Keys.None)) 'Enregistrer
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.9"), a, Keys.None)) ' Dessin de réseaux 	
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.10"), a, Keys.None))  'Dijkstra 	 
        miReseaux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2.11"), a, Keys.None)) 'Ford Fulkerson
    End Sub

    Public Shared Sub SetMenuCouchesVilles(ByVal miVilles As MyToolStripMenuItem, ByVal CC As CartesControl)
        ' Separators at 4, 8 and 11 give twenty positions, 0 to 19, and MenuVilles_Click matches
        ' each non-separator one. Inserting an entry shifts every later case.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuVilles_Click)
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.1"), a, Keys.None)) 'Créer Un Fichier 
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.2"), a, Keys.None)) 'Ouvrir
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.3"), a, Keys.None)) 'Enregistrer
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.4"), a, Keys.None)) 'Enregistrer Sous
        miVilles.DropDownItems.Add(New ToolStripSeparator)
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.5"), a, Keys.None)) 'Ouvrir
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.6"), a, Keys.None)) 'Ajouter MMT Sans Tableau 
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.7"), a, Keys.None)) 'Ajouter MMT et Tableau 
        miVilles.DropDownItems.Add(New ToolStripSeparator)
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.8"), a, Keys.None)) 'Enregistrer	 
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.9"), a, Keys.None)) 'Ajout Points 	 
        miVilles.DropDownItems.Add(New ToolStripSeparator)
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.10"), a, Keys.None)) 'Géocodage
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.102"), a, Keys.None)) 'Alt. par Requete WebService 	 
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.11"), a, Keys.None)) 'Optimisation Tournée 	 
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.12"), a, Keys.None)) 'Calcul du Barycentre 
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.13"), a, Keys.None)) 'Compter Points 	 
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.14"), a, Keys.None)) 'Export Points vers Cercles
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.15"), a, Keys.None)) 'Rechercher adresses 	
        miVilles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3.16"), a, Keys.None)) 'Recherche par distance
    End Sub

    Public Shared Sub SetMenuCouchesFlux(ByVal miFlux As MyToolStripMenuItem, ByVal CC As CartesControl)
        ' Four entries with no separator, matched 0 to 3 by MenuFlux_Click.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuFlux_Click)
        miFlux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.4.1"), a, Keys.None)) 'Ajouter Des Flux
        miFlux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.4.2"), a, Keys.None)) 'Enregistrer	 
        miFlux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.4.3"), a, Keys.None)) 'Ouvrir 		 
        miFlux.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.4.4"), a, Keys.None)) 'Dessin 	
    End Sub

    Public Shared Sub SetMenuCouchesCercles(ByVal miCercles As MyToolStripMenuItem, ByVal CC As CartesControl)
        ' Seven entries with a separator at 3, so MenuCercles_Click uses positions 0 to 2 and 4 to
        ' 7.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuCercles_Click)
        miCercles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.5.1"), a, Keys.None)) 'Créer un Cercles	 
        miCercles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.5.2"), a, Keys.None)) 'Enregistrer
        miCercles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.5.3"), a, Keys.None)) 'Enregistrer Sous 
        miCercles.DropDownItems.Add(New ToolStripSeparator)
        miCercles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.5.4"), a, Keys.None)) 'Ouvrir	 
        miCercles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.5.5"), a, Keys.None)) 'Enregistrer 	 
        miCercles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.5.6"), a, Keys.None)) 'Dessin de Cercles	 
        miCercles.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.5.7"), a, Keys.None)) 'Rayon Cercles 		
    End Sub

    Public Shared Sub SetMenuCouchesObjets(ByVal miObjets As MyToolStripMenuItem, ByVal CC As CartesControl)
        ' Separator at 2, so MenuObjets_Click matches 0, 1 and 3.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuObjets_Click)
        miObjets.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.6.1"), a, Keys.None)) 'Ouvrir
        miObjets.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.6.2"), a, Keys.None)) 'Sauver
        miObjets.DropDownItems.Add(New ToolStripSeparator)
        miObjets.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.6.3"), a, Keys.None)) 'Dessin de Objets
    End Sub

    Public Shared Sub SetMenuCouchesRasters(ByVal miRasters As MyToolStripMenuItem, ByVal CC As CartesControl)
        ' Entries 2 to 11 have fixed texts instead of NEWLANG keys. MenuRasters_Click maps each of
        ' them, by position, to one TileTypeEnum value. Entry 12 rescales the map to the first
        ' active raster.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuRasters_Click)
        miRasters.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.7.1"), a, Keys.None)) 'Gestion Rasters 	 
        miRasters.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.7.2"), a, Keys.None)) 'Place sur la Carte 
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Open Street Map ...", a, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Map Quest Roads ...", a, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Map Quest Satellite ...", a, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Virtual Earth Roads ...", a, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Virtual Earth Satellite ...", a, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Virtual Earth Hybride ...", a, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Here Satellite ...", a, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Here Terrain ...", a, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Here Hybrid ...", a, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Here Roads ...", a, Keys.None))
        miRasters.DropDownItems.Add(New MyToolStripMenuItem("Ajuster le rapport aux rasters", a, Keys.None))
    End Sub

    Public Shared Sub SetMenuCouches(ByVal miCouches As ToolStripMenuItem, ByVal CC As CartesControl)
        ' All sixteen top-level entries are added first; only then are submenus filled, by fixed
        ' index. Positions 1 to 7 go to the Polygones, Reseaux, Villes, Flux, Cercles, Objets and
        ' Rasters builders in that order; 10 gets symbols, 11 tables and 15 traces. Every
        ' top-level entry, parents included, uses MenuCouches_Click.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuCouches_Click)
        Dim b As New EventHandler(AddressOf MenuEncarts_Click)
        Dim c As New EventHandler(AddressOf MenuTableaux_Click)
        Dim d As New EventHandler(AddressOf MenuGraphiques_Click)
        Dim e As New EventHandler(AddressOf MenuIsochrone_Click)
        Dim f As New EventHandler(AddressOf MenuRapport_Click)
        ' Position 0 uses the Carte.6.0 key, like the last base-map entry of the File menu, and
        ' both lead to GestionCouches.
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.0"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.1"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.2"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.3"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.4"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.5"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.6"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.7"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.8"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.9.1"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.10"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.11"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.12.1"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.13.1"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.14.1"), a, Keys.None))
        miCouches.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15"), a, Keys.None))

        ' The first parent is cast to ToolStripMenuItem and the others to MyToolStripMenuItem.
        ' Both casts succeed because every entry was created as MyToolStripMenuItem; the polygon
        ' builder simply takes the base type.
        Dim mic3 = DirectCast(miCouches.DropDownItems(1), ToolStripMenuItem)
        ' Passing mCC back in reassigns the field to the same control.
        SetMenuCouchesPolygones(mic3, mCC)

        Dim mic4 = DirectCast(miCouches.DropDownItems(2), MyToolStripMenuItem)
        SetMenuCouchesReseaux(mic4, mCC)

        Dim mic5 = DirectCast(miCouches.DropDownItems(3), MyToolStripMenuItem)
        SetMenuCouchesVilles(mic5, mCC)

        Dim mic6 = DirectCast(miCouches.DropDownItems(4), MyToolStripMenuItem)
        SetMenuCouchesFlux(mic6, mCC)

        Dim mic7 = DirectCast(miCouches.DropDownItems(5), MyToolStripMenuItem)
        SetMenuCouchesCercles(mic7, mCC)

        Dim mic8 = DirectCast(miCouches.DropDownItems(6), MyToolStripMenuItem)
        SetMenuCouchesObjets(mic8, mCC)

        Dim mic9 = DirectCast(miCouches.DropDownItems(7), MyToolStripMenuItem)
        SetMenuCouchesRasters(mic9, mCC)

        Dim mic11 = DirectCast(miCouches.DropDownItems(10), MyToolStripMenuItem)
        SetMenuSymboles(mic11, mCC)

        Dim mic12 = DirectCast(miCouches.DropDownItems(11), MyToolStripMenuItem)
        ' The tables submenu is filled inline. MenuTableaux_Click reads these three positions, so
        ' their order is fixed by its cases.
        mic12.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.11.1"), c, Keys.None)) 'Définition des tableaux
        mic12.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.11.2"), c, Keys.None)) 'Création de tableau 
        mic12.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.11.3"), c, Keys.None)) 'Créer Tableau de données

        ' Position 15 is both a submenu parent and an entry with its own case in
        ' MenuCouches_Click.
        Dim mixx = DirectCast(miCouches.DropDownItems(15), MyToolStripMenuItem)
        SetMenuCouchesTrace(mixx, mCC)

    End Sub

    Public Shared Sub SetMenuCouchesTrace(ByVal miTrace As MyToolStripMenuItem, ByVal CC As CartesControl)
        ' Separator at 3. The last entry, at 4, parents the active-trace submenu and has no case
        ' in MenuCoucheTraces_Click, so its click only opens that submenu.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuCoucheTraces_Click)
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.1"), a, Keys.None)) 'Dessin des Traces
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.2"), a, Keys.None)) 'Activation des Traces
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.3"), a, Keys.None)) 'Création d'un Trace
        miTrace.DropDownItems.Add(New ToolStripSeparator)
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4"), a, Keys.None)) 'Trace Actif
        Dim mic12 = DirectCast(miTrace.DropDownItems(4), MyToolStripMenuItem)
        SetMenuCouchesTraceActive(mic12, mCC)
    End Sub

    Public Shared Sub SetMenuCouchesTraceActive(ByVal miTrace As MyToolStripMenuItem, ByVal CC As CartesControl)
        ' Eight entries. The last, at 7, parents the trace tables submenu, and
        ' MenuCoucheTraceActive_Click has no case for it.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuCoucheTraceActive_Click)
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.1"), a, Keys.None)) 'Sauver
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.2"), a, Keys.None)) 'Propriétés
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.3"), a, Keys.None)) 'Tableaux
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.4"), a, Keys.None)) 'Attributs
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.5"), a, Keys.None)) 'Marquage
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.6"), a, Keys.None)) 'Supprimer Trace
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.7"), a, Keys.None)) 'Zoom Aduit
        miTrace.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.8"), a, Keys.None)) 'Tableaux Annexes
        Dim mic12 = DirectCast(miTrace.DropDownItems(7), MyToolStripMenuItem)
        SetMenuTableauTrace(mic12, mCC)
    End Sub

    Public Shared Sub SetMenuTableauTrace(ByVal miTab As MyToolStripMenuItem, ByVal CC As CartesControl)
        ' Same three positions as the layer tables submenu, but MenuTableauxTrace_Click calls
        ' CreerTableauFromTraceGraph at position 1.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuTableauxTrace_Click)
        miTab.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.8.1"), a, Keys.None)) 'Définition des tableaux
        miTab.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.8.2"), a, Keys.None)) 'Création de tableau 
        miTab.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.15.4.8.3"), a, Keys.None)) 'Créer Tableau de données
    End Sub

    Public Shared Sub SetMenuSymboles(ByVal miSym As MyToolStripMenuItem, ByVal CC As CartesControl)
        ' Two entries, matched 0 and 1 by MenuSymbol_Click.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuSymbol_Click)
        miSym.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.10.1"), a, Keys.None))
        miSym.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.6.10.2"), a, Keys.None))
    End Sub

    Private Shared Sub MenuTableauxTrace_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                mCC.DessinTableaux()
            Case 1
                ' The only difference from MenuTableaux_Click is this source for the new table.
                mCC.CreerTableauFromTraceGraph()
            Case 2
                mCC.CreerTableauFromTable()
        End Select
    End Sub

    Private Shared Sub MenuCoucheTraceActive_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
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

    Private Shared Sub MenuCoucheTraces_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                ' Position 0 calls DessinTraces, as do the layer menu's position 15 and the GPS
                ' submenu's position 2.
                mCC.DessinTraces()
            Case 1
                mCC.ActivationTraces()
            Case 2
                mCC.CreerTrace()
        End Select
    End Sub

    Private Shared Sub MenuCouches_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The submenu parents share this handler. A click on entry 15 runs its case below as well
        ' as opening its dropdown.
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            ' Position 0 calls GestionCouches. Positions 1 to 7, 10 and 11 are pure submenu
            ' parents with no case. Positions 8, 9 and 12 to 14 call one control method each.
            Case 0
                mCC.GestionCouches()
            Case 8
                mCC.DessinIcones()
            Case 9
                mCC.DessinGestionRapport()
            Case 12
                mCC.DessinGraphiques()
            Case 13
                mCC.DessinEncarts()
            Case 14
                mCC.ZoneChalandise()
            Case 15
                mCC.DessinTraces()
        End Select
    End Sub

    ''' <summary>
    ''' Position 2 asks for a name through MenuSauverPolygonesMSH, while 3 calls
    ''' EnregistrerGroupePolygonesSelectionne with no dialog here. The separator at 4 keeps 5 and 6
    ''' apart from the file entries.
    ''' </summary>
    Private Shared Sub MenuPolygones_Click(ByVal sender As Object, ByVal e As EventArgs)
        'Gestion des couches Polygones 
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                'Créer une couche Polygones 	 
                mCC.CreerCouchePolygones()
            Case 1
                'Ouvrir une couche polygone
                MenuAjouteMSH()
            Case 2
                MenuSauverPolygonesMSH()
            Case 3
                'Enregistrer la couche polygones	 
                mCC.EnregistrerGroupePolygonesSelectionne()
            Case 5
                'Importer des données
                mCC.OuvreValeursPolygonesGroupeSelectionne()
            Case 6
                'Dessin Polygones	 
                mCC.DessinPolygones()
        End Select
    End Sub

    ''' <summary>
    ''' The four positions map one to one to the four entries added by SetMenuCouchesFlux.
    ''' </summary>
    Private Shared Sub MenuFlux_Click(ByVal sender As Object, ByVal e As EventArgs)
        'Gestion des couches Flux 
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                'Ajouter des couches aux sources sélectionnées 	 
                mCC.AjouterFlux()
            Case 1
                'Enregistrer la couche Flux
                mCC.EnregistrerGroupeFluxSelectionne()
            Case 2
                'Importer des données
                mCC.OuvreValeursFluxGroupeSelectionne()
            Case 3
                'Affiche des flux	 
                mCC.DessinFlux()
        End Select
    End Sub

    ''' <summary>
    ''' Positions 4, 8 and 11 are separators. Positions 5 and 6 load an MMT point table with Direct
    ''' True and False. Positions 12 to 19 are the analysis entries added last by
    ''' SetMenuCouchesVilles.
    ''' </summary>
    Private Shared Sub MenuVilles_Click(ByVal sender As Object, ByVal e As EventArgs)
        'Gestion des couches Points
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                'Création d'une couche Point
                mCC.CreerCouchePoints()
            Case 1
                MenuAjouteMSH()
            Case 2
                MenuSauverVillesMSH()
            Case 3
                'Sauvegarde d'une Couche Point 
                mCC.EnregistrerGroupePointsSelectionne()
            Case 5
                MenuAjouterVillesMMT(True)
            Case 6
                'Ouverture des Points Sans Afficher le Tableau 	 
                MenuAjouterVillesMMT(False)
            Case 7
                'Géocodage	 
                mCC.GeocodeVilles()
            Case 9
                'Import de données depuis une table MMT
                mCC.OuvreValeursPointsGroupeSelectionne()
                'Gestion des Symboles 	 
            Case 10
                mCC.DessinGestionVilles()
            Case 12
                ' The question is written inline rather than read from a message key. Yes calls
                ' CreerRoutesFromPoints(True); any other answer calls CreerReseauxFromPoints
                ' instead.
                If LANGMESSAGES.GetOuiNon("Voulez-vous calculer les routes ?" & vbNewLine & _
                          "Le calcul des routes nécessite que vous ayez saisi des codes" & vbNewLine & _
                          "pour l'API Here Maps via l'outil de recherche d'adresses") = DialogResult.Yes Then
                    mCC.CreerRoutesFromPoints(True)
                Else
                    mCC.CreerReseauxFromPoints()
                End If
            Case 13
                mCC.OptimisationTournee() 'Optimisation de Tournée
            Case 14
                mCC.CalculerBarycentre() 'Calcul du Barycentre
            Case 15
                mCC.CompterPoints()
            Case 16
                mCC.ExportPointsToCercles() 'Export Points vers Cercles 	
            Case 17
                mCC.RechercherAdresses()
            Case 18
                ' Position 18 is the same SetAltitudeCoucheActive call as the network menu's
                ' position 12.
                mCC.SetAltitudeCoucheActive()
            Case 19
                mCC.RechercherDistanceAdresses()
        End Select
    End Sub

    ''' <summary>
    ''' Separators at 4 and 7 are skipped. Positions 10 to 12 are the last three entries of the
    ''' builder and call the control directly.
    ''' </summary>
    Private Shared Sub MenuReseaux_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 'Création d'une couche réseaux
                mCC.CreerCoucheReseaux()
            Case 1 'Ouvrir 
                MenuAjouteMSH()
            Case 2 'Enregistrer
                MenuSauverReseauxMSH()
            Case 3 'Enregistrer
                mCC.EnregistrerGroupeReseauxSelectionne()
            Case 5 'Importer des données
                mCC.OuvreValeursReseauxGroupeSelectionne()
            Case 6 'Dessin de réseaux
                mCC.DessinDeReseaux()
            Case 8 'Dijkstra
                mCC.DijkstraReseaux()
            Case 9 'Ford Fulkerson
                mCC.FordFulkersonReseaux()
            Case 10
                mCC.CreerPointsFromReseau()
            Case 11
                mCC.CreerNoeudsFictifReseau()
            Case 12
                mCC.SetAltitudeCoucheActive()
        End Select
    End Sub

    ''' <summary>
    ''' The separator at 2 keeps the file entries apart from the drawing entry at 3.
    ''' </summary>
    Private Shared Sub MenuObjets_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                ' Open and save go through the MMT dialog helpers below rather than the MSH ones
                ' used by the other layer kinds.
                MenuAjouterObjetsMMT()
            Case 1
                MenuSauverObjetsMMT()
            Case 3
                mCC.DessinObjets()
        End Select
    End Sub

    ''' <summary>
    ''' Acts on position 0 only; any other position does nothing.
    ''' </summary>
    Private Shared Sub MenuGraphiques_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Dim x As Integer = a.GetCurrentParent.Items.IndexOf(a)
        Select Case x
            Case 0 'Montrer graphiques
                mCC.DessinGraphiques()
        End Select
    End Sub

    ''' <summary>
    ''' Acts on position 0 only, calling the same DessinEncarts as the layer menu's position 13.
    ''' </summary>
    Private Shared Sub MenuEncarts_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Dim x As Integer = a.GetCurrentParent.Items.IndexOf(a)
        Select Case x
            Case 0 'Montrer Encarts
                mCC.DessinEncarts()
        End Select
    End Sub

    ''' <summary>
    ''' Acts on position 0 only, calling the same ZoneChalandise as the layer menu's position 14.
    ''' </summary>
    Private Shared Sub MenuIsochrone_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Dim x As Integer = a.GetCurrentParent.Items.IndexOf(a)
        Select Case x
            Case 0 'Montrer Isochrones
                mCC.ZoneChalandise()
        End Select
    End Sub

    Private Shared Sub MenuCercles_Click(ByVal sender As Object, ByVal e As EventArgs)

        ' Position 3 is the separator. Position 7 calls ExportCerclesToPoints.
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 'Ouvrir
                MenuAjouteMSH()
            Case 1 'Sauver
                MenuSauverCerclesMSH()
            Case 2 'Enregistrer
                mCC.EnregistrerGroupeCerclesSelectionne()


            Case 4 'Importer des données
                mCC.OuvreValeursCerclesGroupeSelectionne()
            Case 5 'Dessin de Cercles	 
                mCC.DessinCercles()
            Case 6 'Rayon des Cercles
                mCC.RayonCercles()
            Case 7 'Import de données Cercle vers Points 
                mCC.ExportCerclesToPoints()
        End Select
    End Sub

    ''' <summary>
    ''' Positions 2 to 11 differ only in the TileTypeEnum value passed to OpenStreetMap. Their order
    ''' must follow the fixed texts added by SetMenuCouchesRasters.
    ''' </summary>
    Private Shared Sub MenuRasters_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Dim x As Integer = a.GetCurrentParent.Items.IndexOf(a)
        Select Case x
            Case 0
                mCC.GestionRasters()
            Case 1
                mCC.GeoReferencerImage()
            Case 2 ' OpenStreetMaps
                mCC.OpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.OpenStreetMap)
            Case 3 ' MapQuest Roads
                mCC.OpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.MapQuestRoads)
            Case 4 ' MapQuest Aerien
                mCC.OpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.MapQuestSatellite)
            Case 5 ' VirtualEarth Routier
                mCC.OpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.VirtualEarthRoads)
            Case 6 ' VirtualEarth Aerien
                mCC.OpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.VirtualEarthAerial)
            Case 7 ' VirtupalEarth Hybride
                mCC.OpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.VirtualEarthHybrid)
            Case 8
                mCC.OpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereSatellite)
            Case 9
                mCC.OpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereTerrain)
            Case 10
                mCC.OpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereHybride)
            Case 11
                mCC.OpenStreetMap(Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereRoads)
            Case 12 'Ajust le Rapport aux Rasters
                ' The drawing frame is copied into r and handed to the first active raster. Its
                ' ratio is multiplied by ZoomFactor, and ZoomTo receives a hundred times the
                ' product: a ratio of 0.5 with a factor of 2 gives 1.0 and then ZoomTo(100, True).
                ' A map and an active raster must exist, since neither is checked.
                Dim CD As Rectangle = mCC.mCarte.CadreDessin
                Dim r As New Rectangle(CD.X, mCC.mCarte.CadreDessin.Y, CD.Width, CD.Height)
                Dim newZ As Double
                newZ = mCC.mCarte.mOpenRaster.GetFirstActiveRaster.GetRapportToAdjustBestZoom(r)
                newZ *= mCC.Carte.ZoomFactor
                ' The zoom object is created in Zoom mode for this single call and disposed right
                ' after.
                Dim z As New Couches.Zoom.MyZoom(mCC, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                z.ZoomTo(newZ * 100, True)
                z.Dispose()
        End Select
    End Sub

    ''' <summary>
    ''' Acts on position 0 only, calling the same DessinGestionRapport as the layer menu's position
    ''' 9.
    ''' </summary>
    Private Shared Sub MenuRapport_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Dim x As Integer = a.GetCurrentParent.Items.IndexOf(a)
        Select Case x
            Case 0 'Montrer gestion des attributs
                mCC.DessinGestionRapport()
        End Select
    End Sub

    ''' <summary>
    ''' Two entries, matching the two added by SetMenuSymboles.
    ''' </summary>
    Private Shared Sub MenuSymbol_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                mCC.GestionSymbol()
            Case 1
                mCC.GestionBibliothequeSymbol()
        End Select
    End Sub

    'Ouverture d'un ou de plusieurs fichier MMT
    Public Shared Sub MenuAjouterObjetsMMT()
        ' Object tables use Filtre.8. An empty name or a cancel does nothing.
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        Dim Retour As DialogResult = [OF].ShowDialog()
        If [OF].FileName <> "" And Retour = DialogResult.OK Then
            MenuAjouterObjetsMMT([OF].FileName)
        End If
    End Sub

    Public Shared Sub MenuAjouterObjetsMMT(ByVal Path As String)
        ' Missing files are ignored; True is passed to AjouterObjetsMMT as given.
        If IO.File.Exists(Path) Then mCC.AjouterObjetsMMT(Path, True)
    End Sub

    Public Shared Sub MenuSauverObjetsMMT()
        ' No existence check is needed for a save. The chosen name goes to SauverObjets, and
        ' IsValideNameCouche is not set for this dialog.
        Dim SF As New SaveFile
        SF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        If SF.ShowDialog = DialogResult.OK Then mCC.SauverObjets(SF.FileName)
    End Sub

    Public Shared Sub MenuSauverReseauxMSH()
        Dim SF As New SaveFile
        ' The filter is one literal entry whose pattern matches any name, not a Filtre key. The
        ' chosen FileName goes to SauverReseauxMSH.
        SF.Filter = "Prefixe des fichiers|*"
        SF.IsValideNameCouche = True
        If SF.ShowDialog = DialogResult.OK Then mCC.SauverReseauxMSH(SF.FileName)
    End Sub

    Public Shared Sub MenuSauverPolygonesMSH()
        ' Polygons, circles and points all use Filtre.17 and IsValideNameCouche; only the control
        ' method differs.
        Dim SF As New SaveFile
        SF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.17")
        SF.IsValideNameCouche = True
        If SF.ShowDialog = DialogResult.OK Then mCC.SauverPolygonesMSH(SF.FileName)
    End Sub

    Public Shared Sub MenuSauverCerclesMSH()
        Dim SF As New SaveFile
        SF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.17")
        SF.IsValideNameCouche = True
        If SF.ShowDialog = DialogResult.OK Then mCC.SauverCerclesMSH(SF.FileName)
    End Sub

    'Ouverture d'un ou de plusieurs fichier MMT
    Public Shared Sub MenuAjouterVillesMMT(ByVal Direct As Boolean)
        ' Direct is passed through unchanged. The point menu gives True at position 5 and False at
        ' 6, and the base-map submenu gives True.
        Dim [OF] As New OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        Dim Retour As DialogResult = [OF].ShowDialog()
        If [OF].FileName <> "" And Retour = DialogResult.OK Then
            MenuAjouterVillesMMT([OF].FileName, Direct)
        End If
    End Sub

    Public Shared Sub MenuAjouterVillesMMT(ByVal Path As String, ByVal Direct As Boolean)
        ' Missing files are ignored. True and Direct go to OuvrePositionsVillesSELRAZO as given.
        If IO.File.Exists(Path) Then mCC.OuvrePositionsVillesSELRAZO(Path, True, Direct)
    End Sub

    Public Shared Sub MenuSauverVillesMSH()
        Dim SF As New SaveFile : SF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.17")
        SF.IsValideNameCouche = True
        If SF.ShowDialog = DialogResult.OK Then mCC.SauverVillesMSH(SF.FileName)
    End Sub

    Public Shared Sub SetMenuOutils(ByVal miOutils As ToolStripMenuItem, ByVal CC As CartesControl)
        ' Builds the Tools menu: six submenu parents at positions 0 to 5, each filled right after
        ' it is added, then plain entries from position 7. Nine handlers are created, roughly one
        ' per submenu.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuOutil_Click)
        Dim c As New EventHandler(AddressOf MenuTypeSelection_Click)
        Dim d As New EventHandler(AddressOf MenuBarresOutils_Click)
        Dim e As New EventHandler(AddressOf MenuAffichageBarresOutils_Click)
        Dim f As New EventHandler(AddressOf MenuIntersection_Click)
        Dim g As New EventHandler(AddressOf MenuModes_Click)
        Dim h As New EventHandler(AddressOf MenuRecherches_Click)
        Dim i As New EventHandler(AddressOf MenuAffiche_Click)
        Dim j As New EventHandler(AddressOf MenuConfig_Click)
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.1"), a, Keys.None)) 'Modes de Navigation
        Dim mi0 = DirectCast(miOutils.DropDownItems(0), MyToolStripMenuItem)
        ' Ctrl+A and Ctrl+M sit on positions 0 and 1, which MenuModes_Click maps to
        ' PassageModeNormal and PassageModeMain.
        mi0.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.1.1"), g, (Keys.Control Or Keys.A))) 'Mode Normal
        mi0.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.1.2"), g, (Keys.Control Or Keys.M))) 'Mode Main 	
        mi0.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.1.3"), g, Keys.None)) 'Mode Zoom		
        mi0.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.1.4"), g, Keys.None)) 'Mode Zoom+
        mi0.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.1.5"), g, Keys.None)) 'Mode Zoom-	
        mi0.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.1.6"), g, Keys.None)) 'Nouveau Point  	
        mi0.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.1.7"), g, Keys.None)) 'Mode Drag and Drop
        '###########################
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2"), a, Keys.None)) 'Modes de Sélection
        Dim mi1 = DirectCast(miOutils.DropDownItems(1), MyToolStripMenuItem)
        mi1.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.1"), c, Keys.None)) 'Selection
        ' The mode entries go under the first entry of this submenu, created just before, so
        ' SetMenuModeSelection receives the empty collection its handler's positions assume.
        SetMenuModeSelection(DirectCast(DirectCast(mi1.DropDownItems(0), MyToolStripMenuItem).DropDownItems, ToolStripItemCollection))

        mi1.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.2"), c, Keys.None))  'Type de Sélection
        Dim mi11 = DirectCast(mi1.DropDownItems(1), MyToolStripMenuItem)
        ' The three entries reach MenuIntersection_Click at positions 0 to 2.
        mi11.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.2.1"), f, Keys.None)) 'Centroid 	
        mi11.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.2.2"), f, Keys.None)) 'Inclusion 	
        mi11.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.2.3"), f, Keys.None)) 'Intersection 	

        ' The last three entries reach MenuTypeSelection_Click at positions 2 to 4. Positions 0
        ' and 1 are the two parents above; they share this handler but have no case.
        mi1.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.3"), c, Keys.None))  'Type de Sélection
        mi1.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.4"), c, Keys.None))
        mi1.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.5"), c, Keys.None))
        '###########################
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.3"), a, Keys.None)) 'Attributs Rapides
        Dim mi2 = DirectCast(miOutils.DropDownItems(2), MyToolStripMenuItem)
        ' The band list parent has no handler, so clicking it only opens the list. Entry 1 uses
        ' MenuBarresOutils_Click, which acts at position 1.
        mi2.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.3.1"), Nothing, Keys.None)) 'Définir Attributs rapides
        mi2.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.3.2"), d, Keys.None)) 'Définir Attributs rapides
        ' One entry is created per button band loaded when the menu is built, except the button catalogue.
        ' Bands added later do not appear. An empty band list leaves the submenu empty.
        For n As Integer = 0 To mCC.mSymbolesButtonBandXml.Count - 1
            Dim sbb As Symboles.MySymboleButtonBand = mCC.mSymbolesButtonBandXml(n)
            ' Bands whose mType is TypeBarres.Sample are skipped; every other band adds one entry
            ' titled with its Text.
            If sbb.mType <> Symboles.MySymboleButtonBand.TypeBarres.Sample Then
                ' Each entry goes under position 0 and uses handler e, which later finds the band
                ' by the entry's text.
                DirectCast(mi2.DropDownItems(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(sbb.Text, e, Keys.None))
            End If
        Next
        '###########################
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.4"), a, Keys.None)) 'Recherche
        Dim mi3 = DirectCast(miOutils.DropDownItems(3), MyToolStripMenuItem)
        ' Ctrl+F is on position 0, matched by MenuRecherches_Click, which calls RechercheDonnees.
        mi3.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.4.1"), h, (Keys.Control Or Keys.F))) 'Recherche de Données
        mi3.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.4.2"), h, Keys.None)) 'Recherche d'adresses
        mi3.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.4.3"), h, Keys.None)) 'Recherche par distance 	
        '###########################
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.5"), a, Keys.None)) 'Fenêtres
        Dim mi4 = DirectCast(miOutils.DropDownItems(4), MyToolStripMenuItem)
        ' F10, F11 and F12 are bound to positions 0, 5 and 6 of this submenu, whose handler is
        ' MenuAffiche_Click.
        mi4.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.5.6"), i, Keys.F10)) 'Barre d'état
        mi4.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.5.0"), i, Keys.None)) 'Fenêtres
        mi4.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.5.1"), i, Keys.None)) 'Barre d'état 	 
        mi4.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.5.2"), i, Keys.None)) 'Info supplémentaire 	 
        mi4.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.5.3"), i, Keys.None)) 'Barre des calques 	 
        mi4.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.5.4"), i, Keys.F11))  'Outils de dessins sur la carte
        mi4.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.5.5"), i, Keys.F12)) 'Options de Navigation
        '###########################
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.6"), a, Keys.None)) 'Configuration
        Dim mi5 = DirectCast(miOutils.DropDownItems(5), MyToolStripMenuItem)
        mi5.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.6.1"), j, Keys.None)) 'Langues
        mi5.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.6.2"), j, Keys.None)) 'Config Par Défaut 	 
        mi5.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.6.3"), j, Keys.None)) 'Sauver Config 	 
        mi5.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.6.4"), j, Keys.None)) 'Editer Fichier Config
        '###########################
        miOutils.DropDownItems.Add(New ToolStripSeparator)
        ' Ctrl+C, Ctrl+Z and Ctrl+Y sit on positions 7 to 9, right after the separator at 6.
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.7"), a, (Keys.Control Or Keys.C))) 'Copier Carte 	 
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.8"), a, (Keys.Control Or Keys.Z))) 'Annuler Déplacement 
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.9"), a, (Keys.Control Or Keys.Y))) 'Rétablir Déplacement
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.10"), a, Keys.None)) 'Rafraichir 
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.11"), a, Keys.None)) 'ReInitialiser 
        miOutils.DropDownItems.Add(New ToolStripSeparator)
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.12"), a, Keys.None)) 'Exporter Image
        miOutils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.13"), a, Keys.None)) 'Exporter Carte
        '###########################
    End Sub

    ''' <summary>
    ''' The first-level entries of the Tools menu; 0 to 5 only open their submenus and 6 and 12
    ''' are separators.
    ''' </summary>
    Private Shared Sub MenuOutil_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 7
                ' The map as drawn goes to the clipboard as a bitmap; a failure is shown and leaves it as
                ' it was.
                Try
                    ' The bitmap comes from GetBitmap(True) and goes to the clipboard through
                    ' SetDataObject. With no map loaded, nothing is copied.
                    If mCC.mCarte IsNot Nothing Then Clipboard.SetDataObject(mCC.mCarte.GetBitmap(True))
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            Case 8 : mCC.Undo()
            Case 9 : mCC.Redo()
            Case 10
                ' ReDraw runs on the map first when there is one, then the control repaints.
                ' Without a map only the control is refreshed.
                If mCC.mCarte IsNot Nothing Then mCC.mCarte.ReDraw()
                mCC.Refresh()
            ' Position 11 calls AjusterRapport, the same method as the coordinates menu's position
            ' 10.
            Case 11 : mCC.AjusterRapport()
            Case 13 : MenuEnregistreImage()
            Case 14 : MenuEnregistreCARTE()
        End Select
    End Sub

    Public Shared Sub SetMenuModeSelection(ByVal mi As ToolStripItemCollection)
        ' Five entries. The fifth, at index 4, gets two children on MenuSelectionVide_Click, so mi
        ' must be empty for mi(4) to be that entry.
        Dim a As New EventHandler(AddressOf MenuSelection_Click)
        Dim b As New EventHandler(AddressOf MenuSelectionVide_Click)
        mi.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.1.1"), a, Keys.None))
        mi.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.1.2"), a, Keys.None))
        mi.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.1.3"), a, Keys.None))
        mi.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.1.4"), a, Keys.None))
        mi.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.1.5"), a, Keys.None))
        Dim mi5 = DirectCast(mi(4), MyToolStripMenuItem)
        mi5.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.1.5.1"), b, Keys.None))
        mi5.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.2.1.5.2"), b, Keys.None))

    End Sub

    Private Shared Sub MenuSelectionVide_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            ' Sets ModeSelectionVide to Keep at 0 and Clear at 1. Nothing on the control is
            ' called.
            Case 0 : ModeSelectionVide = ModeSelectionVideEnum.Keep
            Case 1 : ModeSelectionVide = ModeSelectionVideEnum.Clear
        End Select
    End Sub

    ''' <summary>
    ''' Only entry 1 of the band submenu carries this handler, so case 1 is the only one that can
    ''' match.
    ''' </summary>
    Private Shared Sub MenuBarresOutils_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Dim x As Integer = a.GetCurrentParent.Items.IndexOf(a)
        Select Case x
            Case 1
                mCC.ProprietesBarreOutils()
        End Select
    End Sub

    Public Shared Sub MenuAffichageBarresOutils_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The band is found by the clicked item's text, set from the band's Text when the menu was
        ' built, so renaming one without the other breaks the match. The two casts only narrow
        ' sender and throw if it is of another type.
        Dim a As String = DirectCast(DirectCast(sender, MyToolStripMenuItem), ToolStripMenuItem).Text
        mCC.AfficherBarreOutils(a)
    End Sub

    Private Shared Sub MenuIntersection_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 : mCC.PassageModeCentroid()
            Case 1 : mCC.PassageModeInclusion()
            Case 2 : mCC.PassageModeIntersection()
        End Select
    End Sub

    ''' <summary>
    ''' Positions 0, 1 and 3 set the shared ModeSelection value. Position 2 switches the control
    ''' into selection mode instead. Position 4, the parent of the empty-selection choices, has no
    ''' case.
    ''' </summary>
    Private Shared Sub MenuSelection_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 : ModeSelection = ModeSelectionEnum.Add
            Case 1 : ModeSelection = ModeSelectionEnum.AddRemove
            Case 2 : mCC.PassageModeSelection()
            Case 3 : ModeSelection = ModeSelectionEnum.Remove
        End Select
    End Sub

    Private Shared Sub MenuTypeSelection_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            ' Positions 2 to 4 choose the rectangle, circle or lasso selection tool.
            Case 2 : mCC.PassageModeSelectionRectangle()
            Case 3 : mCC.PassageModeSelectionCercle()
            Case 4 : mCC.PassageModeSelectionLasso()
        End Select
    End Sub

    Private Shared Sub MenuRecherches_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            ' Positions 1 and 2 are the same address searches the point menu offers at its
            ' positions 17 and 19.
            Case 0 : mCC.RechercheDonnees()
            Case 1 : mCC.RechercherAdresses()
            Case 2 : mCC.RechercherDistanceAdresses()
        End Select
    End Sub

    Private Shared Sub MenuConfig_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Dim x As Integer = a.GetCurrentParent.Items.IndexOf(a)
        Select Case x
            Case 0
                ' The Library dialog is disposed by Using once it closes; the other dialogs in
                ' this class are not wrapped this way.
                Using l As New Library
                    l.ShowDialog()
                End Using
            Case 1 : mCC.OptionsParDefaut()
            Case 2 : mCC.SaveParametresParDefaut()
            ' Position 3 opens the configuration through MyCONFIG.Open rather than through the
            ' control.
            Case 3 : Config.Configuration.MyCONFIG.Open()
        End Select
    End Sub

    Private Shared Sub MenuAffiche_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Positions 0 to 2 open tool windows through ToolWindowFactory for the stored control;
        ' positions 3 to 6 call the control itself.
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                ToolWindowFactory.AfficherToolsDiagrammes(mCC)
            Case 1
                ToolWindowFactory.AfficherToolsSelection(mCC)
            Case 2
                ToolWindowFactory.AfficherToolsZoom(mCC)
            Case 3
                mCC.AfficherPanelDonnees()
            Case 4
                mCC.AfficherMasquerCalques()
            Case 5
                mCC.AfficherMasquerInfosBulles()
            Case 6
                mCC.AfficherMasquerListeObjets()
        End Select
    End Sub

    Private Shared Sub MenuModes_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Position 2 opens the zoom tool window rather than switching mode. Positions 3 and 4 pass
        ' the two ZoomSens directions to PassageModeZoom.
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 : mCC.PassageModeNormal()
            Case 1 : mCC.PassageModeMain()
            Case 2 : ToolWindowFactory.AfficherToolsZoom(mCC)
            Case 3 : mCC.PassageModeZoom(ZoomSens.Agrandir)
            Case 4 : mCC.PassageModeZoom(ZoomSens.Reduire)
            Case 5 : mCC.PassageModeDistanceLignes()
            Case 6 : mCC.PassageModeDeplacementPucesCarte()
        End Select
    End Sub

    Public Shared Sub SetMenuZones(ByVal miZones As ToolStripMenuItem, ByVal CC As CartesControl)
        ' Four entries, a separator at 4, then three more, so MenuZones_Click matches 0 to 3 and 5
        ' to 7.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuZones_Click)
        miZones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.7.2"), a, Keys.None))
        miZones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.7.3"), a, Keys.None))
        miZones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.7.4"), a, Keys.None))
        miZones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.7.5"), a, Keys.None))
        miZones.DropDownItems.Add(New ToolStripSeparator)
        miZones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.7.6"), a, Keys.None))
        miZones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.7.7"), a, Keys.None))
        miZones.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.7.8"), a, Keys.None))
    End Sub

    Private Shared Sub MenuZones_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0
                mCC.ModifZone()
            Case 1
                mCC.DessinZone()
            Case 2
                mCC.DecouperZone()
            Case 3
                mCC.ClockWiseZone()
            Case 5
                mCC.Voronoi()
            Case 6
                mCC.Cartogram()
            Case 7
                mCC.DouglasPeuker()
        End Select


    End Sub

    Public Shared Sub SetMenuCoordonnees(ByVal miTrans As ToolStripMenuItem, ByVal CC As CartesControl)
        ' Top level: projection parent at 0, GPS parent at 1, separator at 2, entries 3 to 5,
        ' separator at 6, entries 7 to 11. The two parents are fetched by index 0 and 1 only after
        ' every top entry is in place.
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuCoordonnees_Click)
        Dim b As New EventHandler(AddressOf SubMenuProjection_Click)
        Dim c As New EventHandler(AddressOf SubMenuGPS_Click)
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1"), a, Keys.None))
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.2"), a, Keys.None))
        miTrans.DropDownItems.Add(New ToolStripSeparator)
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.3"), a, Keys.None))
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.4"), a, Keys.None))
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.5"), a, Keys.None))
        miTrans.DropDownItems.Add(New ToolStripSeparator)
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.6"), a, Keys.None))
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.7"), a, Keys.None))
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.8"), a, Keys.None))
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.9"), a, Keys.None))
        miTrans.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.10"), a, Keys.None))

        ' The projection submenu has entries 0 to 4, a separator at 5, then 6 to 10 for
        ' SubMenuProjection_Click.
        Dim MiPro = DirectCast(miTrans.DropDownItems(0), MyToolStripMenuItem)
        MiPro.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1.1"), b, Keys.None))
        MiPro.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1.2"), b, Keys.None))
        MiPro.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1.3"), b, Keys.None))
        MiPro.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1.4"), b, Keys.None))
        MiPro.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1.5"), b, Keys.None))
        MiPro.DropDownItems.Add(New ToolStripSeparator)
        MiPro.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1.6"), b, Keys.None))
        MiPro.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1.7"), b, Keys.None))
        MiPro.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1.8"), b, Keys.None))
        MiPro.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1.9"), b, Keys.None))
        MiPro.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1.10"), b, Keys.None))

        Dim MiGPS = DirectCast(miTrans.DropDownItems(1), MyToolStripMenuItem)
        MiGPS.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.2.1"), c, Keys.None))
        MiGPS.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.2.2"), c, Keys.None))
        MiGPS.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.2.3"), c, Keys.None))
    End Sub

    Private Shared Sub MenuCoordonnees_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        ' Positions 0 and 1 are the two parents and do nothing here. Position 3 is the same
        ' GeocodeVilles call as the point menu's position 7.
        Select Case a.GetCurrentParent.Items.IndexOf(a)

            Case 3 : mCC.GeocodeVilles()
            Case 4 : mCC.ChoixDimensions()
            Case 5 : mCC.DefinirCoordonnees()
            Case 7 : mCC.Translate()
            Case 8 : mCC.Rotate()
            Case 9 : mCC.ChangeRapport()
            Case 10 : mCC.AjusterRapport()
            ' Fits the page to the control's current ClientSize, so the result depends on the
            ' window size at click time.
            Case 11 : mCC.AjusterPage(mCC.ClientSize, True)
        End Select
    End Sub

    Private Shared Sub SubMenuProjection_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        ' Position 9 calls GestionFlecheNord, the same call as the map menu's position 16.
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 : mCC.Projection()
            Case 1 : mCC.CreerProjection()
            Case 2 : mCC.CreerDatum()
            Case 3 : mCC.CreerEllipse()
            Case 4 : mCC.CreerPays()
            Case 6 : mCC.SetMeridiens()
            Case 7 : mCC.SetParalleles()
            Case 8 : mCC.SetGlobe()
            Case 9 : mCC.GestionFlecheNord()
            Case 10 : mCC.ChangeClockWise()
        End Select
    End Sub

    Private Shared Sub SubMenuGPS_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim a As ToolStripMenuItem = sender
        Select Case a.GetCurrentParent.Items.IndexOf(a)
            ' Position 2 calls DessinTraces, like the layer menu's position 15.
            Case 0 : mCC.GPS()
            Case 1 : mCC.ImportGPS()
            Case 2 : mCC.DessinTraces()
        End Select
    End Sub

    Public Shared Sub SetMenuDonnees(ByVal miDon As ToolStripMenuItem)
        ' Stores no control, so MenuDonnees_Click relies on mCC set by another builder or through
        ' CarteControl.
        Dim a As New EventHandler(AddressOf MenuDonnees_Click)
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.1"), a, Keys.None)) 'Couche des données de la carte
        miDon.DropDownItems.Add(New ToolStripSeparator)
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.2"), a, Keys.None))
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.3"), a, Keys.None))
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.4"), a, Keys.None))
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.5"), a, Keys.None))
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.6"), a, Keys.None))
        miDon.DropDownItems.Add(New ToolStripSeparator)
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.7"), a, Keys.None))
        miDon.DropDownItems.Add(New ToolStripSeparator)
        miDon.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.10.8"), a, Keys.None))
    End Sub

    Private Shared Sub MenuDonnees_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The indices count the separators at 1, 7 and 9.
        Dim a As ToolStripMenuItem = sender : Select Case a.GetCurrentParent.Items.IndexOf(a)
            Case 0 : mCC.AfficherPanelDonnees()
            ' Positions 2 to 4 pass IsCarte as True, so each table goes to the map form when a
            ' control is stored.
            Case 2 : AssistantImportExcelDirect(True)
            Case 3 : AssistantImportCSVDirect(True)
            Case 4 : AssistantImportDBFDirect(True)
            Case 5
                ' The request wizard's events are wired to the same forwarding handlers as the
                ' import wizards.
                Dim R As New Global.SELRAZO.Data.AssistREQ
                AddHandler R.Compile, AddressOf onCompile
                AddHandler R.AffichePGM, AddressOf onAffichePGM
                R.ShowDialog()
            Case 6
                ' The table opens in the program's data window.
                Dim [OF] As New OpenFile
                [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
                If [OF].ShowDialog = DialogResult.OK AndAlso IO.File.Exists([OF].FileName) Then mCC.onOuvreDonnees([OF].FileName)
            Case 8
                ' The export needs an active layer with a table attached. Without either, the
                ' click does nothing.
                Dim CF As Couches.MyCoucheFactory = mCC.GetCoucheFactorySelected()
                If CF IsNot Nothing AndAlso CF.TableSELRAZO IsNot Nothing Then AssistantExporter(CF.TableSELRAZO.Fichier)
            ' Position 10, after the last separator, calls the same ChangerDeVariableDAnalyse as
            ' the analysis menu's position 0.
            Case 10 : mCC.ChangerDeVariableDAnalyse()
        End Select
    End Sub

    ''' <summary>
    ''' The attribute table menu of the map window: the commands of the map's data grid, at the
    ''' positions its own context menu gives them (so MenuDonneesAttributs_Click and
    ''' ReinitMenuAttributs find theirs), then the data and layer panels at 12 to 15.
    ''' </summary>
    Public Shared Sub SetMenuAttributs(ByVal miAttrib As ToolStripMenuItem, ByVal CC As CartesControl)
        mCC = CC
        Dim a As New EventHandler(AddressOf MenuAttributsDonnees_Click)
        Dim b As New EventHandler(AddressOf MenuAttributsVariable_Click)
        Dim c As New EventHandler(AddressOf MenuDonneesAttributs_Click)
        With miAttrib.DropDownItems
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.2"), a, Keys.None))
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.2.2"), a, Keys.None))
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.3"), a, Keys.None))
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.4"), a, Keys.None))
            .Add(New ToolStripSeparator)
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.1"), a, Keys.None))
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.1"), a, Keys.None))
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.2"), a, Keys.None))
            ' Position 8 uses handler c, so MenuDonneesAttributs_Click handles it here instead of
            ' the grid.
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.2"), c, Keys.None))
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.3"), a, Keys.None))
            ' Position 10 has no handler; it only parents the column submenu filled below.
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.Context.3"), Nothing, Keys.None))
            .Add(New ToolStripSeparator)
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.3.12"), c, Keys.None))
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.5.2"), c, Keys.None))
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.9.5.3"), c, Keys.None))
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.8.1"), c, Keys.None))
        End With
        ' The selected column's commands, at the indices the grid's MenuVariable_Click reads: 10
        ' and 11 are named after the layer kind by ReinitMenuAttributs.
        With DirectCast(miAttrib.DropDownItems(10), MyToolStripMenuItem).DropDownItems
            ' The empty string marks a separator at position 2. This keeps the later ids at the
            ' positions the grid's handler reads, with 10 and 11 landing on the last two ids.
            For Each Id As String In New String() {"Donnees.Context.3.1", "Donnees.Context.3.2", "", "Donnees.Context.3.3", "Donnees.Context.3.4", "Donnees.Context.3.9", "Donnees.Context.3.6", "Donnees.Context.3.7", "Donnees.Context.3.8", "Donnees.Context.3.10", "Donnees.Context.3.11", "Donnees.Context.3.12"}
                If Id = "" Then
                    .Add(New ToolStripSeparator)
                Else
                    .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber(Id), b, Keys.None))
                End If
            Next
        End With
    End Sub

    Private Shared Sub MenuAttributsDonnees_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Passes the original sender and arguments on, so the grid's handler sees the clicked item
        ' and its position in this menu.
        mCC.mDC.MenuDonnees_Click(sender, e)
    End Sub

    Private Shared Sub MenuAttributsVariable_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Same forwarding for the column submenu, whose positions match the grid's
        ' MenuVariable_Click.
        mCC.mDC.MenuVariable_Click(sender, e)
    End Sub

    Public Shared Function GetBarreBoutonsXML() As Symboles.MySymboleButtonBandArray
        ' Builds a fresh band set from two XML files embedded in this assembly. Button definitions
        ' are loaded through SetXMLBoutons, then bands through SetXML, and LoadBarresXML runs
        ' last, after both are set.
        Dim retour As New Symboles.MySymboleButtonBandArray
        Dim a As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()

        retour.Clear()
        ' A missing resource name makes GetManifestResourceStream return Nothing, which
        ' XPathDocument rejects with an exception.
        Dim xpdoc As New Xml.XPath.XPathDocument(a.GetManifestResourceStream("Selrazo.Carte.ActionBouton.xml"))
        retour.SetXMLBoutons(xpdoc)
        xpdoc = New Xml.XPath.XPathDocument(a.GetManifestResourceStream("Selrazo.Carte.BarresBouton.xml"))
        retour.SetXML(xpdoc)
        retour.LoadBarresXML()
        Return retour
    End Function

    Public Shared Sub SetItemsMenuSELECTIONDonnees(ByVal M As ToolStripItemCollection)
        ' Five entries for MenuSelDonnees_Click. Like the other collection builders, it stores no
        ' control.
        Dim a As New EventHandler(AddressOf MenuSelDonnees_Click)
        M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.1.1"), a, Keys.None))
        M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.1.2"), a, Keys.None))
        M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.1.3"), a, Keys.None))
        M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.1.4"), a, Keys.None))
        M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.1.5"), a, Keys.None))
    End Sub

    Public Shared Sub MenuSelDonnees_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The active layer and its selection are checked before the clicked position is read, so
        ' an empty selection gives the Carte.2 warning for every entry. With no active layer, the
        ' click does nothing.
        Dim _CF = mCC.GetCoucheFactorySelected()
        If _CF IsNot Nothing Then
            If _CF.SelectedIDs.Count = 0 Then
                LANGMESSAGES.GetAvertissement("Carte.2")
                Exit Sub
            End If
            Dim a As ToolStripMenuItem = sender
            Select Case a.GetCurrentParent.Items.IndexOf(a)
                Case 0 'Visualiser les Donnees sur la Selection
                    _CF.VisualiserDonneesSelection()
                Case 1
                    ' Position 1 goes to the control's EditeurLigne; the other positions call
                    ' methods of the active layer.
                    mCC.EditeurLigne()
                Case 2
                    _CF.AffecterValeurSelection()
                Case 3
                    _CF.AffecterValeurCategorielleSelection()
                Case 4
                    _CF.EnregistrerValeursCategorielles()
            End Select
        End If
    End Sub

End Class

End Namespace
