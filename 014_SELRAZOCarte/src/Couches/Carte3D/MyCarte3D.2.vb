' Renders a set of maps as extruded 3D blocks. Each shape outline is rotated by per-axis angles
' and lifted to a height taken from its map value. The side walls are shaded by slope before the
' map draws its own top. Redraw splits the parent's canvas into tiles, draws each tile through
' Draw and stores it as a named layer in the parent. Draw needs the parent collection oC, set
' through SetParentCarte, and the height collection mCarte, whose items must line up index by
' index with oC's. SetOrderDraw sorts the maps by the vertical centre of their main points, so
' shapes with larger Y are painted last.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config.Déclarations

Namespace Couches.Carte3D
    <Serializable()> _
    Public Class MyCarte3D
        Implements ICloneable, System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Rotation angles around X, Y and Z in radians, as fed to Math.Cos and Math.Sin in Rotate;
        ''' all zero leaves points unrotated.
        ''' </summary>
        Public RotationVecteur As New MyTriPoint
        ''' <summary>
        ''' While this is False, Draw does nothing and Redraw removes the layer.
        ''' </summary>
        Public IsAffiche As Boolean = False
        Public Hauteur3D As Integer = 100
        ''' <summary>
        ''' Base colour of side walls; Draw scales its channels down according to wall slope.
        ''' </summary>
        Public ColorFace As Color = Color.LightBlue
        ''' <summary>
        ''' Maps that receive the extruded points on each Draw; each item's mValeur sets its height,
        ''' and items are matched by index with oC.
        ''' </summary>
        Public mCarte As MyCartes

        ''' <summary>
        ''' Offset added to the centring translation in Draw.
        ''' </summary>
        Public mPositionRelative As New Point

        ''' <summary>
        ''' Parent collection, not serialised, so it must be restored with SetParentCarte after
        ''' loading or Draw exits at once.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public oC As MyCartes
        ''' <summary>
        ''' Permutation of map indexes built by SetOrderDraw, rebuilt on each Draw.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Private TOrderDraw() As Integer

        ''' <summary>
        ''' Temporarily recentres the parent bounds on the origin and shifts the graphics by half
        ''' the size plus mPositionRelative, so rotations pivot around the canvas centre; bounds and
        ''' graphics state are restored at the end.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics)
            If oC Is Nothing Then Exit Sub
            If IsAffiche = False Then Exit Sub
            If Not mCarte Is Nothing Then
                Dim GS As System.Drawing.Drawing2D.GraphicsState
                Dim bnds As MyRectangleF = oC.Bounds
                oC.SetBoundsSansRedraw(New MyRectangleF((-oC.Bounds.Width / 2), (-oC.Bounds.Height / 2), oC.Bounds.Width, oC.Bounds.Height))
                GS = g.Save
                g.TranslateTransform(oC.Bounds.Width / 2 + mPositionRelative.X, oC.Bounds.Height / 2 + mPositionRelative.Y)
                SetOrderDraw()
                For iCar As Integer = 0 To TOrderDraw.Length - 1
                    Dim c As SELRAZO.Carte.Base.MyCarte = mCarte.Item(TOrderDraw(iCar))
                    Dim oCarte As SELRAZO.Carte.Base.MyCarte = oC.Item(TOrderDraw(iCar))
                    ' Works on a clone of the parent's points, so the extruded, rotated
                    ' coordinates written below land in mCarte's item rather than in oC's.
                    c.mPts = DirectCast(oCarte.mPts.Clone, Base.MyPoints)
                    For jp As Integer = 0 To c.mPts.Count - 1
                        Dim p As SELRAZO.Carte.Base.MyPoint = c.mPts.Item(jp)
                        Dim Pa As MyTriPoint = Nothing
                        Dim Pb As MyTriPoint = Nothing
                        Dim Pc As MyTriPoint = Nothing
                        Dim Pd As MyTriPoint = Nothing

                        ' Each pair of consecutive outline points gives one wall quad: Pa and Pc
                        ' are the rotated base points, Pb and Pd the rotated points raised to Z =
                        ' -mValeur, and the previous right pair is reused as the next left edge.
                        For s As Integer = 1 To p.mOp.Count - 1
                            If Pc Is Nothing Then
                                Pa = Rotate(p.mOp.Item(s - 1), RotationVecteur)
                                p.mOp.Item(s - 1).Z = -c.mValeur
                                Pb = Rotate(p.mOp.Item(s - 1), RotationVecteur)
                                ' The raised rotated point replaces the original, so the map's
                                ' later DrawInterieur and DrawContour draw the lifted top face.
                                p.mOp.Item(s - 1) = Pb
                            Else
                                Pa = Pc
                                Pb = Pd
                            End If
                            Pc = Rotate(p.mOp.Item(s), RotationVecteur)
                            p.mOp.Item(s).Z = -c.mValeur
                            Pd = Rotate(p.mOp.Item(s), RotationVecteur)
                            p.mOp.Item(s) = Pd
                            Dim p1 As New Drawing2D.GraphicsPath

                            p1.StartFigure()
                            p1.AddLine(Pa.ToPointF, Pb.ToPointF)
                            p1.AddLine(Pb.ToPointF, Pd.ToPointF)
                            p1.AddLine(Pd.ToPointF, Pc.ToPointF)
                            p1.AddLine(Pc.ToPointF, Pa.ToPointF)
                            p1.CloseFigure()
                            Dim Angle As Double
                            Dim rArgb As Integer
                            ' Shade from the slope of the top edge Pb to Pd: flat gives 100, slope
                            ' 1 gives 100/2 = 50, slope 3 gives 25, and a vertical edge gives 0,
                            ' which is black.
                            If Pd.X <> Pb.X Then
                                Angle = Math.Abs((Pd.Y - Pb.Y) / (Pd.X - Pb.X))
                                If Angle > 0 Then
                                    rArgb = 100 / (1 + Angle)
                                Else
                                    rArgb = 100

                                End If
                            Else
                                rArgb = 0
                            End If
                            ' With rArgb 50 and LightBlue (173, 216, 230), the wall is filled with
                            ' roughly (86, 108, 115).
                            Dim cBrush As Color = Color.FromArgb(255, Me.ColorFace.R * rArgb / 100, Me.ColorFace.G * rArgb / 100, Me.ColorFace.B * rArgb / 100)
                            Dim SolidBr As New SolidBrush(cBrush)
                            g.FillPath(SolidBr, p1)

                            SolidBr.Dispose()
                            p1.Dispose()
                        Next
                    Next jp
                    ' Walls are filled first, so the top face, contour and symbol drawn from the
                    ' raised points paint over them.
                    c.DrawInterieur(g)
                    c.DrawContour(g)
                    c.DrawSymbole(g)
                    c.mPts.Dispose()
                Next iCar
                GC.Collect()
                g.Restore(GS)
                ' Puts back the bounds saved before recentring.
                oC.SetBoundsSansRedraw(bnds)
            End If

        End Sub

        ''' <summary>
        ''' When shown, rebuilds the 3D layer tile by tile; otherwise removes it from the parent's
        ''' layer list.
        ''' </summary>
        Public Sub Redraw()
            Dim cle As String = "REPRESENTATION 3D"
            If Me.IsAffiche Then
                If Not oC.ListeBMP.Contains(cle) Then
                    oC.ListeBMP.Add(cle, New Divers.MyBMPCalque(True, Me))
                End If
                oC.onProgressInfoText("Dessin de la représentation 3D")
                Dim Nbimage As Integer = Divers.MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For iimage As Integer = 1 To Nbimage
                    oC.onPerformStep()
                    Dim R As System.Drawing.Rectangle = Divers.MyBMPCalques.GetBoundsImage(iimage, oC.mWidth, oC.mHeight)
                    Dim bmp As New Bitmap(R.Width, R.Height)
                    oC.onProgressInfoText("Dessin de la représentation 3D " & iimage.ToString)
                    bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    ' Turns the global export mode on and leaves it set after the loop.
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    ' Shifts drawing so this tile's rectangle of the full canvas maps onto the
                    ' bitmap origin.
                    g.TranslateTransform(0 - R.X, 0 - R.Y)
                    g.Clear(Color.Transparent)
                    ' Clips to the background's rounded outline so drawing stays inside it.
                    g.SetClip(oC.mBackGround.GetRoundedRectPath)
                    Draw(g)
                    g.Dispose()
                    ' Tiles are numbered from 1 here but stored from index 0.
                    oC.SaveCalque(bmp, cle, iimage - 1)
                    bmp.Dispose()
                Next
            Else
                oC.ListeBMP.Remove(cle)
            End If
        End Sub
        ''' <summary>
        ''' True when any rotation angle is non-zero.
        ''' </summary>
        Public Function IsRotation() As Boolean
            If RotationVecteur.X <> 0 Or RotationVecteur.Y <> 0 Or RotationVecteur.Z <> 0 Then Return True
            Return False
        End Function


        Public Sub SetParentCarte(ByVal Cs As MyCartes)
            Me.oC = Cs
        End Sub

#Region "Constructeurs"

        Public Sub New()
        End Sub

#End Region

#Region "Gestion du dessiner"

        ''' <summary>
        ''' Rescales each map height by NewValue / OldValue; for example, 40 with old 100 and new
        ''' 200 becomes 80.
        ''' </summary>
        Private Sub AffecteZ(ByVal NewValue As Integer, ByVal OldValue As Integer)
            Dim c As MyCarte
            For Each c In mCarte
                c.mValeur = c.mValeur * NewValue / OldValue
            Next

        End Sub

        ''' <summary>
        ''' Collects one Y per map of oC, the centre of its main points after each point recomputes
        ''' its centre. The array is sized from mCarte, so both collections must hold the same
        ''' number of maps.
        ''' </summary>
        Private Function SetOrderDraw()
            Dim Ysource(-1 + mCarte.Count) As Double
            Dim NewOrder As Integer = 0
            Dim Cs As MyCarte

            For Each Cs In Me.oC
                Dim p As MyPoint
                For Each p In Cs.mPts
                    p.CalculCentre()
                Next
                Ysource(NewOrder) = Cs.mPts.GetMajeurPoints.Center.Y
                NewOrder += 1
            Next
            TriTableau(Ysource)
        End Function

        ''' <summary>
        ''' Sorts U in place in ascending order by insertion sort, carrying each value's original
        ''' index into TOrderDraw; for U = {5, 2, 8} it yields TOrderDraw = {1, 0, 2}. Equal values
        ''' keep their order because only strictly smaller values move, and an empty array gives an
        ''' empty order.
        ''' </summary>
        Private Sub TriTableau(ByRef U() As Double)

            ReDim TOrderDraw(UBound(U, 1))
            Dim v As Integer

            Dim x As Double
            Dim i As Integer
            Dim s As Integer

            For v = 0 To UBound(U, 1)
                TOrderDraw(v) = v
            Next
            For v = 1 To UBound(U, 1)
                i = v
                ' Moves the value down while it is smaller than its left neighbour, stopping at
                ' the front.
                Do While U(i) < U(i - 1)
                    x = U(i - 1)
                    s = TOrderDraw(i - 1)
                    U(i - 1) = U(i)
                    TOrderDraw(i - 1) = TOrderDraw(i)
                    U(i) = x
                    TOrderDraw(i) = s
                    If i = 1 Then Exit Do
                    i = i - 1
                Loop

                ' Re-checks the first two entries after each pass.
                If U(1) < U(0) Then
                    x = U(0)
                    s = TOrderDraw(0)
                    U(0) = U(1)
                    TOrderDraw(0) = TOrderDraw(1)
                    U(1) = x
                    TOrderDraw(1) = s
                    i = i - 1
                Else

                End If
            Next
        End Sub


        ''' <summary>
        ''' Applies the combined rotation matrix for angles R.X, R.Y and R.Z to the point and
        ''' returns a new point. With all angles zero, cosines are 1 and sines 0, so the point comes
        ''' back unchanged.
        ''' </summary>
        Private Function Rotate(ByVal Point As MyTriPoint, ByVal R As MyTriPoint) As MyTriPoint
            Dim x1, y1, z1 As Double

            x1 = Point.X * (Math.Cos(R.Z) * Math.Cos(R.Y)) + Point.Y * (Math.Sin(R.Z) * Math.Cos(R.X) - Math.Cos(R.Z) * Math.Sin(R.Y) * Math.Sin(R.X)) + Point.Z * (Math.Sin(R.Z) * Math.Sin(R.X) + Math.Cos(R.Z) * Math.Sin(R.Y) * Math.Cos(R.X))
            y1 = Point.X * (-Math.Sin(R.Z) * Math.Cos(R.Y)) + Point.Y * (Math.Cos(R.Z) * Math.Cos(R.X) + Math.Sin(R.Z) * Math.Sin(R.Y) * Math.Sin(R.X)) + Point.Z * (Math.Cos(R.Z) * Math.Sin(R.X) - Math.Sin(R.Z) * Math.Sin(R.Y) * Math.Cos(R.X))
            z1 = Point.X * (-Math.Sin(R.Y)) + Point.Y * (-Math.Cos(R.Y) * Math.Sin(R.X)) + Point.Z * (Math.Cos(R.Y) * Math.Cos(R.X))
            Return New MyTriPoint(x1, y1, z1)
        End Function

        ''' <summary>
        ''' Builds the same matrix as Rotate from the negated angles of R2.
        ''' </summary>
        Private Function RotateBack(ByVal Point As MyTriPoint, ByVal R2 As MyTriPoint) As MyTriPoint
            Dim x1, y1, z1 As Double
            Dim R As New MyTriPoint(-R2.X, -R2.Y, -R2.Z)
            x1 = Point.X * (Math.Cos(R.Z) * Math.Cos(R.Y)) + Point.Y * (Math.Sin(R.Z) * Math.Cos(R.X) - Math.Cos(R.Z) * Math.Sin(R.Y) * Math.Sin(R.X)) + Point.Z * (Math.Sin(R.Z) * Math.Sin(R.X) + Math.Cos(R.Z) * Math.Sin(R.Y) * Math.Cos(R.X))
            y1 = Point.X * (-Math.Sin(R.Z) * Math.Cos(R.Y)) + Point.Y * (Math.Cos(R.Z) * Math.Cos(R.X) + Math.Sin(R.Z) * Math.Sin(R.Y) * Math.Sin(R.X)) + Point.Z * (Math.Cos(R.Z) * Math.Sin(R.X) - Math.Sin(R.Z) * Math.Sin(R.Y) * Math.Cos(R.X))
            z1 = Point.X * (-Math.Sin(R.Y)) + Point.Y * (-Math.Cos(R.Y) * Math.Sin(R.X)) + Point.Z * (Math.Cos(R.Y) * Math.Cos(R.X))
            Return New MyTriPoint(x1, y1, z1)
        End Function

#End Region

        ''' <summary>
        ''' Copies rotation, height, colour and visibility and shares the same parent oC; mCarte and
        ''' mPositionRelative keep the defaults of a new instance.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim newc3d As New MyCarte3D
            newc3d.RotationVecteur = RotationVecteur.Clone
            newc3d.Hauteur3D = Me.Hauteur3D
            newc3d.ColorFace = Me.ColorFace
            newc3d.IsAffiche = Me.IsAffiche
            newc3d.oC = Me.oC
            Return newc3d

        End Function

#Region "Serialisation"

        ''' <summary>
        ''' Deserialisation constructor: starts from the defaults of New, then lets MySerialiseur
        ''' fill fields from info.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            Me.New()
            Serialisation.MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Hands the fields to MySerialiseur for writing into info.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            Serialisation.MySerialiseur.GetValues(Me, info)
        End Sub

#End Region

    End Class

End Namespace
