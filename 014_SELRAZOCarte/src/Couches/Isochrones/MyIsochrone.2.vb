' Builds isochrone maps. A grid sampled every Pas pixels over the visible map stores, for each
' sample, the shortest distance or travel time to the origin points layer, optionally shortened by
' a route through a network. ConstruireGrille runs the whole sequence: network distances from
' PrepareDistancesReseau, per-cell distances into HCell, class breaks from Bornes into mInterval,
' level and brush assignment, interior-cell flagging, and finally a polygon layer carrying NIVEAU,
' MINI and MAXI attributes. Redraw calls it, paints the classified cells into tiled bitmap layers,
' then empties the grid. Loading through SetXML, the dialog or Clone ends in OpenCouches, which
' finds the points and network layers in the parent map Oc by file name.
Imports SELRAZO.Carte.Base.Discretisation.MyIntervals
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Parseur.GeoProjections.MyDISTANCE
Imports SELRAZO.Carte.Base.MyIntersection
Imports SELRAZO.Carte.Couches.Reseaux.MyDijkstra
Imports SELRAZO.Carte.Base.InfosContours.Triangulation
Imports System.Xml.XPath
Imports SELRAZO.Config.MyXML
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Carte.Base

Imports Fonctions = SELRAZO.Carte.Base.Fonctions
Imports SELRAZO.Carte.Base.Polygonisation


Namespace Couches.Isochrones

    <Serializable()> _
    Partial Public Class MyIsochrone
        Implements Runtime.Serialization.ISerializable
        Implements ICloneable

        ''' <summary>
        ''' Parent map. It supplies size, regions, projection, progress reporting and the layer
        ''' collections that OpenCouches searches. It is not serialised, so after loading it must be
        ''' set again through SetParentCarte.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public Oc As MyCartes
        ''' <summary>
        ''' Origin points layer, found in Oc by FichierPoints. Redraw builds nothing while this is
        ''' Nothing.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public mCoucheOri As Couches.Points.MyVilles
        ''' <summary>
        ''' Network layer, found in Oc by FichierReseau. It is used only when IsReseau is set.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public mReseau As Couches.Reseaux.MyReseaux
        ''' <summary>
        ''' Polygon layer produced by CreatePolygones. Each rebuild replaces it with a new instance.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public mPolys As Couches.Polygones.MyPolygones
        ''' <summary>
        ''' Network edges keyed "A/B" from consecutive vertices. They are used to find the edges
        ''' around the network vertex nearest to a grid sample.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public AllAretesReseau As New MyAretes

        ''' <summary>
        ''' Colour scheme name. It is handed to mInterval and to the generated polygon layer.
        ''' </summary>
        Public mSchema As String = "Pastels"
        ''' <summary>
        ''' Class intervals computed from the cell values. An interval's index is the Niveau given
        ''' to its cells and the category of its polygons.
        ''' </summary>
        Public mInterval As New MyIntervals
        ''' <summary>
        ''' Grid step in pixels. One sample is taken every Pas pixels in each direction.
        ''' </summary>
        Public Pas As Integer = 1


        Public Sub New()
            ' Fills the eight neighbour offsets used by every neighbour scan. Indices 0 to 3 are
            ' left, up, right and down; 4 to 7 are the diagonals. The deserialisation constructor
            ' chains here, so the table also exists after loading.
            Ti(0) = -1 : Tj(0) = 0
            Ti(1) = 0 : Tj(1) = -1
            Ti(2) = 1 : Tj(2) = 0
            Ti(3) = 0 : Tj(3) = 1
            Ti(4) = -1 : Tj(4) = -1
            Ti(5) = 1 : Tj(5) = -1
            Ti(6) = 1 : Tj(6) = 1
            Ti(7) = -1 : Tj(7) = 1
        End Sub

        Public Sub SetXML(It As System.Xml.XPath.XPathNodeIterator)
            ' Each element is optional, and a missing one keeps the current value. Boolean.Parse
            ' and Double.Parse throw on malformed text, and Double.Parse follows the current
            ' culture.
            Dim iti As XPathNodeIterator = It.Current.Select("Schema") : If iti.MoveNext Then mSchema = iti.Current.Value
            iti = It.Current.Select("IsVitesse") : If iti.MoveNext Then IsVitesse = Boolean.Parse(iti.Current.Value)
            iti = It.Current.Select("Vitesse") : If iti.MoveNext Then Vitesse = Double.Parse(iti.Current.Value)
            iti = It.Current.Select("VariablePoids") : If iti.MoveNext Then VarPoids = iti.Current.Value
            iti = It.Current.Select("IsReseau") : If iti.MoveNext Then IsReseau = Boolean.Parse(iti.Current.Value)
            iti = It.Current.Select("Bornes") : If iti.MoveNext Then Bornes = iti.Current.Value

            iti = It.Current.Select("FichierPoints") : If iti.MoveNext Then FichierPoints = iti.Current.Value
            iti = It.Current.Select("FichierReseau") : If iti.MoveNext Then FichierReseau = iti.Current.Value

            ' The FichierIsochrones element feeds FichierPolygones, the file the generated polygon
            ' layer is saved to. GetXML writes it back under the same element name.
            iti = It.Current.Select("FichierIsochrones") : If iti.MoveNext Then FichierPolygones = iti.Current.Value
            ' The file names may have changed, so the points and network layers are looked up
            ' again.
            OpenCouches()
        End Sub
        ''' <summary>
        ''' Reads only the presentation and speed settings. File names and network options are left
        ''' as they are, and no layer lookup follows.
        ''' </summary>
        Public Sub SetXMLStyle(It As System.Xml.XPath.XPathNodeIterator)
            Dim iti As XPathNodeIterator = It.Current.Select("Schema") : If iti.MoveNext Then mSchema = iti.Current.Value
            iti = It.Current.Select("IsVitesse") : If iti.MoveNext Then IsVitesse = Boolean.Parse(iti.Current.Value)
            iti = It.Current.Select("Vitesse") : If iti.MoveNext Then Vitesse = Double.Parse(iti.Current.Value)
            iti = It.Current.Select("Bornes") : If iti.MoveNext Then Bornes = iti.Current.Value
        End Sub
        Public Function GetXML(IsHeader As Boolean, niveau As Integer) As String
            Dim Sb As New System.Text.StringBuilder
            ' Adds one tab per niveau to the opening and closing tags and one more tab to the
            ' child elements.
            Dim Esp As String = "" : For i = 1 To niveau : Esp &= vbTab : Next
            Dim Esp1 As String = Esp & vbTab
            If IsHeader Then Sb.Append("<?xml version='1.0' encoding='UTF-8'?>") : Sb.Append(vbCrLf) : Sb.Append(vbCrLf)

            Sb.Append(Esp) : Sb.Append("<Isochrone Nom='") : Sb.Append(Me.ID) : Sb.Append("'>") : Sb.Append(vbCrLf)
            SetBalise(Sb, niveau + 1, "Schema", Me.mSchema)
            SetBalise(Sb, niveau + 1, "IsVitesse", Me.IsVitesse.ToString)
            SetBalise(Sb, niveau + 1, "Vitesse", Me.Vitesse.ToString)
            SetBalise(Sb, niveau + 1, "VariablePoids", Me.VarPoids)
            SetBalise(Sb, niveau + 1, "IsReseau", Me.IsReseau.ToString)
            SetBalise(Sb, niveau + 1, "Bornes", GetXMLString(Me.Bornes))

            ' File paths are stored in the library-dot-name form returned by
            ' Get_Librairie_Dot_Nom_FromFile, not as raw paths.
            SetBalise(Sb, niveau + 1, "FichierPoints", GetXMLString(Get_Librairie_Dot_Nom_FromFile(Me.FichierPoints)))
            SetBalise(Sb, niveau + 1, "FichierReseau", GetXMLString(Get_Librairie_Dot_Nom_FromFile(Me.FichierReseau)))

            SetBalise(Sb, niveau + 1, "FichierIsochrones", GetXMLString(Get_Librairie_Dot_Nom_FromFile(Me.FichierPolygones)))

            SetBaliseFerme(Sb, niveau, "Isochrone")
            Return Sb.ToString
        End Function

        Public Function SetProprietes() As Boolean
            ' The dialog edits a working isochrone, mIso. Its settings are copied back only on OK,
            ' so Cancel leaves this object unchanged.
            Using MaCourbe As New Formes.Dessin.Isochrones.DessinIsochrone(Me)
                If MaCourbe.ShowDialog = DialogResult.OK Then
                    GetProprietesFrom(MaCourbe.mIso)
                    Return True
                Else : Return False
                End If
            End Using
        End Function
        ''' <summary>
        ''' Copies settings and file names only; no grid, interval or polygon data is copied. It
        ''' then re-links the layers for the new file names.
        ''' </summary>
        Public Sub GetProprietesFrom(C As MyIsochrone)
            Me.mSchema = C.mSchema
            Me.IsReseau = C.IsReseau
            Me.IsVitesse = C.IsVitesse
            Me.Vitesse = C.Vitesse
            Me.Bornes = C.Bornes
            Me.VarPoids = C.VarPoids

            Me.FichierPolygones = C.FichierPolygones
            Me.FichierPoints = C.FichierPoints
            Me.FichierReseau = C.FichierReseau
            OpenCouches()
        End Sub

        ''' <summary>
        ''' Compares each point and network layer's source file with the configured file, ignoring
        ''' case. If several layers match, the last one enumerated wins. If none matches, the
        ''' previous link is kept. Without a parent map nothing changes.
        ''' </summary>
        Private Sub OpenCouches()
            If Me.Oc IsNot Nothing Then
                For Each kvp As DictionaryEntry In Oc.mVilles
                    Dim V As Couches.Points.MyVilles = kvp.Value
                    If V.FichierSourceMSH.ToUpper = Me.FichierPoints.ToUpper Then
                        Me.mCoucheOri = V
                    End If
                Next
                For Each kvp As DictionaryEntry In Oc.mReseaux
                    Dim R As Couches.Reseaux.MyReseaux = kvp.Value
                    If R.FichierSourceMSH.ToUpper = Me.FichierReseau.ToUpper Then
                        Me.mReseau = R
                    End If
                Next
            End If
        End Sub

        Public Sub SetParentCarte(Cs As MyCartes)
            Oc = Cs
        End Sub

        ''' <summary>
        ''' Empties the grid and the network caches. ConstruireGrille calls this first and Redraw
        ''' calls it last, so the grid exists only while one drawing is being built.
        ''' </summary>
        Public Sub ClearGrille()
            HCell.Clear()
            AllAretesReseau.Clear()
            AllPointsReseau.Clear()
            AllDistancesReseau.Clear()
            AllVitessesReseau.Clear()
            GC.Collect()
        End Sub
        ''' <summary>
        ''' Only samples inside the picture-box region get a cell. Each cell's value is the straight
        ''' distance to the nearest origin, replaced by a network route when one is shorter. All
        ''' later steps read these cell values.
        ''' </summary>
        Public Sub ConstruireGrille()
            ClearGrille()
            If Me.IsReseau AndAlso Me.mReseau IsNot Nothing Then PrepareDistancesReseau()
            Dim RegionPBox As Region = Oc.GetRegionPBox()

            Oc.onDemarreProgress()
            ' The bar is sized for every grid position. It is incremented for invisible positions
            ' too, so it reaches its end either way.
            Oc.onInitialiseProgressBar(CInt(Oc.mWidth / Pas * Oc.mHeight / Pas))
            Oc.onProgressInfoText("Construction de la matrice des distances")
            ' Samples sit at cell centres. With Pas 2, x runs 1, 3, 5 and so on up to the map
            ' width.
            For x As Single = Pas / 2 To Oc.mWidth Step Pas
                For y As Single = Pas / 2 To Oc.mHeight Step Pas
                    If RegionPBox.IsVisible(x, y) Then
                        Dim Distance As Double = 0
                        Dim A As MyTriPoint = Oc.GetReelCoordonneesFromPTPBox(x, y)
                        ' The distance is measured to the nearest point of the origin layer,
                        ' weighted by the VarPoids variable.
                        Distance = MyIntersection.GetMinDistance(A, Me.mCoucheOri, Oc, Me.VarPoids)

                        If Not Oc.mProjection Is Nothing Then
                            ' The conversion takes a point, so the distance is passed as both
                            ' coordinates and X is read back. Distances become kilometres only when a
                            ' projection is set. Otherwise they stay in map units and Vitesse is
                            ' not applied.
                            Dim DistanceM As New MyTriPoint(Distance, Distance)
                            DistanceM = ConversionDistancesEntree(DistanceM, Oc.mProjection.Unite)
                            DistanceM = ConversionDistancesSortie(DistanceM, IProjection.UniteLongueur.Metre)
                            Distance = DistanceM.X / 1000

                            If Me.IsVitesse Then
                                ' For example, 1.5 km at Vitesse 90 gives 1.5 / 90 × 60 = 1. A
                                ' Vitesse of 0 yields Infinity, or NaN for a zero distance.
                                Distance = Distance / Me.Vitesse * 60
                            End If
                        End If


                        If Me.IsReseau And Not mReseau Is Nothing Then
                            Dim DistanceReseau As Double = Double.MaxValue
                            ' Finds the network vertex nearest to the sample, using the same speed
                            ' settings. The index refers to all three index-aligned network lists.
                            Dim IndicePt As Integer = MyIntersection.GetNearestPointIndice(A, Me.AllPointsReseau, Me.AllDistancesReseau, Me.Vitesse, Me.IsVitesse, Me.Oc)


                            ' First network candidate: the walk to the nearest vertex plus that
                            ' vertex's precomputed network distance from the origins.
                            DistanceReseau = MyIntersection.DistanceReelleFromPTBox(A, Me.AllPointsReseau(IndicePt), Me.Vitesse, Me.IsVitesse, Me.Oc)
                            DistanceReseau += Me.AllDistancesReseau(IndicePt)

                            'distance entre le pt de la grille et chaque extrémité des arcs autour du point du réseau
                            Dim AllOpposite As MyAretes = Me.AllAretesReseau.GetVoisins(Me.AllPointsReseau(IndicePt))
                            Dim Tempo As Double

                            ' Each edge touching the nearest vertex gives another candidate: the
                            ' walk to its far end plus the network distance stored for that end.
                            ' The far end's index is found by scanning AllPointsReseau for an
                            ' equal point.
                            For Each elt As DictionaryEntry In AllOpposite
                                Dim A2 As MyArete = elt.Value
                                If A2.CoordA.Equals(Me.AllPointsReseau(IndicePt)) Then
                                    For j As Integer = 0 To Me.AllPointsReseau.Count - 1
                                        If Me.AllPointsReseau(j).ToPointF.Equals(A2.CoordB) Then
                                            Tempo = DistanceReelleFromPTBox(A, A2.CoordB, Vitesse, IsVitesse, Oc)
                                            Tempo += Me.AllDistancesReseau(j)
                                        End If
                                    Next
                                ElseIf A2.CoordB.Equals(Me.AllPointsReseau(IndicePt)) Then
                                    For j As Integer = 0 To Me.AllPointsReseau.Count - 1
                                        If Me.AllPointsReseau(j).ToPointF.Equals(A2.CoordA) Then
                                            Tempo = DistanceReelleFromPTBox(A, A2.CoordA, Vitesse, IsVitesse, Oc)
                                            Tempo += Me.AllDistancesReseau(j)
                                        End If
                                    Next
                                End If

                                If Tempo < DistanceReseau Then DistanceReseau = Tempo
                            Next

                            ' The network route replaces the straight distance only when it is
                            ' shorter.
                            If DistanceReseau < Distance Then Distance = DistanceReseau
                        End If
                        ' The key is the cell's far corner. With Pas 2, the sample at x 1, y 3 is
                        ' stored as "2,4". With Pas 1 the keys are consecutive integers, matching
                        ' the ±1 offsets in Ti and Tj.
                        HCell.Add((x + Pas / 2).ToString & "," & (y + Pas / 2).ToString, New MyCell(Distance))
                    End If
                    Oc.mP.Incremente(1)
                Next
            Next
            Oc.onFinProgress()


            Me.mInterval.mSchemaCouleur = Me.mSchema
            ' Class breaks come from Bornes applied to the values of every cell.
            Me.mInterval.SetIntervalle(GetTableau, Bornes, Discretisation.MyIntervals.TypeIntervalle.Valeur)

            ' This order matters: levels must exist before interior flags are computed, and both
            ' before polygons are built from them.
            AppliquerIntervallesSansRedraw()
            DeleteVoisinsEquivalent()

            CreatePolygones()

        End Sub
        ''' <summary>
        ''' Gives each network vertex its shortest cost from any origin point. The cost is the walk
        ''' to the origin's nearest vertex plus the Dijkstra path along the network.
        ''' </summary>
        Public Sub PrepareDistancesReseau()
            Dim Dk As New Couches.Reseaux.MyDijkstra(Me.mReseau, True)
            Dk.SetValeurs(mReseau, -1)
            Me.mReseau.OpenPTS()
            For Each R As Couches.Reseaux.MyReseau In mReseau
                If R.mPts.Count = 0 Then R.OpenPTS()
                ' Only the first part of each network object is read. Consecutive vertices of that
                ' part become edges.
                Dim P2 As MyTriPointArray = R.mPts(0).mOp
                If P2 IsNot Nothing Then
                    For j As Integer = 0 To P2.Count - 2
                        Me.AllAretesReseau.Add(P2(j).ToString & "/" & P2(j + 1).ToString, New MyArete(P2(j).ToString & "/" & P2(j + 1).ToString, P2(j), P2(j + 1)))

                        ' Each vertex but the last is added together with its edge, and the last
                        ' is added once after the final edge. This keeps the three lists
                        ' index-aligned. A vertex shared by two objects appears once per object.
                        Me.AllPointsReseau.Add(P2(j))
                        ' Double.MaxValue marks a vertex no origin has reached yet. The minimum
                        ' below always replaces it.
                        Me.AllDistancesReseau.Add(Double.MaxValue)
                        Me.AllVitessesReseau.Add(90)

                        If j = P2.Count - 2 Then
                            Me.AllPointsReseau.Add(P2(j + 1))
                            Me.AllDistancesReseau.Add(Double.MaxValue)
                            Me.AllVitessesReseau.Add(90)
                        End If
                    Next
                End If
            Next

            For i As Integer = 0 To mCoucheOri.Count - 1
                Dim PT As Couches.Points.MyVille = mCoucheOri.Item(i)
                Dim P1 As MyTriPoint = PT.GetPosition
                Me.mReseau.OpenPTS()
                ' Each origin enters the network at its nearest vertex and pays the walking
                ' distance DistAPied to reach it.
                Dim Pt2 As MyTriPoint = MyIntersection.GetNearestPoint(P1, AllPointsReseau)
                'Et la dist à pied
                Dim DistAPied As Double = MyIntersection.DistanceReelleFromPTBox(P1, Pt2, Me.Vitesse, Me.IsVitesse, Me.Oc)
                For j As Integer = 0 To Me.AllPointsReseau.Count - 1
                    Dim DistXkOri As Double : Dim DistContour As Double
                    ' One shortest path is computed per origin and vertex, and each vertex keeps
                    ' the minimum over all origins. For example, an origin 0.3 from its entry
                    ' vertex with a path of 2.0 gives 2.3, which replaces a stored 2.5.
                    Dk.SetCheminDijkstra(Pt2, Me.AllPointsReseau(j), -1)
                    DistXkOri = Dk.GetValeurChemin(Dk.SommetMinimum.Chemin)
                    DistContour = DistXkOri + DistAPied


                    If Me.AllDistancesReseau(j) > DistContour Then
                        Me.AllDistancesReseau(j) = DistContour
                    End If
                Next
            Next
        End Sub
        ''' <summary>
        ''' Copies every cell value into an array, in Hashtable enumeration order. An empty grid
        ''' yields a zero-length array.
        ''' </summary>
        Private Function GetTableau() As Double()
            Dim AC As New ArrayList
            For Each kvp As DictionaryEntry In Me.HCell
                Dim C As MyCell = kvp.Value
                AC.Add(C.Valeur)
            Next
            Dim T(AC.Count - 1) As Double
            For i As Integer = 0 To AC.Count - 1
                T(i) = AC(i)
            Next
            Return T
        End Function

        ''' <summary>
        ''' Gives each cell the index of the first interval containing its value, together with that
        ''' interval's legend brush.
        ''' </summary>
        Public Sub AppliquerIntervallesSansRedraw()
            For Each kvp As DictionaryEntry In Me.HCell
                Dim C As MyCell = kvp.Value
                For j As Integer = 0 To Me.mInterval.Count - 1
                    Dim Vmin, Vmax As Double
                    Vmin = Me.mInterval(j).Stat.VraiMin
                    Vmax = Me.mInterval(j).Stat.VraiMax

                    ' Intervals are half-open. With [0, 5) and [5, 10), a value of 5 gets level 1.
                    ' A value that fits no interval keeps its default Back and Niveau.
                    If C.Valeur >= Vmin And C.Valeur < Vmax Then
                        ' Each cell gets its own clone of the legend brush rather than a shared
                        ' reference.
                        C.Back = Me.mInterval.mLegends(j).mLeg.mBack.Back.Clone()
                        C.Niveau = j
                        Exit For
                    End If

                Next

            Next
        End Sub
        ''' <summary>
        ''' Flags cells with IsSameAsVoisin instead of deleting them. A flagged cell has every
        ''' neighbour either at the same level or absent but inside the map region.
        ''' </summary>
        Public Sub DeleteVoisinsEquivalent()
            Dim Rg As Region = Me.Oc.GetRegion()
            Dim CN As MyCell
            For Each kvp As DictionaryEntry In Me.HCell
                Dim C1 As MyCell = kvp.Value
                Dim S As String = kvp.Key
                Dim St() As String = S.Split(",")
                ' The key text is converted implicitly to integers, so keys must be whole numbers,
                ' as ConstruireGrille produces.
                Dim ix As Integer = St(0)
                Dim iy As Integer = St(1)

                Dim Ok As Boolean = True
                For i As Integer = 0 To 7
                    If Ok Then
                        ' A missing key returns Nothing through HashtableMyCell instead of
                        ' throwing.
                        CN = Me.HCell(CStr(ix + Ti(i)) & "," & CStr(iy + Tj(i)))
                        If Not CN Is Nothing Then
                            If CN.Niveau = C1.Niveau Then Continue For
                            Ok = False
                            Exit For
                        Else
                            ' An absent neighbour breaks the flag only when it lies outside the
                            ' map region. Empty positions inside the map are tolerated.
                            If Not Rg.IsVisible(ix + Ti(i), iy + Tj(i)) Then
                                Ok = False
                                Exit For
                            End If
                        End If
                    End If
                Next
                C1.IsSameAsVoisin = Ok

                ' A boundary cell with exactly one same-level neighbour is flagged as well. For
                ' example, a level 2 cell with one level 2 neighbour is flagged, while one with
                ' three level 2 neighbours stays a boundary cell.
                If Not C1.IsSameAsVoisin Then
                    Dim T1 As Integer = 0
                    For i As Integer = 0 To 7
                        CN = Me.HCell(CStr(ix + Ti(i)) & "," & CStr(iy + Tj(i)))
                        If Not CN Is Nothing AndAlso CN.Niveau = C1.Niveau Then
                            T1 += 1
                        End If
                    Next
                    If T1 = 1 Then
                        C1.IsSameAsVoisin = True
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Neighbour offsets in x and y, eight entries each, filled by the constructor.
        ''' </summary>
        Dim Ti(7), Tj(7) As Integer
        ''' <summary>
        ''' True when at least one of the eight positions around the cell has no entry in HCell.
        ''' </summary>
        Private Function HasVoisinVierge(C As MyCell) As Boolean
            Dim C2 As MyCell
            For i As Integer = 0 To 7
                Dim S As String = CStr(C.Position.X + Ti(i)) & "," & CStr(C.Position.Y + Tj(i))
                C2 = Me.HCell.Item(S)
                If C2 Is Nothing Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Returns the unflagged neighbours whose level is exactly one higher. A cell with any
        ''' empty neighbour position always gets an empty table.
        ''' </summary>
        Private Function GetVoisinNiveauSuperieur(C As MyCell) As HashtableMyCell
            Dim ht As New HashtableMyCell
            If Not HasVoisinVierge(C) Then
                Dim C2 As MyCell
                For i As Integer = 0 To 7
                    Dim S As String = CStr(C.Position.X + Ti(i)) & "," & CStr(C.Position.Y + Tj(i))
                    C2 = Me.HCell.Item(S)
                    If Not C2 Is Nothing AndAlso (C2.Niveau = C.Niveau + 1 And Not C2.IsSameAsVoisin) Then
                        ht.Add(S, C2)
                    End If
                Next
            Else
                Return ht
            End If
            Return ht
        End Function
        ''' <summary>
        ''' Replaces the map's polygon layer named after this isochrone's ID with a new layer. The
        ''' layer is built level by level, saved, given attributes and categorised on NIVEAU.
        ''' </summary>
        Public Sub CreatePolygones()

            Dim GoodID As String = GetValideNomFichier(Me.ID)
            Me.Oc.mPolygones.Remove(GoodID)
            Me.mPolys = New Couches.Polygones.MyPolygones
            Me.mPolys.mSchemaCouleur = Me.mSchema
            ' Oc.mProjection is cloned directly here, so a projection must be set at this point,
            ' unlike the distance step in ConstruireGrille, which checks for one.
            Me.mPolys.mProjection = DirectCast(Me.Oc.mProjection.Clone, IProjection)
            Me.mPolys.SetParentCarte(Me.Oc)
            Me.mPolys.ValueType = TypeValeur.Categorielle
            Me.mPolys.NomCouche = GoodID
            ' Calls the per-level overload once for each interval, highest index first.
            For i As Integer = Me.mInterval.Count - 1 To 0 Step -1
                CreatePolygones(i)
            Next

            Me.Oc.mPolygones.Add(mPolys.NomCouche, mPolys)
            ' The layer is saved to the file named by FichierPolygones before
            ' AddVariablesPolygones rewrites its attribute table.
            Me.mPolys.SauverMSH(RenvoiFichier(Me.FichierPolygones))
            mPolys.SetParentCarte(Me.Oc)
            AddVariablesPolygones()

            Dim NumVar As Integer = Me.mPolys.TableSELRAZO.VariablesAttributs.IndiceVariable("NIVEAU")

            ' Polygons are categorised by the NIVEAU value, so each level takes its interval's
            ' colour.
            mPolys.SetCategorieVar("NIVEAU", False, False)
            mPolys.AppliquerCategoriesSansRedraw()
            Oc.RedrawPolygones(False)
            Oc.RedrawBMPFinal()
            Oc.Invalidate()
        End Sub
        ''' <summary>
        ''' Adds NIVEAU, MINI and MAXI columns to the polygon attribute table. Every row is copied
        ''' into a temporary table with the three new values, and that table then replaces the
        ''' original file.
        ''' </summary>
        Private Sub AddVariablesPolygones()
            Dim unite As String
            Dim IPoly As Base.Divers.IAttributable = Me.mPolys
            Dim Vars As Parseur.MyVariables = IPoly.TableSELRAZO.VariablesAttributs
            With Vars
                .Add("NIVEAU", Parseur.MyVariable.TypeDeVariable.Numeric, "", "", 2)
                ' The unit label follows the measure: minutes when speed converts distances to
                ' time, kilometres otherwise.
                If Me.IsVitesse Then unite = "0 mn" Else unite = "0 Km"
                .Add("MINI", Parseur.MyVariable.TypeDeVariable.C, unite, "")
                .Add("MAXI", Parseur.MyVariable.TypeDeVariable.C, unite, "")
                Dim I1 As Integer = .IndiceVariable("NIVEAU")
                Dim I2 As Integer = .IndiceVariable("MINI")
                Dim I3 As Integer = .IndiceVariable("MAXI")

                Dim FT As New Data.MyTable
                ' A free temporary file receives the rewritten table.
                Dim FL As String = GetFreeFile("TEMP", "_VarCategorielle", "selrazo")
                FT.NouveauFichier = FL
                FT.InitTab(Vars)

                For i As Integer = 1 To IPoly.TableSELRAZO.N
                    Dim PO As Polygones.MyPolygone = IPoly(i)
                    Dim T() As String = IPoly.TableSELRAZO.RecupLigneTexte(i)
                    ' Widens the row by three slots. A row of 4 values (upper bound 3) becomes
                    ' upper bound 6, giving 7 slots for the three new columns.
                    ReDim Preserve T(T.Length + 2)
                    ' mCategorie must parse as an integer interval index. That interval's true
                    ' bounds fill MINI and MAXI.
                    Dim Niv As Integer = Integer.Parse(PO.mCategorie)
                    T(I1) = PO.mCategorie
                    T(I2) = Me.mInterval.Item(Niv).Stat.VraiMin
                    T(I3) = Me.mInterval.Item(Niv).Stat.VraiMax
                    .SetValues(T)
                    FT.RempliTab(Vars, True)
                Next
                FT.RempliFin()
                FT.CloseTable()
                IPoly.TableSELRAZO.CloseTable()
                ' The rewritten table overwrites the layer's file only after both tables are
                ' closed. The temporary copy is then removed.
                IO.File.Copy(FL, IPoly.TableSELRAZO.Fichier, True)
                IO.File.Delete(FL)
                IPoly.TableSELRAZO.Fichier = IPoly.TableSELRAZO.Fichier
                IPoly.Variables.AddImport(IPoly.TableSELRAZO.VariablesAttributs)
                IPoly.ActiverCouche()
                Me.Oc.mP.DataBind(False)
                Me.Oc.mP.mDC.OuvreDonnees(IPoly.TableSELRAZO.Fichier)

            End With
        End Sub

        ''' <summary>
        ''' Simplifies an ordered contour of cells in two backward passes and keeps HCellNiveau in
        ''' step with the list. The first pass cuts right-angle corners into diagonals; the second
        ''' drops points in the middle of straight runs.
        ''' </summary>
        Public Function NettoyeContour(A As ArrayList, HCellNiveau As HashtableMyCell) As ArrayList
            For i As Integer = A.Count - 1 To 2 Step -1
                Dim C As MyCell = A(i)
                Dim C1 As MyCell = A(i - 1)
                Dim C2 As MyCell = A(i - 2)

                Dim D1 As Double = Me.GetDistancePixelsVoisins(C, C1)
                Dim D2 As Double = Me.GetDistancePixelsVoisins(C1, C2)
                ' Drops the corner of an L made of two unit steps when its ends touch. For
                ' example, (5,5), (5,4), (4,4) loses (5,4).
                If D1 = 1 And D2 = 1 Then
                    If Math.Abs(C.Position.X - C2.Position.X) <= 1 And Math.Abs(C.Position.Y - C2.Position.Y) <= 1 Then
                        ' Iterating downward means RemoveAt shifts only elements already visited.
                        ' The former C then pairs with the next two points.
                        A.RemoveAt(i - 1)
                        ' The key is rebuilt from the cell position and must match the X,Y format
                        ' used in HCellNiveau.
                        HCellNiveau.Remove(C1.Position.X.ToString & "," & C1.Position.Y.ToString)
                    End If
                End If
            Next

            For i As Integer = A.Count - 1 To 2 Step -1
                Dim C As MyCell = A(i)
                Dim C1 As MyCell = A(i - 1)
                Dim C2 As MyCell = A(i - 2)

                Dim Dir0 As Integer = Me.GetDirection(C, C1)
                Dim Dir1 As Integer = Me.GetDirection(C1, C2)

                ' Two consecutive steps in the same direction make the middle point redundant. For
                ' example, (1,1), (2,1), (3,1) loses (2,1).
                If Dir0 = Dir1 Then
                    A.RemoveAt(i - 1)
                    HCellNiveau.Remove(C1.Position.X.ToString & "," & C1.Position.Y.ToString)
                End If

            Next
            Return A
        End Function
        ''' <summary>
        ''' Meant for 8-neighbours: 1 for a shared row or column, √2 for a diagonal. Identical
        ''' positions also give 1.
        ''' </summary>
        Public Function GetDistancePixelsVoisins(C1 As MyCell, C2 As MyCell) As Double
            If C1.Position.X - C2.Position.X = 0 Or C1.Position.Y - C2.Position.Y = 0 Then
                Return 1.0
            Else : Return Math.Sqrt(2)
            End If
        End Function
        ''' <summary>
        ''' Encodes the step from C2 to C1 as 1 to 8 by its x and y deltas. Identical or
        ''' non-adjacent cells fall through and return 0, so two such pairs count as the same
        ''' direction.
        ''' </summary>
        Public Function GetDirection(C1 As MyCell, C2 As MyCell) As Integer
            Select Case C1.Position.X - C2.Position.X
                Case -1
                    Select Case C1.Position.Y - C2.Position.Y
                        Case -1 : Return 1
                        Case 0 : Return 2
                        Case 1 : Return 3
                    End Select
                Case 0
                    Select Case C1.Position.Y - C2.Position.Y
                        Case -1 : Return 4
                        Case 1 : Return 5
                    End Select
                Case 1
                    Select Case C1.Position.Y - C2.Position.Y
                        Case -1 : Return 6
                        Case 0 : Return 7
                        Case 1 : Return 8
                    End Select
            End Select
        End Function

        Public Sub draw(g As Graphics)
            If Oc Is Nothing Then Exit Sub
            Dim HC As HashtableMyCell
            For i As Integer = mInterval.Count - 1 To 0 Step -1
                ' Levels are painted from highest to lowest, so lower levels are drawn over higher
                ' ones where they overlap.
                HC = GetHCell(i)
                For Each kvp As DictionaryEntry In HC
                    Dim S As String = kvp.Key
                    Dim C As MyCell = kvp.Value

                    Dim ST() As String = S.Split(",")
                    Dim tx As Integer = ST(0)
                    Dim ty As Integer = ST(1)
                    Dim Rectangle As Rectangle
                    ' With Pas above 1, the square is centred on the key. For example, with Pas 4
                    ' the key "8,4" draws Rectangle(6, 2, 4, 4).
                    If Me.Pas > 1 Then
                        Rectangle = New Rectangle(tx - Pas / 2, ty - Pas / 2, Pas, Pas)
                    Else : Rectangle = New Rectangle(tx, ty, Pas, Pas)
                    End If
                    Dim Back As Utilities.Dessin.MyBackPathInterieur = C.Back
                    Back.DrawRectangle(g, Rectangle)
                Next
            Next
        End Sub
        ''' <summary>
        ''' Rebuilds the grid, renders it into the map's tiled bitmap layer for this isochrone, then
        ''' frees the grid. Without an origin layer, the bitmap layer is removed instead.
        ''' </summary>
        Public Sub Redraw()
            Dim Keybmp As String = "ISOCHRONE " & Me.ID.ToUpper
            If Me.mCoucheOri IsNot Nothing Then
                ConstruireGrille()

                ' The layer entry is created once and reused on later redraws.
                If Not Me.Oc.ListeBMP.Contains(Keybmp) Then
                    Me.Oc.ListeBMP.Add(Keybmp, New Base.Divers.MyBMPCalque(True, Me))
                End If


                Me.Oc.onProgressInfoText("Dessin des courbes isochrones " & Me.ID)

                ' The map surface is split into tiles, and each tile is saved separately at index
                ' i - 1.
                Dim NbImages As Integer = Base.Divers.MyBMPCalques.GetNbImages(Me.Oc.mWidth, Me.Oc.mHeight)
                Dim ImagesExportees As Boolean = True
                For i As Integer = 1 To NbImages
                    Me.Oc.onPerformStep()
                    Dim RectangleDecoupage As Rectangle = Base.Divers.MyBMPCalques.GetBoundsImage(i, Me.Oc.mWidth, Me.Oc.mHeight)

                    Dim HorsEncart As Boolean = False

                    If Me.Oc.RectangleEncart IsNot Nothing Then
                        If Not RectangleDecoupage.IntersectsWith(Me.Oc.RectangleEncart.ToRectangle) Then
                            ' A tile outside the inset rectangle is stored as Nothing, with no
                            ' drawing.
                            Me.Oc.SaveCalque(Nothing, Keybmp, i - 1)
                            HorsEncart = True
                        End If
                    End If
                    If Not HorsEncart Then
                        Dim Bmpx As New Bitmap(RectangleDecoupage.Width, RectangleDecoupage.Height)
                        Me.Oc.onProgressInfoText("Dessin des courbes isochrones " & Me.ID & " " & i.ToString)
                        Bmpx.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim Gx As Graphics = Graphics.FromImage(Bmpx)
                        ' Shifts drawing so the tile's top-left corner lands at the bitmap origin,
                        ' letting draw work in map pixel coordinates.
                        Gx.TranslateTransform(-RectangleDecoupage.X, -RectangleDecoupage.Y)
                        Gx.Clear(Color.Transparent)
                        ' Limits painting to the map background's rounded outline.
                        Gx.SetClip(Me.Oc.mBackGround.GetRoundedRectPath)
                        draw(Gx)
                        Gx.Dispose()
                        Me.Oc.SaveCalque(Bmpx, Keybmp, i - 1)
                        Bmpx.Dispose()
                    End If
                Next
                ' The grid is needed only for this rendering, so it is released once all tiles are
                ' saved.
                ClearGrille()
            Else : Me.Oc.ListeBMP.Remove(Keybmp)
            End If
        End Sub

        ''' <summary>
        ''' Hashtable typed to string keys and MyCell values. The inherited Hashtable indexer
        ''' returns Nothing for a missing key, which the neighbour scans rely on.
        ''' </summary>
        Public Class HashtableMyCell
            Inherits Hashtable
            ''' <summary>
            ''' Shadows, not Overrides: code holding this object as a plain Hashtable bypasses these
            ''' members.
            ''' </summary>
            Default Public Shadows Property Item(ByVal Cle As String) As MyCell
                Get
                    Return DirectCast(MyBase.Item(Cle), MyCell)
                End Get
                Set(ByVal Value As MyCell)
                    MyBase.Item(Cle) = Value
                End Set
            End Property
            Public Shadows Sub Add(ByVal Cle As String, ByVal R As MyCell)
                MyBase.Add(Cle, R)
            End Sub

            ''' <summary>
            ''' Deep copy: each cell is cloned under its original key.
            ''' </summary>
            Public Shadows Function Clone() As Object
                Dim Ht As New HashtableMyCell
                Dim C2 As MyCell
                For Each Kvp As DictionaryEntry In Me
                    C2 = Kvp.Value
                    Ht.Add(Kvp.Key, DirectCast(C2.Clone, MyCell))
                Next
                Return Ht
            End Function

        End Class
        Partial Public Class MyCell
            ''' <summary>
            ''' Fill brush of the cell, set from the legend of its interval.
            ''' </summary>
            Public Back As New Utilities.Dessin.MyBackPathInterieur

            Public Sub New(V As Double)
                Valeur = V
            End Sub
        End Class

#Region "Sérialisation"
        ''' <summary>
        ''' Copies ID and configuration but not the grid or polygons. Oc is assigned before
        ''' GetProprietesFrom so that OpenCouches can find the layers.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim Cell As New MyIsochrone
            Cell.ID = Me.ID
            Cell.Oc = Me.Oc
            Cell.GetProprietesFrom(Me)
            Return Cell
        End Function

        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Chains to the parameterless constructor first, so the neighbour offset table is
            ' filled before stored values are restored.
            Me.New()
            Serialisation.MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Serialisation goes through MySerialiseur. Fields marked NonSerialized (map and layer
        ''' links) are left Nothing after loading until SetParentCarte and a configuration load
        ''' re-link them.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            Serialisation.MySerialiseur.GetValues(Me, info)
        End Sub

#End Region
    End Class
End Namespace
