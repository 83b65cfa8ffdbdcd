' Converts between geographic coordinates in radians and plane coordinates for an azimuthal
' equidistant projection on a sphere whose radius is derived from the datum's ellipsoid. On this
' projection the plane distance from the false origin is Ra times the angular distance from the
' centre. AddParams copies the parameters, applies them by position through AddParam, and then
' calls InitialiseParametres. InitialiseParametres caches the radius and the origin-latitude
' trigonometry, and then sets the Azeq delta values, using LongLattoXY in the oblique case. Both
' conversions branch on polar, equatorial or oblique aspect from the cached absolute origin
' latitude. Only the inverse clamps latitude and wraps longitude.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation
Namespace GeoProjections
<Serializable()> Public Class MyLambertAzimuthalEquidistant
    Inherits MyProjectionFactory
    Implements ISerializable

    ''' <summary>
    ''' Field initialisers give the origin a default of 3° longitude and 46.5° latitude in radians;
    ''' AddParam overwrites these.
    ''' </summary>
    Public Lambda0 As Double = MyANGLE.DegresToRadians(3)   '0.0523598775
    Public Phi0 As Double = MyANGLE.DegresToRadians(46.5)    '0.81208559357
    Public FalseNorthing As Double = 6600000
    Public FalseEasting As Double = 700000
    ''' <summary>
    ''' Longitude offset used when InitialiseParametres probes the easting near the meridian
    ''' opposite the origin.
    ''' </summary>
    Public Const one As Double = 0.017453292519943295
    ''' <summary>
    ''' Set by InitialiseParametres according to the aspect and copied by Clone; the conversions in
    ''' this class do not read them.
    ''' </summary>
    Public Azeq_Delta_Northing As Double
    Public Azeq_Delta_Easting As Double
    ''' <summary>
    ''' Cached trigonometry of Phi0. The absolute value selects the aspect in every branch decision.
    ''' </summary>
    Public Sin_Azeq_Origin_Lat As Double
    Public Cos_Azeq_Origin_Lat As Double
    Public Abs_Azeq_Origin_Lat As Double

    ''' <summary>
    ''' Ra is the sphere radius used by both conversions; es2, es4 and es6 are the squared
    ''' eccentricity and its powers used to derive it.
    ''' </summary>
    Private Ra As Double
    Private es As Double
    Private es2 As Double
    Private es4 As Double
    Private es6 As Double

    Sub New()
    End Sub

    Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Lambert Azimuthal Equidistant"
    End Sub

    Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Lambert Azimuthal Equidistant"
    End Sub

    ''' <summary>
    ''' Index 0 is the origin longitude and 1 the origin latitude, both in decimal degrees stored as
    ''' radians; 2 and 3 are the false easting and northing. Other indexes are ignored.
    ''' </summary>
    Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 0
                Lambda0 = MyANGLE.DegresToRadians(CDbl(Value)) 'Root Longitude in dec Degree Convert to radians
            Case 1
                Phi0 = MyANGLE.DegresToRadians(CDbl(Value)) 'Parralèle Standard 1
            Case 2
                FalseEasting = CDbl(Value)
            Case 3
                FalseNorthing = CDbl(Value)
        End Select
    End Sub

    Overrides Sub AddParams(ByVal Value As ArrayList)
        ' Cloning keeps later additions or removals in the caller's list from changing the stored
        ' parameters; missing entries keep the current field values.
        Me.Parms = CType(Value.Clone, ArrayList)
        For i As Integer = 0 To Me.Parms.Count - 1
            AddParam(i, Me.Parms(i))
        Next i

        InitialiseParametres()
    End Sub

    Friend Overridable Sub InitialiseParametres()

        ' es2 = 2F − F² converts flattening to squared eccentricity, and the series then shrinks
        ' the semi-major axis to Ra, so F = 0 gives Ra = a.
        es2 = 2 * Datum.Ellipsoide.F - Datum.Ellipsoide.F * Datum.Ellipsoide.F
        es4 = es2 * es2
        es6 = es4 * es2
        Ra = Datum.Ellipsoide.a * (1 - es2 / 6 - 17 * es4 / 360 - 67 * es6 / 3024)
        ' These must be set before the oblique branch below, because its LongLattoXY call reads
        ' them.
        Sin_Azeq_Origin_Lat = Math.Sin(Phi0)
        Cos_Azeq_Origin_Lat = Math.Cos(Phi0)
        Abs_Azeq_Origin_Lat = Math.Abs(Phi0)


        ' The polar and equatorial aspects use fixed values, while an oblique origin measures the
        ' easting by projecting a point.
        If (Math.Abs(Abs_Azeq_Origin_Lat - MathPI_Sur_2) < EPSLN) Then
            Azeq_Delta_Northing = 2.001511E+07
            Azeq_Delta_Easting = 2.001511E+07
        ElseIf (Abs_Azeq_Origin_Lat >= EPSLN) Then

            Dim Pt As MyTriPoint
            ' Both branches end at the same longitude difference. For Lambda0 > 0, Lambda0 − π −
            ' one wraps to π − one inside LongLattoXY; otherwise Lambda0 + π − one gives π − one
            ' directly. The probe latitude is the mirror of the origin, −Phi0.
            If Lambda0 > 0 Then
                Pt = Me.LongLattoXY(New MyTriPoint(Lambda0 - MathPI - one, -Phi0))
                Me.Azeq_Delta_Easting = Pt.X
            Else
                Pt = Me.LongLattoXY(New MyTriPoint(Lambda0 + MathPI - one, -Phi0))
                Me.Azeq_Delta_Easting = Pt.X
            End If
            Azeq_Delta_Northing = 1.9903915E+07

        Else

            Azeq_Delta_Northing = 1.9903915E+07
            Azeq_Delta_Easting = 1.9903915E+07

        End If

    End Sub

    ''' <summary>
    ''' Angles are shown as degrees-minutes-seconds and offsets as grouped integers; unknown indexes
    ''' give an empty string.
    ''' </summary>
    Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 'Longitude d'origine
                Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
            Case 1 'Latitude d'origine
                Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0))
            Case 2 'Easting at false origin /Faux Est
                Return Format(FalseEasting, "# ### ##0")
            Case 3 'Northing at false origin/Faux Nord
                Return Format(FalseNorthing, "# ### ##0")
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Labels follow the same index order as AddParam.
    ''' </summary>
    Overrides Function GetTexteParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0
                Return "Longitude d'origine"
            Case 1
                Return "Latituide d'origine"
            Case 2
                Return "Faux Est"
            Case 3
                Return "Faux Nord"
            Case Else
                Return ""
        End Select
    End Function

    Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint

        Dim tmp_x As Double
        Dim tmp_y As Double
        Dim c As Double
        Dim cos_c As Double
        Dim sin_c As Double
        Dim Lambda As Double
        Dim Phi As Double

        tmp_y = Pt.Y - FalseNorthing
        tmp_x = Pt.X - FalseEasting
        Dim rh As Double = Math.Sqrt(tmp_x * tmp_x + tmp_y * tmp_y)

        ' A point within EPSLN of the false origin is the centre, which also avoids dividing by rh
        ' below.
        If Math.Abs(rh) <= EPSLN Then

            Phi = Phi0
            Lambda = Lambda0

        Else

            ' Distance is linear in angle here, so c = rh/Ra needs no tangent. For example, with
            ' Phi0 = 0 a point Ra·π/2 east of the false origin gives c = π/2, Phi = asin(0) = 0
            ' and Lambda = Lambda0 + atan2(Ra·π/2, 0) = Lambda0 + π/2.
            c = rh / Ra
            sin_c = Math.Sin(c)
            cos_c = Math.Cos(c)

            Dim con As Double = tmp_y * sin_c
            Phi = Math.Asin(cos_c * Sin_Azeq_Origin_Lat + con * Cos_Azeq_Origin_Lat / rh)

            ' In the polar aspect the longitude is the bearing of the offset about the false
            ' origin, with the northing negated for the north pole.
            If Math.Abs(Abs_Azeq_Origin_Lat - MathPI_Sur_2) < EPSLN Then
                If Phi0 >= 0 Then
                    Lambda = Lambda0 + Math.Atan2(tmp_x, -tmp_y)
                Else
                    Lambda = Lambda0 + Math.Atan2(tmp_x, tmp_y)
                End If
            Else
                ' tmp_y·sin_c here equals con, so this is the oblique formula, with atan2 choosing
                ' the quadrant.
                Lambda = Lambda0 + Math.Atan2(tmp_x * sin_c, rh * Cos_Azeq_Origin_Lat * cos_c _
                    - tmp_y * Sin_Azeq_Origin_Lat * sin_c)
            End If


        End If
        'On peut sortir des limites
        If (Phi > MathPI_sur_2) Then
            Phi = MathPI_sur_2
        ElseIf (Phi < -MathPI_sur_2) Then
            Phi = -MathPI_sur_2
        End If

        ' Longitude is wrapped: a result of π + 0.1 comes back as 0.1 - π.
        If (Lambda > MathPI) Then
            Lambda -= MathPI * 2
        ElseIf (Lambda < -MathPI) Then
            Lambda += MathPI * 2
        End If


        Return New MyTriPoint(Lambda, Phi, Pt.Z)

    End Function

    ''' <summary>
    ''' Distance from the false origin is Ra times the angular distance from the centre; Z is passed
    ''' through.
    ''' </summary>
    Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint

        Dim sin_phi As Double = Math.Sin(LongLat.Y)
        Dim cos_phi As Double = Math.Cos(LongLat.Y)
        Dim delta_lambda As Double = LongLat.X - Lambda0
        ' The longitude difference is wrapped into [−π, π], and exactly ±π stays unchanged; the
        ' oblique probe in InitialiseParametres relies on this wrap.
        If delta_lambda > MathPI Then
            delta_lambda -= MathPI * 2

        End If
        If delta_lambda < -MathPI Then
            delta_lambda += MathPI * 2
        End If

        Dim sin_delta_lambda As Double = Math.Sin(delta_lambda)
        Dim cos_delta_lambda As Double = Math.Cos(delta_lambda)

        Dim c As Double
        Dim g As Double
        Dim dtmp As Double
        Dim tmp As Double
        Dim y, x As Double
        Dim cosc As Double

        ' In the polar aspect the radius is Ra times the colatitude from the origin pole: Ra·(π/2
        ' − latitude) in the north, or Ra·(π/2 + latitude) in the south. The sign of y flips
        ' between the two.
        If (Math.Abs(Abs_Azeq_Origin_Lat - MathPI_Sur_2) < EPSLN) Then

            If Phi0 >= 0.0 Then

                dtmp = Ra * (MathPI_Sur_2 - LongLat.Y)
                Dim x1 As Double = dtmp * sin_delta_lambda
                Dim h1 As Double = dtmp * cos_delta_lambda
                x = x1 + FalseEasting
                y = -1 * h1 + FalseNorthing

            Else
                dtmp = Ra * (MathPI_Sur_2 + LongLat.Y)
                Dim x1 As Double = dtmp * sin_delta_lambda
                Dim h1 As Double = dtmp * cos_delta_lambda
                x = x1 + FalseEasting
                y = h1 + FalseNorthing

            End If

        ElseIf (Abs_Azeq_Origin_Lat <= EPSLN) Then
            ' With the centre on the equator, cos(latitude)·cos(delta) is the cosine of the
            ' angular distance c.
            cosc = cos_phi * cos_delta_lambda
            ' When cosc is within 1e-14 of 1 the point is the centre itself and maps to the false
            ' origin, which avoids 0/0 in c / sin(c).
            If Math.Abs(Math.Abs(cosc) - 1) < 0.00000000000001 Then ' EPSLN=1.0E-10
                If cosc >= 0 Then
                    x = FalseEasting
                    y = FalseNorthing
                End If
            Else
                c = Math.Acos(cosc)
                ' g = c / sin(c) rescales the unit-sphere direction so the distance becomes Ra·c.
                ' For example, latitude 0 and delta π/2 give cosc = 0, c = π/2 and g = π/2, so x =
                ' FalseEasting + Ra·π/2 and y = FalseNorthing.
                g = c / Math.Sin(c)
                tmp = Ra * g
                x = tmp * cos_phi * sin_delta_lambda + FalseEasting
                y = tmp * sin_phi + FalseNorthing
            End If

        Else

            ' This is the general cosine of the angular distance from an oblique centre, followed
            ' by the same centre test and scaling as the equatorial branch.
            cosc = Sin_Azeq_Origin_Lat * sin_phi + Cos_Azeq_Origin_Lat * cos_phi * cos_delta_lambda
            If Math.Abs(Math.Abs(cosc) - 1) < 0.00000000000001 Then ' EPSLN=1.0E-10
                If cosc >= 0 Then
                    x = FalseEasting
                    y = FalseNorthing
                End If
            Else
                c = Math.Acos(cosc)
                g = c / Math.Sin(c)
                tmp = Ra * g

                x = tmp * cos_phi * sin_delta_lambda + FalseEasting
                y = tmp * (Cos_Azeq_Origin_Lat * sin_phi - Sin_Azeq_Origin_Lat * _
                    cos_phi * cos_delta_lambda) + FalseNorthing
            End If

        End If


        Return New MyTriPoint(x, y, LongLat.Z)
    End Function

    Public Overrides Function CloneSansParams() As Object
        ' Builds a fresh instance and replays Parms through AddParams, so the radius, trigonometry
        ' and delta values are recomputed from the datum.
        Dim Proj As IProjection = New MyLambertAzimuthalEquidistant(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
        Proj.AddParams(Me.Parms)
        Proj.AngleUnite = Me.AngleUnite
        Proj.Unite = Me.Unite
        Proj.TypeCoord = Me.TypeCoord
        Return Proj
    End Function


    Overrides Function Clone() As Object

        ' Copies every cached field directly instead of calling InitialiseParametres.
        Dim Proj As New MyLambertAzimuthalEquidistant(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
        Proj.Parms = CType(Parms.Clone, ArrayList)
        Proj.AngleUnite = Me.AngleUnite
        Proj.Unite = Me.Unite
        Proj.TypeCoord = Me.TypeCoord
        Proj.Lambda0 = Lambda0
        Proj.Phi0 = Phi0
        Proj.FalseNorthing = FalseNorthing
        Proj.FalseEasting = FalseEasting
        Proj.Azeq_Delta_Northing = Azeq_Delta_Northing
        Proj.Azeq_Delta_Easting = Azeq_Delta_Easting
        Proj.Sin_Azeq_Origin_Lat = Sin_Azeq_Origin_Lat
        Proj.Cos_Azeq_Origin_Lat = Cos_Azeq_Origin_Lat
        Proj.Abs_Azeq_Origin_Lat = Abs_Azeq_Origin_Lat
        Proj.Ra = Ra
        Proj.es = es
        Proj.es2 = es2
        Proj.es4 = es4
        Proj.es6 = es6
        Return Proj

    End Function

    'Special constructor for deserialization
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        ' MySerialiseur reads the field values from the SerializationInfo; InitialiseParametres is
        ' not called here.
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

    ''' <summary>
    ''' Shadows hides the base member of the same name while implementing
    ''' ISerializable.GetObjectData through MySerialiseur.
    ''' </summary>
    Public Shadows Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub


End Class
End Namespace
