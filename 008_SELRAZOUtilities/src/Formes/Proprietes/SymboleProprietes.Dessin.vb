' Draws and edits a symbol on a form canvas with two small previews. The paint handler for P
' builds the picture in layers: a dot grid, the symbol mS, then the selection frames and handles,
' the rubber-band rectangle, the symbol being placed, and finally the edit points. The state these
' painters read is shared with the event handlers: Mode, ModeEffet, mS, mSelOutil, mSelItems,
' mSelGroupes, mSelPoints and the insertion indexes. Handlers change that state and then call
' P.Invalidate, so all drawing happens in the next paint. Point helpers hit-test mSelPoints with a
' small box around each point, and the list handlers reorder items or load the clicked item's
' points for editing.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports Selrazo.Config
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Symboles

Namespace Formes.Proprietes
    Partial Public Class SymboleProprietes
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        ''' <summary>
        ''' Shows the current editing mode in Label1; a mode with no Case here leaves the label text
        ''' unchanged.
        ''' </summary>
        Private Sub AfficheMode()
            Select Case Mode
                Case ModeEnum.Normal : Label1.Text = "Mode normal"
                Case ModeEnum.DessinEnCours : Label1.Text = "Dessin en cours"
                Case ModeEnum.SupprimePoint : Label1.Text = "Suppression de point"
                ' Both insertion directions share a text, because the first step of either one is
                ' choosing the reference point.
                Case ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1 : Label1.Text = "Sélectionnez un point"
                Case ModeEnum.InsererPointBefore2, ModeEnum.InsererPointAfter2 : Label1.Text = "Positionnez un point"
                Case ModeEnum.Deplacer1 : Label1.Text = "Sélectionnez un point"
                Case ModeEnum.Deplacer2 : Label1.Text = "Positionnez le point"
                Case ModeEnum.Translater : Label1.Text = "Translation de l'item"
                Case ModeEnum.Inflate : Label1.Text = "Inflation de l'item"
                Case ModeEnum.OuvreSymbole : Label1.Text = "Ouverture de symbole" & vbCrLf & "Dessiner un rectangle"
                Case ModeEnum.Main : Label1.Text = "Déplacement des items"
            End Select
        End Sub
        ''' <summary>
        ''' Inserts at IndexPointAfter, which pushes the point already there and those after it back
        ''' by one. An index equal to Count, meaning after the last point, fails the test, so
        ''' nothing is added.
        ''' </summary>
        Private Sub Insert(ByVal Pt As MyTriPoint)
            If IndexPointAfter < mSelPoints.Count Then
                mSelPoints.Insert(IndexPointAfter, Pt)
            End If
        End Sub
        ''' <summary>
        ''' One handler serves both preview boxes: the whole symbol is scaled into a rectangle one
        ''' pixel smaller than the control, at high-quality smoothing whatever the Qualite setting.
        ''' </summary>
        Private Sub PPetit_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PPetit.Paint, P16.Paint
            If mS IsNot Nothing Then
                With DirectCast(sender, PictureBox)
                    mS.Draw(e.Graphics, New RectangleF(0, 0, .Width - 1, .Height - 1), SmoothingMode.HighQuality)
                End With
            End If

        End Sub
        ''' <summary>
        ''' Paint order sets what covers what: the grid first, the symbol over it, then the
        ''' overlays, with the edit points last so they are never hidden.
        ''' </summary>
        Private Sub P_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
            Me.DrawGrille(e.Graphics)
            If mS IsNot Nothing Then
                mS.Draw(e.Graphics)
                ' The previews are repainted on every main paint, so any change that invalidates P
                ' also refreshes them.
                PPetit.Invalidate()
                P16.Invalidate()
            End If
            DrawSelectedOutil(e.Graphics)
            DrawSelectedOutils(e.Graphics)
            DessinRectangleSelectionTemporaire(e.Graphics)
            DrawSelectedBoundable(e.Graphics)
            DrawSelectedGroupe(e.Graphics)
            DrawSelectedOutilSurvol(e.Graphics)
            DrawSymbolToAdd(e.Graphics)
            ' The reference points of the symbols and the polyline being edited are exclusive;
            ' DrawPolyPoints only sets up a style and draws nothing.
            If IsAllPoints Then
                DrawAllPoints(e.Graphics)
            Else
                DrawPolyPoints(e.Graphics)
            End If
            DrawPoints(e.Graphics)
        End Sub
        ''' <summary>
        ''' Red frame around the selected item, only in the Normal, Translater and Inflate modes and
        ''' only when the item has at least two points.
        ''' </summary>
        Private Sub DrawSelectedOutil(ByVal g As Graphics)
            If Not (Mode = ModeEnum.Normal Or Mode = ModeEnum.Translater Or Mode = ModeEnum.Inflate) Then Exit Sub
            If mSelOutil IsNot Nothing AndAlso mSelOutil.Points IsNot Nothing AndAlso mSelOutil.Points.mOp IsNot Nothing Then
                If mSelOutil.Points.mOp.Count > 1 Then
                    Dim pn As New Pen(Color.Red, 2)
                    Dim R As Rectangle = mSelOutil.Bounds.ToRectangle
                    ' Inflating by 2 keeps the frame, which is 2 pixels wide, clear of the item's
                    ' own outline.
                    R.Inflate(2, 2)
                    g.DrawRectangle(pn, R)
                    pn.Dispose()
                    ' The centre handle is 8x8. Width / 2 is a Double that is rounded when it is
                    ' turned back into an Integer; for X=10 and Width=15 the left edge is
                    ' 10+7.5-4=13.5, which rounds to 14.
                    Dim Rb As New Rectangle(R.X + R.Width / 2 - 4, R.Y + R.Height / 2 - 4, 8, 8)
                    g.FillRectangle(Brushes.White, Rb)
                    g.DrawRectangle(Pens.Black, Rb)

                End If
            End If
        End Sub
        ''' <summary>
        ''' Used only when several items or groups are selected: items get red frames and groups
        ''' blue ones, each with a white centre handle. One pen serves each loop and is disposed
        ''' after it.
        ''' </summary>
        Private Sub DrawSelectedOutils(ByVal g As Graphics)
            If ModeEffet = ModeEffetEnum.MultipleOutilSelected Then
                If mSelItems.Count > 0 Then
                    Dim pn As New Pen(Color.Red, 2)
                    For i As Integer = 0 To mSelItems.Count - 1
                        With DirectCast(mSelItems(i), ISymboleItem)
                            Dim R As Rectangle = .Bounds.ToRectangle
                            R.Inflate(2, 2)
                            g.DrawRectangle(pn, R)
                            Dim Rb As New Rectangle(R.X + R.Width / 2 - 4, R.Y + R.Height / 2 - 4, 8, 8)
                            g.FillRectangle(Brushes.White, Rb)
                            g.DrawRectangle(Pens.Black, Rb)
                        End With

                    Next
                    pn.Dispose()
                End If

                If mSelGroupes.Count > 0 Then
                    Dim pn As New Pen(Color.Blue, 2)
                    For i As Integer = 0 To mSelGroupes.Count - 1
                        ' A group's frame comes from mS.GetBounds, called with the group's name.
                        Dim R As Rectangle = mS.GetBounds(mSelGroupes(i)).ToRectangle
                        R.Inflate(2, 2)
                        g.DrawRectangle(pn, R)
                        Dim Rb As New Rectangle(R.X + R.Width / 2 - 4, R.Y + R.Height / 2 - 4, 8, 8)
                        g.FillRectangle(Brushes.White, Rb)
                        g.DrawRectangle(Pens.Black, Rb)

                    Next
                    pn.Dispose()

                End If
            End If
        End Sub
        ''' <summary>
        ''' Thin green frame around the item under the mouse. It is drawn whatever the mode.
        ''' </summary>
        Private Sub DrawSelectedOutilSurvol(ByVal g As Graphics)

            If mSelOutilSurvol IsNot Nothing Then

                Dim pn As New Pen(Color.Green, 1)
                Dim R As Rectangle = mSelOutilSurvol.Bounds.ToRectangle
                R.Inflate(2, 2)
                g.DrawRectangle(pn, R)
                pn.Dispose()

            End If
        End Sub
        ''' <summary>
        ''' Rubber-band rectangle, drawn while a selection is being dragged or while the target area
        ''' of an opened symbol is being drawn. It is skipped while either side is zero or less.
        ''' </summary>
        Private Sub DessinRectangleSelectionTemporaire(ByVal g As Graphics)
            If Not (Mode = ModeEnum.Normal Or Mode = ModeEnum.Translater Or Mode = ModeEnum.Inflate Or Mode = ModeEnum.OuvreSymbole) Then Exit Sub
            If (ModeEffet = ModeEffetEnum.SelectionEnCours Or Mode = ModeEnum.OuvreSymbole) AndAlso (mTempRectSelection.Width > 0 And mTempRectSelection.Height > 0) Then
                ' Alpha 102 out of 255 gives a white veil of about 40% over the canvas.
                Dim BgRectTemp As New SolidBrush(Color.FromArgb(102, Color.White))
                Dim pn As New Pen(Color.Black, 2)
                ' The solid black line and the white 2-on, 2-off dashes are drawn on the same
                ' outline, which gives a black and white broken edge.
                Dim pb As New Pen(Color.White, 2)
                pb.DashStyle = Drawing2D.DashStyle.Custom
                Dim lenTemp As Single() = New Single(1) {}

                lenTemp(0) = 2
                lenTemp(1) = 2
                pb.DashPattern = lenTemp
                ' Timer is the count of seconds since midnight. On even seconds the dashes shift
                ' by 2, so a repaint in a different second shows them moved: T=38 gives 19=19 and
                ' an offset, while T=37 gives 18.5 against 18 and none.
                Dim T As Integer = Int(Microsoft.VisualBasic.DateAndTime.Timer)
                If T / 2 = Int(T / 2) Then
                    pb.DashOffset = 2
                End If

                g.FillRectangle(BgRectTemp, mTempRectSelection)
                g.DrawRectangle(pn, mTempRectSelection)
                g.DrawRectangle(pb, mTempRectSelection)
                BgRectTemp.Dispose()
                pn.Dispose()
                pb.Dispose()

            End If
        End Sub
        ''' <summary>
        ''' Resize handles for a single selected item, in Normal mode only. The four corners and the
        ''' centre are black, and the four edge midpoints are blue.
        ''' </summary>
        Private Sub DrawSelectedBoundable(ByVal g As Graphics)
            If Not (Mode = ModeEnum.Normal) Then Exit Sub
            If mSelOutil Is Nothing Then Exit Sub
            If mSelOutil.Points Is Nothing Then Exit Sub
            If mSelOutil.Points.mOp Is Nothing Then Exit Sub
            If mSelOutil.Points.mOp.Count > 1 Then

                Dim R As Rectangle = mSelOutil.Bounds.ToRectangle
                Dim pn As New Pen(Color.Black, 1)
                g.DrawRectangle(pn, R)
                pn.Dispose()
                Dim CoinTL As New Point(R.Left, R.Top)
                Dim CoinTR As New Point(R.Left + R.Width, R.Top)
                Dim CoinBL As New Point(R.Left, R.Top + R.Height)
                Dim CoinBR As New Point(R.Left + R.Width, R.Top + R.Height)
                ' Midpoints use / 2, which is a Double, and are rounded when the Point is built;
                ' for an odd width the handle can land half a pixel off the true centre.
                Dim CoinB As New Point(R.Left + R.Width / 2, R.Top + R.Height)
                Dim CoinT As New Point(R.Left + R.Width / 2, R.Top)
                Dim CoinL As New Point(R.Left, R.Top + R.Height / 2)
                Dim CoinR As New Point(R.Left + R.Width, R.Top + R.Height / 2)
                Dim CoinC As New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)
                DrawCoin(g, RectFromCoin(CoinTL, 3), Color.Black)
                DrawCoin(g, RectFromCoin(CoinTR, 3), Color.Black)
                DrawCoin(g, RectFromCoin(CoinBL, 3), Color.Black)
                DrawCoin(g, RectFromCoin(CoinBR, 3), Color.Black)
                DrawCoin(g, RectFromCoin(CoinC, 3), Color.Black)
                DrawCoin(g, RectFromCoin(CoinB, 3), Color.Blue)
                DrawCoin(g, RectFromCoin(CoinT, 3), Color.Blue)
                DrawCoin(g, RectFromCoin(CoinL, 3), Color.Blue)
                DrawCoin(g, RectFromCoin(CoinR, 3), Color.Blue)

            End If
        End Sub
        ''' <summary>
        ''' The same handle layout as DrawSelectedBoundable, for a single group picked by name. An
        ''' empty name means no group is selected.
        ''' </summary>
        Private Sub DrawSelectedGroupe(ByVal g As Graphics)
            If Not (Mode = ModeEnum.Normal) Then Exit Sub
            If mS Is Nothing Then Exit Sub
            If mSelGroupe = "" Then Exit Sub

            Dim R As Rectangle = mS.GetBounds(mSelGroupe).ToRectangle
            Dim pn As New Pen(Color.Black, 1)
            g.DrawRectangle(pn, R)
            pn.Dispose()
            Dim CoinTL As New Point(R.Left, R.Top)
            Dim CoinTR As New Point(R.Left + R.Width, R.Top)
            Dim CoinBL As New Point(R.Left, R.Top + R.Height)
            Dim CoinBR As New Point(R.Left + R.Width, R.Top + R.Height)
            Dim CoinB As New Point(R.Left + R.Width / 2, R.Top + R.Height)
            Dim CoinT As New Point(R.Left + R.Width / 2, R.Top)
            Dim CoinL As New Point(R.Left, R.Top + R.Height / 2)
            Dim CoinR As New Point(R.Left + R.Width, R.Top + R.Height / 2)
            Dim CoinC As New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)
            DrawCoin(g, RectFromCoin(CoinTL, 3), Color.Black)
            DrawCoin(g, RectFromCoin(CoinTR, 3), Color.Black)
            DrawCoin(g, RectFromCoin(CoinBL, 3), Color.Black)
            DrawCoin(g, RectFromCoin(CoinBR, 3), Color.Black)
            DrawCoin(g, RectFromCoin(CoinC, 3), Color.Black)
            DrawCoin(g, RectFromCoin(CoinB, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(CoinT, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(CoinL, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(CoinR, 3), Color.Blue)

        End Sub

        ''' <summary>
        ''' Each handle is filled white first, so whatever lies beneath does not show through, then
        ''' outlined in the colour given.
        ''' </summary>
        Private Sub DrawCoin(ByVal g As Graphics, ByVal R As Rectangle, ByVal C As Color)
            Dim b As New SolidBrush(Color.White)
            g.FillRectangle(b, R)
            b.Dispose()
            Dim pn As New Pen(C, 1)
            g.DrawRectangle(pn, R)
            pn.Dispose()
        End Sub
        ''' <summary>
        ''' Square of side 2*Rayon centred on the point; (50,40) with Rayon 3 gives a rectangle at
        ''' (47,37) that is 6x6.
        ''' </summary>
        Private Function RectFromCoin(ByVal PtCoin As Point, ByVal Rayon As Integer) As Rectangle
            Dim R As New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
            Return R
        End Function

        ''' <summary>
        ''' While a symbol is being opened, it is drawn stretched into the rectangle being dragged.
        ''' It is painted after that rectangle, so it shows on top of the white veil.
        ''' </summary>
        Private Sub DrawSymbolToAdd(ByVal g As Graphics)
            If Mode = ModeEnum.OuvreSymbole Then
                If mSToAdd IsNot Nothing Then
                    Dim R As New RectangleF(mTempRectSelection.X, mTempRectSelection.Y, mTempRectSelection.Width, mTempRectSelection.Height)
                    mSToAdd.Draw(g, R, Drawing2D.SmoothingMode.HighQuality)
                End If
            End If
        End Sub
        Private Sub DrawGrille(ByVal g As Graphics)
            Dim gr As New SolidBrush(Color.Gray)
            ' One grey pixel every 10 pixels on both axes, from 10 up to and including the canvas
            ' width and height. No dot is drawn on row or column 0.
            For X As Integer = 10 To P.Width Step 10
                For Y As Integer = 10 To P.Height Step 10
                    g.FillRectangle(gr, X, Y, 1, 1)
                Next
            Next
            gr.Dispose()
        End Sub

        ''' <summary>
        ''' Marks as salmon 6x6 discs the mAllPoints that GetSymbolsPoint hit-tests against.
        ''' </summary>
        Private Sub DrawAllPoints(ByVal g As Graphics)
            Dim Gpoints As New MyPuce
            Gpoints.Back.Interieur.Col1 = Color.LightSalmon
            Gpoints.Back.Interieur.IsDegrade = True
            Gpoints.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Horizontal
            Gpoints.Back.Interieur.IsBack = True
            Gpoints.Back.Bord.Color1 = Color.Brown
            Gpoints.Back.Bord.IsBord = True
            ' The Count test makes no difference, because a For from 0 to -1 does not run anyway.
            If mAllPoints.Count > 0 Then
                For i As Integer = 0 To mAllPoints.Count - 1
                    Dim orig As MyTriPoint = mAllPoints(i)
                    Dim r As New Rectangle(orig.X - 3, orig.Y - 3, 6, 6)
                    Gpoints.Back.Interieur.DrawDisque(g, r)
                    Gpoints.Back.Bord.DrawDisque(g, r)

                Next
            End If
        End Sub
        Private Sub DrawPolyPoints(ByVal g As Graphics)
            Dim Gpoints As New MyPuce
            Gpoints.Back.Interieur.Col1 = Color.SkyBlue
            Gpoints.Back.Interieur.IsDegrade = True
            Gpoints.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Horizontal
            Gpoints.Back.Interieur.IsBack = True
            Gpoints.Back.Bord.Color1 = Color.Brown
            Gpoints.Back.Bord.IsBord = True
        End Sub
        ''' <summary>
        ''' Draws the polyline being edited, a preview of the item as it would look, and the markers
        ''' for the current insertion or move step. Gpoints is reused, so each block sets Col1 again
        ''' before drawing; the orange border holds for every marker.
        ''' </summary>
        Private Sub DrawPoints(ByVal g As Graphics)
            Dim Gpoints As New MyPuce
            Gpoints.Back.Interieur.Col1 = Color.Red
            Gpoints.Back.Interieur.IsDegrade = True
            Gpoints.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Horizontal
            Gpoints.Back.Interieur.IsBack = True
            Gpoints.Back.Bord.Color1 = Color.Orange
            Gpoints.Back.Bord.IsBord = True

            If mSelPoints.Count > 0 Then
                ' The preview needs at least two points, or one point plus the live cursor
                ' position mPointMove while drawing.
                If (mSelPoints.Count > 1) Or (mSelPoints.Count = 1 And mPointMove IsNot Nothing And Mode = ModeEnum.DessinEnCours And mSelOutil IsNot Nothing) Then
                    'dessiner la future sélection
                    Dim Chat As ISymboleItem = CType(mSelOutil.Clone, ISymboleItem)
                    Chat.Points = New MyPoint
                    mSelPointsTemp = CType(mSelPoints.Clone, MyTriPointArray)

                    If mPointMove IsNot Nothing And Mode = ModeEnum.DessinEnCours Then
                        mSelPointsTemp.Add(mPointMove)
                    End If
                    ' Bounds are computed again after the cursor point is added, since the preview
                    ' item's extent depends on it.
                    mSelPointsTemp.CalculBounds()
                    Chat.Points.mOp = mSelPointsTemp
                    ' A polygon preview is closed by adding a copy of the first point, unless the
                    ' last point already equals it.
                    If Chat.TypeItem = Formats.MIS.MyMIS.ShapesEnum.Polygon Then
                        If Not Chat.Points.mOp(0).Equals(Chat.Points.mOp(Chat.Points.mOp.Count - 1)) Then
                            Chat.Points.mOp.Add(CType(Chat.Points.mOp(0).Clone, MyTriPoint))
                        End If
                    End If
                    Chat.Draw(g)

                End If
                For i As Integer = 0 To mSelPoints.Count - 1
                    Dim posi As MyTriPoint = mSelPoints(i)
                    Dim R As New Rectangle(posi.X - 4, posi.Y - 4, 8, 8)
                    ' First point pale turquoise, last red, the rest blue. A lone point is index 0
                    ' and therefore turquoise.
                    If i = 0 Then
                        Gpoints.Back.Interieur.Col1 = Color.PaleTurquoise
                    ElseIf i = mSelPoints.Count - 1 Then
                        Gpoints.Back.Interieur.Col1 = Color.Red
                    Else
                        Gpoints.Back.Interieur.Col1 = Color.Blue
                    End If
                    Gpoints.Back.Interieur.DrawDisque(g, R)
                    Gpoints.Back.Bord.DrawDisque(g, R)
                    ' Each point after the first is joined to the one before it by a thin blue
                    ' segment, which draws the open polyline.
                    If i > 0 Then
                        Dim Prec As MyTriPoint = mSelPoints(i - 1)
                        g.DrawLine(Pens.Blue, CSng(Prec.X), CSng(Prec.Y), CSng(posi.X), CSng(posi.Y))
                    End If
                Next
            End If

            'Point sélectionné (clic)
            If mSelPoint.X > 0 And mSelPoint.Y > 0 Then
                Dim RPointSelected As New Rectangle(mSelPoint.X - 5, mSelPoint.Y - 5, 10, 10)
                Gpoints.Back.Interieur.Col1 = Color.LightGoldenrodYellow
                Gpoints.Back.Interieur.DrawDisque(g, RPointSelected)
                Gpoints.Back.Bord.DrawDisque(g, RPointSelected)
            End If

            If Mode = ModeEnum.InsererPointAfter1 Or Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore1 Or Mode = ModeEnum.InsererPointBefore2 Then

                ' The reference points are marked only in the second step of an insertion: purple
                ' at IndexPointAfter and green at IndexPointBefore, each 8x8. An index of -1 or
                ' one past the end is skipped.
                If Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore2 Then
                    If IndexPointAfter > -1 Then
                        If IndexPointAfter < mSelPoints.Count Then
                            Dim pt(0) As PointF
                            pt(0) = mSelPoints(IndexPointAfter).ToPointF
                            Dim R0 As Rectangle = RectFromCoin(Point.Round(mSelPoints(IndexPointAfter).ToPointF), 4)
                            Gpoints.Back.Interieur.Col1 = Color.Purple
                            Gpoints.Back.Interieur.DrawDisque(g, R0)
                            Gpoints.Back.Bord.DrawDisque(g, R0)
                        End If
                    End If
                    If IndexPointBefore > -1 Then
                        If IndexPointBefore < mSelPoints.Count Then
                            Dim pt(0) As PointF
                            pt(0) = mSelPoints(IndexPointBefore).ToPointF
                            Dim R0 As Rectangle = RectFromCoin(Point.Round(mSelPoints(IndexPointBefore).ToPointF), 4)
                            Gpoints.Back.Interieur.Col1 = Color.Green
                            Gpoints.Back.Interieur.DrawDisque(g, R0)
                            Gpoints.Back.Bord.DrawDisque(g, R0)
                        End If
                    End If
                End If

            End If

            ' In the second step of a move, the point being moved is ringed by a larger 16x16
            ' green disc.
            If Mode = ModeEnum.Deplacer2 Then
                If IndexPointBefore > -1 And IndexPointBefore < mSelPoints.Count Then
                    Dim Pt1 As MyTriPoint = mSelPoints(IndexPointBefore)
                    Dim R0 As Rectangle = New Rectangle(Pt1.X - 8, Pt1.Y - 8, 16, 16)
                    Gpoints.Back.Interieur.Col1 = Color.Green
                    Gpoints.Back.Interieur.DrawDisque(g, R0)
                    Gpoints.Back.Bord.DrawDisque(g, R0)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Copies the selected item's points into mSelPoints one by one instead of cloning the
        ''' array, then repaints. If no item is selected, mSelPoints keeps its current contents.
        ''' </summary>
        Private Sub ChargeSymbol()
            If mSelOutil IsNot Nothing Then
                Dim tmp As MyTriPointArray = mSelOutil.Points.mOp
                mSelPoints.Clear()
                For i As Integer = 0 To tmp.Length - 1
                    mSelPoints.Add(tmp(i))
                Next

                P.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Unlike ChargeSymbol, this clears mSelPoints even when no item is selected, so the canvas
        ''' then shows no edit points.
        ''' </summary>
        Private Sub ReChargeSymbol()
            mSelPoints.Clear()
            If mSelOutil IsNot Nothing Then
                Dim tmp As MyTriPointArray = mSelOutil.Points.mOp
                For i As Integer = 0 To tmp.Length - 1
                    mSelPoints.Add(tmp(i))
                Next
                P.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Returns the first reference point whose 4x4 box holds (x,y). The box starts 2 pixels
        ''' before the point and Contains leaves out its right and bottom edges, so for a point at
        ''' (20,30), x from 18 to 21 hits. A miss returns (0,0).
        ''' </summary>
        Private Function GetSymbolsPoint(ByVal x As Integer, ByVal y As Integer) As PointF
            For i As Integer = 0 To mAllPoints.Count - 1
                Dim Oi As MyTriPoint = mAllPoints(i)
                Dim R2 As New Rectangle(Oi.X - 2, Oi.Y - 2, 4, 4)
                If R2.Contains(x, y) Then
                    Return New PointF(Oi.X, Oi.Y)
                End If
            Next
            Return New PointF(0, 0)
        End Function
        ''' <summary>
        ''' The same 4x4 test against the edit points. When nothing hits, the function falls through
        ''' to the Boolean default, False.
        ''' </summary>
        Private Function IsOnSelPoint(ByVal x As Integer, ByVal y As Integer) As Boolean
            For i As Integer = 0 To mSelPoints.Count - 1
                Dim Oi As MyTriPoint = mSelPoints(i)
                Dim R2 As New Rectangle(Oi.X - 2, Oi.Y - 2, 4, 4)
                If R2.Contains(x, y) Then Return True
            Next
        End Function
        ''' <summary>
        ''' Returns the first edit point hit, in list order. When nothing hits, the function falls
        ''' through to the default PointF.
        ''' </summary>
        Private Function GetSelPoint(ByVal x As Integer, ByVal y As Integer) As PointF
            For i As Integer = 0 To mSelPoints.Count - 1
                Dim Oi As MyTriPoint = mSelPoints(i)
                Dim R2 As Rectangle = New Rectangle(Oi.X - 2, Oi.Y - 2, 4, 4)
                If R2.Contains(x, y) Then
                    Return New PointF(Oi.X, Oi.Y)
                End If
            Next
        End Function
        ''' <summary>
        ''' Returns the list index of the first edit point hit. When nothing hits, the function
        ''' falls through to the Integer default, 0.
        ''' </summary>
        Private Function GetSelPointIndex(ByVal x As Integer, ByVal y As Integer) As Integer
            For i As Integer = 0 To mSelPoints.Count - 1
                Dim Oi As MyTriPoint = mSelPoints(i)
                Dim R2 As New Rectangle(Oi.X - 2, Oi.Y - 2, 4, 4)
                If R2.Contains(x, y) Then
                    Return i
                End If
            Next
        End Function
        ''' <summary>
        ''' Scans from the end, so where points overlap the one added last is removed, and only that
        ''' one.
        ''' </summary>
        Private Function RemoveSelPoint(ByVal x As Integer, ByVal y As Integer) As PointF
            For i As Integer = mSelPoints.Count - 1 To 0 Step -1
                Dim Oi As MyTriPoint = mSelPoints(i)
                Dim R2 As New Rectangle(Oi.X - 2, Oi.Y - 2, 4, 4)
                If R2.Contains(x, y) Then
                    mSelPoints.RemoveAt(i)
                    Exit For
                End If
            Next
        End Function
        Private Sub Qualite_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Qualite.SelectedIndexChanged
            If mS IsNot Nothing Then
                ' The combo text must be a SmoothingMode member name for Enum.Parse; any other
                ' text makes it throw.
                mS.Smooth = CType([Enum].Parse(GetType(SmoothingMode), Qualite.Text), SmoothingMode)
                P.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Moves the first selected list entry up one place by swapping the Index of its item with
        ''' that of the item above. For i=3, the item at position 3 takes the Index of the one at
        ''' position 2, which is then set to 3. The list is then rebuilt and the entry is selected
        ''' again at its new place.
        ''' </summary>
        Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
            For i = 0 To ListItem.Items.Count - 1
                Dim it As System.Windows.Forms.ListViewItem = ListItem.Items(i)
                If it.Selected Then
                    ' The first entry cannot move up, but the loop still stops at it, so any other
                    ' selected entry is left alone.
                    If i > 0 Then
                        Dim si As ISymboleItem = mS.ItemByPosition(i)
                        Dim siM1 As ISymboleItem = mS.ItemByPosition(i - 1)
                        si.Index = siM1.Index
                        siM1.Index = i
                        ListeSymbolItems()
                        P.Invalidate()
                        ListItem.Items(i - 1).Selected = True
                    End If
                    Exit For
                End If
            Next

        End Sub
        ''' <summary>
        ''' Mirror of Button5_Click: the first selected entry moves down one place, and the last
        ''' entry stays where it is.
        ''' </summary>
        Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
            For i = 0 To ListItem.Items.Count - 1
                Dim it As System.Windows.Forms.ListViewItem = ListItem.Items(i)
                If it.Selected Then
                    If i < ListItem.Items.Count - 1 Then
                        Dim si As ISymboleItem = mS.ItemByPosition(i)
                        Dim siM1 As ISymboleItem = mS.ItemByPosition(i + 1)
                        si.Index = siM1.Index
                        siM1.Index = i
                        ListeSymbolItems()
                        P.Invalidate()
                        ListItem.Items(i + 1).Selected = True
                    End If
                    Exit For
                End If
            Next

        End Sub

        ''' <summary>
        ''' Switching items: pending edit points are finalised first, then the multi-selection and
        ''' the group selection are cleared. The item named by the first selected entry becomes
        ''' mSelOutil, and the Rotation and Tension controls are set from it.
        ''' </summary>
        Private Sub ListItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListItem.Click
            For i = 0 To ListItem.Items.Count - 1
                Dim it As System.Windows.Forms.ListViewItem = ListItem.Items(i)
                If it.Selected Then
                    If mSelPoints.Count > 0 Then
                        Me.Finaliser()
                    End If

                    Me.mSelItems.Clear()
                    Me.mSelGroupes.Clear()
                    Me.mSelGroupe = ""

                    ' Items are looked up by the entry's text, so that text must match the key
                    ' mS.item expects.
                    Me.mSelOutil = mS.item(it.Text)
                    ModeEffet = ModeEffetEnum.Aucun
                    Rotation.Value = CDec(Me.mSelOutil.Rotation)
                    Tension.Value = CDec(Me.mSelOutil.Tension)

                    If Me.mSelOutil.Points IsNot Nothing Then
                        If Me.mSelOutil.Points.mOp Is Nothing = False Then
                            ' The point array is cloned, so editing mSelPoints does not touch the
                            ' item's own array. If the item has no points, mSelPoints keeps the
                            ' previous contents.
                            mSelPoints = CType(mSelOutil.Points.mOp.Clone, MyTriPointArray)
                        End If
                    End If
                    P.Invalidate()

                End If
            Next

        End Sub

    End Class
End Namespace
