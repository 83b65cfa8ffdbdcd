' Shows rich, formatted text in a floating panel over the editor window held in EditeurIntPtr,
' with a transparent background. Every public property forwards to the inner rich text box RT, and
' the Resize handler keeps RT inset one pixel inside the panel. CreateParams makes the window
' topmost, non-activating and a tool window, and WndProc lets mouse hit tests on the panel fall
' through. The caller sets the text, then calls affichageFlottant, which creates the handle if
' needed, shows the panel and re-parents it.
Imports System.Runtime.InteropServices
Partial Public Class MyRichToolTip : Inherits Panel

    Private Const WS_EX_TOOLWINDOW As Integer = &H80
    Private Const WS_EX_NOACTIVATE As Integer = &H8000000
    Private Const WS_EX_TOPMOST As Integer = &H8

    Private Const WM_NCHITTEST As Integer = &H84
    Private Const HTTRANSPARENT As Integer = CInt(-1)

    Public Sub New()
        MyBase.New()
        '
        ' Requis pour la prise en charge du Concepteur
        '
        InitializeComponent()
        ' This style must be set before the next line, because assigning Color.Transparent as
        ' BackColor without it throws an ArgumentException.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

    <DllImport("user32", SetLastError:=True)> _
        Private Shared Function SetParent( _
       ByVal hWndChild As IntPtr, _
       ByVal hWndNewParent As IntPtr) As Integer
    End Function
    <DllImport("user32", SetLastError:=True)> _
Private Shared Function ShowWindow( _
ByVal hWnd As IntPtr, _
ByVal nCmdShow As Integer) As Integer
    End Function

    Public Property SelectionStart() As Integer
        Get
            Return RT.SelectionStart
        End Get
        Set(ByVal Value As Integer)
            RT.SelectionStart = Value
        End Set
    End Property

    Public Property SelectionLength() As Integer
        Get
            Return RT.SelectionLength
        End Get
        Set(ByVal Value As Integer)
            RT.SelectionLength = Value
        End Set
    End Property

    Public Property SelectedText() As String
        Get
            Return RT.SelectedText
        End Get
        Set(ByVal Value As String)
            RT.SelectedText = Value
        End Set
    End Property

    Public Property SelectionFont() As Font
        Get
            Return RT.SelectionFont
        End Get
        Set(ByVal Value As Font)
            RT.SelectionFont = Value
        End Set
    End Property

    Public Property SelectionColor() As Color
        Get
            Return RT.SelectionColor
        End Get
        Set(ByVal Value As Color)
            RT.SelectionColor = Value
        End Set
    End Property

    Public Property Lines() As String()
        Get
            Return RT.Lines
        End Get
        Set(ByVal Value As String())
            RT.Lines = Value
        End Set
    End Property

    Public Property WordWrap() As Boolean
        Get
            Return RT.WordWrap
        End Get
        Set(ByVal Value As Boolean)
            RT.WordWrap = Value
        End Set
    End Property

    ''' <summary>
    ''' This overrides the panel's Text, so every read and write goes to RT's content, even through
    ''' a Control reference.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return RT.Text
        End Get
        Set(ByVal Value As String)
            RT.Text = Value
        End Set
    End Property

    Private Sub MyBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Insets RT by one pixel on each side; for example, a 300 x 60 panel gives RT a size of
        ' 298 x 58 at (1,1), and the uncovered strip shows the transparent panel.
        RT.SetBounds(1, 1, Me.Width - 2, Me.Height - 2)
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim Params As CreateParams = MyBase.CreateParams
            ' Adds WS_EX_TOPMOST, WS_EX_TOOLWINDOW and WS_EX_NOACTIVATE, matching the constants
            ' above; the window style is left unchanged even when EditeurIntPtr is zero.
            Params.ExStyle = Params.ExStyle Or &H8 Or &H80 Or &H8000000
            Params.Parent = Selrazo.Config.Déclarations.EditeurIntPtr
            Return Params
        End Get
    End Property

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_NCHITTEST Then
            ' Hit tests on the panel report transparent, so clicks on its one-pixel margin pass to
            ' the window underneath.
            m.Result = New IntPtr(HTTRANSPARENT)
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    Public Sub affichageFlottant()
        If (Me.Handle.Equals(IntPtr.Zero)) Then
            Me.CreateControl()
        End If
        ' The window is shown, then re-parented under EditeurIntPtr.
        Show()
        ' BringToFront puts the panel above the other children of the editor control.
        Parent = Control.FromHandle(Selrazo.Config.Déclarations.EditeurIntPtr) : BringToFront()
    End Sub

End Class
