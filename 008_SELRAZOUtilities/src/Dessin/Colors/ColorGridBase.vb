' Lays out items in rows of Columns cells, draws them through each grid's overrides and frames the
' selected one. Derived grids supply the count, indexed access, drawing, colour accessor and event
' arguments; the base turns mouse input into selection, editing and menu events. Each layout
' property calls Actualiser, which resizes the control under AutoSize and repaints. Editing works
' on a clone, so the stored item is replaced only when the picker is confirmed. Insertion and
' removal are only raised as events for the owner to carry out.
Imports System.ComponentModel

Namespace Dessin.Colors

    ''' <summary>
    ''' Grid of cells, one per item (fill, bullet, arrow or border). A click selects an item; a
    ''' double click edits it: EditingColor first (which may cancel), then the colour picker on its
    ''' first colour, then EndEditingColor with the edited item. With IsContextMenu, a right click
    ''' offers to insert a copy of the cell or to remove it. Each kind of grid says how its items are
    ''' counted, read, drawn and coloured.
    ''' </summary>
    Public MustInherit Class ColorGridBase(Of TItem As MyXMLObjectFactory, TArgs As CancelEventArgs)
        Inherits Control

        Private mSelection As TItem
        Private mColumns As Integer = 16
        Private mCellSize As New Size(12, 12)
        Private mSpacing As New Size(3, 3)
        ''' <summary>
        ''' Index of the right-clicked cell, read by the menu handlers when an entry is chosen; it
        ''' stays -1 until a menu is opened.
        ''' </summary>
        Private mIndexMenu As Integer = -1

        Public Event ColorChanged As EventHandler
        Public Event EditingColor(ByVal sender As Object, ByVal e As TArgs)
        Public Event EndEditingColor(ByVal sender As Object, ByVal e As TArgs)
        Public Event InsertColor(ByVal index As Integer)
        Public Event RemoveColor(ByVal sender As Object, ByVal e As TArgs)

        Public Sub New()
            ' The control paints itself, double-buffered, repaints on resize and can take focus,
            ' which OnMouseDown asks for.
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        End Sub

        Protected MustOverride Function NbItems() As Integer
        Protected MustOverride Property ItemAt(ByVal Index As Integer) As TItem
        ''' <summary>
        ''' The item's first colour, its opacity as alpha.
        ''' </summary>
        Protected MustOverride Property Couleur(ByVal Item As TItem) As System.Drawing.Color
        Protected MustOverride Sub DrawItem(ByVal g As Graphics, ByVal Item As TItem, ByVal r As Rectangle)
        Protected MustOverride Function NewArgs(ByVal Item As TItem, ByVal Index As Integer) As TArgs

        ''' <summary>
        ''' The selected item, framed in black.
        ''' </summary>
        Protected Property Selection As TItem
            Get
                Return mSelection
            End Get
            Set(value As TItem)
                ' Setting always repaints and raises ColorChanged, even when the value is the same
                ' item.
                mSelection = value
                Invalidate()
                RaiseEvent ColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Columns As Integer
            Get
                Return mColumns
            End Get
            Set(value As Integer)
                ' At least one column, since CellBounds and Actualiser divide by it.
                mColumns = Math.Max(1, value)
                Actualiser()
            End Set
        End Property

        Public Property CellSize As Size
            Get
                Return mCellSize
            End Get
            Set(value As Size)
                mCellSize = value
                Actualiser()
            End Set
        End Property

        Public Property Spacing As Size
            Get
                Return mSpacing
            End Get
            Set(value As Size)
                mSpacing = value
                Actualiser()
            End Set
        End Property

        Public Property Palette As ColorPalette
        Public Property EditMode As ColorEditingMode = ColorEditingMode.Both
        Public Property ShowCustomColors As Boolean = True
        Public Property IsBord As Boolean
        Public Property IsContextMenu As Boolean

        Private Function CellBounds(ByVal Index As Integer) As Rectangle
            ' Cells fill rows left to right: with 16 columns, 12-pixel cells, 3-pixel spacing and
            ' no padding, index 17 sits in column 1 of row 1, at (15,15).
            Return New Rectangle(Padding.Left + (Index Mod mColumns) * (mCellSize.Width + mSpacing.Width),
                                 Padding.Top + (Index \ mColumns) * (mCellSize.Height + mSpacing.Height),
                                 mCellSize.Width, mCellSize.Height)
        End Function

        Protected Sub Actualiser()
            If AutoSize Then
                ' Width holds at most Columns cells and height holds ceiling(count / Columns)
                ' rows, at least one; spacing is counted after the last cell too. 20 items in 16
                ' columns at a 15-pixel pitch give 240 by 30, plus padding.
                Dim lignes As Integer = Math.Max(1, CInt(Math.Ceiling(NbItems() / mColumns)))
                Size = New Size(Padding.Horizontal + Math.Min(NbItems(), mColumns) * (mCellSize.Width + mSpacing.Width),
                                Padding.Vertical + lignes * (mCellSize.Height + mSpacing.Height))
            End If
            Invalidate()
        End Sub

        ''' <summary>
        ''' The index of the cell under Pt, or -1 between cells.
        ''' </summary>
        Protected Function IndexAt(ByVal Pt As Point) As Integer
            ' A point past the last cell also gives -1.
            For i As Integer = 0 To NbItems() - 1
                If CellBounds(i).Contains(Pt) Then Return i
            Next
            Return -1
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For i As Integer = 0 To NbItems() - 1
                Dim r As Rectangle = CellBounds(i)
                DrawItem(e.Graphics, ItemAt(i), r)
                ' The match uses Equals, so each cell equal to the selection is framed, one pixel
                ' outside its bounds.
                If mSelection IsNot Nothing AndAlso ItemAt(i).Equals(mSelection) Then
                    r.Inflate(1, 1)
                    e.Graphics.DrawRectangle(Pens.Black, r)
                End If
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim Index As Integer = IndexAt(e.Location)
            ' Clicks between cells do nothing for either button.
            If Index = -1 Then Exit Sub
            If e.Button = MouseButtons.Left Then
                Selection = ItemAt(Index)
            ElseIf e.Button = MouseButtons.Right AndAlso IsContextMenu Then
                mIndexMenu = Index
                Dim menu As New ContextMenuStrip
                ' The menu only raises events: the owner performs the insertion or removal at the
                ' stored index.
                menu.Items.Add("Insérer", Nothing, Sub() RaiseEvent InsertColor(mIndexMenu))
                menu.Items.Add("Supprimer", Nothing, Sub() RaiseEvent RemoveColor(Me, NewArgs(ItemAt(mIndexMenu), mIndexMenu)))
                menu.Show(Me, e.Location)
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim Index As Integer = IndexAt(e.Location)
            ' The first click of the double click has already selected the item through
            ' OnMouseDown.
            If Index <> -1 AndAlso e.Button = MouseButtons.Left AndAlso EditMode <> ColorEditingMode.None Then EditColor(Index)
        End Sub

        ''' <summary>
        ''' Edits the item at Index as a double click does.
        ''' </summary>
        Public Sub EditColor(ByVal Index As Integer)
            ' Index must be a valid cell. Listeners get the stored item first and may set Cancel
            ' to stop before the picker opens.
            Dim ea As TArgs = NewArgs(ItemAt(Index), Index)
            RaiseEvent EditingColor(Me, ea)
            If ea.Cancel Then Exit Sub
            Using dialog As New Cyotek.Windows.Forms.ColorPickerDialog
                ' The picker edits a clone. The stored item is replaced, selected and reported
                ' only when the dialog returns OK, so cancelling leaves the grid unchanged.
                Dim b As TItem = DirectCast(ItemAt(Index).Clone, TItem)
                dialog.Color = Couleur(b)
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    Couleur(b) = dialog.Color
                    ItemAt(Index) = b
                    Selection = b
                    RaiseEvent EndEditingColor(Me, NewArgs(b, Index))
                End If
            End Using
        End Sub

    End Class

End Namespace
