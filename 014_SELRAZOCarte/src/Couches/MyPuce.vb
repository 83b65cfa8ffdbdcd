' Defines a map-layer polygon item and a marker item. The polygon keeps its rings in mPts. Items
' drawn by hand (IsDessine) keep their points in memory. Other items load the points from the
' parent's shape source in OpenPTS and release them, with any cached paths, in ClosePTS, so
' callers bracket point use with those two calls. From the rings the polygon builds GDI+ paths and
' regions, hit-tests, transforms, merges with another polygon and paints fill, border and icon.
' MyPuce wraps a drawing marker, and its XML, clipboard, drawing and serialization all pass
' through that wrapped mPuce.
Imports Selrazo.Utilities.Dessin
Imports System.Xml.XPath
Imports System.Runtime.Serialization
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Parseur.GeoProjections


Namespace Couches
Partial Public Class MyPolygone
    Inherits MyCoucheItemFactory

    ''' <summary>
    ''' Rings of the polygon; each MyPoint carries an mOp point array, an IsExclude flag and an
    ''' mZone label; for file-backed items OpenPTS replaces this list and ClosePTS disposes it.
    ''' </summary>
    Public mPts As New Base.MyPoints()
    ''' <summary>
    ''' Path cache filled by OpenPath and released by ClosePTS and Dispose.
    ''' </summary>
    Public mPath() As Drawing2D.GraphicsPath

#Region " Initialisation "
    Public Enum TypePolygone
        Rectangle
        Ellipse
        Polygone
        Courbe
    End Enum
    Public mType As TypePolygone = TypePolygone.Polygone
#End Region


    ''' <summary>
    ''' Default look: interior neither filled nor graded, and an orange-red border two units wide.
    ''' </summary>
    Public Sub New()

        Back = New Selrazo.Utilities.Dessin.MyBackground(False)
        Back.Interieur.IsBack = False

        Back.Interieur.IsDegrade = False

        Back.Bord.Color1 = Color.OrangeRed
        Back.Bord.DWidth1 = 2

    End Sub

#Region " GraphicsPath "
    ''' <summary>
    ''' When no rings are loaded, the points are opened only for this call and closed again, so a
    ''' file-backed item does not keep them; the paths are built before ClosePTS releases the
    ''' points.
    ''' </summary>
    Public Function GetPath() As Drawing2D.GraphicsPath()
        Dim tmp As Boolean = False
        If mPts.Count = 0 Then
            OpenPTS()
            tmp = True
        End If
        GetPath = mPts.GetPaths
        If tmp Then
            ClosePTS()
        End If
    End Function


    ''' <summary>
    ''' Ring i is paired with path i and counts only when that path exists and both it and the ring
    ''' have more than two points. Rings act in list order, so an excluding ring only removes area
    ''' already added. For example, [outer, hole] gives outer minus hole, while [hole, outer] gives
    ''' the whole outer.
    ''' </summary>
    Public Function GetRegion(ByVal Pts As Base.MyPoints, ByVal P() As Drawing2D.GraphicsPath) As Region
        Dim i As Integer
        ' Starting from an empty region lets Union and Exclude accumulate from nothing.
        GetRegion = New Region
        GetRegion.MakeEmpty()
        i = 0
        For Each pt As Base.MyPoint In Pts
            Try
                If i < P.Length Then
                    If Not P(i) Is Nothing Then
                        If P(i).PointCount > 2 Then
                            If P(i).PathPoints.Length > 2 Then
                                If pt.mOp.Length > 2 Then
                                    If pt.IsExclude Then
                                        GetRegion.Exclude(P(i))
                                    Else
                                        GetRegion.Union(P(i))
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Catch ex As Exception
            End Try
            ' The index advances even when a ring throws, so later rings stay paired with their
            ' own paths.
            i += 1
        Next
    End Function
    ''' <summary>
    ''' Unions every path with more than two points.
    ''' </summary>
    Public Function GetRegion() As Region
        Dim P() As Drawing2D.GraphicsPath = GetPath()
        GetRegion = New Region
        GetRegion.MakeEmpty()
        ' All paths are merged here; exclusion flags are not considered.
        For i As Integer = 0 To P.Length - 1
            If Not P(i) Is Nothing Then
                If P(i).PointCount <> 0 Then
                    If P(i).PathPoints.Length > 2 Then
                        GetRegion.Union(P(i))
                    End If
                End If
            End If
        Next
    End Function
#End Region

#Region " Outils "

    ''' <summary>
    ''' Converts the screen point to map coordinates, then tests the item's bounds first and each
    ''' ring's bounds and shape after that, returning True on the first ring that contains the
    ''' point.
    ''' </summary>
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean

        Dim BPosition As MyTriPoint = ParentCarte.GetReelCoordonneesFromPTPBox(x, y)
        IsOnObject = False
        ' Simplification works on a clone so the stored rings keep every point.
        Dim NPts As Base.MyPoints = mPts.Clone
        With NPts
            Dim i As Integer
            For i = 0 To .Count - 1

                ' Only rings with more than 100 points are simplified, to keep hit tests fast on
                ' dense outlines.
                If NPts.Item(i).mOp.Length > 100 Then
                    Dim GlobalArray As New List(Of MyTriPointArray)
                    GlobalArray.Add(NPts.Item(i).mOp)
                    Dim Bounds As MyRectangleF = NPts.Item(i).mOp.Bounds

                    ' The tolerance is a tenth of the larger bounding side: a ring 500 wide and
                    ' 200 tall is simplified with tolerance 50.
                    Dim Dmax As Double = Math.Max(Bounds.Width, Bounds.Height) / 10
                    Dim dp As New Parseur.GeoProjections.MyDouglasPeuker(GlobalArray, Dmax)
                    dp.Execute()
                    NPts.Item(i).mOp = dp.mArrayOpOut(0)
                End If

            Next
        End With

        ' A cheap rectangle test rejects most points before the per-ring containment tests.
        If Me.Bounds.Contains(BPosition) Then
            Dim i As Integer
            For i = 0 To NPts.Count - 1
                If NPts.Item(i).mOp.Bounds.Contains(BPosition) Then
                    If NPts.Item(i).mOp.IsVisible(BPosition) Then IsOnObject = True : Exit Function
                End If
            Next
        End If

    End Function

    ''' <summary>
    ''' Every case uses 1 - X or 1 - Y, so points in the 0 to 1 range stay in that range. For (0.2,
    ''' 0.3): Flip90 gives (0.3, 0.8), Flip180 gives (0.8, 0.7) and Flip270 gives (0.7, 0.2). A
    ''' value that matches no case leaves the points unchanged.
    ''' </summary>
    Public Sub Rotate(ByVal R As Fonctions.TypeRotation)

        'Tandis que pour le point (X,1-Y) symétrique par rapport à la droite y = 0,5. 

        'Pour une symétrie par rapport à la droite x = 0,5, on change X par 1-X

        Dim i As Integer
        Dim mPt As Base.MyPoint
        Dim j As Integer
        For i = 0 To mPts.Count - 1
            mPt = mPts.Item(i)
            For j = 0 To mPt.mOp.Length - 1
                Select Case R
                    Case Fonctions.TypeRotation.Flip180
                        mPt.mOp.Item(j) = New MyTriPoint(1 - mPt.mOp.Item(j).X, 1 - mPt.mOp.Item(j).Y)
                    Case Fonctions.TypeRotation.Flip270
                        mPt.mOp.Item(j) = New MyTriPoint(1 - mPt.mOp.Item(j).Y, mPt.mOp.Item(j).X)
                    Case Fonctions.TypeRotation.ReflectionVerticale
                        mPt.mOp.Item(j) = New MyTriPoint(mPt.mOp.Item(j).X, 1 - mPt.mOp.Item(j).Y)
                    Case Fonctions.TypeRotation.ReflectionHorizontale
                        mPt.mOp.Item(j) = New MyTriPoint(1 - mPt.mOp.Item(j).X, mPt.mOp.Item(j).Y)
                    Case Fonctions.TypeRotation.Flip90
                        mPt.mOp.Item(j) = New MyTriPoint(mPt.mOp.Item(j).Y, 1 - mPt.mOp.Item(j).X)
                End Select
            Next
        Next

    End Sub


    Public Sub ChangeRapport(ByVal R As Double)
        mPts.ChangeRapport(R)
    End Sub
    Public Sub Translate(ByVal x As Double, ByVal y As Double)
        mPts.Translate(x, y)

    End Sub

    ''' <summary>
    ''' Merges C into this polygon and returns True when it did. If the first inclusion test holds,
    ''' only the identifiers are joined. If the reverse test holds, or the largest rings do not
    ''' intersect, or the fused segments share no edge, the method returns False and this polygon is
    ''' left unchanged. C itself is never modified.
    ''' </summary>
    Public Function ReGroupe(ByVal C As MyPolygone) As Boolean
        If Base.MyIntersection.IsInclus(Me, C) Then
            Me.Identifiant = Identifiant & C.Identifiant
            Return True
        ElseIf Base.MyIntersection.IsInclus(C, Me) Then
            Return False
        Else
            ' Only the ring with the most points of each polygon takes part in intersection and
            ' fusion.
            Dim P1 As Base.MyPoint = Me.mPts(Me.GetMajeurPointsIndex)
            Dim P2 As Base.MyPoint = C.mPts(C.GetMajeurPointsIndex)
            If Base.MyIntersection.IsIntersect(P1, P2) Then
                'On regroupe 
                Dim msA As New Base.Regroupement.MySegments(P1.mOp, Me.Identifiant)
                Dim msB As New Base.Regroupement.MySegments(P2.mOp, C.Identifiant)
                Dim msC As Base.Regroupement.MySegments = msA.Fusionne(msB)
                If msC.HasLimitrof Then
                    ' Closed outlines chained from the fused segments; they become the first rings
                    ' of this polygon.
                    Dim CA As Base.Regroupement.MyTabs = msC.Chainage.GetPointsFPolygones
                    '2°) On supprime les points de ce Polygone
                    Dim pFin As Base.MyPoints = Me.mPts.Clone
                    Me.mPts.Clear()

                    For i As Integer = 0 To CA.Count - 1
                        Dim mP As New Base.MyPoint
                        mP.mOp = CA.Item(i).Tab
                        ' mZone numbers rings by position, giving "0", "1" and so on.
                        mP.mZone = CStr(Me.mPts.Count)
                        Me.mPts.Add(mP)
                    Next

                    '3°) On calcul les interieurs
                    If CA.Count > 1 Then
                        Dim Mreg() As Region
                        Dim Mpaths() As Drawing2D.GraphicsPath
                        ReDim Mreg(CA.Count - 1)
                        ReDim Mpaths(CA.Count - 1)
                        For i As Integer = 0 To CA.Count - 1
                            Mpaths(i) = CA.Item(i).Tab.GetPath
                            Mreg(i) = New Region(Mpaths(i))
                        Next
                        For i As Integer = 0 To Mreg.Length - 2
                            For j As Integer = i + 1 To Mreg.Length - 1
                                If Not j = i Then
                                    If Base.MyIntersection.IsInclus(Mreg(i), Mpaths(j)) Then
                                        Me.mPts.Item(j).IsExclude = Not Me.mPts.Item(j).IsExclude
                                    End If
                                End If
                            Next
                        Next
                        ' The regions and paths exist only for the inclusion tests and are
                        ' released here.
                        For i As Integer = 0 To CA.Count - 1
                            If Mreg(i) IsNot Nothing Then Mreg(i).Dispose()
                            If Mpaths(i) IsNot Nothing Then Mpaths(i).Dispose()
                        Next
                    End If

                    Dim NPt As Base.MyPoint
                    For i As Integer = 0 To pFin.Count - 1
                        ' The old major ring is skipped because the fused outlines replace it; the
                        ' minor rings are cloned after them.
                        If Not i = pFin.GetMajeurPointsIndex Then
                            NPt = pFin.Item(i).Clone
                            NPt.mZone = CStr(Me.mPts.Count)
                            Me.mPts.Add(NPt)
                        End If
                    Next

                    ' C's minor rings are cloned, so later edits to this polygon do not reach C.
                    For i As Integer = 0 To C.mPts.Count - 1
                        If Not i = C.GetMajeurPointsIndex Then
                            NPt = C.mPts.Item(i).Clone
                            NPt.mZone = CStr(Me.mPts.Count)
                            Me.mPts.Add(NPt)
                        End If
                    Next

                    Me.Identifiant = Me.Identifiant & C.Identifiant
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Position is the centre of the bounding box of the ring with the most points.
    ''' </summary>
    Public Overrides Function GetPosition() As MyTriPoint
        Dim Pt As MyTriPoint
        Pt = mPts.GetMajeurPoints.GetBounds.Centre

        Return Pt
    End Function
    Public Overrides Function GetPositionCarte() As Point
        Dim P As Point = Point.Round(ParentCarte.GetPTPBoxFromReelCoordonnees(GetPosition))
        Return P
    End Function
    Public Overrides Function GetCarteBounds() As MyRectangleF
        Dim R As RectangleF = ParentCarte.GetBoundsPBoxFromReelCoordonnees(Bounds)
        Return New MyRectangleF(R.X, R.Y, R.Width, R.Height)
    End Function
#End Region

#Region " Draw "

    ''' <summary>
    ''' Hand-drawn items skip this; file-backed items reload their points, and OpenPTS sets Bounds
    ''' only when the stored size is zero.
    ''' </summary>
    Public Overrides Sub RecalculBounds()
        If IsDessine Then Exit Sub
        OpenPTS()
    End Sub
    ''' <summary>
    ''' Hand-drawn items recompute Bounds from their points in memory. File-backed items load
    ''' polygon points from the parent's source, using their index in that file and the map's origin
    ''' bounds, projection and reflection. A load error is swallowed, leaving the previous list in
    ''' place.
    ''' </summary>
    Public Overrides Sub OpenPTS()
        IsOpenPTS = True
        If IsDessine Then
            Bounds = mPts.GetBounds
        ElseIf Parent IsNot Nothing Then
            If IO.File.Exists(Me.Parent.FichierSourceMSH) Then
                If Not Parent.MSH Is Nothing Then
                    Try
                        mPts = Parent.MSH.GetPoints(Parent.FichierSourceMSH, IndexPostionDansFichier, ParentCarte.OrigineBounds, Formats.MSH.MyMSH.ShapesEnum.Polygon, ParentCarte.Projection, ParentCarte.IsReflected)
                        ' Stored bounds are kept unless both width and height are zero.
                        If Me.Bounds.Width = 0 And Me.Bounds.Height = 0 Then
                            Bounds = mPts.GetBounds
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' IsOpenPTS is cleared for every item, but only file-backed items release their points and
    ''' cached paths.
    ''' </summary>
    Public Overrides Sub ClosePTS()
        IsOpenPTS = False
        If IsDessine Then Exit Sub
        If Parent IsNot Nothing Then If IO.File.Exists(Me.Parent.FichierSourceMSH) AndAlso mPts IsNot Nothing Then mPts.Dispose()
        If mPath IsNot Nothing Then
            For i As Integer = 0 To mPath.Length - 1
                If mPath(i) IsNot Nothing Then mPath(i).Dispose()
            Next
            mPath = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns the ring with strictly the most points, so the first of equal rings wins; it expects
    ''' at least one ring.
    ''' </summary>
    Public Function GetMajeurPoints() As MyTriPointArray
        Dim ii As Integer
        Dim iMax As Integer = 0
        For i As Integer = 0 To mPts.Count - 1
            If mPts.Item(i).mOp.Length > iMax Then
                iMax = mPts.Item(i).mOp.Length
                ii = i
            End If
        Next
        Return mPts.Item(ii).mOp
    End Function

    ''' <summary>
    ''' Same selection as GetMajeurPoints, but returns the index; 0 when the list is empty or every
    ''' ring has no points.
    ''' </summary>
    Public Function GetMajeurPointsIndex() As Integer
        GetMajeurPointsIndex = 0
        Dim iMax As Integer = 0
        For i As Integer = 0 To mPts.Count - 1
            If mPts.Item(i).mOp.Length > iMax Then
                iMax = mPts.Item(i).mOp.Length
                GetMajeurPointsIndex = i
            End If
        Next
    End Function
    Public Overrides Sub OpenPath()
        mPath = GetPath()
    End Sub
    Friend Function IsBoundsOK() As Boolean
        Return mPts.IsBoundsOK
    End Function
    Friend Function HasLowBounds() As Boolean
        Return mPts.HasLowBounds
    End Function
    Public Function GetLowBounds() As Double
        Return mPts.GetLowBounds
    End Function
    ''' <summary>
    ''' Skips painting when the interior is named "Vierge" or both colours are transparent. When a
    ''' symbol is set, it is drawn at the centre of the largest ring instead of filling the paths.
    ''' </summary>
    Public Sub DrawInterieur(ByVal g As Graphics, ByVal Paths() As Drawing2D.GraphicsPath)
        If Back.Interieur.Nom = "Vierge" Then Exit Sub
        Dim b As Boolean
        If Back.Interieur.Col1.Equals(Color.Transparent) And Back.Interieur.Col2.Equals(Color.Transparent) Then Exit Sub
        b = False
        If Not PuceSchema Is Nothing Then
            Dim i As Integer = mPts.GetMajeurPointsIndex()
            Dim pt As MyTriPoint = mPts.Item(i).Center
            PuceSchema.Draw(g, pt.X, pt.Y)
            b = True
        End If
        If Not b Then
            If Not Paths Is Nothing Then
                For i As Integer = 0 To Paths.Length - 1
                    Me.Back.Interieur.Draw(g, Paths(i))
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same skip rules as the interior. The border width is scaled by the map's stroke
    ''' ratio for drawing and then scaled back: a ratio of 2 doubles the width and the final 1/2
    ''' restores it.
    ''' </summary>
    Public Sub DrawBordures(ByVal g As Graphics, ByVal Paths() As Drawing2D.GraphicsPath)
        If Back.Bord.Nom = "Vierge" Then Exit Sub
        Dim b As Boolean
        If Back.Bord.Color1.Equals(Color.Transparent) And Back.Bord.Color2.Equals(Color.Transparent) Then Exit Sub
        b = False
        If Not PuceSchema Is Nothing Then
            Dim i As Integer = mPts.GetMajeurPointsIndex()
            Dim pt As MyTriPoint = mPts.Item(i).Center
            PuceSchema.Draw(g, pt.X, pt.Y)
            b = True
        End If
        If Not Paths Is Nothing Then
            Dim Rap As Single = ParentCarte.GetTransformRapportTrait
            Back.Bord.Inflate(Rap)
            For i As Integer = 0 To Paths.Length - 1
                Back.Bord.Draw(g, Paths(i), True)
            Next
            ' Undoing the scale keeps repeated draws from compounding the border width.
            Back.Bord.Inflate(1 / Rap)
        End If
    End Sub
    ''' <summary>
    ''' Paths are clipped to the visible map bounds, and the fill is drawn before the border so the
    ''' border stays on top.
    ''' </summary>
    Public Overloads Sub Draw(ByVal g As Graphics)
        If Parent Is Nothing Then Exit Sub
        Dim PG() As Drawing2D.GraphicsPath = Me.GetDrawablePath(Me.ParentCarte.Bounds)
        DrawInterieur(g, PG)
        DrawBordures(g, PG)

    End Sub

    Public Sub CalculeBounds()
        mPts.CalculeBounds()
    End Sub

    ''' <summary>
    ''' With a rectangle, clipped paths are returned, or Nothing when there are no rings. Without
    ''' one, full paths come from GetPath, which may load the points for that call only.
    ''' </summary>
    Friend Function GetDrawablePath(ByVal R As MyRectangleF) As Drawing2D.GraphicsPath()
        If Not R Is Nothing Then
            If mPts.Count = 0 Then Return Nothing
            Return mPts.GetDrawablePaths(R)
        Else
            Return Me.GetPath
        End If
    End Function
    ''' <summary>
    ''' Same branching as GetDrawablePath, but returns the excluding rings' paths.
    ''' </summary>
    Friend Function GetDrawableExcludePath(ByVal R As MyRectangleF) As Drawing2D.GraphicsPath()
        If Not R Is Nothing Then
            If mPts.Count = 0 Then Return Nothing
            Return mPts.GetDrawableExcludePaths(R)
        Else
            Return Me.GetPath
        End If
    End Function

    Friend Function GetExcludePath() As Drawing2D.GraphicsPath()
        If mPts.Count = 0 Then Return Nothing
        Return mPts.GetExcludePaths
    End Function

    ''' <summary>
    ''' Paints the fill and the border on the given rectangle as a legend swatch.
    ''' </summary>
    Public Overrides Sub DrawLegende(ByVal g As Graphics, ByVal R As RectangleF)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim P As New Drawing2D.GraphicsPath
        P.AddRectangle(R)
        Back.Interieur.Draw(g, P)
        Back.Bord.Draw(g, P, True)
        P.Dispose()
    End Sub
    ''' <summary>
    ''' Hand-drawn items and items without positive-size bounds are always drawable. Otherwise the
    ''' item is rejected only when its overlap with the screen has zero width and zero height.
    ''' Bounds (0,0,10,10) against screen (20,20,5,5) give an empty overlap and return False; bounds
    ''' touching the screen along one edge return True.
    ''' </summary>
    Public Overrides Function IsDrawable(ByVal RealScreenBounds As RectangleF) As Boolean
        'le symbole est il dessinable?
        If Not IsDessine Then
            If Not Bounds Is Nothing Then
                If Bounds.Width > 0 And Bounds.Height > 0 Then
                    Dim R As RectangleF = RectangleF.Intersect(Bounds.ToRectangleF, RealScreenBounds)
                    If R.Width = 0 And R.Height = 0 Then Return False
                End If
            End If
        End If
        Return True
    End Function

    Public Overloads Sub DrawIcone(ByVal g As Graphics, ByVal RealScreenBounds As RectangleF)
        If IsDrawable(RealScreenBounds) Then
            DrawIcone(g)
        End If
    End Sub
    ''' <summary>
    ''' Points are opened only for the icon and closed right after.
    ''' </summary>
    Public Overloads Sub DrawIcone(ByVal g As Graphics)
        OpenPTS()
        DrawIcone(g, mPts)
        ClosePTS()
    End Sub
    ''' <summary>
    ''' The icon is centred on the bounding box of the largest ring and drawn only when that box has
    ''' positive width and height.
    ''' </summary>
    Public Overloads Sub DrawIcone(ByVal g As Graphics, ByVal Pts As Base.MyPoints)
        Dim R As RectangleF = g.VisibleClipBounds
        If Not Pts Is Nothing Then
            Dim i As Integer = Pts.GetMajeurPointsIndex
            Dim Path As Drawing2D.GraphicsPath = Pts.Item(i).GetPath
            Dim Bds As RectangleF = Path.GetBounds
            If Bds.Width > 0 And Bds.Height > 0 Then
                Back.Interieur.DrawIcone(g, Bds.X + Bds.Width / 2, Bds.Y + Bds.Height / 2, Back)
            End If
            Path.Dispose()
        End If
    End Sub
    Public Overloads Sub DrawIcones(ByVal g As Graphics, ByVal R As MyRectangleF, ByVal RealScreenBounds As RectangleF)
        DrawIcone(g, RealScreenBounds)
    End Sub


    ''' <summary>
    ''' Bounds of the largest ring in picture-box coordinates; an empty rectangle when there is no
    ''' parent or no ring.
    ''' </summary>
    Public Function GetPBoxBoundsMajeur() As MyRectangleF
        If Me.Parent Is Nothing Then Return New MyRectangleF
        If mPts.Count > 0 Then
            Dim P As Base.MyPoint = mPts.Item(GetMajeurPointsIndex)
            Dim R As RectangleF = Me.ParentCarte.GetBoundsPBoxFromReelCoordonnees(P.GetBounds)
            Return New MyRectangleF(R.X, R.Y, R.Width, R.Height)
        Else
            Return New MyRectangleF
        End If
    End Function
#End Region

#Region " ICloneable "
    ''' <summary>
    ''' The ring list is cloned, so editing the copy's points leaves this polygon untouched.
    ''' </summary>
    Public Overrides Function Clone() As MyCoucheItemFactory
        Dim p As MyPolygone = CType(MyBase.Clone(), MyPolygone)
        p.mType = mType
        If Not IsNothing(mPts) Then p.mPts = CType(mPts.Clone(), Base.MyPoints)
        Return p
    End Function
#End Region

#Region " IDisposeable "
    ''' <summary>
    ''' Releases the cached paths, the symbol's drawing, the group names and the rings.
    ''' </summary>
    Public Overrides Sub Dispose()

        If mPath IsNot Nothing Then
            For i As Integer = 0 To mPath.Length - 1
                If mPath(i) IsNot Nothing Then mPath(i).Dispose()
            Next
            mPath = Nothing
        End If


        If PuceSchema IsNot Nothing Then
            If PuceSchema.Symbol IsNot Nothing Then
                PuceSchema.Symbol.Dispose()
            End If
        End If
        CType(Groupes, List(Of String)).Clear()

        If mPts IsNot Nothing Then mPts.Dispose()

    End Sub
#End Region

End Class

#Region " Puces "
<Serializable()> _
Partial Public Class MyPuce
    Implements System.ICloneable, ISerializable, IClipBoardable
    ''' <summary>
    ''' Wrapped drawing marker that holds bounds, name and background; drawing, XML and comparison
    ''' all go through it.
    ''' </summary>
    Public mPuce As New Utilities.Dessin.MyPuce(False)
    ''' <summary>
    ''' Kept out of serialization; Clone shares this reference rather than copying it.
    ''' </summary>
    <NonSerialized()> <Base.NonSerialisable()> Public oC As Base.MyCartes

#Region " Fonctions XML "
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        mPuce.SetXMLAll(It)
    End Sub

    ''' <summary>
    ''' Delegates to the wrapped marker at the given nesting level.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Return mPuce.GetXML(False, niveau)
    End Function
#End Region

    ''' <summary>
    ''' Scales position and size alike: R = 2 turns (1, 2, 3, 4) into (2, 4, 6, 8).
    ''' </summary>
    Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
        Dim TmpRect As RectangleF = mPuce.Bounds
        mPuce.Bounds = New RectangleF(TmpRect.X * R, TmpRect.Y * R, TmpRect.Width * R, TmpRect.Height * R)
    End Sub

    ''' <summary>
    ''' For a marker named Rond this yields "  Points Puce = 'Rond'".
    ''' </summary>
    Public Function GetSyntaxeCOUCHEMSH() As String
        Dim S As String = ""
        S += "  Points"
        S += " Puce = '" & mPuce.Nom & "'"
        Return S
    End Function

    Dim CBounds As RectangleF

    Public Sub New()
        MyBase.New()
    End Sub

#Region " Clipboard Management "
    ''' <summary>
    ''' Taking a clone means later edits to the source marker are not shared.
    ''' </summary>
    Public Sub GetProprietesFromPuce(ByVal P As MyPuce)
        mPuce = P.mPuce.Clone
    End Sub
    Public Sub GetProprietesFromPuce(ByVal P As Utilities.Dessin.MyPuce)
        mPuce = P.Clone
    End Sub
    ''' <summary>
    ''' Copies the whole marker, only its background, or only its border, depending on the source
    ''' type; other types change nothing.
    ''' </summary>
    Friend Sub GetProprietesFrom(ByVal Ob As IClipBoardable) Implements IClipBoardable.GetProprietesFrom
        If TypeOf Ob Is MyPuce Then
            GetProprietesFromPuce(CType(Ob, MyPuce))
        ElseIf TypeOf Ob Is Utilities.Dessin.MyPuce Then
            GetProprietesFromPuce(CType(Ob, Utilities.Dessin.MyPuce))
        ElseIf TypeOf Ob Is Utilities.Dessin.MyBackground Then
            mPuce.Back = CType(Ob, Utilities.Dessin.MyBackground).Clone
        ElseIf TypeOf Ob Is Utilities.Dessin.MyBord Then
            mPuce.Back.Bord = CType(Ob, Utilities.Dessin.MyBord).Clone
        End If
    End Sub

    ''' <summary>
    ''' True only for another MyPuce whose wrapped marker compares equal.
    ''' </summary>
    Friend Function Egale(ByVal Ob As IClipBoardable) As Boolean Implements IClipBoardable.Egale
        If TypeOf Ob Is MyPuce Then
            Dim MP As MyPuce = Ob
            If Not MP.mPuce.Egale(mPuce) Then Return False
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' The graphics state is saved and restored around the translation, so the shifted origin does
    ''' not reach later drawing.
    ''' </summary>
    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double) Implements Selrazo.Utilities.Dessin.IClipBoardable.Draw
        Dim gs As System.Drawing.Drawing2D.GraphicsState = g.Save

        g.TranslateTransform(x, y)
        DrawPuce(g, mPuce.Bounds)
        g.Restore(gs)
    End Sub
    ''' <summary>
    ''' Same as the other Draw, but the caller's rectangle replaces the marker's own bounds.
    ''' </summary>
    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double, ByVal Bounds As RectangleF)
        Dim gs As System.Drawing.Drawing2D.GraphicsState = g.Save

        g.TranslateTransform(x, y)
        DrawPuce(g, Bounds)
        g.Restore(gs)
    End Sub
    Public Sub DrawPuce(ByVal g As System.Drawing.Graphics, ByVal RG As RectangleF)
        mPuce.DrawPuce(g, RG)
    End Sub

    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements IClipBoardable.Draw


    End Sub
    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean) Implements Selrazo.Utilities.Dessin.IClipBoardable.Draw


    End Sub

#Region " ICloneable "


    ''' <summary>
    ''' Copies the wrapped marker but shares the oC reference.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone, IClipBoardable.Clone
        Dim p As New MyPuce
        p.mPuce = mPuce.Clone()
        p.oC = oC
        Return p
    End Function
    Public Function CloneSansPositions(ByVal Ob As Object) As Object Implements Selrazo.Utilities.Dessin.IClipBoardable.CloneSansPositions
        Dim pts As Base.MyPoints
        Return pts

    End Function

#End Region

#Region " Desérialisation "

    ''' <summary>
    ''' The default constructor runs first so mPuce exists before the serializer fills in the stored
    ''' values.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub

    ''' <summary>
    ''' Field values are written through the shared serializer, matching the constructor that reads
    ''' them back.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub
#End Region

End Class
#End Region

End Namespace
