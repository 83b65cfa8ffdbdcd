' Converts between geographic coordinates in radians and projected easting and northing on the
' datum's ellipsoid, using a series-expanded transverse Mercator. Parameters arrive as an
' ArrayList through AddParams. It feeds each item to AddParam by position and then calls
' InitialiseParametres, which derives the eccentricity terms and meridian-arc coefficients that
' LongLattoXY and XYtoLongLat read. Conversions therefore need AddParams, or Clone, which copies
' the derived fields, to run first; after a constructor alone those coefficients are still zero.
' SPHTMD, SPHSN, SPHSR and DENOM are the ellipsoid helpers that both directions share.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections

    ''' <summary>
    '''Description of MyTransverseMercator.
    ''' </summary>
    <Serializable()>
    Public Class MyTransverseMercator
        Inherits MyProjectionFactory
        Implements ISerializable
        ''' <summary>
        ''' Origin, scale and false offsets. AddParam stores the angles in radians, converted from
        ''' degrees, and these initial values stand only until AddParam overwrites them.
        ''' </summary>
        Public Lambda0 As Double = MyAngle.DegresToRadians(3)
        Public Phi0 As Double = MyAngle.DegresToRadians(46.5)
        Public Scale As Double = 1
        Public FalseNorthing As Double = 6600000
        Public FalseEasting As Double = 700000

        ''' <summary>
        ''' Coefficients of the meridian-arc series evaluated by SPHTMD. InitialiseParametres fills
        ''' them from the semi-major axis and the powers of tn.
        ''' </summary>
        Private TranMerc_ap As Double
        Private TranMerc_bp As Double
        Private TranMerc_cp As Double
        Private TranMerc_dp As Double
        Private TranMerc_ep As Double
        ''' <summary>
        ''' TranMerc_es is the squared first eccentricity 2f − f², and TranMerc_ebs is es/(1 − es).
        ''' For example, f = 0.0033528 gives es ≈ 0.0066944 and ebs ≈ 0.0067395.
        ''' </summary>
        Private TranMerc_es As Double
        Private TranMerc_ebs As Double
        ''' <summary>
        ''' tn is (a − b)/(a + b). tn2 to tn5 cache its powers so the five coefficient formulas
        ''' reuse them.
        ''' </summary>
        Private tn As Double
        Private tn2 As Double
        Private tn3 As Double
        Private tn4 As Double
        Private tn5 As Double
        ''' <summary>
        ''' These three hold results of the LongLattoXY probes in InitialiseParametres. The
        ''' constructors give the two delta fields 40000000 until those probes run.
        ''' </summary>
        Private dummy_northing As Double
        Private TranMerc_Delta_Easting As Double
        Private TranMerc_Delta_Northing As Double

        ''' <summary>
        ''' Both limits equal π/2 radians, the latitude and longitude offset at which
        ''' InitialiseParametres probes LongLattoXY.
        ''' </summary>
        Const MAX_LAT As Double = 1.5707963267948966
        Const MAX_DELTA_LONG As Double = 1.5707963267948966
        Const MIN_SCALE_FACTOR As Double = 0.3
        Const MAX_SCALE_FACTOR As Double = 3

        ''' <summary>
        ''' Parameterless constructor, also reached from the deserialization constructor. It sets no
        ''' parameters and no derived coefficients.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passes identity and datum to the base class. The datum must expose an ellipsoid before
        ''' AddParams runs, because InitialiseParametres reads Datum.Ellipsoide.
        ''' </summary>
        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, DatumID As String)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
            Libelle = "Transverse Mercator"
            Me.TranMerc_Delta_Easting = 40000000.0!
            Me.TranMerc_Delta_Northing = 40000000.0!
        End Sub

        ''' <summary>
        ''' Same as the string overload but takes the datum object itself. Clone and CloneSansParams
        ''' use this overload so the copy uses the same Datum.
        ''' </summary>
        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, Datum As IDatum)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            Libelle = "Transverse Mercator"

            Me.TranMerc_Delta_Easting = 40000000.0!
            Me.TranMerc_Delta_Northing = 40000000.0!
        End Sub

        ''' <summary>
        ''' Maps a position to a field. 0 and 1 are angles given in degrees and stored as radians (3
        ''' becomes about 0.05236), 2 is the scale, 3 the false easting and 4 the false northing;
        ''' other indexes are ignored. The derived coefficients depend only on the ellipsoid, so a
        ''' direct call leaves them valid, but it skips the Lambda0 wrap done in
        ''' InitialiseParametres.
        ''' </summary>
        Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
            Select Case Index
                Case 0
                    Lambda0 = MyAngle.DegresToRadians(CType(Value, Double))
                Case 1
                    Phi0 = MyAngle.DegresToRadians(CType(Value, Double))
                Case 2
                    Scale = CDbl(Value)
                Case 3
                    FalseEasting = CDbl(Value)
                Case 4
                    FalseNorthing = CDbl(Value)
                Case Else

            End Select
        End Sub
        ''' <summary>
        ''' Keeps a shallow copy of the list in Parms, so later edits to the caller's list do not
        ''' reach it. It then applies each item by position and derives the ellipsoid terms. A list
        ''' shorter than five leaves the remaining fields at their current values.
        ''' </summary>
        Public Overrides Sub AddParams(ByVal Value As ArrayList)
            Parms = CType(Value.Clone, ArrayList)
            For i As Integer = 0 To Parms.Count - 1
                AddParam(i, Parms(i))
            Next
            InitialiseParametres()
        End Sub

        ''' <summary>
        ''' Meridian arc length from the equator to Latitude: the ap·φ term plus alternating sine
        ''' terms in 2φ, 4φ, 6φ and 8φ. At φ = 0 every term vanishes, so the result is 0.
        ''' </summary>
        Private Function SPHTMD(ByVal Latitude As Double) As Double
            Return Me.TranMerc_ap * Latitude - Me.TranMerc_bp * Math.Sin(2 * Latitude) + Me.TranMerc_cp * _
                        Math.Sin(4 * Latitude) - Me.TranMerc_dp * Math.Sin(6 * Latitude) + Me.TranMerc_ep * Math.Sin(8 * Latitude)
        End Function

        ''' <summary>
        ''' Radius of curvature in the prime vertical, a/√(1 − es·sin²φ). At the equator it equals
        ''' a.
        ''' </summary>
        Private Function SPHSN(ByVal Latitude As Double) As Double
            Return Me.Datum.Ellipsoide.a / Math.Sqrt(1 - (Me.TranMerc_es * Math.Pow(Math.Sin(Latitude), 2)))
        End Function

        ''' <summary>
        ''' Radius of curvature in the meridian, a(1 − es)/DENOM³. At the equator it is a(1 − es),
        ''' the value XYtoLongLat divides by for its first latitude guess.
        ''' </summary>
        Private Function SPHSR(ByVal Latitude As Double) As Double
            Return (Me.Datum.Ellipsoide.a * (1 - Me.TranMerc_es) / Math.Pow(Me.DENOM(Latitude), 3))
        End Function

        Private Function DENOM(ByVal Latitude As Double) As Double
            Return Math.Sqrt(1 - (Me.TranMerc_es * Math.Pow(Math.Sin(Latitude), 2)))
        End Function

        Private Sub InitialiseParametres()
            ' The order of these steps matters: es is needed for ebs, and the tn powers are needed
            ' for the five coefficients, because each line reads results computed before it.
            Me.TranMerc_es = 2 * Me.Datum.Ellipsoide.F - (Me.Datum.Ellipsoide.F * Me.Datum.Ellipsoide.F)
            Me.TranMerc_ebs = (1 / (1 - Me.TranMerc_es)) - 1


            Me.tn = ((Me.Datum.Ellipsoide.a - Me.Datum.Ellipsoide.b) / (Me.Datum.Ellipsoide.a + Me.Datum.Ellipsoide.b))
            Me.tn2 = Me.tn * Me.tn
            Me.tn3 = Me.tn2 * Me.tn
            Me.tn4 = Me.tn3 * Me.tn
            Me.tn5 = Me.tn4 * Me.tn

            Me.TranMerc_ap = Me.Datum.Ellipsoide.a * (1 - Me.tn + 5 * (Me.tn2 - Me.tn3) / 4 + 81 * (Me.tn4 - Me.tn5) / 64)
            Me.TranMerc_bp = 3 * Me.Datum.Ellipsoide.a * (Me.tn - Me.tn2 + 7 * (Me.tn3 - Me.tn4) / 8 + 55 * Me.tn5 / 64) / 2
            Me.TranMerc_cp = 15 * Me.Datum.Ellipsoide.a * (Me.tn2 - Me.tn3 + 3 * (Me.tn4 - Me.tn5) / 4) / 16
            Me.TranMerc_dp = 35 * Me.Datum.Ellipsoide.a * (Me.tn3 - Me.tn4 + 11 * Me.tn5 / 16) / 48
            Me.TranMerc_ep = 315 * Me.Datum.Ellipsoide.a * (Me.tn4 - Me.tn5) / 512
            ' These probes call LongLattoXY, so they must come after the coefficients above are
            ' set. They also run before the Lambda0 wrap below, so they use Lambda0 exactly as
            ' AddParam set it.
            Dim a As MyTriPoint
            a = Me.LongLattoXY(New MyTriPoint(MAX_DELTA_LONG, MAX_LAT))
            Me.TranMerc_Delta_Easting = a.X
            Me.TranMerc_Delta_Northing = a.Y
            a = Me.LongLattoXY(New MyTriPoint(0, MAX_LAT))
            Me.TranMerc_Delta_Easting = a.X
            Me.dummy_northing = a.Y
            ' Moves an origin longitude above π down one full turn. For example, 4 rad becomes
            ' about −2.283, matching the range LongLattoXY keeps longitudes in.
            If Me.Lambda0 > Math.PI Then
                Me.Lambda0 -= 2 * Math.PI
            End If

        End Sub

        ''' <summary>
        ''' Returns a parameter as display text: angles as degrees-minutes-seconds via MyAngle, the
        ''' scale with six decimals, and the offsets with digit groups separated by spaces. Unknown
        ''' indexes give an empty string.
        ''' </summary>
        Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
            Select Case Index
                Case 0
                    Return MyAngle.GetStringDMSFromDegres(MyAngle.RadiansToDegres(Lambda0))
                Case 1
                    Return MyAngle.GetStringDMSFromDegres(MyAngle.RadiansToDegres(Me.Phi0))
                Case 2
                    Return Format(Me.Scale, "0.000000")
                Case 3
                    Return Format(Me.FalseEasting, "# ### ##0")
                Case 4
                    Return Format(Me.FalseNorthing, "# ### ##0")
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Label for each parameter position, using the same indexes as AddParam and
        ''' GetFormattedValueParam. Unknown indexes give an empty string.
        ''' </summary>
        Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
            Select Case Index
                Case 0
                    Return "longitude d'origine"
                Case 1
                    Return "Latitude d'origine"
                Case 2
                    Return "Facteur d'echelle"
                Case 3
                    Return "Faux Est"
                Case 4
                    Return "Faux Nord"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Inverse projection. X is the easting and Y the northing, in the units of the false
        ''' offsets. The result holds longitude in X and latitude in Y, in radians, and Z passes
        ''' through unchanged.
        ''' </summary>
        Public Overrides Function XYtoLongLat(ByVal Coordonnees As MyTriPoint) As MyTriPoint
            Dim Delta_Easting As Double
            Dim cosb As Double
            Dim dlam As Double
            Dim eta As Double
            Dim eta2 As Double
            Dim eta3 As Double
            Dim eta4 As Double
            Dim sinb As Double
            Dim t1 As Double
            Dim t2 As Double
            Dim t3 As Double
            Dim t4 As Double
            Dim t6 As Double
            Dim t7 As Double
            Dim t8 As Double
            Dim t9 As Double
            Dim tan_lat As Double
            Dim Tan2_lat As Double
            Dim Tan4_lat As Double
            Dim Latitude As Double
            Dim Longitude As Double
            Dim Merid_Abs_lat As Double
            Dim Merid_Diff As Double
            Dim Nu As Double
            Dim Rho As Double

            ' The target meridian distance is the arc at the origin latitude plus the northing
            ' offset divided by Scale. The first latitude guess divides that distance by the
            ' meridian radius at the equator.
            Merid_Abs_lat = Me.SPHTMD(Me.Phi0)
            Merid_Diff = Merid_Abs_lat + ((Coordonnees.Y - Me.FalseNorthing) / Me.Scale)
            Rho = Me.SPHSR(0)
            Latitude = Merid_Diff / Rho


            ' Five fixed passes refine the footpoint latitude, each adding the remaining arc
            ' difference divided by the local meridian radius. There is no convergence test.
            For i As Integer = 0 To 4
                Merid_Abs_lat = Me.SPHTMD(Latitude)
                Rho = Me.SPHSR(Latitude)
                Latitude = Latitude + ((Merid_Diff - Merid_Abs_lat) / Rho)
            Next

            Rho = Me.SPHSR(Latitude)
            Nu = Me.SPHSN(Latitude)
            sinb = Math.Sin(Latitude)
            cosb = Math.Cos(Latitude)
            tan_lat = Math.Tan(Latitude)
            Tan2_lat = tan_lat * tan_lat
            Tan4_lat = Tan2_lat * Tan2_lat
            ' eta2 is ebs·cos²φ. eta3, eta4 and eta hold its second, third and fourth powers,
            ' which the series terms below use.
            eta2 = (Me.TranMerc_ebs * Math.Pow(cosb, 2))
            eta3 = (eta2 * eta2)
            eta4 = (eta3 * eta2)
            eta = (eta4 * eta2)

            Delta_Easting = (Coordonnees.X - Me.FalseEasting)
            ' An easting within 0.0001 unit of the false easting counts as lying on the central
            ' meridian. The series then returns exactly the footpoint latitude and Lambda0.
            If (Math.Abs(Delta_Easting) < 0.0001) Then
                Delta_Easting = 0
            End If

            ' t1 to t4 weight the even powers of the easting offset, pulling latitude back from
            ' the footpoint as the point moves off the central meridian. Each divides by a
            ' matching even power of Scale.
            t1 = tan_lat / (2 * Rho * Nu * Math.Pow(Me.Scale, 2))
            t2 = tan_lat * (5 + 3 * Tan2_lat + eta2 - 4 * Math.Pow(eta2, 2) - 9 * Tan2_lat * eta2) / (24 * Rho * Math.Pow(Nu, 3) * Math.Pow(Me.Scale, 4))
            t3 = tan_lat * (61 + 90 * Tan2_lat + 46 * eta2 + 45 * Tan4_lat - 252 * Tan2_lat * eta2 - 3 * eta3 + 100 * eta4 - 66 * Tan2_lat * eta3 - 90 * Tan4_lat * eta2 + 88 * eta + 225 * Tan4_lat * eta3 + 84 * Tan2_lat * eta4 - 192 * Tan2_lat * eta) / (720 * Rho * Math.Pow(Nu, 5) * Math.Pow(Me.Scale, 6))
            t4 = tan_lat * (1385 + 3633 * Tan2_lat + 4095 * Tan4_lat + 1575 * Math.Pow(tan_lat, 6)) / (40320 * Rho * Math.Pow(Nu, 7) * Math.Pow(Me.Scale, 8))

            Latitude = Latitude - Math.Pow(Delta_Easting, 2) * t1 + Math.Pow(Delta_Easting, 4) * t2 - Math.Pow(Delta_Easting, 6) * t3 + Math.Pow(Delta_Easting, 8) * t4

            ' t6 to t9 weight the odd powers of the easting offset to give the longitude
            ' difference from Lambda0. With cosb in every denominator, they grow without bound
            ' near the poles.
            t6 = (1 / ((Nu * cosb) * Me.Scale))
            t7 = (1 + 2 * Tan2_lat + eta2) / (6 * Math.Pow(Nu, 3) * cosb * Math.Pow(Me.Scale, 3))
            t8 = (5 + 6 * eta2 + 28 * Tan2_lat - 3 * eta3 + 8 * Tan2_lat * eta2 + 24 * Tan4_lat - 4 * eta4 + 4 * Tan2_lat * eta3 + 24 * Tan2_lat * eta4) / (120 * Math.Pow(Nu, 5) * cosb * Math.Pow(Me.Scale, 5))
            t9 = (61 + 662 * Tan2_lat + 1320 * Tan4_lat + 720 * Math.Pow(tan_lat, 6)) / (5040 * Math.Pow(Nu, 7) * cosb * Math.Pow(Me.Scale, 7))

            dlam = Delta_Easting * t6 - Math.Pow(Delta_Easting, 3) * t7 + Math.Pow(Delta_Easting, 5) * t8 - Math.Pow(Delta_Easting, 7) * t9

            Longitude = (Me.Lambda0 + dlam)

            ' Folds a latitude past the north pole back into range and shifts the longitude by π.
            ' For example, 1.7 rad becomes π − 1.7 ≈ 1.4416, and the longitude is wrapped once if
            ' it then exceeds π.
            Do While (Latitude > 1.5707963267948966)
                Latitude = (Math.PI - (Latitude))
                Longitude = (Longitude + Math.PI)
                If (Longitude > Math.PI) Then
                    Longitude = (Longitude - 2 * Math.PI)
                End If
            Loop
            ' Same fold for the south pole: −1.7 becomes −(−1.7 + π) ≈ −1.4416.
            Do While (Latitude < -1.5707963267948966)

                Latitude = -(Latitude + Math.PI)
                Longitude = (Longitude + Math.PI)
                If (Longitude > Math.PI) Then
                    Longitude = (Longitude - 2 * Math.PI)
                End If
            Loop

            ' Last longitude adjustment: only values above 2π or below −π are shifted by one full
            ' turn.
            If (Longitude > (2 * Math.PI)) Then
                Longitude = (Longitude - 2 * Math.PI)
            End If
            If (Longitude < (-Math.PI)) Then
                Longitude = (Longitude + 2 * Math.PI)
            End If

            Return New MyTriPoint(Longitude, Latitude, Coordonnees.Z)
        End Function
        ''' <summary>
        ''' Forward projection. Longitude in X and latitude in Y, both in radians, give the easting
        ''' in X and the northing in Y; Z passes through unchanged.
        ''' </summary>
        Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
            Dim dlam As Double
            Dim cos_lat As Double
            Dim cos2_lat As Double
            Dim cos3_lat As Double
            Dim cos5_lat As Double
            Dim cos7_lat As Double
            Dim tmd As Double
            Dim sin_lat As Double
            Dim nu As Double
            Dim tan_lat As Double
            Dim tan2_lat As Double
            Dim tan3_lat As Double
            Dim tan4_lat As Double
            Dim tan5_lat As Double
            Dim tan6_lat As Double
            Dim tmd0 As Double
            Dim eta2 As Double
            Dim eta3 As Double
            Dim eta4 As Double
            Dim eta5 As Double
            Dim t1 As Double
            Dim t2 As Double
            Dim t3 As Double
            Dim t4 As Double
            Dim t5 As Double
            Dim t6 As Double
            Dim t7 As Double
            Dim t8 As Double
            Dim t9 As Double
            Dim Delta_Easting As Double
            Dim Delta_Northing As Double

            Dim Longitude As Double = LongLat.X
            ' A longitude above π moves down one turn, and the difference from Lambda0 is then
            ' kept within −π to π. For example, Lambda0 = 0.0524 and longitude −3.1 give −3.1524,
            ' which becomes 3.1308.
            If (Longitude > Math.PI) Then
                Longitude -= (2.0! * Math.PI)
            End If
            dlam = (Longitude - Me.Lambda0)
            If (dlam > Math.PI) Then
                dlam -= (2 * Math.PI)
            End If
            If (dlam < -Math.PI) Then
                dlam = (dlam + (2 * Math.PI))
            End If

            ' Differences under 2e-10 rad are set to exactly 0, so points on the central meridian
            ' get exactly the false easting.
            If (Math.Abs(dlam) < 0.0000000002) Then
                dlam = 0
            End If
            sin_lat = Math.Sin(LongLat.Y)
            cos_lat = Math.Cos(LongLat.Y)
            cos2_lat = (cos_lat * cos_lat)
            cos3_lat = (cos2_lat * cos_lat)
            cos5_lat = (cos3_lat * cos2_lat)
            cos7_lat = (cos5_lat * cos2_lat)
            tan_lat = Math.Tan(LongLat.Y)
            tan2_lat = (tan_lat * tan_lat)
            tan3_lat = (tan2_lat * tan_lat)
            tan4_lat = (tan3_lat * tan_lat)
            tan5_lat = (tan4_lat * tan_lat)
            tan6_lat = (tan5_lat * tan_lat)
            ' eta2 is ebs·cos²φ, and eta3 to eta5 are its second to fourth powers, used in the
            ' higher northing and easting terms.
            eta2 = (Me.TranMerc_ebs * cos2_lat)
            eta3 = (eta2 * eta2)
            eta4 = (eta3 * eta2)
            eta5 = (eta4 * eta2)

            nu = Me.SPHSN(LongLat.Y)
            tmd = Me.SPHTMD(LongLat.Y)
            tmd0 = Me.SPHTMD(Me.Phi0)

            ' t1 is the scaled meridian distance from the origin latitude, and t2 to t5 multiply
            ' the even powers of dlam. With dlam = 0, the northing is FalseNorthing + t1.
            t1 = ((tmd - tmd0) * Me.Scale)
            t2 = (((nu * sin_lat) * cos_lat) * Me.Scale)
            t2 = t2 / 2
            t3 = nu * sin_lat * cos3_lat * Me.Scale * (5 - tan2_lat + 9 * eta2 + 4 * eta3) / 24
            t4 = nu * sin_lat * cos5_lat * Me.Scale * (61 - 58 * tan2_lat + tan4_lat + 270 * eta2 - 330 * tan2_lat * eta2 + 445 * eta3 + 324 * eta4 - 680 * tan2_lat * eta3 + 88 * eta5 - 600 * tan2_lat * eta4 - 192 * tan2_lat * eta5) / 720
            t5 = nu * sin_lat * cos7_lat * Me.Scale * (1385 - 3111 * tan2_lat + 543 * tan4_lat - tan6_lat) / 40320
            Delta_Northing = ((Me.FalseNorthing + t1) + (Math.Pow(dlam, 2) * t2))
            Delta_Northing += (Math.Pow(dlam, 4) * t3)
            Delta_Northing += (Math.Pow(dlam, 6) * t4)
            Delta_Northing += (Math.Pow(dlam, 8) * t5)
            ' t6 to t9 multiply the odd powers of dlam, so with dlam = 0 the easting is exactly
            ' FalseEasting.
            t6 = ((nu * cos_lat) * Me.Scale)
            t7 = (((nu * cos3_lat) * Me.Scale) * (1 - tan2_lat + eta2) / 6)
            t8 = nu * cos5_lat * Me.Scale * (5 - 18 * tan2_lat + tan4_lat + 14 * eta2 - 58 * tan2_lat * eta2 + 13 * eta3 + 4 * eta4 - 64 * tan2_lat * eta3 - 24 * tan2_lat * eta4) / 120
            t9 = (((nu * cos7_lat) * Me.Scale) * (61 - (479 * tan2_lat) + (179 * tan4_lat) - tan6_lat) / 5040)

            Delta_Easting = (Me.FalseEasting + (dlam * t6) + (Math.Pow(dlam, 3) * t7) + (Math.Pow(dlam, 5) * t8) + (Math.Pow(dlam, 7) * t9))

            Return New MyTriPoint(Delta_Easting, Delta_Northing, LongLat.Z)
        End Function

        ''' <summary>
        ''' Builds a new instance on the same Datum and replays the stored Parms through AddParams,
        ''' so the derived coefficients are recomputed rather than copied.
        ''' </summary>
        Public Overrides Function CloneSansParams() As Object
            Dim p As IProjection
            p = New MyTransverseMercator(Me.ProjID, Me.PaysID, Nom, Me.TypeDeProjection, Me.Datum)
            p.AddParams(Me.Parms)
            p.AngleUnite = Me.AngleUnite
            p.Unite = Me.Unite
            p.TypeCoord = Me.TypeCoord
            Return p
        End Function
        ''' <summary>
        ''' Copies every parameter and derived field directly instead of calling AddParams, so
        ''' InitialiseParametres does not run again. Parms receives a shallow copy of the list.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim p As MyTransverseMercator
            p = New MyTransverseMercator(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
            p.Parms = CType(Me.Parms.Clone, ArrayList)
            p.AngleUnite = Me.AngleUnite
            p.Unite = Me.Unite
            p.TypeCoord = Me.TypeCoord
            p.Lambda0 = Me.Lambda0
            p.Phi0 = Me.Phi0
            p.Scale = Me.Scale
            p.FalseNorthing = Me.FalseNorthing
            p.FalseEasting = Me.FalseEasting
            p.TranMerc_ap = Me.TranMerc_ap
            p.TranMerc_bp = Me.TranMerc_bp
            p.TranMerc_cp = Me.TranMerc_cp
            p.TranMerc_dp = Me.TranMerc_dp
            p.TranMerc_ep = Me.TranMerc_ep
            p.TranMerc_es = Me.TranMerc_es
            p.TranMerc_ebs = Me.TranMerc_ebs
            p.tn = Me.tn
            p.tn2 = Me.tn2
            p.tn3 = Me.tn3
            p.tn4 = Me.tn4
            p.tn5 = Me.tn5
            p.dummy_northing = Me.dummy_northing
            p.TranMerc_Delta_Easting = Me.TranMerc_Delta_Easting
            p.TranMerc_Delta_Northing = Me.TranMerc_Delta_Northing
            Return p
        End Function

        ' ISerialisation

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe <see cref="MyTransverseMercator" /> à partir d'une version sérialisée.
        ''' </summary>
        ''' <param name="info">L'objet SerializationInfo stockant les données.</param>
        ''' <param name="context">La destination (voir <see cref="StreamingContext" />) de la sérialisation.</param>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Runs the parameterless constructor first so the field initializers apply. It then
            ' hands the SerializationInfo to MySerialiseur.SetValues, with MyProjectionFactory as
            ' the type argument.
            MyClass.New()
            MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub

        Public Overloads Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            ' Writes through MySerialiseur.GetValues with the same type and flag arguments as the
            ' restoring constructor, so saving and restoring use matching arguments.
            MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub

    End Class


End Namespace
