' Carries out one zoom or move on a map control, and can show a preview while the map is redrawn.
' Each public entry point turns its request into a target scale and centre, then applies them to
' the map at once without a redraw. When Redessine is set, the old picture is captured first and
' onPaint replaces the control's paint handlers. A 30 ms timer then moves that picture towards the
' new view in NbPas steps, while a worker thread redraws the map. The control's zoom and progress
' locks stay taken until Dispose, which pumps messages until preview and redraw are over, joins
' the thread and restores the handlers.
Imports System.Threading
Imports Selrazo.Parseur.GeoProjections

Namespace Couches.Zoom

    ''' <summary>
    ''' Classe permettant de gérer les zooms de rendu
    ''' </summary>
    Partial Public Class MyZoom
        Implements IDisposable

        Private mCC As Base.Divers.ICarteControl
        Private IsHandle As Boolean

        ''' <summary>
        ''' Deb is the map's factor before the change and Fin the target. Pas is a tenth of the
        ''' difference between them. mZoomRapport is the offset added to Deb so far: it runs from 0
        ''' up to Fin minus Deb at the last step.
        ''' </summary>
        Private mZoomRapport As Double
        Private mZoomRapportDeb As Double
        Private mZoomRapportFin As Double
        Private mZoomRapportPas As Double

        Private mOperationEnCours As Boolean
        Private OriginalBMP As Bitmap
        Private WithEvents mTimer As System.Windows.Forms.Timer
        Private mRedrawFinished As Boolean

        Private Th As Thread

        ''' <summary>
        ''' Pixel centre of the old view, and the point that is to become the new centre, both in
        ''' the old picture. mDelta is the shift reached so far and mDeltaPas a tenth of the way
        ''' between the two points.
        ''' </summary>
        Private mPointDeb As Point
        Private mPointFin As Point
        Private mDelta As PointF
        Private mDeltaPas As PointF

        ''' <summary>
        ''' Decided once, in the constructor: a lock taken after construction is not seen by this
        ''' instance.
        ''' </summary>
        Private mIsOkToZoom As Boolean

        Public Enum ModeEnum As Integer
            Zoom = 1
            Deplacement = 2
            ' A zoom that keeps the centre of the view: ZoomTo already does so, with the zoom preview.
            Centre = Zoom
        End Enum

        ' Steps of the preview animation, one a timer tick.
        Private Const NbPas As Integer = 10
        Private mPasFaits As Integer

        ''' <summary>
        ''' One zoom or move on the map or GPS control CC. Mode chooses the preview shown while the
        ''' map is redrawn: the old picture scaled towards the new view (Zoom) or slid (Deplacement).
        ''' A zoom is refused while the control is locked by another one.
        ''' </summary>
        Public Sub New(ByVal CC As Base.Divers.ICarteControl, ByVal Mode As ModeEnum)
            mCC = CC
            mMode = Mode
            ' Starts as finished, so that Dispose without any operation does not wait.
            mRedrawFinished = True
            mIsOkToZoom = CC IsNot Nothing AndAlso Not CC.IsLockZoom
            mTimer = New System.Windows.Forms.Timer With {.Interval = 30}
        End Sub

        ''' <summary>
        ''' Zooms to Pct percent (100 is the fitted map) centred on the point x, y given in map
        ''' coordinates, or in degrees of longitude and latitude when IsLongLat.
        ''' </summary>
        Public Sub ZoomToReel(ByVal x As Double, ByVal y As Double, ByVal Pct As Double, ByVal IsLongLat As Boolean, ByVal Redessine As Boolean)
            ' Refused or degenerate requests only reset the operation flags; the map is left
            ' unchanged.
            If mCC Is Nothing OrElse mCC.Carte Is Nothing OrElse Pct <= 0.0 OrElse Not mIsOkToZoom Then
                FinOperation()
                Exit Sub
            End If
            If mCC.IsExpire(False) Then
                FinOperation()
                Exit Sub
            End If
            Dim Centre As New MyTriPoint(x, y)
            If IsLongLat AndAlso mCC.Carte.Projection IsNot Nothing Then
                Dim T As New MyProjectionTransform
                Dim LongLat As IProjection = CType(Projections.ProjByID(1000).Clone, IProjection)
                LongLat.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                T.ProjectionSource = LongLat
                T.ProjectionDestination = mCC.Carte.Projection
                Centre = T.Transform(Centre)
            End If
            ' A zero or negative factor counts as 1, which keeps the ratio passed to
            ' ChangeRapportSansRedraw finite.
            Dim OldFactor As Double = mCC.Carte.ZoomFactor
            If OldFactor <= 0.0 Then OldFactor = 1.0
            ' Read before the scale changes, so the target centre is in pixels of the current
            ' picture, which is what the preview shows.
            Dim PtCentre As PointF = mCC.Carte.GetPTPBoxFromReelCoordonnees(Centre)
            mZoomRapportDeb = OldFactor
            ' Worked case: zooming from 200 % to 50 % gives Deb 2 and Fin 0.5, so each step moves
            ' by -0.15, and the map receives the ratio 0.5 / 2 = 0.25.
            mZoomRapportFin = Pct / 100.0
            mZoomRapport = 0.0
            mZoomRapportPas = (mZoomRapportFin - mZoomRapportDeb) / NbPas
            mPointDeb = New Point(CInt(mCC.Picture.Width / 2.0), CInt(mCC.Picture.Height / 2.0))
            mPointFin = Point.Round(PtCentre)
            ' The capture must come before ChangeRapportSansRedraw and PositionneDirect alter the
            ' map, or it would show the new view.
            If Redessine Then PrepareApercu()
            mCC.Carte.ChangeRapportSansRedraw(mZoomRapportFin / OldFactor, False, False)
            PositionneDirect(Centre.X, Centre.Y, False)
            mCC.onZoomChanged()
            LanceRedraw(Redessine)
        End Sub

        ''' <summary>
        ''' Moves the view so that the point x, y (map coordinates) comes to its centre.
        ''' </summary>
        Public Sub Positionne(ByVal x As Double, ByVal y As Double, ByVal Redessine As Boolean)
            If mCC Is Nothing OrElse mCC.Carte Is Nothing Then Exit Sub
            Dim Pt As PointF = mCC.Carte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(x, y))
            ' Worked case: on an 800 by 600 picture, a point drawn at 500, 200 gives Delta -100,
            ' 100. MoveTo then aims the preview at 500, 200, so that point slides to the centre.
            MoveTo(New Point(CInt(mCC.Picture.Width / 2.0 - Pt.X), CInt(mCC.Picture.Height / 2.0 - Pt.Y)), Redessine)
        End Sub

        ''' <summary>
        ''' Slides the map by Delta pixels: a positive X moves its content to the right.
        ''' </summary>
        Public Sub MoveTo(ByVal Delta As Point, ByVal Redessine As Boolean)
            If mCC Is Nothing OrElse mCC.Carte Is Nothing OrElse Not mIsOkToZoom Then
                FinOperation()
                Exit Sub
            End If
            If mCC.IsExpire(False) Then
                FinOperation()
                Exit Sub
            End If
            mPointDeb = New Point(CInt(mCC.Picture.Width / 2.0), CInt(mCC.Picture.Height / 2.0))
            ' The target lies opposite the shift: moving the content right by Delta brings the
            ' point that was Delta to the left of the centre into the middle.
            mPointFin = New Point(mPointDeb.X - Delta.X, mPointDeb.Y - Delta.Y)
            If Redessine Then PrepareApercu()
            mCC.Carte.TranslateSansRedraw(Delta.X, Delta.Y)
            LanceRedraw(Redessine)
        End Sub

        ''' <summary>
        ''' Keeps the picture as it is before the change and hooks the preview on the control.
        ''' </summary>
        Private Sub PrepareApercu()
            ' At least one pixel each way, since a Bitmap cannot have a zero size.
            mVisibleClipbounds = New Rectangle(0, 0, Math.Max(1, mCC.Picture.Width), Math.Max(1, mCC.Picture.Height))
            If OriginalBMP IsNot Nothing Then OriginalBMP.Dispose()
            OriginalBMP = New Bitmap(mVisibleClipbounds.Width, mVisibleClipbounds.Height)
            Using g As Graphics = Graphics.FromImage(OriginalBMP)
                mCC.Carte.Draw(g)
            End Using
            mDelta = New PointF(0, 0)
            mPasFaits = 0
            ' Shift per step. After NbPas steps mDelta equals the full distance between the old
            ' centre and the target.
            mDeltaPas = New PointF(CSng((mPointFin.X - mPointDeb.X) / NbPas), CSng((mPointFin.Y - mPointDeb.Y) / NbPas))
        End Sub

        ''' <summary>
        ''' Without Redessine only the map's transform has changed. Otherwise the map is redrawn on
        ''' a thread while the timer animates the preview; Dispose waits for both to end.
        ''' </summary>
        Private Sub LanceRedraw(ByVal Redessine As Boolean)
            If Not Redessine Then
                FinOperation()
                Exit Sub
            End If
            ' Flags are set before the thread starts, so its own setting of mRedrawFinished to
            ' True is not overwritten. The zoom lock makes any MyZoom built before Dispose refuse
            ' to act.
            mOperationEnCours = True
            mRedrawFinished = False
            mCC.IsLockZoom = True
            mCC.IsLockProgress = True
            SetHandlers()
            mTimer.Start()
            Th = New Thread(AddressOf RedrawThread)
            Th.Start()
        End Sub

        Private Sub FinOperation()
            mOperationEnCours = False
            mRedrawFinished = True
        End Sub

        ''' <summary>
        ''' One step of the preview: the scale and the shift move a tenth of the way to the new view,
        ''' counted in steps so that the tenth step lands on it. Once the redraw is over and the steps
        ''' are done, the preview ends.
        ''' </summary>
        Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
            ' Worked case: in the zoom above, step 10 gives an offset of -1.5, so Deb plus the
            ' offset is 0.5, the target. After the last step the timer keeps repainting until the
            ' redraw ends.
            If mPasFaits < NbPas Then
                mPasFaits += 1
                If mMode = ModeEnum.Zoom Then mZoomRapport = mZoomRapportPas * mPasFaits
                mDelta = New PointF(mDeltaPas.X * mPasFaits, mDeltaPas.Y * mPasFaits)
            ElseIf mRedrawFinished Then
                mTimer.Stop()
                mOperationEnCours = False
            End If
            If mCC IsNot Nothing Then mCC.Picture.Invalidate()
        End Sub

        Private mMode As ModeEnum

        Private mVisibleClipbounds As Rectangle

        ''' <summary>
        ''' Raised from the redraw worker thread, not the UI thread.
        ''' </summary>
        Public Event DessinFinished()

        Public Sub SetHandlers()
            ' IsHandle keeps onPaint from being attached twice.
            If Not IsHandle Then
                IsHandle = True
                ' If the symbol bar's handlers are active, they are removed and the flag is
                ' cleared before the control's handlers are reset. The control's own handlers are
                ' then detached, and onPaint takes over painting the picture.
                If mCC.IsSymbolBarreHandle Then
                    mCC.SymbolesButtonBandXml.RemoveHandlersExcept(-1)
                    mCC.IsSymbolBarreHandle = False
                    mCC.SetHandlers()
                End If
                mCC.RemoveHandlers()
                AddHandler mCC.Picture.Paint, AddressOf onPaint
            End If
        End Sub

        Public Sub RemoveHandlers()
            If IsHandle Then
                IsHandle = False
                If mCC IsNot Nothing Then
                    ' Gives the picture back to the control's handlers; the symbol bar handlers
                    ' are not reattached here.
                    RemoveHandler mCC.Picture.Paint, AddressOf onPaint
                    mCC.SetHandlers()
                End If
            End If
        End Sub

        Public Sub ZoomToPBox(ByVal RZoom As MyRectangleF, ByVal Redessine As Boolean, ByVal IsRedim As Boolean)
            mOperationEnCours = False

            If mCC Is Nothing Then Exit Sub
            If mCC.IsExpire(False) Then Exit Sub
            If mCC.Carte Is Nothing Then Exit Sub

            'surtout pour du redimensionnement
            If Not mIsOkToZoom Then
                Exit Sub
            End If

            ' A flat rectangle would make the ratios below infinite, so it is ignored.
            If RZoom.Width = 0.0 Or RZoom.Height = 0.0 Then Exit Sub
            mOperationEnCours = True
            mRedrawFinished = False
            Try
                '2 calculs du pct puis le + petit
                Dim w As Double = CDbl(mCC.Carte.Bounds.Width) / RZoom.Width
                Dim h As Double = CDbl(mCC.Carte.Bounds.Height) / RZoom.Height
                Dim sngOldFactor As Double = mCC.Carte.ZoomFactor
                Dim pct As Double = Math.Min(w, h)
                pct *= 100

                ' Resizes the control to the rectangle's aspect ratio while keeping its area. An
                ' 800 by 600 control with a rectangle twice as wide as it is high becomes about
                ' 980 by 490, and the map's size and drawing frame follow it.
                If IsRedim Then
                    Dim rRapport As Double = RZoom.Width / RZoom.Height
                    Dim hPbox As Integer = mCC.SizeControl.Width
                    Dim vPbox As Integer = mCC.SizeControl.Height
                    Dim rPbox As Double = hPbox * vPbox

                    Dim newv As Double = Math.Sqrt(rPbox / rRapport)
                    Dim newh As Double = rRapport * newv

                    mCC.SizeControl = New Size(CInt(newh), CInt(newv))
                    mCC.Carte.GetWidth = mCC.SizeControl.Width
                    mCC.Carte.GetHeight = mCC.SizeControl.Height

                    hPbox = mCC.Carte.CadreDessin.Width
                    vPbox = mCC.Carte.CadreDessin.Height

                    mCC.Carte.CadreDessin = New Rectangle(0, 0, mCC.Carte.GetWidth, mCC.Carte.GetHeight)
                End If

                Dim center As MyTriPoint
                center = mCC.Carte.GetReelCoordonneesFromPTPBox(RZoom.X + RZoom.Width / 2.0, RZoom.Y + RZoom.Height / 2.0)

                ZoomToReel(center.X, center.Y, pct, False, Redessine)
                Exit Sub
            Catch ex As Exception
                mRedrawFinished = True
            End Try

        End Sub

        Public Sub ZoomToPBox(ByVal RZoom As RectangleF, ByVal Redessine As Boolean, ByVal IsRedim As Boolean)
            ZoomToPBox(MyRectangleF.FromRectangleF(RZoom), Redessine, IsRedim)
        End Sub

        Public Sub ZoomTo(ByVal Pct As Double, ByVal Redessine As Boolean)
            mOperationEnCours = False
            If mCC Is Nothing Then Exit Sub
            If mCC.IsExpire(False) Then Exit Sub
            If mCC.Carte Is Nothing Then Exit Sub

            If Pct <= 0.0 Then Exit Sub

            If Not mIsOkToZoom Then
                Exit Sub
            End If
            Try
                ' Keeps the centre of the drawing frame, so only the scale changes.
                Dim x As Integer = CInt(mCC.Carte.CadreDessin.Width / 2.0)
                Dim y As Integer = CInt(mCC.Carte.CadreDessin.Height / 2.0)
                Dim center As MyTriPoint = mCC.Carte.GetReelCoordonneesFromPTPBox(x, y)
                ZoomToReel(center.X, center.Y, Pct, False, Redessine)
            Catch ex As Exception

            End Try

        End Sub

        Public Sub ZoomReduireAgrandir(ByVal x As Integer, ByVal y As Integer, ByVal Sens As Fonctions.ZoomSens, ByVal Redessine As Boolean)
            mOperationEnCours = False
            If mCC Is Nothing Then Exit Sub
            If mCC.IsExpire(False) Then Exit Sub
            If mCC.Carte Is Nothing Then Exit Sub

            If Not mIsOkToZoom Then
                Exit Sub
            End If
            ' GetZoomFactor takes the current factor as a percentage and returns the new one for
            ' Sens. The map point under x, y becomes the centre of the new view.
            Dim sngZoomFactor As Double = Fonctions.GetZoomFactor(mCC.Carte.ZoomFactor * 100, Sens)
            Dim center As MyTriPoint = mCC.Carte.GetReelCoordonneesFromPTPBox(x, y)
            ZoomToReel(center.X, center.Y, sngZoomFactor, False, Redessine)
        End Sub

        Public Sub Positionne(ByVal Pt As MyTriPoint, ByVal Redessine As Boolean)
            mOperationEnCours = False
            If mCC Is Nothing Then Exit Sub
            If mCC.IsExpire(False) Then Exit Sub
            If mCC.Carte Is Nothing Then Exit Sub

            If Not mIsOkToZoom Then
                Exit Sub
            End If
            Positionne(Pt.X, Pt.Y, Redessine)
        End Sub

        ''' <summary>
        ''' Moves the view at once, with no preview. The Y term is built with the opposite sign and
        ''' then negated, so both axes shift by centre minus position. The caller must make sure mCC
        ''' and its map are set, since nothing is checked here.
        ''' </summary>
        Public Sub PositionneDirect(ByVal x As Double, ByVal y As Double, ByVal Redessine As Boolean)
            Dim PosReelle As New MyTriPoint(x, y)
            Dim PosGraph As PointF = mCC.Carte.GetPTPBoxFromReelCoordonnees(PosReelle)

            Dim Delta As New PointF(CSng(mCC.Picture.Width / 2.0 - PosGraph.X), CSng(-mCC.Picture.Height / 2 + PosGraph.Y))
            mCC.Carte.TranslateSansRedraw(Delta.X, -Delta.Y)

            If Redessine Then
                mCC.Carte.ReDrawMovable(False)
                mCC.Picture.Invalidate()
            End If
        End Sub

        Private Sub onPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
            ' No preview is drawn when the summed scale is zero, since the width below divides by
            ' it, or when the starting factor is above 10000. Once the redraw is done, painting of
            ' the preview stops.
            If (mZoomRapportDeb + mZoomRapport = 0.0 Or mZoomRapportDeb > 10000.0) And mMode = ModeEnum.Zoom Then
                mTimer.Stop()
                mOperationEnCours = False
                Exit Sub
            End If
            If mRedrawFinished Then
                mTimer.Stop()
                mOperationEnCours = False
                Exit Sub
            End If

            Try
                If mMode = ModeEnum.Zoom Then
                    Dim r As New Rectangle(0, 0, OriginalBMP.Width, OriginalBMP.Height)
                    Dim wY As Integer
                    ' Size, in old-picture pixels, of the area the current step shows. At 800
                    ' wide, with Deb 2 and a summed scale of 0.5, this gives 3200, four times the
                    ' picture, as the view zooms out.
                    Dim wX As Integer = CInt(OriginalBMP.Width / (mZoomRapportDeb + mZoomRapport) * mZoomRapportDeb)
                    wY = CInt(OriginalBMP.Height / (mZoomRapportDeb + mZoomRapport) * mZoomRapportDeb)
                    ' Ivrec is that area centred on the old centre plus the shift so far. TrY
                    ' holds its left edge and TrX its top edge.
                    Dim [TrY] As Integer = CInt(mPointDeb.X - mVisibleClipbounds.X + mDelta.X - wX / 2)
                    Dim TrX As Integer = CInt(mPointDeb.Y - mVisibleClipbounds.Y + mDelta.Y - wY / 2)
                    Dim Ivrec As New Rectangle([TrY], TrX, wX, wY)
                    Dim m As New Drawing2D.Matrix()
                    ' Maps Ivrec onto the whole picture, so the capture is drawn scaled by picture
                    ' width over Ivrec width: a quarter in the case above.
                    m.Translate(-Ivrec.X, -Ivrec.Y, Drawing2D.MatrixOrder.Append)

                    m.Scale(CSng(r.Width / CDbl(Ivrec.Width)), CSng(r.Height / CDbl(Ivrec.Height)), Drawing2D.MatrixOrder.Append)
                    m.Translate(r.X, r.Y, Drawing2D.MatrixOrder.Append)

                    Dim gs As Drawing2D.GraphicsState = e.Graphics.Save()
                    e.Graphics.Transform = m

                    e.Graphics.DrawImage(OriginalBMP, 0, 0)

                    Dim p As New Pen(Color.Red, 1)
                    e.Graphics.DrawRectangle(p, r)
                    p.Dispose()

                    e.Graphics.Restore(gs)
                    Dim pp As New Pen(Color.Green, 1)
                    e.Graphics.DrawRectangle(pp, Ivrec)
                    pp.Dispose()
                ElseIf mMode = ModeEnum.Deplacement Then
                    ' With an active open raster, the first active raster is drawn at the
                    ' remaining offset instead of the captured picture.
                    If mCC.Carte.OpenRaster.IsActive Then
                        Dim [or] = mCC.Carte.OpenRaster.GetFirstActiveRaster
                        [or].Draw(e.Graphics, CInt(CSng(mPointFin.X - mPointDeb.X - mDelta.X)), CInt(CSng(mPointFin.Y - mPointDeb.Y - mDelta.Y)))
                    Else
                        ' Slides the capture by minus the shift so far; the opposite translation
                        ' then restores the transform.
                        e.Graphics.TranslateTransform(-mDelta.X, -mDelta.Y)
                        e.Graphics.DrawImage(OriginalBMP, 0, 0)
                        e.Graphics.TranslateTransform(mDelta.X, mDelta.Y)
                    End If

                End If
            Catch ex As Exception
                ' Any drawing failure stops the animation, while the redraw thread goes on.
                mTimer.Stop()
                mOperationEnCours = False

            End Try
        End Sub

        Public Delegate Sub MySubDelegate()

        Private Sub RedrawThread()
            Dim SubDel As New MySubDelegate(AddressOf RedrawCallback)
            ' The delegate is invoked synchronously, so RedrawCallback runs on this worker thread.
            SubDel.Invoke()
        End Sub

        Public Sub RedrawCallback()
            mCC.Carte.IsAsync = True
            mCC.Carte.ReDrawMovable(True)
            ' Set before DessinFinished, so the timer and event handlers already see the redraw as
            ' over.
            mRedrawFinished = True
            RaiseEvent DessinFinished()
            mCC.Carte.IsAsync = False
        End Sub

        Private Sub DisposeElements()
            Dim nb As Integer
            nb = 0
            Do
                ' Pumping messages keeps the timer ticking and the picture painting on the UI
                ' thread while waiting. The loop ends when the operation is over and the redraw is
                ' done, or when there is no control.
                System.Windows.Forms.Application.DoEvents()
            Loop Until Not mOperationEnCours And mRedrawFinished Or mCC Is Nothing

            RemoveHandlers()
            If Th IsNot Nothing Then
                ' Waits for the worker, so the redraw has ended before the locks are released.
                If Th.ThreadState <> System.Threading.ThreadState.Unstarted Then Th.Join()
                Th = Nothing
            End If
            If mCC IsNot Nothing Then
                mCC.Picture.Invalidate()
                mCC.IsLockProgress = False
                mCC.IsLockZoom = False
            End If

            If OriginalBMP IsNot Nothing Then
                OriginalBMP.Dispose()
                OriginalBMP = Nothing
            End If
        End Sub

        Private disposedValue As Boolean
        Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
            ' Cleanup runs only once, whatever the value of disposing.
            If Not Me.disposedValue Then
                Me.DisposeElements()
            End If
            Me.disposedValue = True
        End Sub

        Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
    End Class

End Namespace
