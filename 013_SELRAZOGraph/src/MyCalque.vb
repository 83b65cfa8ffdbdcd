' A layer row control that paints a 36-pixel header over the background of the MyBMPCalque bound
' to it: thumbnail, number, name, visibility check box, an expand box and up and down arrows, and,
' when expanded, one 16-pixel option row per layer option below it. The hit rectangles computed in
' MyCalque_SizeChanged are shared by the mouse handlers and the drawing methods. Arrow clicks,
' menu choices and check box toggles are not acted on here but raised as events for the owner,
' while expansion and property edits go to the bound layer. BMPCalque must be assigned before the
' first paint or double-click, because those paths read it without a check. When the layer reports
' a change, PropertyChanged copies its visibility back, using IsLockedChanged so that this copy
' does not raise Click.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Config.Symboles
Imports Selrazo.Graph.Dessin
Imports Selrazo.Graph.Formes
Imports Selrazo.Parseur
Imports Selrazo.Utilities.Dessin

Partial Public Class MyCalque
    ''' <summary>
    ''' Backing value for IsVisible, also written directly by the check box handler so the two stay
    ''' in step.
    ''' </summary>
    Private mVisible As Boolean = True
    '--
    Private mBMPCalque As MyBMPCalque
    ''' <summary>
    ''' Optional thumbnail, drawn scaled to 30 by 30 pixels at (3, 3). When it is Nothing the
    ''' thumbnail is skipped.
    ''' </summary>
    Public mThumb As Bitmap
    ''' <summary>
    ''' Chooses the background in Paint: False paints the layer's interior fill, True clears to its
    ''' second colour.
    ''' </summary>
    Public IsTemp As Boolean = False
    Private mNum As Integer = 0
    ''' <summary>
    ''' When True, a left-button release outside the arrows and the expand box is forwarded to the
    ''' owner as MouseUp.
    ''' </summary>
    Public IsLocked As Boolean = False
    ''' <summary>
    ''' Expanded state, copied to the bound layer whenever it is toggled so both sides agree.
    ''' </summary>
    Public IsExpended As Boolean = False
    ''' <summary>
    ''' Set only while PropertyChanged runs, so the check box handler can tell a programmatic sync
    ''' from a user toggle.
    ''' </summary>
    Public IsLockedChanged As Boolean = False
    '--positions
    Private RUp As RectangleF
    ''' <summary>
    ''' Hit and drawing zones in client coordinates, recomputed on every resize.
    ''' </summary>
    Private RDown As RectangleF
    Private RPlus As RectangleF
    Private RVisible As RectangleF
    Private RText As RectangleF
    Private RPoint As RectangleF
    Private RNum As RectangleF
    '--
    Public Event Click(ByVal Sender As Object)
    ''' <summary>
    ''' ClickUp and ClickDown come either from the arrow buttons or from the first two context menu
    ''' items.
    ''' </summary>
    Public Event ClickUp(ByVal Sender As Object)
    Public Event ClickDown(ByVal Sender As Object)
    '--
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    '
    Public Sub New()
        ' The double-buffering and user-paint styles, together with ResizeRedraw, make every size
        ' change repaint the whole row without flicker.
        MyBase.New()
        '--
        InitializeComponent()
        '--
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        AddHandler Me.SizeChanged, AddressOf MyCalque_SizeChanged
        AddHandler Me.Load, AddressOf MyCalque_Load
    End Sub
    '
    <DefaultValue(True)> Public Property IsVisible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Changing Checked here can run VisibleCheck2_CheckedChanged, which decides from
            ' IsLockedChanged whether to raise Click.
            mVisible = Value
            Me.VisibleCheck2.Checked = mVisible
            Me.VisibleCheck2.ForeColor = Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
            Me.Invalidate()
        End Set
    End Property
    '
    'Propriété pour le numéro du calque
    <DefaultValue("Numéro du calque dans l'ordre de génération")> Public Property Numero() As Integer
        Get
            Return mNum
        End Get
        Set(ByVal Value As Integer)
            mNum = Value
        End Set
    End Property
    '
    'Propriété pour le calque associé
    <DefaultValue("Nom du calque")> Public Property BMPCalque() As MyBMPCalque
        Get
            Return mBMPCalque
        End Get
        Set(ByVal Value As MyBMPCalque)
            ' The handler is detached from the previous layer first, so a replaced layer stops
            ' calling PropertyChanged and no handler is attached twice.
            If Not mBMPCalque Is Nothing Then
                RemoveHandler mBMPCalque.PropertyChanged, AddressOf PropertyChanged
            End If
            mBMPCalque = Value
            ' Value must not be Nothing, since its Nom is read just below.
            AddHandler mBMPCalque.PropertyChanged, AddressOf PropertyChanged
            Me.VisibleCheck2.Text = mBMPCalque.Nom
        End Set
    End Property
    '
    Private Sub MyCalque_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        ' Opens the bound layer's property editor, then repaints in case name or colours changed.
        mBMPCalque.SetProprietes()
        Me.Invalidate()
    End Sub
    '
    Private Sub MyCalque_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp
        ' Actions fire on release, and the arrow and expand zones are tested first so they win
        ' over the IsLocked forwarding.
        If RUp.Contains(e.X, e.Y) Then
            RaiseEvent ClickUp(Me)
        ElseIf RDown.Contains(e.X, e.Y) Then
            RaiseEvent ClickDown(Me)
        ElseIf RPlus.Contains(e.X, e.Y) Then
            ' Toggling the expand box flips the state. The next paint then resizes the row through
            ' SetHeightFromObject.
            IsExpended = Not IsExpended
            mBMPCalque.IsExpended = IsExpended
            Me.Invalidate()
        ElseIf IsLocked = True Then
            RaiseEvent MouseUp(sender, e)
        End If
    End Sub
    '
    Private Sub MyCalque_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown
        ' Clears the older ContextMenu property on every press. A right-click then builds a fresh
        ' ContextMenuStrip.
        Me.ContextMenu = Nothing
        If e.Button = MouseButtons.Left Then
            ' The empty branches keep presses on the arrows and expand box from falling through to
            ' the check box or option handling, since those zones act on MouseUp.
            If RUp.Contains(e.X, e.Y) Then
            ElseIf RDown.Contains(e.X, e.Y) Then
            ElseIf RPlus.Contains(e.X, e.Y) Then
            ElseIf RVisible.Contains(e.X, e.Y) Then
                RaiseEvent MouseDown(sender, e)
            ElseIf e.Y > 36 Then
                ClickOnOption(e)
            End If
        ElseIf e.Button = MouseButtons.Right Then
            ContextMenuIA()
        End If
    End Sub
    '
    Private Sub MyCalque_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' The three clickable zones show a hand cursor, and everything else resets to the default.
        If RUp.Contains(e.X, e.Y) Then
            Cursor.Current = Cursors.Hand
        ElseIf RDown.Contains(e.X, e.Y) Then
            Cursor.Current = Cursors.Hand
        ElseIf RPlus.Contains(e.X, e.Y) Then
            Cursor.Current = Cursors.Hand
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub
    '
    Private Sub ClickOnOption(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The row index comes from the layer object itself, through CalqueIndexFromX given the
        ' vertical position, and that row becomes the selected option.
        If IsICalque() Then
            Dim cIcalque As ICalque = CType(mBMPCalque.oB, ICalque)
            Dim num As Short = cIcalque.CalqueIndexFromX(e.Y)
            cIcalque.CalqueSetOption(num)
            Me.Invalidate()
        End If
    End Sub
    '
    Private Sub VisibleCheck2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VisibleCheck2.CheckedChanged
        ' The check box is the source of truth here. The label turns grey while the layer is
        ' hidden.
        mVisible = VisibleCheck2.Checked
        If mVisible = True Then Me.VisibleCheck2.ForeColor = Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice Else Me.VisibleCheck2.ForeColor = System.Drawing.Color.Gray
        Me.Invalidate()
        ' During a sync from the layer without a redraw request, the owner is not told, so the
        ' change does not echo back.
        If IsLockedChanged = True Then Return
        RaiseEvent Click(Me)
    End Sub
    '
    Private Sub MyCalque_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Height is settled before drawing, so the background and bottom border use the final
        ' size.
        SetHeightFromObject()
        If IsTemp = False Then
            Dim myPath As GraphicsPath = New GraphicsPath()
            ' Only the clipped region is filled, through a path built from the clip rectangle.
            myPath.AddRectangle(e.ClipRectangle)
            mBMPCalque.mBack.Interieur.Draw(e.Graphics, myPath)
            myPath.Dispose()
            ' The check box background is matched to the fill so it blends into the row.
            Me.VisibleCheck2.BackColor = mBMPCalque.mBack.Interieur.Col1
        Else
            e.Graphics.Clear(mBMPCalque.mBack.Interieur.Col2)
            Me.VisibleCheck2.BackColor = mBMPCalque.mBack.Interieur.Col2
        End If
        ' ------------------------------ message Visible
        DrawVisible(e.Graphics)
        DrawThumb(e.Graphics)
        DrawUpDown(e.Graphics)
        ' ------------------------------ Bord
        Dim myPen As New Pen(Color.Black)
        ' One-pixel black separator along the bottom edge, between stacked rows.
        e.Graphics.DrawLine(myPen, 0, Me.Height - 1, Me.Width, Me.Height - 1)
        myPen.Dispose()
    End Sub
    '
    Private Sub MyCalque_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Runs the layout once at load, because SizeChanged does not fire if the initial size
        ' never changes.
        MyCalque_SizeChanged(sender, e)
    End Sub
    '
    ''' <summary>
    ''' Places the hit zones of the 36-pixel header: thumbnail 3-33, number, plus box, the
    ''' visibility check box (designer position 64, 8), the name, and the up and down arrows on
    ''' the right edge.
    ''' </summary>
    Private Sub MyCalque_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        RNum = New RectangleF(34, 0, 16, 36)
        RPlus = New RectangleF(50, 13, 10, 10)
        RVisible = New RectangleF(Me.VisibleCheck2.Bounds.X, Me.VisibleCheck2.Bounds.Y, Me.VisibleCheck2.Bounds.Width, Me.VisibleCheck2.Bounds.Height)
        ' The name fills the space between the check box and the arrows. With Width 200 and a
        ' check box ending at 80, the width is 200 - 80 - 22 = 98. Math.Max keeps it at 0 on very
        ' narrow rows.
        RText = New RectangleF(RVisible.Right + 2, 0, Math.Max(Me.Width - RVisible.Right - 22, 0), 36)
        ' Both arrows are 16 pixels wide with a 2-pixel right margin. Up spans y 2 to 17 and Down
        ' spans y 19 to 34, inside the header.
        RUp = New RectangleF(Me.Width - 18, 2, 16, 15)
        RDown = New RectangleF(Me.Width - 18, 19, 16, 15)
    End Sub
    '
    Private Sub DrawUpDown(ByVal g As System.Drawing.Graphics)
        ControlPaint.DrawScrollButton(g, Rectangle.Round(RUp), ScrollButton.Up, ButtonState.Flat)
        ControlPaint.DrawScrollButton(g, Rectangle.Round(RDown), ScrollButton.Down, ButtonState.Flat)
    End Sub
    '
    Public Sub DrawThumb(ByVal g As System.Drawing.Graphics)
        If mThumb IsNot Nothing Then g.DrawImage(mThumb, 3, 3, 30, 30)
    End Sub
    '
    Public Sub DrawVisible(ByVal g As System.Drawing.Graphics)
        ' Number and name are always drawn. The expand box and option rows appear only when the
        ' layer reports at least one option.
        DrawNumber(g)
        DrawText(g)
        '
        If GetNbOption() > 0 Then
            DrawMinusPlus(g)
            DrawOptions(g)
        End If
    End Sub
    '
    Private Sub DrawText(ByVal g As System.Drawing.Graphics)
        Dim couleur As Color
        If mVisible = True Then
            couleur = Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Else
            couleur = SystemColors.GrayText
        End If
        Dim myFormat As New StringFormat()
        myFormat.LineAlignment = StringAlignment.Center
        myFormat.Alignment = StringAlignment.Near
        Dim textBrush As New SolidBrush(couleur)
        ' The Label is preferred, and Nom is shown when Label is empty.
        If mBMPCalque.Label <> "" Then
            g.DrawString(mBMPCalque.Label, Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont, textBrush, RText, myFormat)
        Else
            g.DrawString(mBMPCalque.Nom, Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont, textBrush, RText, myFormat)
        End If
        textBrush.Dispose()
        myFormat.Dispose()
    End Sub
    '
    Private Sub DrawNumber(ByVal g As System.Drawing.Graphics)
        Dim couleur As System.Drawing.Color
        Dim myFormat As New StringFormat()
        myFormat.LineAlignment = StringAlignment.Center
        myFormat.Alignment = StringAlignment.Near
        If mVisible = True Then
            couleur = Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Else
            couleur = SystemColors.GrayText
        End If
        Dim numBrush As New SolidBrush(couleur)
        ' Zero and negative numbers are not drawn, so the default mNum of 0 leaves the number area
        ' blank.
        If mNum > 0 Then g.DrawString(mNum.ToString(), Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont, numBrush, RNum, myFormat)
        numBrush.Dispose()
        myFormat.Dispose()
    End Sub
    '
    Private Sub DrawOptions(ByVal g As System.Drawing.Graphics)
        ' Collapsed rows show no options even when the layer has some.
        If IsExpended = False Then Return
        Dim couleur As System.Drawing.Color
        Dim myFormat As New StringFormat()
        myFormat.LineAlignment = StringAlignment.Center
        myFormat.Alignment = StringAlignment.Near
        '
        If mVisible = True Then
            couleur = System.Drawing.Color.Black
        Else
            couleur = SystemColors.GrayText
        End If
        Dim i As Short
        For i = 1 To GetNbOption()
            Dim b As New Utilities.Dessin.MyBackground()
            b.Bord.Color1 = Utilities.Dessin.MyColor.OpacityColor(Color.LightGray, 60)
            b.Interieur.Col1 = mBMPCalque.mBack.Interieur.Col1
            ' Even-numbered rows get a vertical gradient from Col1 to Col2 and odd rows a flat
            ' Col1. For example, i = 2 gives 1 = Int(1), so it is even, while i = 3 gives 1.5
            ' against 1, so it is odd.
            If i / 2 = Int(i / 2) Then
                b.Interieur.Col2 = mBMPCalque.mBack.Interieur.Col2
                b.Interieur.IsDegrade = True
                b.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical
            End If
            ' Row i starts at y = 36 + (i - 1) * 16, so row 1 is at 36 and row 3 at 68, and each
            ' is indented 65 pixels.
            Dim RSelect As New RectangleF(65, 36 + ((i - 1) * 16), Me.Width - 65, 16)
            Dim myPath As New GraphicsPath()
            myPath.AddRectangle(RSelect)
            b.Draw(g, myPath, True)
            myPath.Dispose()
            ' A 25 by 12 preview sits 2 pixels below the row top, and the option text starts at x
            ' 100.
            Dim RImage As New RectangleF(70, 36 + ((i - 1) * 16) + 2, 25, 12)
            Dim RText As New RectangleF(100, 36 + ((i - 1) * 16), Me.Width - 100, 16)
            If IsICalque() Then
                Dim cCalque As ICalque = CType(mBMPCalque.oB, ICalque)
                ' Options are one-based in this loop but zero-based for the layer, hence i - 1.
                ' The returned bitmap is disposed after drawing.
                Dim bmp As Bitmap = cCalque.CalqueOptionVignette(i - 1, 20, 16)
                g.DrawImage(bmp, RImage)
                bmp.Dispose()
                Dim DessinFont As New System.Drawing.Font(Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont.Name, 8.0, System.Drawing.FontStyle.Regular)
                g.DrawString(cCalque.CalqueOptionName(i - 1), DessinFont, New SolidBrush(Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice), RText, myFormat)
            Else
                Dim DessinFont As New System.Drawing.Font(Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont.Name, 8.0, System.Drawing.FontStyle.Regular)
                g.DrawString("Option " & i.ToString(), DessinFont, New SolidBrush(couleur), RText, myFormat)
            End If
        Next
    End Sub
    '
    Private Sub DrawMinusPlus(ByVal g As System.Drawing.Graphics)
        ' With RPlus at (50, 13, 10, 10), the horizontal stroke runs at y 18 from x 50 to 60, and
        ' the vertical one at x 55 from y 13 to 23.
        Dim pt1 As New Point(RPlus.X, RPlus.Y + RPlus.Height / 2)
        Dim pt2 As New Point(RPlus.X + RPlus.Width, RPlus.Y + RPlus.Height / 2)
        Dim pt3 As New Point(RPlus.X + RPlus.Width / 2, RPlus.Y)
        Dim pt4 As New Point(RPlus.X + RPlus.Width / 2, RPlus.Y + RPlus.Height)
        g.FillRectangle(Brushes.LightGoldenrodYellow, Rectangle.Round(RPlus))
        Dim NewPen As New Pen(Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice)
        g.DrawRectangle(NewPen, Rectangle.Round(RPlus))
        ' Expanded shows a minus (horizontal stroke only), and collapsed shows a plus.
        If IsExpended = True Then
            g.DrawLine(NewPen, pt1, pt2)
        Else
            g.DrawLine(NewPen, pt1, pt2)
            g.DrawLine(NewPen, pt3, pt4)
        End If
        NewPen.Dispose()
    End Sub
    '
    Private Sub SetHeightFromObject()
        ' A collapsed row is the 36-pixel header. An expanded row takes the height the layer
        ' object reports.
        Dim Height As Short = 36
        If IsExpended AndAlso BMPCalque.oB IsNot Nothing AndAlso IsICalque() Then
            Dim fond As ICalque = CType(mBMPCalque.oB, ICalque)
            Height = fond.CalqueHeight()
        End If
        '
        If Height <> Me.Height Then Me.Height = Height
    End Sub
    '
    Private Function GetNbOption() As Short
        ' Returns 0 when there is no layer object or it is not an ICalque, which hides the expand
        ' box and option rows.
        If BMPCalque.oB IsNot Nothing AndAlso IsICalque() Then
            Dim cCalque As ICalque = CType(mBMPCalque.oB, ICalque)
            Return cCalque.CalqueNbOption()
        Else
            Return 0
        End If
    End Function
    '
    Private Function IsICalque() As Boolean
        Return False
    End Function
    '
    Public Sub ContextMenuIA()
        '-- déclaration du delegate
        Dim e2 As New EventHandler(AddressOf MenuCalque_Click)
        ' A new menu is built on every right-click, so the item labels reflect the current NEWLANG
        ' strings.
        Dim ContextMenuStrip As System.Windows.Forms.ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip()
        If IsICalque() Then
            ContextMenuStrip.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Calque.1"), e2, Keys.None))
            ContextMenuStrip.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Calque.2"), e2, Keys.None)) 'descendre
            ContextMenuStrip.Items.Add(New System.Windows.Forms.ToolStripSeparator())
            ContextMenuStrip.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Calque.3"), e2, Keys.None))
            ContextMenuStrip.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Calque.4"), e2, Keys.None))
            ContextMenuStrip.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Calque.5"), e2, Keys.None))
        Else
            ContextMenuStrip.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Calque.1"), e2, Keys.None))
            ContextMenuStrip.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Calque.2"), e2, Keys.None))
            ContextMenuStrip.Items.Add(New System.Windows.Forms.ToolStripSeparator())
            ContextMenuStrip.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Calque.3"), e2, Keys.None))
            ContextMenuStrip.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Calque.4"), e2, Keys.None))
            ContextMenuStrip.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Calque.5"), e2, Keys.None))
        End If
        ' The new menu is attached before the previous one is disposed, so the control never
        ' refers to a disposed menu.
        Dim oldMenu As System.Windows.Forms.ContextMenuStrip = Me.ContextMenuStrip
        Me.ContextMenuStrip = ContextMenuStrip
        If oldMenu IsNot Nothing Then oldMenu.Dispose()
    End Sub
    '
    Private Sub MenuCalque_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The action is chosen by the item's position, not its text. The separator sits at index
        ' 2, so the items are 0 up, 1 down, 3 expand, 4 collapse and 5 properties.
        Dim Menu As ToolStripMenuItem = sender
        'Switch sur la position de l'élément
        Dim Index As Integer = Menu.GetCurrentParent.Items.IndexOf(Menu)
        '
        Select Case Index
            Case 0 'monte
                RaiseEvent ClickUp(Me)
            Case 1 'descend
                RaiseEvent ClickDown(Me)
            Case 3 ' étendre les options
                IsExpended = True
                mBMPCalque.IsExpended = True
                ' Cases 3 and 4 require the parent to be a GraphCalqueControl, because the cast
                ' fails otherwise.
                CType(Me.Parent, GraphCalqueControl).Invalidate(True)
            Case 4 ' réduire les options
                IsExpended = False
                mBMPCalque.IsExpended = False
                CType(Me.Parent, GraphCalqueControl).Invalidate(True)
            Case 5
                mBMPCalque.SetProprietes()
        End Select
        ' Every choice ends by repainting the parent and all its rows, since moving or resizing
        ' one row shifts the others.
        Me.Parent.Invalidate(True)
    End Sub
    '
    Private Sub PropertyChanged(ByVal RedrawChanged As Boolean)
        ' When the layer asks for no redraw, IsLockedChanged is raised, so the resulting check box
        ' change does not raise Click. It is always reset afterwards.
        IsLockedChanged = Not RedrawChanged
        IsVisible = mBMPCalque.IsVisible
        Me.Invalidate()
        IsLockedChanged = False
    End Sub
    '
End Class
