' One clipboard row showing a copied item (IClipBoardable) as a sample on the left and an
' underlined "Coller" paste link on the right. The IClip setter stores a clone and, for labels,
' keeps the original's ParentObjet. Releasing a mouse button over the link, or choosing the first
' context-menu entry, raises Coller with the stored copy. The second entry raises Supprimer so the
' owner can remove the row. SetRectangles recomputes both areas on Load and Resize, and painting
' and hit tests read them.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formes
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Objets
Imports Selrazo.Carte.Base.Divers


Public Class MyClipBoard
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Supprimer passes this row control, while Coller passes the stored clone, so handlers get
    ''' different kinds of sender.
    ''' </summary>
    Public Event Supprimer(ByVal Sender As Object)
    Public Event Coller(ByVal Sender As IClipBoardable)
    Private mVisible As Boolean = True
    Private mIClip As IClipBoardable
    Public mThumb As Bitmap
    Public IsTemp As Boolean = False
    Public IsLocked As Boolean = False

#Region " Designer "

#Region " Déclarations "
    Private RText As RectangleF
    ''' <summary>
    ''' The sample of the copied item, at the left of the row.
    ''' </summary>
    Private RSample As RectangleF
#End Region

    ''' <summary>
    ''' Double buffering with all painting done in WM_PAINT avoids flicker, and ResizeRedraw
    ''' repaints the row after each resize.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        AddHandler Me.Load, AddressOf Me.MyCalque_Load
        AddHandler Me.Resize, AddressOf Me.MyClipBoard_Resize
    End Sub

    Private Sub MyCalque_Load(ByVal sender As Object, ByVal e As EventArgs)
        SetRectangles()
    End Sub

    Private Sub MyClipBoard_Resize(ByVal sender As Object, ByVal e As EventArgs)
        SetRectangles()
        Invalidate()
    End Sub

    ''' <summary>
    ''' The row shows the sample of the copied item in a 40-pixel box at the left and the paste
    ''' link after it, over the rest of the width.
    ''' </summary>
    Private Sub SetRectangles()
        ' Example: a 250x50 row gives a sample box at (4,4) sized 40x42 and a link area from x 52
        ' that is 194 wide and 49 high. Math.Max keeps the sizes positive on tiny rows.
        RSample = New RectangleF(4, 4, 40, Math.Max(4, Height - 8))
        RText = New RectangleF(52, 0, Math.Max(1, Width - 56), Math.Max(1, Height - 1))
    End Sub

#End Region

#Region " Coding IClipBoardable"

    <System.ComponentModel.DefaultValue("Objet Clipboard")> _
    Public Property IClip() As IClipBoardable
        Get
            Return mIClip
        End Get
        Set(ByVal Value As IClipBoardable)
            ' Value must not be Nothing, because Clone is called on it. The row keeps its own
            ' copy, so later edits to the source do not show here.
            mIClip = Value.Clone
            If TypeOf Value Is MyEtiquette Then
                Dim a As MyEtiquette = CType(Value, MyEtiquette)
                ' The label's ParentObjet is set again after cloning, so the copy refers to the
                ' same parent object as the original.
                CType(mIClip, MyEtiquette).ParentObjet = a.ParentObjet
            End If

        End Set
    End Property

#End Region


#Region " Drawing & MouseEvents "

    Private Sub MyCalque_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' This fires for a release of any button, as long as the pointer is inside the link area.
        If RText.Contains(e.X, e.Y) Then
            RaiseEvent Coller(mIClip)
        End If

    End Sub
    Private Sub MyCalque_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Any old menu is cleared on each press. A right press then builds a new strip through
        ' ContextMenuIClip.
        ContextMenu = Nothing
        If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
            If RText.Contains(e.X, e.Y) Then

            End If
        ElseIf Control.MouseButtons = System.Windows.Forms.MouseButtons.Right Then
            ContextMenuIClip()
        End If

    End Sub

    Private Sub MyCalque_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
      Handles MyBase.MouseMove
        ' Only the hand cursor is set here. Outside the link the cursor stays as the control sets
        ' it.
        If RText.Contains(e.X, e.Y) Then
            Cursor.Current = Cursors.Hand
        End If
    End Sub

    Private Sub MyCalque_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles MyBase.Paint
        ' With no item stored, nothing is painted at all, not even the background.
        If IClip Is Nothing Then Exit Sub
        e.Graphics.Clear(Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1)
        ' The gradient runs horizontally from ToolWindowsC1 to ToolWindowsC2 over the area being
        ' repainted. The black line drawn last marks the row's bottom edge.
        Dim f As New Drawing2D.LinearGradientBrush(e.ClipRectangle, Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1, Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2, Drawing2D.LinearGradientMode.Horizontal)
        e.Graphics.FillRectangle(f, e.ClipRectangle)
        f.Dispose()
        DrawText(e.Graphics)
        DrawIClip(e.Graphics)
        Dim P As New Pen(Color.Black)
        e.Graphics.DrawLine(P, 0, Me.Height - 1, Me.Width, Me.Height - 1)
        P.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the copied item (its fill, border, bullet or label style) in the sample box.
    ''' </summary>
    Private Sub DrawIClip(ByVal g As Graphics)
        If mIClip Is Nothing Then Exit Sub
        Dim GP As New Drawing2D.GraphicsPath
        GP.AddRectangle(RSample)
        ' The item is first drawn into the box path. If that throws, it is drawn at the box
        ' centre, for example (24,25) for a 4,4,40x42 box. If both throw, the sample stays blank.
        Try
            mIClip.Draw(g, GP, True)
        Catch ex As Exception
            ' An item that cannot draw itself in a box is drawn at the box centre.
            Try
                mIClip.Draw(g, RSample.X + RSample.Width / 2, RSample.Y + RSample.Height / 2)
            Catch ex2 As Exception
            End Try
        End Try
        GP.Dispose()
    End Sub

    Private Sub DrawText(ByVal g As Graphics)

        Dim BCP As Color
        ' The link uses the configured font colour while mVisible is set, and grey text otherwise.
        If mVisible Then
            BCP = Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Else
            BCP = SystemColors.GrayText
        End If

        Dim SF As New StringFormat
        With SF
            .LineAlignment = StringAlignment.Center
            .Alignment = StringAlignment.Near
        End With
        ' The font is 9 pixels high and underlined so it reads as a link, in the configured
        ' tool-window font family.
        Dim F3 As New Font(Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont.FontFamily, 9, FontStyle.Underline, GraphicsUnit.Pixel)
        Dim B As New SolidBrush(BCP)
        g.DrawString("Coller", F3, B, RText, SF)
        B.Dispose()
        F3.Dispose()
        SF.Dispose()

    End Sub

    ''' <summary>
    ''' A fresh strip is built on each right press, and the previous strip is disposed once it is
    ''' replaced. Both entries share one handler and take their text from the language table.
    ''' </summary>
    Public Function ContextMenuIClip()
        Dim m As New ContextMenuStrip
        Dim h As EventHandler = AddressOf MenuCLIP_Click
        m.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Clipboard.Context.1"), h, Keys.None))
        m.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Clipboard.Context.2"), h, Keys.None))

        Dim old As ContextMenuStrip = Me.ContextMenuStrip
        Me.ContextMenuStrip = m
        If old IsNot Nothing Then old.Dispose()
    End Function


    Private Sub MenuCLIP_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim m As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' The clicked entry is found by its position: 0 pastes and 1 deletes.
        Dim i As Integer = m.GetCurrentParent.Items.IndexOf(m)

        Select Case i
            Case 0
                RaiseEvent Coller(mIClip)
            Case 1
                RaiseEvent Supprimer(Me)
                ' Exit Sub skips the parent repaint, so after Supprimer the handler does not touch
                ' Parent. Only a paste repaints the parent and its children.
                Exit Sub
        End Select
        Me.Parent.Invalidate(True)

    End Sub

#End Region

End Class
