' Converts E00 files into MSH files, either one named pair or every .e00 file of a directory,
' driven by the options of a parsed proc. SetProcOptions picks the mode. MigrerRepertoire resolves
' directory aliases and derives each output name. LanceTraitement resolves the file names and
' builds the converter. Progress and errors leave only through the Infolog event, so a listener
' must be attached before SetProcOptions is called to see them.
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur
Imports Selrazo.Config

Namespace Procedures

    Public Class ClasseProcE00TOMSH

        Event Infolog(ByVal Info As String)

        Public Sub SetProcOptions(ByVal P As Config.MyProc)

            Dim DateCMD As Date = Now

            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & ControlChars.Tab & "Début de la Proc E00TOMSH, " & DateCMD.ToLongDateString & " " & DateCMD.ToLongTimeString)
            onInfoLog("")

            ' Options are tested in order. REPSOURCE with REPDEST converts into another directory,
            ' REPSOURCE alone writes the MSH files beside their sources, and only after both fail
            ' is the single-file pair FICHIERE00/FICHIERMSH used.
            If P("REPSOURCE").IsInit And P("REPDEST").IsInit Then
                MigrerRepertoire(P("REPSOURCE").Texte, P("REPDEST").Texte)
            ElseIf P("REPSOURCE").IsInit Then
                MigrerRepertoire(P("REPSOURCE").Texte)
            ElseIf P("FICHIERE00").IsInit And P("FICHIERMSH").IsInit Then
                LanceTraitement(P("FICHIERE00").Texte, P("FICHIERMSH").Texte)
            Else
                onInfoLog("ERREUR:" & ControlChars.Tab & "Vérifiez la synthaxe de la Proc E00TOMSH")
            End If

            Dim TempsExec As TimeSpan = Now.Subtract(DateCMD)

            onInfoLog("")
            onInfoLog("NOTE:" & ControlChars.Tab & "Fin de la Proc E00TOMSH, le traitement a pris : " & Fonctions.FormatIntervalTemps(TempsExec))
            onInfoLog("")

        End Sub

        Private Sub LanceTraitement(ByVal FicE00 As String, ByVal FicMSH As String)
            FicE00 = Config.Fonctions.RenvoiFichier(FicE00, ".selrazo", False)
            FicMSH = Config.Fonctions.RenvoiFichier(FicMSH, ".selrazo", False)

            Try
                ' Only the converter's constructor is called and the instance is not kept. Any
                ' exception it throws is logged instead of propagated, so during a directory run
                ' the loop goes on with the next file.
                Dim E00TOMSH As New Formats.Externes.MyE00TOMSH(FicE00, FicMSH)
            Catch ex As Exception
                onInfoLog("ERREUR:" & ControlChars.Tab & ex.Message)
            End Try

        End Sub

        Public Sub MigrerRepertoire(ByVal Rep1 As String, ByVal Rep2 As String)
            ' A name registered in the configured library list is replaced by the path it maps to;
            ' any other value is used as a literal directory.
            If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep1) Then
                Rep1 = Config.Déclarations.CONFIG.GENERAL.mLibs(Rep1)
            End If

            If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep2) Then
                Rep2 = Config.Déclarations.CONFIG.GENERAL.mLibs(Rep2)
            End If

            If IO.Directory.Exists(Rep1) Then
                If IO.Directory.Exists(Rep2) Then
                    Dim files() As String = System.IO.Directory.GetFiles(Rep1, "*.e00")
                    Dim nf As IO.FileInfo, I As Integer
                    For I = 0 To files.Length - 1
                        nf = New IO.FileInfo(files(I))
                        ' The output keeps everything before the last dot of the source name, e.g.
                        ' zones.v2.e00 in Rep1 becomes zones.v2.msh in Rep2.
                        LanceTraitement(files(I), IO.Path.Combine(Rep2, nf.Name.Substring(0, nf.Name.LastIndexOf(".")) & ".msh"))
                    Next
                Else
                    onInfoLog("ERREUR:" & ControlChars.Tab & "le répertoire " & Rep2 & " n'existe pas.")
                End If
            Else
                onInfoLog("ERREUR:" & ControlChars.Tab & "le répertoire " & Rep1 & " n'existe pas.")
            End If
        End Sub

        Public Sub MigrerRepertoire(ByVal Rep As String)
            MigrerRepertoire(Rep, Rep)
        End Sub

        'Log
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub

    End Class

End Namespace
