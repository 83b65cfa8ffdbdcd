''' <summary>
''' Double-buffered tree of the explorers. A double click raises MyDoubleClick and, with
''' IsLockDoubleClickExpand, leaves the node as it was instead of expanding or collapsing it. A
''' label edit is offered to ValidateLabelEdit first; a refused one is cancelled before
''' AfterLabelEdit.
''' </summary>
Public Class MyTreeViewDoubleBuffer
    Inherits System.Windows.Forms.TreeView

    Private Const WM_LBUTTONDBLCLK As Integer = &H203
    Private mInDoubleClick As Boolean = False

    Public Property IsLockDoubleClickExpand As Boolean = False

    Public Event MyDoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ValidateLabelEdit(ByVal sender As Object, ByVal e As ValidateLabelEditEventArgs)

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg <> WM_LBUTTONDBLCLK Then
            MyBase.WndProc(m)
            Return
        End If
        mInDoubleClick = True
        MyBase.WndProc(m)
        mInDoubleClick = False
        RaiseEvent MyDoubleClick(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnBeforeExpand(ByVal e As TreeViewCancelEventArgs)
        If mInDoubleClick And IsLockDoubleClickExpand Then e.Cancel = True Else MyBase.OnBeforeExpand(e)
    End Sub
    Protected Overrides Sub OnBeforeCollapse(ByVal e As TreeViewCancelEventArgs)
        If mInDoubleClick And IsLockDoubleClickExpand Then e.Cancel = True Else MyBase.OnBeforeCollapse(e)
    End Sub

    Protected Overrides Sub OnAfterLabelEdit(ByVal e As NodeLabelEditEventArgs)
        If e.Label IsNot Nothing Then
            Dim V As New ValidateLabelEditEventArgs(e.Label)
            RaiseEvent ValidateLabelEdit(Me, V)
            If V.Cancel Then
                e.CancelEdit = True
                Return
            End If
        End If
        MyBase.OnAfterLabelEdit(e)
    End Sub
End Class
