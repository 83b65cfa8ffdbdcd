' Computes geometric relations and measures between map objects through shared, stateless
' functions: region and path intersection or inclusion tests, perimeters, network lengths, areas,
' climbs and descents, nearest-object searches and point-on-line checks, plus writers that fill
' distance-matrix tables. The collection-level functions dispatch on IAttributable.TypeParent and
' call OpenPTS or OpenPaths to load geometry before they read mPts or mPath. They return
' Hashtables keyed by object ID or by loop index. Measures on MyTriPoint data go through DistanceZ
' or GetArea, which reproject each point from POri to PDest with MyProjectionTransform when the
' two projections differ. The matrix writers follow a fixed MyTable sequence: set NouveauFichier,
' call InitTab with the column variables, call RempliTab once per row, then call RempliFin and
' CloseTable.
Imports SELRAZO.Data
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.MyVariable
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Regroupement
Imports SELRAZO.Parseur.GeoProjections


Namespace Base

''' <summary>
''' Classe de calcul d'intersection
''' </summary>
''' <remarks></remarks>
Public Class MyIntersection

#Region " Intersection REGION/GRAPHICSPATH "

    'Détecte si les point sont dans la pathlist sont dans la region
    Public Shared Function IsIntersect(ByVal R As Region, ByVal P() As Drawing.Drawing2D.GraphicsPath) As Boolean
        Dim gp As Drawing.Drawing2D.GraphicsPath
        ' All parts are merged into one path by GetPath, so the single-path overload tests the
        ' vertices of every part together.
        gp = GetPath(P)
        Return IsIntersect(R, gp)
    End Function

    'Détecte si les point sont dans la gp sont dans la region
    Public Shared Function IsIntersect(ByVal R As Region, ByVal P As Drawing.Drawing2D.GraphicsPath) As Boolean
        Dim i As Integer

        Dim PtA() As Drawing.PointF
        Dim RF As Drawing.RectangleF

        PtA = P.PathPoints
        RF = P.GetBounds

        ' The bounding-box test is a quick rejection: when the path's extent does not touch the
        ' region at all, no vertex is checked. After that, only vertices are tested, not the edges
        ' between them, so the result is True as soon as one vertex falls inside R.
        If R.IsVisible(RF) Then
            For i = 0 To PtA.Length - 1
                If R.IsVisible(PtA(i)) Then
                    Return True
                End If
            Next i
        End If

        Return False

    End Function


    'Détecte si les point sont dans la pathlist sont dans la region
    Public Shared Function IsInclus(ByVal R As Region, ByVal P() As Drawing.Drawing2D.GraphicsPath) As Boolean
        Dim gp As Drawing.Drawing2D.GraphicsPath
        ' Same merge as IsIntersect, so inclusion is judged over the vertices of all parts at
        ' once.
        gp = GetPath(P)
        Return IsInclus(R, gp)
    End Function

    'Détecte si les point sont dans la gp sont dans la region
    Public Shared Function IsInclus(ByVal R As Region, ByVal P As Drawing.Drawing2D.GraphicsPath) As Boolean
        Dim i As Integer

        Dim PtA() As Drawing.PointF
        Dim RF As Drawing.RectangleF

        PtA = P.PathPoints
        RF = P.GetBounds

        ' Every vertex must be visible in R, and the first vertex outside returns False. When the
        ' bounding box does not touch R, the answer is False without looking at the vertices.
        If R.IsVisible(RF) Then
            For i = 0 To PtA.Length - 1
                If Not R.IsVisible(PtA(i)) Then
                    Return False
                End If
            Next i
            Return True
        End If

        Return False

    End Function

#End Region

#Region " Intersection POLY/GRAPHICSPATH "

    'Detecte si les polygones sont inclus
    Public Shared Function IsInclus(ByVal C1 As MyCarte, ByVal C2 As MyCarte) As Boolean

        ' An object compared with itself (same ID) is never reported as included, so a layer
        ' tested against itself gives no self-matches.
        If C2.ID <> C1.ID Then

            Dim gp1 As Drawing.Drawing2D.GraphicsPath
            Dim gp2 As Drawing.Drawing2D.GraphicsPath
            ' Only the major part of each carte (GetMajeurPath) is used, so the minor parts of
            ' either shape do not affect the result.
            gp1 = C1.GetMajeurPath(C1.GetPath)
            ' The Region builds its own geometry from gp1, so gp1 is disposed right away; R and
            ' gp2 are released on both return paths.
            Dim R As New Region(gp1)
            gp1.Dispose()
            gp2 = C2.GetMajeurPath(C2.GetPath)

            If IsInclus(R, gp2) Then
                R.Dispose()
                gp2.Dispose()
                Return True
            End If

            R.Dispose()
            gp2.Dispose()

        End If

        Return False

    End Function

    'Detecte si les polygones sont inclus
    Public Shared Function IsInclus(ByVal C1 As MyPolygone, ByVal C2 As MyPolygone) As Boolean

        If C2.ID <> C1.ID Then

            Dim gp1 As Drawing.Drawing2D.GraphicsPath
            Dim gp2 As Drawing.Drawing2D.GraphicsPath
            ' Same test as the MyCarte overload, but built from the path of each polygon's major
            ' points.
            gp1 = C1.GetMajeurPoints.GetPath
            Dim R As New Region(gp1)
            gp1.Dispose()
            gp2 = C2.GetMajeurPoints.GetPath


            If IsInclus(R, gp2) Then
                R.Dispose()
                gp2.Dispose()
                Return True
            End If

            R.Dispose()
            gp2.Dispose()

        End If

        Return False

    End Function

    'Detecte si le centroid est dans la REGION
    Public Shared Function IsCentroid(ByVal R As Region, ByVal Pt As PointF) As Boolean
        ' The centroid counts as inside when Region.IsVisible reports the point within R.
        Return R.IsVisible(Pt)
    End Function

    Public Shared Function IsCentroid(ByVal R As Region, ByVal Pt As Drawing.Point) As Boolean
        Return R.IsVisible(Pt)
    End Function
#End Region

#Region " INTERSECTION POINT DANS POINT "

    Public Shared Function IsIntersect(ByVal Pts1 As MyPoint, ByVal Pts2 As MyPoint) As Boolean
        Dim gp1 As Drawing.Drawing2D.GraphicsPath
        Dim gp2 As Drawing.Drawing2D.GraphicsPath

        gp1 = Pts1.GetPath
        gp2 = Pts2.GetPath

        ' Either object may yield no path; then they cannot intersect, and whichever path does
        ' exist is disposed before returning.
        If gp1 Is Nothing Or gp2 Is Nothing Then
            If gp1 IsNot Nothing Then gp1.Dispose()
            If gp2 IsNot Nothing Then gp2.Dispose()
            Return False
        End If

        Dim RF1 As Drawing.RectangleF
        Dim RF2 As Drawing.RectangleF
        Dim RF As Drawing.RectangleF

        ' Only bounding boxes are compared, so two point sets whose boxes overlap count as
        ' intersecting even if no point coincides.
        RF1 = gp1.GetBounds
        RF2 = gp2.GetBounds

        gp1.Dispose()
        gp2.Dispose()

        ' RectangleF.Intersect returns an empty rectangle when the boxes do not overlap. Example:
        ' (0,0,10,10) with (5,5,10,10) gives (5,5,5,5), so True; (0,0,1,1) with (5,5,1,1) gives an
        ' empty rectangle, so False. Boxes that only touch, such as (0,0,5,5) and (5,0,5,5), give
        ' (5,0,0,5); its height is not zero, so the result is True.
        RF = Drawing.RectangleF.Intersect(RF1, RF2)

        If RF.Width = 0 And RF.Height = 0 Then
            Return False
        End If

        Return True

    End Function

#End Region

#Region " CHEVAUCHEMENT DE RESEAU "

    Public Shared Function IsLimitrofPoints(ByVal Pts1 As MyPoint, ByVal Pts2 As MyPoint) As Boolean
        Dim S As MySegments

        ' Both point arrays go into one MySegments set, tagged A and B with different flags, and
        ' HasLimitrof gives the answer.
        S.Add(Pts1.mOp, "A", False)
        S.Add(Pts2.mOp, "B", True)

        Return S.HasLimitrof

    End Function

#End Region

#Region " PATH "

    Public Shared Function GetPath(ByVal P() As Drawing.Drawing2D.GraphicsPath) As Drawing.Drawing2D.GraphicsPath

        Dim i As Integer
        ' Parts that are Nothing or have no points are skipped. AddPath uses connect False, so
        ' each part stays a separate figure. An empty or all-empty input yields an empty path.
        Dim gp As New Drawing.Drawing2D.GraphicsPath
        For i = 0 To P.Length - 1
            If P(i) IsNot Nothing Then
                If P(i).PointCount > 0 Then
                    gp.AddPath(P(i), False)
                End If
            End If
        Next i

        Return gp
    End Function

#End Region

#Region " PERIMETRE "

    Public Shared Function GetPerimetres(ByVal IA As IAttributable, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
        ' Dispatches on the layer kind; networks get lengths instead of perimeters. Any other
        ' TypeParent falls out of the Select, and the function returns Nothing.
        Select Case IA.TypeParent
            Case Fonctions.TypeDeParent.Carte
                Return GetPerimetres(CType(IA, MyCartes), POri, PDest)
            Case Fonctions.TypeDeParent.Polygone
                Return GetPerimetres(CType(IA, MyPolygones), POri, PDest)
            Case Fonctions.TypeDeParent.Reseau
                Return GetLongueurs(CType(IA, MyReseaux), POri, PDest)
        End Select
    End Function
    'RETOURNE LE PERIMETRE D'UNE CARTE SOUS FORME D'UNE HASHTABLE
    Public Shared Function GetPerimetres(ByVal Cs As MyCartes, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
        Dim H As New Hashtable(Cs.Count)
        Dim i As Integer
        Dim j As Integer
        Dim C As MyCarte
        Dim P As Double

        ' OpenPTS must run on the collection and then on each item before mPts is read; the loops
        ' below depend on the loaded point arrays.
        Cs.OpenPTS()

        For j = 0 To Cs.Count - 1
            Cs.Item(j).OpenPTS()
        Next j

        For j = 0 To Cs.Count - 1
            C = Cs.Item(j)
            P = 0
            ' Each part of a carte is measured as a closed ring (IsPoly True), so the carte's
            ' perimeter is the sum of every ring's length, including each segment back to its
            ' first point.
            For i = 0 To C.mPts.Count - 1
                P += GetPerimetre(C.mPts.Item(i).mOp, True, POri, PDest)
            Next i
            ' Keys are object IDs; a duplicate ID makes Hashtable.Add throw.
            H.Add(C.ID, P)
        Next j

        Return H
    End Function

    Public Shared Function GetPerimetres(ByVal Ps As MyPolygones, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
        Dim H As New Hashtable(Ps.Count)
        Dim i As Integer
        Dim j As Integer
        Dim C As MyPolygone
        Dim P As Double

        ' Same loading order as for cartes: the collection first, then each polygon, before mPts
        ' is read.
        Ps.OpenPTS()

        For j = 0 To Ps.Count - 1
            Ps.Item(j).OpenPTS()
        Next j

        For j = 0 To Ps.Count - 1
            C = Ps.Item(j)
            P = 0
            For i = 0 To C.mPts.Count - 1
                P += GetPerimetre(C.mPts.Item(i).mOp, True, POri, PDest)
            Next i
            H.Add(C.ID, P)
        Next j

        Return H
    End Function

    ''' <summary>
    ''' Networks are open lines, so IsPoly is False and no closing segment is added; each network's
    ''' length sums all of its parts and is keyed by its ID.
    ''' </summary>
    Public Shared Function GetLongueurs(ByVal Rs As MyReseaux, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
        Dim H As New Hashtable(Rs.Count)
        Dim i As Integer
        Dim j As Integer
        Dim R As MyReseau
        Dim L As Double

        Rs.OpenPTS()

        For j = 0 To Rs.Count - 1
            Rs.Item(j).OpenPTS()
        Next j

        For j = 0 To Rs.Count - 1
            R = Rs.Item(j)
            L = 0
            For i = 0 To R.mPts.Count - 1
                L += GetPerimetre(R.mPts.Item(i).mOp, False, POri, PDest)
            Next i
            H.Add(R.ID, L)
        Next j

        Return H
    End Function


    Public Shared Function GetLongueur(ByVal Rs As MyReseaux, ByVal R As MyReseau, ByVal POri As IProjection, ByVal PDest As IProjection) As Double
        'RETOURNE LA LONGUEUR DU RESEAUX

        Dim L As Double
        Dim i As Integer

        ' Only the single network R is loaded and measured; each part is measured as an open line
        ' and the results are summed.
        R.OpenPTS()

        L = 0
        For i = 0 To R.mPts.Count - 1
            L += GetPerimetre(R.mPts.Item(i).mOp, False, POri, PDest)
        Next i

        Return L

    End Function

    Public Shared Function GetPerimetre(ByVal Pts As MyTriPointArray, ByVal IsPoly As Boolean, ByVal POri As IProjection, ByVal PDest As IProjection) As Double
        'RETOURNE LE PERIMETRE D'UN POLYGONE OU LA LONGUEUR D'UN RESEAUX
        Dim i As Integer
        Dim blimit As Integer
        Dim P As New Double

        P = 0

        ' blimit sets the number of edges. With 4 points as a polygon, i runs from 0 to 3 and the
        ' last step pairs point 3 with point 0, giving 4 edges. As a line, i runs from 0 to 2,
        ' giving 3 edges and no closing segment.
        If IsPoly = True Then
            blimit = (Pts.Length - 1)
        Else
            blimit = (Pts.Length - 2)
        End If

        For i = 0 To blimit
            Dim _Pt As MyTriPoint = CType(Pts.Item(i).Clone, MyTriPoint)
            Dim _PtPlus As MyTriPoint
            If i = Pts.Length - 1 Then
                _PtPlus = CType(Pts.Item(0).Clone, MyTriPoint)
            Else
                _PtPlus = CType(Pts.Item(i + 1).Clone, MyTriPoint)
            End If
            ' Each edge goes through DistanceZ, so height differences add to the length, and the
            ' points are reprojected when POri and PDest differ.
            P += DistanceZ(_Pt, _PtPlus, POri, PDest)
        Next i

        Return P
    End Function

#End Region

#Region " AIRE "

    Public Shared Function GetAreas(ByVal IA As IAttributable, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
        ' Only cartes and polygons have areas; other layer kinds leave the function with Nothing.
        Select Case IA.TypeParent
            Case Fonctions.TypeDeParent.Carte
                Return GetAreas(CType(IA, MyCartes), POri, PDest)
            Case Fonctions.TypeDeParent.Polygone
                Return GetAreas(CType(IA, MyPolygones), POri, PDest)
        End Select
    End Function

    Public Shared Function GetAreas(ByVal Cs As MyCartes, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable

        Dim H As New Hashtable(Cs.Count)
        Dim i As Integer
        Dim j As Integer
        Dim C As MyCarte
        Dim A As Double

        For j = 0 To Cs.Count - 1
            C = Cs.Item(j)
            A = 0
            ' GetArea makes each part's area positive before it is added, so parts add up whatever
            ' their winding direction.
            For i = 0 To C.mPts.Count - 1
                A += GetArea(C.mPts.Item(i).mOp, POri, PDest)
            Next i
            H.Add(C.ID, A)
        Next j

        Return H

    End Function

    Public Shared Function GetAreas(ByVal Ps As MyPolygones, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable

        Dim H As New Hashtable(Ps.Count)
        Dim i As Integer
        Dim j As Integer
        Dim C As MyPolygone
        Dim A As Double

        Ps.OpenPTS()

        For j = 0 To Ps.Count - 1
            Ps.Item(j).OpenPTS()
        Next j

        For j = 0 To Ps.Count - 1
            C = Ps.Item(j)
            A = 0
            For i = 0 To C.mPts.Count - 1
                A += GetArea(C.mPts.Item(i).mOp, POri, PDest)
            Next i
            H.Add(C.ID, A)
        Next j

        Return H

    End Function

    Public Shared Function GetArea(ByVal Pts As MyTriPointArray, ByVal POri As IProjection, ByVal PDest As IProjection) As Double

        Dim i As Integer
        Dim A As Double

        A = 0

        For i = 0 To Pts.Length - 1
            Dim Pt As MyTriPoint = CType(Pts.Item(i).Clone, MyTriPoint)
            Dim PtPlus As MyTriPoint
            ' The last vertex wraps to the first, so the polygon is closed even when the stored
            ' array does not repeat its starting point.
            If (i + 1) = Pts.Length Then
                PtPlus = CType(Pts.Item(0).Clone, MyTriPoint)
            Else
                PtPlus = CType(Pts.Item(i + 1).Clone, MyTriPoint)
            End If

            ' When both projections are given and differ, both ends of the edge are reprojected
            ' before measuring, so the area is in the destination projection's coordinates. A new
            ' transform object is created for each edge.
            If POri IsNot Nothing AndAlso PDest IsNot Nothing AndAlso Not PDest.Equals(POri) Then
                Dim PT1 As New MyProjectionTransform
                PT1.ProjectionSource = POri
                PT1.ProjectionDestination = PDest
                Pt = PT1.Transform(Pt)
                PtPlus = PT1.Transform(PtPlus)
            End If


            ' Each edge adds a signed trapezoid: w*h/2 + w*y equals w times the mean of the two Y
            ' values. For the unit square (0,0),(1,0),(1,1),(0,1), the four edges give 0, 0, 1 and
            ' 0, so the total is 1. The sign depends on the direction of travel, which is why the
            ' sum is made absolute at the end. These variables are Object, so the arithmetic is
            ' late-bound.
            Dim w As Object = Pt.X - PtPlus.X
            Dim h As Object = Math.Abs(Pt.Y - PtPlus.Y)
            Dim y As Object = Math.Min(Pt.Y, PtPlus.Y)
            Dim wh2 As Object = (w * h) / 2
            Dim wy As Object = w * y
            Dim f As Object = wh2 + wy
            A += f

        Next i

        A = Math.Abs(A)

        Return A
    End Function


#End Region

#Region " DENIVELES "

    ''' <summary>
    ''' Returns one MyTriPoint per object: X holds the total climb and Y the total descent along its
    ''' edges. Unknown layer kinds give Nothing.
    ''' </summary>
    Public Shared Function GetDeniveles(ByVal IA As IAttributable, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
        Select Case IA.TypeParent
            Case Fonctions.TypeDeParent.Carte
                Return GetDeniveles(CType(IA, MyCartes), POri, PDest)
            Case Fonctions.TypeDeParent.Polygone
                Return GetDeniveles(CType(IA, MyPolygones), POri, PDest)
            Case Fonctions.TypeDeParent.Reseau
                Return GetDeniveles(CType(IA, MyReseaux), POri, PDest)
        End Select
    End Function

    Public Shared Function GetDeniveles(ByVal Cs As MyCartes, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
        Dim H As New Hashtable(Cs.Count)
        Dim i As Integer
        Dim j As Integer
        Dim C As MyCarte
        Dim T As MyTriPoint
        Dim Tmp As MyTriPoint

        Cs.OpenPTS()

        For j = 0 To Cs.Count - 1
            Cs.Item(j).OpenPTS()
        Next j

        For j = 0 To Cs.Count - 1
            C = Cs.Item(j)
            T = New MyTriPoint
            For i = 0 To C.mPts.Count - 1
                ' Climbs and descents of all parts are added separately into T; T's Z is left
                ' untouched.
                Tmp = GetDeniveles(C.mPts.Item(i).mOp, True, POri, PDest)
                T.X += Tmp.X
                T.Y += Tmp.Y
            Next i
            H.Add(C.ID, T)
        Next j

        Return H
    End Function

    Public Shared Function GetDeniveles(ByVal Ps As MyPolygones, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
        Dim H As New Hashtable(Ps.Count)
        Dim i As Integer
        Dim j As Integer
        Dim C As MyPolygone
        Dim T As MyTriPoint
        Dim Tmp As MyTriPoint

        Ps.OpenPTS()

        For j = 0 To Ps.Count - 1
            Ps.Item(j).OpenPTS()
        Next j

        For j = 0 To Ps.Count - 1
            C = Ps.Item(j)
            T = New MyTriPoint
            For i = 0 To C.mPts.Count - 1
                Tmp = GetDeniveles(C.mPts.Item(i).mOp, True, POri, PDest)
                T.X += Tmp.X
                T.Y += Tmp.Y
            Next i
            H.Add(C.ID, T)
        Next j

        Return H
    End Function

    Public Shared Function GetDeniveles(ByVal Rs As MyReseaux, ByVal POri As IProjection, ByVal PDest As IProjection) As Hashtable
        Dim H As New Hashtable(Rs.Count)
        Dim i As Integer
        Dim j As Integer
        Dim R As MyReseau
        Dim T As MyTriPoint
        Dim Tmp As MyTriPoint

        Rs.OpenPTS()

        For j = 0 To Rs.Count - 1
            Rs.Item(j).OpenPTS()
        Next j

        For j = 0 To Rs.Count - 1
            R = Rs.Item(j)
            T = New MyTriPoint
            For i = 0 To R.mPts.Count - 1
                Tmp = GetDeniveles(R.mPts.Item(i).mOp, False, POri, PDest)
                T.X += Tmp.X
                T.Y += Tmp.Y
            Next i
            H.Add(R.ID, T)
        Next j

        Return H
    End Function

    Public Shared Function GetDeniveles(ByVal Pts As MyTriPointArray, ByVal IsPoly As Boolean, ByVal POri As IProjection, ByVal PDest As IProjection) As MyTriPoint
        Dim i As Integer
        Dim blimit As Integer
        Dim P As New MyTriPoint

        ' Same edge count as GetPerimetre: polygons include the closing edge and lines stop at the
        ' last point.
        If IsPoly = True Then
            blimit = (Pts.Length - 1)
        Else
            blimit = (Pts.Length - 2)
        End If

        For i = 0 To blimit
            Dim _Pt As MyTriPoint = Pts.Item(i)
            Dim _PtPlus As MyTriPoint
            If i = Pts.Length - 1 Then
                _PtPlus = Pts.Item(0)
            Else
                _PtPlus = Pts.Item(i + 1)
            End If

            ' A rise in Z adds to X; anything else adds the drop to Y, and equal heights add zero
            ' to Y. Example for a line with Z values 10, 15, 12: 10 to 15 adds 5 to X and 15 to 12
            ' adds 3 to Y, giving (5, 3). As a polygon, the closing edge from 12 to 10 would add 2
            ' more to Y.
            If _PtPlus.Z > _Pt.Z Then
                P.X += _PtPlus.Z - _Pt.Z
            Else
                P.Y += _Pt.Z - _PtPlus.Z
            End If
        Next i

        Return P
    End Function

#End Region

#Region " MATRICE DE DISTANCE "

    'Creation d'un fichier de distance reseau entre 2 fichiers
    Public Shared Sub SetMatriceDistance(ByVal IA1 As IAttributable, ByVal Fichier As String, ByVal Adresse As String, ByVal cp As String, ByVal ville As String, ByVal pays As String, _
                                         ByVal ChampAdresse As String, ByVal Champcp As String, ByVal Champville As String, ByVal Champpays As String, ByVal mt As Geocodage.MyNetDistance.MyGeoDistance.ModeTransport)

        ' Writes one row per record of IA1: the record's ID, then the travel distance and time
        ' from the fixed address (Adresse, cp, ville, pays) to the record's own address, read from
        ' the four named columns.
        Dim IndexAdr As Integer
        Dim IndexCp As Integer
        Dim IndexVille As Integer
        Dim IndexPays As Integer

        Dim NouveauTab As MyTable
        Dim VAr As MyVariable
        Dim Vs As New MyVariables

        ' The ID column is cloned from IA1's variables so the output keeps its definition. The
        ' other four columns hold the numeric distance and time and their text forms.
        VAr = CType(IA1.Variables.Item(IA1.IDIndex).Clone, MyVariable)
        VAr.Nom = VAr.Nom
        Vs.Add(VAr)
        Vs.Add("DISTANCE", TypeDeVariable.Numeric, "0.00", "")
        Vs.Add("TEMPS", TypeDeVariable.Numeric, "0.00", "")
        Vs.Add("DISTANCE_STR", TypeDeVariable.C, "", "", 100)
        Vs.Add("TEMPS_STR", TypeDeVariable.C, "", "", 100)

        NouveauTab = New MyTable

        NouveauTab.NouveauFichier = Fichier
        NouveauTab.InitTab(Vs)

        ' Cell is addressed with these indexes plus one, the same offset used for the ID column
        ' with IDIndex + 1.
        IndexAdr = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(ChampAdresse)
        IndexCp = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champcp)
        IndexVille = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champville)
        IndexPays = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champpays)

        Dim i As Integer
        ' Rows run from 1 to N. Vs is reused for every row: each field is overwritten before
        ' RempliTab writes the row.
        For i = 1 To IA1.TableSELRAZO.N

            Dim cadre As String
            cadre = IA1.TableSELRAZO.Cell(i, IA1.IDIndex + 1)
            Vs.Item(0).Valeur = cadre

            Dim VilleLigne As String
            Dim Adr As String
            Dim Cpltmp As String
            Dim PaysLigne As String

            VilleLigne = IA1.TableSELRAZO.Cell(i, IndexVille + 1)
            Adr = IA1.TableSELRAZO.Cell(i, IndexAdr + 1)
            Cpltmp = IA1.TableSELRAZO.Cell(i, IndexCp + 1)
            PaysLigne = IA1.TableSELRAZO.Cell(i, IndexPays + 1)

            Dim MyReseau As New Geocodage.MyNetDistance

            ' The fixed address is the origin and the record's address is the destination; a new
            ' MyNetDistance is created for each row.
            MyReseau.ChercheTempsParcours(ville, Adresse, pays, cp, VilleLigne, Adr, PaysLigne, Cpltmp, mt)
            Dim cc As Geocodage.MyNetDistance.MyGeoDistance
            cc = MyReseau.BestPosition

            ' BestPosition is Nothing when no route comes back. The row is still written, with a
            ' comma in the two numeric fields and empty text fields, so every record gets exactly
            ' one row.
            If cc IsNot Nothing Then
                Vs.Item(1).Valeur = CStr(cc.Distance)
                Vs.Item(2).Valeur = CStr(cc.Duration)
                Vs.Item(3).Valeur = cc.DistanceString
                Vs.Item(4).Valeur = cc.DurationString

            Else
                Vs.Item(1).Valeur = ","
                Vs.Item(2).Valeur = ","
                Vs.Item(3).Valeur = ""
                Vs.Item(4).Valeur = ""
            End If

            NouveauTab.RempliTab(Vs, True)
        Next i

        ' RempliFin and CloseTable finish the table and must follow the last RempliTab.
        NouveauTab.RempliFin()
        NouveauTab.CloseTable()
    End Sub

    Public Shared Sub SetMatriceDistance(ByVal IA1 As IAttributable, ByVal Fichier As String, ByVal ChampAdresse As String, ByVal Champcp As String, ByVal Champville As String, ByVal Champpays As String, ByVal mt As Geocodage.MyNetDistance.MyGeoDistance.ModeTransport)

        ' Writes a full origin-destination matrix within one layer. Each ordered pair of different
        ' records gets its own travel query, so N records give N*(N-1) rows; for example, 4
        ' records give 12 rows, and each direction is queried separately.
        Dim IndexAdr As Integer
        Dim IndexCp As Integer
        Dim IndexVille As Integer
        Dim IndexPays As Integer

        Dim NouveauTab As MyTable
        Dim VAr1 As MyVariable
        Dim VAr2 As MyVariable

        Dim Vs As New MyVariables

        VAr1 = CType(IA1.Variables.Item(IA1.IDIndex).Clone, MyVariable)
        ' The ID column appears twice, with _ORI and _DEST suffixes, so the two ends of each pair
        ' have distinct column names.
        VAr1.Nom &= "_ORI"
        Vs.Add(VAr1)

        VAr2 = CType(IA1.Variables.Item(IA1.IDIndex).Clone, MyVariable)
        VAr2.Nom &= "_DEST"
        Vs.Add(VAr2)

        Vs.Add("DISTANCE", TypeDeVariable.Numeric, "0.00", "")
        Vs.Add("TEMPS", TypeDeVariable.Numeric, "0.00", "")
        Vs.Add("DISTANCE_STR", TypeDeVariable.C, "", "", 100)
        Vs.Add("TEMPS_STR", TypeDeVariable.C, "", "", 100)

        NouveauTab = New MyTable

        NouveauTab.NouveauFichier = Fichier
        NouveauTab.InitTab(Vs)

        IndexAdr = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(ChampAdresse)
        IndexCp = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champcp)
        IndexVille = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champville)
        IndexPays = IA1.TableSELRAZO.VariablesAttributs.IndiceVariable(Champpays)


        Dim i As Integer
        Dim j As Integer

        For i = 1 To IA1.TableSELRAZO.N
            Dim cadre As String
            cadre = IA1.TableSELRAZO.Cell(i, IA1.IDIndex + 1)
            Vs.Item(0).Valeur = cadre

            For j = 1 To IA1.TableSELRAZO.N
                ' A record is never paired with itself.
                If i <> j Then
                    Dim cadre2 As String
                    Dim Ville1 As String
                    Dim Adr1 As String
                    Dim cpltmp1 As String
                    Dim pays1 As String

                    Dim Ville2 As String
                    Dim Adr2 As String
                    Dim cpltmp2 As String
                    Dim pays2 As String

                    cadre2 = IA1.TableSELRAZO.Cell(j, IA1.IDIndex + 1)

                    ' Origin fields come from row i and destination fields from row j; the origin
                    ' fields are read again for each j.
                    Ville1 = IA1.TableSELRAZO.Cell(i, IndexVille + 1)
                    Adr1 = IA1.TableSELRAZO.Cell(i, IndexAdr + 1)
                    cpltmp1 = IA1.TableSELRAZO.Cell(i, IndexCp + 1)
                    pays1 = IA1.TableSELRAZO.Cell(i, IndexPays + 1)

                    Ville2 = IA1.TableSELRAZO.Cell(j, IndexVille + 1)
                    Adr2 = IA1.TableSELRAZO.Cell(j, IndexAdr + 1)
                    cpltmp2 = IA1.TableSELRAZO.Cell(j, IndexCp + 1)
                    pays2 = IA1.TableSELRAZO.Cell(j, IndexPays + 1)

                    Vs.Item(1).Valeur = cadre2

                    Dim MyReseau As New Geocodage.MyNetDistance

                    MyReseau.ChercheTempsParcours(Ville1, Adr1, pays1, cpltmp1, Ville2, Adr2, pays2, cpltmp2, mt)

                    Dim cc As Geocodage.MyNetDistance.MyGeoDistance
                    cc = MyReseau.BestPosition

                    ' Same fallback as the single-origin version: a comma in the numeric fields
                    ' and empty strings in the text fields when no route is found.
                    If cc IsNot Nothing Then
                        Vs.Item(2).Valeur = CStr(cc.Distance)
                        Vs.Item(3).Valeur = CStr(cc.Duration)
                        Vs.Item(4).Valeur = cc.DistanceString
                        Vs.Item(5).Valeur = cc.DurationString
                    Else
                        Vs.Item(2).Valeur = ","
                        Vs.Item(3).Valeur = ","
                        Vs.Item(4).Valeur = ""
                        Vs.Item(5).Valeur = ""
                    End If

                    NouveauTab.RempliTab(Vs, True)

                End If
            Next j
        Next i


        NouveauTab.RempliFin()
        NouveauTab.CloseTable()
    End Sub

    Public Shared Sub SetMatriceDistance(ByVal Cs As MyCartes, ByVal Fichier As String, ByVal IA1 As IAttributable, ByVal IA2 As IAttributable, ByVal POri As IProjection, ByVal PDest As IProjection)


        ' Writes the straight-line distance between the centre of every object of IA1 and the
        ' centre of every object of IA2, giving N1*N2 rows. GetCentreIA supplies the centres and
        ' DistanceZ measures them in PDest's unit.
        Dim NouveauTab As MyTable

        Dim VAr1 As MyVariable
        Dim VAr2 As MyVariable

        Dim Vs As New MyVariables

        VAr1 = CType(IA1.Variables.Item(IA1.IDIndex).Clone, MyVariable)
        ' Column names are prefixed with the upper-cased layer name. If both layers give the same
        ' name, the second gets _2: two layers named communes with ID CODE produce COMMUNES_CODE
        ' and COMMUNES_CODE_2.
        VAr1.Nom = IA1.NomCouche.ToUpper & "_" & VAr1.Nom
        Vs.Add(VAr1)

        VAr2 = CType(IA2.Variables.Item(IA2.IDIndex).Clone, MyVariable)
        VAr2.Nom = IA2.NomCouche.ToUpper & "_" & VAr2.Nom
        If VAr2.Nom = VAr1.Nom Then VAr2.Nom &= "_2"
        Vs.Add(VAr2)

        Vs.Add("DISTANCE", TypeDeVariable.Numeric, "0.00", "")

        NouveauTab = New MyTable
        NouveauTab.NouveauFichier = Fichier
        NouveauTab.InitTab(Vs)

        Dim i As Integer
        Dim j As Integer

        For i = 1 To IA1.TableSELRAZO.N
            ' The first centre is computed once per outer row; the second is recomputed for every
            ' inner row.
            Dim Centre1 As MyTriPoint = GetCentreIA(Cs, IA1, i)
            Dim cadre As String
            cadre = IA1.TableSELRAZO.Cell(i, IA1.IDIndex + 1)
            Vs.Item(0).Valeur = cadre
            For j = 1 To IA2.TableSELRAZO.N
                Dim Centre2 As MyTriPoint = GetCentreIA(Cs, IA2, j)
                Dim cadre2 As String
                cadre2 = IA2.TableSELRAZO.Cell(j, IA2.IDIndex + 1)
                Vs.Item(1).Valeur = cadre2
                ' PDest must be set, because DistanceZ reads PDest.Unite even when no reprojection
                ' happens.
                Vs.Item(2).Valeur = DistanceZ(Centre1, Centre2, POri, PDest).ToString
                NouveauTab.RempliTab(Vs, True)
            Next j
        Next i

        NouveauTab.RempliFin()
        NouveauTab.CloseTable()

    End Sub

    ''' <summary>
    ''' Returns a point that stands for object Index of the layer. For a carte it is the major-part
    ''' centroid, converted by Cs from box to real coordinates. Circles and points give a clone of
    ''' their coordinate, polygons their major-part centroid, networks their midpoint, and flows an
    ''' empty point. Other kinds fall through and return Nothing.
    ''' </summary>
    Public Shared Function GetCentreIA(ByVal Cs As MyCartes, ByVal IA As IAttributable, ByVal Index As Integer) As MyTriPoint
        Select Case IA.TypeParent
            Case Fonctions.TypeDeParent.Carte
                Dim oc As MyCarte = CType(IA.Item(Index), MyCarte)
                GetCentreIA = oc.mPointsMajeur.Centroid
                ' Only the carte centroid goes through GetReelCoordonneesFromPTPBox; the polygon
                ' centroid below is returned as computed.
                GetCentreIA = Cs.GetReelCoordonneesFromPTPBox(GetCentreIA.ToPointF)
            Case Fonctions.TypeDeParent.Cercle
                Dim oc As Couches.Cercles.MyCercle = CType(IA.Item(Index), Couches.Cercles.MyCercle)
                GetCentreIA = CType(oc.Coord.Clone, MyTriPoint)
            Case Fonctions.TypeDeParent.Flux
                Return New MyTriPoint
            Case Fonctions.TypeDeParent.Point
                Dim oc As MyVille = CType(IA.Item(Index), MyVille)
                GetCentreIA = CType(oc.Coord.Clone, MyTriPoint)
            Case Fonctions.TypeDeParent.Polygone
                Dim oc As MyPolygone = CType(IA.Item(Index), MyPolygone)
                GetCentreIA = oc.GetMajeurPoints.Centroid
            Case Fonctions.TypeDeParent.Reseau
                Dim oc As MyReseau = CType(IA.Item(Index), MyReseau)
                GetCentreIA = oc.GetPointMilieu()

        End Select
    End Function

#End Region

#Region " DISTANCE "

    ''' <summary>
    ''' Distance from each carte to the nearest polygon, keyed by the carte's loop index rather than
    ''' its ID.
    ''' </summary>
    Public Shared Function GetDistance(ByVal Ps As MyPolygones, ByVal Cs As MyCartes, ByVal TI As Fonctions.TypeIntersection) As Hashtable
        Dim H As New Hashtable(Cs.Count)
        Dim i As Integer
        Dim C As MyCarte
        Dim PtC As MyTriPoint
        Dim D As Double

        ' The paths of both layers must be opened before mPts.Path or mPath are read.
        Cs.OpenPaths()
        Ps.OpenPaths()

        For i = 0 To Cs.Count - 1
            C = Cs.Item(i)
            Select Case TI
                Case Fonctions.TypeIntersection.Centroid
                    ' In centroid mode, the centre of the major part is measured against the
                    ' polygons, and a centre inside a polygon gives 0.
                    PtC = C.mPts(C.mPts.GetMajeurPointsIndex).Center
                    D = Distance(PtC.ToPointF, Ps)
                Case Fonctions.TypeIntersection.Intersection, Fonctions.TypeIntersection.Inclusion
                    Dim gp() As Drawing.Drawing2D.GraphicsPath
                    ' Otherwise all paths of the carte are compared with all polygon paths.
                    ' Through the nested Distance overloads, the result is 0 when a polygon vertex
                    ' lies inside the carte's paths; otherwise it is the smallest vertex-to-vertex
                    ' distance.
                    gp = C.mPts.Path
                    D = Distance(gp, Ps)
            End Select

            H.Add(i, D)

        Next i

        Return H
    End Function

    ''' <summary>
    ''' Same scheme as the polygon version, measured against networks; the cartes' paths are closed
    ''' after the loop.
    ''' </summary>
    Public Shared Function GetDistance(ByVal Rs As MyReseaux, ByVal Cs As MyCartes, ByVal TI As Fonctions.TypeIntersection) As Hashtable
        Dim H As New Hashtable(Cs.Count)
        Dim i As Integer
        Dim C As MyCarte
        Dim PtC As MyTriPoint
        Dim D As Double

        Cs.OpenPaths()
        Rs.OpenPaths()

        For i = 0 To Cs.Count - 1
            C = Cs.Item(i)

            Select Case TI
                Case Fonctions.TypeIntersection.Centroid
                    PtC = C.mPts(C.mPts.GetMajeurPointsIndex).Center
                    ' A point is measured against networks only at their vertices.
                    D = Distance(PtC.ToPointF, Rs)
                Case Fonctions.TypeIntersection.Intersection, Fonctions.TypeIntersection.Inclusion
                    Dim gp() As Drawing.Drawing2D.GraphicsPath
                    gp = C.mPts.Path
                    D = Distance(gp, Rs)
            End Select

            H.Add(i, D)
        Next i

        Cs.ClosePaths()

        Return H
    End Function

    ''' <summary>
    ''' Same scheme against a point layer; in centroid mode the distance is planar, between the
    ''' centre and each point's position.
    ''' </summary>
    Public Shared Function GetDistance(ByVal Vs As MyVilles, ByVal Cs As MyCartes, ByVal TI As Fonctions.TypeIntersection) As Hashtable
        Dim H As New Hashtable(Cs.Count)
        Dim i As Integer
        Dim C As MyCarte
        Dim PtC As MyTriPoint
        Dim D As Double

        Cs.OpenPaths()

        For i = 0 To Cs.Count - 1
            C = Cs.Item(i)
            Select Case TI
                Case Fonctions.TypeIntersection.Centroid
                    PtC = C.mPts(C.mPts.GetMajeurPointsIndex).Center
                    D = Distance(PtC, Vs)
                Case Fonctions.TypeIntersection.Intersection, Fonctions.TypeIntersection.Inclusion

                    Dim gp() As Drawing.Drawing2D.GraphicsPath
                    gp = C.mPts.Path

                    ' Each point's distance is 0 when it lies inside one of the carte's paths;
                    ' otherwise it is the distance to the nearest vertex.
                    D = Distance(gp, Vs)
            End Select
            H.Add(i, D)
        Next i

        Cs.ClosePaths()

        Return H
    End Function

    ''' <summary>
    ''' Distance from one point to each object of IA, keyed by loop index. An IA without
    ''' TableSELRAZO gives an empty table, and so does any layer kind other than carte, polygon or
    ''' point. IsOpenPath True means the caller has already opened the paths, so they are not opened
    ''' again.
    ''' </summary>
    Public Shared Function GetDistance(ByVal Pt As MyTriPoint, ByVal IA As IAttributable, ByVal Carte As MyCartes, ByVal TI As Fonctions.TypeIntersection, ByVal IsOpenPath As Boolean) As Hashtable

        If IA.TableSELRAZO Is Nothing Then

            Return New Hashtable
        End If

        Dim H As New Hashtable(IA.TableSELRAZO.N)

        Dim D As Double

        Select Case IA.TypeParent
            Case Fonctions.TypeDeParent.Carte
                Dim Cs As MyCartes
                Cs = CType(IA, MyCartes)
                If IsOpenPath = False Then
                    Cs.OpenPaths()
                End If
                Dim i As Integer
                Dim C As MyCarte
                For i = 0 To Cs.Count - 1
                    C = Cs.Item(i)
                    Select Case TI
                        Case Fonctions.TypeIntersection.Centroid
                            Dim PtC As MyTriPoint
                            ' GetCentreIA receives i + 1, matching the 1-based row numbers
                            ' SetMatriceDistance passes to it, while Cs.Item uses i.
                            PtC = GetCentreIA(Carte, Cs, i + 1)
                            D = Distance(Pt, PtC)
                        Case Fonctions.TypeIntersection.Intersection, Fonctions.TypeIntersection.Inclusion
                            Dim gp() As Drawing.Drawing2D.GraphicsPath
                            gp = C.mPts.Path
                            ' The result is 0 when Pt lies inside one of the object's paths;
                            ' otherwise it is the distance to the nearest vertex.
                            D = Distance(gp, Pt.ToPointF)
                    End Select
                    H.Add(i, D)
                Next i
            Case Fonctions.TypeDeParent.Polygone
                Dim Ps As MyPolygones
                Ps = CType(IA, MyPolygones)
                If IsOpenPath = False Then
                    Ps.OpenPaths()
                End If
                Dim i As Integer
                Dim C As MyPolygone
                For i = 0 To Ps.Count - 1
                    C = Ps.Item(i)
                    Select Case TI
                        Case Fonctions.TypeIntersection.Centroid
                            Dim PtC As MyTriPoint
                            PtC = GetCentreIA(Carte, Ps, i + 1)
                            D = Distance(Pt, PtC)
                        Case Fonctions.TypeIntersection.Intersection, Fonctions.TypeIntersection.Inclusion
                            Dim gp() As Drawing.Drawing2D.GraphicsPath
                            gp = C.mPts.Path
                            D = Distance(gp, Pt.ToPointF)
                    End Select
                    H.Add(i, D)
                Next i
            Case Fonctions.TypeDeParent.Point
                Dim Vs As MyVilles
                Vs = CType(IA, MyVilles)
                Dim i As Integer
                Dim C As MyVille
                Dim Dst As Double
                For i = 0 To Vs.Count - 1
                    C = Vs.Item(i)
                    ' Points are measured planar, with no path test.
                    Dim _Pt As MyTriPoint = C.GetPosition
                    Dst = Distance(Pt, _Pt)
                    H.Add(i, Dst)
                Next i
        End Select
        Return H

    End Function

    ''' <summary>
    ''' Rescales each distance by OrigineBounds.Width / Bounds.Width and keeps the keys; for
    ''' example, 50 with widths 1000 and 500 becomes 100.
    ''' </summary>
    Public Shared Function GetDistanceReelle(ByVal H As Hashtable, ByVal Carte As MyCartes) As Hashtable
        Dim tmp As New Hashtable(H.Count)
        Dim k As DictionaryEntry
        For Each k In H
            tmp.Add(k.Key, CDbl(k.Value) * Carte.OrigineBounds.Width / Carte.Bounds.Width)
        Next
        Return tmp
    End Function

    ''' <summary>
    ''' Planar distance between two box points. It is converted through the projection's unit when
    ''' Cs has a projection, and turned into a time when IsVitesse is set.
    ''' </summary>
    Public Shared Function DistanceReelleFromPTBox(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint, ByVal Vitesse As Double, ByVal IsVitesse As Boolean, ByVal Cs As MyCartes) As Double
        Dim _Dst As Double = Distance(Pt1, Pt2)
        If Cs.mProjection IsNot Nothing Then
            _Dst = Distance(Pt1, Pt2)
            ' The distance is put into both X and Y of a MyTriPoint so the point-based unit
            ' conversions can be applied; X is then read back.
            Dim DST As MyTriPoint = MyDISTANCE.ConversionDistancesEntree(New MyTriPoint(_Dst, _Dst), Cs.mProjection.Unite)
            DST = MyDISTANCE.ConversionDistancesSortie(DST, IProjection.UniteLongueur.Metre)
            _Dst = DST.X
        End If

        If IsVitesse = True Then
            ' The distance is divided by the speed and multiplied by 60: 1000 at a speed of 30
            ' gives 2000. These are Doubles, so a zero speed gives an infinite or NaN result
            ' rather than an exception.
            _Dst = _Dst / Vitesse * 60
        End If

        DistanceReelleFromPTBox = _Dst

    End Function

    ''' <summary>
    ''' Planar Euclidean distance; (0,0) to (3,4) gives 5.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pt1 As System.Drawing.PointF, ByVal Pt2 As System.Drawing.PointF) As Double
        Dim _D As Double = Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2)
        Return Math.Sqrt(_D)
    End Function

    ''' <summary>
    ''' Same planar distance on MyTriPoint; Z is ignored.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double
        Dim _D As Double = Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2)
        Return Math.Sqrt(_D)
    End Function

    ''' <summary>
    ''' Three-dimensional distance; (0,0,0) to (2,3,6) gives 7.
    ''' </summary>
    Public Overloads Shared Function DistanceZ(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double
        Dim _D As Double = Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2) + Math.Pow(Pt1.Z - Pt2.Z, 2)
        Return Math.Sqrt(_D)
    End Function

    ''' <summary>
    ''' PDest must not be Nothing, because its unit is read even when no reprojection takes place.
    ''' </summary>
    Public Overloads Shared Function DistanceZ(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint, ByVal POri As IProjection, ByVal PDest As IProjection) As Double
        Dim _D As Double
        If POri IsNot Nothing AndAlso PDest IsNot Nothing AndAlso Not PDest.Equals(POri) Then
            Dim PTr As New MyProjectionTransform
            PTr.ProjectionSource = POri
            PTr.ProjectionDestination = PDest
            Pt1 = PTr.Transform(Pt1)
            Pt2 = PTr.Transform(Pt2)
        End If
        ' Both points are converted using PDest's unit, the 3D length is computed, and
        ' ConversionDistancesFromMetres brings the result back to PDest's unit.
        Pt1 = MyDISTANCE.ConversionDistancesEntree(Pt1, PDest.Unite)
        Pt2 = MyDISTANCE.ConversionDistancesEntree(Pt2, PDest.Unite)
        _D = Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2) + Math.Pow(Pt1.Z - Pt2.Z, 2)
        _D = Math.Sqrt(_D)
        _D = MyDISTANCE.ConversionDistancesFromMetres(_D, PDest.Unite)
        Return _D
    End Function

    ''' <summary>
    ''' Smallest distance from Pt2 to any vertex in Pt1; the array must hold at least one point.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pt1() As Drawing.PointF, ByVal Pt2 As Drawing.PointF) As Double

        Dim _Dt As Double
        Dim _Dst As Double
        Dim i As Integer

        _Dst = Distance(Pt1(0), Pt2)

        For i = 1 To Pt1.Length - 1

            _Dt = Distance(Pt1(i), Pt2)

            _Dst = Math.Min(_Dst, _Dt)

        Next i

        Return _Dst

    End Function

    Public Overloads Shared Function Distance(ByVal Pa() As Drawing.Drawing2D.GraphicsPath, ByVal Pt2 As Drawing.PointF) As Double

        Dim _Dt As Double
        ' The running minimum starts at Double.MaxValue, so a path list whose paths are all empty
        ' returns MaxValue. A point inside a path's filled area counts as distance 0; otherwise
        ' the nearest vertex of that path is used, not the nearest edge.
        Dim _Dst As Double = Double.MaxValue
        Dim i As Integer

        ' Pa(0) is handled before the loop by the same rule as the others, and empty paths are
        ' skipped.
        If Pa(0).PathData.Points.Length > 0 Then
            If Pa(0).IsVisible(Pt2) Then
                _Dst = 0
            Else
                _Dst = Distance(Pa(0).PathPoints, Pt2)
            End If
        End If

        For i = 1 To Pa.Length - 1

            If Pa(i).PathData.Points.Length > 0 Then
                If Pa(i).IsVisible(Pt2) Then
                    _Dt = 0
                Else
                    _Dt = Distance(Pa(i).PathPoints, Pt2)
                End If
                _Dst = Math.Min(_Dst, _Dt)
            End If

        Next i


        Return _Dst

    End Function


    ''' <summary>
    ''' Minimum, over every point of Pt2, of that point's distance to the paths Pa; Pt2 must not be
    ''' empty.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pa() As Drawing.Drawing2D.GraphicsPath, ByVal Pt2() As Drawing.PointF) As Double

        Dim _Dt As Double
        Dim _Dst As Double
        Dim i As Integer

        _Dst = Distance(Pa, Pt2(0))

        For i = 1 To Pt2.Length - 1

            _Dt = Distance(Pa, Pt2(i))

            _Dst = Math.Min(_Dst, _Dt)

        Next i

        Return _Dst

    End Function

    ''' <summary>
    ''' Compares every vertex of every path in Pa2 with the paths of Pa1, so the result is 0 as soon
    ''' as one vertex of Pa2 lies inside Pa1. The order of the arguments matters: swapping them
    ''' tests Pa1's vertices against Pa2's areas.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pa1() As Drawing.Drawing2D.GraphicsPath, ByVal Pa2() As Drawing.Drawing2D.GraphicsPath) As Double

        Dim _Dt As Double
        Dim _Dst As Double
        Dim i As Integer

        _Dst = Distance(Pa1, Pa2(0).PathPoints)

        For i = 1 To Pa2.Length - 1

            _Dt = Distance(Pa1, Pa2(i).PathPoints)

            _Dst = Math.Min(_Dst, _Dt)

        Next i

        Return _Dst

    End Function

    ''' <summary>
    ''' Only the vertices of each network line are compared with the paths; Rs must hold at least
    ''' one network.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pa() As Drawing.Drawing2D.GraphicsPath, ByVal Rs As MyReseaux) As Double

        Dim _Dt As Double
        Dim _Dst As Double
        Dim i As Integer

        _Dst = Distance(Pa, Rs.Item(0).mPath.PathPoints)

        For i = 1 To Rs.Count - 1

            _Dt = Distance(Pa, Rs.Item(i).mPath.PathPoints)

            _Dst = Math.Min(_Dst, _Dt)

        Next i

        Return _Dst

    End Function

    ''' <summary>
    ''' Planar distance from a point to the nearest vertex of any network; Rs must not be empty.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pt1 As Drawing.PointF, ByVal Rs As MyReseaux) As Double

        Dim _Dt As Double
        Dim _Dst As Double
        Dim i As Integer

        _Dst = Distance(Rs.Item(0).mPath.PathPoints, Pt1)

        For i = 1 To Rs.Count - 1

            _Dt = Distance(Rs.Item(i).mPath.PathPoints, Pt1)

            _Dst = Math.Min(_Dst, _Dt)

        Next i

        Return _Dst

    End Function

    ''' <summary>
    ''' ID of the network with the vertex nearest to Pt1. On a tie the earlier network is kept,
    ''' because the comparison is strict.
    ''' </summary>
    Public Overloads Shared Function GetMinDistanceID(ByVal Pt1 As Drawing.PointF, ByVal Rs As MyReseaux) As String

        Dim _Dt As Double
        Dim _Dst As Double
        Dim rid As String = ""
        Dim i As Integer

        _Dst = Distance(Rs.Item(0).mPath.PathPoints, Pt1)
        rid = Rs.Item(0).ID
        For i = 1 To Rs.Count - 1

            _Dt = Distance(Rs.Item(i).mPath.PathPoints, Pt1)

            If _Dt < _Dst Then
                rid = Rs.Item(i).ID
                _Dst = _Dt
            End If

        Next i

        Return rid

    End Function

    ''' <summary>
    ''' ID of the nearest point by planar distance. An empty layer returns an empty string, and ties
    ''' keep the first point found.
    ''' </summary>
    Public Overloads Shared Function GetMinDistanceID(ByVal Pt1 As MyTriPoint, ByVal Rs As MyVilles, ByVal Cs As MyCartes) As String

        Dim _Dt As Double
        Dim _Dst As Double = Double.MaxValue
        Dim rid As String = ""
        Dim i As Integer
        Dim P As MyVille

        For i = 0 To Rs.Count - 1

            P = Rs.Item(i)

            _Dt = Distance(P.Coord, Pt1)

            If _Dt < _Dst Then
                rid = P.ID
                _Dst = _Dt
            End If

        Next i

        Return rid

    End Function

    ''' <summary>
    ''' Smallest weighted distance to any point, returned as text. When VarPoids names a numeric
    ''' column, each distance is divided by that point's value, so heavier points count as closer:
    ''' 10 with weight 2 gives 5. Non-numeric cells leave the distance unweighted, and an empty
    ''' layer returns Double.MaxValue as text.
    ''' </summary>
    Public Overloads Shared Function GetMinDistance(ByVal Pt1 As MyTriPoint, ByVal Vs As MyVilles, ByVal Cs As MyCartes, ByVal VarPoids As String) As String

        Dim _Dt As Double
        Dim _Dst As Double = Double.MaxValue
        Dim npv As Integer = -1

        If Vs.TableSELRAZO IsNot Nothing AndAlso Vs.TableSELRAZO.VariablesAttributs.VariableExiste(VarPoids) AndAlso MyVariable.IsTypeNumeric(Vs.TableSELRAZO.VariablesAttributs.Variable(VarPoids).mType) Then
            npv = Vs.TableSELRAZO.VariablesAttributs.IndiceVariable(VarPoids)
        End If

        For i As Integer = 0 To Vs.Count - 1

            Dim P As MyVille = Vs.Item(i)
            _Dt = Distance(P.Coord, Pt1)

            If npv > -1 Then
                ' The row comes from the point's IndexPostionDansFichier, and the column is npv +
                ' 1, the usual one-higher Cell offset.
                Dim tmp As String = Vs.TableSELRAZO.Cell(P.IndexPostionDansFichier, npv + 1)
                If IsNumeric(tmp) Then
                    ' A weight of 0 makes the distance infinite, or NaN when the distance is also
                    ' 0, so that point is never chosen.
                    _Dt /= CDbl(tmp)
                End If
            End If

            If _Dt < _Dst Then
                _Dst = _Dt
            End If

        Next i

        Return CStr(_Dst)

    End Function


    ''' <summary>
    ''' Works like GetMinDistance, but each point is first converted to box coordinates to be
    ''' compared with Pt1, and the box position of the winner is returned. An empty layer returns a
    ''' default MyTriPoint.
    ''' </summary>
    Public Overloads Shared Function GetNearestPoint(ByVal Pt1 As Drawing.PointF, ByVal Vs As MyVilles, ByVal Cs As MyCartes, ByVal VarPoids As String) As MyTriPoint

        Dim _Dt As Double
        Dim _Dst As Double = Double.MaxValue
        Dim _Pt As New MyTriPoint
        Dim npv As Integer = -1

        If Vs.TableSELRAZO IsNot Nothing AndAlso Vs.TableSELRAZO.VariablesAttributs.VariableExiste(VarPoids) AndAlso MyVariable.IsTypeNumeric(Vs.TableSELRAZO.VariablesAttributs.Variable(VarPoids).mType) Then
            npv = Vs.TableSELRAZO.VariablesAttributs.IndiceVariable(VarPoids)
        End If

        For i As Integer = 0 To Vs.Count - 1

            Dim P As MyVille = Vs.Item(i)
            Dim tmpPt As Drawing.PointF = Cs.GetPTPBoxFromReelCoordonnees(P.Coord)
            _Dt = Distance(tmpPt, Pt1)

            If npv > -1 Then
                Dim tmp As String = Vs.TableSELRAZO.Cell(P.IndexPostionDansFichier, npv + 1)
                If IsNumeric(tmp) Then
                    _Dt /= CDbl(tmp)
                End If
            End If

            If _Dt < _Dst Then
                _Pt = New MyTriPoint(tmpPt)
                _Dst = _Dt
            End If

        Next i

        Return _Pt

    End Function

    ''' <summary>
    ''' Nearest element of A to Pt1 by planar distance; A must not be empty, and ties keep the
    ''' earlier element.
    ''' </summary>
    Public Overloads Shared Function GetNearestPoint(ByVal Pt1 As MyTriPoint, ByVal A As MyTriPointArray) As MyTriPoint

        Dim _Dt As Double
        Dim _Dst As Double

        Dim Pt As MyTriPoint = A.Item(0)
        _Dst = Distance(A.Item(0), Pt1)

        For i As Integer = 1 To A.Count - 1

            _Dt = Distance(A.Item(i), Pt1)

            If _Dt < _Dst Then
                Pt = A(i)
                _Dst = _Dt
            End If

        Next i

        Return Pt

    End Function


    ''' <summary>
    ''' Index of the network node with the smallest sum of straight distance from Pt1 plus the
    ''' LongueurChemin value at that node. A near node with a long path can therefore lose to a
    ''' farther node with a short path: distances 5 and 8 with path lengths 20 and 10 give totals 25
    ''' and 18, so index 1 wins. LongueurChemin needs an entry for every node, and ties keep the
    ''' lower index.
    ''' </summary>
    Public Shared Function GetNearestPointIndice(ByVal Pt1 As MyTriPoint, ByVal PointReseau As MyTriPointArray _
                                                 , ByVal LongueurChemin As ArrayList, ByVal Vitesse As Double _
                                                 , ByVal IsVitesse As Boolean, ByVal Cs As MyCartes) As Integer

        Dim _Dst As Double
        Dim _Idx As Integer = 0

        _Dst = DistanceReelleFromPTBox(PointReseau.Item(0), Pt1, Vitesse, IsVitesse, Cs) + LongueurChemin.Item(0)

        For i As Integer = 1 To PointReseau.Count - 1
            ' LongueurChemin holds Objects, so this addition is late-bound.
            Dim tmp As Double = DistanceReelleFromPTBox(PointReseau.Item(i), Pt1, Vitesse, IsVitesse, Cs) + LongueurChemin.Item(i)
            If tmp < _Dst Then
                _Idx = i
                _Dst = tmp
            End If

        Next i

        Return _Idx


    End Function

    ''' <summary>
    ''' Smallest distance between the paths Pa and any polygon, using the vertex-inside rule of the
    ''' path-array overload.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pa() As Drawing.Drawing2D.GraphicsPath, ByVal Ps As MyPolygones) As Double

        Dim _Dt As Double
        Dim _Dst As Double
        Dim i As Integer

        _Dst = Distance(Pa, Ps.Item(0).mPath)

        For i = 1 To Ps.Count - 1

            _Dt = Distance(Pa, Ps.Item(i).mPath)

            _Dst = Math.Min(_Dst, _Dt)

        Next i

        Return _Dst

    End Function

    ''' <summary>
    ''' A point inside a polygon gives 0; otherwise the result is the distance to the nearest
    ''' polygon vertex.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pt1 As Drawing.PointF, ByVal Ps As MyPolygones) As Double

        Dim _Dt As Double
        Dim _Dst As Double
        Dim i As Integer

        _Dst = Distance(Ps.Item(0).mPath, Pt1)

        For i = 1 To Ps.Count - 1

            _Dt = Distance(Ps.Item(i).mPath, Pt1)

            _Dst = Math.Min(_Dst, _Dt)

        Next i

        Return _Dst

    End Function

    ''' <summary>
    ''' Planar distance to the nearest point position; the layer must not be empty.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pt1 As MyTriPoint, ByVal Vs As MyVilles) As Double

        Dim _Dt As Double
        Dim _Dst As Double
        Dim i As Integer

        _Dst = Distance(Vs.Item(0).GetPosition, Pt1)

        For i = 1 To Vs.Count - 1

            _Dt = Distance(Vs.Item(i).GetPosition, Pt1)

            _Dst = Math.Min(_Dst, _Dt)

        Next i

        Return _Dst

    End Function

    ''' <summary>
    ''' Each point counts as 0 when it lies inside one of the paths; the layer must not be empty.
    ''' </summary>
    Public Overloads Shared Function Distance(ByVal Pa() As Drawing.Drawing2D.GraphicsPath, ByVal Vs As MyVilles) As Double

        Dim _Dt As Double
        Dim _Dst As Double
        Dim i As Integer

        _Dst = Distance(Pa, Vs.Item(0).GetPosition.ToPointF)

        For i = 1 To Vs.Count - 1

            _Dt = Distance(Pa, Vs.Item(i).GetPosition.ToPointF)

            _Dst = Math.Min(_Dst, _Dt)

        Next i

        Return _Dst

    End Function

    ''' <summary>
    ''' Keeps only the entries whose value is at most dmax, with the bound itself included; keys and
    ''' values are carried over unchanged.
    ''' </summary>
    Public Shared Function GetHashTableDistance(ByVal H As Hashtable, ByVal dmax As Double)
        Dim i As DictionaryEntry
        Dim D As Double
        Dim HO As New Hashtable

        For Each i In H
            D = CDbl(i.Value)
            If D <= dmax Then
                HO.Add(i.Key, i.Value)
            End If
        Next i

        Return HO

    End Function


#End Region

#Region " POINT D'INTERSECTION PAR RAPPORT A UN RESEAU "


    ''' <summary>
    ''' Builds one MyRectangleF per consecutive pair of points: n points give n-1 rectangles, and
    ''' fewer than two points give an empty list.
    ''' </summary>
    Public Shared Function GetListeRectangle(ByVal op As MyTriPointArray) As Generic.List(Of MyRectangleF)
        Dim _L As New Generic.List(Of MyRectangleF)
        For i As Integer = 1 To op.Count - 1
            _L.Add(New MyRectangleF(op.Item(i - 1), op.Item(i)))
        Next
        Return _L
    End Function

    Public Shared Function IsOnPath(ByVal Pt As PointF, ByVal P As System.Drawing.Drawing2D.GraphicsPath) As Boolean

        ' Paths whose bounds do not contain Pt are skipped. Segments join consecutive vertices
        ' only; there is no closing segment from the last vertex back to the first.
        If P IsNot Nothing AndAlso P.PointCount > 1 AndAlso P.GetBounds.Contains(Pt) Then
            For i As Integer = 1 To P.PathPoints.Length - 1
                If IsOnLine(Pt, P.PathPoints(i - 1), P.PathPoints(i)) Then
                    Return True
                End If
            Next

        End If

        Return False

    End Function

    Public Shared Function IsOnLines(ByVal oC As MyCartes, ByVal Pt As MyTriPoint, ByVal oP As MyTriPointArray) As Boolean
        ' A 2-by-2 square around Pt in box units is converted to real bounds, and its real width
        ' is passed to IsOnBorder together with 0.2, so the tolerance matches about two box units
        ' in real coordinates.
        Dim oPt As New System.Drawing.RectangleF(Pt.X - 1, Pt.Y - 1, 2, 2)
        Dim ortf As MyRectangleF = oC.GetReelBoundsFromPTPBox(oPt)
        Return oP.IsOnBorder(Pt, 0.2, ortf.Width)
    End Function

    'Determine si un point fait partie d'une ligne
    Public Shared Function IsOnLine(ByVal Pt As Drawing.Point, ByVal pt1 As Drawing.Point, ByVal pt2 As Drawing.Point) As Boolean
        ' Integer points are converted to PointF and checked by the PointF overload.
        Dim _Pt As New Drawing.PointF(Pt.X, Pt.Y)
        Dim _pt1 As New Drawing.PointF(pt1.X, pt1.Y)
        Dim _pt2 As New Drawing.PointF(pt2.X, pt2.Y)
        Return IsOnLine(_Pt, _pt1, _pt2)
    End Function

    'Determine si un point fait partie d'une ligne
    Public Shared Function IsOnLine(ByVal Pt As Drawing.PointF, ByVal pt1 As Drawing.PointF, ByVal pt2 As Drawing.PointF) As Boolean
        ' Pt is on the segment when the route through Pt is barely longer than the segment itself:
        ' B + C must exceed A by less than 0.1% of A. Example for the segment (0,0) to (100,0): Pt
        ' (50,1) gives B + C of about 100.02, within the tolerance of 0.1, while (50,3) gives
        ' about 100.18 and fails. A zero-length segment has zero tolerance and never matches.
        Dim B As Single = CSng(Math.Sqrt(Math.Pow(Pt.X - pt1.X, 2) + Math.Pow(Pt.Y - pt1.Y, 2)))
        Dim C As Single = CSng(Math.Sqrt(Math.Pow(Pt.X - pt2.X, 2) + Math.Pow(Pt.Y - pt2.Y, 2)))
        Dim A As Single = CSng(Math.Sqrt(Math.Pow(pt1.X - pt2.X, 2) + Math.Pow(pt1.Y - pt2.Y, 2)))
        IsOnLine = Math.Abs(B + C - A) < A * 0.1 / 100
    End Function

#End Region

End Class

End Namespace
