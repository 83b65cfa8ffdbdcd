' Edits a background in a dialog: the constructor keeps the map and a clone of the given
' background, the background button changes that clone and repaints the preview panel, and the OK
' and close buttons end the dialog with OK or Cancel.
Namespace Formes.Dessin.Cartes
Public Class DessinZonesProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public Lock As Boolean = True
    Public mCarte As Selrazo.Carte.Base.MyCartes
    Public mBack As New Selrazo.Utilities.Dessin.MyBackground(False)
    Public HasEtiquetteChanged As Boolean = False

    Public Sub New(ByVal Carte As Selrazo.Carte.Base.MyCartes, Back As Selrazo.Utilities.Dessin.MyBackground)
        MyBase.New()
        InitializeComponent()
        ' When Carte is Nothing, Back is ignored too, so mCarte stays Nothing and mBack keeps its
        ' default MyBackground(False).
        If Carte Is Nothing = False Then
            ' Add any initialization after the InitializeComponent() call
            mCarte = Carte
            mBack = Back.Clone
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub DessinPolygonesProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The preview panel is repainted only when SetBackgroundSimple returns True.
        If mBack.SetBackgroundSimple() Then
            PApercu.Invalidate()
        End If
    End Sub
End Class
End Namespace
