' Projects between longitude/latitude in radians and metric easting/northing with an ellipsoidal
' cylindrical equal-area formula, and provides the parameter handling the projection base type
' expects. Parameters arrive as an ArrayList through AddParams. AddParams applies each entry by
' position through AddParam, then calls InitialiseParametres. That step caches the eccentricity
' powers, series coefficients and scale factor that LongLattoXY and XYtoLongLat read, so neither
' transform gives meaningful results before AddParams has run. Clone copies those cached values
' directly, while CloneSansParams rebuilds them by replaying the stored parameter list.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation


Namespace GeoProjections
    ''' <summary>
    ''' Projection Cylindrical Equal Area.
    ''' </summary>
    <Serializable()> _
    Public Class MyCylindricEqualArea
        Inherits MyProjectionFactory
        Implements ISerializable


        ''' <summary>
        ''' Defaults are held in radians (converted from degrees here) and in metres; AddParam
        ''' overwrites them and also converts angles from degrees.
        ''' </summary>
        Public Lambda0 As Double = MyANGLE.DegresToRadians(3)
        Public Phi0 As Double = MyANGLE.DegresToRadians(46.5)
        Public FalseNorthing As Double = 6600000.0
        Public FalseEasting As Double = 700000.0



        ''' <summary>
        ''' Equals π/180 radians. InitialiseParametres adds or removes it next to the antimeridian
        ''' longitude when it probes the easting limits.
        ''' </summary>
        Public Const one As Double = 0.017453292519943295

        ''' <summary>
        ''' Field-initialised limits. The two parameterised constructors replace them, and
        ''' InitialiseParametres recomputes all three by projecting points through LongLattoXY.
        ''' </summary>
        Public Cyeq_Delta_Northing As Double = 8451144.0
        Public Cyeq_Max_Easting As Double = 16902288.0
        Public Cyeq_Min_Easting As Double = -16902288.0

        ''' <summary>
        ''' Cached by InitialiseParametres. c0, c1 and c2 are the series coefficients that turn
        ''' authalic latitude back into geodetic latitude, es and its even powers come from the
        ''' flattening, and k0 is the scale factor at Phi0.
        ''' </summary>
        Private c0 As Double
        Private c1 As Double
        Private c2 As Double
        Private Sin_Cyeq_Origin_Lat As Double
        Private Cyeq_a_k0 As Double
        Private k0 As Double
        Private two_k0 As Double
        Private es As Double
        Private es2 As Double
        Private es4 As Double
        Private es6 As Double

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Initialise les paramètres de la projection.
        ''' </summary>
        ''' <remarks>Appeler cette méthode lors de l'initialisation</remarks>
        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
            Me.Libelle = "Cylindric Equal Area"

            ' Provisional bounds only; AddParams later overwrites all three through
            ' InitialiseParametres.
            Me.Cyeq_Max_Easting = 20037509.0
            Me.Cyeq_Min_Easting = -20037509.0
            Me.Cyeq_Delta_Northing = 6363886.0
        End Sub


        ''' <summary>
        ''' Construit une projection à partir du Datum.
        ''' </summary>
        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            Me.Libelle = "Cylindric Equal Area"

            Me.Cyeq_Max_Easting = 20037509.0
            Me.Cyeq_Min_Easting = -20037509.0
            Me.Cyeq_Delta_Northing = 6363886.0
        End Sub

        Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
            ' Position in the list decides meaning: 0 is origin longitude and 1 is origin
            ' latitude, both in degrees; 2 is false easting and 3 is false northing, in metres.
            ' Any other index is ignored. CDbl throws if a value cannot be converted.
            Select Case Index
                Case 0
                    Me.Lambda0 = MyANGLE.DegresToRadians(CDbl(Value))
                Case 1
                    Me.Phi0 = MyANGLE.DegresToRadians(CDbl(Value))
                Case 2
                    Me.FalseEasting = CDbl(Value)
                Case 3
                    Me.FalseNorthing = CDbl(Value)
            End Select
        End Sub

        Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
            ' The list is cloned first so later changes to the caller's list leave Parms alone.
            ' InitialiseParametres must run last because it reads every value AddParam just set.
            Me.Parms = CType(Value.Clone, ArrayList)
            For i As Integer = 0 To Me.Parms.Count - 1
                Me.AddParam(i, Me.Parms(i))
            Next
            Me.InitialiseParametres()
        End Sub

        Friend Overridable Sub InitialiseParametres()
            ' Brings an origin longitude above π into the negative range; for example 270° (4.712
            ' rad) becomes -90° (-1.571 rad). Values below -π are left unchanged.
            If Me.Lambda0 > Math.PI Then
                Me.Lambda0 = Me.Lambda0 - 2.0 * Math.PI
            End If

            ' e² = 2f - f² from the flattening F. With F = 0, es is 0 and CYLEQAR_Q divides by it,
            ' so a non-zero flattening is required.
            Me.es2 = 2 * Me.Datum.Ellipsoide.F - (Me.Datum.Ellipsoide.F * Me.Datum.Ellipsoide.F)
            Me.es4 = Me.es2 * Me.es2
            Me.es6 = Me.es4 * Me.es2
            Me.es = Math.Sqrt(Me.es2)
            Me.c0 = Me.es2 / 3.0 + 31.0 * Me.es4 / 180.0 + 517.0 * Me.es6 / 5040.0
            Me.c1 = 23.0 * Me.es4 / 360.0 + 251.0 * Me.es6 / 3780.0
            Me.c2 = 761.0 * Me.es6 / 45360.0
            Me.Sin_Cyeq_Origin_Lat = Math.Sin(Me.Phi0)
            ' k0 = cos φ0 / √(1 - e² sin² φ0). At Phi0 = 0 it is 1; eastings are scaled by a·k0
            ' and northings divided by 2·k0.
            Me.k0 = Math.Cos(Me.Phi0) / Math.Sqrt(1.0 - Me.es2 * Me.Sin_Cyeq_Origin_Lat * Me.Sin_Cyeq_Origin_Lat)
            Me.Cyeq_a_k0 = Me.Datum.Ellipsoide.a * Me.k0
            Me.two_k0 = 2.0 * Me.k0

            ' The limits come from projecting points on the pole through LongLattoXY, which is why
            ' every cached value above must already be set. For a non-zero Lambda0 the probed
            ' longitudes sit π away from the origin, with an extra step of one.
            Dim Pt As MyTriPoint
            If (Me.Lambda0 > 0.0) Then
                Pt = Me.LongLattoXY(New MyTriPoint(Me.Lambda0 - Math.PI - one, Math.PI / 2.0))
                Me.Cyeq_Max_Easting = Pt.X
                Pt = Me.LongLattoXY(New MyTriPoint(Me.Lambda0 - Math.PI, Math.PI / 2.0))
                Me.Cyeq_Min_Easting = Pt.X
                Pt = Me.LongLattoXY(New MyTriPoint(Math.PI, Math.PI / 2.0))
                ' Northing of the pole, a·qp/(2·k0) plus FalseNorthing; every branch sets it the
                ' same way.
                Me.Cyeq_Delta_Northing = Pt.Y
            ElseIf (Me.Lambda0 < 0.0) Then
                Pt = Me.LongLattoXY(New MyTriPoint(Me.Lambda0 + Math.PI, Math.PI / 2.0))
                Me.Cyeq_Max_Easting = Pt.X
                Pt = Me.LongLattoXY(New MyTriPoint(Me.Lambda0 + Math.PI + one, Math.PI / 2.0))
                Me.Cyeq_Min_Easting = Pt.X
                Pt = Me.LongLattoXY(New MyTriPoint(Math.PI, Math.PI / 2.0))
                Me.Cyeq_Delta_Northing = Pt.Y
            Else
                ' With a zero origin longitude, the easting at longitude π is a·k0·π +
                ' FalseEasting, and the minimum is its negation.
                Pt = Me.LongLattoXY(New MyTriPoint(Math.PI, Math.PI / 2.0))
                Me.Cyeq_Max_Easting = Pt.X
                Me.Cyeq_Delta_Northing = Pt.Y
                Me.Cyeq_Min_Easting = -Me.Cyeq_Max_Easting
            End If
        End Sub


        ''' <summary>
        ''' Returns value of q.
        ''' </summary>
        Private Function CYLEQAR_Q(ByVal slat As Double, ByVal x As Double) As Double
            ' q = (1 - e²)(sinφ/(1 - e²sin²φ) - ln((1 - e sinφ)/(1 + e sinφ))/(2e)), with x
            ' expected to be es·slat. At the equator slat = 0 gives q = 0; at the pole it gives
            ' the largest value, qp, which the inverse uses.
            Return (1.0 - Me.es2) * (slat / (1.0 - (x * x)) - (1.0 / (2.0 * Me.es)) * Math.Log((1.0 - x) / (1.0 + x)))
        End Function

        Private Function CYEQ_COEFF_TIMES_SIN(ByVal Coeff As Double, ByVal c As Double, ByVal Beta As Double) As Double
            ' Returns Coeff·sin(c·Beta); the inverse calls it with c = 2, 4 and 6.
            Return (Coeff * Math.Sin(c * Beta))
        End Function

        Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
            Dim s As String
            ' Angles are shown in degrees-minutes-seconds from the stored radians, and distances
            ' with digit grouping. An unknown index returns an empty string.
            Select Case Index
                Case 0
                    Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Me.Lambda0))
                Case 1
                    Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Me.Phi0))
                Case 2
                    s = Format(Me.FalseEasting, "# ### ##0")
                    Return s
                Case 3
                    s = Format(Me.FalseNorthing, "# ### ##0")
                    Return s
            End Select
            Return ""
        End Function

        Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
            ' Labels follow the same index order as AddParam and GetFormattedValueParam.
            Select Case Index
                Case 0
                    Return "Longitude d'origine"
                Case 1
                    Return "Latitude d'origine"
                Case 2
                    Return "Faux Est"
                Case 3
                    Return "Faux Nord"
            End Select
            Return ""
        End Function

        ''' cyl_equal_area.c, s_inverse.c
        Public Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
            ' By the end, lam holds the latitude and x1 the longitude, as the returned point
            ' shows.
            Dim phi, lam, Tmp, x1, dd, qp, rcosphi, x1sin, x1sin2, x1sin4 As Double
            ' Sin(π/2) is 1, so qp below is q at the pole.
            Dim sinPhi1 As Double = Math.Sin(Math.PI / 2.0)


            Tmp = (Pt.Y - Me.FalseNorthing) 'Northing (m)
            x1 = (Pt.X - Me.FalseEasting)


            ' e * sin1
            rcosphi = Me.es * sinPhi1

            qp = Me.CYLEQAR_Q(sinPhi1, rcosphi)
            ' dd = 2·k0·y/(a·qp) is the sine of the authalic latitude. For example, a northing of
            ' a·qp/(2·k0) above FalseNorthing gives dd = 1.
            dd = (Me.two_k0 * Tmp) / (Me.Datum.Ellipsoide.a * qp)

            ' Clamping keeps Asin defined when rounding or an out-of-range northing pushes dd past
            ' ±1.
            If (dd > 1) Then
                dd = 1
            ElseIf (dd < -1) Then
                dd = -1
            End If

            phi = Math.Asin(dd)
            x1sin = Me.CYEQ_COEFF_TIMES_SIN(Me.c0, 2, phi)
            x1sin2 = Me.CYEQ_COEFF_TIMES_SIN(Me.c1, 4, phi)
            x1sin4 = Me.CYEQ_COEFF_TIMES_SIN(Me.c2, 6, phi)
            ' Series from authalic latitude β back to geodetic latitude. At β = π/2 the three
            ' sines are sin π, sin 2π and sin 3π, all 0, so the pole maps to itself.
            lam = phi + x1sin + x1sin2 + x1sin4
            ' Longitude is linear in easting and is not wrapped into ±π.
            x1 = Me.Lambda0 + (x1 / Me.Cyeq_a_k0)

            Return New MyTriPoint(x1, lam, Pt.Z)
        End Function

        ''' cyl_equal_area.c
        Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
            Dim x As Double     'column
            Dim y As Double    ' row

            ' Dlam is not normalised, so a longitude more than π from Lambda0 projects outside the
            ' usual easting range.
            Dim Dlam As Double = LongLat.X - Me.Lambda0

            Dim sinPhi As Double = Math.Sin(LongLat.Y)
            ' e * sin(phi)
            Dim rcosphi As Double = Me.es * sinPhi
            Dim cemsc As Double = Me.CYLEQAR_Q(sinPhi, rcosphi)

            ' Easting is a·k0·Δλ and northing is a·q/(2·k0), so the equator (q = 0) lands exactly
            ' on FalseNorthing.
            x = Me.Cyeq_a_k0 * Dlam
            x += Me.FalseEasting

            y = Me.Datum.Ellipsoide.a * cemsc / Me.two_k0
            y += Me.FalseNorthing

            Return New MyTriPoint(x, y, LongLat.Z)
        End Function


#Region "Clone / Serialization"
        ''' <summary>
        ''' Return a copy of current object, initialised with AddParams
        ''' </summary>
        Public Overrides Function CloneSansParams() As Object
            ' Goes through AddParams, so InitialiseParametres recomputes every cached value from
            ' the stored list. Parms must have been set, since AddParams clones it.
            Dim p As IProjection = New MyCylindricEqualArea(Me.ProjID, Me.PaysID, Me.Nom, TypeDeProjection, Me.Datum)
            p.AddParams(Me.Parms)
            p.AngleUnite = Me.AngleUnite
            p.Unite = Me.Unite
            p.TypeCoord = Me.TypeCoord
            Return p
        End Function

        ''' <summary>
        ''' Return a copy of current object
        ''' </summary>
        Public Overrides Function Clone() As Object
            ' Copies cached values field by field instead of recomputing them. A newly added
            ' cached field must also be copied here, or the clone keeps its default value.
            Dim p As New MyCylindricEqualArea(Me.ProjID, Me.PaysID, Me.Nom, TypeDeProjection, Me.Datum)
            p.Parms = CType(Me.Parms.Clone, ArrayList)

            p.AngleUnite = Me.AngleUnite
            p.Unite = Me.Unite
            p.TypeCoord = Me.TypeCoord

            p.Lambda0 = Me.Lambda0
            p.Phi0 = Me.Phi0
            p.FalseNorthing = Me.FalseNorthing
            p.FalseEasting = Me.FalseEasting

            p.Cyeq_Delta_Northing = Me.Cyeq_Delta_Northing
            p.Cyeq_Max_Easting = Me.Cyeq_Max_Easting
            p.Cyeq_Min_Easting = Me.Cyeq_Min_Easting
            p.c0 = Me.c0
            p.c1 = Me.c1
            p.c2 = Me.c2
            p.Sin_Cyeq_Origin_Lat = Me.Sin_Cyeq_Origin_Lat
            p.Cyeq_a_k0 = Me.Cyeq_a_k0
            p.k0 = Me.k0
            p.two_k0 = Me.two_k0
            p.es = Me.es
            p.es2 = Me.es2
            p.es4 = Me.es4
            p.es6 = Me.es6

            Return p
        End Function

#Region " Constructeurs pour la sérialisation "

        ''' <summary>
        ''' Constructeur lors la désérialisation binaire
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Runs the parameterless constructor first, so field initialisers apply before
            ' MySerialiseur.SetValues fills the object from info.
            Me.New()

            ' Je fais manuellement l'appel du Setvalues parce que la classe mère est abstraite
            Dim cur As Object = Me
            MySerialiseur.SetValues(cur, info, GetType(MyProjectionFactory), False, False)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            ' Passes the same type and flags to MySerialiseur as the deserialization constructor
            ' does.
            MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub
#End Region

#End Region

    End Class
End Namespace
