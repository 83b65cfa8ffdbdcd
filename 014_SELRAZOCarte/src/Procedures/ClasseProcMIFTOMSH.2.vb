' Runs the MIFTOMSH procedure, converting MIF files to MSH either one file at a time or for every
' *.mif file in a directory. SetProcOptions picks the mode from the options: a source and
' destination directory take precedence over a lone source directory, which in turn beats a single
' file pair. Each conversion is done by constructing MyMIFtoMSH, and a failure is only logged, so
' a directory run goes on with the next file.
Imports SELRAZO.Carte.Formats.Externes
Imports SELRAZO.Config
Imports SELRAZO.Config.Déclarations

Namespace Procedures
    Public Class ClasseProcMIFTOMSH

        Public Event Infolog(ByVal Info As String)

        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim tps As TimeSpan
            Dim MDeb As Date = Now

            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc MIFTOMSH, " & MDeb.ToLongDateString & " " & MDeb.ToLongTimeString)
            onInfoLog("")

            If P.Item("REPSOURCE").IsInit = True And P.Item("REPDEST").IsInit = True Then
                MigrerRepertoire(P.Item("REPSOURCE").Texte, P.Item("REPDEST").Texte)
            ElseIf P.Item("REPSOURCE").IsInit = True Then
                MigrerRepertoire(P.Item("REPSOURCE").Texte)
            ElseIf P.Item("FICHIERMIF").IsInit = True And P.Item("FICHIERMSH").IsInit = True Then
                LanceTraitement(P.Item("FICHIERMIF").Texte, P.Item("FICHIERMSH").Texte)
            Else
                onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc MIFTOMSH")
                onInfoLog("")
            End If

            tps = Now.Subtract(MDeb)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc MIFTOMSH, le traitement a pris : " & Fonctions.FormatIntervalTemps(tps))
            onInfoLog("")

        End Sub

        ''' <summary>
        ''' File names are resolved first. The converter's constructor does the work, and the object
        ''' it creates is not kept.
        ''' </summary>
        Private Sub LanceTraitement(ByVal FicMIF As String, ByVal FicMSH As String)
            Dim mif As MyMIFtoMSH

            FicMIF = Fonctions.RenvoiFichier(FicMIF)
            FicMSH = Fonctions.RenvoiFichier(FicMSH)

            Try
                mif = New MyMIFtoMSH(FicMIF, FicMSH)
            Catch ex As Exception
                onInfoLog("ERREUR:" & vbTab & ex.Message)
            End Try
        End Sub

        Public Sub MigrerRepertoire(ByVal Rep1 As String, ByVal Rep2 As String)
            Dim t() As String
            Dim fi As IO.FileInfo

            ' A directory argument that names a configured library is replaced by that library's
            ' path. Anything else is used as a literal path.
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep1) = True Then Rep1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(Rep1)
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep2) = True Then Rep2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(Rep2)

            If IO.Directory.Exists(Rep1) = True Then
                If IO.Directory.Exists(Rep2) = True Then
                    t = IO.Directory.GetFiles(Rep1, "*.mif")
                    ' Each output keeps the source base name with a .msh extension; for example,
                    ' Rep1\communes.mif becomes Rep2\communes.msh. The *.mif filter ensures each
                    ' name has the dot that LastIndexOf looks for.
                    For i As Integer = 0 To t.Length - 1
                        fi = New IO.FileInfo(t(i))
                        LanceTraitement(t(i), Rep2 & "\" & fi.Name.Substring(0, fi.Name.LastIndexOf(".")) & ".msh")
                    Next i
                Else
                    onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep2 & " n'existe pas.")
                End If
            Else
                onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep1 & " n'existe pas.")
            End If
        End Sub

        ''' <summary>
        ''' The single-directory form writes the MSH files beside their sources.
        ''' </summary>
        Public Sub MigrerRepertoire(ByVal Rep As String)
            MigrerRepertoire(Rep, Rep)
        End Sub

        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub
    End Class
End Namespace
