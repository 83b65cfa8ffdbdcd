' Spatial tests and measurements for map layers: overlap and inclusion between GDI+ regions and
' paths, perimeters, lengths, areas and elevation gain or loss of cartographic items, nearest-item
' searches, and distance tables written to files. The layer-level functions take a collection,
' load its points or paths first (OpenPTS, OpenPTSItems, OpenPaths), then run a per-item loop that
' calls the low-level overloads further down (GetPerimetre, GetArea, GetDeniveles, DistanceZ,
' Distance). Results are mostly Hashtables keyed either by item Identifiant or by 0-based item
' index, holding one Double or MyTriPoint per item. Distances on PointF and GraphicsPath values
' are in drawing-box units; GetDistanceReelle and DistanceReelleFromPTBox turn them into
' real-world values. SetMatriceDistance overloads always run InitTab, then RempliTab per row, then
' RempliFin and CloseTable, in that order.
Imports System.Drawing.Drawing2D
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Data
Imports Selrazo.Utilities.MyString
Imports Selrazo.Windows.Forms.MyBitmap
Imports Selrazo.Utilities.MyDirectory
Imports Selrazo.Utilities.MyFichier
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base.Regroupement
Imports Selrazo.Parseur
Imports Selrazo.Geocodage
Imports Selrazo.Geocodage.MyNetDistance.MyGeoDistance
Imports System.Drawing

Namespace Base
    ''' <summary>
    ''' Stateless helper class: every member is Shared, so it can be called without an instance.
    ''' </summary>
    Public Class MyIntersection

        ''' <summary>
        ''' Merges the path array into one temporary path with GetPath and disposes it once the test
        ''' returns.
        ''' </summary>
        Public Shared Function IsIntersect(ByVal R As Region, ByVal P() As GraphicsPath) As Boolean
            Using gp As GraphicsPath = GetPath(P)
                Return IsIntersect(R, gp)
            End Using
        End Function

        ''' <summary>
        ''' The bounding-rectangle visibility check is a cheap first rejection; only when it passes
        ''' are the vertices tested one by one. The result is true as soon as one vertex of P lies
        ''' inside R, so the test is on vertices only.
        ''' </summary>
        Public Shared Function IsIntersect(ByVal R As Region, ByVal P As GraphicsPath) As Boolean
            Dim a() As PointF = P.PathPoints
            Dim Rec As RectangleF = P.GetBounds
            If R.IsVisible(Rec) Then
                For i As Integer = 0 To a.Length - 1
                    If R.IsVisible(a(i)) Then
                        Return True
                    End If
                Next
            End If

            Return False
        End Function


        ''' <summary>
        ''' Same merging and disposal as the IsIntersect path-array overload, but asks for full
        ''' inclusion.
        ''' </summary>
        Public Shared Function IsInclus(ByVal R As Region, ByVal P() As GraphicsPath) As Boolean
            Using gp As GraphicsPath = GetPath(P)
                Return IsInclus(R, gp)
            End Using
        End Function

        ''' <summary>
        ''' Inclusion means every vertex of P lies in R: the loop returns False on the first vertex
        ''' outside. If the bounding rectangle of P does not touch R at all, the loop is skipped and
        ''' the result is False.
        ''' </summary>
        Public Shared Function IsInclus(ByVal R As Region, ByVal P As GraphicsPath) As Boolean
            Dim a() As PointF = P.PathPoints
            Dim Rec As RectangleF = P.GetBounds
            If R.IsVisible(Rec) Then
                For i As Integer = 0 To a.Length - 1
                    If Not R.IsVisible(a(i)) Then
                        Return False
                    End If
                Next
                Return True
            End If
            Return False
        End Function

        Public Shared Function IsInclus(ByVal C1 As MyCarte, ByVal C2 As MyCarte) As Boolean
            Dim pa, pb As GraphicsPath
            ' A map compared with itself (same Identifiant) is never reported as included.
            If C2.Identifiant = C1.Identifiant Then Return False
            ' The region is built from C1's main outline, as chosen by GetMajeurPath; pa is
            ' disposed straight after and is not used again.
            pa = C1.GetMajeurPath(C1.GetPath)
            Dim R1 As New Region(pa)
            pa.Dispose()
            pb = C2.GetMajeurPath(C2.GetPath)
            ' R1 and pb are disposed on both branches before returning, so neither leaves this
            ' method.
            If IsInclus(R1, pb) Then
                R1.Dispose()
                pb.Dispose()
                Return True
            End If
            R1.Dispose()
            pb.Dispose()
            Return False
        End Function

        Public Shared Function IsInclus(ByVal C1 As MyPolygone, ByVal C2 As MyPolygone) As Boolean
            Dim pa, pb As GraphicsPath
            ' Same rule as the map overload: an item with the same Identifiant is not treated as
            ' inside itself.
            If C2.Identifiant = C1.Identifiant Then Return False
            ' Polygons use the path of the main point set (GetMajeurPoints) rather than a majeur
            ' path of the whole item.
            pa = C1.GetMajeurPoints.GetPath
            Dim R1 As New Region(pa)
            pa.Dispose()
            pb = C2.GetMajeurPoints.GetPath
            If IsInclus(R1, pb) Then
                R1.Dispose()
                pb.Dispose()
                Return True
            End If
            R1.Dispose()
            pb.Dispose()
            Return False
        End Function


        ''' <summary>
        ''' A point counts as a centroid hit when it falls inside the filled area of the region.
        ''' </summary>
        Public Shared Function IsCentroid(ByVal R As Region, ByVal Pt As PointF) As Boolean
            Return R.IsVisible(Pt)
        End Function

        Public Shared Function IsCentroid(ByVal R As Region, ByVal Pt As Point) As Boolean
            Return R.IsVisible(Pt)
        End Function

        ''' <summary>Indique si deux points géographiques possédent au moins une dimension en commun (X ou Y)
        ''' </summary>
        Public Shared Function IsIntersect(ByVal Pts1 As MyPoint, ByVal Pts2 As MyPoint) As Boolean
            ' Both paths are built from the points' arrays; if either is Nothing, any path that
            ' was built is disposed and the answer is False.
            Dim gp1, gp2 As GraphicsPath
            gp1 = Pts1.GetPath
            gp2 = Pts2.GetPath
            If gp1 Is Nothing Or gp2 Is Nothing Then
                If gp1 IsNot Nothing Then gp1.Dispose()
                If gp2 IsNot Nothing Then gp2.Dispose()
                Return False
            End If
            Dim Recf1, Recf2, RecS As RectangleF
            Recf1 = gp1.GetBounds
            Recf2 = gp2.GetBounds
            gp1.Dispose()
            gp2.Dispose()
            ' RectangleF.Intersect yields an empty rectangle when the bounds do not meet. Only
            ' when both width and height are zero is the result False, so bounds touching along an
            ' edge (zero width, non-zero height) still count as sharing a dimension.
            RecS = RectangleF.Intersect(Recf1, Recf2)
            If RecS.Width = 0 And RecS.Height = 0 Then
                Return False
            End If
            Return True
        End Function

        Public Shared Function IsLimitrofPoints(ByVal Pts1 As MyPoint, ByVal Pts2 As MyPoint) As Boolean
            ' Each point array is wrapped in its own MySegments under the labels "A" and "B";
            ' adjacency is then decided by GetNbConnexion, any count above zero meaning the two
            ' touch.
            Dim A As New Parseur.GeoProjections.MySegments, B As New Parseur.GeoProjections.MySegments
            A.Add(Pts1.mOp, "A")
            B.Add(Pts2.mOp, "B")
            Return A.GetNbConnexion(B) > 0
        End Function

        ''' <summary>
        ''' The returned path is new and owned by the caller, who must dispose it. Nothing and
        ''' zero-point entries are skipped, so an all-empty array gives an empty path.
        ''' </summary>
        Public Shared Function GetPath(ByVal P() As GraphicsPath) As GraphicsPath
            Dim gp As New GraphicsPath

            For i As Integer = 0 To P.Length - 1
                If P(i) IsNot Nothing Then
                    If P(i).PointCount > 0 Then
                        ' AddPath with connect False keeps each source path as a separate figure
                        ' instead of joining its start to the previous figure's end.
                        gp.AddPath(P(i), False)
                    End If
                End If
            Next
            Return gp
        End Function

#Region "Calcul de distance entre les objets"
        ''' <summary>
        ''' Maps and polygons get closed perimeters, networks get open lengths; any other parent
        ''' type returns Nothing.
        ''' </summary>
        Public Shared Function GetPerimetres(ByVal IA As MyCoucheFactory, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Select Case IA.TypeParent
                Case Fonctions.TypeDeParent.Carte
                    Return GetPerimetres(CType(IA, MyCartes), POri, PDest)
                Case Fonctions.TypeDeParent.Polygone
                    Return GetPerimetres(CType(IA, MyPolygones), POri, PDest)
                Case Fonctions.TypeDeParent.Reseau
                    Return GetLongueurs(CType(IA, MyReseaux), POri, PDest)
            End Select
            Return Nothing
        End Function

        Public Shared Function GetPerimetres(ByVal Cs As MyCartes, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Dim H As New Hashtable(Cs.Count)
            Dim Perimetre As Double
            Dim C As MyCarte

            ' Points are loaded for the collection and then for each map before any perimeter is
            ' read from mPts.
            Cs.OpenPTS()
            For i As Integer = 0 To Cs.Count - 1
                Cs.Item(i).OpenPTS()
            Next
            For j As Integer = 0 To Cs.Count - 1
                C = Cs.Item(j)
                Perimetre = 0
                ' A map may hold several parts in mPts; the perimeter is the sum over all parts,
                ' each closed back to its first point (IsPoly True).
                For k As Integer = 0 To C.mPts.Count - 1
                    Perimetre += GetPerimetre(C.mPts(k).mOp, True, POri, PDest)
                Next
                ' Keyed by Identifiant: Hashtable.Add throws if two maps share an identifier.
                H.Add(C.Identifiant, Perimetre)
            Next
            Return H
        End Function

        Public Shared Function GetPerimetres(ByVal Ps As MyPolygones, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Dim H As New Hashtable(Ps.Count)
            Dim Perimetre As Double
            Dim C As MyPolygone

            Ps.OpenPTS()
            For i As Integer = 0 To Ps.Count - 1
                Ps.Item(i).OpenPTS()
            Next
            For j As Integer = 0 To Ps.Count - 1
                C = Ps.Item(j)
                Perimetre = 0
                ' Each polygon part is measured as a closed ring and the parts are summed, exactly
                ' as for maps.
                For k As Integer = 0 To C.mPts.Count - 1
                    Perimetre += GetPerimetre(C.mPts(k).mOp, True, POri, PDest)
                Next
                H.Add(C.Identifiant, Perimetre)
            Next
            Return H
        End Function

        Public Shared Function GetLongueurs(ByVal Rs As MyReseaux, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Dim H As New Hashtable(Rs.Count)
            Dim Perimetre As Double
            Dim C As MyReseau

            Rs.OpenPTS()
            For i As Integer = 0 To Rs.Count - 1
                Rs.Item(i).OpenPTS()
            Next
            For j As Integer = 0 To Rs.Count - 1
                C = Rs.Item(j)
                Perimetre = 0
                ' Networks are lines, so IsPoly False: the last point is not joined back to the
                ' first.
                For k As Integer = 0 To C.mPts.Count - 1
                    Perimetre += GetPerimetre(C.mPts(k).mOp, False, POri, PDest)
                Next
                H.Add(C.Identifiant, Perimetre)
            Next
            Return H
        End Function

        ''' <summary>
        ''' Single-network version of GetLongueurs: loads only R's points and returns the summed
        ''' open length of its parts.
        ''' </summary>
        Public Shared Function GetLongueur(ByVal Rs As MyReseaux, ByVal R As MyReseau, ByVal POri As IProjection, ByVal PDest As IProjection) As Double
            R.OpenPTS()
            Dim Perimetre As Double = 0
            For k As Integer = 0 To R.mPts.Count - 1
                Perimetre += GetPerimetre(R.mPts(k).mOp, False, POri, PDest)
            Next
            Return Perimetre
        End Function
        ''' <summary>
        ''' Sums DistanceZ over consecutive point pairs. For a polygon n = Length-1, so the last
        ''' pass uses i = Length-1 and pairs the last point with the first; for a line n = Length-2
        ''' and that closing segment is never reached. Example: square (0,0),(1,0),(1,1),(0,1) gives
        ''' 4 as a polygon and 3 as a line. An empty array yields 0 either way.
        ''' </summary>
        Public Shared Function GetPerimetre(ByVal Pts As MyTriPointArray, ByVal IsPoly As Boolean, ByVal POri As IProjection, ByVal PDest As IProjection) As Double
            Dim Perimetre As Double = 0
            Dim n As Integer
            If IsPoly Then n = Pts.Length - 1 Else n = Pts.Length - 2
            For i As Integer = 0 To n
                ' Points are cloned before going to DistanceZ, which may replace them with
                ' transformed copies.
                Dim Pt0 As MyTriPoint = CType(Pts(i).Clone, MyTriPoint)
                Dim Pt1 As MyTriPoint
                If i = Pts.Length - 1 Then
                    Pt1 = CType(Pts(0).Clone, MyTriPoint)
                Else
                    Pt1 = CType(Pts(i + 1).Clone, MyTriPoint)
                End If
                Perimetre += DistanceZ(Pt0, Pt1, POri, PDest)
            Next
            Return Perimetre
        End Function

        ''' <summary>
        ''' Areas exist only for maps and polygons; networks and other parent types return Nothing.
        ''' </summary>
        Public Shared Function GetAreas(ByVal IA As MyCoucheFactory, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Select Case IA.TypeParent
                Case Fonctions.TypeDeParent.Carte
                    Return GetAreas(CType(IA, MyCartes), POri, PDest)
                Case Fonctions.TypeDeParent.Polygone
                    Return GetAreas(CType(IA, MyPolygones), POri, PDest)
            End Select
            Return Nothing
        End Function

        Public Shared Function GetAreas(ByVal Cs As MyCartes, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Dim H As New Hashtable(Cs.Count)
            Dim Area As Double
            Dim C As MyCarte

            ' Unlike the polygon overload this loop does not call OpenPTS, so each map's mPts must
            ' already hold its parts when it is called.
            For j As Integer = 0 To Cs.Count - 1
                C = Cs.Item(j)
                Area = 0
                For k As Integer = 0 To C.mPts.Count - 1
                    Area += GetArea(C.mPts(k).mOp, POri, PDest)
                Next
                H.Add(C.Identifiant, Area)
            Next
            Return H
        End Function

        Public Shared Function GetAreas(ByVal Ps As MyPolygones, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Dim H As New Hashtable(Ps.Count)
            Dim Area As Double
            Dim P As MyPolygone

            ' Points are loaded for the collection and then each polygon before the areas are
            ' summed.
            Ps.OpenPTS()
            For i As Integer = 0 To Ps.Count - 1
                Ps.Item(i).OpenPTS()
            Next
            For j As Integer = 0 To Ps.Count - 1
                P = Ps.Item(j)
                Area = 0
                For k As Integer = 0 To P.mPts.Count - 1
                    Area += GetArea(P.mPts(k).mOp, POri, PDest)
                Next
                H.Add(P.Identifiant, Area)
            Next
            Return H
        End Function

        ''' <summary>
        ''' Trapezoid (shoelace) area: for each edge, including the closing edge from the last point
        ''' to the first, it adds (x0-x1) times the mean height, written as |y0-y1|/2 + min(y0,y1).
        ''' Example: unit square (0,0),(1,0),(1,1),(0,1) gives edge terms 0, 0, 1, 0, so the area is
        ''' 1. The sign depends on winding, hence the final Math.Abs.
        ''' </summary>
        Public Shared Function GetArea(ByVal Pts As MyTriPointArray, ByVal POri As IProjection, ByVal PDest As IProjection) As Double
            Dim Area As Double = 0
            Dim L, l1, xmin, T As Object
            For i As Integer = 0 To Pts.Length - 1
                Dim Pt0 As MyTriPoint = CType(Pts(i).Clone, MyTriPoint)
                Dim Pt1 As MyTriPoint
                If i + 1 = Pts.Length Then
                    Pt1 = CType(Pts(0).Clone, MyTriPoint)
                Else
                    Pt1 = CType(Pts(i + 1).Clone, MyTriPoint)
                End If
                ' Coordinates are reprojected only when both projections are set and differ; no
                ' unit conversion follows, so the area is in squared units of the coordinates
                ' used.
                If POri IsNot Nothing AndAlso PDest IsNot Nothing AndAlso Not PDest.Equals(POri) Then
                    Dim PT As New MyProjectionTransform()
                    PT.ProjectionSource = POri
                    PT.ProjectionDestination = PDest
                    Pt0 = PT.Transform(Pt0)
                    Pt1 = PT.Transform(Pt1)
                End If
                L = Pt0.X - Pt1.X
                l1 = Math.Abs(Pt0.Y - Pt1.Y)
                xmin = Math.Min(Pt0.Y, Pt1.Y)
                T = L * l1 / 2
                Dim G As Object = L * xmin
                Dim S As Object = T + G
                Area += S
            Next
            Area = Math.Abs(Area)
            Return Area
        End Function

        ''' <summary>
        ''' Elevation totals exist for maps, polygons and networks; any other parent type returns
        ''' Nothing.
        ''' </summary>
        Public Shared Function GetDeniveles(ByVal IA As MyCoucheFactory, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Select Case IA.TypeParent
                Case Fonctions.TypeDeParent.Carte
                    Return GetDeniveles(CType(IA, MyCartes), POri, PDest)
                Case Fonctions.TypeDeParent.Polygone
                    Return GetDeniveles(CType(IA, MyPolygones), POri, PDest)
                Case Fonctions.TypeDeParent.Reseau
                    Return GetDeniveles(CType(IA, MyReseaux), POri, PDest)
            End Select
            Return Nothing
        End Function

        Public Shared Function GetDeniveles(ByVal Cs As MyCartes, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Dim H As New Hashtable(Cs.Count)
            Dim Denivele As MyTriPoint
            Dim Denivele2 As MyTriPoint
            Dim C As MyCarte

            ' Points are loaded for the collection and for each map before mPts is read.
            Cs.OpenPTS()
            For i As Integer = 0 To Cs.Count - 1
                Cs.Item(i).OpenPTS()
            Next
            For j As Integer = 0 To Cs.Count - 1
                C = Cs.Item(j)
                Denivele = New MyTriPoint
                ' The per-part totals are added together: X collects total ascent and Y total
                ' descent over all parts of the map, each part closed as a ring.
                For k As Integer = 0 To C.mPts.Count - 1
                    Denivele2 = GetDeniveles(C.mPts(k).mOp, True, POri, PDest)
                    Denivele.X += Denivele2.X
                    Denivele.Y += Denivele2.Y
                Next
                H.Add(C.Identifiant, Denivele)
            Next
            Return H
        End Function

        Public Shared Function GetDeniveles(ByVal Ps As MyPolygones, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Dim H As New Hashtable(Ps.Count)
            Dim Denivele As MyTriPoint
            Dim Denivele2 As MyTriPoint
            Dim P As MyPolygone

            Ps.OpenPTS()
            For i As Integer = 0 To Ps.Count - 1
                Ps.Item(i).OpenPTS()
            Next
            For j As Integer = 0 To Ps.Count - 1
                P = Ps.Item(j)
                Denivele = New MyTriPoint
                For k As Integer = 0 To P.mPts.Count - 1
                    Denivele2 = GetDeniveles(P.mPts(k).mOp, True, POri, PDest)
                    Denivele.X += Denivele2.X
                    Denivele.Y += Denivele2.Y
                Next
                ' One MyTriPoint per polygon, keyed by Identifiant; a duplicate identifier makes
                ' Hashtable.Add throw.
                H.Add(P.Identifiant, Denivele)
            Next
            Return H
        End Function

        Public Shared Function GetDeniveles(ByVal Rs As MyReseaux, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
            Dim H As New Hashtable(Rs.Count)
            Dim Denivele As MyTriPoint
            Dim Denivele2 As MyTriPoint
            Dim R As MyReseau

            Rs.OpenPTS()
            For i As Integer = 0 To Rs.Count - 1
                Rs.Item(i).OpenPTS()
            Next
            For j As Integer = 0 To Rs.Count - 1
                R = Rs.Item(j)
                Denivele = New MyTriPoint
                For k As Integer = 0 To R.mPts.Count - 1
                    ' Networks are open lines, so the last point is not compared with the first.
                    Denivele2 = GetDeniveles(R.mPts(k).mOp, False, POri, PDest)
                    Denivele.X += Denivele2.X
                    Denivele.Y += Denivele2.Y
                Next
                H.Add(R.Identifiant, Denivele)
            Next
            Return H
        End Function

        ''' <summary>
        ''' Walks consecutive points and splits each change in Z: a rise goes into X and a drop (or
        ''' no change) into Y, so both stay non-negative. Example: Z = 100, 150, 120 as a line gives
        ''' X = 50, Y = 30; as a polygon the closing step 120 to 100 adds 20, giving Y = 50.
        ''' </summary>
        Public Shared Function GetDeniveles(ByVal Pts As MyTriPointArray, ByVal IsPoly As Boolean, ByVal POri As IProjection, ByVal PDest As IProjection) As MyTriPoint
            Dim Denivele As MyTriPoint = New MyTriPoint
            Dim n As Integer
            If IsPoly Then n = Pts.Length - 1 Else n = Pts.Length - 2
            For i As Integer = 0 To n
                Dim Pt0 As MyTriPoint = Pts(i)
                Dim Pt1 As MyTriPoint
                If i = Pts.Length - 1 Then
                    Pt1 = Pts(0)
                Else
                    Pt1 = Pts(i + 1)
                End If
                If Pt1.Z > Pt0.Z Then
                    Denivele.X += (Pt1.Z - Pt0.Z)
                Else
                    Denivele.Y += (Pt0.Z - Pt1.Z)
                End If
            Next
            Return Denivele
        End Function

        ''' <summary>
        ''' Distance and travel time from one fixed address (ville, Adresse, pays, cp) to the
        ''' address of every row of the layer's table, written to Fichier as one row per record.
        ''' </summary>
        Public Shared Sub SetMatriceDistance(ByVal IA1 As MyCoucheFactory, ByVal Fichier As String, ByVal Adresse As String, ByVal cp As String, ByVal ville As String, ByVal pays As String, ByVal ChampAdresse As String, ByVal Champcp As String, ByVal Champville As String, ByVal Champpays As String, ByVal mt As ModeTransport)
            Dim IndiceVille, Indicecp, Indicepays, IndiceAdresse As Integer
            Dim Tab As MyTable
            Dim vp As MyVariable
            Dim LVs As MyVariables
            Dim Str As String
            LVs = New MyVariables
            ' The first output column is a clone of the layer's identifier variable, so output
            ' rows can be joined back to the layer.
            vp = IA1.Variables(IA1.IDIndex).Clone
            vp.Nom = vp.Nom
            LVs.Add(vp)
            LVs.Add("DISTANCE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
            LVs.Add("TEMPS", MyVariable.TypeDeVariable.Numeric, "0.00", "")
            LVs.Add("DISTANCE_STR", MyVariable.TypeDeVariable.C, "", "", 100)
            LVs.Add("TEMPS_STR", MyVariable.TypeDeVariable.C, "", "", 100)

            Tab = New MyTable
            Tab.NouveauFichier = Fichier
            ' InitTab must run before RempliTab; the output layout is identifier, DISTANCE, TEMPS,
            ' DISTANCE_STR, TEMPS_STR, matching LVs indexes 0 to 4.
            Tab.InitTab(LVs)
            ' IndiceVariable returns a 0-based position while Cell columns are 1-based, hence the
            ' "+ 1" on every Cell call below.
            IndiceAdresse = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(ChampAdresse)
            Indicecp = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champcp)
            IndiceVille = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champville)
            Indicepays = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champpays)
            'on balaye tous les points de la carte
            For i As Integer = 1 To IA1.TableSELRAZO.N
                Str = IA1.TableSELRAZO.Cell(i, IA1.IDIndex + 1)
                LVs(0).Valeur = Str
                Dim vil As String = IA1.TableSELRAZO.Cell(i, IndiceVille + 1)
                Dim adr As String = IA1.TableSELRAZO.Cell(i, IndiceAdresse + 1)
                Dim cp1 As String = IA1.TableSELRAZO.Cell(i, Indicecp + 1)
                Dim pay As String = IA1.TableSELRAZO.Cell(i, Indicepays + 1)
                Dim N As New MyNetDistance
                ' The fixed address is the origin and the current row's address is the
                ' destination.
                N.ChercheTempsParcours(ville, Adresse, pays, cp, vil, adr, pay, cp1, mt)
                Dim BestPosition As MyNetDistance.MyGeoDistance = N.BestPosition
                If BestPosition IsNot Nothing Then
                    LVs(1).Valeur = CStr(BestPosition.Distance)
                    LVs(2).Valeur = CStr(BestPosition.Duration)
                    LVs(3).Valeur = BestPosition.DistanceString
                    LVs(4).Valeur = BestPosition.DurationString
                Else
                    LVs(1).Valeur = ","
                    LVs(2).Valeur = ","
                    LVs(3).Valeur = ""
                    LVs(4).Valeur = ""
                End If
                Tab.RempliTab(LVs, True)
            Next
            ' RempliFin and CloseTable run once, after all rows are written.
            Tab.RempliFin()
            Tab.CloseTable()
        End Sub

        ''' <summary>
        ''' Full origin-destination matrix over one layer: each ordered pair of distinct rows gets
        ''' one output row, so N records give N*(N-1) rows (3 records give 6). Both directions are
        ''' queried separately.
        ''' </summary>
        Public Shared Sub SetMatriceDistance(ByVal IA1 As MyCoucheFactory, ByVal Fichier As String, ByVal ChampAdresse As String, ByVal Champcp As String, ByVal Champville As String, ByVal Champpays As String, ByVal mt As ModeTransport)
            Dim IndiceVille, Indicecp, Indicepays, IndiceAdresse As Integer
            Dim Tab As MyTable
            Dim vp1, vp2 As MyVariable
            Dim LVs As New MyVariables
            vp1 = IA1.Variables(IA1.IDIndex).Clone
            ' Two copies of the identifier variable, suffixed "_ORI" and "_DEST", become the first
            ' two columns.
            vp1.Nom = vp1.Nom & "_ORI"
            LVs.Add(vp1)
            vp2 = IA1.Variables(IA1.IDIndex).Clone
            vp2.Nom = vp2.Nom & "_DEST"
            LVs.Add(vp2)
            LVs.Add("DISTANCE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
            LVs.Add("TEMPS", MyVariable.TypeDeVariable.Numeric, "0.00", "")
            LVs.Add("DISTANCE_STR", MyVariable.TypeDeVariable.C, "", "", 100)
            LVs.Add("TEMPS_STR", MyVariable.TypeDeVariable.C, "", "", 100)


            Tab = New MyTable
            Tab.NouveauFichier = Fichier
            Tab.InitTab(LVs)
            IndiceAdresse = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(ChampAdresse)
            Indicecp = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champcp)
            IndiceVille = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champville)
            Indicepays = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champpays)
            'on balaye tous les points de la carte
            Dim Str As String
            For i As Integer = 1 To IA1.TableSELRAZO.N
                Str = IA1.TableSELRAZO.Cell(i, IA1.IDIndex + 1)
                LVs(0).Valeur = Str
                'on cherche dans toutes les cartes
                For j As Integer = 1 To IA1.TableSELRAZO.N
                    ' A row is never paired with itself.
                    If i = j Then
                        'on saute
                    Else
                        Dim Str1 As String = IA1.TableSELRAZO.Cell(j, IA1.IDIndex + 1)
                        Dim vil As String = IA1.TableSELRAZO.Cell(i, IndiceVille + 1)
                        Dim adr As String = IA1.TableSELRAZO.Cell(i, IndiceAdresse + 1)
                        Dim cp As String = IA1.TableSELRAZO.Cell(i, Indicecp + 1)
                        Dim pay As String = IA1.TableSELRAZO.Cell(i, Indicepays + 1)
                        Dim vil1 As String = IA1.TableSELRAZO.Cell(j, IndiceVille + 1)
                        Dim adr1 As String = IA1.TableSELRAZO.Cell(j, IndiceAdresse + 1)
                        Dim cp1 As String = IA1.TableSELRAZO.Cell(j, Indicecp + 1)
                        Dim pay1 As String = IA1.TableSELRAZO.Cell(j, Indicepays + 1)

                        LVs(1).Valeur = Str1
                        Dim N As New MyNetDistance
                        ' Row i's address is the origin and row j's is the destination; a new
                        ' MyNetDistance is created for each pair.
                        N.ChercheTempsParcours(vil, adr, pay, cp, vil1, adr1, pay1, cp1, mt)
                        Dim BestPosition As MyNetDistance.MyGeoDistance = N.BestPosition
                        If BestPosition IsNot Nothing Then
                            LVs(2).Valeur = CStr(BestPosition.Distance)
                            LVs(3).Valeur = CStr(BestPosition.Duration)
                            LVs(4).Valeur = BestPosition.DistanceString
                            LVs(5).Valeur = BestPosition.DurationString
                        Else
                            LVs(2).Valeur = ","
                            LVs(3).Valeur = ","
                            LVs(4).Valeur = ""
                            LVs(5).Valeur = ""
                        End If
                        Tab.RempliTab(LVs, True)
                    End If
                Next
            Next
            Tab.RempliFin()
            Tab.CloseTable()
        End Sub

        ''' <summary>
        ''' Straight-line distance matrix between two layers: every record of IA1 is paired with
        ''' every record of IA2, giving N1*N2 rows, including pairs of the same item when IA1 and
        ''' IA2 are the same layer.
        ''' </summary>
        Public Shared Sub SetMatriceDistance(ByVal Cs As MyCartes, ByVal Fichier As String, ByVal IA1 As MyCoucheFactory, ByVal IA2 As MyCoucheFactory, ByVal POri As IProjection, ByVal PDest As IProjection)
            Dim Tab As MyTable
            Dim vp1, vp2 As MyVariable
            Dim LVs As New MyVariables
            vp1 = IA1.Variables(IA1.IDIndex).Clone
            ' Column names are built as LAYERNAME_IDVAR; if both give the same name (for example
            ' the same layer twice), the second gets "_2" so the table has distinct columns.
            vp1.Nom = IA1.NomCouche.ToUpper & "_" & vp1.Nom
            LVs.Add(vp1)
            vp2 = IA2.Variables(IA2.IDIndex).Clone
            vp2.Nom = IA2.NomCouche.ToUpper & "_" & vp2.Nom
            If vp2.Nom = vp1.Nom Then
                vp2.Nom = vp2.Nom & "_2"
            End If
            LVs.Add(vp2)
            LVs.Add("DISTANCE", MyVariable.TypeDeVariable.Numeric, "0.00", "")

            Tab = New MyTable
            Tab.NouveauFichier = Fichier
            Tab.InitTab(LVs)
            For i As Integer = 1 To IA1.TableSELRAZO.N
                ' Record numbers run from 1 to N and GetCentreIA turns them into item positions.
                Dim M1 As MyTriPoint = GetCentreIA(Cs, IA1, i)
                Dim Str As String = IA1.TableSELRAZO.Cell(i, IA1.IDIndex + 1)
                LVs(0).Valeur = Str
                For j As Integer = 1 To IA2.TableSELRAZO.N
                    Dim M2 As MyTriPoint = GetCentreIA(Cs, IA2, j)
                    Dim Str1 As String = IA2.TableSELRAZO.Cell(j, IA2.IDIndex + 1)
                    LVs(1).Valeur = Str1
                    ' DistanceZ reprojects and converts units, so the value is in PDest's unit
                    ' when PDest is set.
                    LVs(2).Valeur = DistanceZ(M1, M2, POri, PDest).ToString
                    Tab.RempliTab(LVs, True)
                Next
            Next
            Tab.RempliFin()
            Tab.CloseTable()

        End Sub

        ''' <summary>
        ''' Returns the position of the item of record number Index: the callers pass record
        ''' numbers starting at 1.
        ''' </summary>
        Public Shared Function GetCentreIA(ByVal Cs As MyCartes, ByVal IA As MyCoucheFactory, ByVal Index As Integer) As MyTriPoint
            Dim CoordC As MyTriPoint
            Select Case IA.TypeParent

            End Select
            ' Row Index of TableSELRAZO is paired with item Index-1 of the layer, so the callers
            ' rely on the items being in the same order as the table rows.
            CoordC = IA.Item(Index - 1).GetPosition
            Return CoordC
        End Function

        ''' <summary>
        ''' For each map, the distance to the nearest polygon, keyed by the map's 0-based index. In
        ''' Centroid mode the centre of the map's main part is measured; in Intersection or
        ''' Inclusion mode its whole path set is. All distances are in drawing-box units.
        ''' </summary>
        Public Shared Function GetDistance(ByVal Ps As MyPolygones, ByVal Cs As MyCartes, ByVal TI As Fonctions.TypeIntersection) As Hashtable
            Dim H As New Hashtable(Cs.Count)
            ' Points, point items and paths of the maps must be loaded before the loop reads mPts
            ' and Path; the polygons only need their paths.
            Cs.OpenPTS()
            Cs.OpenPTSItems()
            Cs.OpenPaths()
            Ps.OpenPaths()

            For i As Integer = 0 To Cs.Count - 1
                Dim oC As MyCarte = Cs.Item(i)
                Dim PtC1 As MyTriPoint
                Dim gp() As GraphicsPath
                Dim D As Double
                Select Case TI
                    Case Fonctions.TypeIntersection.Centroid
                        PtC1 = oC.mPts.Item(oC.mPts.GetMajeurPointsIndex).Center
                        D = Distance(PtC1.ToPointF, Ps)
                    Case Fonctions.TypeIntersection.Intersection, Fonctions.TypeIntersection.Inclusion
                        gp = oC.mPts.Path
                        D = Distance(gp, Ps)
                End Select
                H.Add(i, D)
            Next
            ' The maps' loaded data is released after the loop.
            Cs.ClosePTSItems()
            Cs.ClosePTS()
            Cs.ClosePaths()
            Return H
        End Function
        ''' <summary>
        ''' Same scheme as the polygon overload, measured against networks, whose line vertices are
        ''' used.
        ''' </summary>
        Public Shared Function GetDistance(ByVal Rs As MyReseaux, ByVal Cs As MyCartes, ByVal TI As Fonctions.TypeIntersection) As Hashtable
            Dim H As New Hashtable(Cs.Count)
            Cs.OpenPTS()
            Cs.OpenPTSItems()
            Cs.OpenPaths()
            Rs.OpenPaths()

            For i As Integer = 0 To Cs.Count - 1
                Dim oC As MyCarte = Cs.Item(i)
                Dim PtC1 As MyTriPoint
                Dim gp() As GraphicsPath
                Dim D As Double
                Select Case TI
                    Case Fonctions.TypeIntersection.Centroid
                        PtC1 = oC.mPts.Item(oC.mPts.GetMajeurPointsIndex).Center
                        D = Distance(PtC1.ToPointF, Rs)
                    Case Fonctions.TypeIntersection.Intersection, Fonctions.TypeIntersection.Inclusion
                        gp = oC.mPts.Path
                        D = Distance(gp, Rs)
                End Select
                H.Add(i, D)
            Next
            Cs.ClosePTSItems()
            Cs.ClosePTS()
            Cs.ClosePaths()
            Return H
        End Function

        ''' <summary>
        ''' Same scheme against a point layer: centroid mode compares the map centre with each point
        ''' position, the other modes test each point against the map's paths.
        ''' </summary>
        Public Shared Function GetDistance(ByVal Vs As MyVilles, ByVal Cs As MyCartes, ByVal TI As Fonctions.TypeIntersection) As Hashtable
            Dim H As New Hashtable(Cs.Count)
            Cs.OpenPTS()
            Cs.OpenPTSItems()
            Cs.OpenPaths()

            For i As Integer = 0 To Cs.Count - 1
                Dim oC As MyCarte = Cs.Item(i)
                Dim PtC1 As MyTriPoint
                Dim gp() As GraphicsPath
                Dim D As Double
                Select Case TI
                    Case Fonctions.TypeIntersection.Centroid
                        PtC1 = oC.mPts.Item(oC.mPts.GetMajeurPointsIndex).Center
                        D = Distance(PtC1, Vs)
                    Case Fonctions.TypeIntersection.Intersection, Fonctions.TypeIntersection.Inclusion
                        gp = oC.mPts.Path
                        D = Distance(gp, Vs)
                End Select
                H.Add(i, D)
            Next
            Cs.ClosePTSItems()
            Cs.ClosePTS()
            Cs.ClosePaths()
            Return H
        End Function

        ''' <summary>
        ''' Distances from a single drawing-box point Pt to each item of IA, keyed by 0-based item
        ''' index. A layer with no table gives an empty Hashtable, and parent types other than map,
        ''' polygon and point leave it empty too.
        ''' </summary>
        Public Shared Function GetDistance(ByVal Pt As MyTriPoint, ByVal IA As MyCoucheFactory, ByVal Carte As MyCartes, ByVal TI As Fonctions.TypeIntersection, ByVal IsOpenPath As Boolean) As Hashtable
            If IA.TableSELRAZO Is Nothing Then Return New Hashtable
            Dim H As New Hashtable(IA.TableSELRAZO.N)
            Select Case IA.TypeParent
                Case Fonctions.TypeDeParent.Carte
                    Dim Cs As MyCartes = IA
                    ' IsOpenPath lets a caller that has already loaded the paths skip reloading
                    ' them.
                    If Not IsOpenPath Then Cs.OpenPaths()
                    For i As Integer = 0 To Cs.Count - 1
                        Dim c As MyCarte = Cs.Item(i)
                        Dim Pt1 As MyTriPoint
                        Dim D1 As Double
                        Dim gp() As GraphicsPath
                        Select Case TI
                            Case Fonctions.TypeIntersection.Centroid
                                ' The item centre is in real coordinates, so it is converted to
                                ' box coordinates with GetPTPBoxFromReelCoordonnees before being
                                ' compared with Pt.
                                Pt1 = GetCentreIA(Carte, Cs, i + 1)
                                D1 = Distance(Pt.ToPointF, Carte.GetPTPBoxFromReelCoordonnees(Pt1))
                            Case Fonctions.TypeIntersection.Intersection, Fonctions.TypeIntersection.Inclusion
                                gp = c.mPts.Path
                                ' A Pt inside any of the item's paths gives 0; otherwise the
                                ' nearest vertex distance is used.
                                D1 = Distance(gp, Pt.ToPointF)
                        End Select
                        H.Add(i, D1)
                    Next
                Case Fonctions.TypeDeParent.Polygone
                    Dim Ps As MyPolygones = IA
                    If Not IsOpenPath Then Ps.OpenPaths()
                    For i As Integer = 0 To Ps.Count - 1
                        Dim c As MyPolygone = Ps.Item(i)
                        Dim Pt1 As MyTriPoint
                        Dim D1 As Double
                        Dim gp() As GraphicsPath
                        Select Case TI
                            Case Fonctions.TypeIntersection.Centroid
                                Pt1 = GetCentreIA(Carte, Ps, i + 1)
                                D1 = Distance(Pt.ToPointF, Carte.GetPTPBoxFromReelCoordonnees(Pt1))
                            Case Fonctions.TypeIntersection.Intersection, Fonctions.TypeIntersection.Inclusion
                                gp = c.mPts.Path
                                D1 = Distance(gp, Pt.ToPointF)
                        End Select
                        H.Add(i, D1)
                    Next
                ' Point layers ignore TI: each point's position is converted to box coordinates
                ' and measured directly.
                Case Fonctions.TypeDeParent.Point
                    Dim Vs As MyVilles = IA
                    For i As Integer = 0 To Vs.Count - 1
                        Dim c As MyVille = Vs.Item(i)
                        Dim PtC1 As MyTriPoint = c.GetPosition
                        Dim D1 As Double = Distance(Pt.ToPointF, Carte.GetPTPBoxFromReelCoordonnees(PtC1))
                        H.Add(i, D1)
                    Next
            End Select

            Return H
        End Function

        ''' <summary>
        ''' Rescales box distances to real units by the ratio OrigineBounds.Width / Bounds.Width.
        ''' Example: original width 100000 drawn 500 wide gives a factor of 200, so a box distance
        ''' of 3 becomes 600. Keys are kept unchanged.
        ''' </summary>
        Public Shared Function GetDistanceReelle(ByVal H As Hashtable, ByVal Carte As MyCartes) As Hashtable
            Dim H1 As New Hashtable(H.Count)
            For Each D As DictionaryEntry In H
                H1.Add(D.Key, CDbl(D.Value) * Carte.OrigineBounds.Width / Carte.Bounds.Width)
            Next
            Return H1
        End Function

        ''' <summary>
        ''' Planar distance between two points; with a projection set it is converted from the
        ''' projection's unit into kilometres, otherwise it stays in coordinate units.
        ''' </summary>
        Public Shared Function DistanceReelleFromPTBox(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint, ByVal Vitesse As Double, ByVal IsVitesse As Boolean, ByVal Cs As MyCartes) As Double
            Dim Dist As Double = Distance(Pt1, Pt2)
            If Cs.Projection IsNot Nothing Then
                Dist = Distance(Pt1, Pt2)
                Dim Pt As MyTriPoint = MyDISTANCE.ConversionDistancesEntree(New MyTriPoint(Dist, Dist), Cs.Projection.Unite)
                Pt = MyDISTANCE.ConversionDistancesSortie(Pt, IProjection.UniteLongueur.KILOMETRES)
                Dist = Pt.X
            End If
            ' With IsVitesse the distance is divided by the speed and multiplied by 60: 30 km at
            ' 60 gives 30, a time in minutes when the speed is per hour. A speed of 0 gives an
            ' infinite or NaN Double, not an exception.
            If IsVitesse Then
                Return Dist / Vitesse * 60
            End If
            Return Dist
        End Function

        ''' <summary>
        ''' Plain 2D Euclidean distance; Z is ignored.
        ''' </summary>
        Public Shared Function Distance(ByVal Pt1 As PointF, ByVal Pt2 As PointF) As Double
            Dim dc As Double = (Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2
            Return Math.Sqrt(dc)
        End Function

        Public Shared Function Distance(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double
            Dim dc As Double = (Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2
            Return Math.Sqrt(dc)
        End Function

        ''' <summary>
        ''' 3D Euclidean distance, Z included, in the points' own units.
        ''' </summary>
        Public Shared Function DistanceZ(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double
            Dim dc As Double = (Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2 + (Pt1.Z - Pt2.Z) ^ 2
            Return Math.Sqrt(dc)
        End Function

        ''' <summary>
        ''' Reprojects both points when the two projections are set and differ, converts the
        ''' coordinates to metres from PDest's unit, takes the 3D distance and converts it back, so
        ''' the result is in PDest's unit. With PDest Nothing no conversion happens at all.
        ''' </summary>
        Public Shared Function DistanceZ(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint, ByVal POri As IProjection, ByVal PDest As IProjection) As Double
            If POri IsNot Nothing AndAlso PDest IsNot Nothing AndAlso Not PDest.Equals(POri) Then
                Dim PT As New MyProjectionTransform()
                PT.ProjectionSource = POri
                PT.ProjectionDestination = PDest
                Pt1 = PT.Transform(Pt1)
                Pt2 = PT.Transform(Pt2)
            End If
            If PDest IsNot Nothing Then
                'conversion en mètres
                Pt1 = MyDISTANCE.ConversionDistancesEntree(Pt1, PDest.Unite)
                Pt2 = MyDISTANCE.ConversionDistancesEntree(Pt2, PDest.Unite)
            End If
            Dim dc As Double = (Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2 + (Pt1.Z - Pt2.Z) ^ 2
            dc = Math.Sqrt(dc)
            If PDest IsNot Nothing Then
                dc = MyDISTANCE.ConversionDistancesFromMetres(dc, PDest.Unite)
            End If
            Return dc
        End Function

        ''' <summary>
        ''' Smallest distance from Pt2 to the vertices of Pt1, not to the segments between them. The
        ''' array must hold at least one point.
        ''' </summary>
        Public Shared Function Distance(ByVal Pt1() As PointF, ByVal Pt2 As PointF) As Double
            Dim d As Double = Distance(Pt1(0), Pt2)
            For i As Integer = 1 To Pt1.Length - 1
                d = Math.Min(d, Distance(Pt1(i), Pt2))
            Next
            Return d
        End Function

        ''' <summary>
        ''' Starts at Double.MaxValue so paths with no points are skipped; if every path is empty
        ''' the result stays Double.MaxValue. A point inside any path's fill gives 0, otherwise the
        ''' nearest vertex of any path. Pa must hold at least one element.
        ''' </summary>
        Public Shared Function Distance(ByVal Pa() As GraphicsPath, ByVal Pt2 As PointF) As Double
            Dim d As Double = Double.MaxValue
            If Pa(0).PathData.Points.Length > 0 Then
                If Pa(0).IsVisible(Pt2) Then
                    d = 0
                Else
                    d = Distance(Pa(0).PathPoints, Pt2)
                End If
            End If
            For i As Integer = 1 To Pa.Length - 1
                If Pa(i).PathData.Points.Length > 0 Then
                    If Pa(i).IsVisible(Pt2) Then
                        d = 0
                    Else
                        d = Math.Min(d, Distance(Pa(i).PathPoints, Pt2))
                    End If
                End If
            Next
            Return d
        End Function

        ''' <summary>
        ''' Minimum of the previous overload over every point of Pt2; the array must not be empty.
        ''' </summary>
        Public Shared Function Distance(ByVal Pa() As GraphicsPath, ByVal Pt2 As PointF()) As Double
            Dim d As Double = Distance(Pa, Pt2(0))
            For i As Integer = 1 To Pt2.Length - 1
                d = Math.Min(d, Distance(Pa, Pt2(i)))
            Next
            Return d
        End Function

        ''' <summary>
        ''' Only Pa2's vertices are tested against Pa1's fills and vertices, so swapping the
        ''' arguments can give a different value.
        ''' </summary>
        Public Shared Function Distance(ByVal Pa1() As GraphicsPath, ByVal Pa2() As GraphicsPath) As Double
            Dim d As Double = Distance(Pa1, Pa2(0).PathPoints)
            For i As Integer = 1 To Pa2.Length - 1
                d = Math.Min(d, Distance(Pa1, Pa2(i).PathPoints))
            Next
            Return d
        End Function

        ''' <summary>
        ''' Each network's vertices are measured against Pa; Rs must hold at least one network.
        ''' </summary>
        Public Shared Function Distance(ByVal Pa() As GraphicsPath, ByVal Rs As MyReseaux) As Double
            Dim d As Double = Distance(Pa, Rs(0).ToReseau.mPath.PathPoints)
            For i As Integer = 1 To Rs.Count - 1
                d = Math.Min(d, Distance(Pa, Rs(i).ToReseau.mPath.PathPoints))
            Next
            Return d
        End Function

        ''' <summary>
        ''' Nearest vertex of any network line to Pt1; a point between two vertices of a line is
        ''' measured to the closer vertex.
        ''' </summary>
        Public Shared Function Distance(ByVal Pt1 As PointF, ByVal Rs As MyReseaux) As Double
            Dim d As Double = Distance(Rs(0).ToReseau.mPath.PathPoints, Pt1)
            For i As Integer = 1 To Rs.Count - 1
                d = Math.Min(d, Distance(Rs(i).ToReseau.mPath.PathPoints, Pt1))
            Next
            Return d
        End Function

        ''' <summary>
        ''' Identifier of the network whose nearest vertex is closest to Pt1. With equal distances
        ''' the first network keeps the win, because only a strictly smaller value replaces it.
        ''' </summary>
        Public Shared Function GetMinDistanceID(ByVal Pt1 As PointF, ByVal Rs As MyReseaux) As String
            Dim id As String = ""
            Dim d As Double = Distance(Rs(0).ToReseau.mPath.PathPoints, Pt1)
            id = Rs(0).Identifiant
            For i As Integer = 1 To Rs.Count - 1
                Dim d2 As Double = Distance(Rs(i).ToReseau.mPath.PathPoints, Pt1)
                If d2 < d Then
                    id = Rs(i).Identifiant
                    d = d2
                End If
            Next
            Return id
        End Function

        ''' <summary>
        ''' Identifier of the point nearest to Pt1 in the points' Coord space; an empty layer
        ''' returns "".
        ''' </summary>
        Public Shared Function GetMinDistanceID(ByVal Pt1 As MyTriPoint, ByVal Rs As MyVilles, ByVal Cs As MyCartes) As String
            Dim d As Double = Double.MaxValue
            Dim id As String = ""
            For i As Integer = 0 To Rs.Count - 1
                Dim v As MyVille = Rs(i)
                Dim d2 As Double = Distance(v.Coord, Pt1)
                If d2 < d Then
                    id = v.Identifiant
                    d = d2
                End If
            Next
            Return id
        End Function
        ''' <summary>
        ''' Weighted nearest distance, returned as a string. The weight column is used only if it
        ''' exists and is numeric; each distance is divided by that row's value when it parses as a
        ''' number. Example: distances 10 and 30 with weights 1 and 5 give 10 and 6, so "6" is
        ''' returned. A zero weight makes a non-zero distance infinite. An empty layer returns
        ''' Double.MaxValue as text.
        ''' </summary>
        Public Shared Function GetMinDistance(ByVal Pt1 As MyTriPoint, ByVal Vs As MyVilles, ByVal Cs As MyCartes, ByVal VarPoids As String) As String
            Dim d As Double = Double.MaxValue
            Dim iVarPoids As Integer = -1
            If Vs.TableSELRAZO IsNot Nothing AndAlso Vs.TableSELRAZO.VariablesAttributs.VariableExiste(VarPoids) AndAlso MyVariable.IsTypeNumeric(Vs.TableSELRAZO.VariablesAttributs.Variable(VarPoids).mType) Then
                iVarPoids = Vs.TableSELRAZO.VariablesAttributs.IndiceVariable(VarPoids)
            End If
            For i As Integer = 0 To Vs.Count - 1
                Dim v As MyVille = Vs(i)
                Dim d2 As Double = Distance(v.Coord, Pt1)
                If iVarPoids > -1 Then
                    ' The row comes from the point's position in the file and the column is the
                    ' 0-based variable index plus 1.
                    Dim x As String = Vs.TableSELRAZO.Cell(v.IndexPostionDansFichier, iVarPoids + 1)
                    If IsNumeric(x) Then d2 /= CDbl(x)
                End If
                If d2 < d Then
                    d = d2
                End If
            Next
            Return CStr(d)
        End Function

        ''' <summary>
        ''' Same weighting as GetMinDistance, but in box coordinates: each point is converted with
        ''' GetPTPBoxFromReelCoordonnees and the winning box position is returned. An empty layer
        ''' returns a new default MyTriPoint.
        ''' </summary>
        Public Shared Function GetNearestPoint(ByVal Pt1 As PointF, ByVal Vs As MyVilles, ByVal Cs As MyCartes, ByVal VarPoids As String) As MyTriPoint
            Dim d As Double = Double.MaxValue
            Dim pt As New MyTriPoint
            Dim iVarPoids As Integer = -1
            If Vs.TableSELRAZO IsNot Nothing AndAlso Vs.TableSELRAZO.VariablesAttributs.VariableExiste(VarPoids) AndAlso MyVariable.IsTypeNumeric(Vs.TableSELRAZO.VariablesAttributs.Variable(VarPoids).mType) Then
                iVarPoids = Vs.TableSELRAZO.VariablesAttributs.IndiceVariable(VarPoids)
            End If
            For i As Integer = 0 To Vs.Count - 1
                Dim v As MyVille = Vs(i)
                Dim pt2 As PointF = Cs.GetPTPBoxFromReelCoordonnees(v.Coord)
                Dim d2 As Double = Distance(pt2, Pt1)
                If iVarPoids > -1 Then
                    Dim x As String = Vs.TableSELRAZO.Cell(v.IndexPostionDansFichier, iVarPoids + 1)
                    If IsNumeric(x) Then d2 /= CDbl(x)
                End If
                If d2 < d Then
                    pt = New MyTriPoint(pt2)
                    d = d2
                End If
            Next
            Return pt
        End Function

        ''' <summary>
        ''' Vertex of A closest to Pt1; the array must hold at least one point, and ties keep the
        ''' earlier vertex.
        ''' </summary>
        Public Shared Function GetNearestPoint(ByVal Pt1 As MyTriPoint, ByVal A As MyTriPointArray) As MyTriPoint
            Dim pt As MyTriPoint = A.Item(0)
            Dim d As Double = Distance(A.Item(0), Pt1)
            For i As Integer = 1 To A.Count - 1
                Dim d2 As Double = Distance(A.Item(i), Pt1)
                If d2 < d Then
                    pt = A.Item(i)
                    d = d2
                End If
            Next
            Return pt
        End Function
        ''' <summary>
        ''' Length along the network from its first point up to PtInter: segment lengths are added
        ''' until the segment ending on a point equal to PtInter has been counted. Example:
        ''' (0,0),(3,4),(6,8) with PtInter (3,4) gives 5. If PtInter is not a vertex, the whole
        ''' length is returned.
        ''' </summary>
        Public Shared Function GetDistancePoleDepart(ByVal PtInter As MyTriPoint, ByVal PointReseau As MyTriPointArray) As Double
            Dim LCh As Double = 0
            For n As Integer = 1 To PointReseau.Count - 1
                Dim d As Double = Distance(PointReseau.Item(n - 1), PointReseau.Item(n))
                LCh += d
                If PointReseau.Item(n).Equals(PtInter) Then
                    Exit For
                End If
            Next
            Return LCh
        End Function
        ''' <summary>
        ''' Same walk from the last point backwards, stopping after the segment whose start equals
        ''' PtInter. With the example above it also gives 5; with PtInter (0,0) it gives the full
        ''' 10.
        ''' </summary>
        Public Shared Function GetDistancePoleFin(ByVal PtInter As MyTriPoint, ByVal PointReseau As MyTriPointArray) As Double
            Dim LCh As Double = 0
            For n As Integer = PointReseau.Count - 1 To 1 Step -1
                Dim d As Double = Distance(PointReseau.Item(n - 1), PointReseau.Item(n))
                LCh += d
                If PointReseau.Item(n - 1).Equals(PtInter) Then
                    Exit For
                End If
            Next
            Return LCh
        End Function
        ''' <summary>
        ''' Index of the vertex nearest to Pt1, 0 on ties with the first vertex; the array must not
        ''' be empty.
        ''' </summary>
        Public Shared Function GetNearestPointIndice(ByVal Pt1 As MyTriPoint, ByVal PointReseau As MyTriPointArray) As Integer
            Dim i As Integer = 0
            Dim d As Double = Distance(PointReseau.Item(0), Pt1)
            For j As Integer = 1 To PointReseau.Count - 1
                Dim d2 As Double = Distance(PointReseau.Item(j), Pt1)
                If d2 < d Then
                    i = j
                    d = d2
                End If
            Next
            Return i
        End Function
        ''' <summary>
        ''' Picks the vertex that minimises the straight distance (or time, with IsVitesse) from Pt1
        ''' plus LongueurChemin(j), the cost already attached to vertex j. LongueurChemin must be
        ''' aligned with PointReseau index by index and be in the same unit as
        ''' DistanceReelleFromPTBox returns.
        ''' </summary>
        Public Shared Function GetNearestPointIndice(ByVal Pt1 As MyTriPoint, ByVal PointReseau As MyTriPointArray, ByVal LongueurChemin As ArrayList, ByVal Vitesse As Double, ByVal IsVitesse As Boolean, ByVal Cs As MyCartes) As Integer
            Dim i As Integer = 0
            Dim d As Double = DistanceReelleFromPTBox(PointReseau.Item(0), Pt1, Vitesse, IsVitesse, Cs) + LongueurChemin(0)
            For j As Integer = 1 To PointReseau.Count - 1
                Dim d2 As Double = DistanceReelleFromPTBox(PointReseau.Item(j), Pt1, Vitesse, IsVitesse, Cs) + LongueurChemin(j)
                If d2 < d Then
                    i = j
                    d = d2
                End If
            Next
            Return i
        End Function
        ''' <summary>
        ''' Each polygon's path set is compared with Pa through the path-to-path overload; Ps must
        ''' not be empty.
        ''' </summary>
        Public Shared Function Distance(ByVal Pa() As GraphicsPath, ByVal Ps As MyPolygones) As Double
            Dim d As Double = Distance(Pa, Ps(0).ToPolygone.mPath)
            For i As Integer = 1 To Ps.Count - 1
                d = Math.Min(d, Distance(Pa, Ps(i).ToPolygone.mPath))
            Next
            Return d
        End Function

        ''' <summary>
        ''' A point inside any polygon gives 0; otherwise it is the nearest polygon vertex.
        ''' </summary>
        Public Shared Function Distance(ByVal Pt1 As PointF, ByVal Ps As MyPolygones) As Double
            Dim d As Double = Distance(Ps(0).ToPolygone.mPath, Pt1)
            For i As Integer = 1 To Ps.Count - 1
                d = Math.Min(d, Distance(Ps(i).ToPolygone.mPath, Pt1))
            Next
            Return d
        End Function

        ''' <summary>
        ''' Nearest point position to Pt1; Vs must hold at least one point.
        ''' </summary>
        Public Shared Function Distance(ByVal Pt1 As MyTriPoint, ByVal Vs As MyVilles) As Double
            Dim d As Double = Distance(Vs(0).GetPosition, Pt1)
            For i As Integer = 1 To Vs.Count - 1
                d = Math.Min(d, Distance(Vs(i).GetPosition, Pt1))
            Next
            Return d
        End Function

        ''' <summary>
        ''' A point inside any of Pa's fills gives 0; otherwise the nearest vertex distance is used.
        ''' </summary>
        Public Shared Function Distance(ByVal Pa() As GraphicsPath, ByVal Vs As MyVilles) As Double
            Dim d As Double = Distance(Pa, Vs(0).GetPosition.ToPointF)
            For i As Integer = 1 To Vs.Count - 1
                d = Math.Min(d, Distance(Pa, Vs(i).GetPosition.ToPointF))
            Next
            Return d
        End Function
        ''' <summary>
        ''' Keeps only entries whose distance is at most dmax, with the bound included: with dmax 5,
        ''' values 5 and 4.9 are kept and 5.1 is dropped. Keys and values are copied unchanged.
        ''' </summary>
        Public Shared Function GetHashTableDistance(ByVal H As Hashtable, ByVal dmax As Double) As Object
            Dim H2 As New Hashtable
            For Each D As DictionaryEntry In H
                Dim dm As Double = CDbl(D.Value)
                If dm <= dmax Then
                    H2.Add(D.Key, D.Value)
                End If
            Next
            Return H2
        End Function
#End Region

        ''' <summary>
        ''' One rectangle per consecutive pair of points, so n points give n-1 rectangles and fewer
        ''' than two points give an empty list.
        ''' </summary>
        Public Shared Function GetListeRectangle(ByVal op As MyTriPointArray) As Generic.List(Of MyRectangleF)
            Dim L As New Generic.List(Of MyRectangleF)
            For i As Integer = 1 To op.Count - 1
                Dim Rec As New MyRectangleF(op(i - 1), op(i))
                L.Add(Rec)
            Next
            Return L
        End Function
        ''' <summary>
        ''' A path with at most one point has no segment. The bounds check rejects far points before
        ''' the segments between consecutive vertices are tested with IsOnLine; no closing segment
        ''' from the last point to the first is tested.
        ''' </summary>
        Public Shared Function IsOnPath(ByVal Pt As PointF, ByVal P As GraphicsPath) As Boolean
            If P Is Nothing OrElse P.PointCount <= 1 Then Return False
            Dim b As Boolean = P.GetBounds.Contains(Pt)
            If b Then
                Dim PtP() As PointF = P.PathPoints
                For i As Integer = 1 To PtP.Length - 1
                    If MyIntersection.IsOnLine(Pt, PtP(i - 1), PtP(i)) Then Return True
                Next
            End If
            Return False
        End Function

        Public Shared Function IsOnLines(ByVal oC As MyCartes, ByVal Pt As MyTriPoint, ByVal oP As MyTriPointArray) As Boolean
            ' The 2 by 2 box around Pt is converted to real coordinates, so RecDist.Width is the
            ' real-world size of two box units and sets the tolerance band passed to IsOnBorder.
            Dim Rec As New RectangleF(CSng(Pt.X - 1), CSng(Pt.Y - 1), 2, 2)
            Dim RecDist As MyRectangleF = oC.GetReelBoundsFromPTPBox(Rec)
            Dim Elargissement As Double = 0.2 '20% du bandeau
            Return oP.IsOnBorder(Pt, Elargissement, CSng(RecDist.Width))
        End Function

        ''' <summary>
        ''' Integer version: converts the three points to PointF and uses the same tolerance.
        ''' </summary>
        Public Shared Function IsOnLine(ByVal Pt As Point, pt1 As Point, pt2 As Point) As Boolean
            Return IsOnLine(New PointF(Pt.X, Pt.Y), New PointF(pt1.X, pt1.Y), New PointF(pt2.X, pt2.Y))
        End Function
        Public Shared Function IsOnLine(ByVal Pt As PointF, pt1 As PointF, pt2 As PointF) As Boolean
            'Pt appartient à un segment s'il verifie le critère suivant (plus ou moins un dixième de pourcent près)
            'M1M2 = M-M1 + M-M2
            Dim M1, M2, M As Single
            ' M is the distance to pt1, M1 to pt2 and M2 the segment length; on the segment M + M1
            ' equals M2 and anywhere else it is larger.
            M = Math.Sqrt((Pt.X - pt1.X) ^ 2 + (Pt.Y - pt1.Y) ^ 2)
            M1 = Math.Sqrt((Pt.X - pt2.X) ^ 2 + (Pt.Y - pt2.Y) ^ 2)
            M2 = Math.Sqrt((pt1.X - pt2.X) ^ 2 + (pt1.Y - pt2.Y) ^ 2)
            'Si M-M1 et M-M2 sont < à un pourcentage de M1M2
            If Math.Abs(M + M1 - M2) < M2 * 0.1 / 100 Then
                Return True
            End If
            Return False
        End Function

    End Class
End Namespace
