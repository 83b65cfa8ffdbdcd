' Lets the user choose a target .sql file and dump options, then writes a dump of the database
' passed to the constructor. The Load handler hands that database to the DBProp control. Button4
' fills the Base text box from a save dialog. Button1 writes the file and shows either its size or
' a failure message in Sauvegarde. Button5 only closes the form with OK.
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Data.Database
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Librairies


Namespace Formes.Database
Public Class DumpBase
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Database to dump; set in the constructor, before Load copies it into DBProp.
    ''' </summary>
    Private mDB As MyDatabase
    Private mPath As String = ""
    Public Sub New(ByVal DB As MyDatabase)
        Me.InitializeComponent()
        Me.mDB = DB
    End Sub

    Private Sub CreateBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.DBProp.DB = Me.mDB
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        'Déclare une variable de type SaveFile
        Dim Save As New SaveFile
        'Ajoute un filtre permettant de ne choisir que des fichiers SQL
        Save.Filter = "SQL Cynorel (*.sql)|*.sql"
        ' The save dialog opens in the database's own folder.
        Save.InitialDirectory = mDB.Path
        If Save.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.Base.Text = Save.FileName
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Me.Base.Text <> "" Then
            Try
                ' FileMode.Create truncates any existing file, so a new dump fully replaces the
                ' old one.
                Using F As New FileStream(Me.Base.Text, FileMode.Create, FileAccess.Write, FileShare.ReadWrite, 4096)
                Using Writer As New BinaryWriter(F, mDB.Encoding())
                ' The file begins with the encoding's code page as the 4 bytes of an Integer,
                ' ahead of everything Dump writes.
                Dim buff() As Byte = BitConverter.GetBytes(mDB.Encoding.CodePage)
                Writer.Write(buff)
                ' The four check boxes and the Buffer value are passed straight through as Dump's
                ' options.
                mDB.Dump(Writer, Me.IsDATA.Checked, Me.IsDROP.Checked, Me.IsDATABASE.Checked, Me.IsSQL.Checked, CInt(Me.Buffer.Value))
                Writer.Close()
                F.Close()
                End Using
                End Using
                Dim F2 As New FileInfo(Me.Base.Text)
                ' The size is shown in kilobytes, so 2048 bytes gives 2.
                Me.Sauvegarde.Text = "Taille du fichier : " & Format(F2.Length / 1024, "# ### ##0 Ko") & "."
            Catch ex As Exception
                ' Any exception while creating, writing or measuring the file ends here, with only
                ' this message shown.
                Me.Sauvegarde.Text = "Echec de la sauvegarde."
            End Try
        End If
    End Sub

End Class
End Namespace
