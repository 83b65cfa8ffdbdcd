' A tool window for managing the polygon groups of a map: it lists the groups, lists the polygons
' of the chosen group by identifier, and opens child forms to create, edit, rename, split, save,
' open, merge and chart groups. The current group and identifier live in the SelGR and SelID text
' boxes, which nearly every handler reads. ReInitLGR and ReInitLID only set the list boxes' Text,
' while the SelectedIndexChanged handlers copy the user's choice into SelGR and SelID. After any
' change to shapes or display flags, Redraw rebuilds the affected polygon layers and the final
' bitmap, then invalidates the map panel.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches


Namespace Formes.Dessin.Polygones
Public Class DessinPolygones
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
#Region "Variables"
    ''' <summary>
    ''' Map control through which every redraw, mode change, selection and binding goes; assigned
    ''' only when the constructor receives a control.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' Application form, used as this window's owner and passed on to the non-modal child forms.
    ''' </summary>
    Private mAppliForm As Object
    ''' <summary>
    ''' The map's own layer list (mCC.mCarte.mListeCouches), not a copy, so adding, removing or
    ''' renaming groups here changes the map directly.
    ''' </summary>
    Private mPolys As MyListeCouches
    ''' <summary>
    ''' With a control, the window is kept on top of and owned by the application form; with
    ''' Nothing, every field stays Nothing, which the two checkbox handlers test before acting.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        If CC IsNot Nothing Then
            mCC = CC
            mPolys = mCC.mCarte.mListeCouches
            mAppliForm = Appliform
            Me.TopMost = True
            Me.Owner = Appliform
        End If
    End Sub
    ''' <summary>
    ''' Copies the layer list's flags into the checkboxes before filling the lists; if a flag
    ''' differs from the box's current state, its CheckedChanged handler runs, writes the same value
    ''' back and redraws.
    ''' </summary>
    Private Sub DessinPolygones_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        IsDrawOnlyIntersect.Checked = mCC.mCarte.mListeCouches.IsDrawOnlyIntersect
        IsLegend.Checked = mCC.mCarte.mListeCouches.IsLegend
        Init()
    End Sub
    Friend Sub Init()
        ReInitLGR()
    End Sub
    ''' <summary>
    ''' Rebuilds the group list from the keys of mCC.mCarte.Polygones and keeps SelGR selected if
    ''' that group still exists, otherwise picks the first group; with no groups the list is left
    ''' empty and its Text unchanged.
    ''' </summary>
    Friend Sub ReInitLGR()
        Dim StrArgGR As System.Collections.DictionaryEntry
        ListeGR.Items.Clear()
        For Each StrArgGR In mCC.mCarte.Polygones
            ListeGR.Items.Add(StrArgGR.Key)
        Next
        If mPolys.CleExiste(SelGR.Text) Then
            ListeGR.Text = SelGR.Text
        Else
            If ListeGR.Items.Count > 0 Then ListeGR.Text = ListeGR.Items(0)
        End If
        mCC.BindNomGroupes()
    End Sub

    ''' <summary>
    ''' Refills the identifier list only when SelGR names an existing group, otherwise the old items
    ''' stay; keeps SelID if that polygon is still in the group, else selects the first identifier.
    ''' </summary>
    Friend Sub ReInitLID()
        Dim I As Integer
        If mPolys.CleExiste(SelGR.Text) = True Then
            Dim Poly As MyPolygones = mPolys.Item(SelGR.Text)
            ListeID.Items.Clear()
            For I = 0 To Poly.Count - 1
                ListeID.Items.Add(Poly.Item(I).Identifiant)
            Next
            If Poly.ItemExiste(SelID.Text) Then
                ListeID.Text = SelID.Text
            Else
                If Poly.Count > 0 Then ListeID.Text = ListeID.Items(0)
            End If

        End If
    End Sub
    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        If mPolys.CleExiste(ListeGR.Text) Then
            SelGR.Text = ListeGR.Text
            ReInitLID()
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
            SelGR.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' The linear search gives the polygon's position in the group, e.g. identifiers A, B, C with
    ''' SelID B set mSelectedIndice to 1; the panel is then invalidated to show that selection.
    ''' </summary>
    Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If mPolys.CleExiste(SelGR.Text) = True Then
            Dim Poly As MyPolygones = mPolys.Item(SelGR.Text)
            If Poly.ItemExiste(ListeID.Text) Then
                SelID.Text = ListeID.Text
                Dim I As Integer
                For I = 0 To Poly.Count - 1
                    If SelID.Text = Poly.Item(I).Identifiant Then
                        mCC.mSelectedIndice = I
                        Exit For
                    End If
                Next
                mCC.P.Invalidate()
            Else
                Info.Text = LANGMESSAGES.GetStringByNumber("Carte.133")
                SelID.Text = ""
            End If
        Else
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte.133")
            SelID.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' An empty name or a name already in the list is refused with a message; nothing is added
    ''' until the properties dialog returns OK.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Ajout d'un groupe de polygones
        If AddGR.Text = "" Then Info.Text = "Le nom du groupe ne doit pas être vide" : Exit Sub
        If mPolys.CleExiste(AddGR.Text) = False Then
            Dim Poly As New MyPolygones
            ' The new group is edited in the dialog while this window is hidden; on OK its
            ' properties are copied from the dialog's working copy, which is then disposed, and on
            ' cancel the new group is dropped.
            Dim frm As New DessinPolygonesProprietes(mCC.mCarte, Poly)
            Me.Visible = False
            If frm.ShowDialog() = DialogResult.OK Then
                Poly.GetProprietesFromPolygones(frm.mPolys)
                frm.mPolys.Dispose()
                frm.Dispose()
                Me.Visible = True
            Else
                frm.Dispose()
                Me.Visible = True
                Exit Sub
            End If
            ' The parent map is set before the group enters the list, and SelGR is set to the new
            ' name so ReInitLGR selects it.
            Poly.SetParentCarte(mCC.mCarte)
            Info.Text = "Le groupe d'objets a été ajouté"
            mPolys.Add(AddGR.Text, Poly)
            SelGR.Text = AddGR.Text
            SelID.Text = ""
            AddID.Text = ""
            ReInitLGR()
        Else
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte.132", "GR", AddGR.Text)
        End If
    End Sub
    Private Sub Button6_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'Suppression d'un groupe de polygones
        If mPolys.CleExiste(SelGR.Text) = True Then
            ' Nothing is removed unless the user confirms.
            If LANGMESSAGES.GetOkCancel("Carte.128", "GR", SelGR.Text) = DialogResult.OK Then
                mPolys.Remove(SelGR.Text)
                ' Returning to Normal mode and clearing the selection keeps the control from
                ' acting on polygons of the removed group.
                mCC.Mode = Fonctions.ModificationMode.Normal
                mCC.ClearSelected(True)
                mCC.BindNomGroupes()
                Info.Text = "Le groupe d'objets a été supprimé"
                ' SelGR is cleared before Redraw and ReInitLGR, so Redraw finds no selected group
                ' and redraws every polygon layer, and ReInitLGR then selects the first group left.
                SelGR.Text = ""
                SelID.Text = ""
                AddID.Text = ""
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
        'Modification d'un groupe de polygônes
        If mPolys.CleExiste(SelGR.Text) Then
            ' The dialog edits the existing group; its properties are copied back through
            ' ToPolygones and the map redrawn only on OK, while this window is shown again in
            ' every case.
            Dim frm As New DessinPolygonesProprietes(mCC.mCarte, mPolys.Item(SelGR.Text))
            Me.Visible = False
            If frm.ShowDialog() = DialogResult.OK Then
                mPolys.Item(SelGR.Text).ToPolygones.GetProprietesFromPolygones(frm.mPolys)
                frm.mPolys.Dispose()
                Redraw()
            End If
            frm.Dispose()
            Me.Visible = True
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Identifiant d'un polygone
        If mPolys.CleExiste(SelGR.Text) Then
            ' The identifier form is opened non-modally with this instance and the selected group,
            ' and this window is hidden rather than closed.
            Dim frm As New DessinPolygonesIdentifiant(Me, mAppliForm, mCC, mPolys.Item(SelGR.Text))
            frm.Show()
            Me.Visible = False
        End If
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        'Identifiant d'un polygone
        If mPolys.CleExiste(SelGR.Text) = True AndAlso mPolys.Item(SelGR.Text).ItemExiste(SelID.Text) Then
            ' Same form as above, but handed the selected polygon as well, so it starts from that
            ' polygon instead of a new one.
            Dim frm As New DessinPolygonesIdentifiant(Me, mAppliForm, mCC, mPolys.Item(SelGR.Text), CType(mPolys.Item(SelGR.Text)(SelID.Text), MyPolygone))
            frm.Show()
            Me.Visible = False
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        'Scindage d'un polygone
        If mPolys.CleExiste(SelGR.Text) = True AndAlso mPolys.Item(SelGR.Text).ItemExiste(SelID.Text) Then
            ' Splitting needs both a selected group and an existing selected identifier; the group
            ' name and polygon go to the split form.
            Dim frm As New DessinPolygonesScinder(mAppliForm, mCC, SelGR.Text, mPolys.Item(SelGR.Text)(SelID.Text))
            frm.Show()
            Me.Visible = False
        End If
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        'Scindage de zones disjointes
        If mPolys.CleExiste(SelGR.Text) = True AndAlso mPolys.Item(SelGR.Text).ItemExiste(SelID.Text) Then
            Dim Pol As MyPolygone = mPolys.Item(SelGR.Text)(SelID.Text)
            ' Separating disjoint zones only makes sense when the polygon holds more than one
            ' point list; with one, the user is told there is a single zone.
            If Pol.mPts.Count > 1 Then
                Dim frm As New DessinPolygonesScinderZones(mAppliForm, mCC, SelGR.Text, mPolys.Item(SelGR.Text)(SelID.Text))
                frm.Show()
                Me.Visible = False
            Else
                MsgBox("Le polygône ne contient qu'une seule zone", MsgBoxStyle.Information, "Identifiant " + SelID.Text)
            End If
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        'Suppression d'un polygone dans le groupe
        If mPolys.CleExiste(SelGR.Text) Then
            If mPolys.Item(SelGR.Text).ItemExiste(SelID.Text) Then
                ' The message is composed before removal; after removal IsRecreerSelrazo is
                ' cleared on the group, the identifier list rebuilt and its text blanked.
                Info.Text = "L'identifiant " + SelID.Text + " associé au groupe d'objets " + SelGR.Text + " a bien été supprimé"
                CType(mPolys.Item(SelGR.Text), MyPolygones).Remove(SelID.Text)
                CType(mPolys.Item(SelGR.Text), MyPolygones).IsRecreerSelrazo = False
                ReInitLID()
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
        'Remanage du groupe d'objets
        If mPolys.CleExiste(SelGR.Text) AndAlso AddGR.Text <> "" AndAlso mPolys.CleExiste(AddGR.Text) = False Then
            If LANGMESSAGES.GetOkCancel("Carte.129", "GR", SelGR.Text) = DialogResult.OK Then
                ' A clone is stored under the new key and the old key removed, e.g. renaming "A"
                ' to "B" leaves only "B"; ListeGR.Text is set afterwards because ReInitLGR would
                ' pick the first group, SelGR still naming the removed key.
                Dim Ptr As MyPolygones = CType(mPolys.Item(SelGR.Text).Clone, MyPolygones)
                mPolys.Remove(SelGR.Text)
                mPolys.Add(AddGR.Text, Ptr)
                mCC.BindNomGroupes()
                ReInitLGR()
                ListeGR.Text = AddGR.Text
            End If
        End If
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        'Remanage du groupe d'objets
        If mPolys.CleExiste(SelGR.Text) Then
            Dim Ptr As MyPolygones = CType(mPolys.Item(SelGR.Text), MyPolygones)
            ' Renames a polygon in place; the new identifier must be non-empty and not already
            ' used in the group, so identifiers stay unique.
            If Ptr.ItemExiste(SelID.Text) AndAlso AddID.Text <> "" AndAlso Ptr.ItemExiste(AddID.Text) = False Then
                Dim PtrC As MyPolygone = Ptr.Item(SelID.Text)
                PtrC.Identifiant = AddID.Text
                ReInitLID()
                ListeID.Text = AddID.Text
            End If
        End If
    End Sub


    ''' <summary>
    ''' Activating the layer writes the Polygone type and the group name into the map panel's group
    ''' fields.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        'Activer le calque
        If mPolys.CleExiste(SelGR.Text) Then
            Dim ptr As MyPolygones = CType(mPolys.Item(SelGR.Text), MyPolygones)
            ' A group without TableSELRAZO was drawn but not saved as .msh and cannot be
            ' activated; activation fills the panel's type and name fields.
            If ptr.TableSELRAZO IsNot Nothing Then
                mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Polygone.ToString
                mCC.mPanelDC.NomGroupe.Text = SelGR.Text
            Else
                MsgBox("Le groupe " + SelGR.Text + " a été dessiné, les polygônes doivent d'abord être enregistrés au format .msh", MsgBoxStyle.Information, "Activation de calque")
            End If
        End If
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        EnregistrerPolysGroupeSous(SelGR.Text)
    End Sub

    ''' <summary>
    ''' Only after a successful save is the group selected, activated by calling the handler
    ''' directly (its arguments are unused) and the control rebound.
    ''' </summary>
    Friend Sub EnregistrerPolysGroupeSous(NomGR As String)
        If mPolys.EnregistrerGroupeSous(NomGR) Then
            SelGR.Text = NomGR
            Button12_Click(Nothing, Nothing) 'ActiveCalque
            mCC.DataBind(False)
        End If
    End Sub
    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        OuvrePolysMSH()
    End Sub

    ''' <summary>
    ''' The chosen .msh file is added to the map, then the group names are rebound and the group
    ''' list rebuilt so the new group appears.
    ''' </summary>
    Friend Sub OuvrePolysMSH()
        Dim frm As New Selrazo.Windows.Forms.Librairies.OpenFile
        frm.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        If frm.ShowDialog() = DialogResult.OK Then
            mCC.AjouteMSH(frm.FileName, "", True)
            mCC.BindNomGroupes()
            ReInitLGR()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        OuvreValeursPolys(SelGR.Text)
    End Sub

    ''' <summary>
    ''' Selects the named group before opening its values; an unknown name does nothing.
    ''' </summary>
    Friend Sub OuvreValeursPolys(NomGr As String)
        If mPolys.CleExiste(NomGr) Then
            SelGR.Text = NomGr
            Dim Pol As MyPolygones = mPolys(NomGr)
            If Pol IsNot Nothing Then
                Pol.OuvreValeurs()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The merge dialog returns group names in frm.B; the loop replaces each name in place by that
    ''' group's source .msh path, e.g. ["A","B"] becomes A's and B's source files, before the file
    ''' merge runs.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        Dim frm As New Selrazo.Carte.Formes.Assistants.FusionMSH(mPolys, Fonctions.TypeDeParent.Polygone)
        Me.Visible = False
        If frm.ShowDialog() = DialogResult.OK Then
            Dim Liste As ArrayList = frm.B
            Dim I As Integer
            Dim FichMSH As String
            For I = 0 To Liste.Count - 1
                FichMSH = CType(mPolys.Item(CStr(Liste.Item(I))), MyPolygones).FichierSourceMSH
                Liste.Item(I) = FichMSH

            Next
            ' The merge runs with the map control attached through SetHandle and detached right
            ' after.
            MyFichier.SetHandle(mCC)
            MyFichier.FusionMSH(frm.FDest.Text, Liste)
            MyFichier.RemoveHandle(mCC)
        End If
        Me.Visible = True
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        'Gestion des diagrammes VSUP associés aux polygones
        If mPolys.CleExiste(SelGR.Text) Then
            ' After the diagram dialog returns OK, the group's diagrams and their legend are
            ' redrawn, then the final bitmap, under a three-step progress bar.
            Dim frm As New Selrazo.Carte.Formes.Dessin.Diagrammes.DiagrammeVSUP(mCC.mCarte, mPolys.Item(SelGR.Text))
            Me.Visible = False
            If frm.ShowDialog() = DialogResult.OK Then
                Dim Poly As MyPolygones = mPolys.Item(SelGR.Text)
                mCC.InitialiseProgressBar(3)
                mCC.onDemarreProgress()
                Poly.RedrawDiagrammes()
                Poly.RedrawLegendeDiagrammes()
                mCC.mCarte.RedrawBMPFinal()
                mCC.onFinProgress()
                mCC.P.Invalidate()

            End If
            frm.Close()
            Me.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' With a selected group, only that group is redrawn plus the legend of the whole list; with
    ''' none, all polygon layers are redrawn; both branches finish with the final bitmap and a panel
    ''' refresh.
    ''' </summary>
    Friend Sub Redraw()
        If mPolys.CleExiste(SelGR.Text) Then


            Dim Polys As MyPolygones = mPolys.Item(SelGR.Text)
            mCC.InitialiseProgressBar(3)
            mCC.onDemarreProgress()
            Polys.ReDrawIA()
            mPolys.RedrawLegende()
            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()
            mCC.P.Invalidate()
        Else
            mCC.InitialiseProgressBar(3)
            mCC.onDemarreProgress()
            mCC.mCarte.RedrawPolygones(False)
            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()
            mCC.P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Leaving Normal mode set and refreshing the panel means no edit state of this tool remains on
    ''' the map after closing.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        mCC.Mode = Fonctions.ModificationMode.Normal
        mCC.P.Invalidate()
        Me.Close()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Me.Visible = False
        ' The window is hidden while the legend properties are edited, and the map is redrawn only
        ' when SetProprietes returns True.
        If mCC.mCarte.mListeCouches.Legende.SetProprietes() Then
            Redraw()
        End If
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Both flag handlers write straight into the layer list and redraw at once.
    ''' </summary>
    Private Sub IsLegend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
        If mPolys IsNot Nothing Then
            mPolys.IsLegend = IsLegend.Checked
            Redraw()
        End If
    End Sub

    Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
        If mPolys IsNot Nothing Then
            mPolys.IsDrawOnlyIntersect = IsDrawOnlyIntersect.Checked
            Redraw()
        End If
    End Sub
    ''' <summary>
    ''' Forwards compile requests unchanged to the map control.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        mCC.onCompile(Code, Silent, Forced)
    End Sub

#End Region
End Class
End Namespace
