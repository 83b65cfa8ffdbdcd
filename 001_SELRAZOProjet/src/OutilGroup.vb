' Draws a collapsible WinForms panel of tools: a chamfered gradient title with a round chevron
' button and, when open, the tools laid out in a grid of columns below it. OnPaint first resizes
' the control to its open or closed height, then draws the title and each item, giving each tool
' object its position and icon size before it draws itself. The mouse handlers share a set of
' flags. MouseDown arms a drag on a tool, MouseMove either starts DoDragDrop with the tool's name
' or updates hover, tooltip and cursor, and MouseUp toggles the group from the title or raises
' ItemClick. During DragOver, dropped text is parsed into a tool type and shown as a half-opaque
' preview until the drop or the leave.
Imports System.ComponentModel
Imports Selrazo.Projet.Outils

''' <summary>
''' Collapsible group of tools drawn in a grid below a gradient title. The title toggles the
''' open state, a tool click raises ItemClick, and pressing and moving a tool starts a drag carrying its
''' tool name.
''' </summary>
<System.Serializable(), _
   System.ComponentModel.DefaultProperty("Items"), _
   System.Drawing.ToolboxBitmap(GetType(OutilGroup), "OutilGroup.bmp"), _
   System.ComponentModel.DefaultEvent("ItemClick")> _
Public Class OutilGroup
    Inherits Control
    Implements System.ICloneable

#Region " Declaration des variables"
    ''' <summary>
    ''' Floating help popup, created hidden in the constructor and filled by SetToolTipHelpTexte
    ''' while the pointer rests on a tool.
    ''' </summary>
    Friend mToolObjet As Selrazo.Windows.Forms.MyHelpProjetToolTip

    ''' <summary>
    ''' Geometry and colour defaults, in pixels. They match the DefaultValue attributes on the
    ''' properties below, so the designer does not serialize them when unchanged.
    ''' </summary>
    Private _iHauteurTitre As Integer = 25, _
                _iRayonCoin As Integer = 2, _
                _iMarge As Integer = 12, _
                _oTitleHoverColor As Color = SystemColors.InactiveCaption, _
                _oTitleLeftColor As Color = Color.White, _
                _oTitleRightColor As Color = Color.FromArgb(200, 210, 250)
    ''' <summary>
    ''' _bMoving is set by a left press on a tool and cleared when a drag starts or the button is
    ''' released. IsOnOutil is true while the pointer is over a tool, and makes DrawXPItems frame
    ''' that tool in red.
    ''' </summary>
    Private _bOuvert As Boolean = True, _
                _bMoving As Boolean = False, _
                IsOnOutil As Boolean = False
    ''' <summary>
    ''' Bounds of the hovered tool, copied in OnMouseMove and drawn as the red selection frame.
    ''' </summary>
    Private mRectIsOn As Rectangle
    ''' <summary>
    ''' Client point of the last press on a tool; it is the centre of the drag dead zone and the
    ''' point whose tool is dragged.
    ''' </summary>
    Private mPtPresse As Point
    ''' <summary>
    ''' Preview tool shown during a drag over the control; it is set in OnDragOver and cleared on
    ''' drop or leave.
    ''' </summary>
    Private mSelOutil As Interfaces.IOutil

    Private _iHauteurItem As Integer = 48, _
                _oBackItemsColor As Color = Color.FromArgb(220, 230, 255), _
                _iMargeItem As Integer = 4
    Public Event ItemClick(ByVal sender As Object, ByVal e As XPItemEventArgs)
    ''' <summary>
    ''' Before* events get a CancelEventArgs; setting Cancel in a handler leaves the open state
    ''' unchanged and suppresses the After* event.
    ''' </summary>
    Public Event BeforeCollapse(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterCollapse(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event BeforeExpand(ByVal sender As Object, ByVal e As CancelEventArgs)
    Public Event AfterExpand(ByVal sender As Object, ByVal e As System.EventArgs)
    Private _bHoverTitre As Boolean = False
    Private _oRegionItem As Region
    ''' <summary>
    ''' -1 matches no item index, so no item is drawn with the hover font.
    ''' </summary>
    Private _iCurrentHoverItem As Integer = -1
#End Region

#Region " Gestion de la collection d'items"
    Private _oCol As OutilItemCollection

#End Region

    ''' <summary>
    ''' Double buffering with AllPaintingInWmPaint avoids flicker from the frequent Invalidate
    ''' calls. ResizeRedraw repaints when OnPaint changes the height.
    ''' </summary>
    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or _
              ControlStyles.AllPaintingInWmPaint Or _
              ControlStyles.ResizeRedraw Or _
              ControlStyles.DoubleBuffer, True)
        ' The collection receives this group as its owner.
        _oCol = New OutilItemCollection(Me)


        mToolObjet = New Selrazo.Windows.Forms.MyHelpProjetToolTip
        mToolObjet.BorderStyle = BorderStyle.None
        mToolObjet.Visible = False
    End Sub

    Public Sub New(ByVal sText As String, ByVal bOuvert As Boolean)
        Me.New()
        Me.Text = sText
        Me.Ouvert = bOuvert
    End Sub

    ''' <summary>
    ''' A Nothing array gives an empty group. Items are added in array order, which is also their
    ''' grid order.
    ''' </summary>
    Public Sub New(ByVal sTitre As String, ByVal bOuvert As Boolean, ByVal OtuilItems As OutilItem())
        Me.New(sTitre, bOuvert)
        If OtuilItems Is Nothing Then Exit Sub
        Dim XOI As OutilItem
        For Each XOI In OtuilItems
            Me.Items.Add(XOI)
        Next
    End Sub
    ''' <summary>
    ''' Copies only the title, the open state and the items, rebuilt from each item's Outil.Outil.
    ''' Colours, heights and margins keep their defaults in the copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim n As New OutilGroup(Text, Ouvert)
        For Each xp As OutilItem In _oCol
            n.Items.Add(xp.Outil.Outil)
        Next
        Return n
    End Function

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("Définit si le groupe est ouvert ou non"), _
    System.ComponentModel.Category("GroupApparence"), _
    System.ComponentModel.DefaultValue(True)> _
    Overloads Property Ouvert() As Boolean
        Get
            Return _bOuvert
        End Get 'Ouvert()
        Set(ByVal Value As Boolean)
            ' The repaint happens only on an actual change. The new height is applied by OnPaint,
            ' not here.
            Dim o As Boolean = _bOuvert
            _bOuvert = Value
            If _bOuvert <> o Then
                Invalidate()
            End If
        End Set 'Ouvert()
    End Property 'Ouvert()

    <System.ComponentModel.Description("Hauteur du titre d'un groupe"), _
    System.ComponentModel.DefaultValue(25), _
    System.ComponentModel.Category("GroupApparence")> _
    Public Property HauteurTitre() As Integer
        Get
            Return _iHauteurTitre
        End Get 'HauteurTitre()
        Set(ByVal Value As Integer)
            ' Zero or negative heights are rejected, since the title height is the collapsed
            ' height of the whole control.
            If Value <= 0 Then Throw New OverflowException("La Hauteur doit être supérieure à 0")
            _iHauteurTitre = Value
            Invalidate()
        End Set 'HauteurTitre()
    End Property 'HauteurTitre()

    <System.ComponentModel.DefaultValue(2), _
     System.ComponentModel.Description("Le rayon du chanfrein des titres"), _
     System.ComponentModel.Category("GroupApparence")> _
     Public Property RayonCoin() As Integer
        Get
            Return _iRayonCoin
        End Get
        Set(ByVal Value As Integer)
            ' Zero is allowed and gives square title corners.
            If Value < 0 Then Throw New OverflowException("Le rayon doit être positif")
            _iRayonCoin = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("GroupApparence"), _
    System.ComponentModel.Description("La marge gauche, droite et haute entre bord et les Items"), _
    System.ComponentModel.DefaultValue(12)> _
    Public Property Marge() As Integer
        Get
            Return _iMarge
        End Get 'Marge()
        Set(ByVal Value As Integer)
            If Value <= 0 Then Throw New OverflowException("La marge ne peut être inférieure ou égale à 0")
            _iMarge = Value
            ' OnResize is called instead of Invalidate; with ResizeRedraw set, this repaints at
            ' the new margin.
            OnResize(EventArgs.Empty)
        End Set 'Marge()
    End Property 'Marge()


    <System.ComponentModel.Category("GroupApparence"), _
    System.ComponentModel.Description("La couleur d'un titre quand on passe dessus")> _
    Public Property TitleHoverColor() As Color
        Get
            Return _oTitleHoverColor
        End Get
        Set(ByVal Value As Color)
            ' No repaint here; the new colour shows the next time the title is redrawn on hover.
            _oTitleHoverColor = Value
        End Set
    End Property

    <System.ComponentModel.Category("GroupApparence"), _
    System.ComponentModel.Description("La couleur du dégradé à gauche. Sert aussi pour le bord des Item et du rond")> _
    Public Property TitleLeftColor() As Color
        Get
            Return _oTitleLeftColor
        End Get
        Set(ByVal Value As Color)
            _oTitleLeftColor = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("La couleur du dégradé à droite"), _
    System.ComponentModel.Category("GroupApparence")> _
    Public Property TitleRightColor() As Color
        Get
            Return _oTitleRightColor
        End Get
        Set(ByVal Value As Color)
            _oTitleRightColor = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Description("La hauteur des Items"), _
    System.ComponentModel.DefaultValue(GetType(Integer), "48"), _
    System.ComponentModel.Category("ItemApparence")> _
        Public Property HauteurItem() As Integer
        Get
            Return _iHauteurItem
        End Get
        Set(ByVal Value As Integer)
            ' No range check. The value drives the row height, the column width and the icon size
            ' (two thirds of it).
            _iHauteurItem = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("ItemApparence"), _
    System.ComponentModel.Description("la couleur du fond des Items")> _
    Public Property BackItemsColor() As Color
        Get
            Return _oBackItemsColor
        End Get
        Set(ByVal Value As Color)
            _oBackItemsColor = Value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(GetType(Integer), "4"), _
    System.ComponentModel.Category("ItemApparence"), _
    System.ComponentModel.Description("La marge verticale entre Items")> _
    Public Property MargeItem() As Integer
        Get
            Return _iMargeItem
        End Get
        Set(ByVal Value As Integer)
            _iMargeItem = Value
            Invalidate()
        End Set
    End Property


#Region "Draws..."
    Protected Sub DrawTitre(ByVal g As Graphics)
        ' The title outline is only straight lines, so fast mode is enough. The round button is
        ' switched to anti-aliasing for a smooth circle.
        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
        DrawXPGroupTitre(g)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        DrawXPGroupRond(g)
    End Sub
    Private Sub DrawXPGroupTitre(ByVal g As Graphics)
        Dim tPath As New Drawing2D.GraphicsPath()
        ' The six points give chamfered top corners. With RayonCoin 2 and a 200×25 control, the
        ' path runs (2,0) → (198,0) → (200,2) → (200,25) → (0,25) → (0,2), and FillPath closes it
        ' back to (2,0).
        tPath.AddLines(New Point() {New Point(RayonCoin, 0), _
                                    New Point(Me.Width - RayonCoin, 0), _
                                    New Point(Me.Width, RayonCoin), _
                                    New Point(Me.Width, Me.HauteurTitre), _
                                    New Point(0, Me.HauteurTitre), _
                                    New Point(0, RayonCoin)})

        Dim tLinBrush As New Drawing2D.LinearGradientBrush(New PointF(0.0F, 0.0F), New PointF(Me.Width, 0.0F), Me.TitleLeftColor, Me.TitleRightColor)
        ' The blend reaches the halfway colour at 70% of the width rather than 50%. The left
        ' colour therefore dominates most of the bar, and the right colour shows mostly in the
        ' last third.
        Dim tfFactors() As Single = {0.0F, 0.5F, 1.0F}
        Dim tfPositions() As Single = {0.0F, 0.7F, 1.0F}
        Dim tblend As New Drawing2D.Blend()

        tblend.Factors = tfFactors
        tblend.Positions = tfPositions

        tLinBrush.Blend = tblend

        g.FillPath(tLinBrush, tPath)

        tPath.Dispose()
        tLinBrush.Dispose()

        Dim tStringF As New StringFormat
        Dim tRectF As RectangleF
        tStringF.LineAlignment = StringAlignment.Center
        tRectF.X = Marge
        tRectF.Y = 0
        ' Text starts at the left margin and stops 4 px short of the right edge. It is centred
        ' vertically in the title height, over the round button area.
        tRectF.Width = Width - Marge - 4
        tRectF.Height = HauteurTitre

        Dim tSolidBrush As SolidBrush

        If Me._bHoverTitre Then
            tSolidBrush = New SolidBrush(Me.TitleHoverColor)
        Else
            tSolidBrush = New SolidBrush(Me.ForeColor)
        End If

        Dim tFont As New Font(Me.Font, FontStyle.Bold)

        g.DrawString(Me.Text, tFont, tSolidBrush, tRectF, tStringF)

        tFont.Dispose()
        tSolidBrush.Dispose()
        tStringF.Dispose()
    End Sub

    Private Sub DrawXPGroupRond(ByVal g As Graphics)
        Dim tRect As New Rectangle()

        ' The button is a 17 px circle 4 px from the top and right edges, so its centre is near
        ' (Width-12.5, 12.5). The translation to (Width-13, 13) below puts the chevron there.
        tRect.X = Width - 4 - 17
        tRect.Y = 4
        tRect.Width = 17
        tRect.Height = 17

        Dim tPath As New Drawing2D.GraphicsPath()
        tPath.AddEllipse(tRect)
        ' The shadow is drawn first, so the filled circle covers its inner part and only the
        ' offset rim shows.
        DrawShadow(g, tPath, Me.BackColor)
        tPath.Dispose()

        Dim tSolidBrush As New SolidBrush(Me.TitleLeftColor)
        g.FillEllipse(tSolidBrush, tRect)
        tSolidBrush.Dispose()

        Dim tPen As New Pen(Me.BackColor)
        g.DrawEllipse(tPen, tRect)
        tPen.Dispose()

        g.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed

        Dim tPen2 As Pen

        If _bHoverTitre Then
            tPen2 = New Pen(Me.TitleHoverColor)
        Else
            tPen2 = New Pen(Me.ForeColor)
        End If

        Dim s As System.Drawing.Drawing2D.GraphicsState = g.Save()

        g.TranslateTransform(Width - 13, 13)

        ' The chevron points up while open and is rotated 180° about the button centre to point
        ' down when closed.
        If Not Ouvert Then
            g.RotateTransform(180)
        End If

        Dim p As New Drawing2D.GraphicsPath
        Dim tfPoints() As Point
        ' Each chevron is drawn twice, the second copy 1 px lower and narrower, to thicken the
        ' stroke. Transform then moves the first doubled chevron up 4 px. Then the points are
        ' reused, and an undo of the tweak adds a second doubled chevron at the origin, so two
        ' stacked chevrons are drawn.
        tfPoints = New Point() {New Point(-3, 3), New Point(0, 0), New Point(3, 3)}

        p.AddLines(tfPoints)
        p.StartFigure()
        tfPoints(0).X += 1
        tfPoints(1).Y += 1
        tfPoints(2).X -= 1
        p.AddLines(tfPoints)
        p.Transform(New Drawing2D.Matrix(1, 0, 0, 1, 0, -4))

        p.StartFigure()
        p.AddLines(tfPoints)
        tfPoints(0).X -= 1
        tfPoints(1).Y -= 1
        tfPoints(2).X += 1
        p.StartFigure()
        p.AddLines(tfPoints)

        g.DrawPath(tPen2, p)
        p.Dispose()
        tPen2.Dispose()

        g.Restore(s)
    End Sub

    Private Sub DrawShadow(ByVal g As Graphics, ByVal oGP As Drawing2D.GraphicsPath, ByVal oColor As Color)
        Dim oPath As Drawing2D.GraphicsPath = CType(oGP.Clone(), Drawing2D.GraphicsPath)
        Dim tMatrix As New Drawing2D.Matrix(1, 0, 0, 1, 1, 1)

        ' Alpha goes 190, 125, 60 and then stops at -5. The loop therefore makes three passes,
        ' each copy moved one more pixel down and right, from most to least opaque.
        Dim i As Integer = 190

        Do
            oPath.Transform(tMatrix)

            Dim oSC As Color = Color.FromArgb(i, oColor.R, oColor.G, oColor.B)
            Dim tSolidBrush As New SolidBrush(oSC)

            g.FillPath(tSolidBrush, oPath)
            tSolidBrush.Dispose()
            i -= 65
        Loop While i >= 60
        tMatrix.Dispose()
        oPath.Dispose()
    End Sub


    Protected Sub DrawXPItems(ByVal g As Graphics)
        ' Nothing is drawn below the title when the group is closed or empty.
        If Items.Count = 0 OrElse Not Me.Ouvert Then Exit Sub
        Dim s As System.Drawing.Drawing2D.GraphicsState = g.Save()
        g.TranslateTransform(0, Me.HauteurTitre)
        Dim i As Integer
        ' The panel height counts every item as its own row. With HauteurItem 48, MargeItem 4 and
        ' 3 items, it is 10 + 52*3 + 9 = 175. Anything below the control's Height, which OnPaint
        ' sets from the row count, is clipped.
        Dim MaxSize As Integer = 10 + (HauteurItem + Me.MargeItem) * Me.Items.Count + 9

        Dim tPen As New Pen(Me.TitleLeftColor)
        ' The border has left, bottom and right sides only; its open top joins the title bar.
        Dim tfPoints As Point() = New Point() {New Point(0, 0), New Point(0, MaxSize), New Point(Width - 1, MaxSize), New Point(Width - 1, 0)}
        Dim tSolidBrush As New SolidBrush(Me.BackItemsColor)
        g.FillRectangle(tSolidBrush, 1, 0, Me.Width - 2, MaxSize)
        tSolidBrush.Dispose()

        g.DrawLines(tPen, tfPoints)

        tPen.Dispose()

        ' The transform is restored before the items are drawn, because DrawXPItem computes
        ' absolute Y positions that already include HauteurTitre.
        g.Restore(s)

        For i = 0 To Me.Items.Count - 1
            DrawXPItem(g, i)
        Next
        If IsOnOutil = True Then DrawRectangleSelected(g, mRectIsOn)
        ' The drag preview is drawn last so it stays above the items.
        If mSelOutil IsNot Nothing Then mSelOutil.Draw(g)
    End Sub

    Protected Sub DrawXPItem(ByVal g As Graphics, ByVal iIndex As Integer)

        If iIndex < 0 OrElse iIndex > Me.Items.Count - 1 Then Exit Sub
        Dim oItem As OutilItem = Me.Items(iIndex)
        ' The column count is how many cells of HauteurItem + Marge + MargeItem fit in the width.
        ' For example, with width 200 and the defaults, 200/64 gives 3 columns. A width narrower
        ' than one cell is forced to 1 column.
        Dim TailleColonne = CType(System.Math.Floor(Me.Width / (Me.HauteurItem + Me.Marge + Me.MargeItem)), Integer)
        If TailleColonne = 0 Then TailleColonne = 1
        Dim Y As Integer = CInt(Math.Floor(iIndex / TailleColonne))
        ' Row-major layout. With 3 columns, index 4 gives row Y=1 and column X=1.
        Dim X = iIndex - (TailleColonne * Y)

        Dim oBrush As SolidBrush
        ' The point is the tool's anchor: horizontally the centre of its cell, vertically a third
        ' of the item height into its row. Index 4 with the defaults gives X = 12 + 1*64 + 24 =
        ' 100 and Y = 25 + 10 + 52*1 + 16 = 103. Rows step by HauteurItem + MargeItem, while
        ' columns also add Marge.
        Dim Pt As PointF = CType(New PointF( _
            Me.Marge + X * (Me.HauteurItem + Me.Marge + Me.MargeItem) + Me.HauteurItem / 2, _
            Me.HauteurTitre + 10 + (Me.HauteurItem + Me.MargeItem) * Y + ((1 / 3) * Me.HauteurItem)), PointF)



        If iIndex = _iCurrentHoverItem Then
            oBrush = New SolidBrush(oItem.TextHoverColor)
            oItem.Outil.Police = New Font(Me.Font, FontStyle.Underline)
        Else
            oBrush = New SolidBrush(oItem.TextColor)
            oItem.Outil.Police = Me.Font.Clone
        End If
        ' The icon takes two thirds of the item height, 32 px for the default 48. The tool keeps
        ' this size and position until the next paint.
        oItem.Outil.TailleIcon = (2 / 3) * HauteurItem
        oItem.Outil.Position = Pt
        oItem.Outil.Draw(g)

        oBrush.Dispose()
    End Sub
    Protected Sub DrawRectangleSelected(ByVal g As Graphics, ByVal R As Rectangle)
        Dim tPen As New Pen(Color.Red, 2)
        g.DrawRectangle(tPen, R)
        tPen.Dispose()
    End Sub

    ''' <summary>
    ''' Linear scan in collection order; the first tool whose hit test accepts the point wins.
    ''' </summary>
    Private Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim oI As OutilItem
        For Each oI In Items
            If oI.Outil.IsOnOutil(x, y) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same scan as IsOnItem but returns the tool item, or Nothing when the point is over no tool.
    ''' </summary>
    Private Function getHoverItem(ByVal x As Integer, ByVal y As Integer) As OutilItem
        Dim oI As OutilItem
        For Each oI In Items
            If oI.Outil.IsOnOutil(x, y) Then Return oI
        Next
        Return Nothing
    End Function

    Protected Sub OnItemClick(ByVal e As XPItemEventArgs)
        RaiseEvent ItemClick(Me, e)
    End Sub

    Protected Sub OnBeforeCollapse(ByVal e As CancelEventArgs)
        RaiseEvent BeforeCollapse(Me, e)
    End Sub

    Protected Sub OnAfterCollapse(ByVal e As EventArgs)
        RaiseEvent AfterCollapse(Me, e)
    End Sub

    Public Sub OnBeforeExpand(ByVal e As CancelEventArgs)
        RaiseEvent BeforeExpand(Me, e)
    End Sub

    Public Sub OnAfterExpand(ByVal e As EventArgs)
        RaiseEvent AfterExpand(Me, e)
    End Sub

    <System.ComponentModel.Category("GroupApparence"), _
    System.ComponentModel.Description("La collection des Items contenus dans le groupe"), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content), _
    System.ComponentModel.MergableProperty(False)> _
    Public ReadOnly Property Items() As OutilItemCollection
        Get
            Return _oCol
        End Get
    End Property
    Private Function getHeightDevelopped() As Integer
        ' An empty group is just the title bar plus one pixel, the same as the closed height.
        If Items.Count = 0 Then Return HauteurTitre + 1

        Dim tColCount As Integer = CType(System.Math.Floor(Me.Width / (Me.HauteurItem + Me.Marge + Me.MargeItem)), Integer)
        If tColCount = 0 Then tColCount = 1

        ' The row count is rounded up, and each row here counts HauteurItem + MargeItem + Marge,
        ' plus 50 px of padding. For example, 5 items in 3 columns with the defaults give 2 rows *
        ' 64 + 50 = 178.
        Dim L As Integer = CInt(Math.Ceiling(Me.Items.Count / tColCount) * (Me.HauteurItem + Me.MargeItem + Me.Marge))
        Return L + 50
    End Function
#End Region

#Region "Mouse Events..."
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)

        ' The height is set on every paint, so any change to the open state, the item count or the
        ' sizes takes effect at the next repaint without separate resize code.
        If Me.Ouvert Then
            Me.Height = Me.getHeightDevelopped()
        Else
            Me.Height = Me.HauteurTitre + 1
        End If

        MyBase.OnPaint(e)

        ' With the default margin of 12, a control 24 px wide or less draws nothing beyond the
        ' base painting.
        If Width <= Marge * 2 Then Exit Sub
        DrawTitre(e.Graphics)

        DrawXPItems(e.Graphics)
        ' When the group is closed, DrawXPItems returns early, and this call is the one that shows
        ' the drag preview.
        If mSelOutil IsNot Nothing Then mSelOutil.Draw(e.Graphics)


    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)

        ' Past the system's drag distance, the drag carries the tool pressed, wherever the pointer has gone since.
        Dim Zone As New Rectangle(mPtPresse - New Size(SystemInformation.DragSize.Width \ 2, SystemInformation.DragSize.Height \ 2), SystemInformation.DragSize)
        ' This check runs before the button filter below, so the drag starts even though the rest
        ' of the handler ignores moves with a button held.
        If _bMoving AndAlso e.Button = System.Windows.Forms.MouseButtons.Left AndAlso Not Zone.Contains(e.Location) Then
            _bMoving = False
            ' The dragged data is the tool's Outil.Outil name as text. OnDragOver parses the same
            ' form back into a tool type.
            DoDragDrop(getHoverItem(mPtPresse.X, mPtPresse.Y).Outil.Outil.ToString, DragDropEffects.All)
        End If

        ' With a button held there is no hover, tooltip or cursor update.
        If e.Button <> System.Windows.Forms.MouseButtons.None Then Exit Sub

        If e.Y <= HauteurTitre Then
            System.Windows.Forms.Cursor.Current = Cursors.Hand
            ' The title is redrawn straight onto the screen only when the hover state flips, which
            ' avoids repainting the whole control on every move over the title.
            If Not _bHoverTitre Then
                _bHoverTitre = True
                Dim t As Graphics = Me.CreateGraphics()
                DrawTitre(t)

                t.Dispose()
            End If
            ' Leaving here keeps the item hover state as it was while the pointer is over the
            ' title.
            Exit Sub
        Else
            If _bHoverTitre Then
                _bHoverTitre = False
                Dim t As Graphics = Me.CreateGraphics()
                DrawTitre(t)
                t.Dispose()
            End If
        End If

        If IsOnItem(e.X, e.Y) Then
            Dim oXP As OutilItem = getHoverItem(e.X, e.Y)

            IsOnOutil = True
            mRectIsOn = oXP.Outil.Bounds
            ' The help popup opens at the bottom-right corner of the tool's bounds, converted to
            ' screen coordinates because the popup is placed on screen.
            Dim PtRes As Point = Me.PointToScreen(New Point(mRectIsOn.Right, mRectIsOn.Bottom))
            Me.SetToolTipHelpTexte(oXP.Outil, PtRes)
            System.Windows.Forms.Cursor.Current = Cursors.Hand
        Else
            IsOnOutil = False
            System.Windows.Forms.Cursor.Current = Cursors.Default
            mToolObjet.Visible = False
        End If
        ' Every move outside the title repaints, so the red frame follows the pointer from tool to
        ' tool.
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' A press on a tool that started no drag is a click.
        Dim Clic As Boolean = _bMoving
        _bMoving = False
        ' A left release over the title toggles the group whatever the press point was. The Before
        ' event can cancel the toggle, and the After event fires only once the new state is set.
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.Y <= HauteurTitre Then
            Dim ce As New CancelEventArgs
            If Ouvert Then
                OnBeforeCollapse(ce)
            Else
                OnBeforeExpand(ce)
            End If
            If ce.Cancel Then
                ' A cancelled toggle also skips the item-click test below.
                Exit Sub
            Else
                Ouvert = Not Ouvert
                If Ouvert Then
                    OnAfterExpand(EventArgs.Empty)
                Else
                    OnAfterCollapse(EventArgs.Empty)
                End If

            End If
        End If
        ' The clicked item is the tool under the release point, which getHoverItem finds again,
        ' not necessarily the one pressed.
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso Clic AndAlso IsOnItem(e.X, e.Y) Then
            OnItemClick(New XPItemEventArgs(getHoverItem(e.X, e.Y)))
        End If
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)

        mToolObjet.Visible = False
        MyBase.OnMouseLeave(e)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' When the pointer leaves from the title, only the title is redrawn. Otherwise the hover
        ' flag is cleared and the control repainted to remove the red frame.
        If _bHoverTitre Then
            _bHoverTitre = False
            Dim t As Graphics = Me.CreateGraphics()

            DrawTitre(t)
            t.Dispose()
        Else
            IsOnOutil = False
            Me.Invalidate()
        End If

    End Sub
#End Region

#Region "Dragdrop..."

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        ' Only a single left press arms a drag, and only over a tool. A double click leaves
        ' _bMoving false, so it neither drags nor raises ItemClick.
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 1 Then
            mToolObjet.Visible = False
            If IsOnItem(e.X, e.Y) Then
                _bMoving = True
                mPtPresse = e.Location
            End If
        End If
    End Sub
    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        ' Drag event coordinates are on screen, so they are converted to client coordinates before
        ' the hit test.
        Dim PtC As Point = Me.PointToClient(New Point(e.X, e.Y))
        If IsOnItem(PtC.X, PtC.Y) Then
            mToolObjet.Visible = False
            ' Both branches drop the preview. The drop itself adds nothing to the group here.
            mSelOutil = Nothing
        Else
            mSelOutil = Nothing

        End If
        Me.Invalidate()
    End Sub
    Protected Overrides Sub OnDragOver(ByVal e As DragEventArgs)
        MyBase.OnDragOver(e)

        ' Any exception from the parsing or the tool creation is swallowed, which leaves the
        ' previous preview in place. A new preview tool is built on each DragOver event and placed
        ' at the current cursor position.
        If e.Data.GetDataPresent("Text") Then
            Dim sOutil As String = e.Data.GetData("System.String", True).ToString
            Dim tOutil As Declarations.TypeOutil
            Try
                tOutil = [Enum].Parse(GetType(Declarations.TypeOutil), sOutil)
                Me.mSelOutil = MyOutils.GetOutil(tOutil)
                Dim Pt As Point = System.Windows.Forms.Cursor.Position
                Dim PtRes As Point = Me.PointToClient(Pt)
                Me.mSelOutil.Position = New PointF(PtRes.X, PtRes.Y)
                Me.mSelOutil.Opacite = 50
            Catch ex As Exception
            End Try
        End If

        Me.Invalidate()


    End Sub
    ''' <summary>
    ''' The preview disappears as soon as the drag leaves the control.
    ''' </summary>
    Protected Overrides Sub OnDragLeave(ByVal e As EventArgs)
        MyBase.OnDragLeave(e)
        mSelOutil = Nothing
        Me.Invalidate()
    End Sub
#End Region

    Private Sub SetToolTipHelpTexte(ByVal O As Selrazo.Projet.Interfaces.IOutil, ByVal PtRes As Point)
        ' Help entries are looked up by the tool's name. A tool without an entry shows no popup.
        Dim HM As Aide.MyHelp = Declarations.HelpOutils(O.Outil.ToString)
        If HM IsNot Nothing Then
            Me.mToolObjet.ItemAdd(HM.mTitre, HM.mDescription, HM.mLienIN, HM.mLienOUT)
            ' The popup is only placed and shown when hidden. While it is visible it stays where
            ' it first opened, even as the pointer moves to another tool.
            If Not mToolObjet.Visible Then
                mToolObjet.Left = PtRes.X
                mToolObjet.Top = PtRes.Y
                mToolObjet.affichageFlottant()
            End If
        End If
    End Sub
End Class

#Region " Class XPItemEventArgs "

''' <summary>
''' Carries the tool item for ItemClick. The parameterless constructor leaves it Nothing.
''' </summary>
Public Class XPItemEventArgs
    Inherits EventArgs
    Public _oOutilItem As OutilItem
    Sub New()

    End Sub

    Sub New(ByVal oOutilItem As OutilItem)
        _oOutilItem = oOutilItem
    End Sub

    Public ReadOnly Property XPItem() As OutilItem
        Get
            Return _oOutilItem
        End Get
    End Property

End Class
#End Region
