' Shows the borders of a MySchemaBord as grid cells whose colour is the border's Color1.
' ColorGridBase handles layout, selection and editing through the overrides here.
Imports Selrazo.Utilities.Schemas

Namespace Dessin.Colors

    ''' <summary>
    ''' Grid of the borders of a border scheme, each drawn as a line across its cell, edited as ColorGridBase says; the colour picker
    ''' edits the border's first colour.
    ''' </summary>
    Public Class BordGrid
        Inherits ColorGridBase(Of MyBord, EditBordsColorCancelEventArgs)

        Private mBords As New MySchemaBord

        Public Property Bords As MySchemaBord
            Get
                Return mBords
            End Get
            Set(value As MySchemaBord)
                ' A null scheme becomes an empty one, so the counting and indexing overrides
                ' always have a list; Actualiser resizes and repaints for the new count.
                mBords = If(value, New MySchemaBord)
                Actualiser()
            End Set
        End Property

        Public Property Bord As MyBord
            Get
                ' Reading and setting go through Selection, so setting repaints and raises
                ' ColorChanged.
                Return Selection
            End Get
            Set(value As MyBord)
                Selection = value
            End Set
        End Property

        Protected Overrides Function NbItems() As Integer
            Return mBords.Count
        End Function

        Protected Overrides Property ItemAt(ByVal Index As Integer) As MyBord
            Get
                Return mBords(Index)
            End Get
            Set(value As MyBord)
                mBords(Index) = value
            End Set
        End Property

        Protected Overrides Property Couleur(ByVal Item As MyBord) As System.Drawing.Color
            Get
                Return Item.Color1
            End Get
            Set(value As System.Drawing.Color)
                Item.Color1 = value
            End Set
        End Property

        Protected Overrides Sub DrawItem(ByVal g As Graphics, ByVal Item As MyBord, ByVal r As Rectangle)
            g.DrawRectangle(Pens.Gray, r)
            ' The line runs across the middle of the cell, 3 pixels in from each side: a 12×12
            ' cell at (3,3) gets a line from (6,9) to (12,9).
            Item.DrawLine(g, r.Left + 3, r.Top + r.Height \ 2, r.Right - 3, r.Top + r.Height \ 2)
        End Sub

        Protected Overrides Function NewArgs(ByVal Item As MyBord, ByVal Index As Integer) As EditBordsColorCancelEventArgs
            Return New EditBordsColorCancelEventArgs(Item, Index)
        End Function

    End Class

End Namespace
