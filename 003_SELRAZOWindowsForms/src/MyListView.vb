''' <summary>
''' Re-exposes T's list settings, collections, update calls and events as this control's own
''' members, forwarding each property read and write straight to T. Every event T raises is
''' re-raised at once with T's sender and arguments, so handlers see T, not this control, as the
''' sender. T is kept inset by one pixel inside the control.
''' </summary>
Public Class MyListView

    Public Event ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
    Public Event ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
    Public Event DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
    Public Event KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

    ''' <summary>
    ''' The control paints itself, skips background erasing and redraws on every resize. These
    ''' styles are set before InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)

        InitializeComponent()
    End Sub
    ''' <summary>
    ''' DefaultValue only tells the designer which value to leave out of generated code and restore
    ''' on reset. It does not set T's value, here or on the three similar properties below.
    ''' </summary>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property FullRowSelect() As Boolean
        Get
            Return T.FullRowSelect
        End Get
        Set(ByVal Value As Boolean)
            T.FullRowSelect = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property HideSelection() As Boolean
        Get
            Return T.HideSelection
        End Get
        Set(ByVal Value As Boolean)
            T.HideSelection = Value
        End Set
    End Property


    <System.ComponentModel.DefaultValue(False)> _
    Public Property LabelWrap() As Boolean
        Get
            Return T.LabelWrap
        End Get
        Set(ByVal Value As Boolean)
            T.LabelWrap = Value
        End Set
    End Property

    <System.ComponentModel.DefaultValue(False)> _
    Public Property MultiSelect() As Boolean
        Get
            Return T.MultiSelect
        End Get
        Set(ByVal Value As Boolean)
            T.MultiSelect = Value
        End Set
    End Property

    Public Property SmallImageList() As System.Windows.Forms.ImageList
        Get
            Return T.SmallImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            T.SmallImageList = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns T's own collection, so columns added through it go straight to T.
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
        Set(ByVal Value As System.Windows.Forms.View)
            T.View = Value
        End Set
    End Property
    ''' <summary>
    ''' T's items are returned directly, so edits made through this collection change T.
    ''' </summary>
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
    Public Sub BeginUpdate()
        T.BeginUpdate()
    End Sub
    Public Sub EndUpdate()
        T.EndUpdate()
    End Sub
    ''' <summary>
    ''' Each handler from here re-raises T's event synchronously with the same arguments object, so
    ''' values a subscriber writes into e land on the object T raised.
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
    Private Sub T_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles T.MouseMove
        RaiseEvent MouseMove(sender, e)
    End Sub
    Private Sub T_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles T.MouseLeave
        RaiseEvent MouseLeave(sender, e)
    End Sub
    Private Sub T_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T.Click
        RaiseEvent Click(sender, e)
    End Sub
    Private Sub T_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles T.KeyUp
        RaiseEvent KeyUp(sender, e)
    End Sub
    ''' <summary>
    ''' For example, a subscriber that sets e.Handled sets it on T's own KeyPressEventArgs.
    ''' </summary>
    Private Sub T_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles T.KeyPress
        RaiseEvent KeyPress(sender, e)
    End Sub

    Private Sub UserControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' A 200 by 100 control places T at 1,1 with size 198 by 98, leaving a one-pixel strip on
        ' each side.
        T.SetBounds(1, 1, Width - 2, Height - 2)
    End Sub


    Private Sub TextBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim mRect As New Rectangle(0, 0, Width - 1, Height - 1)
        ' The black background shows only in that uncovered strip, which frames T.
        BackColor = Color.Black
    End Sub

End Class
