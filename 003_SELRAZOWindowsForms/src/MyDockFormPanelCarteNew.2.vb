' A collapsible, docked panel with a custom-painted title bar (Panel3) that has close, pin and
' load-points buttons, an icon strip that opens a context menu, and a splitter for resizing
' height. Reduit and Agrandit set mModeDeroulant and start mTimer, and each tick goes to
' DerouleReduit_Tick, which shrinks in 40 px steps, or DerouleAgrandit_Tick, which restores the
' saved height in one step. When the bar is unpinned, mTimerLeave collapses it one second after
' the mouse leaves Panel3, and mTimerEnterButton expands a collapsed bar after a 200 ms hover.
' Every height change made through Dimension is clamped between DimensionMin and half the parent
' height. Hiding, group changes, point loading and floating are passed to the host by raising
' events.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Config.Symboles

Public Class MyDockFormPanelCarteNew
   Inherits System.Windows.Forms.UserControl

#Region "Variables privées"

   ''' <summary>
   ''' Animation timer: its Tick handler reads mModeDeroulant to decide whether to step the collapse
   ''' or finish the expand.
   ''' </summary>
   Private WithEvents mTimer As Timer
   ''' <summary>
   ''' One-shot delay before an unpinned bar collapses itself; Panel3_MouseLeave starts it, and
   ''' Panel3_MouseEnter and its own Tick stop it.
   ''' </summary>
   Private WithEvents mTimerLeave As Timer
   ''' <summary>
   ''' One-shot hover delay over a collapsed bar before it expands.
   ''' </summary>
   Private WithEvents mTimerEnterButton As Timer

   ''' <summary>
   ''' Pinned state; when False, leaving Panel3 schedules an automatic collapse.
   ''' </summary>
   Private IsEpingle As Boolean = True
   ''' <summary>
   ''' Set once points have been loaded from the title-bar button; while True that button has no
   ''' glyph and no hot spot, until a group selection clears it.
   ''' </summary>
   Public IsLoadPoints As Boolean = False
   Private IsOnCroix As Boolean = False
   Private IsOnEpingle As Boolean = False
   Private IsOnLoadedPoints As Boolean = False
   Private mImageString As String
   ''' <summary>
   ''' Direction of the running animation, set by Reduit or Agrandit before mTimer starts.
   ''' </summary>
   Private mModeDeroulant As EtatBarre = EtatBarre.Agrandit
   ''' <summary>
   ''' Height to return to on expand; Reduit and Panel3_MouseMove overwrite it with the current
   ''' height, so it follows the last expanded size.
   ''' </summary>
   Private mMaxDim As Integer = 200
   ''' <summary>
   ''' Collapsed height, leaving only the title strip.
   ''' </summary>
   Private mMinDim As Integer = 20
   Private RButton As New Rectangle
   ''' <summary>
   ''' True while an animation runs; hover and click expansion are ignored until it clears.
   ''' </summary>
   Private DeroulementEnCours As Boolean = False
   Private SplitterEnCours As Boolean = False
   Private mOldDimension As Integer
   ''' <summary>
   ''' When False, DerouleReduit_Tick skips the 40 px steps and collapses on the first tick.
   ''' </summary>
   Private IsDeroulant As Boolean = True
   ''' <summary>
   ''' Controls whether the context menu offers the floating-window item.
   ''' </summary>
   Private IsFlottant As Boolean = True
   Private mBmpTitre As Bitmap

   ''' <summary>
   ''' Floating tip shown near the cursor for the title-bar buttons; the constructor sets its font
   ''' to 7 pt.
   ''' </summary>
   Public InfoTip As New MyPBoxToolTip

   Private Enum EtatBarre
      Reduit = 0
      Agrandit = 1
   End Enum
#End Region

#Region "Constructeur"
   Public Sub New()

      ' Cet appel est requis par le Concepteur Windows Form.
      InitializeComponent()

      ' User painting with double buffering keeps the bar from flickering while the animation
      ' repaints it, and ResizeRedraw repaints on every height change.
      Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                  ControlStyles.ContainerControl Or _
                  ControlStyles.ResizeRedraw Or _
                  ControlStyles.Selectable Or _
                  ControlStyles.UserPaint Or _
                  ControlStyles.DoubleBuffer, True)

      'Ajoutez une initialisation quelconque après l'appel InitializeComponent().
      MyBase.Text = "Barre d'outils"

      ' All three timers start disabled; only the Start calls in the handlers and in
      ' Reduit/Agrandit enable them.
      mTimer = New Timer()
      mTimer.Interval = 1
      mTimer.Enabled = False

      mTimerLeave = New Timer()
      mTimerLeave.Interval = 1000
      mTimerLeave.Enabled = False

      mTimerEnterButton = New Timer()
      mTimerEnterButton.Interval = 200
      mTimerEnterButton.Enabled = False

      InfoTip.Font = New Font(InfoTip.Font.FontFamily, 7, FontStyle.Regular)

      ' PanelNomGroupe_VisibleChanged recomputes Panel2's width whenever this panel's visibility
      ' changes.
      PanelNomGroupe.Visible = False

   End Sub
#End Region

#Region "Propriétés redéfinies et cachées"

   <DefaultValue(""), Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
   Public Overrides Property Text() As String
      Get
         Return MyBase.Text
      End Get
      Set(ByVal Value As String)
         MyBase.Text = Value
         ' Invalidate(True) also repaints the child panels, because the title text is drawn on
         ' Panel3 and not on this control.
         Me.Invalidate(True)
      End Set
   End Property

   <DefaultValue(""), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
   Public Property ImageString() As String
      Get
         Return mImageString
      End Get
      Set(ByVal value As String)
         ' A value that MySymbole.IsAssemblySymbol rejects is ignored, and the previous image name
         ' is kept.
         If SELRAZO.Config.Symboles.MySymbole.IsAssemblySymbol(value) Then mImageString = value
      End Set
   End Property

   <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("True")> _
   Public Property Epingle() As Boolean
      Get
         Return IsEpingle
      End Get
      Set(ByVal value As Boolean)
         ' Setting the property animates at once: unpinning collapses and pinning expands. The pin
         ' button in Panel3_MouseUp writes IsEpingle directly, so it bypasses this.
         IsEpingle = value
         If Not IsEpingle Then
            Reduit()
         Else
            Agrandit()
         End If
         Me.Invalidate()
      End Set
   End Property

   <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("True")> _
   Public Property Flottant() As Boolean
      Get
         Return IsFlottant
      End Get
      Set(ByVal value As Boolean)
         ' Only read when the context menu is built, so a change takes effect the next time the
         ' menu opens.
         IsFlottant = value
      End Set
   End Property

   'défine la taille maximale de la carte
   Public Property DimensionMax() As Integer
      Get
         Return mMaxDim
      End Get
      Set(ByVal value As Integer)
         ' Also overwritten at run time by Reduit and Panel3_MouseMove, so a value set here lasts
         ' only until the next collapse or hover.
         mMaxDim = value
      End Set
   End Property

   Private Property DimensionMin() As Integer
      Get
         Return mMinDim
      End Get
      Set(ByVal value As Integer)
         mMinDim = value
      End Set
   End Property

   Private Property Dimension() As Integer
      Get
         Return Me.Height
      End Get
      Set(ByVal value As Integer)
         ' Clamp on write: below DimensionMin gives DimensionMin, and half of ParentDimension or
         ' more gives that half. With a parent of 600 and a minimum of 20, 350 gives 300, 10 gives
         ' 20, and 150 is kept.
         If value < ParentDimension / 2 And value >= DimensionMin Then Me.Height = value Else If value < DimensionMin Then Me.Height = DimensionMin Else If value >= ParentDimension / 2 Then Me.Height = CInt(ParentDimension / 2)
      End Set
   End Property

   ''' <summary>
   ''' Without a parent the ceiling falls back to 600, so the clamp limit is 300.
   ''' </summary>
   Private ReadOnly Property ParentDimension() As Integer
      Get
         If Me.Parent IsNot Nothing Then
            Return Me.Parent.Height
         Else
            Return 600
         End If
      End Get
   End Property

#End Region

#Region "Méthodes"
   ''' <summary>
   ''' The event is raised before Visible changes, so handlers still see the old visibility on the
   ''' control.
   ''' </summary>
   Public Sub SetVisibility(ByVal Visible As Boolean)
      RaiseEvent VisibleChange(Me, Visible)
      Me.Visible = Visible
   End Sub

#End Region

#Region "Home"
   ''' <summary>
   ''' Hosted content goes into Panel1 and fills it, so it follows the panel's size as the bar
   ''' animates.
   ''' </summary>
   Public Sub AddControl(ByVal C As Control)
      Panel1.Controls.Add(C)
      C.Dock = DockStyle.Fill
   End Sub

   ''' <summary>
   ''' Shows everything again, including BarreTitre, before or after an expand.
   ''' </summary>
   Private Sub AfficheControls()
      Panel1.Visible = True
      BarreTitre.Visible = True
      Panel2.Visible = True
      Splitter.Visible = True
      PanelIcon.Visible = True
   End Sub

   ''' <summary>
   ''' BarreTitre is left visible, so the collapsed bar keeps its title strip.
   ''' </summary>
   Private Sub CacheControls()
      Panel1.Visible = False
      Panel2.Visible = False
      PanelIcon.Visible = False
      Splitter.Visible = False
   End Sub

   ''' <summary>
   ''' The current height is saved into mMaxDim before collapsing, so the next Agrandit returns to
   ''' this height.
   ''' </summary>
   Public Sub Reduit()
      DeroulementEnCours = True

      InfoTip.Visible = False

      mModeDeroulant = EtatBarre.Reduit
      mMaxDim = Dimension
      mTimer.Start()
   End Sub

   ''' <summary>
   ''' The content is shown before the timer runs, so it is already visible when the single expand
   ''' tick sets the height.
   ''' </summary>
   Public Sub Agrandit()
      DeroulementEnCours = True
      mModeDeroulant = EtatBarre.Agrandit
      AfficheControls()
      mTimer.Start()
   End Sub

   ' deroule un panel du bas vers le haut
   Private Sub DerouleAgrandit_Tick()
      ' Expansion is one jump to DimensionMax, still clamped by the Dimension setter, rather than
      ' a stepped growth.
      Dimension = DimensionMax
      AfficheControls()
      DeroulementEnCours = False
      mTimer.Stop()
      Me.Invalidate(True)
      RaiseEvent AfterAgrandit(Me)
   End Sub

   Private Sub DerouleReduit_Tick()
      ' Stepped collapse from 200 with a minimum of 20: ticks set 160, 120, 80 and 40, then 0,
      ' which clamps to 20. The next tick fails the test and lands in the Else branch, which stops
      ' the timer, hides the content and raises AfterReduit.
      If Dimension > DimensionMin And IsDeroulant Then
         Dimension = Dimension - 40
         Me.Invalidate(True)
      Else
         Dimension = DimensionMin
         DeroulementEnCours = False
         CacheControls()
         mTimer.Stop()
         ' Panel3 must repaint because DrawBarrePanel3 draws a different layout when the height
         ' equals DimensionMin.
         Panel3.Invalidate()
         RaiseEvent AfterReduit(Me)
      End If
   End Sub

   Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimer.Tick
      Select Case mModeDeroulant
         Case EtatBarre.Agrandit
            DerouleAgrandit_Tick()
         Case EtatBarre.Reduit
            DerouleReduit_Tick()
      End Select
   End Sub

   Private Sub mTimerLeave_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerLeave.Tick
      ' One-shot; if the bar is already collapsed, nothing else happens.
      mTimerLeave.Stop()
      If Dimension <> DimensionMin Then Reduit()
   End Sub

   Private Sub mTimerEnterButton_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerEnterButton.Tick
      ' One-shot; the expand is skipped if an animation already runs.
      mTimerEnterButton.Stop()

      If Not DeroulementEnCours Then
         Agrandit()
      End If

   End Sub

   ''' <summary>
   ''' Fills the icon strip with the caption colour, then draws the ImageString symbol in a 16x16
   ''' box at (4,2) when the name is a known symbol.
   ''' </summary>
   Private Sub DrawIcon(ByVal g As Graphics)

      Dim SolidBrush_Back As New SolidBrush(SystemColors.ActiveCaption)
      g.FillRectangle(SolidBrush_Back, New RectangleF(0, 0, PanelIcon.Width, PanelIcon.Height))

      If MySymbole.IsAssemblySymbol(mImageString) Then
         Dim RectangleF_Epingle As New RectangleF(4, 2, 16, 16)
         MySymbole.DrawMIS(g, mImageString, True, RectangleF_Epingle)
      End If

      SolidBrush_Back.Dispose()
   End Sub

   Private Sub DrawBarrePanel3(ByVal Sender As Object, ByVal g As Graphics)


      Dim RectangleF_Texte As RectangleF

      ' Too narrow to lay out the title and buttons.
      If Width <= 4 Then Exit Sub

      Dim SolidBrush_Back As New SolidBrush(SystemColors.ActiveCaption)
      Dim SolidBrush_Front As New SolidBrush(SystemColors.ActiveCaptionText)
      Dim Pen_Border As New Pen(SystemColors.ControlDark)


      ' PanelNomGroupe and PanelListeGroupe share this painter through Panel3_Paint; they get only
      ' a background and a border.
      If Sender Is Panel3 Then

         ' A collapsed Panel3 is painted as a button by DrawButtonHorizontal instead of the title
         ' layout.
         If Dimension = DimensionMin Then
            DrawButtonHorizontal(g)
         Else
            Dim RectangleF_Back As New RectangleF(0, 0, Panel3.Width, Panel3.Height)

            g.FillRectangle(SolidBrush_Back, RectangleF_Back)
            g.DrawRectangle(Pen_Border, Rectangle.Round(RectangleF_Back))

            Dim StringFormat_Texte As New StringFormat
            StringFormat_Texte.LineAlignment = StringAlignment.Center
            StringFormat_Texte.Alignment = StringAlignment.Near
            ' The text box stops 40 px before the right edge to leave room for the buttons.
            RectangleF_Texte = New RectangleF(0, 0, Panel3.Width - 40, Panel3.Height)
            g.DrawString(Text, Font, SolidBrush_Front, RectangleF_Texte, StringFormat_Texte)
            StringFormat_Texte.Dispose()

            ' The button slots are 14x14 and right-aligned at 20 px spacing: close at Width-20,
            ' pin at Width-40, load at Width-60. The hover frame is drawn first and the glyph on
            ' top. The hit tests in the mouse handlers use 16x16 boxes at the same x.
            RectangleF_Back = New RectangleF(Panel3.Width - 20, 3, 14, 14)
            If IsOnCroix Then
               DrawOnCroix(g, RectangleF_Back)
            End If
            DrawCroix(g, RectangleF_Back)

            RectangleF_Back = New RectangleF(Panel3.Width - 40, 3, 14, 14)
            If IsOnEpingle Then
               DrawOnEpingle(g, RectangleF_Back)
            End If
            DrawEpingle(g, RectangleF_Back)

            RectangleF_Back = New RectangleF(Panel3.Width - 60, 3, 14, 14)
            ' The load button only gets a hover frame while points are not yet loaded.
            If IsOnLoadedPoints And Not IsLoadPoints Then
               DrawOnLoadPoints(g, RectangleF_Back)
            End If
            DrawLoadPoints(g, RectangleF_Back)
         End If

      Else

         ' Any sender other than Panel3 must be a MyPanel, or the cast throws.
         Dim P As MyPanel = CType(Sender, MyPanel)
         Dim RectangleF_Back As New RectangleF(0, 0, P.Width, P.Height)

         g.FillRectangle(SolidBrush_Back, RectangleF_Back)
         g.DrawRectangle(Pen_Border, Rectangle.Round(RectangleF_Back))
      End If

      Pen_Border.Dispose()
      SolidBrush_Back.Dispose()
      SolidBrush_Front.Dispose()
   End Sub

   Private Sub DrawCroix(ByVal g As Graphics, ByVal R As RectangleF)

      ' Shrinks the 14 px slot to an 8 px glyph.
      R.Inflate(-3, -3)
      MySymbole.DrawMIS(g, "SupprimerBlanc", True, R)
   End Sub

   Private Sub DrawOnCroix(ByVal g As Graphics, ByVal R As RectangleF)
      ' Also checked here, so the method draws nothing unless the close button is hovered.
      If Not IsOnCroix Then Exit Sub

      Dim GS As GraphicsState = g.Save()
      ' Moving the origin to the slot centre lets the frame be drawn as plus or minus half the
      ' width and height.
      g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)

      Dim Pen_L As New Pen(SystemColors.ActiveCaptionText, 2)
      Pen_L.StartCap = LineCap.Round
      Pen_L.EndCap = LineCap.Round
      Dim Pen_L2 As New Pen(Color.Black, 2)

      ' Top and left edges use ActiveCaptionText and right and bottom use black, giving the
      ' hovered button a two-tone bevelled frame.
      g.DrawLine(Pen_L, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
      g.DrawLine(Pen_L, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)

      g.DrawLine(Pen_L2, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
      g.DrawLine(Pen_L2, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)

      Pen_L.Dispose()
      Pen_L2.Dispose()
      g.Restore(GS)
   End Sub

   Private Sub DrawEpingle(ByVal g As Graphics, ByVal R As RectangleF)

      ' Uses the slanted pin glyph when unpinned and the upright one when pinned.
      R.Inflate(-2, -2)
      If Not IsEpingle Then
         MySymbole.DrawMIS(g, "EpingleBiais", True, R)
      Else
         MySymbole.DrawMIS(g, "Epingle", True, R)
      End If
   End Sub

   ''' <summary>
   ''' Same bevelled hover frame as DrawOnCroix, but without round line caps.
   ''' </summary>
   Private Sub DrawOnEpingle(ByVal g As Graphics, ByVal R As RectangleF)
      If Not IsOnEpingle Then Exit Sub

      Dim GS As GraphicsState = g.Save()
      g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)

      Dim Pen_L As New Pen(SystemColors.ActiveCaptionText, 2)
      Dim Pen_L2 As New Pen(Color.Black, 2)

      g.DrawLine(Pen_L, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
      g.DrawLine(Pen_L, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)

      g.DrawLine(Pen_L2, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
      g.DrawLine(Pen_L2, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)

      Pen_L.Dispose()
      Pen_L2.Dispose()
      g.Restore(GS)
   End Sub

   Private Sub DrawLoadPoints(ByVal g As Graphics, ByVal R As RectangleF)

      R.Inflate(-2, -2)
      ' Once points are loaded no glyph is drawn, so the slot stays blank.
      If Not IsLoadPoints Then
         MySymbole.DrawMIS(g, "CarteVierge", True, R)
      End If
   End Sub

   Private Sub DrawOnLoadPoints(ByVal g As Graphics, ByVal R As RectangleF)
      If Not IsOnLoadedPoints Then Exit Sub

      Dim GS As GraphicsState = g.Save()
      g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)

      Dim Pen_L As New Pen(SystemColors.ActiveCaptionText, 2)
      Dim Pen_L2 As New Pen(Color.Black, 2)

      g.DrawLine(Pen_L, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
      g.DrawLine(Pen_L, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)

      g.DrawLine(Pen_L2, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
      g.DrawLine(Pen_L2, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)

      Pen_L.Dispose()
      Pen_L2.Dispose()
      g.Restore(GS)
   End Sub

#End Region

#Region "Reduction"
   ''' <summary>
   ''' Layout is suspended for the whole drag, so the parent does not re-lay out on every mouse
   ''' move; DeplacementSplitterFin resumes it.
   ''' </summary>
   Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
      mOldDimension = Dimension
      Me.SuspendLayout()
      SplitterEnCours = True
   End Sub
   Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
      ' Mouse offsets are relative to the splitter. When bottom-docked the splitter is at the top
      ' edge, so dragging up grows the bar: height 200 with y = -30 gives 230. When top-docked the
      ' new height is the splitter's Y plus the offset. Left or right docking leaves the size
      ' unchanged.
      Select Case Me.Dock
         Case DockStyle.Bottom
            Dimension = Dimension - y
         Case DockStyle.Top
            Dimension = Splitter.Location.Y + y
      End Select

      mOldDimension = Dimension
   End Sub
   Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
      ' The release position is applied once more before layout resumes.
      DeplacementSplitterEnCours(x, y)
      Me.ResumeLayout()
      SplitterEnCours = False
   End Sub

#End Region

#Region "Evènements"
   Private Sub Splitter_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown
      If e.Button = MouseButtons.Left Then DeplacementSplitterDebut(e.X, e.Y)
   End Sub
   Private Sub Splitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseEnter
      Me.Cursor = Cursors.SizeNS
   End Sub
   Private Sub Splitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseLeave
      Me.Cursor = Cursors.Default
   End Sub
   Private Sub Splitter_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseMove
      If e.Button = MouseButtons.Left Then DeplacementSplitterEnCours(e.X, e.Y)
   End Sub
   Private Sub Splitter_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseUp
      If e.Button = MouseButtons.Left Then DeplacementSplitterFin(e.X, e.Y)
   End Sub

   Private Sub Panel3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.MouseEnter
      ' Re-entering an unpinned bar cancels a pending auto-collapse.
      If Not IsEpingle Then
         mTimerLeave.Stop()
      End If
   End Sub
   Private Sub Panel3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.MouseLeave
      ' The countdown starts only when no animation is running.
      If Not IsEpingle AndAlso Not mTimer.Enabled Then
         mTimerLeave.Start()
      End If
   End Sub
   Private Sub Panel3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseMove

      Me.Cursor = Cursors.Default

      ' If the restore height has collapsed onto the minimum, it is reset to ten times the minimum
      ' (20 gives 200), so an expand has room.
      If DimensionMin = DimensionMax Then DimensionMax = 10 * DimensionMin

      ' When expanded, the current height becomes the restore height, then the three button boxes
      ' are hit-tested.
      If Dimension <> DimensionMin Then
         DimensionMax = Dimension

         Dim R As New RectangleF(Panel3.Width - 20, 2, 16, 16)
         Dim R2 As New RectangleF(Panel3.Width - 40, 2, 16, 16)
         Dim R3 As New RectangleF(Panel3.Width - 60, 2, 16, 16)

         If R.Contains(e.X, e.Y) Then
            IsOnCroix = True
            ' The tip is repositioned only when it is not already showing this text, so it stays
            ' put while the mouse moves inside one button.
            If Not (InfoTip.Visible And InfoTip.Text = "Fermer") Then
               InfoTip.Text = "Fermer"
               AfficheTip()
            End If

            IsOnEpingle = False
            IsOnLoadedPoints = False
         ElseIf R2.Contains(e.X, e.Y) Then
            IsOnEpingle = True
            If Not (InfoTip.Visible And InfoTip.Text = "Masquer automatiquement") Then
               InfoTip.Text = "Masquer automatiquement"
               AfficheTip()
            End If

            IsOnCroix = False
            IsOnLoadedPoints = False
         ElseIf R3.Contains(e.X, e.Y) And Not IsLoadPoints Then
            IsOnLoadedPoints = True
            If Not (InfoTip.Visible And InfoTip.Text = "Charger les points de la couche active") Then
               InfoTip.Text = "Charger les points de la couche active"
               AfficheTip()
            End If

            IsOnEpingle = False
            IsOnCroix = False
         Else
            ' Outside every button the tip is hidden, and the hover flags are cleared if any was
            ' set.
            InfoTip.Visible = False
            If IsOnCroix Or IsOnEpingle Or IsOnLoadedPoints Then
               IsOnEpingle = False
               IsOnCroix = False
               IsOnLoadedPoints = False
               Panel3.Invalidate()
            End If
         End If

         ' Repaints on every move, so the hover frames follow the flags.
         Panel3.Invalidate()
      ElseIf Dimension = DimensionMin Then
         ' When collapsed, hovering RButton starts the 200 ms expand delay, and moving off it
         ' stops a pending delay.
         If RButton.Contains(e.X, e.Y) And Not DeroulementEnCours Then mTimerEnterButton.Start() Else If mTimerEnterButton.Enabled Then mTimerEnterButton.Stop()
      End If


   End Sub

   Private Sub Panel3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseUp

      ' Any click hides the tip.
      InfoTip.Visible = False

      If e.Button = MouseButtons.Left Then

         If DimensionMin = DimensionMax Then DimensionMax = 10 * DimensionMin

         If Dimension = DimensionMin Then
            ' When collapsed, a left click in the 35x100 area at (0,5) expands, unless an
            ' animation is running.
            Dim R As New RectangleF(0, 5, 35, 100)
            If R.Contains(e.X, e.Y) And Not DeroulementEnCours Then Agrandit()
         ElseIf Dimension = DimensionMax Then
            Dim R As New RectangleF(Panel3.Width - 20, 2, 16, 16)
            Dim R2 As New RectangleF(Panel3.Width - 40, 2, 16, 16)
            Dim R3 As New RectangleF(Panel3.Width - 60, 2, 16, 16)

            If R2.Contains(e.X, e.Y) Then
               ' Clicking pin while pinned unpins and collapses. While unpinned it only re-pins,
               ' since the bar is already open.
               If IsEpingle Then
                  IsEpingle = Not IsEpingle
                  Reduit()
               Else
                  IsEpingle = Not IsEpingle
                  Panel3.Invalidate()
               End If
            ElseIf R.Contains(e.X, e.Y) Then
               SetVisibility(False)
            ElseIf R3.Contains(e.X, e.Y) And Not IsLoadPoints Then
               ' After raising LoadPoints the button is marked used, so it disappears until a
               ' group change resets IsLoadPoints.
               RaiseEvent LoadPoints()
               IsLoadPoints = True
               Panel3.Invalidate()
            End If
         End If

      ElseIf e.Button = MouseButtons.Right Then
         ContexteMenu(Panel3, e)
      End If

   End Sub

   ''' <summary>
   ''' One handler serves three panels; DrawBarrePanel3 uses the sender to choose the layout.
   ''' </summary>
   Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint, PanelNomGroupe.Paint, PanelListeGroupe.Paint
      DrawBarrePanel3(sender, e.Graphics)
   End Sub

   Private Sub PanelIcon_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelIcon.Paint
      DrawIcon(e.Graphics)
   End Sub

   ''' <summary>
   ''' The tip is placed 20 px below the cursor, then pulled back inside
   ''' CONFIG.GENERAL.ScreenResolution. With a screen width of 1920, a tip 150 wide and a cursor at
   ''' X 1850, Left becomes 1770.
   ''' </summary>
   Private Sub AfficheTip()
      InfoTip.Left = Cursor.Position.X
      InfoTip.Top = Cursor.Position.Y + 20
      If InfoTip.Left + InfoTip.Width > CONFIG.GENERAL.ScreenResolution.Width Then InfoTip.Left = CONFIG.GENERAL.ScreenResolution.Width - InfoTip.Width
      If InfoTip.Top + InfoTip.Height > CONFIG.GENERAL.ScreenResolution.Height Then InfoTip.Top = CONFIG.GENERAL.ScreenResolution.Height - InfoTip.Height
      ' A visible tip is only moved; a hidden one is shown through AffichageFlottant.
      If Not InfoTip.Visible Then InfoTip.AffichageFlottant()
   End Sub

   Public Sub SetGroupe(ByVal Gr As String)
      ListeGroupe.Text = Gr
   End Sub

   Private Sub ListeGroupe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeGroupe.SelectedIndexChanged
      ' The load button reappears for the new group: IsLoadPoints is cleared and Panel3 is
      ' repainted.
      RaiseEvent GroupeChanged(ListeGroupe.Text, False)
      IsLoadPoints = False
      Panel1.Invalidate()
      Panel3.Invalidate()
   End Sub

   Private Sub NomGroupe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomGroupe.SelectedIndexChanged
      ' Also clears IsLoadPoints, but Panel3 is not invalidated here, so the load button returns
      ' at the next repaint.
      RaiseEvent NomGroupeChanged(NomGroupe.Text, False)
      IsLoadPoints = False
   End Sub

   Private Sub PanelNomGroupe_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelNomGroupe.VisibleChanged
      If PanelNomGroupe.Visible Then
         ' Panel2 is kept as wide as the sum of its visible child panels.
         Panel2.Width = PanelIcon.Width + PanelListeGroupe.Width + PanelNomGroupe.Width
      Else
         Panel2.Width = PanelIcon.Width + PanelListeGroupe.Width
      End If
   End Sub

#End Region

#Region "Menu contextuel"
   Private Sub PanelIcon_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelIcon.MouseDown
      ' Both left and right clicks on the icon open the menu.
      If e.Button = MouseButtons.Right Or e.Button = MouseButtons.Left Then ContexteMenu(PanelIcon, e)
   End Sub
   ''' <summary>
   ''' The first item offers docking to the opposite side, and only for Left, Right, Top or Bottom.
   ''' For any other Dock it is missing, so MenuOutils_Click shifts the index. The floating item
   ''' comes last and only when IsFlottant is set.
   ''' </summary>
   Public Sub ContexteMenu(ByVal Sender As MyPanel, ByVal e As System.Windows.Forms.MouseEventArgs)
      ' Every item shares one handler, which tells them apart by the item's index.
      Dim E0 As New EventHandler(AddressOf MenuOutils_Click)
      Dim MC As New ContextMenu

      If Me.Dock = DockStyle.Left Then
         MC.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ancrer à droite", E0, Shortcut.None))
      ElseIf Me.Dock = DockStyle.Right Then
         MC.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ancrer à gauche", E0, Shortcut.None))
      ElseIf Me.Dock = DockStyle.Top Then
         MC.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ancrer en bas", E0, Shortcut.None))
      ElseIf Me.Dock = DockStyle.Bottom Then
         MC.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ancrer en haut", E0, Shortcut.None))
      End If

      MC.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Masquer", E0, Shortcut.None))
      MC.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Mettre au premier plan", E0, Shortcut.None))
      MC.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Charger les points", E0, Shortcut.None))

      If IsFlottant Then MC.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Fenêtre flottante", E0, Shortcut.None))

      ' The previous menu is disposed before being replaced, so repeated clicks do not pile up
      ' menus.
      If Sender.ContextMenu IsNot Nothing Then Sender.ContextMenu.Dispose()
      Sender.ContextMenu = MC
      Sender.ContextMenu.Show(Sender, New System.Drawing.Point(e.X, e.Y))
   End Sub
   Public Sub MenuOutils_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      Dim m As MenuItem = CType(sender, MenuItem)
      Dim I As Integer = m.Index
      ' Realigns the index when there is no docking item. With Dock Fill, "Masquer" has index 0,
      ' which becomes 1 and hides the panel.
      If Me.Dock <> DockStyle.Left And Me.Dock <> DockStyle.Right And Me.Dock <> DockStyle.Top And Me.Dock <> DockStyle.Bottom Then I += 1

      'NE PAS METTRE LES PROPRIETES A VISIBLE = FALSE
      Select Case I
         ' Swaps to the opposite side and puts the splitter on the control's inner edge; moving
         ' from Top to Bottom docks the splitter at the top.
         Case 0 'ancrage
            If Me.Dock = DockStyle.Top Then
               Splitter.Dock = DockStyle.Top
               Me.Dock = DockStyle.Bottom
            ElseIf Me.Dock = DockStyle.Bottom Then
               Splitter.Dock = DockStyle.Bottom
               Me.Dock = DockStyle.Top
            ElseIf Me.Dock = DockStyle.Left Then
               Splitter.Dock = DockStyle.Left
               Me.Dock = DockStyle.Right
            ElseIf Me.Dock = DockStyle.Right Then
               Splitter.Dock = DockStyle.Right
               Me.Dock = DockStyle.Left
            End If
         Case 1 ' masquer
            Me.SetVisibility(False)
         Case 2 ' devant
            Me.BringToFront()
         Case 3 ' charger points
            RaiseEvent LoadPoints()
         Case 4
            onFenetreFlottante()
      End Select

   End Sub
#End Region

#Region "Delegates"

#Region "Visible"
   ''' <summary>
   ''' Raised by SetVisibility with the new value, before the control's visibility changes.
   ''' </summary>
   Public Delegate Sub VisibleChangeEventHandler(ByVal Sender As Object, ByVal Visible As Boolean)
   Public Event VisibleChange As VisibleChangeEventHandler
#End Region

#Region "Deroulement"
   ' Reduction
   Public Delegate Sub AfterReduitEventHandler(ByVal Sender As Object)
   ''' <summary>
   ''' Raised by the last collapse tick, once the content is hidden.
   ''' </summary>
   Public Event AfterReduit As AfterReduitEventHandler
   ' Agrandissement
   Public Delegate Sub AfterAgranditEventHandler(ByVal Sender As Object)
   ''' <summary>
   ''' Raised right after the single expand tick.
   ''' </summary>
   Public Event AfterAgrandit As AfterAgranditEventHandler

#End Region

#Region "Free Floating windows"
   Public Delegate Sub FenetreFlottanteEventHandler()
   ''' <summary>
   ''' Raised from the context menu's floating-window item.
   ''' </summary>
   Public Event FenetreFlottante As FenetreFlottanteEventHandler

   Private Sub onFenetreFlottante()
      RaiseEvent FenetreFlottante()
   End Sub
#End Region

   Public Delegate Sub GroupeChangedEventHandler(ByVal Gr As String, ByVal loadPoints As Boolean)
   ''' <summary>
   ''' The loadPoints argument is False on each raise in this class.
   ''' </summary>
   Public Event GroupeChanged As GroupeChangedEventHandler

   Public Delegate Sub NomGroupeChangedEventHandler(ByVal NomGroupe As String, ByVal loadPoints As Boolean)
   Public Event NomGroupeChanged As NomGroupeChangedEventHandler

#End Region

   ''' <summary>
   ''' Raised by the title-bar load button and by the menu item; only the button path sets
   ''' IsLoadPoints.
   ''' </summary>
   Public Event LoadPoints As LoadPointsEventHandler
   Public Delegate Sub LoadPointsEventHandler()

End Class
