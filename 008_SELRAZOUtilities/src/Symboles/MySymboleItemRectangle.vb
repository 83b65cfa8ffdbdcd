' Rectangle symbol item: each Draw overload takes the bounding box of the stored points, fills it
' with Back.Interieur and outlines it with Back.Bord. The two overloads taking RF and R first map
' the points from the reference rectangle RF to the destination R, and the four-argument one also
' applies the caller's smoothing mode. A non-zero Rotation moves the Graphics origin to the box
' centre, rotates it, and shifts the points by minus that centre inside a Save/Restore pair, so
' the box turns about its own centre. At least two points are needed, otherwise nothing is drawn.
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Serialisation
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.Geometrie
Imports Selrazo.Utilities.Formats.MIS.MyMIS
Imports System.Reflection
Imports System.Runtime.Serialization

Namespace Symboles

	<Serializable()> _
Public Class MySymboleItemRectangle
		Inherits MySymboleItemFactory

		Public Sub New()

		End Sub

		Public Overrides ReadOnly Property TypeItem() As ShapesEnum
			Get
				Return ShapesEnum.Rectangle
			End Get
		End Property

		Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As SmoothingMode)
			' Two points are enough because only their bounding box is drawn; extra points only
			' widen the box.
			If Points.mOp.Count > 1 Then
				' Gestion des coordonnés absolues
				' Création du tableau de points transformés en coordonnées écrans
				Dim T As New MyTriPointArray
				' Mapping example: RF=(0,0,100,100), R=(10,20,200,50) and point (25,40) give
				' (10+25*2, 20+40*0.5) = (60,40).
				For i As Integer = 0 To Points.mOp.Count - 1
					' Récupération des coordonnees polygones 
					T.Add(New MyTriPoint(R.X + (Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
				Next

				' Set before g.Save, so the smoothing mode stays on g after Restore.
				g.SmoothingMode = S
				If Me.Rotation <> 0 Then
					Dim tGs As GraphicsState
					tGs = g.Save
					' Example: mapped points (10,20) and (110,60) give a centre of (60,40); after
					' the shift they become (-50,-20) and (50,20), a box centred on the rotated
					' origin.
					g.TranslateTransform(T.Bounds.Centre.X, T.Bounds.Centre.Y)
					g.RotateTransform(Me.Rotation)
					For i As Integer = 0 To Points.mOp.Count - 1
						T(i).X -= T.Bounds.Centre.X
						T(i).Y -= T.Bounds.Centre.Y
					Next
					' Recomputed after the shift, so the box drawn below is the centred one and
					' not the box from before recentring.
					T.CalculBounds()
					Back.Interieur.DrawRectangle(g, T.Bounds.ToRectangle())
					Back.Bord.DrawRectangle(g, T.Bounds.ToRectangle())
					' Drops the translation and rotation before any other item is drawn on g.
					g.Restore(tGs)
				Else
					' Without rotation, the box is drawn where it is, in destination coordinates.
					Back.Interieur.DrawRectangle(g, T.Bounds.ToRectangle())
					Back.Bord.DrawRectangle(g, T.Bounds.ToRectangle())
				End If
			End If
		End Sub

		Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF)
			If Points.mOp.Count > 1 Then
				' Gestion des coordonnés absolues
				' Création du tableau de points transformés en coordonnées écrans
				Dim T As New MyTriPointArray
				For i As Integer = 0 To Points.mOp.Count - 1
					' Récupération des coordonnees polygones 
					T.Add(New MyTriPoint(R.X + (Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
				Next

				' This overload always draws anti-aliased.
				g.SmoothingMode = SmoothingMode.AntiAlias
				If Me.Rotation <> 0 Then
					Dim tGs As GraphicsState
					tGs = g.Save
					g.TranslateTransform(T.Bounds.Centre.X, T.Bounds.Centre.Y)
					g.RotateTransform(Me.Rotation)
					For i As Integer = 0 To Points.mOp.Count - 1
						T(i).X -= T.Bounds.Centre.X
						T(i).Y -= T.Bounds.Centre.Y
					Next
					T.CalculBounds()
					Back.Interieur.DrawRectangle(g, T.Bounds.ToRectangle())
					Back.Bord.DrawRectangle(g, T.Bounds.ToRectangle())
					g.Restore(tGs)
				Else
					Back.Interieur.DrawRectangle(g, T.Bounds.ToRectangle())
					Back.Bord.DrawRectangle(g, T.Bounds.ToRectangle())
				End If
			End If
		End Sub

		''' <summary>
		''' Uses the stored coordinates directly, without any RF to R mapping.
		''' </summary>
		Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
			If Points.mOp.Count > 1 Then
				g.SmoothingMode = SmoothingMode.AntiAlias
				If Me.Rotation <> 0 Then
					Dim tGs As GraphicsState
					Dim T As New MyTriPointArray
					For i As Integer = 0 To Points.mOp.Count - 1
						' Rotation shifts the points in place, so the loop works on clones of the
						' stored points.
						T.Add(Points.mOp(i).Clone)
					Next
					tGs = g.Save
					g.TranslateTransform(T.Bounds.Centre.X, T.Bounds.Centre.Y)
					g.RotateTransform(Me.Rotation)
					For i As Integer = 0 To Points.mOp.Count - 1
						T(i).X -= T.Bounds.Centre.X
						T(i).Y -= T.Bounds.Centre.Y
					Next
					T.CalculBounds()
					Back.Interieur.DrawRectangle(g, T.Bounds.ToRectangle())
					Back.Bord.DrawRectangle(g, T.Bounds.ToRectangle())
					g.Restore(tGs)
				Else
					' Without rotation, the bounds of the stored points are drawn directly.
					Back.Interieur.DrawRectangle(g, Points.mOp.Bounds.ToRectangle())
					Back.Bord.DrawRectangle(g, Points.mOp.Bounds.ToRectangle())
				End If
			End If
		End Sub

		''' <summary>
		''' Returns whatever the background's SetBackgroundSimple returns.
		''' </summary>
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
					' Each listed field is restored by name; a failed read is swallowed, and the
					' field keeps its current value.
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
				' Writes the field list by name after the base data, for the deserialising
				' constructor to read back.
				info.AddValue(fMember.Name, fMember.GetValue(Me))
			Next
		End Sub

#End Region

		''' <summary>
		''' Copies Back and Points through their own Clone, plus Index and Rotation.
		''' </summary>
		Public Overrides Function Clone() As Object
			Dim Res As New MySymboleItemRectangle

			Res.Back = CType(Me.Back.Clone(), MyBackground)
			Res.Points = CType(Me.Points.Clone, MyPoint)
			Res.Index = Me.Index
			Res.Rotation = Me.Rotation

			Return Res
		End Function
	End Class

End Namespace
