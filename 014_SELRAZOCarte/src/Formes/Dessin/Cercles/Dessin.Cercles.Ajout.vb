' Asks for a new group name: the OK button checks it with IsValide against the layer list given to
' the constructor and closes with OK only when the name passes, while the other button cancels.
Namespace Formes.Dessin.Cercles
Public Class AddGroupe
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private mRs As Selrazo.Carte.Couches.MyListeCouches

    Public Sub New(ByVal Rs As Selrazo.Carte.Couches.MyListeCouches)
        Call MyBase.New()
        'Cet appel est requis par le Concepteur Windows Form
        InitializeComponent()
        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mRs = Rs
    End Sub

#Region " Fonctions Personnelles "

    ''' <summary>
    ''' Rejects an empty name (warning Carte.158) and a name that is already a key of mRs (warning
    ''' Carte.132, given "GR" and the name); either failure leaves DialogResult unset, so the dialog
    ''' stays open.
    ''' </summary>
    Private Function IsValide() As Boolean
        If NomGR.Text = "" Then
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.158")
            Return False
        End If
        If mRs.CleExiste(NomGR.Text) Then
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.132", "GR", NomGR.Text)
            Return False
        End If
        Return True
    End Function


#End Region


    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        If IsValide() Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
