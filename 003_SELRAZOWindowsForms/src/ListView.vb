' Wraps the inner control T in a user control and exposes a chosen set of its properties, methods
' and events. Each property get/set and each method call is passed straight through to T. The
' resize handler keeps T inset inside this control, and the paint handler copies this control's
' BackColor onto T. Events that T raises are raised again from this control. Only MouseEnter
' replaces the sender with this control; the other events keep T as the sender.
Imports System.ComponentModel

Partial Public Class ListView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region " Properties "
    ''' <summary>
    ''' DefaultValue only tells the designer when to skip serializing the property. The getter still
    ''' returns whatever T currently holds, and nothing in this class sets T to False.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property FullRowSelect() As Boolean
        Get
            Return T.FullRowSelect
        End Get
        Set(ByVal value As Boolean)
            T.FullRowSelect = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property HideSelection() As Boolean
        Get
            Return T.HideSelection
        End Get
        Set(ByVal value As Boolean)
            T.HideSelection = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property LabelWrap() As Boolean
        Get
            Return T.LabelWrap
        End Get
        Set(ByVal value As Boolean)
            T.LabelWrap = value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property MultiSelect() As Boolean
        Get
            Return T.MultiSelect
        End Get
        Set(ByVal value As Boolean)
            T.MultiSelect = value
        End Set
    End Property

    Public Property SmallImageList() As System.Windows.Forms.ImageList
        Get
            Return T.SmallImageList
        End Get
        Set(ByVal value As System.Windows.Forms.ImageList)
            T.SmallImageList = value
        End Set
    End Property

    ''' <summary>
    ''' Hands back T's own collection rather than a copy, so columns added through it appear on T at
    ''' once. Items below works the same way.
    ''' </summary>
    Public ReadOnly Property Columns() As System.Windows.Forms.ListView.ColumnHeaderCollection
        Get
            Return T.Columns
        End Get
    End Property

    Public Property View() As System.Windows.Forms.View
        Get
            Return T.View
        End Get
        Set(ByVal value As System.Windows.Forms.View)
            T.View = value
        End Set
    End Property

    Public ReadOnly Property Items() As System.Windows.Forms.ListView.ListViewItemCollection
        Get
            Return T.Items
        End Get
    End Property

    Public ReadOnly Property FocusedItem() As System.Windows.Forms.ListViewItem
        Get
            Return T.FocusedItem
        End Get
    End Property

    ''' <summary>
    ''' Nothing is counted here; each call goes straight to T, so pairing with EndUpdate is left to
    ''' the caller and to T.
    ''' </summary>
    Public Sub BeginUpdate()
        T.BeginUpdate()
    End Sub

    Public Sub EndUpdate()
        T.EndUpdate()
    End Sub
#End Region

#Region " GDI+ Routines "

    ''' <summary>
    ''' Builds a closed figure from four 90-degree arcs, one per corner, that GraphicsPath joins
    ''' with straight edges. For example, rect (0,0,100,40) with radius 8 gives diameter 16, so the
    ''' arcs sit in 16x16 boxes at (0,0), (84,0), (84,24) and (0,24). The arcs overlap when the
    ''' diameter exceeds the width or height.
    ''' </summary>
    Private Function GetRoundedRectPath_(ByVal rect As System.Drawing.Rectangle, ByVal radius As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Dim diameter As Integer = 2 * radius

        ' in the case radius * 2 is smaller than rect.Width 
        ' nor rect.Height 
        ' draws a corner with diameter
        Dim arcRectangle As New System.Drawing.Rectangle(rect.Location, New System.Drawing.Size(diameter, diameter))

        ' Define the path
        Dim path As New System.Drawing.Drawing2D.GraphicsPath

        ' Useful for setting up multiple shapes in the graphic path
        path.StartFigure()

        ' Upper left corner
        path.AddArc(arcRectangle, 180, 90)

        ' Upper right corner
        arcRectangle.X = rect.Right - diameter
        ' arcRectangle is moved in place, so each corner keeps the X or Y set by the step before
        ' it. Reordering these steps would put arcs in the wrong corners.
        path.AddArc(arcRectangle, 270, 90)

        ' Bottom right corner
        arcRectangle.Y = rect.Bottom - diameter
        path.AddArc(arcRectangle, 0, 90)

        ' Bottom left corner
        arcRectangle.X = rect.Left
        path.AddArc(arcRectangle, 90, 90)

        ' Close the path
        path.CloseFigure()
        Return path

    End Function 'GetRoundedRectPath

#End Region

#Region " Custom UserControl Specific Routines "

    ' Resize the list
    Private Sub UserControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' For a 200x100 control, T is placed at (5,2) with size 190x96. This leaves a 5-pixel
        ' strip on the left and right and a 2-pixel strip on the top and bottom. The Region is
        ' then reset to the whole client rectangle, so none of the control is clipped.
        T.SetBounds(5, 2, Me.Width - 10, Me.Height - 4)
        ' Update the Region of the Control
        Me.Region = New System.Drawing.Region(New System.Drawing.Rectangle(0, 0, Me.Width, Me.Height))
    End Sub

    ''' <summary>
    ''' Runs on every repaint. A change to this control's BackColor therefore reaches T on the next
    ''' paint, not when the property is set.
    ''' </summary>
    Private Sub TextBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Update Rectangle
        Dim R As New System.Drawing.Rectangle(0, 0, Me.Width, Me.Height)

        ' Don't forget the Background Color for the list
        ' otherwise smoothing will not happen properly due
        ' to background color mismatch
        T.BackColor = Me.BackColor

        ' Use AntiAlias smoothing
        e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias


    End Sub
#End Region
#Region " Passing Events to Methods"

    ''' <summary>
    ''' Each event mirrors one of T's events, and a handler below re-raises it with the same
    ''' arguments. Consumers should subscribe here, not to T.
    ''' </summary>
    Public Event ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
    Public Event ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
    Public Event DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Event KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    Public Event MouseEnter(ByVal Sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' The sender passed on is T, not this control, so handlers that compare sender with this
    ''' control will not match.
    ''' </summary>
    Private Sub T_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles T.ItemDrag
        RaiseEvent ItemDrag(sender, e)
    End Sub

    Private Sub T_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles T.ColumnClick
        RaiseEvent ColumnClick(sender, e)
    End Sub

    Private Sub T_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles T.DoubleClick
        RaiseEvent DoubleClick(sender, e)
    End Sub

    Private Sub T_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles T.MouseUp
        RaiseEvent MouseUp(sender, e)
    End Sub

    Private Sub T_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T.Click
        RaiseEvent Click(sender, e)
    End Sub

    Private Sub T_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T.KeyUp
        RaiseEvent KeyUp(sender, e)
    End Sub

    Private Sub T_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles T.KeyPress
        RaiseEvent KeyPress(sender, e)
    End Sub

    Private Sub T_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles T.MouseEnter
        ' Unlike the other relays, this one passes Me as the sender, so subscribers see this
        ' control instead of T.
        RaiseEvent MouseEnter(Me, e)
    End Sub
#End Region

End Class
