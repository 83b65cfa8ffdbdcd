' Rectangular mask symbol item: instead of painting anything, each Draw overload removes a
' rectangle from the clip region of the Graphics, so everything drawn afterwards on that Graphics
' skips the masked area. Masks must therefore be drawn before the items they are meant to hide.
' The rectangle is the bounding box of the item's points, rotated about its centre when Rotation
' is not zero. Fields are saved and restored by reflection over the list that
' MySerialiseur.GetMembres returns.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Serialisation
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.Geometrie
Imports Selrazo.Utilities.Formats.MIS.MyMIS
Imports System.Reflection
Imports System.Runtime.Serialization

Namespace Symboles

	<Serializable()> _
Public Class MySymboleItemMasqueRectangle
		Inherits MySymboleItemFactory

		Public Sub New()

		End Sub

		Public Overrides ReadOnly Property TypeItem() As ShapesEnum
			Get
				Return ShapesEnum.MasqueRectangle
			End Get
		End Property

		''' <summary>
		''' S is not used here; the call only forwards to the three-argument overload.
		''' </summary>
		Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As System.Drawing.Drawing2D.SmoothingMode)
			Draw(g, RF, R)
		End Sub

		Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF)
			' Dessine le masque rectangulaire
			If Points.mOp.Count > 1 Then
				Dim T As New MyTriPointArray()
				' Gestion du Scale 
				For I As Integer = 0 To Points.mOp.Count - 1
					' Maps each point from the reference rectangle RF to the destination R. For
					' example, RF=(0,0,100,100), R=(10,20,200,50) and point (25,40) give (10+25*2,
					' 20+40*0.5) = (60,40); an RF of zero width or height gives infinite or NaN
					' coordinates.
					T.Add(New MyTriPoint(R.X + (Points.mOp(I).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(I).Y - RF.Y) * R.Height / RF.Height))
				Next

				Dim R1 As New Region
				R1.MakeEmpty()
				' Only the bounding box of the mapped points counts, so with more than two points
				' the mask covers the box that encloses them all.
				R1.Union(T.Bounds.ToRectangle)
				' The matrix rotates the region itself, by Rotation degrees about the box centre,
				' and leaves the transform of g unchanged.
				If Me.Rotation <> 0 Then
					Dim Mat As New Drawing2D.Matrix
					Mat.RotateAt(Me.Rotation, T.Bounds.Centre.ToPointF)
					R1.Transform(Mat)
				End If
				' ExcludeClip narrows the clip of g for every later draw call on it; the region is
				' no longer needed afterwards and can be disposed.
				g.ExcludeClip(R1)
				R1.Dispose()
			End If
		End Sub

		Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
			' Dessine le masque rectangulaire
			If Points.mOp.Count > 1 Then
				Dim R1 As New Region
				R1.MakeEmpty()
				' No RF to R mapping here: the stored points must already be in the coordinates of
				' g.
				R1.Union(Points.mOp.Bounds.ToRectangle)
				If Me.Rotation <> 0 Then
					Dim Mat As New Drawing2D.Matrix
					Mat.RotateAt(Me.Rotation, Points.mOp.Bounds.Centre.ToPointF)
					R1.Transform(Mat)
				End If
				g.ExcludeClip(R1)
				R1.Dispose()
			End If
		End Sub

		Public Overrides Function SetProprietes() As Boolean
			If (MyBase.Back.SetBackgroundSimple()) Then Return True
			Return False
		End Function

		' Condition de rendre l'objet serializable pour la sauvegarde
#Region " Serialisation "

		''' <summary>
		''' Constructeur pour la serialisation
		''' </summary>
		''' <param name="info"></param>
		''' <param name="context"></param>
		''' <remarks></remarks>
		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
			' Récupération des membres sérialisés
			Dim HisType As Type = Me.GetType()
			Dim faMember As ArrayList = MySerialiseur.GetMembres(HisType)
			For Each fMember As FieldInfo In faMember
				Try
					' Each field listed by GetMembres is read back by name; a missing or
					' mismatched entry throws, the exception is swallowed, and the field keeps the
					' value it had.
					fMember.SetValue(Me, info.GetValue(fMember.Name, fMember.FieldType))
				Catch ex As Exception
				End Try
			Next
		End Sub

		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)

			' Sauvegarde des membres que l'on veut sérialiser
			Dim HisType As Type = Me.GetType()
			Dim faMember As ArrayList = MySerialiseur.GetMembres(HisType)
			For Each fMember As FieldInfo In faMember
				' Writes the same field list by name after the base data, which is what the
				' deserialising constructor reads back.
				info.AddValue(fMember.Name, fMember.GetValue(Me))
			Next
		End Sub

#End Region

		''' <summary>
		''' Copies Back and Points through their own Clone, plus Index and Rotation.
		''' </summary>
		Public Overrides Function Clone() As Object
			Dim Res As New MySymboleItemMasqueRectangle

			Res.Back = CType(Me.Back.Clone(), MyBackground)
			Res.Points = CType(Me.Points.Clone, MyPoint)
			Res.Index = Me.Index
			Res.Rotation = Me.Rotation

			Return Res
		End Function
	End Class

End Namespace
