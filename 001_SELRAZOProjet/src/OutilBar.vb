' Stacks OutilGroup children down the control with a fixed margin, and draws a preview of a tool
' dragged over it. Adding or removing a child hooks or unhooks that child's Resize event and
' redoes the layout, and a resize of the bar itself redoes it too. During a drag, OnDragOver turns
' the dragged text into a TypeOutil and places the matching tool at the cursor, and OnPaint draws
' it. Leaving or dropping clears that tool.
Imports System.ComponentModel
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Projet.Outils

<ToolboxBitmap(GetType(OutilBar), "OutilBar.bmp")> _
Public Class OutilBar
    Inherits System.Windows.Forms.ScrollableControl

    ''' <summary>
    ''' Tool drawn as the drag preview; Nothing when no drag is over the control.
    ''' </summary>
    Private mSelOutil As IOutil
    Private _bAutoscroll As Boolean = True
    Private _iMarge As Integer = 12

    Public Sub New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.SetStyle(ControlStyles.ResizeRedraw, True)

    End Sub

#Region "Soucis de presentation"

    <DefaultValue(True)> _
    Overrides Property AutoScroll As Boolean
        Get
            Return _bAutoscroll
        End Get
        Set(ByVal Value As Boolean)
            _bAutoscroll = Value
            MyBase.AutoScroll = Value
        End Set
    End Property

    <DefaultValue(12), Description("La distance entre les XPGroup")> _
    Property Marge As Integer
        Get
            Return _iMarge
        End Get
        Set(ByVal Value As Integer)
            _iMarge = Value
        End Set
    End Property

    Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
        MyBase.OnControlAdded(e)

        'On ne peut rajouter que des XPGroup
        ' The scroll bars, and the plain Control of their corner, that Mono adds as child controls
        ' of a scrollable control are not a user's addition.
        If TypeOf e.Control Is ScrollBar OrElse e.Control.GetType Is GetType(Control) Then Exit Sub
        ' The check is on the exact type, so a subclass of OutilGroup also gets the warning and is
        ' neither hooked nor laid out.
        If GetType(OutilGroup) IsNot e.Control.GetType Then
            MessageBox.Show("Ce contrôle est surtout prévu pour contenir des OutilGroup", "Attention !", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim oGroup As OutilGroup = e.Control
        oGroup.BackColor = Me.BackColor
        ' Hooking each group's Resize makes a change of its height push the groups below it up or
        ' down.
        AddHandler oGroup.Resize, AddressOf AfterItemResize
        AfterItemResize(Me, EventArgs.Empty)
    End Sub

    Protected Overrides Sub OnControlRemoved(ByVal e As ControlEventArgs)
        MyBase.OnControlRemoved(e)
        RemoveHandler e.Control.Resize, AddressOf AfterItemResize
        AfterItemResize(Me, EventArgs.Empty)
    End Sub

    Protected Sub AfterItemResize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize

        Dim oCtrl As Control
        ' With Marge 12, DisplayRectangle.Top 0 and groups 100 and 50 high, the tops are 12 and
        ' 124 (12 + 12 + 100). DisplayRectangle.Top goes negative when scrolled, so the groups
        ' move with the scroll.
        Dim iTop As Integer = Marge + DisplayRectangle.Top
        For Each oCtrl In Controls

            If GetType(OutilGroup) IsNot oCtrl.GetType Then Continue For

            oCtrl.Top = iTop
            oCtrl.Left = Marge
            ' Leaves a Marge gap on both the left and the right.
            oCtrl.Width = DisplayRectangle.Width - (Marge * 2)
            oCtrl.BackColor = Me.BackColor
            iTop += (Marge + oCtrl.Height)
        Next
    End Sub

#End Region

#Region "Sauvegarde"

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property XPGroups() As ArrayList
        Get
            Dim ti As New ArrayList
            Dim C As Control
            For Each C In Controls
                If GetType(OutilGroup) Is C.GetType Then ti.Add(C)
            Next
            Return ti
        End Get
    End Property

    Friend Sub setXPGroups(ByVal oA As ArrayList)
        ' Each Add below goes through OnControlAdded, which hooks the new group's Resize and
        ' redoes the layout.
        Controls.Clear()
        For Each O In oA
            Controls.Add(O)
        Next

    End Sub

    Private Class XPGOrdre
        Public XPGroup As OutilGroup
        Public Index As Integer
    End Class

#End Region

#Region "Mise en forme"

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If mSelOutil IsNot Nothing Then mSelOutil.Draw(e.Graphics)
    End Sub

    Protected Overrides Sub OnDragLeave(ByVal e As System.EventArgs)
        MyBase.OnDragLeave(e)
        mSelOutil = Nothing
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnDragOver(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragOver(e)
        Dim oStr As String
        Dim oType As TypeOutil
        If e.Data.GetDataPresent("Text") Then
            ' The text must match a TypeOutil member name exactly, or Enum.Parse throws.
            oStr = e.Data.GetData("System.String", True).ToString

            Try
                ' A failed parse or lookup is swallowed, so mSelOutil keeps whatever it held
                ' before.
                oType = CType([Enum].Parse(GetType(TypeOutil), oStr), Global.Selrazo.Projet.TypeOutil)
                mSelOutil = MyOutils.GetOutil(oType)

                ' Cursor.Position is in screen coordinates, so it is converted to put the preview
                ' under the pointer.
                Dim P As Point = Cursor.Position
                Dim PClient As Point = Me.PointToClient(P)

                mSelOutil.Position = New PointF(PClient.X, PClient.Y)
                mSelOutil.Opacite = 50

            Catch ex As Exception

            End Try
        End If

        ' Invalidating on every drag-over event lets OnPaint redraw the preview at its new
        ' position.
        Me.Invalidate()

    End Sub

    Protected Overrides Sub OnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs)
        MyBase.OnDragDrop(e)

        ' Dropping clears the preview just as leaving does; the dropped data itself is not used
        ' here.
        mSelOutil = Nothing
        Me.Invalidate()

    End Sub


#End Region

End Class
