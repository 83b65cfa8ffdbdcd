Imports Selrazo.Data.Database


Namespace Formes.Database
Public Class DatabaseRequete
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Dim mDB As MyDatabase
    Dim mDBTable As MyDatabaseTable
    ''' <summary>
    ''' The two-argument constructor leaves mID at -1, and Load treats a Nothing result from
    ''' Requetes(mID) as creating a new query.
    ''' </summary>
    Public mID As Integer = -1
    Public RQ As MyDatabaseRequete

    Public Sub New(ByVal DB As MyDatabase, ByVal DBTable As MyDatabaseTable, ByVal ID As Integer)
        MyBase.New()
        'Cet appel est requis par le Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent call
        mDB = DB
        mDBTable = DBTable
        mID = ID
    End Sub


    Public Sub New(ByVal DB As MyDatabase, ByVal DBTable As MyDatabaseTable)
        MyBase.New()
        'Cet appel est requis par le Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent call
        mDB = DB
        mDBTable = DBTable
    End Sub



    Private Sub DatabaseRequete_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RQ = mDB.Requetes(mID)

        If RQ Is Nothing Then
            Dim KeyNo As String = mDB.Requetes.GetFreeKeyName(mDBTable.TableName)
            NomCle.Text = KeyNo
        Else
            NomCle.Text = RQ.KeyName
            RT.AjoutePGMText(RQ.SQL)
        End If
        InitListe()
    End Sub

    Private Sub InitListe()
        Me.Liste.Items.Clear()
        Dim DbTable As MyDatabaseTable
        Dim Item As DictionaryEntry
        For Each Item In Me.mDB
            DbTable = Item.Value
            Liste.Items.Add(DbTable.TableName)
        Next
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Function CheckKey() As Boolean
        If NomCle.Text = "" Then
            MsgBox("Vous devez indiquer un nom de requête", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Requête")
            Return False
        End If
        If RT.Text1().Text = "" Then
            MsgBox("Vous devez définir un texte de requête", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Requête")
            Return False
        End If
        ' The uniqueness check runs for a new query, or when the typed name differs from the
        ' query's current name, so an unchanged name is not reported as a duplicate of itself.
        If RQ Is Nothing OrElse RQ.KeyName <> NomCle.Text Then
            If mDBTable.DataBase.Requetes.KeyNameExiste(NomCle.Text) Then
                MsgBox("La requête " & NomCle.Text & " existe déjà dans la base", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, "Requêtes")
                Return False
            End If
        End If
        ' A new query object is built only at apply time, once the name is checked, and only
        ' once, so a second Apply reuses it.
        If RQ Is Nothing Then RQ = New MyDatabaseRequete(mDBTable.DataBase, mDB.Requetes.GetFreeID, NomCle.Text, mDBTable.ID_OBJECT, RT.Text1.Text)
        Return True
    End Function
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If CheckKey() Then
            RQ.KeyName = NomCle.Text
            RQ.SQL = RT.Text1.Text
            ' Add only when the ID is absent, so editing an existing query or applying twice does
            ' not add a second entry.
            If mDBTable.DataBase.Requetes.KeyExiste(RQ.ID_OBJECT) = False Then
                mDBTable.DataBase.Requetes.Add(RQ.ID_OBJECT, RQ)
            End If
            mDBTable.DataBase.Requetes.SaveSystemFile()
            Me.DialogResult = DialogResult.OK
        End If
    End Sub


    Private Sub Liste_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.SelectedIndexChanged
        Dim St As String = Liste.Items.Item(Liste.SelectedIndex)
        Dim VARS As Selrazo.Parseur.MyVariables
        If mDB.TableExiste(St) = True Then
            Dim DBTable As MyDatabaseTable = mDB(St)
            If DBTable Is Nothing = False Then
                MyListe.Open(DBTable.Table.mVariables)
                VARS = DBTable.GetPrimaryKeyVariables
                Dim i As Integer
                Dim Var As Selrazo.Parseur.MyVariable
                ' Each key column is looked up by name in the table's own variables, so the object
                ' ticked is the one MyListe was opened with.
                For i = 0 To VARS.Count - 1
                    Var = DBTable.Table.mVariables.Variable(VARS(i).Nom)
                    MyListe.SetCheckedVariable(Var)
                Next
            End If
        End If

    End Sub

End Class
End Namespace
