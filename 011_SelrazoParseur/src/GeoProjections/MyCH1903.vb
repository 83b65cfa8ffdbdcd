' Converts between projected easting/northing and longitude/latitude in radians on the ellipsoid
' given by Datum.Ellipsoide. It maps the ellipsoid onto a sphere, rotates the sphere about the
' origin Lambda0/Phi0 and applies a Mercator formula on the rotated sphere, adding the false
' offsets. Parameters arrive by index through AddParam, or as a list through AddParams, which
' keeps a copy in Parms so CloneSansParams can replay it. Both conversions recompute their
' constants from Phi0 and the ellipsoid on every call, so no setup step is needed after a
' parameter changes. Z passes through unchanged.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections
<Serializable()> Public Class MyCH1903
    Inherits MyProjectionFactory
    Implements ISerializable
    ''' <summary>
    ''' Angles are held in radians; the defaults of 3 and 46.5 degrees and the two offsets below
    ''' stay in force until AddParam overrides them.
    ''' </summary>
    Public Lambda0 As Double = MyANGLE.DegresToRadians(3.0)
    Public Phi0 As Double = MyANGLE.DegresToRadians(46.5)
    Public FalseNorthing As Double = 6600000
    Public FalseEasting As Double = 700000
    Public Sub New()

    End Sub
    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Transverse Mercator (Suisse)"
    End Sub

    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Transverse Mercator (Suisse)"
    End Sub

    ''' <summary>
    ''' Index 0 is the origin longitude and 1 the origin latitude, both taken in degrees and stored
    ''' in radians; 2 is the false easting and 3 the false northing. Any other index is ignored
    ''' without error.
    ''' </summary>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 0
                Lambda0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 1
                Phi0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 2
                FalseEasting = CDbl(Value)
            Case 3
                FalseNorthing = CDbl(Value)
        End Select
    End Sub
    ''' <summary>
    ''' Stores a clone, so later edits to the caller's list don't change Parms, then applies the
    ''' entries in order. Entries past index 3 stay in Parms but have no effect.
    ''' </summary>
    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
        Parms = CType(Value.Clone, System.Collections.ArrayList)
        For Index As Integer = 0 To Parms.Count - 1
            AddParam(Index, Parms.Item(Index))
        Next
    End Sub

    ''' <summary>
    ''' Angles are turned back into degrees for a DMS string, and offsets are formatted as whole
    ''' numbers. An unknown index gives an empty string.
    ''' </summary>
    Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0
                Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
            Case 1
                Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0))
            Case 2
                Return Format(CDbl(FalseEasting), "# ### ##0")
            Case 3
                Return Format(CDbl(FalseNorthing), "# ### ##0")
        End Select
        Return ""
    End Function

    Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0
                Return "longitude d'origine"
            Case 1
                Return "Latitude d'origine"
            Case 2
                Return "Faux Est"
            Case 3
                Return "Faux Nord"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Inverse: removes the false offsets, undoes the Mercator step on the sphere, rotates back and
    ''' iterates to recover latitude. Example: an input of exactly (FalseEasting, FalseNorthing)
    ''' gives X = Y = 0, so D4 = 0, D3 = 0, D5 = ri and lon = Lambda0.
    ''' </summary>
    Public Overrides Function XYtoLongLat(ByVal Coordonnees As MyTriPoint) As MyTriPoint
        Dim phi1 As Double, fi As Double, ri As Double, Di As Double, D2 As Double, D3 As Double, D4 As Double, D5 As Double
        ' phi1 is the sphere radius that scales X and Y, fi the longitude scale between ellipsoid
        ' and sphere, ri the sphere latitude of the origin and D2 the constant that maps Phi0 onto
        ' ri. LongLattoXY recomputes the same values as D1, D2, D3 and d.
        phi1 = Datum.Ellipsoide.a * Math.Sqrt(1 - Datum.Ellipsoide.e2) / (1.0 - Datum.Ellipsoide.e2 * System.Math.Pow(System.Math.Sin(Phi0), 2.0))

        fi = Math.Sqrt(1.0 + Datum.Ellipsoide.e2 / (1.0 - Datum.Ellipsoide.e2) * System.Math.Pow(System.Math.Cos(Phi0), 4.0))
        ri = System.Math.Asin(System.Math.Sin(Phi0) / fi)

        D2 = Math.Log(Math.Tan(Math.PI / 4.0 + ri / 2.0)) - fi * Math.Log(Math.Tan(Math.PI / 4.0 + Phi0 / 2.0)) + fi * Datum.Ellipsoide.e / 2.0 * Math.Log((1.0 + Datum.Ellipsoide.e * Math.Sin(Phi0)) / (1.0 - Datum.Ellipsoide.e * Math.Sin(Phi0)))
        Dim lat As Double, lon As Double

        Dim X As Double = Coordonnees.X - FalseEasting
        Dim Y As Double = Coordonnees.Y - FalseNorthing
        ' D4 and D3 are the longitude and latitude on the rotated sphere, the latter from the
        ' inverse Mercator formula. D5 and the new D4 rotate them back by ri.
        D4 = X / phi1
        D3 = (2.0 * (Math.Atan(Math.Exp(Y / phi1)) - Math.PI / 4.0))
        D5 = Math.Asin(System.Math.Cos(ri) * Math.Sin(D3) + Math.Sin(ri) * Math.Cos(D3) * Math.Cos(D4))
        D4 = (Math.Atan(Math.Sin(D4) / (System.Math.Cos(ri) * Math.Cos(D4) - Math.Sin(ri) * Math.Tan(D3))))
        lon = Lambda0 + D4 / fi
        lat = D5
        Dim D1 As Integer
        D1 = 1
        ' Fixed-point loop: each pass puts the latest lat into the eccentricity term and stops
        ' once two successive values differ by less than 1e-12 rad. It runs at most 100 passes and
        ' then returns the last value as it stands.
        While (D1 < 101)
            Di = (1 / fi * (Math.Log(Math.Tan(Math.PI / 4.0 + (D5 / 2.0))) - D2) + Datum.Ellipsoide.e * Math.Log(Math.Tan(Math.PI / 4.0 + Math.Asin(Datum.Ellipsoide.e * Math.Sin(lat)) / 2.0)))

            D3 = (lat)
            lat = (2.0 * Math.Atan(Math.Exp(Di)) - Math.PI / 2.0)
            If (Math.Abs(lat - D3) < 0.000000000001) Then
                Exit While
            End If
            D1 += 1
        End While

        Return New MyTriPoint(lon, lat, Coordonnees.Z)
    End Function

    ''' <summary>
    ''' Forward: X is longitude and Y latitude in radians. Phi2 is the latitude on the sphere and r
    ''' the sphere longitude from the origin; D4 and the reassigned D3 are the coordinates after
    ''' rotating by the origin's sphere latitude. At longitude Lambda0, r = 0, so D4 = 0 and x
    ''' equals FalseEasting.
    ''' </summary>
    Public Overrides Function LongLattoXY(ByVal Coordonnees As MyTriPoint) As MyTriPoint
        'Formule directe de transformation
        Dim Phi2 As Double
        Dim d As Double, r As Double
        Dim D1 As Double, D2 As Double, D3 As Double, D4 As Double

        D1 = Datum.Ellipsoide.a * Math.Sqrt(1.0 - Datum.Ellipsoide.e2) / (1.0 - Datum.Ellipsoide.e2 * System.Math.Pow(System.Math.Sin(Phi0), 2.0))

        D2 = Math.Sqrt(1.0 + Datum.Ellipsoide.e2 / (1 - Datum.Ellipsoide.e2) * System.Math.Pow(System.Math.Cos(Phi0), 4.0))
        D3 = System.Math.Asin(System.Math.Sin(Phi0) / D2)
        d = (Math.Log(Math.Tan(Math.PI / 4.0 + D3 / 2.0)) - D2 * Math.Log(Math.Tan(Math.PI / 4.0 + Phi0 / 2.0)) + D2 * Datum.Ellipsoide.e / 2.0 * Math.Log((1.0 + Datum.Ellipsoide.e * Math.Sin(Phi0)) / (1.0 - Datum.Ellipsoide.e * Math.Sin(Phi0))))

        Phi2 = (2.0 * (Math.Atan(Math.Exp((D2 * Math.Log(Math.Tan(Math.PI / 4.0 + Coordonnees.Y / 2.0)) - D2 * Datum.Ellipsoide.e / 2.0 * Math.Log((1.0 + Datum.Ellipsoide.e * Math.Sin(Coordonnees.Y)) / (1.0 - Datum.Ellipsoide.e * Math.Sin(Coordonnees.Y)))) + d)) - Math.PI / 4.0))

        r = D2 * (Coordonnees.X - Lambda0)
        D4 = Math.Atan(Math.Sin(r) / (Math.Sin(D3) * Math.Tan(Phi2) + Math.Cos(D3) * Math.Cos(r)))

        D3 = System.Math.Asin(System.Math.Cos(D3) * Math.Sin(Phi2) - Math.Sin(D3) * Math.Cos(Phi2) * Math.Cos(r))


        Dim x As Double, y As Double
        x = (FalseEasting + D1 * D4)
        y = (FalseNorthing + D1 / 2.0 * Math.Log((1.0 + Math.Sin(D3)) / (1.0 - Math.Sin(D3))))

        Return New MyTriPoint(x, y, Coordonnees.Z)

    End Function

    ''' <summary>
    ''' Replays Parms through AddParams, so the angles and offsets come back from the list. Values
    ''' set only through AddParam, and absent from Parms, are not carried over, unlike Clone, which
    ''' copies the fields directly.
    ''' </summary>
    Public Overrides Function CloneSansParams() As Object
        Dim T As IProjection = New MyCH1903(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        T.AddParams(Parms)
        T.AngleUnite = AngleUnite
        T.Unite = Unite
        T.TypeCoord = TypeCoord
        Return T
    End Function

    Public Overrides Function Clone() As Object
        Dim T = New MyCH1903(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        T.Parms = CType(Parms.Clone(), System.Collections.ArrayList)
        T.AngleUnite = AngleUnite
        T.Unite = Unite
        T.TypeCoord = TypeCoord
        T.Lambda0 = Lambda0
        T.Phi0 = Phi0
        T.FalseNorthing = FalseNorthing
        T.FalseEasting = FalseEasting
        Return T
    End Function
    ''' <summary>
    ''' Deserialisation starts from the field defaults. MySerialiseur.SetValues then restores state
    ''' with the same type and flags that GetObjectData passes to GetValues.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
    Public Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
End Class
End Namespace
