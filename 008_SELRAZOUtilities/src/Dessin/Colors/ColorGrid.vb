Imports System.ComponentModel

Namespace Dessin.Colors

    ''' <summary>
    ''' Grid of colour cells (fills, with their borders when IsBord is True). A click selects a
    ''' colour; a double click edits it: EditingColor first (which may cancel), then the colour
    ''' picker on its first colour, then EndEditingColor with the edited colour. With IsContextMenu,
    ''' a right click offers to insert a copy of the cell or to remove it.
    ''' </summary>
    <DefaultEvent("ColorChanged")>
    Public Class ColorGrid
        Inherits Control

        Private mColors As New MyColorCollection
        Private mColor As MyBackground
        Private mColumns As Integer = 16
        Private mCellSize As New Size(12, 12)
        Private mSpacing As New Size(3, 3)
        Private mIndexMenu As Integer = -1

        Public Event ColorChanged As EventHandler
        Public Event EditingColor(ByVal sender As Object, ByVal e As EditColorCancelEventArgs)
        Public Event EndEditingColor(ByVal sender As Object, ByVal e As EditColorCancelEventArgs)
        Public Event InsertColor(ByVal index As Integer)
        Public Event RemoveColor(ByVal sender As Object, ByVal e As EditColorCancelEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        End Sub

        Public Sub New(ByVal Colors As MyColorCollection)
            Me.New()
            Me.Colors = Colors
        End Sub

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Colors As MyColorCollection
            Get
                Return mColors
            End Get
            Set(value As MyColorCollection)
                mColors = If(value, New MyColorCollection)
                Actualiser()
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Color As MyBackground
            Get
                Return mColor
            End Get
            Set(value As MyBackground)
                mColor = value
                Invalidate()
                RaiseEvent ColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Columns As Integer
            Get
                Return mColumns
            End Get
            Set(value As Integer)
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
            Return New Rectangle(Padding.Left + (Index Mod mColumns) * (mCellSize.Width + mSpacing.Width),
                                 Padding.Top + (Index \ mColumns) * (mCellSize.Height + mSpacing.Height),
                                 mCellSize.Width, mCellSize.Height)
        End Function

        Private Sub Actualiser()
            If AutoSize Then
                Dim lignes As Integer = Math.Max(1, CInt(Math.Ceiling(mColors.Count / mColumns)))
                Size = New Size(Padding.Horizontal + Math.Min(mColors.Count, mColumns) * (mCellSize.Width + mSpacing.Width),
                                Padding.Vertical + lignes * (mCellSize.Height + mSpacing.Height))
            End If
            Invalidate()
        End Sub

        Public Function HitTest(ByVal Pt As Point) As ColorHitTestInfo
            Dim info As New ColorHitTestInfo
            For i As Integer = 0 To mColors.Count - 1
                If CellBounds(i).Contains(Pt) Then
                    info.Index = i
                    info.Color = mColors(i)
                    info.Source = ColorSource.Standard
                    Exit For
                End If
            Next
            Return info
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For i As Integer = 0 To mColors.Count - 1
                Dim r As Rectangle = CellBounds(i)
                If IsBord Then
                    Using gp As New Drawing2D.GraphicsPath
                        gp.AddRectangle(r)
                        mColors(i).Draw(e.Graphics, gp, True)
                    End Using
                Else
                    mColors(i).Interieur.DrawRectangle(e.Graphics, r)
                    e.Graphics.DrawRectangle(Pens.Gray, r)
                End If
                If mColor IsNot Nothing AndAlso mColors(i) = mColor Then
                    r.Inflate(1, 1)
                    e.Graphics.DrawRectangle(Pens.Black, r)
                End If
            Next
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim info As ColorHitTestInfo = HitTest(e.Location)
            If info.Index = -1 Then Exit Sub
            If e.Button = MouseButtons.Left Then
                Color = info.Color
            ElseIf e.Button = MouseButtons.Right AndAlso IsContextMenu Then
                mIndexMenu = info.Index
                Dim menu As New ContextMenuStrip
                menu.Items.Add("Insérer", Nothing, Sub() RaiseEvent InsertColor(mIndexMenu))
                menu.Items.Add("Supprimer", Nothing, Sub() RaiseEvent RemoveColor(Me, New EditColorCancelEventArgs(mColors(mIndexMenu), mIndexMenu)))
                menu.Show(Me, e.Location)
            End If
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim info As ColorHitTestInfo = HitTest(e.Location)
            If info.Index <> -1 AndAlso e.Button = MouseButtons.Left AndAlso EditMode <> ColorEditingMode.None Then EditColor(info.Index)
        End Sub

        ''' <summary>
        ''' Edits the colour at Index as a double click does.
        ''' </summary>
        Public Sub EditColor(ByVal Index As Integer)
            Dim ea As New EditColorCancelEventArgs(mColors(Index), Index)
            RaiseEvent EditingColor(Me, ea)
            If ea.Cancel Then Exit Sub
            Using dialog As New Cyotek.Windows.Forms.ColorPickerDialog
                Dim b As MyBackground = CType(mColors(Index).Clone, MyBackground)
                dialog.Color = System.Drawing.Color.FromArgb(CInt(b.Interieur.Opacite * 255 / 100), b.Interieur.Col1)
                If dialog.ShowDialog(Me) = DialogResult.OK Then
                    b.Interieur.Col1 = System.Drawing.Color.FromArgb(255, dialog.Color)
                    b.Interieur.Opacite = CInt(dialog.Color.A * 100 / 255)
                    mColors(Index) = b
                    Color = b
                    RaiseEvent EndEditingColor(Me, New EditColorCancelEventArgs(b, Index))
                End If
            End Using
        End Sub

    End Class

End Namespace
