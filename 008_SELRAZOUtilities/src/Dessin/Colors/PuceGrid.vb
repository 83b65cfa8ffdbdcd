' Lets the ColorGridBase grid show and edit the bullets of a MySchemaPuce scheme. The base class
' reaches the list through NbItems and ItemAt, and it builds event arguments through NewArgs.
' Couleur ties the picked colour to the first colour of each bullet's back interior, and DrawItem
' paints each bullet in its cell. Setting Puces swaps in a whole scheme and then calls Actualiser,
' while Puce simply forwards to the base Selection.
Imports Selrazo.Utilities.Schemas

Namespace Dessin.Colors

    ''' <summary>
    ''' Grid of the bullets of a bullet scheme, each drawn in its cell, edited as ColorGridBase says; the colour picker
    ''' edits the bullet's first colour.
    ''' </summary>
    Public Class PuceGrid
        Inherits ColorGridBase(Of MyPuce, EditPucesColorCancelEventArgs)

        Private mPuces As New MySchemaPuce

        Public Property Puces As MySchemaPuce
            Get
                Return mPuces
            End Get
            Set(value As MySchemaPuce)
                ' A Nothing value becomes an empty scheme, so mPuces is never Nothing and NbItems
                ' gives 0 rather than failing.
                mPuces = If(value, New MySchemaPuce)
                Actualiser()
            End Set
        End Property

        Public Property Puce As MyPuce
            Get
                Return Selection
            End Get
            Set(value As MyPuce)
                Selection = value
            End Set
        End Property

        Protected Overrides Function NbItems() As Integer
            Return mPuces.Count
        End Function

        Protected Overrides Property ItemAt(ByVal Index As Integer) As MyPuce
            Get
                Return mPuces(Index)
            End Get
            Set(value As MyPuce)
                mPuces(Index) = value
            End Set
        End Property

        Protected Overrides Property Couleur(ByVal Item As MyPuce) As System.Drawing.Color
            Get
                Return Item.Back.Interieur.Col1
            End Get
            Set(value As System.Drawing.Color)
                ' Only Col1 is written, so the bullet's other colours keep their values.
                Item.Back.Interieur.Col1 = value
            End Set
        End Property

        Protected Overrides Sub DrawItem(ByVal g As Graphics, ByVal Item As MyPuce, ByVal r As Rectangle)
            g.DrawRectangle(Pens.Gray, r)
            ' Shrinking by 3 on each side keeps the bullet inside the grey frame. For example, a
            ' 20 by 20 cell leaves a 14 by 14 area.
            r.Inflate(-3, -3)
            Item.DrawPuce(g, r)
        End Sub

        Protected Overrides Function NewArgs(ByVal Item As MyPuce, ByVal Index As Integer) As EditPucesColorCancelEventArgs
            Return New EditPucesColorCancelEventArgs(Item, Index)
        End Function

    End Class

End Namespace
