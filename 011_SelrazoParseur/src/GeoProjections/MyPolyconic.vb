' Converts between geographic longitude/latitude in radians and projected easting/northing with a
' polyconic projection on the datum's ellipsoid. AddParams stores the origin longitude and
' latitude (in degrees), the false easting and the false northing, converting the angles to
' radians through AddParam. It then calls InitialiseParametres, which derives the eccentricity
' powers, the meridian-arc coefficients c0–c3, the arc M0 at the origin latitude, and the northing
' and easting bounds. LongLattoXY and XYtoLongLat read those derived fields, so AddParams must run
' before either transform. Clone copies every stored and derived field, while CloneSansParams
' recomputes them by replaying the parameter list.
Imports Selrazo.Parseur.Serialisation
Imports System.Runtime.Serialization


Namespace GeoProjections


    ''' <summary>
    ''' Représente une projection PolyConic
    ''' </summary>
    <Serializable()> _
    Public Class MyPolyconic
        Inherits MyProjectionFactory
        Implements ISerializable

        ''' <summary>
        ''' These are defaults in radians and metres, used until AddParam overwrites them by index:
        ''' 0 longitude, 1 latitude, 2 false easting, 3 false northing.
        ''' </summary>
        Public Lambda0 As Double = MyANGLE.DegresToRadians(3)
        Public Phi0 As Double = MyANGLE.DegresToRadians(46.5)
        Public FalseNorthing As Double = 6600000
        Public FalseEasting As Double = 700000
        ''' <summary>
        ''' These are the extents of valid projected coordinates; the constructors set symmetric
        ''' defaults, and InitialiseParametres replaces them according to the sign of Lambda0.
        ''' </summary>
        Public Poly_Max_Easting As Double
        Public Poly_Min_Easting As Double
        Public Poly_Max_Northing As Double
        Public Poly_Min_Northing As Double

        ''' <summary>
        ''' Latitude in radians at which InitialiseParametres samples the maximum northing; its
        ''' negation gives the minimum.
        ''' </summary>
        Private Const FOURTY_ONE As Double = 0.715584993317675

        ''' <summary>
        ''' Sets no projection values; the deserialization constructor runs it before restoring
        ''' state.
        ''' </summary>
        Sub New()
        End Sub

        Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
            Libelle = "Polyconic"
            Poly_Max_Easting = 20037509
            Poly_Max_Northing = 15348215
            Poly_Min_Easting = -20037509
            Poly_Min_Northing = -15348215
        End Sub

        Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            Libelle = "Polyconic"
            Poly_Max_Easting = 20037509
            Poly_Max_Northing = 15348215
            Poly_Min_Easting = -20037509
            Poly_Min_Northing = -15348215
        End Sub

        ''' <summary>
        ''' Indices outside 0–3 are ignored; a Value that CDbl cannot convert raises an exception,
        ''' and angles are expected in decimal degrees.
        ''' </summary>
        Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
            Select Case Index
                Case 0 : Lambda0 = MyANGLE.DegresToRadians(CDbl(Value))
                Case 1 : Phi0 = MyANGLE.DegresToRadians(CDbl(Value))
                Case 2 : FalseEasting = CDbl(Value)
                Case 3 : FalseNorthing = CDbl(Value)
            End Select
        End Sub

        ''' <summary>
        ''' Works on a copy of the caller's list and applies entries by position, so a shorter list
        ''' keeps the defaults for missing indices. InitialiseParametres must come last because it
        ''' uses the final origin and false offsets.
        ''' </summary>
        Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
            Parms = CType(Value.Clone(), ArrayList)

            For i As Integer = 0 To Parms.Count - 1
                AddParam(i, Parms(i))
            Next
            InitialiseParametres()

        End Sub

        ''' <summary>
        ''' InitialiseParametres fills these with the origin-latitude series terms, but LongLattoXY
        ''' also writes lat and the sin terms, so after any forward call they hold that point's
        ''' values.
        ''' </summary>
        Dim lat, sin2lat, sin4lat, sin6lat As Double
        Dim j, three_es4 As Double

        ''' <summary>
        ''' M0 is the meridian arc from the equator to Phi0, which both transforms use to measure
        ''' northing from the origin latitude; c0–c3 are the arc-series coefficients.
        ''' </summary>
        Dim M0, c0, c1, c2, c3 As Double

        Dim es2, es4, es6 As Double

        Friend Overridable Sub InitialiseParametres()
            ' e² = 2f − f²; for example, f = 0.01 gives 0.02 − 0.0001 = 0.0199.
            es2 = 2.0 * Datum.Ellipsoide.F - (Datum.Ellipsoide.F * Datum.Ellipsoide.F)
            es4 = es2 * es2
            es6 = es4 * es2
            j = 45.0 * es6 / 1024.0
            three_es4 = 3.0 * es4
            c0 = 1.0 - es2 / 4.0 - three_es4 / 64.0 - 5.0 * es6 / 256.0
            c1 = 3.0 * es2 / 8.0 + three_es4 / 32.0 + j
            c2 = 15.0 * es4 / 256.0 + j
            c3 = 35.0 * es6 / 3072.0
            lat = c0 * Phi0
            sin2lat = POLY_COEFF_TIMES_SIN(c1, 2.0, Phi0)
            sin4lat = POLY_COEFF_TIMES_SIN(c2, 4.0, Phi0)
            sin6lat = POLY_COEFF_TIMES_SIN(c3, 6.0, Phi0)
            ' The origin arc is M0 = a·(c0·φ0 − c1·sin2φ0 + c2·sin4φ0 − c3·sin6φ0).
            M0 = POLY_M(lat, sin2lat, sin4lat, sin6lat)

            ' The northing bounds are the projected Y of the point half a turn from the central
            ' meridian at ±FOURTY_ONE, so M0 must already be set. With Lambda0 = 3° (≈0.05236
            ' rad), the sample longitude is ≈ −3.08923 rad, the maximum easting becomes 19926189
            ' and the minimum stays −20037509.
            If Lambda0 > 0 Then
                Dim pt1 As MyTriPoint = LongLattoXY(New MyTriPoint(Lambda0 - 3.1415926535897931, FOURTY_ONE))
                Poly_Max_Northing = pt1.Y
                pt1 = LongLattoXY(New MyTriPoint(Lambda0 - 3.1415926535897931, -0.715584993317675))
                Poly_Min_Northing = pt1.Y

                Poly_Max_Easting = 19926189
                Poly_Min_Easting = -20037509
            ElseIf Lambda0 < 0 Then
                Dim pt1 As MyTriPoint = LongLattoXY(New MyTriPoint(Lambda0 + 3.1415926535897931, FOURTY_ONE))
                Poly_Max_Northing = pt1.Y
                pt1 = LongLattoXY(New MyTriPoint(Lambda0 + 3.1415926535897931, -0.715584993317675))
                Poly_Min_Northing = pt1.Y

                Poly_Max_Easting = 20037509
                Poly_Min_Easting = -19926189
            Else
                Dim pt1 As MyTriPoint = LongLattoXY(New MyTriPoint(3.1415926535897931, FOURTY_ONE))
                Poly_Max_Northing = pt1.Y
                pt1 = LongLattoXY(New MyTriPoint(3.1415926535897931, -0.715584993317675))
                Poly_Min_Northing = pt1.Y
                Poly_Max_Easting = 20037509
                Poly_Min_Easting = -20037509
            End If
        End Sub

        Private Function POLY_COEFF_TIMES_SIN(ByVal coeff As Double, ByVal x As Double, ByVal latit As Double) As Double
            Return (coeff * System.Math.Sin((x * latit)))
        End Function

        ''' <summary>
        ''' Returns a nonzero Double when x lies strictly inside (v − epsilon, v + epsilon) and 0
        ''' otherwise, so callers test it with &lt;&gt; 0 or a conversion to Long.
        ''' </summary>
        Private Function FLOAT_EQ(ByVal x As Double, ByVal v As Double, ByVal epsilon As Double) As Double
            Return CDbl(((v - epsilon) < x) And (x < (v + epsilon)))
        End Function

        ''' <summary>
        ''' Combines pre-multiplied series terms into the meridian arc a·(c0·φ − c1·sin2φ + c2·sin4φ
        ''' − c3·sin6φ).
        ''' </summary>
        Private Function POLY_M(ByVal c0lat As Double, ByVal c1s2lat As Double, ByVal c2s4lat As Double, ByVal c3s6lat As Double) As Double
            Return (Datum.Ellipsoide.a * (((c0lat - c1s2lat) + c2s4lat) - c3s6lat))
        End Function

        ''' <summary>
        ''' Angles are converted from radians and shown as degrees-minutes-seconds, offsets use
        ''' grouped integers, and unknown indices give an empty string.
        ''' </summary>
        Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
            Select Case Index
                Case 0 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
                Case 1 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0))
                Case 2 : Return Format(FalseEasting, "# ### ##0")
                Case 3 : Return Format(FalseNorthing, "# ### ##0")

                Case Else : Return ""
            End Select
        End Function
        Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
            Select Case Index
                Case 0 : Return "longitude d'origine"
                Case 1 : Return "Latitude d'origine"
                Case 2 : Return "Faux Est"
                Case 3 : Return "Faux Nord"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>
        ''' Returns longitude in X and latitude in Y, both in radians, and keeps Z; it needs es2,
        ''' c0–c3 and M0 from InitialiseParametres.
        ''' </summary>
        Public Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
            Dim a, a_ma, c_l, s As Double
            Dim lat As Double = 0.0
            Dim delta_m As Double = 1.0

            Dim delta_x, rc, delta_y, m, lon, nu1, s_ma, m1, m_prime, c0lat, phi, sin2lat, sin4lat, sin6lat, sin_lat As Double
            Dim epsilon As Double = 1E-08

            delta_y = Pt.Y - FalseNorthing
            delta_x = Pt.X - FalseEasting

            ' Expresses the easting offset as an angle on the equator (metres divided by the
            ' semi-major axis).
            rc = delta_x / Datum.Ellipsoide.a

            ' A northing within 1 unit of −M0 lies on the equator, where the forward formula is
            ' linear, so latitude is 0 and longitude is rc + Lambda0, inverting x = a·Δλ +
            ' FalseEasting.
            If (FLOAT_EQ(delta_y, -M0, 1) <> 0) Then
                m = 0.0
                lon = rc + Lambda0

            Else
                ' A is the northing from the equator divided by a, and s holds rc² + A². Phi
                ' starts at A, and Newton steps refine it; delta_m starts at 1.0 so the loop runs
                ' at least once and stops when the step is 1e-8 rad or less.
                a = (M0 + delta_y) / Datum.Ellipsoide.a
                s = ((rc * rc) + (a * a))
                phi = a

                While ((Math.Abs(delta_m) > epsilon))
                    sin_lat = Math.Sin(phi)
                    ' In this loop lat holds √(1 − e²·sin²φ)·tanφ for the current phi, not a
                    ' latitude.
                    lat = ((Math.Sqrt((1.0 - es2 * sin_lat * sin_lat)) * Math.Tan(phi)))

                    c0lat = c0 * phi
                    sin2lat = POLY_COEFF_TIMES_SIN(c1, 2.0, phi)
                    sin4lat = POLY_COEFF_TIMES_SIN(c2, 4.0, phi)
                    sin6lat = POLY_COEFF_TIMES_SIN(c3, 6.0, phi)
                    m1 = POLY_M(c0lat, sin2lat, sin4lat, sin6lat)
                    ' Derivative of the arc series with respect to phi: c0 − 2c1·cos2φ + 4c2·cos4φ
                    ' − 6c3·cos6φ.
                    m_prime = c0 - 2.0 * c1 * Math.Cos(2.0 * phi) + 4.0 * c2 * Math.Cos(4.0 * phi) - 6.0 * c3 * Math.Cos(6.0 * phi)

                    nu1 = m1 / Datum.Ellipsoide.a
                    a_ma = a * nu1
                    s_ma = nu1 * nu1 + s
                    c_l = a - nu1
                    ' Newton correction for the current phi; it is subtracted from phi on the next
                    ' line.
                    delta_m = (a_ma * lat + c_l - 0.5 * s_ma * lat) / (es2 * sin2lat * (s_ma - 2.0 * a_ma) / 4.0 * lat + c_l * (lat * m_prime - 2.0 / sin2lat) - m_prime)
                    phi -= delta_m
                End While

                m = phi
                ' Within 1e-5 of a pole, or at exactly zero latitude, the central meridian is
                ' returned. Otherwise longitude is Asin(rc·C)/sin φ + Lambda0, with C the last
                ' value held in lat.
                If CLng(FLOAT_EQ(Math.Abs(m), Math.PI / 2, 0.00001)) Or m = 0 Then
                    lon = Lambda0
                Else
                    lon = ((Math.Asin((rc * lat)) / Math.Sin(m)) + Lambda0)
                End If
            End If
            ' Wraps the result once into −π..π; for example, 3.5 rad becomes 3.5 − 2π ≈ −2.783.
            If lon > Math.PI Then lon -= 2.0 * Math.PI
            If lon < -Math.PI Then lon += 2.0 * Math.PI
            Return New MyTriPoint(lon, m, Pt.Z)
        End Function

        ''' <summary>
        ''' Expects longitude in X and latitude in Y, in radians, and returns easting and northing
        ''' with Z unchanged.
        ''' </summary>
        Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
            Dim delta_lon, x1, y1, sin_phi, nu, s, q As Double
            Dim m As Double

            sin_phi = Math.Sin(LongLat.Y)

            ' Wraps the longitude difference once into −π..π; for example, X = 3.0 with Lambda0 =
            ' −0.5 gives 3.5 → ≈ −2.783.
            delta_lon = LongLat.X - Lambda0
            If delta_lon > Math.PI Then delta_lon -= 2.0 * Math.PI
            If delta_lon < -Math.PI Then delta_lon += 2.0 * Math.PI

            ' On the equator tan φ is 0 and q would divide by zero; the limit is linear, with x =
            ' a·Δλ and y = −M0 relative to the origin.
            If (LongLat.Y = 0) Then
                x1 = (Datum.Ellipsoide.a * delta_lon) + FalseEasting
                y1 = -M0 + FalseNorthing

            Else
                ' nu is the prime-vertical radius of curvature, and q = nu·cot φ is the radius to
                ' which the parallel is developed.
                nu = Datum.Ellipsoide.a / Math.Sqrt(1.0 - es2 * (sin_phi * sin_phi))

                q = (nu / Math.Tan(LongLat.Y))

                lat = c0 * LongLat.Y
                sin2lat = POLY_COEFF_TIMES_SIN(c1, 2.0, LongLat.Y)
                sin4lat = POLY_COEFF_TIMES_SIN(c2, 4.0, LongLat.Y)
                sin6lat = POLY_COEFF_TIMES_SIN(c3, 6.0, LongLat.Y)
                m = POLY_M(lat, sin2lat, sin4lat, sin6lat)

                ' s is the angle through which the parallel is bent: x = q·sin s, and y adds q·(1
                ' − cos s) to the arc measured from the origin latitude.
                s = (delta_lon * sin_phi)

                x1 = (((q * Math.Sin(s)) + FalseEasting))

                y1 = (((m - M0) + q * (1.0 - Math.Cos(s))) + FalseNorthing)
            End If
            Return New MyTriPoint(x1, y1, LongLat.Z)
        End Function

        Public Overrides Function CloneSansParams() As Object
            ' Builds from this instance's Datum and replays Parms through AddParams, so every
            ' derived field is recomputed rather than copied.
            Dim PRJ As IProjection = New MyPolyconic(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            PRJ.AddParams(Parms)
            PRJ.AngleUnite = Me.AngleUnite
            PRJ.Unite = Me.Unite
            PRJ.TypeCoord = Me.TypeCoord
            Return PRJ
        End Function

        ''' <summary>
        ''' Copies stored and derived fields directly without running InitialiseParametres, so any
        ''' new derived field must also be copied here.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim PRJ As New MyPolyconic(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            PRJ.Parms = CType(Parms.Clone(), ArrayList)
            PRJ.AngleUnite = Me.AngleUnite
            PRJ.Unite = Me.Unite
            PRJ.TypeCoord = Me.TypeCoord

            PRJ.Lambda0 = Lambda0
            PRJ.Phi0 = Phi0
            PRJ.FalseNorthing = Me.FalseNorthing
            PRJ.FalseEasting = Me.FalseEasting
            PRJ.Poly_Max_Easting = Poly_Max_Easting
            PRJ.Poly_Min_Easting = Poly_Min_Easting
            PRJ.Poly_Max_Northing = Poly_Max_Northing
            PRJ.Poly_Min_Northing = Poly_Min_Northing

            PRJ.j = Me.j
            PRJ.sin2lat = Me.sin2lat
            PRJ.sin4lat = Me.sin4lat
            PRJ.sin6lat = Me.sin6lat
            PRJ.es2 = Me.es2
            PRJ.es4 = Me.es4
            PRJ.es6 = Me.es6

            PRJ.c0 = Me.c0
            PRJ.c1 = Me.c1
            PRJ.c2 = Me.c2
            PRJ.c3 = Me.c3

            PRJ.M0 = Me.M0

            PRJ.three_es4 = Me.three_es4
            PRJ.lat = Me.lat

            Return PRJ
        End Function

#Region " Serialisation "
        ''' <summary>
        ''' Runs the parameterless constructor, then lets MySerialiseur.SetValues restore the
        ''' fields; GetObjectData calls GetValues with the same type and flags.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyClass.New()
            Dim obj As Object = Me
            MySerialiseur.SetValues(obj, info, GetType(MyProjectionFactory), False, False)
        End Sub
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub
#End Region

    End Class

End Namespace
