' Converts one pair of files, named by FICHIERSHP and FICHIERMSH, through MyMSHtoSHP. Start time,
' end time and duration are logged through Infolog.
Imports Selrazo.Parseur
Imports Selrazo.Carte.Formats.Externes
Imports Selrazo.Carte.Formats.Internes
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Data
Imports Selrazo.Config
Imports Selrazo.Utilities

Namespace Procedures
Public Class ClasseProcMSHTOSHP

    Public Event Infolog(ByVal Info As String)

    Public Sub New()

    End Sub

    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim debut As DateTime = Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc SHPTOMSH, " & debut.ToLongDateString & " " & debut.ToLongTimeString)
        onInfoLog("")

        ' Both options are required; if either is missing, only a syntax error is logged.
        If P.Item("FICHIERSHP").IsInit And P.Item("FICHIERMSH").IsInit Then
            LanceTraitement(P.Item("FICHIERSHP").Texte, P.Item("FICHIERMSH").Texte)
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc SHPTOMSH")
        End If

        Dim interv As TimeSpan = Date.Now.Subtract(debut)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc SHPTOMSH, le traitement a pris : " & FormatIntervalTemps(interv))
        onInfoLog("")
    End Sub

    Private Sub LanceTraitement(ByVal FicSHP As String, ByVal FicMSH As String)
        FicSHP = RenvoiFichier(FicSHP, ".selrazo", False)
        FicMSH = RenvoiFichier(FicMSH, ".selrazo", False)
        Try
            ' The conversion runs while the object is built; a failure is logged with its bare
            ' message, without the ERREUR prefix, and is not rethrown.
            Dim ef2 As New MyMSHtoSHP(FicSHP, FicMSH)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
    End Sub

    ' création des procédures d'appel des evènements
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub
End Class
End Namespace
