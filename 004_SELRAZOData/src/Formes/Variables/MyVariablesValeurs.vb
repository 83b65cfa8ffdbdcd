' Shows the values of a MyVariablesArray in a dialog. The constructor hands the array to Panel1,
' which builds its lines. Appliquer validates the panel and then closes with OK, while the other
' button closes with Cancel without validating.
Imports Selrazo.Parseur
Imports Selrazo.Matrice.Bases

Namespace Formes.Variables
Public Class MyVariablesValeurs

    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend mVars As MyVariablesArray
    Public Sub New(ByVal Vars As MyVariablesArray)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        Me.mVars = Vars
        Panel1.ChargeLigne(Vars)
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    Private Sub StructureVars_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        ' Valider must run before DialogResult is set, because a modal form closes once
        ' DialogResult is set.
        Panel1.Valider()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
End Namespace
