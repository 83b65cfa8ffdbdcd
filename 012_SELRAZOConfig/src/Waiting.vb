' Wait window that shows a message with an animated barber pole and an optional interrupt button.
' FinInit is raised when the form is shown, and Interruption when the button is clicked. The form
' fades to half opacity when the pointer leaves it and comes back to full opacity when the pointer
' enters. Each repaint draws a framed white background and an icon from
' Déclarations.GetBitmapTitre, faded by the current opacity.
Partial Public Class Waiting

    Public Sub New()

        ' Set before InitializeComponent so the form paints everything itself in one
        ' double-buffered pass, which lets Waiting_Paint clear and redraw the whole surface
        ' without flicker.
        SetStyle(ControlStyles.UserPaint Or _
             ControlStyles.SupportsTransparentBackColor Or _
             ControlStyles.AllPaintingInWmPaint Or _
             ControlStyles.OptimizedDoubleBuffer, True)

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

#Region "Class Double buffered control used for Asyncrounous Processing"
    'Summary:
    '  Implements a flicker free control
    Private NotInheritable Class FlickerFreePanel : Inherits Control
        Public Sub New()
            Me.SetStyle(ControlStyles.UserPaint Or _
                ControlStyles.SupportsTransparentBackColor Or _
                ControlStyles.AllPaintingInWmPaint Or _
                ControlStyles.OptimizedDoubleBuffer, True)
            ' Uses the same paint styles as the form, but is created hidden.
            Visible = False
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Opacity used while the pointer is outside; passed to GetBitmapTitre it gives the icon an
    ''' alpha factor of 0.25.
    ''' </summary>
    Private Const mOpacity As Single = 0.5

#Region "Evènement Interruption"
#Region "Déclaration des Evènements"
    Delegate Sub MyInterruptionDelegate()
    Public Event Interruption()
    Public Event FinInit()
#End Region

    ''' <summary>
    ''' Handles Shown rather than Load, so FinInit fires only once the form is actually on screen.
    ''' </summary>
    Private Sub Waiting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        RaiseEvent FinInit()
    End Sub

    ''' <summary>
    ''' The panel and pole are switched on here, so the animation only runs after a message is set;
    ''' IsInterrompre decides whether the interrupt button appears.
    ''' </summary>
    Public Sub SetMessage(ByVal strMessage As String, ByVal IsInterrompre As Boolean)
        lblMsg.Text = strMessage
        asyncPanel.Visible = True
        barberPole.Active = True
        btnInterrupt.Visible = IsInterrompre
    End Sub

    Private Sub btnInterrupt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInterrupt.Click
        lblMsg.Text = "Interruption en cours, patientez ..."
        ' Invoking the delegate directly runs the Interruption handlers synchronously on the UI
        ' thread, before this click handler returns.
        Dim d As New MyInterruptionDelegate(AddressOf onInterruptionCallback)
        d.Invoke()
    End Sub

    Private Sub onInterruptionCallback()
        RaiseEvent Interruption()
    End Sub

    Private Sub btnInterrupt_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInterrupt.MouseHover
        Cursor = Cursors.Hand
    End Sub

    Private Sub btnInterrupt_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInterrupt.MouseLeave
        ' Always restores the wait cursor, whatever the cursor was before hovering.
        Cursor = Cursors.WaitCursor
    End Sub

    Private Sub PanelLeft_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelLeft.MouseEnter, lblMsg.MouseHover, asyncPanel.MouseEnter
        ' Invalidate forces a repaint so the icon is redrawn at full opacity as well.
        Opacity = 1
        Invalidate()
    End Sub

    Private Sub Waiting_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles asyncPanel.MouseLeave, PanelLeft.MouseLeave, lblMsg.MouseLeave
        ' ClientRectangle starts at 0,0, so it is shifted to the form's screen position before
        ' comparing it with the screen pointer; for a 300x80 form at (200,100), a pointer at
        ' (250,150) is inside, so moving between child controls does not dim the form.
        Dim p As New Point(Left, Top)
        Dim r As Rectangle = Me.ClientRectangle
        r.Offset(p)
        If Not r.Contains(System.Windows.Forms.Cursor.Position) Then
            Opacity = mOpacity
            Invalidate()
        End If
    End Sub

#End Region

    Private fillBrush As New SolidBrush(Color.FromArgb(0, SystemColors.Window))

    Private Sub asyncPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles asyncPanel.Paint
        ' Width-1 keeps the outline inside the panel; on a 200x40 panel the border is (0,1,199,38)
        ' and the white fill (0,2,198,37) starts one pixel lower.
        Dim rect As Rectangle = New Rectangle(0, 1, asyncPanel.ClientRectangle.Width - 1, asyncPanel.ClientRectangle.Height - 2)
        Dim rect1 As Rectangle = New Rectangle(0, 2, asyncPanel.ClientRectangle.Width - 2, asyncPanel.ClientRectangle.Height - 3)
        e.Graphics.DrawRectangle(Pens.RoyalBlue, rect)
        e.Graphics.FillRectangle(Brushes.White, rect1)

    End Sub

    Private Sub Waiting_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Any exception, for example from loading the embedded icon, is swallowed, so the paint
        ' still ends without error.
        Try
            Dim rect As Rectangle = New Rectangle(1, 1, Me.ClientRectangle.Width, Me.ClientRectangle.Height - 2)
            Dim rect1 As Rectangle = New Rectangle(2, 2, Me.ClientRectangle.Width, Me.ClientRectangle.Height - 3)

            e.Graphics.Clear(Color.White)
            e.Graphics.DrawRectangle(Pens.RoyalBlue, rect)
            e.Graphics.FillRectangle(Brushes.White, rect1)

            Dim Bitmap As Bitmap
            ' The bitmap is fetched again on every paint, so its fade always follows the opacity
            ' set by the mouse handlers.
            Bitmap = Déclarations.GetBitmapTitre(Opacity, "CynorelIcone.png")
            e.Graphics.DrawImage(Bitmap, 100, 25)
        Catch ex As Exception

        End Try
    End Sub


End Class
