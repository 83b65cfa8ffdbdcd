' Wraps the inner member T behind a control of its own: the properties and GetNodeAt read and
' write straight through to T and keep no state here, and each handled T event is re-raised under
' the same name. AfterSelect, AfterExpand, MouseUp and Click pass on the sender T's event
' supplied, while MouseEnter and the three label-edit events pass Me instead, so their handlers
' see this wrapper as sender. Subscribers must therefore not assume one sender type across these
' events.
Imports System
Partial Public Class TreeView

    Public Event AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    Public Event AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event Click(sender As Object, ByVal e As System.EventArgs)
    Public Event MouseEnter(ByVal Sender As Object, ByVal e As System.EventArgs)
    Public Event BeforeLabelEdit(ByVal Sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
    Public Event AfterLabelEdit(ByVal Sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
    ''' <summary>
    ''' Handlers get the very ValidateLabelEditEventArgs object T's event supplied, so a Cancel or
    ''' Label they set stays on that object after RaiseEvent returns.
    ''' </summary>
    Public Event ValidateLabelEdit(ByVal sender As Object, ByVal e As ValidateLabelEditEventArgs)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Hands out T's own collection, so nodes added or removed through it change T directly.
    ''' </summary>
    Public ReadOnly Property Nodes() As System.Windows.Forms.TreeNodeCollection
        Get
            Return T.Nodes
        End Get
    End Property
    ''' <summary>
    ''' Selecting a node here goes through T, so T's AfterSelect handling below is what re-raises
    ''' the selection event.
    ''' </summary>
    Public Property SelectedNode() As System.Windows.Forms.TreeNode
        Get
            Return T.SelectedNode
        End Get
        Set(ByVal Value As System.Windows.Forms.TreeNode)
            T.SelectedNode = Value
        End Set
    End Property
    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return T.ImageList
        End Get
        Set(ByVal Value As System.Windows.Forms.ImageList)
            T.ImageList = Value
        End Set
    End Property
    Public Property HideSelection() As Boolean
        Get
            Return T.HideSelection
        End Get
        Set(ByVal Value As Boolean)
            T.HideSelection = Value
        End Set
    End Property
    Public Property SelectedImageIndex() As Int32
        Get
            Return T.SelectedImageIndex
        End Get
        Set(ByVal Value As Int32)
            T.SelectedImageIndex = Value
        End Set
    End Property
    Public Function GetNodeAt(ByVal x As Int32, ByVal y As Int32) As System.Windows.Forms.TreeNode
        Return T.GetNodeAt(x, y)
    End Function 'GetNodeAt

    ''' <summary>
    ''' Passes on the sender received from T's event unchanged, as do the next three handlers.
    ''' </summary>
    Private Sub T_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles T.AfterSelect
        RaiseEvent AfterSelect(sender, e)
    End Sub
    Private Sub T_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles T.AfterExpand
        RaiseEvent AfterExpand(sender, e)
    End Sub
    Private Sub T_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles T.MouseUp
        RaiseEvent MouseUp(sender, e)
    End Sub
    Private Sub T_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles T.Click
        RaiseEvent Click(sender, e)
    End Sub
    ''' <summary>
    ''' From here on the sender is replaced by Me, so handlers never see the inner member.
    ''' </summary>
    Private Sub T_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles T.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub
    Private Sub T_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles T.AfterLabelEdit
        RaiseEvent AfterLabelEdit(Me, e)
    End Sub
    Private Sub T_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles T.BeforeLabelEdit
        RaiseEvent BeforeLabelEdit(Me, e)
    End Sub
    Private Sub T_ValidateLabelEdit(ByVal sender As Object, ByVal e As ValidateLabelEditEventArgs) Handles T.ValidateLabelEdit
        RaiseEvent ValidateLabelEdit(Me, e)
    End Sub
End Class
