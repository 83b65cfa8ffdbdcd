' Lists the views held in a database view collection by key name and lets the user pick, delete or
' create one. The collection (mVues) and database (mDB) passed to the constructor are shared by
' every handler. The NomRequete text box connects them: selecting a list entry writes its key name
' there, and the delete and create buttons act on whatever name it holds. After a delete, or after
' the editor dialog closes, the list is rebuilt from the collection.
Imports Selrazo.Data.Database

Namespace Formes.Database


Partial Public Class Vues
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private mDB As MyDatabase
    Private mVues As MyDatabaseVues

    Public Sub New(ByVal DB As MyDatabase, ByVal Reqs As MyDatabaseVues)
        MyBase.New()
        InitializeComponent()
        mDB = DB
        mVues = Reqs
        ' The caption becomes the database name only when a database is supplied; otherwise it
        ' keeps its designer value.
        If DB IsNot Nothing Then
            Text = DB.DatabaseName
        End If
    End Sub

    Private Sub StructureVars_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitListe()
    End Sub

    ''' <summary>
    ''' Clears and refills the list from the collection entries in enumeration order, so it can be
    ''' called again after any change.
    ''' </summary>
    Private Sub InitListe()
        Liste.Items.Clear()
        Dim de As DictionaryEntry
        Dim RQ As MyDatabaseVue
        For Each de In mVues
            RQ = CType(de.Value, MyDatabaseVue)
            Liste.Items.Add(RQ.KeyName)
        Next
    End Sub

    Private Sub Liste_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste.SelectedIndexChanged
        Dim i As Integer
        Dim st As String
        Dim RQ As MyDatabaseVue
        For i = 0 To Liste.Items.Count - 1
            st = CStr(Liste.Items(Liste.SelectedIndex))
            ' Only names still present in the collection are copied to the text box.
            If mVues.KeyNameExiste(st) Then
                RQ = mVues.Item(st)
                Me.NomRequete.Text = RQ.KeyName
            End If
        Next
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mVues.KeyNameExiste(Me.NomRequete.Text) Then
            If MsgBox("Etes-vous sûr de vouloir supprimer la vue " & Me.NomRequete.Text & " ?", MsgBoxStyle.OkCancel, "Vues") = MsgBoxResult.Ok Then
                Dim RQ As MyDatabaseVue = mVues.Item(Me.NomRequete.Text)
                ' The lookup is by key name, but removal is by the view's ID_OBJECT.
                mVues.Remove(RQ.ID_OBJECT)
                InitListe()
            End If
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' An empty name does nothing, so no dialog opens.
        If Me.NomRequete.Text <> "" Then
            ' A name not in the collection leaves -1 as the identifier passed to the editor.
            Dim IDOBJ As Integer = -1
            If mVues.KeyNameExiste(Me.NomRequete.Text) Then
                Dim RQ As MyDatabaseVue = mVues.Item(Me.NomRequete.Text)
                IDOBJ = RQ.ID_OBJECT
            End If
            Dim Fo As New DatabaseVue(mDB, IDOBJ)
            If Fo.ShowDialog() = DialogResult.OK Then
                If Fo.RQ IsNot Nothing Then
                    ' A result whose key name already exists is not added or saved, so only new
                    ' names reach the collection and the system file.
                    If Not mVues.KeyNameExiste(Fo.RQ.KeyName) Then
                        mVues.Add(Fo.RQ.ID_OBJECT, Fo.RQ)
                        mVues.SaveSystemFile()
                    End If
                End If
            End If
            Fo.Dispose()
            ' The list is refreshed whether the dialog was confirmed or cancelled.
            InitListe()

        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

End Class

End Namespace
