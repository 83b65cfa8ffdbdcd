' Converts E00 files into MSH files, either one file pair or every E00 file in a directory, and
' reports progress through the Infolog event. SetProcOptions reads the procedure options and
' chooses between a directory run and a single-file run. MigrerRepertoire resolves the directory
' names and passes each E00 file to LanceTraitement. LanceTraitement runs the conversion and turns
' any failure into a logged error.
Imports System.IO
Imports SELRAZO.Utilities

Imports SELRAZO.Carte.Base
Imports SELRAZO.Config
Imports SELRAZO.Carte.Formats

Namespace Procedures
Public Class ClasseProcE00TOMSH

    Public Event Infolog(ByVal Info As String)

    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim T1 As Date = Now
        Dim Ts As TimeSpan
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc E00TOMSH, " & T1.ToLongDateString & " " & T1.ToLongTimeString)
        onInfoLog("")

        ' Branches are tried in order: a source and a destination directory, then a source
        ' directory alone (output goes beside the inputs), then an explicit E00/MSH file pair;
        ' anything else only logs a syntax error.
        If P("REPSOURCE").IsInit And P("REPDEST").IsInit Then
            Me.MigrerRepertoire(P("REPSOURCE").Texte, P("REPDEST").Texte)
        ElseIf P("REPSOURCE").IsInit Then
            Me.MigrerRepertoire(P("REPSOURCE").Texte)
        ElseIf P("FICHIERE00").IsInit And P("FICHIERMSH").IsInit Then
            LanceTraitement(P("FICHIERE00").Texte, P("FICHIERMSH").Texte)
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc E00TOMSH")
        End If

        Ts = Date.Now.Subtract(T1)
        onInfoLog("")
        onInfoLog( _
         "NOTE:" & vbTab & "Fin de la Proc E00TOMSH, le traitement a pris : " _
         & Fonctions.FormatIntervalTemps(Ts) _
         )
        onInfoLog("")

    End Sub

    Private Sub LanceTraitement(ByVal FicE00 As String, ByVal FicMSH As String)
        FicE00 = RenvoiFichier(FicE00)
        FicMSH = RenvoiFichier(FicMSH)

        ' Building the converter performs the whole conversion; any exception is logged and
        ' swallowed, so in a directory run one bad file does not stop the others.
        Try
            Dim MyE00 As Formats.Externes.MyE00TOMSH = _
             New Formats.Externes.MyE00TOMSH(FicE00, FicMSH)

        Catch E As Exception
            onInfoLog("ERREUR:" & vbTab & E.Message)

        End Try

    End Sub

    Public Sub MigrerRepertoire(ByVal Rep1 As String, ByVal Rep2 As String)

        ' A name registered in the library list is replaced by its path; any other value is used
        ' as a literal directory path.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep1) Then
            Rep1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(Rep1)
        End If

        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep2) Then
            Rep2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(Rep2)
        End If

        If Directory.Exists(Rep1) Then
            If Directory.Exists(Rep2) Then
                Dim FichierE00() As String = Directory.GetFiles(Rep1, "*.e00")
                Dim i As Integer

                Dim FI As FileInfo

                For i = 0 To FichierE00.Length - 1
                    FI = New FileInfo(FichierE00(i))
                    ' The output keeps the input's base name, cut at its last dot, and goes into
                    ' the destination directory: "dept.e00" becomes "dept.msh".
                    Me.LanceTraitement( _
                     FichierE00(i), Rep2 _
                     & "\" & FI.Name.Substring(0, FI.Name.LastIndexOf(".")) _
                     & ".msh" _
                     )
                Next
            Else
                onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep2 & " n'existe pas.")
            End If
        Else
            onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep1 & " n'existe pas.")
        End If
    End Sub
    Public Sub MigrerRepertoire(ByVal Rep As String)

        Me.MigrerRepertoire(Rep, Rep)

    End Sub
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub
End Class
End Namespace
