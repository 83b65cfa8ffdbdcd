' Tree view of the map's layers, one MyCalqueNode per layer, where a child node can be dragged to
' a new place among its siblings. Init takes the layer list from a CartesControl, and
' ReInitCalques rebuilds the nodes in draw order. A drag starts in MouseMove only on the node
' pressed in MouseDown, and only if that node has a parent. BeforeNodeMove can cancel the drag.
' DragOver marks the target with a reversible line, and DragDrop reinserts the dragged node at the
' target's index and raises AfterNodeMove. m_nodOrigineDrag is set only while DoDragDrop runs.
Namespace Formes.Calques
Partial Public Class MyCalqueTreeView
    Inherits TreeView
    Private mCC As CartesControl
    Private mBmpCalques As Carte.Base.Divers.MyBMPCalques
    Private components As System.ComponentModel.Container
    Private Sub InitializeComponent()
        Me.AllowDrop = True
        '
        'MyCalqueTreeView
        '
        AddHandler Me.MouseDown, AddressOf Me.CtlTreeViewWithMove_MouseDown
        AddHandler Me.DragOver, AddressOf Me.CtlTreeViewWithMove_DragOver
        AddHandler Me.MouseMove, AddressOf Me.CtlTreeViewWithMove_MouseMove
        AddHandler Me.DragDrop, AddressOf Me.CtlTreeViewWithMove_DragDrop
    End Sub


    Public Sub New()
        MyBase.New()
        InitializeComponent()
        AllowNodeMove = True
    End Sub
    ''' <summary>
    ''' Init must run before ReInitCalques can be used, because it sets mBmpCalques, which
    ''' ReInitCalques reads.
    ''' </summary>
    Public Shadows Sub Init(ByVal CC As CartesControl)
        mCC = CC
        mBmpCalques = CC.mCarte.ListeBMP
        ReInitCalques()
    End Sub


    ''' <summary>
    ''' All existing nodes are discarded, including any order set by dragging, and rebuilt from the
    ''' layer list. Layout is suspended while the nodes are added.
    ''' </summary>
    Public Sub ReInitCalques()
        Me.SuspendLayout()
        Me.Nodes.Clear()
        Dim c As MyCalqueNode
        Dim i As Integer
        Dim x As Carte.Base.Divers.MyBMPCalque
        For i = 0 To Me.mBmpCalques.Count - 1
            ' OrderDraw(i) is used as the index into the list, so the nodes follow that draw order
            ' rather than the list's own order.
            x = Me.mBmpCalques(Me.mBmpCalques.OrderDraw(i))
            c = New MyCalqueNode(x)
            Me.AddNode(c)

        Next i
        Me.ResumeLayout()
        Me.Invalidate()
    End Sub

#Region " Définitions "

#Region " Drag'n'drop "

    Public Class AfterNodeMoveEventArgs : Inherits EventArgs
        Private m_movedNode As TreeNode
        Private m_newIndex As Integer
        Public Sub New(ByVal movedNode As TreeNode, ByVal newIndex As Integer)
            Me.m_movedNode = movedNode
            Me.m_newIndex = newIndex
        End Sub

        Public ReadOnly Property MovedNode() As TreeNode
            Get
                Return m_movedNode
            End Get
        End Property

        Public ReadOnly Property NewIndex() As Integer
            Get
                Return m_newIndex
            End Get
        End Property
    End Class

    Public Class BeforeNodeMoveEventArgs : Inherits EventArgs
        Private m_movedNode As TreeNode
        Private m_cancel As Boolean
        Public Sub New(ByVal movedNode As TreeNode)
            Me.m_movedNode = movedNode
            Me.m_cancel = False
        End Sub

        Public ReadOnly Property MovedNode() As TreeNode
            Get
                Return m_movedNode
            End Get
        End Property

        Public Property Cancel() As Boolean
            Get
                Return m_cancel
            End Get
            Set(ByVal value As Boolean)
                m_cancel = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The field starts False, but the constructor sets AllowNodeMove to True.
    ''' </summary>
    Private m_allowNodeMove As Boolean

    ''' <summary>
    ''' The node being dragged. It is non-Nothing only while DoDragDrop is running, and
    ''' DessineTraitInterne reads its Index.
    ''' </summary>
    Private m_nodOrigineDrag As TreeNode
    ''' <summary>
    ''' The node under the pointer at the last left-button press. MouseMove starts a drag only from
    ''' this same node.
    ''' </summary>
    Private m_nodMouseDown As TreeNode
    ''' <summary>
    ''' The node whose marker line is currently drawn on screen, or Nothing if no line is drawn.
    ''' </summary>
    Private m_nodTrait As TreeNode

    Public Event AfterNodeMove(ByVal sender As Object, ByVal e As AfterNodeMoveEventArgs)
    Public Event BeforeNodeMove(ByVal sender As Object, ByVal e As BeforeNodeMoveEventArgs)

    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Description("Autoriser ou pas le déplacement des nodes dans le treeview")> _
       Public Property AllowNodeMove() As Boolean
        Get
            Return m_allowNodeMove
        End Get
        Set(ByVal value As Boolean)
            m_allowNodeMove = value
        End Set
    End Property

    Protected Sub OnAfterNodeMove(ByVal e As AfterNodeMoveEventArgs)
        RaiseEvent AfterNodeMove(Me, e)
    End Sub

    Protected Sub OnBeforeNodeMove(ByVal e As BeforeNodeMoveEventArgs)
        RaiseEvent BeforeNodeMove(Me, e)
    End Sub

    Private Sub CtlTreeViewWithMove_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Me.AllowNodeMove And e.Button = MouseButtons.Left Then
            m_nodMouseDown = Me.GetNodeAt(e.X, e.Y)
        End If
    End Sub

    Private Sub CtlTreeViewWithMove_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The Nothing test on m_nodOrigineDrag keeps a second drag from starting while one is
        ' running.
        If Me.AllowNodeMove And m_nodOrigineDrag Is Nothing And e.Button = MouseButtons.Left Then
            Dim nodNew As TreeNode = Me.GetNodeAt(e.X, e.Y)
            ' A press on blank space or on another node never starts a drag. Top-level nodes have
            ' no Parent, so they cannot be moved.
            If nodNew IsNot Nothing AndAlso (m_nodMouseDown Is nodNew And Not nodNew.Parent Is Nothing) Then
                Dim args As New BeforeNodeMoveEventArgs(nodNew)
                Me.OnBeforeNodeMove(args)
                If Not args.Cancel Then
                    m_nodOrigineDrag = nodNew
                    SelectedNode = nodNew
                    ' DoDragDrop blocks until the drop or cancel. The empty string is only a
                    ' placeholder, because DragDrop takes the node from m_nodOrigineDrag.
                    ' Afterwards the marker is erased and the state is cleared.
                    Me.DoDragDrop("", DragDropEffects.Move)
                    Me.EffaceTrait()
                    m_nodOrigineDrag = Nothing
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The line is drawn reversibly, so drawing it twice erases it. m_nodTrait ensures the line is
    ''' drawn once per target and erased from the old target before a new one is marked.
    ''' </summary>
    Private Sub DessineTrait(ByVal nod As TreeNode)
        If Not m_nodTrait Is Nothing And Not m_nodTrait Is nod Then
            Me.EffaceTrait()
        End If
        If m_nodTrait Is Nothing Then
            Me.DessineTraitInterne(nod)
            m_nodTrait = nod
        End If
    End Sub

    Private Sub EffaceTrait()
        If Not m_nodTrait Is Nothing Then
            Me.DessineTraitInterne(m_nodTrait)
            m_nodTrait = Nothing
        End If
    End Sub

    ''' <summary>
    ''' If the target's index is above the dragged node's index, the line goes under the target;
    ''' otherwise it goes over it. This matches where DragDrop puts the node. Coordinates are in
    ''' screen space because reversible lines are drawn on the screen.
    ''' </summary>
    Private Sub DessineTraitInterne(ByVal nod As TreeNode)
        Dim r As Rectangle = Me.RectangleToScreen(nod.Bounds)
        Dim ptGauche As Point
        Dim ptDroit As Point
        If nod.Index > m_nodOrigineDrag.Index Then
            ptGauche = New Point(r.X, r.Y + r.Height)
            ptDroit = New Point(r.X + r.Width, r.Y + r.Height)
        Else
            ptGauche = New Point(r.X, r.Y)
            ptDroit = New Point(r.X + r.Width, r.Y)
        End If
        ' Zone invisible avec une ligne d'épaisseur 3
        ControlPaint.DrawReversibleLine(ptGauche, ptDroit, Color.Black)
        ptGauche.Offset(0, -1)
        ptDroit.Offset(0, -1)
        ControlPaint.DrawReversibleLine(ptGauche, ptDroit, Color.Black)
        ptGauche.Offset(0, 2)
        ptDroit.Offset(0, 2)
        ControlPaint.DrawReversibleLine(ptGauche, ptDroit, Color.Black)
    End Sub

    Private Sub CtlTreeViewWithMove_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim nodNew As TreeNode
        Dim pt As Point = Me.PointToClient(New Point(e.X, e.Y))
        nodNew = Me.GetNodeAt(pt)
        ' A move is allowed only onto a different node with the same parent. Anything else shows
        ' no effect and erases the marker.
        If m_nodOrigineDrag IsNot Nothing AndAlso Not nodNew Is Nothing AndAlso (nodNew.Parent Is m_nodOrigineDrag.Parent And Not (nodNew Is m_nodOrigineDrag)) Then
            e.Effect = DragDropEffects.Move
            DessineTrait(nodNew)
        Else
            e.Effect = DragDropEffects.None
            EffaceTrait()
        End If
    End Sub

    Private Sub CtlTreeViewWithMove_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Effect = DragDropEffects.Move Then
            EffaceTrait()
            Dim pt As Point = Me.PointToClient(New Point(e.X, e.Y))
            Dim c As TreeNode = Me.GetNodeAt(pt)
            Dim p As TreeNode = c.Parent
            ' i is taken before the removal. Example with the dragged node at 1 and the target at
            ' 3: i is 3, the removal shifts the target to 2, and the insert puts the node at 3,
            ' just below the target. Dragging from 3 onto 1 inserts at 1, just above the target.
            Dim i As Integer = p.Nodes.IndexOf(c)
            p.Nodes.Remove(m_nodOrigineDrag)
            p.Nodes.Insert(i, m_nodOrigineDrag)
            SelectedNode = m_nodOrigineDrag
            ' NewIndex is the moved node's final index among its siblings.
            OnAfterNodeMove(New AfterNodeMoveEventArgs(m_nodOrigineDrag, i))
        End If
    End Sub

    Public Sub AddNode(ByVal N As MyCalqueNode)
        Me.Nodes.Add(N)
    End Sub
#End Region

#End Region
End Class
End Namespace
