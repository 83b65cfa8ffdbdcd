' A modal dialog used when saving a map lets the user copy the current map's data and background
' files (.selrazo, .msx, .msh) under a new base name. The constructor records the current table's
' path without its extension. Button1 puts the chosen destination into Fichier. Button3 runs
' SauveFond and closes the dialog with OK only when it succeeds, while Button4 closes it with
' Cancel. After a copy, the map's table is replaced so that later work uses the copied .selrazo
' rather than the source.
Namespace Formes.Divers
Public Class ParamSauvegarde
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Dim OrigineFile As String
    ''' <summary>
    ''' The map passed to the constructor; SauveFond replaces its TableSELRAZO when a copy is made.
    ''' </summary>
    Dim mCarte As Base.MyCartes
    ''' <summary>
    ''' Fills the two help labels that explain the points option and the file copy option.
    ''' </summary>
    Private Sub ParamSauvegarde_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextPoints.Text = "Ne pas sauvegarder les points rend le fichier moins lourd, en revanche, les zones ayant été déplacées reviendront à leur position initiale, ce qui ne sera pas le cas des zones dupliquées."
        TextFichiers.Text = "Cette option vous permet d'enregistrer les données et le fond de carte (.selrazo,.msh,.msx) de la carte en cours, afin de ne pas perdre les données lors de la création d'une autre carte avec le même fond de carte." & vbCrLf & _
                        "Si vous n'utilisez pas cette option, c'est le fond de carte par défaut qui sera réouvert, avec le risque que les données (.selrazo) associées à la carte aient été modifiées."
    End Sub
    Sub New(ByVal Cs As Base.MyCartes)
        MyBase.New()
        InitializeComponent()
        mCarte = Cs
        If Not mCarte.TableSELRAZO Is Nothing AndAlso IO.File.Exists(mCarte.TableSELRAZO.Fichier) Then
            ' Keeps the full path minus its extension, e.g. "C:\Cartes\Nord.selrazo" gives
            ' "C:\Cartes\Nord", so the three sibling files can be rebuilt from it. It is left
            ' unset when there is no table or its file is missing.
            OrigineFile = mCarte.TableSELRAZO.Fichier.Substring(0, mCarte.TableSELRAZO.Fichier.LastIndexOf("."))
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the dialog may close with OK, and False to keep it open after a refusal or
    ''' an error.
    ''' </summary>
    Private Function SauveFond() As Boolean
        If IsFile.Checked Then
            ' If the source .selrazo is missing, the user is told and the function returns
            ' False, so the dialog stays open.
            If IO.File.Exists(OrigineFile & ".selrazo") Then
                ' In Visual Basic, comparing a string with Nothing treats Nothing as an empty
                ' string, so this is true only when a destination has been entered.
                If Fichier.Text <> Nothing Then
                    Dim Fic As String = Fichier.Text
                    ' Strips the extension so that a single base name rebuilds all three files.
                    ' For example, "D:\Copie\Sud.msh" becomes "D:\Copie\Sud". A dot at index 0 or
                    ' no dot at all leaves the text unchanged.
                    If Fic.LastIndexOf(".") > 0 Then Fic = Fic.Substring(0, Fic.LastIndexOf("."))
                    ' The comparison is case-insensitive, so "c:\cartes\nord" still matches
                    ' "C:\Cartes\Nord". This stops the source files from being copied onto
                    ' themselves.
                    If Fic.ToUpper <> OrigineFile.ToUpper Then
                        ' pas le même fichier
                        Try
                            ' Passing True overwrites any destination files that already exist.
                            IO.File.Copy(OrigineFile & ".selrazo", Fic & ".selrazo", True)
                            IO.File.Copy(OrigineFile & ".msx", Fic & ".msx", True)
                            IO.File.Copy(OrigineFile & ".msh", Fic & ".msh", True)
                        Catch ex As Exception
                            MsgBox("Un des fichiers " & Fic & " (.selrazo,.msh,.msx) est probablement en cours d'utilisation, la copie est impossible, réessayez.", MsgBoxStyle.Information, "Info")
                            Return False
                        End Try
                    Else
                        MsgBox("Le fichier " & Fic & " est identique au fichier source, réessayez.", MsgBoxStyle.Information, "Info")
                        Return False
                    End If
                    ' The old table is closed before being replaced, and the map then refers to
                    ' the copied .selrazo.
                    mCarte.TableSELRAZO.CloseTable()
                    mCarte.TableSELRAZO = New SELRAZO.Data.MyTable
                    mCarte.TableSELRAZO.Fichier = Fic & ".selrazo"
                    Return True
                Else
                    ' The box is ticked but no destination was chosen, so the user can continue
                    ' without a copy, and the table is left as it was.
                    If MsgBox("Vous n'avez pas choisi de fichier pour sauvegarder vos données, voulez-vous continuer ?", MsgBoxStyle.YesNo, "Attention") = MsgBoxResult.Yes Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                MsgBox("Les données de la carte en cours (.selrazo) sont introuvables, la copie est impossible. Décochez l'option ou réessayez.", MsgBoxStyle.Information, "Info")
                Return False
            End If
        Else
            ' Pas de copies , juste un avertissement qu'on ne va pas sauver les données
            If Fichier.Text <> Nothing Then
                ' A destination was chosen but the box is unticked, so the user is asked to
                ' confirm that nothing will be copied.
                If MsgBox("La case à cocher n'étant pas renseignée, les fichiers " & Fichier.Text & " ne seront pas enregistrés, voulez vous continuer ?", MsgBoxStyle.YesNo, "Attention") = MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            Else
                ' The box is unticked and no file was chosen, so there is nothing to warn about.
                Return True
            End If
        End If

    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If SauveFond() Then
            ' Setting DialogResult closes a modal form. When SauveFond returns False, the form
            ' stays open so the user can retry.
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Choix du fichier de destination
        Dim Fd As New SELRAZO.Windows.Forms.Librairies.SaveFile
        Fd.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        ' Only .msh files are listed, but the extension is removed in SauveFond, so the base name
        ' serves for all three files.
        Fd.Filter = "Fond de carte Cynorel (*.msh)|*.msh"
        Fd.IsValideNameCouche = True
        If Fd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Fichier.Text = Fd.FileName
        End If
    End Sub
End Class
End Namespace
