' Dialog form whose buttons set the dialog result, and whose load handler calls SetListe on each
' property control before clearing Lock.
Namespace Formes.Proprietes

Public Class ConfigGraphBack
    Inherits Windows.Forms.MyToolBoxStyle

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting DialogResult on a form shown modally closes it and hands OK back to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub DessinPolygonesProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Cadre.SetListe()
        Barres.SetListe()
        Axe.SetListe()
        Point.SetListe()
        Slice.SetListe()
        Pie.SetListe()
        Radar.SetListe()
        Ligne.SetListe()
        Spline.SetListe()
        Cercle.SetListe()
        Labels.SetListe()
        LabelAxe.SetListe()
        Titre.SetListe()
        Puce.SetListe()
        Courbe.SetListe()
        HRef.SetListe()
        Noyau.SetListe()
        Repartition.SetListe()
        Densite.SetListe()
        ' Lock starts True and is cleared only after every SetListe call, so it stays set while
        ' the lists are filled.
        Me.Lock = False
    End Sub
    Public Lock As Boolean = True
    Public IsInterieurOnly As Boolean = False
End Class
End Namespace
