' Holds a line through two PointF values, giving its direction angle in degrees and the point
' where it crosses another such line. Both lines count as unbounded, so the crossing may lie
' beyond either pair of end points.
Imports System.Drawing

Public Structure Line2DF

#Region "Property"
	Public Property StartPoint() As PointF

	Public Property EndPoint() As PointF

#End Region

#Region "Constructeur"

	Public Sub New(ByVal startPoint As PointF, ByVal endPoint As PointF)
		_startPoint = startPoint
		_endPoint = endPoint
	End Sub

#End Region

#Region "Methode"

#Region "Fonction"

	''' <summary>
	''' Atan2 gives radians in the range -π to π, which are converted to degrees. For example, (0,0)
	''' to (0,1) gives 90 and (0,0) to (-1,0) gives 180.
	''' </summary>
	Public Shared Function AngleF(ByVal startPoint As PointF, ByVal endPoint As PointF) As Single
		Dim dx As Single
		Dim dy As Single
		dx = endPoint.X - startPoint.X
		dy = endPoint.Y - startPoint.Y
		Return CSng(Math.Atan2(dy, dx) * (180 / Math.PI))
	End Function

	Public Function AngleF() As Single
		Return AngleF(Me._startPoint, Me._endPoint)
	End Function

	Public Function Intersect(ByVal line As Line2DF) As PointF
		Dim lineA As Line2DF = Me
		Dim lineB As Line2DF = line
		Dim A1 As Single
		Dim B1 As Single
		Dim C1 As Single
		Dim A2 As Single
		Dim B2 As Single
		Dim C2 As Single
		Dim d As Single
		Dim intersectionPoint As PointF

		' Ax + By = C formula

		A1 = lineA.EndPoint.Y - lineA.StartPoint.Y
		' A1, B1 and C1 are chosen so that both end points satisfy A1*x + B1*y + C1 = 0.
		B1 = lineA.StartPoint.X - lineA.EndPoint.X
		C1 = (lineA.EndPoint.X * lineA.StartPoint.Y) - (lineA.StartPoint.X * lineA.EndPoint.Y)

		A2 = lineB.EndPoint.Y - lineB.StartPoint.Y
		B2 = lineB.StartPoint.X - lineB.EndPoint.X
		C2 = (lineB.EndPoint.X * lineB.StartPoint.Y) - (lineB.StartPoint.X * lineB.EndPoint.Y)

		' A zero determinant means the lines are parallel or the same line. In that case Nothing
		' returns an empty PointF at (0,0). For example, (0,0)-(2,2) against (0,2)-(2,0) gives d =
		' -8 and the point (1,1).
		d = (A1 * B2) - (A2 * B1)

		If (d = 0.0) Then
			Return Nothing
		Else
			intersectionPoint.X = CType(((B1 * C2) - (B2 * C1)) / d, Single)
			intersectionPoint.Y = CType(((A2 * C1) - (A1 * C2)) / d, Single)
			Return intersectionPoint
		End If
	End Function

#End Region

#End Region

End Structure 'Line2DF
