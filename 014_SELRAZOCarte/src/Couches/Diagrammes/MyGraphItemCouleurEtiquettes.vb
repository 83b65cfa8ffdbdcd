' Draws one variable of a diagram as a coloured band over a text label. The band's position and
' width come from that variable's share of the total of the parent's numeric variables. DrawSuite
' sizes the band from the layer item's label and gets the sum and values from the base class. It
' passes them as percentages to the four-argument Draw. DrawDesignSuite draws only the map's
' label, and the two-argument Draw fills a whole rectangle for legends.
Namespace Couches.Diagrammes
    Public Class MyGraphItemCouleurEtiquettes
        Inherits MyGraphItemFactory

        Public Sub New()
        End Sub

        Public Overrides ReadOnly Property TypeGraph() As MyGraphs.TypeDiagramme
            Get
                Return MyGraphs.TypeDiagramme.CouleurEtiquettes
            End Get
        End Property

        ''' <summary>
        ''' Legend sample: the variable's background fills and outlines the whole rectangle, built
        ''' as a closed path that is disposed after both passes.
        ''' </summary>
        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle)
            Dim P As New Drawing2D.GraphicsPath
            P.AddRectangle(R)
            P.CloseFigure()
            Me.Var.mBack.Interieur.Draw(g, P)
            Me.Var.mBack.Bord.Draw(g, P, True)
            P.Dispose()
        End Sub

        Public Overrides Sub DrawDesignSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim h As Integer = Me.Parent.GetHauteur

            Dim Etiquette As MyEtiquette = Me.Parent.Couche.Carte.Etiquettes.FirstOrNothing(Me.Parent.Couche, Me.Parent.EtiquetteID)
            If Etiquette Is Nothing Then Exit Sub
            If h <= 0 Then Exit Sub

            ' Saving and restoring the graphics state keeps the translation from leaking into
            ' later drawing on the same surface.
            Dim s As Drawing2D.GraphicsState = g.Save
            g.TranslateTransform(x, y)
            Etiquette.Draw(g, 0, 0)
            g.Restore(s)

        End Sub

        Public Overrides Sub DrawSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
            If Me.CoucheItem Is Nothing Then Exit Sub

            Dim Coef As Object = 1

            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim Etiquette As MyEtiquette = Me.CoucheItem.Etiquettes.FirstOrNothing(Me.Parent.Couche, Me.Parent.EtiquetteID)
            If Etiquette Is Nothing Then Exit Sub
            Dim S As SizeF = Etiquette.T.GetSize
            Dim StartD As Single = 0
            Dim SweepD As Single = 0

            ' The band has the label's measured size, centred on (x, y) and shifted by the label's
            ' offset.
            Dim R As Rectangle = New Rectangle((x - S.Width / 2 + Etiquette.T.mOffset.X), (y - S.Height / 2 + Etiquette.T.mOffset.Y), S.Width, S.Height)

            ' StartD sums the shares of the variables before index i and SweepD takes variable i's
            ' share, both in percent. For values 2, 3, 5 and i = 1, Somme is 10. Pass 0 adds 20 to
            ' StartD, and pass 1 sets SweepD to 30 and stops. If Somme is zero or less, both stay
            ' 0 and the band has no width.
            Dim Somme As Double = Me.GetSomme
            For g2 As Integer = 0 To i
                Dim Valeur As Double
                If Somme > 0 Then
                    Valeur = Me.GetValeur(Me.Parent.Vars(g2))
                    SweepD = CSng(Me.GetValeur(Me.Parent.Vars(g2)) / Somme * 100)
                    If g2 = i Then Exit For
                End If
                StartD += SweepD
            Next

            Draw(g, R, StartD, SweepD)

            ' The label's own background and border are switched off while it is drawn over the
            ' band, then set back so the label object keeps its settings.
            Dim Interieur As Boolean = Etiquette.T.Back.Interieur.IsBack
            Dim Bord As Boolean = Etiquette.T.Back.Bord.IsBord
            Etiquette.T.Back.Interieur.IsBack = False
            Etiquette.T.Back.Bord.IsBord = False

            Etiquette.Draw(g, x, y)

            Etiquette.T.Back.Interieur.IsBack = Interieur
            Etiquette.T.Back.Bord.IsBord = Bord

        End Sub

        ''' <summary>
        ''' Pct1 and Pct2 are percentages of R's width. With R 200 wide, 20 and 30 give a
        ''' full-height band starting 40 from the left and 60 wide.
        ''' </summary>
        Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle, ByVal Pct1 As Single, ByVal Pct2 As Single)
            Dim RF As New RectangleF(R.X + R.Width * Pct1 / 100.0F, R.Y, R.Width * Pct2 / 100.0F, R.Height)
            Me.Var.mBack.Interieur.DrawRectangle(g, RF)
            Me.Var.mBack.Bord.DrawRectangle(g, RF)
        End Sub


        ''' <summary>
        ''' The base clone comes from GetNewGraphItem with this TypeGraph, so it is already of this
        ''' class and the cast holds.
        ''' </summary>
        Public Overrides Function Clone() As MyGraphItemFactory
            Dim O As MyGraphItemCouleurEtiquettes = CType(MyBase.Clone(), MyGraphItemCouleurEtiquettes)
            Return O
        End Function

        Public Overrides Function CloneSansPositions() As MyGraphItemFactory
            Dim O As MyGraphItemCouleurEtiquettes = CType(MyBase.CloneSansPositions(), MyGraphItemCouleurEtiquettes)
            Return O
        End Function

    End Class
End Namespace
