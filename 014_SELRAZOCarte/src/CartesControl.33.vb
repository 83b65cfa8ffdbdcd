' Builds statements in the program's script language that mirror map actions (saving, opening a
' MIC map, choosing a colour or symbol scheme) and passes each block to onAffichePGM, but only
' when CONFIG.CARTE.IsGenereCodePGM is set. Progress calls from the map are relayed as events
' unless IsLockProgress is set. The IsDemarre flag pairs one DemarreDessin with one FinProgress
' for synchronous maps. Size, cursor and context menu are forwarded to the picture box P.
' Symbol-bar mouse events reach the P handlers only after a hit test on mSymbolesButtonBandXml.
Imports SELRAZO.Utilities
Imports System.ComponentModel
Imports SELRAZO.Geocodage
Imports SELRAZO.Parseur
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Utilities.Déclarations
Imports SELRAZO.Graph

Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Objet
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formes.Symboles
Imports SELRAZO.Carte.Formes.Reseau.Flux
Imports SELRAZO.Carte.Formes.Reseau
Imports SELRAZO.Carte.Formes.Texte
Imports SELRAZO.Carte.Formes.Infotip.Menu
Imports SELRAZO.Carte.Formes.Cercle
Imports SELRAZO.Carte.Formes.Rectangle
Imports SELRAZO.Carte.Formes.Infotip
Imports SELRAZO.Carte.Formes.Polygone.Polyligne
Imports SELRAZO.Carte.Formes.Polygone
Imports SELRAZO.Carte.Formes.Lien
Imports SELRAZO.Carte.Formes.ImageBMP
Imports SELRAZO.Carte.Formes.Photo
Imports SELRAZO.Carte.Formes.Grille
Imports SELRAZO.Carte.Formes.Etoile
Imports SELRAZO.Carte.Base.Fonctions
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Symboles
Imports SELRAZO.Utilities.Fonctions
Imports SELRAZO.Carte.Formes.Attributs
Imports SELRAZO.Carte.Outils.Calculatrice
Imports SELRAZO.Carte.Formes.Fleche
Imports SELRAZO.Carte.Formes.Axe
Imports SELRAZO.Carte.Formes.Releve
Imports SELRAZO.Carte.Outils
Imports SELRAZO.Geocodage.Base.Fonctions

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements Base.Divers.ICarteControl

    ''' <summary>
    ''' Writes a CARTE Sauver statement whose target is written as library name, a dot, then the
    ''' file name. If the file's folder is not a registered library, the statement is wrapped in a
    ''' LIB procedure that declares the folder as _TEMP1 and a second LIB procedure that erases it
    ''' afterwards. For example, saving carte.ext from an unregistered folder with Typ X gives
    ''' "Sauver Fichier = _TEMP1.carte.ext X ;" between the two LIB blocks.
    ''' </summary>
    Sub GenereSyntaxeSAVE(Fichier As String, Typ As String, IsAvecPoints As Boolean)
        Dim code As String = ""
        Dim f As New System.IO.FileInfo(Fichier)
        Dim ISTEMP As Boolean = False
        Dim NomLib As String
        ' Registered libraries are looked up by the folder's full path, and the name found becomes
        ' the prefix of the qualified file name.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(f.Directory.FullName) Then
            NomLib = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(f.Directory.FullName)
        Else
            ISTEMP = True
            NomLib = "_TEMP1"
            code &= "Proc LIB ;" & vbCrLf
            code &= "  Chem " & f.Directory.FullName & " ;" & vbCrLf
            code &= "  Nom _TEMP1 ;" & vbCrLf
            code &= "Finproc ;" & vbCrLf & vbCrLf
        End If

        code &= "Proc CARTE ;" & vbCrLf
        ' The statement is left open here so that the AvecPoints keyword can be appended before
        ' the closing semicolon.
        code &= "  Sauver Fichier = " & NomLib & "." & f.Name & " " & Typ
        If IsAvecPoints Then
            code &= " AvecPoints ;" & vbCrLf
        Else
            code &= " ;" & vbCrLf
        End If

        code &= "Finproc ;" & vbCrLf & vbCrLf

        ' Only the temporary library is erased, so a registered library named by the user stays
        ' defined after the script runs.
        If ISTEMP Then
            code &= "Proc LIB ;" & vbCrLf
            code &= "  Nom _TEMP1 ;" & vbCrLf
            code &= "  Efface ;" & vbCrLf
            code &= "Finproc ;" & vbCrLf & vbCrLf
        End If

        ' The text is always built, but it is shown only when code generation is enabled in the
        ' configuration.
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(code)
        End If
    End Sub

    ''' <summary>
    ''' Writes the statement that opens a MIC map file in a COUCHEMSH procedure. It uses the same
    ''' temporary _TEMP1 library wrapping as the save statement, but quotes the qualified name and
    ''' passes it through SetEchappement first.
    ''' </summary>
    Sub GenereSyntaxeOUVREMIC(Fichier As String)
        Dim code As String = ""
        Dim f As New System.IO.FileInfo(Fichier)
        Dim ISTEMP As Boolean = False
        Dim NomLib As String
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(f.Directory.FullName) Then
            NomLib = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(f.Directory.FullName)
        Else
            ISTEMP = True
            NomLib = "_TEMP1"
            code &= "Proc LIB ;" & vbCrLf
            code &= "  Chem " & f.Directory.FullName & " ;" & vbCrLf
            code &= "  Nom _TEMP1 ;" & vbCrLf
            code &= "Finproc ;" & vbCrLf & vbCrLf
        End If

        code &= "Proc COUCHEMSH ;" & vbCrLf
        code &= "  OuvreCarte Fichier = '" & Config.MyCodeFonctions.SetEchappement(NomLib & "." & f.Name) & "' MIC ;" & vbCrLf
        code &= "Finproc ;" & vbCrLf & vbCrLf

        If ISTEMP Then
            code &= "Proc LIB ;" & vbCrLf
            code &= "  Nom _TEMP1 ;" & vbCrLf
            code &= "  Efface ;" & vbCrLf
            code &= "Finproc ;" & vbCrLf & vbCrLf
        End If

        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(code)
        End If
    End Sub

    ''' <summary>
    ''' Save statement without the AvecPoints keyword.
    ''' </summary>
    Sub GenereSyntaxeSAVE(Fichier As String, Typ As String)
        GenereSyntaxeSAVE(Fichier, Typ, False)
    End Sub

    ''' <summary>
    ''' Emits a COUCHEMSH SchemaCouleurs statement naming the scheme currently held by IA, adding
    ''' Inverse when the scheme is to be reversed.
    ''' </summary>
    Sub GenereSyntaxeSCHEMACOULEUR(IA As IAttributable, Inverse As Boolean)

        Dim code As String = ""
        code &= "Proc COUCHEMSH ;" & vbCrLf
        code &= "  SchemaCouleurs Schema = " & IA.ShemaDeCouleurs
        If Inverse Then
            code &= " Inverse ;" & vbCrLf
        Else
            code &= " ;" & vbCrLf
        End If

        code &= "Finproc ;" & vbCrLf & vbCrLf

        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(code)
        End If
    End Sub

    ''' <summary>
    ''' Emits a SchemaSymboles statement; the scheme name is read from the same ShemaDeCouleurs
    ''' property used for the colour scheme.
    ''' </summary>
    Sub GenereSyntaxeSCHEMAPUCES(IA As IAttributable, Inverse As Boolean)

        Dim code As String = ""
        code &= "Proc COUCHEMSH ;" & vbCrLf
        code &= "  SchemaSymboles Schema = " & IA.ShemaDeCouleurs
        If Inverse Then
            code &= " Inverse ;" & vbCrLf
        Else
            code &= " ;" & vbCrLf
        End If

        code &= "Finproc ;" & vbCrLf & vbCrLf

        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsGenereCodePGM Then
            onAffichePGM(code)
        End If
    End Sub
#Region "ProgressBar"
    Private Sub SetInfoText(ByVal Value As String)

    End Sub
    Private Sub SetPerformStep()

    End Sub

    Delegate Sub SetInfoTextCallBack(ByVal [Info] As String)
    Delegate Sub SetPerformStepCallBack()
    Delegate Sub SetIncrementeCallBack(ByVal max As Integer)
    Delegate Sub SetInitialiseCallBack(ByVal max As Integer)
    Delegate Sub SetFinProgressCallBack()
    Private Sub SetIncremente(ByVal Value As Integer)

    End Sub

    Private Sub SetFinProgress()

    End Sub

    Public Sub SetInitialiseProgressBar(ByVal max As Integer)

    End Sub


    ''' <summary>
    ''' Each progress relay returns at once while IsLockProgress is set, so no progress event is
    ''' raised during that time.
    ''' </summary>
    Public Sub PerformStep() Implements Divers.ICarteControl.PerformStep
        If IsLockProgress Then
            Exit Sub
        End If
        RaiseEvent IncrementeProgresse(1)
    End Sub
    Public Sub InitialiseProgressBar(ByVal max As Integer) Implements Divers.ICarteControl.InitialiseProgressBar
        If IsLockProgress Then
            Exit Sub
        End If
        RaiseEvent InitProgresse(max)
    End Sub
    Public Sub Incremente(ByVal Value As Integer) Implements Divers.ICarteControl.Incremente
        If IsLockProgress Then
            Exit Sub
        End If
        RaiseEvent IncrementeProgresse(Value)
    End Sub
    ''' <summary>
    ''' While a drawing is under way, DoEvents lets the message queue run, so the new text can be
    ''' painted during synchronous work. The text always goes to panel 1 in Progress mode.
    ''' </summary>
    Public Sub ProgressInfoText(ByVal Texte As String) Implements Divers.ICarteControl.ProgressInfoText
        If IsLockProgress Then
            Exit Sub
        End If
        If IsDemarre Then
            Application.DoEvents()
        End If
        RaiseEvent AffichePanelProgresse(1, Texte, ModeDonneesPanel.Progress)
    End Sub

    ''' <summary>
    ''' Closes the pair opened by onDemarreProgress. FinProgress is raised only if DemarreDessin was
    ''' raised before, and at most once. Nothing happens when there is no map or the map draws
    ''' asynchronously.
    ''' </summary>
    Public Sub onFinProgress() Implements Divers.ICarteControl.onFinProgress
        If Me.mCarte Is Nothing Then
            Exit Sub
        End If
        If Me.mCarte.IsAsync Then
            Exit Sub
        End If

        If IsDemarre Then
            RaiseEvent FinProgress()
            IsDemarre = False
        End If

    End Sub

    ''' <summary>
    ''' Only the first call raises DemarreDessin. Later calls are ignored until onFinProgress clears
    ''' IsDemarre, so nested drawing steps produce a single start event.
    ''' </summary>
    Public Sub onDemarreProgress() Implements Divers.ICarteControl.onDemarreProgress
        If Me.mCarte Is Nothing Then
            Exit Sub
        End If
        If Me.mCarte.IsAsync Then
            Exit Sub
        End If

        If Not IsDemarre Then
            IsDemarre = True
            RaiseEvent DemarreDessin()
        End If
    End Sub

    Private Sub ShowProgress()

    End Sub
#End Region

#Region "VirtualisationP"

    ''' <summary>
    ''' The interface's P_ properties work on the picture box P and not on the user control, except
    ''' P_Font.
    ''' </summary>
    Public Property P_ContextMenu As ContextMenu Implements ICarteControl.P_ContextMenu
        Get
            Return P.ContextMenu
        End Get
        Set(value As ContextMenu)
            P.ContextMenu = value
        End Set
    End Property


    Public Property P_Cursor As Cursor Implements ICarteControl.P_Cursor
        Get
            Return P.Cursor
        End Get
        Set(value As Cursor)
            P.Cursor = value
        End Set
    End Property

    ''' <summary>
    ''' The font is read and set on the user control itself, not on P.
    ''' </summary>
    Public Property P_Font As Font Implements ICarteControl.P_Font
        Get
            Return Me.Font
        End Get
        Set(value As Font)
            Me.Font = value
        End Set
    End Property

    ''' <summary>
    ''' A press is forwarded only when it lands on a symbol-bar item.
    ''' </summary>
    Public Sub IBarreP_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IBarreSymboleControl.P_MouseDown
        If Not mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            Exit Sub
        End If
        P_MouseDown(sender, e)
    End Sub

    ''' <summary>
    ''' A move is forwarded when it is over an item, or anywhere while the mode is
    ''' ModifieSymbolBand. In that mode, a move that leaves the items is still handled.
    ''' </summary>
    Public Sub IBarreP_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IBarreSymboleControl.P_MouseMove
        If mMode = ModificationMode.ModifieSymbolBand And Not mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            P_MouseMove(sender, e)
        ElseIf mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            P_MouseMove(sender, e)
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' A release is forwarded only over an item, the same as a press.
    ''' </summary>
    Public Sub IBarreP_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IBarreSymboleControl.P_MouseUp
        If Not mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            Exit Sub
        End If
        P_MouseUp(sender, e)
    End Sub

    Public Property P_Size As Size Implements ICarteControl.P_Size
        Get
            Return P.Size
        End Get
        Set(value As Size)
            P.Size = value
        End Set
    End Property

    ''' <summary>
    ''' Both refresh methods only invalidate P, so the repaint is deferred to its next Paint and the
    ''' rest of the control is not redrawn.
    ''' </summary>
    Public Sub RefreshBarres() Implements ICarteControl.RefreshBarres
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Shadows the base Refresh, so callers that go through ICarteControl get only the invalidation
    ''' of P.
    ''' </summary>
    Public Shadows Sub Refresh() Implements ICarteControl.Refresh
        P.Invalidate()
    End Sub


    Public Property SymbolesButtonBandXml As MySymboleButtonBandArray Implements IBarreSymboleControl.SymbolesButtonBandXml
        Get
            Return mSymbolesButtonBandXml
        End Get
        Set(value As MySymboleButtonBandArray)
            mSymbolesButtonBandXml = value
        End Set
    End Property

    ''' <summary>
    ''' Gives direct access to the picture box, unlike the P_ properties, which forward single
    ''' values.
    ''' </summary>
    Public ReadOnly Property mPicture As PictureBox
        Get
            Return P
        End Get
    End Property

    Public Property IsSymbolBarreHandle As Boolean
        Get
            Return mIsSymbolBarreHandle
        End Get
        Set(value As Boolean)
            mIsSymbolBarreHandle = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Delegate signatures for the control's events. The panel, progress and code-display handlers
    ''' carry the values passed by the methods above.
    ''' </summary>
    Public Delegate Sub AfficheDonneesEventHandler(ByVal Sender As Object, Path As String)
    Public Delegate Sub AffichePGMEventHandler(ByVal Code As String)
    Public Delegate Sub AffichePanelEventHandler(ByVal Sender As ICarte, ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel)
    Public Delegate Sub AffichePanelProgresseEventHandler(Panel As Short, Text As String, Mode As ModeDonneesPanel)
    Public Delegate Sub AfterFocusedEventHandler(y As Integer)
    Public Delegate Sub AttributsActivateEventHandler()
    Public Delegate Sub AttributsDeActivateEventHandler()
    Public Delegate Sub BeforeFocusedEventHandler()
    Public Delegate Sub BreakEventHandler()
    Public Delegate Sub CalqueVisibleChangedEventHandler()
    Public Delegate Sub ChangeIDDESTEventHandler(NomVar As String)
    Public Delegate Sub ChangeIDEventHandler(NomVar As String)
    Public Delegate Sub ChangeIDORIEventHandler(NomVar As String)
    Public Delegate Sub ChangeRayonCercleVarEventHandler(NomVar As String)
    Public Delegate Sub ChangeValeurEventHandler(NomVar As String)
    Public Delegate Sub ClipBoardChangedEventHandler(Ob As IClipBoardable)
    Public Delegate Sub CloseEventHandler()
    Public Delegate Sub CompileEventHandler(ByVal Code As String, Silent As Boolean, Forced As Boolean)
    Public Delegate Sub CopieFicSansDecompEventHandler(TabIn As String, TabOut As String, KeepVars As String)
    Public Delegate Sub DemarreDessinEventHandler()
    Public Delegate Sub FinProgressEventHandler()
    Public Delegate Sub IncrementeProgresseEventHandler(Value As Integer)
    Public Delegate Sub InfoLogEventHandler(ByVal Info As String)
    Public Delegate Sub InitProgresseEventHandler(Max As Integer)
    Public Delegate Sub IsCercleEventHandler(b As Boolean)
    Public Delegate Sub IsFluxEventHandler(b As Boolean)
    Public Delegate Sub IsReseauxEventHandler(b As Boolean)

    ''' <summary>
    ''' Operating modes numbered 0 to 3.
    ''' </summary>
    Private Enum ModeFonctionnement As Integer
        Complet = 0
        Evaluation = 1
        Expire = 2
        SansLicence = 3
    End Enum

    Public Delegate Sub NbCalqueChangedEventHandler()
    Public Delegate Sub OuvreDonneesEventHandler(ByVal Path As String)
    Public Delegate Sub ProprietesTableEventHandler(Path As String)
    Public Delegate Sub RechercherEventHandler()
    Public Delegate Sub RefreshCallBack()
    Public Delegate Sub ReinitMenuAttributsEventHandler()
    Public Delegate Sub SaveMICEventHandler(ByVal Path As String)
    Public Delegate Sub SelectionActivateEventHandler()
    Public Delegate Sub SelectionDeActivateEventHandler()
    Public Delegate Sub ZoomChangedEventHandler()

End Class
