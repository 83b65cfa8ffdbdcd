' Shows the map's bitmap layers as a stack of MyCalque rows, one per entry of BmpListe, placed by
' OrderDraw. SetCarteControl binds the panel to a host and subscribes to its map's DessinChanged
' event, which rebuilds the rows. Rows let the user switch a layer's visibility, step it up or
' down, or drag it. Dragging uses a temporary ghost row and reorders BmpListe on release. Each
' change redraws the final bitmap. The shared IsLock flag stops rebuilds, redraws and nested
' clicks from running while one of them or a drag is in progress.
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Carte.Base.Divers

Namespace Formes.Calques
    Public Class CalqueControl

        ''' <summary>
        ''' Host map control. Every layer operation goes through its Carte, and it stays Nothing
        ''' until a host with a map is given.
        ''' </summary>
        Private mGR As ICarteControl
        ''' <summary>
        ''' Ghost row that follows the cursor during a drag. It is also a child control, so
        ''' Controls.Count is one higher while it exists.
        ''' </summary>
        Private TempCalque As MyCalque
        ''' <summary>
        ''' Reentrancy guard, held during rebuilds and redraws and from mouse press to release while
        ''' dragging.
        ''' </summary>
        Private IsLock As Boolean
        Private mPoint As Point

        Public Sub New()

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
            Me.SetStyle(ControlStyles.ResizeRedraw, True)
            ' Double-buffered user painting keeps the rows from flickering when the whole panel is
            ' repainted after each reorder.
            Me.SetStyle(ControlStyles.DoubleBuffer, True)
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Private Sub CalqueControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Background colour comes from the global tool-window colour setting.
            Me.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
        End Sub


        ''' <summary>
        ''' Changes the host while keeping exactly one DessinChanged subscription. The old map's
        ''' handler is removed before the new one is added, and a host without a map is dropped by
        ''' setting mGR back to Nothing. Every call ends with a rebuild, even when the host is
        ''' unchanged.
        ''' </summary>
        Public Sub SetCarteControl(GR As ICarteControl)
            If mGR Is Nothing Then
                If GR IsNot Nothing AndAlso GR.Carte IsNot Nothing Then
                    mGR = GR
                    AddHandler mGR.Carte.DessinChanged, AddressOf Initialisation

                End If
            ElseIf Not GR Is mGR Then
                If mGR.Carte IsNot Nothing Then
                    RemoveHandler mGR.Carte.DessinChanged, AddressOf Initialisation
                End If
                mGR = GR
                If mGR IsNot Nothing Then
                    If mGR.Carte IsNot Nothing Then
                        AddHandler mGR.Carte.DessinChanged, AddressOf Initialisation
                    Else
                        mGR = Nothing
                    End If
                End If
            End If
            Initialisation()
        End Sub

        ''' <summary>
        ''' Rebuilds all rows from scratch. It does nothing while locked, without a host or map, or
        ''' while the host's progress is locked.
        ''' </summary>
        Public Sub Initialisation()
            If IsLock Then Exit Sub
            If mGR Is Nothing Then Exit Sub
            If mGR.Carte Is Nothing Then Exit Sub
            If mGR.IsLockProgress Then Exit Sub
            IsLock = True

            Me.SuspendLayout()

            ' Disposing a child removes it from Controls, so counting down keeps the remaining
            ' indices valid.
            For i As Integer = Me.Controls.Count - 1 To 0 Step -1
                Me.Controls(i).Dispose()
            Next
            Me.Controls.Clear()
            For i As Integer = 0 To mGR.Carte.BmpListe.Count - 1
                Dim bmp As IBmpCalque = mGR.Carte.BmpListe(i)
                ' Row i gets the layer at draw position OrderDraw(i). ReInitialisationPartielle
                ' relies on this match between row index and draw position.
                AddControl(mGR.Carte.BmpListe(mGR.Carte.BmpListe.OrderDraw(i)))
            Next

            ' Layout is resumed without forcing it, and Invalidate(True) then repaints the panel
            ' and every row.
            Me.ResumeLayout(False)
            IsLock = False
            Invalidate(True)
        End Sub

        ''' <summary>
        ''' Cheaper than a rebuild after a reorder: the existing rows are kept and each row index is
        ''' given the layer now at that draw position. The ghost row is removed first so the row
        ''' indices match the layers again. Layers past the last row are skipped, and the Paint
        ''' check rebuilds when the counts differ.
        ''' </summary>
        Public Sub ReInitialisationPartielle()
            ClearTempCalque()
            For i As Integer = 0 To mGR.Carte.BmpListe.Count - 1
                If i < Controls.Count Then
                    CType(Me.Controls(i), MyCalque).BMPCalque = mGR.Carte.BmpListe(mGR.Carte.BmpListe.OrderDraw(i))
                End If
            Next
            Invalidate(True)
        End Sub


        ''' <summary>
        ''' Null layers get no row. Each row is 38 pixels high, docked to the top, and shows the
        ''' layer's visible and expanded state.
        ''' </summary>
        Private Sub AddControl(BMPCalque As IBmpCalque)
            If BMPCalque Is Nothing Then Exit Sub
            Dim C As New MyCalque With {
                .Dock = DockStyle.Top,
                .BMPCalque = BMPCalque
            }
            C.VisibleCheck2.Checked = BMPCalque.IsVisible
            C.IsExpended = BMPCalque.IsExpended
            C.Size = New Size(Width, 38)
            C.TabIndex = Controls.Count

            AddHandler C.Click, AddressOf CalqueClick
            AddHandler C.ClickDown, AddressOf C_ClickDown
            AddHandler C.ClickUp, AddressOf C_ClickUp
            AddHandler C.MouseDown, AddressOf C_MouseDown
            AddHandler C.MouseUp, AddressOf C_MouseUp
            AddHandler C.MouseMove, AddressOf C_MouseMove
            ' Numero is counted from 1 and computed before Add, so the first row gets 1 while its
            ' TabIndex is 0.
            C.Numero = Controls.Count + 1
            Me.Controls.Add(C)
        End Sub

        Public Property CC As ICarteControl
            Get
                Return mGR
            End Get
            Set(value As ICarteControl)
                mGR = value
            End Set
        End Property

        ''' <summary>
        ''' Recomposes the final bitmap, and the inset first when asked, then invalidates the host
        ''' picture. IsLock makes a redraw requested during another locked step a no-op.
        ''' </summary>
        Private Sub RedrawLocked(IsEncart As Boolean)
            If IsLock Then Exit Sub
            IsLock = True
            If IsEncart Then
                mGR.Carte.RedrawEncart()
            End If
            mGR.Carte.RedrawBMPFinal()
            mGR.Picture.Invalidate()
            IsLock = False
        End Sub

        ''' <summary>
        ''' Copies the row's visibility to its layer. For attributable objects, it also sets the
        ''' object's layer visibility and tells the host, under the lock. If another locked step is
        ''' running, only the cursor is restored.
        ''' </summary>
        Private Sub CalqueClick(Sender As Object)
            Me.Cursor = Cursors.WaitCursor
            Dim c As MyCalque = Sender
            c.BMPCalque.IsVisible = c.IsVisible
            If TypeOf c.BMPCalque.oB Is IAttributable Then
                If IsLock Then Me.Cursor = Cursors.Default : Exit Sub
                IsLock = True
                Dim IA As IAttributable = c.BMPCalque.oB
                IA.IsCoucheVisible(False) = c.IsVisible
                Refresh()
                IsLock = False

                ' Lets the host update its other views after the visibility change.
                mGR.onCalqueVisibleChanged()

            End If
            RedrawLocked(False)
            Me.Cursor = Cursors.Default
        End Sub

        ''' <summary>
        ''' Each paint first checks the row count, then pulls fresh thumbnails and stretches every
        ''' child to the panel width.
        ''' </summary>
        Private Sub Calques_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
            VerifHasChanged()
            For i As Integer = 0 To Controls.Count - 1
                Dim c As MyCalque = CType(Controls(i), MyCalque)
                c.mThumb = c.BMPCalque.Thumb
                c.Width = Me.Width
                c.Invalidate()

            Next
        End Sub

        Private Sub CalqueControl_SizeChanged(sender As Object, e As System.EventArgs) Handles Me.SizeChanged
            VerifHasChanged()
        End Sub
        ''' <summary>
        ''' Rebuilds when the layer count and the row count differ. For example, five layers against
        ''' four rows after a layer is added. It is skipped while locked, so the extra ghost row
        ''' during a drag does not cause a rebuild.
        ''' </summary>
        Private Function VerifHasChanged() As Boolean
            If IsLock Then Exit Function
            If mGR IsNot Nothing AndAlso mGR.Carte IsNot Nothing AndAlso mGR.Carte.BmpListe.Count <> Controls.Count Then
                Initialisation()

            End If
        End Function
        ''' <summary>
        ''' The sender may be a CheckBox inside a row, in which case the row is its parent. The
        ''' layer moves one step toward the start of the draw order. For example, order index 3
        ''' gives InsertBefore(2). Index 0 is already first and is left alone.
        ''' </summary>
        Private Sub C_ClickDown(sender As Object)
            Dim c As MyCalque
            If TypeOf sender Is CheckBox Then
                c = CType(CType(sender, CheckBox).Parent, MyCalque)
            Else
                c = sender
            End If

            Dim Indice As Integer = mGR.Carte.BmpListe.GetIndiceOrder(c.BMPCalque.Nom)
            If Indice > 0 Then

                mGR.Carte.BmpListe.InsertBefore(Indice - 1, c.BMPCalque.Nom)
                ReInitialisationPartielle()
                RedrawLocked(False)
            End If
        End Sub

        ''' <summary>
        ''' Moves the layer one step toward the end of the draw order. With five layers, the layer
        ''' at index 4 is already last and nothing happens.
        ''' </summary>
        Private Sub C_ClickUp(sender As Object)
            Dim c As MyCalque = sender
            Dim Indice As Integer = mGR.Carte.BmpListe.GetIndiceOrder(c.BMPCalque.Nom)
            If Indice < mGR.Carte.BmpListe.Count - 1 Then

                mGR.Carte.BmpListe.InsertAfter(Indice + 1, c.BMPCalque.Nom)
                ReInitialisationPartielle()
                RedrawLocked(False)
            End If
        End Sub

        ''' <summary>
        ''' A left press locks the panel and creates a hidden, collapsed copy of the row at the same
        ''' bounds. The copy becomes visible only once the mouse moves.
        ''' </summary>
        Private Sub C_MouseDown(sender As Object, e As Windows.Forms.MouseEventArgs)
            If e.Button = Windows.Forms.MouseButtons.Left Then
                IsLock = True
                Dim c As MyCalque
                If TypeOf sender Is CheckBox Then
                    c = CType(CType(sender, CheckBox).Parent, MyCalque)
                Else
                    c = sender
                End If
                TempCalque = New MyCalque With {
                    .IsTemp = True,
                    .Visible = False,
                    .BMPCalque = c.BMPCalque,
                    .mThumb = c.mThumb,
                    .Bounds = c.Bounds,
                    .IsExpended = False
                }
                TempCalque.Invalidate()
                Controls.Add(TempCalque)
            End If
        End Sub
        ''' <summary>
        ''' The lock is released only here, when a ghost exists, which ends the drag started in
        ''' C_MouseDown.
        ''' </summary>
        Private Sub ClearTempCalque()
            If TempCalque IsNot Nothing Then
                If Controls.Contains(TempCalque) Then
                    Controls.Remove(TempCalque)
                End If
                TempCalque.Dispose()
                IsLock = False
            End If
        End Sub
        ''' <summary>
        ''' e.Y is relative to the pressed row, so adding c.Top gives panel coordinates for finding
        ''' the drop row. Dropping above the panel top moves the layer to the last draw position.
        ''' Dropping past the last row moves it to position 0. For example, with four 38-pixel rows,
        ''' a drop at y = 160 exceeds 152 and gives InsertBefore(0).
        ''' </summary>
        Private Sub C_MouseUp(sender As Object, e As Windows.Forms.MouseEventArgs)
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim c As MyCalque
                If TypeOf sender Is CheckBox Then
                    c = CType(CType(sender, CheckBox).Parent, MyCalque)
                Else
                    c = sender
                End If

                ' Releases the row's locked state set while it was being dragged.
                c.IsLocked = False
                Dim ci As MyCalque = GetCalqueFromPosition(e.X, e.Y + c.Top)
                If ci IsNot Nothing And TempCalque IsNot Nothing Then
                    If Not ci.BMPCalque.Nom = TempCalque.BMPCalque.Nom Then
                        Me.Cursor = Cursors.WaitCursor
                        ' If the target row lies below the source, the layer goes after the
                        ' target. If the drop point is at or past the target's bottom edge, it
                        ' goes before the target. Otherwise the order is unchanged, but the rows
                        ' are still refreshed.
                        If c.Top < ci.Top Then
                            mGR.Carte.BmpListe.InsertAfter(mGR.Carte.BmpListe.GetIndiceOrder(ci.BMPCalque.Nom), TempCalque.BMPCalque.Nom)
                        ElseIf c.Top >= ci.Top + ci.Height Then
                            mGR.Carte.BmpListe.InsertBefore(mGR.Carte.BmpListe.GetIndiceOrder(ci.BMPCalque.Nom), TempCalque.BMPCalque.Nom)
                        End If
                        ClearTempCalque()

                        ReInitialisationPartielle()
                        RedrawLocked(False)
                        Me.Cursor = Cursors.Default
                    Else
                        ClearTempCalque()
                    End If
                ElseIf e.Y + c.Top < 0 And TempCalque IsNot Nothing Then
                    Me.Cursor = Cursors.WaitCursor
                    mGR.Carte.BmpListe.InsertAfter(mGR.Carte.BmpListe.Count - 1, TempCalque.BMPCalque.Nom)
                    ClearTempCalque()

                    ReInitialisationPartielle()
                    RedrawLocked(False)
                    Me.Cursor = Cursors.Default
                ElseIf e.Y + c.Top > mGR.Carte.BmpListe.Count * c.Height And TempCalque IsNot Nothing Then
                    Me.Cursor = Cursors.WaitCursor
                    mGR.Carte.BmpListe.InsertBefore(0, TempCalque.BMPCalque.Nom)
                    ClearTempCalque()

                    ReInitialisationPartielle()
                    RedrawLocked(False)
                    Me.Cursor = Cursors.Default
                Else
                    ClearTempCalque()
                End If
            Else
                ' Any release other than the left button just discards the ghost.
                ClearTempCalque()
            End If
        End Sub
        ''' <summary>
        ''' While the left button is held, the ghost row is centred vertically on the cursor: 36
        ''' pixels high with its top 18 above the pointer, as wide as the row. It is brought to the
        ''' front so it draws over the real rows.
        ''' </summary>
        Private Sub C_MouseMove(sender As Object, e As Windows.Forms.MouseEventArgs)
            If VerifHasChanged() Then Exit Sub
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim c As MyCalque
                If TypeOf sender Is CheckBox Then
                    c = CType(CType(sender, CheckBox).Parent, MyCalque)
                Else
                    c = sender
                End If

                c.IsLocked = True
                If TempCalque IsNot Nothing Then
                    Dim r As Rectangle = New Rectangle(0, e.Y + c.Top - 18, c.Width, 36)
                    TempCalque.Bounds = r
                    TempCalque.Visible = True

                    TempCalque.BringToFront()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns the first row whose bounds contain the point, or Nothing. The ghost is skipped
        ''' because it sits under the cursor and would always match.
        ''' </summary>
        Private Function GetCalqueFromPosition(x As Integer, y As Integer) As MyCalque
            For i As Integer = 0 To Controls.Count - 1
                If Not Me.Controls(i) Is TempCalque Then
                    If Me.Controls(i).Bounds.Contains(x, y) Then
                        Return Controls(i)
                    End If
                End If
            Next

            Return Nothing
        End Function
    End Class
End Namespace
