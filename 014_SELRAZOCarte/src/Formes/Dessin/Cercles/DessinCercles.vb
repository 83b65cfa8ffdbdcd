' Manages groups of circles kept in the map's layer list from a tool window: it lists group names
' and item identifiers, adds, renames and deletes groups and identifiers, edits group, diagram and
' legend properties, and loads or saves groups as files. The text boxes SelGR and SelID hold the
' current group and identifier; the list selection handlers fill them and the action buttons read
' them. After a change, ReInitLGR and ReInitLID rebuild the lists from the map, and Redraw
' repaints between progress calls. The constructor must get a non-null map control, since Load and
' every handler use mCC and mCercles.
Namespace Formes.Dessin.Cercles
Public Class DessinCercles
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Map control passed to the constructor; used for mode, selection index, progress, group-name
    ''' binding and repainting.
    ''' </summary>
    Dim mCC As CartesControl
    Dim mAppliForm As Object
    ''' <summary>
    ''' Taken from mCC.mCarte.mListeCouches in the constructor; every group lookup, add, remove and
    ''' legend redraw in this form goes through it.
    ''' </summary>
    Dim mCercles As Selrazo.Carte.Couches.MyListeCouches

    ''' <summary>
    ''' When CC is Nothing only InitializeComponent runs, so the fields stay Nothing; Owner plus
    ''' TopMost keep this window above the application form.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)
        MyBase.New()
        InitializeComponent()
        If Not CC Is Nothing Then
            mCC = CC
            mCercles = mCC.mCarte.mListeCouches
            Me.mAppliForm = Appliform
            Me.TopMost = True
            Me.Owner = Appliform
        End If
    End Sub

    ''' <summary>
    ''' If a copied flag differs from the checkbox's designer state, its CheckedChanged handler
    ''' runs, writes the same value back and calls Redraw.
    ''' </summary>
    Private Sub DessinCercles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IsDrawOnlyIntersect.Checked = mCC.mCarte.mListeCouches.IsDrawOnlyIntersect
        IsLegend.Checked = mCC.mCarte.mListeCouches.IsLegend
        Init()
    End Sub

    Friend Sub Init()
        ReInitLGR()
    End Sub

    ''' <summary>
    ''' Group names come from the keys of mCC.mCarte.Cercles, but the reselection is checked against
    ''' mCercles; when the list is empty ListeGR.Text is left unchanged. Setting ListeGR.Text can
    ''' raise SelectedIndexChanged, which copies the name into SelGR and rebuilds the identifier
    ''' list.
    ''' </summary>
    Friend Sub ReInitLGR()
        Dim PO As DictionaryEntry
        ListeGR.Items.Clear()
        For Each PO In mCC.mCarte.Cercles ' on parcours tous les objets de la liste et on les affiches
            ListeGR.Items.Add(PO.Key)
        Next
        ' Example: after adding group "A", SelGR is "A", so the rebuilt list selects "A" rather
        ' than the first entry.
        If mCercles.CleExiste(SelGR.Text) Then
            ListeGR.Text = SelGR.Text
        Else
            If ListeGR.Items.Count > 0 Then ListeGR.Text = ListeGR.Items(0)
        End If
        mCC.BindNomGroupes()
    End Sub

    ''' <summary>
    ''' Identifiers are added in item order 0 to Count-1. When SelGR names no group, the list is not
    ''' cleared and keeps its old items.
    ''' </summary>
    Friend Sub ReInitLID()
        If mCercles.CleExiste(SelGR.Text) Then
            Dim GR As Selrazo.Carte.Couches.MyCercles = DirectCast(mCercles(SelGR.Text), Selrazo.Carte.Couches.MyCercles)
            Dim I As Integer
            ListeID.Items.Clear()
            For I = 0 To GR.Count - 1 Step 1
                ListeID.Items.Add(GR(I).Identifiant)
            Next
            If GR.ItemExiste(SelID.Text) Then
                ListeID.Text = SelID.Text
            Else
                If GR.Count > 0 Then ListeID.Text = ListeID.Items(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A name that is not a key clears SelGR and shows the localized message instead of keeping a
    ''' stale group.
    ''' </summary>
    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        If mCercles.CleExiste(ListeGR.Text) Then
            SelGR.Text = ListeGR.Text
            ReInitLID()
        Else
            Info.Text = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Carte.131")
            SelGR.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The selected identifier is matched by a linear scan, and its position is stored in
    ''' mCC.mSelectedIndice; with duplicate identifiers the first match wins. Example: identifiers
    ''' "a","b","c" and selection "b" give index 1.
    ''' </summary>
    Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If mCercles.CleExiste(SelGR.Text) Then
            Dim GR As Selrazo.Carte.Couches.MyCercles = DirectCast(mCercles(SelGR.Text), Selrazo.Carte.Couches.MyCercles)
            If GR.ItemExiste(ListeID.Text) Then
                SelID.Text = ListeID.Text
                Dim I As Integer
                For I = 0 To GR.Count - 1 Step 1
                    If SelID.Text = GR(I).Identifiant Then
                        mCC.mSelectedIndice = I
                        Exit For
                    End If
                Next
            Else
                Info.Text = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Carte.133")
                SelID.Text = ""
            End If
        Else
            Info.Text = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Carte.133")
            SelID.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Only a name not yet used as a key is added. The new group is edited in a modal properties
    ''' dialog while this window is hidden; Cancel returns without adding anything. On OK the edited
    ''' properties are copied from the dialog's own group, which is then disposed.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not mCercles.CleExiste(AddGR.Text) Then
            Dim GRCercles As New Selrazo.Carte.Couches.MyCercles
            Dim FCP As New DessinCerclesProprietes(mCC.mCarte, GRCercles)
            Me.Visible = False
            If FCP.ShowDialog() = DialogResult.OK Then
                GRCercles.GetProprietesFromCercles(FCP.mCercles)
                FCP.mCercles.Dispose()
                Me.Visible = True
            Else
                Me.Visible = True
                Exit Sub
            End If
            ' The parent map is set before the group goes into the list.
            GRCercles.SetParentCarte(mCC.mCarte)
            Info.Text = "Le groupe d'objets a été ajouté"
            mCercles.Add(AddGR.Text, GRCercles)

            ' SelGR is set before ReInitLGR so the rebuilt list selects the new group.
            SelGR.Text = AddGR.Text
            SelID.Text = ""
            AddID.Text = ""
            ReInitLGR()
        Else
            Info.Text = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Carte.132", "GR", AddGR.Text)
        End If
    End Sub

    ''' <summary>
    ''' Deletion needs an OK from the localized confirmation. The mode returns to Normal and the
    ''' selection is cleared before the group names are rebound.
    ''' </summary>
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mCercles.CleExiste(SelGR.Text) Then
            If Selrazo.Config.Déclarations.LANGMESSAGES.GetOkCancel("Carte.128", "GR", SelGR.Text) = DialogResult.OK Then
                mCercles.Remove(SelGR.Text)
                mCC.Mode = Fonctions.ModificationMode.Normal
                mCC.ClearSelected(True)
                mCC.BindNomGroupes()
                Info.Text = "Le groupe d'objets a été supprimé"
                ReInitLGR()
                ' Clearing SelGR after ReInitLGR overrides whatever group the rebuilt list
                ' selected, so Redraw below looks up the cleared name.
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
    ''' The dialog receives the existing group; on OK its edited copy's properties are copied back,
    ''' that copy is disposed and the group is redrawn. The dialog is closed and this window shown
    ''' again in both outcomes.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mCercles.CleExiste(SelGR.Text) Then
            Dim l As New DessinCerclesProprietes(mCC.mCarte, DirectCast(mCercles(SelGR.Text), Selrazo.Carte.Couches.MyCercles))
            Me.Visible = False
            If l.ShowDialog() = DialogResult.OK Then
                mCercles(SelGR.Text).ToCercles.GetProprietesFromCercles(l.mCercles)
                l.mCercles.Dispose()
                Redraw()
            End If
            l.Close()
            Me.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' The identifier window is shown modeless with this form, the application form, the map
    ''' control and the selected group; this window is then hidden and is not shown again here.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mCercles.CleExiste(SelGR.Text) Then
            Dim FCI As New DessinCerclesIdentifiant(Me, mAppliForm, mCC, DirectCast(mCercles(SelGR.Text), Selrazo.Carte.Couches.MyCercles))
            FCI.Show()
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The message is set before the removal, and IsRecreerSelrazo is set to False on the group
    ''' after it. After the list is rebuilt its text is blanked so no identifier stays selected.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mCercles.CleExiste(SelGR.Text) Then
            If mCercles(SelGR.Text).ItemExiste(SelID.Text) Then
                Info.Text = "L'identifiant " & SelID.Text & " associé au groupe d'objets " & SelGR.Text & " a bien été supprimé"
                mCercles(SelGR.Text).Remove(SelID.Text)
                mCercles(SelGR.Text).ToCercles.IsRecreerSelrazo = False
                ReInitLID()
                ListeID.Text = ""
                Redraw()
            Else
                Info.Text = "L'identifiant sélectionné n'existe pas"
            End If
        Else
            Info.Text = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Carte.131")
        End If
    End Sub

    ''' <summary>
    ''' Renaming needs an existing SelGR, a non-empty AddGR that is not yet a key, and an OK from
    ''' the confirmation. A clone of the group is stored under the new key after the old key is
    ''' removed; setting ListeGR.Text afterwards makes the new name the selection through
    ''' SelectedIndexChanged.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim GC As Selrazo.Carte.Couches.MyCercles
        If mCercles.CleExiste(SelGR.Text) Then
            If AddGR.Text <> "" Then
                If Not mCercles.CleExiste(AddGR.Text) Then
                    If Selrazo.Config.Déclarations.LANGMESSAGES.GetOkCancel("Carte.129", "GR", SelGR.Text) = DialogResult.OK Then
                        GC = DirectCast(mCercles(SelGR.Text).Clone, Selrazo.Carte.Couches.MyCercles)
                        mCercles.Remove(SelGR.Text)
                        mCercles.Add(AddGR.Text, GC)
                        mCC.BindNomGroupes()
                        ReInitLGR()
                        ListeGR.Text = AddGR.Text
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the selected circle's Identifiant changes, and only to a non-empty name unused in the
    ''' group. Example: SelID "a" and AddID "z" rename circle a to z, rebuild the list and select
    ''' "z".
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If mCercles.CleExiste(SelGR.Text) Then
            Dim GC As Selrazo.Carte.Couches.MyCercles = DirectCast(mCercles(SelGR.Text), Selrazo.Carte.Couches.MyCercles)
            If GC.ItemExiste(SelID.Text) Then
                If AddID.Text <> "" Then
                    If Not GC.ItemExiste(AddID.Text) Then
                        Dim c1 As Selrazo.Carte.Couches.MyCercle = DirectCast(GC(SelID.Text), Selrazo.Carte.Couches.MyCercle)
                        c1.Identifiant = AddID.Text
                        ReInitLID()
                        ListeID.Text = AddID.Text
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A group with a TableSELRAZO has its type and name written into mCC.mPanelDC; otherwise the
    ''' user is told to save the circles as .msh first. EnregistrerCerclesGroupeSous also calls this
    ''' with Nothing arguments.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Dim c1 As Selrazo.Carte.Couches.MyCercles
        If mCercles.CleExiste(SelGR.Text) Then
            c1 = mCercles(SelGR.Text)
            If Not c1.TableSELRAZO Is Nothing Then
                mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Cercle.ToString
                mCC.mPanelDC.NomGroupe.Text = SelGR.Text
            Else
                MsgBox("Le groupe " & SelGR.Text & " a été dessiné, les cercles doivent d'abord être enregistrés au format .msh", MsgBoxStyle.Information, "Activation de calque")
            End If
        End If
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        EnregistrerCerclesGroupeSous(SelGR.Text)
    End Sub

    ''' <summary>
    ''' When the save fails nothing else happens; on success the group is selected and pushed into
    ''' the panel through Button12_Click before the map control rebinds its data.
    ''' </summary>
    Friend Sub EnregistrerCerclesGroupeSous(ByVal NomGR As String)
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
    ''' The file filter comes from LANGMESSAGES; the chosen file is loaded through mCC.AjouteMSH,
    ''' then the group names and the group list are refreshed.
    ''' </summary>
    Friend Sub OuvreCerclesMSH()
        Dim o As New Selrazo.Windows.Forms.Librairies.OpenFile
        o.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
        If o.ShowDialog() = DialogResult.OK Then
            mCC.AjouteMSH(o.FileName, "", True)
            mCC.BindNomGroupes()
            ReInitLGR()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        OuvreValeursCercles(SelGR.Text)
    End Sub
    ''' <summary>
    ''' An unknown name returns silently; otherwise the name becomes the current group before
    ''' OuvreValeurs runs on it, and a key that maps to Nothing is skipped.
    ''' </summary>
    Friend Sub OuvreValeursCercles(ByVal NomGr As String)
        Dim GC As Selrazo.Carte.Couches.MyCercles

        If Not mCercles.CleExiste(NomGr) Then Exit Sub
        SelGR.Text = NomGr
        GC = mCercles(NomGr)
        If Not GC Is Nothing Then GC.OuvreValeurs()
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim l As New Selrazo.Carte.Formes.Assistants.FusionMSH(mCercles, Fonctions.TypeDeParent.Cercle)
        Dim C As ArrayList
        Dim I As Integer
        Me.Visible = False
        If l.ShowDialog() = DialogResult.OK Then
            C = l.B
            For I = 0 To C.Count - 1 Step 1
                Dim name As String = mCercles.Item(CStr(C.Item(I))).FichierSourceMSH
                C.Item(I) = name
            Next
            Selrazo.Carte.Base.MyFichier.SetHandle(mCC)
            Selrazo.Carte.Base.MyFichier.FusionMSH(l.FDest.Text, C)
            Selrazo.Carte.Base.MyFichier.RemoveHandle(mCC)
        End If
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' On OK from the diagram dialog, the group's diagrams and diagram legend are redrawn and the
    ''' final bitmap rebuilt between the progress calls. The dialog is closed and this window shown
    ''' again either way.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim l As Selrazo.Carte.Formes.Dessin.Diagrammes.DiagrammeVSUP
        Dim GRCercles As Selrazo.Carte.Couches.MyCercles
        If mCercles.CleExiste(SelGR.Text) Then
            GRCercles = mCercles(SelGR.Text)
            l = New Selrazo.Carte.Formes.Dessin.Diagrammes.DiagrammeVSUP(mCC.mCarte, mCercles(SelGR.Text))
            Me.Visible = False
            If l.ShowDialog() = DialogResult.OK Then
                mCC.InitialiseProgressBar(3)
                mCC.onDemarreProgress()
                GRCercles.RedrawDiagrammes()
                GRCercles.RedrawLegendeDiagrammes()
                mCC.mCarte.RedrawBMPFinal()
                mCC.onFinProgress()
                mCC.P.Invalidate()
            End If
            l.Close()
            Me.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' With an existing selected group, only that group's layer and the list's legend are redrawn;
    ''' otherwise all circle layers are redrawn through RedrawCercles(False). Both branches then
    ''' rebuild the final bitmap and invalidate inside the same progress bracket.
    ''' </summary>
    Friend Sub Redraw()
        Dim l1 As Selrazo.Carte.Couches.MyCercles
        If mCercles.CleExiste(SelGR.Text) Then
            l1 = mCercles(SelGR.Text)
            mCC.InitialiseProgressBar(3)
            mCC.onDemarreProgress()
            l1.ReDrawIA()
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


    ''' <summary>
    ''' The map control is put back in Normal mode and repainted before the window closes.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        mCC.Mode = Fonctions.ModificationMode.Normal
        mCC.P.Invalidate()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The window is hidden while the legend dialog is open, and Redraw runs only when
    ''' SetProprietes returns True.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Me.Visible = False
        If mCC.mCarte.mListeCouches.Legende.SetProprietes Then
            Redraw()
        End If
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' mCercles is assigned after InitializeComponent in the constructor, so a CheckedChanged
    ''' raised while the designer code runs finds it Nothing and is ignored.
    ''' </summary>
    Private Sub IsLegend_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
        If Not mCercles Is Nothing Then
            mCercles.IsLegend = IsLegend.Checked
            Redraw()
        End If
    End Sub

    Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
        If Not mCercles Is Nothing Then
            mCercles.IsDrawOnlyIntersect = IsDrawOnlyIntersect.Checked
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Passes all three arguments unchanged to the map control's onCompile.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        mCC.onCompile(Code, Silent, Forced)
    End Sub

End Class
End Namespace
