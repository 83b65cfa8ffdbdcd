' Lets the user edit the abbreviation table in CONFIG.EDITEUR.Abbreviations. Liste shows the keys,
' and choosing a known key loads the key into T and its expansion into RT. The buttons store,
' delete or close, and each store or delete rebuilds the list.
Option Explicit On 

Imports Selrazo.Config.Déclarations

Public Class Abbrev

    Private Sub Abbrev_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitListe()
    End Sub

    Private Sub InitListe()
        Dim I As System.Collections.Generic.KeyValuePair(Of String, String)
        Me.Liste.Items.Clear()
        For Each I In CONFIG.EDITEUR.Abbreviations
            Me.Liste.Items.Add(I.Key)
        Next
        ' Setting Text raises Liste_TextChanged, which fills T and RT from the first entry.
        If Me.Liste.Items.Count > 0 Then Me.Liste.Text = CStr(Me.Liste.Items(0))
    End Sub

    Private Sub InitListe(ByVal Key As String)
        InitListe()
        Me.Liste.Text = Key
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.T.Text <> "" And Me.RT.Text1.Text <> "" Then
            ' Indexer assignment adds a new key or overwrites an existing expansion. Nothing is
            ' stored if either box is empty.
            CONFIG.EDITEUR.Abbreviations(Me.T.Text) = Me.RT.Text1.Text
            InitListe(Me.T.Text)
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        CONFIG.EDITEUR.Abbreviations.Remove(Me.T.Text)
        ' When no keys remain, Liste.Text is not set, so T and RT keep their old contents.
        InitListe()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Dispose()
    End Sub

    Private Sub Liste_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.TextChanged
        If CONFIG.EDITEUR.Abbreviations.ContainsKey(Liste.Text) Then
            Me.T.Text = Me.Liste.Text
            RT.Text1.Text = CONFIG.EDITEUR.Abbreviations(Liste.Text)
            Me.RT.mClasseEditeur.ISACTIVE = True
            Me.RT.ReColorieTout()
        End If
    End Sub

End Class
