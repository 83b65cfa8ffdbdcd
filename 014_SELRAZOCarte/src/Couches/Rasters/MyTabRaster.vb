' Writes a raster image's control points to a ".mir" text file beside the image. Pts and PtsRef
' are parallel: index i of each forms one pair, so SaveMIR writes only when their counts match,
' and GetLigne formats each pair. GetLigne may first reproject the reference point through oP.
Imports System
Imports System.IO
Imports System.Text
Imports System.Drawing

Imports Selrazo.Parseur.GeoProjections

Namespace Couches.Rasters
	Public Class MyTabRaster
		Implements Icloneable

		Public FullPath As String
		''' <summary>
		''' Pts(i) and PtsRef(i) describe the same control point; both bounds methods read only
		''' indexes 0 and 1.
		''' </summary>
		Public Pts As MyTriPointArray
		Public PtsRef As MyTriPointArray

		Public X As Integer
		Public Y As Integer

		Public oP As MyRaster

		Public Sub New(R As MyRaster)
			oP = R
		End Sub

		Friend Function GetReelBounds() As RectangleF 'Extent de la carte en fonction de ses points
			' The first two reference points are opposite corners, e.g. (10,50) and (30,20) give X
			' 10, Y 20, width 20, height 30.
			Dim r As New drawing.RectangleF(Math.Min(PtsRef(0).X, PtsRef(1).X), Math.Min(PtsRef(0).Y, PtsRef(1).Y), Math.Abs(PtsRef(0).X - PtsRef(1).X), Math.Abs(PtsRef(0).Y - PtsRef(1).Y))
			Return r
		End Function

		Friend Function GetBounds() As RectangleF 'Extent de la carte en fonction de ses points
			Dim r As New drawing.RectangleF(Math.Min(Pts(0).X, Pts(1).X), Math.Min(Pts(0).Y, Pts(1).Y), Math.Abs(Pts(0).X - Pts(1).X), Math.Abs(Pts(0).Y - Pts(1).Y))
			Return r
		End Function

		Public Function SaveMIR(Recreer As Boolean)

			If Pts.Count = PtsRef.Count Then
				Dim FichierBase As String = FullPath.Substring(FullPath.LastIndexOf("\") + 1)
				' FullPath must contain a dot, and the text after the last dot is replaced:
				' "C:\cartes\plan.jpg" gives "C:\cartes\plan.mir", with FichierBase "plan.jpg". An
				' existing file is kept unless Recreer is True.
				If File.Exists(FullPath.Substring(0, FullPath.LastIndexOf(".")) & ".mir") = False Or Recreer = True Then
					Dim fs As New FileStream(FullPath.Substring(0, FullPath.LastIndexOf(".")) & ".mir", FileMode.Create)
					Dim sw As New StreamWriter(fs, System.Text.Encoding.GetEncoding("iso-8859-1"))
					sw.WriteLine("Fichier """ & FichierBase & """")
					If oP IsNot Nothing Then
						If oP.mProjection IsNot Nothing Then
							sw.WriteLine("Projection " & oP.mProjection.GetString)
						End If
					End If
					For i As Integer = 0 To PtsRef.Count - 1
						sw.WriteLine(GetLigne(i))
					Next
					sw.Close()
					fs.Close()
				End If
			End If
		End Function

		Private Function GetLigne(i As Integer) As String
			Dim ret As String
			Dim pt As MyTriPoint = Pts(i)
			Dim ptRef As MyTriPoint = PtsRef(i)
			If oP IsNot Nothing AndAlso oP.mProjection IsNot Nothing Then
				If oP.oP IsNot Nothing Then
					If oP.oP.oC IsNot Nothing Then
						If oP.oP.oC.Projection IsNot Nothing Then
							Dim myTrans As New MyProjectionTransform
							Dim sce As IProjection = oP.oP.oC.Projection
							Dim dest As IProjection = oP.mProjection
							myTrans.ProjectionSource = sce
							myTrans.ProjectionDestination = dest
							' The reference point is converted from the projection reached through
							' oP.oP.oC into oP's own projection; if any link in that chain is
							' missing, it is written unchanged.
							ptRef = myTrans.Transform(PtsRef(i))
						End If
					End If
				End If
			End If
			' Commas become dots, so a decimal-comma culture still writes "12.5"; each line reads
			' "(refX,refY) (X,Y) Label "Pt i"".
			ret = "(" & ptRef.X.ToString.Replace(",", ".") & "," & ptRef.Y.ToString.Replace(",", ".").ToString & ") "
			ret = ret & "(" & pt.X.ToString.Replace(",", ".") & "," & pt.Y.ToString.Replace(",", ".").ToString & ") Label ""Pt " & i.ToString & """"
			Return ret
		End Function


		Public Function Clone() As Object Implements System.ICloneable.Clone
			' The copy shares oP but gets its own point arrays.
			Dim Cl As New MyTabRaster(oP)
			Cl.FullPath = FullPath
			Cl.Pts = Pts.Clone()
			Cl.PtsRef = PtsRef.Clone
			Cl.X = X
			Cl.Y = Y
			Return Cl
		End Function

	End Class

	Public Class MySousImage
		Public Image As Bitmap
		Public Path As String
		Public X As Integer
		Public Y As Integer
		Public Width As Integer
		Public Height As Integer

		Friend Function GetBounds() As RectangleF
			Dim r As New drawing.RectangleF(X, Y, Width, Height)
			Return r
		End Function
	End Class

End Namespace
