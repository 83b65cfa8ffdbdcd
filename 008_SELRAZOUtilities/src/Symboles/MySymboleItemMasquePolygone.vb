Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Serialisation
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.Geometrie
Imports Selrazo.Utilities.Formats.MIS.MyMIS
Imports System.Reflection
Imports System.Runtime.Serialization

Namespace Symboles

	''' <summary>
	''' A mask paints nothing: it removes the polygon's area from the clip of g. With fewer than
	''' three points no Draw overload changes the clip.
	''' </summary>
	<Serializable()> _
Public Class MySymboleItemMasquePolygone
		Inherits MySymboleItemFactory

		Public Sub New()

		End Sub

		Public Overrides ReadOnly Property TypeItem() As ShapesEnum
			Get
				Return ShapesEnum.MasquePolygon
			End Get
		End Property

		''' <summary>
		''' Dessine un masque avec des coordonnées  d'écran
		''' </summary>
		''' <param name="g"></param>
		''' <param name="RF">Rectangle de référence pour les coordonnées</param>
		''' <param name="R">Rectangle de destination</param>
		''' <param name="S"></param>
		''' <remarks></remarks>
		Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As SmoothingMode)

			' Dessine le masque polygonal
			If Points.mOp.Count > 2 Then
				Dim T As New MyTriPointArray()
				' Gestion du Scale 
				For i As Integer = 0 To Points.mOp.Count - 1
					' Recupération des coordonnees polygones 
					T.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
				Next
				' Points were added without bounds, and the rotation centre below is read from
				' T.Bounds, so the bounds are computed once here.
				T.CalculBounds()

				' Récupération des courbes du polygones ( pas de fermeture )
				Dim GP As GraphicsPath = T.GetPath(Me.Tension)
				' Fermeture  des figures ( note : permet connecter le dernier point au premier avec une trace )
				GP.CloseAllFigures()
				' A new Region is infinite, so MakeEmpty must come before Union. Otherwise the
				' union stays infinite and ExcludeClip would cut away the whole surface.
				Dim R1 As New Region
				R1.MakeEmpty()
				R1.Union(GP)
				If Me.Rotation <> 0 Then
					Dim Mat As New Drawing2D.Matrix
					Mat.RotateAt(Me.Rotation, T.Bounds.Centre.ToPointF)
					R1.Transform(Mat)
				End If
				' ExcludeClip narrows the clip of g for every later drawing call. This mask
				' therefore hides only shapes drawn after it, and the caller must restore the clip
				' to end its effect.
				g.ExcludeClip(R1)
				R1.Dispose()
				GP.Dispose()
			End If
		End Sub

		Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF)
			' Dessine le masque polygonal
			If Points.mOp.Count > 2 Then
				Dim T As New MyTriPointArray()
				' Gestion du Scale 
				For i As Integer = 0 To Points.mOp.Count - 1
					' Recupération des coordonnees polygones 
					T.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
				Next
				T.CalculBounds()

				' Récupération des courbes du polygones ( pas de fermeture )
				Dim GP As GraphicsPath = T.GetPath(Me.Tension)
				' Fermeture  des figures ( note : permet connecter le dernier point au premier avec une trace )
				GP.CloseAllFigures()
				Dim R1 As New Region
				R1.MakeEmpty()
				R1.Union(GP)
				If Me.Rotation <> 0 Then
					Dim Mat As New Drawing2D.Matrix
					Mat.RotateAt(Me.Rotation, T.Bounds.Centre.ToPointF)
					R1.Transform(Mat)
				End If
				g.ExcludeClip(R1)
				R1.Dispose()
				GP.Dispose()
			End If
		End Sub

		Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
			' Dessine le masque polygonal
			If Points.mOp.Count > 2 Then
				Dim GP As GraphicsPath = Points.mOp.GetPath(Me.Tension)
				GP.CloseAllFigures()
				Dim R1 As New Region
				R1.MakeEmpty()
				R1.Union(GP)
				If Me.Rotation <> 0 Then
					Dim Mat As New Drawing2D.Matrix
					Mat.RotateAt(Me.Rotation, Points.mOp.Bounds.Centre.ToPointF)
					R1.Transform(Mat)
				End If
				g.ExcludeClip(R1)
				R1.Dispose()
				GP.Dispose()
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
					' A field missing from the stream or of another type is skipped and keeps its
					' initial value, so the object still loads.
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
				' Field names are the keys, so renaming a field listed by GetMembres leaves older
				' saved data unread for it.
				info.AddValue(fMember.Name, fMember.GetValue(Me))
			Next
		End Sub

#End Region

		Public Overrides Function Clone() As Object
			Dim Res As New MySymboleItemMasquePolygone

			Res.Back = CType(Me.Back.Clone(), MyBackground)
			Res.Points = CType(Me.Points.Clone, MyPoint)
			Res.Index = Me.Index
			Res.Rotation = Me.Rotation
			Res.Tension = Me.Tension

			Return Res
		End Function
	End Class

End Namespace
