' Implements a docked panel that folds down to a thin title strip and unfolds again. Its title bar
' carries close and pin buttons, a draggable splitter sits on its inner edge, and a context menu
' switches its side or asks for floating. Reduit and Agrandit set the mode and start mTimer, whose
' ticks shrink the panel 40 pixels at a time or restore it in one step, then hide or show the
' inner controls and raise AfterReduit or AfterAgrandit. Every size change goes through Dimension,
' which maps to Width or Height by Orientation and clamps between DimensionMin and half the
' parent's size. When unpinned, leaving the title bar with no animation running starts a
' one-second fold countdown, and hovering the folded button area starts a 200 ms unfold delay;
' DeroulementEnCours, DimensionMax and the hover flags are the state these handlers and the
' painting share.
Imports System.ComponentModel
Imports Selrazo.Config.Symboles
Imports Selrazo.Config

''' <summary>
''' The designer children used here are Panel1 (content added by AddControl), Panel3 (painted as
''' title bar or folded button and hit-tested for the close and pin buttons), PanelIcon (painted
''' with ImageString, opens the context menu), Splitter (drag handle) and BarreTitre, which is
''' docked and shown with them.
''' </summary>
Public Class MyDockFormPanelNew

#Region "- MyPanel - Voir les Constructeurs et la Gestion de la suppression des ressources "
    ' Représente un tableau de bord DockPanel, dont le bord situe du côté de l'attache
    ' est garnie d'une barre de titre, d'un splitter, et qui est liée à une combo box ds la fenetre parent.
#Region " Variables "

    ''' <summary>
    ''' Animation timer for folding and unfolding; its Tick dispatches on mModeDeroulant, and it
    ''' runs from Reduit or Agrandit until the target size is reached.
    ''' </summary>
    Private WithEvents mTimer As Timer
    Private WithEvents mTimerLeave As Timer 'Timer qui sert à refermer la panel avec un retard si option épingle désactivée
    Private WithEvents mTimerEnterButton As Timer 'Timer qui sert à gérer l'effet ano
    ''' <summary>
    ''' Decides whether Dimension reads and writes Width (Vertical) or Height (Horizontal), and
    ''' which Dock sides the Orientation setter lays out.
    ''' </summary>
    Private mOrientation As OrientationPanel = OrientationPanel.Vertical
    ''' <summary>
    ''' Pinned state: when False the panel folds by itself after the pointer leaves the title bar,
    ''' and a click on the pin toggles it.
    ''' </summary>
    Private IsEpingle As Boolean = True
    ''' <summary>
    ''' Hover flags set by Panel3_MouseMove so that DrawBarrePanel3 draws a raised frame around the
    ''' close or pin button under the pointer.
    ''' </summary>
    Private IsOnCroix As Boolean = False
    Private IsOnEpingle As Boolean = False
    Private mImageString As String = "" 'Symbole à afficher
    ''' <summary>
    ''' Selects which step mTimer_Tick performs; set only by Reduit and Agrandit, just before mTimer
    ''' starts.
    ''' </summary>
    Private mModeDeroulant As EtatBarre = EtatBarre.Agrandit 'Etat en cours (Reduit ou Agrandit)
    ''' <summary>
    ''' Size restored on unfold. Reduit stores the current size here before folding, and
    ''' Panel3_MouseMove keeps it equal to the current size while unfolded, so an unfold returns to
    ''' the last size rather than to 200.
    ''' </summary>
    Private mMaxDim As Integer = 200 'dim à l'état déroulé
    Private mMinDim As Integer = 20 'dim à l'état roule
    ''' <summary>
    ''' Hit area tested by Panel3_MouseMove while folded to start the hover delay; Panel3_MouseUp
    ''' uses its own local rectangle of the same name instead.
    ''' </summary>
    Private RButton As New Rectangle 'Button épingle ou croix pour la gestion du Mouse Enter
    ''' <summary>
    ''' True from Reduit or Agrandit until the matching tick ends the animation; the hover and click
    ''' handlers do not start an unfold while it is set.
    ''' </summary>
    Public DeroulementEnCours As Boolean = False 'Vrai si déroulement en cours
    Private SplitterEnCours As Boolean = False 'vrai si deplacement du splitter en cours
    Private mOldDimension As Integer 'pour le déplacement du splitter
    ''' <summary>
    ''' When False, a fold skips the 40-pixel steps and collapses on the next tick.
    ''' </summary>
    Private IsDeroulant As Boolean = True
    ''' <summary>
    ''' Controls whether the context menu gets the floating entry, which is index 3 in
    ''' MenuOutils_Click.
    ''' </summary>
    Private IsFlottant As Boolean = True
    Private mBmpTitre As Bitmap
    ''' <summary>
    ''' Shown by AfficheTip over the close and pin buttons; hidden on mouse up, when the pointer
    ''' leaves those buttons, and when folding starts.
    ''' </summary>
    Public InfoTip As MyPBoxToolTip = New MyPBoxToolTip 'Tooltip d'information

#End Region

#Region " Evènemnets "

#Region" Evènement : AfterReduit "
    ''' <summary>
    ''' Raised once per fold, after the last tick has set the minimum size and hidden the inner
    ''' controls.
    ''' </summary>
    Public Event AfterReduit(ByVal Sender As Object)
#End Region

#Region " Evènement : AfterAgrandit "
    ''' <summary>
    ''' Raised after the single unfold tick has applied DimensionMax and shown the inner controls.
    ''' </summary>
    Public Event AfterAgrandit(ByVal Sender As Object)
#End Region

#Region" Evènement : GroupeChanged "
    Public Event GroupeChanged(ByVal Gr As String)
#End Region

#Region" Evènement : NomGroupeChanged "
    Public Event NomGroupeChanged(ByVal NomGroupe As String)
#End Region

#Region" Evènement : Visible Changed "
    ''' <summary>
    ''' Raised by SetVisibility before Visible changes, so handlers still read the old Visible value
    ''' on the panel.
    ''' </summary>
    Public Event VisibleChange(ByVal Sender As Object, ByVal Visible As Boolean)
#End Region

#Region "Evènement : FenetreFlottante"
    ''' <summary>
    ''' Raised from the context menu's floating entry; the panel itself only raises it.
    ''' </summary>
    Public Event FenetreFlottante()
#End Region

#End Region

#Region " CTOR "

    Public Sub New()
        'L'appel est requis par le concepteur.
        InitializeComponent()
        ' Double buffering, painting only in WM_PAINT and redrawing on resize keep the
        ' custom-drawn title bar from flickering while the fold animation resizes the panel on
        ' each tick.
        SetStyle(ControlStyles.ContainerControl Or _
                 ControlStyles.UserPaint Or _
                 ControlStyles.ResizeRedraw Or _
                 ControlStyles.Selectable Or _
                 ControlStyles.AllPaintingInWmPaint Or _
                 ControlStyles.DoubleBuffer, _
                 True)

        MyBase.Text = "Barre d'outils"

        'instanciation du Timer
        mTimer = New Timer
        ' 1 ms asks for ticks as fast as the Windows Forms timer allows; the effective rate is
        ' limited by the system timer resolution, and the fold speed depends on it.
        mTimer.Interval = 1
        mTimer.Enabled = False
        'Instanciation du timer d'attente de fermeture pour le contrôle TimeOut
        mTimerLeave = New Timer
        ' One-second grace period after the pointer leaves an unpinned title bar before the panel
        ' folds.
        mTimerLeave.Interval = 1000
        mTimerLeave.Enabled = False
        'Instanciation du timer pour la gestion enter 
        mTimerEnterButton = New Timer
        ' Hover delay, so that merely crossing the folded strip does not unfold it.
        mTimerEnterButton.Interval = 200
        mTimerEnterButton.Enabled = False

        ' Smaller 7-point font for the short button hints.
        InfoTip.Font = New Font(InfoTip.Font.FontFamily, 7, FontStyle.Regular)
    End Sub

#End Region

#Region "- PROPRIETES -"

#Region " Text "
    'Proprités Cachées
    <DefaultValue(""), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Browsable(True)> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            ' Invalidate(True) also repaints the child controls, so the title drawn on Panel3
            ' picks up the new text.
            Me.Invalidate(True)
        End Set
    End Property

#End Region

#Region " ImageString "

    ''' <summary>
    ''' Indique ou définie le symbole à afficher 
    ''' dans l'icône du panel lorsqu'il est replié
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("")> _
    Public Property ImageString() As String
        Get
            Return mImageString
        End Get
        Set(ByVal Value As String)
            ' Values rejected by MySymbole.IsAssemblySymbol are dropped silently and the previous
            ' symbol is kept.
            If MySymbole.IsAssemblySymbol(Value) Then
                mImageString = Value
            End If
        End Set
    End Property
#End Region

#Region " Epingle "
    ''' <summary>
    ''' Indique ou définie si le panel est epinglé 
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("True")> _
    Public Property Epingle() As Boolean
        Get
            Return IsEpingle
        End Get
        Set(ByVal Value As Boolean)
            IsEpingle = Value
            'Effectuer les actions dépendantes de l'état épingle
            If Not IsEpingle Then
                Reduit()
            Else
                Agrandit()
            End If
            Invalidate()
        End Set
    End Property
#End Region

#Region " Flottant "
    ''' <summary>
    ''' Indique ou définie si le panel est flottant 
    ''' </summary>
    <DefaultValue("True"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property Flottant() As Boolean
        Get
            Return IsFlottant
        End Get
        Set(ByVal Value As Boolean)
            IsFlottant = Value
        End Set
    End Property
#End Region

#Region " Orientation "
    ''' <summary>
    ''' Indique ou définie l'orientation du panel DockPanel
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(GetType(OrientationPanel), "Vertical")> _
    Public Property Orientation() As OrientationPanel
        Get
            Return mOrientation
        End Get
        Set(ByVal Value As OrientationPanel)
            mOrientation = Value
            ' Lays out the children for the docked side: the splitter goes on the edge facing the
            ' parent's interior, the title bar goes on top and Panel1 fills the rest. A Dock that
            ' does not match the orientation, for example Left with Horizontal, leaves the docking
            ' untouched and only resizes the splitter and title bar.
            Select Case mOrientation
                Case OrientationPanel.Horizontal
                    Select Case Dock
                        Case DockStyle.Top
                            Splitter.Dock = DockStyle.Bottom
                            BarreTitre.Dock = DockStyle.Top
                            Panel1.Dock = DockStyle.Fill
                        Case DockStyle.Bottom
                            Splitter.Dock = DockStyle.Top
                            BarreTitre.Dock = DockStyle.Top
                            Panel1.Dock = DockStyle.Fill
                    End Select
                    ' The splitter becomes a 2-pixel strip and the title bar is 20 pixels high,
                    ' matching the 20-pixel button slots that DrawBarrePanel3 paints.
                    Splitter.Size = New Size(Width, 2)
                    BarreTitre.Size = New Size(Width, 20)
                Case OrientationPanel.Vertical
                    Select Case Dock
                        Case DockStyle.Left
                            Splitter.Dock = DockStyle.Right
                            BarreTitre.Dock = DockStyle.Top
                            Panel1.Dock = DockStyle.Fill
                        Case DockStyle.Right
                            Splitter.Dock = DockStyle.Left
                            BarreTitre.Dock = DockStyle.Top
                            Panel1.Dock = DockStyle.Fill
                    End Select
                    Splitter.Size = New Size(2, Height)
                    BarreTitre.Size = New Size(Width, 20)
            End Select
            Invalidate()
        End Set
    End Property

#End Region

#Region " Dimensions "
    ''' <summary>
    ''' Indique ou définie la dimension maximale du panel déroulé
    ''' </summary>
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
    ''' Size along the folding axis. The animation and splitter code read and write the size only
    ''' through this property.
    ''' </summary>
    Private Property Dimension() As Integer
        Get
            If mOrientation = OrientationPanel.Horizontal Then
                Return Height
            ElseIf mOrientation = OrientationPanel.Vertical Then
                Return Width
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Clamps to the range from DimensionMin up to half the parent size. With a Vertical
            ' panel in a parent 600 wide: 350 gives 300, 120 stays 120, and 0 gives DimensionMin,
            ' 20.
            Select Case mOrientation
                Case OrientationPanel.Horizontal
                    If Value < ParentDimension / 2 And Value >= DimensionMin Then
                        Height = Value
                    ElseIf (Value < DimensionMin) Then
                        Height = DimensionMin
                    ElseIf (Value >= ParentDimension / 2) Then
                        Height = CInt(ParentDimension / 2)
                    End If
                Case OrientationPanel.Vertical
                    If Value < ParentDimension / 2 And Value >= DimensionMin Then
                        Width = Value
                    ElseIf (Value < DimensionMin) Then
                        Width = DimensionMin
                    ElseIf (Value >= ParentDimension / 2) Then
                        Width = CInt(ParentDimension / 2)
                    End If
            End Select
        End Set
    End Property

    ''' <summary>
    ''' Without a parent, 100 is used, so Dimension is capped at 50 until the panel is added to a
    ''' container.
    ''' </summary>
    Private ReadOnly Property ParentDimension() As Integer
        Get
            Select Case mOrientation
                Case OrientationPanel.Horizontal
                    If Not (Parent Is Nothing) Then
                        Return Parent.Height
                    End If
                Case OrientationPanel.Vertical
                    If Not (Parent Is Nothing) Then
                        Return Parent.Width
                    End If
            End Select
            Return 100
        End Get
    End Property

#End Region

#End Region

#Region " Visibles "
    'Gestions Visibilité 
    Public Sub SetVisibility(ByVal Visible As Boolean)
        ' Used by both the close button and the context menu's hide entry, so both raise
        ' VisibleChange.
        RaiseEvent VisibleChange(Me, Visible)
        Me.Visible = Visible
    End Sub
#End Region

#Region " Gestion des panels internes "
    ''' <summary>
    ''' Hosted content goes into Panel1, which CacheControls hides when folding, so added controls
    ''' disappear with it.
    ''' </summary>
    Public Sub AddControl(ByVal C As Control)
        Panel1.Controls.Add(C)
        C.Dock = DockStyle.Fill
    End Sub
#End Region

#Region " Gestion des Etats Deroule et Reduit "

#Region " Privé "

#Region" Methode : AfficheControls "
    ''' <summary>
    ''' In Vertical, the title bar returns to the top, undoing CacheControls, which makes it fill
    ''' the folded strip.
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
#End Region

#Region "Méthode : CacheControls"
    ''' <summary>
    ''' BarreTitre stays visible; in Vertical it fills the folded strip. Only Panel1, PanelIcon and
    ''' Splitter are hidden.
    ''' </summary>
    Private Sub CacheControls()
        If mOrientation = OrientationPanel.Vertical Then
            BarreTitre.Dock = DockStyle.Fill
        End If
        Panel1.Visible = False
        PanelIcon.Visible = False
        Splitter.Visible = False
    End Sub
#End Region

#Region " Methode : DerouleAgrandit "
    ''' <summary>
    ''' The unfold happens in a single tick: the size jumps to DimensionMax, clamped by Dimension,
    ''' then the timer stops and AfterAgrandit is raised.
    ''' </summary>
    Private Sub DerouleAgrandit_Tick()

        Dimension = DimensionMax
        AfficheControls()
        DeroulementEnCours = False
        mTimer.Stop()
        Invalidate(True)

        RaiseEvent AfterAgrandit(Me)

    End Sub
#End Region

#Region " Methode : DerouleReduit "
    ''' <summary>
    ''' Each tick takes 40 pixels off. From 200 with a minimum of 20 the sizes are 160, 120, 80, 40,
    ''' then 0, which the setter clamps to 20. The next tick finds 20 not above the minimum and
    ''' finishes, hiding the controls and raising AfterReduit.
    ''' </summary>
    Private Sub DerouleReduit_Tick()

        If (Dimension > DimensionMin And IsDeroulant) Then

            Dimension = Dimension - 40
            Invalidate(True)

        Else
            Dimension = DimensionMin
            DeroulementEnCours = False
            CacheControls()
            mTimer.Stop()
            ' Panel3 is repainted so that, now at minimum size, it draws as the folded button.
            Panel3.Invalidate()
            RaiseEvent AfterReduit(Me)
        End If
    End Sub
#End Region

#Region "Handle de mTimer"

    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimer.Tick

        Select Case mModeDeroulant
            Case EtatBarre.Agrandit
                DerouleAgrandit_Tick()
            Case EtatBarre.Reduit
                DerouleReduit_Tick()
        End Select
    End Sub
#End Region

#Region "mTimerLeave : Compte à rebours avant de fermer"
    Private Sub mTimerLeave_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerLeave.Tick
        'desactiver le timer
        mTimerLeave.Stop()
        ' Folds after the grace period; Panel3_MouseEnter stops this timer if the pointer comes
        ' back first.
        Reduit()
    End Sub
#End Region

#Region " TimerEnterButton : Compte à rebours avant de déclancher EngteredButton "
    Private Sub mTimerEnterButton_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimerEnterButton.Tick
        'desactiver le timer
        mTimerEnterButton.Stop()
        ' Checked again at expiry because a fold or unfold may have started during the 200 ms
        ' wait.
        If Not (DeroulementEnCours) Then
            Agrandit()
        End If
    End Sub
#End Region

#End Region

#Region "Déscription du raffraichissement des autres contrôles "
    Public Sub Reduit()
        ' Remembers the current size as the unfold target before shrinking starts. A call while
        ' already folded keeps the old target, since Dimension then equals DimensionMin.
        DeroulementEnCours = True
        InfoTip.Visible = False
        mModeDeroulant = EtatBarre.Reduit
        If Dimension > DimensionMin Then mMaxDim = Dimension
        mTimer.Start()
    End Sub
    Public Sub Agrandit()
        DeroulementEnCours = True
        mModeDeroulant = EtatBarre.Agrandit
        ' The controls are shown before the first tick, so they are visible when the size jumps
        ' back.
        AfficheControls()
        mTimer.Start()
    End Sub
#End Region

#End Region

#Region " Gestion du dessin "

#Region " Privé "

#Region " Icone "
    Private Sub DrawIcon(ByVal g As Graphics)
        Dim B As New SolidBrush(SystemColors.ActiveCaption)
        Dim R As New RectangleF(0, 0, PanelIcon.Width, PanelIcon.Height)

        ' The background is always filled; the 16x16 symbol at (4,2) is drawn only when
        ' mImageString names a known symbol.
        g.FillRectangle(B, R)
        If MySymbole.IsAssemblySymbol(mImageString) Then
            R = New RectangleF(4, 2, 16, 16)
            MySymbole.DrawMIS(g, mImageString, True, R)
        End If
        B.Dispose()
    End Sub
#End Region

#Region " Barre de Titre "
    Private Sub DrawBarrePanel3(ByVal Sender As Object, ByVal g As Graphics)
        ' Nothing is drawn while the panel is 4 pixels wide or less.
        If Me.Width <= 4 Then
            Exit Sub
        End If
        Dim B As New SolidBrush(SystemColors.ActiveCaption)
        Dim BtextTitre As New SolidBrush(SystemColors.ActiveCaptionText)
        Dim P As New Pen(SystemColors.ControlDark)
        If Sender Is Panel3 Then
            ' At minimum size, Panel3 is drawn as the unfold button instead of as a title bar.
            If Dimension = DimensionMin Then
                Select Case mOrientation
                    Case OrientationPanel.Horizontal
                        DrawButtonHorizontal(g)
                    Case OrientationPanel.Vertical
                        DrawButtonVertical(g)
                End Select
            Else
                Dim R As New RectangleF(0, 0, Panel3.Width, Panel3.Height)

                g.FillRectangle(B, R)
                g.DrawRectangle(P, Rectangle.Round(R))
                'Dessin de la barre de titre
                Dim Str As StringFormat = New StringFormat()
                Str.LineAlignment = StringAlignment.Center
                Str.Alignment = StringAlignment.Near
                ' The text area stops 40 pixels short of the right edge, leaving room for the two
                ' 20-pixel slots: the close cross at Width-20 and the pin at Width-40.
                Dim RText As New RectangleF(0, 0, (Panel3.Width - 40), Panel3.Height)
                g.DrawString(Text, Font, BtextTitre, RText, Str)
                'Dessin de la croix
                Str.Dispose()
                R = New RectangleF(Panel3.Width - 20, 3, 14, 14)
                ' The raised frame is drawn first and the symbol over it.
                If IsOnCroix Then DrawOnCroix(g, R)
                DrawCroix(g, R)
                'Dessin de l'épingle
                R = New RectangleF(Panel3.Width - 40, 3, 14, 14)
                If IsOnEpingle Then DrawOnEpingle(g, R)
                DrawEpingle(g, R)
            End If
        Else
            ' Any other sender is expected to be a MyPanel and only gets the caption background
            ' and border.
            Dim C As MyPanel = CType(Sender, MyPanel)
            Dim R As New RectangleF(0, 0, C.Width, C.Height)

            g.FillRectangle(B, R)
            g.DrawRectangle(P, Rectangle.Round(R))
        End If
        P.Dispose()
        B.Dispose()
        BtextTitre.Dispose()
    End Sub
#End Region

    ''' <summary>
    ''' Folded panel: the whole title strip P is the button that opens it again, with the icon and
    ''' the title written along the strip (down it when Vertical).
    ''' </summary>
    Friend Shared Sub DrawButton(ByVal g As Graphics, ByVal P As Control, ByVal ImageString As String, ByVal Texte As String, ByVal F As Font, ByVal Vertical As Boolean)
        g.FillRectangle(SystemBrushes.ActiveCaption, 0, 0, P.Width, P.Height)
        g.DrawRectangle(SystemPens.ControlDark, 0, 0, P.Width - 1, P.Height - 1)
        ' The state is saved so that the rotation below can be undone by Restore, leaving later
        ' drawing on g unaffected.
        Dim Etat As Drawing2D.GraphicsState = g.Save()
        Dim R As New RectangleF(24, 0, P.Width - 24, P.Height)
        If Vertical Then
            ' Translating by the width and rotating 90 degrees clockwise makes x run down the
            ' strip. The text rectangle swaps width and height to match, and the icon at (4,2)
            ' lands at the top of the strip.
            g.TranslateTransform(P.Width, 0)
            g.RotateTransform(90)
            R = New RectangleF(24, 0, P.Height - 24, P.Width)
        End If
        If MySymbole.IsAssemblySymbol(ImageString) Then MySymbole.DrawMIS(g, ImageString, True, New RectangleF(4, 2, 16, 16))
        Using SF As New StringFormat With {.LineAlignment = StringAlignment.Center}
            g.DrawString(Texte, F, SystemBrushes.ActiveCaptionText, R, SF)
        End Using
        g.Restore(Etat)
    End Sub
    Private Sub DrawButtonHorizontal(ByVal g As Graphics)
        DrawButton(g, Panel3, mImageString, Text, Font, False)
    End Sub
    Private Sub DrawButtonVertical(ByVal g As Graphics)
        DrawButton(g, Panel3, mImageString, Text, Font, True)
    End Sub
#Region " Gestion de La croix symbolisant la fermeture"
    Private Sub DrawCroix(ByVal g As Graphics, ByVal R As RectangleF)
        ' The symbol is inset 3 pixels on each side of the 14x14 slot, so it is drawn 8x8.
        R.Inflate(-3, -3)
        MySymbole.DrawMIS(g, "SupprimerBlanc", True, R)
    End Sub

    ''' <summary>
    ''' Draws a raised-button frame around R: top and left edges in the caption-text colour, right
    ''' and bottom edges in black, centred on R by a translation that is undone afterwards.
    ''' </summary>
    Private Sub DrawOnCroix(ByVal g As Graphics, ByVal R As RectangleF)
        If IsOnCroix Then
            Dim Etat As Drawing2D.GraphicsState = g.Save()
            g.TranslateTransform(R.X + (R.Width / 2), R.Y + (R.Height / 2))
            Dim P3 As New Pen(SystemColors.ActiveCaptionText, 2)
            P3.StartCap = Drawing2D.LineCap.Round
            P3.EndCap = Drawing2D.LineCap.Round
            Dim P As New Pen(Color.Black, 2)
            g.DrawLine(P3, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
            g.DrawLine(P3, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)
            g.DrawLine(P, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
            g.DrawLine(P, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)
            P3.Dispose()
            P.Dispose()
            g.Restore(Etat)
        End If
    End Sub
#End Region

#Region " Gestion de L'Epingle "
    Private Sub DrawEpingle(ByVal g As Graphics, ByVal R As RectangleF)
        ' Inset 2 pixels, so the pin is drawn 10x10; the tilted pin marks the unpinned state.
        R.Inflate(-2, -2)

        If Not (IsEpingle) Then
            MySymbole.DrawMIS(g, "EpingleBiais", True, R)
        Else
            MySymbole.DrawMIS(g, "Epingle", True, R)
        End If
    End Sub
    ''' <summary>
    ''' Same raised frame as DrawOnCroix, but without rounded line caps.
    ''' </summary>
    Private Sub DrawOnEpingle(ByVal g As Graphics, ByVal R As RectangleF)
        If IsOnEpingle Then
            Dim Etat As Drawing2D.GraphicsState = g.Save()
            g.TranslateTransform(R.X + (R.Width / 2), R.Y + (R.Height / 2))
            Dim P3 As New Pen(SystemColors.ActiveCaptionText, 2)
            Dim P As New Pen(Color.Black, 2)
            g.DrawLine(P3, -R.Width / 2, -R.Height / 2, R.Width / 2, -R.Height / 2)
            g.DrawLine(P3, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)
            g.DrawLine(P, R.Width / 2, -R.Height / 2, R.Width / 2, R.Height / 2)
            g.DrawLine(P, -R.Width / 2, R.Height / 2, R.Width / 2, R.Height / 2)
            P3.Dispose()
            P.Dispose()
            g.Restore(Etat)
        End If
    End Sub
#End Region

#End Region

#End Region

#Region " Gestion du splitter "

#Region " Privé "

#Region " Methode : DeplacementSplitterDebut "
    ''' <summary>
    ''' Layout stays suspended for the whole drag until DeplacementSplitterFin calls ResumeLayout.
    ''' </summary>
    Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
        'Sauver la dimension en cours
        mOldDimension = Dimension
        SuspendLayout()
        SplitterEnCours = True
    End Sub

#End Region

#Region " Methode : DeplacementSplitterEnCours "
    Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
        ' Mouse coordinates are relative to the splitter. For Bottom and Right docks the splitter
        ' sits on the inner edge, so an offset of -10 (up or left) grows the panel by 10. For Left
        ' and Top the new size is the splitter's position plus the offset: a splitter at X 198 and
        ' the pointer at X 12 within it give 210.
        Select Case Dock
            Case DockStyle.Bottom
                Dimension = Dimension - y
            Case DockStyle.Right
                Dimension = Dimension - x
            Case DockStyle.Left
                Dimension = Splitter.Location.X + x
            Case DockStyle.Top
                Dimension = Splitter.Location.Y + y
        End Select
        mOldDimension = Dimension
    End Sub

#End Region

#Region " Methode : DeplacementSplitterFin "
    Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
        ' The release position is applied once more before layout resumes.
        DeplacementSplitterEnCours(x, y)
        ResumeLayout()
        SplitterEnCours = False
    End Sub
#End Region

#End Region

#End Region

#Region " Gestion des barres "

#Region " Privé "

#Region " Handles du Splitter "
    Private Sub Splitter_MouseDown(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.MouseEventArgs) _
                                   Handles Splitter.MouseDown
        ' Only the left button starts a drag, matching the checks in MouseMove and MouseUp.
        If e.Button = MouseButtons.Left Then
            DeplacementSplitterDebut(e.X, e.Y)
        End If
    End Sub

    Private Sub Splitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
           Handles Splitter.MouseEnter
        ' Shows a resize cursor for the axis the splitter moves along.
        Select Case mOrientation
            Case OrientationPanel.Horizontal
                Cursor = Cursors.SizeNS
            Case OrientationPanel.Vertical
                Cursor = Cursors.SizeWE
        End Select
    End Sub

    Private Sub Splitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) _
          Handles Splitter.MouseLeave
        Cursor = Cursors.Default

    End Sub

    Private Sub Splitter_MouseMove(ByVal sender As Object, _
                                   ByVal e As System.Windows.Forms.MouseEventArgs) _
                                   Handles Splitter.MouseMove
        ' Each move applies the new size at once, so the panel resizes live during the drag.
        If e.Button = MouseButtons.Left Then
            DeplacementSplitterEnCours(e.X, e.Y)
        End If
    End Sub

    Private Sub Splitter_MouseUp(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.MouseEventArgs) _
                                 Handles Splitter.MouseUp
        If e.Button = MouseButtons.Left Then
            DeplacementSplitterFin(e.X, e.Y)
        End If
    End Sub
#End Region

#Region " Gestion Mouse Enter Barre "
    ''' <summary>
    ''' Coming back to the title bar cancels a pending automatic fold of an unpinned panel.
    ''' </summary>
    Private Sub Panel3_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
          Handles Panel3.MouseEnter
        'chercher pas à savoir si le timer est en route et si epingle
        'si timer en route et epingle desactiver le timer et dereguler le timer leave
        If Not (IsEpingle) Then mTimerLeave.Stop()
    End Sub

    ''' <summary>
    ''' The countdown starts only when unpinned and no animation is running, so leaving during an
    ''' unfold does not queue a fold.
    ''' </summary>
    Private Sub Panel3_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) _
           Handles Panel3.MouseLeave
        'chercher pas à savoir si  le volet est épingle 
        'si non , si timer activer le timer
        If (Not (IsEpingle) AndAlso Not (mTimer.Enabled)) Then mTimerLeave.Start()
    End Sub

#End Region

#Region " Gestion Mouse Move Barre "
    Private Sub Panel3_MouseMove(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles Panel3.MouseMove

        'gestion du curseur 
        Cursor = Cursors.Default
        ' si panel déroulé inscrire un tip qu'il faut cliquer dans le bar d'état
        If DimensionMin = DimensionMax Then DimensionMax = 10 * DimensionMin
        ' The line above keeps the unfold target larger than the fold size: equal values of 20
        ' become 200. While unfolded, the current size is copied into DimensionMax, so button
        ' clicks, which need Dimension = DimensionMax, match, and a later unfold restores this
        ' size.
        If Dimension <> DimensionMin Then
            'gestion du tip : si move sur panel => désactiver si deja fait si maximal
            DimensionMax = Dimension
            ' The hit zones are 16x16 at y 2, slightly larger than the 14x14 slots painted at y 3.
            Dim Rcroix As New RectangleF(Panel3.Width - 20, 2, 16, 16)
            Dim RAuto As New RectangleF(Panel3.Width - 40, 2, 16, 16)
            If Rcroix.Contains(e.X, e.Y) Then
                'afficher symbole désactivé sur croix
                IsOnCroix = True
                ' The tip is shown again only when it is hidden or shows another text, so moving
                ' within one button does not keep repositioning it.
                If Not (InfoTip.Visible And InfoTip.Text = "Fermer") Then
                    InfoTip.Text = "Fermer"
                    AfficheTip()
                End If
                IsOnEpingle = False
            ElseIf RAuto.Contains(e.X, e.Y) Then
                'Afficher symbole désactivé sur aiguille
                IsOnEpingle = True
                If Not (InfoTip.Visible And InfoTip.Text = "Masquer automatiquement") Then
                    InfoTip.Text = "Masquer automatiquement"
                    AfficheTip()
                End If
                IsOnCroix = False

            Else
                'si déroulé desactiver le tooltip info
                InfoTip.Visible = False

                If IsOnCroix Or IsOnEpingle Then
                    'Retirer symbole désactivé
                    IsOnEpingle = False
                    IsOnCroix = False
                    Panel3.Invalidate()
                End If
            End If
            ' Repainted on every move so that the hover frame follows the pointer.
            Panel3.Invalidate()
        ElseIf Dimension = DimensionMin Then
            ' Folded: being inside the button area with no animation running starts the hover
            ' delay, and moving out of it cancels a pending one.
            If RButton.Contains(e.X, e.Y) And Not (DeroulementEnCours) Then
                mTimerEnterButton.Start()
            ElseIf mTimerEnterButton.Enabled Then
                mTimerEnterButton.Stop()
            End If

        End If
    End Sub
#End Region

#Region " Gestion Mouse Up Barre "
    Private Sub Panel3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                      Handles Panel3.MouseUp

        ' Quel que soit les cas on retire la popupInfo
        InfoTip.Visible = False

        If e.Button = MouseButtons.Left Then
            ' Same guard as in MouseMove, so a click never sees equal minimum and maximum.
            If DimensionMin = DimensionMax Then DimensionMax = 10 * DimensionMin
            'Gestion Button Agrandir
            If Dimension = DimensionMin Then
                'déterminer le rectangle du bouton
                Dim RButton As New RectangleF(5, 20, 25, 100)
                ' This local rectangle (x 5, y 20, 25 by 100) hides the field RButton; a left
                ' click inside it unfolds at once, without the hover delay.
                If RButton.Contains(e.X, e.Y) And Not (DeroulementEnCours) Then
                    Agrandit()
                End If
            ElseIf Dimension = DimensionMax Then
                ' The buttons respond only when the size equals DimensionMax, which MouseMove
                ' keeps true while the panel is unfolded.
                Dim RCroix As New RectangleF(Panel3.Width - 20, 2, 16, 16)
                Dim RAuto As New RectangleF(Panel3.Width - 40, 2, 16, 16)
                ' Pin click: a pinned panel becomes unpinned and folds at once; an unpinned one
                ' becomes pinned and only repaints. Unlike the Epingle setter, pinning here does
                ' not call Agrandit.
                If RAuto.Contains(e.X, e.Y) Then
                    If IsEpingle Then
                        IsEpingle = Not (IsEpingle)
                        Reduit()
                    Else
                        IsEpingle = Not (IsEpingle)
                        Panel3.Invalidate()
                    End If

                ElseIf RCroix.Contains(e.X, e.Y) Then
                    'mettre la visibilité à FALSE
                    SetVisibility(False)
                End If
            End If
        ElseIf e.Button = MouseButtons.Right Then
            'Menu Contextuel
            ContexteMenu(Panel3, e)
        End If
    End Sub

    Private Sub Panel3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles Panel3.Paint
        DrawBarrePanel3(sender, e.Graphics)
    End Sub

    Private Sub PanelIcon_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
      Handles PanelIcon.Paint
        DrawIcon(e.Graphics)
    End Sub

#End Region

#Region " Methodes : Affichage du tooltip "
    ''' <summary>
    ''' Places the tip 20 pixels below the pointer, then pulls it back inside the configured screen
    ''' resolution: with a 1920-wide screen, a 150-wide tip and the pointer at X 1850, Left becomes
    ''' 1770.
    ''' </summary>
    Private Sub AfficheTip()
        'Obtenir la position de la souris
        'et afficher le tooltip en conséquence 

        InfoTip.Left = Cursor.Position.X
        InfoTip.Top = Cursor.Position.Y + 20
        If InfoTip.Left + InfoTip.Width > Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ScreenResolution.Width Then InfoTip.Left = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ScreenResolution.Width - InfoTip.Width
        If InfoTip.Top + InfoTip.Height > Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ScreenResolution.Height Then InfoTip.Top = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ScreenResolution.Height - InfoTip.Height
        ' AffichageFlottant is called only when the tip is hidden; an already visible tip is just
        ' moved.
        If Not (InfoTip.Visible) Then
            InfoTip.AffichageFlottant()
        End If
    End Sub
#End Region

#End Region

#End Region

#Region " Changement sens de redimension "
    'Proprié1tés cachée : changer sens Dock
    Private Sub PanelIcon_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelIcon.MouseDown
        ' Either mouse button on the icon opens the same context menu.
        If e.Button = System.Windows.Forms.MouseButtons.Right Or e.Button = System.Windows.Forms.MouseButtons.Left Then
            ContexteMenu(PanelIcon, e)
        End If
    End Sub

    ''' <summary>
    ''' A new menu is built on each call, so its entries follow the current Dock and Flottant. Entry
    ''' order matters because MenuOutils_Click maps clicks by position. The dock entry's text
    ''' depends on the side (keys Dock.1 to Dock.4); Dock.5 and Dock.6 are always added, and Dock.8
    ''' only when Flottant is True.
    ''' </summary>
    Public Sub ContexteMenu(ByVal Sender As MyPanel, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim CShow As New ContextMenuStrip
        Dim Items As MyToolStripMenuItem
        If Dock = DockStyle.Left Then
            Items = New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.1"), AddressOf MenuOutils_Click, Keys.None)
            CShow.Items.Add(Items)
        ElseIf Dock = DockStyle.Right Then
            Items = New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.2"), AddressOf MenuOutils_Click, Keys.None)
            CShow.Items.Add(Items)
        ElseIf Dock = DockStyle.Top Then
            Items = New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.3"), AddressOf MenuOutils_Click, Keys.None)
            CShow.Items.Add(Items)
        ElseIf Dock = DockStyle.Bottom Then
            Items = New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.4"), AddressOf MenuOutils_Click, Keys.None)
            CShow.Items.Add(Items)
        End If
        '-----------------------------
        Items = New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.5"), AddressOf MenuOutils_Click, Keys.None)
        CShow.Items.Add(Items)
        '---------
        Items = New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.6"), AddressOf MenuOutils_Click, Keys.None)
        CShow.Items.Add(Items)
        '------------------------------
        If Flottant Then
            Items = New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Dock.8"), AddressOf MenuOutils_Click, Keys.None)
            CShow.Items.Add(Items)
        End If

        ' The new menu replaces the sender's previous one, which is disposed so that menus built
        ' by earlier clicks do not pile up.
        Dim OldMenu As ContextMenuStrip = Sender.ContextMenuStrip
        Sender.ContextMenuStrip = CShow
        If OldMenu IsNot Nothing AndAlso OldMenu IsNot CShow Then OldMenu.Dispose()
        ' Shown at the click point, relative to the sender.
        Sender.ContextMenuStrip.Show(Sender, New Point(e.X, e.Y))
    End Sub 'Procédure l'affichage du context menu

    Public Sub MenuOutils_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim ClickedItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)     ' on récupère cet item
        ' The action is chosen by the item's position, not its text. ContexteMenu adds the dock
        ' item only when Dock is Left, Right, Top or Bottom; with any other Dock every later item
        ' moves up one place, which is offset here. The floating item exists only when Flottant is True.
        Dim index As Integer = ClickedItem.GetCurrentParent.Items.IndexOf(ClickedItem)
        ' Example: with Dock None the menu starts with the Dock.5 entry at position 0, which
        ' becomes 1 here and hides the panel.
        If Dock = DockStyle.None OrElse Dock = DockStyle.Fill Then index += 1

        Select Case index
            Case 0      ' on permute les panel
                ChangeDock()
                Exit Select
            Case 1      ' on cache le titre
                ' Like the close button, this goes through SetVisibility, so VisibleChange is
                ' raised.
                SetVisibility(False)
                Exit Select
            Case 2      ' on le met premier plan
                Me.BringToFront()
                Exit Select
            Case 3
                ' Index 3 is reachable only when Flottant added the floating entry.
                onFenetreFlottante()
                Exit Select
        End Select
    End Sub

    'Procédure pour permuter les Splitter d'emplacement
    Public Property SplitterDock() As DockStyle
        Get
            ' Gives direct access to the splitter's side, without the layout done by the
            ' Orientation setter.
            Return Splitter.Dock
        End Get
        Set(ByVal Value As DockStyle)
            Splitter.Dock = Value
        End Set
    End Property
    ''' <summary>
    ''' Moves the panel to the opposite side and docks the splitter on the side the panel left,
    ''' which is the edge now facing the parent's interior. Example: Left becomes Right with the
    ''' splitter docked Left. Dock None or Fill is left unchanged.
    ''' </summary>
    Public Sub ChangeDock()
        If Dock = DockStyle.Left Then
            Splitter.Dock = DockStyle.Left
            Dock = DockStyle.Right
        ElseIf Dock = DockStyle.Right Then
            Splitter.Dock = DockStyle.Right
            Dock = DockStyle.Left
        ElseIf Dock = DockStyle.Top Then
            Splitter.Dock = DockStyle.Top
            Dock = DockStyle.Bottom
        ElseIf Dock = DockStyle.Bottom Then
            Splitter.Dock = DockStyle.Bottom
            Dock = DockStyle.Top
        End If
    End Sub

    Private Sub onFenetreFlottante()
        RaiseEvent FenetreFlottante()
    End Sub

#End Region
    ''' <summary>
    ''' Vertical is 0, matching the field's initial value and the designer default.
    ''' </summary>
    Public Enum OrientationPanel
        Vertical = 0
        Horizontal = 1
    End Enum
    ''' <summary>
    ''' Private mode that mTimer_Tick reads to choose between the fold step and the unfold step.
    ''' </summary>
    Private Enum EtatBarre
        Reduit = 0
        Agrandit = 1
    End Enum

#End Region

End Class
