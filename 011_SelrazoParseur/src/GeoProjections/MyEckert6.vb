' Converts between longitude/latitude in radians and planar coordinates with the Eckert VI
' pseudocylindrical formula, on a sphere whose radius comes from the datum's ellipsoid. AddParams
' stores and applies the parameter list and then calls InitialiseParametres. That step caches
' R/√(2+π) and its reciprocal, which LongLattoXY and XYtoLongLat depend on. The forward direction
' finds an auxiliary angle θ by Newton iteration, while the inverse reads θ straight from the
' northing. Clone copies cached state, and CloneSansParams recomputes it.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections
    ''' <summary>
    ''' Projection Eckert VI
    ''' </summary>
    ''' <remarks>
    ''' Permet de créer des cartes du monde couleur
    ''' </remarks>
    <Serializable()> _
    Public Class MyEckert6
        Inherits MyProjectionFactory
        Implements ISerializable


        Public Lambda0 As Double = MyANGLE.DegresToRadians(3)
        Public FalseNorthing As Double = 6600000.0
        Public FalseEasting As Double = 700000.0

        ''' <summary>
        ''' MAX_LAT is π/2, returned when the inverse's sine falls outside ±1. The second constant
        ''' is 1 + π/2, the value of θ + sinθ at θ = π/2.
        ''' </summary>
        Public Const MAX_LAT As Double = 1.5707963267948966
        Public Const one_PLUS_PI_OVER_2 As Double = 2.5707963267948966

        ''' <summary>
        ''' Delta northing keeps its initial value; InitialiseParametres only resets the easting
        ''' pair.
        ''' </summary>
        Public Eck6_Delta_Northing As Double = 8451144.0
        Public Eck6_Max_Easting As Double = 16902288.0
        Public Eck6_Min_Easting As Double = -16902288.0

        Private Ra As Double
        Private Ra0 As Double
        Private Ra1 As Double

        ''' <summary>
        ''' R/√(2+π) and its reciprocal. Northing is twice this factor times θ, and easting is this
        ''' factor times Δλ·(1 + cosθ).
        ''' </summary>
        Private Ra_Over_Sqrt_Two_Plus_PI As Double
        Private Inv_Ra_Over_Sqrt_Two_Plus_PI As Double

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
            Me.Libelle = "Eckert VI"
        End Sub

        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            Me.Libelle = "Eckert VI"
        End Sub

        ''' <summary>
        ''' 0 is origin longitude in degrees, 1 is false easting, 2 is false northing; other indices
        ''' are ignored.
        ''' </summary>
        Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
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
            ' reads the Datum supplied by the constructor.
            Me.Parms = CType(Value.Clone, ArrayList)
            For i As Integer = 0 To Me.Parms.Count - 1
                Me.AddParam(i, Me.Parms(i))
            Next
            Me.InitialiseParametres()
        End Sub

        Friend Overridable Sub InitialiseParametres()
            Me.es2 = 2 * Me.Datum.Ellipsoide.F - (Me.Datum.Ellipsoide.F * Me.Datum.Ellipsoide.F)
            Me.es4 = Me.es2 * Me.es2
            Me.es6 = Me.es4 * Me.es2
            ' Same authalic-radius series as Eckert IV, then divided by √(2+π), about 2.2675.
            Me.Ra = Me.Datum.Ellipsoide.a * (1.0 - (Me.es2 / 6.0) - (17.0 * Me.es4 / 360.0) - (67.0 * Me.es6 / 3024.0))
            Me.Ra_Over_Sqrt_Two_Plus_PI = Me.Ra / Math.Sqrt(2.0 + Math.PI)
            Me.Inv_Ra_Over_Sqrt_Two_Plus_PI = 1 / Me.Ra_Over_Sqrt_Two_Plus_PI
            ' Easting limits are fixed figures chosen by the sign of Lambda0. Lambda0 is used as
            ' given, without wrapping.
            If (Me.Lambda0 > 0.0) Then
                Me.Eck6_Max_Easting = 17555761.0
                Me.Eck6_Min_Easting = -17653839.0
            ElseIf (Me.Lambda0 < 0.0) Then
                Me.Eck6_Max_Easting = 17653838.0
                Me.Eck6_Min_Easting = -17555761.0
            Else
                Me.Eck6_Max_Easting = 17653838.0
                Me.Eck6_Min_Easting = -17653838.0
            End If
        End Sub

        ''' eck6.c originally from NAD27toNAD83, NADCON
        Private Function NUM(ByVal Theta As Double, ByVal SinTheta As Double, ByVal CosTheta As Double) As Double
            Return Theta + SinTheta * CosTheta + 2.0 * SinTheta
        End Function

#Region " Méthodes liées aux projections géographiques (Clone, GetFormattedValue, GetTexteParam, XYtoLongLat, LongLattoXY) "

        Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
            ' Index order matches AddParam; an unknown index returns an empty string.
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

        ''' eck6.c originally from NAD27toNAD83, NADCON
        Public Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
            Dim phi, lam, y, x, c As Double

            y = Pt.Y - Me.FalseNorthing
            x = Pt.X - Me.FalseEasting

            ' Northing is 2·R/√(2+π)·θ, so scaling by the reciprocal and halving gives θ directly.
            c = Me.Inv_Ra_Over_Sqrt_Two_Plus_PI * y / 2.0
            Dim s As Double = c + Math.Sin(c)
            ' sinφ = (θ + sinθ)/(1 + π/2). For example, θ = π/2 gives (π/2 + 1)/(1 + π/2) = 1 and
            ' φ = π/2. Ratios beyond ±1 map straight to ±MAX_LAT instead of going through Asin.
            phi = (s) / (one_PLUS_PI_OVER_2)
            If phi > 1 Then
                phi = MAX_LAT
            ElseIf (phi < -1) Then
                phi = (-MAX_LAT)
            Else
                phi = Math.Asin(phi)
            End If
            ' Longitude uses cos θ, not cos φ. It is offset by Lambda0 and is not wrapped.
            lam = Me.Lambda0 + Me.Inv_Ra_Over_Sqrt_Two_Plus_PI * x / (1.0 + Math.Cos(c))
            Return New MyTriPoint(lam, phi, Pt.Z)

        End Function

        ''' eck6.c originally from NAD27toNAD83, NADCON
        Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
            Dim x, y, lam, th, th1, c, sinphi, dth As Double
            ' Newton's method on θ + sinθ = (1 + π/2)·sinφ, starting at θ = φ, with derivative 1 +
            ' cosθ. It stops once a step is below c (4.85e-10 rad) and has no iteration cap. At φ
            ' = π/2 the start value already satisfies the equation, so the first step is zero.
            sinphi = Math.Sin(LongLat.Y)
            th = LongLat.Y
            dth = 1.0
            c = 0.000000000485
            lam = LongLat.X - Me.Lambda0
            While ((Math.Abs(dth)) > c)
                th1 = th
                dth = -(th1 + Math.Sin(th1) - (one_PLUS_PI_OVER_2 * sinphi)) / (1.0 + Math.Cos(th1))
                th = th1 + dth
            End While
            ' At φ = 0, θ stays 0, so x = 2·R/√(2+π)·Δλ + FalseEasting and y = FalseNorthing.
            x = Me.Ra_Over_Sqrt_Two_Plus_PI * lam * (1.0 + Math.Cos(th)) + Me.FalseEasting
            y = 2.0 * Me.Ra_Over_Sqrt_Two_Plus_PI * th + Me.FalseNorthing
            Return New MyTriPoint(x, y, LongLat.Z)
        End Function

#End Region

#Region "Clone / Serialization"
        ''' <summary>
        ''' Return a copy of current object, initialised with AddParams
        ''' </summary>
        Public Overrides Function CloneSansParams() As Object
            ' Rebuilds the cached factors by replaying Parms through AddParams; Parms must have
            ' been set.
            Dim p As IProjection = New MyEckert6(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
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
            ' Copies cached values field by field; any new cached field must be added here as
            ' well.
            Dim p As New MyEckert6(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
            p.Parms = CType(Me.Parms.Clone, ArrayList)

            p.AngleUnite = Me.AngleUnite
            p.Unite = Me.Unite
            p.TypeCoord = Me.TypeCoord

            p.Lambda0 = Me.Lambda0
            p.FalseNorthing = Me.FalseNorthing
            p.FalseEasting = Me.FalseEasting

            p.Eck6_Delta_Northing = Me.Eck6_Delta_Northing
            p.Eck6_Max_Easting = Me.Eck6_Max_Easting
            p.Eck6_Min_Easting = Me.Eck6_Min_Easting
            p.Ra = Me.Ra
            p.Ra0 = Me.Ra0
            p.Ra1 = Me.Ra1

            p.Ra_Over_Sqrt_Two_Plus_PI = Me.Ra_Over_Sqrt_Two_Plus_PI
            p.Inv_Ra_Over_Sqrt_Two_Plus_PI = Me.Inv_Ra_Over_Sqrt_Two_Plus_PI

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
