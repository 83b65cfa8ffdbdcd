' Holds one edge of a network layer: a polyline made of one or more parts, the names of its origin
' and destination nodes, and a flow and a capacity for each direction, all kept as strings. Items
' not drawn by hand (IsDessine false) load their points from the layer's MSH source file in
' OpenPTS into mPts and release them in ClosePTS. The drawing methods that find the points closed
' open them and close them again, so the caller's open state is kept. The GetPath overloads turn
' point arrays into cardinal curves using the border's tension, and the drawing, label, node-name
' and Ford-Fulkerson methods derive their positions from those paths. EtiquetteA and EtiquetteB
' are shared by the node-name drawing and the flow drawing, and each of these rewrites their text
' before drawing.
#Region "Imports"

Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formats.MSH
Imports System.Drawing.Drawing2D
Imports System.IO
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Geometrie
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Fonctions

#End Region

Namespace Couches
    Public Class MyReseau
        Inherits MyCoucheItemFactory

#Region "Variables"

        ''' <summary>
        ''' Origin and destination node names, filled from the attribute table by SetNoeudOriIndex
        ''' and SetNoeudDestIndex and written at the path's two ends by DrawSommets; an empty name
        ''' draws no label.
        ''' </summary>
        Public mNoeudOri As String = ""
        Public mNoeudDest As String = ""
        ''' <summary>
        ''' Copied by Clone; no other method of this class reads it.
        ''' </summary>
        Public DistanceOriDest As Double = 0
        ''' <summary>
        ''' Shared labels: DrawSommets puts the node names in them, while the Ford-Fulkerson methods
        ''' put flow and capacity text in them, so their Texte holds whatever the last of these
        ''' calls wrote.
        ''' </summary>
        Public EtiquetteA As New MyEtiquette
        Public EtiquetteB As New MyEtiquette

        ''' <summary>
        ''' Flows and capacities stay strings: a flow is shown only if IsNumeric accepts it and it
        ''' is above zero, and when both capacities are empty every Ford-Fulkerson drawing method
        ''' returns at once.
        ''' </summary>
        Public mCapaciteAversB As String = ""
        Public mCapaciteBversA As String = ""
        Public mFlotAversB As String = ""
        Public mFlotBversA As String = ""

        ''' <summary>
        ''' One MyPoint per part, each carrying its point array in mOp; OpenPTS replaces it with
        ''' points read from the file, and ClosePTS disposes it for items that come from a file.
        ''' </summary>
        Public mPts As New Base.MyPoints
        ''' <summary>
        ''' Whole-path cache built by OpenPath; ClosePTS disposes it without setting it to Nothing,
        ''' so OpenPath must run again before the field is used after a close.
        ''' </summary>
        Public mPath As GraphicsPath

#End Region

#Region "Methodes"

        ''' <summary>
        ''' The border is switched on here, so the private Draw does not stop at its IsBord test on
        ''' a new item.
        ''' </summary>
        Public Sub New()
            Me.Back = New MyBackground(False)
            Me.Back.Bord.IsBord = True
        End Sub

        ''' <summary>
        ''' Index counts attributes, while the cell column is Index + 1, so attribute 0 reads column
        ''' 1 of this item's row (IndexPostionDansFichier). A negative or out-of-range index, a
        ''' missing table, or an exception from Cell all leave mNoeudOri as it was.
        ''' </summary>
        Public Sub SetNoeudOriIndex(ByVal Index As Integer)
            If Index > -1 Then
                If Not Me.Parent.TableSELRAZO Is Nothing Then
                    If Index < Me.Parent.TableSELRAZO.VariablesAttributs.Count Then
                        Try
                            Me.mNoeudOri = Me.Parent.TableSELRAZO.Cell(Me.IndexPostionDansFichier, Index + 1)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same rule as SetNoeudOriIndex: column Index + 1 of this item's row, and a bad index, a
        ''' missing table or a failing Cell leave mNoeudDest unchanged.
        ''' </summary>
        Public Sub SetNoeudDestIndex(ByVal Index As Integer)
            If Index > -1 Then
                If Not Me.Parent.TableSELRAZO Is Nothing Then
                    If Index < Me.Parent.TableSELRAZO.VariablesAttributs.Count Then
                        Try
                            Me.mNoeudDest = Me.Parent.TableSELRAZO.Cell(Me.IndexPostionDansFichier, Index + 1)
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds one cardinal curve per part into a single path, using the border's tension; parts
        ''' with fewer than two points are skipped, so an item with no usable part gives an empty
        ''' path.
        ''' </summary>
        Public Function GetPath() As GraphicsPath

            Dim g As New GraphicsPath
            Dim MP As Base.MyPoint

            For i As Integer = 0 To Me.mPts.Count - 1
                MP = Me.mPts.Item(i)
                If MP.mOp.Length > 1 Then g.AddCurve(MP.mOp.ToTableauPointf, Me.Back.Bord.Tension)
            Next

            Return g

        End Function

        ''' <summary>
        ''' Same as GetPath() but over the given parts instead of mPts.
        ''' </summary>
        Public Function GetPath(ByVal Pts As Base.MyPoints) As GraphicsPath

            Dim g As New GraphicsPath
            Dim MP As Base.MyPoint

            For i As Integer = 0 To Pts.Count - 1
                MP = Pts.Item(i)
                If MP.mOp.Length > 1 Then g.AddCurve(MP.mOp.ToTableauPointf, Me.Back.Bord.Tension)
            Next

            Return g

        End Function

        ''' <summary>
        ''' Path of a single part; an index outside 0 to Count - 1 gives an empty path, which Draw
        ''' recognises by its PointCount.
        ''' </summary>
        Public Function GetPath(ByVal Index As Integer) As GraphicsPath

            Dim g As New GraphicsPath

            If Index < Me.mPts.Count And Index >= 0 Then
                Dim Pt As Base.MyPoint = Me.mPts.Item(Index)
                If Pt.mOp.Length > 1 Then g.AddCurve(Pt.mOp.ToTableauPointf, Me.Back.Bord.Tension)
            End If

            Return g

        End Function

        ''' <summary>
        ''' A curve through the given points, or an empty path when there are fewer than two points.
        ''' </summary>
        Public Function GetPath(ByVal Pts() As PointF) As GraphicsPath

            Dim g As New GraphicsPath

            If Pts.Length > 1 Then g.AddCurve(Pts, Me.Back.Bord.Tension)


            Return g

        End Function

        ''' <summary>
        ''' Builds a curve that alternates between two lines: even indices come from Pts1 and odd
        ''' ones from Pts2; for example i = 3 gives 1.5 against CInt(1.5) = 2, so it is odd. The
        ''' result has Pts1's length, so Pts2 needs at least as many points.
        ''' </summary>
        Public Function GetPathZigZag(ByVal Pts1() As PointF, ByVal Pts2() As PointF) As GraphicsPath

            Dim g As New GraphicsPath
            Dim Pts(Pts1.Length - 1) As PointF
            For i As Integer = 0 To Pts1.Length - 1
                If i / 2 = CInt(i / 2) Then
                    Pts(i) = Pts1(i)
                Else
                    Pts(i) = Pts2(i)
                End If
            Next

            If Pts1.Length > 1 Then g.AddCurve(Pts, Me.Back.Bord.Tension)

            Return g

        End Function

        '----------------------------------------------------------------------------------------------------------------------------'
        ' Permet de déterminer si un point fait partie du polygone
        '----------------------------------------------------------------------------------------------------------------------------'
        Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean

            ' The click is turned into real coordinates, and a 2 by 2 pixel box around it is also
            ' turned into real coordinates; that box's width is the tolerance handed to IsOnBorder
            ' below.
            Dim mPT As MyTriPoint = Me.ParentCarte.GetReelCoordonneesFromPTPBox(x, y)
            Dim mRect As New RectangleF(x - 1, y - 1, 2, 2)
            Dim mRectReel As MyRectangleF = Me.ParentCarte.GetReelBoundsFromPTPBox(mRect)

            Dim mIsOnObject As Boolean = False

            'Recuperation des coordonnees du polygone
            Dim mOpi As Base.MyPoints = Me.mPts.Clone

            'Simplification du polygone
            For i As Integer = 0 To mOpi.Count - 1
                ' Parts with more than 100 points are simplified on the cloned copy by
                ' Douglas-Peucker with a tolerance of a tenth of the part's larger side, e.g.
                ' bounds 500 by 200 give a tolerance of 50.
                If mOpi.Item(i).mOp.Length > 100 Then
                    Dim a As New List(Of MyTriPointArray)
                    a.Add(mOpi.Item(i).mOp)
                    Dim b As MyRectangleF = mOpi.Item(i).mOp.Bounds
                    Dim mDist As Double = Math.Max(b.Width, b.Height) / 10
                    Dim p As New MyDouglasPeuker(a, mDist)
                    p.Execute()
                    mOpi.Item(i).mOp = p.mArrayOpOut(0)
                End If
            Next

            ' Analyse de l'objet
            If Me.Bounds.Contains(mPT) Then
                ' Runs only when the click lies inside the item's Bounds, and returns True at the
                ' first part whose border passes within the tolerance.
                For i As Integer = 0 To mOpi.Count - 1
                    If mOpi.Item(i).mOp.IsOnBorder(mPT, 0.3, mRectReel.Width) Then Return True
                Next
            End If

            Return mIsOnObject

        End Function

        ''' <summary>
        ''' Maps each point as if coordinates span 0 to 1: Flip90 sends (x, y) to (y, 1 - x), so
        ''' (0.2, 0.7) becomes (0.7, 0.8); Flip180 sends it to (0.8, 0.3); the reflections mirror
        ''' one axis about 0.5.
        ''' </summary>
        Public Sub Rotate(ByVal R As Fonctions.TypeRotation)
            For i As Integer = 0 To Me.mPts.Count - 1
                Dim M As Base.MyPoint = Me.mPts.Item(i)
                For i1 As Integer = 0 To M.mOp.Length - 1
                    Select Case R
                        Case TypeRotation.Flip90
                            M.mOp(i1) = New MyTriPoint(M.mOp(i1).Y, 1 - M.mOp(i1).X)
                        Case TypeRotation.Flip180
                            M.mOp(i1) = New MyTriPoint(1 - M.mOp(i1).X, 1 - M.mOp(i1).Y)
                        Case TypeRotation.Flip270
                            M.mOp(i1) = New MyTriPoint(1 - M.mOp(i1).Y, M.mOp(i1).X)
                        Case TypeRotation.ReflectionVerticale
                            M.mOp(i1) = New MyTriPoint(M.mOp(i1).X, 1 - M.mOp(i1).Y)
                        Case TypeRotation.ReflectionHorizontale
                            M.mOp(i1) = New MyTriPoint(1 - M.mOp(i1).X, M.mOp(i1).Y)
                    End Select
                Next
            Next
        End Sub

        ''' <summary>
        ''' Scaling and translation are delegated to the point collection, so they act on whatever
        ''' mPts holds at the time of the call.
        ''' </summary>
        Public Sub ChangeRapport(ByVal R As Double)
            Me.mPts.ChangeRapport(R)
        End Sub

        Public Sub Translate(ByVal x As Double, ByVal y As Double)
            Me.mPts.Translate(x, y)
        End Sub

        ''' <summary>
        ''' Returns the middle of the central segment of the longest part. With 6 points n = 2 and
        ''' n2 = 3; with 5 points 2.5 gives n = 2 and n2 = 3. While the two points are equal, n2
        ''' moves forward and then n moves back until they differ or reach an end.
        ''' </summary>
        Public Overrides Function GetPosition() As MyTriPoint

            Dim mPtsMajeur As MyTriPointArray = Me.GetMajeurPoints
            If mPtsMajeur Is Nothing Then Return New MyTriPoint
            Dim n, n2 As Integer
            If mPtsMajeur.Count / 2 = Int(mPtsMajeur.Count / 2) Then
                n = mPtsMajeur.Count / 2 - 1
                n2 = mPtsMajeur.Count / 2
            Else
                n = Math.Floor(mPtsMajeur.Count / 2)
                n2 = Math.Ceiling(mPtsMajeur.Count / 2)
            End If
            Dim mPt1 As MyTriPoint = mPtsMajeur.Item(n)
            Dim mPt2 As MyTriPoint = mPtsMajeur.Item(n2)
            Do While mPt2.Equals(mPt1) And n2 < mPtsMajeur.Count - 1
                n2 += 1
                mPt2 = mPtsMajeur.Item(n2)
            Loop
            Do While mPt2.Equals(mPt1) And n > 0
                n -= 1
                mPt1 = mPtsMajeur.Item(n)
            Loop
            Return New MyTriPoint((mPt1.X + mPt2.X) / 2, (mPt1.Y + mPt2.Y) / 2)

        End Function

        ''' <summary>
        ''' Real position from GetPosition, converted to picture-box pixels and rounded.
        ''' </summary>
        Public Overrides Function GetPositionCarte() As Point
            Return Point.Round(Me.ParentCarte.GetPTPBoxFromReelCoordonnees(Me.GetPosition))
        End Function

        ''' <summary>
        ''' Real Bounds converted to picture-box coordinates.
        ''' </summary>
        Public Overrides Function GetCarteBounds() As MyRectangleF
            Dim mBounds As RectangleF = Me.ParentCarte.GetBoundsPBoxFromReelCoordonnees(Me.Bounds)
            Return New MyRectangleF(mBounds.X, mBounds.Y, mBounds.Width, mBounds.Height)
        End Function

        ''' <summary>
        ''' Drawn items take their bounds from the points in memory; file items reload their points,
        ''' and OpenPTS sets Bounds only when its width or height is zero.
        ''' </summary>
        Public Overrides Sub RecalculBounds()
            If Me.IsDessine Then
                Me.Bounds = Me.mPts.GetBounds
            Else
                Me.OpenPTS()
            End If
        End Sub

        ''' <summary>
        ''' Does nothing without a DEM; otherwise it converts every point to longitude/latitude
        ''' through the map control and stores the DEM altitude as Z. The points are opened if
        ''' needed and are left open afterwards.
        ''' </summary>
        Public Sub SetZCoordFromDem()
            If Not Me.ParentCarte.mDem Is Nothing Then
                If Not Me.IsOpenPTS Then
                    Me.OpenPTS()
                End If
                For i As Integer = 0 To Me.mPts.Count - 1
                    For i1 As Integer = 0 To Me.mPts.Item(i).mOp.Count - 1
                        Dim mCoordLongLat As MyTriPoint = Me.ParentCarte.CarteControl.GetLongLat(Me.mPts.Item(i).mOp.Item(i1))
                        Me.mPts.Item(i).mOp.Item(i1).Z = Me.ParentCarte.mDem.GetAltitude(mCoordLongLat)
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns False when not connected or when the map has no projection, though the points
        ''' are opened before the projection check. Each part is projected into projection 1000
        ''' (TypeCoord 1), and point i1 of the projected copy gives the X, Y used to look up the
        ''' altitude stored in the original point i1.
        ''' </summary>
        Public Function SetAltitude() As Boolean
            If Selrazo.Config.MyTelechargement.IsConnected Then
                If Not Me.IsOpenPTS Then
                    Me.OpenPTS()
                End If
                If Me.ParentCarte.Projection Is Nothing Then Return False
                Dim Geo As IProjection = Declarations.Projections.ProjByID(1000)
                Geo.TypeCoord = 1
                For i As Integer = 0 To Me.mPts.Count - 1
                    Dim oP As MyTriPointArray = Me.mPts.Item(i).mOp.GetTransfromProjection(Me.ParentCarte.Projection, Geo)
                    For i1 As Integer = 0 To Me.mPts.Item(i).mOp.Count - 1
                        Me.mPts.Item(i).mOp.Item(i1).Z = Selrazo.Carte.Couches.Traces.MyTraceGPS.getAltitude(oP.Item(i1).X, oP.Item(i1).Y)
                    Next
                Next
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Loads only for items not drawn by hand whose layer has an existing MSH file, reading
        ''' this item's record as PolyLine or PolyLine3D according to the layer's mIs3D flag, with
        ''' the map's origin bounds, projection and reflection. IsOpenPTS becomes True only after a
        ''' successful read; any exception is swallowed and leaves both the flag and mPts unchanged.
        ''' </summary>
        Public Overrides Sub OpenPTS()

            If Not Me.IsDessine Then
                If Not Me.Parent Is Nothing Then
                    If File.Exists(Me.Parent.FichierSourceMSH) Then
                        Try
                            Select Case Me.Parent.ToReseaux.mIs3D
                                Case False
                                    Me.mPts = Me.Parent.MSH.GetPoints(Me.Parent.FichierSourceMSH, Me.IndexPostionDansFichier, Me.ParentCarte.OrigineBounds, Selrazo.Carte.Formats.MSH.MyMSH.ShapesEnum.PolyLine, Me.ParentCarte.Projection, Me.ParentCarte.IsReflected)
                                Case True
                                    Me.mPts = Me.Parent.MSH.GetPoints(Me.Parent.FichierSourceMSH, Me.IndexPostionDansFichier, Me.ParentCarte.OrigineBounds, Selrazo.Carte.Formats.MSH.MyMSH.ShapesEnum.PolyLine3D, Me.ParentCarte.Projection, Me.ParentCarte.IsReflected)
                            End Select
                            Me.IsOpenPTS = True
                            If Me.Bounds.Width = 0 Or Me.Bounds.Height = 0 Then
                                Me.Bounds = Me.mPts.GetBounds
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' The flag is cleared for every item, but only file items whose file still exists dispose
        ''' their points, so points drawn by hand stay in memory.
        ''' </summary>
        Public Overrides Sub ClosePTS()
            Me.IsOpenPTS = False
            If Not Me.IsDessine Then
                If Not Me.Parent Is Nothing Then
                    If File.Exists(Me.Parent.FichierSourceMSH) Then
                        If Not Me.mPts Is Nothing Then Me.mPts.Dispose()
                    End If
                End If
                If Not Me.mPath Is Nothing Then
                    Me.mPath.Dispose()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Caches the whole-path curve of the current points in mPath.
        ''' </summary>
        Public Overrides Sub OpenPath()
            Me.mPath = Me.GetPath
        End Sub

        ''' <summary>
        ''' Returns the point array of the part with the most points; a tie keeps the first one, and
        ''' when every part is empty mInd stays 0 and part 0 is returned.
        ''' </summary>
        Public Function GetMajeurPoints() As MyTriPointArray
            Dim mInd As Integer
            Dim m As Integer = 0
            For i As Integer = 0 To Me.mPts.Count - 1
                If Me.mPts.Item(i).mOp.Length > m Then
                    m = Me.mPts.Item(i).mOp.Length
                    mInd = i
                End If
            Next
            Return Me.mPts.Item(mInd).mOp
        End Function

        ''' <summary>
        ''' Index form of GetMajeurPoints with the same rules: most points wins, the first wins a
        ''' tie, and 0 is returned when no part has points.
        ''' </summary>
        Public Function GetMajeurPointsIndex() As Integer
            Dim mInd As Integer = 0
            Dim m As Integer = 0
            For i As Integer = 0 To Me.mPts.Count - 1
                If Me.mPts.Item(i).mOp.Length > m Then
                    m = Me.mPts.Item(i).mOp.Length
                    mInd = i
                End If
            Next
            Return mInd
        End Function

#Region "Draw"

        ''' <summary>
        ''' The legend cell shows the network's line across the middle of R.
        ''' </summary>
        Public Overloads Overrides Sub DrawLegende(ByVal g As Graphics, ByVal R As RectangleF)
            DrawLegende(g, New PointF() {New PointF(R.Left, R.Top + R.Height / 2), New PointF(R.Right, R.Top + R.Height / 2)})
        End Sub

        ''' <summary>
        ''' Draws the border style along the given horizontal line without closing it.
        ''' </summary>
        Private Overloads Sub DrawLegende(ByVal g As Graphics, ByVal mOp As PointF())

            If IsNothing(mOp) Then Exit Sub

            g.SmoothingMode = SmoothingMode.HighQuality
            Me.Back.Bord.Draw(g, mOp, False)

        End Sub

        ''' <summary>
        ''' Nothing is drawn when the border is off, named "Vierge", or transparent in both colours.
        ''' Every width is first scaled by the map's line ratio TR, then the own border gets an
        ''' extra factor EB / DWidth1 so its width becomes GetEpaisseur's result (e.g. width 2 and
        ''' EB = 6 give a factor of 3). All factors are undone at the end with their reciprocals;
        ''' skipping that would make the widths grow on every redraw.
        ''' </summary>
        Private Sub Draw(ByVal g As Graphics, ByVal Pts As Base.MyPoints)

            If Me.Back.Bord.IsBord = False Then Exit Sub
            If Me.Back.Bord.Nom = "Vierge" Then Exit Sub
            If Me.Back.Bord.Color1.Equals(Color.Transparent) And Me.Back.Bord.Color2.Equals(Color.Transparent) Then Exit Sub

            g.SmoothingMode = SmoothingMode.HighQuality

            'Bord path
            Dim mPathBord As GraphicsPath
            Dim mMajeurPoint As MyTriPoint
            ' Index of the part that carries the schema symbol; it comes from the point
            ' collection's own method, not from GetMajeurPointsIndex of this class.
            Dim mInd As Integer = Me.mPts.GetMajeurPointsIndex

            Dim TR As Single = Me.ParentCarte.GetTransformRapportTrait
            Me.Parent.Inflate(TR)
            Me.Back.Bord.Inflate(TR)
            If Not Me.Parent Is Nothing Then Me.Parent.Back.Bord.Inflate(TR)
            If Not Me.PuceSchema Is Nothing Then Me.PuceSchema.Inflate(TR)

            'calcul epaisseur en fonction du multiplicateur d'épaisseur
            Dim EB As Single = Me.GetEpaisseur(Me.Bord.DWidth1)
            Dim CorrectionEb As Single = EB / Me.Back.Bord.DWidth1
            Me.Back.Bord.Inflate(CorrectionEb)
            Dim EpP As Single = 1
            Dim CorrectionEpP As Single = 1
            ' In proportional analysis the parent layer's border is drawn for every part, widened
            ' by GetEpaisseur, and no schema symbol is drawn in that branch.
            If Not Me.Parent Is Nothing And Not Me.IsMissing AndAlso Me.Parent.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Proportionnelle And Not Me.IsMissing Then
                EpP = Me.GetEpaisseur(Me.Parent.Back.Bord.DWidth1)
                CorrectionEpP = EpP / Me.Parent.Back.Bord.DWidth1
                Me.Parent.Back.Bord.Inflate(CorrectionEpP)

                'Force le dessin du bord en créeant un nouveau chemin... !
                For i As Integer = 0 To Me.mPts.Count - 1
                    ' Each part is drawn as its own path, so separate parts are never joined by a
                    ' connecting stroke.
                    mPathBord = Me.GetPath(i)
                    If mPathBord.PointCount > 1 Then
                        Me.Parent.Back.Bord.Draw(g, mPathBord, False)
                    End If
                    mPathBord.Dispose()
                Next
                Me.Parent.Back.Bord.Inflate(1 / CorrectionEpP)
            Else

                'Force le dessin du bord en créeant un nouveau chemin... !
                For i As Integer = 0 To Me.mPts.Count - 1
                    mPathBord = Me.GetPath(i)
                    If mPathBord.PointCount > 1 Then
                        Me.Back.Bord.Draw(g, mPathBord, False)
                        If i = mInd Then
                            If Not Me.PuceSchema Is Nothing Then
                                ' The symbol sits at the centre of that part taken from the Pts
                                ' argument; the strokes themselves always come from mPts.
                                mMajeurPoint = Pts.Item(i).Center
                                Me.PuceSchema.Draw(g, mMajeurPoint.X, mMajeurPoint.Y)
                            End If
                        End If
                    End If
                    mPathBord.Dispose()
                Next

            End If

            ' Undoes the thickness correction first, then the TR scaling of each style, restoring
            ' the sizes they had on entry.
            Me.Back.Bord.Inflate(1 / CorrectionEb)
            If Not Me.Parent Is Nothing Then Me.Parent.Inflate(1 / TR)
            If Not Me.PuceSchema Is Nothing Then Me.PuceSchema.Inflate(1 / TR)
            If Not Me.Parent Is Nothing Then Me.Parent.Back.Bord.Inflate(1 / TR)
            Me.Back.Bord.Inflate(1 / TR)
        End Sub

        Public Sub Draw(ByVal g As Graphics, ByVal T As MyBord)
            Me.Draw(g, T, False)
        End Sub

        ''' <summary>
        ''' Draws every part with the given border style T. When IsInflate is set, T is scaled by
        ''' the map's line ratio and then restored, and points that were closed on entry are closed
        ''' again at the end.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal T As MyBord, ByVal IsInflate As Boolean)

            g.SmoothingMode = SmoothingMode.HighQuality

            Dim IsOpen As Boolean = Me.IsOpenPTS
            If Not IsOpen Then Me.OpenPTS()

            'Bord path
            Dim mPathBord As GraphicsPath
            Dim TR As Single = Me.ParentCarte.GetTransformRapportTrait
            If IsInflate Then
                T.Inflate(TR)
            End If
            For i As Integer = 0 To Me.mPts.Count - 1
                mPathBord = Me.GetPath(i)
                If mPathBord.PointCount > 1 Then
                    T.Draw(g, mPathBord, False)
                End If
                mPathBord.Dispose()
            Next
            If IsInflate Then T.Inflate(1 / TR)

            If Not IsOpen Then Me.ClosePTS()

        End Sub

        ''' <summary>
        ''' Opens the points only when needed and closes them afterwards, so the caller's open state
        ''' is the same after the call.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics)

            Dim IsOpen As Boolean = Me.IsOpenPTS
            If Not IsOpen Then Me.OpenPTS()

            Me.Draw(g, Me.mPts)

            If Not IsOpen Then Me.ClosePTS()

        End Sub

        ''' <summary>
        ''' File items with non-zero Bounds are skipped only when their intersection with the screen
        ''' has both zero width and zero height; items drawn by hand or with a flat Bounds always
        ''' count as drawable.
        ''' </summary>
        Public Overrides Function IsDrawable(ByVal RealScreenBounds As RectangleF) As Boolean
            'Vérifie si l'objet est visible => amélioration performance
            If Not Me.IsDessine Then
                If Me.Bounds.Width > 0 And Me.Bounds.Height > 0 Then
                    Dim RIntersect As RectangleF = RectangleF.Intersect(Me.Bounds.ToRectangleF, RealScreenBounds)
                    If RIntersect.Width = 0 And RIntersect.Height = 0 Then Return False
                End If
            End If
            Return True
        End Function

#Region "Etiquettes"

        ''' <summary>
        ''' Returns the screen region this label would cover, or an empty region when there is no
        ''' parent, no label, no text, a hidden label, or an anchor outside the clip bounds. The
        ''' anchor is the middle of the central segment of the longest part, found in the same way
        ''' as in GetPosition.
        ''' </summary>
        Public Overrides Function GetRegionEtiquette(ByVal g As Graphics, ByVal ID As String) As Region
            If Me.Parent Is Nothing Then Return New Region
            Dim mScreenBounds As RectangleF = g.ClipBounds
            Dim E As MyEtiquette = Me.Etiquettes(ID)

            If Not E Is Nothing Then
                'Etiquette active, verifie si l'etique est complete
                If E.MacroTexte = "" And E.Texte = "" Then Return New Region
                If Not E.IsAffiche Then Return New Region

                Dim mPTO As MyTriPointArray = Me.GetMajeurPoints
                If mPTO Is Nothing Then Exit Function

                Dim n, n2 As Integer
                If mPTO.Count / 2 = Int(mPTO.Count / 2) Then
                    n = mPTO.Count / 2 - 1
                    n2 = mPTO.Count / 2
                Else
                    n = Math.Floor(mPTO.Count / 2)
                    n2 = Math.Ceiling(mPTO.Count / 2)
                End If

                Dim mPt1 As MyTriPoint = mPTO.Item(n)
                Dim mPt2 As MyTriPoint = mPTO.Item(n2)
                Do While mPt2.Equals(mPt1) And n2 < mPTO.Count - 1
                    n2 += 1
                    mPt2 = mPTO.Item(n2)
                Loop
                Do While mPt2.Equals(mPt1) And n > 0
                    n -= 1
                    mPt1 = mPTO.Item(n)
                Loop
                'Current Pts1 and Pts2 : Directional
                Dim mPTPScreen As PointF = Me.ParentCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint((mPt1.X + mPt2.X) / 2, (mPt1.Y + mPt2.Y) / 2))

                ' The text macro is evaluated against this item's row in the layer's table, which
                ' is why the table and row are set before GetTexte.
                E.mT.TaSELRAZO = Me.Parent.TableSELRAZO
                E.mT.IndexPositionDansFichier = Me.IndexPostionDansFichier
                E.Texte = E.mT.GetTexte(E.MacroTexte)
                E.PositionTemporaire = Point.Round(mPTPScreen)

                If E.Texte <> "" Then

                    If E.PosText = 9 Then
                    ElseIf E.PosText = 10 Then
                        mPTPScreen = mPTO.Item(0).ToPointF
                    ElseIf E.PosText = 11 Then
                        mPTPScreen = mPTO.Item(mPTO.Count - 1).ToPointF
                    ElseIf E.PosText = 12 Then
                        ' PosText 12 turns the label along the central segment and folds the angle
                        ' into -90 to 90 so the text is never upside down, e.g. a 150 degree
                        ' segment gives -150, then +180 = 30.
                        E.Angle = -MyGeometry.RadToDeg(MyGeometry.GetAngleDroite(mPt1.ToPointF, mPt2.ToPointF))
                        If E.Angle > 90 Then E.Angle -= 180
                        If E.Angle < -90 Then E.Angle += 180
                    End If

                    If Not mScreenBounds.Contains(mPTPScreen.X, mPTPScreen.Y) Then Return New Region

                    ' For a merged label, every child gets the table and row before
                    ' CalculRectangleFusion computes the combined rectangle; when that rectangle
                    ' is empty the code falls through to the single-label region.
                    If Me.Etiquettes.HasFusionnedChild(E.ID) Then
                        Dim mFusionnedIDList As List(Of String) = Me.Etiquettes.GetListeFusionnedChilds(E.ID)
                        Dim mEtiquettes As New List(Of MyEtiquette)
                        For j As Integer = 0 To mFusionnedIDList.Count - 1
                            Me.Etiquettes.Item(mFusionnedIDList(j)).T.TaSELRAZO = Me.Parent.TableSELRAZO
                            Me.Etiquettes.Item(mFusionnedIDList(j)).T.IndexPositionDansFichier = Me.IndexPostionDansFichier
                            mEtiquettes.Add(Me.Etiquettes.Item(mFusionnedIDList(j)))
                        Next

                        E.CalculRectangleFusion(g, E.PositionTemporaire.X, E.PositionTemporaire.Y, mEtiquettes)

                        Dim mBounds As Rectangle = E.mT.GetBounds(CInt(mPTPScreen.X), CInt(mPTPScreen.Y))
                        If mBounds.Width > 0 And mBounds.Height > 0 Then
                            Dim r As New Region
                            r.MakeEmpty()
                            r.Union(mBounds)
                            Return r
                        End If

                    End If

                    E.SetRetiquette(g, E.Texte)
                    Return E.mT.GetRegion(g, CInt(mPTPScreen.X), CInt(mPTPScreen.Y))

                End If
            End If

            Return New Region

        End Function

        ''' <summary>
        ''' The filter runs unless the caller already applied it; the handler is attached only for
        ''' the duration of AppliquerFiltre, so results are not received twice and handlers do not
        ''' pile up across calls. IsAffiche is tested only after filtering.
        ''' </summary>
        Public Overrides Sub DrawEtiquette(ByVal g As Graphics, ByVal ID As String, ByVal IsFiltreApplied As Boolean)

            If Me.Parent Is Nothing Then Exit Sub

            Dim E As MyEtiquette = Me.Etiquettes.Item(ID)
            If Not E Is Nothing Then
                'Etiquette active, verifie si l'etique est complete
                If E.MacroTexte = "" And E.Texte = "" Then Exit Sub

                If Not IsFiltreApplied Then
                    AddHandler E.mT.ResFiltre, AddressOf Me.Etiquette_ResFiltre
                    E.mT.AppliquerFiltre()
                    RemoveHandler E.mT.ResFiltre, AddressOf Me.Etiquette_ResFiltre
                End If

                If Not E.IsAffiche Then Exit Sub

                Dim IsOpen As Boolean = Me.IsOpenPTS
                If Not IsOpen Then Me.OpenPTS()
                ' The anchor here comes from the whole path, not from the longest part as in
                ' GetRegionEtiquette. The path holds its own copy of the points, so closing the
                ' points right after building it does not affect it.
                Dim mPath As GraphicsPath = Me.GetPath
                If Not IsOpen Then Me.ClosePTS()
                If mPath Is Nothing Then Exit Sub
                If IsNothing(mPath.PathPoints) Then Exit Sub
                Dim n, n2 As Integer
                If mPath.PathPoints.Length / 2 = Int(mPath.PathPoints.Length / 2) Then
                    n = mPath.PathPoints.Length / 2 - 1
                    n2 = mPath.PathPoints.Length / 2
                Else
                    n = Math.Floor(mPath.PathPoints.Length / 2)
                    n2 = Math.Ceiling(mPath.PathPoints.Length / 2)
                End If
                Dim mPt1 As PointF = mPath.PathPoints(n)
                Dim mPt2 As PointF = mPath.PathPoints(n2)

                Do While mPt2.Equals(mPt1) And n2 < mPath.PathPoints.Length - 1
                    n2 += 1
                    mPt2 = mPath.PathPoints(n2)
                Loop
                Do While mPt2.Equals(mPt1) And n > 0
                    n -= 1
                    mPt1 = mPath.PathPoints(n)
                Loop
                'Current Pts1 and Pts2 : Directional
                Dim mPTPScreen As PointF = Me.ParentCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint((mPt1.X + mPt2.X) / 2, (mPt1.Y + mPt2.Y) / 2))


                E.mT.TaSELRAZO = Me.Parent.TableSELRAZO
                E.mT.IndexPositionDansFichier = Me.IndexPostionDansFichier
                E.Texte = E.mT.GetTexte(E.MacroTexte)
                E.PositionTemporaire = Point.Round(mPTPScreen)

                If E.Texte <> "" Then

                    ' The label is drawn with the export font and switched back to the drawing
                    ' font afterwards; EpObjet 0 removes any offset for the object's thickness.
                    E.F = Config.Déclarations.CONFIG.CARTE.GetFontExport(E.F)
                    E.EpObjet = 0

                    ' PosText 9 draws the text along the path, 10 and 11 at its first and last
                    ' point, 12 at the midpoint turned to the segment, and any other value at the
                    ' midpoint unturned.
                    If E.PosText = 9 Then
                        E.Draw(g, mPath)
                    ElseIf E.PosText = 10 Then
                        mPTPScreen = mPath.PathPoints(0)
                        E.Draw(g, CInt(mPTPScreen.X), CInt(mPTPScreen.Y))
                    ElseIf E.PosText = 11 Then
                        mPTPScreen = mPath.PathPoints(mPath.PathPoints.Length - 1)
                        E.Draw(g, CInt(mPTPScreen.X), CInt(mPTPScreen.Y))
                    ElseIf E.PosText = 12 Then
                        E.Angle = -MyGeometry.RadToDeg(MyGeometry.GetAngleDroite(mPt1, mPt2))
                        If E.Angle > 90 Then E.Angle -= 180
                        If E.Angle < -90 Then E.Angle += 180
                        E.Draw(g, CInt(mPTPScreen.X), CInt(mPTPScreen.Y))
                    Else
                        E.Draw(g, CInt(mPTPScreen.X), CInt(mPTPScreen.Y))
                    End If

                    E.F = Config.Déclarations.CONFIG.CARTE.GetFontDessin(E.F)

                End If
            End If

        End Sub

#End Region

#Region "DrawSommets"

        ''' <summary>
        ''' Skips items outside the given real bounds before drawing the node names.
        ''' </summary>
        Public Sub DrawSommets(ByVal g As Graphics, ByVal ReelBounds As MyRectangleF)
            If Me.Parent Is Nothing Then Exit Sub
            If Not Me.IsDrawable(ReelBounds.ToRectangleF) Then Exit Sub
            Me.DrawSommets(g)
        End Sub

        ''' <summary>
        ''' Writes the origin name at the path's first point and the destination name at its last
        ''' point. The points are opened here and left open.
        ''' </summary>
        Public Sub DrawSommets(ByVal g As Graphics)

            If Me.Parent Is Nothing Then Exit Sub

            Me.OpenPTS()
            Dim mPath As GraphicsPath = Me.GetPath
            If mPath Is Nothing Then Exit Sub
            If IsNothing(mPath.PathPoints) Then Exit Sub
            ' g draws in map units: the names are drawn in pixels, at the path's ends on the image.
            mPath.Transform(g.Transform)
            Dim Etat As GraphicsState = g.Save()
            g.ResetTransform()
            Dim mBounds As RectangleF = mPath.GetBounds
            Dim PtA As PointF = mPath.PathPoints(0)
            Dim PtB As PointF = mPath.PathPoints(mPath.PathPoints.Length - 1)


            ' The shared labels are overwritten with the node names on each call.
            Me.EtiquetteA.Texte = Me.mNoeudOri
            Me.EtiquetteB.Texte = Me.mNoeudDest

            If Me.EtiquetteA.Texte <> "" Then

                Me.EtiquetteA.IsAffiche = True
                Me.EtiquetteA.F = Config.Déclarations.CONFIG.CARTE.GetFontExport(Me.EtiquetteA.F)
                Me.EtiquetteA.EpObjet = 0
                ' In the Dijkstra window mode the origin label moves up and the destination label
                ' moves down by half the label height, so names of nodes that share a point do not
                ' sit on top of each other.
                If Me.Parent.ToReseaux.IsModeFenetreDijkstra Then
                    Me.EtiquetteA.Draw(g, CInt(PtA.X), CInt(PtA.Y - Me.EtiquetteA.mREtiquette.Height / 2))
                Else
                    Me.EtiquetteA.Draw(g, CInt(PtA.X), CInt(PtA.Y))
                End If
                Me.EtiquetteA.F = Config.Déclarations.CONFIG.CARTE.GetFontDessin(Me.EtiquetteA.F)

            End If

            If Me.EtiquetteB.Texte <> "" Then

                Me.EtiquetteB.IsAffiche = True
                Me.EtiquetteB.F = Config.Déclarations.CONFIG.CARTE.GetFontExport(Me.EtiquetteB.F)
                Me.EtiquetteB.EpObjet = 0
                If Me.Parent.ToReseaux.IsModeFenetreDijkstra Then
                    Me.EtiquetteB.Draw(g, CInt(PtB.X), CInt(PtB.Y + Me.EtiquetteB.mREtiquette.Height / 2))
                Else
                    Me.EtiquetteB.Draw(g, CInt(PtB.X), CInt(PtB.Y))
                End If
                Me.EtiquetteB.F = Config.Déclarations.CONFIG.CARTE.GetFontDessin(Me.EtiquetteB.F)

            End If
            ' Restores the transform saved before the reset, so later drawing is again in map
            ' units.
            g.Restore(Etat)

        End Sub

#End Region

#Region "DrawFordFulkerson"

        ''' <summary>
        ''' Arrows are drawn first, then the flow texts, both only for items inside the given
        ''' bounds.
        ''' </summary>
        Public Sub DrawFlotsFordFulkerson(ByVal g As Graphics, ByVal ReelBounds As MyRectangleF)
            If Me.Parent Is Nothing Then Exit Sub
            If Not Me.IsDrawable(ReelBounds.ToRectangleF) Then Exit Sub
            Me.DrawFlechesFlotsFordFulkerson(g)
            Me.DrawEtiquettesFlotsFordFulkerson(g)
        End Sub

        ''' <summary>
        ''' Needs arrows switched on in the layer and at least one capacity. The label texts are
        ''' worked out first because an arrow is drawn only for a direction whose label text is not
        ''' empty.
        ''' </summary>
        Public Sub DrawFlechesFlotsFordFulkerson(ByVal g As Graphics)
            If Me.Parent Is Nothing Then Exit Sub
            If Not Me.Parent.ToReseaux.IsFleches Then Exit Sub
            If Me.mCapaciteAversB = "" And Me.mCapaciteBversA = "" Then Exit Sub

            Me.OpenPTS()
            Dim mPath As GraphicsPath = Me.GetPath
            If mPath Is Nothing Then Exit Sub
            If IsNothing(mPath.PathPoints) Then Exit Sub
            ' g draws in map units: the arrows are drawn in pixels, at the path's place on the image.
            mPath.Transform(g.Transform)
            Dim Etat As GraphicsState = g.Save()
            g.ResetTransform()
            Dim mBounds As RectangleF = mPath.GetBounds
            Dim PtA As PointF
            Dim PtB As PointF

            Me.EtiquetteA.Texte = ""
            Dim a As Double
            ' A to B text: the flow if it is numeric, above zero and has a capacity; with
            ' IsCapacite, "/capacity" is appended, so flow "3" and capacity "5" give "3/5", and
            ' flow "0" gives just "5".
            If IsNumeric(Me.mFlotAversB) And Me.mCapaciteAversB <> "" Then
                a = CDbl(Me.mFlotAversB)
                If a > 0 Then
                    Me.EtiquetteA.Texte = Me.mFlotAversB
                End If
            End If

            Dim b As Double
            If Me.Parent.ToReseaux.IsCapacite And Me.mCapaciteAversB <> "" Then
                If Me.EtiquetteA.Texte <> "" Then
                    Me.EtiquetteA.Texte = Me.EtiquetteA.Texte & "/" & Me.mCapaciteAversB
                Else
                    Me.EtiquetteA.Texte = Me.EtiquetteA.Texte & Me.mCapaciteAversB
                End If
            End If

            Me.EtiquetteB.Texte = ""
            ' The B to A flow is not tied to its capacity being set, unlike the A to B flow above.
            If IsNumeric(Me.mFlotBversA) Then
                b = CDbl(Me.mFlotBversA)
                If b > 0 Then
                    Me.EtiquetteB.Texte = Me.mFlotBversA
                End If
            End If

            If Me.Parent.ToReseaux.IsCapacite And Me.mCapaciteBversA <> "" Then
                If Me.EtiquetteB.Texte <> "" Then
                    Me.EtiquetteB.Texte = Me.EtiquetteB.Texte & "/" & Me.mCapaciteBversA
                Else
                    Me.EtiquetteB.Texte = Me.EtiquetteB.Texte & Me.mCapaciteBversA
                End If
            End If

            'Direction Fleches
            If mPath.PathPoints.Length / 2 = Int(mPath.PathPoints.Length / 2) Then
                ' The arrows sit on the path's two middle points: 4 points give indices 1 and 2,
                ' and 5 points give 2 and 3.
                PtA = mPath.PathPoints(mPath.PathPoints.Length / 2 - 1)
                PtB = mPath.PathPoints(mPath.PathPoints.Length / 2)
            Else
                PtA = mPath.PathPoints(Math.Floor(mPath.PathPoints.Length / 2))
                PtB = mPath.PathPoints(Math.Ceiling(mPath.PathPoints.Length / 2))
            End If

            ' One arrow cap serves both directions; each arrow takes the interior colour of its
            ' label's background, and the B to A arrow simply swaps the two points.
            Dim AAC As AdjustableArrowCap = Me.GetAdjustableArrowCap
            Dim B0 As SolidBrush
            Dim Pts01(1) As PointF
            If Me.EtiquetteA.Texte <> "" Then
                Pts01(0) = PtA
                Pts01(1) = PtB
                B0 = New SolidBrush(Me.EtiquetteA.BackTexte.Interieur.Col1)
                Call DrawFleche(g, 1, Pts01, AAC, B0)
                B0.Dispose()
            End If

            Dim B1 As SolidBrush
            Dim Pts11(1) As PointF
            If Me.EtiquetteB.Texte <> "" Then
                Pts11(0) = PtB
                Pts11(1) = PtA
                B1 = New SolidBrush(EtiquetteB.BackTexte.Interieur.Col1)
                Call DrawFleche(g, 1, Pts11, AAC, B1)
                B1.Dispose()
            End If
            g.Restore(Etat)

        End Sub

        Public Function GetAdjustableArrowCap() As AdjustableArrowCap
            ' A filled cap 5 pen widths wide and high, with its base pushed in by 0.3.
            Dim mAAC As New AdjustableArrowCap(5, 5)
            mAAC.MiddleInset = 0.3
            mAAC.Filled = True
            Return mAAC
        End Function

        ''' <summary>
        ''' Draws a curve (tension 0.5) through the points using a pen of width Epaisseur that ends
        ''' with the given cap; a width of 0 draws nothing.
        ''' </summary>
        Public Sub DrawFleche(ByVal g As Graphics, ByVal Epaisseur As Integer, ByVal oP As PointF(), ByVal AAC As AdjustableArrowCap, ByVal B As Brush)

            If Epaisseur = 0 Then Exit Sub

            Dim mPath As New GraphicsPath
            mPath.AddCurve(oP, 0.5)
            Dim mBounds As RectangleF = mPath.GetBounds
            mBounds.Inflate(Epaisseur, Epaisseur) 'Compensation epaisseur trait
            mBounds.Offset((0 - Epaisseur) / 2, (0 - Epaisseur) / 2)

            Dim Pen1 As New Pen(B, Epaisseur)
            Pen1.CustomEndCap = AAC
            g.DrawPath(Pen1, mPath)

            mPath.Dispose()
            Pen1.Dispose()

        End Sub

        ''' <summary>
        ''' Builds the same texts as DrawFlechesFlotsFordFulkerson and also clears the macros, so
        ''' the plain text is what gets drawn; it needs only one capacity, not the arrow setting.
        ''' The texts are placed at the midpoint of the two middle path points.
        ''' </summary>
        Public Sub DrawEtiquettesFlotsFordFulkerson(ByVal g As Graphics)
            If Me.Parent Is Nothing Then Exit Sub

            If Me.mCapaciteAversB = "" And Me.mCapaciteBversA = "" Then Exit Sub

            Me.OpenPTS()
            Dim mPath As GraphicsPath = Me.GetPath
            If mPath Is Nothing Then Exit Sub
            ' g draws in map units: the flows are written in pixels, at the path's place on the image.
            mPath.Transform(g.Transform)
            Dim Etat As GraphicsState = g.Save()
            g.ResetTransform()
            Dim mBounds As RectangleF = mPath.GetBounds
            Dim PtsM As PointF
            Dim PtA As PointF
            Dim PtB As PointF

            Me.EtiquetteA.Texte = ""
            Me.EtiquetteA.MacroTexte = ""
            Dim a As Double
            If IsNumeric(Me.mFlotAversB) And Me.mCapaciteAversB <> "" Then
                a = CDbl(Me.mFlotAversB)
                If a > 0 Then
                    Me.EtiquetteA.Texte = Me.mFlotAversB
                End If
            End If

            Dim b As Double
            If Me.Parent.ToReseaux.IsCapacite And Me.mCapaciteAversB <> "" Then
                If Me.EtiquetteA.Texte <> "" Then
                    Me.EtiquetteA.Texte = Me.EtiquetteA.Texte & "/" & Me.mCapaciteAversB
                Else
                    Me.EtiquetteA.Texte = Me.EtiquetteA.Texte & Me.mCapaciteAversB
                End If
            End If

            Me.EtiquetteB.Texte = ""
            Me.EtiquetteB.MacroTexte = ""
            If IsNumeric(Me.mFlotBversA) Then
                b = CDbl(Me.mFlotBversA)
                If b > 0 Then
                    Me.EtiquetteB.Texte = Me.mFlotBversA
                End If
            End If

            If Me.Parent.ToReseaux.IsCapacite And Me.mCapaciteBversA <> "" Then
                If Me.EtiquetteB.Texte <> "" Then
                    Me.EtiquetteB.Texte = Me.EtiquetteB.Texte & "/" & Me.mCapaciteBversA
                Else
                    Me.EtiquetteB.Texte = Me.EtiquetteB.Texte & Me.mCapaciteBversA
                End If
            End If

            'Direction Fleches
            If mPath.PathPoints.Length / 2 = Int(mPath.PathPoints.Length / 2) Then
                PtA = mPath.PathPoints(mPath.PathPoints.Length / 2 - 1)
                PtB = mPath.PathPoints(mPath.PathPoints.Length / 2)
                PtsM = New PointF((PtA.X + PtB.X) / 2, (PtA.Y + PtB.Y) / 2)
            Else
                PtA = mPath.PathPoints(Math.Floor(mPath.PathPoints.Length / 2))
                PtB = mPath.PathPoints(Math.Ceiling(mPath.PathPoints.Length / 2))
                PtsM = New PointF((PtA.X + PtB.X) / 2, (PtA.Y + PtB.Y) / 2)
            End If

            If Me.EtiquetteA.Texte <> "" Then
                Me.EtiquetteA.IsAffiche = True
                Me.EtiquetteA.F = Config.Déclarations.CONFIG.CARTE.GetFontExport(Me.EtiquetteA.F)
                Me.EtiquetteA.EpObjet = 0
                ' In the Ford-Fulkerson window mode the A to B text goes half a label height above
                ' the midpoint and the B to A text half a height below it.
                If Me.Parent.ToReseaux.IsModeFenetreFordFulkerson Then
                    Me.EtiquetteA.Draw(g, CInt(PtsM.X), CInt(PtsM.Y - Me.EtiquetteA.mREtiquette.Height / 2))
                End If
                Me.EtiquetteA.F = Config.Déclarations.CONFIG.CARTE.GetFontDessin(Me.EtiquetteA.F)
            End If

            If Me.EtiquetteB.Texte <> "" Then
                Me.EtiquetteB.IsAffiche = True
                Me.EtiquetteB.F = Config.Déclarations.CONFIG.CARTE.GetFontExport(Me.EtiquetteB.F)
                Me.EtiquetteB.EpObjet = 0
                If Me.Parent.ToReseaux.IsModeFenetreFordFulkerson Then
                    Me.EtiquetteB.Draw(g, CInt(PtsM.X), CInt(PtsM.Y + Me.EtiquetteB.mREtiquette.Height / 2))
                Else
                    Me.EtiquetteB.Draw(g, CInt(PtsM.X), CInt(PtsM.Y))
                End If
                Me.EtiquetteB.F = Config.Déclarations.CONFIG.CARTE.GetFontDessin(Me.EtiquetteB.F)
            End If
            g.Restore(Etat)

        End Sub

#End Region

#End Region

#Region "Clone"

        ''' <summary>
        ''' Copies the network fields onto the base clone, with cloned points and labels; mPath is
        ''' not copied, so the copy needs OpenPath before its cache is used.
        ''' </summary>
        Public Overrides Function Clone() As MyCoucheItemFactory
            Dim n As MyReseau = MyBase.Clone

            n.mNoeudOri = Me.mNoeudOri
            n.mNoeudDest = Me.mNoeudDest
            n.DistanceOriDest = Me.DistanceOriDest

            n.mFlotAversB = Me.mFlotAversB
            n.mFlotBversA = Me.mFlotBversA
            n.mCapaciteAversB = Me.mCapaciteAversB
            n.mCapaciteBversA = Me.mCapaciteBversA
            n.mPts = Me.mPts.Clone

            n.EtiquetteA = Me.EtiquetteA.Clone
            n.EtiquetteB = Me.EtiquetteB.Clone

            Return n
        End Function

#End Region

#Region "Dispose"

        ''' <summary>
        ''' Releases the points, the schema symbol and the cached path, and sets the path to Nothing
        ''' so it cannot be disposed a second time.
        ''' </summary>
        Public Overrides Sub Dispose()

            If Not Me.mPts Is Nothing Then Me.mPts.Dispose()
            If Not Me.PuceSchema Is Nothing Then
                If Not Me.PuceSchema.Symbol Is Nothing Then
                    Me.PuceSchema.Symbol.Dispose()
                End If
            End If
            If Not Me.mPath Is Nothing Then
                Me.mPath.Dispose()
                Me.mPath = Nothing
            End If

        End Sub

#End Region

#End Region

    End Class

End Namespace
