' Shows a map as a rotatable 3D view in a dialog. Each region is drawn as a block whose height
' comes from its value, scaled by a height setting. Every repaint follows the same steps: points
' are copied fresh from the source maps, turned into pixels, sorted into a drawing order, rotated,
' and then the side faces and top faces are drawn. The rotation and height buttons drive a timer
' that changes the angles or the height and triggers a repaint. The IsLoad flag blocks resizes and
' timer ticks until the previous paint has finished.
Imports Selrazo.Parseur.GeoProjections

Namespace Formes.Transformations
 Public Class MyVueRotation

    ''' <summary>
    ''' Guard flag: while it is True, Resize and Timer1_Tick do nothing. It is True during
    ''' construction, and it is set again by each tick and cleared at the end of P_Paint, so no tick
    ''' is handled while a paint is still pending.
    ''' </summary>
    Private IsLoad As Boolean = True
    Private mCarte As Couches.Carte3D.MyCarte3D
    Private HCentre0 As New Hashtable
    Private HCentreZ As New Hashtable
    Private CsSave As Carte.Base.MyCartes
    Dim Angle As Double = 0
    Dim Rotation As New MyTriPoint
    ''' <summary>
    ''' Indices into mCarte.mCarte, in the order the regions are drawn, as filled by TriTableau.
    ''' </summary>
    Dim TOrderDraw() As Integer
    Dim mRotateSens As SensRotationEnum = SensRotationEnum.XPLUS
    ''' <summary>
    ''' Current height factor; AffecteZ uses the old and new values of it to rescale each region's
    ''' value.
    ''' </summary>
    Dim HValue As Integer = 100
    ''' <summary>
    ''' Step in degrees for a rotation tick, also used as the step for a height tick.
    ''' </summary>
    Dim RotationPas As Integer = 5

    Private Enum SensRotationEnum
        XPLUS
        XMOINS
        YPLUS
        YMOINS
        ZPLUS
        ZMOINS
        HPLUS
        HMOINS
    End Enum
    ''' <summary>
    ''' Bounds of the source maps before the dialog opened; both closing buttons put them back.
    ''' </summary>
    Dim OldBounds As MyRectangleF

    Sub New(Cs As Carte.Base.MyCartes)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        P.Width = Me.Width - 100
        mCarte = Cs.mCarte3D
        mCarte.SetParentCarte(Cs)

        ' The regions are cloned without their points; P_Paint and Resize copy the points from
        ' CsSave each time they run.
        mCarte.mCarte = Cs.CloneOnlyCartesSansPts

        Me.Rotation = mCarte.RotationVecteur
        Me.HValue = mCarte.Hauteur3D

        CsSave = Cs
        OldBounds = Cs.Bounds

        IsLoad = False
    End Sub

    Private Sub MyVueRotation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mCarte.AffecteZ(HValue)

        PFaces.BackColor = mCarte.ColorFace

        ' Sizes the panel and fits the map bounds through the same path a real resize uses.
        MyVueRotation_Resize(Nothing, Nothing)

        SetText()
    End Sub

    ''' <summary>
    ''' Scales each region's value by NewValue/OldValue. For example, a value of 40 with the height
    ''' going from 100 to 105 becomes 42. OldValue must not be zero; the HMOINS tick keeps HValue
    ''' above zero.
    ''' </summary>
    Private Sub AffecteZ(ByVal NewValue As Integer, ByVal OldValue As Integer)

        For Each C As Base.MyCarte In mCarte.mCarte
            C.Valeur = CStr((CDbl(C.Valeur) * NewValue / OldValue))
        Next
    End Sub

    ''' <summary>
    ''' Takes the centre Y of each region's main point set, in the points' current coordinates, and
    ''' sorts those values into TOrderDraw. Callers read TOrderDraw, not the return value.
    ''' </summary>
    Private Function SetOrderDraw() As Object
        Dim U(mCarte.mCarte.Count - 1) As Double
        Dim I As Integer = 0

        For Each C As Base.MyCarte In mCarte.mCarte
            For Each Pt As Base.MyPoint In C.mPts
                Pt.CalculCentre()
            Next
            U(I) = C.mPts.GetMajeurPoints.Center.Y
            I = I + 1
        Next

        TriTableau(U)
    End Function

    ''' <summary>
    ''' Insertion sort of U in ascending order that moves TOrderDraw along with it, so TOrderDraw(i)
    ''' is the original index of the i-th smallest value. For U = {5, 2, 8}, the result is U = {2,
    ''' 5, 8} and TOrderDraw = {1, 0, 2}. Equal values are never swapped, so ties keep their
    ''' original order. An empty or one-element array is left as it is.
    ''' </summary>
    Private Sub TriTableau(ByRef U() As Double)

        Dim I As Integer

        ReDim TOrderDraw(UBound(U))
        For I = 0 To UBound(U)
            TOrderDraw(I) = I
        Next
        Dim M As Integer
        Dim A As Integer

        Dim TMP As Double
        For I = 1 To UBound(U)
            M = I
            Do While U(M) < U(M - 1)
                TMP = U(M - 1)
                A = TOrderDraw(M - 1)
                U(M - 1) = U(M)
                TOrderDraw(M - 1) = TOrderDraw(M)
                U(M) = TMP
                TOrderDraw(M) = A
                ' Stops at the front so that U(M - 1) never reads index -1.
                If M = 1 Then Exit Do
                M = M - 1
            Loop
            If U(1) < U(0) Then
                TMP = U(0)
                A = TOrderDraw(0)
                U(0) = U(1)
                TOrderDraw(0) = TOrderDraw(1)
                U(1) = TMP
                TOrderDraw(1) = A
                M = M - 1
            End If
        Next

    End Sub


    Private Sub P_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If mCarte IsNot Nothing Then

            Dim mCarteC As Carte.Base.MyCarte

            For Each MyC As Carte.Base.MyCarte In mCarte.mCarte
                ' Starts each paint from clean copies of the source points, because the drawing
                ' below overwrites mOp with rotated coordinates.
                MyC.mPts = CsSave.Item(MyC.Identifiant).ToCarte.mPts.Clone
            Next

            SetBoundsSansRedraw()
            ' The fit changes the map's bounds only: the points are turned into the view's pixels
            ' through them, about the centre of P, before they are raised and rotated.
            For Each MyC As Carte.Base.MyCarte In mCarte.mCarte
                For Each Pt As Carte.Base.MyPoint In MyC.mPts
                    For n As Integer = 0 To Pt.mOp.Count - 1
                        Pt.mOp(n) = New MyTriPoint(CsSave.GetPTPBoxFromReelCoordonnees(Pt.mOp(n)))
                    Next
                Next
            Next

            ' Puts the origin at the centre of P, to match the centred rectangle used by
            ' SetBoundsSansRedraw.
            e.Graphics.TranslateTransform(P.Width / 2, P.Height / 2)

            ' Sorting is done on pixel coordinates before any rotation, so the drawing order does
            ' not change as the view turns.
            Me.SetOrderDraw()

            Dim i, j, k As Integer

            For i = 0 To TOrderDraw.Length - 1
                mCarteC = mCarte.mCarte(TOrderDraw(i))

                For j = 0 To mCarteC.mPts.Count - 1

                    Dim Pt As Carte.Base.MyPoint = mCarteC.mPts(j)

                    Dim Pt1 As MyTriPoint = Nothing
                    Dim Pt2 As MyTriPoint = Nothing
                    Dim Pt3 As MyTriPoint = Nothing
                    Dim Pt4 As MyTriPoint = Nothing

                    ' Each pair of consecutive vertices gives one side face: Pt1 and Pt3 are the
                    ' rotated base corners, and Pt2 and Pt4 are the same points raised to -Valeur
                    ' and then rotated.
                    For k = 1 To Pt.mOp.Count - 1

                        ' Only the first edge of a ring computes its start corners. Later edges
                        ' reuse the previous end corners, because mOp(k - 1) has already been
                        ' replaced by its rotated top and rotating it again would be wrong.
                        If Pt3 Is Nothing Then

                            Pt1 = Rotate(Pt.mOp(k - 1), Rotation)
                            Pt.mOp(k - 1).Z = -CDbl(mCarteC.Valeur)
                            Pt2 = Rotate(Pt.mOp(k - 1), Rotation)
                            ' Storing the rotated top back into mOp lets DrawInterieur and
                            ' DrawContour draw the roof at the raised, rotated position.
                            Pt.mOp(k - 1) = Pt2
                        Else
                            Pt1 = Pt3
                            Pt2 = Pt4
                        End If

                        Pt3 = Rotate(Pt.mOp(k), Rotation)
                        Pt.mOp(k).Z = -CDbl(mCarteC.Valeur)
                        Pt4 = Rotate(Pt.mOp(k), Rotation)
                        Pt.mOp(k) = Pt4

                        Dim GP As New System.Drawing.Drawing2D.GraphicsPath

                        GP.StartFigure()
                        GP.AddLine(Pt1.ToPointF, Pt2.ToPointF)
                        GP.AddLine(Pt2.ToPointF, Pt4.ToPointF)
                        GP.AddLine(Pt4.ToPointF, Pt3.ToPointF)
                        GP.AddLine(Pt3.ToPointF, Pt1.ToPointF)
                        GP.CloseFigure()
                        ' Shades the face by the screen slope of its top edge: Coef = 100 / (1 +
                        ' |dy/dx|). A horizontal edge gives 100, the full face colour; a 45° edge
                        ' gives 50; a vertical edge gives 0, which is black.
                        Dim Coef As Integer
                        If Pt4.X <> Pt2.X Then
                            Dim Pent As Double = Math.Abs((Pt4.Y - Pt2.Y) / (Pt4.X - Pt2.X))
                            If Pent > 0 Then
                                Coef = CInt(100 / (1 + Pent))
                            Else
                                Coef = 100
                            End If
                        Else
                            Coef = 0
                        End If

                        Dim mC As Color = Color.FromArgb(255, CInt(mCarte.ColorFace.R * Coef / 100), CInt(mCarte.ColorFace.G * Coef / 100), CInt(mCarte.ColorFace.B * Coef / 100))

                        Dim brush As New SolidBrush(mC)

                        e.Graphics.FillPath(brush, GP)
                        brush.Dispose()
                        GP.Dispose()
                    Next

                Next


                ' The top face is drawn after its sides, and regions later in TOrderDraw are
                ' painted over earlier ones.
                mCarteC.DrawInterieur(e.Graphics)
                mCarteC.DrawContour(e.Graphics)
                mCarteC.DrawSymbole(e.Graphics)
            Next

            For Each MyC As Carte.Base.MyCarte In mCarte.mCarte
                ' Restores the source points again so the regions do not keep the rotated
                ' coordinates after the paint.
                MyC.mPts = CsSave.Item(MyC.Identifiant).ToCarte.mPts.Clone
            Next
        End If

        ' Clearing the flag here allows the next timer tick to run.
        IsLoad = False
    End Sub

    Private Sub MyVueRotation_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Not IsLoad Then
            P.Width = Me.Width - 200

            For Each MyC As Carte.Base.MyCarte In mCarte.mCarte
                MyC.mPts = CsSave.Item(MyC.Identifiant).ToCarte.mPts.Clone
            Next

            SetBoundsSansRedraw()
            P.Invalidate()
        End If
    End Sub

    Private Sub SetBoundsSansRedraw()
        ' Fits the source maps into a rectangle of P's size centred on (0, 0), so converted points
        ' are offsets from the panel centre.
        CsSave.SetBoundsSansRedraw(New MyRectangleF(-P.Width / 2, -P.Height / 2, P.Width, P.Height))
    End Sub

    ''' <summary>
    ''' Returns a new point rotated by the angles R.X, R.Y and R.Z in radians; the input point is
    ''' left unchanged. For example, R = (0, 0, π/2) maps (1, 0, 0) to (0, -1, 0).
    ''' </summary>
    Private Function Rotate(ByVal Point As MyTriPoint, ByVal R As MyTriPoint) As MyTriPoint
        Dim xR As Double = Point.X * (Math.Cos(R.Z) * Math.Cos(R.Y)) + Point.Y * (Math.Sin(R.Z) * Math.Cos(R.X) - Math.Cos(R.Z) * Math.Sin(R.Y) * Math.Sin(R.X)) + Point.Z * (Math.Sin(R.Z) * Math.Sin(R.X) + Math.Cos(R.Z) * Math.Sin(R.Y) * Math.Cos(R.X))
        Dim yr As Double = Point.X * (-Math.Sin(R.Z) * Math.Cos(R.Y)) + Point.Y * (Math.Cos(R.Z) * Math.Cos(R.X) + Math.Sin(R.Z) * Math.Sin(R.Y) * Math.Sin(R.X)) + Point.Z * (Math.Cos(R.Z) * Math.Sin(R.X) - Math.Sin(R.Z) * Math.Sin(R.Y) * Math.Cos(R.X))
        Dim zr As Double = Point.X * (-Math.Sin(R.Y)) + Point.Y * (-Math.Cos(R.Y) * Math.Sin(R.X)) + Point.Z * (Math.Cos(R.Y) * Math.Cos(R.X))

        Return New MyTriPoint(xR, yr, zr)
    End Function



    Private Sub SetText()
        ' Converts radians to whole degrees; for example, 0.0873 shows as 5.
        RX.Text = CInt(Me.Rotation.X / Math.PI * 180).ToString
        RY.Text = CInt(Me.Rotation.Y / Math.PI * 180).ToString
        RZ.Text = CInt(Me.Rotation.Z / Math.PI * 180).ToString
        HV.Text = HValue.ToString
    End Sub

    Private Sub XPlus_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZPlus.MouseDown, ZMoins.MouseDown, YPlus.MouseDown, YMoins.MouseDown, XPlus.MouseDown, XMoins.MouseDown, HPLUS.MouseDown, HMOINS.MouseDown
        Dim But As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
        ' Button names, once upper-cased, must match the SensRotationEnum members. If a name does
        ' not match, the previous direction is kept and the timer still starts.
        Dim Nom As String = But.Name.ToUpper

        Try
            mRotateSens = System.Enum.Parse(Me.mRotateSens.GetType, Nom)
        Catch ex As Exception
        End Try

        ' The timer repeats the step while the button is held, and MouseUp stops it.
        Me.Timer1.Start()
    End Sub

    Private Sub XPlus_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZPlus.MouseUp, ZMoins.MouseUp, YPlus.MouseUp, YMoins.MouseUp, XPlus.MouseUp, XMoins.MouseUp, HPLUS.MouseUp, HMOINS.MouseUp
        Me.Timer1.Stop()
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If IsLoad Then Exit Sub
        Select Case mRotateSens
            Case SensRotationEnum.XPLUS
                ' The step is in degrees and is converted to radians; a step of 5 adds about
                ' 0.0873.
                Me.Rotation.X += Me.RotationPas / 180 * Math.PI
            Case SensRotationEnum.XMOINS
                Me.Rotation.X -= Me.RotationPas / 180 * Math.PI
            Case SensRotationEnum.YPLUS
                Me.Rotation.Y += Me.RotationPas / 180 * Math.PI
            Case SensRotationEnum.YMOINS
                Me.Rotation.Y -= Me.RotationPas / 180 * Math.PI
            Case SensRotationEnum.ZPLUS
                Me.Rotation.Z += Me.RotationPas / 180 * Math.PI
            Case SensRotationEnum.ZMOINS
                Me.Rotation.Z -= Me.RotationPas / 180 * Math.PI
            Case SensRotationEnum.HPLUS
                ' AffecteZ is called before HValue changes, because it needs the old value as the
                ' divisor.
                Me.AffecteZ(Me.HValue + Me.RotationPas, Me.HValue)
                Me.HValue = Me.HValue + Me.RotationPas
            Case SensRotationEnum.HMOINS
                ' Keeps the height strictly positive: with HValue at 5 and a step of 5, nothing
                ' changes.
                If Me.HValue - Me.RotationPas > 0 Then
                    Me.AffecteZ(Me.HValue - Me.RotationPas, Me.HValue)
                    Me.HValue = Me.HValue - Me.RotationPas
                End If
        End Select

        If mRotateSens = SensRotationEnum.HMOINS Or mRotateSens = SensRotationEnum.HPLUS Then
            HV.Text = Me.HValue.ToString
        Else
            RX.Text = CInt(Me.Rotation.X / Math.PI * 180).ToString
            RY.Text = CInt(Me.Rotation.Y / Math.PI * 180).ToString
            RZ.Text = CInt(Me.Rotation.Z / Math.PI * 180).ToString
        End If

        ' Blocks further ticks until P_Paint clears the flag.
        Me.IsLoad = True
        P.Invalidate()
    End Sub

    Private Sub Pas_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pas.ValueChanged
        Me.RotationPas = System.Convert.ToInt32(Pas.Value)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        CsSave.SetBoundsSansRedraw(Me.OldBounds)

        ' Stores the rotation on the 3D map whichever branch below runs.
        mCarte.RotationVecteur = Me.Rotation

        ' Depending on IsRotation, the 3D map is either kept on display with the chosen height and
        ' the dialog returns OK, or its regions are cleared and it returns Cancel.
        If mCarte.IsRotation Then
            mCarte.SetParentCarte(CsSave)
            mCarte.IsAffiche = True
            mCarte.Hauteur3D = Me.HValue
            DialogResult = System.Windows.Forms.DialogResult.OK
        Else

            mCarte.mCarte.Clear()
            mCarte.IsAffiche = False
            mCarte.oC = Nothing
            GC.Collect()
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.CsSave.SetBoundsSansRedraw(Me.OldBounds)

        mCarte.mCarte.Clear()
        mCarte.IsAffiche = False
        mCarte.oC = Nothing
        GC.Collect()
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub PFaces_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PFaces.Click
        ' This local P is the clicked colour swatch; Me.P is still the drawing panel, and it is
        ' repainted so the faces use the new colour.
        Dim P As PictureBox = CType(sender, PictureBox)
        Me.CDCol.Color = P.BackColor
        Me.CDCol.ShowDialog()
        Me.Invalidate(True)
        P.BackColor = Me.CDCol.Color
        mCarte.ColorFace = P.BackColor
        Me.P.Invalidate()
    End Sub

End Class
End Namespace
