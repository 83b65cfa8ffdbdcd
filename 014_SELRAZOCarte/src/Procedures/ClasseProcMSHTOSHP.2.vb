' Runs a conversion procedure between a shapefile and an MSH file. When both FICHIERSHP and
' FICHIERMSH are set, the two resolved names are passed to the MyMSHtoSHP constructor, which does
' the work. A failure is logged rather than thrown, and the procedure always ends with its
' elapsed-time note.
Imports SELRAZO.Carte.Formats.Externes
Imports SELRAZO.Config

Namespace Procedures
    Public Class ClasseProcMSHTOSHP

        Public Event Infolog(ByVal Info As String)

        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim tps As TimeSpan
            Dim MDeb As Date = Now

            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc SHPTOMSH, " & MDeb.ToLongDateString & " " & MDeb.ToLongTimeString)
            onInfoLog("")

            If P.Item("FICHIERSHP").IsInit = True And P.Item("FICHIERMSH").IsInit = True Then
                LanceTraitement(P.Item("FICHIERSHP").Texte, P.Item("FICHIERMSH").Texte)
            Else
                onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc SHPTOMSH")
            End If

            tps = Now.Subtract(MDeb)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc SHPTOMSH, le traitement a pris : " & Fonctions.FormatIntervalTemps(tps))
            onInfoLog("")

        End Sub

        ''' <summary>
        ''' The converter receives the SHP name first and the MSH name second, and the object it
        ''' creates is not kept.
        ''' </summary>
        Private Sub LanceTraitement(ByVal FicSHP As String, ByVal FicMSH As String)
            Dim mif As MyMSHtoSHP

            FicSHP = Fonctions.RenvoiFichier(FicSHP)
            FicMSH = Fonctions.RenvoiFichier(FicMSH)

            Try
                mif = New MyMSHtoSHP(FicSHP, FicMSH)
            Catch ex As Exception
                onInfoLog(ex.Message)
            End Try
        End Sub

        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub
    End Class
End Namespace
