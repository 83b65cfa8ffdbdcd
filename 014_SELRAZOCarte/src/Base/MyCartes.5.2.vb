' Maps the map between real coordinates, held in OrigineBounds, and its drawing rectangle in
' pixels, held in Bounds, and moves, scales, rotates and projects it. It also selects the variable
' used for discretisation. Most operations come in two forms: a SansRedraw method that only
' changes geometry or state, and a public wrapper that calls it, then ReDrawMovable with the
' control's size, then invalidates the control. The wrappers therefore need mP to be set. Changes
' to feature points follow one order: SetReelBounds on each carte, then SetOrigineBounds, then
' ReBuildSpatialIndex, so that the extent and the index match the moved points. Every screen/real
' conversion here reads the same two rectangles, Bounds and OrigineBounds.
Imports SELRAZO.Parseur.DotNetMatrix
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Parseur.GeoProjections.Declarations
Imports SELRAZO.Geocodage
Imports SELRAZO.Config
Imports SELRAZO.Carte.Geom
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Couches.Duplication
Imports SELRAZO.Carte.Utilities
Imports SELRAZO.Data
Imports SELRAZO.Parseur
Imports SELRAZO.Stat
Imports SELRAZO.Utilities.Fonctions
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Catalogue
Imports SELRAZO.Utilities.Tableaux
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Base
    Partial Public Class MyCartes
        Inherits System.Collections.CollectionBase
        Implements ICalque, ICarte
        Implements ICloneable, IDisposable
        Implements IDiscretisable
        Implements ISerializable
        Implements IDrawable, IAttributable, ILegendable, IEtiquettable
        Implements IRapportable, IRequetable, ITableauAble


        ''' <summary>
        ''' Marked NonSerialized, so it is Nothing after binary deserialization until set again;
        ''' every redrawing wrapper in this file dereferences it.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public mP As CartesControl
        ''' <summary>
        ''' Closed by SetValeurIndex and SetCategorieIndex once the cartes have read their new
        ''' values from it; excluded from serialization like mP.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public TaSELRAZO As MyTable

        ''' <summary>
        ''' Définit une nouvelle origine qui il attribue les bounds au conteneur des carte 
        ''' </summary>
        Public Sub SetNewOrigineBounds(ByVal OldBounds As MyRectangleF, ByVal NewBounds As MyRectangleF, ByVal OldOriBounds As MyRectangleF)
            ' Keeps the same real-units-per-pixel scale while the screen rectangle changes.
            ' Example: OldBounds (0,0,100,100), NewBounds (10,0,50,100), OldOriBounds
            ' (0,0,1000,1000) give 10 units per pixel, so NewW=500, NewH=1000, OutX=0+10*10=100,
            ' OutY=0. The Y shift is subtracted because screen Y and real Y run in opposite
            ' directions.
            Dim NewW, NewH As Double
            NewW = OldOriBounds.Width * (NewBounds.Width / OldBounds.Width)
            NewH = OldOriBounds.Height * (NewBounds.Height / OldBounds.Height)
            Dim OutY As Double = OldOriBounds.Y - (NewBounds.Bottom - OldBounds.Bottom) * OldOriBounds.Height / OldBounds.Height
            Dim OutX As Double = OldOriBounds.X - (OldBounds.Left - NewBounds.Left) * OldOriBounds.Width / OldBounds.Width
            OrigineBounds = New MyRectangleF(OutX, OutY, NewW, NewH)
        End Sub

        ''' <summary>
        ''' Returns the frame rectangle mCadreDessin unchanged, so it is only as current as the last
        ''' code that set that field.
        ''' </summary>
        Public Function GetBoundsAt100Pct() As Rectangle Implements ICarte.GetBoundsAt100Pct
            Return mCadreDessin
        End Function

        ''' <summary>
        ''' Starts from an empty region and unions every path of every carte, so an empty collection
        ''' yields an empty region; the result stays in real coordinates.
        ''' </summary>
        Public Function GetRegion() As Region
            Dim R As New Region
            R.MakeEmpty()
            For Each Carte As MyCarte In Me.List
                Dim Ps() As GraphicsPath = Carte.GetPath
                For Each P As GraphicsPath In Ps
                    R.Union(P)
                Next
            Next
            Return R
        End Function
        ''' <summary>
        ''' Same region as GetRegion, moved into pixel space with GetTransformMatrix, for hit tests
        ''' and clipping against the picture box.
        ''' </summary>
        Public Function GetRegionPBox() As Region Implements ICarte.GetRegionPBox
            Dim R As Region = GetRegion()
            R.Transform(GetTransformMatrix)
            Return R
        End Function
        ''' <summary>
        ''' Real units per pixel along X; for example OrigineBounds width 1000 drawn 200 pixels wide
        ''' gives 5. A zero Bounds width gives Infinity.
        ''' </summary>
        Public Function GetTransformRapportTrait() As Single Implements ICarte.GetTransformRapportTrait
            Dim R As Single = CSng(Me.OrigineBounds.Width / Me.Bounds.Width)
            Return R
        End Function

        ''' <summary>
        ''' Steps, appended in order: move the real origin to 0,0, flip Y, scale real to pixel, then
        ''' move to the bottom-left of Bounds. Example: OrigineBounds (0,0,1000,500), Bounds
        ''' (10,20,200,100): real (0,0) goes to (10,120) and real (1000,500) to (210,20).
        ''' </summary>
        Public Function GetTransformMatrix() As System.Drawing.Drawing2D.Matrix Implements ICarte.GetTransformMatrix
            Dim Result As New Matrix

            Result.Translate(-Me.OrigineBounds.X, -Me.OrigineBounds.Y, Drawing2D.MatrixOrder.Append)
            Result.Multiply(New Matrix(1, 0, 0, -1, 0, 0), Drawing2D.MatrixOrder.Append)

            Result.Scale(Me.Bounds.Width / Me.OrigineBounds.Width, Me.Bounds.Height / Me.OrigineBounds.Height, Drawing2D.MatrixOrder.Append)


            Result.Translate(Me.Bounds.X, Me.Bounds.Bottom, Drawing2D.MatrixOrder.Append)
            Return Result
        End Function

        ''' <summary>
        ''' Builds the same affine map as GetTransformMatrix with row vectors, where the translation
        ''' sits in row 2. GetReelCoordonneesFromPTPBox inverts it.
        ''' </summary>
        Public Function GetTransformDotNetMatrix() As GeneralMatrix

            Dim mT1 As New GeneralMatrix(3, 3)
            mT1.SetElement(0, 0, 1)
            mT1.SetElement(0, 1, 0)
            mT1.SetElement(0, 2, 0)
            mT1.SetElement(1, 0, 0)
            mT1.SetElement(1, 1, 1)
            mT1.SetElement(1, 2, 0)
            mT1.SetElement(2, 0, -Me.OrigineBounds.X)
            mT1.SetElement(2, 1, -Me.OrigineBounds.Y)
            ' Element (2,2) is 0 here, so the product of the three matrices also has 0 there.
            ' Adding mT4 then supplies the 1 and the final Bounds offset, instead of a fourth
            ' multiplication.
            mT1.SetElement(2, 2, 0)

            Dim mT2 As New GeneralMatrix(3, 3)
            mT2.SetElement(0, 0, 1)
            mT2.SetElement(0, 1, 0)
            mT2.SetElement(0, 2, 0)
            mT2.SetElement(1, 0, 0)
            mT2.SetElement(1, 1, -1)
            mT2.SetElement(1, 2, 0)
            mT2.SetElement(2, 0, 0)
            mT2.SetElement(2, 1, 0)
            mT2.SetElement(2, 2, 1)


            Dim mT3 As New GeneralMatrix(3, 3)
            mT3.SetElement(0, 0, Me.Bounds.Width / Me.OrigineBounds.Width)
            mT3.SetElement(0, 1, 0)
            mT3.SetElement(0, 2, 0)
            mT3.SetElement(1, 0, 0)
            mT3.SetElement(1, 1, Me.Bounds.Height / Me.OrigineBounds.Height)
            mT3.SetElement(1, 2, 0)
            mT3.SetElement(2, 0, 0)
            mT3.SetElement(2, 1, 0)
            mT3.SetElement(2, 2, 1)


            Dim mT4 As New GeneralMatrix(3, 3)
            mT4.SetElement(0, 0, 0)
            mT4.SetElement(0, 1, 0)
            mT4.SetElement(0, 2, 0)
            mT4.SetElement(1, 0, 0)
            mT4.SetElement(1, 1, 0)
            mT4.SetElement(1, 2, 0)
            mT4.SetElement(2, 0, Me.Bounds.X)
            mT4.SetElement(2, 1, Me.Bounds.Bottom)
            mT4.SetElement(2, 2, 1)

            Dim Result As GeneralMatrix

            Dim mTest As New Matrix
            mTest.Translate(-Me.OrigineBounds.X, -Me.OrigineBounds.Y, Drawing2D.MatrixOrder.Append)  'ok
            ' Result rows come out as [sx,0,0], [0,-sy,0], [-OriX*sx+Bounds.X,
            ' OriY*sy+Bounds.Bottom, 1], matching the four steps of GetTransformMatrix.
            Result = mT1.Multiply(mT2)
            Result = Result.Multiply(mT3)
            Result = Result.Add(mT4)

            Return Result
        End Function


        ''' <summary>
        ''' Same four steps as the parameterless overload, with BoundsDest in place of Bounds, so a
        ''' caller can render to another target rectangle without changing this map's Bounds.
        ''' </summary>
        Public Function GetTransformMatrix(ByVal BoundsDest As MyRectangleF) As System.Drawing.Drawing2D.Matrix
            Dim Result As New Matrix

            Result.Translate(-Me.OrigineBounds.X, -Me.OrigineBounds.Y, Drawing2D.MatrixOrder.Append)


            Result.Multiply(New Matrix(1, 0, 0, -1, 0, 0), Drawing2D.MatrixOrder.Append)


            Result.Scale(BoundsDest.Width / Me.OrigineBounds.Width, BoundsDest.Height / Me.OrigineBounds.Height, Drawing2D.MatrixOrder.Append)

            Result.Translate(BoundsDest.X, BoundsDest.Bottom, Drawing2D.MatrixOrder.Append)
            Return Result
        End Function

        Public Function GetPCTFromReelCoordonnees(ByVal Pt As MyTriPoint) As MyTriPoint
            Return Me.GetPCTFromReelCoordonnees(Pt.X, Pt.Y)
        End Function
        ''' <summary>
        ''' X is the fraction of the width from OrigineBounds.Left. Y is 0 at OrigineBounds.Bottom
        ''' and grows as y decreases, with the sign flipped to match screen direction. Zero width or
        ''' height gives Infinity or NaN.
        ''' </summary>
        Public Function GetPCTFromReelCoordonnees(ByVal x As Double, ByVal y As Double) As MyTriPoint
            Dim Pct As Double = (x - Me.OrigineBounds.Left) / Me.OrigineBounds.Width
            Dim Pct2 As Double = -(y - Me.OrigineBounds.Bottom) / Me.OrigineBounds.Height

            Dim Result As New MyTriPoint(Pct, Pct2)

            Return Result
        End Function

        Public Function GetReelCoordonneesFromPTPBox(ByVal x As Integer, ByVal y As Integer) As MyTriPoint Implements ICarte.GetReelCoordonneesFromPTPBox
            Return Me.GetReelCoordonneesFromPTPBox(CDbl(x), CDbl(y))
        End Function
        Public Function GetReelCoordonneesFromPTPBox(ByVal Pt As System.Drawing.PointF) As MyTriPoint Implements ICarte.GetReelCoordonneesFromPTPBox
            Return Me.GetReelCoordonneesFromPTPBox(CDbl(Pt.X), CDbl(Pt.Y))
        End Function
        ''' <summary>
        ''' Inverts the pixel map. The translation is read from row 2 of the inverse. The 2x2 block
        ''' holds only scale and flip, so it is diagonal, and multiplying it by a column vector
        ''' gives the same as the row-vector form. Example with Bounds (10,20,200,100) and
        ''' OrigineBounds (0,0,1000,500): pixel (10,120) gives real (0,0). A zero width or height in
        ''' either rectangle makes the matrix singular.
        ''' </summary>
        Public Function GetReelCoordonneesFromPTPBox(ByVal x As Double, ByVal y As Double) As MyTriPoint Implements ICarte.GetReelCoordonneesFromPTPBox

            Dim M As GeneralMatrix = Me.GetTransformDotNetMatrix
            M = M.Inverse
            Dim TX, TY As Double

            TX = M.GetElement(2, 0)
            TY = M.GetElement(2, 1)


            Dim MR As GeneralMatrix = M.GetMatrix(0, 1, 0, 1)
            Dim MS As New GeneralMatrix(2, 1)
            MS.SetElement(0, 0, x)
            MS.SetElement(1, 0, y)

            Dim MP As GeneralMatrix = MR.Multiply(MS)

            Dim Result As MyTriPoint = New MyTriPoint(MP.GetElement(0, 0) + TX, MP.GetElement(1, 0) + TY)

            Return Result

        End Function


        ''' <summary>
        ''' Direct formula without matrices. It maps OrigineBounds.Bottom onto Bounds.Top and
        ''' subtracts Y offsets, which gives the same flip as GetTransformMatrix.
        ''' </summary>
        Public Function GetPTPBoxFromReelCoordonnees(ByVal Pt As MyTriPoint) As PointF Implements ICarte.GetPTPBoxFromReelCoordonnees
            Dim Result As System.Drawing.PointF
            Dim Pct As Double = Me.Bounds.Left + (Pt.X - Me.OrigineBounds.Left) * Me.Bounds.Width / Me.OrigineBounds.Width
            Dim Pct2 As Double = Me.Bounds.Top - (Pt.Y - Me.OrigineBounds.Bottom) * Me.Bounds.Height / Me.OrigineBounds.Height

            Result = New PointF(CSng(Pct), CSng(Pct2))

            Return Result
        End Function
        ''' <summary>
        ''' Converts two opposite corners, then takes the minimum and absolute difference, because
        ''' the Y flip reverses which corner ends up on top.
        ''' </summary>
        Public Function GetBoundsPBoxFromReelCoordonnees(ByVal R As MyRectangleF) As RectangleF Implements ICarte.GetBoundsPBoxFromReelCoordonnees
            Dim Pt1 As New MyTriPoint(R.X, R.Y)
            Dim Pt2 As New MyTriPoint(R.X + R.Width, R.Y + R.Height)
            Dim Pt3 As PointF = Me.GetPTPBoxFromReelCoordonnees(Pt1)
            Dim Pt4 As PointF = Me.GetPTPBoxFromReelCoordonnees(Pt2)
            Dim ResultR As RectangleF = New RectangleF(System.Math.Min(Pt3.X, Pt4.X), System.Math.Min(Pt3.Y, Pt4.Y), System.Math.Abs(Pt3.X - Pt4.X), System.Math.Abs(Pt3.Y - Pt4.Y))
            Return ResultR
        End Function


        'Fait la projection mercator de l'etendu d'origine

        Public Function GetCarteMercator(ByVal ROrigineBounds As MyRectangleF, ByVal ProjSoucre As IProjection, ByVal T As MyOpenStreetMap.TileTypeEnum) As ICarte Implements ICarte.GetCarteMercator
            ' Builds a new, separate MyCartes with projection 1019, set to degrees and geographic
            ' coordinates. The corner points of a copy of the given extent are reprojected from
            ' ProjSoucre into it, and their bounds become both the real extent and the initial
            ' Bounds. The raster layer is then attached to the new object and only tile type T is
            ' activated.
            Dim NewCartes As New MyCartes
            NewCartes.mProjection = Projections.ProjByID(1019)
            NewCartes.mProjection.Unite = IProjection.UniteLongueur.Degré
            NewCartes.mProjection.TypeCoord = IProjection.TypeCoordonnees.Géographiques

            NewCartes.OrigineBounds = ROrigineBounds.Clone.ToMyTripointArray.GetTransfromProjection(ProjSoucre, NewCartes.mProjection).Bounds
            NewCartes.Bounds = CType(NewCartes.OrigineBounds.Clone, MyRectangleF)

            NewCartes.mOpenRaster.SetParentCarte(NewCartes)
            NewCartes.mOpenRaster.ActiveUnique(T)

            Return NewCartes
        End Function

        ''' <summary>
        ''' Refits the map to the frame, then redraws; the move is done by AjusterRapportSansRedraw.
        ''' </summary>
        Public Sub AjusterRapport()
            Me.AjusterRapportSansRedraw()
            Me.ReDrawMovable(mP.Width, mP.Height, True, False)
            Me.mP.P.Invalidate()
        End Sub
        ''' <summary>
        ''' Fits and centres the map in mCadreDessin. Whichever branch runs, the factor is the
        ''' reciprocal of the larger size/frame ratio, so it enlarges as well as shrinks. Example:
        ''' Bounds 400x200 in a 200x200 frame gives ratios 2 and 1 and a factor of 0.5.
        ''' </summary>
        Public Sub AjusteCarteTailleCadre() Implements ICarte.AjusteCarteTailleCadre
            Me.ReplaceALOrigineSansRedraw()
            Dim NewW, NewH, NewFacteur As Double
            NewW = Me.Bounds.Width / Me.mCadreDessin.Width
            NewH = Me.Bounds.Height / Me.mCadreDessin.Height
            If NewW > 1 Or NewH > 1 Then
                NewFacteur = 1 / Math.Max(NewW, NewH)
            Else
                NewFacteur = 1 / Math.Max(NewW, NewH)
            End If
            Me.ChangeRapportSansRedraw(NewFacteur, False, False)
            ' Moves the map to the frame's corner first. The second move then centres it using
            ' Bounds as ChangeRapportSansRedraw left it; a 200x100 result in a 200x200 frame
            ' shifts by 0 and 50.
            Me.TranslateSansRedraw(Me.mCadreDessin.Left, Me.mCadreDessin.Top)
            Me.TranslateSansRedraw((Me.mCadreDessin.Width - Bounds.Width) / 2, (Me.mCadreDessin.Height - Bounds.Height) / 2)
        End Sub


        Public Sub AjusterRapportSansRedraw() Implements ICarte.AjusterRapportSansRedraw
            ' Bounds is moved to 0,0 first, so the Bounds.X and Bounds.Y terms below add 0 and the
            ' ratios are just size over frame size. The map then lands at the frame's corner
            ' without centring, and ZoomFactor is reset to 1.
            Me.ReplaceALOrigineSansRedraw()
            Dim NewW, NewH, NewFacteur As Double
            NewW = Bounds.X + Me.Bounds.Width / Me.mCadreDessin.Width
            NewH = Bounds.Y + Me.Bounds.Height / Me.mCadreDessin.Height
            If NewW > 1 Or NewH > 1 Then
                NewFacteur = 1 / Math.Max(NewW, NewH)
            Else
                NewFacteur = 1 / Math.Max(NewW, NewH)
            End If
            Me.ChangeRapportSansRedraw(NewFacteur, False, False)
            Me.TranslateSansRedraw(CDbl(mCadreDessin.X), CDbl(mCadreDessin.Y))
            Me.ZoomFactor = 1
        End Sub
        Public Sub ReplaceALOrigine()
            Me.ReplaceALOrigineSansRedraw()
            Me.ReDrawMovable(mP.Width, mP.Height, True, False)
            Me.mP.P.Invalidate()
        End Sub
        ''' <summary>
        ''' Keeps the size of Bounds and moves its corner to 0,0. Scaling steps run from this point
        ''' so their later move lands exactly on the target corner.
        ''' </summary>
        Public Sub ReplaceALOrigineSansRedraw()
            Me.Bounds = New MyRectangleF(0, 0, CDbl(Bounds.Width), CDbl(Bounds.Height))
        End Sub

        ''' <summary>
        ''' Flips the real points of every carte within W by H, then recomputes OrigineBounds. It
        ''' uses a full ReDraw rather than ReDrawMovable.
        ''' </summary>
        Public Sub RetourneCarte(ByVal W As Integer, ByVal H As Integer)
            For Each C As MyCarte In Me.List
                C.mPts.RetourneCarte(W, H)
            Next
            Me.SetOrigineBounds()
            Me.ReDraw()
            Me.mP.P.Invalidate()
        End Sub

        Public Sub ChangeRapport(ByVal R As Double, ByVal WithObjects As Boolean, ByVal WithCadreDessin As Boolean)
            Me.ChangeRapportSansRedraw(R, WithObjects, WithCadreDessin)
            Me.ReDrawMovable(mP.Width, mP.Height, True, False)
            Me.mP.P.Invalidate()
        End Sub
        ''' <summary>
        ''' Scales line widths and text sizes by R. The order is: the background border and each
        ''' carte's border, then the attributables handled by MyIAttributableUtilities, then legends
        ''' and entries of each dictionary, then labels, second titles and inset texts.
        ''' </summary>
        Public Sub ChangeRapportObjects(ByVal R As Double) Implements IAttributable.ChangeRapportObjects
            '**************DESSINS
            'MODIFIE l EPAISSEUR DES ICONES
            'simple et double bords empire sur les bord 1 et 2
            Me.mBack.Bord.DWidth1 *= R
            For Each C As MyCarte In Me
                C.mBack.Bord.DWidth1 *= R
            Next

            'Boucle sur tous les attributable en dehors de MyCartes (MyEncart...)
            MyIAttributableUtilities.ChangeRapportObjects(Me, R)

            Dim Als As ArrayList = Me.GetArrayIDictionaryIA
            For i As Integer = 0 To Als.Count - 1
                ' Each dictionary returned here must also implement ILegendable and hold
                ' IAttributable values; otherwise the CType casts throw.
                Dim a As IDictionary = CType(Als.Item(i), IDictionary)
                'Boucle sur les legende  
                Dim il As ILegendable = CType(a, SELRAZO.Carte.Base.Divers.ILegendable)
                il.Legende.ChangeRapportObjects(R)
                For Each DE As DictionaryEntry In a
                    Dim ia As IAttributable = CType(DE.Value, SELRAZO.Carte.Base.Divers.IAttributable)
                    ia.ChangeRapportObjects(R)
                Next
            Next


            ' Sets the parent first, so each label's ParentObjet is resolved before the labels of
            ' that parent object are scaled.
            Me.mEtiquettes.SetParentCarte(Me)
            For Each DE As DictionaryEntry In Me.mEtiquettes
                Dim e As MyEtiquette = CType(DE.Value, MyEtiquette)
                Dim P As IEtiquettable = e.ParentObjet
                e.mT.ChangeRapportObjects(R)
                If P IsNot Nothing Then
                    For i As Integer = 0 To P.CountEtiquette - 1
                        Dim et As MyEtiquette = CType(P.ItemEtiquette(e.ID, i), MyEtiquette)
                        et.mT.ChangeRapportObjects(R)
                    Next i
                End If
            Next

            'boucle sur les titres 2
            For i As Integer = 0 To Me.mTitre2.Count - 1
                Me.mTitre2.Item(i).ChangeRapportObjects(R)
            Next
            'boucle zur les encarts
            For i As Integer = 0 To Me.mEncart.Count - 1
                Dim E As MyEncart = Me.mEncart.Item(i)
                E.mTexte.ChangeRapportObjects(R)
            Next
        End Sub

        ''' <summary>
        ''' Fits the map into R using the same reciprocal-of-larger-ratio rule. Example: Bounds
        ''' 300x150 into R 100x100 gives ratios 3 and 1.5 and a factor of 1/3. A zero R width gives
        ''' an infinite ratio and a factor of 0. The ratios only depend on size, so computing them
        ''' before the move to 0,0 does not change them.
        ''' </summary>
        Public Sub SetBoundsSansRedraw(ByVal R As MyRectangleF)
            Dim NewW, NewH, NewFacteur As Double

            NewW = Me.Bounds.Width / R.Width
            NewH = Me.Bounds.Height / R.Height
            If NewW > 1 Or NewH > 1 Then
                NewFacteur = 1 / Math.Max(NewW, NewH)
            Else
                NewFacteur = 1 / Math.Max(NewW, NewH)
            End If

            Me.ReplaceALOrigineSansRedraw()
            Me.ChangeRapportSansRedraw(NewFacteur, False, False)
            Me.TranslateSansRedraw(R.X, R.Y)
        End Sub

        Public Sub SetBoundsFromCarteSansRedraw_(ByVal Cs As MyCartes)

            ' Recomputes the extent, flips the points within it with RetourneY, then recomputes
            ' the extent from the flipped points.
            Me.SetOrigineBounds()
            Me.RotateSansRedraw(TypeRotation.RetourneY, Me.OrigineBounds.X, Me.OrigineBounds.Y, Me.OrigineBounds.Width, Me.OrigineBounds.Height)
            Me.SetOrigineBounds()
        End Sub
        Public Sub TranslateFondDeCarte(ByVal x As Double, ByVal y As Double, ByVal Pref As String)  'déplace UNIQUEMENT la carte de base

            ' Moves the real points of each carte by x,y in real units and recomputes their bounds
            ' and OrigineBounds. Bounds and the spatial index are left as they are.
            For Each Carte As MyCarte In List
                Carte.mPts.Translate(x, y)
                Carte.SetReelBounds()
            Next
            Me.SetOrigineBounds()

        End Sub

        ''' <summary>
        ''' This wrapper invalidates mP itself, while the other wrappers invalidate mP.P.
        ''' </summary>
        Public Sub Translate(ByVal x As Double, ByVal y As Double) Implements ICarte.Translate
            Me.TranslateSansRedraw(x, y)
            Me.ReDrawMovable(mP.Width, mP.Height, True, False)
            Me.mP.Invalidate()
        End Sub
        ''' <summary>
        ''' Moves only the pixel rectangle; real coordinates, OrigineBounds and the spatial index
        ''' are unchanged.
        ''' </summary>
        Public Sub TranslateSansRedraw(ByVal x As Double, ByVal y As Double) Implements ICarte.TranslateSansRedraw
            Me.Bounds = New MyRectangleF(Me.Bounds.X + x, Me.Bounds.Y + y, Me.Bounds.Width, Me.Bounds.Height)
        End Sub
        Public Sub TranslateSansRedraw(ByVal Indices As SELRAZO.Config.Index.MyRowIDArray, ByVal x As Double, ByVal y As Double)
            ' Converts the pixel offset to a real offset as the difference of two converted
            ' points, which keeps the Y flip sign. Example at 5 real units per pixel: x=10 gives
            ' +50, and y=10 (downward) gives -50.
            Dim Pt As MyTriPoint = Me.GetReelCoordonneesFromPTPBox(CDbl(x), CDbl(y))
            Dim Pt0 As MyTriPoint = Me.GetReelCoordonneesFromPTPBox(CDbl(0), CDbl(0))
            ' Only the cartes listed in Indices move. The shared extent, Bounds and the spatial
            ' index are then rebuilt because one feature can change all three.
            For i As Integer = 0 To Indices.Count - 1
                Dim C As MyCarte = Me(Indices(i))
                C.mPts.Translate(Pt.X - Pt0.X, Pt.Y - Pt0.Y)
                C.SetReelBounds()
            Next
            Me.SetOrigineBounds()
            Dim R As RectangleF = Me.GetBoundsPBoxFromReelCoordonnees(Me.mOrigineBounds)
            Me.Bounds = New MyRectangleF(R.X, R.Y, R.Width, R.Height)

            Me.ReBuildSpatialIndex()
        End Sub

        ''' <summary>
        ''' Wrapper following the same redraw pattern around Translate3DSansRedraw.
        ''' </summary>
        Public Sub Translate3D(ByVal x As Double, ByVal y As Double)
            Me.Translate3DSansRedraw(x, y)
            Me.ReDrawMovable(mP.Width, mP.Height, True, False)
            Me.mP.Invalidate()
        End Sub

        ''' <summary>
        ''' IsReflected changes sign on each vertical reflection, so two reflections return it to
        ''' its starting value. The pivot box is the real bounds of all cartes taken before any
        ''' point moves.
        ''' </summary>
        Public Sub RotateSansRedraw(ByVal R As TypeRotation)
            If R = TypeRotation.ReflectionVerticale Then
                IsReflected = -IsReflected
            End If

            Dim o1 As MyRectangleF = Me.GetReelBounds
            For Each carte As MyCarte In List
                carte.mPts.Rotate(R, o1.X, o1.Y, o1.Width, o1.Height)
                carte.SetReelBounds()
            Next carte
            Me.SetOrigineBounds()
            Dim RR As RectangleF = Me.GetBoundsPBoxFromReelCoordonnees(Me.mOrigineBounds)
            Me.Bounds = New MyRectangleF(RR.X, RR.Y, RR.Width, RR.Height)
            Me.ReBuildSpatialIndex()
        End Sub
        ''' <summary>
        ''' Same as the previous overload, but rotates about the given box instead of the current
        ''' real bounds.
        ''' </summary>
        Public Sub RotateSansRedraw(ByVal R As TypeRotation, ByVal X As Double, ByVal Y As Double, ByVal W As Double, ByVal H As Double)
            If R = TypeRotation.ReflectionVerticale Then
                IsReflected = -IsReflected
            End If

            For Each carte As MyCarte In List
                carte.mPts.Rotate(R, X, Y, W, H)
                carte.SetReelBounds()
            Next carte

            Me.SetOrigineBounds()
            Dim RR As RectangleF = Me.GetBoundsPBoxFromReelCoordonnees(Me.mOrigineBounds)
            Me.Bounds = New MyRectangleF(RR.X, RR.Y, RR.Width, RR.Height)
            Me.ReBuildSpatialIndex()
        End Sub

        ''' <summary>
        ''' Redraws only if the projection succeeded, and returns the same result.
        ''' </summary>
        Public Function Project(ByVal P As MyProjectionTransform) As Boolean
            If Me.ProjectSansRedraw(P) Then
                Me.ReDrawMovable(mP.Width, mP.Height, True, False)
                Me.mP.P.Invalidate()
                Return True
            Else
                Return False
            End If
        End Function
        Public Function ProjectSansRedraw(ByVal P As MyProjectionTransform) As Boolean Implements ICarte.ProjectSansRedraw
            ' On any exception a message box is shown and False is returned. Cartes projected
            ' before the failure keep their new coordinates, and SetOrigineBounds and the index
            ' rebuild do not run.
            Try
                For Each C As MyCarte In Me.List
                    C.mPts.Projection(P)
                    C.mPts.CalculeBounds()
                    C.SetReelBounds()
                Next
                Me.SetOrigineBounds()

                Me.ReBuildSpatialIndex()
                Return True
            Catch ex As Exception
                MsgBox("Un problème de calcul ce coordonnées est intervenu pendant la projection" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Projection")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Like AjusterRapportSansRedraw, but the target size is given. The Bounds.X and Bounds.Y
        ''' terms are again 0 after the move to 0,0. ChangeRapportSansRedraw gets True for its third
        ''' argument, and the result is placed at Left, Top. A zero Width or Height gives an
        ''' infinite ratio and a factor of 0.
        ''' </summary>
        Public Sub SetPositionCarteSansRedraw(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer)

            Me.ReplaceALOrigineSansRedraw()
            Dim NewW, NewH, NewFacteur As Double
            NewW = Bounds.X + Me.Bounds.Width / Width
            NewH = Bounds.Y + Me.Bounds.Height / Height
            If NewW > 1 Or NewH > 1 Then
                NewFacteur = 1 / Math.Max(NewW, NewH)
            Else
                NewFacteur = 1 / Math.Max(NewW, NewH)
            End If
            Me.ChangeRapportSansRedraw(NewFacteur, False, True)
            Me.TranslateSansRedraw(Left, Top)
        End Sub

        ''' <summary>
        ''' Stores the frame size and copies it to the control only when one is attached, so it also
        ''' works on a map without a control.
        ''' </summary>
        Public Sub SetTailleCadreSansRedraw(ByVal Width As Integer, ByVal Height As Integer)
            Me.mWidth = Width
            Me.mHeight = Height
            If mP IsNot Nothing Then
                Me.mP.Width = Me.mWidth
                Me.mP.Height = Me.mHeight
            End If
        End Sub


        'Shema de discretisation
        Public Sub AppliquerIntervalles()
            ' The seven Redraw calls match the progress count of 7; adding or removing a stage
            ' needs that count changed.
            Me.AppliquerIntervallesSansRedraw()

            Me.onInitialiseProgressBar(7)
            Me.onDemarreProgress()
            Me.RedrawContours()
            Me.RedrawInterieur()
            Me.RedrawSymboles()
            Me.RedrawEtiquettes()
            Me.RedrawDiagrammes()
            Me.RedrawLegende()
            Me.RedrawBMPFinal()
            Me.onFinProgress()
            Me.Invalidate()
        End Sub
        ''' <summary>
        ''' Same sequence as AppliquerIntervalles, but this one reaches the progress bar through mP,
        ''' so it needs a control attached.
        ''' </summary>
        Public Sub AppliquerCategories()
            Me.AppliquerCategoriesSansRedraw()

            Me.mP.InitialiseProgressBar(7)
            Me.mP.onDemarreProgress()
            Me.RedrawContours()
            Me.RedrawInterieur()
            Me.RedrawSymboles()
            Me.RedrawEtiquettes()
            Me.RedrawDiagrammes()
            Me.RedrawLegende()
            Me.RedrawBMPFinal()
            Me.onFinProgress()
            Me.Invalidate()
        End Sub


        Public Property Intervals() As MyIntervals Implements IDiscretisable.Intervals
            Get
                Return Me.mInterval
            End Get
            Set(ByVal Value As MyIntervals)
                Me.mInterval = Value
            End Set
        End Property
        ''' <summary>
        ''' Setting this stores the index only. It does not choose the value type or update the
        ''' cartes the way SetValeurIndex does.
        ''' </summary>
        Public Property ValeurIndex() As Integer
            Get
                Return mValeurIndex
            End Get
            Set(ByVal Value As Integer)
                Me.mValeurIndex = Value
            End Set
        End Property


        Public Property Variables() As SELRAZO.Carte.Base.Variables.MyVariables Implements IAttributable.Variables
            Get
                Return Me.Vars
            End Get
            Set(ByVal Value As SELRAZO.Carte.Base.Variables.MyVariables)
                Me.Vars = Value
            End Set
        End Property
        Public Property ShemaDeBordures() As String
            Get
                Return Me.mSchemaBordure
            End Get
            Set(ByVal Value As String)
                Me.mSchemaBordure = Value
            End Set
        End Property
        Public Property ShemaDeCouleurs() As String
            Get
                Return Me.mSchemaCouleur
            End Get
            Set(ByVal Value As String)
                Me.mSchemaCouleur = Value
            End Set
        End Property
        Public Property ShemaDePuces() As String
            Get
                Return Me.mSchemaPuce
            End Get
            Set(ByVal Value As String)
                Me.mSchemaPuce = Value
            End Set
        End Property
        Public Property TypeDeSchema() As TypeDeSchemaEnum Implements ILegendable.TypeDeSchema
            Get
                Return Me.mTypeDeSchema
            End Get
            Set(ByVal Value As TypeDeSchemaEnum)
                Me.mTypeDeSchema = Value
            End Set
        End Property

        Public Sub SetValeurIndex(ByVal Index As Integer) Implements IDiscretisable.SetValeurIndex
            ' The old variable is read before mValeurIndex is overwritten; reversing the order
            ' would make VOld the new variable. Moving from a DateTime variable to a numeric one
            ' resets the legend macro texts to the configured defaults.
            Dim V As SELRAZO.Carte.Base.Variables.MyVariable = Me.Vars.Item(Index)
            Dim VOld As SELRAZO.Carte.Base.Variables.MyVariable = Me.Vars.Item(Me.mValeurIndex)
            Me.mValeurIndex = Index

            ' When no variable exists at Index, ValueType keeps its previous value, but the index
            ' is still stored and every carte is still updated.
            If V IsNot Nothing Then
                Dim T As SELRAZO.Parseur.MyVariable.TypeDeVariable = V.mType
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(T) Then
                    ValueType = TypeValeur.Numerique
                    If VOld IsNot Nothing Then
                        If VOld.mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.DateTime Then
                            Me.mInterval.mLegends.FirstMacroTexte = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegFirstMacroTexte
                            Me.mInterval.mLegends.MacroTexte = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegMacroTexte
                            Me.mInterval.mLegends.LastMacroTexte = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegLastMacroTexte
                            Me.mInterval.mLegends.ChangeProprietesItems()
                        End If
                    End If
                Else
                    ValueType = TypeValeur.Categorielle
                End If
            End If

            ' Each carte picks up the new index after ValueType is set; the table is closed only
            ' after all cartes have been updated.
            For Each C As MyCarte In Me.List
                C.SetValeurIndex()
            Next
            Me.TaSELRAZO.CloseTable()
        End Sub
        Public Sub SetCategorieIndex(ByVal Index As Integer) Implements IDiscretisable.SetCategorieIndex
            ' Writes the same mValeurIndex field as SetValeurIndex and always makes the type
            ' categorical. When no variable exists at Index, only the index changes: the cartes
            ' are not updated and the table stays open.
            Dim V As SELRAZO.Carte.Base.Variables.MyVariable = Me.Vars.Item(Index)
            Dim VOld As SELRAZO.Carte.Base.Variables.MyVariable = Me.Vars.Item(Me.mValeurIndex)
            Me.mValeurIndex = Index
            If V IsNot Nothing Then
                ValueType = TypeValeur.Categorielle
                For Each C As MyCarte In Me.List
                    C.SetCategorieIndex()
                Next
                Me.TaSELRAZO.CloseTable()
            End If
        End Sub

    End Class
End Namespace
