' A dockable tool panel control that sits on one edge of its parent, shows a title strip with an
' icon, a close cross and a pin, hosts controls added through AddControl in Panel1, and can be
' resized by dragging Splitter. Its thickness along the docked axis (Dimension) is clamped between
' DimensionMin and half the parent's size. Reduit and Agrandit set mModeDeroulant and start
' mTimer, whose ticks shrink the panel in 40 pixel steps down to the collapsed strip or jump it
' back to DimensionMax, then raise AfterReduit or AfterAgrandit. When unpinned, the panel
' collapses one second after the mouse leaves Panel3 and expands after 200 ms of hovering over the
' strip button, while the context menu re-docks, hides, raises or asks the host to float it
' through events.
Imports System.ComponentModel
Imports SELRAZO.Config.Displays
Imports SELRAZO.Config.Symboles
Imports SELRAZO.Config.Déclarations

Public Class MyDockFormPanelNew
    Inherits UserControl
    ''' <summary>
    ''' Animation timer started by Reduit and Agrandit; each tick is routed by mModeDeroulant and
    ''' the timer stops itself once the target size is reached.
    ''' </summary>
    Private WithEvents mTimer As Timer
    ''' <summary>
    ''' One-shot delay, started when the mouse leaves Panel3 while the panel is unpinned, that
    ''' collapses the panel when it fires.
    ''' </summary>
    Private WithEvents mTimerLeave As Timer
    ''' <summary>
    ''' One-shot hover delay, started while the mouse is over RButton on the collapsed strip, that
    ''' expands the panel when it fires.
    ''' </summary>
    Private WithEvents mTimerEnterButton As Timer

    Public Enum OrientationPanel
        Vertical = 0
        Horizontal = 1
    End Enum
   
    Private mOrientation As OrientationPanel = OrientationPanel.Vertical

    ''' <summary>
    ''' Pinned state: True keeps the panel expanded, False lets it collapse automatically; the pin
    ''' glyph and the MouseUp toggle both read it.
    ''' </summary>
    Private IsEpingle As Boolean = True
    ''' <summary>
    ''' Hover flags set by Panel3_MouseMove and read by DrawBarrePanel3 to draw the raised frame
    ''' behind the cross or the pin; at most one is True at a time.
    ''' </summary>
    Private IsOnCroix As Boolean = False
    Private IsOnEpingle As Boolean = False

    Private mImageString As String

    Private Enum EtatBarre
        Reduit = 0
        Agrandit = 1
    End Enum
    ''' <summary>
    ''' Tells mTimer_Tick which direction the running animation goes.
    ''' </summary>
    Private mModeDeroulant As EtatBarre = EtatBarre.Agrandit

    ''' <summary>
    ''' Expanded size restored by Agrandit; Reduit and Panel3_MouseMove overwrite it with the
    ''' current size so a user-resized panel comes back at that size.
    ''' </summary>
    Private mMaxDim As Integer = 200
    ''' <summary>
    ''' Thickness of the collapsed strip; Dimension never sets a size below it.
    ''' </summary>
    Private mMinDim As Integer = 20
    Private RButton As New Rectangle

    ''' <summary>
    ''' True from the start of Reduit or Agrandit until the final tick; hover and click expansion
    ''' are ignored while it is set.
    ''' </summary>
    Public DeroulementEnCours As Boolean = False
    Private SplitterEnCours As Boolean = False
    Private mOldDimension As Integer
    Private IsDeroulant As Boolean = True
    Private IsFlottant As Boolean = True

    Private mBmpTitre As Bitmap

    Public InfoTip As New MyPBoxToolTip

   

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()


        ' Double buffering with all painting done in user code keeps the custom title bar from
        ' flickering during the 1 ms resize animation.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
              ControlStyles.UserPaint Or _
              ControlStyles.DoubleBuffer Or _
              ControlStyles.ResizeRedraw Or _
              ControlStyles.Selectable Or _
              ControlStyles.ContainerControl, True)

        MyBase.Text = "Barre d'outils"

        ' A 1 ms interval makes each animation tick run as soon as the message loop allows, so the
        ' 40 pixel steps follow each other quickly.
        mTimer = New Timer
        mTimer.Interval = 1
        mTimer.Enabled = False

        mTimerLeave = New Timer
        mTimerLeave.Interval = 1000
        mTimerLeave.Enabled = False

        mTimerEnterButton = New Timer
        mTimerEnterButton.Interval = 200
        mTimerEnterButton.Enabled = False

        InfoTip.Font = New Font(InfoTip.Font.FontFamily, 7, FontStyle.Regular)


    End Sub
    ''' <summary>
    ''' Invalidate(True) repaints the child panels as well, so the title text drawn on Panel3
    ''' follows the new value.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(""), Browsable(True)> Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            Me.Invalidate(True)
        End Set
    End Property
    ''' <summary>
    ''' The setter ignores any value that MySymbole does not recognise as a symbol, so the previous
    ''' icon stays.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("")> Public Property ImageString() As String
        Get
            Return mImageString
        End Get
        Set(ByVal value As String)
            If MySymbole.IsAssemblySymbol(value) Then mImageString = value
        End Set

    End Property
    ''' <summary>
    ''' Setting the property also runs the animation: False collapses the panel through Reduit, True
    ''' expands it through Agrandit.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("True")> Public Property Epingle() As Boolean
        Get
            Return IsEpingle
        End Get
        Set(ByVal value As Boolean)

            IsEpingle = value
            If Not IsEpingle Then
                Reduit()
            Else
                Agrandit()
            End If

            Me.Invalidate()
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("True")> Public Property Flottant() As Boolean
        Get
            Return IsFlottant
        End Get
        Set(ByVal value As Boolean)
            IsFlottant = value
        End Set
    End Property


    Public Event AfterReduit(ByVal Sender As Object)
    Public Event AfterAgrandit(ByVal Sender As Object)
    Public Event GroupeChanged(ByVal Gr As String)
    Public Event NomGroupeChanged(ByVal NomGroupe As String)
    Public Event VisibleChange(ByVal Sender As Object, ByVal Visible As Boolean)
    Public Event FenetreFlottante()

    ''' <summary>
    ''' Puts Splitter on the edge facing the parent's interior and the title bar on top, based on
    ''' the current Dock; with a Dock that does not match the orientation (such as Fill or None),
    ''' the children keep their docks and only their sizes change.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(GetType(OrientationPanel), "Vertical")> Public Property Orientation() As OrientationPanel
        Get
            Return mOrientation
        End Get
        Set(ByVal value As OrientationPanel)
            mOrientation = value
            Select Case mOrientation
                Case OrientationPanel.Horizontal
                    If (Me.Dock = System.Windows.Forms.DockStyle.Bottom) Then
                        Splitter.Dock = DockStyle.Top
                        BarreTitre.Dock = DockStyle.Top
                        Panel1.Dock = DockStyle.Fill

                    ElseIf (Me.Dock = System.Windows.Forms.DockStyle.Top) Then


                        Splitter.Dock = DockStyle.Bottom
                        BarreTitre.Dock = DockStyle.Top
                        Panel1.Dock = DockStyle.Fill


                    End If
                    ' The splitter is a 2 pixel bar spanning the panel, across the docked axis.
                    Splitter.Size = New Drawing.Size(Me.Width, 2)
                    BarreTitre.Size = New Drawing.Size(Me.Width, 20)


                Case Is = OrientationPanel.Vertical
                    If (Me.Dock = System.Windows.Forms.DockStyle.Left) Then

                        Splitter.Dock = System.Windows.Forms.DockStyle.Right
                        BarreTitre.Dock = System.Windows.Forms.DockStyle.Top
                        Panel1.Dock = DockStyle.Fill

                    ElseIf (Me.Dock = System.Windows.Forms.DockStyle.Right) Then

                        Splitter.Dock = System.Windows.Forms.DockStyle.Left
                        BarreTitre.Dock = System.Windows.Forms.DockStyle.Top
                        Panel1.Dock = DockStyle.Fill

                    End If

                    Splitter.Size = New Drawing.Size(2, Me.Height)
                    BarreTitre.Size = New Drawing.Size(Me.Width, 20)

            End Select

            Me.Invalidate()
        End Set
    End Property

    Public Property DimensionMax() As Integer
        Get
            Return mMaxDim
        End Get
        Set(ByVal Value As Integer)
            mMaxDim = Value
        End Set
    End Property

    Private Property DimensionMin() As Integer
        Get
            Return mMinDim
        End Get
        Set(ByVal Value As Integer)
            mMinDim = Value
        End Set
    End Property

    ''' <summary>
    ''' Thickness along the docked axis: Height when horizontal, Width when vertical.
    ''' </summary>
    Private Property Dimension() As Integer
        Get
            Select Case mOrientation
                Case OrientationPanel.Horizontal
                    Return Me.Height
                Case OrientationPanel.Vertical
                    Return Me.Width
            End Select
        End Get
        Set(ByVal value As Integer)
            Select Case mOrientation
                Case OrientationPanel.Horizontal
                    ' Clamps the requested size between DimensionMin and half the parent; for
                    ' example, with a parent 600 high, 350 becomes 300 and 10 becomes 20.
                    If (value < ParentDimension / 2 And value >= DimensionMin) Then
                        'pour ne pas dépasser la moitié de la dimension du parent
                        Me.Height = value
                    ElseIf value < DimensionMin Then
                        Me.Height = DimensionMin
                    ElseIf value >= (ParentDimension / 2) Then
                        ' ParentDimension / 2 is a Double and CInt rounds half to even, so a
                        ' parent 301 high gives 150.5, which becomes 150.
                        Me.Height = CInt(ParentDimension / 2)
                    End If
                Case OrientationPanel.Vertical
                    If (value < ParentDimension / 2 And value >= DimensionMin) Then
                        'pour ne pas dépasser la moitié de la dimension du parent
                        Me.Width = value
                    ElseIf value < DimensionMin Then
                        Me.Width = DimensionMin
                    ElseIf value >= (ParentDimension / 2) Then
                        Me.Width = CInt(ParentDimension / 2)
                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Size of the parent along the docked axis, used as the upper clamp in Dimension; with no
    ''' parent it falls back to 100, capping the panel at 50.
    ''' </summary>
    Private ReadOnly Property ParentDimension() As Integer
        Get
            Select Case mOrientation
                Case OrientationPanel.Horizontal
                    If Not Me.Parent Is Nothing Then Return Me.Parent.Height
                Case OrientationPanel.Vertical
                    If Not Me.Parent Is Nothing Then Return Me.Parent.Width
            End Select
            Return 100 ' Ne doit jamais arriver
        End Get

    End Property

    ''' <summary>
    ''' The event is raised before Visible changes, so handlers still see the old visibility on the
    ''' control.
    ''' </summary>
    Public Sub SetVisibility(ByVal Visible As Boolean)
        RaiseEvent VisibleChange(Me, Visible)
        Me.Visible = Visible
    End Sub

    ''' <summary>
    ''' Each added control fills Panel1; adding a second one stacks it over the first.
    ''' </summary>
    Public Sub AddControl(ByVal C As Control)
        Panel1.Controls.Add(C)
        C.Dock = DockStyle.Fill

    End Sub

    ''' <summary>
    ''' In vertical mode the title bar goes back to the top once the panel is expanded;
    ''' CacheControls had made it fill the narrow strip.
    ''' </summary>
    Private Sub AfficheControls()
        If mOrientation = OrientationPanel.Vertical Then
            BarreTitre.Dock = DockStyle.Top
        End If
        Panel1.Visible = True
        BarreTitre.Visible = True
        Splitter.Visible = True
        PanelIcon.Visible = True

    End Sub
    ''' <summary>
    ''' BarreTitre stays visible on purpose: it is the collapsed strip on which the expand button is
    ''' drawn.
    ''' </summary>
    Private Sub CacheControls()
        If mOrientation = OrientationPanel.Vertical Then
            BarreTitre.Dock = DockStyle.Fill
        End If
        Panel1.Visible = False
        PanelIcon.Visible = False
        Splitter.Visible = False
    End Sub

    Public Sub Reduit()
        DeroulementEnCours = True
        InfoTip.Visible = False
        mModeDeroulant = EtatBarre.Reduit
        ' Stores the current size as the size to restore, unless the panel is already collapsed,
        ' so a second Reduit does not overwrite it with the minimum.
        If Me.Dimension <> DimensionMin Then mMaxDim = Me.Dimension
        mTimer.Start()
    End Sub

    ''' <summary>
    ''' Controls are shown before the timer starts; the first tick then jumps straight to
    ''' DimensionMax instead of stepping.
    ''' </summary>
    Public Sub Agrandit()
        DeroulementEnCours = True
        mModeDeroulant = EtatBarre.Agrandit
        AfficheControls()
        mTimer.Start()

    End Sub

    Private Sub DerouleAgrandit_Tick()
        ' DimensionMax still goes through the Dimension clamp, so it never exceeds half the
        ' parent.
        Dimension = DimensionMax
        AfficheControls()
        DeroulementEnCours = False
        mTimer.Stop()
        Invalidate(True)
        RaiseEvent AfterAgrandit(Me)
    End Sub

    Private Sub DerouleReduit_Tick()

        ' Shrinks 40 pixels per tick; from 200 with a minimum of 20 it goes 160, 120, 80, 40, then
        ' 20 (clamped), and the next tick finishes, hiding the children and raising AfterReduit.
        If ((Me.Dimension > DimensionMin) And IsDeroulant) Then
            Me.Dimension = Me.Dimension - 40
            Invalidate(True)
        Else
            Dimension = DimensionMin
            DeroulementEnCours = False
            CacheControls()
            mTimer.Stop()
            ' Panel3 is repainted so it switches from the title drawing to the collapsed button
            ' drawing.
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
        ' Stopped first so the timer acts only once per start.
        mTimerLeave.Stop()
        Reduit()
    End Sub
    Private Sub mTimerEnterButton_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerEnterButton.Tick
        mTimerEnterButton.Stop()
        ' A hover that completes during a running animation is dropped rather than queued.
        If Not Me.DeroulementEnCours Then
            Agrandit()
        End If
    End Sub
    Private Sub DrawIcon(ByVal g As Graphics)
        Dim SolidBrush As SolidBrush
        SolidBrush = New SolidBrush(SystemColors.ActiveCaption)
        ' The icon background uses the caption color so it blends with the title bar.
        g.FillRectangle(SolidBrush, New RectangleF(0, 0, PanelIcon.Width, PanelIcon.Height))
        If MySymbole.IsAssemblySymbol(mImageString) Then

            MySymbole.DrawMIS(g, mImageString, True, New RectangleF(4, 2, 16, 16))

        End If
        SolidBrush.Dispose()
    End Sub
    ' dessine l'icône et le bouton épingle et croix
    Private Sub DrawBarrePanel3(ByVal Sender As Object, ByVal g As Graphics)
        Dim SolidBrush As SolidBrush
        Dim R As RectangleF
        Dim SolidBrushText As SolidBrush
        ' Exits before any pen or brush is created, so nothing is left undisposed on a panel too
        ' narrow to draw in.
        If Me.Width <= 4 Then Exit Sub
        SolidBrush = New SolidBrush(SystemColors.ActiveCaption)
        SolidBrushText = New SolidBrush(SystemColors.ActiveCaptionText)
        Dim Pen As New Pen(SystemColors.ControlDark)
        If Sender Is Panel3 Then ' la barre de titre

            ' At DimensionMin the panel counts as collapsed, and only the expand button for the
            ' current orientation is drawn.
            If Me.Dimension = DimensionMin Then ' s'il est à l'état ruban
                ' dessine un bouton horizontal ou vertical suivant son Orientation

                Select Case mOrientation
                    Case OrientationPanel.Horizontal
                        DrawButtonHorizontal(g)
                    Case OrientationPanel.Vertical
                        DrawButtonVertical(g)
                End Select
            Else ' il est étendu (IsOnCroix true ou false)
                ' dessine le titre
                R = New RectangleF(0, 0, Panel3.Width, Panel3.Height)
                g.FillRectangle(SolidBrush, R)
                g.DrawRectangle(Pen, Rectangle.Round(R))
                Dim R1 As RectangleF
                Dim StringFormat As New StringFormat
                StringFormat.LineAlignment = StringAlignment.Center
                StringFormat.Alignment = StringAlignment.Near
                ' Text is clipped 40 pixels before the right edge to leave room for the pin and
                ' cross buttons, each 20 pixels wide.
                R1 = New RectangleF(0, 0, Panel3.Width - 40, Panel3.Height)
                g.DrawString(Text, Me.Font, SolidBrushText, R1, StringFormat)
                StringFormat.Dispose()
                ' si la souris est sur la zone du dessin de la croix
                ' ou de l'épingle, courbes en 3D

                R = New RectangleF(Panel3.Width - 20, 3, 14, 14)
                If IsOnCroix Then
                    DrawOnCroix(g, R)
                End If
                DrawCroix(g, R)
                R = New RectangleF(Panel3.Width - 40, 3, 14, 14)
                If IsOnEpingle Then
                    DrawOnEpingle(g, R)
                End If
                DrawEpingle(g, R)
            End If
        Else
            ' Any sender other than Panel3 must be a MyPanel, and it gets only the filled and
            ' outlined background.
            Dim Panel As MyPanel = CType(Sender, MyPanel)
            R = New RectangleF(0, 0, Panel.Width, Panel.Height)
            g.FillRectangle(SolidBrush, R)
            g.DrawRectangle(Pen, Rectangle.Round(R))
        End If
        Pen.Dispose()
        SolidBrush.Dispose()
        SolidBrushText.Dispose()
    End Sub
    ' dessine la croix
    Private Sub DrawCroix(ByVal g As Graphics, ByVal R As RectangleF)
        ' Shrinks the 14 pixel box by 3 pixels on each side, so the cross glyph is 8 pixels
        ' square.
        R.Inflate(-3, -3)
        MySymbole.DrawMIS(g, "SupprimerBlanc", True, R)
    End Sub
    ' dessine le fond de la croix si la souris est dessus (3D)
    Private Sub DrawOnCroix(ByVal g As Graphics, ByVal R As RectangleF)
        If Me.IsOnCroix Then
            Dim GrState As Drawing2D.GraphicsState
            ' The state is saved and restored so the centre translation does not carry over to
            ' DrawCroix, which is drawn next with the same untranslated rectangle.
            GrState = g.Save()
            g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
            Dim PenL As New Pen(SystemColors.ActiveCaptionText, 2)
            PenL.StartCap = Drawing2D.LineCap.Round
            PenL.EndCap = Drawing2D.LineCap.Round
            Dim PenD As New Pen(Color.Black, 2)
            ' Light top and left edges plus black right and bottom edges give the button a raised
            ' look.
            g.DrawLine(PenL, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
            g.DrawLine(PenL, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)
            g.DrawLine(PenD, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
            g.DrawLine(PenD, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)
            PenL.Dispose()
            PenD.Dispose()
            g.Restore(GrState)
        End If
    End Sub
    ' dessine l'épingle
    Private Sub DrawEpingle(ByVal g As Graphics, ByVal R As RectangleF)
        R.Inflate(-2, -2)
        ' An unpinned panel shows the slanted pin glyph and a pinned one the upright glyph.
        If IsEpingle = False Then
            MySymbole.DrawMIS(g, "EpingleBiais", True, R)
        Else
            MySymbole.DrawMIS(g, "Epingle", True, R)
        End If
    End Sub
    ' dessine le fond de l'épingle si la souris est dessus (3D)
    Private Sub DrawOnEpingle(ByVal g As Graphics, ByVal R As RectangleF)

        If IsOnEpingle Then
            Dim GrState As Drawing2D.GraphicsState
            GrState = g.Save()
            ' Same raised frame as DrawOnCroix, drawn in a coordinate system centred on the button
            ' and then restored.
            g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)
            Dim PenL As New Pen(SystemColors.ActiveCaptionText, 2)
            Dim PenD As New Pen(Color.Black, 2)
            g.DrawLine(PenL, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
            g.DrawLine(PenL, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)
            g.DrawLine(PenD, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
            g.DrawLine(PenD, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)
            PenL.Dispose()
            PenD.Dispose()
            g.Restore(GrState)
        End If
    End Sub

    Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
        mOldDimension = Dimension
        ' Layout stays suspended for the whole drag until DeplacementSplitterFin resumes it.
        Me.SuspendLayout()
        SplitterEnCours = True
    End Sub
    ''' <summary>
    ''' x and y are mouse coordinates relative to the splitter. For a bottom-docked panel the
    ''' splitter is on top, so dragging up (negative y) grows the panel: height 150 with y = -30
    ''' gives 180. For a top-docked panel the new height is the splitter's top plus y, for example
    ''' 148 + 12 = 160.
    ''' </summary>
    Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
        Select Case Me.Dock
            Case System.Windows.Forms.DockStyle.Bottom
                Dimension = Dimension - y
            Case System.Windows.Forms.DockStyle.Top
                Dimension = (Me.Splitter.Location.Y + y)
            Case System.Windows.Forms.DockStyle.Left
                Dimension = (Me.Splitter.Location.X + x)
            Case System.Windows.Forms.DockStyle.Right
                Dimension = Dimension - x
        End Select

        mOldDimension = Dimension
    End Sub
    Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
        ' The release position is applied once more so the final size matches where the button was
        ' let go.
        DeplacementSplitterEnCours(x, y)
        Me.ResumeLayout()
        SplitterEnCours = False
    End Sub
    Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown
        If e.Button = MouseButtons.Left Then
            DeplacementSplitterDebut(e.X, e.Y)
        End If
    End Sub
    Private Sub Splitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseEnter
        Select Case mOrientation
            Case OrientationPanel.Horizontal
                Me.Cursor = Cursors.SizeNS
            Case OrientationPanel.Vertical
                Me.Cursor = Cursors.SizeWE
        End Select
    End Sub
    Private Sub Splitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Splitter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseMove
        ' Only drags with the left button resize the panel; a plain hover over the splitter does
        ' nothing.
        If e.Button = MouseButtons.Left Then
            DeplacementSplitterEnCours(e.X, e.Y)

        End If
    End Sub
    Private Sub Splitter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseUp
        If e.Button = MouseButtons.Left Then
            DeplacementSplitterFin(e.X, e.Y)

        End If
    End Sub
    Private Sub Panel3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.MouseEnter
        ' Coming back onto the title bar cancels a pending auto-collapse.
        If Not IsEpingle Then
            mTimerLeave.Stop()
        End If
    End Sub
    Private Sub Panel3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel3.MouseLeave
        ' The collapse delay is not armed while an animation is running.
        If Not IsEpingle AndAlso Not mTimer.Enabled Then
            mTimerLeave.Start()

        End If

    End Sub

    Private Sub Panel3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseMove
        ' place la croix et l'épingle en "On" si besoin , affiche leur tooltip
        Me.Cursor = Cursors.Default
        ' Keeps the expanded size distinct from the collapsed one; with a minimum of 20,
        ' DimensionMax becomes 200.
        If DimensionMin = DimensionMax Then
            DimensionMax = 10 * DimensionMin
        End If

        ' While expanded, the current size, which may come from a splitter drag, becomes
        ' DimensionMax, so the Dimension = DimensionMax test in Panel3_MouseUp holds and the
        ' buttons respond.
        If Dimension <> DimensionMin Then

            '  Si on est dans la zone du Panel3
            DimensionMax = Me.Dimension
            Dim R1 As New RectangleF(Panel3.Width - 20, 2, 16, 16)
            Dim R2 As New RectangleF(Panel3.Width - 40, 2, 16, 16)
            If R1.Contains(e.X, e.Y) Then
                IsOnCroix = True
                ' The tip is set and moved only when it is not already showing this text, so it
                ' does not jump with every mouse move over the same button.
                If Not (InfoTip.Visible And InfoTip.Text = "Fermer") Then
                    InfoTip.Text = "Fermer"
                    AfficheTip()
                End If
                IsOnEpingle = False
            ElseIf R2.Contains(e.X, e.Y) Then
                IsOnEpingle = True
                If Not (InfoTip.Visible And InfoTip.Text = "Masquer automatiquement") Then
                    InfoTip.Text = "Masquer automatiquement"
                    AfficheTip()
                End If
                IsOnCroix = False
            Else
                InfoTip.Visible = False
                ' Clears the hover flags and repaints only when one was set, which removes the
                ' raised frame.
                If IsOnCroix Or IsOnEpingle Then
                    IsOnEpingle = False
                    IsOnCroix = False
                    Panel3.Invalidate()
                End If
            End If
            Panel3.Invalidate()
        ElseIf Dimension = DimensionMin Then
            ' Over the collapsed button the hover delay is started; moving off it cancels the
            ' pending expansion.
            If RButton.Contains(e.X, e.Y) And Not DeroulementEnCours Then
                mTimerEnterButton.Start()
            ElseIf mTimerEnterButton.Enabled Then
                mTimerEnterButton.Stop()

            End If
        End If


    End Sub

    Private Sub Panel3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel3.MouseUp
        InfoTip.Visible = False
        If e.Button = MouseButtons.Left Then
            ' est il en mode resumè
            If DimensionMin = DimensionMax Then
                DimensionMax = 10 * DimensionMin
            End If
            If Dimension = DimensionMin Then
                Dim R As RectangleF
                ' The click area on the collapsed strip is a fixed 25 by 100 rectangle starting at
                ' (5, 20), not RButton.
                R = New RectangleF(5, 20, 25, 100)
                If R.Contains(e.X, e.Y) And Not DeroulementEnCours Then
                    Agrandit()
                End If
            ElseIf Dimension = DimensionMax Then

                ' Si on est dans la zone du Panel3
                Dim R1 As New RectangleF(Panel3.Width - 20, 2, 16, 16)
                Dim R2 As New RectangleF(Panel3.Width - 40, 2, 16, 16)
                ' The pin toggles the field directly rather than the Epingle property: unpinning
                ' collapses through Reduit, and pinning only repaints because the panel is already
                ' expanded.
                If R2.Contains(e.X, e.Y) Then
                    ' Appel à la procedure réduit
                    If IsEpingle Then
                        IsEpingle = Not IsEpingle
                        Reduit()
                    Else
                        IsEpingle = Not IsEpingle
                        Panel3.Invalidate()
                    End If
                ElseIf R1.Contains(e.X, e.Y) Then

                    ' Goes through SetVisibility so VisibleChange is raised, as the Masquer
                    ' menu item does.
                    Me.SetVisibility(False)
                End If
            End If
        ElseIf e.Button = MouseButtons.Right Then

            ' A right click anywhere on the title bar opens the same menu as the icon.
            ContexteMenu(Panel3, e)
        End If
    End Sub

    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel3.Paint
        DrawBarrePanel3(sender, e.Graphics)

    End Sub

    Private Sub PanelIcon_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelIcon.Paint
        DrawIcon(e.Graphics)
    End Sub

    ''' <summary>
    ''' Places the tip 20 pixels below the cursor and pulls it back inside the screen; with a screen
    ''' 1920 wide, a tip 150 wide and the cursor at 1850, Left becomes 1770.
    ''' </summary>
    Private Sub AfficheTip()

        InfoTip.Left = Cursor.Position.X
        InfoTip.Top = Cursor.Position.Y + 20
        If InfoTip.Left + InfoTip.Width > CONFIG.GENERAL.ScreenResolution.Width Then InfoTip.Left = CONFIG.GENERAL.ScreenResolution.Width - InfoTip.Width
        If InfoTip.Top + InfoTip.Height > CONFIG.GENERAL.ScreenResolution.Height Then InfoTip.Top = CONFIG.GENERAL.ScreenResolution.Height - InfoTip.Height
        ' AffichageFlottant is called only when the tip is hidden; a visible tip is just moved.
        If Not InfoTip.Visible Then InfoTip.AffichageFlottant()

    End Sub
    Private Sub PanelIcon_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelIcon.MouseDown
        ' Either mouse button on the icon opens the menu.
        If e.Button = MouseButtons.Right Or e.Button = MouseButtons.Left Then
            ContexteMenu(PanelIcon, e)
        End If
    End Sub
    ''' <summary>
    ''' Builds a new menu on each call; the first item offers the opposite edge only when docked on
    ''' a side, and the float item appears only when IsFlottant is True.
    ''' </summary>
    Public Sub ContexteMenu(ByVal Sender As MyPanel, ByVal e As MouseEventArgs)
        Dim A As New EventHandler(AddressOf MenuOutils_Click)
        Dim C As New ContextMenu

        If Me.Dock = DockStyle.Left Then
            C.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ancrer à droite", A, Shortcut.None))
        ElseIf Me.Dock = DockStyle.Right Then
            C.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ancrer à gauche", A, Shortcut.None))
        ElseIf Me.Dock = DockStyle.Top Then
            C.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ancrer en bas", A, Shortcut.None))
        ElseIf Me.Dock = DockStyle.Bottom Then
            C.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ancrer en haut", A, Shortcut.None))
        End If
        C.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Masquer", A, Shortcut.None))
        C.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Mettre au premier plan", A, Shortcut.None))
        If Me.IsFlottant Then
            C.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Fenêtre flottante", A, Shortcut.None))
        End If


        ' The previous menu on this panel is disposed before it is replaced, so repeated opens do
        ' not pile up menus.
        If Sender.ContextMenu IsNot Nothing Then Sender.ContextMenu.Dispose()
        Sender.ContextMenu = C
        Sender.ContextMenu.Show(Sender, New Point(e.X, e.Y))

    End Sub
    Public Sub MenuOutils_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Index is the item's position in the order ContexteMenu added it: 0 re-dock, 1 hide, 2
        ' bring to front, 3 float. Any change to the items or their order there must be mirrored
        ' here. Item 3 exists only when IsFlottant is True. Item 0 exists only when docked on a
        ' side, so the index is shifted otherwise.
        Dim Index As Integer = CType(sender, MenuItem).Index
        ' With Dock None, the "Mettre au premier plan" item has Index 1, and the shift makes it 2.
        If Me.Dock = DockStyle.None OrElse Me.Dock = DockStyle.Fill Then Index += 1
        Select Case Index
            Case 0
                Me.ChangeDock()

            Case 1
                Me.SetVisibility(False)
            Case 2
                Me.BringToFront()
            Case 3
                Me.onFenetreFlottante()
        End Select
    End Sub
    Public Property SplitterDock() As DockStyle
        Get
            Return Splitter.Dock
        End Get
        Set(ByVal Value As DockStyle)
            Splitter.Dock = Value
        End Set

    End Property
    ''' <summary>
    ''' Swaps the panel to the opposite edge on the same axis, so Orientation stays valid, and moves
    ''' Splitter to the side that will face the parent's interior; with Dock None or Fill nothing
    ''' changes.
    ''' </summary>
    Public Sub ChangeDock()
        If (Me.Dock = System.Windows.Forms.DockStyle.Left) Then
            Splitter.Dock = System.Windows.Forms.DockStyle.Left
            Me.Dock = System.Windows.Forms.DockStyle.Right
        ElseIf (Me.Dock = System.Windows.Forms.DockStyle.Right) Then

            Splitter.Dock = System.Windows.Forms.DockStyle.Right
            Me.Dock = System.Windows.Forms.DockStyle.Left

        ElseIf (Me.Dock = System.Windows.Forms.DockStyle.Top) Then
            Splitter.Dock = System.Windows.Forms.DockStyle.Top

            Me.Dock = System.Windows.Forms.DockStyle.Bottom
        ElseIf (Me.Dock = System.Windows.Forms.DockStyle.Bottom) Then

            Splitter.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.Dock = System.Windows.Forms.DockStyle.Top

        End If
    End Sub
    
    ''' <summary>
    ''' Floating is left to whatever handles FenetreFlottante; the control itself does not change.
    ''' </summary>
    Private Sub onFenetreFlottante()
        RaiseEvent FenetreFlottante()
    End Sub

End Class
