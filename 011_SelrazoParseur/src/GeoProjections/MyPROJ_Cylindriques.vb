' Defines two map projections, Albers conic and Bonne, that convert between projected
' easting/northing and geographic longitude/latitude in radians on the datum's ellipsoid. Each
' class takes its parameters through AddParams. AddParams stores a copy of the list, maps each
' entry by index through AddParam, then runs InitialiseParametres to precompute ellipsoid and cone
' constants. XYtoLongLat and LongLattoXY read only those precomputed fields, so AddParams must
' run, with Datum set, before any conversion. Clone copies the derived fields directly, while
' CloneSansParams rebuilds them through AddParams. Bonne falls back to its sinusoidal base
' whenever the origin latitude is zero.
Namespace GeoProjections
#Region "Albers"
''' <summary>
''' Albers conic projection on the ellipsoid, using the standard q, m, n, C and rho quantities; a
''' single cone constant n and radius rho0 drive both conversion directions.
''' </summary>
<Serializable()> _
Public Class MyAlbers
    Inherits MyProjectionFactory
    Implements System.Runtime.Serialization.ISerializable

#Region "Champs"
    ''' <summary>
    ''' Defaults are stored in radians; AddParam overwrites them from degree values, but derived
    ''' constants reflect them only after InitialiseParametres runs.
    ''' </summary>
    Public Lambda0 As Double = MyANGLE.DegresToRadians(3.0R)
    Public Phi0 As Double = MyANGLE.DegresToRadians(46.5R)
    Public Phi1 As Double = MyANGLE.DegresToRadians(44.0R)
    Public Phi2 As Double = MyANGLE.DegresToRadians(49.0R)
    Public FalseNorthing As Double = 6600000.0R
    Public FalseEasting As Double = 700000.0R
    ''' <summary>
    ''' Scratch values written during InitialiseParametres; later code does not read them again, but
    ''' Clone still copies them.
    ''' </summary>
    Private sin_lat As Double
    Private sin_lat_1 As Double
    Private cos_lat As Double
    Private m1 As Double
    Private m2 As Double
    Private SQRm1 As Double
    Private q0 As Double
    Private q1 As Double
    Private q2 As Double
    Private es_sin As Double
    Private one_MINUS_SQRes_sin As Double
    Private nq0 As Double
    Private inv_f As Double
    Private es2 As Double
    Private es As Double
    Private one_MINUS_es2 As Double
    Private two_es As Double
    ''' <summary>
    ''' Derived constants: n is the cone constant, C the squared-m/q combination, rho0 the radius at
    ''' the origin latitude Phi0, and Albers_a_OVER_n the semi-major axis divided by n.
    ''' </summary>
    Private Albers_a_OVER_n As Double
    Private n As Double
    Private C As Double
    Private rho0 As Double
#End Region

#Region "Ctor"
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Both constructors pass identity and datum to the base and set the display label.
    ''' </summary>
    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Albers"
    End Sub

    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Albers"
    End Sub

#End Region

#Region "Methodes"
    ''' <summary>
    ''' Maps list position to parameter: 0 central longitude, 1 origin latitude, 2 and 3 standard
    ''' parallels (all degrees, stored in radians), 4 false easting, 5 false northing. Any other
    ''' index is ignored, and derived constants are not refreshed here.
    ''' </summary>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 0 : Lambda0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 1 : Phi0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 2 : Phi1 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 3 : Phi2 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 4 : FalseEasting = CDbl(Value)
            Case 5 : FalseNorthing = CDbl(Value)
        End Select
    End Sub

    ''' <summary>
    ''' Keeps a shallow copy of the list so later edits to the caller's ArrayList do not change
    ''' Parms. Entries are applied in order, then the constants are rebuilt; a shorter list leaves
    ''' the remaining parameters at their previous values.
    ''' </summary>
    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
        Parms = CType(Value.Clone, Collections.ArrayList)
        For i As Int32 = 0 To Parms.Count - 1
            AddParam(i, Parms(i))
        Next
        InitialiseParametres()
    End Sub

    ''' <summary>
    ''' Computes eccentricity terms from the datum flattening, then q at Phi0 and Phi1, m at Phi1,
    ''' and the cone constant from both standard parallels. Requires Datum to be set.
    ''' </summary>
    Private Sub InitialiseParametres()
        inv_f = Datum.Ellipsoide.InvF
        ' e² = 2f − f²; for f = 1/298.257 this gives about 0.006694, so es ≈ 0.0818.
        es2 = 2 * Datum.Ellipsoide.F - Datum.Ellipsoide.F * Datum.Ellipsoide.F
        es = System.Math.Sqrt(es2)
        one_MINUS_es2 = 1 - es2
        two_es = 2 * es

        'Albers_Conic_Sph_Init
        sin_lat = Math.Sin(Phi0)
        es_sin = es * sin_lat
        one_MINUS_SQRes_sin = 1.0R - es_sin ^ 2
        ' q(φ) = (1−e²)[sinφ/(1−e²sin²φ) − (1/2e)·ln((1−e·sinφ)/(1+e·sinφ))], the same form reused
        ' for q1, q2 and in both conversions.
        q0 = one_MINUS_es2 * ((sin_lat / one_MINUS_SQRes_sin) - ((1.0R / two_es) * Math.Log((1 - es_sin) / (1 + es_sin))))
        sin_lat_1 = Math.Sin(Phi1)
        cos_lat = Math.Cos(Phi1)
        es_sin = es * sin_lat_1
        one_MINUS_SQRes_sin = 1.0R - es_sin ^ 2
        ' m = cosφ/√(1−e²sin²φ); its square feeds both n and C.
        m1 = cos_lat / Math.Sqrt(one_MINUS_SQRes_sin)
        q1 = one_MINUS_es2 * ((sin_lat_1 / one_MINUS_SQRes_sin) - ((1.0R / two_es) * Math.Log((1 - es_sin) / (1 + es_sin))))
        SQRm1 = m1 * m1
        ' With two distinct parallels, n = (m1² − m2²)/(q2 − q1). Parallels closer than 1e-10 rad
        ' are treated as one, because q2 − q1 would approach zero.
        If Math.Abs(Phi1 - Phi2) > 0.0000000001R Then
            sin_lat = Math.Sin(Phi2)
            cos_lat = Math.Cos(Phi2)
            es_sin = es * sin_lat
            one_MINUS_SQRes_sin = 1.0R - es_sin ^ 2
            m2 = cos_lat / Math.Sqrt(one_MINUS_SQRes_sin)
            q2 = one_MINUS_es2 * ((sin_lat / one_MINUS_SQRes_sin) _
                                    - ((1.0R / two_es) * Math.Log((1 - es_sin) / (1 + es_sin))))
            n = (SQRm1 - (m2 * m2)) / (q2 - q1)
        Else
            ' Tangent cone: n = sin Phi1, e.g. Phi1 = Phi2 = 45° gives n ≈ 0.7071.
            n = sin_lat_1
        End If
        C = SQRm1 + n * q1 ' AUTEL 4.1
        Albers_a_OVER_n = (Datum.Ellipsoide.a) / n 'AUTEL 5.19
        nq0 = n * q0
        ' Clamps rho0 to zero instead of taking the square root of a negative C − n·q0.
        If C < nq0 Then
            rho0 = 0.0R
        Else
            rho0 = Albers_a_OVER_n * Math.Sqrt(C - nq0) ' AUTEL 5.22 et 5.23
        End If

    End Sub

    ''' <summary>
    ''' Angles come back as DMS strings converted from radians to degrees; offsets use a pattern
    ''' with spaces between digit groups. Unknown indexes give an empty string.
    ''' </summary>
    Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return (MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0)))
            Case 1 : Return (MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0)))
            Case 2 : Return (MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi1)))
            Case 3 : Return (MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi2)))
            Case 4 : Return (Format(FalseEasting, "# ### ##0"))
            Case 5 : Return (Format(FalseNorthing, "# ### ##0"))
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Labels use the same index order as AddParam.
    ''' </summary>
    Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return "longitude d'origine"
            Case 1 : Return "Latitude d'origine"
            Case 2 : Return "Parallèle standard 1"
            Case 3 : Return "Parallèle standard 2"
            Case 4 : Return "Faux Est"
            Case 5 : Return "Faux Nord"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Inverse Albers: removes the false offsets and recovers the radius and angle from the cone
    ''' apex. It rebuilds q from the radius, then solves q(φ) = q for latitude with a Newton-style
    ''' loop.
    ''' </summary>
    Public Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
        Dim dd As Double = 1
        Dim longitude, latitude, x, y, dphi As Double
        Dim sinphi, esphi, one_MINUS_SQResphi, con, delta_phi As Double
        Dim qs, rho_0_MINUS_y As Double
        Dim tempphi, rho As Double
        Dim ang As Double = 0.0R
        Dim Epsilon As Double = 0.000000000485
        Const i_max As Integer = 1000
        Dim flag As Integer = 0
        'AUTEL 5.20
        y = Pt.Y - FalseNorthing
        x = Pt.X - FalseEasting
        ' rho0 − y is the northward distance measured toward the apex, so rho is the point's
        ' distance from the apex.
        rho_0_MINUS_y = rho0 - y
        rho = Math.Sqrt(x * x + rho_0_MINUS_y * rho_0_MINUS_y)
        ' For a negative cone constant, all signs are flipped so that rho·n stays positive and the
        ' Atan2 angle is measured correctly.
        If n < 0.0R Then
            rho = -rho : y = -y : x = -x : rho_0_MINUS_y = -rho_0_MINUS_y
        End If
        ' At the apex (rho = 0), the angle stays 0, which leaves longitude at Lambda0.
        If rho <> 0.0R Then ang = Math.Atan2(x, rho_0_MINUS_y)
        qs = rho * n
        ' con is q for the point: (C − ρ²n²/a²)/n.
        con = (C - ((qs * qs) / (Datum.Ellipsoide.a * Datum.Ellipsoide.a))) / n
        ' delta_phi is q at the pole; when |con| matches it within 1e-6, latitude is set directly
        ' to ±90° by the sign of con and the iteration is skipped.
        delta_phi = 1 - (one_MINUS_es2 / two_es) * Math.Log((1.0R - es) / (1.0R + es))
        'THIS NEXT IS A COMPARISON TEST TO SEE IF WE NEED TO ITERATE ON 
        'DETERMINING PHI 
        If Math.Abs(Math.Abs(delta_phi) - Math.Abs(con)) > 0.000001R Then
            ' On a sphere q = 2·sinφ, so Asin(con/2) is the starting estimate; a ratio beyond ±1
            ' is saturated to a pole.
            dphi = (con / 2.0R)
            If dphi > 1.0R Then
                latitude = 1.5707963267948966
            ElseIf dphi < -1.0R Then
                latitude = -1.5707963267948966
            Else
                tempphi = Math.Asin(dphi) ' it will be in radians 

                ' With eccentricity below 1e-10, the spherical estimate is used as the answer.
                If es < 0.0000000001R Then '  No iterate path 
                    latitude = tempphi
                Else
                    ' Iterates until the correction falls below Epsilon (about 4.85e-10 rad) or
                    ' 1000 steps have run; the final estimate is used either way.
                    While (Math.Abs(dd) > Epsilon) And (flag < i_max)
                        sinphi = Math.Sin(tempphi)
                        esphi = es * sinphi
                        one_MINUS_SQResphi = 1 - esphi ^ 2
                        ' Correction dd = (1−e²sin²φ)²/(2cosφ)·[q/(1−e²) − sinφ/(1−e²sin²φ) +
                        ' ln((1−e·sinφ)/(1+e·sinφ))/(2e)], which is zero when q(φ) equals con.
                        dd = one_MINUS_SQResphi * one_MINUS_SQResphi / (2 * Math.Cos(tempphi)) * (con / one_MINUS_es2 - sinphi / one_MINUS_SQResphi + Math.Log((1.0R - esphi) / (1.0R + esphi)) / two_es)
                        tempphi += dd
                        flag += 1
                    End While
                    latitude = tempphi
                End If
                ' Latitude is kept within ±π/2 in case the iteration overshoots.
                If latitude > 1.5707963267948966 Then
                    latitude = 1.5707963267948966
                ElseIf latitude < -1.5707963267948966 Then
                    latitude = -1.5707963267948966
                End If
            End If
        Else
            If (con >= 0.0R) Then
                latitude = 1.5707963267948966
            Else
                latitude = -1.5707963267948966
            End If
        End If
        ' Angle divided by n gives the longitude offset, wrapped once into ±π. Example: Lambda0 =
        ' 0.05 and ang/n = 3.15 give 3.20, which becomes 3.20 − 2π ≈ −3.08.
        longitude = Lambda0 + (ang / n)
        If longitude > Math.PI Then longitude -= (2.0R * Math.PI)
        If longitude < -Math.PI Then longitude += (2.0R * Math.PI)
        Return New MyTriPoint(longitude, latitude, Pt.Z)
    End Function

    ''' <summary>
    ''' Forward Albers: rho = (a/n)·√(C − n·q(φ)) and theta = n·(λ − Lambda0). x = rho·sinθ and y =
    ''' rho0 − rho·cosθ, plus the false offsets; the longitude difference is used unwrapped.
    ''' </summary>
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
        Dim x, y, sinphi, esphi, one_MINUS_SQResphi, con As Double
        Dim cosphi, qs, rho, theta As Double
        Dim dlam As Double = LongLat.X - Lambda0
        sinphi = Math.Sin(LongLat.Y)

        'SET_PHI(sinphi) normally do this but INLINE IT to save steps 
        cosphi = Math.Cos(LongLat.Y)
        esphi = es * sinphi
        one_MINUS_SQResphi = 1 - esphi ^ 2
        qs = one_MINUS_es2 * ((sinphi / one_MINUS_SQResphi) - ((1 / two_es) * Math.Log((1 - esphi) / (1 + esphi))))
        con = n * qs
        ' Same clamp as rho0: a negative radicand gives rho = 0.
        If C < con Then
            rho = 0.0R
        Else
            rho = Albers_a_OVER_n * Math.Sqrt(C - con)
        End If
        theta = n * dlam
        x = rho * Math.Sin(theta) + FalseEasting
        y = rho0 - rho * Math.Cos(theta) + FalseNorthing
        Return New MyTriPoint(x, y, LongLat.Z)
    End Function

#End Region

#Region "Protected Override"
    ''' <summary>
    ''' Retourne un clone de la projection
    ''' </summary>
    ''' <returns>Retourne un clone de la projection</returns>
    ''' <remarks></remarks>
    Public Overrides Function CloneSansParams() As Object
        ' Builds a new instance from the stored Parms, so AddParams recomputes every derived
        ' constant from the datum.
        Dim New_P As IProjection = New MyAlbers(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        New_P.AddParams(Parms)
        New_P.AngleUnite = AngleUnite
        New_P.Unite = Unite
        New_P.TypeCoord = TypeCoord
        Return New_P
    End Function

    Public Overrides Function Clone() As Object
        ' Copies parameters and every derived field directly, so the copy converts identically
        ' without rerunning InitialiseParametres.
        Dim Proj As New MyAlbers(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Proj.Parms = CType(Parms.Clone, ArrayList)
        Proj.AngleUnite = AngleUnite
        Proj.Unite = Unite
        Proj.TypeCoord = TypeCoord
        '------------------------
        Proj.Lambda0 = Lambda0
        Proj.Phi0 = Phi0
        Proj.Phi1 = Phi1
        Proj.Phi2 = Phi2
        Proj.FalseNorthing = FalseNorthing
        Proj.FalseEasting = FalseEasting
        Proj.sin_lat = sin_lat
        Proj.sin_lat_1 = sin_lat_1
        Proj.cos_lat = cos_lat
        Proj.m1 = m1
        Proj.m2 = m2
        Proj.SQRm1 = SQRm1
        Proj.q0 = q0
        Proj.q1 = q1
        Proj.q2 = q2
        Proj.es_sin = es_sin
        Proj.one_MINUS_SQRes_sin = one_MINUS_SQRes_sin
        Proj.nq0 = nq0
        Proj.inv_f = inv_f
        Proj.es2 = es2
        Proj.es = es
        Proj.one_MINUS_es2 = one_MINUS_es2
        Proj.two_es = two_es
        Proj.Albers_a_OVER_n = Albers_a_OVER_n
        Proj.n = n
        Proj.C = C
        Proj.rho0 = rho0
        Return Proj
    End Function

#End Region

#Region "Serialisation"
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Runs the parameterless constructor first, so field defaults exist before
        ' MySerialiseur.SetValues fills values from info.
        Me.New()
        Serialisation.MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Serialisation.MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

#End Region

End Class
#End Region

#Region "BONNE"
''' <summary>
''' Bonne projection built on the sinusoidal class. At origin latitude zero it delegates to the
''' base; otherwise it uses ellipsoidal meridian-arc series (c0..c3) forward and footpoint-latitude
''' series (a0..a3) inverse.
''' </summary>
<Serializable()> _
Public Class MyBonne
    Inherits MySinusoidal

#Region "Champs"

    ''' <summary>
    ''' Bonn_am1sin is a·m(Phi0)/sin(Phi0), the radius of the origin parallel; it also acts as the y
    ''' offset of the apex.
    ''' </summary>
    Private es_OVER_2 As Double
    Private Bonn_Delta_Northing As Double
    Private Sin_Bonn_Origin_Lat As Double
    Private Bonn_am1sin As Double

#End Region

#Region "Ctor"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Bonne Sinusoïdal"

    End Sub

    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Bonne Sinusoïdal"
    End Sub

#End Region

#Region "Methodes"
    ''' <summary>
    ''' Parameter order differs from Albers: index 0 is the origin latitude and 1 the central
    ''' longitude (both degrees), 2 false easting, 3 false northing.
    ''' </summary>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 1 : Lambda0 = MyANGLE.DegresToRadians(CDbl(Value)) 'Longitude du méridien central
            Case 0 : Phi0 = MyANGLE.DegresToRadians(CDbl(Value)) 'Latitude du parallèle central 
            Case 2 : FalseEasting = CDbl(Value)
            Case 3 : FalseNorthing = CDbl(Value)
        End Select
    End Sub

    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
        Parms = CType(Value.Clone, ArrayList)
        For i As Int32 = 0 To Parms.Count - 1
            AddParam(i, Parms(i))
        Next
        InitialiseParametres()
    End Sub

    ''' <summary>
    ''' Phi0 = 0 selects the sinusoidal path: easting bounds are set by the sign of Lambda0 and base
    ''' initialisation runs. Any other Phi0 fills the fields shared with the sinusoidal base with
    ''' Bonne constants.
    ''' </summary>
    Friend Overrides Sub InitialiseParametres()
        If Phi0 = 0.0R Then
            If Lambda0 > 0.0R Then
                Sinu_Max_Easting = 19926189.0R
                Sinu_Min_Easting = -20037509.0R
            Else
                If Lambda0 < 0.0R Then
                    Sinu_Max_Easting = 20037509.0R
                    Sinu_Min_Easting = -19926189.0R
                Else ' = 0 So let use original Sinu values when phi = 0
                    Sinu_Max_Easting = 20037509.0R
                    Sinu_Min_Easting = -20037509.0R
                End If
            End If
            Bonn_Delta_Northing = 10001966.0R
            MyBase.InitialiseParametres()
        Else
            Sin_Bonn_Origin_Lat = Math.Sin(Phi0) ' only use bonne when phi not = 0
            es2 = 2.0R * Datum.Ellipsoide.F - (Datum.Ellipsoide.F * Datum.Ellipsoide.F)
            es4 = es2 * es2
            es6 = es4 * es2
            ' Meridian arc series M(φ) = a(c0·φ − c1·sin2φ + c2·sin4φ − c3·sin6φ), with
            ' coefficients in powers of e².
            c0 = (1.0R - (es2 / 4.0R) - ((3.0R * es4) / 64.0R) - ((5.0R * es6) / 256.0R))
            c1 = (((3.0R * es2) / 8.0R) + ((3.0R * es4) / 32.0R) + ((45.0R * es6) / 1024.0R))
            c2 = (((15.0R * es4) / 256.0R) + ((45.0R * es6) / 1024.0R))
            c3 = ((35.0R * es6) / 3072.0R)
            Dim cosphi0 As Double = Math.Cos(Phi0)
            ' m1min = m(Phi0) and M1 = M(Phi0), the arc length from the equator to the origin
            ' latitude.
            m1min = BONN_min(cosphi0, Sin_Bonn_Origin_Lat)
            Dim M As Double = c0 * Phi0 : Dim temp_M_c1 As Double = COEFF_TIMES_BONN_SIN(c1, 2, Phi0)
            Dim temp_M_c2 As Double = COEFF_TIMES_BONN_SIN(c2, 4, Phi0)
            Dim temp_M_c3 As Double = COEFF_TIMES_BONN_SIN(c3, 6, Phi0)
            M1 = BONN_M(M, temp_M_c1, temp_M_c2, temp_M_c3)
            Dim sqrtes As Double = Math.Sqrt(1 - es2)
            'this k thing for the inverse calculations 
            Dim usek As Double = (1 - sqrtes) / (1 + sqrtes)
            Dim ksqr As Double = usek * usek
            Dim kcub As Double = ksqr * usek
            Dim kfourth As Double = kcub * usek
            a0 = 3.0R * usek / 2.0R - (27.0R * kcub) / 32.0R
            a1 = (21.0R * ksqr) / 16.0R - (55.0R * kfourth) / 32.0R
            a2 = (151.0R * kcub) / 96.0R
            a3 = (1097.0R * kfourth) / 512.0R
            ' Guards the division by sin(Phi0); this branch runs only when Phi0 is non-zero.
            If Sin_Bonn_Origin_Lat = 0.0R Then
                Bonn_am1sin = 0.0R
            Else
                Bonn_am1sin = ((Datum.Ellipsoide.a * m1min) / Sin_Bonn_Origin_Lat)
            End If
            Sinu_Max_Easting = 20027474.0R
            Sinu_Min_Easting = -20027474.0R
            Bonn_Delta_Northing = 20003932.0R
        End If
    End Sub

    ''' <summary>
    ''' Returns m = cosφ/√(1 − e²sin²φ) using the current es2.
    ''' </summary>
    Private Function BONN_min(ByVal coslat As Double, ByVal sinlat As Double) As Double
        Return coslat / Math.Sqrt(1 - es2 * sinlat * sinlat)
    End Function
    ''' <summary>
    ''' Combines the series terms with alternating signs and scales by the semi-major axis, giving
    ''' the meridian distance in linear units.
    ''' </summary>
    Private Function BONN_M(ByVal c0lat As Double, ByVal c1s2lat As Double, ByVal c2s4lat As Double, ByVal c3s6lat As Double) As Double

        Return Datum.Ellipsoide.a * (c0lat - c1s2lat + c2s4lat - c3s6lat)
    End Function
    Private Function COEFF_TIMES_BONN_SIN(ByVal coeff As Double, ByVal x As Double, ByVal latit As Double) As Double
        Return coeff * Math.Sin(x * latit)
    End Function
    ''' <summary>
    ''' Returns CInt of the comparison: −1 when x is within epsilon of v, otherwise 0, so callers'
    ''' If tests treat any non-zero result as true.
    ''' </summary>
    Private Function FLOAT_EQ(ByVal x As Double, ByVal v As Double, ByVal epsilon As Double) As Double
        Return CInt((v - epsilon < x And x < v + epsilon))
    End Function

    Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return (MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0)))
            Case 1 : Return (MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0)))
            Case 2 : Return (Format(FalseEasting, "# ### ##0"))
            Case 3 : Return (Format(FalseNorthing, "# ### ##0"))
        End Select
        Return ""
    End Function

    Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return "Latitude d'origine"
            Case 1 : Return "Longitude d'origine"
            Case 2 : Return "Faux Est"
            Case 3 : Return "Faux Nord"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Inverse Bonne: the radius from the apex gives the meridian distance M = Bonn_am1sin + M1 −
    ''' rh. Then μ = M/(a·c0) yields latitude through the footpoint series, and the angle around the
    ''' apex yields longitude.
    ''' </summary>
    Public Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
        If Phi0 = 0.0R Then Return (MyBase.XYtoLongLat(Pt)) 'conversion sinusoïdal

        Dim M As Double
        Dim iflg As Double
        'lambda = Longitude , Phi = Latitude
        Dim TempN, TempE As Double
        Dim CoslatTemp, SinLatTemp As Double

        TempN = Pt.Y - FalseNorthing    'Enlever faux Nord
        TempE = Pt.X - FalseEasting     'Enlever faux Est

        ' Converts the northing into a distance measured from the apex at y = Bonn_am1sin.
        TempN = Bonn_am1sin - TempN
        Dim rh As Double = Math.Sqrt(TempE * TempE + TempN * TempN)
        ' South of the equator the radius is negated, matching the negative Bonn_am1sin there.
        If Phi0 < 0.0R Then  'Si l'hemisphere sud
            rh = -rh
        End If

        M = Bonn_am1sin + M1 - rh ' c. 19-9 
        'now use M to solve for latitude
        Dim mu As Double = M / (Datum.Ellipsoide.a * c0)
        ' c. 19-11
        Dim M1_calc_phi_1 As Double = COEFF_TIMES_BONN_SIN(a0, 2.0R, mu)
        Dim M1_calc_phi_2 As Double = COEFF_TIMES_BONN_SIN(a1, 4.0R, mu)
        Dim M1_calc_phi_3 As Double = COEFF_TIMES_BONN_SIN(a2, 6.0R, mu)
        Dim M1_calc_phi_4 As Double = COEFF_TIMES_BONN_SIN(a3, 8.0R, mu)

        Dim phi As Double = mu + M1_calc_phi_1 + M1_calc_phi_2 + M1_calc_phi_3 + M1_calc_phi_4

        'test for the poles
        Dim Lambda As Double
        ' Within 1e-5 rad of a pole, longitude is undefined, so Lambda0 is returned.
        If FLOAT_EQ(Math.Abs(phi), 1.5707963267948966, 0.00001R) Then
            Lambda = Lambda0
        Else
            CoslatTemp = Math.Cos(phi)
            SinLatTemp = Math.Sin(phi)

            iflg = BONN_min(CoslatTemp, SinLatTemp)

            ' Sign flip keeps Atan2 measuring the angle on the correct side for southern origins.
            If Phi0 < 0.0R Then
                TempE = -TempE
                TempN = -TempN
            End If

            ' λ = Lambda0 + rh·θ/(a·m(φ)), since arc length along the parallel equals a·m·Δλ.
            Lambda = Lambda0 + (rh * Math.Atan2(TempE, TempN) / (Datum.Ellipsoide.a * iflg))
        End If

        If phi > 1.5707963267948966 Then
            phi = 1.5707963267948966
        Else
            If phi < -1.5707963267948966 Then
                phi = -1.5707963267948966
            End If
        End If


        ' Unlike Albers, longitude here is clamped rather than wrapped, e.g. 3.3 becomes π.
        If Lambda > Math.PI Then
            Lambda = Math.PI
        Else
            If Lambda < -Math.PI Then
                Lambda = -Math.PI
            End If
        End If

        Return New MyTriPoint(Lambda, phi, Pt.Z)
    End Function

    ''' <summary>
    ''' Forward Bonne: with E = a·m(φ)·Δλ/rh and rh = Bonn_am1sin + M1 − M(φ), x = rh·sinE and y =
    ''' Bonn_am1sin − rh·cosE, plus false offsets.
    ''' </summary>
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
        Dim coslat As Double = Math.Cos(LongLat.Y)
        Dim SinPhi As Double = Math.Sin(LongLat.Y)
        ' c. 19-4
        If Phi0 = 0.0R Then
            Return MyBase.LongLattoXY(LongLat) 'conversion sinusoïdal
        End If

        Dim Lambda As Double
        Dim x As Double, y As Double

        ' Wraps the longitude difference once into ±π before projecting.
        Lambda = LongLat.X - Lambda0
        If Lambda > Math.PI Then
            Lambda = Lambda - 2 * Math.PI
        End If
        If Lambda < -Math.PI Then
            Lambda = Lambda + 2 * Math.PI
        End If

        ' A point exactly at the origin latitude that also lies at a pole maps to (0, 0) without
        ' false offsets.
        If (LongLat.Y - Phi0 = 0.0R) And FLOAT_EQ(Math.Abs(LongLat.Y), 1.5707963267948966, 0.00001R) Then
            x = 0.0R
            y = 0.0R
        Else
            Dim temp_coslat_over_sqrt_es_sinlat As Double

            temp_coslat_over_sqrt_es_sinlat = BONN_min(coslat, SinPhi)

            Dim temp_M1_calc_0_mult_lat As Double, temp_M1_calc_1 As Double, temp_M1_calc_2 As Double, temp_M1_calc_3 As Double
            temp_M1_calc_0_mult_lat = c0 * LongLat.Y
            temp_M1_calc_1 = COEFF_TIMES_BONN_SIN(c1, 2.0R, LongLat.Y)
            temp_M1_calc_2 = COEFF_TIMES_BONN_SIN(c2, 4.0R, LongLat.Y)
            temp_M1_calc_3 = COEFF_TIMES_BONN_SIN(c3, 6.0R, LongLat.Y)
            Dim temp_M1 As Double

            temp_M1 = BONN_M(temp_M1_calc_0_mult_lat, temp_M1_calc_1, temp_M1_calc_2, temp_M1_calc_3)

            Dim temp_rh As Double = Bonn_am1sin + M1 - temp_M1

            Dim temp_lambda_mult_rh_over_a_temp As Double

            temp_lambda_mult_rh_over_a_temp = 0.0R

            ' When rh is zero the point sits at the apex, so E stays 0 instead of dividing by
            ' zero.
            If temp_rh <> 0.0R Then
                temp_lambda_mult_rh_over_a_temp = (Datum.Ellipsoide.a * temp_coslat_over_sqrt_es_sinlat * Lambda) / temp_rh
            End If

            x = temp_rh * Math.Sin(temp_lambda_mult_rh_over_a_temp) + FalseEasting
            y = (Bonn_am1sin - temp_rh * Math.Cos(temp_lambda_mult_rh_over_a_temp)) + FalseNorthing
        End If
        Return New MyTriPoint(x, y, LongLat.Z)
    End Function

#End Region

#Region "Serialisation"
    ''' <summary>
    ''' Copies the sinusoidal-level fields from a cloned base object into this instance, because the
    ''' base Clone returns a separate MySinusoidal rather than filling this object.
    ''' </summary>
    Private Sub SetParamBase(ByVal S As MySinusoidal)
        j = S.j
        e1 = S.e1
        e2 = S.e2
        e3 = S.e3
        e4 = S.e4
        es2 = S.es2
        es4 = S.es4
        es6 = S.es6
        Sqrt_One_MINUS_es2 = S.Sqrt_One_MINUS_es2
        One_MINUS_es2 = S.One_MINUS_es2
        c0 = S.c0
        c1 = S.c1
        c2 = S.c2
        c3 = S.c3
        a0 = S.a0
        a1 = S.a1
        a2 = S.a2
        a3 = S.a3
        m1min = S.m1min
        M1 = S.M1
        '-------------- Spécial Sinusoïdal
        Sinu_Max_Easting = S.Sinu_Max_Easting
        Sinu_Min_Easting = S.Sinu_Min_Easting
        Sinu_a = S.Sinu_a
        Sinu_f = S.Sinu_f
        Lambda0 = S.Lambda0
        Phi0 = S.Phi0
        FalseNorthing = S.FalseNorthing
        FalseEasting = S.FalseEasting
    End Sub

    Public Overrides Function CloneSansParams() As Object
        Dim New_P As IProjection = New MyBonne(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        New_P.AddParams(Parms)
        New_P.AngleUnite = AngleUnite
        New_P.Unite = Unite
        New_P.TypeCoord = TypeCoord
        Return New_P
    End Function

    Public Overrides Function Clone() As Object
        Dim Proj As New MyBonne(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        ' Base fields come via SetParamBase, then Parms and the Bonne-specific fields are copied
        ' directly, without recomputation.
        Proj.SetParamBase(CType(MyBase.Clone, MySinusoidal))
        Proj.Parms = CType(Parms.Clone, ArrayList)
        Proj.AngleUnite = AngleUnite
        Proj.Unite = Unite
        Proj.TypeCoord = TypeCoord
        '------------- Conique Ellipsoïde
        Proj.es_OVER_2 = es_OVER_2
        Proj.Bonn_Delta_Northing = Bonn_Delta_Northing
        Proj.Sin_Bonn_Origin_Lat = Sin_Bonn_Origin_Lat
        Proj.Bonn_am1sin = Bonn_am1sin
        Return Proj
    End Function

    ''' <summary>
    ''' Same pattern as Albers: defaults first, then MySerialiseur.SetValues, keyed on
    ''' MyProjectionFactory.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        Serialisation.MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Serialisation.MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

#End Region

End Class
#End Region

End Namespace
