' Dialog for editing a title's text, font, colours, alignment, position, angle, 3D effect, opacity
' and arc, with a live preview in panel P. The constructor works on a copy of the given title.
' Load fills the choice lists from enum names, then InitProprietes pushes the title's values into
' the controls. After that, every control change goes through ReInitProprietes, which writes the
' controls back into mTitre and repaints P. The Lock flag blocks that write-back until Load has
' finished.
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Titres

Namespace Formes.Proprietes
Public Class DessinTitreProprietes
    Inherits MyToolBoxStyle

    Public mTitre As MyTitre
    ''' <summary>
    ''' Working copy of the background; ReInitProprietes assigns a fresh clone of it to mTitre.Back
    ''' on each refresh.
    ''' </summary>
    Dim mBack As MyBackground
    ''' <summary>
    ''' Starts True so the change handlers fired while Load and InitProprietes fill the controls
    ''' return early instead of copying half-filled controls into mTitre.
    ''' </summary>
    Private Lock As Boolean = True
    Sub New(ByVal T As MyTitre)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not T Is Nothing Then
            ' Edits go to the clone, not to T itself; a null T gives a default title.
            mTitre = T.Clone
        Else
            mTitre = New MyTitre
        End If
        AddHandler P.Paint, AddressOf P_Paint
    End Sub

    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Init
        Alignement.Items.Clear()
        For Each T In [Enum].GetNames(GetType(StringAlignment))
            Alignement.Items.Add(T)
        Next
        ' Placeholder selection; InitProprietes replaces it with the title's own alignment, as it
        ' does for TPos.
        Alignement.Text = Alignement.Items(0)

        'Macros
        Macros.Items.Clear()
        For Each t In [Enum].GetNames(GetType(MyTitre.ListeMacrosVariables))
            Macros.Items.Add(t)
        Next

        'Init
        TPos.Items.Clear()
        For Each T In [Enum].GetNames(GetType(MyTitre.TextePosition))
            TPos.Items.Add(T)
        Next
        TPos.Text = TPos.Items(0)
        LForme.Items.Clear()
        For Each T In [Enum].GetNames(GetType(MyTexte.TypeBackground))
            LForme.Items.Add(T)
        Next
        LForme.Text = LForme.Items(0)
        P.Invalidate()
        InitProprietes()
        Lock = False
    End Sub
    Private Sub InitProprietes()
        'texte
        Libelle.Text = mTitre.MacroTexte
        'Arriere plan et bordure
        mBack = mTitre.Back.Clone

        'Couleur du texte
        PText.BackColor = mTitre.ForeColor
        'Alignement
        Alignement.Text = mTitre.Align.ToString
        'Position
        TPos.Text = mTitre.Automatique.ToString
        'angle
        Angle.Value = mTitre.Angle
        '3D
        Is3D.Checked = mTitre.Is3D
        P3D.BackColor = mTitre.Color3D
        Ep3D.Value = mTitre.Epaisseur3D
        'Opac
        Opac.Value = mTitre.Opacite
        'Arc
        IsArc.Checked = mTitre.IsArc
        ArcEspace.Value = mTitre.Arc.Espace
        ' Tension is a fraction shown as a percentage: 0.35 becomes 35, and ReInitProprietes
        ' divides it back to 0.35.
        ArcTension.Value = CInt(mTitre.Arc.Tension * 100)
        If mTitre.Arc.Signe = 1 Then
            ArcHaut.Checked = True
        Else
            ArcHaut.Checked = False
        End If

        'Init
        FD.Font = mTitre.F
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        FD.Font = mTitre.F
        ' The font dialog opens on the title's current font before the result goes into mTitre.F.
        If FD.ShowDialog <> System.Windows.Forms.DialogResult.None Then mTitre.F = FD.Font
        ReInitProprietes()
    End Sub
    Private Sub PBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PText.Click, P3D.Click
        ' Shared by the text and 3D swatches, and the sender picks which one. The swatch BackColor
        ' holds the chosen colour until ReInitProprietes reads it into ForeColor or Color3D.
        Dim P As PictureBox = sender
        CDCol.Color = P.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        P.BackColor = CDCol.Color
        ReInitProprietes()
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Resets only the working copy; ReInitProprietes then clones it into mTitre.Back.
        mBack.SetBackgroundSimple()
        ReInitProprietes()
    End Sub
    Private Sub Libelle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged
        ReInitProprietes()
    End Sub
    Private Sub Angle_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Angle.ValueChanged, ArcTension.ValueChanged, ArcEspace.ValueChanged, Ep3D.ValueChanged, Opac.ValueChanged
        ReInitProprietes()
    End Sub
    Private Sub TPos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPos.SelectedIndexChanged, Alignement.SelectedIndexChanged
        ReInitProprietes()
    End Sub
    Private Sub ArcHaut_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArcHaut.CheckedChanged, IsArc.CheckedChanged, Is3D.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub Macros_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Macros.SelectedIndexChanged
        ' The append raises Libelle.TextChanged, and the lock makes that call return early so the
        ' title is refreshed once, below. For example, choosing a macro named X adds "&X" to the
        ' text.
        Lock = True
        Libelle.Text &= "&" & Macros.Text
        Lock = False
        ReInitProprietes()
    End Sub

    Private Function IsValide() As Boolean
        ' An empty label is the only invalid case; Button3 then keeps the dialog open and shows a
        ' message instead of returning OK.
        If Libelle.Text = "" Then
            Return False
        End If
        Return True
    End Function
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MsgBox("Aucun texte n'a été saisi pour le titre", MsgBoxStyle.Information, "Titre")
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Copies the controls back into mTitre, the reverse of InitProprietes, and redraws the preview.
    ''' Nothing is copied while Lock is set. ArcHaut unchecked turns the arc downwards (Signe -1).
    ''' </summary>
    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        mTitre.MacroTexte = Libelle.Text
        mTitre.Back = CType(mBack.Clone, MyBackground)
        mTitre.ForeColor = PText.BackColor
        ' The lists were filled with exactly these enums' names, so the selected text parses back
        ' to the matching value.
        [Enum].TryParse(Alignement.Text, mTitre.Align)
        [Enum].TryParse(TPos.Text, mTitre.Automatique)
        mTitre.Angle = CInt(Angle.Value)
        mTitre.Is3D = Is3D.Checked
        mTitre.Color3D = P3D.BackColor
        mTitre.Epaisseur3D = CInt(Ep3D.Value)
        mTitre.Opacite = CInt(Opac.Value)
        mTitre.IsArc = IsArc.Checked
        mTitre.Arc.Espace = ArcEspace.Value
        mTitre.Arc.Tension = CSng(ArcTension.Value / 100)
        mTitre.Arc.Signe = CShort(If(ArcHaut.Checked, 1, -1))
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Preview: a copy of the title placed freely at the centre of P.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If mTitre Is Nothing Then Exit Sub
        Dim T As MyTitre = CType(mTitre.Clone, MyTitre)
        T.Automatique = MyTitre.TextePosition.Libre
        ' Integer centre of the panel: 301 by 200 gives (150, 100). Because the clone is changed,
        ' the user's chosen position in mTitre is kept.
        T.Position = New Point(P.Width \ 2, P.Height \ 2)
        T.Draw(e.Graphics)
    End Sub
End Class
End Namespace
