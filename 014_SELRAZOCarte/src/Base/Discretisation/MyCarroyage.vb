' Builds a colour grid over the map's drawing frame and renders it as a raster layer. Each cell
' first takes the colour sampled at its centre from the zone-interior tile images, then is
' repainted with a distance-weighted blend of nearby cells, optionally snapped to the nearest
' legend colour. Redraw runs ConstruireGrille, then CreeTableauCouleursDiscretes, then draw once
' per tile, saves each tile under the CARROYAGE layer and finally empties HCell. Oc must be set
' through SetParentCarte before any of these run.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities
Imports Selrazo.Parseur.GeoProjections

Namespace Base.Discretisation
<Serializable()> _
Partial Public Class MyCarroyage
	Implements ISerializable
	Implements ICloneable
	''' <summary>
	''' Smoothing radius in drawing-frame units; cells at this distance or farther get zero weight.
	''' </summary>
	Public Rayon As Integer=30
	Public TailleCellules As Integer=5
	Public IsAffiche As Boolean=False
	''' <summary>
	''' Cells keyed "X,Y" by their top-left corner; filled by ConstruireGrille and emptied at the
	''' end of Redraw.
	''' </summary>
	<NonSerialized()> <NonSerialisable()> Public HCell As New HashtableMyCell
	''' <summary>
	''' Palette for Discret mode; GetColorDiscrete reads entry 0, so it must not be empty in that
	''' mode.
	''' </summary>
	<NonSerialized()> <NonSerialisable()> Private ListeCouleursDiscretes As New ArrayList
	<NonSerialized(), NonSerialisable()> Public Oc As MyCartes
	Public Sub New()
	End Sub
	''' <summary>
	''' In CalculeCouleurs both fluid values give the same plain weighted average; only Discret
	''' snaps it to the palette.
	''' </summary>
	Public Enum TypeDeLissage
		Discret 
		FluideOnePass 
		FluideTwoPass 
	End Enum
	Public mType As TypeDeLissage = TypeDeLissage.FluideOnePass
	''' <summary>
	''' Copies the dialog's four settings back only on OK, and returns whether they were applied.
	''' </summary>
	Public Function SetProprietes() As Boolean
		Dim L As New Selrazo.Carte.Formes.Proprietes.ProprieteCarroyage(Me)
		If CType(L, System.Windows.Forms.Form).ShowDialog = System.Windows.Forms.DialogResult.OK Then
			Me.GetProprietesFrom(L.mCarr)
			Return True
		Else
			Return False
		End If
	End Function
	Public Sub GetProprietesFrom(ByVal C As MyCarroyage)
		Me.mType = C.mType
		Me.Rayon = C.Rayon
		Me.TailleCellules = C.TailleCellules
		Me.IsAffiche = C.IsAffiche
	End Sub
	Public Sub SetParentCarte(ByVal Cs As MyCartes)
		Oc = Cs
	End Sub
	''' <summary>
	''' Takes the first interior colour of each interval's legend, in legend order.
	''' </summary>
	Private Sub CreeTableauCouleursDiscretes()
		Me.ListeCouleursDiscretes.Clear()
		For i As Integer = 0 To Oc.Intervals.Count - 1
			Me.ListeCouleursDiscretes.Add(Oc.Intervals.mLegends(i).mLeg.Back.Interieur.Col1)
		Next
	End Sub
	Public Sub ClearGrille()
		Me.HCell.Clear()
		System.GC.Collect()
	End Sub
	''' <summary>
	''' The tile bitmap is reloaded only when a cell centre falls in a different tile than the
	''' previous cell.
	''' </summary>
	Public Sub ConstruireGrille()
		Me.HCell.Clear()
		Dim NImage As Integer = MyBMPCalques.GetNbImages(Oc.mWidth, Oc.mHeight)
		Dim Bmp As Bitmap = Me.GetBitmapInterieur(1)
		Dim RectImage As Rectangle = MyBMPCalques.GetBoundsImage(1, Oc.mWidth, Oc.mHeight)
		Dim Nm As Integer = 1
		For X As Integer = Oc.mCadreDessin.X To Oc.mCadreDessin.Right Step Me.TailleCellules
			For Y As Integer = Oc.mCadreDessin.Y To Oc.mCadreDessin.Bottom Step Me.TailleCellules
				' With TailleCellules 5 and X 10, the centre is 12.5 as a Double, but Xi becomes
				' 12 because the Integer conversion rounds half to even.
				Dim Pbf As New MyTriPoint(X + TailleCellules / 2, Y + TailleCellules / 2)
				Dim Xi As Integer = X + TailleCellules / 2
				Dim Yi As Integer = Y + TailleCellules / 2
				' Rectangle.Contains excludes the right and bottom edges, so partial cells at
				' those edges are skipped.
				If Oc.mCadreDessin.Contains(Xi, Yi) Then
					Dim Nm2 As Integer = MyBMPCalques.GetIndexBounds(Xi, Yi, Oc.mWidth, Oc.mHeight)
					If Nm2 <> Nm Then
						Nm = Nm2
						If Bmp IsNot Nothing Then Bmp.Dispose()
						Bmp = Me.GetBitmapInterieur(Nm)
						RectImage = MyBMPCalques.GetBoundsImage(Nm, Oc.mWidth, Oc.mHeight)
					End If
					Dim Col As Color = Bmp.GetPixel(Xi - RectImage.X, Yi - RectImage.Y)
					' Pixels whose ARGB value is zero, which Color.Name reports as "0", create no
					' cell.
					If Col.Name.Equals("0") = False Then
						Dim MC As New MyCell
						MC.Centre = Pbf
						MC.Color = Col
						Me.HCell.Add(X.ToString & "," & Y.ToString, MC)
					End If
				End If
			Next
		Next
		If Bmp IsNot Nothing Then Bmp.Dispose()
	End Sub
	''' <summary>
	''' nImage is 1-based while the layer's files are indexed from 0. Redrawing into a 32-bit ARGB
	''' bitmap lets the loaded file be disposed at once. Returns Nothing when the layer is absent.
	''' </summary>
	Private Function GetBitmapInterieur(ByVal nImage As Integer) As Bitmap
		Dim Cq As MyBMPCalque = Oc.ListeBMP("INTERIEUR DES ZONES")
		If Cq IsNot Nothing Then
			Dim Bm As Bitmap = New Bitmap(CType(Cq.Fichier(nImage - 1), String))
			Dim B As New Bitmap(Bm.Width, Bm.Height, Imaging.PixelFormat.Format32bppArgb)
			Dim G As Graphics = Graphics.FromImage(B)
			G.DrawImage(Bm, 0, 0)
			G.Dispose()
			Bm.Dispose()
			If B Is Nothing = False Then
				Return B
			End If
		End If
		Return Nothing
	End Function
	''' <summary>
	''' Adds the cell's own colour at weight 1, gathers the weighted neighbours, blends, then clears
	''' A so the next call starts empty.
	''' </summary>
	Public Function GetColorCell(ByVal Cle As String, ByVal C As MyCell) As Color
		C.A.Add(New PoidsCouleur(C.Color, 1))
		Dim Vals() As String = Cle.Split(CChar(","))
		Dim x As Integer = CInt(Vals(0))
		Dim y As Integer = CInt(Vals(1))
		' With Rayon 30 and TailleCellules 5, Nb is 7 and Net is 35. Keys from x-35 to x+35 are
		' then probed one unit apart, and only those on the grid step exist.
		Dim Nb As Integer = Rayon / TailleCellules + 1
		Dim Net As Integer = Nb * TailleCellules
		For i As Integer = x - Net To x + Net 
			For j As Integer = y - Net To y + Net 
				' Comparisons bind left to right, so this is false only when i = x and j = y,
				' which skips the cell itself.
				If i = x = False Or y = j = False Then
					If Me.HCell.Contains(i.ToString & "," & j.ToString) Then
						Dim Cel As MyCell = CType(Me.HCell.Item(i.ToString & "," & j.ToString), MyCell)
						' Weight falls linearly from 1 to 0 at Rayon; a cell 15 away with Rayon 30
						' weighs 0.5.
						Dim Poids As Double = Cel.GetPoids(C.Centre, Me.Rayon)
						If Poids > 0 Then C.A.Add(New PoidsCouleur(Cel.Color, Poids))
					End If
				End If
			Next
		Next
		C.CalculeCouleurs(Me.mType, Me.ListeCouleursDiscretes)
		C.A.Clear()
		Return C.NouvelleCouleur
	End Function
	''' <summary>
	''' Checks the overall bounds, then each map's bounding box, then its outline. Returns the first
	''' matching interior colour, or Transparent.
	''' </summary>
	Public Function GetColorFromPosition(ByVal Pt As MyTriPoint) As Color
		If Me.Oc.Bounds.Contains(Pt) Then
			For Each C As MyCarte In Oc
				Dim Rf As MyRectangleF = CType(C, MyCarte).mPts.GetBounds
				If Rf.Contains(Pt) Then
					If C.mPts.Contains(Pt) Then
						Return CType(C, MyCarte).Back.Interieur.Col1
					End If
				End If
			Next
		End If
		Return Color.Transparent
	End Function
	''' <summary>
	''' Every cell's colour is computed, but only squares intersecting Bounds are painted.
	''' </summary>
	Public Sub draw(ByVal g As Graphics, ByVal Bounds As Rectangle)
		If Oc Is Nothing Then Exit Sub
		If Me.IsAffiche = False Then Exit Sub
		For Each KV As DictionaryEntry In Me.HCell
			Dim Cle As String = CStr(KV.Key)
			Dim C As MyCell = CType(KV.Value, MyCell)
			Dim Col As Color = Me.GetColorCell(Cle, C)
			Dim Vals() As String = Cle.Split(CChar(","))
			Dim X As Integer = CInt(Vals(0))
			Dim Y As Integer = CInt(Vals(1))
			Dim Rf As New Rectangle(X, Y, Me.TailleCellules, Me.TailleCellules)
			If Bounds.IntersectsWith(rf) Then
				Dim Sb As New SolidBrush(Col)
				g.FillRectangle(Sb, Rf)
				Sb.Dispose()
			End If
		Next
	End Sub
	''' <summary>
	''' Each tile bitmap is drawn with its origin shifted to 0,0 and saved at a 0-based index. When
	''' the grid is hidden, the layer is removed instead.
	''' </summary>
	Public Sub Redraw()
		Dim Clc As String = "CARROYAGE"
		If Me.IsAffiche Then
			Me.ConstruireGrille()
			Me.CreeTableauCouleursDiscretes()
			If Oc.ListeBMP.Contains(Clc) = False Then Oc.ListeBMP.Add(Clc, New MyBMPCalque(True, Me))
			Dim ListeBMP As New List(Of Bitmap)
			Dim Tt As Integer
			Dim NbImg As Integer = MyBMPCalques.GetNbImages(Oc.mWidth, Oc.mHeight)
			For i As Integer = 1 To NbImg
				Oc.onPerformStep()
				Dim Rt As Rectangle = MyBMPCalques.GetBoundsImage(i, Oc.mWidth, Oc.mHeight)
				Dim B As New Bitmap(Rt.Width, Rt.Height)
				Oc.onProgressInfoText("Dessin du carroyage " & i.ToString)
				B.SetResolution(Selrazo.Config.Déclarations.CONFIG.CARTE.ImageResolution, Selrazo.Config.Déclarations.CONFIG.CARTE.ImageResolution)
				Selrazo.Config.Déclarations.CONFIG.CARTE.ModeExport = True
				Dim G As Graphics = Graphics.FromImage(B)
				G.Clear(Color.Transparent)
				G.TranslateTransform(-Rt.X, -Rt.Y)
				Me.draw(G, Rt)
				G.Dispose()
				ListeBMP.Add(B)
			Next
			Tt = 0
			For i As Integer = 1 To NbImg
				Dim Rt As Rectangle = MyBMPCalques.GetBoundsImage(i, Oc.mWidth, Oc.mHeight)
				Oc.SaveCalque(ListeBMP.Item(Tt), Clc, i - 1)
				ListeBMP.Item(Tt).Dispose()
				Tt += 1
			Next
			' Until the next ConstruireGrille, draw finds no cells.
			Me.ClearGrille()
		Else
			Oc.ListeBMP.Remove(Clc)
		End If
	End Sub

#Region "Serialisation"
	''' <summary>
	''' The clone shares Oc and the same HCell table, so clearing either clears both; the palette
	''' list is copied.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Dim NC As New MyCarroyage
		NC.IsAffiche = Me.IsAffiche
		NC.mType=Me.mType
		NC.Rayon = Me.Rayon
		NC.TailleCellules = Me.TailleCellules
		NC.Oc = Oc
		NC.HCell = Me.HCell
		NC.ListeCouleursDiscretes = CType(Me.ListeCouleursDiscretes.Clone, ArrayList)
		Return NC
	End Function
	''' <summary>
	''' Runs the parameterless constructor first so the non-serialized fields get fresh instances,
	''' then restores the stored values through MySerialiseur.
	''' </summary>
	Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
		Me.New()
		MySerialiseur.SetValues(Me, info)
	End Sub
	Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
		MySerialiseur.GetValues(Me, info)
	End Sub
#End Region
End Class
Public Class HashtableMyCell
    Inherits Hashtable
	Default Public Overloads Property Item(ByVal Cle As String) As MyCell
		Get
            Item = CType(MyBase.Item(Cle), MyCell)
        End Get
		Set(ByVal value As MyCell)
			MyBase.Item(Cle) = value
		End Set
    End Property
	Public Shadows Sub Add(ByVal Cle As String, ByVal R As MyCell)
		MyBase.Add(Cle, R)
	End Sub
End Class
Public Class MyCell
	Public Centre As New MyTriPoint
	Public Color As Color
	Public SommePoids As Double
	Public A As New ArrayList
	Public NouvelleCouleur As Color
	Public Function IsVoisin(ByVal C As MyTriPoint, ByVal Rayon As Double) As Boolean
		If MyIntersection.Distance(Me.Centre, C) < Rayon Then
			Return True
		Else
			Return False
		End If
	End Function
	Public Function GetPoids(ByVal C As MyTriPoint, ByVal Rayon As Double) As Double
		Dim d As Double = MyIntersection.Distance(Me.Centre, C)
		If d < Rayon Then
			Dim P As Double = 1 - d / Rayon
			Return P
		End If
		Return 0
	End Function
	''' <summary>
	''' SommePoids is at least 1 when called from GetColorCell, because of the cell's own entry.
	''' FromArgb with three channels yields an opaque colour.
	''' </summary>
	Public Sub CalculeCouleurs(ByVal T As MyLissageCouleurs.TypeDeLissage, ByVal ListeCouleursDiscretes As ArrayList)
		Me.SommePoids = 0
		Dim NR As Integer
		Dim NV As Integer
		Dim NB As Integer
		For i As Integer = 0 To Me.A.Count - 1
			Dim PC As PoidsCouleur = CType(Me.A(i), PoidsCouleur)
			NR += PC.Couleur.R * PC.Poids
			NV += PC.Couleur.G * PC.Poids
			NB += PC.Couleur.B * PC.Poids
			Me.SommePoids += PC.Poids
		Next
		NR = NR / Me.SommePoids
		NV = NV / Me.SommePoids
		NB = NB / Me.SommePoids
		If NR > 255 Then NR = 255
		If NV > 255 Then NV = 255
		If NB > 255 Then NB = 255
		Dim C As Color = color.FromArgb(NR, NV, NB)
		Select Case T
		Case MyLissageCouleurs.TypeDeLissage.Discret
			Me.NouvelleCouleur = Me.GetColorDiscrete(C, ListeCouleursDiscretes)
		Case MyLissageCouleurs.TypeDeLissage.FluideOnePass, MyLissageCouleurs.TypeDeLissage.FluideTwoPass
			Me.NouvelleCouleur = C
		End Select
	End Sub
	''' <summary>
	''' Returns the palette entry nearest in RGB distance; on ties the earlier entry wins because
	''' the comparison is strict.
	''' </summary>
	Private Function GetColorDiscrete(ByVal C As Color, ByVal ListeCouleursDiscretes As ArrayList) As Color
		Dim IMin As Integer = 0
		Dim DistMin As Double = Me.GetDistance(C, CType(ListeCouleursDiscretes.Item(0), Color))
		For i As Integer = 1 To ListeCouleursDiscretes.Count - 1
			Dim CoulDefaut As Color = CType(ListeCouleursDiscretes.Item(i), Color)
			Dim Ds As Double = Me.GetDistance(C, CoulDefaut)
			If Ds < DistMin Then
				DistMin = Ds
				IMin = i
			End If
		Next
		Return CType(ListeCouleursDiscretes.Item(IMin), Color)
	End Function
	Private Function GetDistance(ByVal C1 As Color, ByVal C2 As Color) As Double
		' For (0,0,0) and (3,4,0) this gives 25, whose square root is 5.
		Dim d As Double = Math.Pow(CInt(C1.R) - C2.R, 2) + Math.Pow(CInt(C1.G) - C2.G, 2) + Math.Pow(CInt(C1.B) - C2.B, 2)
		d = Math.Sqrt(d)
		Return d
	End Function
End Class
Public Class PoidsCouleur
	Public Couleur As Color
	Public Poids As Double
	Public Sub New(ByVal Couleur As Color, ByVal Poids As Double)
		Me.Couleur = Couleur
		Me.Poids = Poids
	End Sub
End Class
End Namespace
