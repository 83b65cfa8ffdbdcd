' A tool window for managing the network groups held in the map's layer list, and the identifiers
' within each group. The text of SelGR and SelID holds the current group and identifier. Each
' handler looks that text up in mReseaux before acting, and does nothing or reports in Info when
' the lookup fails. Changes to the collection are followed by ReInitLGR or ReInitLID to rebuild
' the combo boxes, and by Redraw to repaint the map. Dialogs that edit a group hide this window
' while they are open and show it again afterwards.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Carte.Formes.Dessin.Commun
Imports Selrazo.Carte.Base.MyRefentielles
Imports Selrazo.Carte.Base
Imports Selrazo.Config.Déclarations

Namespace Formes.Dessin.Reseaux
Partial Public Class DessinReseaux
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Map control that owns the map, its drawing panel and its progress bar; almost every member
    ''' goes through it.
    ''' </summary>
    Dim mCC As CartesControl
    ''' <summary>
    ''' Main application form, used as Owner and handed on to the identifier drawing windows.
    ''' </summary>
    Dim mAppliForm As Object
    ''' <summary>
    ''' Shortcut to mCC.mCarte.mListeCouches, the keyed list of network groups that every lookup by
    ''' SelGR.Text uses.
    ''' </summary>
    Dim mReseaux As Couches.MyListeCouches

    ''' <summary>
    ''' When CC is Nothing, none of the fields are set and the window is not attached to an owner.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If Not CC Is Nothing Then
            mCC = CC
            mReseaux = mCC.mCarte.mListeCouches
            Me.mAppliForm = Appliform
            Me.TopMost = True
            Me.Owner = Appliform
        End If

    End Sub

    ''' <summary>
    ''' Setting Checked raises CheckedChanged only when the value actually changes, so loading may
    ''' trigger one Redraw per checkbox whose designer default differs from the stored flag.
    ''' </summary>
    Private Sub DessinReseaux_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IsDrawOnlyIntersect.Checked = mCC.mCarte.mListeCouches.IsDrawOnlyIntersect
        IsLegend.Checked = mCC.mCarte.mListeCouches.IsLegend
        Init()
    End Sub

    Friend Sub Init()
        ReInitLGR()
    End Sub

    ''' <summary>
    ''' The group names come from mCC.mCarte.Reseaux, but the check that keeps the selection uses
    ''' mReseaux. The previous group stays selected if it still exists; otherwise the first entry is
    ''' chosen. Setting ListeGR.Text can select an item and so run ListeGR_SelectedIndexChanged,
    ''' which copies it into SelGR.
    ''' </summary>
    Friend Sub ReInitLGR()
        ListeGR.Items.Clear()
        Dim DE As DictionaryEntry
        For Each DE In mCC.mCarte.Reseaux
            ListeGR.Items.Add(DE.Key)
        Next
        If mReseaux.CleExiste(SelGR.Text) Then
            ListeGR.Text = SelGR.Text
        ElseIf ListeGR.Items.Count > 0 Then
            ListeGR.Text = ListeGR.Items(0)
        End If
        ' The map control's list of group names is rebound so that it matches the collection just
        ' listed.
        mCC.BindNomGroupes()
    End Sub

    ''' <summary>
    ''' Keeps SelID if that identifier is still in the group; otherwise falls back to the first one.
    ''' ListeID is left as it is when SelGR names no group.
    ''' </summary>
    Friend Sub ReInitLID()
        ' Initialisation de la ComboBox
        Dim GR As Selrazo.Carte.Couches.MyReseaux = mReseaux(SelGR.Text)
        If Not GR Is Nothing Then
            ListeID.Items.Clear()
            Dim i As Integer
            For i = 0 To GR.Count - 1
                ListeID.Items.Add(GR.Item(i).Identifiant)
            Next
            If GR.ItemExiste(SelID.Text) Then
                ListeID.Text = SelID.Text
            ElseIf GR.Count > 0 Then
                ListeID.Text = ListeID.Items(0)
            End If
        End If
    End Sub

    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        If mReseaux.CleExiste(ListeGR.Text) Then
            SelGR.Text = ListeGR.Text
            ' Pointing the drawing panel at this group makes later drawing on the map apply to it.
            mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Reseau.ToString
            mCC.mPanelDC.NomGroupe.Text = SelGR.Text
            ReInitLID()
        Else
            Info.Text = "Le groupe sélectionné n'existe pas"
            SelGR.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Resolves the chosen identifier to its position in the group, with a linear scan. For
    ''' example, with identifiers A, B and C and B chosen, mSelectedIndice becomes 1. The map is
    ''' then repainted to show that item. Every failing path falls through to the shared message and
    ''' the clearing of SelID.
    ''' </summary>
    Private Sub ListeID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If mReseaux.CleExiste(SelGR.Text) Then
            Dim GR As Selrazo.Carte.Couches.MyReseaux = mReseaux(SelGR.Text)
            ' OpenPTS is called before the identifier is checked, so it also runs when the check
            ' then fails.
            GR.OpenPTS()
            If GR.ItemExiste(ListeID.Text) Then
                SelID.Text = ListeID.Text
                Dim i As Integer
                For i = 0 To GR.Count - 1
                    If SelID.Text = GR.Item(i).Identifiant Then
                        mCC.mSelectedIndice = i
                        Exit For
                    End If
                Next
                mCC.P.Invalidate()
                Exit Sub
            End If
        End If
        Info.Text = LANGMESSAGES.GetStringByNumber("Carte.133")
        SelID.Text = ""
    End Sub

    ''' <summary>
    ''' A group is added only under a name that is neither empty nor already in use. The window
    ''' stays hidden while the properties dialog is modal and is shown again on both outcomes.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If AddGR.Text = "" Then Info.Text = "Le nom du groupe ne doit pas être vide" : Exit Sub
        If Not mReseaux.CleExiste(AddGR.Text) Then
            Dim GR As New Selrazo.Carte.Couches.MyReseaux
            Dim DRP As New Reseaux.DessinReseauxProprietes(mCC.mCarte, GR)
            Me.Visible = False
            If DRP.ShowDialog() = DialogResult.OK Then
                GR.GetProprietesFromReseaux(DRP.mReseaux)
                DRP.mReseaux.Dispose()
                DRP.Dispose()
                Me.Visible = True
            Else
                DRP.Dispose()
                Me.Visible = True
                Exit Sub
            End If
            GR.SetParentCarte(mCC.mCarte)
            Info.Text = "Le groupe de réseaux a été ajouté"
            mReseaux.Add(AddGR.Text, GR)
            SelGR.Text = AddGR.Text
            SelID.Text = ""
            AddID.Text = ""
            ReInitLGR()
        Else
            Info.Text = LANGMESSAGES.GetStringByNumber("Carte.132", "GR", AddGR.Text)
        End If

    End Sub

    ''' <summary>
    ''' Edits the selected group's properties. The dialog works on its own DRP.mReseaux, and that
    ''' copy is applied to the stored group only on OK. The copy is then disposed and the map
    ''' redrawn.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mReseaux.CleExiste(SelGR.Text) Then
            Dim DRP As New Reseaux.DessinReseauxProprietes(mCC.mCarte, mReseaux(SelGR.Text))
            Me.Visible = False
            If DRP.ShowDialog() = DialogResult.OK Then
                mReseaux(SelGR.Text).ToReseaux.GetProprietesFromReseaux(DRP.mReseaux)
                DRP.mReseaux.Dispose()
                Redraw()
            End If
            DRP.Dispose()
            Me.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Deletion needs the group to exist and the user to confirm. Both refusals leave the
    ''' collection untouched and give the same message.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mReseaux.CleExiste(SelGR.Text) Then
            If LANGMESSAGES.GetOkCancel("Carte.128", "GR", SelGR.Text) = DialogResult.OK Then
                mReseaux.Remove(SelGR.Text)
                mCC.BindNomGroupes()
                Info.Text = "Le groupe de réseaux a été supprimé"
                ' SelGR is cleared before Redraw and ReInitLGR. An empty SelGR makes
                ' Redraw take the whole-map branch.
                SelGR.Text = ""
                SelID.Text = ""
                AddID.Text = ""
                Redraw()
                ReInitLGR()
            Else
                Info.Text = "Le groupe de réseaux n'a pas été supprimé"
            End If
        Else
            Info.Text = "Le groupe de réseaux n'a pas été supprimé"
        End If
    End Sub

    ''' <summary>
    ''' Creates an empty network under the new identifier. SelID is set before ReInitLID, so the
    ''' rebuilt list selects the new entry.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' On teste si le réseau auquel on veut associer l'identifiant existe
        If mReseaux.CleExiste(SelGR.Text) Then
            ' On teste si l'identifiant n'est pas vide et si il  n'a pas déjà été associé à un réseau
            If Not mReseaux(SelGR.Text).ItemExiste(AddID.Text) And AddID.Text <> "" Then
                Info.Text = "L'identifiant associé au groupe de réseaux " & SelGR.Text & " a bien été ajouté"
                If IsMessage.Checked Then MsgBox("Vous devez maintenant dessiner le réseau en cliquant sur le bouton 'Commencer le dessin du réseau'.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "Dessin de réseaux")
                Dim AjoutREs As New Selrazo.Carte.Couches.MyReseau
                AjoutREs.Identifiant = AddID.Text
                SelID.Text = AddID.Text
                ' On associe l'id au réseau
                mReseaux.Item(SelGR.Text).AddIfNotExist(AjoutREs)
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

    ''' <summary>
    ''' After the removal, SelID still holds the removed identifier, so ReInitLID falls back to the
    ''' first remaining one. The group is flagged IsRecreerSelrazo and the map control is put back
    ''' into normal mode before the redraw.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' On teste si le réseau auquel on veut associer l'identifiant existe
        If mReseaux.CleExiste(SelGR.Text) Then
            ' On teste si l'identifiant existe et si il  n'a été associé à un réseau
            If mReseaux(SelGR.Text).ItemExiste(SelID.Text) Then
                Info.Text = "L'identifiant " & SelID.Text & " associé au groupe de réseaux " & SelGR.Text & " a bien été supprimé"
                mReseaux.Item(SelGR.Text).Remove(SelID.Text)
                mReseaux.Item(SelGR.Text).ToReseaux.IsRecreerSelrazo = True
                mCC.Mode = Fonctions.ModificationMode.Normal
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
    ''' Renames the selected group by storing a clone under the new key and removing the old key.
    ''' This runs only when the old name exists, the new name is not empty, no group already uses
    ''' it, and the user confirms.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim GR As Selrazo.Carte.Couches.MyReseaux
        If (mReseaux.CleExiste(SelGR.Text)) AndAlso _
                (AddGR.Text <> "") AndAlso _
                Not mReseaux.CleExiste(AddGR.Text) Then
            If (LANGMESSAGES.GetOkCancel("Carte.129", "GR", SelGR.Text) = DialogResult.OK) Then
                GR = mReseaux(SelGR.Text).Clone
                mReseaux.Remove(SelGR.Text)
                mReseaux.Add(AddGR.Text, GR)
                SelGR.Text = AddGR.Text
                mCC.BindNomGroupes()
                ReInitLGR()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renames the selected identifier in place. This runs only when it exists and the new name is
    ''' non-empty and unused in the group. The combo box is not rebuilt here.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' On teste si le réseau auquel on veut associer l'identifiant existe
        If mReseaux.CleExiste(SelGR.Text) Then
            Dim RE As Selrazo.Carte.Couches.MyReseaux = mReseaux(SelGR.Text)
            If RE.ItemExiste(SelID.Text) AndAlso AddID.Text <> "" AndAlso Not RE.ItemExiste(AddID.Text) Then
                Dim R As Selrazo.Carte.Couches.MyReseau = RE(SelID.Text)
                R.Identifiant = AddID.Text
                SelID.Text = AddID.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Activation sets the drawing panel to the group in the same way as
    ''' ListeGR_SelectedIndexChanged. It is refused with a message while the group has no
    ''' TableSELRAZO.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button12.Click
        ' On teste si le réseau auquel on veut associer l'identifiant existe
        If mReseaux.CleExiste(SelGR.Text) Then
            Dim GR As Selrazo.Carte.Couches.MyReseaux = mReseaux(SelGR.Text)
            ' The layer is activated only once the group has a TableSELRAZO.
            If GR.TableSELRAZO IsNot Nothing Then
                mCC.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Reseau.ToString
                mCC.mPanelDC.NomGroupe.Text = SelGR.Text
            Else
                MsgBox("Le groupe " & SelGR.Text & " a été dessiné, les réseaux doivent d'abord être enregistrés au format .msh", MsgBoxStyle.Information, "Activation de calque")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the drawing window for one identifier, without waiting for it, and hides this window.
    ''' The drawing window receives this form as its first argument.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mReseaux.CleExiste(SelGR.Text) Then
            If mReseaux.Item(SelGR.Text).ItemExiste(SelID.Text) Then
                Dim DRI As New Reseaux.DessinReseauxIdentifiant(Me, mAppliForm, mCC, DirectCast(mReseaux(SelGR.Text), Couches.MyReseaux), DirectCast(mReseaux(SelGR.Text).Item(SelID.Text), Couches.MyReseau))
                DRI.Show()
                Me.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as Button2_Click_1, but the drawing window gets the whole group and no single
    ''' identifier.
    ''' </summary>
    Private Sub Button16_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button16.Click
        If mReseaux.CleExiste(SelGR.Text) Then
            Dim DRI As New Reseaux.DessinReseauxIdentifiant(Me, mAppliForm, mCC, mReseaux(SelGR.Text))
            DRI.Show()
            Me.Visible = False
        End If
    End Sub

    Private Sub Button13_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button13.Click
        EnregistrerReseauxGroupeSous(SelGR.Text)
    End Sub

    ''' <summary>
    ''' Only after a successful save is the saved group selected and activated through
    ''' Button12_Click. The map's data is then rebound. A failed save changes nothing.
    ''' </summary>
    Friend Sub EnregistrerReseauxGroupeSous(ByVal NomGR As String)
        If mReseaux.EnregistrerGroupeSous(NomGR) Then
            SelGR.Text = NomGR
            Button12_Click(Nothing, Nothing)
            mCC.DataBind(False)
            Exit Sub
        End If
    End Sub

    Private Sub Button14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button14.Click
        OuvreReseauxMSH()
    End Sub

    ''' <summary>
    ''' The loaded .msh file is added to the map, and the group names and combo box are refreshed so
    ''' that the new groups become selectable.
    ''' </summary>
    Friend Sub OuvreReseauxMSH()
        Dim OFR As New Selrazo.Windows.Forms.Librairies.OpenFile
        OFR.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        Dim R As DialogResult = OFR.ShowDialog()
        If R = DialogResult.OK Then
            mCC.AjouteMSH(OFR.FileName, "", True)
            mCC.BindNomGroupes()
            ReInitLGR()
        End If
    End Sub

    Private Sub Button15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button15.Click
        OuvreValeursReseaux(SelGR.Text)
    End Sub

    ''' <summary>
    ''' Unknown names are ignored. Otherwise the group becomes the current selection before its
    ''' values are opened.
    ''' </summary>
    Friend Sub OuvreValeursReseaux(ByVal NomGr As String)
        If Not mReseaux.CleExiste(NomGr) Then Exit Sub
        SelGR.Text = NomGr
        Dim GR As Selrazo.Carte.Couches.MyReseaux = mReseaux(NomGr)
        If GR IsNot Nothing Then
            GR.OuvreValeurs()
        End If
    End Sub

    ''' <summary>
    ''' The merge dialog returns group names in DAD.B. The loop swaps each name in place for that
    ''' group's source .msh file, so for B = {G1, G2} the list passed to FusionMSH holds the two
    ''' groups' file paths.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        Dim DAD As New Formes.Assistants.FusionMSH(mReseaux, Fonctions.TypeDeParent.Reseau)
        Dim R As DialogResult
        Dim GRNoms As ArrayList, GRNom As String
        Dim I As Integer

        Me.Visible = False
        R = DAD.ShowDialog()
        If R = DialogResult.OK Then
            GRNoms = DAD.B
            For I = 0 To GRNoms.Count - 1
                GRNom = mReseaux.Item(CStr(GRNoms(I))).FichierSourceMSH
                GRNoms.Item(I) = GRNom
            Next
            ' The map control is registered with MyFichier only for the duration of the merge and
            ' removed right after it.
            MyFichier.SetHandle(mCC)
            MyFichier.FusionMSH(DAD.FDest.Text, GRNoms)
            MyFichier.RemoveHandle(mCC)
        End If
        Me.Visible = True
    End Sub


    Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' Modification de la légende 
        Me.Visible = False
        ' The map is redrawn only when the legend dialog reports that properties were set.
        If mCC.mCarte.mListeCouches.Legende.SetProprietes Then
            Redraw()
        End If
        Me.Visible = True
    End Sub

    Private Sub IsLegend_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
        ' The Nothing guard covers CheckedChanged events raised before the constructor assigns
        ' mReseaux, for example during InitializeComponent.
        If mReseaux IsNot Nothing Then
            mReseaux.IsLegend = IsLegend.Checked
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' IsSommet is a flag of each group, unlike the legend and intersection flags that belong to
    ''' the whole list. With no group selected, the checkbox changes nothing.
    ''' </summary>
    Private Sub IsSommet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsSommet.CheckedChanged
        If mReseaux IsNot Nothing AndAlso mReseaux.CleExiste(SelGR.Text) Then
            Dim GR As Selrazo.Carte.Couches.MyReseaux = mReseaux(SelGR.Text)
            GR.IsSommet = IsSommet.Checked
            Redraw()
        End If
    End Sub

    Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
        If mReseaux IsNot Nothing Then
            mReseaux.IsDrawOnlyIntersect = IsDrawOnlyIntersect.Checked
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' When a group is selected, only that group and the legend are redrawn, in three progress
    ''' steps. Otherwise all networks are redrawn, in two steps. Both paths rebuild the final bitmap
    ''' before invalidating the panel, so the repaint shows the composed image.
    ''' </summary>
    Friend Sub Redraw()
        If mReseaux.CleExiste(SelGR.Text) Then
            Dim GR As Selrazo.Carte.Couches.MyReseaux = mReseaux.Item(SelGR.Text)
            mCC.InitialiseProgressBar(3)
            mCC.onDemarreProgress()
            GR.ReDrawIA()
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

    ''' <summary>
    ''' The map control goes back to normal mode before the window closes, so no drawing mode stays
    ''' active without this window.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        mCC.Mode = Fonctions.ModificationMode.Normal
        mCC.Invalidate()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Forwards compile requests to the map control unchanged.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        mCC.onCompile(Code, Silent, Forced)
    End Sub

    ''' <summary>
    ''' Opens the diagram dialog for the selected group and redraws only on OK. The dialog is closed
    ''' before this window is shown again.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        Dim DV As New Selrazo.Carte.Formes.Dessin.Diagrammes.DiagrammeVSUP(mCC.mCarte, mReseaux.Item(SelGR.Text))
        Dim R As DialogResult
        Me.Visible = False
        R = DV.ShowDialog()
        If R = DialogResult.OK Then
            Me.Redraw()
        End If
        DV.Close()
        Me.Visible = True
    End Sub


End Class
End Namespace
