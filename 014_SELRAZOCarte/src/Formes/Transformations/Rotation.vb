Imports Selrazo.Carte.Base.MyCartes
Imports Selrazo.Carte.Formes.Fonctions

Namespace Formes.Transformations
Public Class Rotation : Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Ev internes"
    Private Sub Rotation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim S As String

        Me.Rot.Items.Clear()

        ' One entry per TypeRotation name, in enum order.
        For Each S In System.Enum.GetNames(GetType(Fonctions.TypeRotation))
            Me.Rot.Items.Add(S)
        Next
        ' Preselects the first name; an empty enum would throw here.
        Me.Rot.Text = Me.Rot.Items.Item(0)
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Ends the dialog as Translation does (Mono's modal loop does not end on Hide); the
        ' instance and its selection stay available to Rotate, which closes it.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

#End Region
End Class
End Namespace
