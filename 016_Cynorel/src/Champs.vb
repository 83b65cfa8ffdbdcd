' Holds the program's shared state and its start-up sequence: the licence mode, the main window
' Maman, the collections of open windows, the map editing modes, the fatal-error handlers and a
' free-file-name helper. Main attaches both unhandled-exception handlers first and stops if
' ONE_INSTANCE_APP refuses to start. It then shows the splash window and runs Maman modally until
' it closes. The public fields are globals shared with Fonctions, which reads Maman, CC, PGM, DonC
' and Graph and assigns Graph. Any of those collections may therefore be empty, or Graph may be
' Nothing, when they are read.
Imports Selrazo.Config

Public Module Champs
#Region " fonctionnement et licence "
    ''' <summary>
    ''' Starts in Evaluation, and nothing in this module changes it.
    ''' </summary>
    Friend mFonctionnement As ModeFonctionnement = ModeFonctionnement.Evaluation
    Friend Enum ModeFonctionnement
        Complet
        Evaluation
        Expire
        SansLicence
    End Enum


#End Region


#Region " application "
    ''' <summary>
    ''' True from the single-instance check until the splash window has been shown in Main.
    ''' </summary>
    Public IsInLoad As Boolean
    Public Maman As MyParent
    Public GPSC As GPSCollec
    ''' <summary>
    ''' Fonctions uses the entry at index 0 or at ActiveIndex of CC, PGM and DonC, and creates one
    ''' when CC or DonC is empty.
    ''' </summary>
    Public CC As CarteCollec
    Public BDD As BDDCollec
    Public BDDData As BDDDataCollec
    Public DonC As DonCollec
    Public ProjetC As ProjetCollec
    ''' <summary>
    ''' Nothing until a chart window is opened; GraphProducted in Fonctions creates and assigns it.
    ''' </summary>
    Public Graph As Graphique
    Public PGM As PGMCollec


#End Region

#Region " CARTES "
    ''' <summary>
    ''' Current mouse-editing mode of the map windows, Normal at start.
    ''' </summary>
    Public mMode As ModificationMode = ModificationMode.Normal


    Public Enum ModificationMode
        Normal
        RectangleCoinSuperieurGauche
        RectangleCoinInferieurDroit
        OrigineLabel
        ResizeBord
        ZoneCoinSuperieurGauche
        ZoneCoinInferieurDroit
        ZoneDestinationPoint
        PipetteLabBack
        PipetteLabFore
        PipetteMBack
        PipetteZBack
        DeplacementLabel
        DeplacementMasque
        DeplacementZone
        Zoom
        RognerImage
        RognageEnCours
        DefinitionLignePt1
        DefinitionLignePt2
        DeplacementLigne
        RognageFin
        ImageCoinSuperieurGauche
        ImageCoinInferieurDroit
        DeplacementImage
        RemplissageCouleur
        SwitchColor
    End Enum

    Public mProportionMode As ProportionMode = ProportionMode.Conserver

    Public Enum ProportionMode
        Conserver
        Libre
    End Enum

    Public Enum TypeDeFenetre
        PGM
        Carte
        Donnees
        Dessin
        FondDeCarte
        Journal
        Graphique
        Projet
        BaseDeDonnees
        BaseDeDonneesData
    End Enum

#End Region

#Region " imagesave "
    Public Enum SaveType
        BMP
        JPG
    End Enum


#End Region


    ''' <summary>
    ''' Raises Maman only when it exists and drops any exception from the call.
    ''' SetBringMamanToFrontCallBack has the matching signature, so it can wrap this method for
    ''' Control.Invoke.
    ''' </summary>
    Friend Sub SetBringMamanToFront()
        If Maman IsNot Nothing Then
            Try
                Maman.BringToFront()
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public Delegate Sub SetBringMamanToFrontCallBack()

    Public Sub Main()
        ' Attached before any window exists, so start-up errors already reach them: UI-thread
        ' exceptions go to ErreurInconnue, all others to ErreurThreadInconnue.
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf ErreurInconnue
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf ErreurThreadInconnue
        'Interdire l'execution de plusieurs instances
        Dim ProcOneInstance As New ONE_INSTANCE_APP.MyStart
        ' A False result ends Main before any window is shown.
        If Not ProcOneInstance.Start Then
            Exit Sub
        End If

        'Vraiment debut?
        IsInLoad = True
        Try

        Catch ex As Exception
            MsgBox("Erreur 0")
        End Try
        ProcOneInstance.Suite()

        Try
            ' Mono's Windows Forms runs one UI thread: the splash is shown on this thread, and its
            ' timer runs in the main window's message loop while this thread goes on to it.
            FenetrePresentation()
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("Mother.15", "N", "7" & vbCrLf & ex.Message)
        End Try
        ' Cleared as soon as the splash is shown, not when the splash closes.
        IsInLoad = False
        Try
            ' Blocks until the main window closes. Maman is not created in Main, so if it is still
            ' Nothing the call throws and ends in warning "8".
            Maman.ShowDialog()
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("Mother.15", "N", "8" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the splash non-modally so Main can go on. Any error while creating or showing it is
    ''' caught here, and start-up continues.
    ''' </summary>
    Private Sub FenetrePresentation()
        Try
            Dim KF As New Ouverture
            KF.Show()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A ThreadAbortException is traced and shown in MyErreurGrave, and the method returns.
    ''' Anything else becomes warning "100". For an ArgumentNullException the text holds its
    ''' message, source and inner exception; otherwise it is "Pas de type exception". The exception
    ''' type name and every neutral culture name joined by " || " are then appended.
    ''' </summary>
    Public Sub ErreurThreadInconnue(ByVal sender As Object, ByVal e As System.UnhandledExceptionEventArgs)
        Dim Processed As Boolean = False
        Try
            If TypeOf (e.ExceptionObject) Is System.Threading.ThreadAbortException Then
                Dim ScTh As Threading.ThreadAbortException = e.ExceptionObject
                Trace.WriteLine(ScTh.Message)
                Trace.WriteLine(ScTh.Source)
                If ScTh.InnerException IsNot Nothing Then
                    Trace.Write(ScTh.InnerException.ToString)
                End If
                Processed = True
                Dim Er As New MyErreurGrave(ScTh.Message.ToString)
                Er.ShowDialog()
                Exit Sub
            End If
            Dim Texteaafficher As String = "Pas de type exception"
            If TypeOf (e.ExceptionObject) Is System.ArgumentNullException Then
                Texteaafficher = (CType(e.ExceptionObject, System.ArgumentNullException).Message)
                Texteaafficher += (CType(e.ExceptionObject, System.ArgumentNullException).Source)
                If (CType(e.ExceptionObject, System.ArgumentNullException).InnerException) IsNot Nothing Then
                    Texteaafficher += (CType(e.ExceptionObject, System.ArgumentNullException).InnerException.ToString)
                End If
            End If
            Texteaafficher += vbCrLf
            Texteaafficher += e.ExceptionObject.GetType.ToString
            Dim Cultureinfo As System.Globalization.CultureInfo
            For Each Cultureinfo In System.Globalization.CultureInfo.GetCultures(System.Globalization.CultureTypes.NeutralCultures)
                Texteaafficher += Cultureinfo.Name & " || "
            Next
            LANGMESSAGES.GetAvertissement("Mother.15", "N", "100" & vbCrLf & Texteaafficher)

        Catch exc As Exception
            ' Errors raised while building or showing the report are dropped here, so the handler
            ' does not rethrow them.
            Try
            Catch
            Finally
                Processed = True
            End Try
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Shows the full exception text in MyErreurGrave, then exits. If that dialog fails, a
    ''' MessageBox is tried and Application.Exit runs in its Finally. The outer Finally exits only
    ''' when neither path set Processed.
    ''' </summary>
    Public Sub ErreurInconnue(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Dim Processed As Boolean = False
        Try
            Dim Er As New MyErreurGrave(e.Exception.ToString)
            Er.ShowDialog()
            Application.Exit()
            Processed = True
        Catch exc As Exception
            Try
                MessageBox.Show("Ca va vraiment mal! On ferme", "Erreur fatale", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Application.Exit()
                Processed = True
            End Try
        Finally
            If Not Processed Then Application.Exit()

        End Try

    End Sub

    ''' <summary>
    ''' Counts X up from 1 and returns the first Path\NomX.Extension that does not exist yet. For
    ''' example, with img1.bmp and img2.bmp present, it gives img3.bmp. A backslash is always
    ''' inserted after Path, and the file is not created here.
    ''' </summary>
    Public Function GetFreeFile(ByVal Path As String, ByVal Nom As String, ByVal Extension As String) As String
        Dim X As Short = 1
        While System.IO.File.Exists(Path & "\" & Nom & X & "." & Extension)
            X += 1
        End While
        Return Path & "\" & Nom & X & "." & Extension
    End Function


End Module
