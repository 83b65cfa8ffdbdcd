' Runs the AITOMSH procedure: it reads the input file and destination parameters from a MyProc,
' resolves them against the configuration and hands them to MyAIReader. Progress and errors are
' reported only through the Infolog event. MigrerRepertoire applies the same conversion to every
' .e00 file of a folder. Nothing is returned to the caller, so a listener on Infolog is the only
' way to learn that a step failed.
Imports Selrazo.Carte.Formats.Externes
Imports Selrazo.Config
Imports System
Imports System.IO

Namespace Procedures

    Public Class ClasseProcAITOMSH

        '------------------------- DECLARATION DES PROCEDURES POUR LES LOGS -------------------------

        Public Event Infolog(ByVal Info As String) 'message à afficher dans l'infolog

        Public Sub New()
        End Sub

        '------------------------- DECLARATION DES PROPRIETES -------------------------

        Public Sub SetProcOptions(ByVal P As MyProc)

            Dim DTIn As Date = Now
            Me.onInfoLog("")
            Me.onInfoLog("")
            Me.onInfoLog("NOTE:" & vbTab & "Début de la Proc AITOMSH, " & DTIn.ToLongDateString & " " & DTIn.ToLongTimeString)
            Me.onInfoLog("")

            ' Both parameters must be initialised; otherwise nothing is converted and only an
            ' error line is logged between the start and end notes.
            If P("FICHIERAI").IsInit And _
               P("REPDEST").IsInit Then
                Me.LanceTraitement(P("FICHIERAI").Texte, P("REPDEST").Texte)
            Else
                Me.onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc E00TOMSH")
            End If

            ' The elapsed time covers the whole run, including a failed conversion, since
            ' LanceTraitement catches its own errors.
            Dim DTOut As TimeSpan = Date.Now.Subtract(DTIn)
            Me.onInfoLog("")
            Me.onInfoLog("NOTE:" & vbTab & "Fin de la Proc AITOMSH, le traitement a pris : " & FormatIntervalTemps(DTOut))
            Me.onInfoLog("")
        End Sub

        Private Sub LanceTraitement(ByVal FicAI As String, ByVal RepMSH As String)

            ' The input name is passed through RenvoiFichier with the .selrazo extension before
            ' use.
            FicAI = Config.Fonctions.RenvoiFichier(FicAI, ".selrazo", False)

            ' A destination that is a name in the configured library list is replaced by the path
            ' it maps to. Any other value is used as given.
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(RepMSH) Then RepMSH = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(RepMSH)

            Try
                ' Building the reader performs the conversion. An exception is logged and not
                ' rethrown, so a batch in MigrerRepertoire goes on with the next file.
                Dim Extractor As New MyAIReader(FicAI, RepMSH)
            Catch ex As Exception
                Me.onInfoLog("ERREUR:" & vbTab & ex.Message)
            End Try
        End Sub

        Public Sub MigrerRepertoire(ByVal Rep1 As String, ByVal Rep2 As String)
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep1) Then Rep1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(Rep1)
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep2) Then Rep2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(Rep2)

            If Directory.Exists(Rep1) Then
                If Directory.Exists(Rep2) Then
                    Dim files() As String = Directory.GetFiles(Rep1, "*.e00")
                    Dim i As Integer
                    For i = 0 To files.Length - 1
                        Dim f As New FileInfo(files(i))
                        ' The destination is the source name with its last extension replaced:
                        ' roads.e00 in Rep1 becomes Rep2\roads.msh.
                        Me.LanceTraitement(files(i), IO.Path.Combine(Rep2, f.Name.Substring(0, f.Name.LastIndexOf(".")) & ".msh"))
                    Next
                Else
                    Me.onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep2 & " n'existe pas.")
                End If
            Else
                Me.onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep1 & " n'existe pas.")
            End If
        End Sub

        Public Sub MigrerRepertoire(ByVal Rep As String)
            ' Writes the .msh files next to their .e00 sources.
            Me.MigrerRepertoire(Rep, Rep)
        End Sub

        '------------------------- DECLENCHEMENT DES EVENTS -------------------------

        Protected Sub onInfoLog(ByVal Info As String)
            ' With no handler attached, the message is dropped.
            RaiseEvent Infolog(Info)
        End Sub

    End Class

End Namespace
