Imports System.Runtime.InteropServices
''' <summary>
''' Cette classe est une ProgressBar dotée d'un label pour donner ainsi un texte descriptif
''' de ce qui est en cours de traitement.
''' </summary>
''' <remarks></remarks>
Partial Public Class MyProgressBarToolTip : Inherits System.Windows.Forms.Panel

    Private Const WS_EX_TOOLWINDOW As Integer = &H80
    Private Const WS_EX_NOACTIVATE As Integer = &H8000000
    Private Const WS_EX_TOPMOST As Integer = &H8

    Private Const WM_NCHITTEST As Integer = &H84
    Private Const HTTRANSPARENT As Integer = CInt(-1)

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
        '
        ' Requis pour la prise en charge du Concepteur
        '
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Valeur maximum que peut prendre la progressbar
    ''' </summary>
    Public Property Maximum() As Integer
        Get
            Return PB.Maximum
        End Get
        Set(ByVal Value As Integer)
            PB.Maximum = Value
        End Set
    End Property
    ''' <summary>
    ''' Valeur la plus basse que peut prendre la progressbar
    ''' </summary>
    Public Property Minimum() As Integer
        Get
            Return PB.Minimum
        End Get
        Set(ByVal Value As Integer)
            PB.Minimum = Value
        End Set
    End Property

    ''' <summary>
    ''' Pourcentage d'accroissement de la prograss bar
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return PB.Value
        End Get
        Set(ByVal Value As Integer)
            ' ProgressBar rejects a value outside Minimum..Maximum with
            ' ArgumentOutOfRangeException. The Designer range is 0..10.
            PB.Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Forcer l'incrémentation de la progressbar prédéfinie par le parametre Step
    ''' </summary>
    Public Property PBStep() As Integer
        Get
            Return PB.Step
        End Get
        Set(ByVal Value As Integer)
            PB.Step = Value
        End Set
    End Property
    ''' <summary>
    ''' Message a afficher durant le traitement
    ''' </summary>
    Public Property InfoText() As String
        Get
            Return Lab.Text
        End Get
        Set(ByVal Value As String)
            ' The caption is kept in Lab.Text. A PictureBox does not draw its own Text, so
            ' Lab_Paint renders it.
            Lab.Text = Value
            Lab.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Forcer l'incrémentation de la progressbar
    ''' </summary>
    Public Sub PerformStep()
        ' Adds PB.Step to the value, clamped to Maximum.
        PB.PerformStep()
    End Sub
    ''' <summary>
    ''' augmente la valeur de progression de la valeur passée en parametre
    ''' </summary>
    ''' <param name="Value">Nombre d'incrémentation de la progressbar</param>
    Public Sub Incremente(ByVal Value As Integer)
        ' The value may be negative. The result is clamped to Minimum..Maximum rather than
        ' throwing.
        PB.Increment(Value)
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim Params As CreateParams = MyBase.CreateParams
            ' Same extended styles as the other floating tips: topmost, tool window, no
            ' activation. The owner is MotherIntPtr.
            Params.ExStyle = Params.ExStyle Or &H8 Or &H80 Or &H8000000
            Params.Parent = Selrazo.Config.Déclarations.MotherIntPtr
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

    ''' <summary>
    ''' affiche la barre de progression en mode flottant au dessus de toutes les fenêtres Windows
    ''' </summary>
    Public Sub affichageFlottant()
        '*** Conditional show 
        If (Me.Handle.Equals(IntPtr.Zero)) Then
            'Need to force the creation of the handle
            Me.CreateControl()
        End If
        ' 5 is SW_SHOW, unlike the 1 (SW_SHOWNORMAL) used by the tooltip classes.
        ShowWindow(Me.Handle, 5)
        SetParent(Me.Handle, Selrazo.Config.Déclarations.MotherIntPtr)
    End Sub

    ''' <summary>
    ''' Only re-pins the children: the caption at (1,1) and the bar at y=21, directly under the 20
    ''' px caption. Their sizes stay as the Designer set them.
    ''' </summary>
    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        MyBase.OnResize(eventargs)
        Lab.Location = New Point(1, 1)
        PB.Location = New Point(1, 21)
    End Sub

    Private Sub Lab_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Lab.Paint
        Dim gr As Graphics = e.Graphics
        ' Insets 2 px on every side. The 400x20 Designer caption gives a 396x16 text box at (2,2).
        Dim rct As New RectangleF(2, 2, Lab.Width - 4, Lab.Height - 4)
        Dim brushFond As New SolidBrush(Lab.BackColor)
        gr.FillRectangle(brushFond, rct)
        brushFond.Dispose()
        Dim BrushTexte As New SolidBrush(Lab.ForeColor)
        Dim sf As New StringFormat
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Near
        ' Draws with the panel's Font, not Lab.Font.
        gr.DrawString(Lab.Text, Me.Font, BrushTexte, rct, sf)
        sf.Dispose()
        BrushTexte.Dispose()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)

    End Sub

End Class
