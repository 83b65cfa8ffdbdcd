' Dialog for editing a legend title. The constructor lists every TitrePosition name in TPos,
' selects the title's current position and keeps T.Clone in mTitre. Choosing a position or
' clicking Button6 changes mTitre and repaints panel P, whose Paint handler draws the title.
' Button3 and Button4 only set DialogResult to OK or Cancel.
Namespace Formes.Proprietes
Public Class LegendesTitreProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend mTitre As Selrazo.Carte.Legendes.MyTitreLegend

    Public Sub New(ByVal T As Selrazo.Carte.Legendes.MyTitreLegend)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not T Is Nothing Then
            Dim s As String
            Me.TPos.Items.Clear()
            For Each s In System.Enum.GetNames(GetType(Selrazo.Carte.Legendes.MyTitreLegend.TitrePosition))
                Me.TPos.Items.Add(s)
            Next
            ' The item is picked by its name, which matches one of the items just added from the
            ' same enum names.
            Me.TPos.Text = T.mTitrePos.ToString
            Me.mTitre = T.Clone
            Me.Button6.Texte = Me.mTitre.mTexte.Clone
            Me.Button6.IsTexte = True
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        mTitre.mTexte.SetProprietes(False, False)
        Me.Button6.Texte = mTitre.mTexte.Clone
        Me.Button6.IsTexte = True
        Me.P.Invalidate()
    End Sub

    Private Sub TPos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPos.SelectedIndexChanged
        Try
            ' Text that is not an enum name makes Parse throw, and the empty Catch leaves the
            ' position unchanged.
            mTitre.mTitrePos = CType([Enum].Parse(GetType(Selrazo.Carte.Legendes.MyTitreLegend.TitrePosition), TPos.Text), Selrazo.Carte.Legendes.MyTitreLegend.TitrePosition)
            Me.P.Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        ' The band fills the middle third of the panel: a 300x90 panel gives x 10, y 30, width 280
        ' and height 30.
        Dim mBack As New Drawing.Rectangle(10, P.ClientRectangle.Height / 3, P.ClientRectangle.Width - 20, P.ClientRectangle.Height / 3)
        mTitre.Draw(e.Graphics, mBack)
        e.Graphics.DrawRectangle(Pens.Black, mBack)
    End Sub
End Class
End Namespace
