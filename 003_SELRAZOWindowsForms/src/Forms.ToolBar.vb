' A horizontal toolbar control that paints a row of buttons from its Items collection over a
' vertical gradient, with a rounded outline, and clips itself to a matching rounded region
' whenever it is resized. Each paint runs OnPaint and then DrawButtons, which measures every
' button, shrinks the widths in proportion when they overflow, lays the buttons out left to right
' and grows the control's height to fit the tallest one. The mouse handlers set each button's
' hover (mIsOnMe) and pressed (mIsDown) flags and request repaints. Releasing the left button over
' a button raises ItemClick. A 100 ms timer keeps invalidating the control, and LockResize
' suppresses painting until UnLockResize is called.
Imports System.ComponentModel


<Serializable(), _
DefaultEvent("ItemClick"), _
DefaultProperty("Items"), _
ToolboxBitmap(GetType(XPGroup), "XPGroup.XPGroup.bmp") _
 > _
Public Class ToolBar
    Inherits System.Windows.Forms.ContainerControl
    Implements ICloneable

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The timer is added to components alongside the designer-created ones.
        Me.components.Add(oTimer)
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.DoubleBuffer, True)
        ' In small-toolbar mode the item width drops to 16 and the margin to 0, so the designer
        ' defaults of 32 and 4 no longer hold.
        If SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolBarPetit Then
            mlargeurItem = 16
            mMargeItem = 0

        End If
        ' The collection must exist before Font or ImageList is set, because both setters walk it.
        _oCol = New ToolBarButtonCollection(Me)
        ' Once started, the timer repaints about ten times a second for the life of the control.
        ' That repaint is what clears hover highlights which OnMouseMove leaves set.
        oTimer.Interval = 100
        oTimer.Enabled = True
        oTimer.Start()
    End Sub

    Public Sub New(ByVal sText As String)
        Me.New()
        Me.Text = sText
    End Sub
    Public Sub New(TBarItems As ToolBarButton())
        Me.New()

        ' A null array leaves an empty toolbar instead of throwing.
        If TBarItems Is Nothing Then Return

        For Each tBar As ToolBarButton In TBarItems
            Me.components.Add(tBar)
            Me.Items.Add(tBar)
        Next
    End Sub

    ''' <summary>
    ''' Each existing button object is passed to the new toolbar's Items; no new buttons are created
    ''' here. Text, Font, ImageList and the item sizes are not carried over.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim oToolBar As New ToolBar
        For Each TBar As ToolBarButton In _oCol
            oToolBar.Items.Add(TBar)
        Next
        Return oToolBar
    End Function

    Private WithEvents oTimer As New Timer
    <CategoryAttribute("ItemApparence"), _
     DescriptionAttribute("Police des Items")> _
    Public Overrides Property Font() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            MyBase.Font = Value
            ' The font is pushed into the collection so that buttons measure and draw with it.
            _oCol.Font = Value
        End Set
    End Property

    <DescriptionAttribute("La hauteur des Items"), _
    CategoryAttribute("ItemApparence"), _
    DefaultValue(GetType(Integer), "32")> _
    Public Property LargeurItem() As Integer
        Get
            Return mLargeurItem
        End Get
        Set(ByVal Value As Integer)
            ' While resize is locked the repaint is skipped, and OnPaint returns early as well.
            ' The new value therefore appears on the first paint after UnLockResize, which the
            ' timer triggers within about 100 ms.
            mLargeurItem = Value
            If Not mLockResize Then
                Me.Invalidate()
            End If
        End Set
    End Property

    Dim _oImageList As ImageList
    <DescriptionAttribute("L'ImageList pour les Items"), _
    CategoryAttribute("ItemApparence")> _
    Public Property ImageList() As ImageList
        Get
            Return _oImageList
        End Get
        Set(ByVal Value As ImageList)
            ' Every entry is handled as an XPItem here. When the list is cleared, each ImageIndex
            ' is reset to -1 so that no item keeps an index into a list it no longer has.
            _oImageList = Value
            Dim oItem As XPItem
            For Each oItem In _oCol
                oItem.setImageList(Value)
                If Value Is Nothing Then
                    oItem.ImageIndex = -1
                End If
            Next
        End Set
    End Property

    <DescriptionAttribute("La marge verticale entre Items"), _
    CategoryAttribute("ItemApparence"), _
    DefaultValue(GetType(Integer), "4")> _
    Public Property MargeItem() As Integer
        Get
            Return mMargeItem
        End Get
        Set(ByVal Value As Integer)
            mMargeItem = Value
            If Not mLockResize Then
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The path is cloned so that the caller's path is not moved. The clone is shifted by another
    ''' (1,1) on each pass and filled with alpha 190, then 125, then 60, which gives three fading
    ''' copies at offsets of 1, 2 and 3 pixels.
    ''' </summary>
    Private Sub DrawShadow(ByVal g As Graphics, ByVal oGP As System.Drawing.Drawing2D.GraphicsPath, ByVal oColor As Color)
        Dim mGP As System.Drawing.Drawing2D.GraphicsPath
        mGP = oGP.Clone()
        Dim mTranslate As New System.Drawing.Drawing2D.Matrix(1, 0, 0, 1, 1, 1)
        Dim oBrush As System.Drawing.SolidBrush
        Dim Loop1 As Integer
        For Loop1 = 190 To 60 Step -65
            mGP.Transform(mTranslate)
            oBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Loop1, oColor.R, oColor.G, oColor.B))
            g.FillPath(oBrush, mGP)
            oBrush.Dispose()
        Next Loop1
    End Sub

    ''' <summary>
    ''' When this flag is true, OnPaint draws nothing and the two item setters skip Invalidate.
    ''' </summary>
    Dim mLockResize As Boolean = False
    Dim mMargeItem As Integer = 4
    Dim mLargeurItem As Integer = 32

    Public Sub LockResize()
        mLockResize = True
    End Sub
    Public Sub UnLockResize()
        mLockResize = False
    End Sub

    ''' <summary>
    ''' The method measures each button on a temporary Graphics and returns the tallest height plus
    ''' the top and bottom margins. For example, heights of 20 and 24 with a margin of 4 give 32. An
    ''' empty toolbar returns 2 × margin.
    ''' </summary>
    Public Function HauteurBoutons() As Integer
        Dim mGraph As Graphics = Me.CreateGraphics
        Dim LarMax As Integer = 0, HautMax As Integer = 0
        Dim i As Integer
        For i = 0 To Items.Count - 1
            Items(i).MesureBouton(mGraph)
            If HautMax <= Items(i).Size.Height Then HautMax = Items(i).Size.Height
        Next i

        mGraph.Dispose()
        Return HautMax + 2 * mMargeItem
    End Function

    Protected Sub DrawButtons(ByVal g As Graphics)
        If Items.Count = 0 Then Exit Sub

        ' Position du bouton
        Dim pY, pX, i As Integer
        Dim mRect As Rectangle
        Dim Size As Size

        ' On calcule la longueur totale des boutons  
        pX = mMargeItem
        For i = 0 To Items.Count - 1
            Items(i).MesureBouton(g)
            pX = pX + CInt(Items(i).Size.Width)
        Next i

        ' On reduit les boutons au besoin
        If pX > Me.Width And Me.Width > 20 Then
            For i = 0 To Items.Count - 1
                Items(i).Size = New Size(CInt(Items(i).Size.Width * (Me.Width - 20 - mMargeItem * Items.Count) / CInt(pX)), CInt(Items(i).Size.Height))
            Next i
        End If

        ' On les va les Dessiner
        pX = mMargeItem
        For i = 0 To Items.Count - 1
            Size = Items(i).Size

            ' Setting Height from inside a paint fires Resize, which rebuilds the rounded region
            ' to the new size.
            If Size.Height + 2 * mMargeItem > Height Then Height = Size.Height + 2 * MargeItem
            ' Each button is centred vertically. CInt rounds halves to even, so (30 − 21) / 2 =
            ' 4.5 gives 4.
            mRect.X = pX : mRect.Y = CInt((Height - Size.Height) / 2)
            mRect.Width = Size.Width : mRect.Height = Size.Height
            Items(i).Rectangle = mRect
            Items(i).Draw(g)

            ' Hovered or pressed buttons are drawn a second time in their selected look, and their
            ' Text becomes their tooltip.
            If Items(i).mIsOnMe Or Items(i).mIsDown Then
                Items(i).DrawSelected(g)
                mTTip.SetToolTip(Items(i), Items(i).Text)
                mTTip.Active = True
            End If
            pX = pX + mMargeItem + Size.Width

        Next i

    End Sub

    Public Event ItemClick(ByVal sender As Object, ByVal e As ToolBarButtonEventArgs)

    Protected Sub OnItemClick(ByVal e As ToolBarButtonEventArgs)
        RaiseEvent ItemClick(Me, e)
    End Sub

    ''' <summary>
    ''' Content serialization makes the designer write out the buttons inside the collection. The
    ''' collection object itself is created once and never replaced.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
    CategoryAttribute("GroupApparence"), _
    DescriptionAttribute("La collection des Items contenus dans le groupe"), _
    MergableProperty(False)> _
    Public ReadOnly Property Items() As ToolBarButtonCollection
        Get
            Return Me._oCol
        End Get
    End Property
    Dim _oCol As ToolBarButtonCollection

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' While locked, even the background is left unpainted.
        If mLockResize Then Exit Sub

        MyBase.OnPaint(e)

        ' Gradient and outline are sized from the client rectangle, so partial repaints keep them
        ' in place.
        Dim oLinearBrush As New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2, SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1, System.Drawing.Drawing2D.LinearGradientMode.Vertical)
        ' The end colour peaks 70% of the way down the gradient and fades back to the start colour
        ' at the top and bottom edges.
        oLinearBrush.SetSigmaBellShape(0.7)
        e.Graphics.FillRectangle(oLinearBrush, e.ClipRectangle)
        oLinearBrush.Dispose()
        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

        Dim oRect As Rectangle
        Dim oPen As Pen
        Dim oGP As System.Drawing.Drawing2D.GraphicsPath
        ' The width and height are reduced by 1 so that the right and bottom strokes fall inside
        ' the client area. The radius of 6 matches the region set on resize.
        oRect = New Rectangle(0, 0, Me.ClientRectangle.Width - 1, Me.ClientRectangle.Height - 1)
        oPen = New Pen(SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1, 1)
        oGP = GetRoundedRectPath(oRect, 6)
        e.Graphics.DrawPath(oPen, oGP)
        oGP.Dispose() : oPen.Dispose()

        ' The buttons are drawn last so that they sit above the gradient and the outline.
        DrawButtons(e.Graphics)

    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim i As Integer
        Dim boolUpdate As Boolean = False
        For i = 0 To Items.Count - 1
            If Items(i).IsOnObject(CShort(e.X), CShort(e.Y)) Then
                If Not Items(i).mIsOnMe Then
                    boolUpdate = True
                    Items(i).mIsOnMe = True
                End If
            Else
                Items(i).mIsOnMe = False
            End If
        Next i

        ' Only a button that has just become hovered triggers a repaint. Leaving a button clears
        ' its flag without one, and the timer's next tick removes the highlight.
        If boolUpdate Then Me.Invalidate()

        MyBase.OnMouseMove(e)

    End Sub

    ''' <summary>
    ''' Only the left button counts. Every button under the pointer is marked pressed, and all the
    ''' others are released.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim i As Integer
            Dim boolUpdate As Boolean = False
            For i = 0 To Items.Count - 1
                If Items(i).IsOnObject(CShort(e.X), CShort(e.Y)) Then
                    Items(i).mIsDown = True
                    boolUpdate = True
                Else
                    Items(i).mIsDown = False
                End If
            Next i
            If boolUpdate Then Me.Invalidate()
        End If
    End Sub



    Private _bMoving As Boolean = False
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        Try
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                Dim i As Integer
                Dim boolUpdate As Boolean = False
                For i = 0 To Items.Count - 1
                    If Items(i).IsOnObject(CShort(e.X), CShort(e.Y)) Then
                        Items(i).mIsDown = False
                        boolUpdate = True
                        ' ItemClick fires for each button under the pointer at release, whether or
                        ' not the press started on that button.
                        OnItemClick(New ToolBarButtonEventArgs(Items(i)))
                    Else
                        Items(i).mIsDown = False
                    End If
                Next i
                If boolUpdate Then Me.Invalidate()
                Me.Invalidate()
            End If
        Catch ex As Exception
            For Each tBarItem As ToolBarButton In Items
                tBarItem.mIsDown = False
            Next
            Me.Invalidate()
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Both flags are cleared so that nothing stays highlighted or pressed once the pointer is
    ''' outside the control.
    ''' </summary>
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        Dim tBarItem As ToolBarButton
        For Each tBarItem In Items
            tBarItem.mIsDown = False
            tBarItem.mIsOnMe = False
        Next
        Me.Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        Me.Invalidate()
    End Sub

    ' Borders of the button are rounded.
    Private Sub ToolBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        ' The region uses the full size, while the outline uses the size minus one, so the drawn
        ' border lies just inside the clip. The previous region is disposed only after the new one
        ' is in place.
        Dim oGP As System.Drawing.Drawing2D.GraphicsPath = GetRoundedRectPath(New Rectangle(0, 0, Me.Width, Me.Height), 6)
        Dim oOldRegion As Region = Me.Region
        Me.Region = New Region(oGP)
        oGP.Dispose()
        If oOldRegion IsNot Nothing Then oOldRegion.Dispose()
    End Sub

    ''' <summary>
    ''' Four arcs of diameter 2 × radius are joined by the straight lines that AddArc inserts. For a
    ''' 100×30 rectangle with radius 6, the 12×12 arc boxes sit at (0,0), (88,0), (88,18) and
    ''' (0,18).
    ''' </summary>
    Private Function GetRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Dim diameter As Integer = 2 * radius
        Dim arcRect As New Rectangle(rect.Location, New Size(diameter, diameter))
        Dim path As New System.Drawing.Drawing2D.GraphicsPath

        ' Top left corner.
        path.StartFigure()
        path.AddArc(arcRect, 180, 90)

        ' Top right corner.
        arcRect.X = rect.Right - diameter
        path.AddArc(arcRect, 270, 90)

        ' Bottom right corner.
        arcRect.Y = rect.Bottom - diameter
        path.AddArc(arcRect, 0, 90)

        ' Bottom left corner.
        arcRect.X = rect.Left
        path.AddArc(arcRect, 90, 90)

        path.CloseFigure()

        Return path
    End Function
End Class

''' <summary>
''' Carries the button that was under the pointer when ItemClick was raised.
''' </summary>
Public Class ToolBarButtonEventArgs
    Inherits EventArgs

    Private _mTBarItem As ToolBarButton

    Public Sub New(TBarItem As ToolBarButton)
        _mTBarItem = TBarItem
    End Sub

    Public ReadOnly Property ToolButton() As ToolBarButton
        Get
            Return _mTBarItem
        End Get
    End Property
End Class
