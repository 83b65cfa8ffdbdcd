' Shows the keys of the given maps object's Points collection in LGR and closes with OK or Cancel.
' The constructor stores the maps object, and the Load handler reads it, so it must be set before
' the form loads.
Imports Selrazo.Utilities

Namespace Formes.Divers
Public Class ChoixVille
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private mCarte As Selrazo.Carte.Base.MyCartes

    Public Sub New(ByVal Cs As Selrazo.Carte.Base.MyCartes)
        MyBase.New()
        InitializeComponent()
        mCarte = Cs
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub ChoixVille_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.LGR.Items.Clear()
        Dim li As DictionaryEntry
        ' Each item of Points is read as a DictionaryEntry, and only its key is listed.
        For Each li In mCarte.Points
            Me.LGR.Items.Add(li.Key)
        Next
        ' If Points is empty, the list stays empty and LGR.Text is left as it was.
        If Me.LGR.Items.Count > 0 Then Me.LGR.Text = Me.LGR.Items.Item(0)
    End Sub
End Class
End Namespace
