' Shows the bitmap layers of a GraphControl's Graph as a stack of MyCalque rows and lets the user
' toggle a layer's visibility or reorder layers with the rows' up/down clicks or by dragging.
' SetGraphControl subscribes Initialisation to the graph's DessinChanged event. Initialisation
' rebuilds one row per layer in ListeBMP.OrderDraw order. Reorders go through
' ListeBMP.InsertBefore/InsertAfter, then ReInitialisationPartielle rebinds the existing rows and
' RedrawLocked repaints the graph. The shared IsLock flag blocks rebuilds and redraws during an
' initialisation, a redraw, a visibility change or a whole drag.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Graph.Dessin
Imports Selrazo.Graph.Formes
Namespace Formes
Partial Public Class GraphCalqueControl

    ''' <summary>
    ''' Graph control whose Graph.ListeBMP supplies the rows; Nothing until SetGraphControl or CC
    ''' assigns it.
    ''' </summary>
    Private mGR As GraphControl

    ''' <summary>
    ''' Hidden ghost row created on left mouse down and moved with the cursor during a drag;
    ''' ClearTempCalque removes and disposes it.
    ''' </summary>
    Private TempCalque As MyCalque

    ''' <summary>
    ''' Set by MouseDown and held until ClearTempCalque, so VerifHasChanged ignores the extra ghost
    ''' child and RedrawLocked does nothing mid-drag.
    ''' </summary>
    Private IsLock As Boolean

    Private mPoint As Point

    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' ResizeRedraw makes every resize raise Paint, where Calques_Paint stretches each row to
        ' the panel width.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

    End Sub

    Private Sub CalqueControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
    End Sub

    Public Sub SetGraphControl(ByVal GR As GraphControl)
        ' Only attaches when the control and its Graph both exist; switching controls moves the
        ' DessinChanged handler, and a new control without a Graph leaves mGR as Nothing.
        If mGR Is Nothing Then
            If GR Is Nothing = False Then
                If GR.Graph Is Nothing = False Then
                    mGR = GR
                    AddHandler mGR.Graph.DessinChanged, AddressOf Initialisation
                End If

            End If
        ElseIf GR Is mGR = False Then
            If mGR.Graph Is Nothing = False Then
                RemoveHandler mGR.Graph.DessinChanged, AddressOf Initialisation
            End If
            mGR = GR
            If mGR Is Nothing = False Then
                If mGR.Graph Is Nothing = False Then
                    AddHandler mGR.Graph.DessinChanged, AddressOf Initialisation

                Else
                    mGR = Nothing
                End If
            End If
        End If
        ' Runs even when the same control is passed again, so calling this also forces a rebuild.
        Initialisation()

    End Sub

    Public Sub Initialisation()
        If IsLock Then Exit Sub
        If mGR Is Nothing Then Exit Sub
        If mGR.Graph Is Nothing Then Exit Sub

        IsLock = True

        Me.SuspendLayout()

        ' Children are disposed from the end, then the collection is cleared, so no row survives
        ' the rebuild.
        For k As Integer = Me.Controls.Count - 1 To 0 Step -1
            Me.Controls(k).Dispose()
        Next
        Me.Controls.Clear()

        For i As Integer = 0 To mGR.Graph.ListeBMP.Count - 1
            Dim bmpC As MyBMPCalque = mGR.Graph.ListeBMP.Item(CInt(i))

            ' Row i shows the layer at OrderDraw(i), not the layer at storage index i.
            Me.AddControl(mGR.Graph.ListeBMP.Item(mGR.Graph.ListeBMP.OrderDraw(i)))

        Next

        Me.ResumeLayout(False)

        IsLock = False
        Me.Invalidate(True)
    End Sub

    ''' <summary>
    ''' Rebinds rows in place to the current draw order; the ghost is removed first so that every
    ''' index below Controls.Count is a real row, and that removal also releases IsLock.
    ''' </summary>
    Public Sub ReInitialisationPartielle()
        ClearTempCalque()
        For i As Integer = 0 To mGR.Graph.ListeBMP.Count - 1
            If i < Me.Controls.Count Then
                DirectCast(Me.Controls(i), MyCalque).BMPCalque = mGR.Graph.ListeBMP(mGR.Graph.ListeBMP.OrderDraw(i))

            End If

        Next

        Me.Invalidate(True)
    End Sub

    Private Sub AddControl(ByVal BMPCalque As MyBMPCalque)
        Dim C As New MyCalque
        C.Dock = DockStyle.Top
        C.BMPCalque = BMPCalque
        C.VisibleCheck2.Checked = BMPCalque.IsVisible
        C.IsExpended = BMPCalque.IsExpended

        ' Rows are 38 pixels high; Numero counts from 1 because it is read before the Add.
        C.Size = New Size(Me.Width, 38)
        C.TabIndex = Me.Controls.Count
        AddHandler C.Click, AddressOf CalqueClick
        AddHandler C.ClickDown, AddressOf C_ClickDown
        AddHandler C.ClickUp, AddressOf C_ClickUp
        AddHandler C.MouseDown, AddressOf C_MouseDown
        AddHandler C.MouseUp, AddressOf C_MouseUp
        AddHandler C.MouseMove, AddressOf C_MouseMove
        C.Numero = Me.Controls.Count + 1
        Me.Controls.Add(C)
    End Sub

    ''' <summary>
    ''' Unlike SetGraphControl, setting this neither moves the DessinChanged handler nor rebuilds
    ''' the rows.
    ''' </summary>
    Public Property CC() As GraphControl
        Get
            Return mGR
        End Get
        Set(ByVal value As GraphControl)
            mGR = value
        End Set
    End Property

    Private Sub RedrawLocked()
        ' Does nothing while locked, which is why the drag code clears the ghost, releasing the
        ' lock, before calling it.
        If IsLock Then Exit Sub

        IsLock = True

        mGR.Graph.ReDraw()
        mGR.P.Invalidate()

        IsLock = False

    End Sub

    Private Sub CalqueClick(ByVal Sender As Object)
        Me.Cursor = Cursors.WaitCursor
        Dim c As MyCalque = Sender
        c.BMPCalque.IsVisible = c.IsVisible
        ' When the layer's object is an IGraphItem, the item's own visibility follows the row too;
        ' if a lock is active the method returns early, before the graph redraw.
        If TypeOf (c.BMPCalque.oB) Is IGraphItem Then

            If IsLock Then Me.Cursor = Cursors.Default : Exit Sub

            IsLock = True

            Dim i As IGraphItem = c.BMPCalque.oB
            i.IsVisible = c.IsVisible
            Me.Refresh()
            IsLock = False

        End If
        RedrawLocked()


        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Calques_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Rebuilds first if the layer count drifted, then refreshes each row's thumbnail and
        ' width.
        VerifHasChanged()
        For i As Integer = 0 To Me.Controls.Count - 1
            Dim c As MyCalque = Me.Controls(i)
            c.mThumb = c.BMPCalque.Thumb
            c.Width = Me.Width
            c.Invalidate()

        Next
    End Sub

    Private Sub CalqueControl_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        VerifHasChanged()


    End Sub

    ''' <summary>
    ''' Returns True only when it rebuilt the rows, and otherwise the Boolean default False; it
    ''' never checks while locked.
    ''' </summary>
    Private Function VerifHasChanged() As Boolean
        If IsLock = True Then

        ElseIf Not (mGR Is Nothing) Then
            If Not (mGR.Graph Is Nothing) Then
                If mGR.Graph.ListeBMP.Count <> Me.Controls.Count Then
                    Initialisation()
                    Return True

                End If
            End If
        End If

    End Function

    Private Sub C_ClickDown(ByVal sender As Object)

        Dim c As MyCalque

        ' Clicks can come from a CheckBox inside a row, so the row is its parent.
        If TypeOf (sender) Is CheckBox Then
            c = DirectCast(DirectCast(sender, CheckBox).Parent, MyCalque)
        Else
            c = sender
        End If

        Dim i As Integer = mGR.Graph.ListeBMP.GetIndiceOrder(c.BMPCalque.Nom)
        ' Order index 0 cannot move further toward the start.
        If i > 0 Then
            mGR.Graph.ListeBMP.InsertBefore(i - 1, c.BMPCalque.Nom)
            ReInitialisationPartielle()
            RedrawLocked()
        End If

    End Sub

    Private Sub C_ClickUp(ByVal sender As Object)
        ' Unlike the other handlers, a CheckBox sender is not resolved to its row here.
        Dim c As MyCalque = sender
        Dim i As Integer = mGR.Graph.ListeBMP.GetIndiceOrder(c.BMPCalque.Nom)
        ' The last order index cannot move further toward the end.
        If i < mGR.Graph.ListeBMP.Count - 1 Then
            mGR.Graph.ListeBMP.InsertAfter(i + 1, c.BMPCalque.Nom)
            ReInitialisationPartielle()
            RedrawLocked()
        End If

    End Sub


    Private Sub C_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        IsLock = True
        Dim c As MyCalque

        If TypeOf (sender) Is CheckBox Then
            c = DirectCast(DirectCast(sender, CheckBox).Parent, MyCalque)
        Else
            c = sender
        End If

        ' The ghost copies the row's layer, thumbnail and bounds and stays invisible until the
        ' first MouseMove.
        TempCalque = New MyCalque
        TempCalque.IsTemp = True
        TempCalque.Visible = False
        TempCalque.BMPCalque = c.BMPCalque
        TempCalque.mThumb = c.mThumb
        TempCalque.Bounds = c.Bounds
        TempCalque.IsExpended = False

        TempCalque.Invalidate()

        Me.Controls.Add(TempCalque)

    End Sub

    ''' <summary>
    ''' Safe to call with no drag in progress; the lock is released only when a ghost exists.
    ''' </summary>
    Private Sub ClearTempCalque()
        If TempCalque Is Nothing = False Then
            If Me.Controls.Contains(TempCalque) Then Me.Controls.Remove(TempCalque)
            TempCalque.Dispose()
            IsLock = False
        End If

    End Sub

    Private Sub C_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Any button other than the left cancels the drag.
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then
            ClearTempCalque()
            Exit Sub
        End If

        Dim c As MyCalque
        If TypeOf (sender) Is CheckBox Then
            c = DirectCast(DirectCast(sender, CheckBox).Parent, MyCalque)
        Else
            c = sender
        End If

        c.IsLocked = False



        ' Mouse coordinates are relative to the dragged row, so adding c.Top gives the panel y.
        Dim i As MyCalque = GetCalqueFromPosition(e.X, e.Y + c.Top)


        If (i Is Nothing = False And TempCalque Is Nothing = False) Then
            If i.BMPCalque.Nom <> TempCalque.BMPCalque.Nom Then
                Me.Cursor = Cursors.WaitCursor

                ' Dragging from above the target row places the layer after it; dragging from
                ' below places it before.
                If c.Top < i.Top Then

                    mGR.Graph.ListeBMP.InsertAfter(mGR.Graph.ListeBMP.GetIndiceOrder(i.BMPCalque.Nom), TempCalque.BMPCalque.Nom)
                ElseIf c.Top >= i.Top + i.Height Then
                    mGR.Graph.ListeBMP.InsertBefore(mGR.Graph.ListeBMP.GetIndiceOrder(i.BMPCalque.Nom), TempCalque.BMPCalque.Nom)
                End If
                ClearTempCalque()
                ReInitialisationPartielle()
                RedrawLocked()
                Me.Cursor = Cursors.Default
            Else
                ClearTempCalque()
            End If
        ElseIf (e.Y + c.Top) < 0 And TempCalque Is Nothing = False Then
            Me.Cursor = Cursors.WaitCursor
            mGR.Graph.ListeBMP.InsertAfter(mGR.Graph.ListeBMP.Count - 1, TempCalque.BMPCalque.Nom)
            ClearTempCalque()
            ReInitialisationPartielle()
            RedrawLocked()
            Me.Cursor = Cursors.Default
        ElseIf e.Y + c.Top > mGR.Graph.ListeBMP.Count * c.Height And TempCalque Is Nothing = False Then
            Me.Cursor = Cursors.WaitCursor
            mGR.Graph.ListeBMP.InsertBefore(0, TempCalque.BMPCalque.Nom)
            ClearTempCalque()
            ReInitialisationPartielle()
            RedrawLocked()
            Me.Cursor = Cursors.Default

        Else
            ClearTempCalque()


        End If

    End Sub


    Private Sub C_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' If the layer count changed, the rows were just rebuilt and this event's row may be gone.
        If VerifHasChanged() Then
            Exit Sub
        End If
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim c As MyCalque
        If TypeOf (sender) Is CheckBox Then
            c = DirectCast(DirectCast(sender, CheckBox).Parent, MyCalque)
        Else
            c = sender
        End If


        c.IsLocked = True

        If TempCalque Is Nothing = False Then
            ' Centres a 36-pixel ghost on the cursor, e.g. c.Top 76 and e.Y 10 put its top at 68.
            TempCalque.Bounds = New Rectangle(0, e.Y + c.Top - 18, c.Width, 36)
            TempCalque.Visible = True
            TempCalque.BringToFront()
        End If

    End Sub

    ''' <summary>
    ''' Returns the first row containing the point, skipping the ghost, or Nothing if no row does,
    ''' which sends MouseUp to its edge cases.
    ''' </summary>
    Private Function GetCalqueFromPosition(ByVal x As Integer, ByVal y As Integer) As MyCalque
        For i As Integer = 0 To Me.Controls.Count - 1
            If Me.Controls(i) Is TempCalque = False Then

                If Me.Controls(i).Bounds.Contains(x, y) Then
                    Return Me.Controls(i)
                End If
            End If
        Next

        Return Nothing


    End Function
End Class
End Namespace
