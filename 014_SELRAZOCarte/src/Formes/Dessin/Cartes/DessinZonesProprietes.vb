' Properties dialog for map zones that edits its own clone of the supplied background, so the
' caller's instance stays untouched and the edited copy is exposed through the public mBack field.
' The OK and close buttons only set DialogResult. One button applies a label change to the current
' selection through the map, and another edits the background and repaints the preview panel.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Utilities.Dessin
Imports System.Windows.Forms

Namespace Formes.Dessin.Cartes
Public Class DessinZonesProprietes
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Public Lock As Boolean = True

    Public mCarte As MyCartes
    Public mBack As New MyPathBackground(False)
    Public HasEtiquetteChanged As Boolean = False

    Public Sub New(ByVal Carte As MyCartes, ByVal Back As MyPathBackground)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCarte = Carte
        ' Cloning means a cancelled dialog leaves the caller's background as it was.
        mBack = CType(Back.Clone, MyPathBackground)
        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub DessinPolygonesProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        mCarte.mP.ChangerEtiquettesSelection()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Invalidate queues a repaint through the Paint handler attached in the constructor, and
        ' is skipped when SetBackground returns False.
        If mBack.SetBackground Then PApercu.Invalidate()
    End Sub

End Class
End Namespace
