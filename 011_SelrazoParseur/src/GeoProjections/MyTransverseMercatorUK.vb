' Converts between geographic coordinates in radians and easting and northing with a transverse
' Mercator series written in terms of n = (a − b)/(a + b). The meridian arc is computed directly
' from the origin latitude rather than from stored coefficients. No state is derived ahead of
' time: AddParams only stores the five parameters, and both conversion methods read
' Datum.Ellipsoide (a, b, e2) and those fields on every call. Both methods scale the radii nu and
' rho by Scale, so the series terms carry no separate scale factor.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections

    ''' <summary>
    '''Description of MyTransverseMercatorUK.
    ''' </summary>
    <Serializable()>
    Public Class MyTransverseMercatorUK
        Inherits MyProjectionFactory
        Implements ISerializable
        ''' <summary>
        ''' Angles are in radians, converted by AddParam from degrees, followed by the scale factor
        ''' and the false offsets. These values stand until AddParam overwrites them.
        ''' </summary>
        Public Lambda0 As Double = MyAngle.DegresToRadians(3)
        Public Phi0 As Double = MyAngle.DegresToRadians(46.5)
        Public Scale As Double = 1
        Public FalseNorthing As Double = 6600000
        Public FalseEasting As Double = 700000

        Public Sub New()
        End Sub

        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, datumID As String)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, datumID)
            Libelle = "Transverse Mercator"
        End Sub

        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, Datum As IDatum)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            Libelle = "Transverse Mercator"
        End Sub

        ''' <summary>
        ''' Position 0 is the longitude and 1 the latitude, both in degrees and stored as radians. 2
        ''' is the scale, 3 the false easting and 4 the false northing; other indexes are ignored.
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
        ''' Keeps a shallow copy of the list and applies its items by position. Nothing is
        ''' precomputed here, so no other step follows.
        ''' </summary>
        Public Overrides Sub AddParams(ByVal Value As ArrayList)
            Parms = CType(Value.Clone, ArrayList)
            For i As Integer = 0 To Parms.Count - 1
                AddParam(i, Parms(i))
            Next
        End Sub
        ''' <summary>
        ''' Display text per parameter: angles as degrees-minutes-seconds, the scale with six
        ''' decimals, and the offsets grouped by spaces. Unknown indexes give an empty string.
        ''' </summary>
        Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
            Select Case Index
                Case 0
                    Return MyAngle.GetStringDMSFromDegres(MyAngle.RadiansToDegres(Lambda0))
                Case 1
                    Return MyAngle.GetStringDMSFromDegres(MyAngle.RadiansToDegres(Phi0))
                Case 2
                    Return Format(Scale, "0.000000")
                Case 3
                    Return Format(FalseEasting, "# ### ##0")
                Case 4
                    Return Format(FalseNorthing, "# ### ##0")
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Labels using the same indexes as AddParam. Unknown indexes give an empty string.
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
        ''' Inverse projection. X is the easting and Y the northing; the result holds longitude in X
        ''' and latitude in Y, in radians, and Z is unchanged. The longitude is returned without
        ''' wrapping into a range.
        ''' </summary>
        Public Overrides Function XYtoLongLat(ByVal Coordonnees As MyTriPoint) As MyTriPoint
            'Calculate the footpoint latitude, phif

            Dim La_Scale_factor_on_central_meridian As Double = Me.Scale
            Dim Phif As Double
            Dim Nit As Integer
            Dim cosphit As Double
            Dim deltaEast As Double
            Dim n As Double
            Dim n2 As Double
            Dim n3 As Double
            Dim nu As Double
            Dim nu3 As Double
            Dim nu5 As Double
            Dim nu7 As Double
            Dim rho As Double
            Dim sinphit As Double
            Dim eta2 As Double
            Dim tannu As Double
            Dim tan2nu As Double
            Dim tan4nu As Double
            Dim tan6nu As Double
            Dim seclat As Double
            Dim T10 As Double
            Dim T11 As Double
            Dim T12 As Double
            Dim T13 As Double
            Dim T14 As Double
            Dim T15 As Double
            Dim T16 As Double
            Dim X2 As Double
            Dim X3 As Double
            Dim X4 As Double
            Dim X5 As Double
            Dim X6 As Double
            Dim X7 As Double
            'Calculate variable n and nu as defined above
            n = (Me.Datum.Ellipsoide.a - Me.Datum.Ellipsoide.b) / (Me.Datum.Ellipsoide.a + Me.Datum.Ellipsoide.b)
            n2 = (n * n)
            n3 = (n2 * n)


            ' The footpoint search starts at the origin latitude, with an arc sum of 0.
            Phif = Me.Phi0

            Dim sum As Double = 0.0!
            'Then using an iterative method calculate the value of phif
            Nit = 0
            ' Repeats until the arc differs from the northing offset by less than 0.00001 unit, or
            ' until 20 passes have run.
            Do
                ' Each pass adds the northing still unexplained by the arc, divided by a·Scale,
                ' then recomputes the arc from Phi0 to Phif with the n series scaled by b·Scale.
                ' First-pass example: with a = 6378000, Scale = 0.9996 and a northing 111000 above
                ' the false northing, Phif moves about 0.017411 rad past Phi0.
                Phif = (((Coordonnees.Y - Me.FalseNorthing - sum) / (Me.Datum.Ellipsoide.a * Me.Scale)) + Phif)

                Dim T1 As Double = (1 + n + (1.25 * n2) + (1.25 * n3)) * (Phif - Phi0)
                Dim T2 As Double = (3 * n + 3 * n * n + 2.625 * n3) * Math.Sin(Phif - Phi0) * Math.Cos(Phif + Phi0)
                Dim T3 As Double = (1.875 * n2 + 1.875 * n3) * Math.Sin(2 * (Phif - Phi0)) * Math.Cos(2 * (Phif + Phi0))
                Dim T4 As Double = (35 / 24) * n3 * Math.Sin(3 * (Phif - Phi0)) * Math.Cos(3 * (Phif + Phi0))
                sum = Me.Datum.Ellipsoide.b * Me.Scale * (T1 - T2 + T3 - T4)
                Nit += 1
            Loop While (Math.Abs(Coordonnees.Y - Me.FalseNorthing - sum) >= 0.00001 And Nit < 20)

            cosphit = Math.Cos(Phif)
            sinphit = Math.Sin(Phif)
            ' nu and rho already include Scale, so T10 to T16 divide by scaled radii. In eta2 =
            ' nu/rho − 1 the scale cancels.
            nu = ((Me.Datum.Ellipsoide.a * Me.Scale) / Math.Sqrt(1 - (Me.Datum.Ellipsoide.e2 * sinphit * sinphit)))
            rho = ((Me.Datum.Ellipsoide.a * Me.Scale * (1 - Me.Datum.Ellipsoide.e2)) / Math.Pow((1 - (Me.Datum.Ellipsoide.e2 * sinphit * sinphit)), 1.5))
            eta2 = ((nu / rho) - 1.0!)
            tannu = Math.Tan(Phif)
            tan2nu = (tannu * tannu)
            tan4nu = (tan2nu * tan2nu)
            tan6nu = (tan4nu * tan2nu)
            seclat = (1 / cosphit)
            nu3 = (nu * nu * nu)
            nu5 = (nu3 * nu * nu)
            nu7 = (nu5 * nu * nu)
            ' T10 to T12 correct the latitude through the even powers of the easting offset, and
            ' T13 to T16 give the longitude through the odd powers. Because of seclat, the
            ' longitude terms grow without bound as Phif nears a pole.
            T10 = (tannu / (2 * rho * nu))
            T11 = ((tannu / ((24 * rho * nu3))) * (((5 + (3 * tan2nu)) + eta2) - ((9 * tan2nu) * eta2)))
            T12 = ((tannu / ((720 * rho * nu5))) * ((61 + (90 * tan2nu)) + (45 * tan4nu)))
            T13 = seclat / nu
            T14 = ((seclat / ((6 * nu3))) * ((nu / rho) + (2 * tan2nu)))
            T15 = ((seclat / ((120 * nu5))) * ((5 + (28 * tan2nu)) + (24 * tan4nu)))
            T16 = ((seclat / ((5040 * nu7))) * (((61 + (662 * tan2nu)) + (1320 * tan4nu)) + (720 * tan6nu)))


            ' The easting offset and its powers X2 to X7 are built once by successive
            ' multiplication. On the central meridian they are all 0, so the result is Phif and
            ' Lambda0.
            deltaEast = (Coordonnees.X - Me.FalseEasting)
            X2 = (deltaEast * deltaEast)
            X3 = (X2 * deltaEast)
            X4 = (X2 * X2)
            X5 = (X3 * X2)
            X6 = (X4 * X2)
            X7 = (X5 * X2)

            'Finally, calculate the latitude and longitude
            Dim Latitude As Double = Phif - T10 * X2 + T11 * X4 - T12 * X6
            Dim Longitude As Double = Me.Lambda0 + T13 * deltaEast - T14 * X3 + T15 * X5 - T16 * X7

            Return New MyTriPoint(Longitude, Latitude, Coordonnees.Z)
        End Function
        ''' <summary>
        ''' Forward projection. Longitude in X and latitude in Y, both in radians, give the easting
        ''' in X and the northing in Y; Z is unchanged.
        ''' </summary>
        Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint

            Dim Scale_Factor_On_Central_Meridian As Double = Me.Scale
            Dim cosphit As Double
            Dim sinphit As Double
            Dim cos3phit As Double
            Dim cos5phit As Double
            Dim tan2phit As Double
            Dim tan4phit As Double
            Dim n As Double
            Dim n2 As Double
            Dim n3 As Double
            Dim nu As Double
            Dim rho As Double
            Dim Latitude As Double
            Dim Longitude As Double
            Dim m0 As Double
            Dim deltaLat As Double
            Dim deltaLong As Double
            Dim eta2 As Double
            Dim t1, t2, t3, t4, t5, t6 As Double

            'Calculate variable n and nu as defined above
            n = ((Me.Datum.Ellipsoide.a - Me.Datum.Ellipsoide.b) / (Me.Datum.Ellipsoide.a + Me.Datum.Ellipsoide.b))
            n2 = (n * n)
            n3 = (n2 * n)

            Latitude = LongLat.Y
            Longitude = LongLat.X

            m0 = Phi0

            cosphit = Math.Cos(Latitude)
            sinphit = Math.Sin(Latitude)


            ' Both radii are scaled by Scale, as in XYtoLongLat, so eta2 = nu/rho − 1 depends only
            ' on latitude and eccentricity.
            nu = (Me.Datum.Ellipsoide.a * Me.Scale) / Math.Sqrt(1 - Me.Datum.Ellipsoide.e2 * sinphit * sinphit)
            rho = (Me.Datum.Ellipsoide.a * Me.Scale * (1 - Me.Datum.Ellipsoide.e2)) / Math.Pow(1 - Me.Datum.Ellipsoide.e2 * sinphit * sinphit, 1.5)
            eta2 = nu / rho - 1

            ' M1 to M4 give the meridian arc from Phi0 to the latitude from the difference and sum
            ' of the two latitudes. When the latitude equals Phi0, m is 0 and the northing starts
            ' at FalseNorthing.
            deltaLat = Latitude - Phi0

            Dim M1 = (1 + n + (1.25 * n2) + (1.25 * n3)) * deltaLat
            Dim M2 = (3 * n + 3 * n * n + 2.625 * n3) * Math.Sin(deltaLat) * Math.Cos(Latitude + m0)
            Dim M3 = (1.875 * n2 + 1.875 * n3) * Math.Sin(2 * deltaLat) * Math.Cos(2 * (Latitude + m0))
            Dim M4 = (35 / 24) * n3 * Math.Sin(3 * deltaLat) * Math.Cos(3 * (Latitude + m0))
            Dim m = Me.Datum.Ellipsoide.b * Me.Scale * (M1 - M2 + M3 - M4)

            cos3phit = cosphit * cosphit * cosphit
            cos5phit = cos3phit * cosphit * cosphit
            tan2phit = Math.Tan(Latitude) * Math.Tan(Latitude)
            tan4phit = tan2phit * tan2phit

            Dim ya As Double = m + Me.FalseNorthing

            'Calculate the Northing value
            t1 = ((nu / 2) * sinphit * cosphit)
            ' The odd-numbered t terms multiply the even powers of deltaLong for the northing, and
            ' the even-numbered ones the odd powers for the easting. They are computed interleaved
            ' but combined separately below.
            t3 = (nu / 24) * sinphit * cos3phit * (5 - tan2phit + 9 * eta2)
            t5 = (nu / 720) * sinphit * cos5phit * (61 - 58 * tan2phit + tan4phit)

            'Calculate the easting value
            t2 = (nu * cosphit)
            t4 = (nu / 6) * cos3phit * ((nu / rho) - tan2phit)
            t6 = (nu / 120) * cos5phit * (5 - 18 * tan2phit + tan4phit + 14 * eta2 - 58 * tan2phit * eta2)

            ' deltaLong is used as given, without wrapping. Its powers are built by successive
            ' multiplication.
            deltaLong = Longitude - Me.Lambda0
            Dim deltaLong2 = (deltaLong * deltaLong)
            Dim deltaLong3 = (deltaLong2 * deltaLong)
            Dim deltaLong4 = (deltaLong3 * deltaLong)
            Dim deltaLong5 = deltaLong4 * deltaLong
            Dim deltaLong6 = deltaLong5 * deltaLong

            ' With deltaLong = 0, the northing is FalseNorthing + m and the easting exactly
            ' FalseEasting.
            Dim Northing As Double = ya + (t1 * deltaLong2) + (t3 * deltaLong4) + (t5 * deltaLong6)
            Dim xa As Double = Me.FalseEasting + (t2 * deltaLong) + (t4 * deltaLong3) + (t6 * deltaLong5)

            Return New MyTriPoint(xa, Northing, LongLat.Z)
        End Function

        ''' <summary>
        ''' Builds a new instance on the same Datum and replays the stored Parms through AddParams.
        ''' </summary>
        Public Overrides Function CloneSansParams() As Object
            Dim p As IProjection
            p = New MyTransverseMercatorUK(Me.ProjID, Me.PaysID, Nom, Me.TypeDeProjection, Me.Datum)
            p.AddParams(Me.Parms)
            p.AngleUnite = Me.AngleUnite
            p.Unite = Me.Unite
            p.TypeCoord = Me.TypeCoord
            Return p
        End Function
        ''' <summary>
        ''' Copies the five parameter fields directly and gives Parms a shallow copy of the list.
        ''' This class keeps no derived coefficients to copy.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim p As MyTransverseMercatorUK
            p = New MyTransverseMercatorUK(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
            p.Parms = CType(Me.Parms.Clone, ArrayList)
            p.AngleUnite = Me.AngleUnite
            p.Unite = Me.Unite
            p.TypeCoord = Me.TypeCoord
            p.Lambda0 = Me.Lambda0
            p.Phi0 = Me.Phi0
            p.Scale = Me.Scale
            p.FalseNorthing = Me.FalseNorthing
            p.FalseEasting = Me.FalseEasting
            Return p
        End Function

        ' ISerialisation

        ''' <summary>
        ''' Initialise une nouvelle instance de la classe <see cref="MyTransverseMercatorUK" /> à partir d'une version sérialisée.
        ''' </summary>
        ''' <param name="info">L'objet SerializationInfo stockant les données.</param>
        ''' <param name="context">La destination (voir <see cref="StreamingContext" />) de la sérialisation.</param>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Runs the parameterless constructor so the field initializers apply, then restores
            ' values through MySerialiseur.SetValues with MyProjectionFactory as the type
            ' argument.
            MyClass.New()
            MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub

        Public Overloads Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            ' Uses the same type and flag arguments as the restoring constructor, so saving and
            ' restoring use matching arguments.
            MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub

    End Class


End Namespace
