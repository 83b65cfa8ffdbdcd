' Draws a tooltip-like box with a vertical gradient fill, a one-pixel border and one line of text,
' sized to fit that text. Setting Text or Font calls SetDimensions, which measures the string and
' resizes the control. OnPaint then draws from the stored fields, while the colour setters only
' store values that show on the next repaint. CreateParams makes the window topmost,
' non-activating and a tool window, parented to the handle in MotherIntPtr, and WndProc answers
' every hit test as transparent. AffichageFlottant creates the handle if needed, shows the box and
' attaches it to the control owning MotherIntPtr.
Imports System.Runtime.InteropServices
Partial Public Class MyPBoxToolTip : Inherits PictureBox
    Private mText As String
    ''' <summary>
    ''' Both gradient colours start as the same system tooltip colour, so the fill looks flat until
    ''' BackColor1 or BackColor2 is changed.
    ''' </summary>
    Private mBackColor1 As Color = SystemColors.Info
    Private mBackColor2 As Color = SystemColors.Info
    ''' <summary>
    ''' SetDimensions measures with this font and OnPaint draws with it, so the control's size and
    ''' the drawn text stay in step.
    ''' </summary>
    Private mFont As New Font("Arial", 9, FontStyle.Regular)
    Private mTextColor As Color = Color.Black
    Private mBorderColor As Color = Color.Black

    ''' <summary>
    ''' This event hides the inherited MouseDown, and OnMouseDown raises only this one without
    ''' calling the base handler.
    ''' </summary>
    Public Event MouseDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Private Const WM_NCHITTEST As Integer = &H84
    ''' <summary>
    ''' Returned for WM_NCHITTEST so that Windows treats the control as see-through for mouse hit
    ''' testing and sends the input to the window beneath it.
    ''' </summary>
    Private Const HTTRANSPARENT As Integer = CInt(-1)
    Private Const WS_EX_TOOLWINDOW As Integer = &H80
    Private Const WS_EX_NOACTIVATE As Integer = &H8000000
    Private Const WS_EX_TOPMOST As Integer = &H8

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

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' This property shadows the inherited Text rather than overriding it, so code holding the
    ''' control typed as Control or PictureBox reaches the base property and no resize happens.
    ''' </summary>
    Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal Value As String)
            mText = Value
            SetDimensions()
        End Set
    End Property


    Public Property Font() As Font
        Get
            Return mFont
        End Get
        Set(ByVal Value As Font)
            mFont = Value
            SetDimensions()
        End Set
    End Property

    Public Property BackColor1() As System.Drawing.Color
        Get
            Return mBackColor1
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mBackColor1 = Value
        End Set
    End Property

    Public Property BackColor2() As Color
        Get
            Return mBackColor2
        End Get
        Set(ByVal Value As Color)
            mBackColor2 = Value
        End Set
    End Property

    Public Property BorderColor() As Color
        Get
            Return mBorderColor
        End Get
        Set(ByVal Value As Color)
            mBorderColor = Value
        End Set
    End Property

    Public Property TextColor() As Color
        Get
            Return mTextColor
        End Get
        Set(ByVal Value As Color)
            mTextColor = Value
        End Set
    End Property


    ''' <summary>
    ''' Measures mText in mFont on a scratch 200x200 bitmap, which is needed only for its Graphics,
    ''' and sizes the control to the text plus 5 pixels each way. For example, a measured 120.4 x
    ''' 14.6 gives Width 125 and Height 20 after the Single-to-Integer rounding.
    ''' </summary>
    Private Sub SetDimensions()
        Dim bit As New Bitmap(200, 200)
        Dim Graph As Graphics = Graphics.FromImage(bit)
        Dim sizeString As SizeF = Graph.MeasureString(Me.mText, mFont)
        Me.Width = sizeString.Width + 5
        Me.Height = sizeString.Height + 5
        Graph.Dispose()
        bit.Dispose()
        Invalidate()
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim Params As CreateParams = MyBase.CreateParams
            ' The three values are WS_EX_TOPMOST, WS_EX_TOOLWINDOW and WS_EX_NOACTIVATE, so the
            ' box stays above other windows, has no taskbar button and takes no focus when shown.
            Params.ExStyle = Params.ExStyle Or &H8 Or &H80 Or &H8000000
            ' The parent is read from MotherIntPtr each time the handle is created, so that handle
            ' must be set before the control's Handle is first used.
            Params.Parent = Selrazo.Config.Déclarations.MotherIntPtr
            ' With no parent window the tip is a pop-up (WS_POPUP in place of WS_CHILD) placed in screen
            ' coordinates; with one, a child of that window.
            If Params.Parent = IntPtr.Zero Then Params.Style = Params.Style And Not &H40000000 Or &H80000000
            Return Params
        End Get
    End Property

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_NCHITTEST Then
            m.Result = New IntPtr(HTTRANSPARENT)
        Else
            MyBase.WndProc(m)
        End If
    End Sub


    Public Sub AffichageFlottant()
        '*** Conditional show 
        If (Me.Handle.Equals(IntPtr.Zero)) Then
            'Need to force the creation of the handle
            Me.CreateControl()
        End If
        Show()
        ' Control.FromHandle gives the WinForms control that owns MotherIntPtr, and BringToFront
        ' then lifts the box above its new siblings.
        Parent = Control.FromHandle(Selrazo.Config.Déclarations.MotherIntPtr) : BringToFront()
    End Sub
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)
        Dim Dessin As Graphics = pe.Graphics
        ' The rectangle is one pixel smaller than the client area because DrawRectangle spans
        ' Width+1 pixels, which keeps the right and bottom border lines inside the visible area.
        Dim Rct As New RectangleF(0, 0, Me.Width - 1, Me.Height - 1)
        Dim BrushFond As New Drawing2D.LinearGradientBrush(Rct, mBackColor1, mBackColor2, Drawing2D.LinearGradientMode.Vertical)
        ' Sets a bell-shaped blend that peaks at the middle, giving BackColor1 at the top and
        ' bottom edges and BackColor2 in full at the vertical centre.
        BrushFond.SetSigmaBellShape(0.5F, 1)
        Dessin.FillRectangle(BrushFond, Rct)
        BrushFond.Dispose()
        Dim PenBord As New Pen(mBorderColor)
        Dessin.DrawRectangle(PenBord, Rectangle.Round(Rct))
        PenBord.Dispose()
        Dim BrushTexte As New SolidBrush(mTextColor)
        Dim sf As New StringFormat
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Near
        Dessin.DrawString(mText, mFont, BrushTexte, Rct, sf)
        sf.Dispose()
        BrushTexte.Dispose()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent MouseDown(Me, e)
    End Sub

End Class
