' Builds the popup menus of a map control (file, values, analyses, map, layers, tools, zones,
' coordinates, data) and routes their clicks to methods of one shared CartesControl held in mCC.
' Each SetMenu* method appends MyMenuItem entries in a fixed order and binds one EventHandler per
' menu level. Almost every *_Click handler reads the sender's MenuItem.Index and picks a Select
' Case branch, so the order of the Add calls, separators included, is the contract between builder
' and handler. Every builder except SetMenuDonnees stores its CC argument in mCC, so all handlers
' act on the control passed last. The Menu* helpers show an OpenFile or SaveFile dialog, then pass
' the chosen path to a path overload that mostly filters with File.Exists before calling mCC.
Option Strict Off
Option Explicit On
Imports SELRAZO.Utilities.Fonctions
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Config
Imports SELRAZO.Data
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Vectors
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Symboles
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Windows.Forms.Librairies
Imports SELRAZO.Geocodage.Geocoder
Imports SELRAZO.Carte.Formes.Variables
Imports SELRAZO.Carte.Symboles


Namespace MenuCarte
    ''' <summary>
    ''' Classe de gestion des menus de la classe CartesControl
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class MyMenuManager


        'Variables managériales décrivant la carte sélectionnée, l'outil de sélection, 
        'après avoir fait varier ces valeurs et dessiné la carte le curseur reprend
        'Les valeurs fixées à la création de la carte

        Protected Shared Sub onAffichePGM(ByVal Code As String)
            ' Forwards the code only when a control has been assigned; with mCC still Nothing the
            ' request is dropped silently. This method and AssistantImportExcelDirect(Path) are
            ' the only members here that test mCC for Nothing before using it; every other handler
            ' dereferences it directly.
            If Not mCC Is Nothing Then
                mCC.onAffichePGM(Code)
            End If
        End Sub

        '''<summary>Carte d'origine</summary>
        Public Shared Property CarteControl() As CartesControl
            Get
                ' Reads the same shared field that every SetMenu* builder except SetMenuDonnees
                ' overwrites, so after a later SetMenu call with another control this property
                ' returns that other control.
                CarteControl = mCC
            End Get
            Set(ByVal Value As CartesControl)
                ' Assigning here redirects every click handler of the class at once, since they
                ' all dispatch through mCC; menus already built keep their entries but from now on
                ' act on the new control.
                mCC = Value
            End Set
        End Property

        'Gestion menu FICHIER
        Public Shared Sub SetMenuFichier(ByVal miFile As MyMenuItem, ByVal CC As CartesControl)

            ' Each delegate is built once per call and shared by all entries of one menu level.
            ' Handlers tell the entries apart only by the sender's Index, so each delegate must
            ' stay bound to a single level whose Add order matches its Select Case.
            Dim AddHandlerMENUFICHIERCLICK As New EventHandler(AddressOf MenuFichier_Click)
            Dim AddHandlerMENUFICHIEROPENCLICK As New EventHandler(AddressOf MenuFichierOpen_Click)
            ' The Save, background and external-file levels get their own handlers, each
            ' dispatched by the same Index rule on its own child list.
            Dim AddHandlerMENUFICHIERSAVECLICK As New EventHandler(AddressOf MenuFichierSave_Click)
            Dim AddHandlerMENUFICHIERBACKGROUNDCLICK As New EventHandler(AddressOf MenuFichierFondCarte_Click)
            Dim AddHandlerMENUFICHIERPRINTCLICK As New EventHandler(AddressOf MenuFichierPrint_Click)
            Dim AddHandlerMENUFICHIEREXTERNECLICK As New EventHandler(AddressOf MenuFichierExterne_Click)

            'Déclaration variables de gestion -------------------------------------------------------------------
            mCC = CC
            '----------------------------------------------------------------------------------------------------
            miFile.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu10"), "CarteVierge", AddHandlerMENUFICHIERCLICK, Shortcut.CtrlN))
            ' The hard-coded MenuItems(1) to MenuItems(5) below assume miFile was empty on entry,
            ' making this entry index 1. A second call on the same item would append the Open
            ' children again at indexes 7 to 13 of the first Ouvrir level, and
            ' MenuFichierOpen_Click has no case for those.
            miFile.MenuItems.Add(New MyMenuItem("Ouvrir ...", "Add", AddHandlerMENUFICHIERCLICK, Shortcut.None))

            ' The Ouvrir level order is fixed by MenuFichierOpen_Click: 0 Mic map, 1 MSH layer, 2
            ' map style, 3 open rasters, 4 background image, 5 blank raster directory, 6 MMT
            ' values. Ctrl+O lands on index 0, the same entry a plain click reaches.
            miFile.MenuItems(1).MenuItems.Add(New MyMenuItem("Ouvrir une carte Cynorel (.mic)", "Mic", AddHandlerMENUFICHIEROPENCLICK, Shortcut.CtrlO))
            miFile.MenuItems(1).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu18"), "FondCarte", AddHandlerMENUFICHIEROPENCLICK, Shortcut.None))
            miFile.MenuItems(1).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu217"), "Mic", AddHandlerMENUFICHIEROPENCLICK, Shortcut.None))
            miFile.MenuItems(1).MenuItems.Add(New MyMenuItem("Ouvrir Open Rasters (Yahoo, Bings, MapQuest, OSM) ...", "Bitmap", AddHandlerMENUFICHIEROPENCLICK, Shortcut.None))
            miFile.MenuItems(1).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu16"), "Bitmap", AddHandlerMENUFICHIEROPENCLICK, Shortcut.None))
            miFile.MenuItems(1).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu17"), "Bitmap", AddHandlerMENUFICHIEROPENCLICK, Shortcut.None))
            miFile.MenuItems(1).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu23"), "TableAttributs", AddHandlerMENUFICHIEROPENCLICK, Shortcut.None))

            ' Index 2 of miFile; the five entries added next go to MenuFichierSave_Click in their
            ' Add order, so inserting one shifts all the later cases.
            miFile.MenuItems.Add(New MyMenuItem("Enregistrer ...", "Disquette", AddHandlerMENUFICHIERCLICK, Shortcut.None))

            ' Ctrl+S is bound to index 0 of the save level, the same way Ctrl+O sits on index 0 of
            ' the open level.
            miFile.MenuItems(2).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu14"), "MicSave", AddHandlerMENUFICHIERSAVECLICK, Shortcut.CtrlS))
            miFile.MenuItems(2).MenuItems.Add(New MyMenuItem("Exporter la carte (Cynorel, bmp, jpg, ...)", "Bitmap", AddHandlerMENUFICHIERSAVECLICK, Shortcut.None))
            miFile.MenuItems(2).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu19"), "FondCarteSave", AddHandlerMENUFICHIERSAVECLICK, Shortcut.None))
            miFile.MenuItems(2).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu24"), "FondCarte", AddHandlerMENUFICHIERSAVECLICK, Shortcut.None))
            miFile.MenuItems(2).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu25"), "TableAttributs", AddHandlerMENUFICHIERSAVECLICK, Shortcut.None))

            ' Index 3; its two children are the only entries bound to MenuFichierFondCarte_Click.
            miFile.MenuItems.Add(New MyMenuItem("Fond de carte ...", "FondCarte", AddHandlerMENUFICHIERCLICK, Shortcut.None))

            miFile.MenuItems(3).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu20"), "FondCarteAdd", AddHandlerMENUFICHIERBACKGROUNDCLICK, Shortcut.None))
            miFile.MenuItems(3).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu21"), "CarteSelection", AddHandlerMENUFICHIERBACKGROUNDCLICK, Shortcut.None))


            ' Index 4 has an empty image key. Its six children use the StyleItem constructor and
            ' are all bound to MenuFichierExterne_Click, with the DEM entry at index 5 of that
            ' level.
            miFile.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu27"), "", AddHandlerMENUFICHIERCLICK, Shortcut.None))

            miFile.MenuItems(4).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu41"), AddHandlerMENUFICHIEREXTERNECLICK, Shortcut.None))
            miFile.MenuItems(4).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu42"), AddHandlerMENUFICHIEREXTERNECLICK, Shortcut.None))
            miFile.MenuItems(4).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu43"), AddHandlerMENUFICHIEREXTERNECLICK, Shortcut.None))
            miFile.MenuItems(4).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu44"), AddHandlerMENUFICHIEREXTERNECLICK, Shortcut.None))
            miFile.MenuItems(4).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu231"), AddHandlerMENUFICHIEREXTERNECLICK, Shortcut.None))
            miFile.MenuItems(4).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Fichier d'élévation (.DEM)", AddHandlerMENUFICHIEREXTERNECLICK, Shortcut.None))


            ' Index 5; the three print entries map to ConfigImprimerCARTE, ApercuImprimerCARTE and
            ' ImprimerCARTE purely by their position.
            miFile.MenuItems.Add(New MyMenuItem("Impression ...", "Imprimer", AddHandlerMENUFICHIERCLICK, Shortcut.None))

            miFile.MenuItems(5).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu29"), "Imprimer", AddHandlerMENUFICHIERPRINTCLICK, Shortcut.None))
            miFile.MenuItems(5).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu30"), "Imprimer", AddHandlerMENUFICHIERPRINTCLICK, Shortcut.None))
            miFile.MenuItems(5).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu31"), "Imprimer", AddHandlerMENUFICHIERPRINTCLICK, Shortcut.None))

            '------------------------------------
            miFile.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' The separator before these takes index 6, so the two entries land on 7 and 8. These
            ' are the only indexes MenuFichier_Click acts on: 7 closes mCC.ParentForm and 8 closes
            ' mCC.AppliForm.
            miFile.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu32"), "Valider", AddHandlerMENUFICHIERCLICK, Shortcut.None))
            miFile.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu33"), "Supprimer", AddHandlerMENUFICHIERCLICK, Shortcut.None))

        End Sub

        ''' <summary>
        ''' Indexes 0 to 6 follow the Add order of the Ouvrir level. Indexes 3 and 5 call mCC
        ''' directly, while the others go first through a dialog helper of this class.
        ''' </summary>
        Private Shared Sub MenuFichierOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The sender is read back as a MenuItem; Index is its position among its parent's
            ' children, counting separators, which is why the case numbers skip wherever a
            ' separator was added.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    Call MenuOuvreCARTE() 'Carte
                Case 1
                    ' Index 1 opens layer files through the multi-select MenuOuvreMSH, the only
                    ' open helper here that also writes LastDirectoryVisited.
                    Call MenuOuvreMSH()
                Case 2
                    Call MenuOuvreStyleCARTE() 'Fond de Carte
                Case 3
                    ' Index 3 has no dialog in this class; OuvreOpenStreetMap on the control
                    ' handles the whole step.
                    mCC.OuvreOpenStreetMap()
                Case 4
                    Call MenuOuvreImageFond()
                Case 5
                    mCC.OuvreRepertoireRasterVierge()
                Case 6
                    ' Index 6 reaches MenuOuvreMMT, which asks for a source file and then for a
                    ' destination.
                    Call MenuOuvreMMT()
            End Select
        End Sub

        Private Shared Sub MenuFichierPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Cases 0, 1 and 2 match the three entries added under Impression in SetMenuFichier,
            ' configuration, preview and print in that order.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.ConfigImprimerCARTE()
                Case 1
                    mCC.ApercuImprimerCARTE()
                Case 2
                    mCC.ImprimerCARTE()
            End Select
        End Sub

        Private Shared Sub MenuFichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Shared by all nine top-level File entries, but only indexes 7 and 8 do anything;
            ' clicks on the parent entries 1 to 5 end without action here.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0

                Case 7
                    ' Index 7 closes the form given by mCC.ParentForm and index 8 the one given by
                    ' mCC.AppliForm; these are separate properties, so the two entries can close
                    ' different windows.
                    mCC.ParentForm.Close()
                Case 8
                    mCC.AppliForm.Close()
            End Select
        End Sub

        'Ouverture d'une couche dessinable (polygones, ligne ...)
        Public Shared Sub MenuOuvreMSH()
            ' MultiSelect lets a single dialog return several layer files. The dialog starts in
            ' the folder stored in CONFIG.GENERAL.LastDirectoryVisited and filters with Filtre3.
            Dim brOpen As OpenFile = New OpenFile
            brOpen.MultiSelect = True
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brOpen.Filter = LANG.GetString("Filtre3")
            ' The non-empty FileName test also guards the Substring below: with OK but an empty
            ' name, nothing is opened and the stored folder is not touched.
            If brOpen.ShowDialog = Windows.Forms.DialogResult.OK AndAlso brOpen.FileName <> "" Then
                ' Several files go to the list overload, which has no existence check; a single
                ' file goes to the string overload, where a missing file is ignored silently by
                ' File.Exists.
                If brOpen.FileNames.Count > 1 Then
                    MenuOuvreMSH(brOpen.FileNames)
                Else
                    MenuOuvreMSH(brOpen.FileName)
                End If
                ' Keeps the folder part of the dialog's FileName for the next dialog, for example
                ' D:\a\b.msh gives D:\a. The name must contain a backslash, otherwise LastIndexOf
                ' returns -1 and Substring throws ArgumentOutOfRangeException. No other method
                ' here writes this setting.
                Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = brOpen.FileName.Substring(0, brOpen.FileName.LastIndexOf("\"))
            End If
            brOpen.MultiSelect = False
        End Sub
        Public Shared Sub MenuOuvreMSH(ByVal Path As String)
            ' File.Exists returns False for an empty or invalid path as well as for a missing
            ' file, so callers that pass an unchecked dialog FileName simply end here without
            ' effect.
            If IO.File.Exists(Path) Then
                mCC.OuvreChoixMSH(Path, True)
            End If
        End Sub
        Public Shared Sub MenuOuvreMSH(ByVal Path As List(Of String))
            ' No existence check at this level: every path in the list is handed to OuvreChoixMSH
            ' as given, so missing files are left to that method.
            mCC.OuvreChoixMSH(Path, True)
        End Sub

        Public Shared Sub MenuAjouteMSH()
            ' Single-select variant used by the layer menus (index 1 of the polygon, network and
            ' point menus, index 0 of the circle menu); unlike MenuOuvreMSH it leaves
            ' LastDirectoryVisited unchanged.
            Dim brOpen As OpenFile = New OpenFile
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brOpen.Filter = LANG.GetString("Filtre3")

            If brOpen.ShowDialog = Windows.Forms.DialogResult.OK AndAlso brOpen.FileName <> "" Then
                MenuAjouteMSH(brOpen.FileName)
            End If
        End Sub

        Public Shared Sub MenuAjouteMSH(ByVal Path As String)
            If IO.File.Exists(Path) Then
                ' Adds the file to the current map through AjouteMSH with an empty second argument
                ' and True; code that already has a path can call this overload without the
                ' dialog.
                mCC.AjouteMSH(Path, "", True)
            End If
        End Sub
        Public Shared Sub MenuSaveMSH()
            ' Same save setup as the polygon, circle and point save helpers: Filtre1 with
            ' IsValideNameCouche set, starting in the last visited folder.
            Dim brSave As SaveFile = New SaveFile

            brSave.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brSave.Filter = LANG.GetString("Filtre1")
            brSave.IsValideNameCouche = True

            ' Only the dialog result is tested here; the chosen name goes to SauverMSH without any
            ' further check in this method.
            If brSave.ShowDialog = Windows.Forms.DialogResult.OK Then
                mCC.SauverMSH(brSave.FileName)
            End If
        End Sub

        'GESTION DES VALEURS MMT (A partir d'un fichier Metier/Data/Formes/TableAttributs.) ------------------------------------------------------------------
        Public Shared Sub MenuOuvreMMT()
            ' Opens a values file with Filtre2; the destination file is asked for afterwards,
            ' inside the path overload.
            Dim brOpen As OpenFile = New OpenFile
            Dim res As Windows.Forms.DialogResult
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brOpen.Filter = LANG.GetString("Filtre2")
            res = brOpen.ShowDialog
            ' Unlike the helpers that also test FileName, only the result is checked; an empty
            ' name is stopped by File.Exists in the overload.
            If res = Windows.Forms.DialogResult.OK Then
                MenuOuvreMMT(brOpen.FileName)
            End If
        End Sub
        Public Shared Sub MenuOuvreMMT(ByVal Path As String)

            If IO.File.Exists(Path) Then
                ' Two dialogs run in sequence: after the source passes File.Exists, a SaveFile
                ' asks where to write. Cancelling this second dialog abandons the whole import,
                ' because OuvreMMT is only called once both paths are known.
                Dim brSave As SaveFile = New SaveFile

                brSave.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
                brSave.Filter = LANG.GetString("Filtre1")
                brSave.IsValideNameCouche = True

                If brSave.ShowDialog = Windows.Forms.DialogResult.OK Then
                    ' The source path, the chosen destination and two True flags go to OuvreMMT;
                    ' this is the path behind index 6 of the Ouvrir level.
                    mCC.OuvreMMT(Path, brSave.FileName, True, True)
                End If
            End If

        End Sub
        '--------------------------------------------------------------------------------------------------------------------

        '---------------------------------------------------------------------------------------------------------------------
        'GESTION DES COUCHES DE FOND DE CARTE MMT -----------------------------------------------------------------------------------------------------------

        Public Shared Sub MenuAjouterFondDeCarteMSH()
            ' MsgSup only holds the chosen file name for the emptiness test below.
            Dim MsgSup As String
            Dim brOpen As OpenFile = New OpenFile
            Dim res As Windows.Forms.DialogResult
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brOpen.Filter = LANG.GetString("Filtre3")
            res = brOpen.ShowDialog
            MsgSup = brOpen.FileName
            ' And rather than AndAlso evaluates both sides, which costs nothing here since neither
            ' has side effects. An empty name or a cancelled dialog skips the call.
            If MsgSup <> "" And res = Windows.Forms.DialogResult.OK Then
                MenuAjouterFondDeCarteMSH(brOpen.FileName)
            End If
        End Sub
        Public Shared Sub MenuAjouterFondDeCarteMSH(ByVal Path As String)
            If IO.File.Exists(Path) Then
                ' Adds a background layer through AjouterFondDeCarteMSH with an empty second
                ' argument, after the same File.Exists filter as the other path overloads.
                mCC.AjouterFondDeCarteMSH(Path, "")
            End If
        End Sub

        '---------------------------------------------------------------------------------------------------------------------

        'GESTION DES VALEURS MMT (A partir d'un fichier TableAttributs.MMT) ------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------------------
        Public Shared Sub MenuOuvreValeursMMT()
            ' No dialog or path is handled here; index 2 of the values menu leaves the whole step
            ' to OuvreValeurSELRAZO, passing True.
            mCC.OuvreValeurSELRAZO(True)
        End Sub
        Public Shared Sub MenuOuvreValeursFonctionMMT()
            ' Same Filtre2 dialog as MenuOuvreMMT, reached from index 4 of the values menu.
            Dim brOpen As OpenFile = New OpenFile
            Dim res As Windows.Forms.DialogResult
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brOpen.Filter = LANG.GetString("Filtre2")
            res = brOpen.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                MenuOuvreValeursFonctionMMT(brOpen.FileName)
            End If
        End Sub
        Public Shared Sub MenuOuvreValeursFonctionMMT(ByVal Path As String)
            If IO.File.Exists(Path) Then
                ' The two -1 arguments are literals; nothing in this class passes other values to
                ' OuvreValeurFonctionSELRAZO.
                mCC.OuvreValeurFonctionSELRAZO(Path, -1, -1, True)
            End If
        End Sub
        Public Shared Sub MenuOuvreValeursResidusMMT(ByVal Path As String)
            If IO.File.Exists(Path) Then

            End If
        End Sub
        '---------------------------------------------------------------------------------------------------------------------

        'GESTION DES FICHIERS CARTE (A partir d'un fichier Mic.Carte) ------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------------------
        Public Shared Sub MenuOuvreCARTE()
            ' Filtre4 dialog; opening requires both a non-empty name and OK before the path
            ' overload is called.
            Dim brOpen As OpenFile = New OpenFile
            Dim res As Windows.Forms.DialogResult
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brOpen.Filter = LANG.GetString("Filtre4")
            res = brOpen.ShowDialog
            If brOpen.FileName <> "" And res = Windows.Forms.DialogResult.OK Then
                MenuOuvreCARTE(brOpen.FileName)
            End If
        End Sub
        Public Shared Sub MenuOuvreCARTE(ByVal Path As String)
            If IO.File.Exists(Path) Then
                ' OuvreMIC loads the map, then BringToFront moves mCC to the top of its parent's
                ' z-order so the opened map is not covered by sibling controls.
                mCC.OuvreMIC(Path, True, True)
                mCC.BringToFront()
            End If
        End Sub
        '---------------------------------------------------------------------------------------------------------------------

        'GESTION DES FICHIERS DE FONDS DE CARTE  (A partir d'un fichier Fond_De_Carte.FDC) ------------------------------------------------------------------------------------------------
        '---------------------------------------------------------------------------------------------------------------------
        Public Shared Sub MenuOuvreStyleCARTE()
            Dim brOpen As OpenFile = New OpenFile
            Dim res As Windows.Forms.DialogResult
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            ' Same Filtre4 as MenuOuvreCARTE, so both dialogs offer the same files; which loader
            ' runs depends only on the menu entry chosen (index 0 or 2 of Ouvrir).
            brOpen.Filter = LANG.GetString("Filtre4")
            res = brOpen.ShowDialog
            If brOpen.FileName <> "" And res = Windows.Forms.DialogResult.OK Then
                MenuOuvreStyleCARTE(brOpen.FileName)
            End If
        End Sub
        Public Shared Sub MenuOuvreStyleCARTE(ByVal Path As String)
            If IO.File.Exists(Path) Then
                ' Same two steps as the map loader: load through mCC, then bring the control to
                ' the front.
                mCC.OuvreStyleCARTE(Path, True, True)
                mCC.BringToFront()
            End If
        End Sub

        '---------------------------------------------------------------------------------------------------------------------
        Public Shared Sub MenuEnregistreCARTE()
            mCC.EnregistrerCarte()
        End Sub
        Public Shared Sub MenuEnregistreCARTESous()
            ' Makes the identical call as MenuEnregistreCARTE, so from this class the two are
            ' interchangeable.
            mCC.EnregistrerCarte()
        End Sub
        'Gestion des FONDS de CARTE --------------------------------------------
        '-----------------------------------------------------------------------------------------------------------------------------

        Public Shared Sub MenuSauverFondDeCarteSELRAZO()
            ' The chosen file name goes to ExportXY; the dialog uses Filtre2 and
            ' IsValideNameCouche like the save helpers above.
            Dim brSave As SaveFile = New SaveFile
            Dim res As Windows.Forms.DialogResult
            brSave.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brSave.Filter = LANG.GetString("Filtre2")
            brSave.IsValideNameCouche = True
            res = brSave.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                mCC.ExportXY(brSave.FileName)
            End If
        End Sub


        'OUVRE IMAGE />
        '---------------------------------------------------------
        Public Shared Sub MenuOuvreImageFond()
            Dim brOpen As OpenFile = New OpenFile
            Dim res As Windows.Forms.DialogResult
            ' Starts in the IMAGES library path from CONFIG rather than in LastDirectoryVisited,
            ' and updates neither afterwards.
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Chemin("IMAGES")
            brOpen.Filter = LANG.GetString("Filtre12")
            res = brOpen.ShowDialog
            If brOpen.FileName <> "" And res = Windows.Forms.DialogResult.OK Then
                MenuOuvreImageFond(brOpen.FileName)
            End If
        End Sub
        Public Shared Sub MenuOuvreImageFond(ByVal Path As String)
            If IO.File.Exists(Path) Then
                ' Path overload reached from index 4 of the Ouvrir level; a missing file ends at
                ' File.Exists without a message.
                mCC.OuvreImageFond(Path)
            End If
        End Sub
        'Parametres principaux ---------------------------------------------------------
        'GESTION menu POPUP VALEURS
        Public Shared Sub SetMenuValeur(ByVal miVal As MyMenuItem, ByVal CC As CartesControl)

            ' One handler for every entry of this popup; separators at indexes 1 and 6 leave the
            ' actions at 0, 2 to 5 and 7 to 9.
            Dim AddHandlerMENUVALEURCLICK As New EventHandler(AddressOf MenuValeurs_Click)

            'Déclaration variables de gestion -------------------------------------------------------------------
            mCC = CC
            '----------------------------------------------------------------------------------------------------

            miVal.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu114"), "Identifiants", AddHandlerMENUVALEURCLICK, Shortcut.None))

            ' This separator is index 1, which is why MenuValeurs_Click jumps from case 0 to case
            ' 2.
            miVal.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            miVal.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu116"), "TableAttributsColonne", AddHandlerMENUVALEURCLICK, Shortcut.None))
            ' Index 3 reuses the Mother.Menu5 string and runs the Excel import assistant; the same
            ' key sits at index 2 of SetMenuDonnees.
            miVal.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu5"), "TableAttributsExcel", AddHandlerMENUVALEURCLICK, Shortcut.None))

            miVal.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu117"), "Sigma", AddHandlerMENUVALEURCLICK, Shortcut.None))
            miVal.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu118"), "Residus", AddHandlerMENUVALEURCLICK, Shortcut.None))

            miVal.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Indexes 7, 8 and 9 call AjouteVariableAires, AjouteVariablePerimetres and
            ' AjouteVariableDeniveles; they use the StyleItem constructor, which takes no image
            ' key.
            miVal.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu119"), AddHandlerMENUVALEURCLICK, Shortcut.None))
            miVal.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu120"), AddHandlerMENUVALEURCLICK, Shortcut.None))
            miVal.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ajouter les variables des dénivelés", AddHandlerMENUVALEURCLICK, Shortcut.None))
        End Sub


        Private Shared Sub MenuValeurs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Case numbers mirror SetMenuValeur: 0, 2 to 5 and 7 to 9, with no cases for the
            ' separator indexes 1 and 6.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.ChangeVariableIdentifiant()
                Case 2
                    Call MenuOuvreValeursMMT()
                Case 3
                    Call AssistantImportExcelDirect()
                Case 4
                    Call MenuOuvreValeursFonctionMMT()
                Case 5
                    ' Calls the parameterless MenuOuvreValeursResidusMMT, the same call index 12
                    ' of the analyses menu makes before rebuilding quartile classes.
                    Call MenuOuvreValeursResidusMMT()
                Case 7
                    mCC.AjouteVariableAires()
                Case 8
                    mCC.AjouteVariablePerimetres()
                Case 9
                    mCC.AjouteVariableDeniveles()

            End Select
        End Sub

        'PARAMETRES du menu OPERATIONS ---------------------------------------------------------------------------------------------------------------------------------------------
        Public Shared Sub AssistantImportExcelDirect()
            ' The filter is a literal rather than a LANG key, offering .xls and .xlsx as two
            ' separate choices instead of one combined pattern.
            Dim brOpen As OpenFile = New OpenFile
            Dim res As Windows.Forms.DialogResult
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brOpen.Filter = "Fichier Excel (*.xls)|*.xls|Fichier Excel (*.xlsx)|*.xlsx"
            res = brOpen.ShowDialog
            ' Only the result is checked; an empty name stops at File.Exists in the overload.
            If res = Windows.Forms.DialogResult.OK Then
                AssistantImportExcelDirect(brOpen.FileName)
            End If

        End Sub
        Public Shared Sub AssistantImportExcelDirect(ByVal Path As String)
            If IO.File.Exists(Path) Then
                'SI MODE FORME ALORS (MODE INTEGRE AU CONTROL) SINON MODE FORM
                If Not mCC Is Nothing Then
                    ' With a control assigned, the import form is built with mCC so it works
                    ' against the map; without one, a different DonneesImportExcel reached through
                    ' Data.Formes.Variables is built from the path alone. Both are shown modally,
                    ' so this method returns only after the form closes.
                    Dim f As New DonneesImportExcel(mCC, Path)
                    f.ShowDialog()
                Else
                    Dim f As New Data.Formes.Variables.DonneesImportExcel(Path)
                    f.ShowDialog()
                End If
            End If
        End Sub
        '--------------------------------------------------------------------------------------------------------------------------------------------


        'Barre de boutons
        '----------------------------------------------------------
        'Sub-Menu GESTION DES ATTRIBUTS
        Public Shared Sub ReinitMenuAttributs(ByVal miAttrib As MenuItem)

            'Active ou pas menus selon changements
            If Not mCC.mDC.HasChanges Then miAttrib.MenuItems(0).Enabled = False : miAttrib.MenuItems(1).Enabled = False

            'VALIDE LES DONNEES ET LE COMPORTEMENT DES INTERFACES SELON LE DOCUMENT VISUALISE
            If mCC.mDC.IsFlux Then
                ' The HasChanges test above only sets entries 0 and 1 to disabled and never back
                ' to enabled. Entries 10 and 11 of sub-level 10 are then relabelled by document
                ' type, tested in the order IsFlux, IsReseaux, IsCercle, so the first True wins.
                ' miAttrib needs at least 11 entries and entry 10 at least 12 children castable to
                ' MyMenuItem, or the index or CType fails.
                Dim u As MyMenuItem = CType(miAttrib.MenuItems(10).MenuItems(10), MyMenuItem)
                ' Visible is set True on each call because an earlier call for another document
                ' type may have hidden these entries.
                u.Text = LANG.GetString("Carte.Menu192") : u.ImageString = "Identifiants" : u.Visible = True
                u = CType(miAttrib.MenuItems(10).MenuItems(11), MyMenuItem)
                u.Text = LANG.GetString("Carte.Menu193") : u.ImageString = "Identifiants" : u.Visible = True
            Else
                ' Reached only when IsFlux is False, so network labels never replace flux labels.
                If mCC.mDC.IsReseaux Then
                    Dim u As MyMenuItem = CType(miAttrib.MenuItems(10).MenuItems(10), MyMenuItem)
                    u.Text = LANG.GetString("Carte.Menu194") : u.ImageString = "Reseau" : u.Visible = True
                    u = CType(miAttrib.MenuItems(10).MenuItems(11), MyMenuItem)
                    u.Text = LANG.GetString("Carte.Menu195") : u.ImageString = "Reseau" : u.Visible = True
                Else
                    ' Circle documents use entry 10 alone; entry 11 is hidden instead of
                    ' relabelled.
                    If mCC.mDC.IsCercle Then
                        Dim u As MyMenuItem = CType(miAttrib.MenuItems(10).MenuItems(10), MyMenuItem)
                        u.Text = LANG.GetString("Carte.Menu224") : u.ImageString = "Disques" : u.Visible = True
                        u = CType(miAttrib.MenuItems(10).MenuItems(11), MyMenuItem)
                        u.Visible = False
                    Else
                        ' No matching type hides both entries; only a later call for a flux,
                        ' network or circle document shows them again.
                        Dim u As MyMenuItem = CType(miAttrib.MenuItems(10).MenuItems(10), MyMenuItem) : u.Visible = False
                        u = CType(miAttrib.MenuItems(10).MenuItems(11), MyMenuItem) : u.Visible = False
                    End If
                End If
            End If
        End Sub
        Private Shared Sub MenuTableaux_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Bound to the three children of index 10 in SetMenuCouches: 0 DessinTableaux, 1
            ' CreerTableauFromIA, 2 CreerTableauFromTable. MenuTableauxTrace_Click shares cases 0
            ' and 2 and differs only at 1.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    Call mCC.DessinTableaux()
                Case 1
                    Call mCC.CreerTableauFromIA()
                Case 2
                    Call mCC.CreerTableauFromTable()


            End Select
        End Sub
        Private Shared Sub MenuDonneesAttributs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Acts only on indexes 12 to 15 of the level it is attached to; lower indexes end
            ' without action.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 12
                    ' Toggles the panel: Visible is read through a Control cast and its negation
                    ' is passed to SetVisibility, so two clicks bring the panel back to its first
                    ' state.
                    mCC.mPanelDC.SetVisibility(Not CType(mCC.mPanelDC, Control).Visible)
                Case 13
                    mCC.AfficherPanelDonnees()
                Case 14
                    mCC.AfficherCalques()
                Case 15
                    mCC.AfficherProjections()
            End Select
        End Sub


        'Gestion menu POPUP Analyses
        Public Shared Sub SetMenuAnalyses(ByVal miAna As MyMenuItem, ByVal CC As CartesControl)
            ' The local name matches the values builder, but it points to MenuAnalyses_Click.
            ' Order below: 0 and 1 classing, separator 2, charts 3 to 8, separator 9, analyses 10
            ' to 14, separator 15, reset at 16.
            Dim AddHandlerMENUVALEURCLICK As New EventHandler(AddressOf MenuAnalyses_Click)

            'Déclaration variables de gestion -------------------------------------------------------------------
            mCC = CC
            '----------------------------------------------------------------------------------------------------
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu103"), "Discretisation", AddHandlerMENUVALEURCLICK, Shortcut.None))
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu115"), "VariableAnalyse", AddHandlerMENUVALEURCLICK, Shortcut.None)) 'Changer de variable d'analyse

            miAna.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Indexes 3 to 8 each call mCC.Analyse with one TypeDiagramme value, Batons, Disques,
            ' Secteurs, SecteursAffrontes, NuageDePoints and Symboles in that order; inserting an
            ' entry here shifts the whole mapping.
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu104"), "Histogramme", AddHandlerMENUVALEURCLICK, Shortcut.None))
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu105"), "Disques", AddHandlerMENUVALEURCLICK, Shortcut.None))
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu106"), "Camembert", AddHandlerMENUVALEURCLICK, Shortcut.None))
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu107"), "SecteursAffrontes", AddHandlerMENUVALEURCLICK, Shortcut.None))
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu108"), "NuagePoints", AddHandlerMENUVALEURCLICK, Shortcut.None))
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu211"), "Symboles", AddHandlerMENUVALEURCLICK, Shortcut.None))

            miAna.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Index 10 calls SemiDePoints and index 11 Etiquettes.
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu109"), "NuagePoints", AddHandlerMENUVALEURCLICK, Shortcut.None))
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu110"), "Etiquettes", AddHandlerMENUVALEURCLICK, Shortcut.None))
            ' Index 12 loads residuals and then recreates the quartile classes.
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu111"), "Residus", AddHandlerMENUVALEURCLICK, Shortcut.None))
            miAna.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu112"), AddHandlerMENUVALEURCLICK, Shortcut.None))

            ' Index 14 calls Potentiels; the separator after it is index 15, and the last entry,
            ' index 16, calls ReInitCarte.
            miAna.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Calcul de potentiels", AddHandlerMENUVALEURCLICK, Shortcut.None))

            miAna.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))
            '------------------------------------
            miAna.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu113"), "CarteVierge", AddHandlerMENUVALEURCLICK, Shortcut.None))
        End Sub

        Private Shared Sub MenuAnalyses_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Separators at 2, 9 and 15 have no case; every other index of SetMenuAnalyses has
            ' one.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.CreeClasseQuartiles()
                Case 1
                    mCC.ChangerDeVariableDAnalyse()


                Case 3
                    mCC.Analyse(MyGraph.TypeDiagramme.Batons)
                Case 4
                    mCC.Analyse(MyGraph.TypeDiagramme.Disques)
                Case 5
                    mCC.Analyse(MyGraph.TypeDiagramme.Secteurs)
                Case 6
                    mCC.Analyse(MyGraph.TypeDiagramme.SecteursAffrontes)
                Case 7
                    mCC.Analyse(MyGraph.TypeDiagramme.NuageDePoints)
                Case 8
                    mCC.Analyse(MyGraph.TypeDiagramme.Symboles)

                Case 10
                    mCC.SemiDePoints()
                Case 11
                    mCC.Etiquettes()
                Case 12
                    ' CreeClasseQuartiles runs after the residual step, the same method index 0
                    ' calls on its own.
                    Call MenuOuvreValeursResidusMMT()
                    mCC.CreeClasseQuartiles()

                Case 13
                    mCC.DistancesZonesPoints()
                Case 14
                    mCC.Potentiels()

                Case 16
                    mCC.ReInitCarte()
            End Select
        End Sub
        'Gestion menu POPUP COUCHES ---------------------------------------------------------------------------------------------------------------------------------

        '=========================================================
        ' CARTE
        '=========================================================

        Public Shared Sub SetMenuCarte(ByVal miCarte As MyMenuItem, ByVal CC As CartesControl)
            Dim AddHandlerCarteCLICK As New EventHandler(AddressOf MenuCartes_Click)
            ' mCC is set before any entry exists; nothing in this method reads it, but the handler
            ' bound here does on every click.
            mCC = CC

            ' Entries 0 to 19 map one to one to MenuCartes_Click cases; the separator is index 20
            ' and the last entry index 21.
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu48"), "CarteVierge", AddHandlerCarteCLICK, Shortcut.None))

            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu49"), "Identifiants", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu50"), "Texte", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu51"), "FondZones", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu52"), "Bordures", AddHandlerCarteCLICK, Shortcut.None))
            ' Literal labels such as this one sit among LANG keys without changing the index rule;
            ' index 5 calls Puces.
            miCarte.MenuItems.Add(New MyMenuItem("Puces", "Numerique", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu53"), "Legende", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu54"), "MiseEnPage", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem("Modifier la taille des objets (texte, puces, bordures ...)", "Distance", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu55"), "SchemaCouleurs", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem("Schemas de symboles", "Symboles", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu56"), "InfoBulles", AddHandlerCarteCLICK, Shortcut.None))

            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu57"), "Texte", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu58"), "", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu59"), "Bitmap", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu60"), "Automatisation", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu61"), "Echelle", AddHandlerCarteCLICK, Shortcut.None))
            ' Index 17 calls GestionFlecheNord, which index 9 of the projection sub-level also
            ' calls.
            miCarte.MenuItems.Add(New MyMenuItem("Bousole", "FlecheNord", AddHandlerCarteCLICK, Shortcut.None))

            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu62"), "LissageCouleurs", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu210"), "Carroyage", AddHandlerCarteCLICK, Shortcut.None))
            miCarte.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Index 21, after the separator, calls Fenetre3D.
            miCarte.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu209"), AddHandlerCarteCLICK, Shortcut.None))
        End Sub

        Private Shared Sub MenuCartes_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    ' Starts a blank map only after confirmation: the message joins Carte.Message5
                    ' and Carte.Message6 with a line break, and Cancel leaves the current map
                    ' untouched.
                    If MsgBox(LANG.GetString("Carte.Message5") & vbCrLf & LANG.GetString("Carte.Message6"), MsgBoxStyle.OkCancel, LANG.GetString("Carte.Message7")) = MsgBoxResult.Ok Then mCC.OuvreCarteVierge()
                Case 1
                    mCC.ChangeVariableIdentifiant()
                Case 2
                    mCC.Titres()
                Case 3
                    mCC.InterieurZones()
                Case 4
                    mCC.Bordures()
                Case 5
                    mCC.Puces()
                Case 6
                    mCC.Legendes()
                Case 7
                    mCC.MiseEnPage()
                Case 8
                    mCC.ChangeRapportObjets()
                Case 9
                    mCC.SchemaCouleurs()
                Case 10
                    mCC.SchemaPuces()
                Case 11
                    mCC.InfosBulles()
                Case 12
                    mCC.AffichageBandeau()
                Case 13
                    mCC.GestionArrierePlan()
                Case 14
                    mCC.GestionImages()
                Case 15
                    mCC.Automatisation()
                Case 16
                    mCC.Echelle()
                Case 17
                    mCC.GestionFlecheNord()
                Case 18
                    mCC.LissageCouleurs()
                Case 19
                    mCC.Carroyage()

                Case 21
                    mCC.Fenetre3D()
            End Select
        End Sub

        '=========================================================
        ' POLYGONES
        '=========================================================
        Public Shared Sub SetMenuCouchesPolygones(ByVal miPolygones As MyMenuItem, ByVal CC As CartesControl)
            ' Index 0 creates a layer via CreerCouchePolygones, 1 to 3 load, save and record the
            ' selected group, 4 is a separator, then 5 opens values and 6 draws.
            Dim AddHandlerPolygoneCLICK As New EventHandler(AddressOf MenuPolygones_Click)
            mCC = CC
            miPolygones.MenuItems.Add(New MyMenuItem("Ajouter une couche de polygones", "Polygone", AddHandlerPolygoneCLICK, Shortcut.None))

            ' Index 1 uses MenuAjouteMSH, shared with the network, point and circle menus.
            miPolygones.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu71"), "", AddHandlerPolygoneCLICK, Shortcut.None))
            ' Index 2 goes to MenuSauverPolygonesMSH.
            miPolygones.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu72"), "", AddHandlerPolygoneCLICK, Shortcut.None))
            miPolygones.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu73"), "", AddHandlerPolygoneCLICK, Shortcut.None))

            miPolygones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            miPolygones.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu74"), "", AddHandlerPolygoneCLICK, Shortcut.None))
            miPolygones.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu75"), "Crayon", AddHandlerPolygoneCLICK, Shortcut.None))
        End Sub

        Private Shared Sub MenuPolygones_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.CreerCouchePolygones()
                Case 1
                    Call MenuAjouteMSH()
                Case 2
                    Call MenuSauverPolygonesMSH()
                Case 3
                    mCC.EnregistrerGroupePolygonesSelectionne()
                Case 5
                    mCC.OuvreValeursPolygonesGroupeSelectionne()
                Case 6
                    mCC.DessinPolygones()
            End Select
        End Sub

        '=========================================================
        ' RESEAUX
        '=========================================================

        Public Shared Sub SetMenuCouchesReseaux(ByVal miReseaux As MyMenuItem, ByVal CC As CartesControl)
            ' Two separators at 4 and 7; the network computations start at index 8.
            Dim AddHandlerReseauCLICK As New EventHandler(AddressOf MenuReseaux_Click)
            mCC = CC
            miReseaux.MenuItems.Add(New MyMenuItem("Ajouter une couche de réseaux", "Reseau", AddHandlerReseauCLICK, Shortcut.None))

            miReseaux.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu76"), "", AddHandlerReseauCLICK, Shortcut.None))
            miReseaux.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu77"), "", AddHandlerReseauCLICK, Shortcut.None))
            miReseaux.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu78"), "", AddHandlerReseauCLICK, Shortcut.None))

            miReseaux.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            miReseaux.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu79"), "", AddHandlerReseauCLICK, Shortcut.None))
            miReseaux.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu80"), "Crayon", AddHandlerReseauCLICK, Shortcut.None))

            miReseaux.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Indexes 8 to 11 call DijkstraReseaux, FordFulkersonReseaux, CreerPointsFromReseau
            ' and CreerNoeudsFictifReseau in that order.
            miReseaux.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu81"), AddHandlerReseauCLICK, Shortcut.None))
            miReseaux.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu82"), AddHandlerReseauCLICK, Shortcut.None))
            miReseaux.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu83"), AddHandlerReseauCLICK, Shortcut.None))
            miReseaux.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu84"), AddHandlerReseauCLICK, Shortcut.None))
            ' Index 12 calls SetAltitudeCoucheActive, the same call as index 17 of the point menu.
            miReseaux.MenuItems.Add(New MyMenuItem("Rechercher les altitudes", "Montagne", AddHandlerReseauCLICK, Shortcut.None))
        End Sub

        Private Shared Sub MenuReseaux_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.CreerCoucheReseaux()
                Case 1
                    Call MenuAjouteMSH()
                Case 2
                    Call MenuSauverReseauxMSH()
                Case 3
                    mCC.EnregistrerGroupeReseauxSelectionne()
                Case 5
                    mCC.OuvreValeursReseauxGroupeSelectionne()
                Case 6
                    mCC.DessinDeReseaux()
                Case 8
                    mCC.DijkstraReseaux()
                Case 9
                    mCC.FordFulkersonReseaux()
                Case 10
                    mCC.CreerPointsFromReseau()
                Case 11
                    mCC.CreerNoeudsFictifReseau()
                Case 12
                    mCC.SetAltitudeCoucheActive()
            End Select
        End Sub


        '=========================================================
        ' VILLES
        '=========================================================

        Public Shared Sub SetMenuCouchesVilles(ByVal miVilles As MyMenuItem, ByVal CC As CartesControl)
            ' Nineteen entries with separators at 4, 8 and 11; the case list in MenuVilles_Click
            ' skips exactly those three.
            Dim AddHandlerVilleCLICK As New EventHandler(AddressOf MenuVilles_Click)
            mCC = CC

            miVilles.MenuItems.Add(New MyMenuItem("Ajouter une couche de points", "Points", AddHandlerVilleCLICK, Shortcut.None))

            miVilles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu85"), "", AddHandlerVilleCLICK, Shortcut.None))
            miVilles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu86"), "", AddHandlerVilleCLICK, Shortcut.None))
            miVilles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu87"), "", AddHandlerVilleCLICK, Shortcut.None))

            miVilles.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Indexes 5 and 6 both call MenuAjouterVillesMMT; the automatic Long/Lat import at 5
            ' passes True, index 6 passes False.
            miVilles.MenuItems.Add(New MyMenuItem("Import automatique d'un fichier de position de points (Long / Lat)", "NuagePoints", AddHandlerVilleCLICK, Shortcut.None))
            miVilles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu88"), "NuagePoints", AddHandlerVilleCLICK, Shortcut.None))
            ' Index 7 uses Carte.Menu199 and calls GeocodeVilles, as the same key does at index 3
            ' of the coordinates menu.
            miVilles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu199"), "", AddHandlerVilleCLICK, Shortcut.None))

            miVilles.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            miVilles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu89"), "", AddHandlerVilleCLICK, Shortcut.None))
            miVilles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu90"), "Crayon", AddHandlerVilleCLICK, Shortcut.None))

            miVilles.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Index 12 calls CreerReseauxFromPoints; 13 to 15 call CalculerBarycentre,
            ' CompterPoints and ExportPointsToCercles.
            miVilles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu91"), "Reseau", AddHandlerVilleCLICK, Shortcut.None))
            miVilles.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu92"), AddHandlerVilleCLICK, Shortcut.None))
            miVilles.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu201"), AddHandlerVilleCLICK, Shortcut.None))
            miVilles.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu225"), AddHandlerVilleCLICK, Shortcut.None))

            ' Indexes 16 to 18 repeat the address search and address distance of the tools menu
            ' and the altitude action of the network menu.
            miVilles.MenuItems.Add(New MyMenuItem("Rechercher des adresses", "Lunettes", AddHandlerVilleCLICK, Shortcut.None))
            miVilles.MenuItems.Add(New MyMenuItem("Rechercher les altitudes", "Montagne", AddHandlerVilleCLICK, Shortcut.None))
            miVilles.MenuItems.Add(New MyMenuItem("Rechercher des distances entre adresses", "Distance", AddHandlerVilleCLICK, Shortcut.None))

        End Sub

        Private Shared Sub MenuVilles_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Index 1 calls MenuAjouteMSH without Call; both forms run the same method.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.CreerCouchePoints()
                Case 1
                    MenuAjouteMSH()
                Case 2
                    Call MenuSauverVillesMSH()
                Case 3
                    mCC.EnregistrerGroupePointsSelectionne()
                Case 5
                    Call MenuAjouterVillesMMT(True)
                Case 6
                    Call MenuAjouterVillesMMT(False)
                Case 7
                    mCC.GeocodeVilles()
                Case 9
                    mCC.OuvreValeursPointsGroupeSelectionne()
                Case 10
                    mCC.DessinGestionVilles()

                Case 12
                    mCC.CreerReseauxFromPoints()
                Case 13
                    mCC.CalculerBarycentre()
                Case 14
                    mCC.CompterPoints()
                Case 15
                    mCC.ExportPointsToCercles()

                Case 16
                    mCC.RechercherAdresses()
                Case 17
                    mCC.SetAltitudeCoucheActive()
                Case 18
                    mCC.RechercherDistanceAdresses()

            End Select
        End Sub

        '=========================================================
        ' FLUX
        '=========================================================

        Public Shared Sub SetMenuCouchesFlux(ByVal miFlux As MyMenuItem, ByVal CC As CartesControl)
            ' No separators: four entries map straight to cases 0 to 3, and this level has no
            ' file-load entry.
            Dim AddHandlerFluxCLICK As New EventHandler(AddressOf MenuFlux_Click)
            mCC = CC

            miFlux.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu93"), "Flux", AddHandlerFluxCLICK, Shortcut.None))
            miFlux.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu94"), "", AddHandlerFluxCLICK, Shortcut.None))
            miFlux.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu95"), "", AddHandlerFluxCLICK, Shortcut.None))
            miFlux.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu96"), "Crayon", AddHandlerFluxCLICK, Shortcut.None))
        End Sub

        Private Shared Sub MenuFlux_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.AjouterFlux()
                Case 1
                    mCC.EnregistrerGroupeFluxSelectionne()
                Case 2
                    mCC.OuvreValeursFluxGroupeSelectionne()
                Case 3
                    mCC.DessinFlux()
            End Select
        End Sub

        '=========================================================
        ' COUCHE CERCLES
        '=========================================================
        Public Shared Sub SetMenuCouchesCercles(ByVal miCercles As MyMenuItem, ByVal CC As CartesControl)
            ' This level has no create-layer entry, so load, save and record sit one index lower
            ' than in the polygon and network menus: 0, 1, 2 instead of 1, 2, 3.
            Dim AddHandlerCerclesCLICK As New EventHandler(AddressOf MenuCercles_Click)
            mCC = CC
            miCercles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu218"), "", AddHandlerCerclesCLICK, Shortcut.None))
            miCercles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu219"), "", AddHandlerCerclesCLICK, Shortcut.None))
            miCercles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu220"), "", AddHandlerCerclesCLICK, Shortcut.None))

            miCercles.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            miCercles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu221"), "", AddHandlerCerclesCLICK, Shortcut.None))
            miCercles.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu222"), "Crayon", AddHandlerCerclesCLICK, Shortcut.None))

            ' Index 6 (Carte.Menu227) calls RayonCercles and index 7 (Carte.Menu226) calls
            ' ExportCerclesToPoints.
            miCercles.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu227"), AddHandlerCerclesCLICK, Shortcut.None))
            miCercles.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu226"), AddHandlerCerclesCLICK, Shortcut.None))
        End Sub

        Private Shared Sub MenuCercles_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    Call MenuAjouteMSH()
                Case 1
                    Call MenuSauverCerclesMSH()
                Case 2
                    mCC.EnregistrerGroupeCerclesSelectionne()
                Case 4
                    mCC.OuvreValeursCerclesGroupeSelectionne()
                Case 5
                    mCC.DessinCercles()
                Case 6
                    mCC.RayonCercles()
                Case 7
                    mCC.ExportCerclesToPoints()
            End Select
        End Sub


        '=========================================================
        ' OBJETS
        '=========================================================
        Public Shared Sub SetMenuCouchesObjets(ByVal miObjets As MyMenuItem, ByVal CC As CartesControl)
            ' Index 2 is a separator, so DessinObjets is case 3.
            Dim AddHandlerObjetsCLICK As New EventHandler(AddressOf MenuObjets_Click)
            mCC = CC
            ' Objects load and save through the MMT helpers with Filtre2, not through the MSH
            ' helpers the other layer types use.
            miObjets.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu97"), "", AddHandlerObjetsCLICK, Shortcut.None))
            miObjets.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu98"), "", AddHandlerObjetsCLICK, Shortcut.None))

            miObjets.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            miObjets.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu99"), "", AddHandlerObjetsCLICK, Shortcut.None))
        End Sub

        Private Shared Sub MenuObjets_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    Call MenuAjouterObjetsMMT()
                Case 1
                    Call MenuSauverObjetsMMT()
                Case 3
                    mCC.DessinObjets()
            End Select
        End Sub

        '=========================================================
        ' RASTER
        '=========================================================
        Public Shared Sub SetMenuCouchesRasters(ByVal miRasters As MyMenuItem, ByVal CC As CartesControl)
            ' Indexes 2 to 9 each call mCC.OpenStreetMap with one TileTypeEnum value, in the Add
            ' order below.
            Dim AddHandlerRastersCLICK As New EventHandler(AddressOf MenuRasters_Click)
            mCC = CC
            miRasters.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu100"), AddHandlerRastersCLICK, Shortcut.None))

            miRasters.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu101"), "Bitmap", AddHandlerRastersCLICK, Shortcut.None))
            miRasters.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Open Street Map ...", AddHandlerRastersCLICK, Shortcut.None))
            miRasters.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Map Quest Routes ...", AddHandlerRastersCLICK, Shortcut.None))
            miRasters.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Map Quest Satellite ...", AddHandlerRastersCLICK, Shortcut.None))
            miRasters.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Virtual Earth Roads ...", AddHandlerRastersCLICK, Shortcut.None))
            ' Label and enum are worded differently: this entry maps to VirtualEarthAerial and the
            ' Yahoo Roads entry to YahooMaps.
            miRasters.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Virtual Earth Satellite ...", AddHandlerRastersCLICK, Shortcut.None))
            miRasters.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Virtual Earth Hybride ...", AddHandlerRastersCLICK, Shortcut.None))
            miRasters.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Yahoo Satellite ...", AddHandlerRastersCLICK, Shortcut.None))
            miRasters.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Yahoo Roads ...", AddHandlerRastersCLICK, Shortcut.None))
        End Sub

        Private Shared Sub MenuRasters_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Index 0 calls GestionRasters, 1 GeoReferencerImage, and 2 to 9 pick the tile source.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    Call mCC.GestionRasters()
                Case 1
                    mCC.GeoReferencerImage()
                Case 2
                    Call mCC.OpenStreetMap(MyOpenStreetMap.TileTypeEnum.OpenStreetMap)
                Case 3
                    Call mCC.OpenStreetMap(MyOpenStreetMap.TileTypeEnum.MapQuestRoads)
                Case 4
                    Call mCC.OpenStreetMap(MyOpenStreetMap.TileTypeEnum.MapQuestSatellite)
                Case 5
                    Call mCC.OpenStreetMap(MyOpenStreetMap.TileTypeEnum.VirtualEarthRoads)
                Case 6
                    Call mCC.OpenStreetMap(MyOpenStreetMap.TileTypeEnum.VirtualEarthAerial)
                Case 7
                    Call mCC.OpenStreetMap(MyOpenStreetMap.TileTypeEnum.VirtualEarthHybrid)
                Case 8
                    Call mCC.OpenStreetMap(MyOpenStreetMap.TileTypeEnum.YahooSatellite)
                Case 9
                    Call mCC.OpenStreetMap(MyOpenStreetMap.TileTypeEnum.YahooMaps)

            End Select
        End Sub

        '=========================================================
        ' COUCHE DE ZONE DE CHALANDISE (ISOCHRONES)
        '=========================================================
        '=========================================================
        ' COUCHE DE ZONE RAPPORTS
        '=========================================================
        Public Shared Sub SetMenuCouches(ByVal miCouches As MyMenuItem, ByVal CC As CartesControl)
            ' Six handlers: one for the top level and five for single sub-levels (graphs, inserts,
            ' catchment zones, reports, tables); the other sub-levels receive their handlers from
            ' the SetMenuCouches* calls below.
            Dim AddHandlerCouchesCLICK As New EventHandler(AddressOf MenuCouches_Click)

            Dim AddHandlerGraphiquesCLICK As New EventHandler(AddressOf MenuGraphiques_Click)
            Dim AddHandlerEncartsCLICK As New EventHandler(AddressOf MenuEncarts_Click)
            Dim AddHandlerIsochroneCLICK As New EventHandler(AddressOf MenuIsochrone_Click)
            Dim AddHandlerRapportCLICK As New EventHandler(AddressOf MenuRapport_Click)
            Dim AddHandlerTableCLICK As New EventHandler(AddressOf MenuTableaux_Click)
            mCC = CC
            ' The top-level order is the contract for the hard-coded MenuItems(n) below: 0
            ' polygons, 1 networks, 2 points, 3 flux, 4 circles, 5 objects, 6 rasters, 7 no
            ' children, 8 reports, 9 symbols, 10 tables, 11 graphs, 12 inserts, 13 catchment
            ' zones, 14 traces.
            miCouches.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu63"), "Polygone", AddHandlerCouchesCLICK, Shortcut.None))


            miCouches.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu64"), "Reseau", AddHandlerCouchesCLICK, Shortcut.None))
            miCouches.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu65"), "Points", AddHandlerCouchesCLICK, Shortcut.None))
            miCouches.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu66"), "Flux", AddHandlerCouchesCLICK, Shortcut.None))
            miCouches.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu223"), "Disques", AddHandlerCouchesCLICK, Shortcut.None))

            miCouches.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu67"), "", AddHandlerCouchesCLICK, Shortcut.None))

            miCouches.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu68"), "Bitmap", AddHandlerCouchesCLICK, Shortcut.None))
            miCouches.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu69"), AddHandlerCouchesCLICK, Shortcut.None))
            miCouches.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu70"), "", AddHandlerCouchesCLICK, Shortcut.None))
            miCouches.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu211"), "Symboles", AddHandlerCouchesCLICK, Shortcut.None))

            miCouches.MenuItems.Add(New MyMenuItem("Tableaux", "TableAttributs", AddHandlerCouchesCLICK, Shortcut.None))
            miCouches.MenuItems.Add(New MyMenuItem("Graphiques", "Histogramme", AddHandlerCouchesCLICK, Shortcut.None))
            miCouches.MenuItems.Add(New MyMenuItem("Encarts", "Loupe", AddHandlerCouchesCLICK, Shortcut.None))
            miCouches.MenuItems.Add(New MyMenuItem("Zones de chalandise", "Isochrone", AddHandlerCouchesCLICK, Shortcut.None))
            miCouches.MenuItems.Add(New MyMenuItem("Gestion des traces", "Reseau", AddHandlerCouchesCLICK, Shortcut.None))

            'Gestion sous-menus
            SetMenuCouchesPolygones(CType(miCouches.MenuItems(0), MyMenuItem), mCC)
            ' Each sub-builder gets mCC and sets mCC to the value it already holds; they run after
            ' all fifteen top entries exist because they index into miCouches.MenuItems.
            SetMenuCouchesReseaux(CType(miCouches.MenuItems(1), MyMenuItem), mCC)
            SetMenuCouchesVilles(CType(miCouches.MenuItems(2), MyMenuItem), mCC)
            SetMenuCouchesFlux(CType(miCouches.MenuItems(3), MyMenuItem), mCC)
            SetMenuCouchesCercles(CType(miCouches.MenuItems(4), MyMenuItem), mCC)
            SetMenuCouchesObjets(CType(miCouches.MenuItems(5), MyMenuItem), mCC)
            SetMenuCouchesRasters(CType(miCouches.MenuItems(6), MyMenuItem), mCC)
            ' Index 9 is built by SetMenuSymboles; index 7 gets no children and index 8 gets its
            ' single report entry below.
            SetMenuSymboles(CType(miCouches.MenuItems(9), MyMenuItem), mCC)

            ' Index 8 gets one report entry bound to MenuRapport_Click.
            miCouches.MenuItems(8).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu102"), "", AddHandlerRapportCLICK, Shortcut.None))
            ' Index 10 gets the three table entries of MenuTableaux_Click, in case order 0, 1, 2.
            miCouches.MenuItems(10).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu233"), "TableAttributs", AddHandlerTableCLICK, Shortcut.None))
            miCouches.MenuItems(10).MenuItems.Add(New MyMenuItem("Créer un tableau (couche active)", "Sigma", AddHandlerTableCLICK, Shortcut.None))
            miCouches.MenuItems(10).MenuItems.Add(New MyMenuItem("Importer une table", "TableAttributs", AddHandlerTableCLICK, Shortcut.None))

            ' Indexes 11, 12 and 13 each get one entry whose handler acts only on case 0.
            miCouches.MenuItems(11).MenuItems.Add(New MyMenuItem("Gestion des Graphiques", "Barres3D", AddHandlerGraphiquesCLICK, Shortcut.None))

            miCouches.MenuItems(12).MenuItems.Add(New MyMenuItem("Gestion des encarts", "Loupe", AddHandlerEncartsCLICK, Shortcut.None))

            miCouches.MenuItems(13).MenuItems.Add(New MyMenuItem("Gestion des zones de chalandise", "Isochrone", AddHandlerIsochroneCLICK, Shortcut.None))

            ' Index 14 is built last through SetMenuCouchesTrace, which nests two more levels
            ' beneath it.
            SetMenuCouchesTrace(CType(miCouches.MenuItems(14), MyMenuItem), mCC)

        End Sub

        '=========================================================
        ' COUCHE DE TRACES
        '=========================================================
        Public Shared Sub SetMenuCouchesTrace(ByVal miTrace As MyMenuItem, ByVal CC As CartesControl)
            ' Index 3 is a separator, so the active-trace sub-level is index 4, the value passed
            ' to SetMenuCouchesTraceActive.
            Dim AddHandlerTraceCLICK As New EventHandler(AddressOf MenuCoucheTraces_Click)

            mCC = CC

            miTrace.MenuItems.Add(New MyMenuItem("Gestion des traces", "Reseau", AddHandlerTraceCLICK, Shortcut.None))
            miTrace.MenuItems.Add(New MyMenuItem("Activation", "ValiderVert", AddHandlerTraceCLICK, Shortcut.None))
            miTrace.MenuItems.Add(New MyMenuItem("Créer une trace", "ReseauAdd", AddHandlerTraceCLICK, Shortcut.None))

            miTrace.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            miTrace.MenuItems.Add(New MyMenuItem("Trace active", "Reseau", AddHandlerTraceCLICK, Shortcut.None))
            ' Must follow the Add of index 4; called earlier, MenuItems(4) does not yet exist and
            ' the indexer throws ArgumentOutOfRangeException.
            SetMenuCouchesTraceActive(CType(miTrace.MenuItems(4), MyMenuItem), mCC)
        End Sub
        Public Shared Sub SetMenuCouchesTraceActive(ByVal miTrace As MyMenuItem, ByVal CC As CartesControl)
            ' Eight entries 0 to 7 with no separator; 0 to 6 map to MenuCoucheTraceActive_Click,
            ' and 7 hosts the table sub-level.
            Dim AddHandlerTraceCLICK As New EventHandler(AddressOf MenuCoucheTraceActive_Click)
            mCC = CC
            miTrace.MenuItems.Add(New MyMenuItem("Enregistrer la trace", "Reseau", AddHandlerTraceCLICK, Shortcut.None))
            miTrace.MenuItems.Add(New MyMenuItem("Propriétés", "Reseau", AddHandlerTraceCLICK, Shortcut.None))
            miTrace.MenuItems.Add(New MyMenuItem("Profil", "Courbe", AddHandlerTraceCLICK, Shortcut.None))
            miTrace.MenuItems.Add(New MyMenuItem("Attributs", "DatabaseConnect", AddHandlerTraceCLICK, Shortcut.None))
            miTrace.MenuItems.Add(New MyMenuItem("Annotations", "Texte", AddHandlerTraceCLICK, Shortcut.None))
            miTrace.MenuItems.Add(New MyMenuItem("Supprimer", "Supprimer", AddHandlerTraceCLICK, Shortcut.None))
            miTrace.MenuItems.Add(New MyMenuItem("Zoomer", "Loupe", AddHandlerTraceCLICK, Shortcut.None))
            miTrace.MenuItems.Add(New MyMenuItem("Tableaux ...", "TableAttributs", AddHandlerTraceCLICK, Shortcut.None))
            ' Index 7 is the last entry, so the table sub-level can only be built after all eight
            ' Adds.
            SetMenuTableauTrace(CType(miTrace.MenuItems(7), MyMenuItem), mCC)
        End Sub
        Public Shared Sub SetMenuTableauTrace(ByVal miTab As MyMenuItem, ByVal CC As CartesControl)
            ' Three entries, cases 0 to 2 of MenuTableauxTrace_Click; index 1 builds a table from
            ' the active trace graph rather than from the active layer.
            Dim AddHandlerTraceCLICK As New EventHandler(AddressOf MenuTableauxTrace_Click)
            mCC = CC
            miTab.MenuItems.Add(New MyMenuItem("Gestion des tableaux", "TableAttributs", AddHandlerTraceCLICK, Shortcut.None))
            miTab.MenuItems.Add(New MyMenuItem("Tableau des intervalles (graphique actif)", "Sigma", AddHandlerTraceCLICK, Shortcut.None))

            miTab.MenuItems.Add(New MyMenuItem("Importer une table", "TableAttributs", AddHandlerTraceCLICK, Shortcut.None))
        End Sub

        '=========================================================
        '=========================================================
        ' COUCHE DE SYMBOLES
        '=========================================================

        Public Shared Sub SetMenuSymboles(ByVal miSym As MyMenuItem, ByVal CC As CartesControl)
            ' Two entries mapped to GestionSymbol and GestionBibliothequeSymbol.
            Dim AddHandlerMENUSymbolClick As New EventHandler(AddressOf MenuSymbol_Click)
            mCC = CC
            miSym.MenuItems.Add(New MyMenuItem("Dessiner des symboles", "Symboles", AddHandlerMENUSymbolClick, Shortcut.None))
            miSym.MenuItems.Add(New MyMenuItem("Bibliothèque de symboles", "Librairies", AddHandlerMENUSymbolClick, Shortcut.None))

        End Sub
        'Item de menu Traces
        Private Shared Sub MenuTableauxTrace_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    Call mCC.DessinTableaux()
                Case 1
                    Call mCC.CreerTableauFromTraceGraph()
                Case 2
                    Call mCC.CreerTableauFromTable()

            End Select
        End Sub
        Private Shared Sub MenuCoucheTraceActive_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Cases 0 to 6 match the first seven entries of SetMenuCouchesTraceActive; index 4
            ' (Annotations) calls MarkTraces.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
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
        Private Shared Sub MenuCoucheTraces_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Index 0 shares DessinTraces with index 14 of the layer menu and index 2 of the GPS
            ' sub-level.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    Call mCC.DessinTraces()
                Case 1
                    mCC.ActivationTraces()
                Case 2
                    mCC.CreerTrace()
            End Select
        End Sub
        '---
        Private Shared Sub MenuCouches_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Bound to every top-level layer entry but acts only on index 6 (DessinIcones) and
            ' index 14 (DessinTraces); other indexes end without action.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 6
                    mCC.DessinIcones()
                Case 14
                    mCC.DessinTraces()
            End Select
        End Sub

        Private Shared Sub MenuGraphiques_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' The graph, insert, catchment-zone and report handlers each serve a one-entry
            ' sub-level, so case 0 is the only index they can receive.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.DessinGraphiques()
            End Select
        End Sub
        Private Shared Sub MenuEncarts_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.DessinEncarts()
            End Select
        End Sub
        Private Shared Sub MenuIsochrone_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.ZoneChalandise()
            End Select
        End Sub

        Private Shared Sub MenuRapport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.DessinGestionRapport()
            End Select
        End Sub

        Private Shared Sub MenuSymbol_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    Call mCC.GestionSymbol()
                Case 1
                    Call mCC.GestionBibliothequeSymbol()
            End Select
        End Sub

        Public Shared Sub MenuAjouterObjetsMMT()
            ' Requires a non-empty name and OK, then the path overload's File.Exists filter.
            Dim brOpen As OpenFile = New OpenFile
            Dim res As Windows.Forms.DialogResult
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brOpen.Filter = LANG.GetString("Filtre2")
            res = brOpen.ShowDialog
            If brOpen.FileName <> "" And res = Windows.Forms.DialogResult.OK Then
                MenuAjouterObjetsMMT(brOpen.FileName)
            End If
        End Sub


        Public Shared Sub MenuAjouterObjetsMMT(ByVal Path As String)
            If IO.File.Exists(Path) Then
                ' Forwards the path and True to AjouterObjetsMMT; code that already has a path can
                ' call this overload without the dialog.
                mCC.AjouterObjetsMMT(Path, True)
            End If
        End Sub

        Public Shared Sub MenuSauverObjetsMMT()
            ' No IsValideNameCouche here, unlike the MSH save helpers; the name goes straight to
            ' SauverObjets.
            Dim brSave As SaveFile = New SaveFile
            Dim res As Windows.Forms.DialogResult
            brSave.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brSave.Filter = LANG.GetString("Filtre2")
            res = brSave.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                mCC.SauverObjets(brSave.FileName)
            End If
        End Sub

        Public Shared Sub MenuSauverReseauxMSH()
            Dim brSave As SaveFile = New SaveFile
            Dim res As Windows.Forms.DialogResult
            brSave.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            ' A literal filter whose label asks for a file prefix and whose * pattern lists every
            ' file; the name entered goes to SauverReseauxMSH as typed.
            brSave.Filter = "Prefixe des fichiers|*"
            brSave.IsValideNameCouche = True
            res = brSave.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                mCC.SauverReseauxMSH(brSave.FileName)
            End If
        End Sub

        Public Shared Sub MenuSauverPolygonesMSH()
            ' Same dialog setup as MenuSaveMSH and the circle and point save helpers: Filtre1 with
            ' IsValideNameCouche; reached from index 2 of the polygon menu.
            Dim brSave As SaveFile = New SaveFile
            Dim res As Windows.Forms.DialogResult
            brSave.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brSave.Filter = LANG.GetString("Filtre1")
            brSave.IsValideNameCouche = True
            res = brSave.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                mCC.SauverPolygonesMSH(brSave.FileName)
            End If
        End Sub

        Public Shared Sub MenuSauverCerclesMSH()
            ' Reached from index 1 of the circle menu; the only check is the dialog result.
            Dim brSave As SaveFile = New SaveFile
            Dim res As Windows.Forms.DialogResult
            brSave.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brSave.Filter = LANG.GetString("Filtre1")
            brSave.IsValideNameCouche = True
            res = brSave.ShowDialog

            If res = Windows.Forms.DialogResult.OK Then
                mCC.SauverCerclesMSH(brSave.FileName)
            End If
        End Sub


        ''' <summary>
        ''' Direct is only forwarded; its meaning is decided by OuvrePositionsVillesSELRAZO.
        ''' </summary>
        Public Shared Sub MenuAjouterVillesMMT(ByVal Direct As Boolean)
            ' Shared by entries 5 and 6 of the point menu, which differ only in the Direct value
            ' they pass.
            Dim brOpen As OpenFile = New OpenFile
            Dim res As Windows.Forms.DialogResult
            brOpen.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brOpen.Filter = LANG.GetString("Filtre2")
            res = brOpen.ShowDialog
            If brOpen.FileName <> "" And res = Windows.Forms.DialogResult.OK Then
                MenuAjouterVillesMMT(brOpen.FileName, Direct)
            End If
        End Sub

        Public Shared Sub MenuAjouterVillesMMT(ByVal Path As String, ByVal Direct As Boolean)
            If IO.File.Exists(Path) Then
                ' The path, True and the caller's Direct flag go to OuvrePositionsVillesSELRAZO
                ' after the File.Exists filter.
                mCC.OuvrePositionsVillesSELRAZO(Path, True, Direct)
            End If
        End Sub

        Public Shared Sub MenuSauverVillesMSH()
            ' Reached from index 2 of the point menu; same Filtre1 and IsValideNameCouche setup as
            ' the polygon and circle save helpers.
            Dim brSave As SaveFile = New SaveFile
            Dim res As Windows.Forms.DialogResult
            brSave.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            brSave.Filter = LANG.GetString("Filtre1")
            brSave.IsValideNameCouche = True
            res = brSave.ShowDialog
            If res = Windows.Forms.DialogResult.OK Then
                mCC.SauverVillesMSH(brSave.FileName)
            End If
        End Sub

        'Gestion menu POPUP OUTILS ---------------------------------------------------------------------------------------------------------------------------------

        'Menu Outils
        Public Shared Sub SetMenuOutils(ByVal miOutils As MyMenuItem, ByVal CC As CartesControl)
            ' Ten handlers for one popup with nested levels: all top-level entries go to
            ' MenuOutil_Click, and each sub-level has its own handler, so every Select Case only
            ' sees indexes from one level.
            Dim AddHandlerMENUSelectionCLICK As New EventHandler(AddressOf MenuSelection_Click)
            Dim AddHandlerMENUMODECLICK As New EventHandler(AddressOf MenuOutil_Click)
            Dim AddHandlerMENUModesCLICK As New EventHandler(AddressOf MenuModes_Click)
            Dim AddHandlerMENURechercheCLICK As New EventHandler(AddressOf MenuRecherches_Click)
            Dim AddHandlerMENUAFFICHECLICK As New EventHandler(AddressOf MenuAffiche_Click)
            Dim AddHandlerMENUCONFIGCLICK As New EventHandler(AddressOf MenuConfig_Click)
            Dim AddHandlerMENUTOOLINTERSECTIONCLICK As New EventHandler(AddressOf MenuIntersection_Click)
            Dim AddHandlerMENUTOOLTYPESELECTIONCLICK As New EventHandler(AddressOf MenuTypeSelection_Click)
            Dim AddHandlerMENUTOOLBARCLICK As New EventHandler(AddressOf MenuBarresOutils_Click)
            Dim AddHandlerMENUTOOLBARAFFICHECLICK As New EventHandler(AddressOf MenuAffichageBarresOutils_Click)
            'Déclaration variables de gestion -------------------------------------------------------------------
            mCC = CC
            '----------------------------------------------------------------------------------------------------

            miOutils.MenuItems.Add(New MyMenuItem("Modes", "FlecheNormale", AddHandlerMENUMODECLICK, Shortcut.None))
            ' Modes sub-level: seven entries, 0 to 6, matching MenuModes_Click from normal mode to
            ' moving map bullets.
            miOutils.MenuItems(0).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu161"), "FlecheNormale", AddHandlerMENUModesCLICK, Shortcut.None))
            miOutils.MenuItems(0).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu154"), "Main", AddHandlerMENUModesCLICK, Shortcut.None))
            miOutils.MenuItems(0).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu162"), "Loupe", AddHandlerMENUModesCLICK, Shortcut.None))
            miOutils.MenuItems(0).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu152"), "LoupePlus", AddHandlerMENUModesCLICK, Shortcut.None))
            miOutils.MenuItems(0).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu153"), "LoupeMoins", AddHandlerMENUModesCLICK, Shortcut.None))
            miOutils.MenuItems(0).MenuItems.Add(New MyMenuItem("Calcul de distances", "Distance", AddHandlerMENUModesCLICK, Shortcut.None))
            miOutils.MenuItems(0).MenuItems.Add(New MyMenuItem("Déplacement du cadre de la carte", "Main", AddHandlerMENUModesCLICK, Shortcut.None))

            ' Sélections is index 1; its children 0 and 1 are parents of their own sub-levels,
            ' which is why MenuTypeSelection_Click has only cases 2 and 3.
            miOutils.MenuItems.Add(New MyMenuItem("Sélections", "CarteSelection", AddHandlerMENUMODECLICK, Shortcut.None))
            miOutils.MenuItems(1).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu155"), AddHandlerMENUTOOLTYPESELECTIONCLICK, Shortcut.None))
            ' The three entries under child 0 go to MenuSelection_Click: 0 and 1 set the shared
            ' Fonctions.ModeSelection, and 2 calls PassageModeSelection.
            miOutils.MenuItems(1).MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu214"), AddHandlerMENUSelectionCLICK, Shortcut.None))
            miOutils.MenuItems(1).MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu215"), AddHandlerMENUSelectionCLICK, Shortcut.None))
            miOutils.MenuItems(1).MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu216"), AddHandlerMENUSelectionCLICK, Shortcut.None))
            miOutils.MenuItems(1).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu160"), AddHandlerMENUTOOLTYPESELECTIONCLICK, Shortcut.None))

            ' Child 1's three entries select centroid, inclusion or intersection mode, in that
            ' index order.
            miOutils.MenuItems(1).MenuItems(1).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu175"), AddHandlerMENUTOOLINTERSECTIONCLICK, Shortcut.None))
            miOutils.MenuItems(1).MenuItems(1).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu176"), AddHandlerMENUTOOLINTERSECTIONCLICK, Shortcut.None))
            miOutils.MenuItems(1).MenuItems(1).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu177"), AddHandlerMENUTOOLINTERSECTIONCLICK, Shortcut.None))

            miOutils.MenuItems(1).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu158"), "CarteSelectionRectangle", AddHandlerMENUTOOLTYPESELECTIONCLICK, Shortcut.None))
            miOutils.MenuItems(1).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu159"), "CarteSelectionCercle", AddHandlerMENUTOOLTYPESELECTIONCLICK, Shortcut.None))

            miOutils.MenuItems.Add(New MyMenuItem("Barres d'outils", "Filtre", AddHandlerMENUMODECLICK, Shortcut.None))
            ' Affichage gets Nothing as its handler; it only hosts the toolbar list filled by the
            ' loop below.
            miOutils.MenuItems(2).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Affichage", Nothing, Shortcut.None))
            miOutils.MenuItems(2).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Propriétés", AddHandlerMENUTOOLBARCLICK, Shortcut.None))

            ' Reads mCC, so mCC must already be set, as it is above. The list is read once here,
            ' so toolbars added to mSymbolesButtonBandXml later get no entry until the menu is
            ' rebuilt; an empty list leaves Affichage without children.
            For i As Integer = 0 To mCC.mSymbolesButtonBandXml.Count - 1
                Dim mybuton As MySymboleButtonBand = mCC.mSymbolesButtonBandXml.Item(i)
                ' Skipping Updown bars breaks the link between menu and list positions: with bars
                ' A, Updown, B the entries are A at 0 and B at 1, while list item 1 is the Updown
                ' bar. That is why MenuAffichageBarresOutils_Click passes the Text and not the
                ' Index.
                If Not (mybuton.mType = MySymboleButtonBand.TypeBarres.Updown) Then
                    miOutils.MenuItems(2).MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, mybuton.Text, AddHandlerMENUTOOLBARAFFICHECLICK, Shortcut.None))
                End If
            Next


            ' Index 3; the three searches map to mCC.mDC.Rechercher, RechercherAdresses and
            ' RechercherDistanceAdresses.
            miOutils.MenuItems.Add(New MyMenuItem("Recherches", "Lunettes", AddHandlerMENUMODECLICK, Shortcut.None))
            miOutils.MenuItems(3).MenuItems.Add(New MyMenuItem("Rechercher dans les données", "Lunettes", AddHandlerMENURechercheCLICK, Shortcut.None))
            miOutils.MenuItems(3).MenuItems.Add(New MyMenuItem("Rechercher des adresses", "Lunettes", AddHandlerMENURechercheCLICK, Shortcut.None))
            miOutils.MenuItems(3).MenuItems.Add(New MyMenuItem("Rechercher des distances entre adresses", "Distance", AddHandlerMENURechercheCLICK, Shortcut.None))

            ' Index 4; the F11 and F12 shortcuts sit on its entries 3 and 4.
            miOutils.MenuItems.Add(New MyMenuItem("Afficher / Masquer", "Lunettes", AddHandlerMENUMODECLICK, Shortcut.None))
            miOutils.MenuItems(4).MenuItems.Add(New MyMenuItem("Zoom", "Loupe", AddHandlerMENUAFFICHECLICK, Shortcut.None))
            miOutils.MenuItems(4).MenuItems.Add(New MyMenuItem("Table d'attributs", "TableAttributs", AddHandlerMENUAFFICHECLICK, Shortcut.None))
            miOutils.MenuItems(4).MenuItems.Add(New MyMenuItem("Calques", "Calques", AddHandlerMENUAFFICHECLICK, Shortcut.None))
            miOutils.MenuItems(4).MenuItems.Add(New MyMenuItem("Info Bulles", "Texte", AddHandlerMENUAFFICHECLICK, Shortcut.F11))
            miOutils.MenuItems(4).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu165"), "", AddHandlerMENUAFFICHECLICK, Shortcut.F12))

            ' Index 5; entry 0 opens a Library dialog directly and entry 3 calls
            ' ClasseCONFIG.Open, neither through mCC.
            miOutils.MenuItems.Add(New MyMenuItem("Configuration", "", AddHandlerMENUMODECLICK, Shortcut.None))
            miOutils.MenuItems(5).MenuItems.Add(New MyMenuItem("Gestion des librairies", "Librairies", AddHandlerMENUCONFIGCLICK, Shortcut.None))
            miOutils.MenuItems(5).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu173"), AddHandlerMENUCONFIGCLICK, Shortcut.None))
            miOutils.MenuItems(5).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu174"), AddHandlerMENUCONFIGCLICK, Shortcut.None))
            miOutils.MenuItems(5).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Chargement de configuration XML", AddHandlerMENUCONFIGCLICK, Shortcut.None))

            miOutils.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' After separator 6: index 7 with Ctrl+C, 8 Annuler with Ctrl+Z, 9 Refaire with
            ' Ctrl+Y, 10 and 11 in checked style, separator 12, then 13 and 14, all handled by
            ' MenuOutil_Click.
            miOutils.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu166"), "", AddHandlerMENUMODECLICK, Shortcut.CtrlC))

            miOutils.MenuItems.Add(New MyMenuItem("Annuler", "Undo", AddHandlerMENUMODECLICK, Shortcut.CtrlZ))
            miOutils.MenuItems.Add(New MyMenuItem("Refaire", "Redo", AddHandlerMENUMODECLICK, Shortcut.CtrlY))

            miOutils.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Checked, LANG.GetString("Carte.Menu169"), AddHandlerMENUMODECLICK, Shortcut.None))
            miOutils.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Checked, LANG.GetString("Carte.Menu170"), AddHandlerMENUMODECLICK, Shortcut.None))

            miOutils.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            miOutils.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu171"), "Barres3D", AddHandlerMENUMODECLICK, Shortcut.None))
            miOutils.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu172"), "Sigma", AddHandlerMENUMODECLICK, Shortcut.None))

        End Sub
        Private Shared Sub MenuBarresOutils_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Only index 1 (Propriétés) acts; index 0 is the Affichage parent.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 1
                    mCC.ProprietesBarreOutils()
            End Select
        End Sub
        Private Shared Sub MenuAffichageBarresOutils_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Identifies the toolbar by the entry's text, so two toolbars with the same Text
            ' cannot be told apart here.
            Dim str As String = CType(sender, MenuItem).Text
            mCC.AfficherBarreOutils(str)
        End Sub
        Private Shared Sub MenuIntersection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.PassageModeCentroid()
                Case 1
                    mCC.PassageModeInclusion()
                Case 2
                    mCC.PassageModeIntersection()
            End Select
        End Sub
        Private Shared Sub MenuSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Cases 0 and 1 write the shared Fonctions.ModeSelection directly, so the choice is
            ' not tied to mCC; case 2 goes through the control.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    Fonctions.ModeSelection = SELRAZO.Utilities.Fonctions.ModeSelectionEnum.Add
                Case 1
                    Fonctions.ModeSelection = SELRAZO.Utilities.Fonctions.ModeSelectionEnum.AddRemove
                Case 2
                    mCC.PassageModeSelection()
            End Select
        End Sub
        Private Shared Sub MenuTypeSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Indexes 0 and 1 of Sélections are sub-level parents and have no case here.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 2
                    mCC.PassageModeSelectionRectangle()
                Case 3
                    mCC.PassageModeSelectionCercle()

            End Select
        End Sub
        Private Shared Sub MenuRecherches_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    ' The data search runs on mCC.mDC, with mCC.AppliForm passed as its argument.
                    mCC.mDC.Rechercher(mCC.AppliForm)
                Case 1
                    mCC.RechercherAdresses()
                Case 2
                    mCC.RechercherDistanceAdresses()
            End Select
        End Sub
        Private Shared Sub MenuConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    ' The Library dialog is modal; the click handler returns once it closes.
                    Dim f As New Library
                    f.ShowDialog()
                Case 1
                    ' Index 1 calls OptionsParDefaut and index 2 calls SaveParametresParDefaut.
                    mCC.OptionsParDefaut()
                Case 2

                    mCC.SaveParametresParDefaut()
                Case 3
                    ' Loads the XML configuration through ClasseCONFIG without going through mCC.
                    ClasseCONFIG.Open()
            End Select
        End Sub
        Private Shared Sub MenuAffiche_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    ' Index 0 shares AfficherZoom with index 2 of the modes sub-level.
                    mCC.AfficherZoom()
                Case 1
                    mCC.AfficherPanelDonnees()
                Case 2
                    mCC.AfficherMasquerCalques()
                Case 3
                    mCC.AfficherMasquerInfosBulles()
                Case 4
                    mCC.AfficherMasquerListeObjets()
            End Select
        End Sub
        Private Shared Sub MenuModes_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.PassageModeNormal()
                Case 1
                    'Passage en mode main
                    mCC.PassageModeMain()
                Case 2
                    mCC.AfficherZoom()
                Case 3
                    ' Indexes 3 and 4 share PassageModeZoom and differ only by ZoomSens.Agrandir
                    ' or ZoomSens.Reduire.
                    mCC.PassageModeZoom(ZoomSens.Agrandir)
                Case 4
                    mCC.PassageModeZoom(ZoomSens.Reduire)
                Case 5
                    mCC.PassageModeDistanceLignes()
                Case 6
                    ' Index 6, labelled as moving the map frame, calls
                    ' PassageModeDeplacementPucesCarte.
                    mCC.PassageModeDeplacementPucesCarte()
            End Select
        End Sub

        'Gestion menu POPUP ZONES ------------------------------------------------------------------------------------------------------------------------------------------------------

        Public Shared Sub SetMenuZones(ByVal miZones As MyMenuItem, ByVal CC As CartesControl)
            ' Two handlers: one for the top level and one for the group sub-level under index 0.
            Dim AddHandlePopMenuZones As New EventHandler(AddressOf MenuZones_Click)
            Dim AddHandlerSubMenuGroupeZones As New EventHandler(AddressOf SubMenuGroupesZones_Click)

            mCC = CC

            ' Index 0 is the group parent; separators at 1 and 6 leave the actions at 2 to 5 and 7
            ' to 9.
            miZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu208"), AddHandlePopMenuZones, Shortcut.None))

            miZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            miZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu128"), AddHandlePopMenuZones, Shortcut.None))
            miZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu129"), AddHandlePopMenuZones, Shortcut.None))
            miZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu130"), AddHandlePopMenuZones, Shortcut.None))

            ' Index 5 calls ClockWiseZone.
            miZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Orienter les zones dans le sens clockwise", AddHandlePopMenuZones, Shortcut.None))

            miZones.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Indexes 7 to 9 call Voronoi, Cartogram and DouglasPeuker.
            miZones.MenuItems.Add(New MyMenuItem("Voronoï - Delaunay", "Grille", AddHandlePopMenuZones, Shortcut.None))
            miZones.MenuItems.Add(New MyMenuItem("Cartogram de Dorling", "Grille", AddHandlePopMenuZones, Shortcut.None))
            miZones.MenuItems.Add(New MyMenuItem("Réduction de Douglas-Peuker", "Grille", AddHandlePopMenuZones, Shortcut.None))

            ' The sub-level is filled after all the top entries; this works at any point after
            ' index 0 exists, since MenuItems(0) is already the group parent.
            miZones.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu122"), AddHandlerSubMenuGroupeZones, Shortcut.None))
            miZones.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu205"), AddHandlerSubMenuGroupeZones, Shortcut.None))
            miZones.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu123"), AddHandlerSubMenuGroupeZones, Shortcut.None))
            miZones.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu207"), AddHandlerSubMenuGroupeZones, Shortcut.None))
        End Sub

        Private Shared Sub MenuZones_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Cases 2 to 5 and 7 to 9 follow the top-level Add order; index 0 is the group parent
            ' and has no case.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 2
                    mCC.ModifZone()
                Case 3
                    mCC.DessinZone()
                Case 4
                    mCC.DecouperZone()
                Case 5
                    mCC.ClockWiseZone()
                Case 7
                    mCC.Voronoi()
                Case 8
                    mCC.Cartogram()
                Case 9
                    mCC.DouglasPeuker()
            End Select
        End Sub
        Private Shared Sub SubMenuGroupesZones_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            ' Group actions 0 to 3 call CreerGroupeZones, CreeGroupeFromVariable,
            ' CreerGroupeZonesFiltre and ClearGroupes.
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.CreerGroupeZones()
                Case 1
                    mCC.CreeGroupeFromVariable()
                Case 2
                    mCC.CreerGroupeZonesFiltre()
                Case 3
                    mCC.ClearGroupes()
            End Select
        End Sub


        'Gestion menu POPUP TRANSFORMATION ET GPS -------------------------------------------------------------------------------------------------------------------------------
        Public Shared Sub SetMenuCoordonnees(ByVal miTrans As MyMenuItem, ByVal CC As CartesControl)
            ' Three handlers: top level, projection sub-level under index 0, and GPS sub-level
            ' under index 1.
            Dim AddHandlerMENUTRANSCLICK As New EventHandler(AddressOf MenuCoordonnees_Click)
            Dim AddHandlerMENUPROJECTIONSCLICK As New EventHandler(AddressOf SubMenuProjection_Click)
            Dim AddHandlerMENUGPSCLICK As New EventHandler(AddressOf SubMenuGPS_Click)

            'Déclaration variables de gestion -------------------------------------------------------------------
            mCC = CC
            '----------------------------------------------------------------------------------------------------
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu133"), AddHandlerMENUTRANSCLICK, Shortcut.None))
            ' Indexes 0 and 1 are parents only; MenuCoordonnees_Click has no case for them or for
            ' the separators at 2 and 6.
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu134"), AddHandlerMENUTRANSCLICK, Shortcut.None))

            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Index 3 reuses Carte.Menu199 and, like index 7 of the point menu, calls
            ' GeocodeVilles.
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu199"), AddHandlerMENUTRANSCLICK, Shortcut.None))

            ' Indexes 4 and 5 call ChoixDimensions and DefinirCoordonnees.
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu135"), AddHandlerMENUTRANSCLICK, Shortcut.None))
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu136"), AddHandlerMENUTRANSCLICK, Shortcut.None))

            '------------------------------------------------------------------------------------------------
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Indexes 7 to 11 call Translate, Rotate, ChangeRapport, AjusterRapport, then
            ' AjusterPage with the control's current ClientSize.
            miTrans.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu137"), "", AddHandlerMENUTRANSCLICK, Shortcut.None))
            miTrans.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu138"), "", AddHandlerMENUTRANSCLICK, Shortcut.None))
            miTrans.MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu139"), "", AddHandlerMENUTRANSCLICK, Shortcut.None))
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu140"), AddHandlerMENUTRANSCLICK, Shortcut.None))
            miTrans.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu141"), AddHandlerMENUTRANSCLICK, Shortcut.None))

            ' Projection sub-level: 0 to 4, separator 5, then 6 to 10, matching
            ' SubMenuProjection_Click.
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu142"), "Distance", AddHandlerMENUPROJECTIONSCLICK, Shortcut.None))
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu143"), AddHandlerMENUPROJECTIONSCLICK, Shortcut.None))
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu144"), AddHandlerMENUPROJECTIONSCLICK, Shortcut.None))
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu145"), AddHandlerMENUPROJECTIONSCLICK, Shortcut.None))
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu146"), AddHandlerMENUPROJECTIONSCLICK, Shortcut.None))
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu147"), AddHandlerMENUPROJECTIONSCLICK, Shortcut.None))
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu148"), AddHandlerMENUPROJECTIONSCLICK, Shortcut.None))
            ' By position, index 8 calls SetGlobe and index 9 calls GestionFlecheNord.
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(LANG.GetString("Carte.Menu149"), "FlecheNord", AddHandlerMENUPROJECTIONSCLICK, Shortcut.None))
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu206"), AddHandlerMENUPROJECTIONSCLICK, Shortcut.None))
            ' Index 10 calls ChangeClockWise.
            miTrans.MenuItems(0).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Inverser l'orientation des polygônes", AddHandlerMENUPROJECTIONSCLICK, Shortcut.None))


            ' GPS sub-level: 0 calls GPS, 1 calls ImportGPS, 2 calls DessinTraces.
            miTrans.MenuItems(1).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu150"), AddHandlerMENUGPSCLICK, Shortcut.None))
            miTrans.MenuItems(1).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, LANG.GetString("Carte.Menu151"), AddHandlerMENUGPSCLICK, Shortcut.None))
            miTrans.MenuItems(1).MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Gestion des traces", AddHandlerMENUGPSCLICK, Shortcut.None))
            '------------------------------------------------------------------------------------------------

        End Sub
        Private Shared Sub MenuCoordonnees_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 3
                    mCC.GeocodeVilles()
                Case 4
                    mCC.ChoixDimensions()
                Case 5
                    mCC.DefinirCoordonnees()
                Case 7
                    mCC.Translate()
                Case 8
                    mCC.Rotate()
                Case 9
                    mCC.ChangeRapport()
                Case 10
                    mCC.AjusterRapport()
                Case 11
                    ' Fits the page to the control's current ClientSize, passing True.
                    mCC.AjusterPage(mCC.ClientSize, True)
            End Select
        End Sub
        Private Shared Sub SubMenuProjection_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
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
                Case 6
                    mCC.SetMeridiens()
                Case 7
                    mCC.SetParalleles()
                Case 8
                    mCC.SetGlobe()
                Case 9
                    mCC.GestionFlecheNord()
                Case 10
                    mCC.ChangeClockWise()


            End Select
        End Sub
        Private Shared Sub SubMenuGPS_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim Num As Integer = CType(sender, MenuItem).Index
            Select Case Num
                Case 0
                    mCC.GPS()
                Case 1
                    mCC.ImportGPS()
                Case 2
                    mCC.DessinTraces()
            End Select
        End Sub

        'le menu données --------------------------------------------------------------
        Public Shared Sub SetMenuDonnees(ByVal miDon As MyMenuItem)
            ' Unlike the other builders, it takes no control and leaves mCC unchanged; separators
            ' at 1, 5 and 7 place the entries at 0, 2, 3, 4, 6 and 8 for MenuDonnees_Click.
            Dim AddHandlerDONSCLICK As New EventHandler(AddressOf MenuDonnees_Click)
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu4"), "TableAttributsProprietes", AddHandlerDONSCLICK, Shortcut.None))
            miDon.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))

            ' Index 2 uses Mother.Menu5, the key also shown at index 3 of the values menu, where
            ' it starts the Excel import.
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu5"), "TableAttributsExcel", AddHandlerDONSCLICK, Shortcut.None))
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu6"), "SQL", AddHandlerDONSCLICK, Shortcut.None))
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu7"), "TableAttributs", AddHandlerDONSCLICK, Shortcut.None))
            miDon.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu8"), "TableAttributsExcel", AddHandlerDONSCLICK, Shortcut.None))

            miDon.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separator))
            miDon.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu9"), "VariableAnalyse", AddHandlerDONSCLICK, Shortcut.None))

        End Sub

    End Class
End Namespace
