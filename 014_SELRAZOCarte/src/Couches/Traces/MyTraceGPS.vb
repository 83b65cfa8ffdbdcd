' Holds one GPS track as a list of longitude/latitude/altitude points (mOp) and a set of named
' attribute series: distance, clock time, elapsed time, speed, slope, raw and smoothed altitude,
' and heart rate. The track is shown as map layers, graphs, an info box and marks.
' SetAttributsData is the central recomputation. It rebuilds cumulative distance from the points,
' then slope and smoothed altitude from that distance. It then calls SetVitesse to derive speed
' and elapsed time from the clock series, and SetInfoParcours to summarise everything into
' InfosParcours. The interval and position functions read these series by point index, so every
' series must stay aligned with mOp entry for entry.
Imports System.Collections.Generic
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.CheminsEtFichiers
Imports Selrazo.Utilities.Outils
Imports Selrazo.Parseur
Imports Selrazo.Parseur.MyVariable
Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config
Imports Selrazo.Parseur.MyGPX
Imports Selrazo.Carte.Couches.Annotations
Imports Selrazo.Utilities.Schemas
Imports System.Drawing
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Formes.Dessin.Traces
Imports System.Collections

Namespace Couches.Traces
    Public Class MyTraceGPS
        Implements ICloneable, IQuadObject

        ''' <summary>
        ''' Asks the elevation factory for an altitude at one position and returns 0 when the lookup
        ''' does not report success, so callers cannot tell a failed lookup from sea level.
        ''' </summary>
        Public Shared Function getAltitude(ByVal longitude As Double, ByVal latitude As Double) As Double
            Dim Altitude As Double = 0
            ' The factory is asked for its Google-backed elevation implementation; any other
            ' provider would need a different TypeGeocodeAPI value here.
            Dim g = Geocodage.MyNetElevationFactory.GetInstance(Geocodage.MyNetElevationFactory.TypeGeocodeAPI.GOOGLE)
            ' ChercheAltitude takes latitude first and longitude second, the reverse of this
            ' function's own parameter order.
            g.ChercheAltitude(latitude, longitude)
            If g.IsOK Then
                Altitude = g.Height
            End If
            Return Altitude
        End Function

        ''' <summary>
        ''' Sets up a fresh track. Points are expected in longitude/latitude, and distances come out
        ''' in kilometres in the projection with ID 6.
        ''' </summary>
        Public Sub New()
            ' Source and target projections are fetched by ID and then adjusted in place. The
            ' coordinate type and unit set here decide how DistanceZ measures segments and whether
            ' later speed formulas use the km/h or m/s branch.
            mProjectionSource = Declarations.Projections.ProjByID(1000)
            mProjectionSource.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            mProjection = Declarations.Projections.ProjByID(6)
            mProjection.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD
            ' Kilometres is the default unit, so GetUnite returns "km" and GetUniteVitesse returns
            ' "km/h" until SetProjection or SetParent installs another projection.
            mProjection.Unite = IProjection.UniteLongueur.KILOMETRES

            ' The graph collection needs its owner before graphs are added. The three defaults are
            ' altitude by distance, speed by time, and an interval graph of distance over time.
            mGraphs.oP = Me
            mGraphs.Add(VAR_DISTANCE, VAR_ALTITUDE_LISSEE)
            mGraphs.Add(VAR_TEMPS, VAR_VITESSE)
            mGraphs.Add(VAR_TEMPS, VAR_DISTANCE, MyTraceGraph.TypeGraph.Intervalle)
        End Sub
#Region "Attributs de la Trace"

        ''' <summary>
        ''' Plain accessor over mID. The upper-cased ID is part of every layer key built in
        ''' RedrawTrace, RedrawInfo and GetListeCalques.
        ''' </summary>
        Public Property ID() As String
            Get
                Return mID
            End Get
            Set(ByVal value As String)
                mID = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Builds one GPX track point per entry in mOp, with X as longitude and Y as latitude.
        ''' Altitude, time and heart rate come from the attribute series at the same index, so those
        ''' series must have at least mOp.Count entries.
        ''' </summary>
        Public Function GetListeTrackPoints() As List(Of MGP.TrackPoint)
            Dim mListeTrackPoints As List(Of MGP.TrackPoint)
            mListeTrackPoints = New List(Of MGP.TrackPoint)
            Dim i As Integer
            For i = 0 To mOp.Count - 1
                Dim MyTrackPoint As New MGP.TrackPoint
                MyTrackPoint.Longitude = mOp(i).X
                MyTrackPoint.Latitude = mOp(i).Y
                MyTrackPoint.Altitude = mAttributeSeries.Altitude(i)
                ' The "s" format is the sortable pattern yyyy-MM-ddTHH:mm:ss, with no fractional
                ' seconds and no time-zone suffix.
                MyTrackPoint.Time = mAttributeSeries.Heure(i).ToString("s")
                MyTrackPoint.HeartRateBpm = mAttributeSeries.Frequence(i)
                mListeTrackPoints.Add(MyTrackPoint)
            Next
            Return mListeTrackPoints
        End Function

        ''' <summary>
        ''' Rewrites the elapsed-time series so that points ideb to ifin are covered at a constant
        ''' speed v (km/h when the unit is kilometres, distance units per second when it is metres).
        ''' Points after ifin are shifted by the change in duration. The clock series is then
        ''' rebuilt, and all derived attributes are recomputed.
        ''' </summary>
        Public Sub SetAllureVitesse(ByVal ideb As Integer, ByVal ifin As Integer, ByVal v As Double)
            Dim ttot As Double, tini As Double = 0, tfin As Double = 0
            Dim serd = mAttributeSeries(VAR_DISTANCE)
            ' A track without elapsed times gets a TEMPS series with one zero per distance entry,
            ' so the index arithmetic below always has a value to read and overwrite.
            If Not mAttributeSeries.mSeries.ContainsKey(VAR_TEMPS) Then
                Dim sert As New Utilities.MySerie
                sert.Nom = VAR_TEMPS
                sert.Label = "Temps" & vbCrLf & "parcours"
                sert.Format = "HH:mm:ss"
                sert.Type = Parseur.MyVariable.TypeDeVariable.Datetime
                mAttributeSeries.mSeries.Add(sert)
                Dim dprec As Date = Date.Now
                For i As Integer = 0 To serd.Count - 1
                    sert.Add(New Utilities.MyValue("0", sert.mT))
                Next
            End If
            Dim sert2 As MySerie = mAttributeSeries(VAR_TEMPS)
            ' tini is the largest elapsed time before the interval, and tfin is the largest within
            ' it. With ideb = 0 the loop inside GetIntervalleSerieMaximum does not run, so tini
            ' falls back to the value at index 0.
            tini = GetIntervalleSerieMaximum(sert2, 0, ideb - 1)
            tfin = GetIntervalleSerieMaximum(sert2, ideb, ifin)
            Dim dinter As Double = GetIntervalleDistance(ideb, ifin)
            Dim ttotinter As Double = 0
            If mProjection.Unite = IProjection.UniteLongueur.KILOMETRES Then
                ttotinter = dinter / v * 3600
            ElseIf mProjection.Unite = IProjection.UniteLongueur.metres Then
                ttotinter = dinter / v
            End If
            Dim tinter As Double = 0
            sert2(ideb).SetValue(tini.ToString, sert2.mT)
            ' The test is i > 0, not i > ideb, so when ideb is positive the segment from ideb-1 to
            ' ideb is also timed at speed v and added to tinter.
            For i As Integer = ideb To ifin
                If i > 0 Then
                    Dim dif As Double = 0
                    Dim inter As Double = serd(i).Valeur - serd(i - 1).Valeur
                    If mProjection.Unite = IProjection.UniteLongueur.KILOMETRES Then
                        ' Segment duration in seconds. For example, 0.5 km at v = 10 km/h gives
                        ' 0.5 / 10 × 3600 = 180 s.
                        dif = inter / v * 3600
                    ElseIf mProjection.Unite = IProjection.UniteLongueur.metres Then
                        dif = inter / v
                    End If
                    tinter += dif
                    ' tinter counts seconds. Multiplying by 1e7 ticks per second and dividing by
                    ' 8.64e11 ticks per day turns it into days, the unit the code adds to the
                    ' TEMPS values. So 180 s becomes 0.0020833.
                    sert2(i).SetValue((tini + tinter * 10000000 / 864000000000).ToString, sert2.mT)
                End If
            Next
            ' Each later point keeps its offset from the old interval end. Its new value is the
            ' old value plus the new end (tini + tinter in days) minus the old end tfin. If the
            ' interval got 0.01 days shorter, every later point moves 0.01 days earlier.
            For i As Integer = ifin + 1 To sert2.Count - 1
                Dim inter As Double = sert2(i).Valeur + tini + tinter * 10000000 / 864000000000 - tfin
                sert2(i).SetValue(inter.ToString, sert2.mT)
            Next
            ' The clock series is rebuilt as start time plus elapsed time. This must happen before
            ' SetAttributsData, because SetVitesse recomputes TEMPS from HEURE and would otherwise
            ' discard the new timing.
            Dim serh = mAttributeSeries(VAR_HEURE)
            ttot = serh(0).Valeur
            For i As Integer = 1 To sert2.Count - 1
                Dim inter As Double = sert2(i).Valeur + ttot
                serh(i).SetValue(inter.ToString, sert2.mT)
            Next
            ' Recomputes distance, slope, smoothed altitude, speed and summary values from the
            ' updated clock times.
            SetAttributsData()
        End Sub

        ''' <summary>
        ''' Same rewrite as SetAllureVitesse, but the interval is given a total duration t and each
        ''' segment receives a share proportional to its distance. Later points are shifted and
        ''' HEURE is rebuilt afterwards.
        ''' </summary>
        Public Sub SetAllureTemps(ByVal ideb As Integer, ByVal ifin As Integer, ByVal t As Double)
            Dim ttot As Double, tini As Double = 0, tfin As Double = 0
            Dim serd = mAttributeSeries(VAR_DISTANCE)
            If Not mAttributeSeries.mSeries.ContainsKey(VAR_TEMPS) Then
                Dim sert As New Utilities.MySerie
                sert.Nom = VAR_TEMPS
                sert.Label = "Temps" & vbCrLf & "parcours"
                sert.Format = "HH:mm:ss"
                sert.Type = Parseur.MyVariable.TypeDeVariable.Datetime
                mAttributeSeries.mSeries.Add(sert)
                Dim dprec As Date = Date.Now
                For i As Integer = 0 To serd.Count - 1
                    sert.Add(New Utilities.MyValue("0", sert.mT))
                Next
            End If
            Dim sert2 As MySerie = mAttributeSeries(VAR_TEMPS)
            ' The interval starts at its first point's own time, so the segment before it keeps
            ' its duration.
            tini = GetIntervalleSerieMaximum(sert2, 0, ideb)
            tfin = GetIntervalleSerieMaximum(sert2, ideb, ifin)
            Dim dinter As Double = GetIntervalleDistance(ideb, ifin)
            Dim tinter As Double = 0
            sert2(ideb).SetValue(tini.ToString, sert2.mT)
            For i As Integer = ideb To ifin
                If i > ideb Then
                    Dim dif As Double = 0
                    Dim inter As Double = serd(i).Valeur - serd(i - 1).Valeur
                    ' Each segment gets t × (segment distance / interval distance). For an
                    ' interval of 2 km, a 0.5 km segment receives a quarter of t. A zero-length
                    ' interval makes dinter zero.
                    dif = inter / dinter * t
                    tinter += dif
                    ' Dividing by 8.64e11 ticks per day only turns tinter into days if t is given
                    ' in ticks, so callers are expected to pass the duration in 100-nanosecond
                    ' units.
                    sert2(i).SetValue((tini + tinter / 864000000000).ToString, sert2.mT)
                End If
            Next
            ' Points after ifin are shifted by the difference between the new end (tini + tinter
            ' in days) and the old end tfin, exactly as in SetAllureVitesse.
            For i As Integer = ifin + 1 To sert2.Count - 1
                Dim inter As Double = sert2(i).Valeur + tini + tinter / 864000000000 - tfin
                sert2(i).SetValue(inter.ToString, sert2.mT)
            Next
            Dim serh = mAttributeSeries(VAR_HEURE)
            ttot = serh(0).Valeur
            For i As Integer = 1 To sert2.Count - 1
                Dim inter As Double = sert2(i).Valeur + ttot
                serh(i).SetValue(inter.ToString, sert2.mT)
            Next
            SetAttributsData()
        End Sub

        ''' <summary>
        ''' Recomputes the speed series and the elapsed-time series from the clock series HEURE. The
        ''' elapsed time is stored as a DateTime built from the ticks since the first point, and the
        ''' speed-over-time graph bounds are then refreshed.
        ''' </summary>
        Public Sub SetVitesse()
            ' A first clock value of Date.MinValue is treated as a track without timestamps. Both
            ' series are then left exactly as they were.
            If mAttributeSeries.Heure(0).Equals(Date.MinValue) Then Exit Sub
            Dim hdeb As Date = mAttributeSeries.Heure(0)
            If Not mAttributeSeries.mSeries.ContainsKey(VAR_VITESSE) Then
                Dim sert As New Utilities.MySerie
                sert.Nom = VAR_VITESSE
                sert.Type = TypeDeVariable.Numeric
                mAttributeSeries.mSeries.Add(sert)
            End If
            Dim ser As MySerie = mAttributeSeries.mSeries(VAR_VITESSE)
            ' Label and format follow the current projection unit, so they are reset on every call
            ' rather than only when the series is created.
            ser.Label = "Vitesse" & vbCrLf & "(en " & GetUniteVitesse() & ")"
            ser.Format = "0.0 " & GetUniteVitesse()

            If Not mAttributeSeries.mSeries.ContainsKey(VAR_TEMPS) Then
                Dim sert As New Utilities.MySerie
                sert.Nom = VAR_TEMPS
                sert.Type = TypeDeVariable.Datetime
                mAttributeSeries.mSeries.Add(sert)
            End If
            Dim sert2 As MySerie = mAttributeSeries.mSeries(VAR_TEMPS)
            sert2.Label = "Temps" & vbCrLf & "parcours"
            sert2.Format = "HH:mm:ss"

            ' Both series are cleared and refilled with one value per HEURE entry, which keeps
            ' them aligned with the clock series even when its length has changed.
            ser.Clear()
            sert2.Clear()
            Dim tabv As New ArrayList
            For i As Integer = 0 To mAttributeSeries(VAR_HEURE).Count - 1
                Dim v As Double = GetVitesse(i)
                ser.Add(New Utilities.MyValue(v.ToString, TypeDeVariable.Numeric))
                Dim hprec = mAttributeSeries.Heure(i)
                ' Elapsed time is the difference from the first point. New DateTime(ticks) turns
                ' it into a date on day one of year 1, so 1 h 30 min is stored as 01:30:00 on that
                ' day.
                Dim ttot = hprec.Subtract(hdeb)
                Dim date2 As New DateTime(ttot.Ticks)
                sert2.Add(New Utilities.MyValue(date2.ToString, Parseur.MyVariable.TypeDeVariable.Datetime))
            Next
            ' The speed graph's real-value bounds must be recomputed after the series change, or
            ' the graph keeps the previous axis range.
            Me.mGraphs.ItemNormal(VAR_TEMPS, VAR_VITESSE).SetReelsBounds()
        End Sub

        ''' <summary>
        ''' Rebuilds every series derived from mOp. Cumulative distance comes first, because
        ''' GetPente and GetAltitudeLissee read distances through mAttributeSeries.Distance. Slope
        ''' and smoothed altitude follow, then the graph bounds, SetVitesse and finally
        ''' SetInfoParcours, which reads the speed and time series that SetVitesse has just
        ''' produced.
        ''' </summary>
        Public Sub SetAttributsData()
            ' With no points, every series is left untouched.
            If mOp.Count <= 0 Then Exit Sub
            Dim distottot As Double = 0
            If Not mAttributeSeries.mSeries.ContainsKey(VAR_DISTANCE) Then
                Dim serd2 As New Utilities.MySerie
                serd2.Nom = VAR_DISTANCE
                serd2.Type = TypeDeVariable.Numeric
                mAttributeSeries.mSeries.Add(serd2)
            End If
            ' Slope and smoothed-altitude series get their number formats only when they are first
            ' created, so a format changed elsewhere survives later recomputations.
            Dim sert As MySerie = Nothing
            If Not mAttributeSeries.mSeries.ContainsKey(VAR_PENTE) Then
                sert = New Utilities.MySerie
                sert.Nom = VAR_PENTE
                sert.Type = TypeDeVariable.Numeric
                mAttributeSeries.mSeries.Add(sert)
                sert.Format = "0.00"
            End If
            Dim sera As MySerie = Nothing
            If Not mAttributeSeries.mSeries.ContainsKey(VAR_ALTITUDE_LISSEE) Then
                sera = New MySerie
                sera.Nom = VAR_ALTITUDE_LISSEE
                sera.Type = TypeDeVariable.Numeric
                mAttributeSeries.mSeries.Add(sera)
                sera.Format = "0.0"
            End If
            Dim serd As MySerie = mAttributeSeries.mSeries(VAR_DISTANCE)
            serd.Format = "0.00 " & GetUnite()
            serd.Label = "Distance" & vbCrLf & "(en " & GetUnite() & ")"
            sert = mAttributeSeries.mSeries(VAR_PENTE)
            sert.Label = "Pente" & vbCrLf & "(en %)"
            sera = mAttributeSeries.mSeries(VAR_ALTITUDE_LISSEE)
            sera.Label = "Altitude lissée" & vbCrLf & "(en m)"
            ' The three derived series are emptied before refilling, so each ends with exactly
            ' mOp.Count values.
            serd.Clear()
            sert.Clear()
            sera.Clear()
            distottot = 0
            ' Cumulative distance starts at 0 for the first point and adds each segment length
            ' measured between the two projections. Segments of 0.4, 0.6 and 1.0 give 0, 0.4, 1.0
            ' and 2.0 in the projection unit.
            serd.Add(New Utilities.MyValue("0", TypeDeVariable.Numeric))
            For i As Integer = 1 To mOp.Count - 1
                Dim op1 As MyTriPoint = mOp(i - 1)
                Dim op2 As MyTriPoint = mOp(i)
                Dim d As Double = Base.MyIntersection.DistanceZ(op1, op2, Me.mProjectionSource, Me.mProjection)
                distottot += d
                serd.Add(New Utilities.MyValue(distottot.ToString, TypeDeVariable.Numeric))
            Next
            ' The first point has no preceding segment, so its slope is fixed at 0. The others use
            ' the distance window in GetPente.
            sert.Add(New Utilities.MyValue("0", TypeDeVariable.Numeric))
            For i As Integer = 1 To mOp.Count - 1
                Dim p As Double = GetPente(i)
                sert.Add(New Utilities.MyValue(p.ToString, TypeDeVariable.Numeric))
            Next
            ' Smoothed altitude is computed for every point, including the first, from a window of
            ' neighbouring raw altitudes.
            For i As Integer = 0 To mOp.Count - 1
                Dim k = GetAltitudeLissee(i)
                sera.Add(New Utilities.MyValue(k.ToString, TypeDeVariable.Numeric))
            Next
            ' Only the label of the raw altitude series is set here. The series itself is expected
            ' to exist already, since this line does not create it.
            Dim sera2 As MySerie = mAttributeSeries.mSeries(VAR_ALTITUDE)
            sera2.Label = "Altitude" & vbCrLf & "(en m)"
            Dim graph = mGraphs.ItemNormal(VAR_DISTANCE, VAR_ALTITUDE_LISSEE)
            If graph IsNot Nothing Then
                graph.SetReelsBounds()
            End If
            ' SetVitesse must run before SetInfoParcours, which reads the speed series and the
            ' elapsed-time series that SetVitesse rebuilds.
            Me.SetVitesse()
            Me.SetInfoParcours()
        End Sub

        ''' <summary>
        ''' Same computation from Pts instead of mOp, the points being edited. GetPente(Pts, i)
        ''' reads the distances just built from Pts.
        ''' </summary>
        Public Sub SetAttributsData(ByVal Pts As MyTriPointArray)
            If Pts.Count <= 0 Then Exit Sub
            Dim distottot As Double = 0
            If Not mAttributeSeries.mSeries.ContainsKey(VAR_DISTANCE) Then
                Dim serd2 As New Utilities.MySerie
                serd2.Nom = VAR_DISTANCE
                serd2.Type = TypeDeVariable.Numeric
                mAttributeSeries.mSeries.Add(serd2)
            End If
            Dim sert As MySerie = Nothing
            If Not mAttributeSeries.mSeries.ContainsKey(VAR_PENTE) Then
                sert = New Utilities.MySerie
                sert.Nom = VAR_PENTE
                sert.Type = TypeDeVariable.Numeric
                mAttributeSeries.mSeries.Add(sert)
                sert.Format = "0.00"
            End If
            Dim sera As MySerie = Nothing
            If Not mAttributeSeries.mSeries.ContainsKey(VAR_ALTITUDE_LISSEE) Then
                sera = New MySerie
                sera.Nom = VAR_ALTITUDE_LISSEE
                sera.Type = TypeDeVariable.Numeric
                mAttributeSeries.mSeries.Add(sera)
                sera.Format = "0.0"
            End If
            Dim serd As MySerie = mAttributeSeries.mSeries(VAR_DISTANCE)
            serd.Format = "0.00 " & GetUnite()
            serd.Label = "Distance" & vbCrLf & "(en " & GetUnite() & ")"
            sert = mAttributeSeries.mSeries(VAR_PENTE)
            sert.Label = "Pente" & vbCrLf & "(en %)"
            sera = mAttributeSeries.mSeries(VAR_ALTITUDE_LISSEE)
            sera.Label = "Altitude lissée" & vbCrLf & "(en m)"
            serd.Clear()
            sert.Clear()
            sera.Clear()
            distottot = 0
            serd.Add(New Utilities.MyValue("0", TypeDeVariable.Numeric))
            For i As Integer = 1 To Pts.Count - 1
                Dim op1 As MyTriPoint = Pts(i - 1)
                Dim op2 As MyTriPoint = Pts(i)
                Dim d As Double = Base.MyIntersection.DistanceZ(op1, op2, Me.mProjectionSource, Me.mProjection)
                distottot += d
                serd.Add(New Utilities.MyValue(distottot.ToString, TypeDeVariable.Numeric))
            Next
            sert.Add(New Utilities.MyValue("0", TypeDeVariable.Numeric))
            For i As Integer = 1 To Pts.Count - 1
                Dim p As Double = GetPente(Pts, i)
                sert.Add(New Utilities.MyValue(p.ToString, TypeDeVariable.Numeric))
            Next
            For i As Integer = 0 To Pts.Count - 1
                Dim k = GetAltitudeLissee(Pts, i)
                sera.Add(New Utilities.MyValue(k.ToString, TypeDeVariable.Numeric))
            Next
            Dim sera2 As MySerie = mAttributeSeries.mSeries(VAR_ALTITUDE)
            sera2.Label = "Altitude" & vbCrLf & "(en m)"
            Dim graph = mGraphs.ItemNormal(VAR_DISTANCE, VAR_ALTITUDE_LISSEE)
            If graph IsNot Nothing Then
                graph.SetReelsBounds()
            End If
            Me.SetVitesse()
            Me.SetInfoParcours()
        End Sub

        ''' <summary>
        ''' Maps a summary type to the series that holds its values. Altitude statistics use the
        ''' smoothed altitude, and any unlisted type returns Nothing.
        ''' </summary>
        Public Function GetIntervalleSerieReference(ByVal Inter As GraphIntervalleType) As Utilities.MySerie
            Select Case Inter
                Case GraphIntervalleType.AltitudeMaximum
                    Return mAttributeSeries.mSeries(VAR_ALTITUDE_LISSEE)
                Case GraphIntervalleType.AltitudeMinimum
                    Return mAttributeSeries.mSeries(VAR_ALTITUDE_LISSEE)
                Case GraphIntervalleType.AltitudeMoyenne
                    Return mAttributeSeries.mSeries(VAR_ALTITUDE_LISSEE)
                Case GraphIntervalleType.Distance
                    Return mAttributeSeries.mSeries(VAR_DISTANCE)
                Case GraphIntervalleType.FrequenceMaximum
                    Return mAttributeSeries.mSeries(VAR_FREQUENCE)
                Case GraphIntervalleType.FrequenceMinimum
                    Return mAttributeSeries.mSeries(VAR_FREQUENCE)
                Case GraphIntervalleType.FrequenceMoyenne
                    Return mAttributeSeries.mSeries(VAR_FREQUENCE)
                Case GraphIntervalleType.PenteMaximum
                    Return mAttributeSeries.mSeries(VAR_PENTE)
                Case GraphIntervalleType.PenteMinimum
                    Return mAttributeSeries.mSeries(VAR_PENTE)
                Case GraphIntervalleType.PenteMoyenne
                    Return mAttributeSeries.mSeries(VAR_PENTE)
                Case GraphIntervalleType.Temps
                    Return mAttributeSeries.mSeries(VAR_TEMPS)
                Case GraphIntervalleType.VitesseMaximum
                    Return mAttributeSeries.mSeries(VAR_VITESSE)
                Case GraphIntervalleType.VitesseMinimum
                    Return mAttributeSeries.mSeries(VAR_VITESSE)
                Case GraphIntervalleType.VitesseMoyenne
                    Return mAttributeSeries.mSeries(VAR_VITESSE)
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' True only when S(index) is the largest value in ideb..ifin and no earlier index holds
        ''' the same value. Exactly one index of the range qualifies: for values 3, 5, 5, index 1 is
        ''' the maximum and index 2 is not.
        ''' </summary>
        Public Function IsMaximumLocal(ByVal S As MySerie, ByVal index As Integer, ByVal ideb As Integer, ByVal ifin As Integer) As Boolean
            Dim v As Double = S(index).Valeur
            For i = ideb To ifin
                Dim k As Double = S(i).Valeur
                ' A tie with an earlier index disqualifies this one, so equal peaks resolve to
                ' their first occurrence.
                If k > v Or (k = v And i < index) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Mirror of IsMaximumLocal for the smallest value, again preferring the first of several
        ''' equal minima.
        ''' </summary>
        Public Function IsMinimumLocal(ByVal S As MySerie, ByVal index As Integer, ByVal ideb As Integer, ByVal ifin As Integer) As Boolean
            Dim v As Double = S(index).Valeur
            For i = ideb To ifin
                Dim k As Double = S(i).Valeur
                If k < v Or (k = v And i < index) Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Dispatches a summary type to the matching interval function. An unlisted type leaves the
        ''' result at 0.
        ''' </summary>
        Public Function GetValueIntervalle(ByVal IntervalleType As GraphIntervalleType, ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Dim value As Double = 0
            Select Case IntervalleType
                Case GraphIntervalleType.AltitudeMaximum
                    value = GetIntervalleAltitudeMaximum(ideb, ifin)
                Case GraphIntervalleType.AltitudeMinimum
                    value = GetIntervalleAltitudeMinimum(ideb, ifin)
                Case GraphIntervalleType.AltitudeMoyenne
                    value = GetIntervalleAltitudeMoyenne(ideb, ifin)
                Case GraphIntervalleType.Distance
                    value = GetIntervalleDistance(ideb, ifin)
                Case GraphIntervalleType.FrequenceMaximum
                    value = GetIntervalleFrequenceMaximum(ideb, ifin)
                Case GraphIntervalleType.FrequenceMinimum
                    value = GetIntervalleFrequenceMinimum(ideb, ifin)
                Case GraphIntervalleType.FrequenceMoyenne
                    value = GetIntervalleFrequenceMoyenne(ideb, ifin)
                Case GraphIntervalleType.PenteMaximum
                    value = GetIntervallePenteMaximum(ideb, ifin)
                Case GraphIntervalleType.PenteMinimum
                    value = GetIntervallePenteMinimum(ideb, ifin)
                Case GraphIntervalleType.PenteMoyenne
                    value = GetIntervallePenteMoyenne(ideb, ifin)
                Case GraphIntervalleType.Temps
                    value = GetIntervalleTemps(ideb, ifin)
                Case GraphIntervalleType.VitesseMaximum
                    value = GetIntervalleVitesseMaximum(ideb, ifin)
                Case GraphIntervalleType.VitesseMinimum
                    value = GetIntervalleVitesseMinimum(ideb, ifin)
                Case GraphIntervalleType.VitesseMoyenne
                    value = GetIntervalleVitesseMoyenne(ideb, ifin)
            End Select
            Return value
        End Function

        ''' <summary>
        ''' Scans S from ideb to ifin and returns the smallest value, or 0 for a missing series.
        ''' With ifin below ideb the loop does not run and S(ideb) is returned.
        ''' </summary>
        Public Function GetIntervalleSerieMinimum(ByVal S As MySerie, ByVal ideb As Integer, ByVal ifin As Integer) As Double
            If S Is Nothing Then Return 0
            Dim min As Double = S(ideb).Valeur
            Dim d As Double
            For i As Integer = ideb + 1 To ifin
                d = S(i).Valeur
                If d < min Then min = d
            Next
            Return min
        End Function

        ''' <summary>
        ''' Same scan as GetIntervalleSerieMinimum for the largest value, with the same handling of
        ''' a missing series and of an empty range.
        ''' </summary>
        Public Function GetIntervalleSerieMaximum(ByVal S As MySerie, ByVal ideb As Integer, ByVal ifin As Integer) As Double
            If S Is Nothing Then Return 0
            Dim max As Double = S(ideb).Valeur
            Dim d As Double
            For i As Integer = ideb + 1 To ifin
                d = S(i).Valeur
                If d > max Then max = d
            Next
            Return max
        End Function

        ''' <summary>
        ''' Average speed over an interval, computed as cumulative-distance difference divided by
        ''' clock-time difference, not as the mean of the speed series.
        ''' </summary>
        Public Function GetIntervalleVitesseMoyenne(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Dim v As Double, ttot As Double
            Dim hprec = mAttributeSeries.Heure(ideb)
            Dim hsuivant = mAttributeSeries.Heure(ifin)
            ' Ticks divided by 1e7 gives seconds.
            ttot = hsuivant.Subtract(hprec).Ticks / 10000000
            v = GetIntervalleDistance(ideb, ifin)
            Dim vm As Double = 0
            ' A zero or negative duration, or a unit other than kilometres or metres, returns 0.
            ' Example: 3 km in 900 s gives 3 / (900 / 3600) = 12 km/h.
            If ttot > 0 Then
                If mProjection.Unite = IProjection.UniteLongueur.KILOMETRES Then
                    vm = v / (ttot / 3600)
                ElseIf mProjection.Unite = IProjection.UniteLongueur.metres Then
                    vm = v / (ttot)
                End If
            End If
            Return vm
        End Function

        Public Function GetIntervalleVitesseMinimum(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Return GetIntervalleSerieMinimum(mAttributeSeries(VAR_VITESSE), ideb, ifin)
        End Function

        Public Function GetIntervalleVitesseMaximum(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Return GetIntervalleSerieMaximum(mAttributeSeries(VAR_VITESSE), ideb, ifin)
        End Function

        ''' <summary>
        ''' Distance between two points is the difference of their cumulative distances. Swapping
        ''' the indices gives a negative result, and a missing series gives 0.
        ''' </summary>
        Public Function GetIntervalleDistance(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Dim d As Double
            Dim ser As MySerie = mAttributeSeries(VAR_DISTANCE)
            If ser Is Nothing Then Return 0
            d = ser(ifin).Valeur - ser(ideb).Valeur
            Return d
        End Function

        ''' <summary>
        ''' Adds up only the rises in smoothed altitude between consecutive points. For 100, 120,
        ''' 110, 130 the result is 20 + 20 = 40.
        ''' </summary>
        Public Function GetIntervalleDenivelePositif(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Dim val As Double = 0
            Dim ser As MySerie = mAttributeSeries(VAR_ALTITUDE_LISSEE)
            If ser Is Nothing Then Return val
            For i As Integer = ideb + 1 To ifin
                Dim v1 As Double = ser(i - 1).Valeur, v2 As Double = ser(i).Valeur
                If v2 > v1 Then
                    val += (v2 - v1)
                End If
            Next
            Return val
        End Function

        ''' <summary>
        ''' Difference of two elapsed-time values in the series' own units. Unlike its neighbours,
        ''' this function does not check for a missing TEMPS series.
        ''' </summary>
        Public Function GetIntervalleTemps(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Dim t As Double
            Dim ser As MySerie = mAttributeSeries(VAR_TEMPS)
            t = ser(ifin).Valeur - ser(ideb).Valeur
            Return t
        End Function

        ''' <summary>
        ''' Distance-weighted average of the smoothed altitude. Each segment contributes its length
        ''' times the mean of its two end altitudes, and the sum is divided by the total length.
        ''' </summary>
        Public Function GetIntervalleAltitudeMoyenne(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Dim somme As Double = 0
            Dim daltitude As Double = 0
            Dim ser As MySerie = mAttributeSeries(VAR_ALTITUDE_LISSEE)
            Dim sd As MySerie = mAttributeSeries(VAR_DISTANCE)
            If ser Is Nothing Then Return 0
            For i As Integer = ideb + 1 To ifin
                Dim v1 As Double = ser(i - 1).Valeur, v2 As Double = ser(i).Valeur, d1 As Double = sd(i - 1).Valeur, d2 As Double = sd(i).Valeur
                Dim dr As Double = d2 - d1
                ' Example: a 2 km segment from 100 to 120 m and a 1 km segment from 120 to 140 m
                ' give (2 × 110 + 1 × 130) / 3 ≈ 116.7 m. A zero total length returns 0.
                somme = somme + dr * (v1 + v2) / 2
                daltitude += dr
            Next
            If daltitude <> 0 Then Return (somme / daltitude)
            Return 0
        End Function

        Public Function GetIntervalleAltitudeMinimum(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Return GetIntervalleSerieMinimum(mAttributeSeries(VAR_ALTITUDE_LISSEE), ideb, ifin)
        End Function

        Public Function GetIntervalleAltitudeMaximum(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Return GetIntervalleSerieMaximum(mAttributeSeries(VAR_ALTITUDE_LISSEE), ideb, ifin)
        End Function

        ''' <summary>
        ''' Same distance-weighted trapezoid average as the altitude version, applied to heart rate.
        ''' The result is 0 when the series is missing or the interval has no length.
        ''' </summary>
        Public Function GetIntervalleFrequenceMoyenne(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Dim somme As Double = 0
            Dim dfrequence As Double = 0
            Dim ser As MySerie = mAttributeSeries(VAR_FREQUENCE), sd As MySerie = mAttributeSeries(VAR_DISTANCE)
            If ser Is Nothing Then Return 0
            For i As Integer = ideb + 1 To ifin
                Dim v1 As Double = ser(i - 1).Valeur, v2 As Double = ser(i).Valeur, d1 As Double = sd(i - 1).Valeur, d2 As Double = sd(i).Valeur
                Dim dr As Double = d2 - d1
                somme = somme + dr * (v1 + v2) / 2
                dfrequence += dr
            Next
            If dfrequence <> 0 Then Return (somme / dfrequence)
            Return 0
        End Function

        Public Function GetIntervalleFrequenceMinimum(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Return GetIntervalleSerieMinimum(mAttributeSeries(VAR_FREQUENCE), ideb, ifin)
        End Function

        Public Function GetIntervalleFrequenceMaximum(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Return GetIntervalleSerieMaximum(mAttributeSeries(VAR_FREQUENCE), ideb, ifin)
        End Function

        ''' <summary>
        ''' Distance-weighted average of the slope series, computed the same way as the altitude
        ''' average.
        ''' </summary>
        Public Function GetIntervallePenteMoyenne(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Dim somme As Double = 0
            Dim dpente As Double = 0
            Dim ser As MySerie = mAttributeSeries(VAR_PENTE), sd As MySerie = mAttributeSeries(VAR_DISTANCE)
            If ser Is Nothing Then Return 0
            For i As Integer = ideb + 1 To ifin
                Dim v1 As Double = ser(i - 1).Valeur, v2 As Double = ser(i).Valeur, d1 As Double = sd(i - 1).Valeur, d2 As Double = sd(i).Valeur
                Dim dr As Double = d2 - d1
                somme = somme + dr * (v1 + v2) / 2
                dpente += dr
            Next
            If dpente <> 0 Then Return (somme / dpente)
            Return 0
        End Function

        Public Function GetIntervallePenteMinimum(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Return GetIntervalleSerieMinimum(mAttributeSeries(VAR_PENTE), ideb, ifin)
        End Function

        Public Function GetIntervallePenteMaximum(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Return GetIntervalleSerieMaximum(mAttributeSeries(VAR_PENTE), ideb, ifin)
        End Function

        ''' <summary>
        ''' Adds up the drops between consecutive points as negative numbers, so the result is zero
        ''' or below. SetInfoParcours and SetInfoPositionDistance store descents as positive amounts
        ''' instead.
        ''' </summary>
        Public Function GetIntervalleDeniveleNegatif(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Dim val As Double = 0
            Dim ser As MySerie = mAttributeSeries(VAR_ALTITUDE_LISSEE)
            If ser Is Nothing Then Return val
            For i As Integer = ideb + 1 To ifin
                Dim v1 As Double = ser(i - 1).Valeur, v2 As Double = ser(i).Valeur
                If v2 < v1 Then
                    val += (v2 - v1)
                End If
            Next
            Return val
        End Function

        ''' <summary>
        ''' Sum of all consecutive differences, which always equals the last smoothed altitude in
        ''' the range minus the first.
        ''' </summary>
        Public Function GetIntervalleDenivele(ByVal ideb As Integer, ByVal ifin As Integer) As Double
            Dim val As Double = 0
            Dim ser As MySerie = mAttributeSeries(VAR_ALTITUDE_LISSEE)
            If ser Is Nothing Then Return val
            For i As Integer = ideb + 1 To ifin
                Dim v1 As Double = ser(i - 1).Valeur, v2 As Double = ser(i).Valeur
                val += (v2 - v1)
            Next
            Return val
        End Function

        ''' <summary>
        ''' Retourne -1 si la vitesse est calculable, 0 sinon
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function HasVitesse(ByVal index As Integer) As Double
            ' Compares the clock times of the previous and next points. At either end of the track
            ' the point's own time stands in for the missing neighbour, so a single-point track
            ' always reports 0.
            Dim i1 = index, i2 = index
            Dim hprec, hsuivant As Date
            If index > 0 Then
                hprec = mAttributeSeries.Heure(index - 1)
            Else
                hprec = mAttributeSeries.Heure(index)
            End If
            If index < mAttributeSeries(VAR_HEURE).Count - 1 Then
                hsuivant = mAttributeSeries.Heure(index + 1)
            Else
                hsuivant = mAttributeSeries.Heure(index)
            End If
            ' Duration in seconds between the neighbours; only its sign matters for the result.
            Dim ttot = hsuivant.Subtract(hprec).Ticks / 10000000

            If ttot > 0 Then Return -1
            Return 0
        End Function

        ''' <summary>
        ''' Speed at one point, taken over a window that widens around the index until it spans at
        ''' least mMinIntervalleTemps seconds or reaches both ends of the track. Points for which
        ''' HasVitesse reports 0 get a speed of 0.
        ''' </summary>
        Public Function GetVitesse(ByVal index As Integer) As Double
            Dim vi As Double = 0
            If HasVitesse(index) <> 0 Then
                Dim itmp As Integer, dtot As Double
                Dim di As Double = 0
                Dim j1, j2 As Integer
                itmp = 0
                j1 = index
                j2 = index
                Dim dprec As Date = mAttributeSeries.Heure(index)
                Dim dsuivant As Date = mAttributeSeries.Heure(index)
                ' Each pass first extends the window one point to the left and tests the duration,
                ' then one point to the right and tests again. With points every 10 s and a 30 s
                ' minimum, index 5 ends with j1 = 3 and j2 = 6, a span of 30 s.
                While j1 > 0 Or (j2 < mAttributeSeries(VAR_HEURE).Count - 1)
                    itmp = itmp + 1
                    If index - itmp >= 0 Then
                        j1 = index - itmp
                        dprec = mAttributeSeries.Heure(j1)
                    End If
                    di = dsuivant.Subtract(dprec).Ticks / 10000000
                    ' The window stops as soon as it is long enough. di then holds the duration
                    ' actually used for the speed below.
                    If di >= mMinIntervalleTemps Then
                        Exit While
                    End If
                    If index + itmp < mAttributeSeries(VAR_HEURE).Count Then
                        j2 = index + itmp
                        dsuivant = mAttributeSeries.Heure(j2)
                    End If
                    di = dsuivant.Subtract(dprec).Ticks / 10000000
                    If di >= mMinIntervalleTemps Then
                        Exit While
                    End If
                End While
                ' Distance is the cumulative-distance difference between the window ends. With 0.1
                ' km over 30 s in kilometres, the speed is 0.1 / (30 / 3600) = 12 km/h.
                dtot = GetIntervalleDistance(j1, j2)
                If di > 0 Then
                    If mProjection.Unite = IProjection.UniteLongueur.KILOMETRES Then
                        vi = dtot / (di / 3600)
                    ElseIf mProjection.Unite = IProjection.UniteLongueur.metres Then
                        vi = dtot / (di)
                    End If
                End If
            End If
            Return vi
        End Function

        ''' <summary>
        ''' Slope of the stored track points, delegating to the array overload with mOp.
        ''' </summary>
        Public Function GetPente(ByVal index As Integer) As Double
            Return GetPente(mOp, index)
        End Function

        ''' <summary>
        ''' Slope in percent at one point. It grows a window of neighbours, one step left then one
        ''' step right, until the distance between the window ends reaches mMinIntervalleDistance
        ''' metres or the track ends. Distances are read from the cumulative distance series, so
        ''' that series must already match Pts.
        ''' </summary>
        Public Function GetPente(ByVal Pts As MyTriPointArray, ByVal index As Integer) As Double
            Dim d1 As Double, d2 As Double, j1 As Integer, j2 As Integer, itmp As Integer
            Dim dtot As Double = 0
            itmp = 0 : j1 = index : j2 = index
            d1 = mAttributeSeries.Distance(index) : d2 = mAttributeSeries.Distance(index)
            While j1 > 0 Or (j2 < Pts.Count - 1)
                itmp = itmp + 1
                If index - itmp >= 0 Then
                    j1 = index - itmp
                    d1 = mAttributeSeries.Distance(j1)
                End If
                ' Cumulative distances are in the projection unit. They are converted to metres so
                ' the comparison with the metre threshold holds in both kilometre and metre
                ' projections.
                dtot = MyDISTANCE.ConversionDistancesToMetres(d2 - d1, mProjection.Unite)
                If dtot >= mMinIntervalleDistance Then
                    Exit While
                End If
                If index + itmp < Pts.Count Then
                    j2 = index + itmp
                    d2 = mAttributeSeries.Distance(j2)
                End If
                dtot = MyDISTANCE.ConversionDistancesToMetres(d2 - d1, mProjection.Unite)
                If dtot >= mMinIntervalleDistance Then
                    Exit While
                End If
            End While
            Dim p1 As MyTriPoint = Pts(Math.Max(j1, 0)), p2 As MyTriPoint = Pts(Math.Max(j2, 0))
            ' Rise over the window divided by its length in metres. Example: points every 50 m
            ' rising 2 m each; at index 10 the window grows to 8..12, giving 200 m and 100 × 8 /
            ' 200 = 4 %.
            Dim p As Double = 100 * (p2.Z - p1.Z) / dtot
            Return p
        End Function

        ''' <summary>
        ''' Smoothed altitude of the stored track points, delegating to the array overload with mOp.
        ''' </summary>
        Public Function GetAltitudeLissee(ByVal index As Integer) As Double
            Return GetAltitudeLissee(mOp, index)
        End Function

        ''' <summary>
        ''' Smoothed altitude at one point. It uses the same widening distance window as GetPente,
        ''' but with mMinIntervalleDistanceAltitude as its threshold, and then averages the raw Z
        ''' values inside the window.
        ''' </summary>
        Public Function GetAltitudeLissee(ByVal Pts As MyTriPointArray, ByVal index As Integer) As Double
            Dim d1 As Double, d2 As Double, j1 As Integer, j2 As Integer, itmp As Integer
            Dim dtot As Double = 0
            itmp = 0 : j1 = index : j2 = index
            d1 = mAttributeSeries.Distance(index) : d2 = mAttributeSeries.Distance(index)
            While j1 > 0 Or (j2 < Pts.Count - 1)
                itmp = itmp + 1
                If index - itmp >= 0 Then
                    j1 = index - itmp
                    d1 = mAttributeSeries.Distance(j1)
                End If
                dtot = MyDISTANCE.ConversionDistancesToMetres(d2 - d1, mProjection.Unite)
                If dtot >= mMinIntervalleDistanceAltitude Then
                    Exit While
                End If
                If index + itmp < Pts.Count Then
                    j2 = index + itmp
                    d2 = mAttributeSeries.Distance(j2)
                End If
                dtot = MyDISTANCE.ConversionDistancesToMetres(d2 - d1, mProjection.Unite)
                If dtot >= mMinIntervalleDistanceAltitude Then
                    Exit While
                End If
            End While
            Dim p1 As MyTriPoint = Pts(Math.Max(j1, 0)), p2 As MyTriPoint = Pts(Math.Max(j2, 0))
            Dim p As Double = 0, ni As Integer = 0
            ' Plain mean of the Z values from j1 to j2 inclusive, not weighted by distance. A
            ' window over 100, 104, 110 m gives 104.67 m.
            For i As Integer = Math.Max(j1, 0) To Math.Max(j2, 0)
                p = p + Pts(Math.Max(i, 0)).Z
                ni = ni + 1
            Next
            If ni > 0 Then
                Return p / ni
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Shows the binned table from GetSeriesIntervalle and returns whether the display reported
        ''' success.
        ''' </summary>
        Public Function ViewIntervalles(ByVal Pas As Double, ByVal VarX As String, ByVal VarY As String) As Boolean
            ' Exit Function leaves the Boolean result at its default, so a missing X or Y series
            ' returns False without showing anything.
            If Not mAttributeSeries.mSeries.ContainsKey(VarX) Or Not mAttributeSeries.mSeries.ContainsKey(VarY) Then Exit Function
            Dim S As MySeries
            S = GetSeriesIntervalle(Pas, VarX, VarY)
            If S.View(False, False) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same binning as ViewIntervalles, returned as a table instead of displayed. It returns
        ''' Nothing when either named series is missing.
        ''' </summary>
        Public Function GetTableIntervalle(ByVal Pas As Double, ByVal VarX As String, ByVal VarY As String) As Data.MyTable
            If Not mAttributeSeries.mSeries.ContainsKey(VarX) Or Not mAttributeSeries.mSeries.ContainsKey(VarY) Then Return Nothing
            Dim S = GetSeriesIntervalle(Pas, VarX, VarY)
            Return S.GetTable
        End Function

        ''' <summary>
        ''' Cuts the X series into bins of width Pas from its minimum to its maximum. For each bin
        ''' it records the change in Y and adds cumulative Y, average and running average speed, and
        ''' net, positive and negative elevation change per bin.
        ''' </summary>
        Public Function GetSeriesIntervalle(ByVal Pas As Double, ByVal VarX As String, ByVal VarY As String) As MySeries
            If Not mAttributeSeries.mSeries.ContainsKey(VarX) Or Not mAttributeSeries.mSeries.ContainsKey(VarY) Then Return Nothing
            Dim sx, sy As MySerie
            sx = mAttributeSeries.mSeries(VarX)
            sy = mAttributeSeries.mSeries(VarY)
            Dim sv, sd, sdp As MySerie
            Dim mxd, mnd, ds2 As Double, tv, td, tdp, tdpp, tdpn As ArrayList

            mxd = sx.GetMaxValue
            mnd = sx.GetMinValue

            Dim dpas As Double = Pas
            Dim d1, d2 As Integer
            td = New ArrayList
            tv = New ArrayList
            tdpp = New ArrayList
            tdp = New ArrayList
            tdpn = New ArrayList
            d1 = 0
            ' Bin upper bounds are min + Pas, min + 2 × Pas and so on up to the maximum. A
            ' remainder shorter than Pas at the end does not get its own bin. For example, X from
            ' 0 to 10 with Pas = 2 gives bounds 2, 4, 6, 8 and 10.
            For sd1 As Double = mnd + dpas To mxd Step dpas
                tdpp.Add(sd1 - dpas / 2)
                tdp.Add(sd1)
                ' Finds the first index at or past the bin's upper bound, searching forward from
                ' the previous bin's end. If none is found, the loop variable ends at Count - 1,
                ' the last point.
                For d2 = d1 To sx.Count - 2
                    If sx(d2).Valeur >= sd1 Then
                        Exit For
                    End If
                Next
                td.Add(d1)
                tv.Add(d2)

                ' The Y change across a bin is the difference between its end and start indices.
                ' This assumes Y is cumulative, such as distance or elapsed time.
                ds2 = sy(d2).Valeur - sy(d1).Valeur

                tdpn.Add(ds2)

                ' Consecutive bins share an end point as the next start point, so no segment
                ' between points is counted twice or skipped.
                d1 = d2
            Next
            sd = sx.CloneStructure
            sd.Add(tdp)
            sdp = sy.CloneStructure
            sdp.Add(tdpn)

            Dim S As MySeries
            S = New MySeries
            S.Add(sd)
            S.Add(sdp)

            ' When X is a date, the running sum of Y is labelled as cumulative distance. Otherwise
            ' it is labelled as cumulative time. Both are running totals of the per-bin Y change,
            ' in Y's type and format.
            If sx.IsDate Then
                Dim sret As Double = 0
                Dim tret As New ArrayList
                For i As Integer = 0 To tdpn.Count - 1
                    sret = sret + tdpn(i)
                    tret.Add(sret)
                Next
                Dim sdret As New MySerie("DISTANCE_CUMUL", sy.mT, sy.mFormat, "Distance" & vbCrLf & "cumulée", tret)
                S.Add(sdret)
            Else
                Dim st As Double = 0
                Dim tt As New ArrayList
                For i As Integer = 0 To tdpn.Count - 1
                    st = st + tdpn(i)
                    tt.Add(st)
                Next
                Dim stt As New MySerie("TEMPS_CUMUL", sy.mT, sy.mFormat, "Temps" & vbCrLf & "cumulé", tt)
                S.Add(stt)
            End If

            ' Speeds and elevation changes are computed between each bin's start and end indices.
            ' The cumulative speed always runs from point 0 to the bin's end.
            Dim tvt, tvtc, tpe, tpei, tpene As New ArrayList
            For i As Integer = 0 To tdpn.Count - 1
                tvt.Add(GetIntervalleVitesseMoyenne(td(i), tv(i)))
                tvtc.Add(GetIntervalleVitesseMoyenne(0, tv(i)))
                tpe.Add(GetIntervalleDenivele(td(i), tv(i)))
                tpei.Add(GetIntervalleDenivelePositif(td(i), tv(i)))
                tpene.Add(GetIntervalleDeniveleNegatif(td(i), tv(i)))
            Next
            sv = New MySerie(VAR_VITESSE, TypeDeVariable.Numeric, "0.0", "Vitesse", tvt)
            Dim stvc As New MySerie("VITESSE_CUMUL", TypeDeVariable.Numeric, "0.0", "Vitesse" & vbCrLf & "cumulée", tvtc)
            Dim stpe As New MySerie("DENIVELE", TypeDeVariable.Numeric, "0", "Dénivelé", tpe)
            Dim stpei As New MySerie("DENIVELE_POSITIF", TypeDeVariable.Numeric, "0", "Dénivelé" & vbCrLf & "positif", tpei)
            Dim stpee As MySerie = New MySerie("DENIVELE_NEGATIF", TypeDeVariable.Numeric, "0", "Dénivelé" & vbCrLf & "négatif", tpene)
            S.Add(sv)
            S.Add(stvc)
            S.Add(stpe)
            S.Add(stpei)
            S.Add(stpee)
            Return S
        End Function

        ''' <summary>
        ''' Attaches the track to its parent collection. The map's projection is used only when the
        ''' track has none. Graphs, marks and info box are pointed at this instance.
        ''' </summary>
        Public Sub SetParent(ByVal T As MyTracesGPS, ByVal FromClone As Boolean, ByVal IsAttributes As Boolean)
            oParent = T
            If mProjection Is Nothing Then
                If oParent.oC.Projection IsNot Nothing Then
                    mProjection = oParent.oC.Projection.Clone
                End If
            End If
            ' Attributes are recomputed only on request and never for a clone, which already
            ' carries copied series.
            If Not FromClone And IsAttributes Then
                Me.SetAttributsData()
            End If
            ' Graphs, marks and info box are re-parented after any recomputation, so they see the
            ' final series.
            mGraphs.SetParent(Me, FromClone)
            mListeMarks.SetParent(Me)
            mInfos.SetParent(Me)
        End Sub

        ''' <summary>
        ''' Shared result shape for three uses: whole-track totals (InfosParcours), values at the
        ''' cursor on the distance graph (InfosPositionDistance), and values at the cursor on the
        ''' speed graph (InfosPositionVitesse). Each use fills only the fields it needs.
        ''' </summary>
        Public Structure Infos
            Public DistTot As Double
            Public AltitudeMin As Double
            Public AltitudeMax As Double
            Public AltitudeMoyenne As Double
            Public DenivelePositif As Double
            Public DeniveleNegatif As Double
            Public Unite As String
            Public Pente As Double
            Public Vitesse As Double
            Public VitesseMax As Double
            Public VitesseMin As Double
            Public HasVitesse As Boolean
            Public TempsTot As Double
            Public Temps As Double
        End Structure

        ''' <summary>
        ''' Fills InfosParcours from the current series. It needs the smoothed altitude series and
        ''' returns early without it. Speed figures are filled only when the first speed value is
        ''' not missing.
        ''' </summary>
        Public Sub SetInfoParcours()
            Dim ser = mAttributeSeries(VAR_ALTITUDE_LISSEE)
            If ser Is Nothing Then Exit Sub
            InfosParcours.AltitudeMin = ser.GetMinValue
            InfosParcours.AltitudeMax = ser.GetMaxValue
            InfosParcours.DenivelePositif = 0
            InfosParcours.DeniveleNegatif = 0
            ' Total climb and total descent are both kept as positive amounts. For 100, 120, 110
            ' the climb is 20 and the descent 10; an equal pair falls into the descent branch and
            ' adds 0.
            For i As Integer = 1 To ser.Count - 1
                Dim v1 As Double = ser(i - 1).Valeur, v2 As Double = ser(i).Valeur
                If v2 > v1 Then
                    InfosParcours.DenivelePositif += (v2 - v1)
                Else
                    InfosParcours.DeniveleNegatif += (v1 - v2)
                End If
                If v2 < InfosParcours.AltitudeMin Then
                    InfosParcours.AltitudeMin = v2
                End If
                If v2 > InfosParcours.AltitudeMax Then
                    InfosParcours.AltitudeMax = v2
                End If
            Next
            ' The total distance is the largest cumulative distance, which is the last point's
            ' value as long as segment lengths are not negative.
            InfosParcours.DistTot = mAttributeSeries(VAR_DISTANCE).GetMaxValue

            InfosParcours.Vitesse = 0
            InfosParcours.VitesseMax = 0
            InfosParcours.VitesseMin = 0
            InfosParcours.HasVitesse = False
            Dim sv = mAttributeSeries(VAR_VITESSE)
            If sv IsNot Nothing Then
                ' Whether the track has speeds is decided from the first speed value alone.
                Dim ti = sv(0)
                If Not ti.mIsMissing Then
                    InfosParcours.HasVitesse = True
                    For i As Integer = 0 To sv.Count - 1
                        Dim v As Double = sv(i).Valeur
                        If i = 0 Then
                            InfosParcours.VitesseMax = v
                            InfosParcours.VitesseMin = v
                        End If
                        If v < InfosParcours.VitesseMin Then
                            InfosParcours.VitesseMin = v
                        End If
                        If v > InfosParcours.VitesseMax Then
                            InfosParcours.VitesseMax = v
                        End If
                    Next
                    Dim st = mAttributeSeries(VAR_TEMPS)
                    ' Duration is taken from the stored date values of the first and last elapsed
                    ' times, not from the clock series.
                    Dim t2 As Date = st(st.Count - 1).mValeur
                    Dim t1 As Date = st(0).mValeur

                    Dim temps = t2.Subtract(t1)
                    If mProjection.Unite = IProjection.UniteLongueur.KILOMETRES Then
                        ' 3.6e10 ticks make one hour. For example, 12 km with a duration of 5.4e10
                        ' ticks gives 12 / 1.5 = 8 km/h. The metres branch divides by seconds (1e7
                        ' ticks).
                        InfosParcours.Vitesse = InfosParcours.DistTot / (temps.Ticks / 36000000000)
                    ElseIf mProjection.Unite = IProjection.UniteLongueur.metres Then
                        InfosParcours.Vitesse = InfosParcours.DistTot / (temps.Ticks / 10000000)
                    End If
                    ' TempsTot keeps the numeric value of the last elapsed time, in the series'
                    ' own units rather than in seconds.
                    InfosParcours.TempsTot = st(st.Count - 1).Valeur
                Else
                    InfosParcours.HasVitesse = False
                End If
            End If
            InfosParcours.Unite = ""
            ' The unit text carries a leading space so it can be appended directly after a number.
            If mProjection IsNot Nothing Then InfosParcours.Unite = " " & Parseur.GeoProjections.MyProjectionFactory.ToStringUnite(mProjection.Unite)
        End Sub

        ''' <summary>
        ''' Converts a pixel position on a graph to real coordinates and returns the index of the
        ''' first point whose X-series value reaches that position.
        ''' </summary>
        Public Function GetIndexFromGraphPosition(ByVal Gr As MyTraceGraph, ByVal x As Integer, ByVal y As Integer) As Integer
            Dim pos = Gr.GetReelleCoordonnesFromGraph(x, y)
            Dim ser As MySerie = mAttributeSeries(Gr.mVarX)
            Dim i As Integer = GetIndexFromSerie(ser, pos.X)
            Return i
        End Function

        ''' <summary>
        ''' Linear scan for the first index where S reaches d. It assumes S is ascending, such as
        ''' cumulative distance or elapsed time. For values 0, 1.2, 2.5, d = 2 gives 2, and any d
        ''' above the last value also gives 2.
        ''' </summary>
        Public Function GetIndexFromSerie(ByVal S As Utilities.MySerie, ByVal d As Double) As Integer
            Dim sd As MySerie = mAttributeSeries(VAR_DISTANCE)
            Dim i As Integer = 0
            ' When d exceeds every value, the index steps past the end and is pulled back once,
            ' clamping the result to the last point.
            While d > S(i).Valeur
                i += 1
                If i > S.Count - 1 Then
                    i -= 1
                    Exit While
                End If
            End While
            Return i
        End Function

        ''' <summary>
        ''' Handles a cursor on a distance-based graph by turning the pixel into a point index and
        ''' updating the position info with map coordinates.
        ''' </summary>
        Public Sub SetInfoPositionDistance(ByVal Gr As Selrazo.Carte.Couches.Traces.MyTraceGraph, ByVal x As Single, ByVal y As Single)
            mSelIndex = GetIndexFromGraphPosition(Gr, CInt(x), CInt(y))
            SetInfoPositionDistance(mSelIndex, True)
        End Sub

        ''' <summary>
        ''' Same as the distance version but for the speed graph, and ignored when the track has no
        ''' speeds.
        ''' </summary>
        Public Sub SetInfoPositionVitesse(ByVal Gr As Selrazo.Carte.Couches.Traces.MyTraceGraph, ByVal x As Single, ByVal y As Single)
            If InfosParcours.HasVitesse Then
                mSelIndex = GetIndexFromGraphPosition(Gr, CInt(x), CInt(y))
                SetInfoPositionVitesse(mSelIndex, True)
            End If
        End Sub

        ''' <summary>
        ''' Builds one single-value series per figure at a point, for display in a list. It calls
        ''' SetInfoPositionDistance first so the climb figures describe this index.
        ''' </summary>
        Public Function GetListeInfosPosition(ByVal index As Integer) As List(Of MySerie)
            Dim Liste As New List(Of MySerie)
            ' Only an index greater than the count is rejected here.
            If index > mAttributeSeries(VAR_DISTANCE).Count Then Return Liste
            ' Must run before the climb entries below, which read InfosPositionDistance.
            SetInfoPositionDistance(index, True)
            Dim S As MySerie
            S = mAttributeSeries(VAR_DISTANCE).CloneStructure
            S.Add(mAttributeSeries(VAR_DISTANCE)(index).Clone)
            Liste.Add(S)
            If mAttributeSeries(VAR_TEMPS) IsNot Nothing Then

                Dim stv = mAttributeSeries(VAR_VITESSE).CloneStructure
                stv.Add(mAttributeSeries(VAR_VITESSE)(index).Clone)
                Liste.Add(stv)

                Dim st = mAttributeSeries(VAR_TEMPS).CloneStructure
                st.Add(mAttributeSeries(VAR_TEMPS)(index).Clone)
                Liste.Add(st)

                Dim sh = mAttributeSeries(VAR_HEURE).CloneStructure
                sh.Label = "Heure"
                sh.Add(mAttributeSeries(VAR_HEURE)(index).Clone)
                Liste.Add(sh)
            End If

            Dim ser = mAttributeSeries(VAR_PENTE).CloneStructure
            ser.Add(mAttributeSeries(VAR_PENTE)(index).Clone)
            Liste.Add(ser)

            ' The smoothed altitude value is placed in a copy of the raw altitude series'
            ' structure, so it takes that series' format.
            S = mAttributeSeries(VAR_ALTITUDE).CloneStructure
            S.Add(mAttributeSeries(VAR_ALTITUDE_LISSEE)(index).Clone)
            S.Label = "Altitude"
            Liste.Add(S)

            S = mAttributeSeries(VAR_ALTITUDE).CloneStructure
            S.Nom = "DENIVELE"
            S.Label = "Dénivelé cumulé"
            ' Both climb figures are positive amounts, so their difference is the net elevation
            ' gained from the start to this point.
            S.Add((InfosPositionDistance.DenivelePositif - InfosPositionDistance.DeniveleNegatif).ToString)
            Liste.Add(S)

            S = mAttributeSeries(VAR_ALTITUDE).CloneStructure
            S.Nom = "POSITIF"
            S.Label = "Dénivelé positif"
            S.Add(InfosPositionDistance.DenivelePositif.ToString)
            Liste.Add(S)

            S = mAttributeSeries(VAR_ALTITUDE).CloneStructure
            S.Nom = "NEGATIF"
            S.Label = "Dénivelé négatif"
            S.Add(InfosPositionDistance.DeniveleNegatif.ToString)
            Liste.Add(S)

            ' Longitude and latitude come from mOp and are added only for an index inside the
            ' point array.
            If index < mOp.Count Then
                S = mAttributeSeries(VAR_DISTANCE).CloneStructure
                S.Nom = "LONGITUDE"
                S.Label = "Longitude"
                S.Format = "0.00000"
                S.Add(mOp(index).X.ToString)
                Liste.Add(S)

                S = mAttributeSeries(VAR_DISTANCE).CloneStructure
                S.Nom = "LATITUDE"
                S.Label = "Latitude"
                S.Format = "0.00000"
                S.Add(mOp(index).Y.ToString)
                Liste.Add(S)
            End If

            Return Liste
        End Function

        ''' <summary>
        ''' Makes index the selected point and refreshes InfosPositionDistance. When WithPts is set,
        ''' it also records the point in both longitude/latitude and map coordinates, then asks the
        ''' owner to repaint through InvalidateSub.
        ''' </summary>
        Public Sub SetInfoPositionDistance(ByVal index As Integer, ByVal WithPts As Boolean)
            ' Nothing is updated until the altitude-by-distance graph has its drawing surface.
            If Me.mGraphs.ItemNormal(VAR_DISTANCE, VAR_ALTITUDE_LISSEE).mGr Is Nothing Then Exit Sub
            mSelIndex = index
            If WithPts Then
                If index < mOp.Count Then
                    ' mSelLongLat keeps the raw point. mSelPoint is its transform into the map
                    ' projection and is left unchanged when the map has none.
                    mSelLongLat = mOp(index)
                    If Me.oParent.oC.Projection IsNot Nothing Then
                        Dim tp As New MyProjectionTransform
                        tp.mProjSource = Me.mProjectionSource
                        tp.mProjDestination = Me.oParent.oC.Projection
                        mSelPoint = tp.Transform(mSelLongLat)
                    End If
                End If
            End If
            Dim S As MySerie = mAttributeSeries(VAR_ALTITUDE_LISSEE)
            If S IsNot Nothing Then InfosPositionDistance.AltitudeMin = S(index).Valeur
            If S IsNot Nothing Then InfosPositionDistance.AltitudeMax = S(index).Valeur
            InfosPositionDistance.DenivelePositif = 0
            InfosPositionDistance.DeniveleNegatif = 0
            If S IsNot Nothing Then
                ' Climb and descent are summed from the start up to the selected point, both as
                ' positive amounts, in the same way as in SetInfoParcours.
                For i As Integer = 1 To index
                    Dim v1 As Double = S(i - 1).Valeur, v2 As Double = S(i).Valeur
                    If v2 > v1 Then
                        InfosPositionDistance.DenivelePositif += (v2 - v1)
                    Else
                        InfosPositionDistance.DeniveleNegatif += (v1 - v2)
                    End If
                Next
            End If
            S = mAttributeSeries(VAR_PENTE)
            If S IsNot Nothing Then InfosPositionDistance.Pente = S(index).Valeur
            S = mAttributeSeries(VAR_DISTANCE)
            If S IsNot Nothing Then InfosPositionDistance.DistTot = S(index).Valeur
            ' InvalidateSub is an optional callback set by the owner. Without one, no repaint is
            ' requested.
            If InvalidateSub IsNot Nothing Then
                Me.InvalidateSub()
            End If
        End Sub

        ''' <summary>
        ''' Speed-graph counterpart of SetInfoPositionDistance. It records the speed and elapsed
        ''' time at the index and a time unit of "h" or "s" matching the distance unit.
        ''' </summary>
        Public Sub SetInfoPositionVitesse(ByVal index As Integer, ByVal WithPts As Boolean)
            If InfosParcours.HasVitesse Then
                If Me.mGraphs.ItemNormal(VAR_TEMPS, VAR_VITESSE) Is Nothing Then Exit Sub
                If Me.mGraphs.ItemNormal(VAR_TEMPS, VAR_VITESSE).mGr Is Nothing Then Exit Sub
                If WithPts Then
                    mSelLongLat = mOp(index)
                    If Me.oParent.oC.Projection IsNot Nothing Then
                        Dim tp As New MyProjectionTransform
                        tp.mProjSource = Me.mProjectionSource
                        tp.mProjDestination = Me.oParent.oC.Projection
                        mSelPoint = tp.Transform(mSelLongLat)
                    End If
                End If
                Dim temps As MySerie = mAttributeSeries(VAR_TEMPS)
                Dim vitesse As MySerie = mAttributeSeries(VAR_VITESSE)
                If vitesse IsNot Nothing Then InfosPositionVitesse.Vitesse = vitesse(index).Valeur
                If temps IsNot Nothing Then InfosPositionVitesse.Temps = temps(index).Valeur
                ' The unit letter follows the same kilometre/metre split as the speed formulas:
                ' km/h pairs with hours and m/s with seconds.
                If mProjection.Unite = IProjection.UniteLongueur.KILOMETRES Then
                    InfosPositionVitesse.Unite = "h"
                ElseIf mProjection.Unite = IProjection.UniteLongueur.metres Then
                    InfosPositionVitesse.Unite = "s"
                End If
                If InvalidateSub IsNot Nothing Then
                    Me.InvalidateSub()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Speed unit text for labels. Any unit other than kilometres, or no projection, reports
        ''' m/s.
        ''' </summary>
        Public Function GetUniteVitesse() As String
            If mProjection IsNot Nothing Then
                If mProjection.Unite = IProjection.UniteLongueur.KILOMETRES Then
                    Return "km/h"
                ElseIf mProjection.Unite = IProjection.UniteLongueur.metres Then
                    Return "m/s"
                End If
            End If
            Return "m/s"
        End Function


        ''' <summary>
        ''' Distance unit text for labels, defaulting to metres in the same cases as
        ''' GetUniteVitesse.
        ''' </summary>
        Public Function GetUnite() As String
            If mProjection IsNot Nothing Then
                If mProjection.Unite = IProjection.UniteLongueur.KILOMETRES Then
                    Return "km"
                ElseIf mProjection.Unite = IProjection.UniteLongueur.metres Then
                    Return "m"
                End If
            End If
            Return "m"
        End Function


        ''' <summary>
        ''' Retourne un tableau contenant le tableau transforme dans la projection de la carte
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetOpTransformedCarte() As MyTriPointArray
            If oParent Is Nothing Then Return New MyTriPointArray
            If oParent.oC Is Nothing Then Return New MyTriPointArray
            ' Points are transformed from the track's source projection into the map's projection
            ' on every call, so the result follows the map's current projection.
            Return mOp.GetTransfromProjection(mProjectionSource, oParent.oC.Projection)
        End Function

        ''' <summary>
        ''' Retourne le rectangle contenant la trace dans la projection de la carte
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetBoundsReelsCarte() As MyRectangleF
            If oParent Is Nothing Then Return New MyRectangleF
            If oParent.oC Is Nothing Then Return New MyRectangleF
            Return Me.GetOpTransformedCarte.Bounds
        End Function

        ''' <summary>
        ''' Retourne le rectangle contenant la trace dans les coordonnees de la carte
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetCarteBounds() As MyRectangleF
            If oParent Is Nothing Then Return New MyRectangleF
            If oParent.oC Is Nothing Then Return New MyRectangleF
            ' The map turns the real-coordinate bounds into display-box coordinates, and the
            ' result is rewrapped as a MyRectangleF.
            Dim r As RectangleF = oParent.oC.GetBoundsPBoxFromReelCoordonnees(Me.GetOpTransformedCarte.Bounds)
            Return New MyRectangleF(r.X, r.Y, r.Width, r.Height)
        End Function

        ''' <summary>
        ''' Multiplies the line scale by R and passes the same factor to every graph, the marks and
        ''' the info box.
        ''' </summary>
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
            mRapport *= R
            For i As Integer = 0 To mGraphs.Count - 1
                mGraphs(i).ChangeRapportObjectsNonMovable(R)
            Next
            mListeMarks.ChangeRapportObjectsNonMovable(R)
            Me.mInfos.ChangeRapportObjectsNonMovable(R)
        End Sub

        ''' <summary>
        ''' Draws the track in map coordinates. The line scale is multiplied by the map's line
        ''' factor only for this drawing.
        ''' </summary>
        Public Sub Draw(ByVal g As System.Drawing.Graphics)
            If oParent Is Nothing Then Exit Sub
            If oParent.oC Is Nothing Then Exit Sub
            If mOp IsNot Nothing Then
                ' The scale is divided back afterwards, so repeated draws do not compound the map
                ' factor.
                mRapport *= oParent.oC.GetTransformRapportTrait
                Me.Draw(g, Me.GetOpTransformedCarte.ToTableauPointf)
                mRapport /= oParent.oC.GetTransformRapportTrait
            End If
        End Sub

        ''' <summary>
        ''' Guards against a missing point array, then delegates to DrawEdition.
        ''' </summary>
        Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal Pts As System.Drawing.PointF())
            If IsNothing(Pts) Then Exit Sub
            DrawEdition(g, Pts)
        End Sub

        ''' <summary>
        ''' Draws the polyline with the track's line style. When colouring by a series is enabled
        ''' and that series varies, each segment and each point is coloured from the colour schema
        ''' by its value.
        ''' </summary>
        Public Sub DrawEdition(ByVal g As System.Drawing.Graphics, ByVal Pts As System.Drawing.PointF())
            If IsNothing(Pts) Then Exit Sub
            g.SmoothingMode = SmoothingMode.HighQuality
            Dim b As New MyBord(mTrait)
            ' The line style is inflated by mRapport, so line widths follow the current scale.
            b.Inflate(mRapport)
            If mIsSchema Then
                Dim svar As MySerie = mAttributeSeries(mVarSchema)
                If svar IsNot Nothing Then
                    Dim vm As Double = svar.GetMinValue
                    Dim vmx As Double = svar.GetMaxValue
                    ' Colouring needs a positive value range. A missing or constant series falls
                    ' back to the plain line.
                    If vmx - vm > 0 Then
                        Dim dvar As Double
                        Dim sc As New Utilities.Schemas.MySchemaCouleur(mSchema)
                        Dim pc As Double
                        Dim cb As MyBackground
                        Dim b2 As MyBord
                        b2 = b.Clone
                        For dp = 1 To Pts.Length - 1
                            dvar = svar(dp).Valeur
                            ' Each value is normalised to 0..1 and mapped to a schema entry. With
                            ' a range of 100 to 300 m, a value of 250 and 11 colours, pc = 0.75
                            ' and the index is Int(7.5) = 7.
                            pc = (dvar - vm) / (vmx - vm)
                            ' Each segment takes the colour of its end point. The series is
                            ' indexed by point position, so it must have at least as many values
                            ' as Pts.
                            cb = sc(Int((pc * (sc.Count - 1))))
                            b2.Color1 = cb.Interieur.Col1
                            b2.mType = Config.IBord.TypeBordure.RouteSimple
                            b2.DrawLine(g, Pts(dp - 1).X, Pts(dp - 1).Y, Pts(dp).X, Pts(dp).Y)
                        Next
                        Dim Mp As New Utilities.Dessin.MyPuce
                        ' Point markers are circles with the line's width, centred on each point
                        ' by the negative half-width offset.
                        Mp.Bounds = New RectangleF(-b.DWidth1 / 2, -b.DWidth1 / 2, b.DWidth1, b.DWidth1)
                        For dp = 0 To Pts.Length - 1
                            dvar = svar(dp).Valeur
                            pc = (dvar - vm) / (vmx - vm)
                            Mp.Back = sc(Int((pc * (sc.Count - 1))))
                            Mp.Back.Bord.IsBord = False
                            Mp.Draw(g, Pts(dp).X, Pts(dp).Y)
                        Next
                    Else
                        b.Draw(g, Pts, False)
                    End If
                Else
                    b.Draw(g, Pts, False)
                End If
            Else
                b.Draw(g, Pts, False)
            End If
        End Sub

        ''' <summary>
        ''' Redraws the track's layers. When MovableOnly is set, only the trace and marks are
        ''' redrawn and the info box, graphs and legend are left alone. A track without points has
        ''' all its layers removed.
        ''' </summary>
        Friend Sub Redraw(ByVal MovableOnly As Boolean)
            Dim k As String = mID.ToUpper
            If mOp.Count > 0 Then
                Me.RedrawTrace()
                Me.RedrawMarks()
                If Not MovableOnly Then
                    Me.RedrawInfo()
                    Me.RedrawGraphs()
                End If
            Else
                Me.RemoveCalques()
            End If
            If Not MovableOnly Then oParent.RedrawLegende()
        End Sub

        ''' <summary>
        ''' Renders the track into the map's tiled layer named "TRACES " plus the upper-cased ID. A
        ''' missing layer is created first, then each tile is drawn separately and saved under its
        ''' zero-based tile index.
        ''' </summary>
        Friend Sub RedrawTrace()
            If oParent Is Nothing Then Exit Sub
            If oParent.oC Is Nothing Then Exit Sub
            Dim k As String = mID.ToUpper
            ' This key must match the first entry built by GetListeCalques, or RemoveCalques and
            ' SetVisible will not find the layer.
            Dim key As String = "TRACES".ToUpper & " " & k
            If mOp.Count > 0 Then
                oParent.oC.onProgressInfoText("Dessin de la trace :" & k)
                ' The layer object is created only for the two map types handled here. For any
                ' other map type, no layer is added.
                If Not oParent.oC.BmpListe.Contains(key) Then
                    If TypeOf (oParent.oC) Is MyCartes Then
                        oParent.oC.BmpListe.Add(key, New Base.Divers.MyBMPCalque(True, Me))
                    ElseIf TypeOf (oParent.oC) Is MyCarteGPS Then
                        oParent.oC.BmpListe.Add(key, New MyBMPCalque(True, Me))
                    End If
                End If
                Dim Zc As New MyRectangleF(0, 0, oParent.oC.GetWidth, oParent.oC.GetHeight)
                Dim reelb As MyRectangleF = oParent.oC.GetReelBoundsFromPTPBox(Zc.ToRectangleF)
                Dim nb As Integer
                nb = MyBMPCalques.GetNbImages(oParent.oC.GetWidth, oParent.oC.GetHeight)
                For i As Integer = 1 To nb
                    oParent.oC.onPerformStep()
                    Dim cbounds As Rectangle = MyBMPCalques.GetBoundsImage(i, oParent.oC.GetWidth, oParent.oC.GetHeight)
                    Dim reelpart As MyRectangleF = oParent.oC.GetReelBoundsFromPTPBox(cbounds)
                    Dim cont As Boolean = False

                    ' When the map has an inset rectangle, tiles that do not touch it are saved as
                    ' empty instead of being drawn.
                    If oParent.oC.RectangleEncart IsNot Nothing Then
                        If Not cbounds.IntersectsWith(oParent.oC.RectangleEncart.ToRectangle) Then
                            oParent.oC.SaveCalque(Nothing, key, i - 1)
                            cont = True
                        End If
                    End If

                    If Not cont Then
                        Dim b As New Bitmap(cbounds.Width, cbounds.Height)
                        oParent.oC.onProgressInfoText("Dessin de la trace :" & k & " " & i.ToString)
                        b.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g = Graphics.FromImage(b)
                        Dim m = oParent.oC.GetTransformMatrix
                        ' The map's transform is extended with a shift by the tile's origin, so
                        ' map content falls at the tile's local pixel positions.
                        m.Translate(0 - cbounds.X, 0 - cbounds.Y, MatrixOrder.Append)
                        g.Transform = m
                        g.Clear(Color.Transparent)
                        Me.Draw(g)
                        g.Dispose()
                        ' The bitmap is handed to SaveCalque before being disposed here.
                        oParent.oC.SaveCalque(b, key, i - 1)

                        b.Dispose()
                    End If
                Next
            Else
                Me.RemoveCalques()
            End If
            Me.oParent.RedrawLegende()
        End Sub

        ''' <summary>
        ''' Renders the info box into its own tiled layer, "TRACES INFOS " plus the ID, when the box
        ''' is shown. Otherwise the layer is removed.
        ''' </summary>
        Friend Sub RedrawInfo()
            If oParent Is Nothing Then Exit Sub
            If oParent.oC Is Nothing Then Exit Sub
            Dim k As String = mID.ToUpper
            Dim key As String = "TRACES".ToUpper & " INFOS " & k
            If mInfos.IsAffiche Then
                oParent.oC.onProgressInfoText("Dessin des infos de la trace :" & k)
                If Not oParent.oC.BmpListe.Contains(key) Then
                    If TypeOf (oParent.oC) Is MyCartes Then
                        oParent.oC.BmpListe.Add(key, New Base.Divers.MyBMPCalque(True, Me))
                    ElseIf TypeOf (oParent.oC) Is MyCarteGPS Then
                        oParent.oC.BmpListe.Add(key, New MyBMPCalque(True, Me))
                    End If
                End If
                Dim Zc As New MyRectangleF(0, 0, oParent.oC.GetWidth, oParent.oC.GetHeight)
                Dim nb As Integer
                nb = MyBMPCalques.GetNbImages(oParent.oC.GetWidth, oParent.oC.GetHeight)
                For i As Integer = 1 To nb
                    oParent.oC.onPerformStep()
                    Dim cbounds As Rectangle = MyBMPCalques.GetBoundsImage(i, oParent.oC.GetWidth, oParent.oC.GetHeight)
                    Dim cont As Boolean = False

                    ' Tiles that do not touch the info box's bounds are saved as empty, so only
                    ' the tiles under the box get a bitmap.
                    If Not cbounds.IntersectsWith(mInfos.mBounds) Then
                        oParent.oC.SaveCalque(Nothing, key, i - 1)
                        cont = True
                    End If

                    If Not cont Then
                        Dim b As New Bitmap(cbounds.Width, cbounds.Height)
                        oParent.oC.onProgressInfoText("Dessin des infos de la trace :" & k & " " & i.ToString)
                        b.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g = Graphics.FromImage(b)
                        ' The info box is drawn in display coordinates, so only the tile offset is
                        ' applied, without the map transform used for the trace.
                        g.TranslateTransform(0 - cbounds.X, 0 - cbounds.Y)
                        g.Clear(Color.Transparent)
                        Me.mInfos.Draw(g)
                        g.Dispose()
                        oParent.oC.SaveCalque(b, key, i - 1)
                        b.Dispose()
                    End If
                Next
            Else
                ' A hidden info box removes its layer, so a later RedrawInfo recreates it.
                oParent.oC.BmpListe.Remove(key)
            End If
        End Sub

        ''' <summary>
        ''' Asks each graph to redraw itself.
        ''' </summary>
        Friend Sub RedrawGraphs()
            For i As Integer = 0 To mGraphs.Count - 1
                mGraphs(i).Redraw()
            Next
        End Sub

        ''' <summary>
        ''' Marks are redrawn only once the track is attached to a map.
        ''' </summary>
        Friend Sub RedrawMarks()
            If oParent Is Nothing Then Exit Sub
            If oParent.oC Is Nothing Then Exit Sub
            mListeMarks.RedrawMarks()
        End Sub

        ''' <summary>
        ''' Lists the keys of every layer this track owns: the trace, the info box, one per mark and
        ''' one per graph. The patterns must match the ones used when the layers are created.
        ''' </summary>
        Public Function GetListeCalques() As MyStringArray
            Dim Liste As New MyStringArray
            Dim k As String = mID.ToUpper
            Liste.Add("TRACES".ToUpper & " " & k)
            Liste.Add("TRACES".ToUpper & " " & "INFOS" & " " & k)
            For i As Integer = 0 To mListeMarks.Count - 1
                Liste.Add("TRACES".ToUpper & " " & k & " " & mListeMarks(i).mCalque.ToUpper)
            Next
            For i As Integer = 0 To mGraphs.Count - 1
                Liste.Add("TRACES".ToUpper & " " & mGraphs(i).Id.ToUpper & " " & k)
            Next
            Return Liste
        End Function

        ''' <summary>
        ''' Removes each graph's docked panel and every listed bitmap layer that exists. Unlike the
        ''' drawing methods, it requires oParent to be set.
        ''' </summary>
        Public Sub RemoveCalques()
            Dim k As String = mID.ToUpper
            Dim Liste As MyStringArray = Me.GetListeCalques
            For i As Integer = 0 To mGraphs.Count - 1
                oParent.oC.DockManager.Remove(mGraphs(i).Calque)
            Next
            For i As Integer = 0 To Liste.Count - 1
                If oParent.oC.BmpListe.Contains(Liste(i)) Then
                    oParent.oC.BmpListe.Remove(Liste(i))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Default indexed property. Reading ignores the argument. Writing stores the new
        ''' visibility and repaints the map only when the value changed and the argument is True.
        ''' </summary>
        Default Public Property IsCoucheVisible(ByVal Redraw As Boolean) As Boolean
            Get
                Return mIsCoucheVisible
            End Get
            Set(ByVal value As Boolean)
                Dim redraw2 As Boolean = False
                If mIsCoucheVisible <> value Then
                    mIsCoucheVisible = value
                    If Redraw Then
                        redraw2 = True
                    End If
                End If
                ' SetVisible runs even when the value is unchanged, so the layer flags are
                ' reapplied to the current list of layers.
                SetVisible(redraw2)
            End Set
        End Property

        ''' <summary>
        ''' Copies the track's visibility onto every existing layer it owns, then rebuilds and
        ''' invalidates the final map image if asked.
        ''' </summary>
        Public Sub SetVisible(ByVal Redraw As Boolean)
            Dim k As String = mID.ToUpper
            Dim Liste As MyStringArray = Me.GetListeCalques
            For i As Integer = 0 To Liste.Count - 1
                If oParent.oC.BmpListe.Contains(Liste(i)) Then
                    ' IsVisible is set while RedrawChanged is False, and RedrawChanged is set back
                    ' to True afterwards.
                    oParent.oC.BmpListe(Liste(i)).RedrawChanged = False
                    oParent.oC.BmpListe(Liste(i)).IsVisible = mIsCoucheVisible
                    oParent.oC.BmpListe(Liste(i)).RedrawChanged = True
                End If
            Next
            If Redraw Then
                oParent.oC.RedrawBMPFinal()
                oParent.oC.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Hit test for the info box. It is only true while the box is shown and the point is
        ''' inside its bounds.
        ''' </summary>
        Public Function IsOnInfos(ByVal x As Integer, ByVal y As Integer) As Boolean
            If mInfos.IsAffiche Then
                If mInfos.mBounds.Contains(x, y) Then
                    Return True
                End If
            End If
            Return False
        End Function

        Public Function GetInfos() As MyTraceInfo
            Return mInfos
        End Function

        ''' <summary>
        ''' True when the point is inside any shown graph.
        ''' </summary>
        Public Function IsOnGraph(ByVal x As Integer, ByVal y As Integer) As Boolean
            For i As Integer = 0 To mGraphs.Count - 1
                If mGraphs(i).IsAffiche Then
                    If mGraphs(i).Bounds.Contains(x, y) Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Same hit test restricted to the graph whose Id matches g.
        ''' </summary>
        Public Function IsOnGraph(ByVal g As MyTraceGraph, ByVal x As Integer, ByVal y As Integer) As Boolean
            For i As Integer = 0 To mGraphs.Count - 1
                If mGraphs(i).Id = g.Id Then
                    If mGraphs(i).IsAffiche Then
                        If mGraphs(i).Bounds.Contains(x, y) Then
                            Return True
                        End If
                    End If
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the first shown graph, in list order, whose bounds contain the point, or
        ''' Nothing.
        ''' </summary>
        Public Function GetGraph(ByVal x As Integer, ByVal y As Integer) As MyTraceGraph
            For i As Integer = 0 To mGraphs.Count - 1
                If mGraphs(i).IsAffiche Then
                    If mGraphs(i).Bounds.Contains(x, y) Then
                        Return mGraphs(i)
                    End If
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Lets the user pick the distance projection. On OK it recomputes all attributes in the
        ''' new unit, resets every graph's bounds and optionally redraws the graphs.
        ''' </summary>
        Public Function SetProjection(ByVal RedrawGraphs As Boolean) As Boolean
            If oParent IsNot Nothing Then
                If mProjection IsNot Nothing Then
                    Dim choix As New Selrazo.Carte.Formes.Transformations.ChoixProj(mProjection)
                    If choix.ShowDialog = DialogResult.OK Then
                        mProjection.Equals(choix.mPr)
                        ' A clone of the chosen projection is stored, so later changes to the
                        ' dialog's object do not reach the track.
                        mProjection = choix.mPr.Clone
                        ' Distances, slopes, speeds and summaries depend on the projection unit,
                        ' so everything is recomputed before graph bounds are reset.
                        SetAttributsData()
                        For i As Integer = 0 To mGraphs.Count - 1
                            mGraphs(i).SetReelsBounds()
                        Next
                        If RedrawGraphs Then
                            For i As Integer = 0 To mGraphs.Count - 1
                                mGraphs(i).SetGraph(True)
                            Next
                        End If
                        Return True
                    End If
                End If
            Else
                ' This message is shown only when the track has no parent collection.
                MsgBox("La carte n'a pas de projection ==> le calcul des distances est en coordonnées écran", MsgBoxStyle.Information, "Distances")
            End If
            Return False
        End Function

        ''' <summary>
        ''' Opens the properties dialog on this track and, on OK, copies the dialog's track back
        ''' into this one.
        ''' </summary>
        Public Function SetProprietes() As Boolean
            Dim fp As New ProprieteTraceGPS(Me)
            If fp.ShowDialog = DialogResult.OK Then
                GetProprieteFrom(fp.mTrace)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Opens the profile dialog and copies its track back on OK, like SetProprietes.
        ''' </summary>
        Public Function SetProfil() As Boolean
            Dim fp As New ProfilTraceGPS(Me)
            If fp.ShowDialog = DialogResult.OK Then
                GetProprieteFrom(fp.mTrace)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Opens the point editor and copies its track back on OK.
        ''' </summary>
        Public Function SetEdition() As Boolean
            Dim fe As New EditTraceGPS(Me)
            If fe.ShowDialog = DialogResult.OK Then
                GetProprieteFrom(fe.mTrace)
                ' Points may have changed in the editor, so all derived series are rebuilt from
                ' the copied points.
                SetAttributsData()
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Copies another track's content into this instance while keeping its identity and parent.
        ''' Points, series, projections, info box, marks and parameters are cloned. mRapport and the
        ''' three threshold fields are not copied. The graph list is resized to the other track's
        ''' count, and graph properties are copied index by index. The function always returns
        ''' Nothing.
        ''' </summary>
        Public Function GetProprieteFrom(ByVal T As MyTraceGPS) As Object
            mFileGPX = T.mFileGPX
            mLap = T.mLap
            mID = T.mID
            mLibelle = T.mLibelle
            mTrait = T.mTrait
            mOp = T.mOp.Clone
            mAttributeSeries = T.mAttributeSeries.Clone
            mIsSchema = T.mIsSchema
            mSchema = T.mSchema
            mVarSchema = T.mVarSchema
            If T.mProjectionSource IsNot Nothing Then
                mProjectionSource = T.mProjectionSource.Clone
            End If
            If T.mProjection IsNot Nothing Then
                mProjection = T.mProjection.Clone
            End If
            ' Surplus graphs are removed from the end, each with its docked panel, until the count
            ' matches T.
            For i As Integer = Me.mGraphs.Count - 1 To T.mGraphs.Count Step -1
                oParent.oC.DockManager.Remove(mGraphs(i).Calque)
                mGraphs.RemoveAt(i)
            Next
            ' Missing graphs are cloned from T at the same positions and given this track as
            ' owner.
            For i As Integer = Me.mGraphs.Count To T.mGraphs.Count - 1
                Dim g As MyTraceGraph = T.mGraphs(i).Clone
                g.oP = Me
                mGraphs.Add(g)
            Next
            ' Existing graphs keep their objects but take their settings from the graph at the
            ' same index in T.
            For i As Integer = 0 To mGraphs.Count - 1
                mGraphs(i).CloneGetProprietesFrom(T.mGraphs(i))
            Next
            mInfos = T.mInfos.Clone
            mInfos.oP = Me
            mListeMarks = T.mListeMarks.Clone
            mListeMarks.SetParent(Me)
            mParams = T.mParams.Clone
            ' Summary figures are recomputed from the copied series. SetAttributsData is not
            ' called here.
            Me.SetInfoParcours()
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns an independent copy of the track that shares the same parent. Points, series,
        ''' projections, graphs, info box, marks and parameters are cloned, and the copy's summary
        ''' is recomputed from its cloned series.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' The constructor creates default projections and graphs. They are replaced below,
            ' where the source has values.
            Dim Trace As New MyTraceGPS

            Trace.mFileGPX = mFileGPX
            Trace.mLap = mLap
            Trace.mID = mID
            Trace.mLibelle = mLibelle
            Trace.mTrait = mTrait
            Trace.mRapport = mRapport
            Trace.mOp = mOp.Clone
            Trace.mAttributeSeries = mAttributeSeries.Clone
            Trace.mParams = mParams.Clone
            Trace.mIsSchema = mIsSchema
            Trace.mSchema = mSchema
            Trace.mVarSchema = mVarSchema
            Trace.mMinIntervalleTemps = mMinIntervalleTemps
            Trace.mMinIntervalleDistance = mMinIntervalleDistance
            Trace.mMinIntervalleDistanceAltitude = mMinIntervalleDistanceAltitude

            If mProjectionSource IsNot Nothing Then
                Trace.mProjectionSource = mProjectionSource.Clone
            End If
            If mProjection IsNot Nothing Then
                Trace.mProjection = mProjection.Clone
            End If
            ' The cloned graph collection and each of its graphs are pointed at the new track, so
            ' they read the copy's series and not the original's.
            Trace.mGraphs = CType(mGraphs.Clone, MyTraceGraphs)
            Trace.mGraphs.oP = Trace
            For i As Integer = 0 To mGraphs.Count - 1
                Trace.mGraphs(i).oP = Trace
            Next

            Trace.mInfos = CType(mInfos.Clone, MyTraceInfo)
            Trace.mInfos.oP = Trace

            ' The parent reference is shared, not cloned, so the copy draws on the same map
            ' without being added to the parent's list.
            Trace.oParent = oParent
            ' Summary figures are computed from the cloned series.
            Trace.SetInfoParcours()

            Trace.mListeMarks = CType(mListeMarks.Clone, MyGroupeAnnotations)
            Trace.mListeMarks.SetParent(Trace)
            Return Trace
        End Function

#Region "Attributs"

        ''' <summary>
        ''' Keys into mAttributeSeries for each attribute series. The same strings are used as graph
        ''' axes and interval-type lookups.
        ''' </summary>
        Public Const VAR_DISTANCE As String = "DISTANCE"
        Public Const VAR_HEURE As String = "HEURE"
        Public Const VAR_TEMPS As String = "TEMPS"
        Public Const VAR_PENTE As String = "PENTE"
        Public Const VAR_FREQUENCE As String = "FREQUENCE"
        Public Const VAR_VITESSE As String = "VITESSE"
        Public Const VAR_ALTITUDE As String = "ALTITUDE"
        Public Const VAR_ALTITUDE_LISSEE As String = "ALTITUDE_LISSEE"

        Public mID As String
        Public mLibelle As String
        Public mFileGPX As String
        ''' <summary>
        ''' Lap number carried with the source file and copied by Clone and GetProprieteFrom.
        ''' </summary>
        Public mLap As Integer = 0
        ''' <summary>
        ''' Track points with X as longitude, Y as latitude and Z as the raw altitude used for slope
        ''' and smoothing.
        ''' </summary>
        Public mOp As New MyTriPointArray
        Public mProjectionSource As IProjection
        Public mProjection As IProjection
        Public mAttributeSeries As New MyTraceAttributes
        Public mGraphs As New MyTraceGraphs
        Public mListeMarks As New MyGroupeAnnotations
        Public mParams As New MyTraceUser
        ''' <summary>
        ''' Minimum span in seconds for the speed window in GetVitesse.
        ''' </summary>
        Public mMinIntervalleTemps As Integer = 30
        ''' <summary>
        ''' Minimum span in metres for the slope window in GetPente. The default is 200.
        ''' </summary>
        Public mMinIntervalleDistance As Integer = 200
        ''' <summary>
        ''' Minimum span in metres for the altitude smoothing window in GetAltitudeLissee.
        ''' </summary>
        Public mMinIntervalleDistanceAltitude As Integer = 200
        Public mInfos As New MyTraceInfo
        ''' <summary>
        ''' Name of the line style passed to MyBord when drawing the track.
        ''' </summary>
        Public mTrait As String = "Rouge2"
        ''' <summary>
        ''' Scale factor applied to line widths. Draw multiplies it temporarily by the map factor,
        ''' and ChangeRapportObjectsNonMovable multiplies it permanently.
        ''' </summary>
        Public mRapport As Double = 1
        Public mSchema As String = "Pente"
        ''' <summary>
        ''' Series used to colour the track when mIsSchema is set, mapped through the colour schema
        ''' named in mSchema.
        ''' </summary>
        Public mVarSchema As String = VAR_ALTITUDE_LISSEE
        Public mIsSchema As Boolean = True
        Public oParent As MyTracesGPS

        ''' <summary>
        ''' Summary structures filled by SetInfoParcours, SetInfoPositionDistance and
        ''' SetInfoPositionVitesse respectively.
        ''' </summary>
        Public InfosParcours As New Infos
        Public InfosPositionDistance As New Infos
        Public InfosPositionVitesse As New Infos
        Public mSelPoint As MyTriPoint
        Public mSelLongLat As New MyTriPoint

        ''' <summary>
        ''' Index of the point selected from a graph. It is -1 until a position has been chosen.
        ''' </summary>
        Public mSelIndex As Integer = -1
        Public mIsCoucheVisible As Boolean = True

        ''' <summary>
        ''' Optional repaint callback, called after the selected position changes.
        ''' </summary>
        Public InvalidateSub As InvalidateDelegate
        Public Delegate Sub InvalidateDelegate()

#End Region

        Public Event BoundsChanged As EventHandler Implements IQuadObject.BoundsChanged
        ''' <summary>
        ''' Position of this track in the parent collection, found by IndexOf on each read.
        ''' </summary>
        Public ReadOnly Property Row() As Integer Implements IQuadObject.Row
            Get
                Return oParent.IndexOf(Me)
            End Get
        End Property
        ''' <summary>
        ''' Bounds are always computed from the points in map projection. The setter ignores the
        ''' value it receives and only raises BoundsChanged.
        ''' </summary>
        Public Property Bounds() As MyRectangleF Implements IQuadObject.Bounds
            Get
                Return Me.GetBoundsReelsCarte
            End Get
            Set(ByVal value As MyRectangleF)
                RaiseEvent BoundsChanged(Me, New EventArgs)
            End Set
        End Property

    End Class

End Namespace
