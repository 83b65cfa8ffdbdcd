
' Lists the map's bitmap layers as stacked MyCalque rows in a window created hidden and topmost,
' with rows following the layers' draw order. Row clicks switch a layer's visibility, while the
' ClickDown and ClickUp events and left-button drags change the draw order through InsertBefore
' and InsertAfter. After each change the rows are pointed at their layers again, the composite
' bitmap is redrawn and the map panel P is repainted.
Namespace Formes.Calques

Public Class Calques
    Private mGR As CartesControl
    ''' <summary>
    ''' Floating copy of the dragged row, created on a left mouse down and removed on the following
    ''' mouse up.
    ''' </summary>
    Dim TempCalque As MyCalque

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Visible = False
        Me.TopMost = True
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub ListeObj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    Public Sub SetOwner(ByVal Appliform As System.Windows.Forms.Form)
        Me.Owner = Appliform
    End Sub
    Public Sub SetCarteControl(ByVal Appliform As System.Windows.Forms.Form, ByVal GR As CartesControl)
        mGR = GR
        Initialisation()
    End Sub

    Public Sub Initialisation()
        If mGR Is Nothing Then Exit Sub

        If mGR.mCarte Is Nothing Then Exit Sub
        ' Disposing a child also takes it out of Controls, so the loop runs back to front to keep
        ' the indices it has not yet visited valid.
        For I As Integer = Me.Controls.Count - 1 To 0 Step -1
            Me.Controls.Item(I).Dispose()
        Next
        Me.Controls.Clear()
        Dim C1 As Selrazo.Carte.Base.Divers.MyBMPCalque
        For I As Integer = 0 To mGR.mCarte.ListeBMP.Count - 1
            C1 = mGR.mCarte.ListeBMP.Item(I)
            AddControl(mGR.mCarte.ListeBMP.Item(mGR.mCarte.ListeBMP.OrderDraw.Item(I)))
        Next
    End Sub
    ''' <summary>
    ''' Reuses the existing rows and expects the first ListeBMP.Count children to be layer rows,
    ''' which is why C_MouseUp removes the drag row before calling this.
    ''' </summary>
    Public Sub ReInitialisationPartielle()
        Dim C1 As Selrazo.Carte.Base.Divers.MyBMPCalque
        ' Every row lets go of its layer first, so each row follows its new layer.
        For I As Integer = 0 To mGR.mCarte.ListeBMP.Count - 1
            CType(Me.Controls.Item(I), MyCalque).BMPCalque = Nothing
        Next
        For I As Integer = 0 To mGR.mCarte.ListeBMP.Count - 1
            C1 = mGR.mCarte.ListeBMP.Item(I)
            CType(Me.Controls.Item(I), MyCalque).BMPCalque = mGR.mCarte.ListeBMP.Item(mGR.mCarte.ListeBMP.OrderDraw.Item(I))
        Next
        ' The repaint runs Calques_Paint, which copies each layer's thumbnail into its row.
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' The third row added gets TabIndex 2 and Numero 3.
    ''' </summary>
    Private Sub AddControl(ByVal BMPCalque As Selrazo.Carte.Base.Divers.MyBMPCalque)
        Dim C1 As New MyCalque
        With C1
            .Dock = DockStyle.Top
            .BMPCalque = BMPCalque
            .Size = New System.Drawing.Size(Me.Width, 38)
            .TabIndex = Me.Controls.Count
            AddHandler C1.Click, AddressOf CalqueClick
            AddHandler C1.ClickDown, AddressOf C_ClickDown
            AddHandler C1.ClickUp, AddressOf C_ClickUp
            AddHandler C1.MouseDown, AddressOf C_MouseDown
            AddHandler C1.MouseUp, AddressOf C_MouseUp
            AddHandler C1.MouseMove, AddressOf C_MouseMove
            .Numero = Me.Controls.Count + 1
            Me.Controls.Add(C1)
        End With
    End Sub

    ''' <summary>
    ''' Copies the row's own IsVisible onto its layer, then rebuilds the composite and repaints the
    ''' map.
    ''' </summary>
    Private Sub CalqueClick(ByVal Sender As Object)
        Me.Cursor = Cursors.WaitCursor
        With CType(Sender, MyCalque)
            .BMPCalque.IsVisible = .IsVisible
            mGR.mCarte.RedrawBMPFinal()
            mGR.P.Invalidate()
        End With
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Each repaint pulls the current thumbnail from every child's layer, so every child, the drag
    ''' row included, must be a MyCalque with a layer.
    ''' </summary>
    Private Sub Calques_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim Y As MyCalque
        For I As Integer = 0 To Me.Controls.Count - 1
            Y = CType(Me.Controls.Item(I), MyCalque)
            Y.mThumb = Y.BMPCalque.Thumb
            Y.Invalidate()
        Next
    End Sub

    ''' <summary>
    ''' Moves the layer one place, using its draw-order index found by name: a layer at index 3 is
    ''' inserted before index 2.
    ''' </summary>
    Private Sub C_ClickDown(ByVal sender As Object)
        Dim C As MyCalque = CType(sender, MyCalque)
        Dim I As Integer = mGR.mCarte.ListeBMP.GetIndiceOrder(C.BMPCalque.Nom)
        mGR.mCarte.ListeBMP.InsertBefore(I - 1, C.BMPCalque.Nom)
        ReInitialisationPartielle()
        mGR.mCarte.RedrawBMPFinal()
        mGR.P.Invalidate()
    End Sub
    ''' <summary>
    ''' A layer at index 3 is inserted after index 4.
    ''' </summary>
    Private Sub C_ClickUp(ByVal sender As Object)
        Dim C As MyCalque = CType(sender, MyCalque)
        Dim I As Integer = mGR.mCarte.ListeBMP.GetIndiceOrder(C.BMPCalque.Nom)
        mGR.mCarte.ListeBMP.InsertAfter(I + 1, C.BMPCalque.Nom)
        ReInitialisationPartielle()
        mGR.mCarte.RedrawBMPFinal()
        mGR.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Prepares a hidden copy of the pressed row that shares its layer, thumbnail and bounds, for
    ''' C_MouseMove to show.
    ''' </summary>
    Private Sub C_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Dim C As MyCalque = CType(sender, MyCalque)
            TempCalque = New MyCalque
            TempCalque.IsTemp = True
            TempCalque.Visible = False
            TempCalque.BMPCalque = C.BMPCalque
            TempCalque.mThumb = C.mThumb
            TempCalque.Bounds = C.Bounds
            TempCalque.Invalidate()
            Me.Controls.Add(TempCalque)
        End If
    End Sub
    ''' <summary>
    ''' Adding the row's Top turns the pointer's Y into window coordinates. A drop on a row below
    ''' the source inserts after that row's order index, and a drop on a row above inserts before
    ''' it. Dropping on the same layer only discards the copy.
    ''' </summary>
    Private Sub C_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Dim C As MyCalque = CType(sender, MyCalque)
            C.IsLocked = False
            Dim C1 As MyCalque = GetCalqueFromPosition(e.X, e.Y + C.Top)
            If C1 IsNot Nothing Then
                If C1.BMPCalque.Nom <> TempCalque.BMPCalque.Nom Then
                    Me.Cursor = Cursors.WaitCursor
                    If C.Top < C1.Top Then
                        mGR.mCarte.ListeBMP.InsertAfter(mGR.mCarte.ListeBMP.GetIndiceOrder(C1.BMPCalque.Nom), TempCalque.BMPCalque.Nom)
                    ElseIf C.Top > C1.Top Then
                        mGR.mCarte.ListeBMP.InsertBefore(mGR.mCarte.ListeBMP.GetIndiceOrder(C1.BMPCalque.Nom), TempCalque.BMPCalque.Nom)
                    End If
                    Me.Controls.Remove(TempCalque)
                    If Not TempCalque Is Nothing Then TempCalque.Dispose()
                    ReInitialisationPartielle()
                    mGR.mCarte.RedrawBMPFinal()
                    mGR.P.Invalidate()
                    Me.Cursor = Cursors.Default
                Else
                    Me.Controls.Remove(TempCalque)
                    If Not TempCalque Is Nothing Then TempCalque.Dispose()
                End If
            Else
                'hors zone
                If e.Y + C.Top < 0 Then
                    Me.Cursor = Cursors.WaitCursor
                    ' Dropped above all rows: the layer goes after the last order index, Count -
                    ' 1.
                    mGR.mCarte.ListeBMP.InsertAfter(mGR.mCarte.ListeBMP.Count - 1, TempCalque.BMPCalque.Nom)
                    Me.Controls.Remove(TempCalque)
                    If Not TempCalque Is Nothing Then TempCalque.Dispose()
                    ReInitialisationPartielle()
                    mGR.mCarte.RedrawBMPFinal()
                    mGR.P.Invalidate()
                    Me.Cursor = Cursors.Default
                ElseIf e.Y + C.Top > mGR.mCarte.ListeBMP.Count * C.Height Then
                    Me.Cursor = Cursors.WaitCursor
                    mGR.mCarte.ListeBMP.InsertBefore(0, TempCalque.BMPCalque.Nom)
                    Me.Controls.Remove(TempCalque)
                    If Not TempCalque Is Nothing Then TempCalque.Dispose()
                    ReInitialisationPartielle()
                    mGR.mCarte.RedrawBMPFinal()
                    mGR.P.Invalidate()
                    Me.Cursor = Cursors.Default
                Else
                    Me.Controls.Remove(TempCalque)
                    If Not TempCalque Is Nothing Then TempCalque.Dispose()
                End If
            End If
        Else
            Me.Controls.Remove(TempCalque)
            If Not TempCalque Is Nothing Then TempCalque.Dispose()

        End If
    End Sub
    ''' <summary>
    ''' Centres the copy on the pointer. With the row's Top at 76, height 38 and e.Y at 10, the
    ''' pointer is at 86 and the copy's top at 67.
    ''' </summary>
    Private Sub C_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Dim C As MyCalque = CType(sender, MyCalque)
            C.IsLocked = True
            If TempCalque IsNot Nothing Then
                Dim R As New Rectangle(0, e.Y + C.Top - C.Height / 2, C.Width, C.Height)
                TempCalque.Bounds = R
                TempCalque.Visible = True
                TempCalque.BringToFront()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Skips the drag row, which lies under the pointer, and returns Nothing when no row contains
    ''' the point.
    ''' </summary>
    Private Function GetCalqueFromPosition(ByVal x As Integer, ByVal y As Integer) As MyCalque
        For i As Integer = 0 To Me.Controls.Count - 1
            If Me.Controls.Item(i) IsNot TempCalque Then
                If Me.Controls.Item(i).Bounds.Contains(x, y) Then
                    Return CType(Me.Controls.Item(i), MyCalque)
                End If
            End If
        Next
        Return Nothing
    End Function
End Class
End Namespace
