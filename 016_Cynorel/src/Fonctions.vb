' Links jobs run through the Selrazo libraries to the application's windows. It opens or reuses
' the chart, map and data windows kept in the Champs globals, wraps jobs in a wait screen, and
' writes the journal. DemarreProgramme locks the first map and PGM windows, and FinProgramme
' unlocks them only when the Graph wait screen is up. The map and data functions create a window
' on first use, then work on the one at ActiveIndex. InfoLog writes one line per call and then has
' the main window's RT control refreshed on its own thread.
Imports Selrazo.Config
Imports Selrazo.Langage

Module Fonctions
    ''' <summary>
    ''' Lines written to the current journal by this process; it starts at 0 even when the file
    ''' already holds lines.
    ''' </summary>
    Private CountRowsJournal As Integer = 0
    Friend TextInfo As String
    ''' <summary>
    ''' Acts only when no wait screen is already up, so nested calls do not lock twice. DoEvents
    ''' always runs so the screen paints before the caller's work.
    ''' </summary>
    Public Sub DemarreProgramme()
        If IsWaitingDemarre = False Then
            PleaseWait.ShowWaitScreen("Un traitement est en cours, patientez ...", MyWaitingDialog.ParentTraitement.Graph, Maman)
            If CC.Count > 0 Then
                CC(0).LockCarte()
            End If
            If PGM.Count > 0 Then
                PGM(0).LockPGM()
            End If


        End If

        Application.DoEvents()
    End Sub
    Public Sub FinProgramme()
        ' A wait screen opened for another parent is left untouched.
        If IsWaitingDemarre And PleaseWait.mParentTraitement = MyWaitingDialog.ParentTraitement.Graph Then
            If CC.Count > 0 Then
                CC(0).UnLockCarte()
            End If
            If PGM.Count > 0 Then
                PGM(0).UnLockPGM()
            End If
            PleaseWait.CloseWaitScreen(MyWaitingDialog.ParentTraitement.Graph)
        End If
        Application.DoEvents()
    End Sub

#Region " journal "


    ''' <summary>
    ''' If mFile exists, calls 1 to 100000 append to it. Call 100001 sees the count at 100000, so it
    ''' gets a new file from CONFIG.JOURNAL, creates it and resets the count. If the file is missing
    ''' on the first call, the count is 0 and mFile itself is created without rotation.
    ''' </summary>
    Public Sub InfoLog(ByVal info As String)
        If IsNoNotes Then Exit Sub
        Try
            Dim FichierLog As String = CONFIG.JOURNAL.mFile

            Dim fs As System.IO.FileStream
            If IO.File.Exists(FichierLog) And CountRowsJournal < 100000 Then
                fs = New System.IO.FileStream(FichierLog, IO.FileMode.Append, System.IO.FileAccess.Write, IO.FileShare.ReadWrite)
            Else
                If CountRowsJournal > 0 Then
                    CONFIG.JOURNAL.SetNewJournalFile()
                    FichierLog = CONFIG.JOURNAL.mFile
                End If
                CountRowsJournal = 0
                fs = New System.IO.FileStream(FichierLog, IO.FileMode.Create, System.IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
            End If

            Dim Writer_L As New System.IO.StreamWriter(fs)
            Writer_L.WriteLine(info)
            Writer_L.Close()
            fs.Close()
        Catch ex As Exception

        End Try
        ' Counted even when the write failed, as it sits outside the Try.
        CountRowsJournal += 1
        ' A new thread per call, so InfoLog returns without waiting for the UI.
        Dim NewTH As Threading.Thread = New Threading.Thread(AddressOf LanceInfoLog)
        NewTH.Name = "Infolog"
        NewTH.Start()
    End Sub
    Private Sub LanceInfoLog()

        If IsNoNotes Then Exit Sub
        Dim Safe As SetInfoTextCallBack = New SetInfoTextCallBack(AddressOf SetInfoText)
        ' Invoke runs SetInfoText on RT's thread and blocks this worker until it finishes. Nothing
        ' catches an exception here, so it reaches ErreurThreadInconnue in Champs.
        Maman.RT.Invoke(Safe)

    End Sub

    Public Delegate Sub SetInfoTextCallBack()
    Public Sub SetInfoText()
        Trace.WriteLine("SetInfoText : ")
        Maman.RT.AjouteJOURNALText("")
    End Sub

#End Region

    Public Sub AfficheDansPanel(ByVal Index As Integer, ByVal Info As String)
        ' Index must be a valid position in Panels, or the indexer throws.
        Maman.St.Panels(Index).Text = Info
    End Sub


    Public Sub GraphStart(ByRef GR As Selrazo.Graph.GraphControl)
        ' Opens the chart window as Fenêtre > Graphique does when none is open yet, then hands
        ' back its control through GR.
        If Graph Is Nothing Then Maman.NouvelleFENETREGraphique()
        GR = Graph.GR
    End Sub

    ''' <summary>
    ''' Creates the chart window directly as an MDI child of Maman, not through
    ''' NouvelleFENETREGraphique as GraphStart does. It then adds GR and raises the window.
    ''' </summary>
    Public Sub GraphProducted(ByVal GR As Selrazo.Graph.MyGraph)
        '
        'Créer une fenetre graph si nécessaire 
        '
        If Graph Is Nothing Then
            Graph = New Graphique
            Graph.MdiParent = Maman
            Graph.Show()
        End If

        '
        'Ajouter un NEW 
        '
        Graph.GR.AddGraphToCollec(GR)
        Graph.BringToFront()
    End Sub


    ''' <summary>
    ''' Puts GR's map into the active map window, creating and registering one first when CC is
    ''' empty.
    ''' </summary>
    Public Sub CarteProducted(ByVal GR As Selrazo.Carte.CartesControl)
        'Si null, rien à faire 
        If GR.mCarte IsNot Nothing Then
            If CC.Count = 0 Then
                Dim NewCarte As New Cartes
                NewCarte.MdiParent = Maman
                NewCarte.Show()
                CC.Add(NewCarte)
            End If


            ' The result of Clone is bound to the destination control, then sized to GR's Width
            ' and Height and drawn once. Invalidating P then repaints it.
            CC(CC.ActiveIndex).CartesControl1.mCarte = GR.mCarte.Clone
            CC(CC.ActiveIndex).CartesControl1.mCarte.CarteControl = CC(CC.ActiveIndex).CartesControl1
            CC(CC.ActiveIndex).CartesControl1.mCarte.SetTailleCadreSansRedraw(GR.Width, GR.Height)
            CC(CC.ActiveIndex).CartesControl1.mCarte.ReDraw()

            CC(CC.ActiveIndex).CartesControl1.P.Invalidate()

        End If
    End Sub
    Public Sub GetActiveCarteControl(ByRef Carte As Selrazo.Carte.CartesControl)
        If CC.Count = 0 Then
            Dim NewCarte As New Cartes
            NewCarte.MdiParent = Maman
            NewCarte.Show()
            CC.Add(NewCarte)
        End If
        Carte = CC.Item(CC.ActiveIndex).CartesControl1
    End Sub
    ''' <summary>
    ''' Opens no window: with Graph still Nothing, reading Graph.GR throws.
    ''' </summary>
    Public Sub GetActiveGraphControl(ByRef gr As Selrazo.Graph.GraphControl)
        gr = Graph.GR
    End Sub

    Public Sub OuvreDONNEES(ByVal Fichier As String)
        If DonC.Count = 0 Then
            Maman.NouvelleFENETREDonnees()
        End If

        DonC(DonC.ActiveIndex).OuvreDONNEES(Fichier)
    End Sub

    Public Sub UseDatabase(ByVal DB As Selrazo.Data.Database.MyDatabase)
        Cynorel.BaseDeDonnees.UseDatabase(DB)
    End Sub


    ''' <summary>
    ''' ToUpper makes the match case-insensitive. An unlisted name leaves the Select with no Return,
    ''' giving the default LineCap, Flat. For example, "ancre fleche" gives ArrowAnchor, but
    ''' "Fleche" gives Flat.
    ''' </summary>
    Function GetLigneCap(ByVal Cap As String) As Drawing2D.LineCap
        Dim CAPS As String = Cap.ToUpper
        Select Case CAPS
            Case "AUCUN"
                Return Drawing2D.LineCap.NoAnchor
            Case "ANCRE FLECHE"
                Return Drawing2D.LineCap.ArrowAnchor
            Case "ANCRE CARRE"
                Return Drawing2D.LineCap.SquareAnchor
            Case "ANCRE ARRONDI"
                Return Drawing2D.LineCap.RoundAnchor
            Case "ANCRE DIAMANT"
                Return Drawing2D.LineCap.DiamondAnchor
            Case "ANCRE MASK"
                Return Drawing2D.LineCap.AnchorMask
            Case "TRIANGLE"
                Return Drawing2D.LineCap.Triangle
            Case "CARRE"
                Return Drawing2D.LineCap.Square
            Case "ARRONDI"
                Return Drawing2D.LineCap.Round
            Case "FLAT"
                Return Drawing2D.LineCap.Flat
        End Select
    End Function

    ''' <summary>
    ''' Returns the names GetLigneCap accepts for its ten caps. Any other LineCap, such as Custom,
    ''' gives an empty string.
    ''' </summary>
    Function GetTextCap(ByVal Cap As Drawing2D.LineCap) As String
        Select Case Cap
            Case Drawing2D.LineCap.NoAnchor
                Return "AUCUN"

            Case Drawing2D.LineCap.ArrowAnchor
                Return "ANCRE FLECHE"

            Case Drawing2D.LineCap.SquareAnchor
                Return "ANCRE CARRE"

            Case Drawing2D.LineCap.RoundAnchor
                Return "ANCRE ARRONDI"

            Case Drawing2D.LineCap.DiamondAnchor
                Return "ANCRE DIAMANT"

            Case Drawing2D.LineCap.AnchorMask
                Return "ANCRE MASK"

            Case Drawing2D.LineCap.Square
                Return "CARRE"

            Case Drawing2D.LineCap.Round
                Return "ARRONDI"

            Case Drawing2D.LineCap.Triangle
                Return "TRIANGLE"

            Case Drawing2D.LineCap.Flat
                Return "FLAT"

        End Select
        Return ""
    End Function


End Module
