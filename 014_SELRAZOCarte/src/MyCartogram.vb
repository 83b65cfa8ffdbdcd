' Turns a map or polygon layer into a cartogram: each zone gets a weight from a column of its
' attribute table and, in the Dorling mode, becomes a circle whose area is proportional to that
' weight. The constructor loads the weights and the zone outlines. Execute then runs SetVoisins to
' find neighbours, shared borders and scaled radii, CartogramDorling to move the circle centres by
' pushing overlapping circles apart and pulling separated neighbours together, and
' SetCerclesDorling to save the circles as a new layer. Positions, radii and neighbour lists are
' shared fields indexed by zone order. The Dougenik mode works on cloned outlines instead.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.IO

Imports TypeDeParent = Selrazo.Carte.Fonctions.TypeDeParent
Imports TypeDeProjection = Selrazo.Carte.Fonctions.MyProjection.TypeDeProjection
Imports TypeAnchor = Selrazo.Carte.Fonctions.TypeAnchor

Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Fonctions

Imports Selrazo.Parseur

Partial Public Class MyCartogram
    ''' <summary>
    ''' Set only at the very end of the constructor, so any failed check leaves it False and makes
    ''' Execute and SetCerclesDorling do nothing.
    ''' </summary>
    Public IsInit As Boolean = False
    Public mCC As CartesControl
    Public mIA As MyCoucheFactory
    ''' <summary>
    ''' Sliding window of average displacement per zone, one entry per Dorling iteration, used to
    ''' detect convergence.
    ''' </summary>
    Public LastDisplacement As New ArrayList
    Public mWeight As String
    Public Voisins As New ArrayList
    Public Borders As New ArrayList
    ''' <summary>
    ''' Weight of each zone, in the same order as ArrayOp, so the table row at file position k must
    ''' describe the item at file position k.
    ''' </summary>
    Public Poids As ArrayList
    Public PoidsTotal As Double
    ''' <summary>
    ''' Outline of each zone in file position order; the index into this list is the zone number
    ''' used by every other per-zone list.
    ''' </summary>
    Public ArrayOp As New List(Of GeoProjections.MyTriPointArray)
    ''' <summary>
    ''' Independent clones of the outlines, so the Dougenik mode can recompute areas without
    ''' touching ArrayOp.
    ''' </summary>
    Public ArrayOp2 As New List(Of GeoProjections.MyTriPointArray)
    Public Perimetre As ArrayList
    Public Radius As ArrayList
    Public Liste As ArrayList
    ''' <summary>
    ''' Current circle centres, X and Y, starting at the zone centroids and moved on every Dorling
    ''' iteration.
    ''' </summary>
    Public X As ArrayList
    Public Y As ArrayList
    ''' <summary>
    ''' Per-zone velocity, damped by friction and added to the centre on each iteration.
    ''' </summary>
    Public XVector As ArrayList
    Public YVector As ArrayList
    Public Vector As GeoProjections.MyTriPointArray
    Public Vectors As ArrayList
    Public DistanceTotale As Double = 0
    Public RadiusTotal As Double = 0
    Public Scale As Double = 0
    Public Widest As Double = 0
    ''' <summary>
    ''' Node of a two-dimensional search tree; Left and Right hold indexes into Tree, with -1 for no
    ''' child, and ID -1 marks a free node.
    ''' </summary>
    Private Class MyLeaves
        Public ID As Integer
        Public XPos As Double
        Public YPos As Double
        Public Left As Integer
        Public Right As Integer
        Public Sub New()
            ID = -1
            XPos = 0
            YPos = 0
            Left = -1
            Right = -1
        End Sub
    End Class
    Private Class MyLeavesArray
        Inherits ArrayList
        Default Public Property Item(ByVal Index As Integer) As MyLeaves
            Get
                Return CType(MyBase.Item(Index), MyLeaves)
            End Get
            Set(ByVal Value As MyLeaves)
                MyBase.Item(Index) = Value
            End Set
        End Property
        Public Overloads Sub Add(ByVal T As MyLeaves)
            MyBase.Add(T)
        End Sub
    End Class
    ''' <summary>
    ''' Holds exactly one node per zone, so node indexes from AddPoint never go past the zone count.
    ''' </summary>
    Private Tree As MyLeavesArray
    Private end_pointer As Integer = -1
    Private displacement As Double = 0.0
    Private xAttract As Double = 0.0
    Private yAttract As Double = 0.0
    Private xRepel As Double = 0.0
    Private yRepel As Double = 0.0
    Private xTotal As Double = 0.0
    Private yTotal As Double = 0.0
    Private AttractDist As Double = 0.0
    Private RepelDist As Double = 0.0
    ''' <summary>
    ''' Distance to the nearest overlapping circle, used to cap the length of the move of the
    ''' current zone.
    ''' </summary>
    Private Closest As Double = 0.0
    ''' <summary>
    ''' Index of the last entry written to Liste by the current search; -1 means none.
    ''' </summary>
    Private number As Integer = -1
    Private Dist As Double = 0.0
    Private Other As Integer = -1
    Private xd As Double = 0.0
    Private yd As Double = 0.0
    Private overlap As Double = 0.0
    ''' <summary>
    ''' Upper bound on Dorling iterations, also the fixed iteration count of the Dougenik loop.
    ''' </summary>
    Private Const iters As Integer = 15000
    ''' <summary>
    ''' Share of the attraction in the combined move when a circle is also being repelled: 0.6
    ''' repulsion plus 0.4 attraction.
    ''' </summary>
    Private Const ratio As Single = 0.4
    ''' <summary>
    ''' Keeps a quarter of the summed velocity each iteration, which damps oscillation.
    ''' </summary>
    Private Const friction As Single = 0.25

    Enum TypeCartogramme
        Dorling
        Dougenik
    End Enum

    Private mT As TypeCartogramme = TypeCartogramme.Dorling 'Dorling par défaut

    ''' <summary>
    ''' Each check exits before IsInit is set, so an object built from a null layer, a missing
    ''' weight column or a layer that is neither a map nor polygons stays inert.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal IA As MyCoucheFactory, ByVal Weight As String, ByVal T As TypeCartogramme)
        mCC = CC
        mT = T
        If IA Is Nothing Then Exit Sub
        If IA.TableSELRAZO Is Nothing Then Exit Sub
        If Not IA.TableSELRAZO.VariablesAttributs.VariableExiste(Weight) Then Exit Sub
        'IA doit être une carte ou un polygone
        If Not (IA.TypeParent = TypeDeParent.Carte Or IA.TypeParent = TypeDeParent.Polygone) Then Exit Sub
        mIA = IA
        mWeight = Weight
        ' Nothing here means the column held a non-numeric value.
        Poids = GetArrayWeight()
        If Poids Is Nothing Then Exit Sub
        For i As Integer = 0 To Poids.Count - 1
            PoidsTotal += Poids(i)
        Next
        If IA.TypeParent = TypeDeParent.Carte Then
            Dim C As MyCartes = CType(IA, MyCartes)
            ' Items are read by file position from 1 to Count, giving zone 0 for the first item in
            ' the file.
            For i As Integer = 1 To C.Count
                Dim mc As MyCarte = CType(C.ItemByPositionDansFichier(i), MyCarte)
                Dim M As GeoProjections.MyTriPointArray = mc.GetMajeurPoints
                ArrayOp.Add(M)
                ArrayOp2.Add(M.Clone)
            Next
        ElseIf IA.TypeParent = TypeDeParent.Polygone Then
            Dim C As MyPolygones = CType(IA, MyPolygones)
            For i As Integer = 1 To C.Count
                Dim mc As MyPolygone = CType(C.ItemByPositionDansFichier(i), MyPolygone)
                Dim M As GeoProjections.MyTriPointArray = mc.GetMajeurPoints
                ArrayOp.Add(M)
                ArrayOp2.Add(M.Clone)
            Next
        End If
        IsInit = True
    End Sub

    Public Sub Execute()
        If Not IsInit Then Exit Sub
        ' Dorling runs in a fixed order: SetVoisins fills X, Y, Radius, Borders, Perimetre and the
        ' velocities that CartogramDorling reads, and SetCerclesDorling saves the final X, Y and
        ' Radius.
        Select Case mT
            Case TypeCartogramme.Dorling
                SetVoisins()
                CartogramDorling()
                SetCerclesDorling()
            Case TypeCartogramme.Dougenik
                CartogramDougenik()
            Case Else
        End Select
    End Sub

    Private Sub SetVoisins()
        X = New ArrayList
        Y = New ArrayList
        For j As Integer = 0 To ArrayOp.Count - 1
            Dim M As GeoProjections.MyTriPointArray = ArrayOp(j)
            Dim T As GeoProjections.MyTriPoint = M.Centroid
            X.Add(T.X)
            Y.Add(T.Y)
            Voisins.Add(New ArrayList())
            Borders.Add(New ArrayList())
            Dim VoisinsJ As ArrayList = CType(Voisins(j), ArrayList)
            Dim BordersJ As ArrayList = CType(Borders(j), ArrayList)
            ' A pair was already tested when the earlier zone i was processed, so the link and its
            ' shared border are copied from i's lists, which keeps Voisins and Borders aligned
            ' entry for entry.
            For i As Integer = 0 To j - 1
                Dim VoisinsI As ArrayList = CType(Voisins(i), ArrayList)
                Dim BordersI As ArrayList = CType(Borders(i), ArrayList)
                If VoisinsI.Contains(j) Then
                    VoisinsJ.Add(i)
                    'donc on ajoute dans le tableau des M commun l'indice.
                    For Index As Integer = 0 To VoisinsI.Count - 1
                        If VoisinsI(Index) = j Then
                            BordersJ.Add(BordersI(Index))
                        End If
                    Next
                End If
            Next
            ' Only later zones are tested geometrically, so each pair is checked by IsVoisin once.
            For k As Integer = j + 1 To ArrayOp.Count - 1
                Dim M2 As GeoProjections.MyTriPointArray = ArrayOp(k)
                If M.IsVoisin(M2) Then
                    BordersJ.Add(M.PerimetreCommun(M2))
                    VoisinsJ.Add(k)
                End If
            Next
        Next

        DistanceTotale = 0
        RadiusTotal = 0
        Perimetre = New ArrayList
        For i As Integer = 0 To ArrayOp.Count - 1
            Dim V As ArrayList = CType(Voisins(i), ArrayList)
            Dim M As GeoProjections.MyTriPointArray = ArrayOp(i)
            Perimetre.Add(M.Perimetre)
            Dim TriPointI As GeoProjections.MyTriPoint = M.Centroid
            For j As Integer = 0 To V.Count - 1
                Dim Index As Integer = CInt(V(j))
                ' Counting only Index > i adds each neighbouring pair once to both totals.
                If Index > i Then
                    Dim M2 As GeoProjections.MyTriPointArray = ArrayOp(Index)
                    Dim TriPointIndex As GeoProjections.MyTriPoint = M2.Centroid
                    DistanceTotale += M2.Distance(TriPointI, TriPointIndex)
                    ' sqrt(weight / π) is the radius of a circle of area equal to the weight,
                    ' before scaling.
                    RadiusTotal += Math.Sqrt(Poids(i) / Math.PI) + Math.Sqrt(Poids(Index) / Math.PI)
                End If
            Next
        Next

        ' The scale makes radii comparable to the distances between neighbouring centroids. For
        ' example, one pair 10 apart with weights π and 3π gives 1 + sqrt(3), about 2.73, so Scale
        ' = 0.75 × 10 / 2.73, about 2.75. The radii are then about 2.75 and 4.75. With no neighbouring pairs both
        ' totals are 0 and Scale becomes NaN.
        Scale = 0.75 * DistanceTotale / RadiusTotal
        Widest = 0
        Radius = New ArrayList
        XVector = New ArrayList
        YVector = New ArrayList

        For i As Integer = 0 To ArrayOp.Count - 1
            ' Area of each circle is Scale² times its weight, so areas stay proportional to the
            ' weights.
            Radius.Add(Scale * Math.Sqrt(Poids(i) / Math.PI))
            If Radius(i) > Widest Then Widest = Radius(i)
            XVector.Add(0)
            YVector.Add(0)
        Next
    End Sub

    Private Sub CartogramDougenik()

        X = New ArrayList
        Y = New ArrayList

        For j As Integer = 0 To ArrayOp.Count - 1
            Dim M As GeoProjections.MyTriPointArray = ArrayOp(j)
            Dim T As GeoProjections.MyTriPoint = M.Centroid
            X.Add(T.X)
            Y.Add(T.Y)
            ' Borders gets empty lists here, as this mode never measures shared borders.
            Voisins.Add(New ArrayList())
            Borders.Add(New ArrayList())
            Dim VoisinsJ As ArrayList = CType(Voisins(j), ArrayList)
            For i As Integer = 0 To j - 1
                Dim VoisinsI As ArrayList = CType(Voisins(i), ArrayList)
                Dim BordersI As ArrayList = CType(Borders(i), ArrayList)
                If VoisinsI.Contains(j) Then
                    VoisinsJ.Add(i)
                End If
            Next
            For k As Integer = j + 1 To ArrayOp.Count - 1
                Dim M2 As GeoProjections.MyTriPointArray = ArrayOp(k)
                If M.IsVoisin(M2) Then
                    VoisinsJ.Add(k)
                End If
            Next
        Next

        Dim areanew As New List(Of Double)()
        Dim dnew As New List(Of Double)()
        Dim dorig As New List(Of Double)()
        Dim don As New List(Of Double)()

        For i As Integer = 0 To ArrayOp2.Count - 1
            areanew.Add(0.0)
            dnew.Add(0.0)
            dorig.Add(0.0)
            don.Add(0.0)
        Next

        For iter As Integer = 1 To iters
            Dim arearef As Double = 0.0
            For i As Integer = 0 To ArrayOp2.Count - 1
                ' Centroid and area are refreshed on every pass because they are read from the
                ' cloned outlines.
                ArrayOp2(i).CalculCentroidArea()
                arearef += ArrayOp2(i).Area
            Next

            For i As Integer = 0 To ArrayOp2.Count - 1
                Dim frac As GeoProjections.MyTriPointArray = ArrayOp2(i)
                ' Target area is the zone's share of the current total area: with weights 1 and 3
                ' and two zones of area 2, the targets are 1 and 3.
                areanew(i) = (arearef * Poids(i)) / PoidsTotal
                dnew(i) = Math.Sqrt(frac.Area / Math.PI)
                dorig(i) = Math.Sqrt(areanew(i) / Math.PI) - Math.Sqrt(frac.Area / Math.PI)
                ' Always at least 1; in the example above don is 2 and 1.5. A zero current or
                ' target area makes it infinite or NaN.
                don(i) = Math.Max(areanew(i), frac.Area) / Math.Min(areanew(i), frac.Area)
            Next

            ' With the example's mean of 1.75, the local ratio is 1 / 2.75, about 0.36; this local
            ' shadows the class constant of the same name.
            Dim ratio As Double = 1.0 / (1.0 + GetMean(don))
            ' don est un bruit de fond qui permet de déterminer le facteur pour ajuster le rayon 
            '(don est par expérience compris entre 3 et 5 
            ' donc si don augmente il accélère la convergence de façon non linéaire, et ratio le ralentit (s'il est < 1)

        Next
    End Sub

    Private Function GetMean(ByVal l As List(Of Double)) As Double
        Dim result As Double = 0
        For i As Integer = 0 To l.Count - 1
            result += l(i)
        Next
        ' An empty list gives 0 / 0, which is NaN for Double.
        Return result / l.Count
    End Function

    Private Sub CartogramDorling()
        Tree = New MyLeavesArray
        Liste = New ArrayList
        For i As Integer = 0 To ArrayOp.Count - 1
            Tree.Add(New MyLeaves)
            ' Liste has one slot per zone, enough for all the other zones a search can return.
            Liste.Add(-1)
        Next
        For iter As Integer = 1 To iters
            For i As Integer = 0 To ArrayOp.Count - 1
                ' Tree is rebuilt from scratch on every iteration because all centres moved in the
                ' previous one.
                Tree(i).ID = -1
            Next
            end_pointer = 0
            For i As Integer = 0 To ArrayOp.Count - 1
                AddPoint(i, 0, 1)
            Next
            displacement = 0.0
            'Dorling Start
            For i As Integer = 0 To ArrayOp.Count - 1
                xRepel = 0.0
                yRepel = 0.0
                xAttract = 0.0
                yAttract = 0.0
                Closest = Widest
                number = -1
                ' Search half-width for GetPoint; SetPointsInZone overwrites Dist for each zone it
                ' tests.
                Dist = Widest + Radius(i)
                SetPointsInZone(i)
                If number > -1 Then
                    For j As Integer = 0 To number
                        Other = CInt(Liste(j))
                        If Other <> i Then
                            xd = X(i) - X(Other)
                            yd = Y(i) - Y(Other)
                            Dist = Math.Sqrt(xd * xd + yd * yd)
                            If Dist < Closest Then Closest = Dist
                            overlap = Radius(i) + Radius(Other) - Dist
                            ' Dist > 0 skips circles with identical centres, whose direction of
                            ' push is undefined.
                            If (overlap > 0) AndAlso (Dist > 0) Then
                                xRepel -= (overlap * (X(Other) - X(i)) / Dist)
                                yRepel -= (overlap * (Y(Other) - Y(i)) / Dist)
                            End If
                        End If
                    Next
                End If

                Dim V As ArrayList = CType(Voisins(i), ArrayList)
                Dim B As ArrayList = CType(Borders(i), ArrayList)
                For j As Integer = 0 To V.Count - 1
                    Other = CInt(V(j))
                    If Other > -1 Then
                        xd = X(i) - X(Other)
                        yd = Y(i) - Y(Other)
                        Dist = Math.Sqrt(xd * xd + yd * yd)
                        overlap = Dist - Radius(i) - Radius(Other)
                        If overlap > 0 Then
                            ' Pull is the gap scaled by the share of the zone's perimeter shared
                            ' with that neighbour: a gap of 4 along a border of 5 on a perimeter
                            ' of 20 pulls by 1.
                            overlap = overlap * B(j) / Perimetre(i)
                            xAttract += (overlap * (X(Other) - X(i)) / Dist)
                            yAttract += (overlap * (Y(Other) - Y(i)) / Dist)
                        End If
                    End If
                Next

                AttractDist = Math.Sqrt(xAttract * xAttract + yAttract * yAttract)
                RepelDist = Math.Sqrt(xRepel * xRepel + yRepel * yRepel)

                If RepelDist > Closest Then
                    ' Dividing by RepelDist + 1 makes the capped length slightly less than
                    ' Closest.
                    xRepel = Closest * xRepel / (RepelDist + 1)
                    yRepel = Closest * yRepel / (RepelDist + 1)
                    RepelDist = Closest
                End If

                If RepelDist > 0 Then
                    ' Attraction is rescaled to about the repulsion's length before mixing: repel
                    ' (3, 0) and attract (0, 4) give (0.6 × 3, 0.4 × 3 × 4 / 5) = (1.8, 0.96).
                    xTotal = (1 - ratio) * xRepel + ratio * (RepelDist * xAttract / (AttractDist + 1))
                    yTotal = (1 - ratio) * yRepel + ratio * (RepelDist * yAttract / (AttractDist + 1))
                Else
                    ' Closest is still Widest here, since no circle overlaps, so the pull is
                    ' capped at the widest radius.
                    If AttractDist > Closest Then
                        xAttract = Closest * xAttract / (AttractDist + 1)
                        yAttract = Closest * yAttract / (AttractDist + 1)
                    End If
                    xTotal = xAttract
                    yTotal = yAttract
                End If

                XVector(i) = friction * (XVector(i) + xTotal)
                YVector(i) = friction * (YVector(i) + yTotal)
                ' Sums force lengths, not velocities, so this measures how hard the layout is
                ' still being pushed.
                displacement += Math.Sqrt(xTotal * xTotal + yTotal * yTotal)

            Next

            ' Centres move only after every zone's force is computed, so all forces in one
            ' iteration use the same positions and the zone order does not matter; the control
            ' gets the current circles for display.
            mCC.mSelCenter = New GeoProjections.MyTriPointArray
            mCC.mSelRadius = New ArrayList
            For i As Integer = 0 To ArrayOp.Count - 1
                X(i) += XVector(i)
                Y(i) += YVector(i)
                mCC.mSelCenter.Add(New GeoProjections.MyTriPoint(CDbl(X(i)), CDbl(Y(i))))
                mCC.mSelRadius.Add(Radius(i))
            Next

            mCC.onAffichePanel(mCC.mCarte, 0, "Nb Itérations = " & iter.ToString, Divers.ModeDonneesPanel.Normal)
            mCC.onAffichePanel(mCC.mCarte, 1, "Déplacement = " & displacement.ToString, Divers.ModeDonneesPanel.Normal)

            ' Average per zone, so the stop test does not depend on the number of zones.
            displacement /= ArrayOp.Count
            If LastDisplacement.Count < 1000 Then
                LastDisplacement.Add(displacement)
            Else
                LastDisplacement.RemoveAt(0)
                LastDisplacement.Add(displacement)
                Dim disp As Double = 0
                For I As Integer = 1 To LastDisplacement.Count - 1
                    disp += Math.Abs(LastDisplacement(I) - LastDisplacement(I - 1))
                Next
                ' Stops once the last 1000 averages vary in total by less than 1; as the window
                ' first fills at iteration 1000, the earliest stop is at iteration 1001.
                If disp < 1 Then Exit For
            End If

            ' Repainting and pumping messages only every 50 iterations keeps the window responsive
            ' without drawing on every pass.
            If iter Mod 50 = 0 Then
                mCC.P.Invalidate()
                Application.DoEvents()
            End If
        Next

        mCC.mSelCenter = Nothing
        mCC.mSelRadius = Nothing

        mCC.P.Invalidate()
        Application.DoEvents()
    End Sub

    Public Sub SetCerclesDorling()
        If Not IsInit Then Exit Sub
        Dim Cercles As New MyCercles
        Cercles.SetParentCarte(mCC.mCarte)
        For I As Integer = 0 To ArrayOp.Count - 1
            Dim C As New MyCercle
            ' Circle identifiers are the zone numbers, 0-based, in file position order.
            C.Identifiant = I.ToString
            C.Parent = Cercles
            ' Centres and radii are worked out in the map's coordinates (the zones' own), as the layers hold them.
            C.Coord = New GeoProjections.MyTriPoint(X(I), Y(I))
            C.IsDessine = True
            C.Rayon = Radius(I)
            Cercles.Add(C)
        Next
        ' Layer is named after the source layer with "_CARTOGRAM" appended.
        mCC.mCarte.mListeCouches.Add(mIA.NomCouche & "_CARTOGRAM", Cercles)

        Cercles.SaveAs(mIA.NomCouche & "_CARTOGRAM", mCC.mCarte, True, False)
        If Not mIA.TableSELRAZO Is Nothing Then
            ' Copying the source table over the new layer's table gives the circles the same
            ' attribute rows in the same order, which matches because circles were created in zone
            ' order.
            File.Copy(mIA.TableSELRAZO.Fichier, Cercles.TableSELRAZO.Fichier, True)
            Cercles.DataBind(False)
            Cercles.SetIDIndex(mIA.IDIndex)
            Cercles.ValueType = mIA.ValueType
            Cercles.SetValeurIndex(mIA.ValeurIndex)
        End If
        ' Drawn over the map with the layer's style, as the Voronoi zones superposed are.
        Cercles.ChangeProprietesItems()
        Cercles.ReDrawIA()
        mCC.mCarte.RedrawBMPFinal()
    End Sub

    ''' <summary>
    ''' Inserts a zone into the tree, splitting on x when Axis is 1 and on y when Axis is 2; 3 -
    ''' Axis alternates between them at each level. Values greater than or equal to the node go
    ''' Left, smaller ones go Right, and a missing child takes the next free node from end_pointer.
    ''' </summary>
    Private Sub AddPoint(ByVal Zone As Integer, ByVal Pointer As Integer, ByVal Axis As Integer)
        If Tree(Pointer).ID = -1 Then
            Tree(Pointer).ID = Zone
            Tree(Pointer).Left = -1
            Tree(Pointer).Right = -1
            Tree(Pointer).XPos = CDbl(X(Zone))
            Tree(Pointer).YPos = CDbl(Y(Zone))
        ElseIf Axis = 1 Then
            If X(Zone) >= Tree(Pointer).XPos Then
                If Tree(Pointer).Left = -1 Then
                    end_pointer += 1
                    Tree(Pointer).Left = end_pointer
                End If
                AddPoint(Zone, Tree(Pointer).Left, 3 - Axis)
            Else
                If Tree(Pointer).Right = -1 Then
                    end_pointer += 1
                    Tree(Pointer).Right = end_pointer
                End If
                AddPoint(Zone, Tree(Pointer).Right, 3 - Axis)
            End If
        Else
            If Y(Zone) >= Tree(Pointer).YPos Then
                If Tree(Pointer).Left = -1 Then
                    end_pointer += 1
                    Tree(Pointer).Left = end_pointer
                End If
                AddPoint(Zone, Tree(Pointer).Left, 3 - Axis)
            Else
                If Tree(Pointer).Right = -1 Then
                    end_pointer += 1
                    Tree(Pointer).Right = end_pointer
                End If
                AddPoint(Zone, Tree(Pointer).Right, 3 - Axis)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Range search: collects into Liste the zones whose centres lie inside the square of
    ''' half-width Dist around Zone, descending into a child only when the square reaches across
    ''' that node's split value.
    ''' </summary>
    Private Sub GetPoint(ByVal Zone As Integer, ByVal Pointer As Integer, ByVal Axis As Integer)
        If Pointer > -1 AndAlso Tree(Pointer).ID > -1 Then
            If Axis = 1 Then
                If X(Zone) - Dist < Tree(Pointer).XPos Then GetPoint(Zone, Tree(Pointer).Right, 3 - Axis) 'droit suivant x < trop plus bas
                If X(Zone) + Dist >= Tree(Pointer).XPos Then GetPoint(Zone, Tree(Pointer).Left, 3 - Axis) 'gauche suivant x >= trop plus haut
            End If
            If Axis = 2 Then
                If Y(Zone) - Dist < Tree(Pointer).YPos Then GetPoint(Zone, Tree(Pointer).Left, 3 - Axis) 'droit suivant y < trop plus bas
                If Y(Zone) + Dist >= Tree(Pointer).YPos Then GetPoint(Zone, Tree(Pointer).Left, 3 - Axis) 'gauche suivant y >= trop plus haut
            End If
            ' Comparing number with the size of Liste keeps writes in range, so extra matches are
            ' dropped.
            If (X(Zone) - Dist < Tree(Pointer).XPos And X(Zone) + Dist >= Tree(Pointer).XPos) AndAlso (Y(Zone) - Dist < Tree(Pointer).YPos And Y(Zone) + Dist >= Tree(Pointer).YPos) AndAlso number < Liste.Count - 1 Then
                number += 1
                Liste(number) = Tree(Pointer).ID
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists every other zone whose circle overlaps Zone's, comparing each pair directly, with a
    ''' cost proportional to the zone count for each call.
    ''' </summary>
    Private Sub SetPointsInZone(ByVal Zone As Integer)
        For i As Integer = 0 To ArrayOp.Count - 1
            If i <> Zone Then
                xd = X(Zone) - X(i)
                yd = Y(Zone) - Y(i)
                Dist = Math.Sqrt(xd * xd + yd * yd)
                overlap = Dist - Radius(Zone) - Radius(i)
                ' Negative means the centres are closer than the sum of the radii.
                If overlap < 0 Then
                    number += 1
                    Liste(number) = i
                End If
            End If
        Next
    End Sub

    Private Function GetArrayWeight() As ArrayList
        ' If the column is missing, Nothing is returned and the constructor leaves the object
        ' uninitialised.
        If mIA.TableSELRAZO.mVariables.VariableExiste(mWeight) Then
            Dim var As MyVariable = mIA.TableSELRAZO.mVariables.Variable(mWeight)
            Dim VarInd As Integer = mIA.TableSELRAZO.mVariables.IndiceVariable(mWeight)
            Dim result As New ArrayList
            For i As Integer = 1 To mIA.TableSELRAZO.N
                Dim SplitBuffer() As String = mIA.TableSELRAZO.RecupLigneTexte(i)
                ' Dots become commas and the value is parsed with French culture, so "3.5" and
                ' "3,5" both give 3.5.
                If IsNumeric(SplitBuffer(VarInd).Replace(".", ",")) Then
                    Dim D As Double = CDbl(Double.Parse(SplitBuffer(VarInd).Replace(".", ","), System.Globalization.CultureInfo.GetCultureInfo("fr-FR")))
                    result.Add(D)
                Else
                    ' One non-numeric row closes the table and discards all weights, as circles
                    ' need a weight for every zone.
                    mIA.TableSELRAZO.CloseTable()
                    Return Nothing
                End If
            Next
            Return result
        End If
        Return Nothing
    End Function

End Class
