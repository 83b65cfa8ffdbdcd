' Provides a tool window for managing the map's point groups: creating, renaming, deleting and
' editing groups and their point IDs, loading .msh and .selrazo files, joining a values file,
' merging groups and toggling legend and intersection drawing. All handlers work on the group
' collection mVilles, which is shared with the map control mCC, so SetCarteControl must run before
' any of them. SelGR and SelID hold the current group name and point ID, and ReInitLGR and
' ReInitLID rebuild the two lists from the collection while keeping that selection when it still
' exists. Most changes end with Redraw, which repaints the point layer and the final map bitmap.
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Formes.Dessin.Points
Imports SELRAZO.Carte.Formes.Assistants
Imports SELRAZO.Carte.Couches.Points

Namespace Formes.Dessin.Points
Partial Public Class DessinVilles
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

#Region "Variables publiques"
    ''' <summary>
    ''' Keyed by group name, this is the same collection as mCC.mCarte.mVilles. It stays Nothing
    ''' until SetCarteControl assigns it, and the checkbox handlers test for that.
    ''' </summary>
    Friend mVilles As MyGroupesVilles
#End Region
#Region "Evènements"
#End Region

#Region "Initialisations"
    Public Sub New(ByVal Appliform As Form)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Keeping the window on top and owned by the application form lets it stay visible while
        ' the user works on the map.
        Me.TopMost = True
        Me.Owner = Appliform
        'Add any initialization after the InitializeComponent() call


    End Sub

#End Region

    ''' <summary>
    ''' This must be called before the window is used, because every handler reads mCC and mVilles
    ''' and only this method sets them. On the first call the checkboxes are set while mVilles is
    ''' still Nothing, so their CheckedChanged handlers return without redrawing.
    ''' </summary>
    Friend Sub SetCarteControl(ByVal CC As CartesControl)
        mCC = CC

        IsDrawOnlyIntersect.Checked = mCC.mCarte.mVilles.IsDrawOnlyIntersect
        IsLegend.Checked = mCC.mCarte.mVilles.IsLegend
        mVilles = mCC.mCarte.mVilles
        mVilles.SetParentCarte(mCC.mCarte)
        Init()
    End Sub
    Friend Sub Init()
        ReInitLGR()
    End Sub

    ''' <summary>
    ''' Refills the group list from the collection's keys. It keeps SelGR when that name still
    ''' exists and otherwise picks the first group. Setting ListeGR.Text can raise
    ''' SelectedIndexChanged, which updates SelGR and the ID list. An empty collection leaves the
    ''' list empty.
    ''' </summary>
    Friend Sub ReInitLGR()
        ListeGR.Items.Clear()
        Dim Noeud As DictionaryEntry
        ' Enumerating the collection yields DictionaryEntry items, and only their keys, the group
        ' names, are listed.
        For Each Noeud In mCC.mCarte.mVilles
            ListeGR.Items.Add(Noeud.Key)
        Next
        If mVilles.CleExiste(SelGR.Text) Then
            ListeGR.Text = SelGR.Text
        ElseIf ListeGR.Items.Count > 0 Then
            ListeGR.Text = ListeGR.Items(0)
        End If
        mCC.BindNomGroupes()
    End Sub
    ''' <summary>
    ''' Refills the ID list for group SelGR.Text, whose Item result is used unchecked, so that group
    ''' must exist. SelID is kept when present, otherwise the first ID is chosen, and an empty group
    ''' leaves the list empty.
    ''' </summary>
    Friend Sub ReInitLID()
        Dim Noeud As MyVilles
        Dim i As Integer

        Noeud = mVilles.Item(SelGR.Text)
        ListeID.Items.Clear()
        For i = 0 To Noeud.Count - 1
            ListeID.Items.Add(Noeud.Item(i).ID)
        Next
        If Noeud.ItemExiste(SelID.Text) Then
            ListeID.Text = SelID.Text
        ElseIf Noeud.Count > 0 Then
            ListeID.Text = ListeID.Items(0)
        End If
    End Sub

    ''' <summary>
    ''' Any drawing in progress is ended first through Button3_Click. SelGR then follows the list
    ''' only when the chosen text is an existing key; otherwise the selection is cleared and a
    ''' message is shown.
    ''' </summary>
    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        If mCC.Mode = Fonctions.ModificationMode.DessinVilles Then Button3_Click(Nothing, Nothing)
        If mVilles.CleExiste(ListeGR.Text) Then


            SelGR.Text = ListeGR.Text
            ReInitLID()
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
            SelGR.Text = ""
        End If
    End Sub
    Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If mCC.Mode = Fonctions.ModificationMode.DessinVilles Then Button3_Click(Nothing, Nothing)
        If mVilles.CleExiste(SelGR.Text) Then
            Dim VILLES As MyVilles
            Dim i As Integer

            VILLES = mVilles.Item(SelGR.Text)
            If VILLES.ItemExiste(ListeID.Text) Then


                SelID.Text = ListeID.Text
                ' A linear scan finds the chosen ID's position for mCC.mSelectedIndice. For IDs A,
                ' B, C with B chosen, the stored index is 1.
                For i = 0 To VILLES.Count - 1
                    If SelID.Text = VILLES.Item(i).ID Then
                        mCC.mSelectedIndice = i
                        Exit For
                    End If

                Next
            Else
                Info.Text = "Le groupe sélectionné ou l'identifiant sélectionné n'existe pas"
                SelID.Text = ""
            End If
        Else
            Info.Text = "Le groupe sélectionné ou l'identifiant sélectionné n'existe pas"
            SelID.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Creates a group named AddGR.Text, which must be non-empty and unused. A fresh MyVilles is
    ''' edited in the properties dialog while this window is hidden. Only on OK are the properties
    ''' applied and the group added; Cancel disposes the dialog and its copy and leaves the
    ''' collection unchanged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mCC.Mode = Fonctions.ModificationMode.DessinVilles Then Button3_Click(Nothing, Nothing)
        If mVilles.CleExiste(AddGR.Text) = False AndAlso AddGR.Text <> "" Then


            Dim VILLESLiaisons As MyVilles
            Dim VillesProprietes As DessinVillesProprietes

            VILLESLiaisons = New MyVilles
            VillesProprietes = New DessinVillesProprietes(mCC.mCarte, VILLESLiaisons)
            Me.Visible = False
            If VillesProprietes.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' The dialog edits its own mVilles, so its properties are copied into the new
                ' group before that copy is disposed.
                VILLESLiaisons.GetProprietesFromVilles(VillesProprietes.mVilles)
                VILLESLiaisons.LabelCouche = VillesProprietes.LabelCouche.Text
                VillesProprietes.mVilles.Dispose()
                Me.Visible = True
            Else
                VillesProprietes.mVilles.Dispose()
                VillesProprietes.Dispose()
                Me.Visible = True
                Exit Sub
            End If
            ' The group is linked to the map before it joins the collection. It then becomes the
            ' selection, so ReInitLGR shows it.
            VILLESLiaisons.SetParentCarte(mCC.mCarte)
            Info.Text = "Le groupe de points a été ajouté"
            mVilles.Add(AddGR.Text, VILLESLiaisons)

            SelGR.Text = AddGR.Text
            SelID.Text = ""
            AddID.Text = ""
            ReInitLGR()
        Else
            Info.Text = "Le groupe de points existe déjà"
        End If
    End Sub
    ''' <summary>
    ''' Uses the same properties dialog for the selected group. On OK the edited copy's properties
    ''' are applied and the map is redrawn.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mVilles.CleExiste(SelGR.Text) = False Then Exit Sub
        Dim VillesProprietes As DessinVillesProprietes

        VillesProprietes = New DessinVillesProprietes(mCC.mCarte, mVilles.Item(SelGR.Text))
        Me.Visible = False
        If VillesProprietes.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mVilles.Item(SelGR.Text).GetProprietesFromVilles(VillesProprietes.mVilles)
            VillesProprietes.mVilles.Dispose()
            Redraw()
        End If
        VillesProprietes.Close()
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Deletion needs confirmation. After removal the selection fields are cleared and the map is
    ''' redrawn so the group's points disappear.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If mVilles.CleExiste(SelGR.Text) Then
            If MsgBox("Etes-vous sûr de vouloir supprimer le groupe " + SelGR.Text + " ?", MsgBoxStyle.OkCancel, "Suppression du groupe " + SelGR.Text) = MsgBoxResult.Ok Then
                mVilles.Remove(SelGR.Text)
                mCC.BindNomGroupes()
                Info.Text = "Le groupe de points a été supprimé"
                ReInitLGR()

                SelGR.Text = ""
                SelID.Text = ""
                AddID.Text = ""
                Redraw()
            Else
                Info.Text = "Le groupe de points n'a pas été supprimé"
            End If
        Else
            Info.Text = "Le groupe de points n'a pas été supprimé"
        End If

    End Sub

    ''' <summary>
    ''' Adds a point with a new, non-empty ID that is unique in the group. It is flagged IsDessine
    ''' because it still has to be positioned on the map. SelID is set before ReInitLID so the list
    ''' lands on the new ID.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mCC.Mode = Fonctions.ModificationMode.DessinVilles Then Button3_Click(Nothing, Nothing)
        Dim mPoint As MyVille

        If mVilles.CleExiste(SelGR.Text) Then
            If mVilles.Item(SelGR.Text).ItemExiste(AddID.Text) = False And Not AddID.Text = "" Then
                Info.Text = "L'identifiant associé au groupe de réseaux " & SelGR.Text & " a bien été ajouté"
                If IsMessage.Checked Then MsgBox("Vous devez maintenant dessiner le point en cliquant sur le bouton 'Positionner le points'.", MsgBoxStyle.Information, "Dessin de point")


                mPoint = New MyVille
                mPoint.IsDessine = True
                mPoint.ID = AddID.Text


                SelID.Text = AddID.Text
                mVilles.Item(SelGR.Text).Add(mPoint)
                ReInitLID()

            ElseIf AddID.Text = "" Then
                Info.Text = "L'identifiant sélectionné ne doit pas être vide"
            Else
                Info.Text = "L'identifiant sélectionné existe déjà"

            End If
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
        End If
    End Sub

    ''' <summary>
    ''' Removing a point also sets IsRecreerSelrazo to False on its group before the list and map
    ''' are refreshed.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        If mVilles.CleExiste(SelGR.Text) Then
            If mVilles.Item(SelGR.Text).ItemExiste(SelID.Text) Then
                Info.Text = "L'identifiant " & SelID.Text & " associé au groupe de points " & SelGR.Text & " a bien été supprimé"
                mVilles.Item(SelGR.Text).Remove(SelID.Text)
                mVilles.Item(SelGR.Text).IsRecreerSelrazo = False
                ReInitLID()
                Redraw()
            Else
                Info.Text = "L'identifiant sélectionné n'existe pas"
            End If
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
        End If
    End Sub

    ''' <summary>
    ''' Renaming requires an existing selected group and a non-empty, unused new name; otherwise
    ''' nothing happens. The group is cloned, removed and re-added under the new key. Because SelGR
    ''' still holds the old name, ReInitLGR then falls back to the first group.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If mVilles.CleExiste(SelGR.Text) Then
            If AddGR.Text <> "" Then
                If mVilles.CleExiste(AddGR.Text) = False Then
                    If MsgBox("Etes-vous sûr de vouloir renommer le groupe " + SelGR.Text + "en " + AddGR.Text + " ?", MsgBoxStyle.OkCancel, "Renommer le groupe " + SelGR.Text) = MsgBoxResult.Ok Then
                        Dim mGR As MyVilles

                        mGR = mVilles.Item(SelGR.Text).Clone
                        mVilles.Remove(SelGR.Text)
                        mVilles.Add(AddGR.Text, mGR)
                        mCC.BindNomGroupes()
                        ReInitLGR()
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Changes a point's ID in place when the new ID is non-empty and unused in that group. Failed
    ''' checks change nothing and show no message.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If mVilles.CleExiste(SelGR.Text) Then
            Dim mGR As MyVilles
            mGR = mVilles.Item(SelGR.Text)
            If mGR.ItemExiste(SelID.Text) Then
                If Not AddID.Text = "" Then
                    If Not mGR.ItemExiste(AddID.Text) Then
                        Dim mPoint As MyVille

                        mPoint = mGR.Item(SelID.Text)
                        mPoint.ID = AddID.Text
                        SelID.Text = AddID.Text
                        ReInitLID()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes the selected group to the data panel as a Point-type parent, but only when the group
    ''' has a .selrazo table.
    ''' </summary>
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        If Not mVilles.CleExiste(SelGR.Text) Then Exit Sub
        Dim mGR As MyVilles
        mGR = mVilles.Item(SelGR.Text)
        ' A layer can be activated only for a group that has a .selrazo table.
        If Not mGR.TaSELRAZO Is Nothing Then
            mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Point.ToString
            mCC.mPanelDC.NomGroupe.Text = SelGR.Text

        Else
            MsgBox("Le groupe " + SelGR.Text + " a été dessiné, les points doivent d'abord être enregistrés au format .msh", MsgBoxStyle.Information, "Activation de calque")
        End If
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        EnregistrerPointsGroupeSous(SelGR.Text)


    End Sub
    ''' <summary>
    ''' If the collection reports that saving failed, nothing else happens. Otherwise the group is
    ''' selected, activated as a layer through Button13_Click, and the map's data is rebound.
    ''' </summary>
    Friend Sub EnregistrerPointsGroupeSous(ByVal NomGR As String)
        If mVilles.EnregistrerGroupeSous(NomGR) = False Then Exit Sub
        SelGR.Text = NomGR
        Button13_Click(Nothing, Nothing)
        mCC.DataBind(False)


    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        OuvreValeursPoints(SelGR.Text)

    End Sub
    ''' <summary>
    ''' Left-joins a values file onto the group's .selrazo attribute table. It requires an ID
    ''' variable (mIDIndex of 0 or more) and an existing table. The join is keyed on the group's ID
    ''' variable name and the ID column chosen in the dialog. The group's variables are then rebuilt
    ''' from the table, and the data views are refreshed.
    ''' </summary>
    Friend Sub OuvreValeursPoints(ByVal NomGr As String)
        If Not mVilles.CleExiste(NomGr) Then Exit Sub
        SelGR.Text = NomGr
        Dim ValeursDialog As SELRAZO.Carte.Formes.Variables.MMTChoixValeur
        Dim mIndID As Integer
        Dim mIndVal As Integer
        Dim NOM As String

        Dim GR As MyVilles = mVilles.Item(NomGr)
        If GR.mIDIndex < 0 Then
            MsgBox("Pour ajouter un fichier de valeurs, vous devez avoir défini une variable comme identifiant pour le groupe de points " & NomGr & ".", MsgBoxStyle.Information, "Ouverture d'un fichier de valeurs")
            Exit Sub
        End If

        Dim Tables As New SELRAZO.Data.MyTable
        ValeursDialog = New SELRAZO.Carte.Formes.Variables.MMTChoixValeur
        ' Cancel returns before any table is opened.
        If ValeursDialog.ShowDialog = DialogResult.Cancel Then Exit Sub


        Tables.Fichier = ValeursDialog.MmtOuvre1.Fichier
        Dim Vars As SELRAZO.Parseur.MyVariables = Tables.VariablesAttributs
        mIndID = Vars.IndiceVariable(ValeursDialog.ID)
        mIndVal = Vars.IndiceVariable(ValeursDialog.Valeur)


        ' Without a table, the join cannot be made; the user is told to save and reopen the map.
        ' The values table is closed before leaving.
        If GR.TaSELRAZO Is Nothing Then
            MsgBox("Aucune table .selrazo n'est associée au fond de carte." + vbCrLf + _
                   "Vous devez enregistrer le fond de carte et le réouvrir", MsgBoxStyle.Exclamation, "Mauvais format")
            Tables.CloseTable()
            Exit Sub
        End If


        ' The ID variable's name is read while the group's table is still open; it becomes the
        ' left-side join key.
        NOM = GR.TaSELRAZO.mVariables.Item(GR.mIDIndex).Nom

        ' Both tables are closed before the join runs. MyFichier gets the map control only for the
        ' duration of the call.
        GR.TaSELRAZO.CloseTable()
        Tables.CloseTable()


        MyFichier.SetHandle(mCC)
        MyFichier.JointureGaucheID(GR, Tables, NOM, ValeursDialog.ID, False)
        MyFichier.RemoveHandle(mCC)

        ' The group's file path is assigned back to itself after the join, and only then are its
        ' attributes read again.
        GR.TaSELRAZO.Fichier = GR.TaSELRAZO.Fichier
        ' Vars is emptied and refilled from the table's current attributes, so it reflects the
        ' table as it stands after the join.
        GR.Vars.Dispose()
        GR.Vars.AddImport(GR.TaSELRAZO.VariablesAttributs)
        mIndID = Vars.IndiceVariable(NOM)
        mIndVal = Vars.IndiceVariable(ValeursDialog.Valeur)
        If mVilles.CleExiste(NomGr) Then

            Dim mGR As MyVilles
            mGR = mVilles.Item(NomGr)
            If Not mGR.TaSELRAZO Is Nothing Then
                mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Point.ToString
                mCC.mPanelDC.NomGroupe.Text = NomGr

            Else
                MsgBox("Le groupe " + NomGr + " a été dessiné, les points doivent d'abord être enregistrés au format .msh", MsgBoxStyle.Information, "Activation de calque")
            End If
        End If

        ' Shows the joined table's file, rebinds the data with True, and then rebinds the data
        ' panel.
        mCC.onAfficheDonnees(mCC, GR.TaSELRAZO.Fichier)
        mCC.DataBind(True)
        mCC.DCBind()

    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        OuvrePointsMSH()


    End Sub
    ''' <summary>
    ''' Loads a .msh file through the map control, starting in the last visited folder. Group names
    ''' and the list are refreshed afterwards; any result other than OK returns first.
    ''' </summary>
    Friend Sub OuvrePointsMSH()
        Dim [OF] As New Windows.Forms.Librairies.OpenFile
        Dim RET As DialogResult

        [OF].InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        [OF].Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
        RET = [OF].ShowDialog
        If RET <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        mCC.AjouteMSH([OF].FileName, "", True)
        mCC.BindNomGroupes()

        ReInitLGR()

    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        Dim [OF] As New Windows.Forms.Librairies.OpenFile
        Dim RET As DialogResult

        [OF].InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        [OF].Filter = "Fichier de formes Cynorel (*.selrazo)|*.selrazo"
        RET = [OF].ShowDialog

        If RET <> System.Windows.Forms.DialogResult.OK Then Exit Sub


        ' Opening the file only redraws the map, so the caller rebinds the names and refreshes the
        ' list itself.
        OuvrePointsSELRAZO([OF].FileName)
        mCC.BindNomGroupes()
        ReInitLGR()

    End Sub
    ''' <summary>
    ''' Loads point positions from a .selrazo file through the map control and then redraws the map.
    ''' </summary>
    Public Sub OuvrePointsSELRAZO(ByVal Path As String)

        mCC.OuvrePositionsVillesSELRAZO(Path, False, False)
        Redraw()

    End Sub

    ''' <summary>
    ''' The merge dialog returns the chosen group names in B. Each name is replaced in place by that
    ''' group's source .msh path, and MyFichier writes the merged file to FDest.Text. For example, B
    ''' = {"G1","G2"} becomes the FichierSourceMSH values of G1 and G2.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        Dim FUSION As FusionMSH
        Dim B As ArrayList
        Dim i As Integer
        Dim CH As String

        FUSION = New FusionMSH(mVilles)

        Me.Visible = False
        If FUSION.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
            Me.Visible = True
            Exit Sub
        End If

        B = FUSION.B
        For i = 0 To B.Count - 1
            CH = mVilles.Item(B.Item(i)).FichierSourceMSH
            B.Item(i) = CH
        Next
        MyFichier.SetHandle(mCC)
        MyFichier.FusionMSH(FUSION.FDest.Text, B)

        MyFichier.RemoveHandle(mCC)
        Me.Visible = True
    End Sub


    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Me.Visible = False
        ' The map is redrawn only when the legend dialog's SetProprietes returns True.
        If mCC.mCarte.mVilles.mLegend.SetProprietes = True Then Redraw()
        Me.Visible = True
    End Sub
    ''' <summary>
    ''' Redraws the point layer and then the final map bitmap behind a two-step progress bar. It
    ''' then invalidates the drawing surface P so it repaints.
    ''' </summary>
    Private Sub Redraw()
        mCC.InitialiseProgressBar(2)
        mCC.onDemarreProgress()
        mCC.mCarte.RedrawVilles(False)
        mCC.mCarte.RedrawBMPFinal()
        mCC.onFinProgress()
        mCC.P.Invalidate()

    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If mVilles.CleExiste(SelGR.Text) = False Then
            Info.Text = "Le groupe sélectionné n'existe pas"
            Exit Sub
        End If

        ' Opens the identifier editor as a modeless window for the selected group and passes it
        ' this window. This window is hidden here and not shown again.
        Dim DessinVillesID As New DessinVillesIdentifiants(Me, mCC.AppliForm, mCC, mVilles.Item(SelGR.Text))
        Me.Visible = False
        DessinVillesID.Show()
    End Sub
    ''' <summary>
    ''' The other handlers call this with Nothing arguments before changing groups or the selection
    ''' whenever the map is in DessinVilles mode.
    ''' </summary>
    Friend Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click


    End Sub

#Region "Fonctions diverses"
    Private Sub IsLegend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
        ' This guard skips the redraw during SetCarteControl's first call, when the checkbox is
        ' set before mVilles is assigned.
        If mVilles Is Nothing Then Exit Sub
        mVilles.IsLegend = IsLegend.Checked
        Redraw()
    End Sub
    Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
        If mVilles Is Nothing Then Exit Sub
        mVilles.IsDrawOnlyIntersect = IsDrawOnlyIntersect.Checked
        Redraw()


    End Sub

    ''' <summary>
    ''' Opens diagram settings for the selected group. On OK it runs the same redraw sequence as
    ''' Redraw, then closes the dialog.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim Diag As Diagrammes.DiagrammeVSUP
        If mVilles.CleExiste(SelGR.Text) = False Then
            Info.Text = "Le groupe sélectionné n'existe pas"
            Exit Sub
        End If
        Diag = New Dessin.Diagrammes.DiagrammeVSUP(mCC.mCarte, mVilles.Item(SelGR.Text))
        Me.Visible = False
        If Diag.ShowDialog <> System.Windows.Forms.DialogResult.OK Then
            Diag.Close()
            Me.Visible = True
            Exit Sub
        End If
        mCC.InitialiseProgressBar(2)
        mCC.onDemarreProgress()
        mCC.mCarte.RedrawVilles(False)
        mCC.mCarte.RedrawBMPFinal()
        mCC.onFinProgress()
        mCC.P.Invalidate()
        Diag.Close()
        Me.Visible = True

    End Sub
#End Region

    ''' <summary>
    ''' Leaves drawing mode by setting the map to Normal and repainting it before the window closes.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        mCC.Mode = Fonctions.ModificationMode.Normal
        mCC.Invalidate()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Forwards compile requests unchanged to the map control.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        mCC.onCompile(Code, Silent, Forced)
    End Sub


End Class
End Namespace
