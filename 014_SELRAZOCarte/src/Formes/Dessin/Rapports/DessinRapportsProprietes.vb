' The form edits the MyRapportStatistique it receives, not a copy. Load lists the numeric
' attributes of the layer's table and copies the report's settings into the controls. Adding,
' changing and removing items act on mRapp.Items at once and refresh the list through ReInitItems,
' so those changes stay on the report even if the form is closed with Fermer. Button1 writes the
' other settings back, computes the statistics and registers the report.
Imports Selrazo.Carte.Couches.Rapports

Namespace Formes.Dessin.Rapports
''' <summary>
''' Properties of a statistical report on a layer: the numeric variable summed up, the graphs
''' shown, the size and background of the box, and its text items. Appliquer computes the
''' statistics from the layer's table and adds the report to the layer if it is new.
''' </summary>
Public Class DessinRapportsProprietes
    Private mIR As Selrazo.Carte.Base.Divers.IRapportable
    Public mRapp As MyRapportStatistique
    ''' <summary>
    ''' Lock stays True until Load has filled every control, then becomes False.
    ''' </summary>
    Private Lock As Boolean = True

    Public Sub New(ByVal IR As Selrazo.Carte.Base.Divers.IRapportable, ByVal Rapp As MyRapportStatistique)
        InitializeComponent()
        mIR = IR
        mRapp = Rapp
    End Sub

    Private Sub DessinRapportsProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Var.Items.Clear()
        If mIR.TableSELRAZO IsNot Nothing Then
            Dim Vs As Parseur.MyVariables = mIR.TableSELRAZO.VariablesAttributs
            For i As Integer = 0 To Vs.Count - 1
                ' Only variables accepted by IsTypeNumeric are offered.
                If Parseur.MyVariable.IsTypeNumeric(Vs(i).mType) Then Var.Items.Add(Vs(i).Nom)
            Next
        End If
        ' The saved variable is kept only if it is still among the numeric names; otherwise the
        ' first one is chosen, and with no numeric variable Var stays empty, which Button1
        ' refuses.
        If Var.Items.Contains(mRapp.Var) Then
            Var.Text = mRapp.Var
        ElseIf Var.Items.Count > 0 Then
            Var.Text = Var.Items(0)
        End If
        IsHisto.Checked = mRapp.IsHisto
        IsRepart.Checked = mRapp.IsRepart
        IsMoustache.Checked = mRapp.IsMoustache
        ' NumericUpDown.Value throws outside Minimum..Maximum, so the stored size is clamped
        ' first; with a range of 50 to 1000, a width of 1500 shows as 1000.
        L.Value = Math.Max(L.Minimum, Math.Min(L.Maximum, mRapp.Size.Width))
        H.Value = Math.Max(H.Minimum, Math.Min(H.Maximum, mRapp.Size.Height))
        ReInitItems()
        Lock = False
    End Sub

    Private Sub ReInitItems()
        ListeItems.Items.Clear()
        For i As Integer = 0 To mRapp.Items.Count - 1
            ' Lines follow the order of mRapp.Items, so a list index is also an item index, which
            ' ModifItem and SupprItem rely on.
            ListeItems.Items.Add(mRapp.Items(i).ID & " : " & mRapp.Items(i).MacroTexte)
        Next
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The background is edited directly on mRapp.
        mRapp.mBackground.SetBackgroundSimple()
    End Sub

    ''' <summary>
    ''' A new text item starts with the variable's label and mean, and joins the report if its
    ''' dialog is validated.
    ''' </summary>
    Private Sub AjoutItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AjoutItem.Click
        Dim It As New MyRapportStatistique.MyItem
        ' The ID comes from the count only: with two items it is "Item 3".
        It.ID = "Item " & (mRapp.Items.Count + 1).ToString
        It.MacroTexte = "&label"
        Dim D As New DessinRapportsItemsProprietes(mRapp, It)
        If D.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The item joins the report only on OK; otherwise it is dropped.
            mRapp.Items.Add(It)
            ReInitItems()
        End If
        D.Close()
    End Sub

    Private Sub ModifItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModifItem.Click
        If ListeItems.SelectedIndex < 0 Then Exit Sub
        ' The item object itself is passed to the dialog, and the list is rebuilt whatever the
        ' result.
        Dim D As New DessinRapportsItemsProprietes(mRapp, mRapp.Items(ListeItems.SelectedIndex))
        D.ShowDialog()
        D.Close()
        ReInitItems()
    End Sub

    Private Sub SupprItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupprItem.Click
        ' SelectedIndex is -1 with no selection, and nothing is removed.
        If ListeItems.SelectedIndex < 0 Then Exit Sub
        mRapp.Items.Remove(ListeItems.SelectedIndex)
        ReInitItems()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A table and a numeric variable are both required; otherwise a message is shown and the
        ' dialog stays open.
        If mIR.TableSELRAZO Is Nothing OrElse Var.Text = "" Then
            MsgBox("La couche doit avoir une table de données et une variable numérique, réessayez.", MsgBoxStyle.Information, "Rapport statistique")
            Exit Sub
        End If
        mRapp.Fichier = mIR.TableSELRAZO.Fichier
        mRapp.Var = Var.Text
        mRapp.IsHisto = IsHisto.Checked
        mRapp.IsRepart = IsRepart.Checked
        mRapp.IsMoustache = IsMoustache.Checked
        mRapp.Size = New Size(CInt(L.Value), CInt(H.Value))
        ' SetStat runs after every setting is copied, so the statistics use the file and variable
        ' just chosen.
        mRapp.SetStat()
        ' An existing report, found by its ID, is not added a second time.
        If Not mIR.RapportStatistiques.RapportExiste(mRapp.ID) Then mIR.RapportStatistiques.Add(mRapp)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
