' Draws one variable as a filled, outlined disc whose diameter is the size the parent diagram
' returns for that variable. The disc is centred either on the variable's free position or in its
' cell of the grid laid out by the base class's GetCase. It is then passed to the two-argument
' Draw, which the legend also uses.
Imports Selrazo.Parseur

Namespace Couches.Diagrammes
    Public Class MyGraphItemDisque
        Inherits MyGraphItemFactory

        Public Sub New()
        End Sub

        Public Overrides ReadOnly Property TypeGraph() As MyGraphs.TypeDiagramme
            Get
                Return MyGraphs.TypeDiagramme.Disques
            End Get
        End Property

        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle)
            Me.Var.mBack.Interieur.DrawDisque(g, R)
            Me.Var.mBack.Bord.DrawDisque(g, R)
        End Sub

        Public Overrides Sub DrawDesignSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim Largeur As Integer = CInt(Me.Parent(Me.Var))
            Dim R As Rectangle
            ' A free position is taken relative to (x, y); otherwise the grid cell is shifted by
            ' (x, y) and the disc centred in it. A 40-wide cell at (-40, -40), with (x, y) = (100,
            ' 100) and Largeur 20, becomes (60, 60) and the disc (70, 70, 20, 20).
            If Me.Var.IsPositionLibre Then
                R = New Rectangle(-Largeur / 2 + Me.Var.PositionLibre.X + x, -Largeur / 2 + Me.Var.PositionLibre.Y + y, Largeur, Largeur)
            Else
                R = Me.GetCase(i, Me.GetCase)
                R = New Rectangle(R.X, R.Y, R.Width, R.Height)
                R.Offset(x, y)
                R = New Rectangle(CInt(R.X + (R.Width - Largeur) / 2), CInt(R.Y + (R.Height - Largeur) / 2), Largeur, Largeur)
            End If
            Draw(g, R)

        End Sub

        Public Overrides Sub DrawSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim Coef As Object = 1

            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            ' Coef is 1, so the scaled sizes and positions below equal the ones DrawDesignSuite
            ' computes.
            Dim Largeur As Integer = CInt(Me.Parent(Me.Var) * Coef)
            Dim R As Rectangle
            If Me.Var.IsPositionLibre Then
                R = New Rectangle(-Largeur / 2 + Me.Var.PositionLibre.X * Coef + x, -Largeur / 2 + Me.Var.PositionLibre.Y * Coef + y, Largeur, Largeur)
            Else
                R = Me.GetCase(i, Me.GetCase)
                R = New Rectangle(CInt(R.X * Coef), CInt(R.Y * Coef), CInt(R.Width * Coef), CInt(R.Height * Coef))
                R.Offset(x, y)
                R = New Rectangle(CInt(R.X + (R.Width - Largeur) / 2), CInt(R.Y + (R.Height - Largeur) / 2), Largeur, Largeur)
            End If
            Draw(g, R)

        End Sub


        Public Overrides Function Clone() As MyGraphItemFactory
            Dim O As MyGraphItemDisque = CType(MyBase.Clone(), MyGraphItemDisque)
            Return O
        End Function

        Public Overrides Function CloneSansPositions() As MyGraphItemFactory
            Dim O As MyGraphItemDisque = CType(MyBase.CloneSansPositions(), MyGraphItemDisque)
            Return O
        End Function

    End Class
End Namespace
