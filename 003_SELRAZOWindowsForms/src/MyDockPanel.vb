' A side panel that folds down to a narrow vertical tab and opens again to a stored width, driven
' by four timers. Reduit and Agrandit set the direction and start mTimer, whose ticks move Width
' toward mMinWidth or mMaxWidth, then hide or show the child controls and raise AfterReduit or
' AfterAgrandit. When unpinned, leaving the panel starts a one-second timer that folds it, and
' hovering the folded tab for 200 ms opens it again. The mouse handlers hit-test the title-bar
' buttons with the same right-edge offsets that DrawBarreTitre draws them at. Throughout, Width =
' mMinWidth is the test for "folded", in both painting and mouse handling.
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Math

Partial Public Class MyDockPanel

    Inherits Panel
#Region "Déclaration"
    Private mDock As DockStyle = DockStyle.None
    ''' <summary>
    ''' Animation timer for folding and opening; mModeDeroulant tells each tick which way to go.
    ''' </summary>
    Private WithEvents mTimer As Timer
    ''' <summary>
    ''' Delay before an unpinned panel folds after the pointer leaves; OnMouseEnter and
    ''' ControlMouseEnter stop it, so coming back within a second cancels the fold.
    ''' </summary>
    Private WithEvents mTimerLeave As Timer
    ''' <summary>
    ''' Runs while an arrow button is held down and changes Width by 1 px per tick; OnMouseUp stops
    ''' it.
    ''' </summary>
    Private WithEvents mTimerWidth As Timer
    ''' <summary>
    ''' Hover delay on the folded tab before Agrandit is called.
    ''' </summary>
    Private WithEvents mTimerEnterButton As Timer
    ''' <summary>
    ''' Pinned state: while True the panel stays open when the pointer leaves; clicking the pin
    ''' toggles it.
    ''' </summary>
    Private IsEpingle As Boolean = True
    ''' <summary>
    ''' This flag and the three below are reset on every mouse move, then at most one is set; the
    ''' Draw routines read them to highlight the hovered button.
    ''' </summary>
    Private IsOnCroix As Boolean = False
    Private IsOnEpingle As Boolean = False
    Private IsOnReduit As Boolean = False
    Private IsOnAgrandit As Boolean = False

    Private Enum EtatBarre
        Reduit
        Agrandit
    End Enum

    ''' <summary>
    ''' Direction that mTimer_Tick animates in.
    ''' </summary>
    Private mModeDeroulant As EtatBarre = EtatBarre.Agrandit
    ''' <summary>
    ''' Width to open to; OnMouseMove copies the current width here whenever the panel is open, and
    ''' Reduit saves it before folding.
    ''' </summary>
    Private mMaxWidth As Integer = 200
    ''' <summary>
    ''' Folded width; mTimer_Tick snaps to it exactly so that the equality tests in OnPaint and the
    ''' mouse handlers hold.
    ''' </summary>
    Private mMinWidth As Integer = 20

    Public mIcon As Image

    ''' <summary>
    ''' True while mTimer animates; OnResize skips relayout and the tab ignores hover clicks
    ''' meanwhile.
    ''' </summary>
    Private DeroulementEnCours As Boolean = False
    ''' <summary>
    ''' Set by OnMouseDown on the widen or narrow arrow, and cleared on mouse-up; only one is set at
    ''' a time.
    ''' </summary>
    Private ElargissementEnCours As Boolean = False
    Private RetrecissementEnCours As Boolean = False
    Private IsDeroulant As Boolean = False

    Public InfoTip As New MyPBoxToolTip()

#End Region

    Public Event AfterReduit(ByVal Sender As Object)
    Public Event AfterAgrandit(ByVal Sender As Object)

    Public Sub New()
        MyBase.New()
        ' Double buffering plus AllPaintingInWmPaint keeps the repeated Invalidate calls from the
        ' timers from flickering; ResizeRedraw repaints on each width step.
        SetStyle(ControlStyles.ResizeRedraw Or _
                 ControlStyles.UserPaint Or _
                 ControlStyles.ContainerControl Or ControlStyles.Selectable Or _
                 ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.DoubleBuffer, True)

        MyBase.Text = "Barre d'outils"
        mTimer = New Timer
        mTimer.Interval = 1
        mTimer.Enabled = False

        mTimerLeave = New Timer
        mTimerLeave.Interval = 1000
        mTimerLeave.Enabled = False

        mTimerWidth = New Timer
        mTimerWidth.Interval = 1
        mTimerWidth.Enabled = False

        mTimerEnterButton = New Timer
        mTimerEnterButton.Interval = 200
        mTimerEnterButton.Enabled = False

        ' The tooltip gets a smaller 7-point font in the same family.
        InfoTip.Font = New Font(InfoTip.Font.FontFamily, 7, FontStyle.Regular)

    End Sub

    ''' <summary>
    ''' Shadowed so that changing the caption repaints the title bar or tab, both drawn by OnPaint.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("")> _
    Public Shadows Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Only sets the width the next Agrandit opens to; the current Width is left unchanged.
    ''' </summary>
    Public WriteOnly Property ChangeWidth() As Integer
        Set(ByVal Value As Integer)
            mMaxWidth = Value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("")> _
    Public Property Image() As Image
        Get
            Return mIcon
        End Get
        Set(ByVal Value As Image)
            mIcon = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Agrandit calls this before the animation starts, so the children appear as the panel widens.
    ''' </summary>
    Private Sub AfficheControls()
        For Each C As Control In Me.Controls
            C.Visible = True
        Next
    End Sub

    ''' <summary>
    ''' Called only once a fold has finished, so the children stay visible while the panel narrows.
    ''' </summary>
    Private Sub CacheControls()
        For Each C As Control In Me.Controls
            C.Visible = False
        Next

    End Sub

    ''' <summary>
    ''' Saves the current width as the width to return to, then folds it.
    ''' </summary>
    Public Sub Reduit()
        DeroulementEnCours = True
        InfoTip.Visible = False
        mModeDeroulant = EtatBarre.Reduit
        mMaxWidth = Me.Width
        mTimer.Start()
    End Sub

    Public Sub Agrandit()
        DeroulementEnCours = True
        mModeDeroulant = EtatBarre.Agrandit
        AfficheControls()
        mTimer.Start()
    End Sub

    ''' <summary>
    ''' Steps run only while IsDeroulant is True; otherwise the first tick snaps straight to the
    ''' target. From 205 a fold steps 185, …, 25, 5, and the next tick sets 20; an opening from 20
    ''' to 205 reaches 220 and then snaps back to 205.
    ''' </summary>
    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimer.Tick
        Select Case mModeDeroulant

            Case EtatBarre.Agrandit
                If Me.Width < mMaxWidth And IsDeroulant Then
                    Me.Width += 20
                    Me.Invalidate()
                Else
                    ' Snapping corrects any overshoot from the 20 px steps, so later Width =
                    ' mMaxWidth checks in OnMouseUp succeed.
                    Me.Width = mMaxWidth
                    DeroulementEnCours = False
                    mTimer.Stop()
                    Me.Invalidate()

                    RaiseEvent AfterAgrandit(Me)
                End If

            Case EtatBarre.Reduit
                If Me.Width > mMinWidth And IsDeroulant Then
                    Me.Width -= 20
                    Me.Invalidate()
                Else
                    Me.Width = mMinWidth
                    DeroulementEnCours = False
                    CacheControls()
                    mTimer.Stop()
                    Me.Invalidate()
                    RaiseEvent AfterReduit(Me)
                End If
        End Select


    End Sub

    Private Sub mTimerLeave_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerLeave.Tick
        mTimerLeave.Stop()
        ' Skips the fold if the panel is already folded.
        If Me.Width <> mMinWidth Then
            Reduit()
        End If
    End Sub

    Private Sub mTimerEnterButton_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerEnterButton.Tick
        mTimerEnterButton.Stop()
        ' An animation already running takes priority over the hover.
        If DeroulementEnCours Then
        Else
            Agrandit()
        End If
    End Sub

    ''' <summary>
    ''' Narrowing stops at 3 × mMinWidth (60 px with the initial 20); widening stops 3 × mMinWidth
    ''' short of the parent's width. The timer keeps ticking at the limit until the mouse button is
    ''' released.
    ''' </summary>
    Private Sub mTimerWidth_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mTimerWidth.Tick
        If RetrecissementEnCours Then
            If Me.Width > 3 * mMinWidth Then
                Me.Width -= 1
                Me.Invalidate()
            End If
        ElseIf ElargissementEnCours Then
            If Me.Width < Parent.Width - 3 * mMinWidth Then
                Me.Width += 1
                Me.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Places the child below the 20 px title bar. Its MouseEnter is hooked because moving onto a
    ''' child raises MouseLeave on the panel, which would otherwise start the fold timer.
    ''' </summary>
    Public Sub AddFillControl(ByVal c As Control)
        c.Top = 20
        c.Left = 0
        c.Height = Me.Height - 20
        c.Width = Me.Width
        Me.Controls.Add(c)
        AddHandler c.MouseEnter, AddressOf Me.ControlMouseEnter
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' At the folded width only the rotated tab is drawn; at any other width the title bar is
        ' drawn.
        If Me.Width = mMinWidth Then
            DrawButton(e.Graphics)
        Else
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            DrawBarreTitre(e.Graphics)
        End If

    End Sub

    ''' <summary>
    ''' Paints the 20 px caption strip. The text starts 4 px in, or 25 px when an icon is drawn at
    ''' (4,2). The buttons sit at fixed offsets from the right edge, and these must match the hit
    ''' rectangles in OnMouseMove, OnMouseDown and OnMouseUp.
    ''' </summary>
    Private Sub DrawBarreTitre(ByVal g As Graphics)

        Dim Brush1 As New SolidBrush(SystemColors.ActiveCaption)
        Dim Brush2 As New SolidBrush(SystemColors.ActiveCaptionText)
        Dim Pen As New Pen(SystemColors.ControlDark)
        Dim R As New RectangleF(0, 0, Me.Width, 20)

        g.FillRectangle(Brush1, R)
        g.DrawRectangle(Pen, Rectangle.Round(R))

        If mIcon Is Nothing Then
            R.Offset(4, 0)
        Else
            R.Offset(25, 0)
            g.DrawImage(mIcon, 4, 2)
        End If

        Dim SF As New StringFormat
        SF.LineAlignment = StringAlignment.Center
        SF.Alignment = StringAlignment.Near

        g.DrawString(Text, Me.Font, Brush2, R, SF)
        SF.Dispose()

        ' Close cross in the rightmost 20 px, then the pin, then the two 10 px arrows starting at
        ' Width - 70.
        R = New RectangleF(Width - 20, 3, 14, 14)
        DrawCroix(g, R)

        R = New RectangleF(Width - 40, 3, 14, 14)
        DrawEpingle(g, R)

        R = New RectangleF(Width - 70, 3, 10, 14)
        DrawTriangles(g, R)

        Pen.Dispose()
        Brush1.Dispose()
        Brush2.Dispose()

    End Sub

    Private Sub DrawCroix(ByVal g As Graphics, ByVal R As RectangleF)
        Dim State As GraphicsState = g.Save

        ' Moving the origin to the box centre lets every line be written as ± fractions of the box
        ' size.
        g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)

        Dim Pen As New Pen(SystemColors.ActiveCaptionText, 2)
        Pen.StartCap = LineCap.Round
        Pen.EndCap = LineCap.Round

        Dim Pen2 As New Pen(Color.Black, 2)
        ' On hover, draws a frame with light top and left edges and black bottom and right edges.
        If IsOnCroix Then
            g.DrawLine(Pen, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
            g.DrawLine(Pen, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)
            g.DrawLine(Pen2, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
            g.DrawLine(Pen2, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)
        End If
        ' The two diagonals span 60% of the box (±0.3) each way.
        g.DrawLine(Pen, CSng(-0.3 * R.Width), CSng(-0.3 * R.Height), CSng(0.3 * R.Width), CSng(0.3 * R.Height))
        g.DrawLine(Pen, CSng(-0.3 * R.Width), CSng(0.3 * R.Height), CSng(0.3 * R.Width), CSng(-0.3 * R.Height))

        Pen.Dispose()
        Pen2.Dispose()
        g.Restore(State)
    End Sub

    ''' <summary>
    ''' The pin: upright while the panel is pinned, on its side once unpinned (the panel then folds
    ''' when the pointer leaves it), framed like the cross while the pointer is on it.
    ''' </summary>
    Private Sub DrawEpingle(ByVal g As Graphics, ByVal R As RectangleF)
        Dim State As GraphicsState = g.Save
        g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
        Dim Pen As New Pen(SystemColors.ActiveCaptionText, 1)
        If IsOnEpingle Then g.DrawRectangle(Pen, -R.Width / 2, -R.Height / 2, R.Width, R.Height)
        ' The rotation is applied after the hover frame, so only the pin glyph turns.
        If Not IsEpingle Then g.RotateTransform(90)
        g.DrawRectangle(Pen, -0.2F * R.Width, -0.4F * R.Height, 0.4F * R.Width, 0.4F * R.Height)
        g.DrawLine(Pen, -0.35F * R.Width, 0, 0.35F * R.Width, 0)
        g.DrawLine(Pen, 0, 0, 0, 0.45F * R.Height)
        Pen.Dispose()
        g.Restore(State)
    End Sub

    ''' <summary>
    ''' The arrows that narrow (pointing left, in R) and widen (pointing right, in the 10 px after R)
    ''' the panel, in black while the pointer is on them.
    ''' </summary>
    Private Sub DrawTriangles(ByVal g As Graphics, ByVal R As RectangleF)
        Dim Y As Single = R.Y + R.Height / 2
        Using B As New SolidBrush(If(IsOnReduit, Color.Black, SystemColors.ActiveCaptionText))
            g.FillPolygon(B, New PointF() {New PointF(R.Right - 2, Y - 4), New PointF(R.Right - 2, Y + 4), New PointF(R.X + 2, Y)})
        End Using
        Using B As New SolidBrush(If(IsOnAgrandit, Color.Black, SystemColors.ActiveCaptionText))
            g.FillPolygon(B, New PointF() {New PointF(R.Right + 2, Y - 4), New PointF(R.Right + 2, Y + 4), New PointF(R.Right + R.Width - 2, Y)})
        End Using
    End Sub

    ''' <summary>
    ''' Draws the folded tab with text running down the strip. After translating by 20 and rotating
    ''' 90°, a point (x, y) lands at device (20 - y, x). The rectangle's y range 0 to mMinWidth
    ''' therefore covers the strip's width, and x = 10 starts it 10 px from the top.
    ''' </summary>
    Private Sub DrawButton(ByVal g As Graphics)

        Dim State As GraphicsState = g.Save

        g.TranslateTransform(20, 0)
        g.RotateTransform(90)

        Dim SizeTexte As SizeF
        SizeTexte = g.MeasureString(Text, Font)

        Dim Pen1 As New Pen(SystemColors.ControlDark)
        Dim R As RectangleF
        If Not mIcon Is Nothing Then
            ' 20 extra units make room for the icon, which is drawn at x = 12 while the text is
            ' aligned to the far end.
            R = New RectangleF(10, 0, 20 + SizeTexte.Width + 10, mMinWidth)
        Else
            R = New RectangleF(10, 0, SizeTexte.Width + 10, mMinWidth)
        End If

        g.DrawRectangle(Pen1, Rectangle.Round(R))
        Pen1.Dispose()

        Dim Brush2 As New SolidBrush(SystemColors.ControlDarkDark)

        Dim SF As New StringFormat
        SF.LineAlignment = StringAlignment.Center
        SF.Alignment = StringAlignment.Center

        If Not mIcon Is Nothing Then
            SF.Alignment = StringAlignment.Far
            g.DrawString(Text, Font, Brush2, R, SF)
            ' Centres the icon across the strip: a 16 px icon gets an offset of (20 - 16) / 2 = 2.
            g.DrawImage(mIcon, 12, CInt((mMinWidth - mIcon.Width) / 2))
        Else
            SF.Alignment = StringAlignment.Center
            g.DrawString(Text, Font, Brush2, R, SF)
        End If
        Brush2.Dispose()
        SF.Dispose()
        g.Restore(State)
    End Sub

    Protected Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
        MyBase.OnResize(eventargs)
        ' No relayout while folded or during any animation, so the children are not resized on
        ' every step.
        If Not (DeroulementEnCours Or ElargissementEnCours Or RetrecissementEnCours) AndAlso Me.Width <> mMinWidth Then
            ResizeControls()
        End If
    End Sub

    ''' <summary>
    ''' Children fill the area below the title bar, 4 px narrower than the panel.
    ''' </summary>
    Private Sub ResizeControls()
        For Each C As Control In Me.Controls
            C.Top = 20
            C.Left = 0
            C.Height = Me.Height - 20
            C.Width = Me.Width - 4
        Next
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        InfoTip.Visible = False

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Releasing after an arrow drag commits the new width as the width to open to, then
            ' lays out the children once.
            If ElargissementEnCours Then
                mMaxWidth = Me.Width
                mTimerWidth.Stop()
                ElargissementEnCours = False
                ResizeControls()
            ElseIf RetrecissementEnCours Then
                mMaxWidth = Me.Width
                mTimerWidth.Stop()
                RetrecissementEnCours = False
                ResizeControls()
            Else
                ' If the saved width equals the folded width, for example after folding an already
                ' folded panel, it is reset to 6 × mMinWidth (120 px initially) so that opening
                ' has somewhere to go.
                If mMinWidth = mMaxWidth Then
                    mMaxWidth = 6 * mMinWidth
                End If
                If Me.Width = mMinWidth Then
                    Dim Rect As RectangleF
                    ' The tab's click area is 35 × 100 from y = 5; only points inside the control
                    ' ever arrive here.
                    Rect = New RectangleF(0, 5, 35, 100)
                    If Rect.Contains(e.X, e.Y) And Not DeroulementEnCours Then
                        Agrandit()
                    End If
                ElseIf Me.Width = mMaxWidth Then
                    Dim Croix As RectangleF
                    Croix = New RectangleF(Width - 20, 2, 16, 16)
                    Dim Epine As RectangleF
                    Epine = New RectangleF(Width - 40, 2, 16, 16)
                    ' Unpinning folds the panel at once; pinning again only repaints the upright
                    ' pin.
                    If Epine.Contains(e.X, e.Y) Then
                        If IsEpingle Then
                            IsEpingle = Not IsEpingle
                            Reduit()
                        Else
                            IsEpingle = Not IsEpingle
                            Invalidate()
                        End If
                    ElseIf Croix.Contains(e.X, e.Y) Then
                        ' The cross only hides the panel.
                        Visible = False
                    End If
                End If
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        InfoTip.Visible = False

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' The widen arrow's box starts at Width - 60 and the narrow arrow's at Width - 70, as
            ' drawn by DrawTriangles.
            Dim R As New Rectangle(Width - 60, 2, 10, 16)
            Dim R2 As New Rectangle(Width - 70, 2, 10, 16)
            If R.Contains(e.X, e.Y) Then
                ElargissementEnCours = True
                mTimerWidth.Start()
            ElseIf R2.Contains(e.X, e.Y) Then
                RetrecissementEnCours = True
                mTimerWidth.Start()
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        IsOnEpingle = False
        IsOnReduit = False
        IsOnAgrandit = False
        IsOnCroix = False

        ' Open panel: track the width and pick the hovered button. The tooltip is reshown only
        ' when it is hidden or its text changes, so it does not follow the pointer within one
        ' button.
        If Me.Width <> mMinWidth Then
            mMaxWidth = Me.Width

            Dim MinusBtn As RectangleF
            Dim MaxiBtn As RectangleF
            Dim AgranditBtn As RectangleF
            Dim Epine As RectangleF

            MaxiBtn = New RectangleF(Width - 20, 2, 16, 16)
            Epine = New RectangleF(Width - 40, 2, 16, 16)
            MinusBtn = New RectangleF(Width - 70, 2, 10, 16)
            AgranditBtn = New RectangleF(Width - 60, 2, 10, 16)

            If MaxiBtn.Contains(e.X, e.Y) Then
                IsOnCroix = True
                If InfoTip.Visible And InfoTip.Text = "Fermer" Then
                Else
                    InfoTip.Text = "Fermer"
                    AfficheTip()
                End If

            ElseIf Epine.Contains(e.X, e.Y) Then
                IsOnEpingle = True
                If InfoTip.Visible And InfoTip.Text = "Masquer automatiquement" Then
                Else
                    InfoTip.Text = "Masquer automatiquement"
                    AfficheTip()
                End If

            ElseIf MinusBtn.Contains(e.X, e.Y) Then
                IsOnReduit = True
                If InfoTip.Visible And InfoTip.Text = "Réduire la largeur" Then
                Else
                    InfoTip.Text = "Réduire la largeur"
                    AfficheTip()
                End If

            ElseIf AgranditBtn.Contains(e.X, e.Y) Then
                IsOnAgrandit = True
                If InfoTip.Visible And InfoTip.Text = "Augmenter la largeur" Then
                Else
                    InfoTip.Text = "Augmenter la largeur"
                    AfficheTip()
                End If

            Else
                InfoTip.Visible = False
            End If
            ' Repaints on every move so highlights clear as soon as the pointer leaves a button.
            Invalidate()

        ElseIf Me.Width = mMinWidth Then
            InfoTip.Visible = False
            Dim R As RectangleF
            R = New RectangleF(0, 5, 35, 100)
            If R.Contains(e.X, e.Y) And Not DeroulementEnCours Then
                mTimerEnterButton.Start()
            ElseIf mTimerEnterButton.Enabled Then
                mTimerEnterButton.Stop()
            End If
        End If

    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        ' The fold timer starts only when unpinned and no animation is running.
        If Not IsEpingle Then
            If Not mTimer.Enabled Then
                mTimerLeave.Start()
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        If Not IsEpingle Then
            mTimerLeave.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Public handler attached to children by AddFillControl.
    ''' </summary>
    Public Sub ControlMouseEnter(ByVal Sender As Object, ByVal e As System.EventArgs)
        If Not IsEpingle Then
            mTimerLeave.Stop()
        End If
    End Sub

    Private Sub AfficheTip()
        ' Cursor.Position is in screen coordinates; the tip is placed 20 px below the pointer, and
        ' AffichageFlottant is called only when it is hidden.
        InfoTip.Left = Cursor.Position.X
        InfoTip.Top = Cursor.Position.Y + 20
        If Not InfoTip.Visible Then
            InfoTip.AffichageFlottant()
        End If
    End Sub

End Class
