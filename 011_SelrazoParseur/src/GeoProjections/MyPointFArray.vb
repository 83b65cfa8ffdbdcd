' Typed wrapper over ArrayList for System.Drawing.PointF values, whose indexer, Add and Insert
' cast to and from PointF. Serialization runs through MySerialiseur: the streaming constructor
' runs New() and then SetValues, and GetObjectData calls GetValues.
Imports System.Drawing
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections
<Serializable()> _
Public Class MyPointFArray
	Inherits ArrayList
	Implements Runtime.Serialization.ISerializable

	Default Public Overloads Property Item(ByVal Index As Integer) As PointF
		Get
			' PointF is a structure, so the getter hands back a copy; changing its X or Y leaves
			' the stored element unchanged until the result is assigned back through the setter.
			Return CType(MyBase.Item(Index), PointF)
		End Get
		Set(ByVal Value As PointF)
			MyBase.Item(Index) = Value
		End Set
	End Property
	Public Overloads Sub Add(ByVal T As PointF)
		MyBase.Add(T)
	End Sub
	Public Overloads Sub Insert(ByVal Index As Integer, ByVal T As PointF)
		MyBase.Insert(Index, T)
	End Sub

#Region "ISerializable"
	Public Sub New()
		MyBase.New()
	End Sub
	Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
	ByVal context As System.Runtime.Serialization.StreamingContext)
		Me.New()
		MySerialiseur.SetValues(Me, info)
	End Sub
	Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
		ByVal context As System.Runtime.Serialization.StreamingContext) _
		Implements System.Runtime.Serialization.ISerializable.GetObjectData
		MySerialiseur.GetValues(Me, info)
	End Sub
#End Region

End Class
End Namespace
