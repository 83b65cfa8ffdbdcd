' Reads a .msh geometry file into memory and works out its version, shape type and bounding
' rectangle, loading a sibling .msx file as raw bytes when one exists. Lance takes a path,
' GetFileInfo splits it into folder and base name and loads the .msx, then Ouvre reads the whole
' .msh into B and TraiteBytes decodes the header. When the header bounds have no width or height,
' TraiteBytes scans the records and merges each record's extent through MyMINMAX. The record
' readers share B, Version, Bounds and the Index field, so they only work after Ouvre has filled
' B.
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base

Namespace Formats.MSH

	Public Class MyMSHInfo
		Implements IDisposable

		''' <summary>
		''' Running bounding box: the first point sets all four limits, and later points only widen
		''' them. Until IsInit is set, X, Y, Width and Height all read as zero.
		''' </summary>
		Private Class MyMINMAX
			Friend ReadOnly Property X As Double
				Get
					Return MinX
				End Get
			End Property
			Friend ReadOnly Property Y As Double
				Get
					Return MinY
				End Get
			End Property
			Friend ReadOnly Property Width As Double
				Get
					Return MaxX - MinX
				End Get
			End Property
			Friend ReadOnly Property Height As Double
				Get
					Return MaxY - MinY
				End Get
			End Property
			Friend MinX, MaxX, MinY, MaxY As Double
			Friend IsInit As Boolean = False
			Friend CurrentShape As MyMSHInfo.ShapesEnum = ShapesEnum.Aucun
			Friend Sub SetMinMax(x As Double, ByVal y As Double)
				If Not IsInit Then
					MinX = x
					MaxX = x
					MinY = y
					MaxY = y
					IsInit = True
				Else
					If x < MinX Then MinX = x
					If x > MaxX Then MaxX = x
					If y < MinY Then MinY = y
					If y > MaxY Then MaxY = y
				End If
			End Sub
			''' <summary>
			''' Merges another box into this one. A Nothing or never-initialized box is ignored, so
			''' a record reader that returned early on bad counts adds nothing. CurrentShape is
			''' copied only when a merge happens.
			''' </summary>
			Friend Sub SetMinMax(ByVal M As MyMINMAX)
				If M Is Nothing Then Exit Sub
				If Not M.IsInit Then Exit Sub
				If Not IsInit Then
					MinX = M.MinX
					MaxX = M.MaxX
					MinY = M.MinY
					MaxY = M.MaxY
					IsInit = True
				Else
					If M.MinX < MinX Then MinX = M.MinX
					If M.MaxX > MaxX Then MaxX = M.MaxX
					If M.MinY < MinY Then MinY = M.MinY
					If M.MaxY > MaxY Then MaxY = M.MaxY
				End If
				CurrentShape = M.CurrentShape
			End Sub
		End Class


		Public Enum ShapesEnum
			Aucun = 0
			Point = 1
			PolyLine = 3
			Polygon = 5
			Cercle = 6
			Flux = 7
			MultiPoint = 8
			PolyLine3D = 9
		End Enum
		''' <summary>
		''' Overwritten by TraiteBytes from the header's shape code at byte 32.
		''' </summary>
		Public Shape As ShapesEnum = ShapesEnum.Polygon
		Public Version As Integer
		Public mName As String
		Public mRep As String
		Public IsMSX As Boolean
		Public TabByteIndex As Byte()
		Public TabIndex() As Integer
		Public B() As Byte
		''' <summary>
		''' Shared cursor: each record reader leaves it at the start of the point data it parsed, or
		''' at Pos+4 for points and circles.
		''' </summary>
		Public Index As Integer = 100
		Public Bounds As MyRectangleF
		Public Sub New()

		End Sub
		''' <summary>
		''' Does nothing when the file is missing, leaving every field at its default. GetFileInfo
		''' must run before Ouvre because it sets the mRep and mName that Ouvre uses.
		''' </summary>
		Public Sub Lance(ByVal Path As String)
			If System.IO.File.Exists(Path) Then
				GetFileInfo(Path)
				Ouvre()
			End If
		End Sub
		Public Sub Lance(ByVal Cs As MyCartes, ByVal Path As String)
			If System.IO.File.Exists(Path) Then
				GetFileInfo(Path)
				Ouvre()
			End If
		End Sub
		''' <summary>
		''' Accepts either a base path or an existing file's path, whose extension is stripped
		''' first. Both a path ending map.msh and one ending map test for map.msh, map.selrazo and
		''' map.msx, and all three must exist.
		''' </summary>
		Public Shared Function FondCarteExist(ByVal Prefix As String) As Boolean
			If System.IO.File.Exists(Prefix) Then Prefix = Prefix.Remove(Prefix.LastIndexOf("."))
			If Not IO.File.Exists(Prefix & ".msh") Then Return False
			If Not IO.File.Exists(Prefix & ".selrazo") Then Return False
			If Not IO.File.Exists(Prefix & ".msx") Then Return False
			Return True
		End Function
		''' <summary>
		''' Returns True only when the .msx was found and read; otherwise it reaches its end and
		''' returns False.
		''' </summary>
		Private Function GetMSX() As Boolean

			If System.IO.File.Exists(IO.Path.Combine(mRep, mName & ".msx")) Then
				TabByteIndex = GetByteArray(IO.Path.Combine(mRep, mName & ".msx"))
				Return True
			End If
		End Function
		''' <summary>
		''' Reads the whole file in one call, and the share mode lets it open a file that another
		''' process still has open for writing. CInt throws OverflowException for files over
		''' Integer.MaxValue bytes.
		''' </summary>
		Friend Function GetByteArray(ByVal Path As String) As Byte()
			Using _Fstr As New System.IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
				_Fstr.Seek(0, IO.SeekOrigin.Begin)
				Dim Breader As New IO.BinaryReader(_Fstr)
				Breader.BaseStream.Seek(0, IO.SeekOrigin.Begin)
				Dim Bytes(CInt(Breader.BaseStream.Length)) As Byte
				Bytes = Breader.ReadBytes(CInt(Breader.BaseStream.Length))
				Breader.Close()
				_Fstr.Close()
				Return Bytes
			End Using

		End Function
		Friend Sub GetFileInfo(ByVal Path As String)
			Dim _Path As New IO.FileInfo(Path)
			' Drops only the last extension, so a name like a.b.msh gives a.b.
			mName = _Path.Name.Substring(0, _Path.Name.LastIndexOf("."))
			mRep = _Path.DirectoryName
			If IO.File.Exists(IO.Path.Combine(mRep, mName & ".msx")) Then
				If GetMSX() Then
					IsMSX = True
				End If
			End If
		End Sub
		Sub Ouvre()

			B = GetByteArray(IO.Path.Combine(mRep, mName & ".msh"))

			TraiteBytes()
		End Sub
		Sub TraiteBytes()
			' Header layout as read here: Int32 version at 0, Int32 shape code at 32, and four
			' doubles XMIN, YMIN, XMAX and YMAX at 36, 44, 52 and 60.
			Version = BitConverter.ToInt32(B, 0)
			GetBounds()
			Shape = CType(BitConverter.ToInt32(B, 32), ShapesEnum)
			' A zero or negative width or height, for example when XMIN = XMAX = 2, makes the
			' header bounds unusable, so the extent is rebuilt from the records.
			If Bounds.Width <= 0 Or Bounds.Height <= 0 Then
				Dim Minmax As New MyMINMAX
				For I As Integer = 100 To B.Length - 8 Step 4
					Dim Shp As Integer = BitConverter.ToInt32(B, I)
					If Shape = Shp Then
						Select Case Shape
							Case ShapesEnum.MultiPoint
							Case ShapesEnum.Point
								Minmax.SetMinMax(GetPoint(I))
							Case ShapesEnum.Polygon
								Minmax.SetMinMax(GetPolygone(I))
							Case ShapesEnum.Cercle
								Minmax.SetMinMax(GetCercle(I))
							Case ShapesEnum.PolyLine
								Minmax.SetMinMax(GetPolyLine(I))
							Case ShapesEnum.PolyLine3D
								Minmax.SetMinMax(GetPolyLine3D(I))
							Case ShapesEnum.Flux
								Minmax.SetMinMax(GetPolyLine(I))
						End Select
					End If
				Next
				' If no record merged, Minmax is still uninitialized and Bounds becomes a zero
				' rectangle at the origin.
				Bounds = New MyRectangleF(Minmax.X, Minmax.Y, Minmax.Width, Minmax.Height)
			End If
		End Sub
		Private Sub GetBounds()
			Dim XMIN, YMIN, XMAX, YMAX As Double
			XMIN = BitConverter.ToDouble(B, 36)
			YMIN = BitConverter.ToDouble(B, 44)
			XMAX = BitConverter.ToDouble(B, 52)
			YMAX = BitConverter.ToDouble(B, 60)
			Bounds = New MyRectangleF(XMIN, YMIN, XMAX - XMIN, YMAX - YMIN)
		End Sub
		''' <summary>
		''' Point count of one part, given each part's starting point index. For DebPart {0, 4, 9}
		''' with 12 points, part 0 has 4 - 0 = 4 and part 1 has 9 - 4 = 5, and the last part gets 12
		''' - 4 - 5 = 3. A Partition past the last part matches no branch and returns 0.
		''' </summary>
		Private Function NbPts(ByVal Partition As Integer, ByVal DebPart() As Integer, ByVal NbPoints As Integer) As Integer
			If DebPart.Length = 1 Then
				Return NbPoints
			ElseIf Partition < DebPart.Length - 1 Then
				Return DebPart(Partition + 1) - DebPart(Partition)
			ElseIf Partition = DebPart.Length - 1 Then
				Dim Xpts As Integer = NbPoints
				For i As Integer = 0 To Partition - 1
					Xpts -= DebPart(i + 1) - DebPart(i)
				Next
				Return Xpts
			End If
		End Function
		''' <summary>
		''' Record layout: part count at Pos+36 and point count at Pos+40, then one Int32 start
		''' index per part, then each point as two doubles X and Y of 16 bytes. Counts outside
		''' 0-10000 parts or 0-100000 points, or data running past B, return an empty box that
		''' SetMinMax ignores.
		''' </summary>
		Private Function GetPolygone(ByRef Pos As Integer) As MyMINMAX
			Dim x As Integer = BitConverter.ToInt32(B, Pos + 36)
			Dim y As Integer = BitConverter.ToInt32(B, Pos + 40)
			Dim Minmax As New MyMINMAX
			If x > 10000 Or x < 0 Then Return Minmax
			If y > 100000 Or y < 0 Then Return Minmax
			If Pos + 44 + x * 4 + y * 16 > B.Length Then Return Minmax
			Dim Part(x - 1) As Integer


			For i2 As Integer = 0 To x - 1
				Part(i2) = BitConverter.ToInt32(B, Pos + 44 + 4 * (i2))
			Next

			Dim Count As Integer
			Dim CurPart As Integer
			CurPart = 0
			Index = Pos + 44 + x * 4
			Dim NbPoints As Integer
			Dim j As Integer = 0
			For i2 As Integer = 0 To y - 1
				Dim XX As Double = BitConverter.ToDouble(B, Index + (i2) * 16)
				Dim YY As Double = BitConverter.ToDouble(B, Index + 8 + (i2) * 16)

				' Moves to the next part once the point index reaches that part's start. These
				' part counters don't affect the returned extent.
				If CurPart < Part.Length Then
					If i2 >= Part(CurPart) Then
						CurPart += 1
						NbPoints = NbPts(CurPart - 1, Part, y)
						j = 0
					End If
				End If


				' For files below version 91, Y is mirrored inside the bounds. With Bounds.Y = 10,
				' Bounds.Bottom = 50 and YY = 20, YY becomes 10 + (50 - 20) = 40.
				If Version < 91 Then
					If Me.Bounds.Width > 0 And Me.Bounds.Height > 0 Then
						YY = Bounds.Y + (Bounds.Bottom - YY)
					End If
				End If

				Minmax.SetMinMax(XX, YY)
				j += 1
			Next
			' Pos, the caller's scan position, moves to the start of the point data, not past it.
			Pos = Index
			Return Minmax
		End Function
		''' <summary>
		''' Same layout and checks as GetPolygone; used for both PolyLine and Flux records.
		''' </summary>
		Private Function GetPolyLine(ByRef Pos As Integer) As MyMINMAX
			Dim x As Integer = BitConverter.ToInt32(B, Pos + 36)
			Dim y As Integer = BitConverter.ToInt32(B, Pos + 40)
			Dim Minmax As New MyMINMAX
			If x > 10000 Or x < 0 Then Return Minmax
			If y > 100000 Or y < 0 Then Return Minmax
			If Pos + 44 + x * 4 + y * 16 > B.Length Then Return Minmax
			Dim Part(x - 1) As Integer


			For i2 As Integer = 0 To x - 1
				Part(i2) = BitConverter.ToInt32(B, Pos + 44 + 4 * (i2))
			Next

			Dim Count As Integer
			Dim CurPart As Integer
			CurPart = 0
			Index = Pos + 44 + x * 4
			Dim NbPoints As Integer
			Dim j As Integer = 0
			For i2 As Integer = 0 To y - 1
				Dim XX As Double = BitConverter.ToDouble(B, Index + (i2) * 16)
				Dim YY As Double = BitConverter.ToDouble(B, Index + 8 + (i2) * 16)

				If CurPart < Part.Length Then
					If i2 >= Part(CurPart) Then
						CurPart += 1
						NbPoints = NbPts(CurPart - 1, Part, y)
						j = 0
					End If
				End If


				If Version < 91 Then
					If Me.Bounds.Width > 0 And Me.Bounds.Height > 0 Then
						YY = Bounds.Y + (Bounds.Bottom - YY)
					End If
				End If

				Minmax.SetMinMax(XX, YY)
				j += 1
			Next
			Pos = Index
			Return Minmax
		End Function
		''' <summary>
		''' Like GetPolyLine, but each point is 24 bytes. Z is read, and only X and Y enter the
		''' extent.
		''' </summary>
		Private Function GetPolyLine3D(ByRef Pos As Integer) As MyMINMAX
			Dim x As Integer = BitConverter.ToInt32(B, Pos + 36)
			Dim y As Integer = BitConverter.ToInt32(B, Pos + 40)
			Dim Minmax As New MyMINMAX
			If x > 10000 Or x < 0 Then Return Minmax
			If y > 100000 Or y < 0 Then Return Minmax
			' A 3D point takes 24 bytes, X, Y and Z, as the writer puts them.
			If Pos + 44 + x * 4 + y * 24 > B.Length Then Return Minmax
			Dim Part(x - 1) As Integer


			For i2 As Integer = 0 To x - 1
				Part(i2) = BitConverter.ToInt32(B, Pos + 44 + 4 * (i2))
			Next

			Dim Count As Integer
			Dim CurPart As Integer
			CurPart = 0
			Index = Pos + 44 + x * 4
			Dim NbPoints As Integer
			Dim j As Integer = 0
			For i2 As Integer = 0 To y - 1
				Dim XX As Double = BitConverter.ToDouble(B, Index + (i2) * 24)
				Dim YY As Double = BitConverter.ToDouble(B, Index + 8 + (i2) * 24)
				Dim ZZ As Double = BitConverter.ToDouble(B, Index + 16 + (i2) * 24)

				If CurPart < Part.Length Then
					If i2 >= Part(CurPart) Then
						CurPart += 1
						NbPoints = NbPts(CurPart - 1, Part, y)
						j = 0
					End If
				End If


				If Version < 91 Then
					If Me.Bounds.Width > 0 And Me.Bounds.Height > 0 Then
						YY = Bounds.Y + (Bounds.Bottom - YY)
					End If
				End If

				Minmax.SetMinMax(XX, YY)
				j += 1
			Next
			Pos = Index
			Return Minmax
		End Function
		''' <summary>
		''' A point record holds X at Pos+4 and Y at Pos+12; Pos becomes Pos+4.
		''' </summary>
		Private Function GetPoint(ByRef Pos As Integer) As MyMINMAX
			Index = Pos + 4
			Dim NbPoints As Integer
			Dim Minmax As New MyMINMAX
			Dim XX As Double = BitConverter.ToDouble(B, Index)
			Dim YY As Double = BitConverter.ToDouble(B, Index + 8)
			If Version < 91 Then
				If Me.Bounds.Width > 0 And Me.Bounds.Height > 0 Then
					YY = Bounds.Y + (Bounds.Bottom - YY)
				End If
			End If

			Minmax.SetMinMax(XX, YY)

			Pos = Index
			Return Minmax
		End Function

		''' <summary>
		''' Reads a center at Pos+4 and Pos+12 and two more doubles at Pos+20 and Pos+28. These are
		''' merged as a second corner so the extent spans both, and Rz is mirrored like Y for old
		''' versions.
		''' </summary>
		Private Function GetCercle(ByRef Pos As Integer) As MyMINMAX
			Index = Pos + 4
			Dim NbPoints As Integer
			Dim Minmax As New MyMINMAX
			Dim XX As Double = BitConverter.ToDouble(B, Index)
			Dim YY As Double = BitConverter.ToDouble(B, Index + 8)
			Dim Rx As Double = BitConverter.ToDouble(B, Index + 16)
			Dim Rz As Double = BitConverter.ToDouble(B, Index + 24)
			If Version < 91 Then
				If Me.Bounds.Width > 0 And Me.Bounds.Height > 0 Then
					YY = Bounds.Y + (Bounds.Bottom - YY)
					Rz = Bounds.Y + (Bounds.Bottom - Rz)
				End If
			End If

			Minmax.SetMinMax(XX, YY)
			Minmax.SetMinMax(Rx, Rz)

			Pos = Index
			Return Minmax
		End Function


		''' <summary>
		''' Replaces the file buffers with one-element arrays rather than Nothing, dropping the
		''' references to the full file contents.
		''' </summary>
		Public Sub Dispose() Implements System.IDisposable.Dispose
			If Not IsNothing(B) Then B = New Byte(0) {}
			If Not IsNothing(TabByteIndex) Then TabByteIndex = New Byte(0) {}
		End Sub
	End Class
End Namespace
