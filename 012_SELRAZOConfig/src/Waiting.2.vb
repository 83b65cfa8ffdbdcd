Public Class Waiting

    Public Sub New()
        ' SupportsTransparentBackColor only takes effect together with UserPaint; double buffering
        ' with AllPaintingInWmPaint keeps the half-transparent form from flickering while the
        ' indicator spins.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor _
            Or ControlStyles.AllPaintingInWmPaint _
            Or ControlStyles.UserPaint _
            Or ControlStyles.OptimizedDoubleBuffer _
            , True)
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A friendly wrapper around the Control class, flags 
    ''' it as ControlStyles.OptimizedDoubleBuffer.  This prevents
    ''' the really obnoxious flicker that many animated controls 
    ''' cause.
    ''' </summary>
    Private NotInheritable Class FlickerFreePanel
        Inherits Control

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer _
                Or ControlStyles.SupportsTransparentBackColor _
                Or ControlStyles.AllPaintingInWmPaint _
                Or ControlStyles.UserPaint, True)
            ' Kept hidden until SetMessage runs, so the spinning indicator only appears once a
            ' message has been set.
            Visible = False

        End Sub
    End Class

#Region "Public Method"
    ''' <summary>
    ''' Sets the text, starts the indicator, and shows the interrupt button only when IsInterrompre
    ''' is True.
    ''' </summary>
    Public Sub SetMessage(ByVal strMessage As String, ByVal IsInterrompre As Boolean)

        lblMsg.Text = strMessage
        asyncPanel.Visible = True
        barberPole.Active = True
        ' Bouton Interrompre
        btnInterrupt.Visible = IsInterrompre
    End Sub

#End Region

#Region "déclarations"
    ' Délégués - en cas de nécessité
    Public Delegate Sub MyInterruptionDelegate()

    ' L'événement répondant à l'interruption
    Public Event Interruption()
    Private fillBrush As New SolidBrush _
        (Color.FromArgb(0, SystemColors.Window))

#End Region

#Region "Interruption"
    Private Sub btnInterrupt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInterrupt.Click
        lblMsg.Text = "Interruption en cours, patientez ..."

        Dim asyncWork As New MyInterruptionDelegate( _
            AddressOf onInterruptionCallback)
        ' Invoke runs synchronously on the UI thread, so every Interruption handler finishes
        ' before this click handler returns.
        asyncWork.Invoke()
    End Sub

    ' Diffusion de l'événement pour informer le code client
    ' de l'interruption ...
    Private Sub onInterruptionCallback()
        RaiseEvent Interruption()
    End Sub
#End Region

#Region "Evènements"

    Private Sub btnInterrupt_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInterrupt.MouseHover
        ' Nous la changerons en une main pointant et cliquable ...
        Me.Cursor = Cursors.Hand
    End Sub
    Private Sub btnInterrupt_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInterrupt.MouseLeave
        Me.Cursor = Cursors.WaitCursor
    End Sub

    ''' <summary>
    ''' Hovering any part of the overlay makes it fully opaque, and Invalidate repaints the title
    ''' bitmap.
    ''' </summary>
    Private Sub PanelLeft_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMsg.MouseHover, PanelLeft.MouseEnter, asyncPanel.MouseEnter
        Me.Opacity = 1
        Invalidate()
    End Sub

    Private Sub Waiting_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMsg.MouseLeave, PanelLeft.MouseLeave, asyncPanel.MouseLeave
        ' Start by taking the client rectangle and convert it to screen
        ' coordinates, then check whether the mouse is actually still
        ' inside the form or not.
        '
        Dim ScreenOffset As Point = New Point(Me.Left, Me.Top)
        Dim FormRegion As Rectangle = Me.ClientRectangle
        FormRegion.Offset(ScreenOffset)

        ' Leave also fires when the mouse moves between child controls. The form has no border, so
        ' its client origin is Left/Top. Opacity drops back to 0.5 only once the cursor is outside
        ' the whole form.
        If Not FormRegion.Contains(Cursor.Position) Then
            Me.Opacity = 0.5
            Invalidate()
        End If
    End Sub

    Private Sub Waiting_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            Dim bmpTitre As Bitmap

            bmpTitre = GetBitmapTitre(Me.Opacity)
            e.Graphics.DrawImage(bmpTitre, -5, 0)
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
