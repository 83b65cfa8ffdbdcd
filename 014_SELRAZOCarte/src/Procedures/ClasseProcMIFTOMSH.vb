' Converts MIF files to MSH files, either for one pair of files or for every .mif file in a
' directory. SetProcOptions picks the mode from which options are set and logs the start time, end
' time and duration. LanceTraitement runs one conversion and logs a failure without rethrowing, so
' a directory run carries on past a file that fails.
Imports System.IO
Imports Selrazo.Parseur
Imports Selrazo.Carte.Formats.Externes
Imports Selrazo.Carte.Formats.Internes
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Data
Imports Selrazo.Config
Imports Selrazo.Utilities

Namespace Procedures
Public Class ClasseProcMIFTOMSH

    Public Event Infolog(ByVal Info As String)

    Public Sub New()

    End Sub

    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim debut As DateTime = Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc MIFTOMSH, " & debut.ToLongDateString & " " & debut.ToLongTimeString)
        onInfoLog("")

        ' Checked in this order: source plus destination directory, then source alone (outputs go
        ' next to the inputs), then one file pair; any other combination only logs a syntax error.
        If P.Item("REPSOURCE").IsInit And P.Item("REPDEST").IsInit Then
            MigrerRepertoire(P.Item("REPSOURCE").Texte, P.Item("REPDEST").Texte)
        ElseIf P.Item("REPSOURCE").IsInit Then
            MigrerRepertoire(P.Item("REPSOURCE").Texte)
        ElseIf P.Item("FICHIERMIF").IsInit And P.Item("FICHIERMSH").IsInit Then
            LanceTraitement(P.Item("FICHIERMIF").Texte, P.Item("FICHIERMSH").Texte)
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc MIFTOMSH")
        End If

        Dim interv As TimeSpan = Date.Now.Subtract(debut)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc MIFTOMSH, le traitement a pris : " & FormatIntervalTemps(interv))
        onInfoLog("")
    End Sub

    Private Sub LanceTraitement(ByVal FicMIF As String, ByVal FicMSH As String)
        FicMIF = RenvoiFichier(FicMIF, ".selrazo", False)
        FicMSH = RenvoiFichier(FicMSH, ".selrazo", False)
        Try
            ' The conversion happens while the object is built; the object is not used afterwards.
            Dim ef2 As New MyMIFtoMSH(FicMIF, FicMSH)
        Catch ex As Exception
            onInfoLog("ERREUR:" & vbTab & ex.Message)
        End Try
    End Sub

    Sub MigrerRepertoire(ByVal Rep1 As String, ByVal Rep2 As String)
        ' A name registered in the configured libraries is replaced by that library's directory
        ' before the existence checks.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep1) Then Rep1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(Rep1)
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep2) Then Rep2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(Rep2)
        If Directory.Exists(Rep1) Then
            If Directory.Exists(Rep2) Then
                Dim ff() As String = Directory.GetFiles(Rep1, "*.mif")
                Dim i As Integer
                For i = 0 To ff.Length - 1
                    Dim fii As New FileInfo(ff(i))
                    ' The output keeps the name up to its last dot and adds .msh, so roads.v2.mif
                    ' in Rep1 becomes roads.v2.msh in Rep2.
                    LanceTraitement(ff(i), IO.Path.Combine(Rep2, fii.Name.Substring(0, fii.Name.LastIndexOf(".")) & ".msh"))
                Next
            Else
                onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep2 & " n'existe pas.")
            End If
        Else
            onInfoLog("ERREUR:" & vbTab & "le répertoire " & Rep1 & " n'existe pas.")
        End If
    End Sub

    Sub MigrerRepertoire(ByVal Rep As String)
        MigrerRepertoire(Rep, Rep)
    End Sub

    ' création des procédures d'appel des evènements
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub
End Class
End Namespace
