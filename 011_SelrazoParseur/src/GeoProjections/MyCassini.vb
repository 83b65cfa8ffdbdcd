' Implements Cassini conversions between easting/northing and longitude/latitude in radians, using
' series expansions on the ellipsoid from Datum.Ellipsoide. AddParams sets the origin and offsets,
' then InitialiseParametres fills the cached series coefficients, the meridian distance M0 at Phi0
' and the easting/northing bounds. LongLattoXY and XYtoLongLat read those cached values, so
' AddParams must run, with Datum set, before any conversion. AddParam on its own changes a
' parameter without refreshing the cache. Clone copies the cache, while CloneSansParams rebuilds
' it by replaying Parms.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections
<Serializable()> Public Class MyCassini
    Inherits MyProjectionFactory
    Implements ISerializable
    ''' <summary>
    ''' Equals 31 degrees in radians; it is the plus-or-minus latitude at which the northing bounds
    ''' are sampled.
    ''' </summary>
    Const THIRTY_ONE = 0.5410520681182421
    ''' <summary>
    ''' The constructors start these bounds at fixed values, and InitialiseParametres then resets
    ''' them according to Lambda0.
    ''' </summary>
    Dim Cass_Min_Easting As Double
    Dim Cass_Max_Easting As Double
    Dim Cass_Min_Northing As Double
    Dim Cass_Max_Northing As Double
    Public Lambda0 As Double = MyANGLE.DegresToRadians(3)
    Public Phi0 As Double = MyANGLE.DegresToRadians(46.5)
    Public FalseNorthing As Double = 6600000
    Public FalseEasting As Double = 700000
    Private One_MINUS_es2 As Double
    Private j As Double
    Private three_es4 As Double
    Private e1 As Double
    Private e2 As Double
    Private e3 As Double
    Private e4 As Double
    Private sin_lat_90 As Double
    ''' <summary>
    ''' Meridian distance from the equator to Phi0. It is subtracted in LongLattoXY and added back
    ''' in XYtoLongLat, so northings are measured from the origin latitude.
    ''' </summary>
    Private M0 As Double
    Private qp As Double
    Private lat As Double, sin2lat As Double, sin4lat As Double, sin6lat As Double
    Private es As Double, es2 As Double, es4 As Double, es6 As Double
    Private x As Double
    ''' <summary>
    ''' a0..a3 are footpoint-latitude series coefficients and c0..c3 meridian-distance coefficients;
    ''' InitialiseParametres fills both sets.
    ''' </summary>
    Dim a0 As Double, a1 As Double, a2 As Double, a3 As Double
    Dim b0 As Double, b1 As Double, b2 As Double, b3 As Double
    Dim c0 As Double, c1 As Double, c2 As Double, c3 As Double
    Public Sub New()

    End Sub
    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Cassini"
        Cass_Min_Easting = -20037508.4
        Cass_Max_Easting = 20037508.4
        Cass_Min_Northing = -56575846
        Cass_Max_Northing = 56575846
    End Sub
    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)

        Libelle = "Cassini"
        Cass_Min_Easting = -20037508.4
        Cass_Max_Easting = 20037508.4
        Cass_Min_Northing = -56575846
        Cass_Max_Northing = 56575846
    End Sub
    ''' <summary>
    ''' Same index mapping as GetTexteParam. This doesn't recompute M0 or the coefficients, so
    ''' conversions keep using the old Phi0 until AddParams runs.
    ''' </summary>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 0
                Lambda0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 1
                Phi0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 2
                FalseEasting = CDbl(Value)
            Case 3
                FalseNorthing = CDbl(Value)
        End Select
    End Sub
    ''' <summary>
    ''' Clones the list, applies its entries by index, then recomputes everything derived from them.
    ''' </summary>
    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
        Parms = CType(Value.Clone, System.Collections.ArrayList)
        For Index As Integer = 0 To Parms.Count - 1
            AddParam(Index, Parms.Item(Index))
        Next
        Me.InitialiseParametres()
    End Sub
    ''' <summary>
    ''' Order matters: c0..c3, M0, es2 and One_MINUS_es2 must be set before the LongLattoXY calls at
    ''' the end, which read them to derive the northing bounds.
    ''' </summary>
    Private Sub InitialiseParametres()
        ' es2 = 2F − F², the squared eccentricity if F is the flattening. es4 and es6 are its
        ' powers, and j is a term shared by c1 and c2.
        es2 = 2.0 * Datum.Ellipsoide.F - Datum.Ellipsoide.F * Datum.Ellipsoide.F
        es4 = es2 * es2
        es6 = es4 * es2
        j = 45.0 * es6 / 1024.0
        three_es4 = 3.0 * es4
        c0 = 1.0 - es2 / 4.0 - three_es4 / 64.0 - 5.0 * es6 / 256.0
        c1 = 3.0 * es2 / 8.0 + three_es4 / 32.0 + j
        c2 = 15.0 * es4 / 256.0 + j
        c3 = 35.0 * es6 / 3072.0

        ' These are the four meridian-series terms at Phi0, each already multiplied by its
        ' coefficient, which CASS_M combines into M0.
        lat = c0 * Phi0
        sin2lat = CASS_COEFF_TIMES_SIN(c1, 2.0, Phi0)
        sin4lat = CASS_COEFF_TIMES_SIN(c2, 4.0, Phi0)
        sin6lat = CASS_COEFF_TIMES_SIN(c3, 6.0, Phi0)

        M0 = CASS_M(lat, sin2lat, sin4lat, sin6lat)
        One_MINUS_es2 = 1.0 - es2

        ' e1 = (1 − √(1 − es2)) / (1 + √(1 − es2)); its powers build a0..a3, which invert the
        ' meridian distance in XYtoLongLat.
        x = Math.Sqrt(One_MINUS_es2)
        e1 = (1.0 - x) / (1.0 + x)
        e2 = e1 * e1
        e3 = e2 * e1
        e4 = e3 * e1

        a0 = 3.0 * e1 / 2.0 - 27.0 * e3 / 32.0
        a1 = 21.0 * e2 / 16.0 - 55.0 * e4 / 32.0
        a2 = 151.0 * e3 / 96.0
        a3 = 1097.0 * e4 / 512.0
        ' The northing limits come from projecting the point 180 degrees of longitude away from
        ' Lambda0 at ±31 degrees. For Lambda0 > 0 that point is Lambda0 − π, so dLong in
        ' LongLattoXY is exactly −π and needs no wrap. The easting limits are fixed values chosen
        ' by the sign of Lambda0.
        If (Lambda0 > 0.0) Then
            Dim pprov = LongLattoXY(New MyTriPoint(Lambda0 - Math.PI, THIRTY_ONE))
            Cass_Max_Northing = pprov.Y
            pprov = LongLattoXY(New MyTriPoint(Lambda0 - Math.PI, -THIRTY_ONE))
            Cass_Min_Northing = pprov.Y
            Cass_Max_Easting = 19926188.9
            Cass_Min_Easting = -20037508.4
        ElseIf Lambda0 < 0.0 Then
            Dim pprov = LongLattoXY(New MyTriPoint(Lambda0 + Math.PI, THIRTY_ONE))
            Cass_Max_Northing = pprov.Y
            pprov = LongLattoXY(New MyTriPoint(Lambda0 + Math.PI, -THIRTY_ONE))
            Cass_Min_Northing = pprov.Y
            Cass_Max_Easting = 20037508.4
            Cass_Min_Easting = -19926188.9
        Else
            Dim pprov = LongLattoXY(New MyTriPoint(Math.PI, THIRTY_ONE))
            Cass_Max_Northing = pprov.Y
            pprov = LongLattoXY(New MyTriPoint(Math.PI, -THIRTY_ONE))
            Cass_Min_Northing = pprov.Y
            Cass_Max_Easting = 20037508.4
            Cass_Min_Easting = -20037508.4
        End If
    End Sub
    ''' <summary>
    ''' Meridian distance a·(c0φ − c1·sin2φ + c2·sin4φ − c3·sin6φ); callers pass each term already
    ''' multiplied by its coefficient.
    ''' </summary>
    Private Function CASS_M(ByVal c0lat As Double, ByVal c1s2lat As Double, ByVal c2s4lat As Double, ByVal c3s6lat As Double) As Double
        Return (Datum.Ellipsoide.a * (c0lat - c1s2lat + c2s4lat - c3s6lat))
    End Function
    ''' <summary>
    ''' Returns √(1 − es2·sin²φ); a divided by this gives the prime vertical radius N used by both
    ''' conversions.
    ''' </summary>
    Private Function CASS_RD(ByVal sinlat As Double) As Double
        Return (Math.Sqrt(1.0 - es2 * (sinlat * sinlat)))
    End Function
    Private Function CASS_COEFF_TIMES_SIN(ByVal coeff As Double, ByVal x As Double, ByVal latit As Double) As Double
        Return (coeff * Math.Sin(x * latit))
    End Function
    ''' <summary>
    ''' Returns CDbl of a Boolean: −1 when x lies strictly within epsilon of v, and 0 otherwise.
    ''' Callers therefore test the result with &lt;&gt; 0.
    ''' </summary>
    Private Function FLOAT_EQ(ByVal x As Double, ByVal v As Double, ByVal epsilon As Double) As Double
        Return (CDbl(v - epsilon < x And x < v + epsilon))
    End Function


    Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0
                Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
            Case 1
                Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0))
            Case 2
                Return Format(CDbl(FalseEasting), "# ### ##0")
            Case 3
                Return Format(CDbl(FalseNorthing), "# ### ##0")
        End Select
        Return ""
    End Function

    Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0
                Return "longitude d'origine"
            Case 1
                Return "Latitude d'origine"
            Case 2
                Return "Faux Est"
            Case 3
                Return "Faux Nord"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Inverse: finds the footpoint latitude from the meridian distance, then applies series
    ''' corrections in D = Easting/N. Example: at (FalseEasting, FalseNorthing), phip = M0 and
    ''' ftphi1 ≈ Phi0, while x2 = 0, so lat = ftphi1 and lon = Lambda0.
    ''' </summary>
    Public Overrides Function XYtoLongLat(ByVal Coordonnees As MyTriPoint) As MyTriPoint
        Dim Northing As Double = Coordonnees.Y - Me.FalseNorthing
        Dim Easting As Double = Coordonnees.X - Me.FalseEasting


        Dim x2 As Double, x3 As Double, x4 As Double, x5 As Double, x6 As Double
        Dim lat As Double, lon As Double

        Dim ftphi1 As Double, sin_phi1 As Double, cos_phi1 As Double, tan_phi1 As Double, t_phi1 As Double, r_phi1 As Double, n_phi1 As Double, d As Double


        Dim phip As Double = Me.M0 + Northing
        ' phi1b is M / (a·c0), the rectifying latitude; the a0..a3 sine series turns it into the
        ' footpoint latitude ftphi1.
        Dim phi1b As Double = phip / (Me.Datum.Ellipsoide.a * Me.c0)

        Dim sin2phi1 As Double = Me.CASS_COEFF_TIMES_SIN(Me.a0, 2.0, phi1b)
        Dim sin4phi1 As Double = Me.CASS_COEFF_TIMES_SIN(Me.a1, 4.0, phi1b)
        Dim sin6phi1 As Double = Me.CASS_COEFF_TIMES_SIN(Me.a2, 6.0, phi1b)
        Dim sin8phi1 As Double = Me.CASS_COEFF_TIMES_SIN(Me.a3, 8.0, phi1b)
        ftphi1 = phi1b + sin2phi1 + sin4phi1 + sin6phi1 + sin8phi1


        ' Within 1e-4 rad of either pole the tangent would blow up, so the pole itself is returned
        ' with lon set to Lambda0.
        If (Me.FLOAT_EQ(ftphi1, Math.PI / 2.0, 0.0001) <> 0) Then
            lat = (Math.PI / 2.0)
            lon = (Me.Lambda0)
        ElseIf (Me.FLOAT_EQ(ftphi1, -Math.PI / 2.0, 0.0001) <> 0) Then
            lat = (-Math.PI / 2.0)
            lon = (Me.Lambda0)
        Else
            tan_phi1 = (Math.Tan(ftphi1))
            sin_phi1 = (Math.Sin(ftphi1))
            cos_phi1 = (Math.Cos(ftphi1))
            t_phi1 = tan_phi1 * tan_phi1

            ' d is N, and r_phi1 is the meridian radius N(1 − es2)/RD². x2 is D = Easting/N, and
            ' x3..x6 hold D² through D⁵.
            d = (Me.Datum.Ellipsoide.a / Me.CASS_RD(sin_phi1))
            r_phi1 = d * Me.One_MINUS_es2 / (Me.CASS_RD(sin_phi1) * Me.CASS_RD(sin_phi1))

            x2 = (Easting / d)


            x3 = x2 * x2
            x4 = x3 * x2
            x5 = x4 * x2
            x6 = x5 * x2


            ' n_phi1 = 1 + 3T and is shared by the latitude and longitude series.
            n_phi1 = 1.0 + 3.0 * t_phi1
            lat = (ftphi1 - (d * tan_phi1 / r_phi1 * (x3 / 2.0 - n_phi1 * x5 / 24.0)))
            lon = (Me.Lambda0 + ((x2 - (t_phi1 * x4 / 3.0) + (n_phi1 * t_phi1 * x6 / 15.0)) / cos_phi1))
        End If
        Return New MyTriPoint(lon, lat, Coordonnees.Z)
    End Function

    ''' <summary>
    ''' Forward: X and Y are longitude and latitude in radians. At Phi0 and Lambda0, A2 = 0 and ma =
    ''' M0, so the result is exactly (FalseEasting, FalseNorthing).
    ''' </summary>
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
        'Formule directe de transformation
        Dim t_tan As Double, t_cos As Double, A As Double, dLong As Double
        Dim t_sin As Double, d As Double, T As Double


        t_tan = (Math.Tan(LongLat.Y))
        t_sin = (Math.Sin(LongLat.Y))
        t_cos = (Math.Cos(LongLat.Y))

        ' Wraps the longitude difference into [−π, π]. For example, Lambda0 = 0.0524 and X = −3.1
        ' give −3.1524, which becomes 3.1308.
        dLong = LongLat.X - Me.Lambda0
        If (dLong > Math.PI) Then
            dLong -= (2 * Math.PI)
        End If
        If (dLong < -Math.PI) Then
            dLong += (2 * Math.PI)
        End If
        d = (Me.CASS_RD(t_sin))
        A = (Me.Datum.Ellipsoide.a / d)


        ' T = tan²φ, A2 = dLong·cosφ with A3..A6 its powers 2 to 5, and C = es2·cos²φ/(1 − es2).
        T = t_tan * t_tan
        Dim A2 As Double = dLong * t_cos
        Dim A3 As Double = A2 * A2
        Dim A4 As Double = A2 * A3
        Dim A5 As Double = A2 * A4
        Dim A6 As Double = A2 * A5
        Dim C As Double = Me.es2 * t_cos * t_cos / Me.One_MINUS_es2

        Dim lam = Me.c0 * LongLat.Y


        Dim m1 = Me.CASS_COEFF_TIMES_SIN(Me.c1, 2.0, LongLat.Y)
        Dim m2 = Me.CASS_COEFF_TIMES_SIN(Me.c2, 4.0, LongLat.Y)
        Dim m3 = Me.CASS_COEFF_TIMES_SIN(Me.c3, 6.0, LongLat.Y)

        ' ma is the meridian distance at the input latitude, built the same way as M0.
        Dim ma = Me.CASS_M(lam, m1, m2, m3)

        Dim Easting = (A * (A2 - T * A4 / 6.0 - (8.0 - T + 8.0 * C) * (T * A6 / 120.0)))
        '    y = m - m0 + N tan (lat) (a2/2 + (5 - t + 6 c) a4/24)
        Dim Northing = (ma - Me.M0 + A * t_tan * (A3 / 2.0 + (5.0 - T + 6.0 * C) * A5 / 24.0))

        Return New MyTriPoint(Easting + Me.FalseEasting, Northing + Me.FalseNorthing, LongLat.Z)

    End Function

    ''' <summary>
    ''' Rebuilds through AddParams, so InitialiseParametres recomputes the cache from Parms and
    ''' Datum.
    ''' </summary>
    Public Overrides Function CloneSansParams() As Object
        Dim T As IProjection = New MyCassini(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        T.AddParams(Parms)
        T.AngleUnite = AngleUnite
        T.Unite = Unite
        T.TypeCoord = TypeCoord
        Return T
    End Function

    ''' <summary>
    ''' Copies every cached coefficient and bound directly, so the clone can convert without
    ''' InitialiseParametres running again.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim T = New MyCassini(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        T.Parms = CType(Parms.Clone(), System.Collections.ArrayList)
        T.AngleUnite = AngleUnite
        T.Unite = Unite
        T.TypeCoord = TypeCoord
        T.Lambda0 = Lambda0
        T.Phi0 = Phi0
        T.FalseNorthing = FalseNorthing
        T.FalseEasting = FalseEasting
        T.es = es
        T.es2 = es2
        T.es4 = es4
        T.es6 = es6
        T.x = x
        T.a0 = a0
        T.a1 = a1
        T.a2 = a2
        T.a3 = a3
        T.b0 = b0
        T.b1 = b1
        T.b2 = b2
        T.b3 = b3
        T.c0 = c0
        T.c1 = c1
        T.c2 = c2
        T.c3 = c3
        T.e1 = e1
        T.e2 = e2
        T.e3 = e3
        T.e4 = e4
        T.sin_lat_90 = sin_lat_90
        T.M0 = M0
        T.qp = qp
        T.lat = lat
        T.sin2lat = sin2lat
        T.sin4lat = sin4lat
        T.sin6lat = sin6lat
        T.One_MINUS_es2 = One_MINUS_es2
        T.j = j
        T.three_es4 = three_es4
        T.Cass_Min_Easting = Cass_Min_Easting
        T.Cass_Max_Easting = Cass_Max_Easting
        T.Cass_Min_Northing = Cass_Min_Northing
        T.Cass_Max_Northing = Cass_Max_Northing
        Return T
    End Function
    ''' <summary>
    ''' Deserialisation starts from the parameterless constructor. MySerialiseur.SetValues then
    ''' fills the fields, mirroring the GetValues call in GetObjectData.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
    Public Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
End Class
End Namespace
