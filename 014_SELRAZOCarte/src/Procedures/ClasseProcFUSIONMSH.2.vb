' Merges two MSH files into a third. SetProcOptions checks that all three file options are set and
' times the run. LanceTraitement resolves the paths and relays the merger's Infolog and Compile
' events out through this class's own events. It logs any exception message instead of letting it
' propagate.
Namespace Procedures
Public Class ClasseProcFUSIONMSH

    Public Event Infolog(ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

    Public Sub SetProcOptions(ByVal P As Config.MyProc)
        Dim T1 As Date = Now
        Dim Ts As TimeSpan
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc FUSIONMSH, " & T1.ToLongDateString & " " & T1.ToLongTimeString)
        onInfoLog("")

        If P("FICHIER1MSH").IsInit And P("FICHIER2MSH").IsInit And P("DESTINATIONMSH").IsInit Then
            LanceTraitement(P("FICHIER1MSH").Texte, P("FICHIER2MSH").Texte, P("DESTINATIONMSH").Texte)
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc FUSIONMSH")
        End If

        Ts = Date.Now.Subtract(T1)
        onInfoLog("")
        onInfoLog( _
         "NOTE:" & vbTab & "Fin de la Proc FUSIONMSH, le traitement a pris : " _
         & Fonctions.FormatIntervalTemps(Ts) _
         )
        onInfoLog("")

    End Sub

    Private Sub LanceTraitement(ByVal Fic1MSH As String, ByVal Fic2MSH As String, ByVal DestMSH As String)
        Dim MyFusMSH As New Carte.Formats.MSH.MyFusionMSH

        ' Handlers are attached to the fresh merger created on each call, so its messages reach
        ' whoever listens to this class while Lance runs.
        AddHandler MyFusMSH.Infolog, AddressOf onInfoLog
        AddHandler MyFusMSH.Compile, AddressOf onCompile

        Fic1MSH = Config.Fonctions.RenvoiFichier(Fic1MSH)
        Fic2MSH = Config.Fonctions.RenvoiFichier(Fic2MSH)
        DestMSH = Config.Fonctions.RenvoiFichier(DestMSH)

        Try
            MyFusMSH.Lance(Fic1MSH, Fic2MSH, DestMSH)
        Catch E As Exception
            ' Logged as the bare exception message, without the "ERREUR:" tag used for the other
            ' errors.
            onInfoLog(E.Message)
        End Try

    End Sub
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub
    Protected Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub
End Class
End Namespace
