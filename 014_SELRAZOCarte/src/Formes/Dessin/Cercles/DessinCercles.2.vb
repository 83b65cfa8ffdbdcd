' A tool window for managing the circle groups of the map owned by a CartesControl. It lists the
' groups and their identifiers; it adds, renames and deletes groups; it renames or removes single
' identifiers; it edits properties, opens and saves .msh files, and joins a value file onto a
' group's table. Every handler shares the group dictionary mCercles and uses the SelGR and SelID
' controls as the current group name and identifier, checking them with CleExiste or ItemExiste
' before acting. After the dictionary changes, ReInitLGR rebuilds the group list, and handlers
' that change the drawing end with Redraw.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Config
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Data
Imports SELRAZO.Parseur

Namespace Formes.Dessin.Cercles
Public Class DessinCercles
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Map control that owns the map, its circle groups, the drawing mode, the progress bar and the
    ''' layer panel; every redraw and rebind goes through it.
    ''' </summary>
    Private mCC As SELRAZO.Carte.CartesControl
    ''' <summary>
    ''' The map's circle group dictionary, read once from mCC.mCarte.mCercles in the constructor. It
    ''' is Nothing while InitializeComponent runs, which the CheckedChanged handlers test for.
    ''' </summary>
    Friend mCercles As MyGroupesCercles
    ''' <summary>
    ''' Kept only to be passed on to the identifier form opened by Button2.
    ''' </summary>
    Private mAppliForm As Object

    ''' <summary>
    ''' Appliform is typed Object, so assigning it to Owner is converted at run time and only
    ''' succeeds when it is a Form. Owner plus TopMost keeps this tool window above the application
    ''' window.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mCC = CC
        mCercles = mCC.mCarte.mCercles
        mAppliForm = Appliform
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

    Private Sub DessinCercles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' When the stored value differs from the designer default, setting Checked raises the
        ' CheckedChanged handlers below. They write the same value back and redraw.
        IsDrawOnlyIntersect.Checked = mCC.mCarte.mCercles.IsDrawOnlyIntersect
        IsLegend.Checked = mCC.mCarte.mCercles.IsLegend
        Init()
    End Sub

    Friend Sub Init()
        ReInitLGR()
    End Sub

    ''' <summary>
    ''' Rebuilds the group list from the dictionary's keys and keeps the current group if it still
    ''' exists. With at least one group left, it falls back to the first one; with none,
    ''' ListeGR.Text is left unchanged.
    ''' </summary>
    Friend Sub ReInitLGR()
        Dim entry As DictionaryEntry
        ListeGR.Items.Clear()
        ' The dictionary enumerates DictionaryEntry items, so each Key is a group name.
        For Each entry In mCC.mCarte.mCercles
            ListeGR.Items.Add(entry.Key)
        Next entry
        If mCercles.CleExiste(SelGR.Text) Then
            ListeGR.Text = SelGR.Text
        Else
            If ListeGR.Items.Count > 0 Then ListeGR.Text = ListeGR.Items(0)
        End If
        mCC.BindNomGroupes()
    End Sub

    ''' <summary>
    ''' Rebuilds the identifier list of the group named in SelGR, in the group's own index order.
    ''' When SelGR names no group, nothing happens and the old identifiers stay listed.
    ''' </summary>
    Friend Sub ReInitLID()
        If mCercles.CleExiste(SelGR.Text) Then
            Dim group As MyCercles
            group = mCercles.Item(SelGR.Text)
            Dim i As Integer
            ListeID.Items.Clear()
            For i = 0 To group.Count - 1
                ListeID.Items.Add(group.Item(i).ID)
            Next
            If group.ItemExiste(SelID.Text) Then
                ListeID.Text = SelID.Text
            Else
                If group.Count > 0 Then ListeID.Text = ListeID.Items(0)
            End If
        End If
    End Sub

    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        ' A typed name that matches no group clears SelGR, so later handlers that test
        ' CleExiste(SelGR.Text) do nothing.
        If mCercles.CleExiste(ListeGR.Text) Then
            SelGR.Text = ListeGR.Text
            ReInitLID()
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
            SelGR.Text = ""
        End If
    End Sub

    Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If mCercles.CleExiste(SelGR.Text) Then
            Dim group As MyCercles
            group = mCercles.Item(SelGR.Text)
            If group.ItemExiste(ListeID.Text) Then
                SelID.Text = ListeID.Text
                Dim i As Integer
                ' Linear scan that turns the chosen identifier into its index in the group,
                ' stopping at the first match. For example, with IDs A, B and C, choosing B sets
                ' mSelectedIndice to 1.
                For i = 0 To group.Count - 1
                    If SelID.Text = group.Item(i).ID Then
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
    ''' The new group name comes from AddGR and must not already be a key. The group is built empty,
    ''' filled from the properties dialog, and only stored in the dictionary when the dialog returns
    ''' OK.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not mCercles.CleExiste(AddGR.Text) Then
            Dim group As New MyCercles
            Dim form As New DessinCerclesProprietes(mCC.mCarte, group)
            Me.Visible = False
            ' On OK the edited properties are copied from the dialog's own group, which is then
            ' disposed. On any other result the method returns before anything is added.
            If form.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                group.GetProprietesFromCercles(form.mCercles)
                form.mCercles.Dispose()
                Me.Visible = True
            Else
                Me.Visible = True
                Exit Sub
            End If
            ' The parent map is set before the group is added to the dictionary and the lists are
            ' rebuilt.
            group.SetParentCarte(mCC.mCarte)
            Info.Text = "Le groupe d'objets a été ajouté"
            mCercles.Add(AddGR.Text, group)
            SelGR.Text = AddGR.Text
            SelID.Text = ""
            AddID.Text = ""
            ReInitLGR()
        Else
            Info.Text = "Le groupe d'objets existe déjà"
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected group after confirmation. It resets the drawing mode to Normal and
    ''' clears the control's selection first, so nothing stays selected in the removed group.
    ''' </summary>
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mCercles.CleExiste(SelGR.Text) Then
            If MsgBox("Etes-vous sûr de vouloir supprimer le groupe " + SelGR.Text + " ?", MsgBoxStyle.OkCancel, "Suppression du groupe " + SelGR.Text) = MsgBoxResult.Ok Then
                mCercles.Remove(SelGR.Text)
                mCC.Mode = Fonctions.ModificationMode.Normal
                mCC.ClearSelected()
                mCC.BindNomGroupes()
                Info.Text = "Le groupe d'objets a été supprimé"
                ReInitLGR()
                ' ReInitLGR may have just selected another group; clearing SelGR afterwards makes
                ' Redraw take its branch that redraws all circles instead of a single group.
                SelGR.Text = ""
                SelID.Text = ""
                AddID.Text = ""
                Redraw()
            Else
                Info.Text = "Le groupe d'objets n'a pas été supprimé"
            End If
        Else
            Info.Text = "Le groupe d'objets n'a pas été supprimé"
        End If
    End Sub

    ''' <summary>
    ''' The properties dialog receives the stored group itself. Properties are copied back and the
    ''' group redrawn only on OK; either way the window is shown again.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mCercles.CleExiste(SelGR.Text) Then
            Dim form As New DessinCerclesProprietes(mCC.mCarte, mCercles.Item(SelGR.Text))
            Me.Visible = False
            If form.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                mCercles.Item(SelGR.Text).GetProprietesFromCercles(form.mCercles)
                form.mCercles.Dispose()
                Redraw()
            End If
            form.Close()
            Me.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The identifier editor is opened non-modally and is given this form, then this window is
    ''' hidden.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mCercles.CleExiste(SelGR.Text) Then
            Dim form As New DessinCerclesIdentifiant(Me, mAppliForm, mCC, mCercles.Item(SelGR.Text))
            form.Show()
            Me.Visible = False
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mCercles.CleExiste(SelGR.Text) Then
            If mCercles.Item(SelGR.Text).ItemExiste(SelID.Text) Then
                Info.Text = "L'identifiant " + SelID.Text + " associé au groupe d'objets " + SelGR.Text + " a bien été supprimé"
                ' The identifier is removed first; the group's IsRecreerSelrazo flag is then set
                ' to False before the identifier list is rebuilt.
                mCercles.Item(SelGR.Text).Remove(SelID.Text)
                mCercles.Item(SelGR.Text).IsRecreerSelrazo = False
                ReInitLID()
                ' ReInitLID may select another identifier of the group. Clearing it leaves nothing
                ' selected.
                ListeID.Text = ""
                Redraw()
            Else
                Info.Text = "L'identifiant sélectionné n'existe pas"
            End If
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
        End If
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' Renaming needs an existing selected group and a non-empty target name that is not yet a
        ' key.
        If mCercles.CleExiste(SelGR.Text) AndAlso AddGR.Text <> "" AndAlso Not mCercles.CleExiste(AddGR.Text) Then
            If MsgBox("Etes-vous sûr de vouloir renommer le groupe " + SelGR.Text + "en " + AddGR.Text + " ?", MsgBoxStyle.OkCancel, "Renommer le groupe " + SelGR.Text) = MsgBoxResult.Ok Then
                ' A clone is taken before the old key is removed and is then stored under the new
                ' name. The lists are rebound and the new name selected, so the list handler moves
                ' SelGR to it.
                Dim group As MyCercles = mCercles.Item(SelGR.Text).Clone
                mCercles.Remove(SelGR.Text)
                mCercles.Add(AddGR.Text, group)
                mCC.BindNomGroupes()
                ReInitLGR()
                ListeGR.Text = AddGR.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renames one identifier in place. The item's ID is changed only when the old ID exists, the
    ''' new one is non-empty and no other item in the group already uses it.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If mCercles.CleExiste(SelGR.Text) Then
            Dim group As MyCercles = mCercles.Item(SelGR.Text)
            If group.ItemExiste(SelID.Text) AndAlso AddID.Text <> "" AndAlso Not group.ItemExiste(AddID.Text) Then
                Dim item As MyCercle = group.Item(SelID.Text)
                item.ID = AddID.Text
                ReInitLID()
                ListeID.Text = AddID.Text
            End If

        End If
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        If mCercles.CleExiste(SelGR.Text) Then
            Dim group As MyCercles = mCercles.Item(SelGR.Text)
            ' Only groups with a TaSELRAZO table can be activated as a layer. Groups drawn in this
            ' dialog have none until saved as .msh.
            If Not group.TaSELRAZO Is Nothing Then
                ' Activating writes the group type and group name into the layer panel's two
                ' fields.
                mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Cercle.ToString
                mCC.mPanelDC.NomGroupe.Text = SelGR.Text
            Else
                MsgBox("Le groupe " + SelGR.Text + " a été dessiné, les cercles doivent d'abord être enregistrés au format .msh", MsgBoxStyle.Information, "Activation de calque")
            End If
        End If
    End Sub


    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        EnregistrerCerclesGroupeSous(SelGR.Text)
    End Sub

    ''' <summary>
    ''' Saves the named group through EnregistrerGroupeSous. Only on success does it select that
    ''' group, activate it as a layer through the Button12 handler (which ignores its arguments),
    ''' and rebind the control's data with False.
    ''' </summary>
    Friend Sub EnregistrerCerclesGroupeSous(NomGR As String)
        If mCercles.EnregistrerGroupeSous(NomGR) Then
            SelGR.Text = NomGR
            Button12_Click(Nothing, Nothing)
            mCC.DataBind(False)
        End If
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        OuvreCerclesMSH()
    End Sub

    ''' <summary>
    ''' The file dialog starts in the last visited directory from the configuration. After AjouteMSH
    ''' loads the chosen .msh, both the control's group names and this list are refreshed.
    ''' </summary>
    Friend Sub OuvreCerclesMSH()
        Dim FDialog As New SELRAZO.Windows.Forms.Librairies.OpenFile
        FDialog.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        FDialog.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
        If FDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mCC.AjouteMSH(FDialog.FileName, "", True)
            mCC.BindNomGroupes()
            ReInitLGR()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        OuvreValeursCercles(SelGR.Text)
    End Sub

    ''' <summary>
    ''' Joins a value file onto a group's attribute table. The group must have an identifier
    ''' variable (mIDIndex not negative); otherwise the method stops with a message.
    ''' </summary>
    Friend Sub OuvreValeursCercles(NomGr As String)
        If Not mCercles.CleExiste(NomGr) Then Exit Sub
        SelGR.Text = NomGr
        Dim group As MyCercles
        group = mCercles(NomGr)
        If group.mIDIndex < 0 Then
            MsgBox("Pour ajouter un fichier de valeurs, vous devez avoir défini une variable comme identifiant pour le groupe de Cercles " + NomGr + ".", MsgBoxStyle.Information, "Ouverture d'un fichier de valeurs")
            Exit Sub
        End If
        Dim NouvelleTable As MyTable
        NouvelleTable = New MyTable
        Dim form As New Formes.Variables.MMTChoixValeur
        ' The dialog returns the value file plus the names of its ID column and value column;
        ' Cancel leaves the group untouched.
        If form.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        NouvelleTable.Fichier = form.MmtOuvre1.Fichier
        Dim vars As MyVariables
        vars = NouvelleTable.VariablesAttributs
        Dim I1, I2 As Integer
        I1 = vars.IndiceVariable(form.ID)
        I2 = vars.IndiceVariable(form.Valeur)
        'fusionne les données
        'NOUVEAU 28/06/2007 - crée de fausses relations à partir de la table SELRAZO avec les chaines correspondantes
        If group.TaSELRAZO Is Nothing Then
            MsgBox("Aucune table .selrazo n'est associée au fond de carte." + vbCrLf + "Vous devez enregistrer le fond de carte et le réouvrir", MsgBoxStyle.Exclamation, "Mauvais format")
            group.TaSELRAZO = New MyTable
            group.TaSELRAZO.Fichier = NouvelleTable.Fichier
        End If
        Dim NomTa As String
        ' NomTa is the name of the group's identifier column; it is used as the join key on the
        ' group side, with form.ID as the key in the value file.
        NomTa = group.TaSELRAZO.mVariables(CInt(group.mIDIndex)).Nom
        ' Both tables are closed before the join, which MyFichier runs between SetHandle and
        ' RemoveHandle on mCC.
        group.TaSELRAZO.CloseTable()
        NouvelleTable.CloseTable()
        MyFichier.SetHandle(mCC)
        MyFichier.JointureGaucheID(group, NouvelleTable, NomTa, form.ID, False)
        MyFichier.RemoveHandle(mCC)
        group.TaSELRAZO.Fichier = group.TaSELRAZO.Fichier
        '/MAJ 04/03/2009
        group.Vars.Dispose()
        group.Vars.AddImport(group.TaSELRAZO.VariablesAttributs)
        I1 = vars.IndiceVariable(NomTa)
        I2 = vars.IndiceVariable(form.Valeur)

        ' After the join the group is activated as a layer, its table is shown, and the control's
        ' data are rebound with True.
        Button12_Click(Nothing, Nothing)


        mCC.onAfficheDonnees(mCC, group.TaSELRAZO.Fichier)
        mCC.DataBind(True)
        mCC.DCBind()
    End Sub

    ''' <summary>
    ''' Opens the merge assistant on the groups. The list it returns holds group names, which are
    ''' used as keys and replaced in place by each group's FichierSourceMSH path before FusionMSH
    ''' writes to the destination typed in the assistant.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Form As New Formes.Assistants.FusionMSH(mCercles)
        Me.Visible = False
        If Form.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim B As ArrayList = Form.B
            For i As Integer = 0 To B.Count - 1
                Dim s As String = mCercles.Item(B(i)).FichierSourceMSH
                B(i) = s
            Next
            MyFichier.SetHandle(mCC)
            MyFichier.FusionMSH(Form.FDest.Text, B)
            MyFichier.RemoveHandle(mCC)
        End If
        Me.Visible = True
    End Sub


    ''' <summary>
    ''' Opens the diagram dialog for the selected group. On OK it redraws the group's diagrams and
    ''' their legend, then the final map bitmap, with a three-step progress bar around the work.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim group As MyCercles
        If mCercles.CleExiste(SelGR.Text) Then
            group = mCercles.Item(SelGR.Text)
            Dim form As New Dessin.Diagrammes.DiagrammeVSUP(mCC.mCarte, mCercles.Item(SelGR.Text))
            Me.Visible = False
            If form.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                'MAJ DES DONNEES
                mCC.InitialiseProgressBar(3)
                mCC.onDemarreProgress()
                group.RedrawDiagrammes()
                group.RedrawLegendeDiagrammes()
                mCC.mCarte.RedrawBMPFinal()
                mCC.onFinProgress()
                mCC.P.Invalidate()
            End If
            form.Close()
            Me.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Redraws the selected group and the circle legend when SelGR names a group. Otherwise it
    ''' redraws all circles through RedrawCercles(False). Both branches then rebuild the final
    ''' bitmap and invalidate mCC.P.
    ''' </summary>
    Friend Sub Redraw()
        If mCercles.CleExiste(SelGR.Text) Then
            Dim group As MyCercles = mCercles.Item(SelGR.Text)
            mCC.InitialiseProgressBar(3)
            mCC.onDemarreProgress()
            group.Redraw()
            mCercles.RedrawLegende()
            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()
            mCC.P.Invalidate()
        Else
            mCC.InitialiseProgressBar(3)
            mCC.onDemarreProgress()
            mCC.mCarte.RedrawCercles(False)
            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()
            mCC.P.Invalidate()
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Leaving the window puts the control back in Normal mode so no circle editing mode stays
        ' active.
        mCC.Mode = Fonctions.ModificationMode.Normal
        mCC.P.Invalidate()
        Me.Close()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Me.Visible = False
        ' SetProprietes reports whether the legend changed; only then is the map redrawn.
        If mCC.mCarte.mCercles.mLegend.SetProprietes Then
            Redraw()
        End If
        Me.Visible = True
    End Sub

    
    Private Sub IsLegend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
        ' This guard is needed because CheckedChanged can fire during InitializeComponent, before
        ' the constructor assigns mCercles.
        If mCercles IsNot Nothing Then
            mCercles.IsLegend = IsLegend.Checked
            Redraw()
        End If
    End Sub

    Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
        If mCercles IsNot Nothing Then
            mCercles.IsDrawOnlyIntersect = IsDrawOnlyIntersect.Checked
            Redraw()
        End If
    End Sub
    ''' <summary>
    ''' Forwards the code and both flags unchanged to mCC.onCompile.
    ''' </summary>
    Public Sub onCompile(Code As String, Silent As Boolean, Forced As Boolean)
        mCC.onCompile(Code, Silent, Forced)
    End Sub
End Class
End Namespace
