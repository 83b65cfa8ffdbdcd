' Implements MyDockPanel, a collapsible tool-bar panel that animates between a narrow vertical tab
' and a full-width captioned panel holding child controls, plus a plain double-buffered MyPanel.
' Mouse handlers drive four Windows Forms timers. Resting over the collapsed tab starts a short
' delay before Agrandit, and leaving an unpinned panel starts a longer delay before Reduit. Both
' Agrandit and Reduit step the width by 20 pixels per tick of mTimer until it reaches mMaxWidth or
' mMinWidth. Holding a width triangle in the caption moves the width one pixel per tick until
' mouse-up, which stores the result in mMaxWidth; the flags DeroulementEnCours,
' ElargissementEnCours and RetrecissementEnCours are shared state that keeps OnResize and the
' mouse handlers from relaying out or restarting during these movements.
Imports System.ComponentModel

Partial Public Class MyDockPanel : Inherits Panel

#Region "Champs"

    ''' <summary>
    ''' Direction of the width animation run by mTimer: Reduit collapses toward mMinWidth, Agrandit
    ''' expands toward mMaxWidth.
    ''' </summary>
    Private Enum EtatBarre
        Reduit = 0
        Agrandit = 1
    End Enum
#End Region

#Region "Evènements"

#End Region

#Region "Methodes Privées"

    Public Sub New()

        ' User painting with double buffering and AllPaintingInWmPaint keeps the caption and tab
        ' from flickering while the width changes every tick; ResizeRedraw repaints on every
        ' resize so the glyphs placed from the right edge follow it.
        Me.SetStyle(ControlStyles.Selectable, True)
        Me.SetStyle(ControlStyles.ContainerControl, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)

        MyBase.Text = "Barre d'outils"
        ' mTimer steps the collapse/expand animation; with a 1 ms interval it ticks as fast as the
        ' Windows Forms timer resolution allows.
        mTimer = New Timer
        mTimer.Interval = 1
        mTimer.Enabled = False
        ' mTimerLeave waits one second after the pointer leaves before collapsing, so a brief exit
        ' does not fold the panel.
        mTimerLeave = New Timer
        mTimerLeave.Interval = 1000
        mTimerLeave.Enabled = False
        ' mTimerWidth moves the width one pixel per tick while a width triangle is held down.
        mTimerWidth = New Timer
        mTimerWidth.Interval = 1
        mTimerWidth.Enabled = False
        ' mTimerEnterButton requires the pointer to stay 200 ms over the collapsed tab before the
        ' panel expands.
        mTimerEnterButton = New Timer
        mTimerEnterButton.Interval = 200
        mTimerEnterButton.Enabled = False
        ' InfoTip keeps its font family but drops to 7 points for the small hover hints.
        InfoTip.Font = New System.Drawing.Font(InfoTip.Font.FontFamily, 7.0!, FontStyle.Regular)
    End Sub

    ''' <summary>
    ''' Shadows the base Text so it is serialized by the designer and repaints on change; the value
    ''' is the caption of the title bar and the vertical label of the collapsed tab.
    ''' </summary>
    <DefaultValue("")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Shadows Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            ' Redraw the control. 
            Invalidate()
        End Set
    End Property
    Public WriteOnly Property ChangeWidth() As Integer
        Set(ByVal value As Integer)
            mMaxWidth = Width
        End Set
    End Property
    ''' <summary>
    ''' Icon shown left of the caption and on the collapsed tab; setting it repaints, and a non-null
    ''' icon also shifts the caption text and lengthens the tab frame.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <DefaultValue("")> _
    Public Shadows Property Image() As Image
        Get
            Return mIcon
        End Get
        Set(ByVal value As Image)
            mIcon = value
            ' Redraw the control. 
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Children are shown before expansion starts so they appear during the animation, and
    ''' CacheControls hides them only once a collapse has finished.
    ''' </summary>
    Private Sub AfficheControls()
        For Each c As Control In Controls
            c.Visible = True
        Next
    End Sub
    Private Sub CacheControls()
        For Each c As Control In Controls
            c.Visible = False
        Next
    End Sub
    ''' <summary>
    ''' Before animating, the current width is saved as mMaxWidth unless the panel is already
    ''' collapsed, so the next Agrandit returns to the width the user had.
    ''' </summary>
    Public Sub Reduit()
        DeroulementEnCours = True
        InfoTip.Visible = False
        mModeDeroulant = EtatBarre.Reduit
        If Width <> mMinWidth Then mMaxWidth = Width
        mTimer.Start()
    End Sub
    ''' <summary>
    ''' No width is recorded here; expansion targets whatever mMaxWidth currently holds.
    ''' </summary>
    Public Sub Agrandit()
        DeroulementEnCours = True
        mModeDeroulant = EtatBarre.Agrandit

        AfficheControls()
        mTimer.Start()
    End Sub
	''' <summary>
	''' Each tick moves 20 px toward the target and the else branch snaps to the exact value,
	''' absorbing any overshoot: with mMinWidth 30 and width 145, collapse goes 125, 105, 85, 65,
	''' 45, 25, then the test fails, width becomes 30, children are hidden, the timer stops and
	''' AfterReduit fires. When IsDeroulant is False the first tick jumps straight to the target.
	''' </summary>
	Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimer.Tick
		Select Case mModeDeroulant
			Case EtatBarre.Agrandit
                If Width < mMaxWidth And IsDeroulant Then
                    Width += 20
                    Invalidate()
                Else
                    Width = mMaxWidth
                    DeroulementEnCours = False
                    mTimer.Stop()
                    Invalidate()
                    ' AfterAgrandit is raised after DeroulementEnCours is cleared and the timer
                    ' stopped, so handlers see the panel at rest.
                    RaiseEvent AfterAgrandit(Me)
                End If
            Case EtatBarre.Reduit
                If Width > mMinWidth And IsDeroulant Then
                    Width -= 20
                    Invalidate()
                Else
                    Width = mMinWidth
                    DeroulementEnCours = False
                    CacheControls()
                    mTimer.Stop()
                    Invalidate()
                    RaiseEvent AfterReduit(Me)
                End If
        End Select
	End Sub
	''' <summary>
	''' The leave timer is one-shot: it is stopped before collapsing so Reduit runs once per leave.
	''' </summary>
	Private Sub mTimerLeave_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerLeave.Tick
		mTimerLeave.Stop()
        Reduit()
	End Sub
	''' <summary>
	''' Skipped while an animation is running, so a hover cannot restart one in progress.
	''' </summary>
	Private Sub mTimerEnterButton_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerEnterButton.Tick
		mTimerEnterButton.Stop()
		If Not DeroulementEnCours Then Agrandit()
	End Sub
	''' <summary>
	''' Drag bounds: shrinking stops at three times mMinWidth and growing stops 3 * mMinWidth short
	''' of the parent's width, so a grow drag reads Parent.Width and needs the panel to have a
	''' parent.
	''' </summary>
	Private Sub mTimerWidth_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerWidth.Tick
		If RetrecissementEnCours Then
			If Width > 3 * mMinWidth Then Width -= 1 : Invalidate()
		ElseIf ElargissementEnCours Then
			If Width < Parent.Width - 3 * mMinWidth Then Width += 1 : Invalidate()
		End If
	End Sub
	''' <summary>
	''' Places the control under the 20-pixel caption, filling the rest of the panel, and hooks its
	''' MouseEnter because moving from the panel onto a child raises the panel's MouseLeave;
	''' ControlMouseEnter then cancels the pending auto-collapse.
	''' </summary>
	Public Sub AddFillControl(ByVal c As Control)
		c.Top = 20
		c.Left = 0
		c.Height = Height - 20
		c.Width = Width
        Controls.Add(c)
        AddHandler c.MouseEnter, AddressOf ControlMouseEnter
	End Sub

    ''' <summary>
    ''' Exactly mMinWidth means the collapsed tab; any other width, including mid-animation, draws
    ''' the full caption.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If Width = mMinWidth Then
            DrawButton(e.Graphics)
        Else
            ' Enable anti-alias for better appearance. 
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            DrawBarreTitre(e.Graphics)
        End If
    End Sub

    ''' <summary>
    ''' Draws the 20-pixel caption strip across the full width with, from the right edge, the close
    ''' cross at Width-20, the pin at Width-40 and the triangles from Width-70, matching the hit
    ''' boxes in the mouse handlers.
    ''' </summary>
    Private Sub DrawBarreTitre(ByVal g As Graphics)

        ' Declare resources for drawing. 
        Dim BackgroundBrush As New SolidBrush(SystemColors.ActiveCaption)
        Dim TextBrush As New SolidBrush(SystemColors.ActiveCaptionText)
        Dim BorderPen As New Pen(SystemColors.ControlDark)

        ' Draw background and border for the label. 
        Dim RectBarreTitre As New RectangleF(0, 0, Width, 20)
        g.FillRectangle(BackgroundBrush, RectBarreTitre)
        g.DrawRectangle(BorderPen, Rectangle.Round(RectBarreTitre))

        'L'icone du panneau
        If mIcon Is Nothing Then
            ' The text rectangle moves right 4 px, or 25 px to clear the icon drawn 4 px in from
            ' the left.
            RectBarreTitre.Offset(4, 0)
        Else
            RectBarreTitre.Offset(25, 0)
            g.DrawImage(mIcon, 4, 2)
        End If

        ' Draw the text caption. 
        Dim DrawFormat As New StringFormat()
        DrawFormat.LineAlignment = StringAlignment.Center
        DrawFormat.Alignment = StringAlignment.Near
        g.DrawString(Text, Font, TextBrush, RectBarreTitre, DrawFormat)
        DrawFormat.Dispose()

        'Drawing de la croix
        Dim RectClosing As New RectangleF(Width - 20, 3, 14, 14)
        DrawCroix(g, RectClosing)
        Dim RectEpingle As New RectangleF(Width - 40, 3, 14, 14)
        DrawEpingle(g, RectEpingle)
        Dim RectTriangle As New RectangleF(Width - 70, 3, 10, 14)
		DrawTriangles(g, RectTriangle)

        BorderPen.Dispose()
        BackgroundBrush.Dispose()
        TextBrush.Dispose()

    End Sub

    ''' <summary>
    ''' Moves the origin to the centre of R and draws the cross there; its diagonals reach ±0.3 of
    ''' R, so a 14x14 box gives strokes from -4.2 to 4.2.
    ''' </summary>
    Private Sub DrawCroix(ByVal g As Graphics, ByVal R As RectangleF)
        ' Save the graphics state. 
        Dim DefaultState As Drawing2D.GraphicsState
        DefaultState = g.Save()

        g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
        Dim Pen1 As New Pen(SystemColors.ActiveCaptionText, 2)
        Pen1.StartCap = Drawing2D.LineCap.Round
        Pen1.EndCap = Drawing2D.LineCap.Round

        Dim Pen2 As New Pen(Color.Black, 2)
        'Ombre de la croix
		If IsOnCroix Then
			g.DrawLine(Pen1, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
			g.DrawLine(Pen1, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)
			g.DrawLine(Pen2, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
			g.DrawLine(Pen2, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)
		End If
		'La Croix
        g.DrawLine(Pen1, -0.3F * R.Width, -0.3F * R.Height, 0.3F * R.Width, 0.3F * R.Height)
        g.DrawLine(Pen1, -0.3F * R.Width, 0.3F * R.Height, 0.3F * R.Width, -0.3F * R.Height)

        Pen1.Dispose()
        Pen2.Dispose()
        ' Restore the default graphis state. 
        g.Restore(DefaultState)

    End Sub

    ''' <summary>
    ''' Draws the collapsed tab with the text running downward: translating 20 px then rotating 90
    ''' degrees maps a point (x, y) to screen (20 - y, x), so the frame's length runs down the
    ''' control starting 10 px from the top and its mMinWidth thickness extends leftward from x =
    ''' 20.
    ''' </summary>
    Private Sub DrawButton(ByVal g As Graphics)

        ' Save the graphics state. 
        Dim DefaultState As Drawing2D.GraphicsState
        DefaultState = g.Save()

        g.TranslateTransform(20.0, 0.0)
        g.RotateTransform(90.0)

        Dim TextSize As SizeF = g.MeasureString(Text, Font)
        Dim BorderPen As New Pen(SystemColors.ControlDark)
        Dim RectGroupBox As RectangleF
        If Not mIcon Is Nothing Then
            ' With an icon the frame is 20 px longer and the text is aligned to its far end,
            ' leaving room for the icon at x 12, centred across the tab's thickness.
            RectGroupBox = New RectangleF(10, 0, 20 + TextSize.Width + 10, mMinWidth)
        Else
            RectGroupBox = New RectangleF(10, 0, TextSize.Width + 10, mMinWidth)
        End If
        g.DrawRectangle(BorderPen, Rectangle.Round(RectGroupBox))
        BorderPen.Dispose()


        Dim TextBrush As New SolidBrush(SystemColors.ControlDarkDark)

        ' Draw the text caption. 
        Dim DrawFormat As New StringFormat()
        DrawFormat.LineAlignment = StringAlignment.Center
		DrawFormat.Alignment = StringAlignment.Center
		If Not mIcon Is Nothing Then
			DrawFormat.Alignment = StringAlignment.Far
			g.DrawString(Text, Font, TextBrush, RectGroupBox, DrawFormat)
			g.DrawImage(mIcon, 12, CInt((mMinWidth - mIcon.Width) / 2))
		Else
			DrawFormat.Alignment = StringAlignment.Center
			g.DrawString(Text, Font, TextBrush, RectGroupBox, DrawFormat)
		End If

		TextBrush.Dispose()

        DrawFormat.Dispose()
        ' Restore the default graphis state. 
        g.Restore(DefaultState)

    End Sub

	''' <summary>
	''' Children are relaid out only when the panel is expanded and at rest; during animations and
	''' width drags they keep their size, and OnMouseUp relays them out once a drag ends.
	''' </summary>
	Protected Overloads Overrides Sub OnResize(ByVal eventargs As System.EventArgs)
		MyBase.OnResize(eventargs)
		If Not (DeroulementEnCours Or 
                ElargissementEnCours Or 
                RetrecissementEnCours) Then
			If Width <> mMinWidth Then ResizeControls()
		End If
	End Sub
	''' <summary>
	''' Every child gets the same position and size below the caption, so several children overlap.
	''' </summary>
	Private Sub ResizeControls()
		For Each c As Control In Controls
			c.Top = 20
			c.Left = 0
			c.Height = Height - 20
			c.Width = Width - 4
		Next
	End Sub
	''' <summary>
	''' A left-button release either ends a width drag, keeping the dragged width as mMaxWidth, or
	''' acts as a click on the tab or on a caption glyph.
	''' </summary>
	Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseUp(e)
		InfoTip.Visible = False
		If e.Button = System.Windows.Forms.MouseButtons.Left Then
			If ElargissementEnCours Then
				mMaxWidth = Width
				mTimerWidth.Stop()
				ElargissementEnCours = False
				ResizeControls()
			ElseIf RetrecissementEnCours Then
				mMaxWidth = Width
				mTimerWidth.Stop()
				RetrecissementEnCours = False
				ResizeControls()
			Else
				' If mMaxWidth was never raised above mMinWidth, expansion would have nowhere to
				' go, so it defaults to six times mMinWidth (30 gives 180).
				If mMinWidth = mMaxWidth Then mMaxWidth = 6 * mMinWidth
				If Width = mMinWidth Then
					' The clickable tab area is the top-left 35 by 100 px, the same area
					' OnMouseMove uses for hover expansion.
					Dim RectEnterButton As New RectangleF(0, 5, 35, 100)
					If RectEnterButton.Contains(e.X, e.Y) And Not DeroulementEnCours Then Agrandit()
				ElseIf Width = mMaxWidth Then
					Dim RectClosing As New RectangleF(Width - 20, 2, 16, 16)
					Dim RectEpingle As New RectangleF(Width - 40, 2, 16, 16)
					If RectEpingle.Contains(e.X, e.Y) Then
						' Unpinning collapses at once; pinning only repaints and keeps the panel
						' open, and while pinned OnMouseLeave starts no leave timer.
						If IsEpingle Then
							IsEpingle = Not IsEpingle
							Reduit()
						Else
							IsEpingle = Not IsEpingle
                            Invalidate()
						End If
					ElseIf RectClosing.Contains(e.X, e.Y) Then
						'hide the control
                        Visible = False
                    End If
                End If
            End If
        End If
	End Sub
	''' <summary>
	''' Pressing a triangle sets the drag direction and starts mTimerWidth: the box at Width-70
	''' shrinks, the one at Width-60 grows.
	''' </summary>
	Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseDown(e)
		InfoTip.Visible = False
		If e.Button = System.Windows.Forms.MouseButtons.Left Then
			Dim RectTriangleAgrandit As New Rectangle(Width - 60, 2, 10, 16)
			Dim RectTriangleRetrecit As New Rectangle(Width - 70, 2, 10, 16)
            If RectTriangleAgrandit.Contains(e.X, e.Y) Then
				ElargissementEnCours = True
				mTimerWidth.Start()
			ElseIf RectTriangleRetrecit.Contains(e.X, e.Y) Then
                RetrecissementEnCours = True
                mTimerWidth.Start()
            End If
        End If
    End Sub
	Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
		MyBase.OnMouseMove(e)
        ' Hover flags are cleared on every move and at most one is set again, so leaving a glyph
        ' removes its highlight at the Invalidate below.
        IsOnEpingle = False
        IsOnReduit = False
        IsOnAgrandit = False
        IsOnCroix = False
        If Width <> mMinWidth Then
            ' While expanded and not animating, any width change is taken as the new expanded width.
            If Not DeroulementEnCours Then mMaxWidth = Width
            Dim RectClosing As New RectangleF(Width - 20, 2, 16, 16)
            Dim RectEpingle As New RectangleF(Width - 40, 2, 16, 16)
            Dim RectTriangleRotraite As New RectangleF(Width - 70, 2, 10, 16)
            Dim RectTriangleAgrandit As New RectangleF(Width - 60, 2, 10, 16)
            If RectClosing.Contains(e.X, e.Y) Then
                IsOnCroix = True
                ' The tip is shown again only if it is hidden or shows another text, so it stays
                ' put while the pointer moves within one glyph.
                If Not (InfoTip.Visible And InfoTip.Text = "Fermer") Then
                    InfoTip.Text = "Fermer"
                    AfficheTip()
                End If
            ElseIf RectEpingle.Contains(e.X, e.Y) Then
                'La barre d'outils s'auto reduit
                IsOnEpingle = True
                If Not (InfoTip.Visible And InfoTip.Text = "Masquer automatiquement") Then
                    InfoTip.Text = "Masquer automatiquement"
                    AfficheTip()
                End If
            ElseIf RectTriangleRotraite.Contains(e.X, e.Y) Then
                IsOnReduit = True
                If Not (InfoTip.Visible And InfoTip.Text = "Réduire la largeur") Then
                    InfoTip.Text = "Réduire la largeur"
                    AfficheTip()
                End If
            ElseIf RectTriangleAgrandit.Contains(e.X, e.Y) Then
                IsOnAgrandit = True
                If Not (InfoTip.Visible And InfoTip.Text = "Augmenter la largeur") Then
                    InfoTip.Text = "Augmenter la largeur"
                    AfficheTip()
                End If
            Else
                InfoTip.Visible = False
            End If
            Invalidate()
        ElseIf Width = mMinWidth Then
            InfoTip.Visible = False
            Dim RectEnterButton As New RectangleF(0, 5, 35, 100)
            ' Hovering the tab starts the 200 ms delay and moving off the tab area stops it, so
            ' only a pause over the tab expands the panel.
            If RectEnterButton.Contains(e.X, e.Y) And Not DeroulementEnCours Then
                mTimerEnterButton.Start()
            Else
                If mTimerEnterButton.Enabled Then mTimerEnterButton.Stop()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The auto-collapse countdown starts only while unpinned and with no animation running.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        If Not IsEpingle AndAlso Not mTimer.Enabled Then mTimerLeave.Start()
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        If Not IsEpingle Then mTimerLeave.Stop()
    End Sub

    Public Sub ControlMouseEnter(ByVal Sender As Object, e As EventArgs)
        If Not IsEpingle Then mTimerLeave.Stop()
    End Sub

    ''' <summary>
    ''' Cursor.Position is in screen coordinates, so the tip goes 20 px below the pointer;
    ''' AffichageFlottant is called only when the tip is hidden.
    ''' </summary>
    Private Sub AfficheTip()
        InfoTip.Left = Cursor.Position.X
        InfoTip.Top = Cursor.Position.Y + 20
        If Not InfoTip.Visible Then InfoTip.AffichageFlottant()
    End Sub

#End Region

End Class

''' <summary>
''' Panel with the same double-buffered user-paint styles as MyDockPanel but no behaviour of its
''' own.
''' </summary>
Public Class MyPanel : Inherits Panel

    Public Sub New()
        Me.SetStyle(ControlStyles.Selectable, True)
        Me.SetStyle(ControlStyles.ContainerControl, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
    End Sub

End Class
