' Builds the main window: the constructor lets the designer create the controls, then puts each
' content control into its dock panel. These are the layer control, data view, log, property grid,
' explorer tabs, line editor and database tree. It then links the database tree to the shared
' database list and turns the assembly version into a numeric config value and the window title.
' The class also declares the user32 SendMessage entry point with standard Win32 message numbers,
' and a few state fields whose starting values are set here.
Imports System.Runtime.InteropServices

Imports SELRAZO.Windows.Forms
Imports SELRAZO.Data.Formes
Imports SELRAZO.Data.Formes.Database
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Graph.Formes
Imports SELRAZO.Carte.Formes.Calques
Imports SELRAZO.Carte.Formes.Zoom
Imports WOF = SELRAZO.Windows.Forms
Imports SELRAZO.Projet.Formes.Controls
Imports SELRAZO.Tools


Partial Public Class Mother
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Native user32 SendMessage. lParam is passed ByRef so the target window can write a value
    ''' back through it. SetLastError lets Marshal.GetLastWin32Error report the cause of a failed
    ''' call. Msg is typed IntPtr, so the Integer constants below must be converted to IntPtr when
    ''' passed.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SendMessage( _
            ByVal hWnd As IntPtr, _
            ByVal Msg As IntPtr, _
            ByVal wParam As IntPtr, _
            ByRef lParam As IntPtr _
        ) As IntPtr
    End Function
    ''' <summary>
    ''' Base of the range of window messages that each window class defines for itself. The two
    ''' edit-control messages below are offsets from it: 1024 + 59 = 1083 and 1024 + 69 = 1093.
    ''' </summary>
    Private Const WM_USER As Integer = 1024
    ''' <summary>
    ''' Standard Win32 message: with wParam zero the window stops repainting, and with a nonzero
    ''' wParam painting resumes.
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = 11
    ''' <summary>
    ''' Rich edit messages. EM_GETEVENTMASK returns the control's current notification mask;
    ''' EM_SETEVENTMASK sets a new mask and returns the previous one.
    ''' </summary>
    Private Const EM_GETEVENTMASK As Integer = (WM_USER + 59)
    Private Const EM_SETEVENTMASK As Integer = (WM_USER + 69)

    Private _wmUserId As Integer

    ''' <summary>
    ''' Dock panels filled by the constructor. The Properties and EditeurLigne panels have
    ''' ChangeDock called only after their content control has been added.
    ''' </summary>
    Friend WithEvents PanelProperties As SELRAZO.Windows.Forms.MyDockFormPanelNew
    Friend WithEvents PanelEditeurLigne As SELRAZO.Windows.Forms.MyDockFormPanelNew
    Friend WithEvents PanelCalque As SELRAZO.Windows.Forms.MyDockFormPanelNew

    ''' <summary>
    ''' Placed directly into PanelCalque.Panel1.Controls, not through AddControl like the other
    ''' panel contents.
    ''' </summary>
    Friend WithEvents CalquesControl As SELRAZO.Carte.Formes.Calques.CalqueControl

    ''' <summary>
    ''' Starts True when the form is created.
    ''' </summary>
    Private IsLoad As Boolean = True

    Private LockDonneesVisible As Boolean = False

    Private LockActivateChild As Boolean = False

    ''' <summary>
    ''' Created along with the form, so it starts empty and is never Nothing.
    ''' </summary>
    Private ArrayCommandLineExterne As New ArrayList

    Public Sub New()

        MyBase.New()

        ' The form is marked not visible before the designer code and the panel wiring below run.
        Me.Visible = False

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        ' All of these controls are created by InitializeComponent, so this wiring must come after
        ' that call; before it the fields are still Nothing.
        Me.PanelCalque.Panel1.Controls.Add(Me.CalquesControl)
        Me.PanelDonnees.AddControl(Me.DC)
        Me.PanelJournal.AddControl(Me.RT)
        Me.PanelProperties.AddControl(Me.PG)
        ' ChangeDock is called after AddControl, so the panel already holds its grid when it is
        ' re-docked.
        Me.PanelProperties.ChangeDock()
        Me.PanelExplo.AddControl(Me.TabControl3)
        ' The explorer panel gets Flottant set to False explicitly after its tab control is added.
        Me.PanelExplo.Flottant = False
        Me.PanelEditeurLigne.AddControl(Me.ED)
        Me.PanelEditeurLigne.ChangeDock()
        Me.PanelBDD.AddControl(Me.TreeBDD)
        ' The database explorer gets the shared database list from SELRAZO.Data.Declarations, so it
        ' shows the same set the rest of the program uses.
        TreeBDD.Databases = SELRAZO.Data.Declarations.DataBases

        Dim ss As String = Reflection.Assembly.GetExecutingAssembly.GetName().Version.ToString
        Dim tmp As Integer
        ' The String "." is converted to the Char '.' for Split. Assembly versions carry four
        ' parts, so indexes 0 to 2 exist.
        Dim sVer As String() = ss.Split(".")
        Dim v As String = sVer(0) & "." & sVer(1) & "." & sVer(2)
        ' The major and minor parts are joined as text, not added. If the result is not a valid
        ' Integer, TryParse leaves tmp at 0 and that 0 is stored.
        Integer.TryParse(sVer(0) & sVer(1), tmp)
        SELRAZO.Config.Déclarations.CONFIG.GENERAL.Version = tmp

        ' The title is the assembly name, a space and the three-part version, for example "<name>
        ' 2.5.3".
        Me.Text = Reflection.Assembly.GetExecutingAssembly.GetName().Name + " " + v

    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The component container is released only when disposing is True, that is, on an explicit
        ' Dispose rather than from the finalizer. The base form is disposed in both cases.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These controls are declared WithEvents so that methods with Handles clauses in this partial
    ''' class can bind to their events. Each one stays Nothing until InitializeComponent assigns it.
    ''' </summary>
    Friend WithEvents ToolBarXP1 As SELRAZO.Windows.Forms.GradientPanelXP
    Friend WithEvents ToolBarXP2 As SELRAZO.Windows.Forms.GradientPanelXP
    Friend WithEvents ToolbarXP9 As SELRAZO.Windows.Forms.GradientPanelXP
    Friend WithEvents ToolBarXP5 As SELRAZO.Windows.Forms.GradientPanelXP
    Friend WithEvents ToolBarXP6 As SELRAZO.Windows.Forms.GradientPanelXP
    Friend WithEvents ToolbarXP7 As SELRAZO.Windows.Forms.GradientPanelXP
    Friend WithEvents ToolbarXP8 As SELRAZO.Windows.Forms.GradientPanelXP

    Friend WithEvents HoverGradientButton2 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton1 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HBBand9 As SELRAZO.Windows.Forms.HoverButtonBand
    Friend WithEvents HGButton91 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents Explo As Global.Cynorel.Formes.Explo
    Friend WithEvents ClipBoardControl As SELRAZO.Carte.Formes.Calques.ClipBoardControl
    Friend WithEvents GraphToolControl As SELRAZO.Graph.Formes.GraphToolControl
    Friend WithEvents GraphCalqueControl As SELRAZO.Graph.Formes.GraphCalqueControl
    Friend WithEvents ProjectionsControl As SELRAZO.Carte.Formes.Transformations.Geo.ProjectionsControl
    Friend WithEvents TraceInfoControl As SELRAZO.Carte.Formes.Transformations.Geo.TraceInfoControl
    Friend WithEvents OutilsProjetControl As SELRAZO.Projet.Formes.Controls.MyOutilsControl
    Friend WithEvents SplitterCalque As SELRAZO.Windows.Forms.MySplitterHorizontal
    Friend WithEvents ZoomControl As SELRAZO.Carte.Formes.Zoom.ZoomControl
    Friend WithEvents TabControl3 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage20 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage21 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage22 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage23 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage24 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage25 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage26 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage27 As System.Windows.Forms.TabPage
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents IL16 As System.Windows.Forms.ImageList
    Friend WithEvents St As SELRAZO.Windows.Forms.MyProgressStatus
    Friend WithEvents P1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents P2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents IL162 As System.Windows.Forms.ImageList
    Friend WithEvents P3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents P4 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents HGButton212 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton213 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton214 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HBBand5 As SELRAZO.Windows.Forms.HoverButtonBand
    Friend WithEvents HGButton51 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton52 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton112 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HBBandBas As SELRAZO.Windows.Forms.HoverButtonBandDeroulant
    Friend WithEvents RT As SELRAZO.Editeur.LogControl
    Friend WithEvents PG As System.Windows.Forms.PropertyGrid
    Friend WithEvents HGButton53 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton54 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton55 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton113 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton116 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton115 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton114 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton117 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton119 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton118 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton120 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton121 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton123 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton124 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton125 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton126 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton127 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton128 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton129 As SELRAZO.Windows.Forms.HoverGradientButton
    ''' <summary>
    ''' This panel has a different type from the other dock panels, MyDockFormPanelCarteNew, and
    ''' receives DC in the constructor.
    ''' </summary>
    Friend WithEvents PanelDonnees As SELRAZO.Windows.Forms.MyDockFormPanelCarteNew
    Friend WithEvents DC As SELRAZO.Data.DonneeControl
    Friend WithEvents ED As SELRAZO.Data.Formes.MyLigneEditeurCtrl
    Friend WithEvents TreeBDD As SELRAZO.Data.Formes.Database.DatabaseExplo
    Friend WithEvents HBBand7 As SELRAZO.Windows.Forms.HoverButtonBand
    Friend WithEvents HGButton71 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton72 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton73 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton74 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton75 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton76 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton77 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton78 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton79 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton710 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton711 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton70 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HBBand8 As SELRAZO.Windows.Forms.HoverButtonBand
    Friend WithEvents HGButton81 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton82 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton83 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton84 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton85 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton86 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton87 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton88 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton89 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton810 As SELRAZO.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton811 As SELRAZO.Windows.Forms.HoverGradientButton

    ''' <summary>
    ''' Single field that holds 0 until it is assigned.
    ''' </summary>
    Private mTailleLabelOrigine As Single

End Class
