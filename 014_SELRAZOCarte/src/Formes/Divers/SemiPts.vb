' Dialog for choosing a point-density mode, a point style and two colours, and for reporting
' whether the user applied the choice. Load fills both lists from the enum names and preselects
' the current field values. The two buttons set IsApplique and only hide the form, so the caller
' can still read the fields afterwards.
Imports Selrazo.Carte.Couches.Diagrammes.MyGraphItemFactory
Imports Selrazo.Carte.Base.Variables

Namespace Formes.Divers
Partial Public Class SemiPts

    ''' <summary>
    ''' Read by the caller once the form is hidden. It is true only when Button1 hid the form.
    ''' </summary>
    Public IsApplique As Boolean = False
    Public mTypeDensite As TypeDeSemiDePoint = TypeDeSemiDePoint.UnPointEgalN
    Public mTypePT As MyVariable.MyDiagramme.TypeDePoint = MyVariable.MyDiagramme.TypeDePoint.Disque
    Private Sub Diagramme_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        TypeDensite.Items.Clear()
        For Each tmpString As String In System.Enum.GetNames(GetType(TypeDeSemiDePoint))
            TypeDensite.Items.Add(tmpString)
        Next
        TypeDensite.Text = mTypeDensite.ToString

        StylePT.Items.Clear()
        For Each tmpString As String In System.Enum.GetNames(GetType(MyVariable.MyDiagramme.TypeDePoint))
            StylePT.Items.Add(tmpString)
        Next
        StylePT.Text = mTypePT.ToString
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        IsApplique = True
        Me.Hide()
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        IsApplique = False
        Me.Hide()
    End Sub


    Private Sub P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PBackPts.Click, P.Click
        ' Both colour boxes share this handler. The sender is the clicked PictureBox, and the
        ' colour dialog opens on that box's current colour.
        Dim tmpPic As PictureBox = sender
        CDCol.Color = tmpPic.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        tmpPic.BackColor = CDCol.Color
    End Sub
End Class
End Namespace
