' Manages a collection of databases: it lists them, lets the user pick a folder and a name, and
' then create or re-import, delete, exclude, edit or restore a database. Most handlers finish by
' calling InitInfosBase, which looks up the name box text in mDBs and hands the result to the
' DBProp panel. Typing in the name box does the same, so the panel follows the name box. The list
' box is rebuilt from mDBs after any action that can change which databases it holds.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms
Imports Selrazo.Data.Database

Namespace Formes.Database
Public Class CreateBase
    Inherits MyToolBoxStyle

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' This constructor leaves mDB as Nothing and mPath empty, so Load shows an empty folder box
    ''' and keeps the name box as it is.
    ''' </summary>
    Public Sub New(ByVal DBs As MyDatabases)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mDBs = DBs

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private mDBs As MyDatabases
    Private mDB As MyDatabase
    Private mPath As String = ""

#Region "Propriétés"

    ''' <summary>
    ''' Path is used both to look up the database and as the folder that is shown. mDB stays Nothing
    ''' when GetDatabase finds no match, and Load checks for that.
    ''' </summary>
    Public Sub New(ByVal DBs As MyDatabases, ByVal Path As String)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mDBs = DBs
        mDB = mDBs.GetDatabase(Path)
        mPath = Path

    End Sub
#End Region

#Region "Méthodes"

    ''' <summary>
    ''' Setting NomBase.Text raises TextChanged, which already refreshes the panel. The explicit
    ''' InitInfosBase call covers the case where the name box text does not change.
    ''' </summary>
    Private Sub CreateBase_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        InitListe()
        Base.Text = mPath
        If Not mDB Is Nothing Then
            NomBase.Text = mDB.DatabaseName
        End If
        InitInfosBase()
    End Sub

    Private Sub InitListe()
        ' This local shadows the mDB field, so filling the list never replaces the form's current
        ' database.
        Dim mDB As MyDatabase
        Dim DictEntry As DictionaryEntry
        ListeBases.Items.Clear()
        For Each DictEntry In mDBs
            mDB = CType(DictEntry.Value, MyDatabase)
            ListeBases.Items.Add(mDB.DatabaseName)
        Next
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim dlg As New FolderBrowserDialog
        dlg.SelectedPath = Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        If dlg.ShowDialog = DialogResult.OK Then
            Base.Text = dlg.SelectedPath
            ' If the chosen folder holds a known database, its name fills the name box. Otherwise
            ' the previous name stays.
            Dim mydb As MyDatabase = mDBs.GetDatabase(Base.Text)
            If Not mydb Is Nothing Then NomBase.Text = mydb.DatabaseName
            InitInfosBase()
            Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = dlg.SelectedPath
        End If

    End Sub

    ''' <summary>
    ''' The name must be non-empty and valid, and the folder must exist. For a name that is already
    ''' registered, tables are re-imported only when IsTables is checked. A new name is registered
    ''' with the BodyName of ISO-8859-1, or of code page 1252 if that lookup throws.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If NomBase.Text = "" Then Exit Sub
        If Not Parseur.MyVariable.IsValidNomVariable(NomBase.Text) Then
            MsgBox("Vous devez définir un nom de base sans espace et sans caractères spéciaux", MsgBoxStyle.Information, "Bases de données")
            Exit Sub
        End If
        If Not System.IO.Directory.Exists(Me.Base.Text) Then
            MsgBox("Le répertoire " & Me.Base.Text & " n'existe pas.", MsgBoxStyle.Information, "Bases de données")
            Exit Sub
        End If
        If mDBs.DatabaseExiste(NomBase.Text) Then
            If IsTables.Checked Then
                Dim mydb As MyDatabase = mDBs.Item(NomBase.Text)
                mydb.ImportTables()
                DBProp.DB = mydb
            End If
        Else
            Dim Encoding As System.Text.Encoding
            Try
                Encoding = System.Text.Encoding.GetEncoding("iso-8859-1")
            Catch ex As Exception
                Encoding = System.Text.Encoding.GetEncoding(1252)
            End Try
            mDBs.AddDB(NomBase.Text, Base.Text, IsTables.Checked, Encoding.BodyName)
            InitListe()
            mDB = mDBs(NomBase.Text)
            DBProp.DB = mDB
        End If
        InitInfosBase()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If NomBase.Text = "" Then Exit Sub
        If mDBs.DatabaseExiste(NomBase.Text) = False Then Exit Sub
        If MsgBox("Etes-vous sûr de vouloir supprimer la base " & NomBase.Text & " ?", MsgBoxStyle.OKCancel, "Bases de données") <> MsgBoxResult.Ok Then Exit Sub
        Dim db As MyDatabase = mDBs.Item(NomBase.Text)
        ' DeleteDB runs with LockChange set, and onChange is then called once, by hand, after the
        ' flag is cleared.
        db.LockChange = True
        mDBs.DeleteDB(NomBase.Text, False, False)
        db.LockChange = False
        mDBs.onChange(db)
        InitListe()
        InitInfosBase()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If NomBase.Text = "" Then Exit Sub
        If mDBs.DatabaseExiste(NomBase.Text) = False Then Exit Sub
        If MsgBox("Etes-vous sûr de vouloir exclure la base " & NomBase.Text & " ?", MsgBoxStyle.OKCancel, "Bases de données") <> MsgBoxResult.Ok Then Exit Sub
        ' This has the same guards as deletion, but DeleteDB gets True as its second argument and
        ' the confirmation text speaks of excluding the database.
        mDBs.DeleteDB(NomBase.Text, True, False)
        InitListe()
        InitInfosBase()
    End Sub

    Private Sub ListeBases_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListeBases.SelectedIndexChanged
        Dim I As Integer
        Dim DBNAME As String
        Dim mydb As MyDatabase
        ' Each pass reads the selected item rather than item I, so every pass repeats the same
        ' lookup and sets the same fields.
        For I = 0 To ListeBases.Items.Count - 1
            DBNAME = CStr(ListeBases.Items.Item(ListeBases.SelectedIndex))
            If mDBs.DatabaseExiste(DBNAME) Then
                mydb = mDBs.Item(DBNAME)
                Base.Text = mydb.Path
                NomBase.Text = mydb.DatabaseName
            End If
        Next
        InitInfosBase()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mDBs.DatabaseExiste(NomBase.Text) Then
            ' SetProprietes runs only for a registered name, but the panel is refreshed in either
            ' case.
            mDBs.Item(NomBase.Text).SetProprietes()
        End If
        InitInfosBase()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Using disposes the dialog. The list and panel are then rebuilt so they match mDBs as it
        ' now stands.
        Using dlg As New RestoreBase(mDBs)
            dlg.ShowDialog()
        End Using
        InitListe()
        InitInfosBase()
    End Sub

    Private Sub InitInfosBase()
        Dim mydb As MyDatabase = mDBs.Item(NomBase.Text)
        DBProp.DB = mydb
    End Sub
    Private Sub NomBase_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomBase.TextChanged
        InitInfosBase()
    End Sub
#End Region

End Class
End Namespace
