' A tool window for managing the map's flow groups: each group in mFlux is keyed by name and holds
' flow items with IDs. Two lists mirror that structure, and the SelGR and SelID text boxes hold
' the current selection; every button handler checks that selection against mFlux before acting.
' Groups come from property dialogs or from a table file (OuvreFlux); a value file can then be
' joined onto a loaded group (OuvreValeursFlux). After any change that affects the drawing, Redraw
' rebuilds the flow layer and the final bitmap and repaints the map panel.
Imports System.Drawing.Drawing2D
Imports SELRAZO.Carte.Base

Namespace Formes.Dessin.Flux

    Public Class DessinFlux
        Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

        ''' <summary>
        ''' Map control that supplies the map, its flow groups, the progress bar, the data panel and
        ''' the drawing surface.
        ''' </summary>
        Private mCC As CartesControl
        ''' <summary>
        ''' Assigned once in the constructor from mCC.mCarte.mFlux; ReInitLGR and OuvreFlux read
        ''' that map member directly instead.
        ''' </summary>
        Friend mFlux As Couches.Flux.MyGroupesFlux
        ''' <summary>
        ''' Becomes this window's Owner and is passed on to the identifier editor windows opened
        ''' from here.
        ''' </summary>
        Private AppliForm As Object

        ''' <summary>
        ''' Evènement provoqué par click sur 'Compiler'
        ''' </summary>
        ''' <param name="Code">Code à compiler</param>
        ''' <remarks></remarks>
        Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

        Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()
            '
            ' Ajoutez n'importe quel constructeur supplémentaire après l'appel InitializeComponent().
            ' 
            mCC = CC
            ' mFlux is assigned after InitializeComponent, so the CheckedChanged handlers guard
            ' against it still being Nothing.
            mFlux = mCC.mCarte.mFlux
            AppliForm = Appliform
            Me.TopMost = True
            Me.Owner = CType(Appliform, System.Windows.Forms.Form)
        End Sub

        ''' <summary>
        ''' Setting Checked raises the CheckedChanged handlers only when the value actually changes.
        ''' A change there writes the flux layer's own settings back into mFlux and triggers a
        ''' redraw while the window loads.
        ''' </summary>
        Private Sub DessinFlux_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' IsDrawOnlyIntersect is set first, so its handler's redraw runs before the legend
            ' flag is synced.
            IsDrawOnlyIntersect.Checked = mFlux.IsDrawOnlyIntersect
            IsLegend.Checked = mFlux.IsLegend
            Init()
        End Sub

        ''' <summary>
        ''' Charge le panel
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub Init()
            ReInitLGR()
        End Sub

        ''' <summary>
        ''' Liste des GR
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub ReInitLGR()
            ' Enumerating the flow group collection yields DictionaryEntry pairs whose Key is the
            ' group name.
            Dim myEntrySect As DictionaryEntry
            '
            ' On remplit la liste déroulante des réseaux
            '
            ListeGR.Items.Clear()
            For Each myEntrySect In mCC.mCarte.mFlux
                ListeGR.Items.Add(myEntrySect.Key)
            Next
            ' The previous selection is kept if its group still exists; otherwise the list falls
            ' back to the first group, and an empty collection leaves the list blank.
            If mFlux.CleExiste(SelGR.Text) Then
                ListeGR.Text = SelGR.Text
            ElseIf ListeGR.Items.Count > 0 Then
                ' Setting Text to a listed key selects that item, which raises
                ' SelectedIndexChanged and so fills the ID list for that group.
                ListeGR.Text = ListeGR.Items(0)
            End If
        End Sub

        ''' <summary>
        ''' Liste des ID
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub ReInitLID()
            '
            ' On remplit la liste déroulante des arcs suivant le réseau sélectionné
            '
            Dim i As Integer
            ' There is no existence check here: every caller has already confirmed SelGR.Text with
            ' CleExiste.
            Dim mF As Couches.Flux.MyFlux = mFlux(SelGR.Text)
            ListeID.Items.Clear()
            '
            For i = 0 To mF.Count - 1
                ' Items are read by position from 0 to Count - 1, so the list follows the group's
                ' internal order.
                ListeID.Items.Add(mF(i).ID)
            Next
            '
            If mF.FluExiste(SelID.Text) Then
                ListeID.Text = SelID.Text
            ElseIf mF.Count > 0 Then
                ListeID.Text = ListeID.Items(0)
            End If
        End Sub

        Private Sub ListeGR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
            ' SelGR only ever receives a name confirmed by CleExiste; otherwise it is cleared, so
            ' later handlers see an empty selection.
            If mFlux.CleExiste(ListeGR.Text) Then
                SelGR.Text = ListeGR.Text
                ReInitLID()
            Else
                Info.Text = "Le groupe sélectionné n'existe pas"
                SelGR.Text = ""
            End If
        End Sub

        Private Sub ListeID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
            ' Both the group and the ID are checked, because the ID list can still hold entries
            ' from a group that has since been removed.
            If mFlux.CleExiste(SelGR.Text) Then
                Dim mF As Couches.Flux.MyFlux = mFlux(SelGR.Text)
                If mF.FluExiste(ListeID.Text) Then
                    SelID.Text = ListeID.Text
                    Exit Sub
                End If
            End If
            '
            Info.Text = "Le groupe sélectionné ou l'identifiant sélectionné n'existe pas"
            SelID.Text = ""
        End Sub

        ''' <summary>
        ''' Adds a group named by AddGR. The new group is configured in the properties dialog before
        ''' it joins the collection, and cancelling the dialog adds nothing.
        ''' </summary>
        Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
            '
            ' ajoute un nouveau GR
            '
            If Not (mFlux.CleExiste(AddGR.Text)) Then
                Dim MyGroupe As New Couches.Flux.MyFlux
                Dim DessFluxProp As New DessinFluxProprietes(mCC.mCarte, MyGroupe)

                ' The tool window is hidden while the modal properties dialog is open, and shown
                ' again on both OK and Cancel.
                Me.Visible = False
                '
                If DessFluxProp.ShowDialog = DialogResult.OK Then
                    ' Only the settings are copied from the dialog's own flux object into the new
                    ' group.
                    MyGroupe.GetProprietesFromFlux(DessFluxProp.mFlux)
                    Me.Visible = True
                Else
                    Me.Visible = True
                    Exit Sub
                End If

                ' The parent map is attached before the group is added to the collection.
                MyGroupe.SetParentCarte(mCC.mCarte)
                Info.Text = "Le groupe de flux a été ajouté"
                mFlux.Add(AddGR.Text, MyGroupe)

                ' SelGR is set before ReInitLGR, so the list can land on the new group instead of
                ' the first one.
                SelGR.Text = AddGR.Text.ToUpper
                SelID.Text = ""
                AddID.Text = ""
                ReInitLGR()
            Else
                Info.Text = "Le groupe de flux existe déjà"
            End If
        End Sub

        Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
            '
            ' supprimer un groupes de réseaux
            '
            If mFlux.CleExiste(SelGR.Text) Then
                ' Removal needs an OK in the confirmation box; Cancel only updates the status
                ' text.
                If MsgBox("Etes-vous sûr de vouloir supprimer le groupe " & SelGR.Text & " ?", MsgBoxStyle.OkCancel, "Suppression du groupe " & SelGR.Text) = MsgBoxResult.Ok Then
                    '
                    ' suppression du réseau
                    '
                    mFlux.Remove(SelGR.Text)
                    Info.Text = "Le groupe de réseaux a été supprimé"
                    ' The list is refreshed while SelGR still names the removed group, so
                    ' ReInitLGR falls back to the first remaining group.
                    ReInitLGR()
                    SelGR.Text = ""
                    SelID.Text = ""
                    AddID.Text = ""
                    '
                    ' on redessine 
                    Redraw()
                Else
                    Info.Text = "Le groupe de flux n'a pas été supprimé"
                End If
            Else
                Info.Text = "Le groupe de flux n'a pas été supprimé"
            End If
        End Sub

        Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
            If mFlux.CleExiste(SelGR.Text) Then
                ' The dialog edits the existing group; its settings are copied back only on OK,
                ' and only then is the map redrawn.
                Dim A As New DessinFluxProprietes(mCC.mCarte, mFlux.Item(SelGR.Text))
                '
                Me.Visible = False
                If A.ShowDialog = DialogResult.OK Then
                    mFlux(SelGR.Text).GetProprietesFromFlux(A.mFlux)
                    Redraw()
                End If
                A.Close()
                Me.Visible = True
            End If
        End Sub

        Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
            If mFlux.CleExiste(SelGR.Text) Then
                ' A group is edited as paths when its origin or destination parent type is Aucun,
                ' and as identifier pairs when both are set. Or evaluates both sides.
                If mFlux.Item(SelGR.Text).TypeDeFluORI = Fonctions.TypeDeParent.Aucun Or mFlux.Item(SelGR.Text).TypeDeFluDEST = Fonctions.TypeDeParent.Aucun Then
                    Dim A As New DessinFluxIdentifiantsChemin(Me, AppliForm, mCC, mFlux.Item(SelGR.Text))
                    A.Show()
                Else
                    Dim A As New DessinFluxIdentifiant(Me, AppliForm, mCC, mFlux(SelGR.Text))
                    A.Show()
                End If
                ' This window hides itself while the editor is open; the editor receives Me as its
                ' first argument.
                Me.Visible = False
            Else
                Info.Text = "Le groupe sélectionné n'existe pas"
            End If
        End Sub

        Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
            If mFlux.CleExiste(SelGR.Text) Then
                If mFlux.Item(SelGR.Text).FluExiste(SelID.Text) Then
                    ' Same choice of editor as Button2, but the editor opens on the selected flow
                    ' item instead of the whole group.
                    If mFlux.Item(SelGR.Text).TypeDeFluORI = Fonctions.TypeDeParent.Aucun Or mFlux.Item(SelGR.Text).TypeDeFluDEST = Fonctions.TypeDeParent.Aucun Then
                        Dim A As New DessinFluxIdentifiantsChemin(Me, AppliForm, mCC, mFlux.Item(SelGR.Text), mFlux.Item(SelGR.Text).Item(SelID.Text))
                        A.Show()
                    Else
                        Dim A As New DessinFluxIdentifiant(Me, AppliForm, mCC, mFlux(SelGR.Text), mFlux(SelGR.Text).Item(SelID.Text))
                        A.Show()
                    End If
                    Me.Visible = False
                End If
            End If
        End Sub

        Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
            If mFlux.CleExiste(SelGR.Text) Then
                If mFlux(SelGR.Text).FluExiste(SelID.Text) Then
                    ' The status message is set before the removal, and it keeps the ID text from
                    ' before the removal.
                    Info.Text = "L'identifiant " & SelID.Text & " associé au groupe de flux " & SelGR.Text & " a bien été supprimé"
                    mFlux(SelGR.Text).Remove(SelID.Text)
                    '
                    ReInitLID()
                    Redraw()
                Else
                    Info.Text = "L'identifiant sélectionné n'existe pas"
                End If
            Else
                Info.Text = "Le groupe sélectionné n'existe pas"
            End If
        End Sub

        Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button10.Click
            If mFlux.CleExiste(SelGR.Text) Then
                ' The new name must be non-empty and not already used, so a rename can never
                ' overwrite another group.
                If AddGR.Text <> "" AndAlso Not mFlux.CleExiste(AddGR.Text) Then
                    If MsgBox("Etes-vous sûr de vouloir renommer le groupe " & SelGR.Text & " en " & AddGR.Text & " ?", MsgBoxStyle.OkCancel, "Renommer le groupe " & SelGR.Text) = MsgBoxResult.Ok Then
                        ' The group is cloned before its key is removed, and the clone is stored
                        ' under the new key.
                        Dim MGR As SELRAZO.Carte.Couches.Flux.MyFlux = CType(mFlux(SelGR.Text).Clone, Couches.Flux.MyFlux)
                        '
                        mFlux.Remove(SelGR.Text)
                        mFlux.Add(AddGR.Text, MGR)
                        ' SelGR still holds the old name, so the refreshed list falls back to its
                        ' first group.
                        ReInitLGR()
                    End If
                End If
            End If
        End Sub

        Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
            If mFlux.CleExiste(SelGR.Text) Then
                Dim MF As Couches.Flux.MyFlux = mFlux(SelGR.Text)
                ' The selected ID must exist, and the new ID must be non-empty and unused in the
                ' same group, so IDs stay unique within a group.
                If MF.FluExiste(SelID.Text) AndAlso AddID.Text <> "" AndAlso Not MF.FluExiste(AddID.Text) Then
                    Dim MFf As Couches.Flux.MyFlu = MF(SelID.Text)
                    ' The item is renamed in place, so it keeps its position and all other data.
                    MFf.ID = AddID.Text
                    ReInitLID()
                End If
            End If
        End Sub

        Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
            OuvreFlux()
        End Sub

        ''' <summary>
        ''' Imports a table file as a new flow group. The dialog gives the file, the ID, origin,
        ''' destination and value columns, and the parent types. There is one flow item per row,
        ''' carrying its row number.
        ''' </summary>
        Friend Sub OuvreFlux()
            ' Ouvre un fichier de flux
            Dim MF As String
            Dim iO, iD, [iF], iV As Integer
            Dim S As String()
            Dim MT As SELRAZO.Data.MyTable = New SELRAZO.Data.MyTable

            Dim dlgSelectFlux As New SELRAZO.Carte.Formes.Variables.MMTChoixFlux(mCC.mCarte)
            If dlgSelectFlux.ShowDialog = DialogResult.Cancel Then Exit Sub

            MT.Fichier = dlgSelectFlux.MmtOuvre1.Fichier
            If Not System.IO.File.Exists(MT.Fichier) Then Exit Sub
            '
            Dim finfo As New System.IO.FileInfo(MT.Fichier)
            ' The group key is the file name without its extension. With "routes.csv" taken, it
            ' tries "routes0", then "routes1", and so on. A file name with no dot is used whole.
            Dim cle As String = System.IO.Path.GetFileNameWithoutExtension(finfo.Name)
            Dim Essai As String = cle
            Dim i As Integer = 0
            ' For example, if "routes" and "routes0" both exist, the loop tries "routes0" and then
            ' "routes1", and stops at "routes1".
            Do While mCC.mCarte.mFlux.CleExiste(Essai)
                Essai = cle & i.ToString
                i += 1
            Loop
            '
            Dim MyGroupe As New Couches.Flux.MyFlux
            ' The group enters the collection empty, before any row is read.
            mCC.mCarte.mFlux.Add(Essai, MyGroupe)
            '
            Dim mVars As SELRAZO.Parseur.MyVariables = MT.VariablesAttributs
            ' Column positions are looked up by the names chosen in the dialog; the same indexes
            ' are later stored on the group.
            [iF] = mVars.IndiceVariable(dlgSelectFlux.ID)
            iO = mVars.IndiceVariable(dlgSelectFlux.IDOri)
            iD = mVars.IndiceVariable(dlgSelectFlux.IDDest)
            iV = mVars.IndiceVariable(dlgSelectFlux.Valeur)
            '
            For i = 1 To MT.N
                S = MT.RecupLigneTexte(i)
                '
                MF = S([iF])
                Dim NouveauFlu As New Couches.Flux.MyFlu

                NouveauFlu.ID = MF
                NouveauFlu.IndexPostionDansFichier = i
                ' Items start undrawn.
                NouveauFlu.IsDessine = False
                MyGroupe.Add(NouveauFlu)
            Next

            '
            MyGroupe.SetParentCarte(mCC.mCarte)
            ' The group gets its own table on the same file, and its variables are imported from
            ' that table's attributes. Button3_Click later requires this table.
            MyGroupe.TaSELRAZO = New SELRAZO.Data.MyTable
            MyGroupe.TaSELRAZO.Fichier = MT.Fichier
            MyGroupe.Vars = New SELRAZO.Carte.Base.Variables.MyVariables
            MyGroupe.Vars.AddImport(MyGroupe.TaSELRAZO.VariablesAttributs)
            '
            MyGroupe.SetIDIndex([iF])
            ' Parent types are parsed from the dialog text without regard to case; Enum.Parse
            ' throws if the text matches no TypeDeParent member.
            MyGroupe.SetIDOriIndex(iO, CType([Enum].Parse(GetType(Fonctions.TypeDeParent), dlgSelectFlux.MmtSelectFlux1.ParentORI.Text, True), Fonctions.TypeDeParent), dlgSelectFlux.MmtSelectFlux1.GRORI.Text)
            MyGroupe.SetIDDestIndex(iD, CType([Enum].Parse(GetType(Fonctions.TypeDeParent), dlgSelectFlux.MmtSelectFlux1.ParentDEST.Text, True), Fonctions.TypeDeParent), dlgSelectFlux.MmtSelectFlux1.GRDest.Text)
            MyGroupe.SetValeurIndex(iV)
            '
            If dlgSelectFlux.MmtSelectFlux1.Discretisation.Checked Then
                MyGroupe.mTypeAnalyse = Couches.Flux.MyFlux.TypeAnalyse.Discretisation
            ElseIf dlgSelectFlux.MmtSelectFlux1.TailleProportionnelle.Checked Then
                MyGroupe.mTypeAnalyse = Couches.Flux.MyFlux.TypeAnalyse.Proportionnelle
            ElseIf dlgSelectFlux.MmtSelectFlux1.Discret_Proportion.Checked Then
                MyGroupe.mTypeAnalyse = Couches.Flux.MyFlux.TypeAnalyse.Discret_et_Proportionnelle
            End If
            ' Only the reading table is closed; the group keeps its own table object on the file.
            MT.CloseTable()
            ' SelGR is set before ReInitLGR, so the list shows the newly opened group.
            ' Button3_Click below reads SelGR and therefore activates the newly opened group.
            SelGR.Text = Essai
            ReInitLGR()

            Button3_Click(Nothing, Nothing)
            ' The data view is rebound after the group has been activated.
            mCC.DataBind(False)

            ' An index of -1 is treated as having no value column; with a value column,
            ' SetValeurVar is called with that column's variable name instead of a direct Redraw.
            If iV > -1 Then
                mCC.SetValeurVar(MyGroupe.Vars(iV).Nom)
            Else
                Redraw()
            End If
        End Sub

        ''' <summary>
        ''' Builds a group from a file with fixed FLUX, IDORI and IDDEST columns; nothing is loaded
        ''' unless all three exist.
        ''' </summary>
        Public Sub OuvreGroupeFlux_old(ByVal Path As String, ByVal Redessine As Boolean)
            ' Ouvre un fichier de flux
            Dim i As Integer
            Dim S As String()
            Dim MT As SELRAZO.Data.MyTable = New SELRAZO.Data.MyTable
            MT.Fichier = Path

            Dim mVars As SELRAZO.Parseur.MyVariables
            Dim mVars2 As SELRAZO.Parseur.MyVariables = MT.VariablesAttributs
            '
            ' on teste si les variables sont présentes ou pas
            '
            mVars = MT.VariablesAttributs
            ' Indice des variables dans mVars
            Dim VarFluExiste As Boolean = mVars.VariableExiste("FLUX")
            Dim VarTypeExiste As Boolean = mVars.VariableExiste("TYPE")
            Dim VarORIExiste As Boolean = mVars.VariableExiste("IDORI")
            Dim VarDESTExiste As Boolean = mVars.VariableExiste("IDDEST")
            '
            Dim finfo As New System.IO.FileInfo(Path)
            ' The key is the file name up to its last dot, and GetFreeGroupe supplies another name
            ' when that one is taken.
            Dim cle As String = finfo.Name.Substring(0, finfo.Name.LastIndexOf("."))
            If mCC.mCarte.mFlux.CleExiste(cle) Then
                cle = mCC.mCarte.mFlux.GetFreeGroupe(cle)
            End If
            '
            Dim MyGroupe As New Couches.Flux.MyFlux
            mCC.mCarte.mFlux.Add(cle, MyGroupe)
            '
            Dim GR As Couches.Flux.MyFlux = mCC.mCarte.mFlux.Item(cle)
            '
            For i = 1 To MT.N
                ' Rempli GR
                '
                S = MT.RecupLigneTexte(i)
                If VarFluExiste And VarORIExiste And VarDESTExiste Then
                    Dim NomFlux As String = S(mVars.IndiceVariable("FLUX"))
                    ' When an ID appears twice, the existing item is updated, so the last row wins
                    ' for its origin and destination.
                    If GR.FluExiste(NomFlux) Then
                        Dim FLU As Couches.Flux.MyFlu = GR.Item(NomFlux)
                        FLU.ID = NomFlux
                        FLU.IDOri = S(mVars.IndiceVariable("IDORI"))
                        FLU.IDDest = S(mVars.IndiceVariable("IDDEST"))
                    Else
                        Dim FLU As New Couches.Flux.MyFlu
                        FLU.ID = NomFlux
                        FLU.IDOri = S(mVars.IndiceVariable("IDORI"))
                        FLU.IDDest = S(mVars.IndiceVariable("IDDEST"))
                        GR.Add(FLU)
                    End If
                End If
                ' ChangeProprietesItems runs once for each row, including rows skipped because the
                ' columns are missing.
                GR.ChangeProprietesItems()
            Next
            '
            GR.SetParentCarte(mCC.mCarte)

            MT.CloseTable()
            If Redessine Then Redraw()
        End Sub

        Friend Sub Redraw()
            ' The progress bar is set to two steps around the two redraw calls.
            mCC.InitialiseProgressBar(2)
            mCC.onDemarreProgress()

            ' The flow layer is rebuilt before RedrawBMPFinal composes the final image from the
            ' layers.
            mCC.mCarte.RedrawFlux(False)

            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()

            ' Invalidating the panel makes it repaint with the new bitmap.
            mCC.P.Invalidate()
        End Sub

        Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
            ' The map control goes back to Normal mode before this window closes.
            mCC.Mode = Fonctions.ModificationMode.Normal
            mCC.Invalidate()
            Me.Close()
        End Sub

        Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
            Me.Visible = False
            ' SetProprietes returns True when the legend settings should be applied, and only then
            ' is the map redrawn; the window is hidden while it runs.
            If mCC.mCarte.mFlux.mLegend.SetProprietes Then
                Redraw()
            End If
            Me.Visible = True
        End Sub

        Private Sub IsLegend_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
            ' CheckedChanged can run while InitializeComponent sets up the checkbox, before the
            ' constructor has assigned mFlux.
            If mFlux IsNot Nothing Then
                mFlux.IsLegend = IsLegend.Checked
                Redraw()
            End If
        End Sub

        Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
            If mFlux IsNot Nothing Then
                mFlux.IsDrawOnlyIntersect = IsDrawOnlyIntersect.Checked
                Redraw()
            End If
        End Sub

        ''' <summary>
        ''' Activates the selected group as the data layer by writing the Flux type and the group
        ''' name into the map control's data panel.
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            If mFlux.CleExiste(SelGR.Text) Then
                ' Only groups loaded from a file have TaSELRAZO. Drawn groups must be saved before
                ' they can become the active layer.
                Dim G As Couches.Flux.MyFlux = mFlux.Item(SelGR.Text)
                If G IsNot Nothing Then
                    If G.TaSELRAZO IsNot Nothing Then
                        mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Flux.ToString()
                        mCC.mPanelDC.NomGroupe.Text = SelGR.Text
                    Else
                        MsgBox("Le groupe " & SelGR.Text & " a été dessiné, les flux doivent d'abord être enregistrés au format .selrazo", MsgBoxStyle.Information, "Activation de calque")
                    End If
                End If
            End If
        End Sub

        Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
            EnregistrerFluxGroupeSous(SelGR.Text)
        End Sub

        ''' <summary>
        ''' After a successful save, the saved group is selected and the value-file import runs on
        ''' it straight away, then the data view is rebound. A failed save changes nothing.
        ''' </summary>
        Friend Sub EnregistrerFluxGroupeSous(ByVal NomGR As String)
            ' Enregistre le GR sous un autre nom
            If mFlux.EnregistrerGroupeSous(NomGR) Then
                SelGR.Text = NomGR
                Button12_Click(Nothing, Nothing)
                mCC.DataBind(False)
            Else
                ' Pas d'enregistrement
            End If
        End Sub

        Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
            OuvreValeursFlux(SelGR.Text)
        End Sub

        ''' <summary>
        ''' Joins a value file onto a loaded group. The group needs an ID column (mIDIndex &gt;= 0)
        ''' and its own table; without them nothing is joined.
        ''' </summary>
        Friend Sub OuvreValeursFlux(ByVal NomGr As String)
            ' ouvre un fichier de valeurs
            '
            If Not mFlux.CleExiste(NomGr) Then Exit Sub
            ' SelGR is set first so that Button3_Click later activates this group.
            SelGR.Text = NomGr
            '
            Dim iOk, iV As Integer
            Dim sf As String
            Dim MF As Couches.Flux.MyFlux = mFlux(NomGr)
            '
            If MF.mIDIndex < 0 Then
                MsgBox("Pour ajouter un fichier de valeurs, vous devez avoir défini une variable comme identifiant pour le groupe de flux " & NomGr & ".", MsgBoxStyle.Information, "Ouverture d'un fichier de valeurs")
                Exit Sub
            End If
            Dim MTA As SELRAZO.Data.MyTable = New SELRAZO.Data.MyTable
            Dim dlgSelectValeur As New SELRAZO.Carte.Formes.Variables.MMTChoixValeur
            If dlgSelectValeur.ShowDialog = DialogResult.Cancel Then Exit Sub
            MTA.Fichier = dlgSelectValeur.MmtOuvre1.Fichier
            Dim mVars As SELRAZO.Parseur.MyVariables = MTA.VariablesAttributs
            iOk = mVars.IndiceVariable(dlgSelectValeur.ID)
            iV = mVars.IndiceVariable(dlgSelectValeur.Valeur)

            ' jointure
            If MF.TaSELRAZO Is Nothing Then
                MsgBox("Aucune table .selrazo n'est associée aux flux." & vbCrLf & "Vous devez enregistrer les flux et réouvrir le fichier", MsgBoxStyle.Exclamation, "Mauvais format")
                MTA.CloseTable()
                Exit Sub
            End If
            '
            sf = MF.TaSELRAZO.mVariables(CInt(MF.mIDIndex)).Nom
            ' Both tables are closed before the join is called.
            MF.TaSELRAZO.CloseTable()
            MTA.CloseTable()
            '
            SELRAZO.Carte.Base.MyFichier.SetHandle(mCC)
            SELRAZO.Carte.Base.MyFichier.JointureGaucheID(MF, MTA, sf, dlgSelectValeur.ID, False)
            SELRAZO.Carte.Base.MyFichier.RemoveHandle(mCC)

            MF.TaSELRAZO.Fichier = MF.TaSELRAZO.Fichier
            ' The group's variables are rebuilt from its table's attributes after the join, so the
            ' joined columns become available.
            MF.Vars.Dispose()
            MF.Vars.AddImport(MF.TaSELRAZO.VariablesAttributs)

            iOk = mVars.IndiceVariable(sf)
            iV = mVars.IndiceVariable(dlgSelectValeur.Valeur)

            Button3_Click(Nothing, Nothing)

            ' The joined table is shown, then the data and the data panel are bound again.
            mCC.onAfficheDonnees(mCC, MF.TaSELRAZO.Fichier)
            mCC.DataBind(True)
            mCC.DCBind()
        End Sub

        ''' <summary>
        ''' Forwards the code and its two flags unchanged to the map control's onCompile.
        ''' </summary>
        Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            mCC.onCompile(Code, Silent, Forced)
        End Sub

    End Class

End Namespace
