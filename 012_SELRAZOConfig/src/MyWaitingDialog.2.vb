' Shows a Waiting form modally on its own thread, centred on bForm, and passes the form's
' Interruption event on to the owner. MakeItHappen reads the message and a flag from the thread's
' Name in the form "text;True", so whoever starts the thread must set that name. CloseWaitScreen
' aborts the thread only for the matching ParentTraitement.
Imports System.Threading

Public Class MyWaitingDialog
    Private Thread1 As Thread
    Enum ParentTraitement
        Aucun = 0
        Carte = 1
        PGM = 2
        Traitement = 3
    End Enum
    Public mParentTraitement As ParentTraitement = ParentTraitement.Aucun
    Public Event Interruption()

    Private rct As Rectangle
    Private bForm As Rectangle
    Private Sub MakeItHappen(ByVal strMsg As String)
        Dim frm As Waiting = New Waiting
        Try
            Dim s As String() = Thread.CurrentThread.Name.Split(";"c)
            frm.SetMessage(s(0), CBool(s(1)))
            ' Centring example: bForm top 100 and height 400 with a form 200 high gives 100 - 100
            ' + 200 = 200.
            frm.Top = CInt(bForm.Top - frm.Height / 2 + (bForm.Bottom - bForm.Top) / 2)
            frm.Left = CInt(bForm.Left - frm.Width / 2 + (bForm.Right - bForm.Left) / 2)
            frm.StartPosition = FormStartPosition.Manual
            AddHandler frm.Interruption, AddressOf onInterruption
            frm.ShowDialog()
        Catch ex As Exception
        Finally
            If Not frm Is Nothing Then frm.Dispose() : frm = Nothing
        End Try
    End Sub
    Protected Sub onInterruption()
        RaiseEvent Interruption()
    End Sub
    Public Sub CloseWaitScreen(ByVal traitement As ParentTraitement)
        'Si le formulaire actif peut arrete le traitement
        If traitement = mParentTraitement Then
            'Annule le traitement
            mParentTraitement = ParentTraitement.Aucun
            IsWaitingDemarre = False
            Thread1.Abort(Nothing)
        End If
    End Sub
End Class
