' Lets the user manage the map's polygon groups and the polygons inside them, with the group
' collection keyed by group name. SelGR and SelID hold the current group and polygon ID. Choosing
' an item in ListeGR or ListeID updates them: picking a group rebuilds the ID list, and picking an
' ID sets the map control's selected index and repaints. Most buttons check SelGR and SelID before
' acting, then open a child dialog or call the map control, hiding this form meanwhile. Changes
' end in Redraw, which redraws the layers, rebuilds the final bitmap and invalidates the panel
' under a three-step progress bar.
Imports SELRAZO.Carte.Formes.Variables
Imports SELRAZO.Carte.Formes.Assistants
Imports SELRAZO.Config
Imports SELRAZO.Parseur
Namespace Formes.Dessin.Polygones
Partial Public Class DessinPolygones
    ''' <summary>
    ''' Set in the constructor from mCC.mCarte.mPolygones and used by every handler as the group
    ''' collection; it stays Nothing while InitializeComponent runs.
    ''' </summary>
    Friend mPolys As Couches.Polygones.MyGroupesPolygones

    ''' <summary>
    ''' Appliform becomes the Owner, so it must convert to a Form at run time; TopMost keeps this
    ''' tool window above the map.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)
        MyBase.New()
        InitializeComponent()
        mCC = CC
        mPolys = mCC.mCarte.mPolygones
        mAppliForm = Appliform
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

    ''' <summary>
    ''' Setting the two check boxes here can raise their CheckedChanged handlers, which store the
    ''' same value back and call Redraw once mPolys is set.
    ''' </summary>
    Private Sub DessinPolygones_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        IsDrawOnlyIntersect.Checked = mCC.mCarte.mPolygones.IsDrawOnlyIntersect
        IsLegend.Checked = mCC.mCarte.mPolygones.IsLegend
        Init()
    End Sub
    Friend Sub Init()
        Me.ReInitLGR()
    End Sub

    ''' <summary>
    ''' Rebuilds the group list from the collection's keys and keeps the group named in SelGR if it
    ''' still exists, otherwise the first one. Setting ListeGR.Text selects that item, which
    ''' normally raises ListeGR_SelectedIndexChanged and so refreshes the ID list as well.
    ''' </summary>
    Friend Sub ReInitLGR()
        ListeGR.Items.Clear()
        For Each DE As DictionaryEntry In mCC.mCarte.mPolygones
            ListeGR.Items.Add(DE.Key)
        Next
        If mPolys.CleExiste(SelGR.Text) Then
            ListeGR.Text = SelGR.Text
        ElseIf ListeGR.Items.Count > 0 Then
            ListeGR.Text = ListeGR.Items(0)
        End If
        mCC.BindNomGroupes()
    End Sub
    ''' <summary>
    ''' Rebuilds the ID list in collection order for the group in SelGR and keeps SelID if that ID
    ''' still exists, otherwise the first. When SelGR names no group, the list is left as it was.
    ''' </summary>
    Friend Sub ReInitLID()
        If mPolys.CleExiste(SelGR.Text) Then
            Dim mPolys1 As SELRAZO.Carte.Couches.Polygones.MyPolygones = mPolys(SelGR.Text)
            ListeID.Items.Clear()
            For I As Integer = 0 To mPolys1.Count - 1
                ListeID.Items.Add(mPolys1(I).ID)
            Next
            If mPolys1.ItemExiste(SelID.Text) Then
                ListeID.Text = SelID.Text
            ElseIf mPolys1.Count > 0 Then
                ListeID.Text = ListeID.Items(0)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only a name that is still a key becomes the current group; otherwise SelGR is cleared so
    ''' later button handlers find no group.
    ''' </summary>
    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListeGR.SelectedIndexChanged
        If mPolys.CleExiste(ListeGR.Text) Then
            SelGR.Text = ListeGR.Text
            ReInitLID()
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
            SelGR.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Finds the position of the chosen ID by a linear scan of the group, because
    ''' mCC.mSelectedIndice is an index into the group and not an ID. For IDs "A","B","C", choosing
    ''' "B" sets index 1 and repaints.
    ''' </summary>
    Private Sub ListeID_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListeID.SelectedIndexChanged
        If mPolys.CleExiste(SelGR.Text) Then
            With mPolys(SelGR.Text)
                If .ItemExiste(ListeID.Text) Then
                    SelID.Text = ListeID.Text
                    For I As Integer = 0 To .Count - 1
                        If SelID.Text = CType(.Item(I), SELRAZO.Carte.Couches.Polygones.MyPolygone).ID Then
                            mCC.mSelectedIndice = I
                            Exit For
                        End If
                    Next
                    mCC.P.Invalidate()
                    Return
                End If
            End With
        End If
        Info.Text = "Le groupe sélectionné ou l'identifiant sélectionné n'existe pas"
        SelID.Text = ""
    End Sub
    'Ajoute un groupe
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' AddGR gives the new name; an existing name only writes a message. The group is added
        ' only when the properties dialog returns OK, and this form is shown again on both paths.
        If Not mPolys.CleExiste(AddGR.Text) Then
            Dim mP As New SELRAZO.Carte.Couches.Polygones.MyPolygones
            Dim dp As New DessinPolygonesProprietes(mCC.mCarte, mP)
            Me.Visible = False
            If dp.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' Properties are copied from the dialog's own working group, which is then
                ' disposed.
                mP.GetProprietesFromPolygones(dp.mPolys)
                dp.mPolys.Dispose()
                dp.Dispose()
                Me.Visible = True
            Else
                dp.Dispose()
                Me.Visible = True
                Return
            End If
            ' The group is linked to the map before it enters the collection; setting SelGR to the
            ' new name lets ReInitLGR select it.
            mP.SetParentCarte(mCC.mCarte)
            Info.Text = "Le groupe d'objets a été ajouté"
            mPolys.Add(AddGR.Text, mP)
            SelGR.Text = AddGR.Text
            SelID.Text = ""
            AddID.Text = ""
            ReInitLGR()
        Else
            Info.Text = "Le groupe d'objets existe déjà"
        End If
    End Sub
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mPolys.CleExiste(SelGR.Text) Then
            ' Asks for confirmation; cancelling or having no current group leaves the collection
            ' untouched.
            If MsgBox("Etes-vous sûr de vouloir supprimer le groupe " & SelGR.Text & " ?", MsgBoxStyle.OkCancel, "Suppression du groupe " & SelGR.Text) = MsgBoxResult.Ok Then
                mPolys.Remove(SelGR.Text)
                ' Edit mode and the map selection are reset along with the group list, so nothing
                ' still refers to a position in the removed group.
                mCC.Mode = Fonctions.ModificationMode.Normal
                mCC.ClearSelected()
                mCC.BindNomGroupes()
                Info.Text = "Le groupe d'objets a été supprimé"
                SelGR.Text = ""
                SelID.Text = ""
                AddID.Text = ""
                ' SelGR is empty here, so Redraw takes the branch that redraws every polygon
                ' group; ReInitLGR then selects the first group left.
                Redraw()
                ReInitLGR()
            Else
                Info.Text = "Le groupe d'objets n'a pas été supprimé"
            End If
        Else
            Info.Text = "Le groupe d'objets n'a pas été supprimé"
        End If
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mPolys.CleExiste(SelGR.Text) Then
            ' The dialog gets the existing group; on OK its edited properties are copied back and
            ' only then is the map redrawn.
            Dim dp As New DessinPolygonesProprietes(mCC.mCarte, mPolys.Item(SelGR.Text))
            Me.Visible = False
            If dp.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                mPolys(SelGR.Text).GetProprietesFromPolygones(dp.mPolys)
                dp.mPolys.Dispose()
                Redraw()
            End If
            dp.Close()
            Me.Visible = True
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mPolys.CleExiste(SelGR.Text) Then
            ' Opens the identifier window without a polygon, as a modeless window, and hides this
            ' form; that window receives this form as well.
            Dim dpi As New DessinPolygonesIdentifiant(Me, mAppliForm, mCC, mPolys.Item(SelGR.Text))
            dpi.Show()
            Me.Visible = False
        End If
    End Sub
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        If mPolys.CleExiste(SelGR.Text) AndAlso mPolys(SelGR.Text).ItemExiste(SelID.Text) Then
            ' Same window, but given the polygon with the selected ID so it can be edited.
            Dim dpi As New DessinPolygonesIdentifiant(Me, mAppliForm, mCC, mPolys.Item(SelGR.Text), mPolys(SelGR.Text).Item(SelID.Text))
            dpi.Show()
            Me.Visible = False
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If mPolys.CleExiste(SelGR.Text) AndAlso mPolys(SelGR.Text).ItemExiste(SelID.Text) Then
            ' The split window receives the group name and the selected polygon.
            Dim dp As New DessinPolygonesScinder(mAppliForm, mCC, SelGR.Text, mPolys(SelGR.Text).Item(SelID.Text))
            dp.Show()
            Me.Visible = False
        End If
    End Sub
    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        If mPolys.CleExiste(SelGR.Text) AndAlso mPolys(SelGR.Text).ItemExiste(SelID.Text) Then
            Dim mPolys1 As SELRAZO.Carte.Couches.Polygones.MyPolygone = mPolys(SelGR.Text).Item(SelID.Text)
            ' mPts holds the polygon's zones, so a single-zone polygon (Count = 1) only gets a
            ' message and no split window.
            If mPolys1.mPts.Count > 1 Then
                Dim dp As New DessinPolygonesScinderZones(mAppliForm, mCC, SelGR.Text, mPolys(SelGR.Text).Item(SelID.Text))
                dp.Show()
                Me.Visible = False
            Else
                MsgBox("Le polygône ne contient qu'une seule zone", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Identifiant " & SelID.Text)
            End If

        End If
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mPolys.CleExiste(SelGR.Text) Then
            If mPolys(SelGR.Text).ItemExiste(SelID.Text) Then
                Info.Text = "L'identifiant " & SelID.Text & " associé au groupe d'objets " & SelGR.Text & " a bien été supprimé"
                ' The message is written first, then the polygon is removed by ID and the group's
                ' IsRecreerSelrazo flag is cleared.
                mPolys(SelGR.Text).Remove(SelID.Text)
                mPolys(SelGR.Text).IsRecreerSelrazo = False
                Me.ReInitLID()
                ' SelID still holds the deleted ID, so ReInitLID falls back to the first ID.
                ' Clearing the list text leaves no ID selected.
                ListeID.Text = ""
                Me.Redraw()
            Else
                Info.Text = "L'identifiant sélectionné n'existe pas"
            End If
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
        End If
    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If mPolys.CleExiste(SelGR.Text) Then
            ' The new name must be non-empty and unused; with "A" selected and AddGR "B", a clone
            ' of A is stored under B and A is removed.
            If AddGR.Text <> "" AndAlso Not mPolys.CleExiste(AddGR.Text) Then
                If MsgBox("Etes-vous sûr de vouloir renommer le groupe " & SelGR.Text & " en " & AddGR.Text & " ?", MsgBoxStyle.OkCancel, "Renommer le groupe " & SelGR.Text) = MsgBoxResult.Ok Then
                    Dim tmP As SELRAZO.Carte.Couches.Polygones.MyPolygones = mPolys(SelGR.Text).Clone()
                    mPolys.Remove(SelGR.Text)
                    mPolys.Add(AddGR.Text, tmP)
                    Me.mCC.BindNomGroupes()
                    ' SelGR still holds the old name, so ReInitLGR falls back to the first group;
                    ' setting ListeGR.Text afterwards selects the renamed group.
                    Me.ReInitLGR()
                    ListeGR.Text = AddGR.Text
                End If
            End If
        End If
    End Sub
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        If mPolys.CleExiste(SelGR.Text) Then
            With mPolys(SelGR.Text)
                ' The new ID must be non-empty and unused in the group; the polygon keeps its
                ' position and only its ID changes.
                If .ItemExiste(SelID.Text) AndAlso AddID.Text <> "" AndAlso Not .ItemExiste(AddID.Text) Then
                    CType(.Item(SelID.Text), SELRAZO.Carte.Couches.Polygones.MyPolygone).ID = AddID.Text
                    Me.ReInitLID()
                    ListeID.Text = AddID.Text
                End If
            End With
        End If
    End Sub
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        If mPolys.CleExiste(SelGR.Text) Then
            With mPolys(SelGR.Text)
                ' A group can become the active layer only with a .selrazo table; the data panel
                ' is given the type name of TypeDeParent.Polygone and the group name.
                If Not .TaSELRAZO Is Nothing Then
                    Me.mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Polygone.ToString
                    Me.mCC.mPanelDC.NomGroupe.Text = SelGR.Text
                Else
                    MsgBox("Le groupe " & SelGR.Text & " a été dessiné, les polygônes doivent d'abord être enregistrés au format .msh", MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Activation de calque")
                End If
            End With
        End If
    End Sub
    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        EnregistrerPolysGroupeSous(SelGR.Text)
    End Sub
    Friend Sub EnregistrerPolysGroupeSous(ByVal NomGR As String)
        ' Only a successful save selects the group, activates it as a layer and rebinds the data
        ' with False.
        If mPolys.EnregistrerGroupeSous(NomGR) Then
            SelGR.Text = NomGR
            ' This activates the saved group as the layer. Button12_Click only does so when the
            ' group has a .selrazo table; otherwise it shows a message.
            Me.Button12_Click(Nothing, Nothing)
            mCC.DataBind(False)
        End If
    End Sub
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        OuvrePolysMSH()
    End Sub
    Friend Sub OuvrePolysMSH()
        ' The file dialog starts in the last directory visited and shows only .msh files; on OK
        ' the file goes to mCC.AjouteMSH and both the map's group names and this list are
        ' refreshed.
        Dim O As New SELRAZO.Windows.Forms.Librairies.OpenFile
        O.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        O.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
        Dim R As System.Windows.Forms.DialogResult = O.ShowDialog()
        If R = System.Windows.Forms.DialogResult.OK Then
            mCC.AjouteMSH(O.FileName, "", True)
            mCC.BindNomGroupes()
            ReInitLGR()
        End If
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        OuvreValeursPolys(SelGR.Text)
    End Sub
    Friend Sub OuvreValeursPolys(ByVal NomGr As String)
        ' A name that is not a key is ignored; otherwise it becomes the current group.
        If Not mPolys.CleExiste(NomGr) Then Return
        SelGR.Text = NomGr
        With mPolys(NomGr)
            ' A negative mIDIndex means no identifier variable is defined, and the join needs one
            ' on the group side.
            If .mIDIndex < 0 Then
                MsgBox("Pour ajouter un fichier de valeurs, vous devez avoir défini une variable comme identifiant pour le groupe de polygones " & NomGr & ".", MsgBoxStyle.Information, "Ouverture d'un fichier de valeurs")
                Return
            Else
                Dim mmt As New SELRAZO.Data.MyTable
                Dim Fm As New SELRAZO.Carte.Formes.Variables.MMTChoixValeur
                If Fm.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
                    Return
                Else
                    ' The values table is opened on the file chosen in the dialog; Fm.ID and
                    ' Fm.Valeur are the names of its key and value columns.
                    mmt.Fichier = Fm.MmtOuvre1.Fichier
                    Dim vars As MyVariables = mmt.VariablesAttributs
                    Dim ID As Integer = vars.IndiceVariable(Fm.ID), Valeur As Integer = vars.IndiceVariable(Fm.Valeur)
                    ' Without a .selrazo table there is no left side for the join: the user is warned
                    ' and nothing is joined.
                    If .TaSELRAZO Is Nothing Then
                        MsgBox("Aucune table .selrazo n'est associée au fond de carte." & vbNewLine & _
                               "Vous devez enregistrer le fond de carte et le réouvrir", MsgBoxStyle.Exclamation, "Mauvais format")
                        mmt.CloseTable()
                        Return
                    End If
                    ' SIG is the name of the group's identifier variable in its .selrazo table and
                    ' serves as the left key of the join.
                    Dim SIG As String = .TaSELRAZO.mVariables(.mIDIndex).Nom
                    ' Both tables are closed before MyFichier.JointureGaucheID runs on the group.
                    .TaSELRAZO.CloseTable()
                    mmt.CloseTable()
                    'Jointure gauche avec le fichier .selrazo
                    SELRAZO.Carte.Base.MyFichier.SetHandle(mCC)
                    SELRAZO.Carte.Base.MyFichier.JointureGaucheID(mPolys(NomGr), mmt, SIG, Fm.ID, False)
                    SELRAZO.Carte.Base.MyFichier.RemoveHandle(mCC)
                    .TaSELRAZO.Fichier = .TaSELRAZO.Fichier 'Pour qu'il donne les informations de delimitation
                    ' The group's variable list is emptied and refilled from the table's
                    ' attributes, so the joined columns become visible.
                    .Vars.Dispose()
                    .Vars.AddImport(.TaSELRAZO.VariablesAttributs)
                    ID = vars.IndiceVariable(SIG)
                    Valeur = vars.IndiceVariable(Fm.Valeur)
                    ' The handler ignores sender and e, so Nothing is passed. This activates the
                    ' group as the layer now that it has a .selrazo table.
                    Button12_Click(Nothing, Nothing)
                    ' After activation, the data view is refreshed on the table's file, then
                    ' rebound with True and the data panel bound again.
                    mCC.onAfficheDonnees(mCC, .TaSELRAZO.Fichier)
                    mCC.DataBind(True)
                    mCC.DCBind()
                End If
            End If
        End With
    End Sub
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        ' The merge dialog works on the whole collection, and Cancel changes nothing.
        Dim fm As New FusionMSH(mPolys)
        Me.Visible = False
        If fm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim F As ArrayList = fm.B
            ' fm.B comes back as group names and each entry is replaced in place by that group's
            ' source .msh path. For groups "A","B" the list becomes their two file paths, which
            ' are merged into the file named in FDest.
            For I As Integer = 0 To F.Count - 1
                Dim FSrcMSH As String = mPolys(F(I)).FichierSourceMSH
                F(I) = FSrcMSH
            Next
            SELRAZO.Carte.Base.MyFichier.SetHandle(mCC)
            SELRAZO.Carte.Base.MyFichier.FusionMSH(fm.FDest.Text, F)
            SELRAZO.Carte.Base.MyFichier.RemoveHandle(mCC)
        End If
        Me.Visible = True
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Only the current group's diagrams are edited; on OK its diagrams, their legend and the
        ' final bitmap are redrawn in three progress steps.
        Dim mP As SELRAZO.Carte.Couches.Polygones.MyPolygones
        If mPolys.CleExiste(SelGR.Text) Then
            mP = mPolys(SelGR.Text)
            Dim dv As New Dessin.Diagrammes.DiagrammeVSUP(mCC.mCarte, mPolys(SelGR.Text))
            Me.Visible = False
            If dv.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                mCC.InitialiseProgressBar(3)
                mCC.onDemarreProgress()
                mP.RedrawDiagrammes()
                mP.RedrawLegendeDiagrammes()
                mCC.mCarte.RedrawBMPFinal()
                mCC.onFinProgress()
                mCC.P.Invalidate()
            End If
            dv.Close()
            Me.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' With a current group, only that group and the shared legend are redrawn; otherwise every
    ''' polygon group is redrawn. Both branches rebuild the final bitmap and repaint the panel.
    ''' </summary>
    Friend Sub Redraw()
        If mPolys.CleExiste(SelGR.Text) Then
            With mPolys(SelGR.Text)
                mCC.InitialiseProgressBar(3)
                mCC.onDemarreProgress()
                .Redraw()
                mPolys.RedrawLegende()
                mCC.mCarte.RedrawBMPFinal()
                mCC.onFinProgress()
                mCC.P.Invalidate()
            End With
        Else
            mCC.InitialiseProgressBar(3)
            mCC.onDemarreProgress()
            mCC.mCarte.RedrawPolygones(False)
            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()
            mCC.P.Invalidate()

        End If
    End Sub
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' The map leaves its edit mode before this form closes, and the repaint shows the change.
        mCC.Mode = Fonctions.ModificationMode.Normal
        mCC.P.Invalidate()

        Me.Close()
    End Sub

    'Legende
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' The form is hidden while the legend properties are edited; SetProprietes returning True
        ' triggers a redraw.
        Me.Visible = False
        If mCC.mCarte.mPolygones.mLegend.SetProprietes() Then
            Me.Redraw()
        End If
        Me.Visible = True
    End Sub
    'Dessiner la légende
    Private Sub IsLegend_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
        ' mPolys is assigned after InitializeComponent, so this check skips events raised while
        ' the designer sets the initial value.
        If Not mPolys Is Nothing Then
            mPolys.IsLegend = IsLegend.Checked
            Me.Redraw()
        End If
    End Sub
    Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
        ' Same guard as for the legend; the flag is stored on the whole collection before
        ' redrawing.
        If Not mPolys Is Nothing Then
            mPolys.IsDrawOnlyIntersect = IsDrawOnlyIntersect.Checked
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Forwards code compilation unchanged to the map control.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        Me.mCC.onCompile(Code, Silent, Forced)
    End Sub
End Class
End Namespace
