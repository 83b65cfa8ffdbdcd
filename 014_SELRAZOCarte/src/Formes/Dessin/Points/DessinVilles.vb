' Provides a tool window for managing the map's point groups: creating, renaming, deleting and
' styling groups, adding, renaming and removing identifiers inside a group, and loading, saving
' and merging point files. SetCarteControl must be called before any handler, because every member
' works through mCC and mVilles, the map's group collection. The current group and identifier live
' in the SelGR and SelID fields, and the ListeGR and ListeID lists are rebuilt from them by
' ReInitLGR and ReInitLID. Most handlers that change points go through Redraw, which repaints the
' points layer and then the final bitmap.
Imports Selrazo.Carte.Couches
Imports Selrazo.Config

Namespace Formes.Dessin.Points


    Partial Public Class DessinVilles
        Inherits Windows.Forms.MyToolBoxStyle

        ' Carte courante
        Private mCC As CartesControl
        ''' <summary>
        ''' Same object as mCC.mCarte.mListeCouches once SetCarteControl has run; maps a group name
        ''' to its MyVilles.
        ''' </summary>
        Private mVilles As Couches.MyListeCouches

        ' Evènement de compilation
        Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

        ' Constructeur
        Public Sub New(ByVal Appliform As Form)
            ' The window stays above other windows and is owned by the given application form.
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
            TopMost = True
            Owner = Appliform
            'Add any initialization after the InitializeComponent() call

        End Sub

        ' Init
        Friend Sub SetCarteControl(ByVal CC As CartesControl)
            mCC = CC
            ' The checkbox states are loaded before mVilles is assigned, so on the first call
            ' their CheckedChanged handlers find mVilles Nothing and skip the redraw.
            IsDrawOnlyIntersect.Checked = mCC.mCarte.mListeCouches.IsDrawOnlyIntersect
            IsLegend.Checked = mCC.mCarte.mListeCouches.IsLegend

            mVilles = mCC.mCarte.mListeCouches
            ' Links the group collection to the current map before the group list is built.
            mVilles.SetParentCarte(mCC.mCarte)
            Init()
        End Sub

        Friend Sub Init()
            ReInitLGR()
        End Sub

        ' REinit
        Friend Sub ReInitLGR()
            ' Group names are read from the keys of mCC.mCarte.Points, not from mVilles.
            Dim i As DictionaryEntry
            ListeGR.Items.Clear()
            For Each i In mCC.mCarte.Points
                ListeGR.Items.Add(i.Key)
            Next

            ' Keeps the current group if it still exists, otherwise falls back to the first listed
            ' group; with an empty list the text is left unchanged.
            If mVilles.CleExiste(SelGR.Text) Then
                ListeGR.Text = SelGR.Text
            Else
                If ListeGR.Items.Count > 0 Then
                    ListeGR.Text = CStr(ListeGR.Items(0))
                End If
            End If

            ' Refreshes the group names held by the map control after the list is rebuilt.
            mCC.BindNomGroupes()
        End Sub

        Friend Sub ReInitLID()
            ' Assumes SelGR.Text is an existing key; every caller checks CleExiste before calling.
            Dim tmpVilles As MyVilles = mVilles.Item(SelGR.Text)
            Dim i As Integer

            ListeID.Items.Clear()
            For i = 0 To tmpVilles.Count - 1
                ListeID.Items.Add(tmpVilles.Item(i).Identifiant)
            Next

            ' Same rule as for groups: keep the current identifier if the group still has it,
            ' otherwise show the first one.
            If tmpVilles.ItemExiste(SelID.Text) Then
                ListeID.Text = SelID.Text
            Else
                If tmpVilles.Count > 0 Then
                    ListeID.Text = CStr(ListeID.Items(0))
                End If
            End If
        End Sub


        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
        '
        '   GESTION DES GROUPES AMENT AJOUTES
        '
        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
        Private Sub ListeGR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
            ' Before the selection changes, Button3_Click is run while the map is in DessinVilles
            ' mode.
            If mCC.Mode = Fonctions.ModificationMode.DessinVilles Then Button3_Click(Nothing, Nothing)

            ' An unknown group name clears SelGR, and the identifier list is then not rebuilt.
            If mVilles.CleExiste(ListeGR.Text) Then
                SelGR.Text = ListeGR.Text
                ReInitLID()
            Else
                Info.Text = "Le groupe sélectionné n'existe pas"
                SelGR.Text = ""
            End If
        End Sub

        Private Sub ListeID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
            Dim tmpVilles As MyVilles
            Dim I As Integer

            If mCC.Mode = Fonctions.ModificationMode.DessinVilles Then Button3_Click(Nothing, Nothing)

            If mVilles.CleExiste(SelGR.Text) Then
                tmpVilles = mVilles.Item(SelGR.Text)
                If tmpVilles.ItemExiste(ListeID.Text) Then
                    SelID.Text = ListeID.Text

                    ' Stores the position of the identifier in the group for the map control; for
                    ' identifiers P1, P2, P3, choosing P2 gives mSelectedIndice = 1.
                    For I = 0 To tmpVilles.Count - 1
                        If SelID.Text = tmpVilles.Item(I).Identifiant Then
                            mCC.mSelectedIndice = I
                            Exit For
                        End If
                    Next
                    ' Leaves before the fallback below, which is reached whenever the group or
                    ' identifier is missing.
                    Exit Sub
                End If
            End If
            Info.Text = Déclarations.LANGMESSAGES.GetStringByNumber("Carte.133")
            SelID.Text = ""
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            If mCC.Mode = Fonctions.ModificationMode.DessinVilles Then Button3_Click(Nothing, Nothing)

            ' Group names are unique, non-empty keys. An existing name only produces the Carte.132 message.
            If Not mVilles.CleExiste(AddGR.Text) AndAlso AddGR.Text <> "" Then
                ' The new group starts empty and gets its properties only from the dialog's
                ' working copy, which is disposed after copying.
                Dim mTmpVille As New MyVilles
                Dim frmPropVillesDessin As New DessinVillesProprietes(mCC.mCarte, mTmpVille)
                ' The tool window is hidden while the modal dialog is open and shown again on both
                ' outcomes.
                Visible = False
                If frmPropVillesDessin.ShowDialog() = DialogResult.OK Then
                    mTmpVille.GetProprietesFromVilles(frmPropVillesDessin.mVilles)
                    mTmpVille.LabelCouche = frmPropVillesDessin.LabelCouche.Text
                    frmPropVillesDessin.mVilles.Dispose()
                    Visible = True
                Else
                    frmPropVillesDessin.mVilles.Dispose()
                    frmPropVillesDessin.Dispose()
                    Visible = True
                    ' On cancel nothing is added to the collection.
                    Exit Sub
                End If

                ' The parent map is set before the group is added, so it is linked to the map as
                ' soon as it is in the collection.
                mTmpVille.SetParentCarte(mCC.mCarte)
                Info.Text = "Le groupe de points a été ajouté"

                mVilles.Add(AddGR.Text, mTmpVille)
                SelGR.Text = AddGR.Text
                SelID.Text = ""
                AddID.Text = ""

                ReInitLGR()
            Else
                Info.Text = Déclarations.LANGMESSAGES.GetStringByNumber("Carte.132", "GR", AddGR.Text)
            End If
        End Sub

        Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
            If mVilles.CleExiste(SelGR.Text) Then
                ' The dialog receives the live group; changes are copied back from its working
                ' copy only on OK, followed by a redraw.
                Dim frmPropVillesDessin As New DessinVillesProprietes(mCC.mCarte, mVilles.Item(SelGR.Text))
                Visible = False
                If frmPropVillesDessin.ShowDialog() = DialogResult.OK Then
                    mVilles.Item(SelGR.Text).ToVilles.GetProprietesFromVilles(frmPropVillesDessin.mVilles)
                    frmPropVillesDessin.mVilles.Dispose()
                    Redraw()
                End If
                frmPropVillesDessin.Close()
                Visible = True
            End If
        End Sub

        Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
            If mVilles.CleExiste(SelGR.Text) Then
                ' Deletion requires OK on the Carte.128 confirmation, which is given the group
                ' name.
                If Déclarations.LANGMESSAGES.GetOkCancel("Carte.128", "GR", SelGR.Text) = DialogResult.OK Then
                    mVilles.Remove(SelGR.Text)
                    mCC.BindNomGroupes()
                    Info.Text = "Le groupe de points a été supprimé"
                    ' The list is rebuilt while the deleted name is gone, so the first remaining
                    ' group is shown; the selection fields are cleared afterwards.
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

        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
        '
        '   GESTION DES IDENTIFIANTS DES GROUPES AJOUTES
        '
        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            If mCC.Mode = Fonctions.ModificationMode.DessinVilles Then Button3_Click(Nothing, Nothing)

            If mVilles.CleExiste(SelGR.Text) Then
                ' Both conditions are always evaluated with And; an empty AddID gets its own
                ' message below.
                If Not mVilles.Item(SelGR.Text).ItemExiste(AddID.Text) And AddID.Text <> "" Then
                    Info.Text = "L'identifiant associé au groupe de réseaux " & SelGR.Text & " a bien été ajouté"
                    If IsMessage.Checked Then MsgBox("Vous devez maintenant dessiner le point en cliquant sur le bouton 'Positionner le points'.", MsgBoxStyle.Information, "Dessin de point")

                    Dim mTmpVille As New MyVille
                    ' The new point is marked as drawn and has only an identifier; its position is
                    ' set later on the map.
                    mTmpVille.IsDessine = True
                    mTmpVille.Identifiant = AddID.Text
                    SelID.Text = AddID.Text

                    ' The earlier ItemExiste check already keeps duplicates out.
                    mVilles.Item(SelGR.Text).AddIfNotExist(mTmpVille)
                    ReInitLID()
                Else
                    If AddID.Text = "" Then
                        Info.Text = "L'identifiant sélectionné ne doit pas être vide"
                    Else
                        Info.Text = "L'identifiant sélectionné existe déjà"
                    End If
                End If
            Else
                Info.Text = "Le groupe sélectionné n'existe pas"
            End If
        End Sub

        Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
            If mVilles.CleExiste(SelGR.Text) Then
                If mVilles.Item(SelGR.Text).ItemExiste(SelID.Text) Then
                    Info.Text = "L'identifiant " & SelID.Text & " associé au groupe de points " & SelGR.Text & " a bien été supprimé"
                    mVilles.Item(SelGR.Text).Remove(SelID.Text)
                    ' After a removal the group's IsRecreerSelrazo flag is set to False.
                    mVilles.Item(SelGR.Text).ToVilles.IsRecreerSelrazo = False
                    ReInitLID()
                    Redraw()
                Else
                    Info.Text = "L'identifiant sélectionné n'existe pas"
                End If
            Else
                Info.Text = "Le groupe sélectionné n'existe pas"
            End If
        End Sub

        Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
            If mVilles.CleExiste(SelGR.Text) Then
                ' Renames a group: silently does nothing if the new name is empty or taken, or if
                ' Carte.129 is cancelled.
                If AddGR.Text <> "" Then
                    If Not mVilles.CleExiste(AddGR.Text) Then
                        If Déclarations.LANGMESSAGES.GetOkCancel("Carte.129", "GR", SelGR.Text) = DialogResult.OK Then
                            ' A clone is stored under the new key and the old key is removed;
                            ' renaming A to B leaves B with a copy of A's points and no A.
                            Dim mTmpVille As MyVilles = CType(mVilles.Item(SelGR.Text).Clone, MyVilles)

                            mVilles.Remove(SelGR.Text)
                            mVilles.Add(AddGR.Text, mTmpVille)

                            mCC.BindNomGroupes()
                            ' SelGR still holds the old name, so the rebuilt list falls back to
                            ' its first group.
                            ReInitLGR()
                        End If
                    End If
                End If
            End If
        End Sub

        Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
            If mVilles.CleExiste(SelGR.Text) Then
                If mVilles.Item(SelGR.Text).ItemExiste(SelID.Text) Then
                    If AddID.Text <> "" Then
                        If Not mVilles.Item(SelGR.Text).ItemExiste(AddID.Text) Then
                            ' Renames the point in place by changing Identifiant on the object
                            ' stored in the group; requires an existing selected identifier and a
                            ' non-empty, unused new one.
                            Dim tmpVille As MyVille = CType(mVilles.Item(SelGR.Text).Item(SelID.Text), MyVille)

                            tmpVille.Identifiant = AddID.Text
                            SelID.Text = AddID.Text
                            ReInitLID()
                        End If
                    End If
                End If
            End If
        End Sub

        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
        '
        '   PARAMETRAGE DU DESSIN ET AFFICHAGE DU FICHIER MSH
        '
        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
        Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
            If mVilles.CleExiste(SelGR.Text) Then
                ' A group can be activated as a layer only once it has a TableSELRAZO. Otherwise
                ' the user is told to save it as .msh first.
                If CType(mVilles.Item(SelGR.Text), MyVilles).TableSELRAZO IsNot Nothing Then
                    ' Activating a group fills the layer panel with the Point parent type and the
                    ' group name.
                    mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Point.ToString()
                    mCC.mPanelDC.NomGroupe.Text = SelGR.Text
                Else
                    MsgBox("Le groupe " & SelGR.Text & " a été dessiné, les points doivent d'abord être enregistrés au format .msh", MsgBoxStyle.Information, "Activation de calque")
                End If
            End If
        End Sub
        Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
            EnregistrerPointsGroupeSous(SelGR.Text)
        End Sub
        Friend Sub EnregistrerPointsGroupeSous(ByVal NomGR As String)
            ' The group is selected, activated and data-bound again only when saving succeeds.
            If mVilles.EnregistrerGroupeSous(NomGR) Then
                SelGR.Text = NomGR
                Button13_Click(Nothing, Nothing)
                mCC.DataBind(False)
            End If
        End Sub

        Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
            OuvreValeursPoints(SelGR.Text)
        End Sub
        Friend Sub OuvreValeursPoints(ByVal NomGr As String)
            ' Unknown group names are ignored; the selection is updated only for existing groups.
            If Not mVilles.CleExiste(NomGr) Then Exit Sub
            SelGR.Text = NomGr
            Dim tmpVilles As MyVilles = mVilles.Item(NomGr)

            If tmpVilles IsNot Nothing Then tmpVilles.OuvreValeurs()
        End Sub

        Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
            OuvrePointsMSH()
        End Sub
        Friend Sub OuvrePointsMSH()
            Dim frmFichier As New Windows.Forms.Librairies.OpenFile
            ' The file filter text comes from the Filtre.2 message.
            frmFichier.Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
            Dim ret As DialogResult = frmFichier.ShowDialog()

            If ret = DialogResult.OK Then
                ' After the file is loaded, group names and the group list are refreshed so the
                ' new groups can be selected.
                mCC.AjouteMSH(frmFichier.FileName, "", True)
                mCC.BindNomGroupes()
                ReInitLGR()
            End If
        End Sub

        Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
            Dim frmFichier As New Windows.Forms.Librairies.OpenFile
            ' Same sequence as for .msh files, with the Filtre.8 filter and OuvrePointsSELRAZO as
            ' the loader.
            frmFichier.Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.8")
            Dim ret As DialogResult = frmFichier.ShowDialog()

            If ret = DialogResult.OK Then
                OuvrePointsSELRAZO(frmFichier.FileName)
                mCC.BindNomGroupes()
                ReInitLGR()
            End If
        End Sub
        Public Sub OuvrePointsSELRAZO(ByVal Path As String)
            ' Loads point positions through the map control and then repaints the points.
            mCC.OuvrePositionsVillesSELRAZO(Path, False, False)
            Redraw()
        End Sub

        Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
            Dim tmp As New Selrazo.Carte.Formes.Assistants.FusionMSH(mVilles, Fonctions.TypeDeParent.Point)

            Visible = False
            If tmp.ShowDialog() = DialogResult.OK Then
                ' The assistant returns group names; the loop replaces each entry in place with
                ' that group's FichierSourceMSH, so {"A","C"} becomes the two source file paths.
                Dim Fichiersources As ArrayList = tmp.B
                Dim i As Integer

                For i = 0 To Fichiersources.Count - 1
                    Dim Fichier As String = mVilles(CStr(Fichiersources(i))).FichierSourceMSH
                    Fichiersources(i) = Fichier
                Next

                ' The map control is attached to MyFichier only while the merge into the
                ' destination file runs.
                Base.MyFichier.SetHandle(mCC)
                Base.MyFichier.FusionMSH(tmp.FDest.Text, Fichiersources)
                Base.MyFichier.RemoveHandle(mCC)
            End If
            Visible = True
        End Sub

        Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
            Visible = False
            ' Redraws only when SetProprietes returns True.
            If mCC.mCarte.mListeCouches.Legende.SetProprietes() Then
                Redraw()
            End If
            Visible = True
        End Sub
        Private Sub Redraw()
            ' Two progress steps match the two redraw calls, points first and then the final
            ' bitmap, before panel P is repainted.
            mCC.InitialiseProgressBar(2)
            mCC.onDemarreProgress()
            mCC.mCarte.RedrawVilles(False)
            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()
            mCC.P.Invalidate()
        End Sub

        Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
            Dim Ind As DessinVillesIdentifiants

            If mVilles.CleExiste(SelGR.Text) Then
                Dim tmp As MyVilles = mVilles.Item(SelGR.Text)
                ' The identifier window is modeless; this window is hidden and is not made visible
                ' again here.
                Ind = New DessinVillesIdentifiants(Me, mCC.AppliForm, mCC, tmp)
                Visible = False

                Ind.Show()
            Else
                Info.Text = "Le groupe sélectionné n'existe pas"
            End If
        End Sub

        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
        '
        '   AJOUT DES POINTS
        '
        '^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^^
        Friend Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        End Sub


        '
        '   GESTION DES PROPRIETES DES VILLES
        '
        Private Sub IsLegend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
            ' Nothing is stored or redrawn before SetCarteControl has assigned mVilles.
            If mVilles IsNot Nothing Then
                mVilles.IsLegend = IsLegend.Checked
                Redraw()
            End If
        End Sub

        Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
            If mVilles IsNot Nothing Then
                mVilles.IsDrawOnlyIntersect = IsDrawOnlyIntersect.Checked
                Redraw()
            End If
        End Sub


        Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
            ' The diagram dialog works on the selected group and is only opened for an existing
            ' group.
            If Not mVilles.CleExiste(SelGR.Text) Then Exit Sub
            Dim tmp As New Selrazo.Carte.Formes.Dessin.Diagrammes.DiagrammeVSUP(mCC.mCarte, mVilles.Item(SelGR.Text))
            Visible = False
            If tmp.ShowDialog() = DialogResult.OK Then
                ' Same redraw sequence as Redraw, run only when the dialog returns OK.
                mCC.InitialiseProgressBar(2)
                mCC.onDemarreProgress()
                mCC.mCarte.RedrawVilles(False)
                mCC.mCarte.RedrawBMPFinal()
                mCC.onFinProgress()
                mCC.P.Invalidate()
            End If
            tmp.Close()
            Visible = True
        End Sub

        Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
            ' Closing puts the map control back in Normal mode and repaints it.
            mCC.Mode = Fonctions.ModificationMode.Normal
            mCC.Invalidate()
            Close()
        End Sub

        Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            ' Passes the compile request with its Silent and Forced flags to the map control.
            mCC.onCompile(Code, Silent, Forced)
        End Sub
    End Class


End Namespace
