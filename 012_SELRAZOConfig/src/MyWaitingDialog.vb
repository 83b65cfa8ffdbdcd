Imports System.Threading

Public Class MyWaitingDialog



    Public Event Interruption()

    Private Thread1 As Thread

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
    ''' Shows the waiting screen on its own thread (under Mono on this one), centred on Mother (or on
    ''' the screen), until CloseWaitScreen is called for the same treatment. The thread name carries the message and
    ''' whether the treatment can be interrupted (only when someone handles Interruption).
    ''' </summary>
    Public Sub ShowWaitScreen(ByVal strMessage As String, ByVal traitement As ParentTraitement, ByVal Mother As Windows.Forms.Form)

        IsWaitingDemarre = True
        mParentTraitement = traitement
        bForm = If(Mother IsNot Nothing, Mother.Bounds, Screen.PrimaryScreen.WorkingArea)
        Thread1 = New Thread(AddressOf MakeItHappen)
        Thread1.Name = strMessage & ";" & (InterruptionEvent IsNot Nothing).ToString
        Thread1.IsBackground = True
        ' Mono's X11 driver hangs when two threads run windows (a scroll on one waits for an expose
        ' event that the other reads): there the screen is shown on the calling thread.
        mSurPlace = Environment.OSVersion.Platform <> PlatformID.Win32NT
        If Not mSurPlace Then
            Thread1.Start(strMessage)
            Exit Sub
        End If
        ' The screen takes the keyboard focus, and nothing gives it back when it closes (under Windows its
        ' own thread ends and the main window gets it back): the focused control is kept for CloseWaitScreen.
        mFocus = Mother
        Do While TypeOf mFocus Is ContainerControl AndAlso CType(mFocus, ContainerControl).ActiveControl IsNot Nothing
            mFocus = CType(mFocus, ContainerControl).ActiveControl
        Loop
        mWaiting = New Waiting With {.StartPosition = FormStartPosition.Manual}
        mWaiting.SetMessage(strMessage, InterruptionEvent IsNot Nothing)
        mWaiting.Location = New Point(bForm.Left + (bForm.Width - mWaiting.Width) \ 2, bForm.Top + (bForm.Height - mWaiting.Height) \ 2)
        AddHandler mWaiting.Interruption, AddressOf onInterruption
        mWaiting.Show()
        mWaiting.Refresh()
    End Sub

    Private mIsStarted As Boolean = False
    Private mIsOpened As Boolean = False
    Private mWaiting As Waiting
    Private mSurPlace As Boolean
    Private mFocus As Control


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
            If mSurPlace Then
                mWaiting.Close()
                If mFocus IsNot Nothing Then mFocus.Focus()
            Else
                Thread1.Abort(Nothing)
            End If
        End If
    End Sub




End Class
