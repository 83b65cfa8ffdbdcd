' Polygon symbol item: the Draw overloads turn the stored points into a closed path, fill it with
' Back.Interieur and outline it with Back.Bord, both using the item's Tension. The two overloads
' taking RF and R first map each point from the reference rectangle to the destination one, while
' Draw(g) uses the points as stored. A non-zero Rotation moves the Graphics origin to the centre
' of the points' bounds, rotates it, and re-expresses the points relative to that centre, all
' inside a Save/Restore pair. With fewer than three points nothing is drawn.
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
Public Class MySymboleItemPolygone
		Inherits MySymboleItemFactory

		Public Sub New()

		End Sub

		Public Overrides ReadOnly Property TypeItem() As ShapesEnum
			Get
				Return ShapesEnum.Polygon
			End Get
		End Property

		''' <summary>
		''' Same as the three-argument overload, except that the caller's smoothing mode S is used
		''' instead of AntiAlias.
		''' </summary>
		Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As SmoothingMode)
			If Points.mOp.Count > 2 Then
				' Gestion des coordonnés absolues

				' Création du tableau de points transformés en coordonnées écrans
				Dim Tb As New MyTriPointArray
				For i As Integer = 0 To Points.mOp.Count - 1
					' RF to R mapping: with RF=(0,0,100,100) and R=(10,20,200,50), point (25,40)
					' becomes (10+25*200/100, 20+40*50/100) = (60,40).
					Tb.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
				Next
				' The points were added with AddSansBounds, so the bounds are computed here once;
				' the rotation branch reads Bounds.Centre and needs them current.
				Tb.CalculBounds()
				' This is set before g.Save, so the smoothing mode stays on g after the call in
				' both branches.
				g.SmoothingMode = S

				If Me.Rotation = 0 Then
					' Cas standard pas de Rotation
					Dim GP As GraphicsPath = Tb.GetPath(Me.Tension)
					GP.CloseAllFigures()
					' The interior is filled from the closed path, while the border is drawn from
					' the point array with the same Tension.
					Back.Interieur.Draw(g, GP)
					Back.Bord.Draw(g, Tb.ToTableauPointf(), Me.Tension, True)
					GP.Dispose()
				Else
					Dim tGs As GraphicsState = g.Save
					Dim GP As GraphicsPath
					' The origin moves to the bounds centre before rotating, so the polygon turns
					' about its own centre and not about the Graphics origin. For example, a
					' centre of (60,40) and a point at (70,40) become (10,0) after the shift and
					' are drawn 10 units from (60,40) along the rotated axis.
					g.TranslateTransform(Tb.Bounds.Centre.X, Tb.Bounds.Centre.Y)
					g.RotateTransform(Me.Rotation)
					For i As Integer = 0 To Points.mOp.Count - 1
						' Recentrage du tableau de points
						Tb(i).X -= Tb.Bounds.Centre.X
						' Tb holds newly built mapped points, so shifting them in place leaves
						' Points untouched.
						Tb(i).Y -= Tb.Bounds.Centre.Y
					Next
					' Recomputed after the shift, so the bounds now lie around (0,0).
					Tb.CalculBounds()
					' création et recentrage des Path courbes
					GP = Tb.GetPath(Me.Tension)
					GP.CloseAllFigures()
					Back.Interieur.Draw(g, GP)
					Back.Bord.Draw(g, Tb.ToTableauPointf(), Me.Tension, True)
					GP.Dispose()
					' Undoes the translation and rotation, so later items drawn on g are not
					' affected.
					g.Restore(tGs)
				End If
			End If
		End Sub

		Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF)
			If Points.mOp.Count > 2 Then
				' Gestion des coordonnés absolues

				' Création du tableau de points transformés en coordonnées écrans
				Dim Tb As New MyTriPointArray
				For i As Integer = 0 To Points.mOp.Count - 1
					Tb.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
				Next
				Tb.CalculBounds()

				' This overload always draws anti-aliased.
				g.SmoothingMode = SmoothingMode.AntiAlias

				If Me.Rotation = 0 Then
					' Cas standard pas de Rotation
					Dim GP As GraphicsPath = Tb.GetPath(Me.Tension)
					GP.CloseAllFigures()
					Back.Interieur.Draw(g, GP)
					Back.Bord.Draw(g, Tb.ToTableauPointf(), Me.Tension, True)
					GP.Dispose()
				Else
					Dim tGs As GraphicsState = g.Save
					Dim GP As GraphicsPath
					g.TranslateTransform(Tb.Bounds.Centre.X, Tb.Bounds.Centre.Y)
					g.RotateTransform(Me.Rotation)
					For i As Integer = 0 To Points.mOp.Count - 1
						' Recentrage du tableau de points
						Tb(i).X -= Tb.Bounds.Centre.X
						Tb(i).Y -= Tb.Bounds.Centre.Y
					Next
					Tb.CalculBounds()
					' création et recentrage des Path courbes
					GP = Tb.GetPath(Me.Tension)
					GP.CloseAllFigures()
					Back.Interieur.Draw(g, GP)
					Back.Bord.Draw(g, Tb.ToTableauPointf(), Me.Tension, True)
					GP.Dispose()
					g.Restore(tGs)
				End If
			End If

		End Sub

		''' <summary>
		''' Works on the stored coordinates directly, without any RF to R mapping.
		''' </summary>
		Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
			If Points.mOp.Count > 2 Then
				g.SmoothingMode = SmoothingMode.AntiAlias
				If Me.Rotation <> 0 Then
					Dim tGs As GraphicsState
					Dim GP As GraphicsPath
					Dim T As New MyTriPointArray
					For i As Integer = 0 To Points.mOp.Count - 1
						' The loop below shifts the points in place, so it works on clones and not
						' on Points.mOp itself.
						T.AddSansBounds(CType(Points.mOp(i).Clone, MyTriPoint))
					Next
					T.CalculBounds()
					tGs = g.Save
					g.TranslateTransform(T.Bounds.Centre.X, T.Bounds.Centre.Y)
					g.RotateTransform(Me.Rotation)
					For i As Integer = 0 To Points.mOp.Count - 1
						' Recentrage du tableau de points
						T(i).X -= T.Bounds.Centre.X
						T(i).Y -= T.Bounds.Centre.Y
					Next
					T.CalculBounds()
					' création et recentrage des Path courbes
					GP = T.GetPath(Me.Tension)
					GP.CloseAllFigures()
					Back.Interieur.Draw(g, GP)
					Back.Bord.Draw(g, T.ToTableauPointf(), Me.Tension, True)
					GP.Dispose()
					g.Restore(tGs)
				Else
					' Without rotation, the path and the border come straight from Points.mOp.
					Dim GP As GraphicsPath = Points.mOp.GetPath(Me.Tension)
					GP.CloseAllFigures()
					Back.Interieur.Draw(g, GP)
					Back.Bord.Draw(g, Points.mOp.ToTableauPointf(), Me.Tension, True)
					GP.Dispose()
				End If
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
					' Each listed field is restored by name; a missing or mismatched entry is
					' ignored, and the field keeps its current value.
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
				' Same field list and names as the deserialising constructor reads, written after
				' the base data.
				info.AddValue(fMember.Name, fMember.GetValue(Me))
			Next
		End Sub

#End Region

		''' <summary>
		''' Copies Back, Points, Index, Rotation and Tension, with Back and Points going through
		''' their own Clone.
		''' </summary>
		Public Overrides Function Clone() As Object
			Dim Res As New MySymboleItemPolygone

			Res.Back = CType(Me.Back.Clone(), MyBackground)
			Res.Points = CType(Me.Points.Clone, MyPoint)
			Res.Index = Me.Index
			Res.Rotation = Me.Rotation
			Res.Tension = Me.Tension

			Return Res
		End Function
	End Class

End Namespace
