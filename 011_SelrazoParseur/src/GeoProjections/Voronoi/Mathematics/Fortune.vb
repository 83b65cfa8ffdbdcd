Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Triangulate

Namespace GeoProjections.Voronoi.Mathematics

    ''' <summary>
    ''' A point given by its coordinates (X at 0, Y at 1).
    ''' </summary>
    Public Class Vector
        Private mData() As Double
        Public Sub New(ByVal Data() As Double)
            mData = Data
        End Sub
        Default Public ReadOnly Property Item(ByVal i As Integer) As Double
            Get
                Return mData(i)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Edge of a Voronoi diagram between two cells: from VVertexA to VVertexB, the circumcentres of
    ''' the two Delaunay triangles that share the sites' edge. VVertexB is Nothing for an edge that
    ''' runs off to infinity (its sites' edge lies on the convex hull).
    ''' </summary>
    Public Class VoronoiEdge
        Public VVertexA As MyTriPoint
        Public VVertexB As MyTriPoint
        Public LeftData As MyTriPoint
        Public RightData As MyTriPoint
    End Class

    ''' <summary>
    ''' Voronoi diagram of a set of sites: its vertices (MyTriPoint), its edges (VoronoiEdge) and,
    ''' once SetPolygonesTriPointArray has run, one cell polygon per site in Meshes, in the order of
    ''' the sites and clipped to Bounds.
    ''' </summary>
    Public Class VoronoiGraph
        Public Event Progress(ByVal Message As String, ByVal n As Integer)
        Public Event ProgressMax(ByVal max As Integer)
        Public Vertizes As New List(Of MyTriPoint)
        Public Edges As New List(Of VoronoiEdge)
        Public Meshes As New List(Of MyTriPointArray)
        Public Bounds As MyRectangleF
        Friend Sites As New List(Of Coordinate)

        Public Sub SetPolygonesTriPointArray()
            Dim Fabrique As New GeometryFactory
            Dim Builder As New VoronoiDiagramBuilder
            Builder.SetSites(Sites)
            Dim Cadre As Geometry = Nothing
            If Bounds IsNot Nothing Then
                Dim Env As New Envelope(Bounds.Left, Bounds.Right, Bounds.Top, Bounds.Bottom)
                Builder.ClipEnvelope = Env
                Cadre = Fabrique.ToGeometry(Env)
            End If
            ' Each cell carries its site; identical sites share one cell.
            Dim Cellules As New Dictionary(Of Coordinate, Geometry)
            Dim Diagramme As GeometryCollection = Builder.GetDiagram(Fabrique)
            For i As Integer = 0 To Diagramme.NumGeometries - 1
                Dim G As Geometry = Diagramme.GetGeometryN(i)
                Cellules(New Coordinate(CType(G.UserData, Coordinate))) = G
            Next
            Meshes.Clear()
            RaiseEvent ProgressMax(Sites.Count - 1)
            For i As Integer = 0 To Sites.Count - 1
                RaiseEvent Progress("Calcul des zones : " & i.ToString & " / " & Sites.Count.ToString, i)
                Dim Zone As New MyTriPointArray
                Dim G As Geometry = Nothing
                If Cellules.TryGetValue(Sites(i), G) Then
                    If Cadre IsNot Nothing Then G = G.Intersection(Cadre)
                    Dim P As Polygon = TryCast(G, Polygon)
                    If P IsNot Nothing AndAlso Not P.IsEmpty Then
                        For Each C As Coordinate In P.ExteriorRing.Coordinates
                            Zone.Add(New MyTriPoint(C.X, C.Y))
                        Next
                    End If
                End If
                Meshes.Add(Zone)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Delaunay triangulation and Voronoi diagram of points. The triangulation is computed by
    ''' NetTopologySuite; the diagram is its dual.
    ''' </summary>
    Public Class Fortune

        Public Shared Function ComputeVoronoiGraph(ByVal Points As MyTriPointArray) As VoronoiGraph
            Dim Sites As New List(Of Coordinate)
            For i As Integer = 0 To Points.Count - 1
                Sites.Add(New Coordinate(Points(i).X, Points(i).Y))
            Next
            Return ComputeVoronoiGraph(Sites)
        End Function

        Private Shared Function ComputeVoronoiGraph(ByVal Sites As List(Of Coordinate)) As VoronoiGraph
            Dim Graph As New VoronoiGraph
            Graph.Sites = Sites
            Dim Triangles As Geometry = GetTriangles(Sites)
            ' Each edge of the triangulation, keyed by its two sites in order, lists the
            ' circumcentres of the triangles on its sides.
            Dim Cotes As New Dictionary(Of String, List(Of MyTriPoint))
            Dim Extremites As New Dictionary(Of String, Coordinate())
            For t As Integer = 0 To Triangles.NumGeometries - 1
                Dim C() As Coordinate = Triangles.GetGeometryN(t).Coordinates
                Dim Centre As Coordinate = Triangle.Circumcentre(C(0), C(1), C(2))
                Dim V As New MyTriPoint(Centre.X, Centre.Y)
                Graph.Vertizes.Add(V)
                For k As Integer = 0 To 2
                    Dim A As Coordinate = C(k), B As Coordinate = C(k + 1)
                    If A.CompareTo(B) > 0 Then
                        Dim S As Coordinate = A : A = B : B = S
                    End If
                    Dim Cle As String = A.X.ToString("R") & ";" & A.Y.ToString("R") & ";" & B.X.ToString("R") & ";" & B.Y.ToString("R")
                    If Not Cotes.ContainsKey(Cle) Then
                        Cotes(Cle) = New List(Of MyTriPoint)
                        Extremites(Cle) = New Coordinate() {A, B}
                    End If
                    Cotes(Cle).Add(V)
                Next
            Next
            For Each Cle As String In Cotes.Keys
                Dim E As New VoronoiEdge
                E.VVertexA = Cotes(Cle)(0)
                If Cotes(Cle).Count > 1 Then E.VVertexB = Cotes(Cle)(1)
                E.LeftData = New MyTriPoint(Extremites(Cle)(0).X, Extremites(Cle)(0).Y)
                E.RightData = New MyTriPoint(Extremites(Cle)(1).X, Extremites(Cle)(1).Y)
                Graph.Edges.Add(E)
            Next
            Return Graph
        End Function

        Private Shared Function GetTriangles(ByVal Sites As List(Of Coordinate)) As Geometry
            Dim Builder As New DelaunayTriangulationBuilder
            Builder.SetSites(Sites)
            Return Builder.GetTriangles(New GeometryFactory)
        End Function

        Private Shared Function ToCoordinates(ByVal Points As List(Of Vector)) As List(Of Coordinate)
            Dim Sites As New List(Of Coordinate)
            For Each P As Vector In Points
                Sites.Add(New Coordinate(P(0), P(1)))
            Next
            Return Sites
        End Function

        ''' <summary>
        ''' Image Width x Height of the triangulation of the points, scaled to fit.
        ''' </summary>
        Public Shared Function GetDelaunayTriangulation(ByVal Width As Integer, ByVal Height As Integer, ByVal Points As List(Of Vector)) As Bitmap
            Dim Sites As List(Of Coordinate) = ToCoordinates(Points)
            Dim Segments As New List(Of Coordinate())
            Dim Triangles As Geometry = GetTriangles(Sites)
            For t As Integer = 0 To Triangles.NumGeometries - 1
                Dim C() As Coordinate = Triangles.GetGeometryN(t).Coordinates
                For k As Integer = 0 To 2
                    Segments.Add(New Coordinate() {C(k), C(k + 1)})
                Next
            Next
            Return Dessine(Width, Height, Sites, Segments)
        End Function

        ''' <summary>
        ''' Image Width x Height of the Voronoi diagram of the points (finite edges), scaled to fit.
        ''' </summary>
        Public Shared Function GetVoronoyMap(ByVal Width As Integer, ByVal Height As Integer, ByVal Points As List(Of Vector)) As Bitmap
            Dim Sites As List(Of Coordinate) = ToCoordinates(Points)
            Dim Segments As New List(Of Coordinate())
            For Each E As VoronoiEdge In ComputeVoronoiGraph(Sites).Edges
                If E.VVertexB IsNot Nothing Then
                    Segments.Add(New Coordinate() {New Coordinate(E.VVertexA.X, E.VVertexA.Y), New Coordinate(E.VVertexB.X, E.VVertexB.Y)})
                End If
            Next
            Return Dessine(Width, Height, Sites, Segments)
        End Function

        ''' <summary>
        ''' Draws the sites and the segments; the sites' extent fills the image less a margin.
        ''' </summary>
        Private Shared Function Dessine(ByVal Width As Integer, ByVal Height As Integer, ByVal Sites As List(Of Coordinate), ByVal Segments As List(Of Coordinate())) As Bitmap
            Dim Bm As New Bitmap(Width, Height)
            Dim Env As New Envelope
            For Each C As Coordinate In Sites
                Env.ExpandToInclude(C)
            Next
            Dim Marge As Single = 10
            Dim Echelle As Double = 1
            If Env.Width > 0 Or Env.Height > 0 Then
                Echelle = Math.Min((Width - 2 * Marge) / If(Env.Width > 0, Env.Width, Double.MaxValue), (Height - 2 * Marge) / If(Env.Height > 0, Env.Height, Double.MaxValue))
            End If
            Dim Ecran = Function(C As Coordinate) New PointF(CSng(Marge + (C.X - Env.MinX) * Echelle), CSng(Marge + (C.Y - Env.MinY) * Echelle))
            Using G As Graphics = Graphics.FromImage(Bm)
                G.Clear(Color.White)
                For Each S As Coordinate() In Segments
                    Dim A As PointF = Ecran(S(0)), B As PointF = Ecran(S(1))
                    If Single.IsInfinity(A.X + A.Y + B.X + B.Y) OrElse Single.IsNaN(A.X + A.Y + B.X + B.Y) Then Continue For
                    G.DrawLine(Pens.Brown, A, B)
                Next
                For Each C As Coordinate In Sites
                    Dim P As PointF = Ecran(C)
                    G.FillEllipse(Brushes.Black, P.X - 2, P.Y - 2, 4, 4)
                Next
            End Using
            Return Bm
        End Function

    End Class
End Namespace
