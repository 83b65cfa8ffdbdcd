' Projects geographic coordinates with an oblique Mercator projection whose central line is set by
' two points, (Phi1, Lambda1) and (Phi2, Lambda2), on the ellipsoid of the inherited Datum.
' AddParams stores the parameter list, applies each entry by position through AddParam, then calls
' InitialiseParametres. That method derives every private constant the two transforms read,
' including the origin longitude Lambda0, so it must have run on the current parameters before
' LongLattoXY or XYtoLongLat is used. Both transforms hold longitude in X and latitude in Y, in
' radians, and copy Z unchanged. Clone copies the derived state directly, whereas CloneSansParams
' rebuilds it from the stored list.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.Serialisation


Namespace GeoProjections
<Serializable()> _
Public Class MyObliqueMercator
    Inherits MyProjectionFactory
    Implements ISerializable

    ''' <summary>
    ''' InitialiseParametres recomputes Lambda0 from the two central-line points, so this starting
    ''' value only holds until AddParams runs; AddParam has no index for it.
    ''' </summary>
    Public Lambda0 As Double = GeoProjections.MyANGLE.DegresToRadians(3.0)
    Public Phi0 As Double = GeoProjections.MyANGLE.DegresToRadians(46.5)

    Public Lambda1 As Double = GeoProjections.MyANGLE.DegresToRadians(3.0)
    Public Lambda2 As Double = GeoProjections.MyANGLE.DegresToRadians(3.0)
    Public Phi1 As Double = GeoProjections.MyANGLE.DegresToRadians(44.0)
    Public Phi2 As Double = GeoProjections.MyANGLE.DegresToRadians(49.0)

    ''' <summary>
    ''' The false offsets are in the same linear units as Datum.Ellipsoide.a, since they are added
    ''' to values scaled by it.
    ''' </summary>
    Public FalseNorthing As Double = 6600000.0
    Public FalseEasting As Double = 700000.0
    ''' <summary>
    ''' scale multiplies OMERC_A and so every projected distance; AddParam has no index for it, so
    ''' it keeps this value unless the field is set directly.
    ''' </summary>
    Public scale As Double = 1

    Private inv_f As Double
    Private es2 As Double
    Private one_MINUS_es2 As Double
    Private es As Double
    Private es_OVER_2 As Double
    Private cos_olat As Double
    Private cos_olat2 As Double
    Private sin_olat As Double
    Private sin_olat2 As Double
    Private es2_sin_olat2 As Double
    ''' <summary>
    ''' t0, t1 and t2 are OMERC_t evaluated at the origin latitude and at the two central-line
    ''' latitudes.
    ''' </summary>
    Private t0, t1, t2 As Double
    Private D As Double
    Private D2 As Double
    Private D2_MINUS_1 As Double
    Private sqrt_D2_MINUS_1 As Double
    Private H As Double
    Private L As Double
    Private LH As Double
    Private E2 As Double
    Private F As Double
    Private G As Double
    Private J As Double
    Private P As Double
    Private dlon As Double
    Private OMERC_A As Double
    Private OMERC_B As Double
    Private OMerc_E As Double
    Private A_OVER_B As Double
    Private B_OVER_A As Double
    Private OMerc_gamma As Double
    Private Cos_gamma As Double
    Private Sin_gamma As Double
    Private OMerc_azimuth As Double
    Private Cos_azimuth As Double
    Private Sin_azimuth As Double
    Private OMerc_u As Double

    Public Sub New()
        MyBase.New()

    End Sub

    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As GeoProjections.MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Mercator Oblique"
    End Sub
    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As GeoProjections.MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Mercator Oblique"
    End Sub

    ''' <summary>
    ''' Index follows the order of the stored list: 0 origin latitude, 1 and 2 the first point's
    ''' longitude and latitude, 3 and 4 the second point's, 5 and 6 false easting and northing.
    ''' Angles arrive in degrees and are stored in radians; other indices are ignored.
    ''' </summary>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 0 : Me.Phi0 = GeoProjections.MyANGLE.DegresToRadians(CType(Value, Double))
            Case 1 : Me.Lambda1 = GeoProjections.MyANGLE.DegresToRadians(CType(Value, Double))
            Case 2 : Me.Phi1 = GeoProjections.MyANGLE.DegresToRadians(CType(Value, Double))
            Case 3 : Me.Lambda2 = GeoProjections.MyANGLE.DegresToRadians(CType(Value, Double))
            Case 4 : Me.Phi2 = GeoProjections.MyANGLE.DegresToRadians(CType(Value, Double))
            Case 5 : Me.FalseEasting = CType(Value, Double)
            Case 6 : Me.FalseNorthing = CType(Value, Double)
        End Select
    End Sub
    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
        ' The list is copied so later changes to the caller's ArrayList do not alter Parms; the
        ' copy is shallow, and Value must not be Nothing.
        Me.Parms = CType(Value.Clone, ArrayList)
        For i As Integer = 0 To Me.Parms.Count - 1
            AddParam(i, Me.Parms(i))
        Next
        ' Runs only after every parameter is applied, because each derived constant depends on
        ' several parameters at once.
        Me.InitialiseParametres()
    End Sub

    Private Sub InitialiseParametres()
        ' Eccentricity squared from flattening, e² = 2f − f²; for f = 0.0033528 this gives about
        ' 0.0066944.
        es2 = 2.0 * Datum.Ellipsoide.F - Datum.Ellipsoide.F * Datum.Ellipsoide.F
        es = Math.Sqrt(es2)
        one_MINUS_es2 = 1.0 - es2
        es_OVER_2 = es / 2.0

        cos_olat = Math.Cos(Phi0)
        cos_olat2 = cos_olat * cos_olat

        sin_olat = Math.Sin(Phi0)
        sin_olat2 = sin_olat * sin_olat
        es2_sin_olat2 = es2 * sin_olat2

        ' B, A and t0 set the conformal scaling used by both transforms; A carries the semi-major
        ' axis and scale, so it has linear units.
        OMERC_B = Math.Sqrt(1.0 + (es2 * cos_olat2 * cos_olat2) / one_MINUS_es2)
        OMERC_A = Datum.Ellipsoide.a * OMERC_B * scale * Math.Sqrt(one_MINUS_es2) / (1.0 - es2_sin_olat2)
        A_OVER_B = OMERC_A / OMERC_B
        B_OVER_A = OMERC_B / OMERC_A
        t0 = OMERC_t(Phi0, es * sin_olat, es_OVER_2)
        t1 = OMERC_t(Phi1, es * Math.Sin(Phi1), es_OVER_2)
        t2 = OMERC_t(Phi2, es * Math.Sin(Phi2), es_OVER_2)

        ' At Phi0 = 0, B = 1/√(1 − e²) and D is exactly 1 in exact arithmetic, so rounding alone
        ' can push D² below 1; the clamp keeps the square root below from returning NaN.
        D = OMERC_B * Math.Sqrt(one_MINUS_es2) / (cos_olat * Math.Sqrt(1.0 - es2_sin_olat2))
        D2 = D * D

        If D2 < 1.0 Then
            D2 = 1.0
        End If

        D2_MINUS_1 = D2 - 1.0
        sqrt_D2_MINUS_1 = Math.Sqrt(D2_MINUS_1)

        ' When D² − 1 is essentially zero the root term is dropped; otherwise its sign follows the
        ' hemisphere of Phi0, as OMerc_u does further down.
        If D2_MINUS_1 > 1.0E-10 Then
            If Phi0 >= 0.0 Then
                OMerc_E = (D + sqrt_D2_MINUS_1) * Math.Pow(t0, OMERC_B)
            Else
                OMerc_E = (D - sqrt_D2_MINUS_1) * Math.Pow(t0, OMERC_B)
            End If
        Else
            OMerc_E = D * Math.Pow(t0, OMERC_B)
        End If

        ' H and L are t1 and t2 raised to the power B; F, G, J and P combine them with E to place
        ' the central line.
        H = Math.Pow(t1, OMERC_B)
        L = Math.Pow(t2, OMERC_B)
        F = OMerc_E / H
        G = (F - 1.0 / F) / 2.0
        E2 = OMerc_E * OMerc_E
        LH = L * H
        J = (E2 - LH) / (E2 + LH)
        P = (L - H) / (L + H)

        ' Lambda2 is shifted by a full turn when the two longitudes are more than π apart, so the
        ' line takes the short way across ±π. For example, Lambda1 = 179° and Lambda2 = −179° give
        ' dlon = 358°, so Lambda2 becomes 181° and dlon becomes −2°. The shift stays in the field
        ' and so reaches Clone and GetFormattedValueParam.
        dlon = Lambda1 - Lambda2
        If dlon < -Math.PI Then
            Lambda2 -= 2.0 * Math.PI

        End If
        If dlon > Math.PI Then
            Lambda2 += 2.0 * Math.PI
        End If
        dlon = Lambda1 - Lambda2
        ' The origin longitude is derived here and overwrites any earlier Lambda0; gamma and the
        ' azimuth of the central line then follow from it.
        Lambda0 = (Lambda1 + Lambda2) / 2.0 - Math.Atan(J * Math.Tan(OMERC_B * dlon / 2.0) / P) / OMERC_B
        dlon = Lambda1 - Lambda0
        OMerc_gamma = Math.Atan(Math.Sin(OMERC_B * dlon) / G)
        Cos_gamma = Math.Cos(OMerc_gamma)
        Sin_gamma = Math.Sin(OMerc_gamma)
        OMerc_azimuth = Math.Asin(D * Sin_gamma)
        Cos_azimuth = Math.Cos(OMerc_azimuth)
        Sin_azimuth = Math.Sin(OMerc_azimuth)

        ' OMerc_u is subtracted in LongLattoXY and added back in XYtoLongLat, so the false origin
        ' refers to this shifted point; its sign follows the hemisphere of Phi0.
        If Phi0 >= 0.0 Then
            OMerc_u = A_OVER_B * Math.Atan(sqrt_D2_MINUS_1 / Cos_azimuth)
        Else
            OMerc_u = (-A_OVER_B) * Math.Atan(sqrt_D2_MINUS_1 / Cos_azimuth)
        End If
    End Sub

    ''' <summary>
    ''' Returns tan(π/4 − φ/2) divided by ((1 − e·sinφ)/(1 + e·sinφ))^(e/2), with e·sinφ and e/2
    ''' precomputed by callers. The result is 1 at the equator and falls toward 0 as φ nears π/2.
    ''' </summary>
    Private Function OMERC_t(ByVal lat As Double, ByVal e_sinlat As Double, ByVal e_over_2 As Double) As Double
        Return (Math.Tan((Math.PI / 4.0) - lat / 2.0)) / Math.Pow((1.0 - e_sinlat) / (1.0 + e_sinlat), e_over_2)
    End Function


    ''' <summary>
    ''' Indices 0–6 match AddParam and GetTexteParam, and angles are shown as degree strings. The
    ''' distance format groups digits by three, so 6600000 becomes "6 600 000". Index 7 shows scale
    ''' with six decimals; other indices give an empty string.
    ''' </summary>
    Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return GeoProjections.MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0))
            Case 1 : Return GeoProjections.MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda1))
            Case 2 : Return GeoProjections.MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi1))
            Case 3 : Return GeoProjections.MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda2))
            Case 4 : Return GeoProjections.MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi2))
            Case 5 : Return Format(Me.FalseEasting, "# ### ##0")
            Case 6 : Return Format(Me.FalseNorthing, "# ### ##0")
            Case 7 : Return Format(Me.scale, "0.000000")
        End Select
        Return ""
    End Function

    Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return "Latitude d'origine"
            Case 1 : Return "Longitude 1"
            Case 2 : Return "Latitude 1"
            Case 3 : Return "Longitude 2"
            Case 4 : Return "Latitude 2"
            Case 5 : Return "Faux Est"
            Case 6 : Return "Faux Nord"
            Case 7 : Return "Facteur d'échelle"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Inverts LongLattoXY: it removes the false origin, rotates back by the central-line azimuth
    ''' into (v, ts) and restores OMerc_u. It then solves for latitude by iteration and for
    ''' longitude directly.
    ''' </summary>
    Public Overrides Function XYtoLongLat(ByVal Pt As MyTripoint) As MyTripoint

        Dim tphi As Double = 0.0
        Dim du As Double
        Dim s As Double
        Dim dv As Double
        Dim p As Double
        Dim v As Double
        Dim ts As Double
        Dim con As Double
        Dim ce As Double
        Dim flag As Double
        Dim cs As Double
        ' flag holds the previous latitude estimate during iteration and is then reused for the
        ' longitude; starting it at 0 makes the first loop test compare against the equator.
        flag = 0
        dv = Pt.Y - FalseNorthing
        du = Pt.X - FalseEasting
        v = du * Cos_azimuth - dv * Sin_azimuth
        ts = dv * Cos_azimuth + du * Sin_azimuth
        ts += OMerc_u
        Dim q As Double = Math.Exp(((-1) * v * B_OVER_A))
        Dim temp As Double = 1.0 / q
        s = 0.5 * (q - temp)
        p = 0.5 * (q + temp)
        ce = ts * B_OVER_A
        Dim sce As Double = Math.Sin(ce)
        v = (sce * Cos_gamma + s * Sin_gamma) / p
        ' When |V| is within 1e-10 of 1 the point is a pole: latitude becomes ±π/2 and longitude
        ' is fixed to Lambda0.
        If (Math.Abs(Math.Abs(v) - 1.0) < 0.0000000001) Then
            If (v > 0.0) Then
                con = Math.PI / 2.0
            Else
                con = -Math.PI / 2.0
            End If
            flag = Lambda0
        Else
            ' t is recovered from E and V, then latitude is refined by fixed-point iteration; the
            ' loop stops only when successive estimates differ by at most 1e-10 rad.
            ts = Math.Pow((OMerc_E / Math.Sqrt((1.0 + v) / (1.0 - v))), (1.0 / OMERC_B))
            tphi = Math.PI / 2.0 - 2.0 * Math.Atan(ts)
            While (Math.Abs(tphi - flag) > 0.0000000001)
                flag = tphi
                cs = es * Math.Sin(tphi)
                tphi = Math.PI / 2.0 - 2.0 * Math.Atan(ts * (Math.Pow(((1.0 - cs) / (1.0 + cs)), es_OVER_2)))
            End While
            con = tphi
            flag = Lambda0 - Math.Atan2((s * Cos_gamma - sce * Sin_gamma), Math.Cos(ce)) / OMERC_B
            ' One full turn at most brings the longitude back into [−π, π].
            If flag > Math.PI Then flag -= 2.0 * Math.PI
            If flag < -Math.PI Then flag += 2.0 * Math.PI
        End If
        Return New MyTripoint(flag, con, Pt.Z)
    End Function
    ''' <summary>
    ''' Forward transform: longitude and latitude in radians give x and y in the units of the
    ''' ellipsoid axis, plus the false offsets; Z is copied.
    ''' </summary>
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTripoint) As MyTripoint
        Dim toy As Double = 0.0
        Dim tox As Double = 0.0
        Dim dlon As Double
        Dim ts As Double
        Dim s As Double
        Dim temp As Double
        Dim p As Double
        Dim v As Double
        Dim u As Double
        Dim cs As Double
        Dim slat As Double
        Dim cu As Double
        ' Longitude relative to the derived origin, wrapped once into [−π, π].
        dlon = LongLat.X - Lambda0
        If dlon > Math.PI Then dlon -= 2.0 * Math.PI
        If dlon < -Math.PI Then dlon += 2.0 * Math.PI
        ' Points more than 1e-6 rad from a pole use the general formulas. Poles take the branch
        ' below, because there t tends to 0 and E/t^B grows without bound.
        If (Math.Abs(Math.Abs(LongLat.Y) - Math.PI / 2.0) > 0.000001) Then
            ts = OMERC_t(LongLat.Y, es * Math.Sin(LongLat.Y), es_OVER_2)
            slat = OMerc_E / Math.Pow(ts, OMERC_B)
            temp = 1.0 / slat
            s = 0.5 * (slat - temp)
            p = 0.5 * (slat + temp)
            u = OMERC_B * dlon
            cs = Math.Sin(u)
            v = (-cs * Cos_gamma + s * Sin_gamma) / p

            If (Math.Abs(Math.Abs(v) - 1.0) < 0.000001) Then

            Else
                ' tox lies across the central line, (A/B)·ln((1 − V)/(1 + V))/2, and toy runs
                ' along it. When cos(B·dlon) is near zero a linear form replaces the division by
                ' it.
                tox = A_OVER_B * Math.Log((1.0 - v) / (1.0 + v)) / 2.0
                cu = Math.Cos(u)
                If (Math.Abs(cu) < 0.000001) Then
                    toy = OMERC_A * u
                Else
                    toy = A_OVER_B * Math.Atan((s * Cos_gamma + cs * Sin_gamma) / cu)
                End If
            End If
        Else
            If (LongLat.Y > 0.0) Then
                tox = A_OVER_B * Math.Log((Math.Tan(Math.PI / 4.0 - OMerc_gamma / 2.0)))
            Else
                tox = A_OVER_B * Math.Log(Math.Tan(Math.PI / 4.0 + OMerc_gamma / 2.0))
            End If
            toy = A_OVER_B * LongLat.Y
        End If
        ' Shift by OMerc_u, rotate by the azimuth into grid axes, then add the false origin;
        ' XYtoLongLat undoes these steps in reverse order.
        toy -= OMerc_u
        Dim x As Double = FalseEasting + tox * Cos_azimuth + toy * Sin_azimuth
        Dim y As Double = FalseNorthing + toy * Cos_azimuth - tox * Sin_azimuth
        Return New MyTripoint(x, y, LongLat.Z)
    End Function

    ''' <summary>
    ''' Rebuilds the copy from the stored Parms through AddParams, so every derived value is
    ''' recomputed. Fields not held in Parms, such as scale, take their defaults, and Parms must not
    ''' be Nothing.
    ''' </summary>
    Public Overrides Function CloneSansParams() As Object
        Dim P As IProjection = New MyObliqueMercator(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
        P.AddParams(Me.Parms)
        P.AngleUnite = Me.AngleUnite
        P.Unite = Me.Unite
        P.TypeCoord = Me.TypeCoord
        Return P
    End Function

    ''' <summary>
    ''' Copies the parameters and all derived constants field by field without recomputing them, so
    ''' the copy matches this instance even if fields changed after AddParams.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim P As New MyObliqueMercator(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
        P.Parms = CType(Me.Parms.Clone, ArrayList)
        P.AngleUnite = Me.AngleUnite
        P.Unite = Me.Unite
        P.TypeCoord = Me.TypeCoord

        P.Lambda0 = Me.Lambda0
        P.Phi0 = Me.Phi0
        P.Phi1 = Me.Phi1
        P.Phi2 = Me.Phi2
        P.Lambda1 = Me.Lambda1
        P.Lambda2 = Me.Lambda2
        P.scale = Me.scale
        P.FalseNorthing = Me.FalseNorthing
        P.FalseEasting = Me.FalseEasting

        P.inv_f = Me.inv_f
        P.es2 = Me.es2
        P.one_MINUS_es2 = Me.one_MINUS_es2
        P.es = Me.es
        P.es_OVER_2 = Me.es_OVER_2
        P.cos_olat = Me.cos_olat
        P.cos_olat2 = Me.cos_olat2

        P.sin_olat = Me.sin_olat
        P.sin_olat2 = Me.sin_olat2
        P.es2_sin_olat2 = Me.es2_sin_olat2
        P.t0 = Me.t0
        P.t1 = Me.t1
        P.t2 = Me.t2

        P.D = Me.D
        P.D2 = Me.D2
        P.D2_MINUS_1 = Me.D2_MINUS_1
        P.sqrt_D2_MINUS_1 = Me.sqrt_D2_MINUS_1
        P.H = Me.H
        P.L = Me.L
        P.LH = Me.LH
        P.E2 = Me.E2
        P.F = Me.F
        P.G = Me.G
        P.J = Me.J
        P.P = Me.P
        P.dlon = Me.dlon
        P.OMERC_A = Me.OMERC_A
        P.OMERC_B = Me.OMERC_B
        P.OMerc_E = Me.OMerc_E
        P.A_OVER_B = Me.A_OVER_B
        P.B_OVER_A = Me.B_OVER_A
        P.OMerc_gamma = Me.OMerc_gamma
        P.Cos_gamma = Me.Cos_gamma

        P.Sin_gamma = Me.Sin_gamma
        P.OMerc_azimuth = Me.OMerc_azimuth
        P.Cos_azimuth = Me.Cos_azimuth
        P.Sin_azimuth = Me.Sin_azimuth
        P.OMerc_u = Me.OMerc_u
        Return P

    End Function

    ''' <summary>
    ''' Runs the parameterless constructor first, then restores values through MySerialiseur with
    ''' the same type and flags that GetObjectData uses.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

End Class
End Namespace
