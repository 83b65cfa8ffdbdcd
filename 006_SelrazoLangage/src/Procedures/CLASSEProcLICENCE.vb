' Runs the LICENCE procedure. Each key option present (UTILISATEUR with CLE, CLEGEOCODAGE,
' CLEPROJET, CLEGPS) passes its text to the matching setter of MyLicence. If any was set, the
' licence info is logged and ReInitialisationDesLicences is called. INFO only logs the current
' licence info, and the Init flag records whether any option was acted on, so a procedure with
' none of them logs a syntax error.
Namespace Procedures

    Public Class ClasseProcLICENCE

        Public Event Infolog(ByVal Info As String)

        Public Sub SetProcOptions(ByVal P As Config.MyProc)
            Dim Start As Date
            Start = Now
            Me.onInfoLog("")
            Me.onInfoLog("")
            Me.onInfoLog("NOTE:" & vbTab & "Début de la Proc LICENCE, " & Start.ToLongDateString() & " " & Start.ToLongTimeString())
            Me.onInfoLog("")
            Dim Init As Boolean = False
            Dim DateExp As String = Nothing

            ' UTILISATEUR and CLE are applied only together. DATEEXP is optional and stays Nothing
            ' when absent.
            If P("UTILISATEUR").IsInit And P("CLE").IsInit Then
                If P("DATEEXP").IsInit Then
                    DateExp = P("DATEEXP").Texte
                End If
                Config.MyLicenceProvider.MyLicence.SetLicence(P("UTILISATEUR").Texte, P("CLE").Texte, "", "", DateExp, "")
                Init = True
            End If

            If P("CLEGEOCODAGE").IsInit Then
                Config.MyLicenceProvider.MyLicence.SetLicenceGEOCODAGE(P("CLEGEOCODAGE").Texte)
                Init = True
            End If

            If P("CLEPROJET").IsInit Then
                Config.MyLicenceProvider.MyLicence.SetLicenceORGANIGRAMME(P("CLEPROJET").Texte)
                Init = True
            End If

            If P("CLEGPS").IsInit Then
                Config.MyLicenceProvider.MyLicence.SetLicenceGPS(P("CLEGPS").Texte)
                Init = True
            End If

            ' The setters run first, then GetInfoLicence is logged, then
            ' ReInitialisationDesLicences is called. The NOTE says the new values take effect at
            ' the next start.
            If Init Then
                Me.onInfoLog("NOTE:" & vbTab & "Les informations de licence ont été enregistrées")
                Me.onInfoLog("NOTE:" & vbTab & "Elles seront effectives au prochain démarrage")
                Me.onInfoLog("NOTE:" & vbTab & Config.MyLicenceProvider.MyLicence.GetInfoLicence)
                Config.MyLicenceProvider.MyLicence.ReInitialisationDesLicences()
            End If

            ' INFO is checked after the save block, so when a key and INFO are both given, the
            ' licence info is logged twice.
            If P("INFO").IsInit Then
                Me.onInfoLog("NOTE:" & vbTab & Config.MyLicenceProvider.MyLicence.GetInfoLicence)
                Init = True
            End If

            If Not Init Then
                Me.onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc LICENCE")
            End If
            Dim Span As TimeSpan
            Span = DateTime.Now.Subtract(Start)
            Me.onInfoLog("")
            Me.onInfoLog("NOTE:" & vbTab & "Fin de la Proc LICENCE, le traitement a pris : " & m_FonctionsDivers.FormatIntervalTemps(Span))
            Me.onInfoLog("")
        End Sub

        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub

    End Class

End Namespace
