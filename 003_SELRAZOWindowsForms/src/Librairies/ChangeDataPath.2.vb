' A dialog for moving the application's data root folder. On load, both path boxes show the
' current root, and a folder browser can fill in the new one. On confirmation, the global root and
' the configuration root are switched to the new folder. Every library whose path lies under the
' old root is then re-pointed to the matching path under the new one, with optional copying and
' deletion of its folder. Finally the configuration is saved and the new path is stored through
' the licence provider.
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Config.MyLicenceProvider
Imports System.IO
Namespace Librairies

Public Class ChangeDataPath
    Inherits MyToolBoxStyle
    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        ImageList1.Images.Add(SELRAZO.Config.Symboles.MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(SELRAZO.Config.Symboles.MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
    End Sub

    Private Sub Library_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        DataPath.Text = AppRacine
        NewDataPath.Text = AppRacine
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' The browser opens on the typed folder only if it exists; otherwise it opens on the
        ' current root.
        If Directory.Exists(NewDataPath.Text) Then FD.SelectedPath = NewDataPath.Text Else FD.SelectedPath = AppRacine
        If FD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            NewDataPath.Text = FD.SelectedPath
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pathOrigine As String
        If Directory.Exists(NewDataPath.Text) Then


            ' The check is against the path kept by the licence provider, ignoring case. If the
            ' chosen folder does not exist, the click does nothing and shows no message.
            If NewDataPath.Text.ToUpper <> MyLicence.GetDataPath.ToUpper Then
                If MsgBox("Voulez-vous changer le répertoire par défaut ?" + vbCrLf + "Cette action entraînera la modification du chemin d'accès à vos librairies.", MsgBoxStyle.OkCancel, "Changement de répertoire par défaut") = MsgBoxResult.Ok Then
                    ' The old root is upper-cased so that, with v upper-cased too, the prefix test
                    ' below ignores case.
                    pathOrigine = AppRacine.ToUpper
                    AppRacine = NewDataPath.Text
                    CONFIG.GENERAL.mAppRacine = NewDataPath.Text
                    CopieRepertoire(NewDataPath.Text, pathOrigine)

                    Dim modifiedLibs As New Hashtable
                    Dim DE As DictionaryEntry
                    Dim NDE As DictionaryEntry
                    For Each DE In CONFIG.GENERAL.mLibs
                        Dim k, v As String
                        k = DE.Key
                        v = DE.Value
                        If v.ToUpper.StartsWith(pathOrigine) Then
                            ' The old root prefix is swapped for the new root, keeping the rest of
                            ' v. For example, "C:\Data\Libs\A" with old root "C:\DATA" and new
                            ' root "D:\New" gives "D:\New\Libs\A".
                            Dim nv As String = NewDataPath.Text + v.Substring(pathOrigine.Length)
                            If Not Directory.Exists(nv) Then MakeLibrary(nv)
                            If IsCopier.Checked Then
                                CopieRepertoire(nv, v, , True)
                                ' The JOURNAL library keeps its source folder even when deletion
                                ' is requested.
                                If IsSupprimer.Checked Then If k <> "JOURNAL" Then DeleteRepertoire(v)
                            Else
                                If IsSupprimer.Checked Then
                                    MsgBox("La suppresion du dossier source ne peut être faite que si vous le copiez, ceci afin d'éviter la perte de données", MsgBoxStyle.Information, "Changement de répertoire par défaut")
                                End If
                            End If

                            modifiedLibs.Add(k, nv)
                        End If
                    Next
                    ' New paths are written back only after the loop ends, so mLibs is not changed
                    ' while it is being enumerated.
                    For Each NDE In modifiedLibs
                        CONFIG.GENERAL.mLibs.Add(NDE.Key, NDE.Value)
                    Next

                    CONFIG.Save()
                    MyLicence.SetDataPath(NewDataPath.Text)
                    ' Setting DialogResult closes the modal dialog and reports success to the
                    ' caller.
                    DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            Else
                MsgBox("Vous devez choisir un dossier différent de celui d'origine", MsgBoxStyle.Information, "Changement de répertoire par défaut")

            End If
        End If

    End Sub
End Class
End Namespace
