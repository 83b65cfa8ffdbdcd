' Stand-in for the third-party LoadingCircle control (not served by any package registry), used by
' the waiting screen of 012 (Waiting.Designer.vb): a ring of spokes turning while Active is True.
' Only the members the program calls: Active, Color, StylePreset, StylePresets.
Public Class LoadingCircle
    Inherits Control

    Public Enum StylePresets
        MacOSX
        Firefox
        IE7
        Custom
    End Enum

    Private WithEvents mTimer As New Timer With {.Interval = 100}
    Private mSpokes As Integer = 24
    Private mInnerRadius As Integer = 8
    Private mOuterRadius As Integer = 9
    Private mThickness As Integer = 4
    Private mStep As Integer

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor Or
                 ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Public Property Color As Color = Color.DarkGray

    Public Property Active As Boolean
        Get
            Return mTimer.Enabled
        End Get
        Set(ByVal value As Boolean)
            mTimer.Enabled = value
            Invalidate()
        End Set
    End Property

    Private mStylePreset As StylePresets = StylePresets.Custom
    Public Property StylePreset As StylePresets
        Get
            Return mStylePreset
        End Get
        Set(ByVal value As StylePresets)
            mStylePreset = value
            Select Case value
                Case StylePresets.MacOSX : mSpokes = 12 : mInnerRadius = 5 : mOuterRadius = 11 : mThickness = 2
                Case StylePresets.Firefox : mSpokes = 9 : mInnerRadius = 6 : mOuterRadius = 7 : mThickness = 4
                Case StylePresets.IE7 : mSpokes = 24 : mInnerRadius = 8 : mOuterRadius = 9 : mThickness = 4
            End Select
            Invalidate()
        End Set
    End Property

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        mStep = (mStep + 1) Mod mSpokes
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Not Active Then Return
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim cx As Single = Width / 2.0F, cy As Single = Height / 2.0F
        For i As Integer = 0 To mSpokes - 1
            ' The spoke at the current step is the darkest; the ones behind it fade out.
            Dim age As Integer = (mStep - i + mSpokes) Mod mSpokes
            Dim alpha As Integer = CInt(255 * (mSpokes - age) / mSpokes)
            Dim a As Double = 2 * Math.PI * i / mSpokes
            Using p As New Pen(Drawing.Color.FromArgb(alpha, Color), mThickness)
                p.StartCap = Drawing2D.LineCap.Round : p.EndCap = Drawing2D.LineCap.Round
                e.Graphics.DrawLine(p, cx + CSng(mInnerRadius * Math.Cos(a)), cy + CSng(mInnerRadius * Math.Sin(a)),
                                    cx + CSng((mInnerRadius + mOuterRadius) * Math.Cos(a)), cy + CSng((mInnerRadius + mOuterRadius) * Math.Sin(a)))
            End Using
        Next
    End Sub
End Class
