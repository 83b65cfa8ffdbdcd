' Hosts the main window's help and language menu, opens child windows inside this form, and routes
' events between side panels and the active child. Each Affiche method brings the child at its
' list's ActiveIndex to the front, or creates one when the list is empty. Each NouvelleFENETRE
' method adds a new child to a Champs list, makes this form its MDI parent, and applies a
' rectangle and window state from CONFIG.GENERAL. Events from DC, Explo and TreeBDD are forwarded
' to CartesControl1 of the Cartes window at Champs.CC.ActiveIndex. After a layer change, the panel
' that did not raise the event is refreshed, so both panels show the same layer state.
#Region "Imports"

Imports System.Globalization
Imports System.Threading

Imports System.IO
Imports SELRAZO.Windows.Forms


Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Carte

Imports SELRAZO.Langage.Base.Déclarations
Imports SELRAZO.Langage.m_FonctionsDivers
Imports SELRAZO.Graph
Imports SELRAZO.Config
Imports SELRAZO.Projet.Formes.Controls
Imports SELRAZO.Data
Imports SELRAZO.Data.Formes
Imports SELRAZO.Data.Database
Imports SELRAZO.Data.Database.Index
Imports SELRAZO.Data.Formes.Database
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.Formes.Variables
Imports Cynorel.Formes
Imports SELRAZO.Carte.MenuCarte
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports Cynorel.ONE_INSTANCE_APP
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Langage
Imports SELRAZO.Editeur
Imports SGDB_Excel
Imports SELRAZO.Utilities.ExcelUtilities

#End Region

Partial Public Class Mother
    Inherits Form

    ''' <summary>
    ''' Picks the action from the clicked item's Index in its parent menu, so reordering the menu
    ''' items changes which action runs. Positions 2 and 6 have no case and do nothing. The licence
    ''' user name is read on every click, even though only the web page case uses it.
    ''' </summary>
    Private Sub MenuAide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim UserName As String = MyLicenceProvider.MyLicence.GetLicenceUser()
        Select Case CType(sender, MenuItem).Index

            Case 0  'Aide
                Try
                    ' Process.Start opens the document with the program the shell associates with
                    ' it. If there is no associated program or no file, the exception is caught
                    ' and a message is shown instead of the error escaping the menu handler.
                    System.Diagnostics.Process.Start(CONFIG.GENERAL.mLibs.Chemin("AIDE") & "\AideCynorel.pdf")
                Catch ex As Exception
                    MsgBox("Cette action nécessite la présence d'Adobe Reader sur votre poste", MsgBoxStyle.Information, LANG.GetString("Mother.Message4"))
                End Try

            Case 1  'Site
                Try
                    ' The page address always carries its fixed query parameter. The user
                    ' parameter is appended only when GetLicenceUser returns a non-empty name.
                    Dim H As String = "http:\\www.editeur.example\php\Cynorel.php?var=FromCynorel"
                    If UserName <> "" Then
                        H = H & "&UTILISATEUR=" & UserName
                    End If
                    ' Any failure to launch the address is reported with a localized message
                    ' rather than raised.
                    System.Diagnostics.Process.Start(H)
                Catch ex As Exception
                    MsgBox(LANG.GetString("Mother.Message7"), MsgBoxStyle.Information, LANG.GetString("Mother.Message4"))
                End Try

            Case 3 'Demande de Licence
                Dim DialogForm As Form
                ' ShowDialog is modal, so the menu handler does not return until the licence
                ' dialog closes.
                DialogForm = New DemandeDeLicence
                DialogForm.ShowDialog()

            Case 4 'Saisie Licence
                Dim DialogForm As Form
                DialogForm = New SaisieLicence
                DialogForm.ShowDialog()

            Case 5 'Mise à jour
                ' The update check runs synchronously from the menu click.
                MyStart.CheckForMiseAjour(True)

            Case 7  'LanguageFR
                ' The culture is stored in the configuration, applied to the current thread's UI
                ' culture at once, and then saved so the choice is kept. Strings already loaded on
                ' open forms keep the old language, which is what the message tells the user.
                CONFIG.GENERAL.Culture = "fr-FR"
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(CONFIG.GENERAL.Culture)
                ClasseCONFIG.Save()
                MsgBox("La prise en compte de la langue française ne sera totalement effective qu'au prochain démarrage de l'appplication.", MsgBoxStyle.Information, "Changement de langue")
            Case 8  'LanguageUS
                ' Same three steps as the French case, with the en-US culture. The setting is
                ' saved before the notice is shown.
                CONFIG.GENERAL.Culture = "en-US"
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(CONFIG.GENERAL.Culture)
                ClasseCONFIG.Save()
                MsgBox("English language will be totally applied at next start of the application", MsgBoxStyle.Information, "Language change")
        End Select
    End Sub

    ''' <summary>
    ''' Shows the existing window if there is one; otherwise it creates a new one. Setting Visible
    ''' as well as BringToFront makes a hidden window appear again. Only the window at ActiveIndex
    ''' is shown, not the others in the list.
    ''' </summary>
    Private Sub AfficheCarte()
        If Champs.CC.Count > 0 Then
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
            Champs.CC.Item(Champs.CC.ActiveIndex).Visible = True
        Else
            NouvelleFENETRECarte()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as AfficheCarte for the GPS windows in Champs.GPSC.
    ''' </summary>
    Private Sub AfficheGPS()
        If Champs.GPSC.Count > 0 Then
            Champs.GPSC.Item(Champs.GPSC.ActiveIndex).BringToFront()
            Champs.GPSC.Item(Champs.GPSC.ActiveIndex).Visible = True
        Else
            NouvelleFENETREGPS()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the windows in Champs.BDD. A new window gets the map rectangle from the
    ''' configuration.
    ''' </summary>
    Private Sub AfficheBDD()
        If Champs.BDD.Count > 0 Then
            Champs.BDD.Item(Champs.BDD.ActiveIndex).BringToFront()
            Champs.BDD.Item(Champs.BDD.ActiveIndex).Visible = True
        Else
            NouvelleFENETREBDD()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the data windows in Champs.DonC.
    ''' </summary>
    Private Sub AfficheDonnees()
        If Champs.DonC.Count > 0 Then
            Champs.DonC.Item(Champs.DonC.ActiveIndex).BringToFront()
            Champs.DonC.Item(Champs.DonC.ActiveIndex).Visible = True
        Else
            NouvelleFENETREDonnees()
        End If
    End Sub

    Private Sub AffichePGM()
        If Champs.PGM.Count > 0 Then
            ' EditeurIntPtr is updated to the handle of the editor being shown, so it points to
            ' the window now in front. NouvelleFENETREPGM updates it the same way.
            EditeurIntPtr = Champs.PGM.Item(Champs.PGM.ActiveIndex).Handle
            Champs.PGM.Item(Champs.PGM.ActiveIndex).BringToFront()
            Champs.PGM.Item(Champs.PGM.ActiveIndex).Visible = True
        Else
            NouvelleFENETREPGM()
        End If
    End Sub

    Private Sub AfficheJournal()
        ' This toggles the panel instead of only showing it, so a second call hides the journal
        ' again.
        PanelJournal.Visible = Not PanelJournal.Visible
    End Sub

    Private Sub AfficheGraphique()
        ' Only one chart window is kept, in Champs.Graph. It is checked against Nothing rather
        ' than by a count.
        If Champs.Graph IsNot Nothing Then
            Champs.Graph.BringToFront()
            Champs.Graph.Visible = True
        Else
            NouvelleFENETREGraphique()
        End If
    End Sub

    Private Sub AfficheProjet()
        If Champs.ProjetC.Count > 0 Then
            ' ToolBarProjetIntPtr takes the toolbar handle only on this path. Creating the first
            ' project window through NouvelleFENETREProjet does not set it.
            ToolBarProjetIntPtr = Me.OutilsProjetControl.Handle
            Champs.ProjetC.Item(Champs.ProjetC.ActiveIndex).BringToFront()
            Champs.ProjetC.Item(Champs.ProjetC.ActiveIndex).Visible = True
        Else
            NouvelleFENETREProjet()
        End If
    End Sub

    Public Sub NouvelleFENETREPGM()
        ' A new editor is created on every call, with no check for an existing one.
        Dim obj As New PgmEdit
        Champs.PGM.Add(obj)
        ' Add puts the new window at the end of the list, so Count - 1 addresses it. For example,
        ' with two editors open the new one is at index 2. MdiParent is set before Show so the
        ' window opens inside this form.
        Champs.PGM.Item(Champs.PGM.Count - 1).MdiParent = Me
        Dim R1 As Rectangle = CONFIG.GENERAL.RECTPGM
        Champs.PGM.Item(Champs.PGM.Count - 1).SetBounds( _
            R1.X, R1.Y, R1.Width, R1.Height)
        ' The window state is applied after SetBounds. A maximized state fills the client area,
        ' while the configured rectangle remains the restored size.
        Champs.PGM.Item(Champs.PGM.Count - 1).WindowState = CONFIG.GENERAL.ChildWindowState
        Champs.PGM.Item(Champs.PGM.Count - 1).Show()
        ' The handle is read after Show, so EditeurIntPtr refers to the editor that was just
        ' created.
        EditeurIntPtr = Champs.PGM.Item(Champs.PGM.Count - 1).Handle
    End Sub
    Public Sub NouvelleFENETREGraphique()
        ' Assigning the field replaces any earlier reference. AfficheGraphique only calls this
        ' when the field is Nothing.
        Champs.Graph = New Graphique
        Champs.Graph.MdiParent = Me
        Dim R1 As Rectangle = CONFIG.GENERAL.RECTGraphique
        Champs.Graph.SetBounds( _
            R1.X, R1.Y, R1.Width, R1.Height)
        Champs.Graph.WindowState = CONFIG.GENERAL.ChildWindowState
        Champs.Graph.Show()
    End Sub
    Public Sub NouvelleFENETRECarte()
        ' Same creation steps as NouvelleFENETREPGM, using the configured map rectangle. Many
        ' handlers below call this first so that a map window exists before Champs.CC.ActiveIndex
        ' is read.
        Dim obj As New Cartes
        Champs.CC.Add(obj)
        Champs.CC.Item(Champs.CC.Count - 1).MdiParent = Me
        Dim R1 As Rectangle = CONFIG.GENERAL.RECTCarte
        Champs.CC.Item(Champs.CC.Count - 1).SetBounds( _
            R1.X, R1.Y, R1.Width, R1.Height)
        Champs.CC.Item(Champs.CC.Count - 1).WindowState = CONFIG.GENERAL.ChildWindowState
        Champs.CC.Item(Champs.CC.Count - 1).Show()
    End Sub
    Public Sub NouvelleFENETREGPS()
        Dim obj As New GPS
        Champs.GPSC.Add(obj)
        Champs.GPSC.Item(Champs.GPSC.Count - 1).MdiParent = Me
        ' GPS windows reuse the map rectangle, not a rectangle of their own.
        Dim R1 As Rectangle = CONFIG.GENERAL.RECTCarte
        Champs.GPSC.Item(Champs.GPSC.Count - 1).SetBounds( _
            R1.X, R1.Y, R1.Width, R1.Height)
        Champs.GPSC.Item(Champs.GPSC.Count - 1).WindowState = CONFIG.GENERAL.ChildWindowState
        Champs.GPSC.Item(Champs.GPSC.Count - 1).Show()
    End Sub
    Public Sub NouvelleFENETREBDD()
        Dim obj As New BaseDeDonnees
        Champs.BDD.Add(obj)
        Champs.BDD.Item(Champs.BDD.Count - 1).MdiParent = Me
        ' Database windows also open with the map rectangle.
        Dim R1 As Rectangle = CONFIG.GENERAL.RECTCarte
        Champs.BDD.Item(Champs.BDD.Count - 1).SetBounds( _
            R1.X, R1.Y, R1.Width, R1.Height)
        Champs.BDD.Item(Champs.BDD.Count - 1).WindowState = CONFIG.GENERAL.ChildWindowState
        Champs.BDD.Item(Champs.BDD.Count - 1).Show()
    End Sub
    Public Sub NouvelleFENETREDonnees()
        'Déclaration d'une nouvelle fenetre
        Dim obj As New Donnees
        Champs.DonC.Add(obj)
        'Association à l'interface graphique
        Champs.DonC.Item(Champs.DonC.Count - 1).MdiParent = Me
        ' Data windows use their own configured rectangle, RECTDonnees.
        Dim R1 As Rectangle = CONFIG.GENERAL.RECTDonnees
        Champs.DonC.Item(Champs.DonC.Count - 1).SetBounds( _
            R1.X, R1.Y, R1.Width, R1.Height)
        Champs.DonC.Item(Champs.DonC.Count - 1).WindowState = CONFIG.GENERAL.ChildWindowState
        Champs.DonC.Item(Champs.DonC.Count - 1).Show()
    End Sub

    Public Sub NouvelleFENETREProjet()
        'Déclaration d'une nouvelle fenetre
        Dim obj As New Cynorel.Formes.MyProjet
        Champs.ProjetC.Add(obj)
        'Association à l'interface graphique
        Champs.ProjetC.Item(Champs.ProjetC.Count - 1).MdiParent = Me
        ' Project windows share the data windows' rectangle.
        Dim R1 As Rectangle = CONFIG.GENERAL.RECTDonnees
        Champs.ProjetC.Item(Champs.ProjetC.Count - 1).SetBounds( _
            R1.X, R1.Y, R1.Width, R1.Height)
        Champs.ProjetC.Item(Champs.ProjetC.Count - 1).WindowState = CONFIG.GENERAL.ChildWindowState
        Champs.ProjetC.Item(Champs.ProjetC.Count - 1).Show()
    End Sub

    Public Sub OuvreOPTIONS()
        ' The options dialog is modal and is created again on each call.
        Dim F As New FOptions
        F.ShowDialog()
    End Sub

    Private Sub DC_Recherche() Handles DC.Recherche
        ' This form is passed so Rechercher can work against the main window.
        DC.Rechercher(Me)
    End Sub

    Private Sub DC_Trier() Handles DC.Trier
        ' Like most DC handlers below, this does nothing when no map window is open. No window is
        ' created for it.
        If Champs.CC.Count > 0 Then
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.TriMSH()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_Exporter(ByVal Path As String) Handles DC.Exporter
        ' The export request is handed straight to the export assistant, with the same path.
        AssistantExporter(Path)
    End Sub

    Friend Sub DC_Proprietes(ByVal Path As String) Handles DC.Proprietes
        ' The call goes through Champs.Maman rather than Me. Data is reopened only when
        ' AssistantProprietes returns True, and the open map is rebound with DataBind(False).
        ' DC_Saved passes True instead.
        If Champs.Maman.AssistantProprietes(Path) Then
            Champs.Maman.DC.OuvreDonnees(Path)
            If Champs.CC.Count > 0 Then
                Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DataBind(False)
                Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
            End If
        End If
    End Sub

    Private Sub DC_CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean) Handles DC.CompileSilent
        ' Compilation runs through TextPRG. The Silent flag is passed on unchanged.
        TextPRG.Compile(StrCode, Silent)
    End Sub

    Private Sub DC_CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String) Handles DC.CopieFicSansDecomp
        ' Passes the source table, target table and kept variables on unchanged.
        CopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub

    Private Sub DC_Saved() Handles DC.Saved
        If Champs.CC.Count > 0 Then
            ' After a save, the map is rebound with DataBind(True) and then DCBind, in that order,
            ' before it is brought to the front.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DataBind(True)
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeID(ByVal NomVar As String) Handles DC.ChangeID
        If Champs.CC.Count > 0 Then
            ' The handlers from here to DC_ChangeDiagrammes share one sequence: assign the named
            ' variable to a role on the active map's control, call DCBind so the map takes the
            ' change, then bring the window forward.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SetIDVar(NomVar)
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String) Handles DC.ChangeNomVariable
        If Champs.CC.Count > 0 Then
            ' Both the old and the new name are passed, so the map control can rename its own
            ' references.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.ChangeNomVariable(OldVar, NewVar)
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ModifiedVariable(NomVar As String) Handles DC.ModifiedVariable
        If Champs.CC.Count > 0 Then
            ' A modified variable is refreshed through ModifieVariable and then DCBind, like the
            ' role changes above.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.ModifieVariable(NomVar)
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeIDORI(ByVal NomVar As String) Handles DC.ChangeIDORI
        If Champs.CC.Count > 0 Then
            ' Same sequence as DC_ChangeID, for the origin variable.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SetIDORIVar(NomVar)
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeRayonCercleVar(ByVal NomVar As String) Handles DC.ChangeRayonCercleVar
        If Champs.CC.Count > 0 Then
            ' Same sequence, for the variable given to SetRayonCercleVar.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SetRayonCercleVar(NomVar)
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeIDDEST(ByVal NomVar As String) Handles DC.ChangeIDDEST
        If Champs.CC.Count > 0 Then
            ' Same sequence, for the destination variable.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SetIDDESTVar(NomVar)
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeValeur(ByVal NomVar As String) Handles DC.ChangeValeur
        If Champs.CC.Count > 0 Then
            ' Same sequence, for the value variable.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SetValeurVar(NomVar)
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeCategorie(ByVal NomVar As String) Handles DC.ChangeCategorie
        If Champs.CC.Count > 0 Then
            ' Same sequence, for the category variable.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SetCategorieVar(NomVar)
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeDiagrammes(ByVal NomVar As String) Handles DC.ChangeDiagrammes
        If Champs.CC.Count > 0 Then
            ' Same sequence, for the diagram variable.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SetDiagrammesVar(NomVar)
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_SelectedCellules(ByVal NomVar As String, ByVal NumLignes As MyRowIDArray) Handles DC.SelectedCellules
        If Champs.CC.Count > 0 Then
            ' Selection, search results, labels, report and deletion from here on call no DCBind.
            ' They only act on the control and bring the window forward.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SelectLignes(NumLignes)
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ResultatRechercheMultiple(ByVal A As MyRowIDArray) Handles DC.ResultatRechercheMultiple
        If Champs.CC.Count > 0 Then
            ' A multi-row search result is passed as the whole row array in one call.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SetResultatRechercheMultiple(A)
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ResultatRechercheSimple(ByVal Index As Integer) Handles DC.ResultatRechercheSimple
        If Champs.CC.Count > 0 Then
            ' A single search hit selects one row by its index.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SelectLigne(Index)
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_SetEtiquettes(ByVal Var As MyVariable) Handles DC.SetEtiquettes
        If Champs.CC.Count > 0 Then
            ' The labels take the whole variable object, not its name.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SetEtiquettes(Var)
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_CreerRapportStatistique(ByVal Var As MyVariable) Handles DC.CreerRapportStatistique
        If Champs.CC.Count > 0 Then
            ' The statistics report is created by the active map's control for the given variable.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.CreerRapportStatistique(Var)
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_SupprimeVariable(ByVal NomVar As String) Handles DC.SupprimeVariable
        If Champs.CC.Count > 0 Then
            ' Deletion is passed as a name to SetSupprimeVar, with no rebind afterward.
            Champs.CC.Item(Champs.CC.ActiveIndex).CartesControl1.SetSupprimeVar(NomVar)
            Champs.CC.Item(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_EditeurDeLigne(ByVal NumLigne As Integer) Handles DC.EditeurDeLigne
        ' ED is opened on the row before the window check. When PanelEditeurLigne is visible, no
        ' new form is created and only ED.Open takes effect.
        ED.Open(Me.DC, NumLigne)
        If Not Me.PanelEditeurLigne.Visible Then
            Dim F As New SELRAZO.Data.Formes.MyEditLigne(Me, Me.PanelEditeurLigne, ED)
            F.Show()
        End If
    End Sub

    Private Sub PanelEditeurLigne_FenetreFlottante() Handles PanelEditeurLigne.FenetreFlottante
        ' The floating form gets this form, the panel and the same ED object, so it works with the
        ' state already opened.
        Dim F As New SELRAZO.Data.Formes.MyEditLigne(Me, Me.PanelEditeurLigne, Me.ED)
        F.Show()
    End Sub

    Private Sub PanelJournal_FenetreFlottante() Handles PanelJournal.FenetreFlottante
        ' The floating journal gets the same RT object that the docked panel uses.
        Dim F As New MyJournal(Me, Me.PanelJournal, Me.RT)
        F.Show()
    End Sub

    Private Sub PanelProperties_FenetreFlottante() Handles PanelProperties.FenetreFlottante
        ' The floating properties form gets the same PG object that the docked panel uses.
        Dim F As New MyProperties(Me, Me.PanelProperties, Me.PG)
        F.Show()
    End Sub

#Region "Explo/TreeBDD - Communication"
    '
    'Explo et/ou TreeBDD --> Carte
    Private Sub TreeBDD_OuvreDonnees(ByVal DT As MyDatabaseTable, ByVal IsTemporaire As Boolean) Handles Explo.OuvreDonnees, TreeBDD.OuvreDonnees

        'Declaration d'une nouvelle fenetre        
        Dim obj As New DatabaseDonnees(DT, DT.DataBase.DatabaseName & "." & DT.TableName, IsTemporaire)
        ' A new window is added on every request, even for a table that is already open. The
        ' database and table names joined with a dot are passed to the window along with the
        ' temporary flag.
        Champs.BDDData.Add(obj)
        'Association à l'interface graphique
        Champs.BDDData.Item(Champs.BDDData.Count - 1).MdiParent = Me
        ' Database table windows use the map rectangle.
        Dim R1 As Rectangle = CONFIG.GENERAL.RECTCarte
        Champs.BDDData.Item(Champs.BDDData.Count - 1).SetBounds( _
            R1.X, R1.Y, R1.Width, R1.Height)
        Champs.BDDData.Item(Champs.BDDData.Count - 1).WindowState = CONFIG.GENERAL.ChildWindowState
        Champs.BDDData.Item(Champs.BDDData.Count - 1).Show()

    End Sub

    Private Sub GetListePathSELRAZOToUpperOpened(ByRef Liste As MyStringArray) Handles Explo.EventGetListePathSELRAZOToUpperOpened, TreeBDD.EventGetListePathSELRAZOToUpperOpened
        ' Liste is an output parameter for Explo and TreeBDD. With no map window it gets an empty
        ' array rather than keeping its earlier value. This test also covers a Nothing list, which
        ' the other handlers do not check.
        If (Champs.CC Is Nothing) OrElse (Champs.CC.Count = 0) Then
            Liste = New MyStringArray
        Else
            Liste = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetListePathSELRAZOToUpperOpened
        End If
    End Sub
    Private Sub GetListeIAVisible(ByRef Liste As MyBooleanArray) Handles Explo.EventGetListeIAVisible, TreeBDD.EventGetListeIAVisible
        ' Same rule as above, for the visibility flags.
        If (Champs.CC Is Nothing) OrElse (Champs.CC.Count = 0) Then
            Liste = New MyBooleanArray
        Else
            Liste = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetListeIAVisible
        End If
    End Sub

    Friend Sub TreeBDD_CalqueVisibleChanged(ByVal RefreshTree As Boolean, ByVal RefreshExplo As Boolean)
        ' Both lists come from the same active map, so the paths and visibility flags stay paired.
        ' Each flag selects which panel receives them. With no map window, neither panel is
        ' refreshed.
        If Champs.CC.Count <> 0 Then
            Dim listepath As MyStringArray = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetListePathSELRAZOToUpperOpened
            Dim listevisible As MyBooleanArray = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetListeIAVisible
            If RefreshTree Then
                TreeBDD.RefreshCarte(listepath, listevisible)
            End If
            If RefreshExplo Then
                Explo.RefreshCarte(listepath, listevisible)
            End If
        End If
    End Sub


    Private Sub TreeBDD_ActiveMSH(ByVal Sender As System.Object, ByVal PathMSH As String) Handles Explo.ActiveMSH, TreeBDD.ActiveMSH 'mère --> carte
        If Champs.CC.Count <> 0 Then
            ' Changing the selected layer with no map open is ignored.
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ActiverCouche(PathMSH)
            'Cette sub est appellé quand on change le layer selectionné dans treebdd/explo
        End If
    End Sub

    Private Sub TreeBDD_OuvreMSH(ByVal Sender As System.Object, ByVal PathMSH As String) Handles Explo.OuvreMSH, TreeBDD.OuvreMSH

        'Si il y a pas de fenetre MDI
        If Champs.CC.Count = 0 Then
            'Alors on en ouvre une
            NouvelleFENETRECarte()
        End If
        'SELRAZO.Carte.MenuCarte.MyMenuManager déclare de variable de classe indentique à ceux de celui de MDI
        'Et si on change le menu de MDI les variables de SELRAZO.Carte.MenuCarte.MyMenuManager ne sont pas mise à jour
        SELRAZO.Carte.MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
        SELRAZO.Carte.MenuCarte.MyMenuManager.MenuOuvreMSH(PathMSH)
        ' When Explo raised the event, only TreeBDD is refreshed, and the other way round. The
        ' panel that sent the event is not refreshed here.
        If Sender Is Explo Then
            TreeBDD_CalqueVisibleChanged(True, False)
        Else
            TreeBDD_CalqueVisibleChanged(False, True)
        End If
    End Sub

    Private Sub TreeBDD_AjouteMSH(ByVal Sender As System.Object, ByVal PathMSH As String) Handles Explo.AjouteMSH, TreeBDD.AjouteMSH
        If Champs.CC.Count <> 0 Then
            ' Unlike TreeBDD_OuvreMSH and Explo_Check, adding a layer does nothing when no map
            ' window is open.
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AjouteCouche(PathMSH)
            If Sender Is Explo Then
                TreeBDD_CalqueVisibleChanged(True, False)
            Else
                TreeBDD_CalqueVisibleChanged(False, True)
            End If
        End If
    End Sub

    Private Sub TreeBDD_CloseMSH(ByVal Sender As System.Object, ByVal PathMSH As String) Handles Explo.CloseMSH, TreeBDD.CloseMSH
        If Champs.CC.Count <> 0 Then
            ' The layer is removed from the active map. The panel that did not raise the event is
            ' refreshed afterward.
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.RemoveCouche(PathMSH)
            If Sender Is Explo Then
                TreeBDD_CalqueVisibleChanged(True, False)
            Else
                TreeBDD_CalqueVisibleChanged(False, True)
            End If
        End If
    End Sub

    Private Sub TreeBDD_ChangeTable(ByVal Sender As System.Object, ByVal PathMSH As String) Handles Explo.ChangeTable, TreeBDD.ChangeTable
        If Champs.CC.Count <> 0 Then
            ' Changing a layer's table does not refresh either panel.
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ChangeCoucheData(PathMSH)
        End If
    End Sub

    Private Sub TreeBDD_RenameTable(ByVal Sender As System.Object, ByVal oldPathMSH As String, ByVal NewPathMSH As String) Handles Explo.RenameTable, TreeBDD.RenameTable
        If Champs.CC.Count <> 0 Then
            ' The renamed layer path is passed on without refreshing the panels.
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.RenameCouche(oldPathMSH, NewPathMSH)
        End If
    End Sub

    'Explo --> Carte
    Private Sub Explo_Check(ByVal Sender As System.Object, ByVal PathSELRAZO As String) Handles Explo.Check, TreeBDD.Check
        ' A check creates a map window if needed, then adds the layer with the same call that
        ' TreeBDD_AjouteMSH uses.
        If Champs.CC.Count = 0 Then
            NouvelleFENETRECarte() 'Si il y a pas de fenetre MDI
        End If
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AjouteCouche(PathSELRAZO)
        If Sender Is Explo Then
            TreeBDD_CalqueVisibleChanged(True, False)
        Else
            TreeBDD_CalqueVisibleChanged(False, True)
        End If
    End Sub

    'Explo --> Carte
    Private Sub Explo_UnCheck(ByVal Sender As System.Object, ByVal PathSELRAZO As String) Handles Explo.UnCheck, TreeBDD.UnCheck
        If Champs.CC.Count <> 0 Then
            ' Unchecking hides the layer with CacheCouche, while closing it removes it with
            ' RemoveCouche.
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.CacheCouche(PathSELRAZO)
            If Sender Is Explo Then
                TreeBDD_CalqueVisibleChanged(True, False)
            Else
                TreeBDD_CalqueVisibleChanged(False, True)
            End If
        End If
    End Sub

#End Region

#Region "Explo - Communication"

    Public Function AjouteLib(ByVal Nom As String, ByVal Chemin As String) As Boolean
        ' The library is added even when its folder does not exist. The return value only reports
        ' whether the folder was found.
        CONFIG.GENERAL.Libs.Add(Nom, Chemin)
        Return Directory.Exists(Chemin)
    End Function

    Public Function EffaceLib(ByVal Nom As String) As Boolean
        ' A name that is not in the list returns False and leaves the list unchanged.
        If CONFIG.GENERAL.Libs.NomExist(Nom) Then
            CONFIG.GENERAL.Libs.Remove(Nom)
            Return True
        Else
            Return False
        End If
    End Function

    'Explo --> Carte
    Private Sub Explo_CARTE_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.CARTE_DblClick
        If Champs.CC.Count = 0 Then
            NouvelleFENETRECarte() 'Si il y a pas de fenetre MDI
        End If
        SELRAZO.Carte.MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
        ' Path and Fichier are joined as they are, so Path must end with a separator. For example,
        ' "Maps\" & "zone" gives "Maps\zone", but "Maps" & "zone" gives "Mapszone".
        SELRAZO.Carte.MenuCarte.MyMenuManager.MenuOuvreCARTE(Path & Fichier)
        Champs.CC(Champs.CC.ActiveIndex).BringToFront()
    End Sub

    'Explo --> Carte
    Private Sub Explo_MSH_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MSH_DblClick
        If Champs.CC.Count = 0 Then
            NouvelleFENETRECarte() 'Si il y a pas de fenetre MDI
        End If
        SELRAZO.Carte.MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
        ' Same order as TreeBDD_OuvreMSH: set the manager's control, then open the file. The
        ' panels are not refreshed here.
        SELRAZO.Carte.MenuCarte.MyMenuManager.MenuOuvreMSH(Path & Fichier)
        Champs.CC(Champs.CC.ActiveIndex).BringToFront()
    End Sub

    'Explo --> Carte
    Private Sub Explo_MIR_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.IMG_DblClick, Explo.MIR_DblClick
        If Champs.CC.Count = 0 Then
            NouvelleFENETRECarte() 'Si il y a pas de fenetre MDI
        End If
        ' Both the IMG and MIR double-clicks add the file as a background image of the active map.
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AjouteImageFond(Path & Fichier)
        Champs.CC(Champs.CC.ActiveIndex).BringToFront()
    End Sub

    'Explo --> Carte
    Private Sub Explo_GPX_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.GPX_DblClick
        Dim CC As ICarteControl

        ' Cases: with no GPS window and no map window, a GPS window is created. If a map is the
        ' active child, the track goes to that map. If a GPS window is active, it goes to the GPS
        ' window at ActiveIndex. Any other active child, such as a data window, gets a new GPS
        ' window.
        If Champs.GPSC.Count = 0 And Champs.CC.Count = 0 Then
            'Si il n'y a pas de fenetre MDI
            NouvelleFENETREGPS()
            CC = Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1
        Else

            If Champs.CC.Count > 0 And TypeOf Me.ActiveMdiChild Is Cartes Then
                CC = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
            ElseIf TypeOf Me.ActiveMdiChild Is GPS Then
                CC = Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1
            Else
                'Si il y a pas de fenetre MDI
                NouvelleFENETREGPS()
                CC = Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1
            End If
        End If

        ' The track file is opened through the ICarteControl interface, and AppliForm is brought
        ' forward, so the same steps work for a map or a GPS window.
        CC.OuvreGPX(Path & Fichier, True)
        CC.AppliForm.BringToFront()

    End Sub

    'Explo --> Projet
    Private Sub Explo_MIP_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MIP_DblClick
        If Champs.ProjetC.Count = 0 Then
            NouvelleFENETREProjet()
        End If
        ' The project file is opened in the active project window. One is created first when none
        ' exists.
        Champs.ProjetC.Item(Champs.ProjetC.ActiveIndex).OuvrePROJET(Path & Fichier)
        Champs.ProjetC.Item(Champs.ProjetC.ActiveIndex).BringToFront()
    End Sub

    'Explo --> Parseur
    Private Sub Explo_MIV_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MIV_DblClick
        Dim V As New MyVariables
        ' Any exception from reading the structure, or from building or showing the dialog, gives
        ' the same invalid-file message.
        Try
            V.OpenStructure(Path & Fichier)
            Dim f As New StructureVars(V)
            f.ShowDialog()
        Catch ex As Exception
            MsgBox("Le fichier n'est pas un fichier dee structure valide !", MsgBoxStyle.Information, "Structure Cynorel")
        End Try
    End Sub

    'Explo --> Excel 
    Private Sub Explo_XLS_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.XLS_DblClick
        ' The workbook path is passed to the Excel import assistant without any checks.
        AssistantImportExcelDirect(Path & Fichier)
    End Sub

#End Region

End Class
