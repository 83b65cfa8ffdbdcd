' A dialog that lets the user pick a numeric variable from the given collection for the circle
' radius. The constructor stores a starting variable if its name exists. Loading lists the numeric
' variables and preselects that variable, or else the first numeric one. Apply closes with OK only
' when the combo text names an existing variable.
Imports Selrazo.Parseur

Namespace Formes
Public Class ChoixRayonCercles
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Dim Vars As MyVariables
    Dim VR As MyVariable

    Public Sub New(ByVal V As String, ByVal Vars As MyVariables)
        MyBase.New()
        InitializeComponent()
        Me.Vars = Vars
        ' If the name is empty or unknown, VR stays Nothing and loading falls back to the first
        ' numeric variable.
        If V <> "" AndAlso Me.Vars.VariableExiste(V) Then
            VR = Me.Vars.Variable(V)
        End If
    End Sub

    Private Sub ChoixRayonCercles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        VPoids.Items.Clear()
        ' n records that nom already holds the first numeric variable's name, so later matches
        ' don't overwrite it.
        Dim n As Boolean = False
        Dim nom As String = ""
        For i As Integer = 0 To Vars.Count - 1
            If MyVariable.IsTypeNumeric(Vars(i).mType) Then
                If Not n Then
                    nom = Vars(i).Nom
                    n = True
                End If
                VPoids.Items.Add(Vars(i).Nom)
            End If
        Next

        If VR IsNot Nothing Then
            VPoids.Text = VR.Nom
        ElseIf nom <> "" Then
            VPoids.Text = nom
        End If
    End Sub

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        ' The combo text can be typed freely, so it is looked up again rather than trusting the
        ' list.
        Dim P As MyVariable = Vars.Variable(VPoids.Text)
        If P IsNot Nothing Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MsgBox("Vous n'avez pas sélectionné de variable", MsgBoxStyle.Information, "Rayon des cercles")
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Cancel closes without checking the selection.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
