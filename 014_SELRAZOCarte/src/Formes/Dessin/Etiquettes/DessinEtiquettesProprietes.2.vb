' Edits a copy of a map label (its text macro, filter, overlap and sort options, arrow and arc
' settings) in a dialog, with a live preview. The constructor clones the label, and Load fills the
' variable lists and copies the clone's values into the controls while Lock is set. After that,
' each control change goes through ReInitProprietes, which writes back to the clone and repaints
' the preview. OK and Cancel only set DialogResult, and the caller reads the edited clone
' afterwards.
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Parseur


Namespace Formes.Dessin.Etiquettes
Partial Public Class DessinEtiquettesProprietes
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    Public Position As Point = New Point

    Public Sub New(ByVal Et As IEtiquettes, ByVal Vs As MyVariables)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Lock stays True until the end of Load, so control events raised while the form is being
        ' built do not write back to the clone.
        Lock = True

        mVs = Vs
        ' Working on a clone keeps the caller's label unchanged if the dialog is cancelled. The
        ' parent is copied by hand, and the temporary offset is cleared so the preview draws at
        ' the panel centre.
        mEtiquette = Et.Clone
        mEtiquette.ParentObjet = Et.ParentObjet
        mEtiquette.PositionTemporaire = New System.Drawing.Point(0, 0)

        AddHandler Button7.Click, AddressOf Button7_Click
    End Sub

    Private Sub DessinEtiquettes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListVar.Items.Clear()
        LTri.Items.Clear()
        ' The blank first entry means "no sort": LTri index 0 maps to TriIndex -1, and index 3
        ' maps to variable 2.
        LTri.Items.Add("")
        If Not mVs Is Nothing Then
            For i As Integer = 0 To mVs.Count - 1
                ListVar.Items.Add(mVs.Item(i).Nom)
                LTri.Items.Add(mVs.Item(i).Nom)
            Next
        End If
        IsChevauchement.Checked = mEtiquette.IsChevauchement
        IsTriAscendant.Checked = mEtiquette.IsTriAscendant
        Position = mEtiquette.PositionRelative
        OriPosition = mEtiquette.PositionRelative
        InitProprietes(mEtiquette)
        Lock = False
    End Sub


    Public Sub InitProprietes(ByVal R As MyEtiquette)
        ' Setting the text boxes raises TextChanged, and Lock keeps that from pushing values back
        ' into the label.
        Lock = True


        Filtre.Text = R.Filtre
        Libelle.Text = R.MacroTexte
        If Not mVs Is Nothing AndAlso R.mTriIndex > -1 AndAlso R.mTriIndex < mVs.Count Then LTri.Text = mVs.Item(R.mTriIndex).Nom

        Lock = False
    End Sub

    Private Sub IsAffiche_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsChevauchement.CheckedChanged, IsTriAscendant.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub Libelle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Filtre.TextChanged, Libelle.TextChanged
        ReInitProprietes()
    End Sub

    Public Sub ReInitProprietes()
        If Lock Then Exit Sub
        If mEtiquette Is Nothing Then Exit Sub

        mEtiquette.MacroTexte = Libelle.Text
        mEtiquette.Filtre = Filtre.Text
        mEtiquette.IsChevauchement = IsChevauchement.Checked
        mEtiquette.IsTriAscendant = IsTriAscendant.Checked


        PApercu.Invalidate()
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.mEtiquette.Fleche.SetFleche()
        PApercu.Invalidate()
    End Sub

    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mEtiquette.T.SetProprietes(False, False) Then
            Position = mEtiquette.PositionRelative
            Me.mEtiquette.Arc.Tension = mEtiquette.T.Arc.Tension
            Me.mEtiquette.Arc.Signe = mEtiquette.T.Arc.Signe
            Me.mEtiquette.Arc.Espace = mEtiquette.T.Arc.Espace
            PApercu.Invalidate()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mVs Is Nothing Then Exit Sub

        Dim F As New SELRAZO.Data.AssistPHRASE(mVs)
        If F.ShowDialog = Windows.Forms.DialogResult.OK Then
            Filtre.Text = F.GetSyntaxe
        End If
        F.Close()

    End Sub


    Private Sub ListVar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.SelectedIndexChanged
        Dim Texte As String = ListVar.SelectedItem
        If Texte <> Nothing Then
            ' The appended text raises Libelle.TextChanged, so the clone and preview update with
            ' no further call.
            Libelle.Text &= "&" & Texte.ToLower
        End If
    End Sub

    Private Sub LTri_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LTri.SelectedIndexChanged
        If Lock Then Exit Sub
        ' When InitProprietes sets LTri.Text while Lock is on, this change is ignored.
        mEtiquette.TriIndex = LTri.SelectedIndex - 1
    End Sub


    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        If mEtiquette Is Nothing Then Exit Sub

        ' CInt rounds half to even, so a width of 201 gives 100.5 and then X = 100.
        Dim X As Integer = CInt(PApercu.Width / 2)
        Dim Y As Integer = CInt(PApercu.Height / 2)

        ' Texte is reset from the macro on each paint, so the preview always shows the current
        ' Libelle text.
        mEtiquette.Texte = mEtiquette.MacroTexte
        mEtiquette.Draw(e.Graphics, X, Y)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' HasPositionChanged is only ever set to True here, never cleared.
        If OriPosition.Equals(Position) = False Then HasPositionChanged = True
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub


End Class
End Namespace
