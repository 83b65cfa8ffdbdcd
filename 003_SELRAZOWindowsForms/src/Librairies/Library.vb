''' <summary>
''' Manager of the libraries: the named folders of CONFIG.GENERAL.mLibs that the file dialogs and
''' scripts refer to as LIBRARY.file. A library is added from a name and a folder, or removed; each
''' change is saved in the configuration at once. Opened with a folder, it proposes that folder
''' for a new library.
''' </summary>
Public Class Library
    Inherits MyToolBoxStyle

    Friend WithEvents Liste As New System.Windows.Forms.ListView With {.Name = "Liste", .View = View.Details, .FullRowSelect = True, .HideSelection = False, .MultiSelect = False, .Location = New Point(8, 8), .Size = New Size(354, 150)}
    Friend WithEvents Nom As New System.Windows.Forms.TextBox With {.Name = "Nom", .Location = New Point(8, 166), .Size = New Size(100, 20)}
    Friend WithEvents Chemin As New System.Windows.Forms.TextBox With {.Name = "Chemin", .Location = New Point(112, 166), .Size = New Size(220, 20)}
    Friend WithEvents Parcourir As New Button With {.Name = "Parcourir", .Text = "...", .Location = New Point(336, 164), .Size = New Size(26, 24)}
    Friend WithEvents Ajouter As New Button With {.Name = "Ajouter", .Text = "Ajouter", .Location = New Point(8, 196), .Size = New Size(96, 24)}
    Friend WithEvents Supprimer As New Button With {.Name = "Supprimer", .Text = "Supprimer", .Location = New Point(112, 196), .Size = New Size(96, 24)}
    Friend WithEvents Fermer As New Button With {.Name = "Fermer", .Text = "Fermer", .Location = New Point(266, 196), .Size = New Size(96, 24)}

    Public Sub New()
        Name = "Library"
        Text = "Librairies"
        Liste.Columns.Add("Nom", 100)
        Liste.Columns.Add("Chemin", 250)
        PanelControls.Controls.AddRange(New Control() {Liste, Nom, Chemin, Parcourir, Ajouter, Supprimer, Fermer})
        RempliListe()
    End Sub
    Public Sub New(ByVal Path As String)
        Me.New()
        Chemin.Text = Path
    End Sub

    Private Sub RempliListe()
        Liste.Items.Clear()
        For Each L As KeyValuePair(Of String, String) In Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs
            Liste.Items.Add(L.Key).SubItems.Add(L.Value)
        Next
    End Sub

    Private Sub Liste_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Liste.SelectedIndexChanged
        If Liste.SelectedItems.Count = 0 Then Return
        Nom.Text = Liste.SelectedItems(0).Text
        Chemin.Text = Liste.SelectedItems(0).SubItems(1).Text
    End Sub
    Private Sub Parcourir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Parcourir.Click
        Using D As New FolderBrowserDialog With {.SelectedPath = Chemin.Text}
            If D.ShowDialog = DialogResult.OK Then Chemin.Text = D.SelectedPath
        End Using
    End Sub
    ''' <summary>
    ''' The name must be a valid script name and the folder must exist; an existing name is given
    ''' the new folder.
    ''' </summary>
    Private Sub Ajouter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Ajouter.Click
        If Not Config.Fonctions.IsValidNomVariableMMT(Nom.Text) OrElse Not IO.Directory.Exists(Chemin.Text) Then
            Config.Déclarations.LANGMESSAGES.GetAvertissement("Controls.6", "LIB", Nom.Text.ToUpper)
            Return
        End If
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Add(Nom.Text.ToUpper, Chemin.Text)
        Config.Configuration.MyCONFIG.Save()
        RempliListe()
    End Sub
    Private Sub Supprimer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Supprimer.Click
        If Liste.SelectedItems.Count = 0 Then Return
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Remove(Liste.SelectedItems(0).Text)
        Config.Configuration.MyCONFIG.Save()
        RempliListe()
    End Sub
    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Fermer.Click
        DialogResult = DialogResult.OK
    End Sub
End Class
