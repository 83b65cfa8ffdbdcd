' Shows one map layer as a custom-painted row in a layer list and turns clicks on its areas into
' events for the container. The row wraps an IBmpCalque: it paints a 36-pixel header with
' thumbnail, reorder arrows, number, visibility checkbox, name and, for some layer kinds, delete
' and load icons, plus an expandable block of 16-pixel option lines. SetRectangles must run (on
' Load, on size change and when BMPCalque is set) before hit-testing and drawing, because both
' read the rectangles it computes. Each Paint first resizes the row from its expanded state, and
' changes made on the layer come back through PropertyChanged.
Imports System.ComponentModel
Imports Selrazo.Utilities
Imports System.Drawing.Drawing2D
Imports Selrazo.Config

Public Class MyCalque

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Double buffering, user painting and painting only in WM_PAINT stop the header from
        ' flickering; ResizeRedraw repaints the whole row when it is resized.
        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' Load and SizeChanged both recompute the hit rectangles, so the layout follows the first
        ' real size and every later width.
        AddHandler Me.Load, AddressOf MyCalque_Load
        AddHandler Me.SizeChanged, AddressOf MyCalque_SizeChanged
    End Sub

    ''' <summary>
    ''' Kept equal to VisibleCheck2.Checked in both directions, by the IsVisible setter and by the
    ''' CheckedChanged handler.
    ''' </summary>
    Private mVisible As Boolean = True  'Si le calque est visible
    Private mBMPCalque As Tableaux.IBmpCalque ' La classe de dessin  
    ''' <summary>
    ''' Drawn scaled into the 30x30 square at (3, 3); when Nothing, no thumbnail is drawn.
    ''' </summary>
    Public mThumb As Bitmap
    ''' <summary>
    ''' When True, Paint clears the row to the layer's Col2 instead of drawing a background.
    ''' </summary>
    Public IsTemp As Boolean = False
    ''' <summary>
    ''' Shown by DrawNumber only when greater than zero.
    ''' </summary>
    Private mNum As Int32 = 0
    ''' <summary>
    ''' True only while this row holds the PropertyChanged subscription on the current layer, so
    ''' only this row removes it.
    ''' </summary>
    Private mSubscribed As Boolean = False
    Public IsLocked As Boolean = False
    ''' <summary>
    ''' Expanded state: drives the row height in SetHeightFromObject and whether DrawOptions draws
    ''' the option lines, and is copied to the layer whenever it is toggled.
    ''' </summary>
    Public IsExpended As Boolean = False
    ''' <summary>
    ''' Raised during PropertyChanged so that the checkbox update it causes does not raise Click
    ''' back to the container.
    ''' </summary>
    Public IsLockedChanged As Boolean = False
    ''' <summary>
    ''' Selects the orange background and enables the load icon, both for drawing and for
    ''' hit-testing.
    ''' </summary>
    Public IsActive As Boolean = False
    ' Calques
    Private RUp As RectangleF
    Private RSuppr As RectangleF
    Private RLoad As RectangleF
    Private RDown As RectangleF
    Private RPlus As RectangleF
    Private RVisible As RectangleF
    Private RText As RectangleF
    Private RPoint As RectangleF
    Private RNum As RectangleF
    Private RThumb As RectangleF

#Region "Disposition"
    Private Sub MyCalque_Load(ByVal sender As Object, ByVal e As EventArgs)
        SetRectangles()
    End Sub

    ''' <summary>
    ''' The delete, load and text areas are measured from the width, so they must be recomputed
    ''' before the repaint.
    ''' </summary>
    Private Sub MyCalque_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        SetRectangles()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Lays out the 36-pixel header of the row from left to right: the thumbnail (3, 3, 30, 30),
    ''' the up and down arrows, the layer number, the visibility box (where VisibleCheck2 sits,
    ''' 64, 8), the expand box when the layer has options, the name, then the load and delete
    ''' icons at the right edge. The option lines below start at y = 36 (DrawOptions).
    ''' </summary>
    Private Sub SetRectangles()
        ' Example: Width 200 puts RSuppr at x 180, RLoad at 162 and RPoint at 150; any width under
        ' 120 is laid out as if it were 120.
        Dim W As Single = Math.Max(Width, 120)
        RThumb = New RectangleF(3, 3, 30, 30)
        RUp = New RectangleF(36, 5, 12, 12)
        RDown = New RectangleF(36, 19, 12, 12)
        RNum = New RectangleF(49, 8, 15, 20)
        RVisible = New RectangleF(64, 8, 16, 16)
        VisibleCheck2.Location = New Point(64, 8)
        RPlus = New RectangleF(84, 13, 10, 10)
        RSuppr = New RectangleF(W - 20, 10, 16, 16)
        RLoad = New RectangleF(W - 38, 10, 16, 16)
        RPoint = New RectangleF(W - 50, 14, 8, 8)
        ' AndAlso matters: GetNbOption reads BMPCalque.oB, so the null test must come first. The
        ' name starts at 98 when the expand box is shown, otherwise at 84 over its place; with W
        ' 200 and XText 98 the text is 200 - 40 - 98 = 62 wide, never under 10.
        Dim XText As Single = If(mBMPCalque IsNot Nothing AndAlso GetNbOption() > 0, 98, 84)
        RText = New RectangleF(XText, 0, Math.Max(10, W - 40 - XText), 36)
    End Sub

    ''' <summary>
    ''' The two arrows that move the layer up or down the list.
    ''' </summary>
    Private Sub DrawUpDown(ByVal g As Graphics)
        Dim C As Color = Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        ' Hidden layers draw their arrows grey, as the number and name are.
        If Not mVisible Then C = SystemColors.GrayText
        Dim Pinceau As New SolidBrush(C)
        ' Up triangle has its apex at top centre; with RUp (36, 5, 12, 12) the points are (42, 7),
        ' (47, 15) and (37, 15). The down triangle is its mirror in RDown.
        Dim Haut() As PointF = {New PointF(RUp.Left + RUp.Width / 2, RUp.Top + 2), New PointF(RUp.Right - 1, RUp.Bottom - 2), New PointF(RUp.Left + 1, RUp.Bottom - 2)}
        Dim Bas() As PointF = {New PointF(RDown.Left + 1, RDown.Top + 2), New PointF(RDown.Right - 1, RDown.Top + 2), New PointF(RDown.Left + RDown.Width / 2, RDown.Bottom - 2)}
        ' The previous smoothing mode is put back so anti-aliasing does not carry over to the rest
        ' of the row's drawing on the same Graphics.
        Dim Mode As SmoothingMode = g.SmoothingMode
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.FillPolygon(Pinceau, Haut)
        g.FillPolygon(Pinceau, Bas)
        g.SmoothingMode = Mode
        Pinceau.Dispose()
    End Sub
#End Region

#Region "Declaration"
    ''' <summary>
    ''' The row only reports actions; moving, deleting, activating and loading are carried out by
    ''' whoever handles these events.
    ''' </summary>
    Event Click(ByVal Sender As Object)
    Event Activer(ByVal Sender As Object)
    Event DeleteCouche(ByVal Sender As Object)
    Event LoadPoints(ByVal Sender As Object)
    Event ClickUp(ByVal Sender As Object)
    Event ClickDown(ByVal Sender As Object)
    ''' <summary>
    ''' These forward the raw mouse arguments for clicks the row does not interpret itself.
    ''' </summary>
    Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
#End Region
#Region "IVISIBLE"
    <DefaultValueAttribute(True)> _
    Public Property IsVisible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal Value As Boolean)
            mVisible = Value
            ' Changing Checked fires VisibleCheck2_CheckedChanged, which raises Click unless
            ' IsLockedChanged is set, so a programmatic change here can still notify the
            ' container.
            Me.VisibleCheck2.Checked = mVisible
            Me.VisibleCheck2.ForeColor = If(mVisible, Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice, Color.Gray)
            Me.Invalidate()
        End Set
    End Property
#End Region
#Region "Numero"
    <DefaultValueAttribute("Numéro du calque dans l'ordre de génération")> _
    Public Property Numero() As Integer
        Get
            Return mNum
        End Get
        Set(ByVal Value As Integer)
            ' No repaint is requested; the new number appears at the next Paint.
            mNum = Value
        End Set
    End Property
#End Region
#Region "IBMPCALQUE"
    <DefaultValueAttribute("Nom du calque")> _
    Public Property BMPCalque() As Tableaux.IBmpCalque
        Get
            Return mBMPCalque
        End Get
        Set(ByVal Value As Tableaux.IBmpCalque)
            ' The Handled flag on the layer object allows a single PropertyChanged subscription.
            ' If another row already set it, this row does not subscribe. Only the row that
            ' attached detaches and clears the flag, so the next owner can attach.
            If Not mBMPCalque Is Nothing Then
                If mSubscribed Then
                    RemoveHandler mBMPCalque.PropertyChanged, AddressOf PropertyChanged
                    mBMPCalque.Handled = False
                    mSubscribed = False
                End If
            End If
            mBMPCalque = Value
            If Not mBMPCalque Is Nothing Then
                If Not mBMPCalque.Handled Then
                    AddHandler mBMPCalque.PropertyChanged, AddressOf PropertyChanged
                    mBMPCalque.Handled = True
                    mSubscribed = True
                End If
                ' The checkbox shows the layer's Nom, while the painted text prefers Label.
                VisibleCheck2.Text = mBMPCalque.Nom
            End If
            ' The name's start position depends on whether the new layer has options, so the
            ' layout is redone.
            SetRectangles()
        End Set
    End Property
    ''' <summary>
    ''' Opens the layer's own property editing, then repaints to show any change; a layer must be
    ''' assigned.
    ''' </summary>
    Private Sub MyCalque_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        Me.mBMPCalque.SetProprietes()
        Invalidate()
    End Sub
    Private Sub MyCalque_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' Priority: arrows, expand box, delete, load, thumbnail (ignored), then text activation
        ' when unlocked. The final Else is reached only for a locked row with no other hit; an
        ' unlocked click outside the text does nothing.
        If RUp.Contains(e.X, e.Y) Then
            RaiseEvent ClickUp(Me)
        ElseIf RDown.Contains(e.X, e.Y) Then
            RaiseEvent ClickDown(Me)
        ElseIf RPlus.Contains(e.X, e.Y) Then
            ' The expanded state is copied to the layer, and the repaint resizes the row through
            ' SetHeightFromObject.
            Me.IsExpended = Not Me.IsExpended
            Me.mBMPCalque.IsExpended = Me.IsExpended
            Invalidate()
        ElseIf RSuppr.Contains(e.X, e.Y) And IsIAttributable() Then
            RaiseEvent DeleteCouche(Me)
        ElseIf RLoad.Contains(e.X, e.Y) And IsIAttributable() And Me.IsActive Then
            RaiseEvent LoadPoints(Me)
        ElseIf RThumb.Contains(e.X, e.Y) Then
        ElseIf Not Me.IsLocked Then
            If RText.Contains(e.X, e.Y) Then
                RaiseEvent Activer(Me)
            End If
        Else
            RaiseEvent MouseUp(sender, e)
        End If
    End Sub
    Private Sub MyCalque_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' The old-style menu is cleared on every press; a right press builds a fresh
        ' ContextMenuStrip instead.
        Me.ContextMenu = Nothing
        If e.Button = MouseButtons.Left Then
            ' Empty branches claim presses on areas that MouseUp handles, so they cannot fall
            ' through to the option test below.
            If RUp.Contains(e.X, e.Y) Then
            ElseIf RThumb.Contains(e.X, e.Y) Then
                RaiseEvent Activer(Me)
            ElseIf RDown.Contains(e.X, e.Y) Then
            ElseIf RPlus.Contains(e.X, e.Y) Then
            ElseIf RSuppr.Contains(e.X, e.Y) And IsIAttributable() Then
            ElseIf RLoad.Contains(e.X, e.Y) And IsIAttributable() And Me.IsActive Then
            ElseIf RVisible.Contains(e.X, e.Y) Then
                RaiseEvent MouseDown(sender, e)
            ElseIf e.Y > 36 Then
                ClickOnOption(e)
            End If
        ElseIf e.Button = MouseButtons.Right Then
            ContextMenuIA()
        End If
    End Sub
    Private Sub MyCalque_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' The hand cursor appears under the same conditions that make MouseUp act on an area;
        ' elsewhere the control cursor goes back to Default.
        If RUp.Contains(e.X, e.Y) Then
            Cursor.Current = Cursors.Hand
        ElseIf RDown.Contains(e.X, e.Y) Then
            Cursor.Current = Cursors.Hand
        ElseIf RPlus.Contains(e.X, e.Y) Then
            Cursor.Current = Cursors.Hand
        ElseIf RSuppr.Contains(e.X, e.Y) And IsIAttributable() Then
            Cursor.Current = Cursors.Hand
        ElseIf RLoad.Contains(e.X, e.Y) And IsIAttributable() And Me.IsActive Then
            Cursor.Current = Cursors.Hand
        Else
            Me.Cursor = Cursors.Default
            If RVisible.Contains(e.X, e.Y) Then
            ElseIf e.Y > 36 Then
            End If
        End If
    End Sub
    Private Sub ClickOnOption(ByVal e As MouseEventArgs)
        If IsICalque() Then
            Dim ICalque As Carte.Base.Divers.ICalque = Me.mBMPCalque.oB
            ' The mouse Y, cast to Short, is passed to CalqueIndexFromX; the layer maps it to an
            ' option index and then applies that option.
            Dim Index As Short = ICalque.CalqueIndexFromX(CShort(e.Y))
            ICalque.CalqueSetOption(Index)
            Invalidate()
        End If
    End Sub
    Private Sub VisibleCheck2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VisibleCheck2.CheckedChanged
        ' Runs for user clicks and for programmatic changes through IsVisible alike, so the colour
        ' and repaint stay consistent either way.
        mVisible = Me.VisibleCheck2.Checked
        If mVisible Then
            Me.VisibleCheck2.ForeColor = Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Else
            Me.VisibleCheck2.ForeColor = Color.Gray
        End If
        Me.Invalidate()
        ' IsLockedChanged is set only while PropertyChanged runs with RedrawChanged False, so
        ' visibility synced from the layer does not echo back as Click.
        If Not Me.IsLockedChanged Then
            RaiseEvent Click(Me)
        End If
    End Sub
#End Region
#Region "DRAWCALQUE"
    Private Sub MyCalque_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Sizing first means the height is settled before drawing; a height change goes through
        ' SizeChanged, which redoes the layout and queues another repaint.
        Me.SetHeightFromObject()
        ' Three backgrounds: temporary rows clear to Col2, the active row uses the "BouleOrange"
        ' interior, others use the layer's own interior. The checkbox back colour is matched in
        ' the temporary and plain cases.
        If IsTemp Then
            e.Graphics.Clear(mBMPCalque.Back.Interieur.Col2)
            If Not Me.mBMPCalque Is Nothing Then
                VisibleCheck2.BackColor = mBMPCalque.Back.Interieur.Col2
            End If
        ElseIf IsActive Then
            Dim mbg As New Utilities.Dessin.MyInterieur("BouleOrange")
            Dim GP As New GraphicsPath
            ' The path covers only the clip rectangle, so a partial repaint refills just the
            ' invalidated region.
            GP.AddRectangle(e.ClipRectangle)
            mbg.Draw(e.Graphics, GP)
            GP.Dispose()
        Else
            Dim GP As New GraphicsPath
            GP.AddRectangle(e.ClipRectangle)
            If Not Me.mBMPCalque Is Nothing Then
                mBMPCalque.Back.Interieur.Draw(e.Graphics, GP)
            End If
            GP.Dispose()
            If Not Me.mBMPCalque Is Nothing Then
                VisibleCheck2.BackColor = mBMPCalque.Back.Interieur.Col1
            End If
        End If
        ' Foreground goes over the background in this order, and the separator is drawn last along
        ' the bottom pixel row (Height - 1).
        DrawVisible(e.Graphics)
        DrawThumb(e.Graphics)
        DrawUpDown(e.Graphics)
        DrawDeleteLoad(e.Graphics)
        Dim GRBord As New Pen(Color.Black)
        e.Graphics.DrawLine(GRBord, 0, Me.Height - 1, Me.Width, Me.Height - 1)
        GRBord.Dispose()
    End Sub
    ''' <summary>
    ''' Same conditions as the MouseUp hit tests: the delete icon for attributable layers, the load
    ''' icon only when such a layer is also active.
    ''' </summary>
    Public Sub DrawDeleteLoad(ByVal g As Graphics)
        If Me.IsIAttributable Then
            If Me.IsActive Then
                Config.Symboles.MySymbole.DrawMIS(g, "CarteVierge", True, RLoad)
            End If
            Config.Symboles.MySymbole.DrawMIS(g, "SupprimerPolygone", True, RSuppr)
        End If
    End Sub
    Public Sub DrawThumb(ByVal g As Graphics)
        If Not Me.mThumb Is Nothing Then
            ' Any exception from DrawImage is swallowed so the rest of the row still paints.
            Try
                g.DrawImage(Me.mThumb, 3, 3, 30, 30)
            Catch ex As Exception
            End Try
        End If
    End Sub
    Public Sub DrawVisible(ByVal g As Graphics)
        DrawNumber(g)
        DrawText(g)
        ' The expand box and option lines are drawn only for layer kinds that report at least one
        ' option.
        If GetNbOption() > 0 Then
            DrawMinusPlus(g)
            DrawOptions(g)
        End If
    End Sub
    Private Sub DrawText(ByVal g As Graphics)
        Dim TextColor As Color
        If Me.mVisible Then
            TextColor = Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Else
            TextColor = SystemColors.GrayText
        End If
        Dim format As New StringFormat
        format.LineAlignment = StringAlignment.Center
        format.Alignment = StringAlignment.Near
        Dim Pinceau As New SolidBrush(TextColor)
        ' Label wins when not empty; otherwise the layer's Nom is shown.
        If Me.mBMPCalque.Label <> "" Then
            g.DrawString(Me.mBMPCalque.Label, Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont, Pinceau, RText, format)
        Else
            g.DrawString(Me.mBMPCalque.Nom, Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont, Pinceau, RText, format)
        End If
        Pinceau.Dispose()
        format.Dispose()
    End Sub
    Private Sub DrawNumber(ByVal g As Graphics)
        Dim sColor As Color
        Dim format As New StringFormat
        format.LineAlignment = StringAlignment.Center
        format.Alignment = StringAlignment.Near
        If Me.mVisible Then
            sColor = Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Else
            sColor = SystemColors.GrayText
        End If
        ' A number of zero or less leaves the number area blank.
        If Me.mNum > 0 Then
            Dim Pinceau As New SolidBrush(sColor)
            g.DrawString(Me.mNum.ToString, Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont, Pinceau, RNum, format)
            Pinceau.Dispose()
        End If
        format.Dispose()
    End Sub
    Private Sub DrawOptions(ByVal g As Graphics)
        If Me.IsExpended Then
            Dim sColor As Color
            Dim format As New StringFormat
            format.LineAlignment = StringAlignment.Center
            format.Alignment = StringAlignment.Near
            If Me.mVisible Then
                sColor = Color.Black
            Else
                sColor = SystemColors.GrayText
            End If
            ' Option i (1-based) occupies y = 36 + (i - 1) * 16, so the third line starts at y 68.
            ' Even lines (i / 2 = Int(i / 2), for example 4 / 2 = 2) get a horizontal Col1-to-Col2
            ' gradient; odd lines stay plain Col1.
            For i As Short = 1 To GetNbOption()
                Dim mBg As New Utilities.Dessin.MyBackground
                mBg.Bord.Color1 = Base.MyColor.OpacityColor(Color.LightGray, 60)
                mBg.Interieur.Col1 = mBMPCalque.Back.Interieur.Col1
                If i / 2 = Int(i / 2) Then
                    mBg.Interieur.Col2 = mBMPCalque.Back.Interieur.Col2
                    mBg.Interieur.IsDegrade = True
                    mBg.Interieur.BackDegrade = Config.IInterieur.TypeDegrade.Horizontal
                End If
                Dim RFond As RectangleF
                ' Backgrounds start at x 65, leaving the thumbnail and arrow column with the row
                ' background.
                RFond = New RectangleF(65, 36 + ((i - 1) * 16), Me.Width - 65, 16)
                Dim GP As New GraphicsPath
                GP.AddRectangle(RFond)
                mBg.Draw(g, GP, True)
                GP.Dispose()
                Dim ROPt As RectangleF
                ROPt = New RectangleF(70, 36 + ((i - 1) * 16) + 2, 25, 12)
                Dim ROText As RectangleF
                ROText = New RectangleF(100, 36 + ((i - 1) * 16), Me.Width - 100, 16)
                If IsICalque() Then
                    Dim ICalque As Carte.Base.Divers.ICalque = Me.mBMPCalque.oB
                    ' Option indices on the layer are zero-based, hence i - 1; the 20x16 vignette
                    ' is stretched into the 25x12 box at x 70, and the name goes from x 100.
                    Dim b As Bitmap = ICalque.CalqueOptionVignette(i - 1, 20, 16)
                    g.DrawImage(b, ROPt)
                    b.Dispose()
                    Dim fa As New Font(Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont.Name, 8, FontStyle.Regular)
                    Dim sb As New SolidBrush(Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice)
                    g.DrawString(ICalque.CalqueOptionName(i - 1), fa, sb, ROText, format)
                    sb.Dispose()
                    fa.Dispose()
                Else
                    Dim fa As New Font(Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont.Name, 8, FontStyle.Regular)
                    Dim sb As New SolidBrush(sColor)
                    g.DrawString("Option " & i.ToString, fa, sb, ROText, format)
                    sb.Dispose()
                    fa.Dispose()
                End If

            Next
        End If

    End Sub
    Private Sub DrawMinusPlus(ByVal g As Graphics)
        ' With RPlus (84, 13, 10, 10) the horizontal bar runs (84, 18) to (94, 18) and the
        ' vertical bar (89, 13) to (89, 23); an expanded row shows only the horizontal bar
        ' (minus), a collapsed one both (plus).
        Dim p1 As Point = New Point(RPlus.X, RPlus.Y + (RPlus.Height / 2))
        Dim p2 As Point = New Point(RPlus.X + (RPlus.Width), RPlus.Y + (RPlus.Height / 2))
        Dim p3 As Point = New Point(RPlus.X + (RPlus.Width / 2), RPlus.Y)
        Dim p4 As Point = New Point(RPlus.X + (RPlus.Width / 2), RPlus.Y + (RPlus.Height))
        g.FillRectangle(Brushes.LightGoldenrodYellow, Rectangle.Round(RPlus))
        Dim Br As New Pen(Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice)
        g.DrawRectangle(Br, Rectangle.Round(RPlus))
        If Me.IsExpended Then
            g.DrawLine(Br, p1, p2)
        Else
            g.DrawLine(Br, p1, p2)
            g.DrawLine(Br, p3, p4)
        End If
        Br.Dispose()
    End Sub
    Private Sub SetHeightFromObject()
        ' A collapsed row, or one whose layer is not an ICalque kind, is 36 pixels high; an
        ' expanded ICalque layer gives its own height.
        Dim CADHeight As Int16 = 36
        If Me.IsExpended Then
            If Not BMPCalque.oB Is Nothing AndAlso IsICalque() Then
                Dim mCal As Carte.Base.Divers.ICalque = Me.mBMPCalque.oB
                CADHeight = mCal.CalqueHeight()
            End If
        End If
        ' Assigning only on change avoids the SizeChanged, Invalidate and Paint cycle that each
        ' new Height value starts.
        If CADHeight <> Me.Height Then
            Me.Height = CADHeight
        End If
    End Sub
    ''' <summary>
    ''' Zero for layer kinds outside IsICalque; BMPCalque must be set, since oB is read from it.
    ''' </summary>
    Private Function GetNbOption() As Short
        If Not BMPCalque.oB Is Nothing AndAlso IsICalque() Then
            Dim mCal As Carte.Base.Divers.ICalque = Me.mBMPCalque.oB
            Return CShort(mCal.CalqueNbOption)
        End If
        Return 0
    End Function
    Private Function IsICalque() As Boolean
        ' True for the eight listed layer kinds; Or evaluates every TypeOf test.
        Dim IAttri As Boolean = _
            TypeOf BMPCalque.oB Is Carte.Couches.MyCoucheFactory Or _
            TypeOf BMPCalque.oB Is Carte.Couches.IEtiquettes Or _
            TypeOf BMPCalque.oB Is Carte.Base.Divers.MyCadreBackground Or _
            TypeOf BMPCalque.oB Is Carte.Couches.Diagrammes.MyGraphs Or _
            TypeOf BMPCalque.oB Is Carte.Legendes.MyLegends Or _
            TypeOf BMPCalque.oB Is Carte.Couches.Geo.MyGlobe Or _
            TypeOf BMPCalque.oB Is Carte.Couches.Geo.MyMeridiens Or _
            TypeOf BMPCalque.oB Is Carte.Couches.Geo.MyParalleles
        Return IAttri
    End Function
    Private Function IsIAttributable() As Boolean
        ' A subset of the IsICalque kinds: these two alone get the delete and load icons and the
        ' longer context menu.
        Dim IAttri As Boolean = _
            TypeOf BMPCalque.oB Is Carte.Couches.MyCoucheFactory Or _
            TypeOf BMPCalque.oB Is Carte.Couches.IEtiquettes
        Return IAttri
    End Function
    ''' <summary>
    ''' Attributable layers get nine entries (indices 0 to 8, separators included), the others six
    ''' (0 to 5). MenuCALQUE_Click dispatches on these positions, so any change in order here must
    ''' be mirrored there.
    ''' </summary>
    Public Sub ContextMenuIA()
        Dim AddHandlerMenu As New System.EventHandler(AddressOf MenuCALQUE_Click)
        Dim mContextMenu As New ContextMenuStrip
        If IsIAttributable() Then
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.6"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.7"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New ToolStripSeparator)
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.1"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.2"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New ToolStripSeparator)
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.3"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.4"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.5"), AddHandlerMenu, Keys.None))
        ElseIf IsICalque() Then
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.1"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.2"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New ToolStripSeparator)
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.3"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.4"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.5"), AddHandlerMenu, Keys.None))
        Else
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.1"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.2"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New ToolStripSeparator)
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.3"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.4"), AddHandlerMenu, Keys.None))
            mContextMenu.Items.Add(New Windows.Forms.MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("Carte.Context.Calque.5"), AddHandlerMenu, Keys.None))
        End If
        Dim AncienMenu As ContextMenuStrip = Me.ContextMenuStrip
        Me.ContextMenuStrip = mContextMenu
        ' The new strip replaces the previous one before the old one is disposed.
        If AncienMenu IsNot Nothing Then AncienMenu.Dispose()
    End Sub
    Private Sub MenuCALQUE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If IsIAttributable() Then
            Dim objBMPCouche As Carte.Couches.MyCoucheFactory = Nothing
            Dim objBMPEtiq As Carte.Couches.IEtiquettes
            ' An IEtiquettes layer is resolved to its ParentObjet couche; if no couche results,
            ' the menu choice does nothing.
            If TypeOf Me.mBMPCalque.oB Is Carte.Couches.MyCoucheFactory Then
                objBMPCouche = Me.mBMPCalque.oB
            ElseIf TypeOf Me.mBMPCalque.oB Is Carte.Couches.IEtiquettes Then
                objBMPEtiq = Me.mBMPCalque.oB
                objBMPCouche = objBMPEtiq.ParentObjet
            End If
            If Not objBMPCouche Is Nothing Then
                Dim Item As ToolStripMenuItem = sender
                ' The index counts separators, so 2 and 5 never arrive here and the cases follow
                ' the menu built in ContextMenuIA.
                Dim I As Integer = Item.GetCurrentParent().Items.IndexOf(Item)
                Select Case I
                    Case 0  '"Rendre actif"
                        RaiseEvent Activer(Me)
                    Case 1  '"Rechercher cette Couche..."
                        objBMPCouche.Rechercher()
                    Case 3  '"Monter"
                        RaiseEvent ClickUp(Me)
                    Case 4 '"Descendre"
                        RaiseEvent ClickDown(Me)
                    Case 6 ' "Etendre"
                        Me.IsExpended = True
                        Me.mBMPCalque.IsExpended = True
                        ' Parent must be a CalqueControl or the cast throws; it repaints all rows
                        ' so the height change is laid out.
                        CType(Me.Parent, Selrazo.Carte.Formes.Calques.CalqueControl).Invalidate(True)
                    Case 7 ' "Retracter"
                        Me.IsExpended = False
                        Me.mBMPCalque.IsExpended = False
                        CType(Me.Parent, Selrazo.Carte.Formes.Calques.CalqueControl).Invalidate(True)
                    Case 8
                        mBMPCalque.SetProprietes()
                End Select
            End If
        Else
            Dim Item As ToolStripMenuItem = sender
            Dim I As Integer = Item.GetCurrentParent().Items.IndexOf(Item)
            Select Case I
                ' For non-attributable layers the indices follow the six-entry menu, where the two
                ' separators are at positions 2 and 5... the reorder items sit at 0 and 1.
                Case 0  '"Monter"
                    RaiseEvent ClickUp(Me)
                Case 1 '"Descendre"
                    RaiseEvent ClickDown(Me)
                Case 3  '"Etendre"
                    Me.IsExpended = True
                    Me.mBMPCalque.IsExpended = True
                    CType(Me.Parent, Selrazo.Carte.Formes.Calques.CalqueControl).Invalidate(True)
                Case 4  '"Retracter"
                    Me.IsExpended = False
                    Me.mBMPCalque.IsExpended = False
                    CType(Me.Parent, Selrazo.Carte.Formes.Calques.CalqueControl).Invalidate(True)
                Case 5
                    Me.mBMPCalque.SetProprietes()
            End Select
        End If
        ' Every menu choice ends with a full repaint of the parent and its rows.
        Me.Parent.Invalidate(True)
    End Sub
    Private Sub PropertyChanged(ByVal RedrawChanged As Boolean)
        ' A False RedrawChanged marks this as a sync from the layer, so the visibility update
        ' below does not raise Click; the flag is cleared afterwards.
        Me.IsLockedChanged = Not RedrawChanged
        ' Going through the IsVisible property also updates the checkbox and its colour.
        IsVisible = Me.mBMPCalque.IsVisible
        Invalidate()
        Me.IsLockedChanged = False
    End Sub
#End Region
End Class
