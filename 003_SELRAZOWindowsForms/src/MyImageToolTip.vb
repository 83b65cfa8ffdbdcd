' Shows a preview of an image file in a floating, non-activating, topmost tool window. Setting
' ImageFile or MaxSize sizes the control so the image's longer side equals MaxSize while keeping
' its aspect ratio. OnPaint reloads the file on every paint, stretches it over the control and
' draws a black border. Both steps do nothing when the file does not exist. AffichageFlottant
' shows the window and reparents it under MotherIntPtr, and hit tests answer HTTRANSPARENT.
Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports System.Drawing.Imaging

''' <summary>
''' Un PictureBox pouvant avec un Handle indépendant des Parents
''' </summary>
''' <remarks></remarks>
Public Class MyImageToolTip
    Inherits PictureBox

#Region "Variables"
    Private mImageFile As String
    ''' <summary>
    ''' Length in pixels of the longer side of the displayed image; the default is 200.
    ''' </summary>
    Private mMaxSize As Integer = 200
#End Region

    Private Const WM_NCHITTEST As Integer = &H84
    Private Const HTTRANSPARENT As Integer = (-1)
    Private Const WS_EX_TOOLWINDOW As Integer = &H80
    Private Const WS_EX_NOACTIVATE As Integer = &H8000000
    Private Const WS_EX_TOPMOST As Integer = &H8

    Private Declare Function SetParent Lib "user32" (ByVal hWndChild _
                                           As IntPtr, ByVal hWndNewParent As IntPtr) As Integer
    Private Declare Function ShowWindow Lib "user32" (ByVal hWnd As IntPtr, _
                                          ByVal nCmdShow As Integer) As Integer

    '----------------------------------------------
    Sub New()
        '----------------------------------------------
        Me.InitializeComponent()
    End Sub

    '----------------------------------------------
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        '----------------------------------------------
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer

    '----------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '----------------------------------------------
        Me.components = New System.ComponentModel.Container
    End Sub

#Region "Properties"

    Public Property ImageFile() As String
        Get
            Return mImageFile
        End Get
        Set(ByVal Value As String)
            mImageFile = Value
            SetDimensions()
        End Set
    End Property

    Public Property MaxSize() As Integer
        Get
            Return mMaxSize
        End Get
        Set(ByVal Value As Integer)
            mMaxSize = Value
            SetDimensions()
        End Set
    End Property
#End Region

    '----------------------------------------------
    Private Sub SetDimensions()
        '----------------------------------------------

        If File.Exists(mImageFile) = False Then Exit Sub

        ' A missing file leaves the size unchanged. The bitmap is loaded only to read its
        ' dimensions and is disposed at once, which also frees the file it was opened from. A file
        ' that is not a readable image makes the constructor throw to the setter's caller.
        Dim Bmp As Bitmap = New Bitmap(mImageFile)

        ' Landscape images fix the width, and all others, squares included, fix the height. With
        ' MaxSize 200, 800×400 gives 200×100 and 300×600 gives 100×200. The division is in
        ' floating point and rounds on assignment, so 333×1000 gives a width of 67.
        If Bmp.Width > Bmp.Height Then
            Me.Width = mMaxSize
            Me.Height = Bmp.Height * mMaxSize / Bmp.Width
        Else
            Me.Width = Bmp.Width * mMaxSize / Bmp.Height
            Me.Height = mMaxSize
        End If
        Bmp.Dispose()

        Invalidate()       'force le Dessin
    End Sub

#Region "Definition des paramètres du control"
    '----------------------------------------------
    'Rendre indépendant des Parents si besoin.
    '----------------------------------------------
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams

            ' The window is never activated when shown, has no taskbar button, stays topmost, and
            ' is created with MotherIntPtr as its parent window.
            cp.ExStyle = cp.ExStyle Or WS_EX_NOACTIVATE Or WS_EX_TOOLWINDOW Or WS_EX_TOPMOST
            cp.Parent = MotherIntPtr
            Return cp
        End Get
    End Property

    '----------------------------------------------
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        '----------------------------------------------
        If m.Msg = WM_NCHITTEST Then
            ' Every hit test answers HTTRANSPARENT, so mouse input goes to the window beneath
            ' within the same thread.
            m.Result = New IntPtr(HTTRANSPARENT)
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    '----------------------------------------------
    Public Sub AffichageFlottant()
        '----------------------------------------------
        If Me.Handle.Equals(IntPtr.Zero) Then
            Me.CreateControl()
        End If
        ' These are Win32 calls only, so the managed Parent property does not follow this
        ' reparenting.
        ShowWindow(Me.Handle, &H1)
        SetParent(Me.Handle, MotherIntPtr)
    End Sub

#End Region

    '----------------------------------------------
    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        '----------------------------------------------
        MyBase.OnPaint(pe)

        If File.Exists(mImageFile) = False Then Exit Sub

        Dim Painter As Graphics = pe.Graphics
        ' The image is loaded again on each paint and disposed straight after drawing. It is
        ' stretched to the control's current size, which SetDimensions gave the image's aspect
        ' ratio.
        Dim Bmp As Bitmap = New Bitmap(mImageFile)
        Painter.DrawImage(Bmp, 0, 0, Me.Width, Me.Height)
        Bmp.Dispose()

        Dim rf As RectangleF

        ' The rectangle is one pixel less in each dimension, so the border's right and bottom
        ' edges stay inside the control.
        rf = New RectangleF(0, 0, Me.Width - 1, Me.Height - 1)

        'Dessine le Border
        Dim Bpen As New System.Drawing.Pen(Drawing.Color.Black)
        Painter.DrawRectangle(Bpen, Rectangle.Round(rf))
        Bpen.Dispose()

    End Sub

    ''' <summary>
    ''' Shadows the base MouseDown event. OnMouseDown raises this event with the tip as sender and
    ''' skips the base method, so handlers attached through the base Control type are not run.
    ''' </summary>
    Public Shadows Event MouseDown(ByVal Sender As Object, ByVal e As MouseEventArgs)

    '----------------------------------------------
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        '----------------------------------------------
        RaiseEvent MouseDown(Me, e)
    End Sub

End Class
