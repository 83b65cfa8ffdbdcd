' Merges MSH files into one output file named by the FICHIER argument of the SORTIE option. Two
' named files go through a MyFusionMSH instance; every .msh file of a library directory goes
' through the shared MyFichier.FusionMSH routine. SetProcOptions validates the options and chooses
' the mode. Both modes relay the merger's Compile notifications through onCompile to this class's
' own Compile event, and log lines through Infolog. The shared routine's event is subscribed only
' for the length of one merge.
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur
Imports Selrazo.Config

Namespace Procedures

    Public Class ClasseProcFUSIONMSH

        Event Infolog(ByVal Info As String)
        Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

        Public Sub SetProcOptions(ByVal P As Config.MyProc)
            Dim DateCMD As Date = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & ControlChars.Tab & "Début de la Proc FUSIONMSH, " & DateCMD.ToLongDateString & " " & DateCMD.ToLongTimeString)
            onInfoLog("")
            ' Set only when SORTIE is given and carries FICHIER; without it neither merge mode
            ' runs.
            Dim ItemsSortieInit As Boolean = False
            If P("SORTIE").IsInit Then
                If P("SORTIE").Args("FICHIER").IsInit Then
                    ItemsSortieInit = True
                End If
            End If

            If P("FICHIER1MSH").IsInit And P("FICHIER2MSH").IsInit And ItemsSortieInit Then
                LanceTraitement(P("FICHIER1MSH").Texte, P("FICHIER2MSH").Texte, P("SORTIE"))
            ElseIf P("FICHIERS").IsInit And ItemsSortieInit Then
                LanceFusion(P("FICHIERS"), P("SORTIE"))
            Else
                ' A missing output file gets its own message ahead of the generic syntax error, so
                ' both lines are logged in that case.
                If Not ItemsSortieInit Then
                    onInfoLog("ERREUR:" & ControlChars.Tab & "Vous devez spécifier un fichier en sortie de traitement")
                End If
                onInfoLog("ERREUR:" & ControlChars.Tab & "Vérifiez la synthaxe de la Proc FUSIONMSH")
            End If

            Dim TempsExec As TimeSpan = Now.Subtract(DateCMD)
            onInfoLog("")
            onInfoLog("NOTE:" & ControlChars.Tab & "Fin de la Proc FUSIONMSH, le traitement a pris : " & Fonctions.FormatIntervalTemps(TempsExec))
            onInfoLog("")
        End Sub

        Private Sub LanceFusion(ByVal Op As Config.MyOption, ByVal Sortie As Config.MyOption)
            ' FICHIERS needs a LIBRAIRIE argument naming the directory. PATTERN is an optional
            ' filter passed to GetFiles; without it every file in the directory is listed.
            If Op.Args("LIBRAIRIE").IsInit And Sortie.Args("FICHIER").IsInit Then
                Dim Libr As String = Config.Fonctions.RenvoiPath(Op.Args("LIBRAIRIE").GetString(""))
                Dim dirInf As New IO.DirectoryInfo(Libr)
                Dim ListeFic As IO.FileInfo()

                If Op.Args("PATTERN").IsInit Then
                    ListeFic = dirInf.GetFiles(Op.Args("PATTERN").GetString(""))
                Else
                    ListeFic = dirInf.GetFiles()
                End If

                ' The count is checked twice, here on the raw listing and again after keeping only
                ' .msh names, since a merge needs at least two inputs.
                If ListeFic.Length < 2 Then
                    onInfoLog("ERREUR:" & ControlChars.Tab & "Le pattern retourne moins de deux fichiers")
                    Exit Sub
                End If

                Dim ListeFichiers As New ArrayList

                For Each Fi As IO.FileInfo In ListeFic
                    ' The extension test ignores case, e.g. a pattern returning a.msh, b.MSH and
                    ' notes.txt keeps the first two and passes the second count check.
                    If Fi.Name.ToUpper.EndsWith(".MSH") Then
                        ListeFichiers.Add(Fi.FullName)
                    End If
                Next

                If ListeFichiers.Count < 2 Then
                    onInfoLog("ERREUR:" & ControlChars.Tab & "Le pattern retourne moins de deux fichiers")
                    Exit Sub
                End If

                Dim FileOut As String = Sortie.Args("FICHIER").GetString("")

                Try
                    ' Compile is a shared event, so the handler is removed on both the success and
                    ' the failure path. Otherwise each run would add another subscription, and
                    ' later merges would raise Compile several times.
                    AddHandler Selrazo.Carte.Base.MyFichier.Compile, AddressOf onCompile
                    Selrazo.Carte.Base.MyFichier.FusionMSH(Config.Fonctions.RenvoiFichier(FileOut, ".msh", False), ListeFichiers)
                    RemoveHandler Selrazo.Carte.Base.MyFichier.Compile, AddressOf onCompile
                Catch Excep As Exception
                    RemoveHandler Selrazo.Carte.Base.MyFichier.Compile, AddressOf onCompile
                    'Interrompt le traitement
                    onInfoLog("ERREUR:" & ControlChars.Tab & Excep.Message)
                    Exit Sub
                End Try

            Else
                onInfoLog("ERREUR:" & ControlChars.Tab & "Vérifiez la synthaxe de l'option FICHIERS")
            End If
        End Sub

        Private Sub LanceTraitement(ByVal Fic1MSH As String, ByVal Fic2MSH As String, ByVal Sortie As Config.MyOption)
            ' A fresh merger is built for each call, with its log and compile events relayed to
            ' this class's listeners.
            Dim FusionMshhh As New Selrazo.Carte.Formats.MSH.MyFusionMSH

            AddHandler FusionMshhh.Infolog, AddressOf onInfoLog
            AddHandler FusionMshhh.Compile, AddressOf onCompile

            Fic1MSH = Config.Fonctions.RenvoiFichier(Fic1MSH, ".selrazo", False)
            Fic2MSH = Config.Fonctions.RenvoiFichier(Fic2MSH, ".selrazo", False)

            ' The two inputs are resolved with the .selrazo extension argument and the output with
            ' .msh, as in the directory mode.
            Dim FicOut As String = Config.Fonctions.RenvoiFichier(Sortie.Args("FICHIER").GetString(""), ".msh", False)

            Try
                FusionMshhh.Lance(Fic1MSH, Fic2MSH, FicOut)
            Catch ex As Exception
                ' The message is logged as it stands, without the ERREUR prefix used by the other
                ' branches.
                onInfoLog(ex.Message)
            End Try

        End Sub

        'Log
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub

        ''' <summary>
        ''' Public so it can be attached as a handler to the mergers' Compile events; it re-raises
        ''' its arguments unchanged.
        ''' </summary>
        Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            RaiseEvent Compile(Code, Silent, Forced)
        End Sub

    End Class

End Namespace
