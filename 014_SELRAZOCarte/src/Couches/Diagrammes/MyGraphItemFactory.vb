' Base class for one variable's item in a diagram owned by a MyGraphs parent, holding that
' variable, the layer item being drawn and a relative offset. Map drawing runs Draw(g, item,
' layer) to load the item's row into the parent's variables. Draw(g, x, y) then stores the anchor,
' and Draw(g) adds the relative offset and hands over to the subclass's DrawSuite. Design view
' goes from DrawDesign to DrawDesignSuite, and legends from DrawLegende to the two-argument Draw.
' Subclasses share GetSomme and GetValeur for proportions and GetCase for grid placement, and
' GetNewGraphItem picks the subclass for each diagram type when cloning.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Bases.Donnees
Imports Selrazo.Utilities
Imports Selrazo.Parseur

Namespace Couches.Diagrammes
    Public MustInherit Class MyGraphItemFactory

        Implements IDisposable

        Public MustOverride ReadOnly Property TypeGraph() As MyGraphs.TypeDiagramme

        Private mVar As Selrazo.Carte.Base.Variables.MyVariable
        Private mCoucheItem As MyCoucheItemFactory
        Private mParent As MyGraphs
        ''' <summary>
        ''' Offset added to every anchor before DrawSuite or DrawDesignSuite runs; Clone copies it,
        ''' CloneSansPositions leaves it at (0, 0).
        ''' </summary>
        Private mPositionRelative As New Point
        ''' <summary>
        ''' Last anchor given to Draw(g, x, y); Draw(g) reads it, so calling Draw(g) alone reuses
        ''' the previous position.
        ''' </summary>
        Private mPositionTemporaire As New Point
        Private mType As MyGraphs.TypeDiagramme = MyGraphs.TypeDiagramme.Disques
        Private Somme As Double
        Public Bound As New Selrazo.Parseur.GeoProjections.MyRectangleF

        Public Enum TypeDeSemiDePoint
            DensiteDePoint
            UnPointEgalN
        End Enum

        Public Property Parent() As MyGraphs
            Get
                Return Me.mParent
            End Get
            Set(ByVal value As MyGraphs)
                Me.mParent = value
            End Set
        End Property

        Public Property CoucheItem() As MyCoucheItemFactory
            Get
                Return Me.mCoucheItem
            End Get
            Set(ByVal value As MyCoucheItemFactory)
                Me.mCoucheItem = value
            End Set
        End Property

        Public Property Var() As Selrazo.Carte.Base.Variables.MyVariable
            Get
                Return Me.mVar
            End Get
            Set(ByVal value As Selrazo.Carte.Base.Variables.MyVariable)
                Me.mVar = value
            End Set
        End Property

        Private ReadOnly Property HauteurMax() As Integer
            Get
                Return Parent.HauteurMax(Me.Var)
            End Get
        End Property

        Public ReadOnly Property LargeurMax() As Integer
            Get
                Return Parent.LargeurMax(Me.Var)
            End Get
        End Property

        ''' <summary>
        ''' Totals the parent's numeric-typed variables, skipping any whose value is a lone comma,
        ''' so values 2, 3 and a comma give 5. A numeric-typed value that CDbl cannot convert raises
        ''' an exception.
        ''' </summary>
        Public Function GetSomme() As Double
            Dim Somme As Double = 0
            For i As Integer = 0 To Me.Parent.Vars.Count - 1
                If Selrazo.Parseur.MyVariable.IsTypeNumeric(Me.Parent.Vars(i).mType) Then
                    If Me.Parent.Vars(i).Valeur <> "," Then
                        Somme += CDbl(Me.Parent.Vars(i).Valeur)
                    End If
                End If
            Next
            Return Somme
        End Function

        ''' <summary>
        ''' Same rules as GetSomme for a single variable: a non-numeric type or a lone comma yields
        ''' 0.
        ''' </summary>
        Public Function GetValeur(ByVal V As Selrazo.Carte.Base.Variables.MyVariable) As Double
            Dim Somme As Double = 0
            If Selrazo.Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                If V.Valeur <> "," Then
                    Somme += CDbl(V.Valeur)
                End If
            End If
            Return Somme
        End Function

        ''' <summary>
        ''' Bounding box of the grid, centred on the origin, with square cells of side GetHauteur
        ''' and ceil(sqrt(count)) columns; up to two variables lie in one row. With 5 variables and
        ''' side 30 the box is 90 by 90 at (-45, -45); with 2 it is 60 by 30 at (-30, -15).
        ''' </summary>
        Public Function GetCase() As Rectangle
            Dim LargeurMax As Integer = Me.Parent.GetHauteur
            Dim NombresDeColonnes As Integer = CInt(System.Math.Ceiling(Math.Sqrt(Me.Parent.Vars.Count)))
            Dim R As Rectangle
            If Me.Parent.Vars.Count <= 2 Then
                R = New Rectangle(0, 0, Me.Parent.Vars.Count * LargeurMax, LargeurMax)
            Else
                R = New Rectangle(0, 0, NombresDeColonnes * LargeurMax, NombresDeColonnes * LargeurMax)
            End If
            R.Offset(CInt(-R.Width / 2), CInt(-R.Height / 2))
            Return R
        End Function

        ''' <summary>
        ''' Walks the cells row by row, NombresDeColonnes per row, until Index is reached, and
        ''' returns that cell inside R. With 3 columns, side 30 and Index 4, row one moves PosX to
        ''' 90 and is reset, and PosY becomes 30. Row two stops after one step, giving the cell at
        ''' (30, 30) from R's corner. Index 0 gives R's corner.
        ''' </summary>
        Public Function GetCase(ByVal Index As Integer, ByVal R As Rectangle) As Rectangle
            Dim LargeurMax As Integer = Me.Parent.GetHauteur
            Dim i As Integer
            Dim NombresDeColonnes As Integer = CInt(System.Math.Ceiling(Math.Sqrt(Me.Parent.Vars.Count)))
            Dim PosX As Integer = 0
            Dim PosY As Integer = 0
            Dim C As Rectangle
            i = 0
            Do While i <= Index
                For f As Integer = 1 To NombresDeColonnes
                    i += 1
                    If i > Index Then Exit Do
                    PosX += LargeurMax
                Next
                PosX = 0
                PosY += LargeurMax
            Loop

            C = New Rectangle(R.X + PosX, R.Y + PosY, LargeurMax, LargeurMax)

            Return C
        End Function

        ''' <summary>
        ''' Me.Var must already name a variable of the layer, since its name is read to rebind it
        ''' below.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal It As MyCoucheItemFactory, ByVal Couche As MyCoucheFactory)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            Me.CoucheItem = It

            ' Parent.Vars is replaced with the layer's list, so every item sharing this parent
            ' sees this item's values until another item is drawn.
            Me.Parent.Vars = Couche.Variables.GetVarsSup

            For ft As Integer = 0 To Me.Parent.Vars.Count - 1
                ' Each value is the table cell in the item's row, in the column that matches the
                ' variable's name.
                Me.Parent.Vars(ft).Valeur = Couche.TableSELRAZO.Cell(It.IndexPostionDansFichier, Couche.TableSELRAZO.IndiceVar(Me.Parent.Vars(ft).Nom))
            Next ft

            ' Rebinds Var to the same-named entry of the new list so it carries this row's value.
            Me.Var = Me.Parent.Vars.Variable(Me.Var.Nom)

            ' With intervals, the variable takes a clone of the item's background: the point
            ' symbol's background for point layers, the item's own background for flow layers.
            ' Other parent types keep the variable's background. Cloning keeps later changes to
            ' the variable off the item.
            If Couche.Intervals.Count > 0 Then
                If Couche.TypeParent = Fonctions.TypeDeParent.Point Then
                    Me.Var.mBack = DirectCast(It.Puce.mPuce.Back.Clone, Utilities.Dessin.MyBackground)
                ElseIf Couche.TypeParent = Fonctions.TypeDeParent.Flux Then
                    Me.Var.mBack = DirectCast(It.Back.Clone, Utilities.Dessin.MyBackground)
                End If
            End If

            Dim P As Point = It.GetPositionCarte
            Me.Draw(g, P.X, P.Y)

        End Sub


        ''' <summary>
        ''' Draws the diagram at (x, y), which becomes its temporary position.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Me.mPositionTemporaire = New Point(x, y)
            Me.Draw(g)
        End Sub

        ''' <summary>
        ''' Adds the relative offset but, unlike Draw(g, x, y), does not store the anchor.
        ''' </summary>
        Public Sub DrawDesign(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Me.DrawDesignSuite(g, x + Me.mPositionRelative.X, y + Me.mPositionRelative.Y)
        End Sub

        Public Sub Draw(ByVal g As Graphics)
            Dim Indice As Integer = Me.Parent.Vars.IndiceVariable(Me.Var.Nom)

            Dim PX As Integer = Me.mPositionTemporaire.X
            Dim PY As Integer = Me.mPositionTemporaire.Y

            PX += Me.mPositionRelative.X
            PY += Me.mPositionRelative.Y

            Me.DrawSuite(g, PX, PY)

        End Sub

        ''' <summary>
        ''' Hit test in the diagram's own coordinates, without any anchor, using the same square as
        ''' the disc and symbol layouts. Rectangle.Contains counts the left and top edges but not
        ''' the right and bottom ones.
        ''' </summary>
        Public Function IsOnDiagramme(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim i As Integer = Me.Parent.Vars.IndiceVariable(Me.Var.Nom)
            Dim Largeur As Integer = CInt(Me.Parent(Me.Var))
            Dim R As Rectangle
            If Me.Var.IsPositionLibre Then
                R = New Rectangle(-Largeur / 2 + Me.Var.PositionLibre.X, -Largeur / 2 + Me.Var.PositionLibre.Y, Largeur, Largeur)
            Else
                R = Me.GetCase(i, Me.GetCase)
                R = New Rectangle(CInt(R.X + (R.Width - Largeur) / 2), CInt(R.Y + (R.Height - Largeur) / 2), Largeur, Largeur)
            End If
            If R.Contains(x, y) Then Return True
            Return False
        End Function

        Public MustOverride Sub DrawDesignSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)

        Public MustOverride Sub DrawSuite(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)

        ''' <summary>
        ''' Draws nothing until the parent, its layer and the layer's map are all set; the legend
        ''' rectangle is rounded to whole pixels for the subclass's Draw.
        ''' </summary>
        Public Sub DrawLegende(ByVal g As System.Drawing.Graphics, ByVal R2 As System.Drawing.RectangleF)
            If Me.Parent Is Nothing Then Exit Sub
            If Me.Parent.Couche Is Nothing Then Exit Sub
            If Me.Parent.Couche.Carte Is Nothing Then Exit Sub

            Dim R As Rectangle = Rectangle.Round(R2)
            Me.Draw(g, R)

        End Sub

        Public MustOverride Sub Draw(ByVal g As System.Drawing.Graphics, ByVal R As Rectangle)

        ''' <summary>
        ''' The copy shares the parent, gets its own clone of the variable and copies both
        ''' positions; CoucheItem is not carried over.
        ''' </summary>
        Public Overridable Function Clone() As MyGraphItemFactory
            Dim O As MyGraphItemFactory = MyGraphItemFactory.GetNewGraphItem(Me.TypeGraph)
            O.Var = Me.Var.Clone
            O.Parent = Me.mParent
            O.mPositionRelative = Me.mPositionRelative
            O.mPositionTemporaire = Me.mPositionTemporaire
            Return O
        End Function

        Public Overridable Function CloneSansPositions() As MyGraphItemFactory
            Dim O As MyGraphItemFactory = MyGraphItemFactory.GetNewGraphItem(Me.TypeGraph)
            O.Var = Me.Var.Clone
            O.Parent = Me.mParent
            Return O
        End Function

        Public Sub Dispose() Implements System.IDisposable.Dispose
            Me.Var.Dispose()
        End Sub

        ''' <summary>
        ''' A type not listed here returns Nothing.
        ''' </summary>
        Public Shared Function GetNewGraphItem(ByVal T As MyGraphs.TypeDiagramme) As MyGraphItemFactory
            Select Case T
                Case MyGraphs.TypeDiagramme.Batons
                    Return New MyGraphItemBaton
                Case MyGraphs.TypeDiagramme.Disques
                    Return New MyGraphItemDisque
                Case MyGraphs.TypeDiagramme.Secteurs
                    Return New MyGraphItemSecteur
                Case MyGraphs.TypeDiagramme.SecteursAffrontes
                    Return New MyGraphItemSecteursAffrontes
                Case MyGraphs.TypeDiagramme.Symboles
                    Return New MyGraphItemSymbole
                Case MyGraphs.TypeDiagramme.TailleEtiquettes
                    Return New MyGraphItemTailleEtiquettes
                Case MyGraphs.TypeDiagramme.CouleurEtiquettes
                    Return New MyGraphItemCouleurEtiquettes
            End Select
            Return Nothing
        End Function


    End Class
End Namespace
