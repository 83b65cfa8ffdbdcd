' Form that lists the stored queries belonging to one database table and lets the user delete one
' or open the query editor on it. Loading fills the list from the shared query collection, picking
' an entry copies its name into the NomRequete box, and the delete and edit buttons both act on
' that box's text rather than on the list selection. Each change is written to the system file
' with SaveSystemFile, and the list is then rebuilt.
Imports Selrazo.Data.Database

Namespace Formes.Database
    Public Class Requetes
        Inherits Windows.Forms.MyToolBoxStyle


#Region "Méthodes usuelles des formes"

        Public Sub New(ByVal DT As MyDatabaseTable, ByVal Reqs As MyDatabaseRequetes)
            MyBase.New()

            InitializeComponent()

            ' The form keeps the table and the query collection passed in and changes the
            ' collection in place.
            mDT = DT
            mReqs = Reqs


            ' Ne jamais déterminer le nom de la forme dans le Designer, améliore la lisibilité
            If Not DT Is Nothing Then Me.Text = DT.DataBase.DatabaseName + ": " + DT.TableName
        End Sub


        Private mDT As MyDatabaseTable
        Private mReqs As MyDatabaseRequetes

#End Region

        Private Sub StructureVars_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            InitListe()
        End Sub

        Private Sub InitListe()
            Liste.Items.Clear()
            ' Each entry of the collection is a DictionaryEntry whose Value is a
            ' MyDatabaseRequete.
            For Each e As DictionaryEntry In mReqs
                Dim DT As MyDatabaseRequete
                DT = e.Value
                ' Only queries whose TABLE_ID matches this table are listed; without a table
                ' (the constructor accepts Nothing) none are listed.
                If Not mDT Is Nothing AndAlso DT.TABLE_ID = mDT.ID_OBJECT Then Liste.Items.Add(DT.KeyName)
            Next
        End Sub

        ''' <summary>
        ''' Selecting an entry only copies its name into NomRequete; the buttons then look the query
        ''' up again by that name.
        ''' </summary>
        Private Sub ListeBases_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste.SelectedIndexChanged
            Dim i As Integer
            For i = 0 To Liste.Items.Count - 1
                Dim Nom As String
                Nom = Liste.Items(Liste.SelectedIndex)

                If mReqs.KeyNameExiste(Nom) Then
                    Dim DT As MyDatabaseRequete
                    DT = mReqs(Nom)

                    NomRequete.Text = DT.KeyName
                End If
            Next
        End Sub

        Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
            If mReqs.KeyNameExiste(NomRequete.Text) Then
                ' Deletion needs both a name that exists in the collection and an OK in the
                ' confirmation box.
                If MsgBox("Etes-vous sûr de vouloir supprimer la requête " _
                            + Me.NomRequete.Text + " ?", MsgBoxStyle.OkCancel, "Requêtes") = MsgBoxResult.Ok Then
                    Dim DT As MyDatabaseRequete
                    DT = mReqs(NomRequete.Text)
                    ' The collection is looked up by name but removed from by ID_OBJECT.
                    mReqs.Remove(DT.ID_OBJECT)
                    mReqs.SaveSystemFile()

                    InitListe()
                End If
            End If
        End Sub

        Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
            ' An empty name, or a form without a table, opens nothing.
            If Not NomRequete.Text = "" AndAlso Not mDT Is Nothing Then
                Dim fm As DatabaseRequete
                ' When no stored query has the typed name, -1 is passed as the query ID to the
                ' editor.
                Dim DB_ID As Integer = -1

                If mReqs.KeyNameExiste(NomRequete.Text) Then
                    Dim DT As MyDatabaseRequete
                    DT = mReqs(NomRequete.Text)
                    DB_ID = DT.ID_OBJECT
                End If

                fm = New DatabaseRequete(mDT.DataBase, mDT, DB_ID)
                If fm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    If Not fm.RQ Is Nothing Then
                        ' A returned query is added only if its name is not already stored, so a
                        ' query that already exists is never added a second time.
                        If Not mReqs.KeyNameExiste(fm.RQ.KeyName) Then
                            mReqs.Add(fm.RQ.ID_OBJECT, fm.RQ)
                            mReqs.SaveSystemFile()
                        End If
                    End If
                End If

                fm.Dispose()

                ' The list is rebuilt whatever the dialog returned.
                InitListe()
            End If
        End Sub

        Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
            Me.Close()
        End Sub
    End Class
End Namespace
