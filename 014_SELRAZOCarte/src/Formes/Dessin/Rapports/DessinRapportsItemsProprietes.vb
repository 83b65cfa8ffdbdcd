' Dialog for editing one report item's display properties (label text, text colour, font,
' alignment, relative position) with a live preview in panel P. Every control change calls
' ReInitProprietes, which writes all control values straight into mItem and repaints, so the item
' is already changed before OK or Cancel sets DialogResult. The Load handler fills the combo boxes
' and then calls Init under Lock, so that loading does not write back to the item.
Imports Selrazo.Carte.Couches.Rapports

Namespace Formes.Dessin.Rapports
Public Class DessinRapportsItemsProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public mRapp As MyRapportStatistique
    Public mItem As MyRapportStatistique.MyItem
    ''' <summary>
    ''' While True, ReInitProprietes returns at once, so control events raised while values are
    ''' loaded do not overwrite mItem.
    ''' </summary>
    Public Lock As Boolean = False

    Public Sub New(ByVal Rapp As MyRapportStatistique, ByVal It As MyRapportStatistique.MyItem)
        MyBase.New()
        InitializeComponent()
        mRapp = Rapp
        mItem = It

    End Sub

    Private Sub DessinRapportsItemsProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lock = True
        Me.Alignement.Items.Clear()
        For Each a As String In [Enum].GetNames(GetType(System.Drawing.StringAlignment))
            Alignement.Items.Add(a)
        Next
        Alignement.Text = Alignement.Items.Item(0)

        'positiion p/r

        Me.PositionRelative.Items.Clear()
        ' The combo box lists the enum names, so its text can later be parsed back with
        ' Enum.Parse.
        For Each a As String In [Enum].GetNames(GetType(MyRapportStatistique.MyItem.TypePositionRelative))
            PositionRelative.Items.Add(a)
        Next
        PositionRelative.Text = PositionRelative.Items.Item(0)
        ' Init replaces the first-entry defaults set above with the item's own values while Lock
        ' is still True.
        Me.Init()
       
        Lock = False
    End Sub

    Public Sub Init()
        Me.Libelle.Text = mItem.MacroTexte
        PText.BackColor = mItem.ColNom
        FD.Font = mItem.F
        Alignement.Text = mItem.Aligne.ToString()
        PositionRelative.Text = mItem.mTypPositionRelative.ToString()
        P.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        FD.ShowDialog()
        ' ShowDialog's result is ignored, so FD.Font is copied back even after Cancel, which is
        ' then the unchanged font.
        ReInitProprietes()
    End Sub

    Private Sub PBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PText.Click
        Dim P As System.Windows.Forms.PictureBox = sender
        ' The colour dialog opens on the current colour, and its chosen colour becomes the picture
        ' box's background, which ReInitProprietes copies to ColNom.
        CDCol.Color = P.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        P.BackColor = CDCol.Color
        ReInitProprietes()
    End Sub

    Private Sub Alignement_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Alignement.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    Private Sub Libelle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged
        ReInitProprietes()
    End Sub
    
    Private Sub IsBord_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ReInitProprietes()
    End Sub

    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The preview is repainted only when SetBackgroundSimple returns True.
        If mItem.mBack.SetBackgroundSimple = True Then
            P.Invalidate()
        End If
    End Sub
    Sub ReInitProprietes()
        If Lock = True Then Exit Sub


        mItem.ColNom = PText.BackColor
        mItem.F = FD.Font
        Try
            ' If the alignment text fails to parse, the position line is skipped as well, and both
            ' keep their previous values.
            mItem.Aligne = [Enum].Parse(GetType(System.Drawing.StringAlignment), Me.Alignement.Text)
            mItem.mTypPositionRelative = [Enum].Parse(GetType(MyRapportStatistique.MyItem.TypePositionRelative), PositionRelative.Text)
        Catch ex As Exception
        End Try

        mItem.MacroTexte = Libelle.Text
      

        P.Invalidate()

    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint

        If mItem Is Nothing Or mRapp Is Nothing = True Then Exit Sub

        ' The origin is the panel centre shifted back by Relative, for example a 200×100 panel
        ' with Relative (20,10) gives (80,40).
        Dim Pt As New Point(CInt(P.Width / 2 - mItem.Relative.X), CInt(P.Height / 2 - mItem.Relative.Y))
        mItem.Draw(e.Graphics, Pt, mRapp)
    End Sub


End Class
End Namespace
