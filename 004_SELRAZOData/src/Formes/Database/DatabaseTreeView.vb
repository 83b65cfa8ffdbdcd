' Gives the form a narrow front over the contained control T. Node, selection and image properties
' read and write T directly, and GetNodeAt hands hit-testing to T. Five of T's events are
' re-raised under the same names, so callers subscribe to this control rather than to T.
Namespace Formes.Database
Public Class DatabaseTreeView

    Public Event AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    Public Event AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
    Public Event MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseEnter(ByVal Sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' There is no setter: callers can only work on the node collection that T returns.
    ''' </summary>
    Public ReadOnly Property Nodes() As System.Windows.Forms.TreeNodeCollection
        Get
            Nodes = T.Nodes
        End Get
    End Property
    Public Property SelectedNode() As System.Windows.Forms.TreeNode
        Get
            Return T.SelectedNode
        End Get
        Set(ByVal value As System.Windows.Forms.TreeNode)
            T.SelectedNode = value
        End Set
    End Property
    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            ImageList = T.ImageList
        End Get
        Set(ByVal value As System.Windows.Forms.ImageList)
            T.ImageList = value
        End Set
    End Property
    Public Property HideSelection() As Boolean
        Get
            Return T.HideSelection
        End Get
        Set(ByVal value As Boolean)
            T.HideSelection = value
        End Set
    End Property
    Public Property SelectedImageIndex() As Integer
        Get
            Return T.SelectedImageIndex
        End Get
        Set(ByVal value As Integer)
            T.SelectedImageIndex = value
        End Set
    End Property
    ''' <summary>
    ''' The coordinates are in T's client space, which is what the MouseUp arguments raised by T
    ''' carry. A mouse-up handler can therefore find the node under the pointer.
    ''' </summary>
    Public Function GetNodeAt(ByVal x As Integer, ByVal y As Integer) As System.Windows.Forms.TreeNode
        GetNodeAt = T.GetNodeAt(x, y)
    End Function

    ''' <summary>
    ''' This handler and the three below pass the original sender on, so subscribers to these events
    ''' receive T, not this wrapper, as sender.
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
    Private Sub T_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles T.MouseEnter
        ' Unlike the other forwarded events, MouseEnter reports this wrapper as sender, so a
        ' handler that casts sender gets a DatabaseTreeView here.
        RaiseEvent MouseEnter(Me, e)
    End Sub
End Class
End Namespace
