' Implements a dockable panel that collapses and expands, with a painted title strip carrying four
' icon buttons, a group selector and a splitter for resizing. Reduit and Agrandit set
' mModeDeroulant and start mTimer. Its tick routines then change Height through the clamped
' Dimension property and raise AfterReduit or AfterAgrandit at the end. DimensionMax is shared by
' the splitter, the mouse handlers and the animation as the height to restore. The Panel3 mouse
' handlers hit-test the same right-aligned 20-pixel slots that DrawBarrePanel3 paints, and user
' actions leave the control as events.
Imports Selrazo.Config.Symboles
Imports Selrazo.Config.Déclarations

Public Class MyDockFormPanelCarteNew
    Inherits UserControl


    ''' <summary>
    ''' Runs at 1 ms and drives the collapse and expand steps. Each Tick dispatches on
    ''' mModeDeroulant, and the final step of either routine stops it.
    ''' </summary>
    Private WithEvents mTimer As Timer
    ''' <summary>
    ''' Auto-hide delay. It starts when the mouse leaves the title strip of an unpinned panel, stops
    ''' if the mouse comes back, and collapses the panel after 1000 ms.
    ''' </summary>
    Private WithEvents mTimerLeave As Timer
    ''' <summary>
    ''' Hover delay on the collapsed strip. After 200 ms it expands the panel, unless an animation
    ''' is already running.
    ''' </summary>
    Private WithEvents mTimerEnterButton As Timer
    ''' <summary>
    ''' Chooses which tick routine mTimer_Tick runs, so it must be set before mTimer starts.
    ''' </summary>
    Private Enum EtatBarre
        Reduit
        Agrandit
    End Enum
    ''' <summary>
    ''' True keeps the panel open. False lets it collapse after the mouse leaves the title strip. It
    ''' is toggled by the second slot from the right and by Epingle.
    ''' </summary>
    Private IsEpingle As Boolean = True
    ''' <summary>
    ''' While True, the load-points icon is neither drawn nor reacts to hover or click. It is set
    ''' after a LoadPoints click and cleared whenever a group selection changes.
    ''' </summary>
    Public IsLoadPoints As Boolean = False
    ''' <summary>
    ''' Hover flags for the four title slots. Panel3_MouseMove keeps at most one of them True, and
    ''' DrawBarrePanel3 frames the matching icon.
    ''' </summary>
    Private IsOnCroix As Boolean = False
    Private IsOnEpingle As Boolean = False
    Private IsOnLoadedPoints As Boolean = False
    Private IsOnDeleteCouche As Boolean = False
    Private mImageString As String = ""
    Private mModeDeroulant As EtatBarre = EtatBarre.Agrandit
    ''' <summary>
    ''' Height restored by expanding. Reduit overwrites it with the current height and
    ''' Panel3_MouseMove with the height after a splitter drag, so the panel reopens at the last
    ''' size used.
    ''' </summary>
    Private mMaxDim As Integer = 200
    ''' <summary>
    ''' Collapsed height, and the lower bound that Dimension applies to values set below it.
    ''' </summary>
    Private mMinDim As Integer = 20
    Private RButton As Rectangle = Nothing
    ''' <summary>
    ''' True from Reduit or Agrandit until the final animation step. It blocks the hover timer, the
    ''' collapsed-strip click and the DimensionMax update in Panel3_MouseMove.
    ''' </summary>
    Private DeroulementEnCours As Boolean = False
    Private SplitterEnCours As Boolean = False
    Private mOldDimension As Integer
    ''' <summary>
    ''' When False, DerouleReduit_Tick skips the 40-pixel steps and goes straight to the collapsed
    ''' height.
    ''' </summary>
    Private IsDeroulant As Boolean = True
    ''' <summary>
    ''' Decides whether the context menu gets its last entry, which raises FenetreFlottante.
    ''' </summary>
    Private IsFlottant As Boolean = True
    Private mBmpTitre As Bitmap
    ''' <summary>
    ''' Shared floating tip for the title slots. Panel3_MouseMove sets its text and AfficheTip
    ''' positions it.
    ''' </summary>
    Public InfoTip As New MyPBoxToolTip

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        'Modification de la double Buffured, pour cacher le rafraichissement,
        'et autorisation du resize controls
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer _
                      Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw _
                      Or ControlStyles.Selectable Or ControlStyles.ContainerControl, True)

        MyBase.Text = "Barre d'outils"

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


        PanelNomGroupe.Visible = False
    End Sub

    'Evénement servant à répercuter la dimension de la fenêtre avec son état déroulé ou non
    Public Event AfterReduit(ByVal Sender As Object)
    ''' <summary>
    ''' Raised once the single expand step has set the height and shown the content.
    ''' </summary>
    Public Event AfterAgrandit(ByVal Sender As Object)
    ''' <summary>
    ''' Raised from the group list with loadPoints always False, together with resetting
    ''' IsLoadPoints.
    ''' </summary>
    Public Event GroupeChanged(ByVal Gr As String, loadPoints As Boolean)
    Public Event NomGroupeChanged(ByVal NomGroupe As String, loadPoints As Boolean)
    ''' <summary>
    ''' Raised through SetVisibility by the close slot and by the context menu's second fixed item.
    ''' </summary>
    Public Event VisibleChange(ByVal Sender As Object, ByVal Visible As Boolean)
    Public Event FenetreFlottante()
    ''' <summary>
    ''' Raised by the third slot (only while IsLoadPoints is False) and by a context menu item. The
    ''' control does nothing else for it.
    ''' </summary>
    Public Event LoadPoints()
    ''' <summary>
    ''' Raised by the fourth slot and by a context menu item. The control only repaints afterwards.
    ''' </summary>
    Public Event RemoveCoucheActive()

#Region "Membres obsolete"

    <System.ComponentModel.DefaultValue(""),
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
    System.ComponentModel.Browsable(True)>
    Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            ' Invalidate(True) also repaints the child panels, so the title strip redraws with the
            ' new text.
            Me.Invalidate(True)
        End Set
    End Property

    <System.ComponentModel.DefaultValue(""),
     System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    Property ImageString() As String
        Get
            Return mImageString
        End Get
        Set(ByVal Value As String)
            ' Values that MySymbole rejects are ignored, so the previous symbol is kept. DrawIcon
            ' checks again because the initial value is empty.
            If MySymbole.IsAssemblySymbol(Value) Then
                mImageString = Value
            End If
        End Set
    End Property

    <System.ComponentModel.DefaultValue("True"),
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property Epingle() As Boolean
        Get
            Return IsEpingle
        End Get
        Set(ByVal value As Boolean)
            IsEpingle = value
            ' Unlike the title slot, this setter also expands when set to True, and it does so
            ' even if the panel is already open.
            If IsEpingle = False Then
                Reduit()
            Else
                Agrandit()
            End If
            Me.Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValue("True"),
    System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Property Flottant() As Boolean
        Get
            Return IsFlottant
        End Get
        Set(ByVal value As Boolean)
            IsFlottant = value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Also rewritten inside the control: by Reduit, by Panel3_MouseMove, and reset to 10 ×
    ''' DimensionMin when it equals DimensionMin.
    ''' </summary>
    Public Property DimensionMax() As Integer
        Get
            Return mMaxDim
        End Get
        Set(ByVal value As Integer)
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

    ''' <summary>
    ''' Height with clamping. Below DimensionMin it becomes DimensionMin; at or above half of
    ''' ParentDimension it becomes that half. With a 600 parent, 450 gives 300, 5 gives 20 and 150
    ''' is kept. The half uses Double division and CInt, so a 601-pixel parent caps at CInt(300.5) =
    ''' 300 by banker's rounding.
    ''' </summary>
    Private Property Dimension() As Integer
        Get
            Return Me.Height
        End Get
        Set(value As Integer)
            If value < ParentDimension / 2 And value >= DimensionMin Then
                Me.Height = value
            ElseIf value < DimensionMin Then
                Me.Height = DimensionMin
            ElseIf value >= ParentDimension / 2 Then
                Me.Height = CInt(ParentDimension / 2)
            End If
        End Set
    End Property

    Private ReadOnly Property ParentDimension() As Integer
        Get
            ' Without a parent the fallback of 600 gives a 300-pixel cap.
            If Not Me.Parent Is Nothing Then
                Return Me.Parent.Height
            Else
                Return 600
            End If
        End Get
    End Property

#Region "Publique"

    Public Sub SetVisibility(ByVal Visible As Boolean)
        ' The event fires before Visible is assigned, so handlers still see the old Visible value.
        RaiseEvent VisibleChange(Me, Visible)
        Me.Visible = Visible
    End Sub
    Public Sub AddControl(ByVal C As Control)
        ' Each added control is docked Fill in Panel1, so several added controls share the whole
        ' area.
        Panel1.Controls.Add(C)
        C.Dock = DockStyle.Fill
    End Sub
#End Region

#Region "Privee"


    ''' <summary>
    ''' Shows again what CacheControls hid, plus BarreTitre. Agrandit calls it before the height
    ''' changes and the expand tick calls it again.
    ''' </summary>
    Private Sub AfficheControls()
        Panel1.Visible = True
        BarreTitre.Visible = True
        Panel2.Visible = True
        Splitter.Visible = True
        PanelIcon.Visible = True
    End Sub

    ''' <summary>
    ''' BarreTitre is left as it is, unlike the other panels.
    ''' </summary>
    Private Sub CacheControls()
        Panel1.Visible = False
        Panel2.Visible = False
        PanelIcon.Visible = False
        Splitter.Visible = False
    End Sub

    ''' <summary>
    ''' Collapse entry point, also used by the auto-hide timer, the Epingle setter and the auto-hide
    ''' slot.
    ''' </summary>
    Sub Reduit()
        ' The height at the moment of collapse is stored as the height to restore, unless the bar
        ' is already collapsed.
        ' DeroulementEnCours blocks the hover timer and the collapsed-bar click from starting a
        ' second animation.
        DeroulementEnCours = True
        InfoTip.Visible = False
        mModeDeroulant = EtatBarre.Reduit
        If Me.Dimension > DimensionMin Then mMaxDim = Me.Dimension
        mTimer.Start()
    End Sub
    ''' <summary>
    ''' No stepped growth: the first mTimer tick jumps straight to DimensionMax.
    ''' </summary>
    Sub Agrandit()

        DeroulementEnCours = True
        mModeDeroulant = EtatBarre.Agrandit
        AfficheControls()
        mTimer.Start()
    End Sub

    ''' <summary>
    ''' The only expand step. Dimension clamps DimensionMax to half the parent height.
    ''' </summary>
    Private Sub DerouleAgrandit_Tick()
        Me.Dimension = DimensionMax
        AfficheControls()
        DeroulementEnCours = False
        mTimer.Stop()

        Me.Invalidate(True)
        RaiseEvent AfterAgrandit(Me)
    End Sub

    ''' <summary>
    ''' Shrinks 40 pixels per tick. From 200 with minimum 20 it goes 160, 120, 80, 40, then 0 is
    ''' clamped to 20. The next tick finds 20 not above the minimum and runs the final branch, which
    ''' hides the content and raises AfterReduit.
    ''' </summary>
    Private Sub DerouleReduit_Tick()

        If Me.Dimension > DimensionMin And IsDeroulant = True Then
            Me.Dimension = Me.Dimension - 40
            Me.Invalidate(True)
        Else
            Me.Dimension = DimensionMin
            DeroulementEnCours = False
            CacheControls()
            mTimer.Stop()
            ' Repainting Panel3 here makes it draw the collapsed button form now that Dimension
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
        ' Stopping first makes the timer one-shot, so it collapses only once per leave.
        mTimerLeave.Stop()
        Reduit()
    End Sub
    Private Sub mTimerEnterButton_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerEnterButton.Tick
        ' One-shot as well. The DeroulementEnCours check keeps a second animation from starting on
        ' top of a running one.
        mTimerEnterButton.Stop()
        If Not DeroulementEnCours Then
            Agrandit()
        End If
    End Sub
    ''' <summary>
    ''' The background is always filled. The symbol is drawn only when MySymbole accepts
    ''' mImageString, so a rejected value gives a plain box.
    ''' </summary>
    Private Sub DrawIcon(ByVal g As Graphics)
        Dim BrushBack As New SolidBrush(SystemColors.ActiveCaption)
        g.FillRectangle(BrushBack, New RectangleF(0, 0, PanelIcon.Width, PanelIcon.Height))
        If Selrazo.Config.Symboles.MySymbole.IsAssemblySymbol(mImageString) Then
            Selrazo.Config.Symboles.MySymbole.DrawMIS(g, mImageString, True, New RectangleF(4, 2, 16, 16))
        End If
        BrushBack.Dispose()
    End Sub

    ''' <summary>
    ''' Shared Paint handler for Panel3, PanelListeGroupe and PanelNomGroupe. Panel3 gets the full
    ''' title strip, or the collapsed button when Dimension equals DimensionMin. The other two
    ''' panels get only the caption background and border.
    ''' </summary>
    Private Sub DrawBarrePanel3(Sender As Object, g As Graphics)
        ' A control 4 pixels wide or less paints nothing.
        If Me.Width <= 4 Then Exit Sub
        Dim BrushBack As New SolidBrush(SystemColors.ActiveCaption)
        Dim Brushfore As New SolidBrush(SystemColors.ActiveCaptionText)
        Dim Pen As New Pen(SystemColors.ControlDark)
        If Sender Is Panel3 Then
            If Dimension = DimensionMin Then
                DrawButtonHorizontal(g)
            Else
                Dim Rec As RectangleF = New RectangleF(0, 0, Panel3.Width, Panel3.Height)
                g.FillRectangle(BrushBack, Rec)
                g.DrawRectangle(Pen, Rectangle.Round(Rec))
                Dim TextFormat As New StringFormat
                TextFormat.LineAlignment = StringAlignment.Center
                TextFormat.Alignment = StringAlignment.Near
                Dim RectTexte As RectangleF = New RectangleF(0, 0, Panel3.Width - 40, Panel3.Height)
                g.DrawString(Me.Text, Font, Brushfore, RectTexte, TextFormat)
                TextFormat.Dispose()


                ' Slots step 20 pixels leftwards from the right edge: close at Width-20, auto-hide
                ' at Width-40, load points at Width-60, RemoveCoucheActive at Width-80. The hover
                ' frame is painted before each icon so the icon sits on top.
                Rec = New RectangleF(Panel3.Width - 20, 3, 14, 14)
                If IsOnCroix = True Then DrawOnCroix(g, Rec)
                DrawCroix(g, Rec)


                Rec = New RectangleF(Panel3.Width - 40, 3, 14, 14)
                If IsOnEpingle Then DrawOnEpingle(g, Rec)
                DrawEpingle(g, Rec)

                Rec = New RectangleF(Panel3.Width - 60, 3, 14, 14)
                ' The load-points slot gets neither frame nor icon once IsLoadPoints is True.
                If IsOnLoadedPoints And IsLoadPoints = False Then DrawOnLoadPoints(g, Rec)
                DrawLoadPoints(g, Rec)

                Rec = New RectangleF(Panel3.Width - 80, 3, 14, 14)
                If IsOnDeleteCouche Then DrawOnDeleteCouche(g, Rec)
                DrawDeleteCouche(g, Rec)
            End If
        Else
            Dim monBarre As MyPanel = CType(Sender, MyPanel)
            Dim Rec As RectangleF = New RectangleF(0, 0, monBarre.Width, monBarre.Height)
            g.FillRectangle(BrushBack, Rec)
            g.DrawRectangle(Pen, Rectangle.Round(Rec))
        End If
        Pen.Dispose()
        BrushBack.Dispose()
        Brushfore.Dispose()
    End Sub

    ''' <summary>
    ''' Folded panel: the title strip is the button that opens it again.
    ''' </summary>
    Private Sub DrawButtonHorizontal(ByVal g As Graphics)
        MyDockFormPanelNew.DrawButton(g, Panel3, mImageString, Text, Font, False)
    End Sub
    Private Sub DrawCroix(ByVal g As Graphics, ByVal R As RectangleF)
        ' Inflate(-3,-3) turns the 14-pixel slot into an 8-pixel square offset by 3, so this icon
        ' is drawn smaller than the others, which shrink by 2.
        R.Inflate(-3, -3)
        MySymbole.DrawMIS(g, "SupprimerBlanc", True, R)
    End Sub

    ''' <summary>
    ''' Draws a two-tone frame 2 pixels wide: top and left edges in ActiveCaptionText, right and
    ''' bottom in black. The origin moves to the slot centre, so the edges run from -7 to 7 for a
    ''' 14-pixel slot. Restoring the saved state keeps later drawing from being shifted.
    ''' </summary>
    Private Sub DrawOnCroix(ByVal g As Graphics, ByVal R As RectangleF)
        If IsOnCroix Then

            Dim savedState As System.Drawing.Drawing2D.GraphicsState
            savedState = g.Save

            g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)

            Dim p As New Pen(SystemColors.ActiveCaptionText, 2)
            p.StartCap = Drawing2D.LineCap.Round
            p.EndCap = Drawing2D.LineCap.Round
            Dim p2 As New Pen(Color.Black, 2)

            g.DrawLine(p, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
            g.DrawLine(p, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)

            g.DrawLine(p2, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
            g.DrawLine(p2, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)

            p.Dispose()
            p2.Dispose()
            g.Restore(savedState)
        End If

    End Sub

    Private Sub DrawEpingle(ByVal g As Graphics, ByVal R As RectangleF)
        ' The icon follows IsEpingle, so each toggle shows once Panel3 is invalidated.
        R.Inflate(-2, -2)
        If IsEpingle = False Then
            MySymbole.DrawMIS(g, "EpingleBiais", True, R)
        Else
            MySymbole.DrawMIS(g, "Epingle", True, R)
        End If

    End Sub

    ''' <summary>
    ''' Same two-tone frame as DrawOnCroix, without the round line caps.
    ''' </summary>
    Private Sub DrawOnEpingle(ByVal g As Graphics, ByVal R As RectangleF)
        If IsOnEpingle Then
            Dim savedState As System.Drawing.Drawing2D.GraphicsState
            savedState = g.Save

            g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)

            Dim p As New Pen(SystemColors.ActiveCaptionText, 2)
            Dim p2 As New Pen(Color.Black, 2)

            g.DrawLine(p, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
            g.DrawLine(p, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)
            g.DrawLine(p2, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
            g.DrawLine(p2, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)
            p.Dispose()
            p2.Dispose()
            g.Restore(savedState)
        End If


    End Sub
    Private Sub DrawDeleteCouche(ByVal g As Graphics, ByVal R As RectangleF)
        R.Inflate(-2, -2)

        MySymbole.DrawMIS(g, "SupprimerPolygone", True, R)
    End Sub
    ''' <summary>
    ''' Same two-tone frame as DrawOnEpingle, for the RemoveCoucheActive slot.
    ''' </summary>
    Private Sub DrawOnDeleteCouche(ByVal g As Graphics, ByVal R As RectangleF)
        If IsOnDeleteCouche Then
            Dim savedState As System.Drawing.Drawing2D.GraphicsState
            savedState = g.Save

            g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)

            Dim p As New Pen(SystemColors.ActiveCaptionText, 2)
            Dim p2 As New Pen(Color.Black, 2)

            g.DrawLine(p, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
            g.DrawLine(p, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)
            g.DrawLine(p2, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
            g.DrawLine(p2, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)
            p.Dispose()
            p2.Dispose()
            g.Restore(savedState)
        End If


    End Sub
    Private Sub DrawLoadPoints(ByVal g As Graphics, ByVal R As RectangleF)

        R.Inflate(-2, -2)
        ' Draws nothing once IsLoadPoints is True, which leaves the slot empty.
        If IsLoadPoints = False Then
            MySymbole.DrawMIS(g, "CarteVierge", True, R)
        End If
    End Sub

    ''' <summary>
    ''' Same frame again. DrawBarrePanel3 calls it only while IsLoadPoints is False.
    ''' </summary>
    Private Sub DrawOnLoadPoints(ByVal g As Graphics, ByVal R As RectangleF)
        If IsOnLoadedPoints Then
            Dim savedState As System.Drawing.Drawing2D.GraphicsState
            savedState = g.Save

            g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)

            Dim p As New Pen(SystemColors.ActiveCaptionText, 2)
            Dim p2 As New Pen(Color.Black, 2)

            g.DrawLine(p, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
            g.DrawLine(p, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)
            g.DrawLine(p2, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
            g.DrawLine(p2, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)
            p.Dispose()
            p2.Dispose()
            g.Restore(savedState)
        End If


    End Sub

    ''' <summary>
    ''' Layout stays suspended for the whole drag and is resumed only in DeplacementSplitterFin, so
    ''' this call must be paired with a left-button MouseUp.
    ''' </summary>
    Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
        mOldDimension = Dimension
        SuspendLayout()
        SplitterEnCours = True
    End Sub

    ''' <summary>
    ''' e.Y is relative to the splitter. When docked Bottom, dragging up 30 pixels gives y = -30 and
    ''' the height grows by 30. When docked Top, the new height is the splitter's top plus y. Other
    ''' Dock values ignore the drag. Dimension clamps each step.
    ''' </summary>
    Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
        Select Case Me.Dock
            Case DockStyle.Bottom
                Dimension = Dimension - y
            Case DockStyle.Top
                Dimension = Splitter.Location.Y + y
        End Select
        mOldDimension = Dimension
    End Sub

    Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
        ' Applies the final mouse position once more before layout resumes.
        DeplacementSplitterEnCours(x, y)
        ResumeLayout()
        SplitterEnCours = False
    End Sub

    Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterDebut(e.X, e.Y)
        End If
    End Sub

    Private Sub Splitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseEnter
        ' The cursor is set on the whole control, so Panel3_MouseMove puts it back to default.
        Cursor = Cursors.SizeNS
    End Sub
    Private Sub Splitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseLeave
        Cursor = Cursors.Default
    End Sub
    Private Sub Splitter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterEnCours(e.X, e.Y)
        End If
    End Sub

    Private Sub Splitter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterFin(e.X, e.Y)
        End If
    End Sub
    Private Sub Panel3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.MouseEnter
        ' Coming back onto the strip cancels a pending auto-hide.
        If IsEpingle = False Then mTimerLeave.Stop()
    End Sub
    Private Sub Panel3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.MouseLeave
        ' Not started while mTimer runs, so leaving during an animation arms no auto-hide.
        If IsEpingle = False AndAlso mTimer.Enabled = False Then
            mTimerLeave.Start()
        End If
    End Sub
    Private Sub Panel3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseMove
        Cursor = Cursors.Default
        ' Should max ever equal min, resetting max to ten times the minimum (200 with the
        ' default 20) keeps the panel able to open again.
        If DimensionMin = DimensionMax Then DimensionMax = 10 * DimensionMin

        ' Expanded: the current height is copied into DimensionMax, which is how a
        ' splitter-resized height becomes the restore size. The four 16-pixel slots are then
        ' tested right to left, as DrawBarrePanel3 paints them, setting one hover flag and
        ' clearing the rest.
        If Dimension <> DimensionMin Then
            If Not DeroulementEnCours Then DimensionMax = Dimension
            Dim Rec As RectangleF = New RectangleF(Panel3.Width - 20, 2, 16, 16)
            Dim Rec2 As RectangleF = New RectangleF(Panel3.Width - 40, 2, 16, 16)
            Dim Rec3 As RectangleF = New RectangleF(Panel3.Width - 60, 2, 16, 16)
            Dim Rec4 As RectangleF = New RectangleF(Panel3.Width - 80, 2, 16, 16)

            If Rec.Contains(e.X, e.Y) Then
                IsOnCroix = True
                ' The tip is shown again only if it is hidden or shows other text, so moving
                ' within one slot does not move it on every event.
                If (Not (InfoTip.Visible And InfoTip.Text = "Fermer")) Then
                    Me.InfoTip.Text = "Fermer"
                    AfficheTip()
                End If
                IsOnEpingle = False
                IsOnLoadedPoints = False
                IsOnDeleteCouche = False
            ElseIf Rec2.Contains(e.X, e.Y) Then
                IsOnEpingle = True
                If (Not (InfoTip.Visible And InfoTip.Text = "Masquer automatiquement")) Then
                    Me.InfoTip.Text = "Masquer automatiquement"
                    AfficheTip()
                End If
                IsOnCroix = False
                IsOnLoadedPoints = False
                IsOnDeleteCouche = False
            ElseIf Rec3.Contains(e.X, e.Y) And IsLoadPoints = False Then
                IsOnLoadedPoints = True
                If (Not (InfoTip.Visible And InfoTip.Text = "Charger les points de la couche active")) Then
                    Me.InfoTip.Text = "Charger les points de la couche active"
                    AfficheTip()
                End If
                IsOnEpingle = False
                IsOnCroix = False
                IsOnDeleteCouche = False
            ElseIf Rec4.Contains(e.X, e.Y) Then
                IsOnDeleteCouche = True
                If (Not (InfoTip.Visible And InfoTip.Text = "Supprimer la couche active")) Then
                    Me.InfoTip.Text = "Supprimer la couche active"
                    AfficheTip()
                End If
                IsOnEpingle = False
                IsOnCroix = False
                IsOnLoadedPoints = False
            Else
                ' Outside every slot: hide the tip, and clear the flags only if one was set.
                InfoTip.Visible = False
                If IsOnCroix = True Or IsOnEpingle = True Or IsOnLoadedPoints = True Or IsOnDeleteCouche = True Then
                    IsOnEpingle = False
                    IsOnCroix = False
                    IsOnLoadedPoints = False
                    IsOnDeleteCouche = False
                    Panel3.Invalidate()
                End If
            End If
            Panel3.Invalidate()
        Else 'detection du survol du bouton et demarrage du timer
            ' Collapsed: hovering RButton arms the 200 ms expand timer, and moving off it stops
            ' the timer.
            If Dimension = DimensionMin Then
                If RButton.Contains(e.X, e.Y) And DeroulementEnCours = False Then
                    mTimerEnterButton.Start()
                ElseIf mTimerEnterButton.Enabled = True Then
                    mTimerEnterButton.Stop()
                End If
            End If
        End If
    End Sub

    Private Sub Panel3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseUp
        ' Any release hides the tip.
        InfoTip.Visible = False
        If e.Button = System.Windows.Forms.MouseButtons.Left Then 'Si on u click gauch
            If DimensionMin = DimensionMax Then DimensionMax = 10 * DimensionMin
            ' Collapsed: a left click in the first 35 pixels of the strip, from y 5 to 105,
            ' expands the panel.
            If Dimension = DimensionMin Then
                Dim Rec As RectangleF = New RectangleF(0, 5, 35, 100)
                If Rec.Contains(e.X, e.Y) And DeroulementEnCours = False Then
                    Agrandit()
                End If
            Else
                ' The slots act only when the height equals DimensionMax. Panel3_MouseMove
                ' normally makes this true by copying the height into DimensionMax before the
                ' click.
                If Dimension = DimensionMax Then  'si on est pas en cours de resize ou deroulement
                    'ON test si on click sur un bouton
                    Dim Rec As RectangleF = New RectangleF(Panel3.Width - 20, 2, 16, 16)
                    Dim Rec2 As RectangleF = New RectangleF(Panel3.Width - 40, 2, 16, 16)
                    Dim Rec3 As RectangleF = New RectangleF(Panel3.Width - 60, 2, 16, 16)
                    Dim Rec4 As RectangleF = New RectangleF(Panel3.Width - 80, 2, 16, 16)

                    ' Unpinning collapses at once. Pinning only redraws the icon and leaves the
                    ' height alone.
                    If Rec2.Contains(e.X, e.Y) Then
                        If IsEpingle = True Then
                            IsEpingle = Not IsEpingle
                            Reduit()
                        Else
                            IsEpingle = Not IsEpingle
                            Panel3.Invalidate()
                        End If
                    ElseIf Rec.Contains(e.X, e.Y) Then
                        SetVisibility(False)
                    ElseIf Rec3.Contains(e.X, e.Y) And Not IsLoadPoints Then
                        RaiseEvent LoadPoints()
                        ' Set after raising, so the icon disappears and the slot ignores clicks
                        ' until a group change resets the flag.
                        IsLoadPoints = True
                        Panel3.Invalidate()
                    ElseIf Rec4.Contains(e.X, e.Y) Then
                        RaiseEvent RemoveCoucheActive()
                        Panel3.Invalidate()
                    End If
                End If
            End If

            'Right Button
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
            ' A right click opens the same dock menu as PanelIcon.
            ContexteMenu(Panel3, e)

        End If
    End Sub


    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint, PanelListeGroupe.Paint, PanelNomGroupe.Paint
        DrawBarrePanel3(sender, e.Graphics)
    End Sub

    Private Sub PanelIcon_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelIcon.Paint
        DrawIcon(e.Graphics)
    End Sub

    ''' <summary>
    ''' Places the tip 20 pixels below the cursor and pulls it back inside
    ''' CONFIG.GENERAL.ScreenResolution. For example, with a width of 1920, a 150-wide tip and
    ''' cursor x 1850, Left becomes 1770.
    ''' </summary>
    Private Sub AfficheTip()

        InfoTip.Left = Cursor.Position.X
        InfoTip.Top = Cursor.Position.Y + 20
        If InfoTip.Left + InfoTip.Width > Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ScreenResolution.Width Then
            InfoTip.Left = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ScreenResolution.Width - InfoTip.Width
        End If
        If InfoTip.Top + InfoTip.Height > Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ScreenResolution.Height Then
            InfoTip.Top = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ScreenResolution.Height - InfoTip.Height
        End If
        ' A tip that is already visible is only moved, not shown again.
        If Not InfoTip.Visible Then InfoTip.AffichageFlottant()
    End Sub
#End Region

#Region "Selection groupe"

    Public Sub SetGroupe(ByVal Gr As String)
        ListeGroupe.Text = Gr
    End Sub

    Private Sub ListeGroupe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGroupe.SelectedIndexChanged
        ' A new group makes loaded points stale, so IsLoadPoints is cleared and the load slot
        ' reappears on the repaint.
        RaiseEvent GroupeChanged(ListeGroupe.Text, False)
        IsLoadPoints = False
        Panel1.Invalidate()
        Panel3.Invalidate()
    End Sub

    Private Sub NomGroupe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NomGroupe.SelectedIndexChanged
        RaiseEvent NomGroupeChanged(NomGroupe.Text, False)
        ' Same reset as for the group list, without repainting Panel3.
        IsLoadPoints = False
    End Sub
    Private Sub PanelNomGroupe_VisibleChanged(sender As Object, e As EventArgs) Handles PanelNomGroupe.VisibleChanged
        ' Keeps Panel2 as wide as its visible parts, so hiding the name panel shrinks it.
        If PanelNomGroupe.Visible = True Then
            Panel2.Width = PanelIcon.Width + PanelListeGroupe.Width + PanelNomGroupe.Width
        Else
            Panel2.Width = PanelIcon.Width + PanelListeGroupe.Width
        End If

    End Sub
#End Region

#Region "Menu Commandes"
    Private Sub PanelIcon_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelIcon.MouseDown
        ' Both buttons open the menu on the icon.
        If e.Button = System.Windows.Forms.MouseButtons.Right Or e.Button = System.Windows.Forms.MouseButtons.Left Then
            ContexteMenu(PanelIcon, e)
        End If
    End Sub

    ''' <summary>
    ''' Builds a new menu on each call and disposes the strip already on the sender before replacing
    ''' it. Every item routes to MenuOutils_Click, which tells them apart by position only. The
    ''' first item exists only when Dock is one of the four edges, with its text chosen per edge.
    ''' </summary>
    Sub ContexteMenu(ByVal Sender As MyPanel, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim Contexte As ContextMenuStrip = New ContextMenuStrip

        If Me.Dock = DockStyle.Left Then
            Contexte.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.1"), _
                                                       New EventHandler(AddressOf MenuOutils_Click), Keys.None))
        ElseIf Me.Dock = DockStyle.Right Then
            Contexte.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.2"),
                                                       New EventHandler(AddressOf MenuOutils_Click), Keys.None))
        ElseIf Me.Dock = DockStyle.Top Then
            Contexte.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.3"),
                                                       New EventHandler(AddressOf MenuOutils_Click), Keys.None))
        ElseIf Me.Dock = DockStyle.Bottom Then
            Contexte.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.4"),
                                                       New EventHandler(AddressOf MenuOutils_Click), Keys.None))
        End If
        Contexte.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.5"),
                                                   New EventHandler(AddressOf MenuOutils_Click), Keys.None))
        Contexte.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.6"),
                                                   New EventHandler(AddressOf MenuOutils_Click), Keys.None))
        Contexte.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.7"),
                                                   New EventHandler(AddressOf MenuOutils_Click), Keys.None))
        Contexte.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.9"),
                                                   New EventHandler(AddressOf MenuOutils_Click), Keys.None))
        If IsFlottant Then
            Contexte.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.8"),
                                                       New EventHandler(AddressOf MenuOutils_Click), Keys.None))
        End If

        If Sender.ContextMenuStrip IsNot Nothing Then Sender.ContextMenuStrip.Dispose()
        Sender.ContextMenuStrip = Contexte
        ' Shown at the mouse position relative to the sender.
        Sender.ContextMenuStrip.Show(Sender, New Point(e.X, e.Y))
    End Sub

    ''' <summary>
    ''' Cases follow item positions in ContexteMenu, not the numbers in the text keys ("Dock.9" is
    ''' item 4 and "Dock.8" is item 5). When Dock is none of the four edges, no dock item is added
    ''' and every position moves down by one, which is offset below. Any change to the menu order must be mirrored here.
    ''' </summary>
    Public Sub MenuOutils_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim miSelect As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' The item's index within the menu built by ContexteMenu.
        Dim indexSelect As Integer = miSelect.GetCurrentParent.Items.IndexOf(miSelect)
        If Me.Dock = DockStyle.Fill OrElse Me.Dock = DockStyle.None Then indexSelect += 1
        Select Case indexSelect
            Case 0
                ' Swaps Top and Bottom docking and moves Splitter to the matching edge. For Left
                ' or Right, item 0 changes nothing here.
                If Me.Dock = DockStyle.Top Then
                    Splitter.Dock = DockStyle.Top
                    Me.Dock = DockStyle.Bottom
                ElseIf Me.Dock = DockStyle.Bottom Then
                    Splitter.Dock = DockStyle.Bottom
                    Me.Dock = DockStyle.Top
                End If
            Case 1
                ' Like the close button, this raises VisibleChange.
                SetVisibility(False)
            Case 2
                ' Puts the panel on top of its siblings in z-order.
                Me.BringToFront()
            Case 3
                ' Same event as the third title slot, but IsLoadPoints is not set, so the title
                ' slot stays available.
                RaiseEvent LoadPoints()
            Case 4
                RaiseEvent RemoveCoucheActive()
            Case 5
                onFenetreFlottante()
        End Select
    End Sub
    Private Sub onFenetreFlottante()
        RaiseEvent FenetreFlottante()
    End Sub
#End Region

End Class
