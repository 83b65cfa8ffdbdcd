' Paints its own row of ToolBarButton items inside a rounded, gradient-filled container, rather
' than hosting child controls. The constructor builds the item collection and starts a 100 ms
' timer whose every tick invalidates the bar, so painting runs continuously. OnPaint fills the
' background and draws the border. DrawButtons then measures each item, shrinks the row if it
' overflows, gives each item a position and draws it. The mouse handlers hit-test items through
' IsOnObject, keep each item's hover and pressed flags, and on a left-button release over an item
' raise ItemClick. LockResize suspends painting until UnLockResize.
Option Strict On
Imports System.Drawing.Drawing2D
Imports Selrazo.Config

<Serializable(), _
System.ComponentModel.DefaultProperty("Items"), _
System.ComponentModel.DefaultEvent("ItemClick"), _
ToolboxBitmap(GetType(XPGroup), "XPGroup.XPGroup.bmp")> _
Public Class ToolBar
    Inherits System.Windows.Forms.ContainerControl
    Implements System.ICloneable

    ''' <summary>
    ''' One shared tooltip: during paint, DrawButtons points it at each hovered or pressed item and
    ''' shows that item's own text.
    ''' </summary>
    Friend WithEvents mTTip As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Owns the tooltip and, through the array constructor, the buttons given there; it is disposed
    ''' in Dispose.
    ''' </summary>
    Friend components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        mTTip = New System.Windows.Forms.ToolTip(components)
    End Sub
#Region "Fields"
    ' Propriétés Privées
    Dim _bMoving As Boolean = False
    ''' <summary>
    ''' While True, OnPaint draws nothing and the LargeurItem and MargeItem setters skip their
    ''' Invalidate.
    ''' </summary>
    Dim mLockResize As Boolean = False
    ''' <summary>
    ''' The gap before the first item and after each item, also added above and below the tallest
    ''' item; it is 0 in small-toolbar mode.
    ''' </summary>
    Dim mMargeItem As Integer = 4
    Dim mLargeurItem As Integer = 32
    Private _oImageList As System.Windows.Forms.ImageList
    Public Sub New()
        ' Evite le clignement quand le mouse est dessus
        MyBase.New()
        ' Requis par la conception Windows Form
        InitializeComponent()
        ' Pour eviter le clignotement lors du mouseover
        Me.SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or System.Windows.Forms.ControlStyles.DoubleBuffer Or System.Windows.Forms.ControlStyles.UserPaint Or System.Windows.Forms.ControlStyles.ResizeRedraw, True)

        ' The small-toolbar setting is read only here, so changing it later leaves bars that
        ' already exist unchanged.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolBarPetit Then
            mLargeurItem = 16
            mMargeItem = 0
        End If
        ' Création de la collection
        _oCol = New ToolBarButtonCollection(Me)
        ' Timer pour rafraichir les choses
        oTimer.Interval = 100
        oTimer.Enabled = True
        oTimer.Start()
    End Sub

    Public Sub New(ByVal sText As String)
        Me.New()
        Text = sText
    End Sub

    Public Sub New(ByVal TBarItems() As ToolBarButton)
        Me.New()

        ' A Nothing array gives an empty toolbar instead of an exception.
        If TBarItems Is Nothing Then Return

        For Each oItm As ToolBarButton In TBarItems
            ' Adding each button to components as well means disposing components also disposes
            ' it.
            components.Add(oItm)
            Me.Items.Add(oItm)
        Next
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Only the buttons are carried over: Text, Font, ImageList, margins and event handlers
        ' start at their defaults on the clone.
        Dim TBar As New ToolBar()
        For Each oButt As ToolBarButton In Me._oCol
            TBar.Items.Add(oButt)
        Next
        Return TBar
    End Function

#End Region

#Region "Event Timer"

    Private WithEvents oTimer As New Timer
    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        Me.Invalidate()
    End Sub
#End Region

#Region "Font Generale"
    ''' <summary>
    ''' The Region clips the control to a rounded rectangle of radius 6, so the corners outside the
    ''' arcs are neither drawn nor clickable. It is rebuilt on every resize, including when
    ''' DrawButtons makes the bar taller.
    ''' </summary>
    Private Sub ToolBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim oPath = Me.GetRoundedRectPath(New Rectangle(0, 0, Me.Width, Me.Height), 6)
        Me.Region = New Region(oPath)
        oPath.Dispose()
    End Sub
    Private Function GetRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim diameter As Integer
        Dim arcRectangle As Rectangle
        ' Each corner arc is a quarter circle inside a diameter-sized square moved to that corner.
        ' For a 100 x 30 rectangle and radius 6 the squares start at (0,0), (88,0), (88,18) and
        ' (0,18); CloseFigure then joins the last arc back to the first.
        diameter = 2 * radius
        arcRectangle = New Rectangle(rect.Location, New Size(diameter, diameter))

        Dim path As GraphicsPath = New GraphicsPath()
        path.StartFigure()
        ' Top Left
        path.AddArc(arcRectangle, 180, 90)

        ' Top Right
        arcRectangle.X = rect.Right - diameter
        path.AddArc(arcRectangle, 270, 90)

        ' Bottom Right
        arcRectangle.Y = rect.Bottom - diameter
        path.AddArc(arcRectangle, 0, 90)

        ' Bottom Left
        arcRectangle.X = rect.Left
        path.AddArc(arcRectangle, 90, 90)

        path.CloseFigure()
        Return path


    End Function

    ''' <summary>
    ''' Gestion de la police
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Category("ItemApparence"), _
     System.ComponentModel.Description("Police des Items")> _
    Overrides Property Font() As System.Drawing.Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            MyBase.Font = Value
            ' The collection gets the font too, so items measure with the same font the bar
            ' reports.
            Me._oCol.Font = Value
        End Set
    End Property

    ''' <summary>
    ''' Hauteur des items
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.DefaultValue(GetType(Int32), "32"), _
     System.ComponentModel.Description("La hauteur des Items"), _
     System.ComponentModel.Category("ItemApparence")> _
     Public Property LargeurItem() As Integer
        Get
            Return mLargeurItem
        End Get
        Set(ByVal Value As Integer)
            mLargeurItem = Value
            If Not mLockResize Then
                Me.Invalidate()
            End If
        End Set
    End Property


    ''' <summary>
    ''' ImageList
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.Category("ItemApparence"), _
     System.ComponentModel.Description("L'ImageList pour les Items")> _
    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return _oImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            _oImageList = Value

            Dim oItm As XPItem
            For Each oItm In Me._oCol
                ' Each item gets the new list. Clearing the list also sets ImageIndex to -1 on
                ' every item.
                oItm.setImageList(Value)
                If Value Is Nothing Then
                    oItm.ImageIndex = -1
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' Marge entre items
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    <System.ComponentModel.DefaultValue(GetType(Int32), "4"), _
     System.ComponentModel.Category("ItemApparence"), _
     System.ComponentModel.Description("La marge verticale entre Items")> _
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
    ''' Dessine l'ombre sous le boutton en battance
    ''' </summary>
    Private Sub DrawShadow(ByVal g As Graphics, ByVal oGP As GraphicsPath, ByVal oColor As Color)
        ' Works on a clone so the caller's path is left where it was. Each pass moves the clone 1
        ' pixel further right and down, giving fills with alpha 190, 125 and 60 at offsets 1, 2
        ' and 3; the next value, -5, ends the loop.
        Dim aGP = CType(oGP.Clone(), GraphicsPath)
        Dim mx = New Matrix(1, 0, 0, 1, 1, 1)
        Dim A As Integer = 190
        While A >= 60
            aGP.Transform(mx)
            Dim clr As Color = Drawing.Color.FromArgb(A, CInt(oColor.R), CInt(oColor.G), CInt(oColor.B))
            Dim br = New SolidBrush(clr)
            g.FillPath(br, aGP)
            br.Dispose()
            A -= 65
        End While
        aGP.Dispose()
        mx.Dispose()
    End Sub

    ''' <summary>
    ''' Painting and the setters' repaint stop until UnLockResize. UnLockResize does not invalidate,
    ''' so the next repaint comes from the timer.
    ''' </summary>
    Public Sub LockResize()
        mLockResize = True
    End Sub
    Public Sub UnLockResize()
        mLockResize = False
    End Sub

    Public Function HauteurBoutons() As Integer
        ' The height that fits the tallest item with MargeItem above and below: item heights 20
        ' and 24 with a margin of 4 give 24 + 8 = 32. With no items the result is 2 * MargeItem.
        Dim G = CreateGraphics()
        Dim Haut As Integer = 0
        For I = 0 To Items.Count - 1
            Items(I).MesureBouton(G)
            If Haut <= Items(I).Size.Height Then
                Haut = Items(I).Size.Height
            End If
        Next
        G.Dispose()
        Return CInt(Haut + 2 * mMargeItem)
    End Function

    ''' <summary>
    ''' Dessine les items
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Protected Sub DrawButtons(ByVal g As Graphics)
        If Items.Count = 0 Then Return
        Dim rMe As Rectangle
        ' First pass: X becomes the leading margin plus the sum of all measured widths.
        Dim X As Integer = mMargeItem

        For I As Integer = 0 To Items.Count - 1
            Items(I).MesureBouton(g)
            X += CInt(Items(I).Size.Width)
        Next
        ' The row is shrunk only when it overflows and the bar is wider than 20 px. The target
        ' width leaves 20 px plus one margin per item, because the layout pass adds a margin after
        ' each item. For Width 100, margin 4 and three 40 px items, X is 124 and each width
        ' becomes 40 * 68 / 124, rounded to 22.
        If X > Me.Width And Me.Width > 20 Then
            For I As Integer = 0 To Items.Count - 1
                Dim I1 = Items(I)
                Dim ow = CInt(Items(I).Size.Width * (Me.Width - 20 - mMargeItem * Items.Count) / X)
                I1.Size = New Size(ow, Items(I).Size.Height)
            Next
        End If

        X = mMargeItem
        For I As Integer = 0 To Items.Count - 1
            ' The layout pass places each item at the size MesureBouton returns now.
            Dim Sz As System.Drawing.Size = Items(I).MesureBouton(g)

            ' The bar grows to fit the item plus its margins. Setting Height raises Resize, which
            ' rebuilds the rounded Region.
            If Sz.Height + 2 * mMargeItem > Me.Height Then
                Me.Height = Sz.Height + 2 * MargeItem
            End If
            rMe.X = X
            ' Centres the item vertically: a bar height of 32 and an item height of 24 give Y = 4.
            rMe.Y = CInt((Me.Height - Items(I).MesureBouton(g).Height) / 2)
            rMe.Width = Sz.Width
            rMe.Height = Sz.Height

            ' Each item keeps its bounds from the most recent paint.
            Items(I).Rectangle = rMe
            Items(I).Draw(g)
            ' Hovered or pressed items are drawn with the selection overlay and become the
            ' tooltip's target.
            If Items(I).mIsOnMe Or Items(I).mIsDown Then
                Items(I).DrawSelected(g)
                mTTip.SetToolTip(Items(I), Items(I).Text)
                mTTip.Active = True
            End If

            ' Moves right by the item's width plus one margin, which matches the per-item margins
            ' reserved by the shrink formula.
            X += mMargeItem + Sz.Width
        Next
    End Sub
#End Region

#Region "Event ItemClick"

    Public Event ItemClick(ByVal sender As Object, ByVal e As ToolBarButtonEventArgs)
    ''' <summary>
    ''' Raised from OnMouseUp once for each item under the pointer when the left button is released.
    ''' </summary>
    Protected Sub OnItemClick(ByVal e As ToolBarButtonEventArgs)
        RaiseEvent ItemClick(Me, e)
    End Sub

#End Region

#Region "Collection des items"
    ''' <summary>
    ''' Collection des items
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private _oCol As ToolBarButtonCollection
    ''' <summary>Retourne la collection d'objets Item</summary>
    ''' <value>ItemCollection</value>
    ''' -----------------------------------------------------------------------------

    <System.ComponentModel.Category("GroupApparence"), _
     System.ComponentModel.Description("La collection des Items contenus dans le groupe"), _
     System.ComponentModel.MergableProperty(False), _
     System.ComponentModel.DesignerSerializationVisibilityAttribute(ComponentModel.DesignerSerializationVisibility.Content)> _
     Public ReadOnly Property Items() As ToolBarButtonCollection
        Get
            Return _oCol
        End Get
    End Property
#End Region

#Region "Events"
    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' While locked, not even the base painting runs.
        If mLockResize Then Return
        MyBase.OnPaint(e)

        ' The gradient is vertical and built from the clip rectangle, so on a partial repaint it
        ' stretches over only the invalidated area. SetSigmaBellShape(0.7, 1) makes ToolWindowsC1
        ' strongest 70% of the way down, fading back toward ToolWindowsC2 at both edges.
        Dim GradientBr As New Drawing2D.LinearGradientBrush(e.ClipRectangle, Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2, Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1, Drawing2D.LinearGradientMode.Vertical)
        GradientBr.SetSigmaBellShape(0.7F, 1.0F)

        e.Graphics.FillRectangle(GradientBr, e.ClipRectangle)
        GradientBr.Dispose()

        e.Graphics.SmoothingMode = SmoothingMode.HighQuality


        ' Width - 1 and Height - 1 keep the right and bottom edges of the 1 px border inside the
        ' client area.
        Dim rrr = New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Dim Pen1 As Drawing.Pen = New Pen(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1, 1)
        Dim GP = GetRoundedRectPath(rrr, 6)
        e.Graphics.DrawPath(Pen1, GP)

        GP.Dispose()


        Pen1.Dispose()
        ' Items are drawn last so they sit above the background and the border.
        DrawButtons(e.Graphics)

    End Sub

    Protected Overloads Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim bDraw As Boolean = False

        ' Only an item that has just become hovered forces a repaint. An item losing hover only
        ' clears its flag and is redrawn on the next timer tick.
        For I = 0 To Items.Count - 1
            If Items(I).IsOnObject(CShort(e.X), CShort(e.Y)) Then
                If Items(I).mIsOnMe = False Then
                    bDraw = True
                    Items(I).mIsOnMe = True
                End If
            Else
                Items(I).mIsOnMe = False
            End If
        Next

        If bDraw = True Then
            Me.Invalidate()
        End If

        MyBase.OnMouseMove(e)
    End Sub

    Protected Overloads Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)

        MyBase.OnMouseDown(e)

        ' Only the left button counts: every item under the point is marked pressed and every
        ' other item is released.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim bDraw As Boolean = False
            '----------------------
            For I = 0 To Items.Count - 1
                If Items(I).IsOnObject(CShort(e.X), CShort(e.Y)) Then
                    Items(I).mIsDown = True
                    bDraw = True
                Else
                    Items(I).mIsDown = False
                End If
            Next
            '----------------------
            If bDraw = True Then
                Me.Invalidate()
            End If
        End If
    End Sub

    Protected Overloads Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Any exception in this block is swallowed, including one thrown by an ItemClick handler.
        Try
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                ' Déclenche une erreur pas chercher a comprendre
                Dim bDraw As Boolean = False

                '----------------------
                For I = 0 To Items.Count - 1
                    ' Each item under the pointer at release raises ItemClick, whether or not it
                    ' was the item that was pressed.
                    If Items(I).IsOnObject(CShort(e.X), CShort(e.Y)) Then
                        Items(I).mIsDown = False
                        bDraw = True
                        OnItemClick(New ToolBarButtonEventArgs(Items(I)))
                    Else
                        Items(I).mIsDown = False
                    End If
                Next
                '----------------------
                If bDraw = True Then
                    Me.Invalidate()
                End If

                ' Repaints after every left-button release, so the pressed look is cleared even
                ' when the release is over no item.
                Me.Invalidate()
            End If

        Catch ex As Exception

        End Try

    End Sub

    Protected Overloads Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        Dim oBloc As ToolBarButton
        ' Leaving the control clears hover and pressed on every item, so a button released outside
        ' the bar is not left drawn as pressed.
        For Each oBloc In Items
            oBloc.mIsDown = False
            oBloc.mIsOnMe = False
        Next
        Me.Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub
#End Region

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Dim oBloc As ToolBarButton
        If disposing Then
            ' Items are disposed only when disposing is True.
            For Each oBloc In Items
                oBloc.Dispose()
            Next
            ' The timer is stopped before it is disposed, so no further tick invalidates the
            ' control.
            oTimer.Stop()
            oTimer.Dispose()

            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)

    End Sub

End Class

''' <summary>
''' Carries the button that was clicked to ItemClick handlers.
''' </summary>
Public Class ToolBarButtonEventArgs
    Inherits EventArgs

    Private _mTBarItem As ToolBarButton
    Sub New(ByVal TBarItem As ToolBarButton)
        Me._mTBarItem = TBarItem
    End Sub

    Public ReadOnly Property ToolButton() As ToolBarButton
        Get
            Return _mTBarItem
        End Get
    End Property

End Class

Namespace TypeConverters
    ''' <summary>
    ''' The error flag makes any reference to this converter fail to compile.
    ''' </summary>
    <Obsolete("Plus bon", True)>
    Public Class ToolBarConverter
        Inherits System.ComponentModel.ExpandableObjectConverter

        Public Overloads Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
            Try
                If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                    Return True
                Else
                    Return MyBase.CanConvertTo(context, destinationType)
                End If
            Catch ex As Exception
                ' On an exception the message is shown and the function ends without a Return, so
                ' it returns False.
                MessageBox.Show("CanConvertTo : " + ex.Message)
            End Try
        End Function

        Public Overloads Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            Try
                If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then

                    'Definition du constructeur
                    Dim oConst As System.Reflection.ConstructorInfo
                    ' The descriptor names a constructor taking a String and an XPItem array, with
                    ' the bar's Text and its items as arguments.
                    oConst = GetType(ToolBar).GetConstructor(New Type() {GetType(System.String), GetType(XPItem())})

                    'Arguments du constructeur
                    Dim oArg(1) As Object

                    Dim tbar As ToolBar = CType(value, ToolBar)
                    oArg(0) = tbar.Text
                    ' The items are copied into a new ToolBarButton array of the same size. An
                    ' empty bar gets a zero-length array, not Nothing.
                    If tbar.Items.Count <> 0 Then
                        oArg(1) = Array.CreateInstance(GetType(ToolBarButton), tbar.Items.Count)
                        CType(tbar.Items, System.Collections.ICollection).CopyTo(CType(oArg(1), ToolBarButton()), 0)
                    Else
                        oArg(1) = Array.CreateInstance(GetType(ToolBarButton), 0)
                    End If

                    Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(CType(oConst, System.Reflection.MemberInfo), CType(oArg, System.Collections.ICollection))
                Else
                    Return MyBase.ConvertTo(context, culture, value, destinationType)
                End If
            Catch ex As Exception
                ' Any failure is shown in a message box, and Nothing is returned.
                MessageBox.Show("aaConvertTo : " + ex.Message)

                Return Nothing
            End Try

        End Function
    End Class
End Namespace
