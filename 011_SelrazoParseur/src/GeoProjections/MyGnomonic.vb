' Converts between geographic coordinates in radians and plane coordinates for a gnomonic
' projection on a sphere whose radius is derived from the datum's ellipsoid. AddParams stores a
' copy of the parameters, applies each one by position through AddParam, and then calls
' InitialiseParametres. InitialiseParametres caches the radius and the sine, cosine and absolute
' value of the origin latitude. LongLattoXY and XYtoLongLat choose a polar, equatorial or oblique
' formula from that cached absolute latitude, so both depend on that setup having run. LongLattoXY
' also clamps its output to the Gnom bounds, which only the parameterised constructors set.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation
Namespace GeoProjections
<Serializable()> Public Class MyGnomonic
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
    ''' Cached trigonometry of Phi0, set by InitialiseParametres. The absolute value selects the
    ''' polar or equatorial branch in both conversions.
    ''' </summary>
    Public Sin_Gnom_Origin_Lat As Double
    Public Cos_Gnom_Origin_Lat As Double
    Public Abs_Gnom_Origin_Lat As Double

    ''' <summary>
    ''' Clamping limits for LongLattoXY. Only the parameterised constructors set them; after the
    ''' parameterless constructor they stay 0, which collapses outputs to (0, 0) unless they are
    ''' assigned later.
    ''' </summary>
    Public Gnom_Max_Northing As Double
    Public Gnom_Min_Northing As Double
    Public Gnom_Max_Easting As Double
    Public Gnom_Min_Easting As Double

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

        Libelle = "Gnomonic"
        Gnom_Max_Northing = 16902288
        Gnom_Min_Northing = -16902288
        Gnom_Max_Easting = 20037509
        Gnom_Min_Easting = -20037509
    End Sub

    Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)

        Libelle = "Gnomonic"
        Gnom_Max_Northing = 16902288
        Gnom_Min_Northing = -16902288
        Gnom_Max_Easting = 20037509
        Gnom_Min_Easting = -20037509
    End Sub

    ''' <summary>
    ''' Index 0 is the origin longitude and 1 the origin latitude, both in decimal degrees stored as
    ''' radians; 2 and 3 are the false easting and northing. Other indexes are ignored, and the
    ''' cached trigonometry is only refreshed by InitialiseParametres.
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
        ' parameters; missing entries leave the current field values in place.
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

        ' These must be recomputed after any change to Phi0, because both conversions read these
        ' cached values and use Phi0 itself only for its sign.
        Sin_Gnom_Origin_Lat = Math.Sin(Phi0)
        Cos_Gnom_Origin_Lat = Math.Cos(Phi0)
        Abs_Gnom_Origin_Lat = Math.Abs(Phi0)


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
        tmp_y = Pt.Y - FalseNorthing
        tmp_x = Pt.X - FalseEasting

        ' rh is the plane distance from the false origin. Within EPSLN the point is taken as the
        ' projection centre, which also avoids dividing by rh below.
        Dim rh As Double = Math.Sqrt(tmp_x * tmp_x + tmp_y * tmp_y)
        Dim z As Double
        Dim temp As Double
        Dim sin_z As Double
        Dim cos_z As Double
        Dim con As Double
        Dim lam As Double
        Dim phi As Double

        If (Math.Abs(rh) <= EPSLN) Then

            phi = Phi0
            lam = Lambda0

        Else

            ' On the gnomonic plane the distance is Ra·tan of the angular distance from the
            ' centre, so atan(rh/Ra) recovers that angle z. For example, with Phi0 = 0 a point Ra
            ' north of the false origin gives z = π/4 and phi = asin(sin(π/4)) = π/4. This matches
            ' LongLattoXY's equatorial y = Ra·tan(π/4).
            z = Math.Atan(rh / Ra)
            sin_z = Math.Sin(z)
            cos_z = Math.Cos(z)
            con = tmp_y * sin_z

            phi = Math.Asin(cos_z * Sin_Gnom_Origin_Lat + con * Cos_Gnom_Origin_Lat / rh)

            ' In the polar aspect the longitude is the bearing of the offset about the false
            ' origin, with the northing negated when the origin is the north pole.
            If (Math.Abs(Abs_Gnom_Origin_Lat - MathPI_Sur_2) < EPSLN) Then
                If Phi0 >= 0 Then
                    lam = Lambda0 + Math.Atan2(tmp_x, -tmp_y)
                Else
                    lam = Lambda0 + Math.Atan2(tmp_x, tmp_y)
                End If
            Else
                ' In the oblique case the longitude comes from atan2, so the quadrant follows the
                ' signs of both terms.
                lam = Lambda0 + Math.Atan2((tmp_x * sin_z), (rh * Cos_Gnom_Origin_Lat * cos_z - con * Sin_Gnom_Origin_Lat))
            End If
        End If


        ' The longitude is not wrapped, so it can fall outside ±π when Lambda0 is non-zero.
        Return New MyTriPoint(lam, phi, Pt.Z)
    End Function

    Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint

        Dim sin_phi As Double = Math.Sin(LongLat.Y)
        Dim cos_phi As Double = Math.Cos(LongLat.Y)
        Dim delta_lambda As Double = LongLat.X - Lambda0
        Dim sin_delta_lambda As Double = Math.Sin(delta_lambda)
        Dim cos_delta_lambda As Double = Math.Cos(delta_lambda)
        ' Cosine of the angular distance from the centre; only the oblique branch uses it.
        Dim cosc As Double = (Sin_Gnom_Origin_Lat * sin_phi + Cos_Gnom_Origin_Lat * cos_phi * cos_delta_lambda)

        Dim inv_cosc As Double
        Dim inv_k As Double
        Dim x As Double
        Dim y As Double

        ' In the polar aspect the radius is Ra·cot(latitude) at bearing delta_lambda from the
        ' pole, and only the sign of x differs between the two poles.
        If (Math.Abs(Abs_Gnom_Origin_Lat - MathPI_Sur_2) < EPSLN) Then
            inv_k = Ra * (cos_phi / sin_phi)
            Dim x1 As Double = inv_k * sin_delta_lambda
            Dim h1 As Double = inv_k * cos_delta_lambda
            If Phi0 >= 0 Then
                x = x1 + FalseEasting
                y = -1 * h1 + FalseNorthing
            Else
                x = -1 * x1 + FalseEasting
                y = -1 * h1 + FalseNorthing
            End If
        ElseIf (Abs_Gnom_Origin_Lat <= EPSLN) Then
            ' In the equatorial aspect x is Ra·tan(delta) and y is Ra·tan(latitude)/cos(delta),
            ' both growing without bound as delta nears ±π/2.
            x = Ra * Math.Tan(delta_lambda) + FalseEasting
            y = Ra * Math.Tan(LongLat.Y) / cos_delta_lambda + FalseNorthing

        Else
            ' A point 90° from the centre gives cosc = 0, and Double division then yields an
            ' infinite scale; the clamps below pull infinite coordinates back to the bounds.
            inv_cosc = 1 / cosc
            inv_k = Ra * inv_cosc
            Dim tmpX As Double = inv_k * cos_phi * sin_delta_lambda
            Dim tmpY As Double = inv_k * (Cos_Gnom_Origin_Lat * sin_phi - Sin_Gnom_Origin_Lat * _
                cos_phi * cos_delta_lambda)

            x = tmpX + FalseEasting
            y = tmpY + FalseNorthing
        End If

        ' Each coordinate is clamped separately, and a NaN passes through because all its
        ' comparisons are false.
        If y > Gnom_Max_Northing Then
            y = Gnom_Max_Northing
        End If
        If y < Gnom_Min_Northing Then
            y = Gnom_Min_Northing
        End If

        If x > Gnom_Max_Easting Then
            x = Gnom_Max_Easting
        End If
        If x < Gnom_Min_Easting Then
            x = Gnom_Min_Easting
        End If


        Return New MyTriPoint(x, y, LongLat.Z)

    End Function

    ''' <summary>
    ''' Builds a fresh instance and replays Parms through AddParams, so the radius and trigonometry
    ''' are recomputed from the datum.
    ''' </summary>
    Public Overrides Function CloneSansParams() As Object
        Dim Proj As IProjection = New MyGnomonic(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
        Proj.AddParams(Me.Parms)
        Proj.AngleUnite = Me.AngleUnite
        Proj.Unite = Me.Unite
        Proj.TypeCoord = Me.TypeCoord
        Return Proj
    End Function

    Overrides Function Clone() As Object

        ' Copies cached values directly instead of calling InitialiseParametres. The bounds come
        ' from the constructor, not from this instance.
        Dim Proj As New MyGnomonic(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
        Proj.Parms = CType(Parms.Clone, ArrayList)
        Proj.AngleUnite = Me.AngleUnite
        Proj.Unite = Me.Unite
        Proj.TypeCoord = Me.TypeCoord

        Proj.Lambda0 = Lambda0
        Proj.Phi0 = Phi0
        Proj.FalseNorthing = FalseNorthing
        Proj.FalseEasting = FalseEasting

        Proj.Sin_Gnom_Origin_Lat = Sin_Gnom_Origin_Lat
        Proj.Cos_Gnom_Origin_Lat = Cos_Gnom_Origin_Lat
        Proj.Abs_Gnom_Origin_Lat = Abs_Gnom_Origin_Lat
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
