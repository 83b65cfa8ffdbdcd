' Dialog for naming a new group: Apply closes it with OK only when the typed name is non-empty and
' not already a key of the layer list given to the constructor, otherwise it shows a warning.
Option Explicit On
Option Strict On

Imports Selrazo.Config.Déclarations

Namespace Formes.Dessin.Polygones
Partial Public Class AddGroupe
#Region "Déclarations"
    ''' <summary>
    ''' Kept only to test name uniqueness in IsValide.
    ''' </summary>
    Dim mRs As Couches.MyListeCouches
#End Region
    Public Sub New(ByVal Rs As Couches.MyListeCouches)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mRs = Rs
    End Sub
    Private Function IsValide() As Boolean
        If NomGR.Text = "" Then
            LANGMESSAGES.GetAvertissement("Carte.158")
            Return False
        End If
        ' Runs only after the empty check, so an empty name gets its own warning.
        If mRs.CleExiste(NomGR.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.132", "GR", NomGR.Text)
            Return False
        End If
        Return True
    End Function

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        ' On invalid input DialogResult stays unset, so the modal form stays open for correction.
        If IsValide() Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
