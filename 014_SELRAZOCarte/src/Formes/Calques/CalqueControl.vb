' Shows the map's bitmap layers (BmpListe) as a stack of MyCalque rows, one row per layer in draw
' order. Rows let the user toggle visibility, activate a layer, delete it, or change its order
' with the up and down buttons or by dragging. SetCarteControl subscribes to the map's
' DessinChanged so the rows are rebuilt, and Paint and resize also rebuild them whenever the row
' count no longer matches the layer count. A drag works in three steps: mouse down adds a hidden
' ghost row (TempCalque), mouse move places it under the cursor, and mouse up reorders BmpListe,
' rebinds the rows and redraws the map. The IsLock flag is shared by all these steps and stops
' rebuilds and redraws from running inside another operation.
Option Strict Off
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches
Imports Selrazo.Config
Imports Selrazo.Utilities.Tableaux

Namespace Formes.Calques
    Public Class CalqueControl
        ''' <summary>
        ''' Host control whose Carte supplies BmpListe and redraws. It is set through
        ''' SetCarteControl or the CC property.
        ''' </summary>
        Dim mGR As ICarteControl
        ''' <summary>
        ''' Ghost row used while dragging. It exists only from a left mouse down until
        ''' ClearTempCalque, and while it exists Controls holds one more item than there are layers.
        ''' </summary>
        Dim TempCalque As MyCalque
        ''' <summary>
        ''' Re-entrancy guard. While it is set, Initialisation, VerifHasChanged and RedrawLocked
        ''' return without doing anything, and a drag keeps it set from mouse down until
        ''' ClearTempCalque.
        ''' </summary>
        Dim IsLock As Boolean

        Dim mPoint As Point

        Public Sub New()
            MyBase.New()

            ' Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent()

            ' Repaints on resize, and uses double buffering with all painting done in WM_PAINT, so
            ' the rows redraw without flicker.
            SetStyle(ControlStyles.ResizeRedraw, True)
            SetStyle(ControlStyles.DoubleBuffer, True)
            SetStyle(ControlStyles.UserPaint, True)

            SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        End Sub

        Private Sub CalqueControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' The background colour comes from the tool-window colour in the global configuration.
            Me.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
        End Sub

        ''' <summary>
        ''' Binds the panel to a map control. The first binding happens only when both GR and its
        ''' Carte exist. Switching to a different control unhooks the old map's DessinChanged first,
        ''' so only one map's changes trigger rebuilds. If the new control has no Carte, the panel
        ''' ends up unbound. Passing the same control again leaves the handlers as they are.
        ''' Initialisation then runs in every case and returns early when the panel is unbound.
        ''' </summary>
        Public Sub SetCarteControl(ByVal GR As ICarteControl)
            If mGR Is Nothing Then
                If Not GR Is Nothing Then
                    If Not (GR.Carte Is Nothing) Then
                        mGR = GR
                        AddHandler mGR.Carte.DessinChanged, AddressOf Me.Initialisation
                    End If
                End If
            Else
                'Pour eviter que Me.initialisation soit appele a reception 
                'du signal retour apres un changement au niveau des addhandler
                'a cause d'un traitement asynchrone
                If Not GR Is mGR Then
                    If mGR.Carte IsNot Nothing Then
                        RemoveHandler mGR.Carte.DessinChanged, AddressOf Me.Initialisation
                    End If

                    mGR = GR

                    'Modification de l'adresse handle pour sourcer les messages 
                    'RedrawBMPFinal de toutes les cartes ouvertes
                    If mGR IsNot Nothing Then
                        If mGR.Carte IsNot Nothing Then
                            AddHandler mGR.Carte.DessinChanged, AddressOf Me.Initialisation
                        Else
                            mGR = Nothing
                        End If
                    End If
                End If

            End If

            Me.Initialisation()
        End Sub

        ''' <summary>
        ''' Marks as active the rows whose layer is IA itself or a label layer whose ParentObjet is
        ''' IA, so a factory and its labels light up together. Every other row is cleared, and
        ''' Nothing clears them all.
        ''' </summary>
        Public Sub ActivateIA(ByVal IA As MyCoucheFactory)

            If IA Is Nothing Then
                For Each C As Control In Me.Controls
                    If TypeOf C Is MyCalque Then
                        Dim CC As MyCalque = C
                        CC.IsActive = False
                    End If
                Next
            Else
                For Each C As Control In Me.Controls
                    If TypeOf C Is MyCalque Then
                        Dim CC As MyCalque = C
                        CC.IsActive = False
                        If TypeOf CC.BMPCalque.oB Is MyCoucheFactory Then
                            If CC.BMPCalque.oB Is IA Then
                                CC.IsActive = True
                            End If
                        Else
                            If TypeOf CC.BMPCalque.oB Is IEtiquettes Then
                                Dim CE As IEtiquettes = CC.BMPCalque.oB
                                If CE.ParentObjet Is IA Then
                                    CC.IsActive = True
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Detaches the row handlers, then disposes the rows from the last index down to the first,
        ''' then empties the collection.
        ''' </summary>
        Public Sub Clear()
            For Each C As Control In Me.Controls
                If TypeOf C Is MyCalque Then
                    Dim CC As MyCalque = C
                    RemoveHandler CC.Click, AddressOf Me.CalqueClick
                    RemoveHandler CC.Activer, AddressOf Me.CalqueActiver
                    RemoveHandler CC.ClickDown, AddressOf Me.C_ClickDown
                    RemoveHandler CC.ClickUp, AddressOf Me.C_ClickUp
                    RemoveHandler CC.MouseDown, AddressOf Me.C_MouseDown
                    RemoveHandler CC.MouseUp, AddressOf Me.C_MouseUp
                    RemoveHandler CC.MouseMove, AddressOf Me.C_MouseMove
                End If
            Next
            For K As Integer = Me.Controls.Count - 1 To 0 Step -1
                Me.Controls(K).Dispose()
            Next
            Me.Controls.Clear()
        End Sub
        ''' <summary>
        ''' Rebuilds every row from scratch. It is skipped while locked, while unbound, or while
        ''' progress is locked, and holding IsLock during the rebuild stops Paint or DessinChanged
        ''' from starting a nested one.
        ''' </summary>
        Public Sub Initialisation()
            If IsLock Then Exit Sub
            If mGR Is Nothing Then Exit Sub
            If mGR.Carte Is Nothing Then Exit Sub
            If mGR.IsLockProgress Then Exit Sub

            IsLock = True

            Me.SuspendLayout()
            Me.Clear()
            For I As Integer = 0 To mGR.Carte.BmpListe.Count - 1
                Dim Obj As IBmpCalque = mGR.Carte.BmpListe(I)
                AddControl(mGR.Carte.BmpListe(mGR.Carte.BmpListe.OrderDraw(I)))
            Next
            Me.ResumeLayout(False)
            IsLock = False

            ' Invalidating the children as well lets Paint refresh every row's thumbnail and
            ' width.
            Me.Invalidate(True)
        End Sub

        ''' <summary>
        ''' Rebinds the existing rows after a reorder instead of recreating them. This keeps the row
        ''' controls and their handlers in place. The ghost row is removed first so that Controls(I)
        ''' are the real rows only.
        ''' </summary>
        Public Sub ReInitialisationPartielle()
            ClearTempCalque()

            ' Every row lets go of its layer first, so a row never takes one that another row still
            ' follows, and each row follows its new layer.
            For I As Integer = 0 To Math.Min(mGR.Carte.BmpListe.Count, Controls.Count) - 1
                CType(Controls(I), MyCalque).BMPCalque = Nothing
            Next
            For I As Integer = 0 To mGR.Carte.BmpListe.Count - 1
                If I < Controls.Count Then
                    Dim C As MyCalque = Controls(I)
                    C.BMPCalque = mGR.Carte.BmpListe(mGR.Carte.BmpListe.OrderDraw(I))
                End If
            Next
            Me.Invalidate(True)
        End Sub

        ''' <summary>
        ''' Creates one 38-pixel row for the layer and copies its visibility and expansion state.
        ''' TabIndex is zero-based, but Numero starts at 1 because both are read before Add. For
        ''' example, the third row gets TabIndex 2 and Numero 3.
        ''' </summary>
        Private Sub AddControl(ByVal BMPCalque As IBmpCalque)
            If BMPCalque Is Nothing Then Exit Sub
            Dim C As New MyCalque
            With C
                .Dock = DockStyle.Top
                .BMPCalque = BMPCalque
                .VisibleCheck2.Checked = BMPCalque.IsVisible
                .IsExpended = BMPCalque.IsExpended
                .Size = New Size(Me.Width, 38)
                .TabIndex = Me.Controls.Count
            End With

            AddHandler C.Click, AddressOf Me.CalqueClick
            AddHandler C.Activer, AddressOf Me.CalqueActiver

            AddHandler C.ClickDown, AddressOf Me.C_ClickDown
            AddHandler C.ClickUp, AddressOf Me.C_ClickUp

            AddHandler C.MouseDown, AddressOf Me.C_MouseDown
            AddHandler C.MouseUp, AddressOf Me.C_MouseUp
            AddHandler C.MouseMove, AddressOf Me.C_MouseMove

            AddHandler C.DeleteCouche, AddressOf Me.CalqueDeleteCouche
            AddHandler C.LoadPoints, AddressOf Me.CalqueLoadPoints

            C.Numero = Me.Controls.Count + 1
            Me.Controls.Add(C)
        End Sub

        ''' <summary>
        ''' Unlike SetCarteControl, this setter stores the control without subscribing to its map's
        ''' DessinChanged.
        ''' </summary>
        Public Property CC() As ICarteControl
            Get
                Return mGR
            End Get
            Set(ByVal Value As ICarteControl)
                mGR = Value
            End Set
        End Property

        ''' <summary>
        ''' Redraws the optional inset and the final map bitmap, then invalidates the map picture.
        ''' Holding IsLock means any rebuild request raised during the redraw returns early. If a
        ''' lock is already held, for example during a drag, nothing is redrawn, which is why
        ''' callers clear the ghost first.
        ''' </summary>
        Private Sub RedrawLocked(ByVal IsEncart As Boolean)
            If IsLock Then Exit Sub

            IsLock = True

            If IsEncart Then mGR.Carte.RedrawEncart()
            mGR.Carte.RedrawBMPFinal()

            mGR.Picture.Invalidate()

            IsLock = False
        End Sub

        ''' <summary>
        ''' Finds the owning factory either directly or through a label layer's ParentObjet. Any
        ''' other kind of layer does nothing. The factory is activated under IsLock, then ActivateIA
        ''' updates the highlight on every row.
        ''' </summary>
        Private Sub CalqueActiver(ByVal Sender As Object)
            Dim C As MyCalque = Sender
            Dim IA As MyCoucheFactory
            If TypeOf C.BMPCalque.oB Is MyCoucheFactory Then
                IA = C.BMPCalque.oB
            Else
                If TypeOf C.BMPCalque.oB Is IEtiquettes Then
                    Dim E As IEtiquettes = C.BMPCalque.oB
                    IA = E.ParentObjet
                End If
            End If

            If IA IsNot Nothing Then
                IsLock = True
                IA.ActiverCouche()
                C.IsActive = True
                ActivateIA(IA)

                Me.Refresh()
                IsLock = False
            End If
        End Sub

        ''' <summary>
        ''' Acts only when the host is a CartesControl. A factory layer is handed to RemoveCouche. A
        ''' label layer is removed from its parent and from ListeBMP by ID, then the map is redrawn.
        ''' The rows catch up through the count check in VerifHasChanged.
        ''' </summary>
        Private Sub CalqueDeleteCouche(ByVal Sender As Object)
            If TypeOf mGR Is CartesControl Then
                Dim C As MyCalque = Sender
                Dim IA As MyCoucheFactory
                If TypeOf C.BMPCalque.oB Is MyCoucheFactory Then
                    IA = C.BMPCalque.oB
                    CType(mGR, CartesControl).RemoveCouche(IA)
                Else
                    If TypeOf C.BMPCalque.oB Is IEtiquettes Then
                        Dim E As IEtiquettes = C.BMPCalque.oB
                        IA = E.ParentObjet
                        Dim P As IEtiquettable = IA
                        P.RemoveEtiquettes(E.ID)
                        CType(mGR, CartesControl).mCarte.ListeBMP.Remove(E.ID)
                        CType(mGR, CartesControl).mCarte.RedrawBMPFinal()
                        CType(mGR, CartesControl).P.Invalidate()
                    End If
                End If

            End If
        End Sub
        ''' <summary>
        ''' Opening points is allowed only from the active row.
        ''' </summary>
        Private Sub CalqueLoadPoints(ByVal Sender As Object)
            If TypeOf mGR Is CartesControl Then
                Dim C As MyCalque = Sender
                If C.IsActive Then
                    CType(mGR, CartesControl).OpenLoadPoints()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Copies the row's checkbox state to the layer. For a factory layer the factory's own
        ''' visibility is set too, and the host is notified, unless another operation holds IsLock;
        ''' in that case the method returns at once, with the cursor restored and no redraw. Other
        ''' layer kinds only change the bitmap flag before the map is redrawn.
        ''' </summary>
        Private Sub CalqueClick(ByVal Sender As Object)

            Me.Cursor = Cursors.WaitCursor
            Dim C As MyCalque = Sender

            C.BMPCalque.IsVisible = C.IsVisible
            If TypeOf C.BMPCalque.oB Is MyCoucheFactory Then
                If IsLock Then Me.Cursor = Cursors.Default : Exit Sub
                IsLock = True
                Dim IA As MyCoucheFactory = C.BMPCalque.oB
                IA.IsCoucheVisible(False) = C.IsVisible
                Me.Refresh()
                IsLock = False
                mGR.onCalqueVisibleChanged()
            End If
            RedrawLocked(False)
            Me.Cursor = Cursors.Default
        End Sub

        ''' <summary>
        ''' Rebuilds first if the row count no longer matches. Then each row takes the layer's
        ''' current thumbnail and the panel width.
        ''' </summary>
        Private Sub Calques_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

            VerifHasChanged()
            For I As Integer = 0 To Me.Controls.Count - 1
                Dim C As MyCalque = Me.Controls(I)
                C.mThumb = C.BMPCalque.Thumb
                C.Width = Me.Width
                C.Invalidate()
            Next

        End Sub

        Private Sub CalqueControl_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
            VerifHasChanged()
        End Sub

        ''' <summary>
        ''' Returns True only when it triggered a rebuild, and callers use that to drop the event
        ''' that caused it. While the ghost exists the counts differ by one, so the TempCalque check
        ''' stops a rebuild in the middle of a drag.
        ''' </summary>
        Private Function VerifHasChanged() As Boolean
            If IsLock Then Exit Function
            If mGR IsNot Nothing Then

                If mGR.Carte IsNot Nothing Then
                    If Not (mGR.Carte.BmpListe.Count = Me.Controls.Count) And TempCalque Is Nothing Then
                        Me.Initialisation()
                        Return True
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Clicks on the row's checkbox arrive with the checkbox as sender, so its parent row is
        ''' used. The layer moves one step earlier in draw order, which is one row lower on screen.
        ''' For example, a layer at position 3 is inserted before position 2, and a layer at
        ''' position 0 stays where it is.
        ''' </summary>
        Private Sub C_ClickDown(ByVal sender As Object)
            Dim C As MyCalque
            If TypeOf sender Is CheckBox Then
                C = CType(sender, CheckBox).Parent
            Else
                C = sender
            End If

            Dim i As Integer = mGR.Carte.BmpListe.GetIndiceOrder(C.BMPCalque.Nom)
            If i > 0 Then
                mGR.Carte.BmpListe.InsertBefore(i - 1, C.BMPCalque.Nom)
                ReInitialisationPartielle()
                RedrawLocked(False)
            End If
        End Sub

        ''' <summary>
        ''' Moves the layer one step later in draw order. The last position, Count - 1, cannot move
        ''' further. For example, with 5 layers, position 4 stays put.
        ''' </summary>
        Private Sub C_ClickUp(ByVal sender As Object)
            Dim C As MyCalque = sender
            Dim i As Integer = mGR.Carte.BmpListe.GetIndiceOrder(C.BMPCalque.Nom)
            If i < mGR.Carte.BmpListe.Count - 1 Then
                mGR.Carte.BmpListe.InsertAfter(i + 1, C.BMPCalque.Nom)
                ReInitialisationPartielle()
                RedrawLocked(False)
            End If
        End Sub

        ''' <summary>
        ''' A left press starts a possible drag. It takes the lock and adds a hidden ghost that
        ''' shares the row's layer and thumbnail, collapsed to the row's bounds. The ghost stays
        ''' hidden until the first move, so a plain click never shows it.
        ''' </summary>
        Private Sub C_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                IsLock = True
                Dim C As MyCalque
                If TypeOf sender Is CheckBox Then
                    C = CType(sender, CheckBox).Parent
                Else
                    C = sender
                End If
                TempCalque = New MyCalque
                TempCalque.IsTemp = True
                TempCalque.Visible = False
                TempCalque.BMPCalque = C.BMPCalque
                TempCalque.mThumb = C.mThumb
                TempCalque.Bounds = C.Bounds
                TempCalque.IsExpended = False
                TempCalque.Invalidate()
                Me.Controls.Add(TempCalque)
            End If
        End Sub

        ''' <summary>
        ''' Removes and disposes the ghost and releases the lock. If no ghost exists, the lock is
        ''' left untouched.
        ''' </summary>
        Private Sub ClearTempCalque()
            If TempCalque IsNot Nothing Then

                If Me.Controls.Contains(TempCalque) Then Me.Controls.Remove(TempCalque)
                TempCalque.Dispose()
                TempCalque = Nothing

                IsLock = False
            End If
        End Sub

        ''' <summary>
        ''' e is relative to the dragged row, so e.Y + C.Top gives the drop point in panel
        ''' coordinates. A drop on another row inserts the dragged layer after that row's layer if
        ''' the dragged row was above it, or before it if it was below. The ghost is always cleared
        ''' before RedrawLocked, because the lock it holds would otherwise stop the redraw.
        ''' </summary>
        Private Sub C_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                Dim C As MyCalque
                If TypeOf sender Is CheckBox Then
                    C = CType(sender, CheckBox).Parent
                Else
                    C = sender
                End If
                C.IsLocked = False

                Dim C2 As MyCalque = GetCalqueFromPosition(e.X, e.Y + C.Top)
                If C2 IsNot Nothing And TempCalque IsNot Nothing Then
                    If C2.BMPCalque.Nom <> TempCalque.BMPCalque.Nom Then
                        Me.Cursor = Cursors.WaitCursor
                        If C.Top < C2.Top Then
                            mGR.Carte.BmpListe.InsertAfter(mGR.Carte.BmpListe.GetIndiceOrder(C2.BMPCalque.Nom), TempCalque.BMPCalque.Nom)

                        ElseIf C.Top >= C2.Top + C2.Height Then
                            mGR.Carte.BmpListe.InsertBefore(mGR.Carte.BmpListe.GetIndiceOrder(C2.BMPCalque.Nom), TempCalque.BMPCalque.Nom)
                        End If
                        ClearTempCalque()
                        ReInitialisationPartielle()

                        RedrawLocked(False)
                        Me.Cursor = Cursors.Default
                    Else
                        ClearTempCalque()
                    End If

                ElseIf e.Y + C.Top < 0 And TempCalque IsNot Nothing Then
                    Me.Cursor = Cursors.WaitCursor
                    mGR.Carte.BmpListe.InsertAfter(mGR.Carte.BmpListe.Count - 1, TempCalque.BMPCalque.Nom)
                    ClearTempCalque()
                    ReInitialisationPartielle()


                    RedrawLocked(False)
                    Me.Cursor = Cursors.Default

                ElseIf e.Y + C.Top > mGR.Carte.BmpListe.Count * C.Height And TempCalque IsNot Nothing Then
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
                ClearTempCalque()
            End If
        End Sub

        ''' <summary>
        ''' A rebuild triggered here ends the event, because the row that sent it has been disposed.
        ''' While the left button is held, the row is marked as locked and the ghost, 36 pixels
        ''' tall, is centred on the cursor. For example, with the cursor at y 10 in a row whose Top
        ''' is 76, the ghost spans 68 to 104.
        ''' </summary>
        Private Sub C_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
            If VerifHasChanged() Then Exit Sub

            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                Dim C As MyCalque
                If TypeOf sender Is CheckBox Then
                    C = CType(sender, CheckBox).Parent
                Else
                    C = sender
                End If
                C.IsLocked = True
                If TempCalque IsNot Nothing Then
                    TempCalque.Bounds = New Rectangle(0, e.Y + C.Top - 18, C.Width, 36)
                    TempCalque.Visible = True
                    TempCalque.BringToFront()
                End If
            End If

        End Sub

        ''' <summary>
        ''' The ghost is skipped because it sits under the cursor. The first real row whose bounds
        ''' contain the point is returned, or Nothing when the point is outside every row.
        ''' </summary>
        Private Function GetCalqueFromPosition(ByVal x As Integer, ByVal y As Integer) As MyCalque
            For I As Integer = 0 To Me.Controls.Count - 1
                If Me.Controls(I) IsNot TempCalque Then
                    If Me.Controls(I).Bounds.Contains(x, y) Then
                        Return Me.Controls(I)
                    End If
                End If
            Next
            Return Nothing
        End Function

    End Class

End Namespace
