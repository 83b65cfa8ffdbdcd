' Part of the map user control: it declares the delegate signatures for the control's events,
' builds a small script snippet for a layer's symbol scheme, and turns progress calls into events.
' It also tracks whether a drawing is running and exposes the picture box P to the symbol-bar
' interface. The progress methods raise nothing while IsLockProgress is set. onDemarreProgress and
' onFinProgress share the IsDessinEnCours flag, so a start and finish pair raises DemarreDessin
' and FinProgress once each, with the wait cursor shown in between.
Option Strict Off
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Selrazo.Carte.Couches
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.ParseurLight
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Graph.Symboles
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Parseur.Base
Imports Selrazo.Parseur.TabCalFile
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Fonctions
Imports Selrazo.Carte.Formes.Tools
Imports System.Runtime.InteropServices.Marshal

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

#Region "Variables"

    Private Enum ModeFonctionnement
        Complet
        Evaluation
        Expire
        SansLicence
    End Enum

#End Region

#Region "Délégués"
    ''' <summary>
    ''' The progress methods below raise events whose argument lists match
    ''' IncrementeProgresseEventHandler, InitProgresseEventHandler,
    ''' AffichePanelProgresseEventHandler, FinProgressEventHandler and DemarreDessinEventHandler.
    ''' </summary>
    Public Delegate Sub AfficheDonneesEventHandler(ByVal Sender As Object, ByVal Path As String)
    Public Delegate Sub AffichePGMEventHandler(ByVal Code As String)
    Public Delegate Sub AffichePanelEventHandler(ByVal Sender As ICarte, ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel)
    Public Delegate Sub AffichePanelProgresseEventHandler(ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel)
    Public Delegate Sub AfficheRegroupeEventHandler(ByVal Sender As ICarte, ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel, ByVal NbZones As Integer)
    Public Delegate Sub AfterFocusedEventHandler(ByVal y As Integer)
    Public Delegate Sub AttributsActivateEventHandler()
    Public Delegate Sub AttributsDeActivateEventHandler()
    Public Delegate Sub BeforeFocusedEventHandler()
    Public Delegate Sub BreakEventHandler()
    Public Delegate Sub CalqueVisibleChangedEventHandler()
    Public Delegate Sub ChangeIDDESTEventHandler(ByVal NomVar As String)
    Public Delegate Sub ChangeIDEventHandler(ByVal NomVar As String)
    Public Delegate Sub ChangeIDORIEventHandler(ByVal NomVar As String)
    Public Delegate Sub ChangeListeCouchesEventHandler()
    Public Delegate Sub ChangeRayonCercleVarEventHandler(ByVal NomVar As String)
    Public Delegate Sub ChangeValeurEventHandler(ByVal NomVar As String)
    Public Delegate Sub ClipBoardChangedEventHandler(ByVal Ob As IClipBoardable)
    Public Delegate Sub CloseEventHandler()
    Public Delegate Sub CompileEventHandler(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Delegate Sub CopieFicSansDecompEventHandler(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Delegate Sub DemarreDessinEventHandler()
    Public Delegate Sub FinProgressEventHandler()
    Public Delegate Sub IncrementeProgresseEventHandler(ByVal Value As Integer)
    Public Delegate Sub InfoLogEventHandler(ByVal Info As String)
    Public Delegate Sub InitProgresseEventHandler(ByVal Max As Integer)
    Public Delegate Sub IsCercleEventHandler(ByVal b As Boolean)
    Public Delegate Sub IsFluxEventHandler(ByVal b As Boolean)
    Public Delegate Sub IsReseauxEventHandler(ByVal b As Boolean)
    Public Delegate Sub LibraryEventHandler()
    Public Delegate Sub NbCalqueChangedEventHandler()
    Public Delegate Sub OuvreDonneesEventHandler(ByVal Path As String)
    Public Delegate Sub ProprietesTableEventHandler(ByVal Path As String)
    Public Delegate Sub RefreshCallBack()
    Public Delegate Sub ReinitMenuAttributsEventHandler()
    Public Delegate Sub SaveMICEventHandler(ByVal Path As String)
    Public Delegate Sub SelectionActivateEventHandler()
    Public Delegate Sub SelectionDeActivateEventHandler()
    Public Delegate Sub ZoomChangedEventHandler()
#End Region

    Private Sub SetInfoText(ByVal [Value] As String)
    End Sub
#Region "CodePGM"

    ''' <summary>
    ''' Builds a three-line script block that applies the factory's colour scheme. For example, with
    ''' scheme X and Inverse set, the text is "Proc COUCHEMSH ;", then "  SchemaSymboles Schema = X
    ''' Inverse ;", then "Finproc ;", each ending in CRLF, with one extra blank line at the end.
    ''' </summary>
    Public Sub GenereSyntaxeSCHEMAPUCES(ByVal IA As Selrazo.Carte.Couches.MyCoucheFactory, ByVal Inverse As Boolean)
        Dim CodePGM As String

        CodePGM = ""
        CodePGM += "Proc COUCHEMSH ;" & vbCrLf
        ' SchemaDeCouleurs is added as it stands, with no quoting or escaping, so its text goes
        ' straight into the generated line.
        CodePGM += "  SchemaSymboles Schema = " & IA.SchemaDeCouleurs
        If Inverse Then
            CodePGM += " Inverse ;" & vbCrLf
        Else
            CodePGM += " ;" & vbCrLf
        End If
        CodePGM += "Finproc ;" & vbCrLf & vbCrLf

        ' The text is handed on only when the configuration asks for generated code. Otherwise it
        ' is built and then dropped.
        If Déclarations.CONFIG.CARTE.IsGenereCodePGM Then onAffichePGM(CodePGM)
    End Sub

#End Region
#Region "Progress"

    ''' <summary>
    ''' These callback types have the same signatures as SetInfoText, SetPerformStep, SetIncremente,
    ''' SetFinProgress and SetInitialiseProgressBar.
    ''' </summary>
    Public Delegate Sub SetInfoTextCallBack(ByVal Info As String)
    Public Delegate Sub SetPerformStepCallBack()
    Public Delegate Sub SetIncrementeCallBack(ByVal max As Integer)
    Public Delegate Sub SetFinProgressCallBack()
    Public Delegate Sub SetInitialiseCallBack(ByVal max As Integer)

    Public Sub SetInitialiseProgressBar(ByVal max As Integer)
    End Sub

    Private Sub SetPerformStep()
    End Sub
    Private Sub SetIncremente(ByVal Value As Integer)
    End Sub
    Private Sub SetFinProgress()
    End Sub

#Region "IGridForm"

    ''' <summary>
    ''' Each of the four progress entry points checks IsLockProgress first, so a caller can silence
    ''' progress reporting as a whole by setting that flag. This one always advances by exactly 1.
    ''' </summary>
    Public Sub PerformStep() Implements ICarteControl.PerformStep
        If Not IsLockProgress Then
            RaiseEvent IncrementeProgresse(1)
        End If
    End Sub

    ''' <summary>
    ''' Passes max through unchanged to the InitProgresse listeners.
    ''' </summary>
    Public Sub InitialiseProgressBar(ByVal max As Integer) Implements ICarteControl.InitialiseProgressBar
        If Not IsLockProgress Then
            RaiseEvent InitProgresse(max)
        End If
    End Sub

    Public Sub Incremente(ByVal Value As Integer) Implements ICarteControl.Incremente
        If Not IsLockProgress Then
            RaiseEvent IncrementeProgresse(Value)
        End If
    End Sub

    ''' <summary>
    ''' The text always goes to panel 1 in Progress mode. While a synchronous drawing is running,
    ''' DoEvents first processes pending window messages so the text can appear before the drawing
    ''' finishes.
    ''' </summary>
    Public Sub ProgressInfoText(ByVal Texte As String) Implements ICarteControl.ProgressInfoText
        If Not IsLockProgress Then
            If Me.IsDessinEnCours Then Application.DoEvents()
            RaiseEvent AffichePanelProgresse(1, Texte, ModeDonneesPanel.Progress)
        End If
    End Sub
    ''' <summary>
    ''' Does nothing when there is no map or the map draws asynchronously. FinProgress is raised
    ''' only if onDemarreProgress set IsDessinEnCours, so a finish without a start, or a second
    ''' finish, is ignored. Clearing the flag lets the next start fire again.
    ''' </summary>
    Public Sub onFinProgress() Implements ICarteControl.onFinProgress
        If mCarte Is Nothing Then Exit Sub

        If mCarte.IsAsync Then Exit Sub

        If Me.IsDessinEnCours Then
            RaiseEvent FinProgress()
            Me.IsDessinEnCours = False
            P.Cursor = Cursors.Default
        End If

    End Sub
    ''' <summary>
    ''' The flag is set before DemarreDessin is raised, so a repeated start call made while handling
    ''' that event does not raise it a second time.
    ''' </summary>
    Public Sub onDemarreProgress() Implements ICarteControl.onDemarreProgress
        If mCarte Is Nothing Then Exit Sub

        If mCarte.IsAsync Then Exit Sub
        If Not Me.IsDessinEnCours Then
            Me.IsDessinEnCours = True
            P.Cursor = Cursors.WaitCursor
            RaiseEvent DemarreDessin()
        End If

    End Sub
    Private Sub ShowProgress()
    End Sub

#End Region
#End Region

#Region "Interfaces"

#Region "IPicture"

    ''' <summary>
    ''' The IBarreSymboleControl members forward to the picture box P, which is where the symbol
    ''' bars are drawn.
    ''' </summary>
    Public Property P_ContextMenu() As System.Windows.Forms.ContextMenuStrip Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.P_ContextMenu
        Get
            Return Me.P.ContextMenuStrip
        End Get
        Set(ByVal Value As System.Windows.Forms.ContextMenuStrip)
            Me.P.ContextMenuStrip = Value
        End Set
    End Property

    Public Property P_Cursor() As System.Windows.Forms.Cursor Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.P_Cursor
        Get
            Return Me.P.Cursor
        End Get
        Set(ByVal Value As System.Windows.Forms.Cursor)
            Me.P.Cursor = Value
        End Set
    End Property


    ''' <summary>
    ''' Unlike the other forwarded members, the font is the user control's own Font and not P's.
    ''' </summary>
    Public Property P_Font() As System.Drawing.Font Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.P_Font
        Get
            Return Me.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            Me.Font = Value

        End Set
    End Property


    ''' <summary>
    ''' A press is passed to P_MouseDown only when it lands on an item of the symbol band. Clicks
    ''' elsewhere in the bar area are ignored here.
    ''' </summary>
    Public Sub IBarreP_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.P_MouseDown
        If mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            P_MouseDown(sender, e)
        End If
    End Sub

    Public Sub IBarreP_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.P_MouseMove
        ' A move is forwarded when it is over a band item. While the mode is ModifieSymbolBand,
        ' every move is forwarded, so a band being edited keeps following the cursor after it
        ' leaves an item.
        If mMode = ModificationMode.ModifieSymbolBand And Not mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            P_MouseMove(sender, e)
        ElseIf mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            P_MouseMove(sender, e)
        End If
    End Sub

    Public Sub IBarreP_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.P_MouseUp
        If mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            P_MouseUp(sender, e)
        End If
    End Sub

    Public Property P_Size() As System.Drawing.Size Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.P_Size
        Get
            Return Me.P.Size
        End Get
        Set(ByVal Value As System.Drawing.Size)
            Me.P.Size = Value
        End Set
    End Property

#Region "IBarre"

    ''' <summary>
    ''' Invalidates P only. The bars are redrawn on P's next paint.
    ''' </summary>
    Public Sub RefreshBarres() Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.RefreshBarres
        Me.P.Invalidate()
    End Sub

    Public Sub BarresChanged() Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.BarresChanged
        ' Rebuilds the tool windows for this control through ToolWindowFactory whenever the set of
        ' bars changes.
        ToolWindowFactory.AfficherToolsXML(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Implements the interface refresh by invalidating the picture box. The repaint happens when
    ''' the next paint message is handled, not during this call.
    ''' </summary>
    Public Sub Refresh() Implements ICarteControl.Refresh
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' This band array is the one the mouse handlers above test with IsOnItem.
    ''' </summary>
    Property SymbolesButtonBandXml As MySymboleButtonBandArray Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.SymbolesButtonBandXml
        Get
            Return mSymbolesButtonBandXml
        End Get
        Set(ByVal value As MySymboleButtonBandArray)
            mSymbolesButtonBandXml = value
        End Set
    End Property

    ''' <summary>
    ''' Returns P by assigning to the property name.
    ''' </summary>
    Public ReadOnly Property mPicture() As PictureBox Implements IBarreSymboleControl.mPicture
        Get
            mPicture = P
        End Get
    End Property
    Public Property IsSymbolBarreHandle() As Boolean Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.IsSymbolBarreHandle
        Get
            Return mIsSymbolBarreHandle
        End Get
        Set(ByVal value As Boolean)
            mIsSymbolBarreHandle = value
        End Set
    End Property

#End Region

#End Region

End Class
