' A dialog shows an opacity percentage taken from a layer factory or a labels object. The
' constructor stores the value, Load puts it into the Opacite control, and the OK button closes
' the dialog only when the control's value lies between 0 and 100.
Imports Selrazo.Carte.Couches

Namespace Formes.Proprietes
Public Class SetOpacite
    Public Lock As Boolean = True
    Private mOpacite As Integer = 100

    Sub New(ByVal D As Selrazo.Carte.Couches.MyCoucheFactory)
        MyBase.new()
        InitializeComponent()
        mOpacite = D.Opacite
    End Sub
    Sub New(ByVal D As Selrazo.Carte.Couches.IEtiquettes)
        MyBase.new()
        InitializeComponent()
        mOpacite = D.Opacite
    End Sub


    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A value outside 0 to 100 leaves the dialog open with no message.
        If Me.Opacite.Value <= 100 And Me.Opacite.Value >= 0 Then
            'appliquer

            Me.DialogResult = DialogResult.OK
        End If
    End Sub


    Private Sub LabelCouche_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Opacite.Value = mOpacite
    End Sub
End Class
End Namespace
