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
        ' Hides instead of closing, so the instance and its selection stay available.
        Me.Hide()
    End Sub

#End Region
End Class
End Namespace
