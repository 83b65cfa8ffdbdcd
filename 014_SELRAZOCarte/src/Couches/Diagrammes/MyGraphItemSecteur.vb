' Draws one variable as a pie slice whose angle is its share of the sum of the parent's numeric
' variables, placed after the slices of the variables listed before it. Every variable uses a
' square sized by the parent's GetHauteur and centred on the anchor. The four-argument Draw
' renders the slice with the variable's background.
Option Infer Off
Namespace Couches.Diagrammes
    Public Class MyGraphItemSecteur
        Inherits MyGraphItemFactory

        Public Sub New()
        End Sub

        Public Overrides ReadOnly Property TypeGraph() As MyGraphs.TypeDiagramme
            Get
                Return MyGraphs.TypeDiagramme.Secteurs
            End Get
        End Property

        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle)
            ' Legend sample: a fixed slice starting at -60 degrees and sweeping 240, both negated
            ' by the four-argument Draw.
            Me.Draw(g, R, -60, 240)
        End Sub

        Public Overrides Sub DrawDesignSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim h As Integer = Me.Parent.GetHauteur
            If h <= 0 Then Exit Sub
            Dim StartD As Single = 0
            Dim SweepD As Single = 0
            Dim R As Rectangle = New Rectangle(CInt(x - h / 2), CInt(y - h / 2), h, h)
            Dim Somme As Double = Me.GetSomme
            ' StartD sums the angles of the variables before index i, and SweepD is variable i's
            ' angle. For values 1, 1, 2 and i = 2, Somme is 4 and passes 0 and 1 each give 90, so
            ' StartD ends at 180. Pass 2 then sets SweepD to 180. If Somme is zero or less, both
            ' stay 0.
            For g2 As Integer = 0 To i
                Dim Valeur As Double
                If Somme > 0 Then
                    Valeur = Me.GetValeur(Me.Parent.Vars(g2))
                    SweepD = CSng(Me.GetValeur(Me.Parent.Vars(g2)) / Somme * 360)
                    If g2 = i Then Exit For
                End If
                StartD += SweepD
            Next
            Draw(g, R, StartD, SweepD)
        End Sub

        Public Overrides Sub DrawSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)

            ' Same computation as DrawDesignSuite; Coef is 1, so the size is unchanged.
            Dim Coef As Single = 1
            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Var.Nom)
            Dim h As Integer = CInt(Me.Parent.GetHauteur * Coef)
            If h <= 0 Then Exit Sub
            Dim StartD As Single = 0
            Dim SweepD As Single = 0
            Dim R As Rectangle = New Rectangle(CInt(x - h / 2), CInt(y - h / 2), h, h)
            Dim Somme As Double = Me.GetSomme
            For g2 As Integer = 0 To i
                Dim Valeur As Double
                If Somme > 0 Then
                    Valeur = Me.GetValeur(Me.Parent.Vars(g2))
                    SweepD = CSng(Me.GetValeur(Me.Parent.Vars(g2)) / Somme * 360)
                    If g2 = i Then Exit For
                End If
                StartD += SweepD
            Next
            Draw(g, R, StartD, SweepD)
        End Sub

        ''' <summary>
        ''' Both angles are negated before the background's fill and border passes draw the slice in
        ''' R.
        ''' </summary>
        Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.Rectangle, ByVal Angle1 As Single, ByVal Angle2 As Single)
            Me.Var.mBack.Interieur.DrawPie(g, R, -Angle1, -Angle2)
            Me.Var.mBack.Bord.DrawPie(g, R, -Angle1, -Angle2)
        End Sub

        Public Overrides Function Clone() As MyGraphItemFactory
            Dim O As MyGraphItemSecteur = CType(MyBase.Clone(), MyGraphItemSecteur)
            Return O
        End Function

        Public Overrides Function CloneSansPositions() As MyGraphItemFactory
            Dim O As MyGraphItemSecteur = CType(MyBase.CloneSansPositions(), MyGraphItemSecteur)
            Return O
        End Function


    End Class
End Namespace
