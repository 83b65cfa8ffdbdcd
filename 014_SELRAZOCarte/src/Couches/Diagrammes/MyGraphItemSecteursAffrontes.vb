' Draws one variable as one of equal pie sectors, one per variable of the parent diagram. The
' sector's diameter is the size the parent returns for that variable, so sectors differ by radius,
' not angle. Variable i's sector starts at i times 360 divided by the count and spans 360 divided
' by the count.
Option Infer Off
Imports Selrazo.Parseur

Namespace Couches.Diagrammes
    Public Class MyGraphItemSecteursAffrontes
        Inherits MyGraphItemFactory

        Public Sub New()
        End Sub

        Public Overrides ReadOnly Property TypeGraph() As MyGraphs.TypeDiagramme
            Get
                Return MyGraphs.TypeDiagramme.SecteursAffrontes
            End Get
        End Property

        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle)
            ' Legend sample: a half disc from 0 to 180 degrees, both negated by the four-argument
            ' Draw.
            Me.Draw(g, R, 0, 180)
        End Sub

        Public Overrides Sub DrawDesignSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim h As Integer = Me.Parent(Me.Var)
            ' A size of zero or less draws nothing.
            If h <= 0 Then Exit Sub
            Dim StartD As Single = 0
            Dim SweepD As Single = 0
            Dim Somme As Double = Me.GetSomme
            Dim R As Rectangle = New Rectangle(CInt(x - h / 2), CInt(y - h / 2), h, h)
            ' With 4 variables, index 2 starts at 180 degrees and sweeps 90.
            StartD = CSng(i * 360 / Me.Parent.Vars.Count)
            SweepD = CSng(360 / Me.Parent.Vars.Count)
            Draw(g, R, StartD, SweepD)
        End Sub

        Public Overrides Sub DrawSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
            ' Coef is 1, so this matches DrawDesignSuite apart from the explicit conversion of the
            ' size.
            Dim Coef As Single = 1
            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim h As Integer = CInt(Me.Parent(Me.Var) * Coef)
            If h <= 0 Then Exit Sub
            Dim StartD As Single = 0
            Dim SweepD As Single = 0
            Dim Somme As Double = Me.GetSomme
            Dim R As Rectangle = New Rectangle(CInt(x - h / 2), CInt(y - h / 2), h, h)
            StartD = CSng(i * 360 / Me.Parent.Vars.Count)
            SweepD = CSng(360 / Me.Parent.Vars.Count)
            Draw(g, R, StartD, SweepD)
        End Sub

        ''' <summary>
        ''' Angles are negated before the background's fill and border passes draw the sector in R.
        ''' </summary>
        Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle, ByVal Angle1 As Single, ByVal Angle2 As Single)
            Me.Var.mBack.Interieur.DrawPie(g, R, -Angle1, -Angle2)
            Me.Var.mBack.Bord.DrawPie(g, R, -Angle1, -Angle2)
        End Sub

        Public Overrides Function Clone() As MyGraphItemFactory
            Dim O As MyGraphItemSecteursAffrontes = CType(MyBase.Clone(), MyGraphItemSecteursAffrontes)
            Return O
        End Function

        Public Overrides Function CloneSansPositions() As MyGraphItemFactory
            Dim O As MyGraphItemSecteursAffrontes = CType(MyBase.CloneSansPositions(), MyGraphItemSecteursAffrontes)
            Return O
        End Function

    End Class
End Namespace
