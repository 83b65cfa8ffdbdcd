' Converts between geographic longitude/latitude in radians and projected easting/northing with a
' sinusoidal projection on the datum's ellipsoid. AddParams stores the origin longitude and
' latitude, the false easting and the false northing. InitialiseParametres then derives the
' eccentricity powers, the forward arc coefficients c0–c3, the inverse footpoint coefficients
' a0–a3 and the easting bounds. LongLattoXY gives northing as the meridian arc from the equator
' plus FalseNorthing, and XYtoLongLat undoes it with a closed series rather than iteration. Both
' read the derived fields, so AddParams must run first; Clone copies those fields, while
' CloneSansParams recomputes them.
Imports Selrazo.Parseur.Serialisation
Imports System.Runtime.Serialization


Namespace GeoProjections
    ''' <summary>
    ''' Représente une projection SinusoidalProjection
    ''' </summary>
    <Serializable()> _
    Public Class MySinusoidal
        Inherits MyProjectionFactory
        Implements ISerializable


        ''' <summary>
        ''' These are defaults in radians and metres, used until AddParam overwrites them by index.
        ''' </summary>
        Public Lambda0 As Double = MyANGLE.DegresToRadians(3)
        Public Phi0 As Double = MyANGLE.DegresToRadians(46.5)
        Public FalseNorthing As Double = 6600000
        Public FalseEasting As Double = 700000

        Public j As Double

        ''' <summary>
        ''' These hold 1 − e², its square root, and e1 with its powers up to e1⁴, which feed the
        ''' inverse series coefficients a0–a3.
        ''' </summary>
        Public One_MINUS_es2, Sqrt_One_MINUS_es2, e1, e2, e3, e4 As Double

#Region "pour XYtoLongLat"
        ''' <summary>
        ''' These are the easting bounds; the constructors set them symmetric, and
        ''' InitialiseParametres trims one side according to the sign of Lambda0.
        ''' </summary>
        Public Sinu_Max_Easting, Sinu_Min_Easting As Double
        Public c0, c1, c2, c3 As Double
        Public a0, a1, a2, a3 As Double

        Public es2, es4, es6 As Double
        Public Sinu_a, Sinu_f As Double
        Public m1min As Double
        Public M1 As Double
#End Region


        Sub New()
        End Sub

        Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
            Libelle = "Sinusoïdal"
            Sinu_Max_Easting = 20037509
            Sinu_Min_Easting = -20037509
        End Sub


        Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            Libelle = "Sinusoïdal"
            Sinu_Max_Easting = 20037509
            Sinu_Min_Easting = -20037509
        End Sub

        ''' <summary>
        ''' Indices 0 and 1 take decimal degrees and store radians; indices outside 0–3 are ignored.
        ''' </summary>
        Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
            Select Case Index
                Case 0 : Lambda0 = MyANGLE.DegresToRadians(CDbl(Value))
                Case 1 : Phi0 = MyANGLE.DegresToRadians(CDbl(Value))
                Case 2 : FalseEasting = CDbl(Value)
                Case 3 : FalseNorthing = CDbl(Value)
            End Select
        End Sub

        ''' <summary>
        ''' Copies the list, applies its entries by position and then derives the series terms; a
        ''' list shorter than four keeps the defaults for the remaining indices.
        ''' </summary>
        Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
            Parms = CType(Value.Clone(), ArrayList)

            For i As Integer = 0 To Parms.Count - 1
                AddParam(i, Parms(i))
            Next
            InitialiseParametres()

        End Sub

        Friend Overridable Sub InitialiseParametres()
            Sinu_a = Datum.Ellipsoide.a
            Sinu_f = Datum.Ellipsoide.F
            es2 = 2 * Sinu_f - Sinu_f * Sinu_f   'e^2 Premiere excentricite

            es4 = es2 * es2
            es6 = es4 * es2
            j = (45.0 * es6) / 1024.0


            ' Forward arc coefficients, giving m = a·(c0·φ − c1·sin2φ + c2·sin4φ − c3·sin6φ); c0
            ' also scales the northing in XYtoLongLat.
            c0 = 1.0 - (es2 / 4.0) - ((3.0 * es4) / 64.0) - ((5.0 * es6) / 256.0)
            c1 = ((3.0 * es2) / 8.0) + ((3.0 * es4) / 32.0) + j
            c2 = ((15.0 * es4) / 256.0) + j
            c3 = 35.0 * es6 / 3072.0

            One_MINUS_es2 = (1.0 - es2)
            Sqrt_One_MINUS_es2 = Math.Sqrt(One_MINUS_es2)

            ' For example, with e² = 0.0199, √(1 − e²) = 0.99, so e1 = 0.01/1.99 ≈ 0.005025.
            e1 = (1.0 - Sqrt_One_MINUS_es2) / (1.0 + Sqrt_One_MINUS_es2)
            e2 = e1 * e1
            e3 = e2 * e1
            e4 = e3 * e1

            ' Coefficients of the footpoint series φ = μ + a0·sin2μ + a1·sin4μ + a2·sin6μ +
            ' a3·sin8μ, all of which are added in XYtoLongLat.
            a0 = (3.0 * e1 / 2.0) - (27.0 * e3 / 32.0)
            a1 = (21.0 * e2 / 16.0) - (55.0 * e4 / 32.0)
            a2 = (151.0 * e3 / 96.0)
            a3 = 1097.0 * e4 / 512.0

            ' An eastern origin trims the positive easting bound to 19926189, a western origin
            ' trims the negative bound, and Lambda0 = 0 keeps both at 20037509 in magnitude.
            If (Lambda0 > 0.0) Then
                Sinu_Max_Easting = 19926189
                Sinu_Min_Easting = -20037509

            ElseIf (Lambda0 < 0) Then
                Sinu_Max_Easting = 20037509
                Sinu_Min_Easting = -19926189
            Else
                Sinu_Max_Easting = 20037509
                Sinu_Min_Easting = -20037509
            End If
        End Sub

        Private Function COEFF_TIMES_SINU_SIN(ByVal coeff As Double, ByVal x As Double, ByVal latit As Double) As Double
            Return (coeff * System.Math.Sin((x * latit)))
        End Function

        ''' <summary>
        ''' Returns nonzero when x lies strictly within epsilon of v and zero otherwise.
        ''' </summary>
        Private Function FLOAT_EQ(ByVal x As Double, ByVal v As Double, ByVal epsilon As Double) As Double
            Return CDbl(((v - epsilon) < x) And (x < (v + epsilon)))
        End Function

        ''' <summary>
        ''' Angles are converted from radians to degrees-minutes-seconds, offsets use grouped
        ''' integers, and unknown indices give an empty string.
        ''' </summary>
        Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
            Select Case Index
                Case 0 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
                Case 1 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0))
                Case 2 : Return Format(FalseEasting, "# ### ##0")
                Case 3 : Return Format(FalseNorthing, "# ### ##0")

                Case Else : Return ""
            End Select
        End Function
        Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
            Select Case Index
                Case 0 : Return "Longitude d'origine"
                Case 1 : Return "Latitude d'origine"
                Case 2 : Return "Faux Est"
                Case 3 : Return "Faux Nord"
                Case Else : Return ""
            End Select
        End Function


        ''' <summary>
        ''' Returns longitude in X and latitude in Y, in radians, with Z unchanged.
        ''' </summary>
        Public Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
            Dim x, y As Double
            Dim lat, lon As Double
            Dim sin2lat, sin4lat, sin6lat, sin8lat, M1 As Double

            y = Pt.Y - FalseNorthing
            x = Pt.X - FalseEasting


            ' μ is the northing from the equator divided by a·c0, which inverts the leading c0·φ
            ' term of the forward arc.
            M1 = y / (Sinu_a * c0)

            sin2lat = COEFF_TIMES_SINU_SIN(a0, 2.0, M1)
            sin4lat = COEFF_TIMES_SINU_SIN(a1, 4.0, M1)
            sin6lat = COEFF_TIMES_SINU_SIN(a2, 6.0, M1)
            sin8lat = COEFF_TIMES_SINU_SIN(a3, 8.0, M1)

            lat = M1 + sin2lat + sin4lat + sin6lat + sin8lat

            ' A northing beyond the pole's arc gives a series value past ±π/2, so latitude is
            ' clamped before cos φ is used.
            If (lat > Math.PI / 2) Then
                lat = Math.PI / 2
            ElseIf (lat < -Math.PI / 2) Then
                lat = -Math.PI / 2
            End If


            ' At a pole cos φ is 0, so the central meridian is returned. Elsewhere Δλ = x·√(1 −
            ' e²·sin²φ)/(a·cos φ), which inverts the forward easting.
            If ((FLOAT_EQ(Math.Abs(lat), Math.PI / 2, 0.00000001) <> 0)) Then
                lon = Lambda0
            Else
                Dim s As Double = Math.Sin(lat)
                lon = Lambda0 + ((x * Math.Sqrt((1.0 - (es2 * s * s))) / (Sinu_a * Math.Cos(lat))))
            End If
            Return New MyTriPoint(lon, lat, Pt.Z)
        End Function

        ''' <summary>
        ''' Easting is a·Δλ·cos φ/√(1 − e²·sin²φ), so it shrinks to FalseEasting at the poles; on
        ''' the equator, Δλ = 0.1 rad gives 0.1·a metres east. Northing is the meridian arc plus
        ''' FalseNorthing.
        ''' </summary>
        Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
            Dim delta_lon, tmp, x1, y1, sin_phi As Double
            Dim sin2lat, sin4lat, sin6lat, m As Double

            sin_phi = Math.Sin(LongLat.Y)


            delta_lon = LongLat.X - Lambda0

            tmp = Math.Sqrt(1.0 - es2 * sin_phi * sin_phi)


            sin2lat = COEFF_TIMES_SINU_SIN(c1, 2.0, LongLat.Y)
            sin4lat = COEFF_TIMES_SINU_SIN(c2, 4.0, LongLat.Y)
            sin6lat = COEFF_TIMES_SINU_SIN(c3, 6.0, LongLat.Y)

            m = Sinu_a * (c0 * LongLat.Y - sin2lat + sin4lat - sin6lat)
            x1 = (((Sinu_a * delta_lon * Math.Cos(LongLat.Y)) / tmp) + FalseEasting)
            y1 = (m + FalseNorthing)

            Return New MyTriPoint(x1, y1, LongLat.Z)
        End Function

        Public Overrides Function CloneSansParams() As Object
            ' Builds from this instance's Datum and replays Parms through AddParams, so every
            ' derived term is recomputed.
            Dim PRJ As IProjection = New MySinusoidal(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            PRJ.AddParams(Parms)
            PRJ.AngleUnite = Me.AngleUnite
            PRJ.Unite = Me.Unite
            PRJ.TypeCoord = Me.TypeCoord
            Return PRJ
        End Function

        ''' <summary>
        ''' Copies stored and derived fields directly with no recomputation, so any new derived
        ''' field must be added here to carry over.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim PRJ As New MySinusoidal(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            PRJ.Parms = CType(Parms.Clone(), ArrayList)
            PRJ.AngleUnite = Me.AngleUnite
            PRJ.Unite = Me.Unite
            PRJ.TypeCoord = Me.TypeCoord

            PRJ.j = Me.j
            PRJ.e1 = Me.e1
            PRJ.e2 = Me.e2
            PRJ.e3 = Me.e3
            PRJ.e4 = Me.e4

            PRJ.es2 = Me.es2
            PRJ.es4 = Me.es4
            PRJ.es6 = Me.es6


            PRJ.Sqrt_One_MINUS_es2 = Me.Sqrt_One_MINUS_es2
            PRJ.One_MINUS_es2 = Me.One_MINUS_es2

            PRJ.c0 = Me.c0
            PRJ.c1 = Me.c1
            PRJ.c2 = Me.c2
            PRJ.c3 = Me.c3

            PRJ.a0 = Me.a0
            PRJ.a1 = Me.a1
            PRJ.a2 = Me.a2
            PRJ.a3 = Me.a3

            PRJ.m1min = Me.m1min
            PRJ.M1 = Me.M1

            PRJ.Sinu_Max_Easting = Me.Sinu_Max_Easting
            PRJ.Sinu_Min_Easting = Me.Sinu_Min_Easting

            PRJ.Sinu_a = Me.Sinu_a
            PRJ.Sinu_f = Me.Sinu_f

            PRJ.Lambda0 = Lambda0
            PRJ.Phi0 = Phi0
            PRJ.FalseNorthing = FalseNorthing
            PRJ.FalseEasting = FalseEasting

            Return PRJ
        End Function

        ''' <summary>
        ''' Runs the parameterless constructor, then lets MySerialiseur.SetValues restore the
        ''' fields; GetObjectData calls GetValues with the same type and flags.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyClass.New()
            Dim obj As Object = Me
            MySerialiseur.SetValues(obj, info, GetType(MyProjectionFactory), False, False)
        End Sub

        Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub

    End Class
End Namespace
