' A dialog that moves the application's data root to a folder the user chooses. On confirmation it
' either adopts a Cynorel.Config.xml already in that folder, or copies the old root's files and
' moves every library whose folder lies under the old root. In the copy path it also re-registers
' those libraries' databases at their new folders. Both paths change the shared AppRacine and
' CONFIG.GENERAL.mAppRacine, then save the configuration and the licence's data path.
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Symboles
Imports Selrazo.Config.Fonctions
Imports Selrazo.Data.Declarations
Imports Selrazo.Data.Database
Imports Selrazo.Windows.Forms

Public Class ChangeDataPath
    Inherits MyToolBoxStyle
    Public Sub New()
        Me.InitializeComponent()
        ' The Librairies bitmap becomes index 0 and the Databases bitmap index 1, by the order of
        ' these Add calls.
        ImageList1.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
        ImageList1.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
    End Sub
    Private Sub Library_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both boxes start at the current root. If OK is pressed with this unchanged, Button1
        ' shows the Controls.16 warning when the licence holds the same path.
        Me.DataPath.Text = AppRacine
        Me.NewDataPath.Text = AppRacine
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The folder browser opens at the typed folder if it exists, otherwise at the current
        ' root.
        If IO.Directory.Exists(Me.NewDataPath.Text) Then
            Me.FD.SelectedPath = Me.NewDataPath.Text
        Else
            Me.FD.SelectedPath = AppRacine
        End If
        If Me.FD.ShowDialog = DialogResult.OK Then
            Me.NewDataPath.Text = Me.FD.SelectedPath
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A folder that does not exist does nothing, and the dialog stays open.
        If IO.Directory.Exists(Me.NewDataPath.Text) Then
            ' Compared with the licence's stored path, ignoring case.
            If Me.NewDataPath.Text.ToUpper <> Selrazo.Config.MyLicenceProvider.MyLicence.GetDataPath.ToUpper Then
                If LANGMESSAGES.GetOkCancel("Controls.14") = System.Windows.Forms.DialogResult.OK Then
                    If Me.IsConfig.Checked Then
                        ' Without Cynorel.Config.xml in the new folder, this falls through to the
                        ' copy path. Exit Sub leaves DialogResult unset, so the dialog stays open.
                        If IO.File.Exists(IO.Path.Combine(Me.NewDataPath.Text, "Cynorel.Config.xml")) Then
                            ' In this branch the root is switched before Load and Save run, and no
                            ' files are copied.
                            CONFIG.GENERAL.mAppRacine = Me.NewDataPath.Text
                            AppRacine = Me.NewDataPath.Text
                            Selrazo.Config.Configuration.MyCONFIG.Load()
                            Selrazo.Config.Configuration.MyCONFIG.Save()
                            Selrazo.Config.MyLicenceProvider.MyLicence.SetDataPath(Me.NewDataPath.Text)
                            Exit Sub
                        End If
                    End If
                    ' Upper-cased so that the prefix test below ignores case, as Windows paths do; the
                    ' files are copied from the old folder as it is named.
                    Dim Ancien As String = AppRacine
                    Dim L As String = Ancien.ToUpper
                    AppRacine = Me.NewDataPath.Text
                    CONFIG.GENERAL.mAppRacine = Me.NewDataPath.Text
                    ' The old root's own files are copied first, before any library is handled.
                    Selrazo.Config.Fonctions.CopieRepertoire(Me.NewDataPath.Text, Ancien, "", False)
                    Dim LibsTmp As New Hashtable
                    For Each K As KeyValuePair(Of String, String) In CONFIG.GENERAL.Libs
                        Dim [LIB] As String = K.Key
                        Dim REP As String = K.Value
                        ' Only libraries under the old root move. For example, with old root
                        ' C:\Data, a library at c:\data\Lib1 gives L = "C:\DATA", which matches;
                        ' with new root D:\New, NewREP becomes D:\New\Lib1.
                        If REP.ToUpper.StartsWith(L) Then
                            Dim NewREP As String = Me.NewDataPath.Text & REP.Substring(L.Length)
                            If Not IO.Directory.Exists(NewREP) Then
                                MakeLibrary(NewREP)
                            End If
                            If Me.IsCopier.Checked Then
                                CopieRepertoire(NewREP, REP, "", True)
                                If Me.IsSupprimer.Checked Then
                                    ' The JOURNAL library's old folder is copied but never
                                    ' deleted.
                                    If [LIB] <> "JOURNAL" Then
                                        DeleteRepertoire(REP, "")
                                    End If
                                End If
                            Else
                                If Me.IsSupprimer.Checked Then
                                    ' Deleting without copying only shows a warning, and the old
                                    ' folder is kept.
                                    LANGMESSAGES.GetAvertissement("Controls.15")
                                End If
                            End If
                            ' The database registered under the old folder is dropped here and
                            ' added again below, using the new folder.
                            If DataBases.DatabaseExiste([LIB]) Then
                                Dim DB As MyDatabase = DataBases([LIB])
                                DataBases.DeleteDB(DB.DatabaseName, True, True)
                            End If
                            ' New paths are gathered and written to mLibs only after this loop
                            ' ends.
                            LibsTmp.Add([LIB], NewREP)
                        End If
                    Next
                    For Each K As DictionaryEntry In LibsTmp
                        CONFIG.GENERAL.mLibs.Add(CStr(K.Key), CStr(K.Value))
                        ' Only folders that IsDatabase recognises are registered again.
                        If MyDatabase.IsDatabase(CStr(K.Value)) Then
                            DataBases.AddDB(CStr(K.Key), CStr(K.Value), False, "")
                        End If
                    Next
                    Selrazo.Config.Configuration.MyCONFIG.Save()
                    Selrazo.Config.MyLicenceProvider.MyLicence.SetDataPath(Me.NewDataPath.Text)
                    ' The dialog closes with OK only at the end of the copy path.
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                End If
            Else
                LANGMESSAGES.GetAvertissement("Controls.16")
            End If
        End If
    End Sub
End Class
