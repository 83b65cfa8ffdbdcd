Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Utilities.Dessin

Namespace Legendes
    ''' <summary>
    ''' Classe contenant les infos nécessaires pour dessiner un diagramme statistique sur la carte
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Partial Public Class MyGraph
        Implements ICloneable, IDisposable, ISerializable

        ''' <summary>
        ''' Type de repésentation statistique sur la carte
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum TypeDiagramme
            ''' <summary>
            ''' Représentation par barres de hauteur proportionelle à la valeur de la variable statistique considérée
            ''' </summary>
            ''' <remarks></remarks>
            Batons
            ''' <summary>
            ''' Représentation par disques de rayon proportionel à la valeur de la variable statistique considérée
            ''' </summary>
            ''' <remarks></remarks>
            Disques
            ''' <summary>
            ''' Représentation par secteurs dont l'angle au centre est proportionel à la valeur de la variable statisique considérée
            ''' </summary>
            ''' <remarks></remarks>
            Secteurs
            ''' <summary>
            ''' Représentation en secteurs affrontés
            ''' </summary>
            ''' <remarks></remarks>
            SecteursAffrontes
            ''' <summary>
            ''' Représente chacune des varaibles par des symboles
            ''' </summary>
            ''' <remarks></remarks>
            Icones
            ''' <summary>
            ''' représente une variable par un nuage de points dont le nombre est proportionel à la valeur de la vairable statistique considérée
            ''' </summary>
            ''' <remarks></remarks>
            NuageDePoints
            ''' <summary>
            ''' Représentation par symbole de hauteur proportionelle à la valeur de la variable statistique considérée
            ''' </summary>
            ''' <remarks></remarks>
            Symboles
        End Enum

        ''' <summary>
        ''' Type de déclaration du semi de points en représentation nuage de points
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum TypeDeSemiDePoint
            ''' <summary>
            '''  Il existe une valeur de densité, spécifiant le nombre de points par unité de variable
            ''' </summary>
            ''' <remarks></remarks>
            DensiteDePoint
            ''' <summary>
            ''' On spécifie que 1 point équivant a N unités de variable
            ''' </summary>
            ''' <remarks></remarks>
            UnPointEgalN
        End Enum

        ''' <summary>
        ''' Variable décrite par le diagramme
        ''' </summary>
        ''' <remarks></remarks>
        Public Var As Base.Variables.MyVariable

        ''' <summary>
        ''' Liste des variables/critères dont on distingue la somme et sur lesquals sont construits les diagrammes (Disques, Batons, Secteurs).
        ''' </summary>
        ''' <remarks></remarks>
        Public Vars As Base.Variables.MyVariables

        ''' <summary>
        ''' Calcul de la Somme des Variables du graph
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Function GetSomme() As Double
            ' Adds every numeric variable of Vars. A value of "," counts as empty and is skipped,
            ' and non-numeric variables add nothing. With values 10, 30 and 60 the sum is 100.
            Dim Somme As Double = 0
            For i As Integer = 0 To Vars.Count - 1
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(Vars(i).mType) Then
                    If Vars(i).Valeur = "," Then
                    Else
                        ' Valeur is text here, so it is converted to Double at run time. Text that
                        ' does not parse as a number throws instead of being skipped.
                        Somme += Vars(i).Valeur
                    End If
                End If
            Next
            Return Somme
        End Function

        ''' <summary>
        ''' Valeur numérique de la variable passée en paramètre
        ''' </summary>
        ''' <param name="V">Variable dont on veut la valeur</param>
        ''' <returns>La valeur de la variable, 0 si elle n'est pas numérique ou non renseignée</returns>
        ''' <remarks></remarks>
        Public Function GetValeur(ByVal V As Base.Variables.MyVariable) As Double
            Dim Valeur As Double = 0
            ' AndAlso stops at the type test, so the text of a non-numeric variable is never
            ' checked or converted. Both cases return 0.
            If SELRAZO.Parseur.MyVariable.IsTypeNumeric(V.mType) AndAlso V.Valeur <> "," Then
                Valeur += CDbl(V.Valeur)
            End If
            Return Valeur
        End Function

        ''' <summary>
        ''' Rectangle englobant l'ensemble des cases du diagramme, centré sur l'origine
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCase() As Rectangle
            ' The cell size h is the largest scaled height among Vars, so every cell of the grid
            ' is the same square.
            Dim h As Integer = GetHauteur()
            ' n is the side of the smallest square grid that holds all variables. For 5 variables,
            ' ceil(sqrt(5)) = 3, giving a 3x3 grid.
            Dim n As Integer = CInt(Math.Ceiling(Math.Sqrt(Vars.Count)))
            Dim R As Rectangle
            ' One or two variables fit in a single row. With 2 variables and h = 40 the box is
            ' 80x40. With 5 variables and h = 40 it is 120x120.
            If Vars.Count <= 2 Then
                R = New Rectangle(0, 0, Vars.Count * h, h)
            Else
                R = New Rectangle(0, 0, n * h, n * h)
            End If
            ' This centres the box on the origin, so callers only offset it by the feature
            ' position. A 120x120 box starts at (-60, -60).
            R.Offset(CInt(-R.Width / 2), CInt(-R.Height / 2))
            Return R
        End Function

        ''' <summary>
        ''' Case occupée par la variable d'indice Index dans le rectangle passé en paramètre
        ''' </summary>
        ''' <param name="Index">Indice de la variable</param>
        ''' <param name="R">Rectangle englobant les cases</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCase(ByVal Index As Integer, ByVal R As Rectangle) As Rectangle
            Dim h As Integer = GetHauteur()
            Dim dx, k As Integer
            ' Cells are filled row by row, n per row, starting at R's top-left corner. Vars must
            ' hold at least one variable so that n is at least 1.
            Dim n As Integer = CInt(Math.Ceiling(Math.Sqrt(Vars.Count)))
            dx = 0
            Dim Resultat As Rectangle
            Dim dy As Integer = 0
            k = 0
            ' This walks k up to Index: dx gains h per column and dy gains h per completed row.
            ' With n = 3 and Index = 4 it ends at dx = h, dy = h, which is column 1 of row 1.
            While k <= Index
                For j As Integer = 1 To n
                    k += 1
                    If k > Index Then
                        Exit While
                    End If
                    dx += h
                Next
                dx = 0
                dy += h
            End While
            Resultat = New Rectangle(R.X + dx, R.Y + dy, h, h)
            Return Resultat
        End Function

        ''' <summary>
        ''' Hauteur du diagramme pour la variable du graph
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Function GetHauteurVariable() As Integer
            ' Returns 0 when Var is missing, its value is ",", or the largest maximum is not
            ' positive. The last case also avoids dividing by zero.
            If Var IsNot Nothing Then
                If Var.Valeur <> "," Then
                    Dim Max As Double = GetValeurMax()
                    If Max > 0 Then
                        ' The height is scaled against the largest series maximum of all Vars, so
                        ' every feature shares one scale. A value of 50 with a maximum of 200 and
                        ' HauteurMax 80 gives 20.
                        Dim h As Integer = CInt(CDbl(Var.Valeur) / Max * Var.HauteurMax)
                        Return h
                    End If
                    Return 0
                End If
                Return 0
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Valeur maximale des variables du graph
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetValeurMax() As Double
            ' With no variables, the maximum is 0. The height methods then return 0 because they
            ' require Max > 0.
            If Vars.Count = 0 Then
                Return 0
            End If
            ' This reads each variable's Stat.Max, not its current Valeur, so the scale does not
            ' change from one feature to the next.
            Dim Max As Double = Vars(0).Stat.Max
            For i As Integer = 1 To Vars.Count - 1
                If Vars(i).Stat.Max > Max Then
                    Max = Vars(i).Stat.Max
                End If
            Next
            Return Max
        End Function

        Private Function GetHauteur(ByVal V As Base.Variables.MyVariable) As Integer
            ' This uses the same rule as GetHauteurVariable, but for any variable passed in. CInt
            ' rounds halves to the even integer.
            If V.Valeur <> "," Then
                Dim Max As Double = GetValeurMax()
                If Max > 0 Then
                    Dim h As Integer = CInt(CDbl(V.Valeur) / Max * V.HauteurMax)
                    Return h
                End If
                Return 0
            End If
            Return 0
        End Function

        Private Function GetHauteur() As Integer
            ' Starting at 0 means the result is never negative, and it is 0 for an empty Vars.
            Dim Max As Integer = 0
            For i As Integer = 0 To Vars.Count - 1
                Dim h As Integer = GetHauteur(Vars(i))
                If h > Max Then
                    Max = h
                End If
            Next
            Return Max
        End Function

        Private Function GetHauteurMax(ByVal V As Base.Variables.MyVariable) As Integer
            Return CInt(V.HauteurMax)
        End Function

        Private Function GetHauteurMax() As Integer
            ' This is the largest HauteurMax setting among Vars. The pie diameter depends only on
            ' this, not on the values.
            Dim Max As Integer = 0
            For i As Integer = 0 To Vars.Count - 1
                Dim h As Integer = GetHauteurMax(Vars(i))
                If h > Max Then
                    Max = h
                End If
            Next
            Return Max
        End Function

        Private Function GetLargeurMax(ByVal V As Base.Variables.MyVariable) As Integer
            Return CInt(V.LargeurMax)
        End Function

        Private Function GetLargeurMax() As Integer
            ' This is the largest LargeurMax among Vars. Bar layouts give each variable a slot
            ' this wide.
            Dim Max As Integer = 0
            For i As Integer = 0 To Vars.Count - 1
                Dim l As Integer = GetLargeurMax(Vars(i))
                If l > Max Then
                    Max = l
                End If
            Next
            Return Max
        End Function

        ''' <summary>
        ''' Statistiques IDEM Base
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Stat As MyStat


        ''' <summary>
        ''' Mode de représentation du diagramme
        ''' </summary>
        ''' <remarks></remarks>
        Public mType As TypeDiagramme = TypeDiagramme.Batons

        ''' <summary>
        ''' Position relative du diagramme
        ''' </summary>
        ''' <remarks></remarks>
        Public mPositionRelative As New Point

        ''' <summary>
        ''' Position spécifique calculée à partir de la position relative et 
        ''' de la position absolue sur la carte
        ''' </summary>
        ''' <remarks></remarks>
        Public mPositionTemporaire As New Point

        ''' <summary>
        ''' La cartographie dans laquelle se trouvent les diagrammes
        ''' </summary>
        ''' <remarks></remarks>
        <NonSerialized()> <NonSerialisable()> Public oC As MyCartes

        ''' <summary>
        ''' Rectangle définissant le symbole du graph
        ''' </summary>
        ''' <remarks></remarks>
        Public mRGraph As New Rectangle

        ''' <summary>
        ''' DrawSecteur and DrawSecteurDesign fill this field before they read it. It is not
        ''' serialized, and Clone does not copy it.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public Somme As Double

        Public Bounds As New MyRectangleF
        Public Bound As New MyRectangleF

        ''' <summary>
        ''' Constructeur par défaut
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub

        Public Sub CalculPtsNuageDePoints(ByVal V As MyVariable, ByVal C As MyCarte)
            ' An empty value leaves V.mDiag.mPts holding whatever points it held before.
            If V.Valeur = "," Then Exit Sub
            ' The map path is rebuilt first because GetMajeurPath below reads C.mPath.
            C.mPath = C.GetPath()
            If Vars.Count = 0 Then
                Dim nPts As Integer
                If V.mDiag.mTypeDeSemi = TypeDeSemiDePoint.UnPointEgalN Then
                    ' If mTypeDeSemi matches neither case, nPts stays 0.
                    nPts = CInt(V.GetDouble / V.mDiag.mDensite)
                ElseIf V.mDiag.mTypeDeSemi = TypeDeSemiDePoint.DensiteDePoint Then
                    nPts = CInt(V.mDiag.mDensite * V.GetDouble / V.Stat.Max)
                End If
                V.mDiag.mPts = GetPointsInPath(nPts, C.GetMajeurPath(C.mPath))
            Else
                Dim nPts As Integer
                If V.mDiag.mTypeDeSemi = TypeDeSemiDePoint.UnPointEgalN Then
                    ' One point stands for mDensite units. A value of 1000 with mDensite 100 gives
                    ' 10 points.
                    nPts = CInt(V.GetDouble / V.mDiag.mDensite)
                ElseIf V.mDiag.mTypeDeSemi = TypeDeSemiDePoint.DensiteDePoint Then
                    ' The count is scaled by the largest series maximum. A value of 50 with
                    ' mDensite 200 and a maximum of 100 gives 100 points.
                    nPts = CInt(V.GetDouble * V.mDiag.mDensite / GetValeurMax())
                End If
                V.mDiag.mPts = GetPointsInPath(nPts, C.GetMajeurPath(C.mPath))
            End If
        End Sub
        ''' <summary>
        ''' Returns True when a box the size of Var.PuceSemi centred on Pt overlaps such a box
        ''' centred on any point of Pts. An empty Pts gives False.
        ''' </summary>
        Private Function PtExiste(ByVal Pts() As Point, ByVal Pt As Point) As Boolean
            For Each Pt2 As Point In Pts
                Dim R1 As New RectangleF(Pt2.X - Var.PuceSemi.Bounds.Width / 2, Pt2.Y - Var.PuceSemi.Bounds.Height / 2, Var.PuceSemi.Bounds.Width, Var.PuceSemi.Bounds.Height)
                Dim R2 As New RectangleF(Pt.X - Var.PuceSemi.Bounds.Width / 2, Pt.Y - Var.PuceSemi.Bounds.Height / 2, Var.PuceSemi.Bounds.Width, Var.PuceSemi.Bounds.Height)
                If R1.IntersectsWith(R2) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Dessine le diagramme sur la carte
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel effectuer le tracé</param>
        ''' <param name="C">Cartographie dans laquelle se trouve le diagramme</param>
        ''' <remarks></remarks>
        Public Sub Draw(ByVal g As Graphics, ByVal C As MyCarte)
            g.SmoothingMode = SmoothingMode.HighQuality
            ' Vars is replaced on every call, and each variable's Valeur is loaded from this map's
            ' row in the parent's table. Any Vars set before the call is overwritten.
            Vars = C.oParent.Vars.GetVarsSup
            For i = 0 To Vars.Count - 1
                Vars(i).Valeur = C.oParent.TaSELRAZO.Cell(C.IndexPostionDansFichier, C.oParent.TaSELRAZO.IndiceVar(Vars(i).Nom))
            Next
            ' Var must be looked up again by name in the new list so it carries the value just
            ' loaded. Var must already be set, and its name must be present.
            Var = Vars.Variable(Var.Nom)
            ' The cloud points must be computed before drawing, because DrawNuage only reads
            ' Var.mDiag.mPts.
            If mType = TypeDiagramme.NuageDePoints Then
                CalculPtsNuageDePoints(Var, C)
            End If
            '=================
            Bound = C.GetBoundsMajeur(C.GetPath)
            ' The diagram is centred on the bounds of the major path. With X = 100 and Width = 50,
            ' cx is 125.
            Dim cx As Integer = CInt(Bound.X + Bound.Width / 2)
            Dim cy As Integer = CInt(Bound.Y + Bound.Height / 2)
            Select Case mType
                Case TypeDiagramme.NuageDePoints
                    DrawNuage(g, C)
                Case Else
                    Draw(g, cx, cy)
            End Select
        End Sub
        ''' <summary>
        ''' Dessine le diagramme sur la carte
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel effectue le tracé</param>
        ''' <param name="V">Couche à laquelle appartient le diagramme</param>
        ''' <remarks></remarks>
        Public Sub Draw(ByVal g As Graphics, ByVal V As MyVille)
            g.SmoothingMode = SmoothingMode.HighQuality
            ' Dot clouds are only drawn for map areas, so every other layer type returns without
            ' drawing anything.
            If mType = TypeDiagramme.NuageDePoints Then
                Exit Sub
            End If
            Vars = V.GetVarsSup
            Var = Vars.Variable(Var.Nom)
            '========================================================================
            If V.oVs.mInterval.Count > 0 Then
                Var.mBack = CType(V.Puce.mPuce.mBack.Clone, MyPathBackground)
            End If
            '=================
            Draw(g, CInt(V.Coord.X), CInt(V.Coord.Y))
        End Sub
        ''' <summary>
        ''' Dessine le diagramme sur la carte
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel effectuer le traage</param>
        ''' <param name="F">Couche à laquelle appartient le diagramme</param>
        ''' <remarks></remarks>
        Public Sub Draw(ByVal g As Graphics, ByVal F As MyFlu)
            g.SmoothingMode = SmoothingMode.HighQuality
            If mType = TypeDiagramme.NuageDePoints Then
                Exit Sub
            End If
            Vars = F.GetVarsSup
            Var = Vars.Variable(Var.Nom)
            '========================================================================
            If F.oFs.mInterval.Count > 0 Then
                Var.mBack = CType(F.mBack.Clone, MyPathBackground)
            End If
            '=================
            '========================================================================
            Dim rr As RectangleF = F.GetBounds()
            Dim cx As Integer = CInt(rr.X + rr.Width / 2)
            Dim cy As Integer = CInt(rr.Y + rr.Height / 2)
            Draw(g, cx, cy)
        End Sub
        ''' <summary>
        ''' Dessine le diagramme sur la carte
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel effectuer le tracé</param>
        ''' <param name="P">Couche à laquelle appartient le diagramme</param>
        ''' <remarks></remarks>
        Public Sub Draw(ByVal g As Graphics, ByVal P As MyPolygone)
            g.SmoothingMode = SmoothingMode.HighQuality
            If mType = TypeDiagramme.NuageDePoints Then
                Exit Sub
            End If
            Vars = P.GetVarsSup
            Var = Vars.Variable(Var.Nom)
            '==================================================
            Dim rr As MyRectangleF = P.GetBounds()
            Dim cx As Integer = CInt(rr.X + rr.Width / 2)
            Dim cy As Integer = CInt(rr.Y + rr.Height / 2)
            Draw(g, cx, cy)
        End Sub
        ''' <summary>
        ''' Dessine le diagramme sur la carte
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel effectuer le tracé</param>
        ''' <param name="P">Couche à laquelle appartient le diagramme</param>
        ''' <remarks></remarks>
        Public Sub Draw(ByVal g As Graphics, ByVal P As MyCercle)
            g.SmoothingMode = SmoothingMode.HighQuality
            If mType = TypeDiagramme.NuageDePoints Then
                Exit Sub
            End If
            Vars = P.GetVarsSup
            Var = Vars.Variable(Var.Nom)
            '==================================================
            Draw(g, CInt(P.Coord.X), CInt(P.Coord.Y))
        End Sub
        ''' <summary>
        ''' Dessine le diagramme sur la carte
        ''' </summary>
        ''' <param name="g">ContextE graphique sur lequel effectuer le tracé</param>
        ''' <param name="R">Couche à laquelle appartient le diagramme</param>
        ''' <remarks></remarks>
        Public Sub Draw(ByVal g As Graphics, ByVal R As MyReseau)
            g.SmoothingMode = SmoothingMode.HighQuality
            If mType = TypeDiagramme.NuageDePoints Then
                Exit Sub
            End If
            Vars = R.GetVarsSup
            Var = Vars.Variable(Var.Nom)
            '==================================================
            Dim Center As MyTriPoint = R.GetPointMilieu()
            Draw(g, CInt(Center.X), CInt(Center.Y))
        End Sub
        ''' <summary>
        ''' Dessine le Diagramme Echelonne à la position Absolue+Relative
        ''' en présumant que toutes les composantes du Diagramme portent la même échelle,
        ''' (Barres dans le même système). à utiliser TRES PROPREMENT
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel effectuer le tracé</param>
        ''' <remarks></remarks>
        Public Sub Draw(ByVal g As Graphics)
            '2 Problèmes:
            'Le paramètre STep, et à un AutreNiveau le Nombre TOTAL de Cas à Représenter
            'à utiliser TRES PROPREMENT
            Dim Index As Integer = Vars.IndiceVariable(Var.Nom)
            ' Bars sit side by side, each in a slot of the largest width, and the group is centred
            ' on the position.
            Dim Width As Integer = GetLargeurMax() * Vars.Count
            Dim xT As Integer = mPositionTemporaire.X
            Dim yT As Integer = mPositionTemporaire.Y
            ' The drawing position is the temporary position plus the relative offset.
            xT += mPositionRelative.X
            yT += mPositionRelative.Y
            Select Case mType
                Case TypeDiagramme.Batons
                    ' For 3 variables with a width of 10, Width is 30, and variable 1 starts at x
                    ' - 15 + 10 = x - 5.
                    xT = CInt(xT - Width / 2 + Index * GetLargeurMax())
                    DrawBarre(g, xT, yT)
                Case TypeDiagramme.Disques
                    DrawDisque(g, xT, yT)
                Case TypeDiagramme.Secteurs
                    DrawSecteur(g, xT, yT)
                Case TypeDiagramme.SecteursAffrontes
                    DrawSecteurAffrontes(g, xT, yT)
                ' NuageDePoints and Icones draw nothing through this method.
                Case TypeDiagramme.NuageDePoints
                Case TypeDiagramme.Icones
                Case TypeDiagramme.Symboles
                    DrawSymboles(g, xT, yT)
            End Select
        End Sub

        ''' <summary>
        ''' Dessine le symbole associé à la variable en fonction des rectangles passés en paramètres
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="R">Rectangle contenant le symbole</param>
        ''' <remarks></remarks>
        Public Sub DrawSymboles(ByVal g As Graphics, ByVal R As Rectangle)
            If Var Is Nothing Then Exit Sub
            If Var.mSymbol Is Nothing Then Exit Sub
            ' CombineMode.Union adds R to the clip region already on g. The region is not reset
            ' here, so it stays on g after return and grows with each call.
            g.SetClip(R, CombineMode.Union)
            Dim R2 As New RectangleF(R.X, R.Y, R.Width, R.Height)
            Var.mSymbol.Draw(g, R2, SmoothingMode.HighQuality)
        End Sub
        ''' <summary>
        ''' Dessine le symbole sur la carte à la position relative
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="x">Abscisse du symbole</param>
        ''' <param name="y">Ordonnée du symbole</param>
        ''' <remarks></remarks>
        Public Sub DrawSymboles(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            If Var.mSymbol Is Nothing Then Exit Sub
            ' trans is an Object, so the multiplications below are resolved at run time. It scales
            ' setting sizes to the current map drawing.
            Dim trans As Object = oC.GetTransformRapportTrait
            Dim i As Integer = Vars.IndiceVariable(Var.Nom)
            Dim h As Integer = CInt(GetHauteur(Var) * trans)
            Dim R As Rectangle
            ' A free position centres an h-sized square on PositionLibre, scaled, plus (x, y).
            ' Otherwise the variable's grid cell is scaled and offset.
            If Var.IsPositionLibre Then
                R = New Rectangle(CInt(-h / 2 + Var.PositionLibre.X * trans + x), CInt(-h / 2 + Var.PositionLibre.Y * trans + y), h, h)
            Else
                R = GetCase(i, GetCase)
                R = New Rectangle(CInt(R.X * trans), CInt(R.Y * trans), CInt(R.Width * trans), CInt(R.Height * trans))
                R.Offset(x, y)
                ' The h-sized square is centred inside its cell. A 40-wide cell with h = 20 is
                ' inset by 10 on each side.
                R = New Rectangle(CInt(R.X + (R.Width - h) / 2), CInt(R.Y + (R.Height - h) / 2), h, h)
            End If
            mRGraph = R
            DrawSymboles(g, R)
        End Sub
        ''' <summary>
        ''' Dessine le symbole via la méthode DrawSymbole pour le designeer
        ''' càd sans transformation et en appliquant directement le bmp
        ''' </summary>
        ''' <param name="g">Graphics</param>
        ''' <param name="x">coordonnée x du centre du puchage</param>
        ''' <param name="y">coordonnée y du centre du puchage</param>
        ''' <remarks>ne peut se mettre à jour lors des zoom</remarks>
        Public Sub DrawSymbolesDesign(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            ' This matches DrawSymboles(g, x, y) with no scaling by trans, so the size does not
            ' follow the zoom.
            If Var.mSymbol Is Nothing Then Exit Sub
            Dim i As Integer = Vars.IndiceVariable(Var.Nom)
            Dim h As Integer = CInt(GetHauteur(Var))
            Dim R As Rectangle
            If Var.IsPositionLibre Then
                R = New Rectangle(CInt(-h / 2 + Var.PositionLibre.X + x), CInt(-h / 2 + Var.PositionLibre.Y + y), h, h)
            Else
                R = GetCase(i, GetCase)
                R = New Rectangle(R.X, R.Y, R.Width, R.Height)
                R.Offset(x, y)
                R = New Rectangle(CInt(R.X + (R.Width - h) / 2), CInt(R.Y + (R.Height - h) / 2), h, h)
            End If
            mRGraph = R
            DrawSymboles(g, R)

        End Sub
        ''' <summary>
        ''' Dessine la barre dans le rectangle passé en paramètre. Variable doit être définie.
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel effectuer le tracé</param>
        ''' <param name="R">Rectangle contenant la barre</param>
        ''' <remarks>La variable doit être définie</remarks>
        Public Sub DrawBarre(ByVal g As Graphics, ByVal R As Rectangle)
            ' The clip is added to the region already on g and is not reset here.
            g.SetClip(R, CombineMode.Union)
            Dim p As New Drawing2D.GraphicsPath
            p.AddRectangle(R)
            p.CloseFigure()
            Var.mBack.Back.Draw(g, p)
            Var.mBack.Bord.Draw(g, p, True)
            p.Dispose()
        End Sub
        ''' <summary>
        ''' Dessine la barre à partir de ses coordonnées relatives
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel effectuer le tracé</param>
        ''' <param name="x">Abscisse du point de base de la barre</param>
        ''' <param name="y">Ordonnée du point de base de la barre</param>
        ''' <remarks></remarks>
        Public Sub DrawBarre(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            ' y is the base of the bar, and the bar grows upward by h times trans. With h = 20 and
            ' trans = 1.5, the top is at y - 30.
            Dim trans As Object = oC.GetTransformRapportTrait()
            ' h is rounded to an integer before scaling by trans, so the bar height is rounded
            ' twice.
            Dim h As Integer = CInt(GetHauteur(Var))
            Dim R As New Rectangle(x, CInt(y - h * trans), CInt(GetLargeurMax(Var) * trans), CInt(h * trans))
            mRGraph = R
            DrawBarre(g, R)
        End Sub
        ''' <summary>
        ''' Dessine la barre à partir de ses coordonnées relatives
        ''' Version pour le design d'objets
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel effectuer le tracé</param>
        ''' <param name="x">Abscisse du point de base de la barre</param>
        ''' <param name="y">Ordonnée du point de base de la barre</param>
        ''' <remarks></remarks>
        Public Sub DrawBarreDesign(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            ' This works like DrawBarre(g, x, y) without trans: the top is at y - h.
            Dim h As Integer = GetHauteur(Var)
            Dim R As New Rectangle(x, y - h, GetLargeurMax(Var), h)
            mRGraph = R
            DrawBarre(g, R)
        End Sub
        Public Sub DrawDisque(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim trans As Object = oC.GetTransformRapportTrait
            Dim i As Integer = Vars.IndiceVariable(Var.Nom)
            ' The disk diameter follows this variable's own scaled height, so disks in one grid
            ' can differ in size.
            Dim h As Integer = CInt(GetHauteur(Var) * trans)
            Dim R As Rectangle
            If Var.IsPositionLibre Then
                R = New Rectangle(CInt(-h / 2 + Var.PositionLibre.X * trans + x), CInt(-h / 2 + Var.PositionLibre.Y * trans + y), h, h)
            Else
                R = GetCase(i, GetCase)
                R = New Rectangle(CInt(R.X * trans), CInt(R.Y * trans), CInt(R.Width * trans), CInt(R.Height * trans))
                R.Offset(x, y)
                R = New Rectangle(CInt(R.X + (R.Width - h) / 2), CInt(R.Y + (R.Height - h) / 2), h, h)
            End If
            mRGraph = R
            DrawDisque(g, R)
        End Sub
        ''' <summary>
        ''' Dessine le disque associé à la variable dans le rectangle passé en paramètres
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="x">Abscisse du centre du disque</param>
        ''' <param name="y">Ordonnée du centre du disque</param>
        ''' <remarks></remarks>
        Public Sub DrawDisqueDesign(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim i As Integer = Vars.IndiceVariable(Var.Nom)
            Dim h As Integer = CInt(GetHauteur(Var))
            Dim R As Rectangle
            If Var.IsPositionLibre Then
                R = New Rectangle(CInt(-h / 2 + Var.PositionLibre.X + x), CInt(-h / 2 + Var.PositionLibre.Y + y), h, h)
            Else
                R = GetCase(i, GetCase)
                R = New Rectangle(R.X, R.Y, R.Width, R.Height)
                R.Offset(x, y)
                R = New Rectangle(CInt(R.X + (R.Width - h) / 2), CInt(R.Y + (R.Height - h) / 2), h, h)
            End If
            mRGraph = R
            DrawDisque(g, R)
        End Sub
        ''' <summary>
        ''' The clip is added to the region already on g and is not reset here.
        ''' </summary>
        Public Sub DrawDisque(ByVal g As Graphics, ByVal R As Rectangle)
            g.SetClip(R, CombineMode.Union)
            Var.mBack.Back.DrawDisque(g, R)
            Var.mBack.Bord.DrawDisque(g, R)
        End Sub
        ''' <summary>
        ''' Dessine le diagramme en secteurs dans le rectangle passé en paramètres
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="x">Abscisse du centre du secteur</param>
        ''' <param name="y">Ordonnée du centre du secteur</param>
        ''' <remarks></remarks>
        Public Sub DrawSecteur(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim trans As Object = oC.GetTransformRapportTrait
            Dim i As Integer = Vars.IndiceVariable(Var.Nom)
            Dim Width As Integer
            ' Every sector of a feature shares one circle, whose diameter is the largest
            ' HauteurMax scaled by trans. When that is not positive, nothing is drawn and mRGraph
            ' is left unchanged.
            Width = CInt(GetHauteurMax() * trans)
            If Width <= 0 Then Exit Sub
            Dim Angle1 As Single = 0
            Dim Angle2 As Single = 0
            Dim R As Rectangle = New Rectangle(CInt(x - Width / 2), CInt(y - Width / 2), Width, Width)
            mRGraph = R
            Somme = GetSomme()
            ' Angle1 is the sum of the shares of all earlier variables, and Angle2 is this
            ' variable's share. With values 10, 30 and 60, variable 1 starts at 36 degrees and
            ' sweeps 108.
            For j As Integer = 0 To i
                Dim Add As Double
                ' When the sum is not positive, both angles stay 0.
                If Somme > 0 Then
                    Add = GetValeur(Vars(j))
                    Angle2 = CSng(GetValeur(Vars(j)) / Somme * 360)
                    If j = i Then
                        Exit For
                    End If
                    Angle1 = Angle1 + Angle2
                End If
            Next
            DrawSecteur(g, R, Angle1, Angle2)
        End Sub
        ''' <summary>
        ''' Dessine le diagramme en secteurs dans le rectangle passé en paramètres
        ''' (version design)
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="x">Abscisse du centre du secteur</param>
        ''' <param name="y">Ordonnée du centre du secteur</param>
        ''' <remarks></remarks>
        Public Sub DrawSecteurDesign(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim i As Integer = Vars.IndiceVariable(Var.Nom)
            Dim Width As Integer
            Width = GetHauteurMax()
            If Width <= 0 Then Exit Sub
            Dim Angle1 As Single = 0
            Dim Angle2 As Single = 0
            Dim R As Rectangle = New Rectangle(CInt(x - Width / 2), CInt(y - Width / 2), Width, Width)
            mRGraph = R
            ' The sum is recomputed here, as in DrawSecteur, so a new or cloned instance draws
            ' its sector as well.
            Somme = GetSomme()
            For j As Integer = 0 To i
                Dim Add As Double
                If Somme > 0 Then
                    Add = GetValeur(Vars(j))
                    Angle2 = CSng(GetValeur(Vars(j)) / Somme * 360)
                    If j = i Then
                        Exit For
                    End If
                    Angle1 = Angle1 + Angle2
                End If
            Next
            DrawSecteur(g, R, Angle1, Angle2)
        End Sub
        ''' <summary>
        ''' Dessine le rectangles passé en paramètre avec la variable du graph
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="R">Rectangle contenant le secteur à dessiner</param>
        ''' <param name="Angle1">Angle1 premier angle de la variable</param>
        ''' <param name="Angle2">Angle2 angle du secteur à dessiner</param>
        ''' <remarks>DrawSecteur(g, x, y)</remarks>
        Public Sub DrawSecteur(ByVal g As Graphics, ByVal R As Rectangle, ByVal Angle1 As Single, ByVal Angle2 As Single)
            g.SetClip(R, CombineMode.Union)
            ' The angles are negated because GDI+ measures them clockwise with y pointing down, so
            ' the sectors run counterclockwise on screen.
            Var.mBack.Back.DrawPie(g, R, -Angle1, -Angle2)
            Var.mBack.Bord.DrawPie(g, R, -Angle1, -Angle2)
        End Sub
        ''' <summary>
        ''' Dessine la variable en mode secteurs affrontés dans le rectangle passé en paramètre
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="x">Abscisse du centre du secteur affronté ou de la variable</param>
        ''' <param name="y">Ordonnée du centre du secteur affronté ou de la variable</param>
        ''' <remarks></remarks>
        Public Sub DrawSecteurAffrontes(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim trans As Object = oC.GetTransformRapportTrait
            Dim i As Integer = Vars.IndiceVariable(Var.Nom)
            ' The circle diameter follows this variable's scaled height. When that is not
            ' positive, nothing is drawn.
            Dim w As Integer = CInt(GetHauteur(Var) * trans)
            If w <= 0 Then Exit Sub
            Dim Somme As Double = GetSomme()
            Dim R As Rectangle = New Rectangle(CInt(x - w / 2), CInt(y - w / 2), w, w)
            mRGraph = R
            ' Each variable gets an equal slice of 360 / Vars.Count degrees, placed in index
            ' order. With 4 variables, index 2 starts at 180 and sweeps 90.
            Dim Angle1 As Single = CSng(i * 360 / Vars.Count)
            Dim Angle2 As Single = CSng(360 / Vars.Count)
            DrawSecteurAffrontes(g, R, Angle1, Angle2)
        End Sub
        ''' <summary>
        ''' Dessine la variable en mode secteurs affrontés dans le rectangle passé en paramètre
        ''' (version design)
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="x">Abscisse du centre du secteur affronté ou de la variable</param>
        ''' <param name="y">Ordonnée du centre du secteur affronté ou de la variable</param>
        ''' <remarks></remarks>
        Public Sub DrawSecteurAffrontesDesign(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Dim i As Integer = Vars.IndiceVariable(Var.Nom)
            Dim w As Integer = GetHauteur(Var)
            If w <= 0 Then Exit Sub
            Dim Somme As Double = GetSomme()
            Dim R As Rectangle = New Rectangle(CInt(x - w / 2), CInt(y - w / 2), w, w)
            mRGraph = R
            Dim Angle1 As Single = CSng(i * 360 / Vars.Count)
            Dim Angle2 As Single = CSng(360 / Vars.Count)
            DrawSecteurAffrontes(g, R, Angle1, Angle2)
        End Sub
        ''' <summary>
        ''' Dessine la variable en mode secteurs affrontés dans le rectangle passé en paramètre
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="R">Rectangle contenant le secteur affronté </param>
        ''' <param name="Angle1">Angle1 premier angle du secteur affronté à dessiner</param>
        ''' <param name="Angle2">Angle2 angle du secteur  affronté à dessiner</param>
        ''' <remarks></remarks>
        Public Sub DrawSecteurAffrontes(ByVal g As Graphics, ByVal R As Rectangle, ByVal Angle1 As Single, ByVal Angle2 As Single)
            g.SetClip(R, CombineMode.Union)
            Var.mBack.Back.DrawPie(g, R, -Angle1, -Angle2)
            Var.mBack.Bord.DrawPie(g, R, -Angle1, -Angle2)
        End Sub
        ''' <summary>
        ''' Dessine le nuage de points dans les contours de la carte (Généralement on donne le largecontour)
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="C">Carte à laquelle appartient le diagramme</param>
        ''' <remarks></remarks>
        Public Sub DrawNuage(ByVal g As Graphics, ByVal C As MyCarte)
            ' The map outline is filled first so the points are drawn over it.
            If Var.mBack.Back.IsBack Then
                C.mPath = C.GetPath
                For Each p As Drawing2D.GraphicsPath In C.mPath
                    If p IsNot Nothing Then Var.mBack.Back.Draw(g, p)
                Next
            End If
            If IsNothing(Var.mDiag.mPts) Then Exit Sub
            ' The loop starts at 1, so the first generated point is never drawn.
            For j As Integer = 1 To Var.mDiag.mPts.Length - 1
                If Var.mDiag.mIsLegend Then
                    ' In legend mode, the bullet takes the map background's properties before each
                    ' point is drawn.
                    Var.PuceSemi.mBack.GetProprietesFromBackground(C.mBack)
                    DrawPoint(g, Var.mDiag.mPts(j).X, Var.mDiag.mPts(j).Y)
                Else
                    DrawPoint(g, Var.mDiag.mPts(j).X, Var.mDiag.mPts(j).Y)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Dessine le point aux coordonnées absolues
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="x">Abscisse du point à tracer</param>
        ''' <param name="y">Ordonnée du point à tracer</param>
        ''' <remarks></remarks>
        Public Sub DrawPoint(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            Var.PuceSemi.Draw(g, x, y)
        End Sub

        Public Sub DrawLegendePoint(ByVal g As Graphics, ByVal R As Rectangle)
            Dim p As New Drawing2D.GraphicsPath
            p.AddRectangle(R)
            ' Four points are requested, and index 0 is skipped, so at most three are drawn.
            Dim Pts() As Point = GetPointsInPath(4, p)
            For j As Integer = 1 To Pts.Length - 1 ' J = 1 Pour Eviter les problèmes au changement de branche du chemin
                DrawPoint(g, Pts(j).X, Pts(j).Y)
            Next
            p.Dispose()
        End Sub

        ''' <summary>
        ''' Indique si le point de coordonnées absolues (x;y) est 
        ''' dans le diagramme
        ''' </summary>
        ''' <param name="x">Abscisse du point à tester</param>
        ''' <param name="y">Ordonnée du point à tester</param>
        ''' <returns>Vrai si le point de coordonnées (x;y) est dans le diagramme</returns>
        ''' <remarks></remarks>
        Public Function IsOnDiagramme(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim i As Integer = Vars.IndiceVariable(Var.Nom)
            Dim h As Integer = CInt(GetHauteur(Var))
            Dim R As Rectangle
            If Var.IsPositionLibre Then
                R = New Rectangle(CInt(-h / 2 + Var.PositionLibre.X), CInt(-h / 2 + Var.PositionLibre.Y), h, h)
            Else
                R = GetCase(i, GetCase)
                R = New Rectangle(CInt(R.X + (R.Width - h) / 2), CInt(R.Y + (R.Height - h) / 2), h, h)
            End If

            If R.Contains(x, y) Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Trace la légende du graph dans le rectangle passé en paramètre
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel tracer</param>
        ''' <param name="R2">Rectangle contenant le diagramme à tracer</param>
        ''' <remarks></remarks>
        Public Sub DrawLegende(ByVal g As Graphics, ByVal R2 As RectangleF)
            ' Without oC, the legend draws nothing, even for the shapes that do not use it.
            If oC Is Nothing Then Exit Sub
            Dim r As Rectangle = Rectangle.Round(R2)
            Select Case mType
                Case TypeDiagramme.Batons
                    Me.DrawBarre(g, r)
                Case TypeDiagramme.Disques
                    Me.DrawDisque(g, r)
                Case TypeDiagramme.Secteurs
                    ' The legend shows fixed sample angles, not data: 270 degrees for pies and 135
                    ' for opposed sectors.
                    Me.DrawSecteur(g, r, 0, 270)
                Case TypeDiagramme.SecteursAffrontes
                    Me.DrawSecteurAffrontes(g, r, 0, 135)
                Case TypeDiagramme.NuageDePoints
                    DrawLegendePoint(g, r)
                Case TypeDiagramme.Icones
                Case TypeDiagramme.Symboles
                    DrawSymboles(g, r)
            End Select
        End Sub

        ''' <summary>
        ''' Dessine la barre dans le rectangle passé en paramètre
        ''' Version utilisée pour le dessin de l'image du graph
        ''' </summary>
        ''' <param name="g">Contexte graphique sur lequel dessiner</param>
        ''' <param name="x">Abscisse du point à partir duquel dessiner la barre</param>
        ''' <param name="y">Ordonnée du point à partir duquel dessiner la barre</param>
        ''' <param name="H">Hauteur de la barre à dessiner</param>
        ''' <param name="F">Objet de type font</param>
        ''' <param name="ColText">Couleur du texte à dessiner</param>
        ''' <param name="St">Chaîne de caractères à dessiner</param>
        ''' <remarks></remarks>
        Public Sub DrawBarreLegende(ByVal g As Graphics, ByVal F As Font, ByVal ColText As Color, ByVal H As Integer, ByVal St As String, ByVal x As Integer, ByVal y As Integer)
            ' The bar has height H, with no scaling or trans, and its base is at y.
            Dim r As New Rectangle(x, CInt(y - H), GetLargeurMax(Var), H)
            mRGraph = r
            Dim p As New Drawing2D.GraphicsPath
            p.AddRectangle(r)
            Var.mBack.Back.Draw(g, p)
            Var.mBack.Bord.Draw(g, p, True)
            p.Dispose()
            '-----------------------------
            Dim S As SizeF = g.MeasureString(St, F)
            ' The label box sits S.Height above the bar top.
            Dim R2 As New RectangleF(r.X, r.Y - S.Height, S.Width, S.Height)
            '-------------
            Dim RV As New RectangleF(0, 0, S.Width, S.Height)
            ' Rotating by -90 around the box corner makes the text read from bottom to top,
            ' starting at that corner.
            g.TranslateTransform(R2.X, R2.Y)
            g.RotateTransform(-90)
            Dim sb As New SolidBrush(ColText)
            g.DrawString(St, F, sb, RV)
            sb.Dispose()
            ' The rotation is undone before the translation, in reverse order, so g ends with the
            ' transform it had on entry.
            g.RotateTransform(90)
            g.TranslateTransform(-R2.X, -R2.Y)
        End Sub

        ''' <summary>
        ''' Clone un diagramme
        ''' </summary>
        ''' <returns>Retourne un clone du diagramme</returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Points and rectangles are structures, so assigning them copies them. oC, Somme,
            ' Bound and Bounds are not carried over, so oC must be set on the clone before the
            ' drawing methods that read it are called.
            Dim g As New MyGraph
            g.mType = mType
            ' Var and Vars must be set, or cloning fails.
            g.Var = DirectCast(Var.Clone(), MyVariable)
            g.Vars = DirectCast(Vars.Clone(), MyVariables)
            If Stat IsNot Nothing Then g.Stat = DirectCast(Stat.Clone, MyStat)
            g.mPositionRelative = mPositionRelative
            g.mPositionTemporaire = mPositionTemporaire
            g.mRGraph = mRGraph
            Return CType(g, Object)
        End Function

        ''' <summary>
        ''' Clone un diagramme sans prendre en compte les positions relatives et temporaire
        ''' </summary>
        ''' <returns>Retourne un clone du diagramme</returns>
        ''' <remarks></remarks>
        Public Function CloneSansPositions() As Object
            ' This works like Clone, but the positions and mRGraph keep their defaults.
            Dim g As New MyGraph
            g.mType = mType
            g.Var = DirectCast(Var.Clone(), MyVariable)
            g.Vars = DirectCast(Vars.Clone(), MyVariables)
            If Stat IsNot Nothing Then g.Stat = DirectCast(Stat.Clone, MyStat)
            Return CType(g, Object)
        End Function

        ''' <summary>
        ''' Libère la mémoire du diagramme
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' Var and Vars must be set before disposal. Stat may be Nothing.
            Var.Dispose()
            Vars.Dispose()
            If Stat IsNot Nothing Then
                Stat.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Constructeur utilisé pour la sérialisation
        ''' </summary>
        ''' <param name="info">Objet serializationinfo</param>
        ''' <param name="context">Objet streamingcontext</param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Calling Me.New first runs the field initializers, which set mType to Batons and
            ' create new points and rectangles, before SetValues fills values from info. oC and
            ' Somme are not serialized, so they come back as Nothing and 0.
            Me.New()
            Serialisation.MySerialiseur.SetValues(Me, info)
        End Sub
        ''' <summary>
        ''' Récupère les informations décrivant un diagramme
        ''' </summary>
        ''' <param name="info">Informations de sérialisation à remplir</param>
        ''' <param name="context">Contexte streaming source et destination</param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            Serialisation.MySerialiseur.GetValues(Me, info)
        End Sub

    End Class

End Namespace
