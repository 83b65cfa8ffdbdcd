' Dialog for creating or editing a stored view of a database. On load, it either fills the name
' and SQL text from the view with the given ID, or proposes a free key name and starts a new view,
' and it lists the database's tables. Picking a table shows that table's variables, with its
' primary-key variables checked. Button1 runs CheckKey, which may build the view object, then
' test-runs a new view's query and saves the views file. Button5 closes the dialog with Cancel.
Imports Selrazo.Config
Imports Selrazo.Windows.Forms

Namespace Formes.Database

    Public Class DatabaseVue
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        Private mDB As Selrazo.Data.Database.MyDatabase
        ''' <summary>
        ''' -1 is the ID looked up on load when the one-argument constructor is used.
        ''' </summary>
        Public mID As Integer = -1
        Public RQ As Selrazo.Data.Database.MyDatabaseVue
        Public Sub New(ByVal DB As Selrazo.Data.Database.MyDatabase, ByVal ID As Integer)
            MyBase.New()

            'Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent()

            'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
            mDB = DB
            mID = ID
        End Sub
        Public Sub New(ByVal DB As Selrazo.Data.Database.MyDatabase)
            MyBase.New()

            'Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent()

            'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
            mDB = DB
        End Sub

        Private Sub DatabaseVue_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' When the lookup gives Nothing, the form works as a new view, and RQ stays Nothing
            ' until CheckKey builds it.
            RQ = mDB.Vues.Item(mID)
            If RQ Is Nothing = False Then
                NomCle.Text = RQ.KeyName
                Me.RT.AjoutePGMText(RQ.SQL)
            Else
                Dim S As String = mDB.Vues.GetFreeKeyName()
                NomCle.Text = S
            End If

            InitListe()
        End Sub

        Private Sub InitListe()
            Liste.Items.Clear()
            Dim S As Selrazo.Data.Database.MyDatabaseTable


            Dim kp As DictionaryEntry
            Dim ide As IDictionaryEnumerator = mDB.GetEnumerator

            ' Each entry's value is read as a MyDatabaseTable, and its TableName is added to the
            ' list.
            While (ide.MoveNext())

                kp = CType(ide.Current, DictionaryEntry)
                S = kp.Value
                Liste.Items.Add(S.TableName)
            End While
        End Sub

        Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub
        Private Function CheckKey() As Boolean
            If NomCle.Text = "" Then
                MsgBox("Vous devez indiquer un nom de vue", MsgBoxStyle.Information, "Requête")
                Return False
            Else
                ' Spaces are replaced in the text box itself, so the cleaned name is the one
                ' validated and saved, for example "ma vue" becomes "ma_vue".
                NomCle.Text = NomCle.Text.Replace(" ", "_")
                If Config.Fonctions.IsValidNomVariableMMT(NomCle.Text) = False Then
                    MsgBox("Vous devez indiquer un nom de vue valide (sans espace et caractères spéciaux)", MsgBoxStyle.Information, "Vue")
                    Return False
                End If
            End If

            If RT.Text1.Text = "" Then
                MsgBox("Vous devez définir un texte de vue", MsgBoxStyle.Information, "Vue")
                Return False
            End If

            ' Uniqueness is checked only for a new or renamed view, so an edited view can keep its
            ' own name; a clash with any table or other view name is refused.
            If (RQ Is Nothing OrElse RQ.KeyName <> NomCle.Text) AndAlso _
                    (mDB.TableExiste(NomCle.Text) Or _
                    mDB.Vues.KeyNameExiste(NomCle.Text)) Then
                MsgBox("Le nom de vue ou de table " & NomCle.Text & " existe déjà dans la base", MsgBoxStyle.Information, "Vues")
                Return False
            End If

            ' A new view is built here, after the name check, so RQ is set before
            ' Button1_Click uses it.
            If RQ Is Nothing Then
                RQ = New Selrazo.Data.Database.MyDatabaseVue(mDB, mDB.Vues.GetFreeID(), NomCle.Text, RT.Text1.Text)
            End If

            Return True

        End Function

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            If CheckKey() = False Then
                Exit Sub
            End If

            ' For an existing view, this overwrites the name and SQL on the object already held in
            ' the collection.
            RQ.KeyName = NomCle.Text
            RQ.SQL = Me.RT.Text1.Text

            ' Only a view whose ID is not yet registered is test-run; an edited existing view is
            ' saved without running its query.
            If mDB.Vues.KeyExiste(RQ.ID_OBJECT) = False Then

                mDB.Vues.Add(RQ.ID_OBJECT, RQ)
                ' Running the query serves as a syntax check. Nothing means failure, and the view
                ' is removed again so the collection is left unchanged; otherwise the result table
                ' is deleted, since it was only needed for the test.
                Dim S As Selrazo.Data.Database.MyDatabaseTable = RQ.ExecuteQueury(mDB)

                If S Is Nothing Then
                    mDB.Vues.Remove(RQ.ID_OBJECT)
                    MsgBox("La vue comporte un problème de syntaxe", MsgBoxStyle.Information, "Vue " & NomCle.Text)
                    Exit Sub
                Else
                    mDB.DeleteTABLE(S.TableName, False, True)
                End If
            End If

            ' Saving happens for both new and edited views once the checks have passed.
            mDB.Vues.SaveSystemFile()

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub Liste_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste.SelectedIndexChanged
            Dim S As String = Liste.Items(Liste.SelectedIndex)


            If mDB.TableExiste(S) = False Then
                Exit Sub
            End If

            Dim D As Selrazo.Data.Database.MyDatabaseTable

            D = mDB.Item(S)

            If D Is Nothing Then
                Exit Sub
            End If

            ' All of the table's variables are shown first; then each primary-key variable is
            ' found by name in that same collection and checked.
            Me.MyListe.Open(D.Table.mVariables)

            Dim VS As Selrazo.Parseur.MyVariables
            VS = D.GetPrimaryKeyVariables


            Dim i As Integer
            Dim V As Selrazo.Parseur.MyVariable


            For i = 0 To VS.Count - 1
                V = D.Table.mVariables.Variable(VS(i).Nom)
                Me.MyListe.SetCheckedVariable(V)
            Next
        End Sub
    End Class

End Namespace
