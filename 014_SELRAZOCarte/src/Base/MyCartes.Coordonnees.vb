' Converts between a map's real coordinates and picture-box pixels, keeps a quadtree index of its
' items, selects items by rectangles, and fits or scales the map on screen. Two rectangles drive
' every conversion: OrigineBounds, the real extent, and Bounds, where that extent is drawn; the
' GDI+ matrix, the 3x3 GeneralMatrix and the direct formulas all map one onto the other with the Y
' axis flipped. Spatial queries use TreeQuadIndex when it exists and otherwise scan every item.
' The index is rebuilt synchronously, on a worker thread, or from visible items only, with
' IsTreeQuadLoading and mLockTreeQuadAsync coordinating those paths. The SansRedraw methods only
' change Bounds, ZoomFactor and the frame, and their counterparts then redraw through
' ReDrawMovable and invalidate the picture box.
Imports System.Drawing.Drawing2D
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur
Imports Selrazo.Utilities.Fonctions.GeoGraphique
Imports Selrazo.Carte.Base.Divers

Imports Selrazo.Parseur.GeoProjections.MyTriPoint
Imports Selrazo.Config
Imports Selrazo.Utilities.Maths
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Data
Imports System.Threading
Imports Selrazo.Windows.Forms
Imports Selrazo.Graph
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Editeur

Namespace Base
Partial Public Class MyCartes

    Inherits MyCoucheFactory
    Implements ITableauAble
    Implements ICarte
    Implements Base.Divers.ICalque
    Implements IDrawable

#Region "SELRAZO Carte V11 Stat"

    ''' <summary>
    ''' Queries the index once with the union of all rectangles, then tests each candidate against
    ''' the rectangles one by one under the chosen mode. Exit For stops at the first matching
    ''' rectangle, so each item's row is added at most once. An empty RFList gives an empty result,
    ''' because the inner loop never runs. Without an index, every item is a candidate.
    ''' </summary>
    Public Overrides Function SelectRegion(ByVal RFList As List(Of MyRectangleF), ByVal Inter As Fonctions.TypeIntersection) As Config.Index.MyRowIDArray
        Dim RowL As New Selrazo.Config.Index.MyRowIDArray
        Dim Objets As List(Of IQuadObject)
        Dim R As MyRectangleF = New MyRectangleF()
        If RFList.Count > 0 Then R = CType(RFList(0).Clone, MyRectangleF)
        For i As Integer = 1 To RFList.Count - 1
            R.Union(RFList(i))
        Next
        If Me.TreeQuadIndex IsNot Nothing Then
            Objets = Me.TreeQuadIndex.Query(Of IQuadObject)(R)
        Else
            Objets = New List(Of IQuadObject)
            For i As Integer = 0 To Me.Count - 1
                Objets.Add(Me.Item(i))
            Next

        End If
        Select Case Inter
            ' Centroid mode reads each item's bounds centre, so the map's points are opened around
            ' the loop.
            Case Fonctions.TypeIntersection.Centroid
                Me.OpenPTS()
                For k As Integer = 0 To Objets.Count - 1
                    Dim CarteO As MyCarte = Objets(k)
                    Dim p As MyTriPoint = CarteO.Bounds.Centre
                    For j As Integer = 0 To RFList.Count - 1
                        If RFList(j).Contains(p) Then

                            RowL.Add(Objets(k).Row)
                            Exit For
                        End If
                    Next
                Next
                Me.ClosePTS()
            Case Fonctions.TypeIntersection.Inclusion
                For k As Integer = 0 To Objets.Count - 1
                    Dim CarteO As MyCarte = Objets(k)
                    For j As Integer = 0 To RFList.Count - 1
                        If RFList(j).Contains(CarteO.Bounds) Then
                            RowL.Add(Objets(k).Row)
                            Exit For
                        End If
                    Next
                Next

            Case Fonctions.TypeIntersection.Intersection
                For k As Integer = 0 To Objets.Count - 1
                    Dim CarteO As MyCarte = Objets(k)
                    For j As Integer = 0 To RFList.Count - 1
                        If RFList(j).IntersectWith(CarteO.Bounds) Then

                            RowL.Add(Objets(k).Row)
                            Exit For
                        End If
                    Next
                Next

        End Select
        Return RowL

    End Function

    ''' <summary>
    ''' Both constructors chain to the Boolean constructor first and then set only the layer name or
    ''' the projection.
    ''' </summary>
    Sub New(ByVal UID As String)
        Me.New(True)
        NomCouche = UID
    End Sub

    Sub New(pProjection As IProjection)
        Me.New(True)
        mProjection = pProjection

    End Sub

#End Region


    ''' <summary>
    ''' Converts the whole picture box rectangle to real bounds to query the index. The query only
    ''' narrows the candidates; the final test is done on the paths' own bounds against the pixel
    ''' rectangle.
    ''' </summary>
    Public Function GetRegionCartesIncluses() As System.Drawing.Region
        Dim CartesIncluses As List(Of IQuadObject)
        Dim Rctngl As System.Drawing.RectangleF = New RectangleF(0, 0, CarteControl.P.Width, CarteControl.P.Height)
        Dim RReel As MyRectangleF = GetReelBoundsFromPTPBox(Rctngl)
        If Me.TreeQuadIndex IsNot Nothing Then
            CartesIncluses = Me.TreeQuadIndex.Query(Of IQuadObject)(RReel)
        Else
            CartesIncluses = New List(Of IQuadObject)
            For k As Integer = 0 To Me.Count - 1
                CartesIncluses.Add(Me.Item(k))
            Next
        End If
        Dim RgCarteIncluse As System.Drawing.Region = New Region()
        RgCarteIncluse.MakeEmpty()
        For i = 0 To CartesIncluses.Count - 1
            Dim CarteIncluse As MyCarte = CartesIncluses(i)
            Dim GrCarteIncluse() As GraphicsPath = CarteIncluse.GetPath
            For Each P As GraphicsPath In GrCarteIncluse
                Dim R As RectangleF = System.Drawing.RectangleF.Intersect(Rctngl, P.GetBounds)
                ' The intersection equals the path bounds only when the path lies entirely inside
                ' the picture box, so partly visible outlines are left out of the region.
                If R.Equals(P.GetBounds) Then
                    RgCarteIncluse.Union(P)
                End If
            Next

        Next
        Return RgCarteIncluse

    End Function

    ''' <summary>
    ''' mCadreDessin is the target frame for AjusteCarteTailleCadre and AjusterRapportSansRedraw,
    ''' and it is what GetBoundsAt100Pct returns.
    ''' </summary>
    Public Overloads Sub SetCadreDessin(ByVal R As Rectangle)
        mCadreDessin = R
    End Sub

    Friend Sub CalculeCentres()
        For i = 0 To Me.Count - 1
            Me.Item(i).ToCarte.mPts.GetMajeurPoints.CalculCentreFromPtBox(Me)
        Next

    End Sub

    ''' <summary>
    ''' Builds a new index over every item and replaces TreeQuadIndex on the calling thread.
    ''' </summary>
    Public Overrides Sub ReBuildSpatialIndex()

        Dim TypeCoord As Parseur.GeoProjections.IProjection.TypeCoordonnees
        Dim CoeffFactor As New MyTriPoint(1, 1)
        If Not Me.Projection Is Nothing Then
            TypeCoord = Me.Projection.TypeCoord
        End If


        ' Longitude/latitude and Cartesian projections use a coefficient of 100 in both axes;
        ' other projection types, and no projection, use 1.
        If Me.Projection Is Nothing Then
            CoeffFactor = New MyTriPoint(1, 1)
        ElseIf Me.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Or Me.Projection.TypeCoord = IProjection.TypeCoordonnees.CARTESIENNES Then
            CoeffFactor = New MyTriPoint(100, 100)
        End If


        Me.TreeQuadIndex = New MyQuadTripointIndex(Of IQuadObject)(CoeffFactor, 0, True)
        ' a and b record whether the map and the item were already open, so this method closes
        ' only what it opened and leaves callers' open state as it found it.
        Dim a As Boolean = Me.IsOpenPTS
        If Not a Then
            Me.OpenPTS()
        End If
        For i = 0 To Me.Count - 1
            Dim CItem As MyCarte = Me.Item(i)
            Dim b As Boolean = CItem.IsOpenPTS
            If Not b Then
                CItem.OpenPTS()
            End If
            Me.TreeQuadIndex.Insert(CItem)
            If Not b Then

                CItem.ClosePTS()
            End If
        Next
        If Not a Then
            Me.ClosePTS()
        End If

    End Sub

    ''' <summary>
    ''' IsTreeQuadLoading is set before the thread starts, so a caller checking it right after this
    ''' returns already sees a load in progress.
    ''' </summary>
    Public Overrides Sub LoadAsyncSpatialIndex()

        Dim ta As New System.Threading.Thread(AddressOf Me.ReBuildSpatialIndexAsync)
        Me.IsTreeQuadLoading = True
        ta.Start()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread from LoadAsyncSpatialIndex, or directly when a synchronous build
    ''' is asked for. The new index is filled in a local variable and assigned only at the very end,
    ''' so readers keep the previous TreeQuadIndex, possibly Nothing, until the build completes.
    ''' </summary>
    Public Sub ReBuildSpatialIndexAsync()
        Dim TypeCoord As Parseur.GeoProjections.IProjection.TypeCoordonnees
        Dim CoeffFactor As New MyTriPoint(1, 1)
        If Not Me.Projection Is Nothing Then
            TypeCoord = Me.Projection.TypeCoord
        End If


        If Me.Projection Is Nothing Then
            CoeffFactor = New MyTriPoint(1, 1)
        ElseIf Me.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Or Me.Projection.TypeCoord = IProjection.TypeCoordonnees.CARTESIENNES Then
            CoeffFactor = New MyTriPoint(100, 100)
        End If
        ' The cancel flag is cleared at the start. Setting it to True while the loop runs makes
        ' the next item check abandon the build.
        mLockTreeQuadAsync = False
        Me.IsTreeQuadLoading = True
        Dim SPtI As New MyQuadTripointIndex(Of IQuadObject)(CoeffFactor, 0, True)

        Dim a As Boolean = Me.IsOpenPTS
        If Not a Then
            Me.OpenPTS()
        End If
        For i = 0 To Me.Count - 1
            Try
                Dim CItem As MyCarte = Me.Item(i)
                Dim b As Boolean = CItem.IsOpenPTS
                If Not b Then
                    CItem.OpenPTS()
                End If
                ' On cancel, the open states are restored, the loading flag is dropped and the
                ' partial index is discarded.
                If mLockTreeQuadAsync Then
                    If Not b Then CItem.ClosePTS()
                    If Not a Then Me.ClosePTS()
                    Me.IsTreeQuadLoading = False
                    Exit Sub
                End If
                SPtI.Insert(CItem)
                If Not b Then
                    CItem.ClosePTS()
                End If

            Catch ex As Exception
                ' Any failure on an item abandons the whole build and leaves TreeQuadIndex
                ' untouched.
                If Not a Then Me.ClosePTS()
                Me.IsTreeQuadLoading = False
                Exit Sub
            End Try

        Next
        If Not a Then
            Me.ClosePTS()
        End If
        Me.IsTreeQuadLoading = False
        Me.TreeQuadIndex = SPtI
    End Sub

    ''' <summary>
    ''' With no index yet, this starts a full build unless one is already loading or has been
    ''' cancelled. With an index, it builds a fresh one from only the items inside VisibleReelBounds
    ''' and makes Cs their parent. The child layer list is rebuilt the same way in both cases.
    ''' </summary>
    Public Overrides Sub ReBuildSpatialIndex(ByVal Cs As Selrazo.Carte.Base.Divers.ICarte,
                                             ByVal VisibleReelBounds As Selrazo.Parseur.GeoProjections.MyRectangleF,
                                             ByVal IsAsync As Boolean) Implements Selrazo.Carte.Base.Divers.ICarte.ReBuildSpatialIndex

        If Me.TreeQuadIndex Is Nothing Then

            If Not Me.IsTreeQuadLoading And Not mLockTreeQuadAsync Then
                If IsAsync Then
                    Me.LoadAsyncSpatialIndex()
                Else
                    ' A synchronous build here runs on the caller's thread and also goes through
                    ' the cancel and loading flags.
                    Me.ReBuildSpatialIndexAsync()

                End If

            End If
        Else
            Dim TypeCoord As Parseur.GeoProjections.IProjection.TypeCoordonnees
            Dim CoeffFactor As New MyTriPoint(1, 1)
            If Not Me.Projection Is Nothing Then
                TypeCoord = Me.Projection.TypeCoord
            End If
            If Me.Projection Is Nothing Then
                CoeffFactor = New MyTriPoint(1, 1)
            ElseIf Me.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Or Me.Projection.TypeCoord = IProjection.TypeCoordonnees.CARTESIENNES Then
                CoeffFactor = New MyTriPoint(100, 100)
            End If

            Dim SPtI As New MyQuadTripointIndex(Of IQuadObject)(CoeffFactor, 0, True)

            Dim CartesVisibles As List(Of IQuadObject)

            CartesVisibles = Me.TreeQuadIndex.Query(Of IQuadObject)(VisibleReelBounds)

            Dim a As Boolean = Me.IsOpenPTS
            If Not a Then
                Me.OpenPTS()
            End If
            For i = 0 To CartesVisibles.Count - 1
                Dim CItem As MyCarte = CartesVisibles(i)
                Dim b As Boolean = CItem.IsOpenPTS
                If Not b Then
                    CItem.OpenPTS()
                End If
                CItem.Parent = Cs
                SPtI.Insert(CItem)
                If Not b Then
                    CItem.ClosePTS()
                End If
            Next
            If Not a Then
                Me.ClosePTS()
            End If

            ' Items outside VisibleReelBounds are no longer in the index after this, so later
            ' queries ignore them until a full rebuild.
            Me.TreeQuadIndex = SPtI

        End If
        Me.mListeCouches.ReBuildSpatialIndex(Cs, VisibleReelBounds, IsAsync)
    End Sub

#Region "AsyncCarte"

    ''' <summary>
    ''' Takes the other map's index object itself rather than building one, and passes the same map
    ''' down to the child layers.
    ''' </summary>
    Public Overrides Sub GetTreeQuadIndex(ByVal Cs As MyCartes)
        Me.TreeQuadIndex = Cs.TreeQuadIndex
        Me.mListeCouches.GetTreeQuadIndex(Cs)
    End Sub


#End Region


    ''' <summary>
    ''' Fits the real extent's size into the configured map box while keeping its aspect ratio, then
    ''' centres it there. Both branches compute the same factor, which shrinks or enlarges. For
    ''' example, a 2000x1000 extent in a 500x400 box gives rw=4 and rh=2.5, so cf=0.25. That yields
    ''' 500x250, placed at CarteLeft and CarteTop+75.
    ''' </summary>
    Public Function GetBoundsOuverture() As MyRectangleF

        Dim NewBounds As MyRectangleF = OrigineBounds.Clone

        NewBounds = New MyRectangleF(0, 0, OrigineBounds.Width, OrigineBounds.Height)
        Dim CadreW As Integer = Config.Déclarations.CONFIG.CARTE.CadreWidth
        Dim CadreH As Integer = Config.Déclarations.CONFIG.CARTE.CadreHeight
        Dim rw As Double = NewBounds.Width / Config.Déclarations.CONFIG.CARTE.CarteWidth
        Dim rh As Double = NewBounds.Height / Config.Déclarations.CONFIG.CARTE.CarteHeight
        Dim cf As Double
        If rw > 1 Or rh > 1 Then
            cf = 1 / Math.Max(rw, rh)
        Else
            cf = 1 / Math.Max(rw, rh)
        End If
        NewBounds = New MyRectangleF(NewBounds.X * cf, NewBounds.Y * cf, NewBounds.Width * cf, NewBounds.Height * cf)
        NewBounds = New MyRectangleF(Config.Déclarations.CONFIG.CARTE.CarteLeft + (Config.Déclarations.CONFIG.CARTE.CarteWidth - NewBounds.Width) / 2, Config.Déclarations.CONFIG.CARTE.CarteTop + (Config.Déclarations.CONFIG.CARTE.CarteHeight - NewBounds.Height) / 2, NewBounds.Width, NewBounds.Height)

        Return NewBounds
    End Function

    ''' <summary>
    ''' Sets OrigineBounds to the union of all item bounds, and Bounds to a clone of it, so screen
    ''' and real extents start identical.
    ''' </summary>
    Public Function SetOrigineBounds() As MyRectangleF

        Dim NewBounds As New MyRectangleF

        For i As Integer = 0 To Me.Count - 1
            Dim Carte As MyCarte = Me(i)
            Dim CarteBounds As MyRectangleF = Carte.Bounds

            ' The first item seeds the union even when its bounds are degenerate; after that, only
            ' items with positive width and height enlarge it.
            If NewBounds.Width = 0 And NewBounds.Height = 0 Then
                NewBounds = CarteBounds

            End If
            If CarteBounds.Width > 0 And CarteBounds.Height > 0 Then
                NewBounds = MyRectangleF.Union(NewBounds, CarteBounds)

            End If
        Next
        Me.OrigineBounds = NewBounds
        Me.Bounds = NewBounds.Clone
        Return NewBounds

    End Function

    ''' <summary>
    ''' Moves and resizes the real extent in step with a change of the screen bounds from OldBounds
    ''' to NewBounds. Pixel offsets are scaled by real units per pixel. For example, with an old
    ''' extent 1000 wide over 100 pixels, a screen width of 50 gives NewW=500. Moving the left edge
    ''' 10 pixels right gives NewX = old X + 100.
    ''' </summary>
    Public Sub SetNewOrigineBounds(ByVal OldBounds As MyRectangleF, ByVal NewBounds As MyRectangleF, ByVal OldOriBounds As MyRectangleF)

        Dim NewW As Double = OldOriBounds.Width * (NewBounds.Width / OldBounds.Width)
        Dim NewH As Double = OldOriBounds.Height * (NewBounds.Height / OldBounds.Height)
        ' Y follows the bottom edge with the sign reversed, because the real Y axis points up
        ' while pixels grow downward.
        Dim NewY As Double = OldOriBounds.Y - (NewBounds.Bottom - OldBounds.Bottom) * OldOriBounds.Height / OldBounds.Height
        Dim NewX As Double = OldOriBounds.X - (OldBounds.Left - NewBounds.Left) * OldOriBounds.Width / OldBounds.Width
        Me.OrigineBounds = New MyRectangleF(NewX, NewY, NewW, NewH)

    End Sub

    Public Function GetBoundsAt100Pct() As System.Drawing.Rectangle Implements Selrazo.Carte.Base.Divers.ICarte.GetBoundsAt100Pct
        Return mCadreDessin

    End Function
    ''' <summary>
    ''' Unites the outline of every item into one region. With M, the outlines are mapped by it
    ''' first; without M, the region stays in the paths' own coordinates.
    ''' </summary>
    Public Function GetRegion(Optional ByVal M As Matrix = Nothing) As Drawing.Region

        Dim RgCarte As Drawing.Region = New Drawing.Region()
        RgCarte.MakeEmpty()
        For Each MyItem As MyCarte In Me
            Dim GetRg() As GraphicsPath = MyItem.GetPath

            For Each P As GraphicsPath In GetRg
                ' Each outline is closed, and turned by M, before the union: Mono's regions leave out open outlines and keep
                ' a union of outlines on a grid of whole units (too coarse in map units).
                P.CloseAllFigures()
                If M IsNot Nothing Then P.Transform(M)
                RgCarte.Union(P)
            Next

        Next
        Return RgCarte

    End Function
    ''' <summary>
    ''' GetTransformMatrix maps real coordinates to picture-box pixels, so this gives the map's
    ''' region as drawn.
    ''' </summary>
    Public Function GetRegionPBox() As System.Drawing.Region Implements Selrazo.Carte.Base.Divers.ICarte.GetRegionPBox

        Return Me.GetRegion(Me.GetTransformMatrix)
    End Function

    ''' <summary>
    ''' Real units per pixel horizontally, the ratio of the real width to the drawn width.
    ''' </summary>
    Public Function GetTransformRapportTrait() As Single Implements Selrazo.Carte.Base.Divers.ICarte.GetTransformRapportTrait

        Return Me.OrigineBounds.Width / Me.Bounds.Width

    End Function

    ''' <summary>
    ''' Maps real to pixel coordinates: moves the real origin to 0, flips Y, scales by Bounds over
    ''' OrigineBounds, then places the result at Bounds.X and Bounds.Bottom. For example,
    ''' OrigineBounds (1000,2000,500,250) and Bounds (10,20,100,50) send (1250,2125) to (250,125),
    ''' then (250,-125), then (50,-25), and finally (60,45).
    ''' </summary>
    Public Function GetTransformMatrix() As Drawing2D.Matrix Implements Selrazo.Carte.Base.Divers.ICarte.GetTransformMatrix


        Dim TransformMatrix As New Matrix
        TransformMatrix.Translate(-Me.OrigineBounds.X, -Me.OrigineBounds.Y, Drawing2D.MatrixOrder.Append)
        TransformMatrix.Multiply(New Matrix(1, 0, 0, -1, 0, 0), MatrixOrder.Append)

        TransformMatrix.Scale(Me.Bounds.Width / Me.OrigineBounds.Width, Me.Bounds.Height / Me.OrigineBounds.Height, Drawing2D.MatrixOrder.Append)
        TransformMatrix.Translate(Me.Bounds.X, Me.Bounds.Bottom, Drawing2D.MatrixOrder.Append)
        Return TransformMatrix
    End Function

    ''' <summary>
    ''' Builds the same mapping as GetTransformMatrix as a 3x3 matrix for row vectors [x y 1], with
    ''' the translation in the last row. Because TrNR's corner element is 0, the product's corner is
    ''' 0 until TrD adds both the final translation and the 1 that makes the matrix affine. Row 2
    ''' works out to (Bounds.X - OX*sx, Bounds.Bottom + OY*sy), which matches the GDI+ matrix.
    ''' </summary>
    Public Function GetTransformDotNetMatrix() As Parseur.DotNetMatrix.GeneralMatrix


        Dim TrNR As New Parseur.DotNetMatrix.GeneralMatrix(3, 3)
        TrNR.SetElement(0, 0, 1)
        TrNR.SetElement(0, 1, 0)
        TrNR.SetElement(0, 2, 0)
        TrNR.SetElement(1, 0, 0)
        TrNR.SetElement(1, 1, 1)
        TrNR.SetElement(1, 2, 0)
        TrNR.SetElement(2, 0, -Me.OrigineBounds.X)
        TrNR.SetElement(2, 1, -Me.OrigineBounds.Y)
        TrNR.SetElement(2, 2, 0)

        Dim TrYY As New Parseur.DotNetMatrix.GeneralMatrix(3, 3)
        TrYY.SetElement(0, 0, 1)
        TrYY.SetElement(0, 1, 0)
        TrYY.SetElement(0, 2, 0)
        TrYY.SetElement(1, 0, 0)
        TrYY.SetElement(1, 1, -1)
        TrYY.SetElement(1, 2, 0)
        TrYY.SetElement(2, 0, 0)
        TrYY.SetElement(2, 1, 0)
        TrYY.SetElement(2, 2, 1)

        Dim TrR As New Parseur.DotNetMatrix.GeneralMatrix(3, 3)
        TrR.SetElement(0, 0, Me.Bounds.Width / Me.OrigineBounds.Width)
        TrR.SetElement(0, 1, 0)
        TrR.SetElement(0, 2, 0)
        TrR.SetElement(1, 0, 0)
        TrR.SetElement(1, 1, Me.Bounds.Height / Me.OrigineBounds.Height)
        TrR.SetElement(1, 2, 0)
        TrR.SetElement(2, 0, 0)
        TrR.SetElement(2, 1, 0)
        TrR.SetElement(2, 2, 1)

        Dim TrD As New Parseur.DotNetMatrix.GeneralMatrix(3, 3)
        TrD.SetElement(0, 0, 0)
        TrD.SetElement(0, 1, 0)
        TrD.SetElement(0, 2, 0)
        TrD.SetElement(1, 0, 0)
        TrD.SetElement(1, 1, 0)
        TrD.SetElement(1, 2, 0)
        TrD.SetElement(2, 0, Me.Bounds.X)
        TrD.SetElement(2, 1, Me.Bounds.Bottom)
        TrD.SetElement(2, 2, 1)

        Dim Tr As Parseur.DotNetMatrix.GeneralMatrix
        Dim MatBak As New Matrix
        MatBak.Translate(-Me.OrigineBounds.X, -Me.OrigineBounds.Y, Drawing2D.MatrixOrder.Append)

        Tr = TrNR.Multiply(TrYY)
        Tr = Tr.Multiply(TrR)
        Tr = Tr.Add(TrD)

        Return Tr

    End Function


    Public Function GetTransformMatrix(ByVal BoundsDest As MyRectangleF) As Drawing2D.Matrix

        Dim TransformMatrix As New Matrix
        TransformMatrix.Translate(-Me.OrigineBounds.X, -Me.OrigineBounds.Y, Drawing2D.MatrixOrder.Append)
        TransformMatrix.Multiply(New Matrix(1, 0, 0, -1, 0, 0), MatrixOrder.Append)

        TransformMatrix.Scale(BoundsDest.Width / Me.OrigineBounds.Width, BoundsDest.Height / Me.OrigineBounds.Height, Drawing2D.MatrixOrder.Append)
        TransformMatrix.Translate(BoundsDest.X, BoundsDest.Bottom, Drawing2D.MatrixOrder.Append)
        Return TransformMatrix


    End Function

    Public Function GetPCTFromReelCoordonnees(ByVal Pt As MyTriPoint) As MyTriPoint


        Return GetPCTFromReelCoordonnees(Pt.X, Pt.Y)

    End Function

    ''' <summary>
    ''' Gives the point's position as fractions of the real extent, with x measured from the left
    ''' and y measured down from Bottom. For example, (1250,2125) in (1000,2000,500,250), with
    ''' Bottom = Y + Height = 2250, gives (0.5,0.5).
    ''' </summary>
    Public Function GetPCTFromReelCoordonnees(ByVal x As Double, ByVal y As Double) As MyTriPoint

        Dim px As Double = (x - Me.OrigineBounds.Left) / Me.OrigineBounds.Width
        Dim py As Double = -(y - Me.OrigineBounds.Bottom) / Me.OrigineBounds.Height
        Return New MyTriPoint(px, py)

    End Function
    Public Function GetReelCoordonneesFromPTPBox(ByVal x As Integer, ByVal y As Integer) As MyTriPoint Implements Selrazo.Carte.Base.Divers.ICarte.GetReelCoordonneesFromPTPBox

        Return GetReelCoordonneesFromPTPBox(CType(x, Double), CType(y, Double))

    End Function

    Public Function GetReelCoordonneesFromPTPBox(ByVal Pt As Drawing.PointF) As MyTriPoint Implements Selrazo.Carte.Base.Divers.ICarte.GetReelCoordonneesFromPTPBox
        Return GetReelCoordonneesFromPTPBox(CType(Pt.X, Double), CType(Pt.Y, Double))

    End Function

    ''' <summary>
    ''' Inverts the real-to-pixel matrix. It applies the inverse's 2x2 linear part and then adds the
    ''' inverse's translation row.
    ''' </summary>
    Public Function GetReelCoordonneesFromPTPBox(ByVal x As Double, ByVal y As Double) As MyTriPoint Implements Selrazo.Carte.Base.Divers.ICarte.GetReelCoordonneesFromPTPBox

        Dim TrN As Parseur.DotNetMatrix.GeneralMatrix = Me.GetTransformDotNetMatrix
        Dim TrNI As Parseur.DotNetMatrix.GeneralMatrix = TrN.Inverse


        Dim XO As Double = TrNI.GetElement(2, 0)
        Dim YO As Double = TrNI.GetElement(2, 1)
        ' The linear part is diagonal (sx, -sy), so multiplying it by a column vector gives the
        ' same as the row-vector form. With the example in GetTransformMatrix, the inverse is
        ' diag(5,-5) plus (950,2350), and (60,45) maps back to (1250,2125).
        Dim TrNII As Parseur.DotNetMatrix.GeneralMatrix = TrNI.GetMatrix(0, 1, 0, 1)

        Dim Pts As New Selrazo.Parseur.DotNetMatrix.GeneralMatrix(2, 1)
        Pts.SetElement(0, 0, x)
        Pts.SetElement(1, 0, y)

        Dim PtsRef As Parseur.DotNetMatrix.GeneralMatrix = TrNII.Multiply(Pts)

        Return New MyTriPoint(PtsRef.GetElement(0, 0) + XO, PtsRef.GetElement(1, 0) + YO)

    End Function

    ''' <summary>
    ''' Direct form of GetTransformMatrix for one point: OrigineBounds.Bottom lands on Bounds.Top.
    ''' With the same example, (1250,2125) gives x = 10+250*0.2 = 60 and y = 20+125*0.2 = 45.
    ''' </summary>
    Public Function GetPTPBoxFromReelCoordonnees(ByVal Pt As MyTriPoint) As PointF Implements Selrazo.Carte.Base.Divers.ICarte.GetPTPBoxFromReelCoordonnees

        Dim ptX As Double = Me.Bounds.Left + (Pt.X - Me.OrigineBounds.Left) * Me.Bounds.Width / Me.OrigineBounds.Width

        Dim ptY As Double = Me.Bounds.Top - (Pt.Y - Me.OrigineBounds.Bottom) * Me.Bounds.Height / Me.OrigineBounds.Height

        Dim PPBOx As New PointF(ptX, ptY)
        Return PPBOx

    End Function

    ''' <summary>
    ''' Every point of P goes into a single polygon, so subpath breaks and curve point types in P
    ''' are not kept.
    ''' </summary>
    Public Function GetPTPBoxPathFromReelCoordonnees(ByVal P As GraphicsPath) As GraphicsPath
        Dim Pts(P.PathPoints.Length - 1) As PointF
        For i As Integer = 0 To P.PathPoints.Length - 1
            Pts(i) = Me.GetPTPBoxFromReelCoordonnees(New MyTriPoint(P.PathPoints(i)))
        Next
        Dim PPBOx As New GraphicsPath
        PPBOx.AddPolygon(Pts)
        Return PPBOx

    End Function

    Public Function GetBoundsPBoxFromReelCoordonnees(ByVal R As MyRectangleF) As RectangleF Implements Selrazo.Carte.Base.Divers.ICarte.GetBoundsPBoxFromReelCoordonnees

        Dim p1 As New MyTriPoint(R.X, R.Y)
        Dim p2 As New MyTriPoint(R.X + R.Width, R.Y + R.Height)
        Dim P1PB As PointF = Me.GetPTPBoxFromReelCoordonnees(p1)
        Dim P2PB As PointF = Me.GetPTPBoxFromReelCoordonnees(p2)

        ' The Y flip puts the second corner above the first on screen, so the rectangle is rebuilt
        ' from Min and Abs.
        Dim PPBOx As New RectangleF(Math.Min(P1PB.X, P2PB.X), Math.Min(P1PB.Y, P2PB.Y), Math.Abs(P1PB.X - P2PB.X), Math.Abs(P1PB.Y - P2PB.Y))
        Return PPBOx

    End Function

    ''' <summary>
    ''' The inverse of GetBoundsPBoxFromReelCoordonnees: the rectangle drawn on the picture box, in
    ''' real coordinates. The Y flip swaps the corners, hence Min and Abs.
    ''' </summary>
    Public Function GetReelBoundsFromPTPBox(ByVal R As RectangleF) As MyRectangleF Implements Selrazo.Carte.Base.Divers.ICarte.GetReelBoundsFromPTPBox
        Dim P1 As MyTriPoint = Me.GetReelCoordonneesFromPTPBox(CType(R.Left, Double), CType(R.Top, Double))
        Dim P2 As MyTriPoint = Me.GetReelCoordonneesFromPTPBox(CType(R.Right, Double), CType(R.Bottom, Double))
        Return New MyRectangleF(Math.Min(P1.X, P2.X), Math.Min(P1.Y, P2.Y), Math.Abs(P1.X - P2.X), Math.Abs(P1.Y - P2.Y))
    End Function

    ''' <summary>
    ''' Builds a map with no items whose projection is set to decimal degrees and
    ''' longitude/latitude. Its real extent comes from projecting the points of ROrigineBounds from
    ''' ProjSoucre into that projection and taking their bounds. Screen bounds start equal to the
    ''' real extent, and its raster layer is bound to it with tile type T.
    ''' </summary>
    Public Function GetCarteMercator(ByVal ROrigineBounds As MyRectangleF, ByVal ProjSoucre As IProjection, ByVal T As MyOpenStreetMap.TileTypeEnum) As ICarte Implements Selrazo.Carte.Base.Divers.ICarte.GetCarteMercator
        Dim MercatorCarte As New MyCartes
        MercatorCarte.Projection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1019).Clone
        MercatorCarte.Projection.AngleUnite = IProjection.UniteAngle.DEGRESDECIMAUX
        MercatorCarte.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

        MercatorCarte.OrigineBounds = ROrigineBounds.Clone.ToMyTripointArray.GetTransfromProjection(ProjSoucre, MercatorCarte.Projection).Bounds
        MercatorCarte.Bounds = MercatorCarte.OrigineBounds.Clone
        MercatorCarte.mOpenRaster.SetParentCarte(MercatorCarte)
        MercatorCarte.mOpenRaster.ActiveUnique(T)
        Return MercatorCarte

    End Function
#Region " Operations sur les Cartes et les couches "

#Region "Rapport et AjusteCadre"


    ''' <summary>
    ''' AjusterRapport and ReplaceALOrigine follow the same pattern: the SansRedraw step, then a
    ''' redraw sized to the control, then an invalidate of the picture box.
    ''' </summary>
    Public Sub AjusterRapport()

        Me.AjusterRapportSansRedraw()
        Me.ReDrawMovable(Me.CarteControl.Width, Me.CarteControl.Height, True, False)
        Me.CarteControl.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Moves the bounds to 0,0, scales them by the factor that makes the larger of the two size
    ''' ratios fit mCadreDessin, then moves them to the frame's corner and centres them in the
    ''' leftover space. For example, 800x400 bounds in a 400x400 frame at (20,30) give rw=2 and
    ''' cf=0.5. The result is 400x200 placed at (20,30) and then shifted by (0,100).
    ''' </summary>
    Public Overloads Sub AjusteCarteTailleCadre() Implements Selrazo.Carte.Base.Divers.ICarte.AjusteCarteTailleCadre
        Me.ReplaceALOrigineSansRedraw()

        Dim NewBounds As MyRectangleF = Me.Bounds
        Dim rw As Double = NewBounds.Width / mCadreDessin.Width
        Dim rh As Double = NewBounds.Height / mCadreDessin.Height
        Dim cf As Double
        If rw > 1 Or rh > 1 Then
            cf = 1 / Math.Max(rw, rh)
        Else
            cf = 1 / Math.Max(rw, rh)

        End If
        Me.ChangeRapportSansRedraw(cf, False, False)
        Me.TranslateSansRedraw(CType(mCadreDessin.Left, Double), CType(mCadreDessin.Top, Double))
        NewBounds = Me.Bounds
        Me.TranslateSansRedraw((mCadreDessin.Width - NewBounds.Width) / 2, (mCadreDessin.Height - NewBounds.Height) / 2)

    End Sub


    Public Overloads Sub AjusterRapportSansRedraw() Implements Selrazo.Carte.Base.Divers.ICarte.AjusterRapportSansRedraw
        Me.ReplaceALOrigineSansRedraw()

        Dim NewBounds As MyRectangleF = Me.Bounds
        ' ReplaceALOrigineSansRedraw has just set X and Y to 0, so rw and rh reduce to the width
        ' and height ratios against the frame.
        Dim rw As Double = NewBounds.X + NewBounds.Width / mCadreDessin.Width
        Dim rh As Double = NewBounds.Y + NewBounds.Height / mCadreDessin.Height
        Dim cf As Double
        If rw > 1 Or rh > 1 Then
            cf = 1 / Math.Max(rw, rh)
        Else
            cf = 1 / Math.Max(rw, rh)

        End If
        ' Unlike AjusteCarteTailleCadre, the fitted bounds stay at the frame's corner without
        ' centring, and ZoomFactor is reset to 1 after the scale has multiplied it.
        Me.ChangeRapportSansRedraw(cf, False, False)
        Me.TranslateSansRedraw(CType(Me.mCadreDessin.X, Double), CType(Me.mCadreDessin.Y, Double))
        Me.ZoomFactor = 1
    End Sub

    Public Sub ReplaceALOrigine()

        Me.ReplaceALOrigineSansRedraw()
        Me.ReDrawMovable(Me.CarteControl.Width, Me.CarteControl.Height, True, False)
        Me.CarteControl.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Keeps the drawn size and moves its corner to the picture-box origin, which the fitting
    ''' methods rely on before scaling about 0,0.
    ''' </summary>
    Public Sub ReplaceALOrigineSansRedraw()
        Me.Bounds = New MyRectangleF(0, 0, Me.Bounds.Width, Me.Bounds.Height)
    End Sub
    ''' <summary>
    ''' Flips each item's points within W by H. Item bounds change as a result, so the real extent
    ''' is recomputed before redrawing.
    ''' </summary>
    Public Sub RetourneCarte(ByVal W As Integer, ByVal H As Integer)


        For Each Carte As MyCarte In Me
            Carte.mPts.RetourneCarte(W, H)

        Next
        Me.SetOrigineBounds()
        Me.ReDraw()
        Me.CarteControl.P.Invalidate()


    End Sub

    ''' <summary>
    ''' Scales the map's screen bounds and its zoom by R about the picture box origin; WithObjects
    ''' also scales the objects placed on the map, WithCadreDessin the drawing frame.
    ''' </summary>
    Public Sub ChangeRapportSansRedraw(ByVal R As Double, ByVal WithObjects As Boolean, ByVal WithCadreDessin As Boolean) Implements Selrazo.Carte.Base.Divers.ICarte.ChangeRapportSansRedraw
        Me.Bounds = New MyRectangleF(Me.Bounds.X * R, Me.Bounds.Y * R, Me.Bounds.Width * R, Me.Bounds.Height * R)
        Me.ZoomFactor *= R
        If WithObjects Then Me.ChangeRapportObjects(R)
        ' CInt rounds each edge to the nearest whole pixel (half to even), so repeated scaling of
        ' the frame can drift by a pixel.
        If WithCadreDessin Then mCadreDessin = New Rectangle(CInt(mCadreDessin.X * R), CInt(mCadreDessin.Y * R), CInt(mCadreDessin.Width * R), CInt(mCadreDessin.Height * R))
    End Sub

    Public Overloads Sub ChangeRapport(ByVal R As Double, ByVal WithObjects As Boolean, ByVal WithCadreDessin As Boolean)
        Me.ChangeRapportSansRedraw(R, WithObjects, WithCadreDessin)
        Me.ReDrawMovable(Me.CarteControl.Width, Me.CarteControl.Height, True, False)
        Me.CarteControl.P.Invalidate()
    End Sub


#End Region

#End Region
End Class
End Namespace
