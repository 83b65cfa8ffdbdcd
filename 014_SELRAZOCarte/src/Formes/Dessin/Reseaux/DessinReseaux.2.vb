' Tool window for managing the map's network groups and the identifiers inside them, all held in
' the collection shared with the map through mCC.mCarte.mReseaux. The text boxes SelGR and SelID
' hold the current group and identifier. ReInitLGR and ReInitLID rebuild the two lists from the
' collection, and the lists' selection handlers copy the choice back into SelGR and SelID and push
' the group name to mCC.mPanelDC. Group settings, drawing, diagrams and merging run in other
' windows while this one is hidden. Changes usually end in Redraw, which regenerates the affected
' bitmaps and invalidates the display. The .msh commands open, save, activate and join value
' tables onto a group through its TaSELRAZO table.
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Parseur
Imports SELRAZO.Carte.Base
Imports SELRAZO.Data

Namespace Formes.Dessin.Reseaux
    Public Class DessinReseaux
        Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
        Private mCC As CartesControl
        ''' <summary>
        ''' Holds the same collection object as mCC.mCarte.mReseaux, assigned once in the
        ''' constructor; every lookup here is by the group name in SelGR.
        ''' </summary>
        Friend mReseaux As MyGroupesReseaux
        ''' <summary>
        ''' Untyped, so it is Object; it is passed on unchanged to each DessinReseauxIdentifiant
        ''' window.
        ''' </summary>
        Private mAppliForm

        Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)
            MyBase.New()
            Me.InitializeComponent()
            Me.mCC = CC
            ' InitializeComponent runs before this assignment, so any check-box event raised while
            ' the designer code runs sees mReseaux as Nothing; the CheckedChanged handlers guard
            ' against that.
            mReseaux = mCC.mCarte.mReseaux
            mAppliForm = Appliform
            Me.TopMost = True
            ' Owner is a Form property, so Appliform must be a Form at run time or this late-bound
            ' assignment fails.
            Me.Owner = Appliform
        End Sub


#Region "Procédure d'initialisation"
        Private Sub DessinReseaux_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Setting Checked to a value other than the current one raises CheckedChanged, so
            ' loading a true flag also writes it back and triggers a Redraw.
            Me.IsDrawOnlyIntersect.Checked = mCC.mCarte.mReseaux.IsDrawOnlyIntersect
            Me.IsLegend.Checked = mCC.mCarte.mReseaux.IsLegend
            Init()
        End Sub

        Friend Sub Init()
            ReInitLGR()
        End Sub

        Friend Sub ReInitLGR()
            Me.ListeGR.Items.Clear()
            ' The collection enumerates DictionaryEntry pairs; only the keys, which are the group
            ' names, go into the list.
            Dim de As DictionaryEntry : Dim e = mCC.mCarte.mReseaux.GetEnumerator
            While e.MoveNext : de = e.Current : Me.ListeGR.Items.Add(de.Key) : End While
            ' Keeps the current group selected if it still exists after a rebuild; otherwise it
            ' falls back to the first group, and with no groups at all nothing is selected and
            ' SelGR is left unchanged.
            If mReseaux.CleExiste(Me.SelGR.Text) Then
                Me.ListeGR.Text = Me.SelGR.Text
            ElseIf ListeGR.Items.Count > 0 Then
                Me.ListeGR.Text = Me.ListeGR.Items(0)
            End If
            ' The map control's list of group names is refreshed every time this list is rebuilt.
            mCC.BindNomGroupes()
        End Sub

        Friend Sub ReInitLID()
            Dim Reseau As MyReseaux = mReseaux.Item(Me.SelGR.Text)
            ' When SelGR names no group, the identifier list is not cleared and keeps its previous
            ' entries.
            If Not Reseau Is Nothing Then

                Me.ListeID.Items.Clear()
                Dim i As Integer
                For i = 0 To Reseau.Count - 1
                    Me.ListeID.Items.Add(Reseau.Item(i).ID)
                Next
                ' Same rule as for groups: the previous identifier stays selected if it is still
                ' in the group, otherwise the first one is chosen.
                If Reseau.ItemExiste(Me.SelID.Text) Then
                    Me.ListeID.Text = Me.SelID.Text
                ElseIf Reseau.Count > 0 Then
                    Me.ListeID.Text = Me.ListeID.Items(0)
                End If
            End If
        End Sub

        Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
            If mReseaux.CleExiste(Me.ListeGR.Text) Then
                Me.SelGR.Text = Me.ListeGR.Text
                ' Points the data panel at a network group with this name, the same two
                ' assignments Button12_Click makes.
                mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Reseau.ToString
                mCC.mPanelDC.NomGroupe.Text = Me.SelGR.Text
                ReInitLID()
            Else
                Me.Info.Text = "Le groupe sélectionné n'existe pas"
                Me.SelGR.Text = ""
            End If
        End Sub

        Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
            If mReseaux.CleExiste(Me.SelGR.Text) Then
                Dim Reseau As MyReseaux = mReseaux.Item(Me.SelGR.Text)
                ' OpenPTS is called on the group before the identifier is checked, on every
                ' selection change.
                Reseau.OpenPTS()
                If Reseau.ItemExiste(Me.ListeID.Text) Then
                    Me.SelID.Text = Me.ListeID.Text
                    Dim i As Integer
                    ' Linear search for the position of the identifier: with IDs "A", "B", "C" and
                    ' "B" selected, mSelectedIndice becomes 1.
                    For i = 0 To Reseau.Count - 1
                        If Me.SelID.Text = Reseau.Item(i).ID Then
                            mCC.mSelectedIndice = i : Exit For
                        End If
                    Next
                    mCC.P.Invalidate()
                    Return
                End If
            End If
            ' Reached from every failed check above, because the success path returns early.
            Me.Info.Text = "Le groupe sélectionné ou l'identifiant sélectionné n'existe pas"
            Me.SelID.Text = ""
        End Sub
#End Region

#Region "Bouton de gestion de groupe : Supprimer, Modifier, Paramétrer la légende ...."
        'Ajouter un groupe
        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            ' A group name must be non-empty and not already a key before the properties dialog is
            ' even opened.
            If Me.AddGR.Text = "" Then Me.Info.Text = "Le nom du groupe ne doit pas être vide" : Return
            If mReseaux.CleExiste(Me.AddGR.Text) Then Me.Info.Text = "Le groupe de réseaux existe déjà" : Return
            Dim Reseau As New MyReseaux
            ' The dialog edits its own mReseaux object; on OK its properties are copied into the
            ' new group and that object is then disposed.
            Dim frm As New DessinReseauxProprietes(mCC.mCarte, Reseau)
            Me.Visible = False
            If frm.ShowDialog = DialogResult.OK Then
                Reseau.GetProprietesFromReseaux(frm.mReseaux)
                frm.mReseaux.Dispose()
                frm.Dispose()
                Me.Visible = True
            Else
                frm.Dispose()
                ' Cancelling leaves the collection untouched, so no empty group is added.
                Me.Visible = True : Return
            End If
            Reseau.SetParentCarte(mCC.mCarte)
            Me.Info.Text = "Le groupe de réseaux a été ajouté"
            ' The group is added only after its parent map is set and its properties are copied.
            mReseaux.Add(Me.AddGR.Text, Reseau)
            ' Putting the new name in SelGR makes ReInitLGR select the new group.
            SelGR.Text = AddGR.Text : SelID.Text = "" : AddID.Text = "" : ReInitLGR()
        End Sub

        'Propriétés d'un groupe
        Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
            If mReseaux.CleExiste(Me.SelGR.Text) Then
                Dim frm As New DessinReseauxProprietes(mCC.mCarte, mReseaux.Item(Me.SelGR.Text))
                Me.Visible = False
                If frm.ShowDialog = DialogResult.OK Then
                    ' Properties are copied into the existing group rather than replacing it, so
                    ' the collection entry keeps the same object.
                    mReseaux.Item(Me.SelGR.Text).GetProprietesFromReseaux(frm.mReseaux)
                    frm.mReseaux.Dispose()
                    Redraw()
                End If
                frm.Dispose()
                Me.Visible = True
            End If
        End Sub

        'Supprimer un groupe
        Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
            If mReseaux.CleExiste(Me.SelGR.Text) Then
                If MsgBox("Etes-vous sûr de vouloir supprimer le groupe " & Me.SelGR.Text & " ?", MsgBoxStyle.OkCancel, "Suppression du groupe " & Me.SelGR.Text) = MsgBoxResult.Ok Then
                    mReseaux.Remove(Me.SelGR.Text)
                    'Réinitialisation de la couche des réseaux sélectionnés
                    mCC.BindNomGroupes()
                    Me.Info.Text = "Le groupe de réseaux a été supprimé"
                    ' Clearing SelGR before Redraw makes Redraw take its branch that redraws every
                    ' network instead of one group.
                    SelGR.Text = "" : SelID.Text = "" : AddID.Text = ""
                    Redraw()
                    ' With SelGR empty, ReInitLGR falls back to selecting the first remaining
                    ' group, if any.
                    ReInitLGR()
                Else
                    Me.Info.Text = "Le groupe de réseaux n'a pas été supprimé"
                End If
            Else
                Me.Info.Text = "Le groupe de réseaux n'a pas été supprimé"
            End If
        End Sub
#End Region

#Region "Bouton de gestion d'identifiant : Supprimer, Modifier, Paramétrer la légende ...."
        'Ajouter un identifiant
        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            If mReseaux.CleExiste(Me.SelGR.Text) Then
                If Not mReseaux.Item(Me.SelGR.Text).ItemExiste(Me.AddID.Text) And (Not Me.AddID.Text = "") Then
                    Me.Info.Text = "L'identifiant associé au groupe de réseaux " & Me.SelGR.Text & " a bien été ajouté"
                    If IsMessage.Checked Then
                        MsgBox("Vous devez maintenant dessiner le réseau en cliquant sur le bouton 'Commencer le dessin du réseau'.", MsgBoxStyle.Information, "Dessin de réseaux")
                    End If
                    Dim Reseau As New MyReseau
                    Reseau.ID = Me.AddID.Text : SelID.Text = AddID.Text
                    mReseaux.Item(Me.SelGR.Text).Add(Reseau)
                    ReInitLID()
                Else
                    If (Me.AddID.Text = "") Then
                        Me.Info.Text = "L'identifiant sélectionné ne doit pas être vide"
                    Else
                        Me.Info.Text = "L'identifiant sélectionné existe déjà"
                    End If
                End If
            Else
                Me.Info.Text = "Le groupe sélectionné n'existe pas"
            End If
        End Sub

        'Supprimer un identifiant
        Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
            If mReseaux.CleExiste(Me.SelGR.Text) Then
                If mReseaux.Item(Me.SelGR.Text).ItemExiste(Me.SelID.Text) Then
                    Me.Info.Text = "L'identifiant " & Me.SelID.Text & " associé au groupe de réseaux " & Me.SelGR.Text & " a bien été supprimé"
                    ' Identifiers are removed by their ID string, not by position.
                    mReseaux.Item(Me.SelGR.Text).Remove(SelID.Text)
                    ' The group is flagged through IsRecreerSelrazo whenever its contents shrink.
                    mReseaux(SelGR.Text).IsRecreerSelrazo = True
                    ' The editing mode returns to Normal after the identifier is gone.
                    mCC.Mode = Fonctions.ModificationMode.Normal
                    ReInitLID()
                    Redraw()
                Else
                    Me.Info.Text = "L'identifiant sélectionné n'existe pas"
                End If
            Else
                Me.Info.Text = "Le groupe sélectionné n'existe pas"
            End If
        End Sub

        'Renommer un groupe
        Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
            ' Renaming requires an existing selected group and a new name that is non-empty and
            ' unused, so no key can be overwritten.
            If mReseaux.CleExiste(Me.SelGR.Text) AndAlso (Not AddGR.Text = "") AndAlso (Not mReseaux.CleExiste(AddGR.Text)) Then
                If MsgBox("Etes-vous sûr de vouloir renommer le groupe " & Me.SelGR.Text & " en " & AddGR.Text & " ?", MsgBoxStyle.OkCancel, "Renommer le groupe " & Me.SelGR.Text) = MsgBoxResult.Ok Then
                    ' The group is cloned, the old key removed and the clone stored under the new
                    ' key.
                    Dim cloneGR As MyReseaux = mReseaux.Item(Me.SelGR.Text).Clone
                    mReseaux.Remove(Me.SelGR.Text)
                    mReseaux.Add(Me.AddGR.Text, cloneGR)
                    mCC.BindNomGroupes()
                    ' SelGR still holds the old name, which is no longer a key, so the list falls
                    ' back to its first group; renaming "Routes" to "Voies" does not by itself
                    ' select "Voies".
                    ReInitLGR()
                End If
            End If
        End Sub

        'Renommer l'identifiant sélectionné
        Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
            If mReseaux.CleExiste(Me.SelGR.Text) Then
                Dim Reseau As MyReseaux = mReseaux.Item(Me.SelGR.Text)
                If Reseau.ItemExiste(Me.SelID.Text) AndAlso (Not AddID.Text = "") AndAlso (Not Reseau.ItemExiste(AddID.Text)) Then
                    ' The identifier is changed by setting ID on the item fetched from the group,
                    ' with no Remove or Add.
                    Dim cloneID As MyReseau = Reseau.Item(Me.SelID.Text)
                    cloneID.ID = Me.AddID.Text
                    ' SelID takes the new identifier first so that ReInitLID can select it after
                    ' the rebuild.
                    SelID.Text = AddID.Text : ReInitLID()
                End If
            End If
        End Sub
#End Region

#Region "Gestion des réseaux par MSH"
        'Afficher la couche associée au groupe de réseaux (transforme en calque)
        Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
            If mReseaux.CleExiste(Me.SelGR.Text) Then
                Dim Reseau As MyReseaux = mReseaux.Item(Me.SelGR.Text)
                ' Activation needs TaSELRAZO, which a group only has once it has been saved as
                ' .msh.
                If Not Reseau.TaSELRAZO Is Nothing Then
                    mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Reseau.ToString
                    mCC.mPanelDC.NomGroupe.Text = Me.SelGR.Text
                Else
                    MsgBox("Le groupe " & SelGR.Text & " a été dessiné, les réseaux doivent d'abord être enregistrés au format .msh", MsgBoxStyle.Information, "Activation de calque")
                End If
            End If
        End Sub

        'Modifier un réseau existant
        Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            If mReseaux.CleExiste(Me.SelGR.Text) AndAlso mReseaux.Item(Me.SelGR.Text).ItemExiste(Me.SelID.Text) Then
                ' Editing an existing network passes both the group and the selected item;
                ' Button16_Click passes only the group to start a new one.
                Dim DRI As New SELRAZO.Carte.Formes.Dessin.Reseaux.DessinReseauxIdentifiant(Me, Me.mAppliForm, mCC, mReseaux.Item(Me.SelGR.Text), mReseaux.Item(Me.SelGR.Text).Item(Me.SelID.Text))
                DRI.Show()
                ' The identifier window is modeless, so this window is only hidden here and not
                ' shown again by this method.
                Me.Visible = False
            End If
        End Sub

        'Commencer le dessin du réseau
        Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
            If mReseaux.CleExiste(Me.SelGR.Text) Then
                Dim DRI As New DessinReseauxIdentifiant(Me, mAppliForm, mCC, mReseaux.Item(Me.SelGR.Text))
                DRI.Show()
                Me.Visible = False
            End If
        End Sub

        'Enregistrer le groupe de réseaux sous
        Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
            EnregistrerReseauxGroupeSous(Me.SelGR.Text)
        End Sub

        Friend Sub EnregistrerReseauxGroupeSous(ByVal NomGR As String)
            ' Activation and data binding follow only when the save reports success.
            If mReseaux.EnregistrerGroupeSous(NomGR) Then
                SelGR.Text = NomGR
                ' Button12_Click does not use its arguments, so it is called directly to activate
                ' the group just saved.
                Button12_Click(Nothing, Nothing)
                mCC.DataBind(False)
            End If
        End Sub

        'Ouvre un réseau MSH
        Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
            OuvreReseauxMSH()
        End Sub

        Friend Sub OuvreReseauxMSH()
            Dim frmO As New SELRAZO.Windows.Forms.Librairies.OpenFile
            frmO.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            frmO.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
            Dim Res As DialogResult = frmO.ShowDialog
            If Res = System.Windows.Forms.DialogResult.OK Then
                ' The chosen .msh file is loaded through the map control, and the name lists are
                ' then rebuilt so the new groups appear.
                mCC.AjouteMSH(frmO.FileName, "", True)
                mCC.BindNomGroupes()
                ReInitLGR()
            End If
        End Sub


        'Ajoute une valeur à un réseau dont le numéro correspond  pr le nom 
        Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
            OuvreValeursReseaux(SelGR.Text)
        End Sub

        Friend Sub OuvreValeursReseaux(ByVal NomGr As String)
            If Not mReseaux.CleExiste(NomGr) Then Return
            SelGR.Text = NomGr
            Dim Reseau As MyReseaux = mReseaux.Item(NomGr)
            ' The join needs the group's identifier column, so a negative mIDIndex stops here with
            ' a message.
            If Reseau.mIDIndex < 0 Then MsgBox("Pour ajouter un fichier de valeurs, vous devez avoir défini une variable comme identifiant pour le groupe de polygones " & NomGr & ".", MsgBoxStyle.Information, "Ouverture d'un fichier de valeurs") : Exit Sub
            Dim FichierVar As New MyTable
            Dim MMTV As New SELRAZO.Carte.Formes.Variables.MMTChoixValeur
            ' Only Cancel aborts; any other dialog result goes on to read the chosen file.
            If MMTV.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
            FichierVar.Fichier = MMTV.MmtOuvre1.Fichier
            Dim pParser As MyVariables = FichierVar.VariablesAttributs
            'Nouvel indice de variable ajoutée.
            Dim indID As Object = pParser.IndiceVariable(MMTV.ID)
            Dim indValeur As Object = pParser.IndiceVariable(MMTV.Valeur)
            'Opération de jointure
            Dim NomColonneID As String
            ' Without a .selrazo table there is no left side for the join, so the user is warned
            ' and nothing is joined.
            If Reseau.TaSELRAZO Is Nothing Then
                MsgBox("Aucune table .selrazo n'est associée au fond de carte." & vbCrLf & "Vous devez enregistrer le fond de carte et le réouvrir", MsgBoxStyle.Exclamation, "Mauvais format")
                FichierVar.CloseTable() : Exit Sub
            End If

            ' The join key on the group side is the name of the variable at mIDIndex in the
            ' group's table.
            NomColonneID = Reseau.TaSELRAZO.mVariables(Reseau.mIDIndex).Nom
            ' Both tables are closed before the join and only reopened afterwards.
            Reseau.TaSELRAZO.CloseTable()
            FichierVar.CloseTable()

            ' SetHandle and RemoveHandle bracket the join on mCC, the same pairing used around
            ' FusionMSH below.
            Carte.Base.MyFichier.SetHandle(mCC)
            Carte.Base.MyFichier.JointureGaucheID(Reseau, FichierVar, NomColonneID, MMTV.ID, False)
            Carte.Base.MyFichier.RemoveHandle(mCC)

            ' The table was closed before the join; its path is assigned back through the Fichier
            ' property before its variables are read again.
            Reseau.TaSELRAZO.Fichier = Reseau.TaSELRAZO.Fichier
            ' The group's variable list is emptied and rebuilt from the table's attributes so that
            ' it reflects the columns present after the join.
            Reseau.Vars.Dispose()
            Reseau.Vars.AddImport(Reseau.TaSELRAZO.VariablesAttributs)
            indID = pParser.IndiceVariable(NomColonneID)
            indValeur = pParser.IndiceVariable(MMTV.Valeur)
            ' After the join the group is activated, its table is shown through onAfficheDonnees
            ' and the map is rebound.
            Button12_Click(Nothing, Nothing)
            mCC.onAfficheDonnees(mCC, Reseau.TaSELRAZO.Fichier)
            mCC.DataBind(True)
            mCC.DCBind()
        End Sub

        Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
            Dim FusionMSH As New Assistants.FusionMSH(mReseaux)
            Me.Visible = False
            If FusionMSH.ShowDialog = DialogResult.OK Then
                'Va chercher le nom du fichier qui correspond à chaque élément dans la liste.
                Dim cl As ArrayList = FusionMSH.B
                Dim i As Integer
                For i = 0 To cl.Count - 1
                    Dim nomFic As String = Me.mReseaux.Item(CStr(cl(i))).FichierSourceMSH
                    cl(i) = nomFic
                Next
                MyFichier.SetHandle(Me.mCC)
                MyFichier.FusionMSH(FusionMSH.FDest.Text, cl)
                MyFichier.RemoveHandle(Me.mCC)
            End If
            ' The window is shown again whether the merge dialog was confirmed or not.
            Me.Visible = True
        End Sub

        Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
            Me.Visible = False
            ' SetProprietes returns a Boolean; the map is redrawn only when it returns True.
            If mCC.mCarte.mReseaux.mLegend.SetProprietes Then Me.Redraw()
            Me.Visible = True
        End Sub

        Private Sub IsLegend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
            ' The guard covers events raised before the constructor has assigned mReseaux.
            If Not mReseaux Is Nothing Then
                mReseaux.IsLegend = Me.IsLegend.Checked
                Me.Redraw()
            End If
        End Sub

        Private Sub IsSommet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsSommet.CheckedChanged
            If Not mReseaux Is Nothing AndAlso mReseaux.CleExiste(SelGR.Text) Then
                Dim R As MyReseaux = mReseaux.Item(SelGR.Text)
                ' IsSommet is stored on the selected group, whereas IsLegend and
                ' IsDrawOnlyIntersect are stored on the whole collection.
                R.IsSommet = IsSommet.Checked
                Redraw()
            End If
        End Sub
        Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
            If Not mReseaux Is Nothing Then
                mReseaux.IsDrawOnlyIntersect = Me.IsDrawOnlyIntersect.Checked
                Me.Redraw()
            End If
        End Sub

#End Region
#Region "Modules de dessin : Rafraîchir"
        Friend Sub Redraw()
            ' With a group selected, only that group, the legend and the final bitmap are redrawn;
            ' otherwise all networks and the final bitmap are. The progress count, 3 or 2, matches
            ' the number of drawing calls in each branch.
            If mReseaux.CleExiste(SelGR.Text) Then
                Dim R As MyReseaux = mReseaux.Item(SelGR.Text)
                mCC.InitialiseProgressBar(3)
                mCC.onDemarreProgress()
                R.Redraw()
                mReseaux.RedrawLegende()
                mCC.mCarte.RedrawBMPFinal()
                mCC.onFinProgress()
                mCC.P.Invalidate()
            Else
                mCC.InitialiseProgressBar(2)
                mCC.onDemarreProgress()
                mCC.mCarte.RedrawReseaux(False)
                mCC.mCarte.RedrawBMPFinal()
                mCC.onFinProgress()
                mCC.P.Invalidate()
            End If
        End Sub
#End Region
        Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
            ' The editing mode is reset before closing so that the map control does not stay in a
            ' drawing mode.
            mCC.Mode = Fonctions.ModificationMode.Normal
            mCC.Invalidate()
            Me.Close()
        End Sub

        Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            ' Compilation requests are forwarded unchanged to the map control.
            mCC.onCompile(Code, Silent, Forced)
        End Sub

        Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
            Dim dvsup As New SELRAZO.Carte.Formes.Dessin.Diagrammes.DiagrammeVSUP(mCC.mCarte, mReseaux.Item(Me.SelGR.Text))
            Me.Visible = False
            ' The diagram dialog works on the selected group; the map is redrawn only when it
            ' returns OK.
            If dvsup.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.Redraw()
            End If
            dvsup.Close()
            Me.Visible = True
        End Sub
    End Class
End Namespace
