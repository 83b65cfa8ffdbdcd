' Shows a MyColorCollection as a grid of fill cells whose colour is the interior's Col1, relying
' on ColorGridBase for layout, selection and editing. HitTest lets callers map a point to a
' colour.
Imports System.ComponentModel

Namespace Dessin.Colors

    ''' <summary>
    ''' Grid of colour cells (fills, with their borders when IsBord is True), edited as
    ''' ColorGridBase says.
    ''' </summary>
    <DefaultEvent("ColorChanged")>
    Public Class ColorGrid
        Inherits ColorGridBase(Of MyBackground, EditColorCancelEventArgs)

        Private mColors As New MyColorCollection

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Goes through the Colors property, so a null collection becomes empty and the size is
        ''' recomputed.
        ''' </summary>
        Public Sub New(ByVal Colors As MyColorCollection)
            Me.New()
            Me.Colors = Colors
        End Sub

        ''' <summary>
        ''' Hidden from the property grid and left out of designer serialization, so the designer
        ''' neither shows nor writes the collection.
        ''' </summary>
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
                Return Selection
            End Get
            Set(value As MyBackground)
                Selection = value
            End Set
        End Property

        ''' <summary>
        ''' Outside every cell, Index stays -1, Color stays Nothing and Source stays None; on a cell
        ''' the source is Standard.
        ''' </summary>
        Public Function HitTest(ByVal Pt As Point) As ColorHitTestInfo
            Dim info As New ColorHitTestInfo
            info.Index = IndexAt(Pt)
            If info.Index <> -1 Then
                info.Color = mColors(info.Index)
                info.Source = ColorSource.Standard
            End If
            Return info
        End Function

        Protected Overrides Function NbItems() As Integer
            Return mColors.Count
        End Function

        Protected Overrides Property ItemAt(ByVal Index As Integer) As MyBackground
            Get
                Return mColors(Index)
            End Get
            Set(value As MyBackground)
                mColors(Index) = value
            End Set
        End Property

        Protected Overrides Property Couleur(ByVal Item As MyBackground) As System.Drawing.Color
            Get
                ' The picker edits the interior's first colour, and the item's border is left as
                ' it is.
                Return Item.Interieur.Col1
            End Get
            Set(value As System.Drawing.Color)
                Item.Interieur.Col1 = value
            End Set
        End Property

        Protected Overrides Sub DrawItem(ByVal g As Graphics, ByVal Item As MyBackground, ByVal r As Rectangle)
            ' With IsBord, the fill and its border are drawn through a rectangular path; otherwise
            ' only the interior is painted, and a gray frame stands in for the border.
            If IsBord Then
                Using gp As New Drawing2D.GraphicsPath
                    gp.AddRectangle(r)
                    Item.Draw(g, gp, True)
                End Using
            Else
                Item.Interieur.DrawRectangle(g, r)
                g.DrawRectangle(Pens.Gray, r)
            End If
        End Sub

        Protected Overrides Function NewArgs(ByVal Item As MyBackground, ByVal Index As Integer) As EditColorCancelEventArgs
            Return New EditColorCancelEventArgs(Item, Index)
        End Function

    End Class

End Namespace
