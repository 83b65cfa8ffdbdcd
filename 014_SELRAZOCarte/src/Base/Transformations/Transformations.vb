' Holds an ordered chain of 2D transforms and applies it in insertion order to single points or to
' MyPoints collections. Each transform is either a scale factor (Rapport) or an offset
' (Translation). In every Execute overload, MyTransforms passes the point through each
' MyTransform's own Execute and feeds each result into the next. Adding a transform of the same
' kind as the last stored one merges it into that one instead of growing the list, so consecutive
' offsets sum and consecutive factors multiply. Cloning rebuilds each item from its fields, and
' both classes hand field persistence to MySerialiseur.
Imports Selrazo.Parseur.GeoProjections
Imports System.Drawing
Imports System.Runtime.Serialization


Namespace Base.Transformations

	<Serializable()> _
	Public Class MyTransforms
		Inherits CollectionBase
		Implements ICloneable		'The clone must be a deep clone for all objects referenced by the source
		Implements ISerializable

		Public Sub New()
		End Sub

		''' <summary>
		''' An index outside the list makes the getter return Nothing rather than throw, because the
		''' exception is caught and no value is returned. The setter has no such guard.
		''' </summary>
		Default Public Property Item(ByVal Index As Integer) As MyTransform
			Get
				Try
					Return CType(List.Item(Index), MyTransform)
				Catch ex As Exception
				End Try
			End Get
			Set(ByVal Value As MyTransform)
				List.Item(Index) = Value
			End Set
		End Property

		Public Sub Add(ByVal Lig As MyTransform)
			' Merging only looks at the last item. Translation(2,3) followed by Translation(1,-1)
			' leaves one Translation(3,2). A Rapport between them keeps them separate, because
			' scaling and shifting do not commute.
			If Lig.mType = MyTransform.TypeTransform.Translation Then
				If List.Count > 0 Then
					If Me.Item(List.Count - 1).mType = MyTransform.TypeTransform.Translation Then
						' The stored object is updated in place, so other references to it see the
						' new values, and Lig itself is never stored.
						Dim mL As MyTransform = Me.Item(List.Count - 1)
						mL.XTrans += Lig.XTrans
						mL.YTrans += Lig.YTrans
						Return
					End If
				End If
			ElseIf Lig.mType = MyTransform.TypeTransform.Rapport Then
				If List.Count > 0 Then
					If Me.Item(List.Count - 1).mType = MyTransform.TypeTransform.Rapport Then
						Dim mL As MyTransform = Me.Item(List.Count - 1)
						' Factors multiply: Rapport 2 followed by Rapport 0.5 collapses to a
						' single Rapport 1.
						mL.Rapp *= Lig.Rapp
						Return
					End If
				End If
			End If
			List.Add(Lig)
		End Sub

		Public Sub Remove(ByVal Index As Integer)
			' An out-of-range index is ignored instead of raising an error.
			If (Index >= 0 And Index < Count) Then
				Try
					List.RemoveAt(Index)
				Catch ex As Exception
				End Try
			End If
		End Sub

		Public Function Execute(ByVal Pt As PointF) As PointF
			' Each step receives the previous step's output. With Rapport 2 then Translation
			' (1,0), the point (3,4) becomes (6,8) and then (7,8).
			For n = 0 To List.Count - 1
				Pt = Me.Item(n).Execute(Pt)
			Next
			Return Pt
		End Function
		Public Function Execute(ByVal Pt As Point) As Point
			For n = 0 To List.Count - 1
				Pt = Me.Item(n).Execute(Pt)
			Next
			Return Pt
		End Function
		Public Function Execute(ByVal Pts As MyPoints) As MyPoints
			For n = 0 To List.Count - 1
				Pts = Me.Item(n).Execute(Pts)
			Next
			Return Pts
		End Function
		Public Function Clone() As Object Implements System.ICloneable.Clone
			Dim sFs As New MyTransforms
			' Copies go through Add, so they follow the same merge rule as newly added items.
			For Each mFs As MyTransform In List
				sFs.Add(CType(mFs.Clone, MyTransform))
			Next
			Return sFs
		End Function

		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			Me.New()
			MySerialiseur.SetValues(Me, info, GetType(MyTransform), True, False)
		End Sub

		'implementation of ISerializable
		Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
			MySerialiseur.GetValues(Me, info, GetType(MyTransform), True, False)
		End Sub

	End Class

	<Serializable()> _
	Public Class MyTransform
		Implements ICloneable
		Implements ISerializable

		Enum TypeTransform
			Rapport = 0
			Translation = 1
			ReflectionVerticale = 2
		End Enum

		''' <summary>
		''' Defaults describe a neutral transform: a zero offset and a factor of 1. An instance from
		''' the parameterless constructor therefore acts as an identity translation.
		''' </summary>
		Public mType As TypeTransform = TypeTransform.Translation
		Public XTrans As Double = 0
		Public YTrans As Double = 0
		Public Rapp As Double = 1
		''' <summary>
		''' Two arguments build an offset, while one argument (the next constructor) builds a scale
		''' factor.
		''' </summary>
		Public Sub New(ByVal X As Double, ByVal Y As Double)
			mType = TypeTransform.Translation
			XTrans = X
			YTrans = Y
		End Sub
		Public Sub New(ByVal R As Double)
			mType = TypeTransform.Rapport
			Rapp = R
		End Sub

		Public Sub New()
		End Sub

		Public Function Execute(ByVal Pt As PointF) As PointF
			Select Case mType
				Case TypeTransform.Rapport
					' Scaling is about the origin (0,0), not about the point itself: (3,4) with
					' Rapp 2 gives (6,8).
					Dim nPt As New PointF(Pt.X * Rapp, Pt.Y * Rapp)
					Return nPt
				Case TypeTransform.Translation
					Dim nPt As New PointF(Pt.X + XTrans, Pt.Y + YTrans)
					Return nPt
			End Select
		End Function
		Public Function Execute(ByVal Pt As Point) As Point
			Select Case mType
				Case TypeTransform.Rapport
					' The Double products are narrowed to Integer, which in VB rounds to nearest
					' with halves going to the even value. So (3,5) with Rapp 0.5 gives (2,2).
					Dim nPt As New Point(Pt.X * Rapp, Pt.Y * Rapp)
					Return nPt
				Case TypeTransform.Translation
					Dim nPt As New Point(Pt.X + XTrans, Pt.Y + YTrans)
					Return nPt
			End Select
		End Function
		''' <summary>
		''' Each mOp entry of each element is replaced by a new MyTriPoint built from the scaled or
		''' shifted X and Y. The same collection reference is returned so calls can be chained.
		''' </summary>
		Public Function Execute(ByVal Pts As MyPoints) As MyPoints
			Select Case mType
				Case TypeTransform.Rapport
					For n = 0 To Pts.Count - 1
						For n2 = 0 To Pts(n).mOp.Length - 1
							Pts(n).mOp(n2) = New MyTriPoint(Pts(n).mOp(n2).X * Rapp, Pts(n).mOp(n2).Y * Rapp)
						Next
					Next
				Case TypeTransform.Translation
					For n = 0 To Pts.Count - 1
						For n2 = 0 To Pts(n).mOp.Length - 1
							Pts(n).mOp(n2) = New MyTriPoint(Pts(n).mOp(n2).X + XTrans, Pts(n).mOp(n2).Y + YTrans)
						Next
					Next
			End Select
			Return Pts
		End Function

		Public Function Clone() As Object Implements System.ICloneable.Clone
			Dim nFs As MyTransform
			Select Case mType
				Case TypeTransform.Rapport
					' A fresh instance is built from the fields, so changing the clone's offset or
					' factor leaves the source unaffected.
					nFs = New MyTransform(Rapp)
				Case TypeTransform.Translation
					nFs = New MyTransform(XTrans, YTrans)
			End Select
			Return nFs
		End Function

		Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			Me.New()
			MySerialiseur.SetValues(Me, info)
		End Sub

		'implementation of ISerializable
		Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
			MySerialiseur.GetValues(Me, info)
		End Sub

	End Class
End Namespace
