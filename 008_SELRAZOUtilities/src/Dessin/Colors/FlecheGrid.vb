' Shows the arrows of a MySchemaFleche as grid cells coloured by their interior's Col1, with
' layout, selection and editing done by ColorGridBase.
Imports Selrazo.Utilities.Schemas

Namespace Dessin.Colors

    ''' <summary>
    ''' Grid of the arrows of an arrow scheme, each drawn across its cell, edited as ColorGridBase says; the colour picker
    ''' edits the arrow's first colour.
    ''' </summary>
    Public Class FlecheGrid
        Inherits ColorGridBase(Of MyFleche, EditFlechesColorCancelEventArgs)

        Private mFleches As New MySchemaFleche

        Public Property Fleches As MySchemaFleche
            Get
                Return mFleches
            End Get
            Set(value As MySchemaFleche)
                ' A null scheme is replaced by an empty one so the overrides always have a list,
                ' and Actualiser resizes and repaints.
                mFleches = If(value, New MySchemaFleche)
                Actualiser()
            End Set
        End Property

        Public Property Fleche As MyFleche
            Get
                ' Reads and writes Selection, so setting repaints and raises ColorChanged.
                Return Selection
            End Get
            Set(value As MyFleche)
                Selection = value
            End Set
        End Property

        Protected Overrides Function NbItems() As Integer
            Return mFleches.Count
        End Function

        Protected Overrides Property ItemAt(ByVal Index As Integer) As MyFleche
            Get
                Return mFleches(Index)
            End Get
            Set(value As MyFleche)
                mFleches(Index) = value
            End Set
        End Property

        Protected Overrides Property Couleur(ByVal Item As MyFleche) As System.Drawing.Color
            Get
                Return Item.Interieur.Col1
            End Get
            Set(value As System.Drawing.Color)
                ' Only the interior's first colour is changed; the rest of the arrow is kept.
                Item.Interieur.Col1 = value
            End Set
        End Property

        Protected Overrides Sub DrawItem(ByVal g As Graphics, ByVal Item As MyFleche, ByVal r As Rectangle)
            g.DrawRectangle(Pens.Gray, r)
            ' The arrow is drawn diagonally from bottom left to top right, 3 pixels inside the
            ' cell: a 12×12 cell at (3,3) gives an arrow from (6,12) to (12,6).
            Item.Draw(g, New PointF(r.Left + 3, r.Bottom - 3), New PointF(r.Right - 3, r.Top + 3))
        End Sub

        Protected Overrides Function NewArgs(ByVal Item As MyFleche, ByVal Index As Integer) As EditFlechesColorCancelEventArgs
            Return New EditFlechesColorCancelEventArgs(Item, Index)
        End Function

    End Class

End Namespace
