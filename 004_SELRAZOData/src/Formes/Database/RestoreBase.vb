' A dialog that restores a database from a .sql dump file into a chosen folder under a new name,
' working through the MyDatabases collection handed to its constructor. The user picks the dump
' with Button4, which shows the file size, and a destination folder with Button2, which may
' prefill the name. Button1 checks the fields, sends a "Restore Database" command to
' mDBs.onCompile, then looks the new database up by name and, if found, shows its properties in
' DBProp. If any of the three text fields is empty, Button1 does nothing and shows no message.
Imports Selrazo.Windows.Forms

Namespace Formes.Database
Public Class RestoreBase
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Create"
    ''' <summary>
    ''' InitializeComponent runs first so the controls exist. mDBs is stored for every later
    ''' handler: Button1 and Button2 both call methods on it, so it cannot be Nothing when those
    ''' buttons are used.
    ''' </summary>
    Public Sub New(ByVal DBs As Selrazo.Data.Database.MyDatabases)
        InitializeComponent()
        mDBs = DBs
    End Sub
#End Region

#Region "Initialisation"
    ''' <summary>
    ''' Nothing is set up on load, so DBProp stays empty until a restore succeeds.
    ''' </summary>
    Private Sub CreateBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Binds the restored database to the property display. When mDB is Nothing, nothing changes
    ''' and the previous display stays as it was.
    ''' </summary>
    Private Sub InitInfosBase()
        If Not mDB Is Nothing Then
            DBProp.DB = mDB
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Writes a byte count into a label in one of three scales, testing the largest first. Over 100
    ''' MiB it shows whole megabytes. Over 1 MiB it shows two decimals, so 5,000,000 bytes gives
    ''' about 4.77 Mo. Anything else is shown in kilobytes, so 3,072 gives "3 Ko". The tests use
    ''' strictly greater than, so exactly 104,857,600 bytes takes the two-decimal branch.
    ''' </summary>
    Private Sub SetSizeInfo(ByVal C As System.Windows.Forms.Label, ByVal Size As Long)
        If Size > 1024 * 1024 * 100 Then
            C.Text = Format(Size / (1024 * 1024), "# ##0 Mo")
            Exit Sub
        End If
        If Size > 1024 * 1024 Then
            C.Text = Format(Size / (1024 * 1024), "0.00 Mo")
            Exit Sub
        End If
        C.Text = Format((Size / 1024), "0 Ko")
    End Sub

#Region "Click"
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Shows a file picker limited to *.sql dumps. Nothing changes unless the user confirms
        ' with OK.
        Dim f As New Selrazo.Windows.Forms.Librairies.OpenFile

        f.Filter = "SQL Cynorel (*.sql)|*.sql"

        If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.Base.Text = f.FileName
            ' The size is read from the chosen file. For example, 2,560,000 bytes is shown as 2500
            ' Ko in the Sauvegarde label, the same label later used for restore failure messages.
            Dim t As New IO.FileInfo(Base.Text)
            Me.Sauvegarde.Text = "Taille du fichier : " & Format(t.Length / 1024, "# ### ##0 Ko") & "."
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Setting DialogResult closes the form when it was opened with ShowDialog and hands OK
        ' back to the caller. No restore happens here.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Commande de restauration de la base de données.
    ''' </summary>
    ''' <param name="sender">Par le par de qui la méthode est appelée.</param>
    ''' <param name="e">Contexte de l'appel de la méthode.</param>
    ''' <remarks></remarks>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '################################################################################################
        '#                                                                                              #
        '# Est ce que l'on a les champs principaux de remplis.                                          #
        '#                                                                                              #
        '################################################################################################
        If Base.Text <> "" And NomBase.Text <> "" And Path.Text <> "" Then
            '################################################################################################
            '#                                                                                              #
            '# Le fichier de sauvegarde doit exister.                                                       #
            '#                                                                                              #
            '################################################################################################
            If IO.File.Exists(Base.Text) Then
                '################################################################################################
                '#                                                                                              #
                '# Le nom de la base de données doit être valide suivant le format définit par la norme MMT.   #
                '#                                                                                              #
                '################################################################################################
                If Selrazo.Config.Fonctions.IsValidNomVariableMMT(NomBase.Text) Then
                    '################################################################################################
                    '#                                                                                              #
                    '# Est ce que la base de données existe déjà.                                                  #
                    '#                                                                                              #
                    '################################################################################################
                    If Not mDBs.DatabaseExiste(NomBase.Text.ToUpper) Then
                        '################################################################################################
                        '#                                                                                              #
                        '# Vérications du chemin de la base.                                                           #
                        '#                                                                                              #
                        '################################################################################################
                        If IO.Directory.Exists(Path.Text) Then
                            '################################################################################################
                            '#                                                                                              #
                            '# Restauration de la base de données.                                                          #
                            '#                                                                                              #
                            '################################################################################################
                            Try
                                ' This point is reached only after all the checks above pass: the
                                ' dump file exists, the name meets the MMT rule, no database with
                                ' the upper-cased name exists yet, and the destination folder
                                ' exists.
                                Dim M As String


                                ' The command text is built by concatenation, with the name
                                ' upper-cased to match the existence check. For name "compta",
                                ' path C:\Data, dump C:\bk\c.sql and buffer 64, it gives: Restore
                                ' Database COMPTA Path 'C:\Data' Dump 'C:\bk\c.sql' Buffer 64;
                                M = "Restore Database " & NomBase.Text.ToUpper & " Path '" & Path.Text & "' Dump '" & Base.Text & _
                                "' Buffer " & Buffer.Value.ToString & ";"


                                ' Runs the command through the shared collection. Any exception it
                                ' throws is caught below and shown as a failure.
                                mDBs.onCompile(M, False, False)

                                ' Success is judged by whether the collection can now return a
                                ' database under the entered name, not by any value returned from
                                ' onCompile.
                                mDB = mDBs(NomBase.Text)

                                If mDB IsNot Nothing Then
                                    InitInfosBase()
                                Else
                                    ' The restore command ran without an exception, but no
                                    ' database with that name can be found.
                                    Sauvegarde.Text = "Echec de la restauration."
                                End If

                            Catch ex As Exception
                                ' Every exception, whether from the command or the lookup, ends in
                                ' the same message, and the exception details are not shown.
                                Sauvegarde.Text = "Echec de la restauration."
                            End Try
                        Else
                            '################################################################################################
                            '#                                                                                              #
                            '# Le chemin ou se trouve la base de donnée doit exister.                                      #
                            '#                                                                                              #
                            '################################################################################################
                            MsgBox("Vous devez spécifier une chemin de destination valide.", MsgBoxStyle.Information, "Restauration")
                        End If
                    Else
                        '################################################################################################
                        '#                                                                                              #
                        '# Si la base de données existe déjà, on laisse tomber.                                        #
                        '#                                                                                              #
                        '################################################################################################
                        MsgBox("La base de données " & NomBase.Text.ToUpper & " existe déjà.", MsgBoxStyle.Information, "Restauration")
                    End If
                Else
                    '################################################################################################
                    '#                                                                                              #
                    '# Si le nom de la base est invalide suivant la norme MMT.                                     #
                    '#                                                                                              #
                    '################################################################################################
                    MsgBox("La nom de base de données " & NomBase.Text.ToUpper & " n'est pas valide.", MsgBoxStyle.Information, "Restauration")
                End If
            Else
                '################################################################################################
                '#                                                                                              #
                '# Le fichier de sauvegarde n'existe pas.                                                       #
                '#                                                                                              #
                '################################################################################################
                MsgBox("Vous devez spécifier un fichier de restauration valide.", MsgBoxStyle.Information, "Restauration")
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Lets the user pick the destination folder, starting from the last folder visited that is
        ' kept in the shared configuration.
        Dim dlg As New System.Windows.Forms.FolderBrowserDialog


        dlg.SelectedPath = Selrazo.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited

        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Path.Text = dlg.SelectedPath
            ' The text in Base, normally the dump file path, is passed to GetDatabase. When a
            ' database comes back, its name fills NomBase. Otherwise the name the user typed is
            ' kept.
            Dim D As Selrazo.Data.Database.MyDatabase = mDBs.GetDatabase(Base.Text)

            If D IsNot Nothing Then
                NomBase.Text = D.DatabaseName
            End If

            ' Storing the chosen folder back into the configuration makes the next folder dialog,
            ' here or elsewhere, open at this location.
            Selrazo.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = dlg.SelectedPath

        End If

    End Sub
#End Region

#Region "Membres"
    ''' <summary>
    ''' Holds the database found after the most recent restore attempt. It is Nothing until then,
    ''' and InitInfosBase reads it.
    ''' </summary>
    Private mDB As Selrazo.Data.Database.MyDatabase
    ''' <summary>
    ''' The shared collection passed to the constructor. It is used for the existence check, for
    ''' running the restore command and for the lookups.
    ''' </summary>
    Private mDBs As Selrazo.Data.Database.MyDatabases
    Private mPath As String = ""
#End Region


End Class
End Namespace
