Imports System.Threading

Public Class MyWaitingDialog



    Public Event Interruption()

    Private Thread1 As Thread
    Private mWaiting As Waiting

    Enum ParentTraitement
        Aucun
        Carte
        PGM
        Traitement
        Graph
        Modeles
        Projet
        mycarte
        NE
    End Enum
    Public mParentTraitement As ParentTraitement = ParentTraitement.Aucun


    Private rct, bForm As Rectangle

    ''' <summary>
    ''' Shows the waiting screen, centred on Mother (or on the screen), until CloseWaitScreen is
    ''' called for the same treatment; it can be interrupted only when someone handles Interruption.
    ''' </summary>
    Public Sub ShowWaitScreen(ByVal strMessage As String, ByVal traitement As ParentTraitement, ByVal Mother As Windows.Forms.Form)

        IsWaitingDemarre = True
        mParentTraitement = traitement
        bForm = If(Mother IsNot Nothing, Mother.Bounds, Screen.PrimaryScreen.WorkingArea)
        ' Shown on the calling thread: under Mono the message loop of a second thread took the X events that a
        ' scroll of the program's windows waits for, and the program hung.
        mWaiting = New Waiting
        mWaiting.SetMessage(strMessage, InterruptionEvent IsNot Nothing)
        mWaiting.Top = (bForm.Top - mWaiting.Height / 2) + ((bForm.Bottom - bForm.Top) / 2)
        mWaiting.Left = (bForm.Left - mWaiting.Width / 2) + ((bForm.Right - bForm.Left) / 2)
        mWaiting.StartPosition = FormStartPosition.Manual
        AddHandler mWaiting.Interruption, AddressOf onInterruption
        AddHandler mWaiting.FinInit, AddressOf onFinInitialisationFenetre
        mWaiting.Show()
    End Sub

    Private mIsStarted As Boolean = False
    Private mIsOpened As Boolean = False


    Private HDeb As Date

    Private MotherIntPtr As IntPtr

    Private Sub MakeItHappen(ByVal strMsg As String)
        Dim _OnWaitingAsync As New Waiting
        Dim SpTread() As String

        Try
            SpTread = Thread.CurrentThread.Name.Split(";")

            _OnWaitingAsync.SetMessage(SpTread(0), CBool(SpTread(1)))

            _OnWaitingAsync.Top = (bForm.Top - _OnWaitingAsync.Height / 2) + ((bForm.Bottom - bForm.Top) / 2)
            _OnWaitingAsync.Left = (bForm.Left - _OnWaitingAsync.Width / 2) + ((bForm.Right - bForm.Left) / 2)

            _OnWaitingAsync.StartPosition = FormStartPosition.Manual

            AddHandler _OnWaitingAsync.Interruption, AddressOf onInterruption
            AddHandler _OnWaitingAsync.FinInit, AddressOf onFinInitialisationFenetre

            _OnWaitingAsync.ShowDialog()


        Catch ex As Exception

        Finally
            If _OnWaitingAsync IsNot Nothing Then
                _OnWaitingAsync.Dispose()
                _OnWaitingAsync = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Appel de la fonction de sortie si l'utilisateur tape sur ENTREE ou sact,de mgare
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub onInterruption()
        RaiseEvent Interruption()
    End Sub

    Protected Sub onFinInitialisationFenetre()
        mIsOpened = True
    End Sub
    Public Sub CloseWaitScreen(ByVal traitement As ParentTraitement)
        'Si le formulaire actif peut arrete le traitement
        If traitement = mParentTraitement Then
            'Annule le traitement
            mParentTraitement = ParentTraitement.Aucun
            IsWaitingDemarre = False
            mWaiting.Close()
            mWaiting.Dispose()
        End If
    End Sub




End Class
