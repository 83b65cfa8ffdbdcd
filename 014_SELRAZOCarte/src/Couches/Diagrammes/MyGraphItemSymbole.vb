' Draws one variable as its symbol scaled into a square whose side is the size the parent diagram
' returns for that variable. The square is centred on the variable's free position or in its grid
' cell from the base class's GetCase, shifted by the anchor. The two-argument Draw, also used for
' legends, renders the symbol in it.
Imports Selrazo.Parseur

Namespace Couches.Diagrammes
    Public Class MyGraphItemSymbole
        Inherits MyGraphItemFactory

        Public Sub New()
        End Sub

        Public Overrides ReadOnly Property TypeGraph() As MyGraphs.TypeDiagramme
            Get
                Return MyGraphs.TypeDiagramme.Symboles
            End Get
        End Property

        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle)
            ' Nothing is drawn without a variable or a symbol; the rectangle is converted to
            ' floating point and the symbol drawn with high-quality smoothing.
            If Me.Var Is Nothing Then Exit Sub
            If Me.Var.mSymbol Is Nothing Then Exit Sub
            Dim RF As New RectangleF(R.X, R.Y, R.Width, R.Height)
            Me.Var.mSymbol.Draw(g, RF, Drawing2D.SmoothingMode.HighQuality)
        End Sub

        Public Overrides Sub DrawDesignSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
            ' Without a symbol there is nothing to place, so layout is skipped.
            If Me.Var.mSymbol Is Nothing Then Exit Sub
            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim Largeur As Integer = CInt(Me.Parent(Me.Var))
            Dim R As Rectangle
            ' A free position is relative to the anchor; otherwise the cell is offset by the
            ' anchor and the square centred in it. A 40-wide cell at (60, 60) with Largeur 30
            ' gives (65, 65, 30, 30).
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
            If Me.Var.mSymbol Is Nothing Then Exit Sub
            ' Coef is 1, so the square equals the one DrawDesignSuite computes.
            Dim Coef As Single = 1

            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim Largeur As Integer = CInt(Me.Parent(Me.Var) * Coef)
            Dim R As Rectangle
            If Me.Var.IsPositionLibre Then
                R = New Rectangle(CInt(-Largeur / 2 + Me.Var.PositionLibre.X * Coef + x), CInt(-Largeur / 2 + Me.Var.PositionLibre.Y * Coef + y), CInt(Largeur), CInt(Largeur))
            Else
                R = Me.GetCase(i, Me.GetCase)
                R = New Rectangle(CInt(R.X * Coef), CInt(R.Y * Coef), CInt(R.Width * Coef), CInt(R.Height * Coef))
                R.Offset(x, y)
                R = New Rectangle(CInt(R.X + (R.Width - Largeur) / 2), CInt(R.Y + (R.Height - Largeur) / 2), Largeur, Largeur)
            End If
            Draw(g, R)
        End Sub

        Public Overrides Function Clone() As MyGraphItemFactory
            Dim O As MyGraphItemSymbole = CType(MyBase.Clone(), MyGraphItemSymbole)
            Return O
        End Function

        Public Overrides Function CloneSansPositions() As MyGraphItemFactory
            Dim O As MyGraphItemSymbole = CType(MyBase.CloneSansPositions(), MyGraphItemSymbole)
            Return O
        End Function

    End Class
End Namespace
