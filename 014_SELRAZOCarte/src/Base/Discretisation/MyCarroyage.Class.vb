' Builds a coloured grid overlay for a map (a "carroyage") and saves it as a tiled image layer.
' Redraw drives the sequence: ConstruireGrille samples the zone-interior tiles at each cell centre
' into HCell, CreeTableauCouleursDiscretes captures the legend palette, draw blends each cell with
' its neighbours inside Rayon and paints it, and the result is cut into tiles and saved before the
' grid is cleared. MyCell does the weighted averaging and the optional snap to the nearest palette
' colour. Rayon, TailleCellules, mType and IsAffiche are the settings copied between instances by
' the property dialog and Clone.
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Parseur
Imports System.Collections.Generic

Namespace Base.Discretisation
#Region "CARROYAGE"
<System.Serializable()> _
Public Class MyCarroyage
    Implements Runtime.Serialization.ISerializable
    Implements ICloneable

    ''' <summary>
    ''' Smoothing modes: Discret snaps the blended colour to the nearest legend colour, while both
    ''' Fluide modes keep the blended colour as is.
    ''' </summary>
    Enum TypeDeLissage
        Discret
        FluideOnePass
        FluideTwoPass
    End Enum

    ''' <summary>
    ''' Neighbour radius in pixels; cells whose centres are closer than this add weight to a cell's
    ''' colour.
    ''' </summary>
    Public Rayon As Integer = 30
    Public TailleCellules As Integer = 5

    Public IsAffiche As Boolean = False

    ''' <summary>
    ''' Keyed by "X,Y", the top-left pixel of each sampled cell; not serialized, and rebuilt by
    ''' ConstruireGrille on each Redraw.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public HCell As New HashtableMyCell

    ''' <summary>
    ''' Legend background colours in legend order, used only by the Discret mode; refilled on each
    ''' Redraw.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Private ListeCouleursDiscretes As New ArrayList

    Public mType As MyCarroyage.TypeDeLissage = MyCarroyage.TypeDeLissage.FluideOnePass

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The dialog edits its own copy, mCarr; settings come back into this instance only when the
    ''' user confirms with OK.
    ''' </summary>
    Public Function SetProprietes() As Boolean
        Dim pCar As New Formes.Proprietes.ProprieteCarroyage(Me)
        If pCar.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            GetProprietesFrom(pCar.mCarr)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Copies the four user settings only; the grid, the palette and the parent map are left as
    ''' they are.
    ''' </summary>
    Public Sub GetProprietesFrom(ByVal C As MyCarroyage)
        mType = C.mType
        Rayon = C.Rayon
        TailleCellules = C.TailleCellules
        IsAffiche = C.IsAffiche
    End Sub

    Public Sub SetParentCarte(ByVal Cs As MyCartes)
        Oc = Cs
    End Sub

    Private Sub CreeTableauCouleursDiscretes()
        ListeCouleursDiscretes.Clear()
        For i As Integer = 0 To Oc.mInterval.Count - 1
            ListeCouleursDiscretes.Add(Oc.mInterval.mLegends(i).mLeg.Back.Col1)
        Next
    End Sub

    Public Sub ClearGrille()
        HCell.Clear()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Walks the drawing frame in TailleCellules steps and samples the interior image at each cell
    ''' centre, loading a tile only when the centre moves into a different one.
    ''' </summary>
    Public Sub ConstruireGrille()
        HCell.Clear()

        Dim Image As Bitmap
        Dim CurrentImage As Integer

        Dim NBimg As Integer
        NBimg = Divers.MyBMPCalques.GetNbImages(Oc.mWidth, Oc.mHeight)

        Image = GetBitmapInterieur(1)
        Dim CurrentBounds As Rectangle 'Bounds de l'image
        CurrentBounds = Divers.MyBMPCalques.GetBoundsImage(1, Oc.mWidth, Oc.mHeight)
        CurrentImage = 1

        Dim X, Y As Integer
        For X = Oc.mCadreDessin.X To Oc.mCadreDessin.Right Step Me.TailleCellules
            For Y = Oc.mCadreDessin.Y To Oc.mCadreDessin.Bottom Step Me.TailleCellules
                ' With TailleCellules 5 and X 100, the centre is at 102.5; the Integer copies
                ' below round that value.
                Dim CurrentTP As New GeoProjections.MyTriPoint(X + (Me.TailleCellules / 2), Y + (Me.TailleCellules / 2))

                If CInt(X + (Me.TailleCellules / 2)) <= Image.Width And CInt(Y + (Me.TailleCellules / 2)) < Image.Height Then
                    Dim CurrentX, CurrentY As Integer
                    CurrentX = X + (Me.TailleCellules / 2)
                    CurrentY = Y + (Me.TailleCellules / 2)

                    If CurrentX > 0 And CurrentX < Image.Width Then
                        If CurrentY > 0 And CurrentY < Image.Height Then
                            Dim CurrentNumImage As Integer
                            CurrentNumImage = MyBMPCalques.GetIndexBounds(CurrentX, CurrentY, Oc.mWidth, Oc.mHeight)

                            If CurrentNumImage <> CurrentImage Then
                                CurrentImage = CurrentNumImage

                                ' The previous tile is disposed before the next one is loaded, so
                                ' at most one tile bitmap is held at a time.
                                If Not Image Is Nothing Then Image.Dispose()
                                Image = GetBitmapInterieur(CurrentImage)
                                CurrentBounds = MyBMPCalques.GetBoundsImage(CurrentImage, Oc.mWidth, Oc.mHeight)
                            End If

                            ' Tile bitmaps are local to their bounds, so the global pixel is
                            ' shifted by the tile's origin.
                            Dim couleur As Color = Image.GetPixel(CurrentX - CurrentBounds.X, CurrentY - CurrentBounds.Y)
                            ' Pixels whose ARGB value is zero (fully transparent black) lie
                            ' outside every zone and get no cell.
                            If couleur.Name <> "0" Then
                                Dim C As New MyCell

                                C.Centre = CurrentTP
                                C.Color = couleur

                                HCell.Add(X.ToString & "," & Y.ToString, C)
                            End If
                        End If
                    End If
                End If
            Next
        Next
        If Not Image Is Nothing Then Image.Dispose()
    End Sub

    ''' <summary>
    ''' Returns Nothing when the map has no "INTERIEUR DES ZONES" layer. Tile numbers start at 1
    ''' while the layer's file list starts at 0.
    ''' </summary>
    Private Function GetBitmapInterieur(ByVal nImage As Integer) As Bitmap
        Dim pC As MyBMPCalque = Oc.ListeBMP("INTERIEUR DES ZONES")

        If Not pC Is Nothing Then
            Dim aBmpb As Bitmap
            Dim aBmp As New Bitmap(CStr(pC.Fichier(nImage - 1)))

            ' The loaded file is redrawn into a fresh 32-bit ARGB bitmap, so the file bitmap can
            ' be disposed at once and the copy is returned.
            aBmpb = New Bitmap(aBmp.Width, aBmp.Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim aGr As Graphics = Graphics.FromImage(aBmpb)
            aGr.DrawImage(aBmp, 0, 0)
            aGr.Dispose()
            aBmp.Dispose()

            If Not aBmpb Is Nothing Then
                Return aBmpb
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' The cell's own colour enters with weight 1, then every other cell within the search square
    ''' adds its colour weighted by closeness. The temporary list is emptied afterwards so the next
    ''' draw starts clean.
    ''' </summary>
    Public Function GetColorCell(ByVal Cle As String, ByVal C As MyCell) As Color
        C.A.Add(New PoidsCouleur(C.Color, 1))

        Dim R() As String = Cle.Split(CChar(","))
        Dim X0 As Integer = CInt(R(0))
        Dim Y0 As Integer = CInt(R(1))
        Dim i, j As Integer

        ' With Rayon 30 and TailleCellules 5, this gives CInt(7) = 7 cells, so the search square
        ' reaches 35 pixels on each side of the key.
        Dim DecalageGrille As Integer = CInt(Me.Rayon / Me.TailleCellules + 1)
        Dim DecalageEnPixels As Integer = DecalageGrille * TailleCellules

        For i = X0 - DecalageEnPixels To X0 + DecalageEnPixels
            For j = Y0 - DecalageEnPixels To Y0 + DecalageEnPixels
                If (i <> X0 Or j <> Y0) AndAlso HCell.Contains(i.ToString & "," & j.ToString) Then
                    Dim Cel As MyCell = HCell.Item(i.ToString & "," & j.ToString)
                    Dim Poids As Double = Cel.GetPoids(C.Centre, Me.Rayon)

                    If Poids > 0 Then C.A.Add(New PoidsCouleur(Cel.Color, Poids))
                End If
            Next
        Next

        C.CalculeCouleurs(Me.mType, ListeCouleursDiscretes)

        C.A.Clear()

        Return C.NouvelleCouleur
    End Function

    ''' <summary>
    ''' Checks each map's bounding box first and its outline second; returns the back colour of the
    ''' first map that contains the point, or Transparent outside the map bounds.
    ''' </summary>
    Public Function GetColorFromPosition(ByVal Pt As GeoProjections.MyTriPoint) As Color
        If Not Oc.Bounds.Contains(Pt) Then
            Return Color.Transparent
        End If

        For Each Ca As MyCarte In Oc
            Dim Cv As GeoProjections.MyRectangleF = Ca.mPts.GetBounds

            If Cv.Contains(Pt) Then
                If Ca.mPts.Contains(Pt) Then
                    Return Ca.mBack.Back.Col1
                End If
            End If
        Next

        Return Color.Transparent
    End Function

    ''' <summary>
    ''' Does nothing unless a parent map is set and the grid is shown. Each cell is filled as a
    ''' TailleCellules square at its key's corner.
    ''' </summary>
    Public Sub draw(ByVal g As Graphics)
        If Oc Is Nothing Then Return
        If IsAffiche = False Then Return

        Dim C As MyCell
        Dim Cle As String
        Dim Coul As Color
        Dim D As Collections.DictionaryEntry

        For Each D In HCell
            Cle = CStr(D.Key)
            C = CType(D.Value, MyCell)
            Coul = GetColorCell(Cle, C)

            Dim A() As String = Cle.Split(CChar(","))
            Dim i, j As Integer

            i = CInt(A(0))
            j = CInt(A(1))

            Dim B As New Drawing.RectangleF(i, j, TailleCellules, TailleCellules)
            Dim Br As New SolidBrush(Coul)

            g.FillRectangle(Br, B)
            Br.Dispose()
        Next

    End Sub

    ''' <summary>
    ''' The grid and the palette must be built before draw, which reads both. The grid is cleared
    ''' once the tiles are saved. When hidden, the layer is removed instead.
    ''' </summary>
    Public Sub Redraw()
        Dim Cle As String = "CARROYAGE"

        If IsAffiche = True Then
            ConstruireGrille()
            CreeTableauCouleursDiscretes()

            If Oc.ListeBMP.Contains(Cle) = False Then
                ' The layer entry is registered before any tile is saved under its key.
                Oc.ListeBMP.Add(Cle, New Divers.MyBMPCalque(True, Me))
            End If

            Dim bm As New Bitmap(Oc.mWidth, Oc.mHeight)
            bm.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

            Oc.onProgressInfoText("Dessin du carroyage")
            Oc.onPerformStep()

            Dim gr As Graphics = Graphics.FromImage(bm)
            gr.Clear(Color.Transparent)
            gr.SetClip(Oc.mBackGround.GetRoundedRectPath)

            draw(gr)
            gr.Dispose()
            ' The whole-map image is cut into the layer's tiles, each saved under its 0-based index.
            For i As Integer = 1 To MyBMPCalques.GetNbImages(Oc.mWidth, Oc.mHeight)
                Dim Tuile As Bitmap = bm.Clone(MyBMPCalques.GetBoundsImage(i, Oc.mWidth, Oc.mHeight), bm.PixelFormat)
                Oc.SaveCalque(Tuile, Cle, i - 1)
                Tuile.Dispose()
            Next
            bm.Dispose()

            ClearGrille()
        Else
            Oc.ListeBMP.Remove(Cle)
        End If
    End Sub

#Region "SERIALISATION"

    ''' <summary>
    ''' The copy shares the same HCell table and parent map with this instance, while the palette
    ''' list is copied.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim C As New MyCarroyage

        C.IsAffiche = Me.IsAffiche
        C.mType = Me.mType
        C.Rayon = Me.Rayon
        C.TailleCellules = Me.TailleCellules
        C.Oc = Me.Oc
        C.HCell = Me.HCell
        C.ListeCouleursDiscretes = CType(Me.ListeCouleursDiscretes.Clone, ArrayList)

        Return C
    End Function

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
        ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Chaining to the default constructor sets the field defaults first, and SetValues then
        ' overwrites the stored ones.
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
        ByVal context As System.Runtime.Serialization.StreamingContext) _
        Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub

#End Region

#Region "ACCES AUX TABLES DE POINTS"


#End Region

End Class

''' <summary>
''' Typed view over Hashtable; Add still throws on a repeated key, and ConstruireGrille clears the
''' table first so each "X,Y" key is added once.
''' </summary>
Public Class HashtableMyCell
    Inherits Hashtable
    Default Public Overloads Property Item(ByVal Cle As String) As MyCell
        Get
            Return CType(MyBase.Item(Cle), MyCell)
        End Get
        Set(ByVal Value As MyCell)
            MyBase.Item(Cle) = Value
        End Set
    End Property

    Public Overloads Sub Add(ByVal Cle As String, ByVal R As MyCell)
        MyBase.Add(Cle, R)
    End Sub
End Class

Public Class MyCell
    Public Centre As New GeoProjections.MyTriPoint
    Public Color As Color
    Public SommePoids As Double
    Public A As New ArrayList
    Public NouvelleCouleur As Color

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Strict comparison: a point exactly Rayon away is not a neighbour.
    ''' </summary>
    Public Function IsVoisin(ByVal C As GeoProjections.MyTriPoint, ByVal Rayon As Double) As Boolean
        Dim Dist As Double = MyIntersection.Distance(Me.Centre, C)

        If Dist < Rayon Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Weight falls linearly from 1 at the centre to 0 at the radius; at distance 15 with Rayon 30
    ''' it is 0.5.
    ''' </summary>
    Public Function GetPoids(ByVal C As GeoProjections.MyTriPoint, ByVal Rayon As Double) As Double
        Dim Dist As Double = MyIntersection.Distance(Me.Centre, C)

        If Dist < Rayon Then Return (1 - Dist / Rayon)

        Return 0
    End Function

    ''' <summary>
    ''' Weighted mean of the collected colours, each channel clamped to 255; alpha is dropped, so
    ''' the result is opaque. Example: own red (255,0,0) at weight 1 and blue (0,0,255) at 0.5 give
    ''' R 255/1.5 = 170 and B 128/1.5 ≈ 85.
    ''' </summary>
    Public Sub CalculeCouleurs(ByVal T As MyLissageCouleurs.TypeDeLissage, _
                               ByVal ListeCouleursDiscretes As ArrayList)

        SommePoids = 0

        Dim I As Integer
        Dim R, G, B As Integer

        Dim PC As PoidsCouleur
        For I = 0 To A.Count - 1
            PC = CType(A(I), PoidsCouleur)
            ' R, G and B are Integers, so each weighted product is rounded as it is added.
            R += PC.Couleur.R * PC.Poids
            G += PC.Couleur.G * PC.Poids
            B += PC.Couleur.B * PC.Poids

            SommePoids += PC.Poids
        Next

        R /= SommePoids
        G /= SommePoids
        B /= SommePoids
        If R > 255 Then R = 255
        If G > 255 Then G = 255
        If B > 255 Then B = 255

        Dim NewColor As Color
        NewColor = Color.FromArgb(R, G, B)

        Select Case T
            Case MyLissageCouleurs.TypeDeLissage.Discret
                Me.NouvelleCouleur = GetColorDiscrete(NewColor, ListeCouleursDiscretes)
            Case MyLissageCouleurs.TypeDeLissage.FluideOnePass
                Me.NouvelleCouleur = NewColor
            Case MyLissageCouleurs.TypeDeLissage.FluideTwoPass
                Me.NouvelleCouleur = NewColor
        End Select
    End Sub

    ''' <summary>
    ''' Nearest palette colour by Euclidean RGB distance; on a tie the earlier entry wins. The list
    ''' must hold at least one colour.
    ''' </summary>
    Private Function GetColorDiscrete(ByVal C As Color, ByVal ListeCouleursDiscretes As ArrayList) As Color
        Dim IndexColor As Integer = 0
        Dim DistanceMini As Double = Me.GetDistance(C, CType(ListeCouleursDiscretes(0), Color))

        Dim I As Integer
        For I = 1 To ListeCouleursDiscretes.Count - 1
            Dim Distance As Double = Me.GetDistance(C, CType(ListeCouleursDiscretes(I), Color))

            If Distance < DistanceMini Then
                DistanceMini = Distance
                IndexColor = I
            End If
        Next

        Return CType(ListeCouleursDiscretes(IndexColor), Color)
    End Function

    Private Function GetDistance(ByVal C1 As Color, ByVal C2 As Color) As Double
        Dim DX As Double = Math.Pow(CInt(C1.R) - C2.R, 2) + Math.Pow(CInt(C1.G) - C2.G, 2) + Math.Pow(CInt(C1.B) - C2.B, 2)
        DX = Math.Sqrt(DX)

        Return DX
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
#End Region 'CARROYAGE
End Namespace
