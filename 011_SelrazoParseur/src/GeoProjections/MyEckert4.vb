' Maps longitude/latitude in radians to planar coordinates with the Eckert IV pseudocylindrical
' formula, and back, on a sphere whose radius is derived from the datum's ellipsoid. AddParams
' stores the parameter list, applies each entry through AddParam, then runs InitialiseParametres.
' That caches the radius and its two scaled forms, Ra0 and Ra1, which both transforms use. The
' forward transform solves for an auxiliary angle by Newton iteration; the inverse recovers it
' directly with Asin. Clone copies the cached state, while CloneSansParams recomputes it from the
' parameter list.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections
    ''' <summary>
    ''' Projection Eckert IV
    ''' </summary>
    ''' <remarks>
    ''' Permet de créer des cartes du monde couleur
    ''' </remarks>
    <Serializable()> _
    Public Class MyEckert4
        Inherits MyProjectionFactory
        Implements ISerializable


        Public Lambda0 As Double = MyANGLE.DegresToRadians(3)
        Public FalseNorthing As Double = 6600000.0
        Public FalseEasting As Double = 700000.0

        ''' <summary>
        ''' Equals 2 + π/2, which is NUM at θ = π/2, so dividing NUM by it maps the pole to sin φ =
        ''' 1.
        ''' </summary>
        Public Const two_PLUS_PI_OVER_2 As Double = 3.5707963267948966

        ''' <summary>
        ''' Delta northing is never recomputed here; InitialiseParametres only resets the easting
        ''' pair.
        ''' </summary>
        Public Eck4_Delta_Northing As Double = 8451144.0
        Public Eck4_Max_Easting As Double = 16902288.0
        Public Eck4_Min_Easting As Double = -16902288.0


        ''' <summary>
        ''' Ra is the sphere radius derived from the ellipsoid; Ra0 scales it for easting and Ra1
        ''' for northing.
        ''' </summary>
        Private Ra As Double
        Private Ra0 As Double
        Private Ra1 As Double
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
            Me.Libelle = "Eckert IV"
        End Sub

        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            Me.Libelle = "Eckert IV"
        End Sub

        Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
            ' Three positional parameters: 0 is origin longitude in degrees, 1 is false easting, 2
            ' is false northing. There is no origin latitude, and other indices are ignored.
            Select Case Index
                Case 0
                    Me.Lambda0 = MyANGLE.DegresToRadians(CDbl(Value))
                Case 1
                    Me.FalseEasting = CDbl(Value)
                Case 2
                    Me.FalseNorthing = CDbl(Value)
            End Select
        End Sub

        Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
            ' The list is cloned and each value applied before InitialiseParametres, which also
            ' needs the Datum supplied by the constructor.
            Me.Parms = CType(Value.Clone, ArrayList)
            For i As Integer = 0 To Me.Parms.Count - 1
                Me.AddParam(i, Me.Parms(i))
            Next
            Me.InitialiseParametres()
        End Sub

        Friend Overridable Sub InitialiseParametres()
            ' e² = 2f - f². Ra = a(1 - e²/6 - 17e⁴/360 - 67e⁶/3024) is the series for the authalic
            ' radius.
            Me.es2 = 2 * Me.Datum.Ellipsoide.F - (Me.Datum.Ellipsoide.F * Me.Datum.Ellipsoide.F)
            Me.es4 = Me.es2 * Me.es2
            Me.es6 = Me.es4 * Me.es2
            Me.Ra = Me.Datum.Ellipsoide.a * (1.0 - (Me.es2 / 6.0) - (17.0 * Me.es4 / 360.0) - (67.0 * Me.es6 / 3024.0))
            Me.Ra0 = 0.4222382 * Me.Ra
            Me.Ra1 = 1.3265004 * Me.Ra

            ' Easting limits are fixed figures chosen by the sign of Lambda0, not derived from the
            ' datum. Lambda0 is used as given, without wrapping.
            If (Me.Lambda0 > 0.0) Then
                Me.Eck4_Max_Easting = 16808386.0
                Me.Eck4_Min_Easting = -16902288.0
            ElseIf (Me.Lambda0 < 0.0) Then
                Me.Eck4_Max_Easting = 16902288.0
                Me.Eck4_Min_Easting = -16808386.0
            Else
                Me.Eck4_Max_Easting = 16902288.0
                Me.Eck4_Min_Easting = -16902288.0
            End If
        End Sub

        ''' eck4.c originally from NAD27toNAD83, NADCON
        Private Function NUM(ByVal Theta As Double, ByVal SinTheta As Double, ByVal CosTheta As Double) As Double
            ' NUM(θ) = θ + sinθ·cosθ + 2·sinθ. Its derivative, 2·cosθ·(1 + cosθ), is the
            ' denominator of the Newton step in LongLattoXY.
            Return Theta + SinTheta * CosTheta + 2.0 * SinTheta
        End Function

#Region " Méthodes liées aux projections géographiques (Clone, GetFormattedValue, GetTexteParam, XYtoLongLat, LongLattoXY) "

        Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
            ' Display order matches AddParam; an unknown index gives an empty string.
            Select Case Index
                Case 0
                    Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Me.Lambda0))
                Case 1
                    Return Format(Me.FalseEasting, "# ### ##0")
                Case 2
                    Return Format(Me.FalseNorthing, "# ### ##0")
            End Select
            Return ""
        End Function

        Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
            Select Case Index
                Case 0
                    Return "Longitude d'origine"
                Case 1
                    Return "Faux Est"
                Case 2
                    Return "Faux Nord"
            End Select
            Return ""
        End Function

        ''' eck4.c originally from NAD27toNAD83, NADCON
        Public Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
            Dim phi, lam, x, y, cosphi, sinphi, th1, c As Double
            y = Pt.Y - Me.FalseNorthing
            x = Pt.X - Me.FalseEasting
            ' Northing is Ra1·sinθ, so θ comes from Asin(y/Ra1). The ratio is clamped to ±1 so
            ' Asin stays defined for northings beyond the pole line.
            c = y / Me.Ra1
            If (c > 1) Then
                c = 1
            End If
            If (c < -1) Then
                c = -1
            End If
            th1 = Math.Asin(c)
            ' Despite their names, sinphi and cosphi hold sin θ and cos θ of the auxiliary angle.
            sinphi = Math.Sin(th1)
            cosphi = Math.Cos(th1)
            c = Me.NUM(th1, sinphi, cosphi)
            ' Example: y = Ra1 gives θ = π/2, NUM = 2 + π/2, and phi = Asin(1) = π/2.
            phi = Math.Asin(c / two_PLUS_PI_OVER_2)
            ' At θ = ±π/2 the divisor is just Ra0, so the pole row still gives a finite longitude.
            ' The result is not wrapped into ±π.
            lam = Me.Lambda0 + x / (Me.Ra0 * (1.0 + cosphi))

            Return New MyTriPoint(lam, phi, Pt.Z)
        End Function

        ''' eck4.c originally from NAD27toNAD83, NADCON
        Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
            Dim lam, phi, x, y, sinphi, th, th1, sinth, cosphi, c, n, dth As Double
            lam = LongLat.X - Me.Lambda0
            phi = LongLat.Y

            sinphi = Math.Sin(phi)
            ' Newton's method on NUM(θ) = (2 + π/2)·sinφ, started at φ/2. It stops once a step is
            ' below c (4.85e-10 rad) and has no iteration cap.
            th = phi / 2
            dth = 1
            ' At or beyond a pole, θ is fixed at ±π/2 and dth = 0 skips the loop, which avoids the
            ' zero cosθ in the step's denominator.
            If (Math.Abs(phi) >= Math.PI / 2) Then
                th = Math.Sign(phi) * Math.PI / 2
                dth = 0
            End If
            c = 0.000000000485
            While ((Math.Abs(dth)) > c)
                th1 = th
                sinth = Math.Sin(th1)
                cosphi = Math.Cos(th1)
                n = Me.NUM(th1, sinth, cosphi)
                dth = -(n - two_PLUS_PI_OVER_2 * sinphi) / (2.0 * cosphi * (1.0 + cosphi))
                th = th1 + dth
            End While
            ' At φ = 0 the first step is zero and θ stays 0, giving x = 2·Ra0·Δλ + FalseEasting
            ' and y = FalseNorthing.
            x = Me.Ra0 * lam * (1.0 + Math.Cos(th)) + Me.FalseEasting
            y = Me.Ra1 * Math.Sin(th) + Me.FalseNorthing

            Return New MyTriPoint(x, y, LongLat.Z)
        End Function

#End Region

#Region "Clone / Serialization"
        ''' <summary>
        ''' Return a copy of current object, initialised with AddParams
        ''' </summary>
        Public Overrides Function CloneSansParams() As Object
            ' Rebuilds all cached values by replaying Parms through AddParams; Parms must have
            ' been set.
            Dim p As IProjection = New MyEckert4(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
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
            ' Copies cached values field by field; any new cached field has to be added here too.
            Dim p As New MyEckert4(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
            p.Parms = CType(Me.Parms.Clone, ArrayList)

            p.AngleUnite = Me.AngleUnite
            p.Unite = Me.Unite
            p.TypeCoord = Me.TypeCoord

            p.Lambda0 = Me.Lambda0
            p.FalseNorthing = Me.FalseNorthing
            p.FalseEasting = Me.FalseEasting

            p.Eck4_Delta_Northing = Me.Eck4_Delta_Northing
            p.Eck4_Max_Easting = Me.Eck4_Max_Easting
            p.Eck4_Min_Easting = Me.Eck4_Min_Easting

            p.Ra = Me.Ra
            p.Ra0 = Me.Ra0
            p.Ra1 = Me.Ra1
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
            ' Runs the parameterless constructor first, then MySerialiseur.SetValues fills the
            ' object from info.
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
