' Holds an ordered outline of MyTriPoint vertices in an ArrayList and caches geometry beside it:
' bounding box, signed area, perimeter, centroid, orientation and convexity. Add refreshes bounds
' and centroid/area at once, whereas AddSansBounds only appends, so bulk loaders append first and
' then call CalculBounds, which recomputes everything and raises BoundsChanged for IQuadObject
' listeners. The cached signed area must be current before IsOrientedClockwise, the centroid sign
' correction and OrientPolygonClockwise give meaningful answers. On top of this sit ray-casting
' containment, tolerance-based border hits through a per-edge quad index, extraction of vertex
' runs shared with other outlines, GDI+ path building and projection transforms.
Imports System.Drawing
Imports Selrazo.Parseur.GeoProjections.MyNumerics
Imports Selrazo.Parseur.Serialisation


Namespace GeoProjections
<Serializable()> _
Public Class MyTriPointArray
	Inherits ArrayList
	Implements Runtime.Serialization.ISerializable
	Implements IQuadObject

	''' <summary>
	''' Cached extent: Add extends it point by point and CalculBounds rebuilds it, while Insert and
	''' AddSansBounds do not extend it.
	''' </summary>
	Private mBounds As New MyRectangleF
	''' <summary>
	''' Keeps the sign of the area, which IsOrientedClockwise reads; the Area property exposes only
	''' the magnitude.
	''' </summary>
	Private mArea As Double = 0
	Private mPerimetre As Double = 0
	Private mCentroid As New MyTriPoint
	''' <summary>
	''' ClockWise and Convexe are refreshed only by CalculBounds and read True before any
	''' calculation has run.
	''' </summary>
	Private mClockWise As Boolean = True
	Private mConvexe As Boolean = True
	Default Public Overloads Property Item(ByVal Index As Integer) As MyTriPoint
		Get
			Return CType(MyBase.Item(Index), MyTriPoint)
		End Get
		Set(ByVal Value As MyTriPoint)
			MyBase.Item(Index) = Value
		End Set
	End Property
	Public ReadOnly Property Length As Integer
		Get
			Return Me.Count
		End Get
	End Property
	Public Property Bounds() As MyRectangleF Implements IQuadObject.Bounds
		Get
			Return mBounds
		End Get
		Set(ByVal value As MyRectangleF)
			mBounds = value
		End Set
	End Property
	Public Property Area() As Double
		Get
			Return Math.Abs(mArea)
		End Get
		Set(ByVal value As Double)
			mArea = value
		End Set
	End Property
	Public Property Perimetre() As Double
		Get
			Return mPerimetre
		End Get
		Set(ByVal value As Double)
			mPerimetre = value
		End Set
	End Property
	Public Property Convexe() As Boolean
		Get
			Return mConvexe
		End Get
		Set(ByVal value As Boolean)
			mConvexe = value
		End Set
	End Property
	Public Property ClockWise() As Boolean
		Get
			Return mClockWise
		End Get
		Set(ByVal value As Boolean)
			mClockWise = value
		End Set
	End Property
	Public Property Centroid() As MyTriPoint
		Get
			Return mCentroid
		End Get
		Set(ByVal value As MyTriPoint)
			mCentroid = value
		End Set
	End Property
	''' <summary>
	''' Clearing on the first point stops an earlier extent from surviving into a refilled array.
	''' Centroid, area and perimeter are recomputed on every call, a full pass over the points,
	''' which is why bulk loading uses AddSansBounds followed by one CalculBounds.
	''' </summary>
	Public Overloads Sub Add(ByVal T As MyTriPoint)
		If Me.Count = 0 Then Me.Bounds.Clear()
		Me.Bounds.AddPoint(T)
		MyBase.Add(T)
		CalculCentroidArea()
	End Sub
	''' <summary>
	''' The incoming array extends the bounds in one call, then its point objects are appended as
	''' they are, without Clone.
	''' </summary>
	Public Overloads Sub Add(ByVal T As MyTriPointArray)
		If Me.Count = 0 Then Me.Bounds.Clear()
		Me.Bounds.AddPoint(T)
		For k As Integer = 0 To T.Count - 1
			MyBase.Add(T(k))
		Next
		CalculCentroidArea()
	End Sub
	''' <summary>
	''' Leaves bounds and cached geometry untouched; callers then either run CalculBounds, as
	''' GetTransfromProjection does, or copy the cached values, as Clone does.
	''' </summary>
	Public Sub AddSansBounds(ByVal T As MyTriPoint)
		MyBase.Add(T)
	End Sub
	''' <summary>
	''' Builds a spatial index with one rectangle per edge from point k-1 to point k, tagged with
	''' k-1 so IsOnBorder can find the edge again from the rectangle's Row.
	''' </summary>
	Private Function GetQuadIndex(ByVal ScaleFactor As Single) As MyQuadTripointIndex(Of MyRectangleF)
		Dim mQuadIndex As New MyQuadTripointIndex(Of MyRectangleF)(New MyTriPoint(100, 100), 0, True)
		For k As Integer = 0 To Me.Count - 1
			If (k > 0) Then
				Dim temp As New MyRectangleF(Me.Item(k), Me.Item(k - 1), k - 1)
				' Thin boxes are widened so that near-vertical or near-horizontal edges can still
				' be hit; for an edge at X = 10 with width 0 and ScaleFactor 0.5 the box becomes X
				' 9.5, width 1.
				If temp.Width < ScaleFactor Then
					temp.Width = ScaleFactor * 2.0F
					temp.X -= ScaleFactor
				End If
				If temp.Height < ScaleFactor Then
					temp.Height = ScaleFactor * 2.0F
					temp.Y -= ScaleFactor
				End If
				If temp.Width = 0 And temp.Height = 0 Then
					temp.Width = ScaleFactor * 2.0F
					temp.Height = ScaleFactor * 2.0F
					temp.X -= ScaleFactor
					temp.Y -= ScaleFactor
				End If
				mQuadIndex.Insert(temp)
			End If
		Next
		Return mQuadIndex
	End Function

	''' <summary>
	''' Order matters: FindCentroidAndArea sets the signed area that IsOrientedClockwise reads on
	''' the next line, so orientation must come after it.
	''' </summary>
	Public Sub CalculBounds()
		Me.Bounds.Clear()
		For k As Integer = 0 To Me.Count - 1
			Me.Bounds.AddPoint(Me.Item(k))
		Next
		Me.CalculCentroidArea()
		Me.ClockWise = Me.IsOrientedClockwise
		Me.Convexe = Me.IsConvex()
		RaiseEvent BoundsChanged(Me, Nothing)
	End Sub
	Public Sub CalculCentroidArea()
		FindCentroidAndArea()
	End Sub
	''' <summary>
	''' Unlike Add, inserting neither extends the bounds nor refreshes area and centroid; only an
	''' empty array gets its bounds reset.
	''' </summary>
	Public Overloads Sub Insert(ByVal Index As Integer, ByVal T As MyTriPoint)
		If Me.Count = 0 Then Me.Bounds.Clear()
		MyBase.Insert(Index, T)
	End Sub
	Public Sub InsertSansBounds(ByVal Index As Integer, ByVal T As MyTriPoint)
		If Me.Count = 0 Then Me.Bounds.Clear()
		MyBase.Insert(Index, T)
	End Sub
	''' <summary>
	''' Only bounds and items are reset; area, perimeter, centroid and the orientation flags keep
	''' their last values until recalculated.
	''' </summary>
	Public Overloads Sub Clear()
		Me.Bounds.Clear()
		MyBase.Clear()
	End Sub
	Public Function GetTransfromProjection(ByVal POri As IProjection, ByVal PDest As IProjection) As MyTriPointArray
		Dim mPointProjetes As New MyTriPointArray
		' A null projection on either side, or two equal projections, skips transformation and
		' returns a deep copy carrying the same cached geometry.
		If POri IsNot Nothing AndAlso PDest IsNot Nothing AndAlso Not PDest.Equals(POri) Then
			Dim mProjectionTransfromer As New MyProjectionTransform
			Dim mPt As MyTriPoint
			mProjectionTransfromer.ProjectionSource = POri
			mProjectionTransfromer.ProjectionDestination = PDest
			For k As Integer = 0 To Me.Count - 1
				' Cloning first means the source array's points are never the objects handed to
				' Transform.
				mPt = CType(Me.Item(k).Clone, MyTriPoint)
				mPt = mProjectionTransfromer.Transform(mPt)
				mPointProjetes.AddSansBounds(mPt)
			Next
			mPointProjetes.CalculBounds()
			Return mPointProjetes
		Else
			mPointProjetes = Me.Clone
			Return mPointProjetes
		End If
	End Function
	''' <summary>
	''' Uses the shoelace centroid formula. For (0,0),(1,0),(1,1),(0,1),(0,0) the sums are 3 and 3,
	''' the area magnitude is 1, so the centroid is 3/6 = 0.5 on each axis.
	''' </summary>
	Private Sub FindCentroidAndArea()
		Dim CentroidX As Double = 0.0
		Dim CentroidY As Double = 0.0
		Dim Factor As Double
		Me.mPerimetre = 0
		' Only consecutive pairs are summed with no edge from the last point back to the first, so
		' perimeter, area and centroid cover the closed shape only when the last point repeats the
		' first.
		For k As Integer = 0 To Me.Count - 2
			Dim Pt1 As MyTriPoint = Me.Item(k)
			Dim Pt2 As MyTriPoint = Me.Item(k + 1)
			Me.mPerimetre += Me.Distance(Pt1, Pt2)
			Factor = (Pt1.X * Pt2.Y - Pt2.X * Pt1.Y)
			CentroidX += (Pt1.X + Pt2.X) * Factor
			CentroidY += (Pt1.Y + Pt2.Y) * Factor
		Next
		Me.mArea = SignedPolygonArea()
		' Dividing by the absolute area drops the sign; with zero area these Double divisions give
		' NaN or infinity instead of throwing.
		CentroidX /= 6 * Me.Area
		CentroidY /= 6 * Me.Area
		' Correct the sign for polygons that are not
		' oriented clockwise.
		If Not Me.IsOrientedClockwise Then
			CentroidX = -CentroidX
			CentroidY = -CentroidY
		End If
		Me.mCentroid = New MyTriPoint(CentroidX, CentroidY)
	End Sub
	Public Function Distance(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double
		Dim Valeur As Double = Math.Pow(Pt1.X - Pt2.X, 2.0) + Math.Pow(Pt1.Y - Pt2.Y, 2.0)
		Return Math.Sqrt(Valeur)
	End Function
	''' <summary>
	''' Sums trapezoids under each edge. For (0,0),(1,0),(1,1),(0,1),(0,0) only the edge from (1,1)
	''' to (0,1) contributes, (0-1)*(1+1)/2 = -1, which IsOrientedClockwise reports as clockwise.
	''' </summary>
	Private Function SignedPolygonArea() As Double
		Dim Resultat As Double = 0.0
		Dim Pt1 As MyTriPoint
		Dim Pt2 As MyTriPoint
		For k As Integer = 0 To Me.Count - 2
			Pt1 = Me.Item(k)
			Pt2 = Me.Item(k + 1)
			Resultat += (Pt2.X - Pt1.X) * (Pt2.Y + Pt1.Y) / 2
		Next
		Return Resultat
	End Function
	''' <summary>
	''' Indices wrap to 0 at the end, so every vertex is tested as a corner. An empty or
	''' single-point array returns True, and zero cross products (collinear or repeated points) set
	''' neither flag.
	''' </summary>
	Private Function IsConvex() As Boolean
		' For each set of three adjacent points A, B, C,
		' find the cross product of AB and BC. If the sign of
		' all the cross products is the same, the angles
		' are all positive or negative (depending on the
		' order in which we visit them) so the polygon
		' is convex.
		Dim X1 As Integer, X2 As Integer
		Dim Cross As Single
		Dim Got_negative As Boolean = False
		Dim Got_positive As Boolean = False
		Dim num_points As Integer = Me.Count - 1
		For A As Integer = 0 To num_points
			X1 = A + 1
			If (X1 > num_points) Then X1 = 0
			X2 = X1 + 1
			If (X2 > num_points) Then X2 = 0
			Cross = CrossProductLength(Me.Item(A).X, Me.Item(A).Y, Me.Item(X1).X, Me.Item(X1).Y, Me.Item(X2).X, Me.Item(X2).Y)
			If Cross < 0 Then
				Got_negative = True
			ElseIf Cross > 0 Then
				Got_positive = True
			End If

			' If we have both positive and negative cross
			' products, then the polygon is not convex.
			' However if B falls on the line AC, then we cannot
			' be sure, so continue through the points.
			If Got_negative And Got_positive Then Return False
		Next A
		Return True
	End Function

	''' <summary>
	''' Z component of BA × BC; its sign tells on which side of BA the point C turns, and zero means
	''' the three points are collinear.
	''' </summary>
	Public Function CrossProductLength(ByVal Ax As Double, ByVal Ay As Double, _
		ByVal Bx As Double, ByVal BY As Double, _
		ByVal Cx As Double, ByVal Cy As Double) As Double
		' Get the vectors' coordinates.
		Dim BAx As Double = Ax - Bx
		Dim BAy As Double = Ay - BY
		Dim BCx As Double = Cx - Bx
		Dim BCy As Double = Cy - BY

		' Calculate the Z coordinate of the cross product.
		Return (BAx * BCy - BAy * BCx)
	End Function

	Private Function DotProduct(ByVal Ax As Double, ByVal Ay As Double, _
		ByVal Bx As Double, ByVal BY As Double, _
		ByVal Cx As Double, ByVal Cy As Double) As Double
		' Get the vectors' coordinates.
		Dim BAx As Double = Ax - Bx
		Dim BAy As Double = Ay - BY
		Dim BCx As Double = Cx - Bx
		Dim BCy As Double = Cy - BY

		' Calculate the dot product.
		Return (BAx * BCx + BAy * BCy)
	End Function
	''' <summary>
	''' Atan2 of cross over dot gives the signed angle at B from BA to BC within -π to π; for
	''' A(1,0), B(0,0), C(0,1) the dot is 0 and the cross is 1, giving π/2.
	''' </summary>
	Public Function GetAngle(ByVal Ax As Double, ByVal Ay As Double, _
		ByVal Bx As Double, ByVal BY As Double, _
		ByVal Cx As Double, ByVal Cy As Double) As Double
		' Get the dot product and cross products.
		Dim dot_product, cross_product As Double
		dot_product = DotProduct(Ax, Ay, Bx, BY, Cx, Cy)
		cross_product = CrossProductLength(Ax, Ay, Bx, BY, Cx, Cy)

		' Calculate the angle.
		Return Math.Atan2(cross_product, dot_product)
	End Function
	''' <summary>
	''' Reads the cached sign, so it reflects the last area calculation and not later edits to the
	''' points.
	''' </summary>
	Public Function IsOrientedClockwise() As Boolean
		Return (Me.mArea < 0)
	End Function
	Public Sub OrientPolygonClockwise()
		' Reverse vertices if the polygon does not have
		' a clockwise orientation.
		If Not Me.IsOrientedClockwise Then
			' Reversal flips the sign of the trapezoid sum, so the area is recomputed to keep
			' IsOrientedClockwise consistent.
			Me.Reverse()
			Me.mArea = Me.SignedPolygonArea()
		End If
	End Sub

	''' <summary>
	''' Mirrors each Y about the middle of the current bounds: with bounds spanning Y 0 to 10 the
	''' axis is 5, so y = 2 becomes 8. The stored point objects are changed in place before the
	''' bounds are rebuilt.
	''' </summary>
	Public Sub SymetrieVerticale()
		Dim B As MyRectangleF = Me.Bounds
		Dim VerticalAxe As Double = B.Centre.Y
		For k As Integer = 0 To Me.Count - 1
			Me.Item(k).Y = VerticalAxe - (Me.Item(k).Y - VerticalAxe)
		Next
		Me.CalculBounds()
	End Sub
	''' <summary>
	''' Top + Bottom - y mirrors about the middle line of the given rectangle rather than this
	''' array's own bounds.
	''' </summary>
	Public Sub SymetrieVerticale(ByVal B As MyRectangleF)
		For k As Integer = 0 To Me.Count - 1
			Me.Item(k).Y = B.Top + B.Bottom - Me.Item(k).Y
		Next
		Me.CalculBounds()
	End Sub
	Public Sub SymetrieHorizontale()
		Dim B As MyRectangleF = Me.Bounds
		Dim HorizontalAxe As Double = B.Centre.X
		For k As Integer = 0 To Me.Count - 1
			Me.Item(k).X = HorizontalAxe - (Me.Item(k).X - HorizontalAxe)
		Next
		Me.CalculBounds()
	End Sub
	''' <summary>
	''' Matching goes through EqualsRound with 9 rather than reference equality; the first match
	''' wins.
	''' </summary>
	Public Function Contains(ByVal Pt As MyTriPoint) As Boolean
		For k As Integer = 0 To Me.Count - 1
			If Me.Item(k).EqualsRound(Pt, 9) Then
				Return True
			End If
		Next
		Return False
	End Function
	Public Function GetIndexTriPoint(ByVal Pt As MyTriPoint) As Integer
		For k As Integer = 0 To Me.Count - 1
			If Me.Item(k).EqualsRound(Pt, 9) Then
				Return k
			End If
		Next
		Return -1
	End Function
	''' <summary>
	''' Returns the start index and end index of each run of points also found in Pts. For six
	''' points shared at 1, 2 and 3 the result is [1, 3]; a run still open at the last point gets no
	''' end index.
	''' </summary>
	Public Function GetFirstLastPointsConnexion(ByVal Pts As MyTriPointArray) As List(Of Integer)
		Dim mPointsConnexion As New List(Of Integer)
		Dim PrecCommun As Boolean = False
		For k As Integer = 0 To Me.Count - 1
			Dim IndexPoint As Integer = Pts.GetIndexTriPoint(Me.Item(k))
			If IndexPoint > -1 Then
				If k = 0 Then
					' A shared first point starts a run only when the last point is not shared,
					' since otherwise the run wraps around from the end.
					If Pts.GetIndexTriPoint(Me.Item(Me.Count - 1)) = -1 Then
						mPointsConnexion.Add(k)
						PrecCommun = True
					End If
				Else
					If Not PrecCommun Then
						mPointsConnexion.Add(k)
						PrecCommun = True
					End If
				End If
			Else
				If PrecCommun Then
					' For a one-point run the start and end are the same index, so this guard
					' stops it from being listed twice.
					If Not mPointsConnexion.Contains(k - 1) Then mPointsConnexion.Add(k - 1)
					PrecCommun = False
				End If
			End If
		Next
		Return mPointsConnexion
	End Function
	''' <summary>
	''' Groups consecutive shared points into lists. For six points shared at 0, 1, 4 and 5, the
	''' walk at k = 0 prepends P5 then P4, lowers Fin to 3, and the result is one list [P4, P5, P0,
	''' P1].
	''' </summary>
	Public Function GetArraySegmentsCommuns(ByVal Pts As MyTriPointArray) As List(Of List(Of MyTriPoint))
		Dim mArrayOfMyTripoints As New List(Of List(Of MyTriPoint))
		Dim mArrayFragmentTriPtTemp As New List(Of MyTriPoint)
		Dim PrecCommun As Boolean = False
		Dim Fin As Integer = Me.Count - 1
		For k As Integer = 0 To Me.Count - 1
			If k > Fin Then
				Exit For
			End If
			Dim IndexPoint As Integer = Pts.GetIndexTriPoint(Me.Item(k))
			Dim Pt As MyTriPoint = Me.Item(k)
			If IndexPoint > -1 Then
				PrecCommun = True
				mArrayFragmentTriPtTemp.Add(Pt)
				If k = 0 Then
					' Pulls the shared tail in front of point 0 so a run crossing the end of the
					' array stays whole; lowering Fin makes the main loop stop before those
					' points, and the -1 guard prevents reading Item(-1) when every point is
					' shared.
					While Pts.GetIndexTriPoint(Me.Item(Fin)) > -1
						mArrayFragmentTriPtTemp.Insert(0, Me.Item(Fin))
						Fin -= 1
						If Fin = -1 Then Exit While
					End While
				End If
			Else
				If PrecCommun Then
					mArrayOfMyTripoints.Add(mArrayFragmentTriPtTemp)
					mArrayFragmentTriPtTemp = New List(Of MyTriPoint)
					PrecCommun = False
				End If
			End If
		Next
		If PrecCommun Then
			' A run still open at the end is kept only with at least two points, while runs closed
			' inside the loop are kept at any size.
			If mArrayFragmentTriPtTemp.Count > 1 Then mArrayOfMyTripoints.Add(mArrayFragmentTriPtTemp)
		End If
		Return mArrayOfMyTripoints
	End Function
	''' <summary>
	''' Mirror of GetArraySegmentsCommuns: collects runs of points found in none of the arrays in
	''' APts, with the same wrap-around handling.
	''' </summary>
	Public Function GetArraySegmentsNonCommuns(ByVal APts As List(Of MyTriPointArray)) As List(Of List(Of MyTriPoint))
		Dim mArrayOfMyTripoints As New List(Of List(Of MyTriPoint))
		Dim mArrayFragmentTriPtTemp As New List(Of MyTriPoint)
		Dim PrecCommun As Boolean = False
		Dim Fin As Integer = Me.Count - 1
		For k As Integer = 0 To Me.Count - 1
			If k > Fin Then
				Exit For
			End If
			Dim IndexPoint As Boolean = IsPointCommun(Me.Item(k), APts)
			Dim Pt As MyTriPoint = Me.Item(k)
			If Not IndexPoint Then
				PrecCommun = True
				mArrayFragmentTriPtTemp.Add(Pt)
				If k = 0 Then
					While Not IsPointCommun(Me.Item(Fin), APts)
						mArrayFragmentTriPtTemp.Insert(0, Me.Item(Fin))
						Fin -= 1
						If Fin = -1 Then Exit While
					End While
				End If
			Else
				If PrecCommun Then
					mArrayOfMyTripoints.Add(mArrayFragmentTriPtTemp)
					mArrayFragmentTriPtTemp = New List(Of MyTriPoint)
					PrecCommun = False
				End If
			End If
		Next
		If PrecCommun Then
			If mArrayFragmentTriPtTemp.Count > 1 Then mArrayOfMyTripoints.Add(mArrayFragmentTriPtTemp)
		End If
		Return mArrayOfMyTripoints
	End Function
	''' <summary>
	''' True as soon as any array in APts holds a point matching Pt under GetIndexTriPoint.
	''' </summary>
	Public Function IsPointCommun(ByVal Pt As MyTriPoint, ByVal APts As List(Of MyTriPointArray)) As Boolean
		For j As Integer = 0 To APts.Count - 1
			Dim Pts As MyTriPointArray = APts(j)
			Dim Indexpt As Integer = Pts.GetIndexTriPoint(Pt)
			If Indexpt > -1 Then Return True
		Next
		Return False
	End Function
	''' <summary>
	''' Lists indices of points shared with Pts, then rotates a run that wraps past the end to the
	''' front. For eight points shared at [0,1,2,6,7], Decalage counts 2 and the list becomes
	''' [6,7,0,1,2].
	''' </summary>
	Public Function GetListeIndexVoisinage(ByVal Pts As MyTriPointArray) As ArrayList
		Dim mListeIndex As New ArrayList
		For k As Integer = 0 To Me.Count - 1
			Dim IndexVoisin As Integer = Pts.GetIndexTriPoint(Me.Item(k))
			If IndexVoisin > -1 Then mListeIndex.Add(k)
		Next
		If mListeIndex.Count < Me.Count And mListeIndex.Count > 2 Then
			If mListeIndex(mListeIndex.Count - 1) = Me.Count - 1 And mListeIndex(0) = 0 Then
				Dim Decalage As Integer = 1
				For u As Integer = mListeIndex.Count - 1 To 1 Step -1
					If mListeIndex(u) = mListeIndex(u - 1) + 1 Then
						Decalage += 1
					Else
						Exit For
					End If
				Next
				For I As Integer = 1 To Decalage
					mListeIndex.Insert(0, mListeIndex(mListeIndex.Count - 1))
					mListeIndex.RemoveAt(mListeIndex.Count - 1)
				Next
			End If
		End If
		Return mListeIndex
	End Function
	''' <summary>
	''' Bounding-box rejection first, then each edge of Pts is checked against this outline's
	''' segments, stopping at the first match.
	''' </summary>
	Public Function IsVoisin(ByVal Pts As MyTriPointArray) As Boolean
		' Two boxes that only touch (a side shared along a grid line) may still hold neighbours.
		If Pts.Bounds.Left > Bounds.Right Or Pts.Bounds.Right < Bounds.Left Or Pts.Bounds.Top > Bounds.Bottom Or Pts.Bounds.Bottom < Bounds.Top Then Return False
		Dim SegemtsRef As New MySegments(Me, "TEMP")
		For k As Integer = 1 To Pts.Count - 1
			Dim seg As New MySegment(Pts.Item(k - 1), Pts.Item(k))
			' seg.X and seg.Y are the edge's endpoints; an edge is tested only when both lie
			' inside this array's bounds.
			If Me.Bounds.Contains(seg.X) And Me.Bounds.Contains(seg.Y) Then
				If SegemtsRef.IsLimitrof(seg) Then Return True
			End If
		Next
		Return False
	End Function
	''' <summary>
	''' Same filtering as IsVoisin, but it adds up the lengths of every matching edge instead of
	''' stopping at the first.
	''' </summary>
	Public Function PerimetreCommun(ByVal Pts As MyTriPointArray) As Double
		If Pts.Bounds.Left > Bounds.Right Or Pts.Bounds.Right < Bounds.Left Or Pts.Bounds.Top > Bounds.Bottom Or Pts.Bounds.Bottom < Bounds.Top Then Return 0
		Dim Perimetre As Double
		Dim SegmentsRef As New MySegments(Me, "TEMP")
		Perimetre = 0
		For k As Integer = 1 To Pts.Count - 1
			Dim seg As New MySegment(Pts.Item(k - 1), Pts.Item(k))
			If Me.Bounds.Contains(seg.X) And Me.Bounds.Contains(seg.Y) Then
				If SegmentsRef.IsLimitrof(seg) Then
					Perimetre += Me.Distance(seg.X, seg.Y)
				End If
			End If
		Next
		Return Perimetre
	End Function
	''' <summary>
	''' An empty array yields a zero-length PointF array.
	''' </summary>
	Public Function ToTableauPointf() As Drawing.PointF()
		Dim mTabPointF(Me.Length - 1) As PointF
		For k As Integer = 0 To Me.Length - 1
			mTabPointF(k) = Me.Item(k).ToPointF
		Next
		Return mTabPointF
	End Function

	''' <summary>
	''' With fewer than two points the path is returned empty.
	''' </summary>
	Public Function GetPath() As Drawing2D.GraphicsPath
		Dim mPath As New Drawing2D.GraphicsPath
		If Me.Length > 1 Then
			mPath.AddLines(Me.ToTableauPointf)
		End If
		Return mPath
	End Function
	''' <summary>
	''' The integer is read as a percentage, so 50 gives a tension of 0.5; a literal such as 1
	''' selects this overload and gives 0.01, not 1.
	''' </summary>
	Public Function GetPath(ByVal Tension As Integer) As Drawing2D.GraphicsPath
		Dim mPath As New Drawing2D.GraphicsPath
		If Me.Length > 1 Then
			mPath.AddCurve(Me.ToTableauPointf, CSng(Tension / 100))
		End If
		Return mPath
	End Function
	Public Function GetPath(ByVal Tension As Single) As Drawing2D.GraphicsPath
		Dim mPath As New Drawing2D.GraphicsPath
		If Me.Length > 1 Then
			mPath.AddCurve(Me.ToTableauPointf, Tension)
		End If
		Return mPath
	End Function

	''' <summary>
	''' Ray casting: a horizontal segment from just left of the bounds to the point crosses the
	''' outline's edges; an odd count means inside. For a square from 0 to 10, the point (5,5)
	''' crosses only the left edge, giving 1.
	''' </summary>
	Public Function IsVisible(ByVal x As Double, ByVal y As Double) As Boolean
		If Me.Bounds.Contains(x, y) Then
			Dim VerX As Double = Me.Bounds.X - 1.0
			Dim VerY As Double = y
			Dim NumIntersections As Integer = 0
			Dim BeforePt, AfterPt As MyTriPoint
			For i As Integer = 1 To Me.Count - 1
				BeforePt = Me.Item(i - 1)
				AfterPt = Me.Item(i)
				If MyIntersection.IsSegmentsIntersection _
				(VerX, VerY, x, y, BeforePt.X, BeforePt.Y, AfterPt.X, AfterPt.Y) Then
					NumIntersections += 1
					' When the crossing edge starts exactly at the ray's height, the hit is
					' cancelled, so a vertex on the ray is counted through only one of its two
					' edges.
					If BeforePt.Y = y Then NumIntersections -= 1
				End If
			Next i
			' Comparing the half with its integer part is the odd-count test.
			If NumIntersections / 2 <> Int(NumIntersections / 2) Then Return True
		End If
		Return False
	End Function
	Public Function IsVisible(ByVal Pt As MyTriPoint) As Boolean
		Return IsVisible(Pt.X, Pt.Y)
	End Function

	Public Function Intersect(ByVal Pts As MyTriPointArray) As MyTriPointArray
		Return MyIntersection.Intersect(Me, Pts)
	End Function
	Public Function Intersect(ByVal R As MyRectangleF) As MyTriPointArray
		Return MyIntersection.Intersect(Me, R)
	End Function
	''' <summary>
	''' Tests only the vertices of Pts, so overlapping outlines whose vertices all fall outside this
	''' one return False.
	''' </summary>
	Public Function IntersectWith(ByVal Pts As MyTriPointArray) As Boolean
		For k As Integer = 0 To Pts.Count - 1
			If Me.IsVisible(Pts.Item(k)) Then Return True
		Next
		Return False
	End Function
	''' <summary>
	''' True when any vertex of this array lies in R; edges crossing R without a vertex inside are
	''' not detected.
	''' </summary>
	Public Function IntersectWith(ByVal R As MyRectangleF) As Boolean
		For k As Integer = 0 To Me.Count - 1
			If R.Contains(Me.Item(k)) Then
				Return True
			End If
		Next
		Return False
	End Function
	''' <summary>
	''' Every vertex of Pts must pass IsVisible; an empty Pts returns True.
	''' </summary>
	Public Function IsInclus(ByVal Pts As MyTriPointArray) As Boolean
		For k As Integer = 0 To Pts.Count - 1
			If Not Me.IsVisible(Pts.Item(k)) Then Return False
		Next
		Return True
	End Function
	''' <summary>
	''' Each hit rectangle stands for the edge (Row, Row + 1), and the point is tested against that
	''' edge.
	''' </summary>
	Public Function IsOnBorder(ByVal Pt As MyTriPoint, ByVal pctTol As Double, ByVal ScaleFactor As Single) As Boolean
		' The index is rebuilt on each call, so testing many points against one outline repeats
		' that work every time.
		Dim mQuadIndex As MyQuadTripointIndex(Of MyRectangleF) = Me.GetQuadIndex(ScaleFactor)
		Dim mRes As List(Of MyRectangleF) = mQuadIndex.Query(Pt)
		For k As Integer = 0 To mRes.Count - 1
			Dim r As MyRectangleF = mRes(k)
			Dim i As Integer = r.Row
			If Me.IsOnLine(Pt, Me.Item(i), Me.Item(i + 1), pctTol) Then
				Return True
			End If
		Next
		Return False
	End Function
	''' <summary>
	''' Triangle-inequality test: the detour through Pt must exceed the edge length by less than
	''' Tolerance times that length. For edge (0,0)-(10,0) and Pt (5,1) the excess is about 0.198,
	''' so 0.01 rejects it and 0.05 accepts it.
	''' </summary>
	Private Function IsOnLine(ByVal Pt As MyTriPoint, ByVal pt1 As MyTriPoint, ByVal pt2 As MyTriPoint, ByVal Tolerance As Double) As Boolean
		Dim lg12 As Single
		Dim TempLigneTolere As Single = Math.Sqrt(Math.Pow((Pt.X - pt1.X), 2) + Math.Pow((Pt.Y - pt1.Y), 2))
		Dim TempLigneTolere2 As Single = Math.Sqrt(Math.Pow((Pt.X - pt2.X), 2) + Math.Pow((Pt.Y - pt2.Y), 2))
		lg12 = Math.Sqrt(Math.Pow((pt1.X - pt2.X), 2) + Math.Pow((pt1.Y - pt2.Y), 2))
		' A zero-length edge gives a threshold of 0, so no point ever counts as on it.
		If Math.Abs(TempLigneTolere + TempLigneTolere2 - lg12) < lg12 * Tolerance Then
			Return True
		End If
		Return False
	End Function


	''' <summary>
	''' The parameter hides the Bounds property, so Me.Bounds is written out; the corners of this
	''' array's bounds are mapped through GetPointFromPCT against the argument, and the extent of
	''' the mapped corners is returned.
	''' </summary>
	Public Function GetBoundsFromPCT(ByVal Bounds As MyRectangleF) As MyRectangleF
		Dim mTripoints As MyTriPointArray = Me.Bounds.ToMyTripointArray
		For k As Integer = 0 To mTripoints.Length - 1
			mTripoints.Item(k) = mTripoints.Item(k).GetPointFromPCT(Bounds)
		Next
		mTripoints.CalculBounds()
		Return mTripoints.Bounds
	End Function

	''' <summary>
	''' Deep-copies points, bounds and centroid and carries the cached values over without
	''' recomputing; mIndice is not copied, so the copy reports Row -1.
	''' </summary>
	Public Function Clone() As MyTriPointArray
		Dim mTripointArray As New MyTriPointArray
		For k As Integer = 0 To Me.Length - 1
			mTripointArray.AddSansBounds(CType(Me.Item(k).Clone, MyTriPoint))
		Next
		mTripointArray.Bounds = CType(Me.Bounds.Clone, MyRectangleF)
		mTripointArray.Centroid = CType(Me.Centroid.Clone, MyTriPoint)
		mTripointArray.mArea = Me.mArea
		mTripointArray.mPerimetre = Me.mPerimetre
		mTripointArray.Convexe = Me.Convexe
		mTripointArray.ClockWise = Me.ClockWise
		Return mTripointArray
	End Function

#Region "ISerializable"
	Public Sub New()
		MyBase.New()
	End Sub
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
	ByVal context As System.Runtime.Serialization.StreamingContext)
		' Chaining to New() gives the fields their initial values before SetValues restores state
		' from info; GetObjectData must store what SetValues reads.
		Me.New()
		MySerialiseur.SetValues(Me, info)
	End Sub
	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		ByVal context As System.Runtime.Serialization.StreamingContext) _
		Implements System.Runtime.Serialization.ISerializable.GetObjectData
		MySerialiseur.GetValues(Me, info)
	End Sub
#End Region

	Public Event BoundsChanged As EventHandler Implements IQuadObject.BoundsChanged
	''' <summary>
	''' Public and defaulting to -1; it is exposed as IQuadObject.Row and changes only when outside
	''' code assigns it.
	''' </summary>
	Public mIndice As Integer = -1
	Public ReadOnly Property Row As Integer Implements IQuadObject.Row
		Get
			Return mIndice
		End Get
	End Property
End Class
End Namespace
