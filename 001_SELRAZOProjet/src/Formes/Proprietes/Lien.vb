' Edits a link's label and background in a dialog, working on the object returned by L.Clone,
' which is stored in mLien. OK writes the label into mLien and closes with OK. Cancel closes
' without writing. Clicking the preview rebuilds it from mLien.F.Interieur when SetFlecheSimple
' returns True.
Imports Selrazo.Projet.Outils

Namespace Formes.Proprietes
Public Class Lien
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public mLien As MyLien
    Public Sub New(ByVal L As MyLien)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not L Is Nothing Then
            ' When L is Nothing, mLien stays Nothing, so both OK and the preview click do nothing.
            mLien = L.Clone
            Back.Back = New Utilities.Dessin.MyBackground(False) With {.Interieur = mLien.F.Interieur}
            TLibelle.Text = mLien.Texte
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' An empty label leaves the dialog open with no result set.
        If TLibelle.Text <> "" AndAlso mLien IsNot Nothing Then
            mLien.Texte = TLibelle.Text
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Back_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Back.Click
        If mLien IsNot Nothing AndAlso mLien.F.SetFlecheSimple Then
            Me.Back.Back = New Utilities.Dessin.MyBackground(False) With {.Interieur = mLien.F.Interieur}
        End If
    End Sub
End Class
End Namespace
