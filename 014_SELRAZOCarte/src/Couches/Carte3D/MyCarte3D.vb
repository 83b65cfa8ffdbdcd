' Draws a set of map shapes as raised 3D blocks. Each shape's outline is lifted by a height taken
' from its numeric value, rotated by three angles and painted as shaded side faces with the shape
' itself on top. SetParentCarte must run first: it keeps the real shapes in oC and a working copy
' in mCarte, whose values AffecteZ turns into heights. Draw sorts the shapes by centre Y, rebuilds
' the copy's points from oC on every pass and paints them in that order. Redraw splits the map
' into bitmap tiles, calls Draw for each tile and saves the tiles as a layer.
Imports System.Drawing
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config
Imports Selrazo.Carte.Serialisation


Namespace Couches.Carte3D

<System.Serializable()> Partial Public Class MyCarte3D
    Implements System.ICloneable
    Implements ISerializable

    ''' <summary>
    ''' Rotation angles about X, Y and Z in radians, because Rotate passes them straight to Math.Cos
    ''' and Math.Sin.
    ''' </summary>
    Public RotationVecteur As New MyTriPoint
    Public IsAffiche As Boolean = False
    ''' <summary>
    ''' Upper end of the height range: SetParentCarte passes it to AffecteZ, so the largest value
    ''' becomes this height.
    ''' </summary>
    Public Hauteur3D As Integer = 100
    ''' <summary>
    ''' Base colour of the side faces; Draw darkens it per face according to the slope of the face's
    ''' top edge.
    ''' </summary>
    Public ColorFace As System.Drawing.Color = Drawing.Color.LightBlue
    ''' <summary>
    ''' Indices into oC and mCarte in paint order, rebuilt by TriTableau on each Draw.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Private TOrderDraw() As Integer
    <NonSerialized()> <NonSerialisable()> Public oC As MyCartes
    ''' <summary>
    ''' Working copy of oC's shapes, lifted and rotated by Draw; SetParentCarte makes it.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public mCarte As MyCartes


    ''' <summary>
    ''' Pixel offset added to the translation in Draw, moving the whole 3D drawing on the layer.
    ''' </summary>
    Public mPositionRelative As New System.Drawing.Point

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Draws nothing until SetParentCarte has set both oC and mCarte. oC's bounds are temporarily
    ''' recentred on the origin, so the rotation turns about the map centre, and are restored at the
    ''' end.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)
        If oC Is Nothing Then Exit Sub
        If IsAffiche = False Then Exit Sub
        If Not mCarte Is Nothing Then
            Dim GS As Drawing2D.GraphicsState
            Dim R As MyRectangleF = oC.Bounds
            oC.SetBoundsSansRedraw(New MyRectangleF(-oC.Bounds.Width / 2.0F, -oC.Bounds.Height / 2.0F, oC.Bounds.Width, oC.Bounds.Height))
            GS = g.Save
            ' Move the drawing back from the centred origin to the map's centre on the layer, plus
            ' its position offset.
            g.TranslateTransform(R.X + R.Width / 2 + mPositionRelative.X, R.Y + R.Height / 2 + mPositionRelative.Y)
            SetOrderDraw()
            For i As Integer = 0 To TOrderDraw.Length - 1
                ' The clone and the real shape are picked by the same index, so mCarte must hold
                ' the same shapes in the same order as oC.
                Dim Carte_Clone As MyCarte = mCarte(TOrderDraw(i))
                Dim Carte_Reel As MyCarte = oC(TOrderDraw(i))
                ' A fresh Clone of the real points is taken on each pass, because the loops below
                ' overwrite the clone's points with rotated top points, and the points are
                ' disposed after drawing.
                Carte_Clone.mPts = Carte_Reel.mPts.Clone()
                ' The points are turned into pixels through the recentred bounds, about the map
                ' centre, before they are raised and rotated, as the 3D view draws them.
                For Each Pt As MyPoint In Carte_Clone.mPts
                    For n As Integer = 0 To Pt.mOp.Count - 1
                        Pt.mOp(n) = New MyTriPoint(oC.GetPTPBoxFromReelCoordonnees(Pt.mOp(n)))
                    Next
                Next
                For j As Integer = 0 To Carte_Clone.mPts.Count - 1
                    Dim p As MyPoint = Carte_Clone.mPts(j)
                    Dim P1 As MyTriPoint = Nothing
                    Dim P1B As MyTriPoint = Nothing
                    Dim P2 As MyTriPoint = Nothing
                    Dim P2B As MyTriPoint = Nothing


                    ' Each edge becomes one side face from its base points (stored Z) to its top
                    ' points (Z = -Valeur, raised as the 3D view raises them), both rotated.
                    For k As Integer = 1 To p.mOp.Count - 1
                        ' P2 is Nothing only on the first edge of each part. There both the base
                        ' and the top of the first vertex are computed. Later edges reuse the
                        ' previous edge's end, since that vertex has already been replaced by its
                        ' rotated top and cannot be rotated again.
                        If P2 Is Nothing Then
                            P1 = Rotate(p.mOp(k - 1), RotationVecteur)
                            p.mOp(k - 1).Z = -CDbl(Carte_Clone.Valeur)
                            P1B = Rotate(p.mOp(k - 1), RotationVecteur)
                            p.mOp(k - 1) = P1B
                        Else
                            P1 = P2
                            P1B = P2B
                        End If
                        P2 = Rotate(p.mOp(k), RotationVecteur)
                        p.mOp(k).Z = -CDbl(Carte_Clone.Valeur)
                        P2B = Rotate(p.mOp(k), RotationVecteur)

                        ' The rotated top point is stored back so that DrawInterieur and
                        ' DrawContour later draw the shape's outline at roof height.
                        p.mOp(k) = P2B
                        Dim gs2 As New Drawing2D.GraphicsPath
                        gs2.StartFigure()
                        gs2.AddLine(P1.ToPointF, P1B.ToPointF)
                        gs2.AddLine(P1B.ToPointF, P2B.ToPointF)
                        gs2.AddLine(P2B.ToPointF, P2.ToPointF)
                        gs2.AddLine(P2.ToPointF, P1.ToPointF)
                        gs2.CloseFigure()
                        Dim tan As Double
                        Dim Value As Integer
                        ' Shade comes from the top edge's screen slope: Value = 100 / (1 +
                        ' |dy/dx|). A flat edge gives 100 (full colour), a slope of 1 gives 50 and
                        ' a slope of 3 gives 25. A vertical edge (dx = 0) gives 0, which is black.
                        If P2B.X <> P1B.X Then
                            tan = Math.Abs((P2B.Y - P1B.Y) / (P2B.X - P1B.X))

                            If tan > 0 Then
                                Value = 100 / (1 + tan)
                            Else
                                Value = 100
                            End If
                        Else
                            Value = 0
                        End If
                        Dim coul As Color = Color.FromArgb(255, ColorFace.R * Value / 100, ColorFace.G * Value / 100, ColorFace.B * Value / 100)
                        Dim b2 As New SolidBrush(coul)
                        g.FillPath(b2, gs2)
                        b2.Dispose()
                        gs2.Dispose()
                    Next
                Next
                ' The roof is drawn after all the side faces, so it covers them. Shapes are drawn
                ' in TOrderDraw order, so later shapes overlap earlier ones.
                Carte_Clone.DrawInterieur(g)
                Carte_Clone.DrawContour(g)
                Carte_Clone.DrawSymbole(g)
                Carte_Clone.mPts.Dispose()
            Next
            GC.Collect()
            g.Restore(GS)
            oC.SetBoundsSansRedraw(R)
        End If
    End Sub

    ''' <summary>
    ''' oC must already be set by SetParentCarte. When the view is shown, each tile is drawn into
    ''' its own bitmap and saved under the layer name. When it is hidden, the layer entry is
    ''' removed.
    ''' </summary>
    Public Sub Redraw()
        Dim Nom As String = "REPRESENTATION 3D"
        If IsAffiche Then
            If oC.ListeBMP.Contains(Nom) = False Then
                oC.ListeBMP.Add(Nom, New MyBMPCalque(True, Me))
            End If
            oC.onProgressInfoText("Dessin de la représentation 3D")

            ' Each tile reports one progress step. The tile index i is 1-based here and is saved
            ' as i - 1.
            Dim ni As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
            For i As Integer = 1 To ni
                oC.onPerformStep()
                Dim R As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)

                Dim bmp As Bitmap
                bmp = New Bitmap(R.Width, R.Height)
                oC.onProgressInfoText("Dessin de la représentation 3D " & i.ToString)
                bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                Dim g As Graphics = Graphics.FromImage(bmp)

                ' Shifts the tile's region onto the bitmap origin. For example, with a tile at X
                ' 1000, a map point at (1200, 50) lands at (200, 50) in the bitmap.
                g.TranslateTransform(-R.X, -R.Y)
                g.Clear(Color.Transparent)
                Draw(g)
                g.Dispose()

                oC.SaveCalque(bmp, Nom, i - 1)
                bmp.Dispose()
            Next
        Else
            oC.ListeBMP.Remove(Nom)
        End If
    End Sub

    ''' <summary>
    ''' Returns True as soon as any of the three angles is non-zero.
    ''' </summary>
    Public Function IsRotation() As Boolean
        If Not RotationVecteur.X = 0 Or Not RotationVecteur.Y = 0 Or Not RotationVecteur.Z = 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Sub SetParentCarte(ByVal Cs As MyCartes)
        oC = Cs
        ' mCarte becomes a copy of the shapes without a spatial index, so lifting and rotating
        ' never touches oC.
        mCarte = Cs.CloneSansSpatialIndex
        ' The heights the 3D view showed when it was applied.
        AffecteZ(Hauteur3D)
    End Sub

    ''' <summary>
    ''' Heights are derived only from a numeric value field; otherwise Valeur is used as it is.
    ''' Scales values linearly to 0..H: with Min 10, Max 30 and H 100, a value of 20 becomes 50.
    ''' Missing values become 0. When Max equals Min, values are left as they are.
    ''' </summary>
    Friend Sub AffecteZ(ByVal H As Integer)
        ' Leaves Valeur unchanged when no value field is selected (index -1) or the field is not
        ' numeric.
        If mCarte.ValeurIndex = -1 OrElse mCarte.ValueType <> Fonctions.TypeValeur.Numerique Then Exit Sub
        mCarte.CalculeSTATS()
        Dim MaxStat As Double = mCarte.Stat.Max
        Dim MinStat As Double = mCarte.Stat.Min

        If MaxStat > MinStat Then
            For Each C As MyCarte In mCarte
                Dim Value As Double = 0
                If Not C.IsMissing Then
                    Dim ValTmp As Double = CDbl(C.Valeur)
                    Value = ((ValTmp - MinStat) / (MaxStat - MinStat)) * H
                End If
                C.Valeur = CStr(Value)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rescales existing heights by the ratio of the two values. For example, a height of 50 with
    ''' OldValue 100 and NewValue 200 becomes 100.
    ''' </summary>
    Private Sub AffecteZ(ByVal NewValue As Integer, ByVal OldValue As Integer)
        Dim Carte_Clone As MyCarte
        For Each Carte_Clone In mCarte
            Carte_Clone.Valeur = Carte_Clone.Valeur * NewValue / OldValue
        Next
    End Sub

    ''' <summary>
    ''' Sort keys are the centre Y of the part that GetMajeurPoints returns for each shape in oC, in
    ''' real coordinates. The array is sized from mCarte, so both lists must have the same count.
    ''' </summary>
    Private Function SetOrderDraw()
        Dim I As Integer
        Dim Tableau() As Double
        ReDim Tableau(mCarte.Count - 1)
        I = 0
        For Each Carte_Clone As MyCarte In oC
            For Each p As MyPoint In Carte_Clone.mPts
                p.CalculCentre()
            Next
            Dim R As MyPoint
            R = Carte_Clone.mPts.GetMajeurPoints

            Tableau(I) = R.Center.Y
            I += 1
        Next
        TriTableau(Tableau)
    End Function

    ''' <summary>
    ''' Insertion sort that sorts U in place and moves TOrderDraw along with it, so each entry ends
    ''' up holding the original index of the value now in that slot. For example, U {5, 2, 8} gives
    ''' TOrderDraw {1, 0, 2}. An empty or one-element array makes no swaps.
    ''' </summary>
    Private Sub TriTableau(ByRef U() As Double)
        Dim I, J, M As Integer
        Dim MM As Double
        ReDim TOrderDraw(UBound(U))
        For I = 0 To UBound(U)
            TOrderDraw(I) = I
        Next
        For I = 1 To UBound(U)
            M = I
            While U(M) < U(M - 1)
                MM = U(M - 1)
                J = TOrderDraw(M - 1)
                U(M - 1) = U(M)
                TOrderDraw(M - 1) = TOrderDraw(M)
                U(M) = MM
                TOrderDraw(M) = J
                If M = 1 Then Exit While
                M = M - 1
            End While
            If U(1) < U(0) Then
                MM = U(0)
                J = TOrderDraw(0)
                U(0) = U(1)
                TOrderDraw(0) = TOrderDraw(1)
                U(1) = MM
                TOrderDraw(1) = J
                M = M - 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Multiplies the point by a rotation matrix built from the three angles in R, and returns a
    ''' new point, leaving the input unchanged.
    ''' </summary>
    Private Function Rotate(ByVal Point As MyTriPoint, ByVal R As MyTriPoint) As MyTriPoint
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        X = Point.X * (Math.Cos(R.Z) * Math.Cos(R.Y)) + _
            Point.Y * (Math.Sin(R.Z) * Math.Cos(R.X) - Math.Cos(R.Z) * Math.Sin(R.Y) * Math.Sin(R.X)) + _
            Point.Z * (Math.Sin(R.Z) * Math.Sin(R.X) + Math.Cos(R.Z) * Math.Sin(R.Y) * Math.Cos(R.X))

        Y = Point.X * (-Math.Sin(R.Z) * Math.Cos(R.Y)) + _
            Point.Y * (Math.Cos(R.Z) * Math.Cos(R.X) + Math.Sin(R.Z) * Math.Sin(R.Y) * Math.Sin(R.X)) + _
            Point.Z * (Math.Cos(R.Z) * Math.Sin(R.X) - Math.Sin(R.Z) * Math.Sin(R.Y) * Math.Cos(R.X))

        Z = Point.X * (-Math.Sin(R.Y)) + _
            Point.Y * (-Math.Cos(R.Y) * Math.Sin(R.X)) + _
            Point.Z * (Math.Cos(R.Y) * Math.Cos(R.X))
        Return New MyTriPoint(X, Y, Z)
    End Function

    ''' <summary>
    ''' Same matrix as Rotate, but built from the negated angles of R2.
    ''' </summary>
    Private Function RotateBack(ByVal Point As MyTriPoint, ByVal R2 As MyTriPoint) As MyTriPoint
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        Dim R As New MyTriPoint(-R2.X, -R2.Y, -R2.Z)
        X = Point.X * (Math.Cos(R.Z) * Math.Cos(R.Y)) + _
            Point.Y * (Math.Sin(R.Z) * Math.Cos(R.X) - Math.Cos(R.Z) * Math.Sin(R.Y) * Math.Sin(R.X)) + _
            Point.Z * (Math.Sin(R.Z) * Math.Sin(R.X) + Math.Cos(R.Z) * Math.Sin(R.Y) * Math.Cos(R.X))

        Y = Point.X * (-Math.Sin(R.Z) * Math.Cos(R.Y)) + _
            Point.Y * (Math.Cos(R.Z) * Math.Cos(R.X) + Math.Sin(R.Z) * Math.Sin(R.Y) * Math.Sin(R.X)) + _
            Point.Z * (Math.Cos(R.Z) * Math.Sin(R.X) - Math.Sin(R.Z) * Math.Sin(R.Y) * Math.Cos(R.X))

        Z = Point.X * (-Math.Sin(R.Y)) + _
            Point.Y * (-Math.Cos(R.Y) * Math.Sin(R.X)) + _
            Point.Z * (Math.Cos(R.Y) * Math.Cos(R.X))
        Return New MyTriPoint(X, Y, Z)
    End Function

    ''' <summary>
    ''' Copies the settings and shares the same oC reference. mCarte is not copied, so the clone
    ''' draws nothing until SetParentCarte is called on it.
    ''' </summary>
    Public Overridable Function Clone() As Object Implements System.ICloneable.Clone
        Dim CLONED As New MyCarte3D
        CLONED.RotationVecteur = RotationVecteur.Clone
        CLONED.Hauteur3D = Hauteur3D
        CLONED.ColorFace = ColorFace
        CLONED.IsAffiche = IsAffiche
        CLONED.oC = oC
        Return CLONED
    End Function

#Region "Serialisation"
    ''' <summary>
    ''' oC, mCarte and TOrderDraw are marked non-serialized, so a deserialized instance needs
    ''' SetParentCarte before it can draw.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyClass.New()
        MySerialiseur.SetValues(Me, info)
    End Sub


    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub
#End Region

End Class

End Namespace
