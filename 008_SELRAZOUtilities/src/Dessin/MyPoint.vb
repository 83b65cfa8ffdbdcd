' Models a drawable shape as a list of 3D points (mOp) with a curve tension, a scale factor, a
' zone text, a centre and an exclusion flag, and turns it into GDI+ paths: two points give an
' axis-aligned rectangle, more give a polyline or a cardinal curve. Transform methods rewrite mOp
' in place, bounds are recomputed from mOp on every GetBounds call, and the centre changes only
' when CalculCentre runs. MyPuces is a lazily created MyInstanceFactory whose entries it can
' render into 48×48 preview bitmaps.
#Region "Imports"

Imports System.Drawing

Imports Selrazo.Utilities.XMLManagement
Imports Selrazo.Utilities.Serialisation
Imports Selrazo.Config
Imports System.Drawing.Drawing2D
Imports Selrazo.Parseur.GeoProjections
Imports System.Runtime.Serialization


#End Region

Namespace Dessin

    <Serializable()>
    Public Class MyPoint
        Implements ICloneable, IDisposable, ISerializable

#Region "Déclarations"

        ''' <summary>
        ''' Copied as-is by both clone methods and otherwise not read in this class.
        ''' </summary>
        Public mZone As String
        ''' <summary>
        ''' Zero draws straight segments; any other value is passed to AddCurve as the spline
        ''' tension.
        ''' </summary>
        Public mTension As Single = 0.0F
        ''' <summary>
        ''' Records the last factor given to ChangeRapport, not the product of all factors applied.
        ''' </summary>
        Public mRapport As Single = 1.0F
        Public mOp As MyTriPointArray

        ''' <summary>
        ''' Stale after any point edit until CalculCentre runs, either directly or through AddPoint
        ''' with IsCalculeCentre set.
        ''' </summary>
        Public Center As New MyTriPoint
        Public IsExclude As Boolean = False

#End Region

#Region "Methods"

        Public Function GetDrawablePaths(ByVal R As MyRectangleF) As GraphicsPath

            Dim boundsF = GetBounds()

            ' Shapes no larger than four times the view are drawn whole without clipping, e.g. a
            ' 100×100 view allows up to 40000, so 150×200 = 30000 returns the full path.
            If boundsF.Width * boundsF.Height <= 4 * R.Width * R.Height Then
                Return GetPath()
            Else
                If R.Contains(boundsF) Then Return GetPath()
                If R.IntersectWith(boundsF) Then
                    ' Only large shapes that cross the view edge pay for the intersection; the
                    ' clipped points then follow the same rectangle/line/curve rule as GetPath.
                    Dim o = Selrazo.Parseur.GeoProjections.MyIntersection.Intersect(mOp, R)
                    Dim g As New GraphicsPath
                    If o IsNot Nothing Then
                        If o.Length = 2 Then
                            Dim pt1 = o.Item(0)
                            Dim pt2 = o.Item(1)
                            g.AddRectangle(New RectangleF(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Abs(pt1.X - pt2.X), Math.Abs(pt1.Y - pt2.Y)))
                        Else
                            If mTension = 0.0F Then
                                g.AddLines(o.ToTableauPointf)
                            Else
                                g.AddCurve(o.ToTableauPointf, mTension)
                            End If
                        End If
                    End If
                    Return g
                End If
            End If
            ' A large shape that neither lies inside nor crosses the view yields an empty path.
            Return New GraphicsPath
        End Function

        Public Function IsBoundsOK() As Boolean

            ' Each GetBounds call recomputes the bounds from all points, so this runs the
            ' computation twice.
            If GetBounds.Width > 0 And GetBounds.Height > 0 Then
                Return True
            Else
                Return False
            End If

        End Function

        Public Function HasLowBounds() As Boolean

            ' The same under-1 threshold makes GetPath return an empty path.
            If GetBounds.Width < 1 Or GetBounds.Height < 1 Then
                Return True
            Else
                Return False
            End If

        End Function

        Public Function GetLowBounds() As Double

            Return Math.Min(GetBounds.Width, GetBounds.Height)

        End Function

        Public Function GetPath() As GraphicsPath

            Dim p As GraphicsPath

            ' Degenerate shapes narrower or shorter than one unit produce an empty but valid path,
            ' so callers can always dispose or test it.
            If GetBounds.Width < 1 Or GetBounds.Height < 1 Then Return New GraphicsPath

            p = New GraphicsPath
            If mOp.Length = 2 Then
                Dim pt1 = mOp(0)
                Dim pt2 = mOp(1)
                ' The two points are opposite corners, e.g. (10,40) and (30,20) give X=10, Y=20,
                ' width 20, height 20.
                p.AddRectangle(New RectangleF(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Abs(pt1.X - pt2.X), Math.Abs(pt1.Y - pt2.Y)))
            Else
                If mTension = 0.0F Then
                    p.AddLines(mOp.ToTableauPointf)
                Else
                    p.AddCurve(mOp.ToTableauPointf, mTension)
                End If
            End If
            Return p

        End Function

        ''' <summary>
        ''' Builds a fresh path on each call and tests the point against its filled interior; it
        ''' returns False when the point falls outside.
        ''' </summary>
        Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As Boolean

            Dim p As GraphicsPath

            p = GetPath()
            If p.IsVisible(x, y) Then
                p.Dispose()
                Return True
            End If
            p.Dispose()

        End Function

        Public Sub ChangeRapport(ByVal R As Double)

            ' Scaling multiplies X, Y and Z and builds on the current coordinates, so two calls
            ' with 2 scale the points by 4 while mRapport reads 2.
            mRapport = R
            For i As Integer = 0 To mOp.Length - 1
                mOp(i) = New MyTriPoint(mOp(i).X * R, mOp(i).Y * R, mOp(i).Z * R)
            Next

        End Sub

        ''' <summary>
        ''' Moves only X and Y; Z is kept.
        ''' </summary>
        Public Sub Translate(ByVal x As Double, ByVal y As Double)

            For i As Integer = 0 To mOp.Length - 1
                mOp(i) = New MyTriPoint(mOp(i).X + x, mOp(i).Y + y, mOp(i).Z)
            Next


        End Sub

        Public Sub Translate(ByVal x As Double, ByVal y As Double, ByVal z As Double)

            For i As Integer = 0 To mOp.Length - 1
                mOp(i) = New MyTriPoint(mOp(i).X + x, mOp(i).Y + y, mOp(i).Z + z)
            Next


        End Sub

        ''' <summary>
        ''' Integer overload with the same formulas as the Double one; VB's / operator divides in
        ''' floating point, so W/2 is not truncated for odd widths.
        ''' </summary>
        Public Sub Rotate(ByVal R As Fonctions.TypeRotation, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer)

            For i As Integer = 0 To mOp.Length - 1

                Select Case R
                    Case Fonctions.TypeRotation.Flip90
                        ' Maps x to W/2 + (y − H/2) and y to H/2 + (x − W/2), e.g. W=100, H=50,
                        ' point (10,5) becomes (30,−15).
                        mOp(i) = New MyTriPoint(W / 2 + ((mOp.Item(i).Y) - H / 2), H / 2 + (mOp.Item(i).X - W / 2), mOp.Item(i).Z)
                    Case Fonctions.TypeRotation.Flip180
                        mOp(i) = New MyTriPoint(W - mOp.Item(i).X, H - mOp.Item(i).Y, mOp.Item(i).Z)
                    Case Fonctions.TypeRotation.Flip270
                    Case Fonctions.TypeRotation.ReflectionVerticale
                        mOp(i) = New MyTriPoint(mOp.Item(i).X, H - (mOp.Item(i).Y), mOp.Item(i).Z)
                    Case Fonctions.TypeRotation.ReflectionHorizontale
                        mOp(i) = New MyTriPoint(W - mOp.Item(i).X, mOp.Item(i).Y, mOp.Item(i).Z)
                    Case Fonctions.TypeRotation.RetourneY
                        ' Mirrors about the horizontal line at Y + H/2, e.g. Y=10, H=20, y=12
                        ' gives 28.
                        mOp(i) = New MyTriPoint(mOp.Item(i).X, (Y + H) - (mOp.Item(i).Y - Y), mOp.Item(i).Z)
                End Select

            Next

        End Sub

        ''' <summary>
        ''' Every case keeps Z unchanged; Flip180 and both reflections measure from 0 to W or H, and
        ''' only RetourneY uses the Y offset.
        ''' </summary>
        Public Sub Rotate(ByVal R As Fonctions.TypeRotation, ByVal X As Double, ByVal Y As Double, ByVal W As Double, ByVal H As Double)

            For i As Integer = 0 To mOp.Length - 1


                Select Case R
                    Case Fonctions.TypeRotation.Flip90
                        mOp(i) = New MyTriPoint(W / 2 + ((mOp.Item(i).Y) - H / 2), H / 2 + (mOp.Item(i).X - W / 2), mOp.Item(i).Z)
                    Case Fonctions.TypeRotation.Flip180
                        mOp(i) = New MyTriPoint(W - mOp.Item(i).X, H - mOp.Item(i).Y, mOp.Item(i).Z)
                    Case Fonctions.TypeRotation.Flip270
                    Case Fonctions.TypeRotation.ReflectionVerticale
                        mOp(i) = New MyTriPoint(mOp.Item(i).X, H - (mOp.Item(i).Y), mOp.Item(i).Z)
                    Case Fonctions.TypeRotation.ReflectionHorizontale
                        mOp(i) = New MyTriPoint(W - mOp.Item(i).X, mOp.Item(i).Y, mOp.Item(i).Z)
                    Case Fonctions.TypeRotation.RetourneY
                        mOp(i) = New MyTriPoint(mOp.Item(i).X, Y + H - (mOp.Item(i).Y - Y), mOp.Item(i).Z)
                End Select

            Next

        End Sub

        Public Sub Projection(ByVal P As MyProjectionTransform)

            For i As Integer = 0 To mOp.Length - 1
                mOp(i) = P.Transform(mOp(i))
            Next

        End Sub

        ''' <summary>
        ''' Converts the shape's bounds relative to the given rectangle; a shape without points
        ''' gives a new default rectangle.
        ''' </summary>
        Friend Function GetBoundsFromPCT(ByVal Bounds As MyRectangleF) As MyRectangleF

            If mOp IsNot Nothing Then
                GetBoundsFromPCT = mOp.GetBoundsFromPCT(Bounds)
            Else
                GetBoundsFromPCT = New MyRectangleF
            End If

        End Function

        Friend Function GetBounds() As MyRectangleF

            If mOp IsNot Nothing Then
                ' Bounds are not cached across edits, so this is always current but costs one pass
                ' over the points per call.
                mOp.CalculBounds()
                Return mOp.Bounds
            End If
            Return New MyRectangleF
        End Function

        ''' <summary>
        ''' Fills the region from this shape's path and tests the other shape's path against it.
        ''' </summary>
        Public Function IsInclude(ByVal Pt As MyPoint) As Boolean
            'methode temporaire, a definir si pointage d'un objet avec souris (voir si reponse rapide !!!)

            Dim rgn As Region
            Dim p As GraphicsPath

            p = Me.GetPath
            rgn = New Region(p)
            p.Dispose()
            p = Pt.GetPath

            ' The exclusion flags block the test only when both shapes are marked excluded.
            Dim result As Boolean = (Not Me.IsExclude Or Not Pt.IsExclude) AndAlso Divers.MyIntersection.IsInclus(rgn, p)
            rgn.Dispose()
            p.Dispose()
            Return result

        End Function

        ''' <summary>
        ''' Overload that builds a 2D point and forwards; Index is not used by the shown code.
        ''' </summary>
        Public Sub AddPointSansRedim(ByVal x As Double, ByVal y As Double, ByVal Index As Integer, ByVal IsCalculeCentre As Boolean)
            AddPointSansRedim(New MyTriPoint(x, y), Index, IsCalculeCentre)

        End Sub

        Public Sub AddPointSansRedim(ByVal Pt As MyTriPoint, ByVal Index As Integer, ByVal IsCalculeCentre As Boolean)

            ' The point list is created lazily on the first add, so a new MyPoint has no list
            ' until then.
            If mOp Is Nothing Then mOp = New MyTriPointArray
            mOp.AddSansBounds(Pt)
            If IsCalculeCentre Then CalculCentre()

        End Sub

        Public Sub AddPoint(ByVal x As Double, ByVal y As Double, ByVal IsCalculeCentre As Boolean)
            AddPoint(New MyTriPoint(x, y), IsCalculeCentre)
        End Sub

        Public Sub AddPoint(ByVal Pt As MyTriPoint, ByVal IsCalculeCentre As Boolean)

            If mOp Is Nothing Then mOp = New MyTriPointArray
            mOp.AddSansBounds(Pt)
            If IsCalculeCentre Then CalculCentre()

        End Sub

        ''' <summary>
        ''' Quietly does nothing for a shape with no list or no points, leaving Center as it was.
        ''' </summary>
        Friend Sub CalculCentre()

            If mOp Is Nothing Then Exit Sub
            If mOp.Length = 0 Then Exit Sub

            mOp.CalculBounds()
            mOp.CalculCentroidArea()
            ' Center receives a clone of the centroid, so later point edits do not move it.
            Center = CType(mOp.Centroid.Clone(), MyTriPoint)

        End Sub

        ''' <summary>
        ''' Needs StartIndex ≥ 1; compares point StartIndex with each earlier point, walking back to
        ''' 0, and strict &lt; keeps the highest index on ties.
        ''' </summary>
        Public Sub MinDistance(ByVal StartIndex As Integer, ByRef MinD As Double, ByRef MinIndex As Integer)

            Dim dist As Single

            MinD = Me.Distance(mOp(StartIndex), mOp(StartIndex - 1))
            MinIndex = StartIndex - 1
            For i As Integer = StartIndex - 2 To 0 Step -1
                dist = Me.Distance(mOp(StartIndex), mOp(i))
                If dist < MinD Then
                    MinD = dist
                    MinIndex = i
                End If
            Next

        End Sub

        ''' <summary>
        ''' Plain 2D Euclidean distance; Z is ignored.
        ''' </summary>
        Public Function Distance(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double

            Dim d As Single

            d = ((Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2)
            Return Math.Sqrt(d)

        End Function

        Public Sub Remove(ByVal Index As Integer)

            If mOp Is Nothing Then Exit Sub
            ' Indexes at or past the end are ignored instead of raising.
            If Index < mOp.Length Then CType(mOp, ArrayList).RemoveAt(Index)

        End Sub

        ''' <summary>
        ''' Copies the fields, then rebuilds each point through GetPointFromPCT with the given
        ''' rectangle; Center is copied from the source and not recomputed from the new points.
        ''' </summary>
        Friend Function CloneFromPCT(ByVal Bounds As MyRectangleF) As MyPoint

            Dim c As New Selrazo.Utilities.Dessin.MyPoint

            c.mZone = mZone
            c.mTension = mTension
            c.mRapport = mRapport
            c.Center = Center
            c.IsExclude = IsExclude
            If mOp IsNot Nothing Then
                For i As Integer = 0 To mOp.Length - 1
                    ' False skips a centroid pass per point; bounds and centroid are computed once
                    ' after the loop.
                    c.AddPoint(mOp(i).GetPointFromPCT(Bounds), False)
                Next
                c.mOp.CalculBounds()
                c.mOp.CalculCentroidArea()
            End If
            Return c

        End Function

        Public Function Clone() As Object Implements ICloneable.Clone

            Dim c As New Selrazo.Utilities.Dessin.MyPoint

            c.mZone = mZone
            c.mTension = mTension
            c.mRapport = mRapport
            c.Center = Center
            c.IsExclude = IsExclude
            If mOp IsNot Nothing Then
                ' A source without points gives a clone whose mOp stays Nothing.
                c.mOp = mOp.Clone()
            End If
            Return c

        End Function

        Public Sub Dispose() Implements System.IDisposable.Dispose

            ' After this GetBounds returns an empty rectangle and the point-editing methods
            ' recreate or need a new list.
            If mOp IsNot Nothing Then mOp.Clear()
            mOp = Nothing

        End Sub

#End Region

#Region "Constructeur"

        Public Sub New()
            MyBase.New()
        End Sub

#End Region

#Region "Serialisation"

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            ' Chaining to New first applies the field defaults (tension 0, scale 1, a fresh
            ' Center) before the serialiser fills the values.
            Me.New()
            MySerialiseur.SetValues(Me, info)

        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

            MySerialiseur.GetValues(Me, info)

        End Sub

#End Region

    End Class

    Public Class MyPuces
        Inherits MyInstanceFactory

        ''' <summary>
        ''' Backs the lazily created single instance returned by Instance.
        ''' </summary>
        Private Shared mInstance As MyPuces = Nothing

#Region "Properties"

        Public Shared ReadOnly Property Instance() As MyInstanceFactory
            Get

                If mInstance Is Nothing Then
                    mInstance = New MyPuces
                    ' Load runs only on first access; later calls reuse the same loaded instance.
                    mInstance.Load()
                End If
                Return mInstance
            End Get
        End Property

#End Region

#Region "Methods"

        Public Overrides Sub ReloadDependencies()

            ' Loads the SchemaPuces factory that this factory's entries depend on.
            MyInstanceFactory.Instance(TypeXMLObject.SchemaPuces).Load()

        End Sub

        ''' <summary>
        ''' With Reinit, rebuilds Images in iteration order, one 48×48 bitmap per entry with a gray
        ''' border and the entry drawn at the centre (24,24); the names list is returned either way.
        ''' </summary>
        Public Overrides Function GetListe(ByVal Reinit As Boolean) As System.Collections.Generic.List(Of String)

            'crée les images
            Dim bmp As Bitmap
            Dim g As Graphics

            If Reinit Then
                Images = New System.Collections.Generic.List(Of Bitmap)

                For Each kvp In Me
                    bmp = New Bitmap(48, 48)
                    g = Graphics.FromImage(bmp)
                    g.DrawRectangle(Pens.Gray, New Rectangle(0, 0, 48, 48))
                    kvp.Value.Draw(g, 24, 24)
                    ' Only the Graphics is disposed here; the bitmap stays alive inside Images.
                    g.Dispose()
                    Images.Add(bmp)
                Next
            End If
            Return Me.ToStrings

        End Function

        Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
            Get
                Return MyInstanceFactory.TypeXMLObject.Puce
            End Get
        End Property

        Public Overrides ReadOnly Property Root() As String
            Get
                ' Root element name of the stored data.
                Return "Puces"
            End Get
        End Property

        Public Overrides ReadOnly Property Navigation() As String
            Get
                ' Element path from the root to each entry.
                Return "Puces/Puce"
            End Get
        End Property

        Public Overrides ReadOnly Property Fichier() As String
            Get
                Return "Puces"
            End Get
        End Property

#End Region

    End Class

End Namespace
