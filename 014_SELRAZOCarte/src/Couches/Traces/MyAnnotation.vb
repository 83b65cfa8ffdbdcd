' Holds map annotations attached to points of a GPS trace and draws them. MyAnnotations is a list
' of MyAnnotation marks that share display settings. Its SetAutomatique methods clear the list and
' create one mark per chosen trace point index, copying the shared text, bullet and offset into
' each mark. Each mark reaches its trace through oParent.oP, so SetParent must link the collection
' to a MyTraceGPS, and every mark to the collection, before drawing. RedrawMarks draws all marks
' into tiled transparent bitmaps saved as one named layer of the parent map, and each draw records
' the mark's pixel bounds, which the hit-test methods later read.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base
Imports Selrazo.Config.Déclarations


Namespace Couches.Traces

    ''' <summary>
    ''' A list of marks plus the settings that the automatic generators copy into new marks; mCalque
    ''' names the map layer the list is drawn into.
    ''' </summary>
    Public Class MyAnnotations
        Inherits List(Of MyAnnotation)
        Implements ICloneable

        ''' <summary>
        ''' The trace whose points mIndex refers to; each mark reaches it through its oParent.
        ''' </summary>
        Public oP As MyTraceGPS

        Public IsAffiche As Boolean
        ''' <summary>
        ''' Font ratio, multiplied in place by ChangeRapportObjectsNonMovable and copied by Clone.
        ''' </summary>
        Public mRapportPolice As Double = 1
        ''' <summary>
        ''' Template whose &amp;name tokens GetTexte replaces with series values; each generator
        ''' sets it to the token of the quantity it scans.
        ''' </summary>
        Public mMacroTexte As String
        Public mTexte As String
        Public mPuce As String
        Public mOffset As Point
        Public mFormat As String
        Public mFormatTemps As String
        Public mIsUnite As Boolean

        ''' <summary>
        ''' Layer name, assigned by MyGroupeAnnotations.Add and used upper-cased in the bitmap layer
        ''' key "TRACES &lt;trace ID&gt; &lt;mCalque&gt;".
        ''' </summary>
        Public mCalque As String

        ''' <summary>
        ''' Links the trace and re-links every mark to this collection. MyAnnotation.Draw exits for
        ''' a mark whose oParent or oParent.oP is Nothing, so this must run after marks are added or
        ''' cloned.
        ''' </summary>
        Public Sub SetParent(ByVal T As MyTraceGPS)
            Me.oP = T
            For i = 0 To Count - 1
                Me(i).SetParent(Me)
            Next
        End Sub
        ''' <summary>
        ''' Takes the settings of mark it as the collection's settings and pushes them to every
        ''' other mark through GetProprietesFrom(MyAnnotation). That call copies macro text, text,
        ''' bullet, relative position and both formats, but not mIsUnite; it itself is skipped
        ''' because it already holds them.
        ''' </summary>
        Public Sub SetProprietesTo(ByVal it As MyAnnotation)
            Me.mTexte = it.mTexte
            Me.mMacroTexte = it.mMacrotexte
            Me.mFormat = it.mFormat
            Me.mFormatTemps = it.mFormatTemps
            Me.mPuce = it.mPuce
            Me.mOffset = it.mPositionRelative
            Me.mIsUnite = it.mIsUnite
            For i = 0 To Count - 1
                If Me(i) IsNot it Then
                    Me(i).GetProprietesFrom(it)
                End If
            Next
        End Sub
        Public Sub Draw(ByVal g As Graphics, ByVal ProjDest As IProjection, ByVal GetReelFromPTPBox As MyAnnotation.GetReelCoordonneesFromPTPBox, ByVal GetPTPBoxFromReel As MyAnnotation.GetPTPBoxFromReelCoordonnees)
            For i = 0 To Count - 1
                Me(i).Draw(g, ProjDest, GetReelFromPTPBox, GetPTPBoxFromReel)
            Next
        End Sub
        ''' <summary>
        ''' Scaling compounds: ratios 2 then 0.5 bring mRapportPolice back to 1.
        ''' </summary>
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
            Me.mRapportPolice *= R
        End Sub
        ''' <summary>
        ''' Linear search on trace point index; duplicate indexes are allowed, and the first match
        ''' wins in GetMark and Mark.
        ''' </summary>
        Public Function IsMark(ByVal index As Integer) As Boolean
            For i = 0 To Count - 1
                If Me(i).mIndex = index Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Tests the bounds saved by the last Draw, in canvas pixels; a mark never drawn has an
        ''' empty Rectangle, which contains no point.
        ''' </summary>
        Public Function IsOnMark(ByVal x As Integer, ByVal y As Integer) As Boolean
            For i = 0 To Count - 1
                If Me(i).mLastBounds.Contains(x, y) Then
                    Return True
                End If
            Next
            Return False
        End Function
        Public Function GetMark(ByVal x As Integer, ByVal y As Integer) As MyAnnotation
            For i = 0 To Count - 1
                If Me(i).mLastBounds.Contains(x, y) Then
                    Return Me(i)
                End If
            Next
            Return Nothing
        End Function
        Public Function GetMark(ByVal index As Integer) As MyAnnotation
            For i = 0 To Count - 1
                If Me(i).mIndex = index Then
                    Return Me(i)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The getter returns the first mark at index; the setter replaces every mark at that index
        ''' and adds nothing when none matches.
        ''' </summary>
        Property Mark(ByVal index As Integer) As MyAnnotation
            Get
                For i = 0 To Count - 1
                    If Me(i).mIndex = index Then
                        Return Me(i)
                    End If
                Next
                Return Nothing
            End Get
            Set(value As MyAnnotation)
                For i = 0 To Count - 1
                    If Me(i).mIndex = index Then
                        Me(i) = value
                    End If
                Next
            End Set
        End Property


        ''' <summary>
        ''' Clears the list and marks each trace point that IsMaximumLocal accepts on the smoothed
        ''' altitude, within a distance window about Pas wide. The window is built on the DISTANCE
        ''' series. It first extends back until a point lies at least Pas/2 behind, then forward
        ''' until the span reaches Pas, then further back if the end of the trace stopped the
        ''' forward step. With distances 0,1,2,3,4,5 and Pas 2, point 3 gets window 2..4 and the
        ''' last point, 5, gets 3..5.
        ''' </summary>
        Public Sub SetAutomatiquePicsAltitude(ByVal Pas As Double)

            Me.Clear()
            Dim Km As Double = 0
            Me.mMacroTexte = "&altitude"
            ' Both series are read by trace point index, in step with oP.mOp.
            Dim sKm As Utilities.MySerie = Me.oP.mAttributeSeries("DISTANCE")
            Dim sZ As Utilities.MySerie = Me.oP.mAttributeSeries("ALTITUDE_LISSEE")
            Dim i_min As Integer
            Dim i_max As Integer
            Dim Km_min As Double
            Dim Km_max As Double
            Dim ZMax As Double
            For i = 0 To Me.oP.mOp.Count - 1
                i_min = i
                i_max = i
                Km_min = sKm(i).mValeur
                Km_max = sKm(i).mValeur
                ' ZMax holds a distance here: the value at the window's far end, measured against
                ' Km_min.
                ZMax = sKm(i).mValeur
                While i_min > 0 And Km_max - Km_min < (Pas / 2)
                    i_min -= 1
                    Km_min = sKm(i_min).mValeur
                End While
                While i_max < Me.oP.mOp.Count - 1 And ZMax - Km_min < Pas
                    i_max += 1
                    ZMax = sKm(i_max).mValeur
                End While
                ' Runs only when the forward step reached the last point before covering Pas, so
                ' windows near the end still span Pas where the trace allows.
                While i_min > 0 And ZMax - Km_min < Pas
                    i_min -= 1
                    Km_min = sKm(i_min).mValeur
                End While

                ' The extremum test itself belongs to the trace; this method only supplies the
                ' index window.
                If oP.IsMaximumLocal(sZ, i, i_min, i_max) Then

                    Dim g As MyAnnotation = New MyAnnotation()
                    ' The new mark takes macro text, text, bullet and offset from the collection;
                    ' mIndex ties it to point i.
                    g.GetProprietesFrom(Me)
                    g.mIndex = i
                    Me.Add(g)

                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the same window construction as SetAutomatiquePicsAltitude, but keeps the points
        ''' that IsMinimumLocal accepts.
        ''' </summary>
        Public Sub SetAutomatiqueMinimumsAltitude(ByVal Pas As Double)

            Me.Clear()
            Dim Km As Double = 0
            Me.mMacroTexte = "&altitude"
            Dim sKm As Utilities.MySerie = Me.oP.mAttributeSeries("DISTANCE")
            Dim sZ As Utilities.MySerie = Me.oP.mAttributeSeries("ALTITUDE_LISSEE")
            Dim i_min As Integer
            Dim i_max As Integer
            Dim Km_min As Double
            Dim Km_max As Double
            Dim ZMax As Double
            For i = 0 To Me.oP.mOp.Count - 1
                i_min = i
                i_max = i
                Km_min = sKm(i).mValeur
                Km_max = sKm(i).mValeur
                ZMax = sKm(i).mValeur
                While i_min > 0 And Km_max - Km_min < (Pas / 2)
                    i_min -= 1
                    Km_min = sKm(i_min).mValeur
                End While
                While i_max < Me.oP.mOp.Count - 1 And ZMax - Km_min < Pas
                    i_max += 1
                    ZMax = sKm(i_max).mValeur
                End While
                While i_min > 0 And ZMax - Km_min < Pas
                    i_min -= 1
                    Km_min = sKm(i_min).mValeur
                End While

                If oP.IsMinimumLocal(sZ, i, i_min, i_max) Then

                    Dim g As MyAnnotation = New MyAnnotation()
                    g.GetProprietesFrom(Me)
                    g.mIndex = i
                    Me.Add(g)

                End If
            Next
        End Sub

        ''' <summary>
        ''' Same windowing applied to the VITESSE series; when the trace has no such series, the
        ''' list is left empty and only the macro text changes.
        ''' </summary>
        Public Sub SetAutomatiquePicsVitesse(ByVal Pas As Double)
            Me.Clear()
            Dim Km As Double = 0
            Me.mMacroTexte = "&vitesse"
            Dim sKm As Utilities.MySerie = Me.oP.mAttributeSeries("DISTANCE")
            Dim sZ As Utilities.MySerie = Me.oP.mAttributeSeries("VITESSE")
            If sZ Is Nothing Then Exit Sub
            Dim i_min As Integer
            Dim i_max As Integer
            Dim Km_min As Double
            Dim Km_max As Double
            Dim ZMax As Double
            For i = 0 To Me.oP.mOp.Count - 1
                i_min = i
                i_max = i
                Km_min = sKm(i).mValeur
                Km_max = sKm(i).mValeur
                ZMax = sKm(i).mValeur

                While i_min > 0 And Km_max - Km_min < (Pas / 2)
                    i_min -= 1
                    Km_min = sKm(i_min).mValeur
                End While

                While i_max < Me.oP.mOp.Count - 1 And ZMax - Km_min < Pas
                    i_max += 1
                    ZMax = sKm(i_max).mValeur
                End While

                While i_min > 0 And ZMax - Km_min < Pas
                    i_min -= 1
                    Km_min = sKm(i_min).mValeur
                End While

                If oP.IsMaximumLocal(sZ, i, i_min, i_max) Then

                    Dim g As MyAnnotation = New MyAnnotation()
                    g.GetProprietesFrom(Me)
                    g.mIndex = i
                    Me.Add(g)

                End If
            Next
        End Sub
        ''' <summary>
        ''' Speed counterpart of SetAutomatiqueMinimumsAltitude; the list stays empty when the
        ''' VITESSE series is missing.
        ''' </summary>
        Public Sub SetAutomatiqueMinimumsVitesse(ByVal Pas As Double)
            Me.Clear()
            Dim Km As Double = 0
            Me.mMacroTexte = "&vitesse"
            Dim sKm As Utilities.MySerie = Me.oP.mAttributeSeries("DISTANCE")
            Dim sZ As Utilities.MySerie = Me.oP.mAttributeSeries("VITESSE")
            If sZ Is Nothing Then Exit Sub
            Dim i_min As Integer
            Dim i_max As Integer
            Dim Km_min As Double
            Dim Km_max As Double
            Dim ZMax As Double
            For i = 0 To Me.oP.mOp.Count - 1
                i_min = i
                i_max = i
                Km_min = sKm(i).mValeur
                Km_max = sKm(i).mValeur
                ZMax = sKm(i).mValeur

                While i_min > 0 And Km_max - Km_min < (Pas / 2)
                    i_min -= 1
                    Km_min = sKm(i_min).mValeur
                End While

                While i_max < Me.oP.mOp.Count - 1 And ZMax - Km_min < Pas
                    i_max += 1
                    ZMax = sKm(i_max).mValeur
                End While

                While i_min > 0 And ZMax - Km_min < Pas
                    i_min -= 1
                    Km_min = sKm(i_min).mValeur
                End While

                If oP.IsMinimumLocal(sZ, i, i_min, i_max) Then

                    Dim g As MyAnnotation = New MyAnnotation()
                    g.GetProprietesFrom(Me)
                    g.mIndex = i
                    Me.Add(g)

                End If
            Next
        End Sub
        ''' <summary>
        ''' Places a mark each time the distance accumulated since the last mark reaches Pas. Each
        ''' segment between consecutive points is measured by MyIntersection.DistanceZ in the
        ''' trace's projections.
        ''' </summary>
        Public Sub SetAutomatiquePasDistance(ByVal Pas As Double)
            Me.Clear()
            Dim Km As Double = 0
            Me.mMacroTexte = "&distance"
            Dim PasReel As Double = 0
            Dim oP1, oP2 As MyTriPoint
            Dim d As Double
            ' Starts at 1 because each step measures the segment ending at point i, so point 0
            ' never gets a mark.
            For i = 1 To (Me.oP.mOp.Count - 1)
                oP1 = Me.oP.mOp(i - 1)
                oP2 = Me.oP.mOp(i)
                d = Base.MyIntersection.DistanceZ(oP1, oP2, Me.oP.mProjectionSource, Me.oP.mProjection)

                Km += d
                PasReel += d
                If (PasReel >= (Pas)) Then
                    Dim g As MyAnnotation = New MyAnnotation()
                    g.GetProprietesFrom(Me)
                    g.mIndex = i
                    Me.Add(g)
                    ' Subtracting Pas instead of resetting carries the overshoot. With Pas 1 and
                    ' segments 0.6, 0.6, 0.6, point 2 is marked at 1.2 and 0.2 carries, so point 3
                    ' is not marked. A segment longer than 2×Pas leaves a carry of at least Pas,
                    ' so the next point is marked too.
                    PasReel -= Pas
                End If
            Next
        End Sub


        ''' <summary>
        ''' Places a mark at the first point reached after each multiple of Pas of time elapsed
        ''' since the first point. Times are compared as OLE Automation dates, so Pas is in days: 30
        ''' minutes is 0.5/24.
        ''' </summary>
        Public Sub SetAutomatiquePasTemporel(ByVal Pas As Double)
            Me.Clear()
            Dim Km As Double = 0
            ' A first time equal to Date.MinValue is treated as a trace without times, and the
            ' list stays empty.
            If Me.oP.mAttributeSeries.Heure(0).Equals(Date.MinValue) Then
                Exit Sub
            End If

            Me.mMacroTexte = "&temps"
            Dim h As Date = Me.oP.mAttributeSeries.Heure(0)
            Dim d As Double = Me.oP.mAttributeSeries.Heure(0).ToOADate

            Dim PasReel As Double = 0
            Dim ts, ts1 As TimeSpan
            Dim ff, ff1 As Date
            Dim dd As Double
            For i = 0 To Me.oP.mOp.Count - 1
                ff = Me.oP.mAttributeSeries.Heure(i)
                ts = ff.Subtract(h)
                dd = ff.ToOADate - d
                ' Only one step is consumed per point. With Pas 30 minutes and points at 0, 20, 35
                ' and 70 minutes, point 35 is marked and the threshold moves to 60; point 70 is
                ' then marked and the threshold moves to 90. A gap spanning several steps
                ' therefore marks the following points one by one until the threshold catches up.
                If (dd >= PasReel + Pas) Then


                    Dim g As MyAnnotation = New MyAnnotation()
                    g.GetProprietesFrom(Me)
                    g.mIndex = i
                    Me.Add(g)
                    PasReel += Pas
                End If

                ff1 = New Date(ts.Ticks)
            Next
        End Sub

        ''' <summary>
        ''' Draws the collection into the parent map's bitmap list, or removes its layer when
        ''' hidden. It returns without effect unless the trace, its parent and the parent's oC are
        ''' all set.
        ''' </summary>
        Friend Sub RedrawMarks()
            If Me.oP Is Nothing Then Return
            If oP.oParent Is Nothing Then Return
            If oP.oParent.oC Is Nothing Then Return


            Dim NomTrace As String = oP.ID.ToUpper
            ' This key must match the one MyGroupeAnnotations.Remove builds, or removal leaves the
            ' layer in BmpListe.
            Dim NomCalque As String = "TRACES".ToUpper & " " & NomTrace & " " & mCalque.ToUpper
            If IsAffiche Then
                oP.oParent.oC.onProgressInfoText("Dessin des annotations de la trace :" & NomTrace)
                ' Registers the layer once; the branches differ only in which map type they
                ' accept, and any other type of oC adds nothing here.
                If Not oP.oParent.oC.BmpListe.Contains(NomCalque) Then
                    If TypeOf oP.oParent.oC Is MyCartes Then
                        oP.oParent.oC.BmpListe.Add(NomCalque, New Base.Divers.MyBMPCalque(True, Me))
                    ElseIf TypeOf oP.oParent.oC Is MyCarteGPS Then
                        oP.oParent.oC.BmpListe.Add(NomCalque, New MyBMPCalque(True, Me))
                    End If
                End If

                Dim rc As New MyRectangleF(0, 0, oP.oParent.oC.GetWidth, oP.oParent.oC.GetHeight)

                ' The canvas is split into tiles; each tile is drawn in its own bitmap and saved
                ' under the zero-based index nImage - 1.
                Dim nbImages As Integer = Base.Divers.MyBMPCalques.GetNbImages(oP.oParent.oC.GetWidth, oP.oParent.oC.GetHeight)
                For nImage = 1 To nbImages
                    oP.oParent.oC.onPerformStep()

                    Dim rc_image As Rectangle = Base.Divers.MyBMPCalques.GetBoundsImage(nImage, oP.oParent.oC.GetWidth, oP.oParent.oC.GetHeight)

                    Dim b_rc_image As Boolean
                    b_rc_image = False
                    If b_rc_image = False Then
                        Dim bmp As New Bitmap(rc_image.Width, rc_image.Height)
                        oP.oParent.oC.onProgressInfoText("Dessin des annotations de la trace :" & NomTrace & " " & nImage.ToString)

                        bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        ' Sets the global ModeExport flag, which stays True after this method
                        ' returns.
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As Graphics = Graphics.FromImage(bmp)

                        ' Shifting by the tile origin lets marks draw in whole-canvas pixel
                        ' coordinates, so mLastBounds stays in canvas coordinates for hit tests,
                        ' while only the part inside this tile lands in the bitmap.
                        g.TranslateTransform(-rc_image.X, -rc_image.Y)

                        ' Each tile starts fully transparent, so only the marks leave pixels.
                        g.Clear(Color.Transparent)

                        Me.Draw(g, oP.oParent.oC.Projection, AddressOf oP.oParent.oC.GetReelCoordonneesFromPTPBox, AddressOf oP.oParent.oC.GetPTPBoxFromReelCoordonnees)

                        g.Dispose()
                        ' The Graphics is released before the bitmap goes to SaveCalque, and the
                        ' bitmap is released right after.
                        oP.oParent.oC.SaveCalque(bmp, NomCalque, nImage - 1)
                        bmp.Dispose()

                    End If

                Next

            Else
                ' A hidden collection drops its layer instead of drawing.
                oP.oParent.oC.BmpListe.Remove(NomCalque)
            End If

            Return


        End Sub

        ''' <summary>
        ''' Copies the settings and clones each mark. SetParent then rewires the cloned marks, whose
        ''' oParent still points at this collection, to the new one; both collections share the same
        ''' trace.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim a As New MyAnnotations
            a.oP = Me.oP
            a.mOffset = Me.mOffset
            a.mMacroTexte = Me.mMacroTexte
            a.mTexte = Me.mTexte
            a.mPuce = Me.mPuce
            a.mIsUnite = Me.mIsUnite
            a.mFormat = Me.mFormat
            a.mFormatTemps = Me.mFormatTemps
            a.mRapportPolice = Me.mRapportPolice
            a.IsAffiche = Me.IsAffiche
            For i = 0 To Count - 1
                a.Add(Me(i).Clone)
            Next
            a.mCalque = Me.mCalque
            a.SetParent(Me.oP)
            Return a
        End Function
    End Class
    ''' <summary>
    ''' A single mark at one trace point: its display settings, the point index and the bounds it
    ''' last drew.
    ''' </summary>
    Public Class MyAnnotation
        Implements ICloneable


        ''' <summary>
        ''' Callbacks the map supplies to convert between pixel and real coordinates; Draw calls
        ''' only the real-to-pixel one.
        ''' </summary>
        Public Delegate Function GetProjection() As IProjection
        Public Delegate Function GetReelCoordonneesFromPTPBox(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
        Public Delegate Function GetPTPBoxFromReelCoordonnees(ByVal pt As MyTriPoint) As PointF

        Public mMacrotexte As String = "&distance"
        Public mFormat As String = "0"
        Public mFormatTemps As String = "HH:mm"
        Public mPositionRelative As Point = New Point()
        Public mPositionTemporaire As Point = New Point()
        Public mIsUnite As Boolean = False
        Public mTexte As String = "TraceInfo"
        Public mPuce As String = "Defaut"
        Public oParent As MyAnnotations
        ''' <summary>
        ''' Index into the trace's points; -1 means unset, and Draw skips any index outside the
        ''' point list.
        ''' </summary>
        Public mIndex As Integer = -1
        Public IsParcours As Boolean = True
        Public IsVitesse As Boolean = True

        ''' <summary>
        ''' Pixel bounds of the text from the latest Draw, in canvas coordinates, read by the hit
        ''' tests.
        ''' </summary>
        Public mLastBounds As Rectangle

        Public IsAffiche As Boolean = True

        Public Sub SetParent(ByVal T As MyAnnotations)
            Me.oParent = T
        End Sub
        Public Function GetBounds() As Rectangle
            Return Me.mLastBounds
        End Function
        Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As Boolean
            If mLastBounds.Contains(x, y) Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Copies six settings from another mark; mIsUnite, mIndex and IsAffiche keep their current
        ''' values.
        ''' </summary>
        Public Sub GetProprietesFrom(ByVal it As MyAnnotation)
            Me.mMacrotexte = it.mMacrotexte
            Me.mTexte = it.mTexte
            Me.mPuce = it.mPuce
            Me.mPositionRelative = it.mPositionRelative
            Me.mFormat = it.mFormat
            Me.mFormatTemps = it.mFormatTemps
        End Sub
        ''' <summary>
        ''' Takes the collection's defaults (macro text, text, bullet and offset) but not the
        ''' formats.
        ''' </summary>
        Public Sub GetProprietesFrom(ByVal it As MyAnnotations)
            Me.mMacrotexte = it.mMacroTexte
            Me.mTexte = it.mTexte
            Me.mPuce = it.mPuce
            Me.mPositionRelative = it.mOffset
        End Sub

        ''' <summary>
        ''' Draws the mark at its trace point, taken into ProjDest and then into pixels by
        ''' GetPTPBoxFromReel.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal ProjDest As IProjection, ByVal GetReelFromPTPBox As GetReelCoordonneesFromPTPBox, ByVal GetPTPBoxFromReel As GetPTPBoxFromReelCoordonnees)
            If Not IsAffiche OrElse oParent Is Nothing OrElse oParent.oP Is Nothing Then Exit Sub
            Dim Trace As MyTraceGPS = oParent.oP
            ' Skips marks whose index is unset or lies past the end of a shortened trace.
            If mIndex < 0 OrElse mIndex >= Trace.mOp.Count Then Exit Sub
            Dim Pts As New MyTriPointArray
            Pts.Add(Trace.mOp(mIndex))
            ' The single point is wrapped in a MyTriPointArray to reproject it from the trace's
            ' source projection into ProjDest before conversion to pixels. CInt rounds half to
            ' even, so 2.5 gives 2 and 3.5 gives 4.
            Dim Pt As PointF = GetPTPBoxFromReel(Pts.GetTransfromProjection(Trace.mProjectionSource, ProjDest)(0))
            Draw(g, Trace, CInt(Pt.X), CInt(Pt.Y))
        End Sub

        ''' <summary>
        ''' Draws the text and then the bullet at (x, y); the saved bounds come from the text object
        ''' only.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Trace As MyTraceGPS, ByVal x As Integer, ByVal y As Integer)
            Dim t As New Selrazo.Utilities.Dessin.MyTexte(mTexte)
            t.mOffset = Me.mPositionRelative
            Dim p As New PointF(x, y)
            t.mMacroTexte = GetTexte(Trace)
            t.Draw(g, p.X, p.Y)
            Me.mLastBounds = t.GetBounds(CInt(p.X), CInt(p.Y))
            Dim pu As New Selrazo.Utilities.Dessin.MyPuce(mPuce)
            pu.Draw(g, p.X, p.Y)
        End Sub
        ''' <summary>
        ''' Expands the macro text for point mIndex. For each series from GetListeInfosPosition, the
        ''' token "&amp;" plus the lower-cased series name is replaced by the series' first value,
        ''' formatted with the series' own format. String.Replace is case-sensitive, so tokens must
        ''' be written in lower case. With macro "&amp;altitude m", a series ALTITUDE with format
        ''' "0" and value 1234.6 gives "1235 m".
        ''' </summary>
        Function GetTexte(ByVal mTrace As MyTraceGPS) As String
            Dim Texte As String = Me.mMacrotexte
            Dim l As List(Of Utilities.MySerie) = mTrace.GetListeInfosPosition(mIndex)
            For i = 0 To l.Count - 1
                If l(i).IsDate Then
                    ' If the series format fails on the date, the default date string is used
                    ' instead.
                    Try
                        Texte = Texte.Replace("&" & l(i).Nom.ToLower, CDate(l(i)(0).mValeur).ToString(l(i).mFormat))
                    Catch ex As Exception
                        Texte = Texte.Replace("&" & l(i).Nom.ToLower, CDate(l(i)(0).mValeur).ToString)
                    End Try
                Else
                    Texte = Texte.Replace("&" & l(i).Nom.ToLower, Format(l(i)(0).Valeur, l(i).mFormat))
                End If
            Next
            Return Texte
        End Function

        ''' <summary>
        ''' mLastBounds and IsParcours are not copied, so the clone has no hit area until drawn and
        ''' IsParcours returns to True; oParent is shared until SetParent relinks it.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim a As New MyAnnotation
            a.oParent = Me.oParent
            a.mIndex = Me.mIndex
            a.mMacrotexte = Me.mMacrotexte
            a.mPositionRelative = Me.mPositionRelative
            a.mPositionTemporaire = Me.mPositionTemporaire
            a.mFormat = Me.mFormat
            a.mFormatTemps = Me.mFormatTemps
            a.mPuce = Me.mPuce
            a.mTexte = Me.mTexte
            a.mIsUnite = Me.mIsUnite
            a.IsVitesse = Me.IsVitesse
            a.IsAffiche = Me.IsAffiche
            Return a
        End Function
    End Class

End Namespace
