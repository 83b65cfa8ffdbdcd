' Shows a message-box style dialog with localized button captions and an optional painted title
' bar. The constructor loads an embedded bitmap into mBitmap, and the Closing handler disposes it.
' Callers pass the message and button style through setType before showing the form. setType also
' sizes the client area to fit the text and the visible button row, and it hides the title bar, so
' DrawLogo runs only when BarreTitre is visible and Lock is not set.
Imports System.ComponentModel

Public Class MyAvertissement

    ''' <summary>
    ''' When True, the title bar paint handler returns without drawing anything.
    ''' </summary>
    Private Lock As Boolean = False

    Private mBitmap As Bitmap
    Private mImageString As String = ""


    Private IsMis As Boolean = False
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Dim thisExe As System.Reflection.Assembly
        thisExe = System.Reflection.Assembly.GetExecutingAssembly()

        ' GetManifestResourceStream returns Nothing for an unknown resource name, so a name
        ' mismatch makes this constructor throw.
        Dim file As New System.IO.StreamReader(thisExe.GetManifestResourceStream("Selrazo.Config.BarreFenetre.bmp"))


        mBitmap = New System.Drawing.Bitmap(file.BaseStream)
        file.Close()
    End Sub

    ''' <summary>
    ''' Each style is matched by equality, not tested as flags, so a combined value such as YesNo
    ''' plus Question matches no branch: no button is shown and w stays 100.
    ''' </summary>
    Sub setType(ByVal s As String, ByVal dlg As MsgBoxStyle)
        Texte.Text = s
        btnFermer.Text = LANGMESSAGES.GetStringByNumber("Fermer")
        btnOui.Text = LANGMESSAGES.GetStringByNumber("Oui")
        btnNon.Text = LANGMESSAGES.GetStringByNumber("Non")
        btnCancel.Text = LANGMESSAGES.GetStringByNumber("Annuler")
        btnOK.Text = "OK"

        Dim w As Integer = 100

        ' Exclamation and Information both show only the single Fermer button.
        If dlg = MsgBoxStyle.Exclamation Or dlg = MsgBoxStyle.Information Then
            btnFermer.Visible = True
            PanelFermer.Visible = True
            w = btnFermer.Width + PanelFermer.Width + PanelFin.Width + PanelDebut.Width
        ElseIf dlg = MsgBoxStyle.YesNo Then
            btnOui.Visible = True
            btnNon.Visible = True
            PanelOui.Visible = True
            PanelNon.Visible = True
            w = btnOui.Width + btnNon.Width + PanelOui.Width + PanelNon.Width + PanelFin.Width + PanelDebut.Width
        ElseIf dlg = MsgBoxStyle.OkCancel Then
            btnOK.Visible = True
            btnCancel.Visible = True
            PanelOK.Visible = True
            PanelCancel.Visible = True
            w = btnOK.Width + btnCancel.Width + PanelOK.Width + PanelCancel.Width + PanelFin.Width + PanelDebut.Width
        ElseIf dlg = MsgBoxStyle.OkOnly Then
            btnOK.Visible = True
            PanelOK.Visible = True
            ' Buttons and spacers all dock right, so the row width is their sum: 100 + 20 + 20 + 20 = 160.
            w = btnOK.Width + PanelOK.Width + PanelFin.Width + PanelDebut.Width
        ElseIf dlg = MsgBoxStyle.Question Then
            btnOui.Visible = True
            btnNon.Visible = True
            PanelOui.Visible = True
            PanelNon.Visible = True
            w = btnOui.Width + btnNon.Width + PanelOui.Width + PanelNon.Width + PanelFin.Width + PanelDebut.Width
        ElseIf dlg = MsgBoxStyle.YesNoCancel Then
            btnOui.Visible = True
            btnNon.Visible = True
            btnCancel.Visible = True
            PanelOui.Visible = True
            PanelNon.Visible = True
            PanelCancel.Visible = True
            w = btnOui.Width + btnNon.Width + btnCancel.Width + PanelOui.Width + PanelNon.Width + PanelCancel.Width + PanelFin.Width + PanelDebut.Width
        End If

        BarreTitre.Visible = False

        ' Width is the larger of the text with equal side margins and the button row. For example,
        ' text 300 wide at Left 10 gives 320, which beats a row of 160.
        ClientSize = New Size(Math.Max(Texte.Width + 2 * Texte.Left, w), _
                              BarreBas.Height + BarreBouton.Height + 2 * Texte.Top + Texte.Height)
    End Sub

    Private Sub DrawLogo(ByVal g As Graphics)


        Dim logoImage As Bitmap = GetBitmapTitre(1.0, "CynorelIcone.png")
        logoImage.MakeTransparent(Color.White)

        ' Clearing first keeps the previous logo and title from showing through on repaint.
        g.Clear(SystemColors.Control)

        g.DrawImage(logoImage, 5, 5, 45, 45)
        ' The logo is disposed after each paint because it is fetched again on every call.
        logoImage.Dispose()

        ' The box starts 5 pixels above the bar and spans the form width plus 5, so the centered
        ' title sits near the bar's vertical middle.
        Dim rectf As New System.Drawing.RectangleF(0, -5, Me.Width + 5, 50)

        Dim format As New StringFormat()
        format.Alignment = StringAlignment.Center
        format.LineAlignment = StringAlignment.Center
        Dim b = New SolidBrush(System.Drawing.SystemColors.WindowText)


        Dim fo As New Font(Me.Font.FontFamily, 20, FontStyle.Bold)

        Dim sizef As SizeF = g.MeasureString(Me.Text, fo)

        ' Shrinks the 20 point bold font in 2 point steps until the title fits within 50 pixels of
        ' height and the form width. The sizes run 20, 18, and so on down to 2, and the loop stops
        ' at 2 because another step would reach zero.
        While sizef.Height > 50 Or sizef.Width > Me.Width
            If fo.Size - 2 <= 0 Then
                Exit While
            End If
            Dim newSize As Single = fo.Size - 2
            fo.Dispose()
            fo = New Font(Me.Font.FontFamily, newSize, FontStyle.Bold)
            sizef = g.MeasureString(Me.Text, fo)
        End While

        ' If shrinking ended at 2 points, the title never fit, so it is not drawn at all.
        If fo.Size - 2 > 0 Then
            g.DrawString(Me.Text, fo, b, rectf, format)
        End If
        fo.Dispose()
        b.Dispose()
        format.Dispose()
    End Sub
    Private Sub BarreTitre_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles BarreTitre.Paint
        If Lock Then Exit Sub
        If BarreTitre.Visible Then DrawLogo(e.Graphics)
    End Sub

    ''' <summary>
    ''' Releases the bitmap loaded in the constructor.
    ''' </summary>
    Private Sub MyAvertissement_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If mBitmap IsNot Nothing Then mBitmap.Dispose()
    End Sub

    Private Sub Bouton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFermer.Click
        ' Setting DialogResult closes the form when it is shown modally and returns OK to the
        ' caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
