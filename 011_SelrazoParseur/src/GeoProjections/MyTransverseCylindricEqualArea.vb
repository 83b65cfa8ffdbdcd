' Converts between geographic coordinates in radians and planar easting/northing for a transverse
' cylindrical equal-area projection on the datum ellipsoid. AddParams copies the parameter list,
' applies it by position and then runs InitialiseParametres. That step derives eccentricity terms,
' three coefficient series and the origin meridian distance M0, then projects the pole to reset
' the northing bounds. LongLattoXY turns latitude into authalic latitude, rotates it transversely
' and measures meridian distance from M0; XYtoLongLat reverses those steps through a footpoint
' latitude. Both conversions depend on the derived fields, so AddParams must run first.
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections
<Serializable> _
  Public Class MyTransverseCylindricEqualArea
    Inherits MyProjectionFactory
    Implements Runtime.Serialization.ISerializable

    Public Lambda0 As Double = MyANGLE.DegresToRadians(3)
    Public Phi0 As Double = MyANGLE.DegresToRadians(46.5)
    Public Scale As Double = 1
    Public FalseNorthing As Double = 6600000.0
    Public FalseEasting As Double = 700000.0

    Private Const MIN_SCALE_FACTOR As Double = 0.3
    Private Const MAX_SCALE_FACTOR As Double = 3.0

    Private Tcea_Min_Easting As Double
    Private Tcea_Max_Easting As Double
    Private Tcea_Min_Northing As Double
    Private Tcea_Max_Northing As Double
    Private Sqrt_One_MINUS_es2 As Double
    Private One_MINUS_es2 As Double
    Private One_OVER_2es As Double
    Private e1 As Double
    Private e2 As Double
    Private e3 As Double
    Private e4 As Double
    Private sin_lat_90 As Double
    Private M0 As Double
    ''' <summary>
    ''' qp is the authalic q at 90°, M0 the meridian distance at Phi0, and lat holds c0·Phi0. VB
    ''' names ignore case, so the locals lat and Lat in the conversion methods shadow this field.
    ''' </summary>
    Private qp As Double
    Private lat As Double
    Private sin2lat As Double
    Private sin4lat As Double
    Private sin6lat As Double
    Private es As Double
    Private es2 As Double
    Private es4 As Double
    Private es6 As Double
    ''' <summary>
    ''' a0–a2 convert authalic latitude to geodetic latitude, b0–b3 convert rectifying latitude to
    ''' footpoint latitude, and c0–c3 give meridian distance. All are set in InitialiseParametres.
    ''' </summary>
    Private a0 As Double
    Private a1 As Double
    Private a2 As Double
    Private b0 As Double
    Private b1 As Double
    Private b2 As Double
    Private b3 As Double
    Private c0 As Double
    Private c1 As Double
    Private c2 As Double
    Private c3 As Double


    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = ("Transverse Cylindric Equal Area")
        Tcea_Min_Easting = -6398628.0
        Tcea_Max_Easting = 6398628.0
        Tcea_Min_Northing = -20003931.0
        Tcea_Max_Northing = 20003931.0
    End Sub

    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = ("Transverse Cylindric Equal Area")
        Tcea_Min_Easting = -6398628.0
        Tcea_Max_Easting = 6398628.0
        Tcea_Min_Northing = -20003931.0
        Tcea_Max_Northing = 20003931.0
    End Sub
    ''' <summary>
    ''' Index 0 is the origin longitude and index 1 the origin latitude, both in degrees and stored
    ''' as radians. Index 2 is the scale factor, 3 the false easting and 4 the false northing. Other
    ''' indices are ignored.
    ''' </summary>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 0 : Lambda0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 1 : Phi0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 2 : Scale = CDbl(Value)
            Case 3 : FalseEasting = CDbl(Value)
            Case 4 : FalseNorthing = CDbl(Value)
        End Select
    End Sub


    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
        Parms = CType(Value.Clone(), ArrayList)
        For i As Integer = 0 To Parms.Count - 1
            AddParam(i, Parms(i))
        Next
        Call InitialiseParametres()
    End Sub

    ''' <summary>
    ''' Computes (1 − e²)[sinφ/(1 − e² sin²φ) − 1/(2e)·ln((1 − x)/(1 + x))] with x = e·sinφ; sinφ =
    ''' 1 gives qp. With F = 0, es is 0, One_OVER_2es is infinite and its product with ln(1) = 0 is
    ''' NaN, so a non-zero flattening is required.
    ''' </summary>
    Private Function TCEA_Q(ByVal sinlat As Double, ByVal x As Double) As Double
        Return (One_MINUS_es2 * ((sinlat / (1.0 - es2 * sinlat * sinlat)) - One_OVER_2es * Math.Log((1.0 - x) / (1.0 + x))))
    End Function

    Private Function TCEA_COEFF_TIMES_SIN(ByVal coeff As Double, ByVal x As Double, ByVal latit As Double) As Double
        Return (coeff * Math.Sin(x * latit))
    End Function

    ''' <summary>
    ''' Returns a(c0φ − c1 sin2φ + c2 sin4φ − c3 sin6φ), given terms already multiplied as the
    ''' callers pass them.
    ''' </summary>
    Private Function TCEA_M(ByVal c0lat As Double, ByVal c1lat As Double, ByVal c2lat As Double, ByVal c3lat As Double) As Double
        Return (Datum.Ellipsoide.a * (c0lat - c1lat + c2lat - c3lat))
    End Function

    Private Function TCEA_L(ByVal Beta As Double, ByVal c0lat As Double, ByVal c1lat As Double, ByVal c2lat As Double) As Double
        Return (Beta + c0lat + c1lat + c2lat)
    End Function

    Private Sub InitialiseParametres()
        ' Set up this values relative to the ellipsoid model.
        Dim ot As Double = Math.PI / 2.0
        Dim temp As Double
        Dim s As Double
        Dim eps_es As Double
        Dim pjtcea As MyTriPoint
        Dim y0, y90 As Double

        ot = Math.Sin(ot)

        ' Only a longitude above π is wrapped, so 200° becomes −160°; values below −π stay as
        ' given.
        If (Lambda0 > Math.PI) Then Lambda0 -= 2.0 * Math.PI

        ' e² = 2F − F², treating F as the flattening. One_OVER_2es divides by its square root es.
        es2 = Datum.Ellipsoide.F * 2.0 - (Datum.Ellipsoide.F * Datum.Ellipsoide.F)
        es = Math.Sqrt(es2)
        One_MINUS_es2 = (1.0 - es2)
        Sqrt_One_MINUS_es2 = Math.Sqrt(One_MINUS_es2)
        One_OVER_2es = 1.0 / (2.0 * es)

        es4 = es2 * es2
        es6 = es4 * es2

        temp = es * ot

        qp = TCEA_Q(ot, temp)
        a0 = (es2 / 3.0) + 31.0 * es4 / 180.0 + 517 * es6 / 5040.0
        a1 = 23 * es4 / 360.0 + 251.0 * es6 / 3780
        a2 = 761.0 * es6 / 45360

        e1 = (1.0 - Sqrt_One_MINUS_es2) / (1.0 + Sqrt_One_MINUS_es2)
        e2 = e1 * e1
        e3 = e2 * e1
        e4 = e3 * e1
        b0 = 3.0 * e1 / 2.0 - 27 * e3 / 32.0
        b1 = 21.0 * e2 / 16.0 - 55.0 * e4 / 32.0
        b2 = 151.0 * e3 / 96.0
        b3 = 1097.0 * e4 / 512.0

        ' s/64 supplies the 3e⁴/64 term of c0 and s/32 the 3e⁴/32 term of c1, while eps_es is
        ' shared by c1 and c2.
        eps_es = 45.0 * es6 / 1024.0
        s = 3.0 * es4
        c0 = 1.0 - (es2 / 4.0) - (s / 64.0) - (5.0 * es6 / 256.0)
        c1 = 3.0 * es2 / 8.0 + (s / 32.0) + (eps_es)
        c2 = 15.0 * es4 / 256.0 + (eps_es)
        c3 = 35.0 * es6 / 3072.0

        ' M0 is subtracted from every forward northing and added back in the inverse.
        lat = c0 * Phi0
        sin2lat = TCEA_COEFF_TIMES_SIN(c1, 2.0, Phi0)
        sin4lat = TCEA_COEFF_TIMES_SIN(c2, 4.0, Phi0)
        sin6lat = TCEA_COEFF_TIMES_SIN(c3, 6.0, Phi0)
        M0 = TCEA_M(lat, sin2lat, sin4lat, sin6lat)

        ' Projects longitude π and latitude 90°. This must come after M0 and the series because
        ' LongLattoXY reads them. A positive pole northing takes the span 20003931.458986 below it
        ' and a negative one takes it above. Exactly 0 keeps the constructor values.
        pjtcea = LongLattoXY(New MyTriPoint(Math.PI, Math.PI / 2))
        y90 = pjtcea.Y
        If (y90 > 0.0) Then
            Tcea_Min_Northing = y90 - 20003931.458986
            Tcea_Max_Northing = y90
        Else
            If (y90 < 0.0) Then
                Tcea_Max_Northing = y90 + 20003931.458986
                Tcea_Min_Northing = y90
            End If
        End If
    End Sub

    Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
            Case 1 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0))
            Case 2 : Return Format(Scale, "0.000000")
            Case 3 : Return Format(FalseEasting, "# ### ##0")
            Case 4 : Return Format(FalseNorthing, "# ### ##0")
            Case Else : Return ""
        End Select
    End Function


    Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return "longitude d'origine"
            Case 1 : Return "Latitude d'origine"
            Case 2 : Return "Facteur d'echelle"
            Case 3 : Return "Faux Est"
            Case 4 : Return "Faux Nord"
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Removes the false origin and turns the northing into a footpoint latitude. It then takes
    ''' that latitude's authalic value, undoes the transverse rotation using the easting and
    ''' converts back to geodetic latitude. Z is copied through.
    ''' </summary>
    Public Overrides Function XYtoLongLat(ByVal Coordonnees As MyTriPoint) As MyTriPoint
        Dim X As Double = Coordonnees.X
        Dim Y As Double = Coordonnees.Y

        Dim x1 As Double
        Dim v, lat As Double
        Dim c As Double
        Dim temp As Double
        Dim con As Double
        Dim phi As Double
        Dim mlfn As Double
        Dim Lambda As Double

        Dim d2 As Double
        Dim d4 As Double
        Dim d6 As Double
        Dim d8 As Double
        ' Inverse equations
        Y -= FalseNorthing
        X -= FalseEasting
        ' Dividing by Scale undoes the scaling applied in LongLattoXY, so Scale must not be 0. phi
        ' is the first rectifying-latitude estimate, refined by the b series.
        mlfn = M0 + Y / Scale
        phi = mlfn / (Datum.Ellipsoide.a * c0)
        d2 = TCEA_COEFF_TIMES_SIN(b0, 2.0, phi)
        d4 = TCEA_COEFF_TIMES_SIN(b1, 4.0, phi)
        d6 = TCEA_COEFF_TIMES_SIN(b2, 6.0, phi)
        d8 = TCEA_COEFF_TIMES_SIN(b3, 8.0, phi)
        lat = phi + d2 + d4 + d6 + d8

        Dim sinlat As Double, sinlatx As Double, sinX, cosX As Double

        sinlat = Math.Sin(lat)
        temp = es * sinlat
        Dim qs As Double
        qs = TCEA_Q(sinlat, temp)
        ' qs/qp is the sine of the authalic latitude. The clamp keeps Asin defined when rounding
        ' pushes the ratio past ±1. sinX holds the angle itself.
        x1 = qs / qp
        If (x1 < -1.0) Then
            x1 = -1.0
        Else
            If (x1 > 1.0) Then
                x1 = 1.0
            End If
        End If

        sinX = Math.Asin(x1)

        cosX = Math.Cos(sinX)

        temp = Scale * X
        ' The clamp to ±1 keeps the next Asin defined, including near the poles where cos(lat)
        ' approaches 0.
        sinlatx = temp * cosX * Math.Sqrt(1.0 - es2 * sinlat * sinlat) / (Datum.Ellipsoide.a * Math.Cos(lat))
        If (sinlatx > 1.0) Then
            sinlatx = 1.0
        ElseIf sinlatx < -1 Then
            sinlatx = -1
        End If
        Dim beta As Double
        con = -Math.Asin(sinlatx)
        ' beta is the authalic latitude with the rotation undone. The a series then turns it into
        ' geodetic latitude v.
        beta = Math.Asin(Math.Cos(con) * Math.Sin(sinX))

        d2 = TCEA_COEFF_TIMES_SIN(a0, 2.0, beta)
        d4 = TCEA_COEFF_TIMES_SIN(a1, 4.0, beta)
        d6 = TCEA_COEFF_TIMES_SIN(a2, 6.0, beta)

        v = TCEA_L(beta, d2, d4, d6)

        Lambda = Lambda0 - Math.Atan(Math.Tan(con) / cosX)
        Return New MyTriPoint(Lambda, v, Coordonnees.Z)
    End Function
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
        Dim Easting As Double, Northing As Double
        Dim temp As Double
        Dim phi As Double
        Dim ts As Double
        Dim sinphi As Double
        Dim q As Double
        Dim omega As Double
        Dim beta As Double
        Dim cosB As Double
        Dim Easting_Term As Double, Northing_Term As Double
        Dim Term4 As Double, Term6 As Double
        Dim mlfn As Double
        Dim Lon As Double = LongLat.X
        Dim Lat As Double = LongLat.Y

        sinphi = Math.Sin(Lat)
        ' Δλ is wrapped into [−π, π]. For example, Lon = 3.5 and λ0 = −3 give 6.5, which reduces
        ' to about 0.217.
        temp = (Lon - Lambda0)
        If (temp > Math.PI) Then
            temp -= 2.0 * Math.PI
        End If
        If (temp < -Math.PI) Then
            temp += 2.0 * Math.PI
        End If
        ' At exactly 90°, q is taken as qp so omega is 1 with no rounding. Otherwise omega = q/qp
        ' is clamped before Asin.
        If (Lat = Math.PI / 2.0) Then
            q = qp
            omega = 1.0
        Else
            q = TCEA_Q(sinphi, es * sinphi)
            omega = q / qp
        End If
        If (omega > 1.0) Then
            omega = 1.0
        Else
            If (omega < -1.0) Then
                omega = -1.0
            End If
        End If
        phi = Math.Asin(omega)
        ' Rotates to the transverse latitude. As Δλ nears ±π/2, cos Δλ nears 0, so ts grows large
        ' and beta approaches ±π/2.
        ts = Math.Tan(phi) / Math.Cos(temp)
        beta = Math.Atan(ts)
        cosB = Math.Cos(beta)

        If Math.Abs(beta) - Math.PI / 2.0 > 1.0E-08 Then
            mlfn = beta
        Else
            ' Northing_Term and Easting_Term are only scratch terms of the a series here.
            Northing_Term = TCEA_COEFF_TIMES_SIN(a0, 2.0, beta)
            Easting_Term = TCEA_COEFF_TIMES_SIN(a1, 4.0, beta)
            Term4 = TCEA_COEFF_TIMES_SIN(a2, 6.0, beta)
            mlfn = TCEA_L(beta, Northing_Term, Easting_Term, Term4)
        End If

        Dim sTemp As Double = Math.Sin(mlfn)
        ' Divides a·cos(phi)·cos(mlfn)·sin Δλ by Scale·cos(beta)·√(1 − e² sin² mlfn), then adds
        ' FalseEasting.
        Easting = Datum.Ellipsoide.a * Math.Cos(phi) * Math.Cos(mlfn) * Math.Sin(temp) / (Scale * cosB * Math.Sqrt(1 - es2 * sTemp * sTemp)) + FalseEasting
        Northing_Term = c0 * mlfn
        Easting_Term = TCEA_COEFF_TIMES_SIN(c1, 2.0, mlfn)
        Term4 = TCEA_COEFF_TIMES_SIN(c2, 4.0, mlfn)
        Term6 = TCEA_COEFF_TIMES_SIN(c3, 6.0, mlfn)
        Northing = TCEA_M(Northing_Term, Easting_Term, Term4, Term6)
        ' The origin itself (Lon = λ0, Lat = Phi0) gives Δλ = 0, an easting of FalseEasting and a
        ' northing of about FalseNorthing.
        Northing = (Scale * (Northing - M0)) + FalseNorthing

        Return New MyTriPoint(Easting, Northing, LongLat.Z)
    End Function

    ''' <summary>
    ''' Replays Parms through AddParams, so every derived value is recomputed.
    ''' </summary>
    Public Overrides Function CloneSansParams() As Object
        Dim temp As IProjection = New MyTransverseCylindricEqualArea(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        temp.AddParams(Parms)
        temp.AngleUnite = AngleUnite
        temp.Unite = Unite
        temp.TypeCoord = TypeCoord
        Return CType(temp, Object)
    End Function

    ''' <summary>
    ''' Copies every parameter and cached constant without recomputing. Any new derived field needs
    ''' its own line here to be carried over.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim MyTCEA As New MyTransverseCylindricEqualArea(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        MyTCEA.Parms = CType(Parms.Clone, ArrayList)
        MyTCEA.AngleUnite = AngleUnite
        MyTCEA.Unite = Unite
        MyTCEA.TypeCoord = TypeCoord

        MyTCEA.Lambda0 = Lambda0
        MyTCEA.Phi0 = Phi0
        MyTCEA.Scale = Scale
        MyTCEA.FalseNorthing = FalseNorthing
        MyTCEA.FalseEasting = FalseEasting
        MyTCEA.Tcea_Min_Easting = Tcea_Min_Easting
        MyTCEA.Tcea_Max_Easting = Tcea_Max_Easting
        MyTCEA.Tcea_Min_Northing = Tcea_Min_Northing
        MyTCEA.Tcea_Max_Northing = Tcea_Max_Northing
        MyTCEA.Sqrt_One_MINUS_es2 = Sqrt_One_MINUS_es2
        MyTCEA.One_MINUS_es2 = One_MINUS_es2
        MyTCEA.One_OVER_2es = One_OVER_2es
        MyTCEA.e1 = e1
        MyTCEA.e2 = e2
        MyTCEA.e3 = e3
        MyTCEA.e4 = e4
        MyTCEA.sin_lat_90 = sin_lat_90
        MyTCEA.M0 = M0
        MyTCEA.qp = qp
        MyTCEA.lat = lat
        MyTCEA.sin2lat = sin2lat
        MyTCEA.sin4lat = sin4lat
        MyTCEA.sin6lat = sin6lat
        MyTCEA.es = es
        MyTCEA.es2 = es2
        MyTCEA.es4 = es4
        MyTCEA.es6 = es6
        MyTCEA.a0 = a0
        MyTCEA.a1 = a1
        MyTCEA.a2 = a2
        MyTCEA.b0 = b0
        MyTCEA.b1 = b1
        MyTCEA.b2 = b2
        MyTCEA.b3 = b3
        MyTCEA.c0 = c0
        MyTCEA.c1 = c1
        MyTCEA.c2 = c2
        MyTCEA.c3 = c3
        Return CType(MyTCEA, Object)
    End Function

#Region "Serialisation"

    ''' <summary>
    ''' Runs the parameterless constructor and then MySerialiseur.SetValues with MyProjectionFactory
    ''' as the type argument. The derived constants are not recomputed here.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub


    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        'on doit gérer les valeurs du param
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
#End Region
End Class
End Namespace
