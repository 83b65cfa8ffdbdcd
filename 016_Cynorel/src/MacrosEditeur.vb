' Edits the macros kept in CONFIG.EDITEUR.FoncMacros through a combo box and four fields. The
' combo box is filled from the stored macros; changing its text loads the matching macro into the
' fields. The two buttons write the fields back or remove the entry, and each then refills the
' combo box from the store so that it stays in step. The combo box, the text boxes and the editor
' control are fields because the handlers read them after the constructor ends.
Imports Selrazo.Config.Déclarations

''' <summary>
''' Éditeur des macros (%SUB) gardées dans la configuration, sur le modèle des abréviations : une
''' macro choisie dans la liste montre son nom, ses paramètres, sa définition et son corps ;
''' Enregistrer l'ajoute ou la remplace, Supprimer la retire (la configuration est écrite à chaque fois).
''' </summary>
Public Class MacrosEditeur
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private Liste As New ComboBox With {.Location = New Point(100, 8), .Size = New Size(320, 21)}
    Private Nom As New TextBox With {.Location = New Point(100, 36), .Size = New Size(320, 20)}
    Private Parametres As New TextBox With {.Location = New Point(100, 62), .Size = New Size(320, 20)}
    Private Definition As New TextBox With {.Location = New Point(100, 88), .Size = New Size(320, 20)}
    Private RT As New Selrazo.Editeur.EditeurControl_old With {.Location = New Point(16, 116), .Size = New Size(404, 220)}

    Public Sub New()
        Me.Text = "Macros"
        Me.ClientSize = New Size(436, 430)
        Dim Enregistrer As New Button With {.Text = "Enregistrer", .Location = New Point(16, 344), .Size = New Size(100, 24)}
        Dim Supprimer As New Button With {.Text = "Supprimer", .Location = New Point(122, 344), .Size = New Size(100, 24)}
        Dim Fermer As New Button With {.Text = "Fermer", .Location = New Point(320, 344), .Size = New Size(100, 24)}
        Dim Libelles() As String = {"Macro", "Nom", "Paramètres", "Définition"}
        For i As Integer = 0 To 3
            ' The labels sit 26 pixels apart from y = 10 (10, 36, 62, 88), in line with the
            ' controls at y = 8, 36, 62 and 88.
            PanelControls.Controls.Add(New Label With {.Text = Libelles(i), .Location = New Point(16, 10 + 26 * i), .Size = New Size(80, 16)})
        Next
        PanelControls.Controls.AddRange(New Control() {Liste, Nom, Parametres, Definition, RT, Enregistrer, Supprimer, Fermer})
        AddHandler Liste.TextChanged, AddressOf Liste_TextChanged
        AddHandler Enregistrer.Click, AddressOf Enregistrer_Click
        AddHandler Supprimer.Click, AddressOf Supprimer_Click
        AddHandler Fermer.Click, Sub() Me.Close()
        InitListe()
    End Sub

    Private Sub InitListe()
        Liste.Items.Clear()
        ' Each macro is listed by its NomDeLaSubroutine, not by its dictionary key.
        For Each I As KeyValuePair(Of String, Selrazo.Config.Configuration.MySubRoutine) In CONFIG.EDITEUR.FoncMacros
            Liste.Items.Add(I.Value.NomDeLaSubroutine)
        Next
    End Sub

    Private Sub Liste_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' TextChanged fires for each typed character as well as on a selection, so text that is
        ' not yet a key leaves the fields as they are.
        If Not CONFIG.EDITEUR.FoncMacros.ContainsKey(Liste.Text) Then Exit Sub
        Dim M As Selrazo.Config.Configuration.MySubRoutine = CONFIG.EDITEUR.FoncMacros(Liste.Text)
        Nom.Text = M.NomDeLaSubroutine
        ' Parameters are shown joined by commas, the form Enregistrer splits again; for example,
        ' the parameters X and Y show as "X,Y".
        Parametres.Text = String.Join(",", M.ToParamList)
        Definition.Text = M.DefinitionDeLaSubroutine
        RT.Text1.Text = M.CorpsDeLaSubroutine
    End Sub

    Private Sub Enregistrer_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Nothing is stored unless both the name and the body are filled in.
        If Nom.Text = "" Or RT.Text1.Text = "" Then Exit Sub
        ' The language finds a macro by its name in capitals, as a %SUB compiles it.
        CONFIG.EDITEUR.FoncMacros.Add(Nom.Text.ToUpper, RT.Text1.Text, Parametres.Text.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries), Definition.Text)
        ' Refilling the list and then setting its text raises Liste_TextChanged, which reloads the
        ' fields from the stored entry when the text matches a key.
        InitListe()
        Liste.Text = Nom.Text
    End Sub

    Private Sub Supprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The entry is looked up by the name field as it stands, and the fields keep their text
        ' after the list is refilled.
        CONFIG.EDITEUR.FoncMacros.Remove(Nom.Text)
        InitListe()
    End Sub

End Class
