' Implements a dialog that moves the application's data root to another folder. On load, both path
' boxes show the current root, and the browse button opens a folder picker. On confirmation, the
' new folder must exist and must differ from the licence's data path. It then either adopts a
' configuration already in that folder, or copies the old root and relocates every library stored
' under it. Finally it saves the configuration and records the new path in the licence.
Imports Selrazo.Config

Namespace Librairies
Partial Public Class ChangeDataPath
    Inherits MyToolBoxStyle

    Public Sub New()
        InitializeComponent()
        ImageList1.Images.Add(Symboles.MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(Symboles.MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
    End Sub

    Private Sub Library_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DataPath.Text = AppRacine
        NewDataPath.Text = AppRacine
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Falls back to the current root when the typed path does not exist, so the picker always
        ' opens on a real folder.
        If IO.Directory.Exists(NewDataPath.Text) Then FD.SelectedPath = NewDataPath.Text Else FD.SelectedPath = AppRacine
        If FD.ShowDialog() = DialogResult.OK Then NewDataPath.Text = FD.SelectedPath
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim libs As Hashtable
        Dim racine As String
        ' If the typed folder does not exist, the click does nothing and shows no message.
        If IO.Directory.Exists(NewDataPath.Text) Then

            ' The comparison ignores case, so a path that differs from the licence path only in
            ' letter case counts as unchanged.
            If NewDataPath.Text.ToUpper <> MyLicenceProvider.MyLicence.GetDataPath.ToUpper Then

                If LANGMESSAGES.GetOkCancel("Controls.14") = System.Windows.Forms.DialogResult.OK Then

                    If Me.IsConfig.Checked = True Then
                        ' An existing config is reused only if Cynorel.Config.xml is present;
                        ' both root settings are set before Load and Save.
                        If IO.File.Exists(IO.Path.Combine(NewDataPath.Text, "Cynorel.Config.xml")) Then
                            Selrazo.Config.CONFIG.GENERAL.mAppRacine = NewDataPath.Text
                            Selrazo.Config.AppRacine = NewDataPath.Text
                            Configuration.MyCONFIG.Load()
                            Configuration.MyCONFIG.Save()
                            MyLicenceProvider.MyLicence.SetDataPath(NewDataPath.Text)
                            Return
                        End If
                    End If

                    ' The old root is captured in upper case before AppRacine is overwritten,
                    ' because the prefix test and the Substring offset below both need it.
                    racine = Selrazo.Config.AppRacine.ToUpper
                    Selrazo.Config.AppRacine = Me.NewDataPath.Text
                    Selrazo.Config.CONFIG.GENERAL.mAppRacine = NewDataPath.Text
                    CopieRepertoire(NewDataPath.Text, racine, "", False)

                    libs = New Hashtable

                    Dim DicoSource As String
                    Dim DicoDest As String
                    For Each de As KeyValuePair(Of String, String) In Selrazo.Config.CONFIG.GENERAL.Libs
                        DicoSource = de.Key
                        DicoDest = de.Value
                        ' Only libraries under the old root move. For example, with old root
                        ' "C:\DATA" and library "C:\Data\Libs\A", the new path is the new root
                        ' followed by "\Libs\A". Libraries outside the old root keep their path.
                        If DicoDest.ToUpper.StartsWith(racine) Then
                            Dim str As String = NewDataPath.Text & DicoDest.Substring(racine.Length)
                            If IO.Directory.Exists(str) = False Then MakeLibrary(str)
                            If Me.IsCopier.Checked = True Then
                                CopieRepertoire(str, DicoDest, "", True)
                                If Me.IsSupprimer.Checked = True Then
                                    ' The JOURNAL library is copied but its old folder is never
                                    ' deleted.
                                    If DicoSource <> "JOURNAL" Then
                                        DeleteRepertoire(DicoDest, "")
                                    End If
                                End If
                            Else
                                ' Asking to delete without copying only shows a warning, and the
                                ' library is still re-pointed to its new folder.
                                If Me.IsSupprimer.Checked = True Then
                                    LANGMESSAGES.GetAvertissement("Controls.15")
                                End If

                            End If
                            libs.Add(DicoSource, str)
                        End If
                    Next

                    ' New library paths are written into the configuration only after every
                    ' library has been processed.
                    For Each de As DictionaryEntry In libs
                        Selrazo.Config.CONFIG.GENERAL.mLibs.Add(CStr(de.Key), CStr(de.Value))
                    Next
                    Configuration.MyCONFIG.Save()
                    MyLicenceProvider.MyLicence.SetDataPath(NewDataPath.Text)
                    Me.DialogResult = DialogResult.OK
                End If
            Else
                LANGMESSAGES.GetAvertissement("Controls.16")
            End If

        End If

    End Sub
End Class
End Namespace
