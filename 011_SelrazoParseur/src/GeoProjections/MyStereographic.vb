' Converts between geographic coordinates in radians and planar easting/northing using a
' stereographic projection on a sphere whose radius comes from the datum ellipsoid. AddParams
' keeps a copy of the parameter list and applies each entry by position through AddParam. It then
' runs InitialiseParametres, which derives the sphere radius, the sine and cosine of the origin
' latitude and a polar flag. XYtoLongLat and LongLattoXY depend on those derived fields, so
' AddParams must run before any conversion. Clone copies the derived state directly, while
' CloneSansParams rebuilds it by replaying the stored parameters.
Imports Selrazo.Parseur.Serialisation
Namespace GeoProjections
<Serializable> _
Public Class MyStereographic
    Inherits MyProjectionFactory
    Implements Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Angles are held in radians. A caller assigning these fields directly must convert first,
    ''' whereas AddParam takes degrees.
    ''' </summary>
    Public Lambda0 As Double = MyANGLE.DegresToRadians(3)
    Public Phi0 As Double = MyANGLE.DegresToRadians(46.5)
    Public FalseNorthing As Double = 6600000.0
    Public FalseEasting As Double = 700000.0

    Private Stereo_Delta_Easting As Double
    Private Stereo_Delta_Northing As Double
    Private es2 As Double
    Private es4 As Double
    Private es6 As Double
    Private Stereo_Ra As Double
    Private Two_Stereo_Ra As Double
    Private Sin_Stereo_Origin_Lat As Double
    Private Cos_Stereo_Origin_Lat As Double
    ''' <summary>
    ''' Set to 1 when the origin latitude lies within 1e-10 rad of ±90° and 0 otherwise. It selects
    ''' the polar branch in both conversions.
    ''' </summary>
    Private Stereo_At_Pole As Double
    Private Const ONE As Double = Math.PI / 180 ' One degree in radians

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Stéréographic"
        Stereo_Delta_Easting = 1460090226.0
        Stereo_Delta_Northing = 1460090226.0
    End Sub

    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Stéréographic"
        Stereo_Delta_Easting = 1460090226.0
        Stereo_Delta_Northing = 1460090226.0
    End Sub
    ''' <summary>
    ''' Index 0 is the origin longitude and index 1 the origin latitude, both given in degrees.
    ''' Index 2 is the false easting and index 3 the false northing. Other indices are ignored, and
    ''' nothing derived is recomputed here.
    ''' </summary>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 0 : Lambda0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 1 : Phi0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 2 : FalseEasting = CDbl(Value)
            Case 3 : FalseNorthing = CDbl(Value)
        End Select
    End Sub


    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
        ' The list is cloned shallowly, so later changes to the caller's ArrayList leave Parms
        ' alone. A shorter list, such as {3, 46.5}, keeps the current false easting and northing.
        Parms = CType(Value.Clone(), ArrayList)
        For i As Integer = 0 To Parms.Count - 1
            AddParam(i, Parms(i))
        Next
        Call InitialiseParametres()
    End Sub

    Private Sub InitialiseParametres()
        Dim temp As Double

        es2 = Datum.Ellipsoide.F * 2.0 - (Datum.Ellipsoide.F * Datum.Ellipsoide.F)
        es4 = es2 * es2
        es6 = es4 * es2
        ' Radius of the equal-area sphere from the series a(1 − e²/6 − 17e⁴/360 − 67e⁶/3024), with
        ' e² taken as 2F − F². When F = 0 it equals a.
        Stereo_Ra = Datum.Ellipsoide.a * (1.0 - es2 / 6.0 - 17.0 * es4 / 360.0 - 67.0 * es6 / 3024.0)
        Two_Stereo_Ra = 2.0 * Stereo_Ra
        Sin_Stereo_Origin_Lat = Math.Sin(Phi0)
        Cos_Stereo_Origin_Lat = Math.Cos(Phi0)
        ' The origin sine and cosine are set before this point because the LongLattoXY call below
        ' reads them. For example, Phi0 = 90° gives Stereo_At_Pole = 1.
        If Math.Abs(Math.Abs(Phi0) - Math.PI / 2.0) < 1.0E-10 Then
            Stereo_At_Pole = 1
        Else
            Stereo_At_Pole = 0
        End If
        ' A polar or equatorial origin keeps the fixed offset. Any other origin projects a probe
        ' point through LongLattoXY, whose first coordinate is -Phi0 and whose second lies one
        ' degree (ONE) off λ0 ± π, with the sign chosen by λ0. Only the X of the result is kept.
        If Stereo_At_Pole Or (Math.Abs(Phi0) < 1.0E-10) Then
            Stereo_Delta_Easting = 1460090226.0
        Else ' Set the default constants for normal aspects
            If Lambda0 <= 0.0 Then
                temp = LongLattoXY(New MyTriPoint(-(Phi0), Math.PI + Lambda0 - ONE)).X
            Else
                temp = LongLattoXY(New MyTriPoint(-(Phi0), Lambda0 - Math.PI - ONE)).X
            End If
            Stereo_Delta_Easting = temp
        End If
    End Sub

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
            Case 0 : Return "longitude d'origine"
            Case 1 : Return "Latitude d'origine"
            Case 2 : Return "Faux Est"
            Case 3 : Return "Faux Nord"
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Removes the false origin, finds the planar radius rh and the angular distance z from the
    ''' origin, then recovers longitude (X) and latitude (Y) in radians. Z passes through unchanged.
    ''' </summary>
    Public Overrides Function XYtoLongLat(ByVal Coordonnees As MyTriPoint) As MyTriPoint
        Dim X As Double = Coordonnees.X
        Dim Y As Double = Coordonnees.Y

        Dim rh, z, sinz, cosz, Lon, Lat As Double
        Dim dY As Double

        dY = Y - FalseNorthing
        X -= FalseEasting

        rh = Math.Sqrt(X * X + dY * dY)
        ' A point within 1e-10 of the false origin maps straight to the origin, which also keeps
        ' rh = 0 out of the latitude division.
        If (Math.Abs(rh) <= 1.0E-10) Then
            Lat = Phi0
            Lon = Lambda0
        Else
            ' Inverts rh = 2R·tan(z/2). For example, rh = 2R gives z = 2·atan(1) = π/2, a point
            ' 90° from the origin.
            z = 2.0 * Math.Atan(rh / Two_Stereo_Ra)

            sinz = Math.Sin(z)
            cosz = Math.Cos(z)

            ' In the polar case the longitude comes from the direction of the offset alone. The
            ' sign of dY is flipped for a north-pole origin.
            If (Stereo_At_Pole <> 0) Then
                If Phi0 > 0.0 Then
                    Lon = Lambda0 + Math.Atan2(X, -dY)
                Else
                    Lon = Lambda0 + Math.Atan2(X, dY)
                End If
            Else
                ' Stereo_At_Pole = False
                Lon = Lambda0 + Math.Atan2((X * sinz),
                                           (rh * Cos_Stereo_Origin_Lat *
                                            cosz -
                                            dY * sinz * Sin_Stereo_Origin_Lat))

            End If

            'suite : wikipedia ( PHi doit etre en radian pour le laitude donc......)
            Lat = Math.Asin(cosz * Sin_Stereo_Origin_Lat + ((dY * sinz * Cos_Stereo_Origin_Lat) / rh))


        End If

        Return New MyTriPoint(Lon, Lat, Coordonnees.Z)
    End Function
    ''' <summary>
    ''' A is 1 + sinφ0 sinφ + cosφ0 cosφ cosΔλ. It is 0 for the point opposite the origin, where the
    ''' Double division yields a non-finite result rather than raising an exception.
    ''' </summary>
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
        Dim Rh As Double, t As Double, Cosphi As Double, SinPhi As Double, dlam As Double, Coslam As Double, r As Double, Sinlam As Double, sinX As Double, cosX As Double, A As Double, y As Double, X As Double
        Dim Lon As Double = LongLat.X
        Dim Lat As Double = LongLat.Y
        Dim V As Double

        Rh = 0
        r = 0

        SinPhi = Math.Sin(Lat)
        Cosphi = Math.Cos(Lat)
        dlam = Lon - Lambda0
        Coslam = Math.Cos(dlam)
        A = 1 + Sin_Stereo_Origin_Lat * SinPhi + Cos_Stereo_Origin_Lat * Cosphi * Coslam
        ' If points to stereographic projection functions to the stereographic projection subroutines.
        If (Stereo_At_Pole <> 0) Then
            ' Here y holds the easting and X the northing, matching the order of the returned
            ' point. A point at either pole maps to the false origin.
            If Math.Abs(Math.Abs(Lat) - Math.PI / 2.0) < 1.0E-10 Then
                y = FalseEasting
                X = FalseNorthing
            Else
                If (Phi0 > 0.0) Then
                    ' Uses Rh = 2R·tan(π/4 − φ/2) for a north-pole origin, so φ = 0 gives
                    ' 2R·tan(π/4) = 2R. A south-pole origin uses +φ/2 and flips the northing sign.
                    Rh = Two_Stereo_Ra * Math.Tan(Math.PI / 4.0 - Lat / 2.0)
                    y = FalseEasting + Rh * Math.Sin(dlam)
                    X = FalseNorthing + -Rh * Coslam
                Else
                    Rh = Two_Stereo_Ra * Math.Tan(Math.PI / 4.0 + Lat / 2.0)
                    y = FalseEasting + Rh * Math.Sin(dlam)
                    X = FalseNorthing + Rh * Coslam
                End If
            End If

        Else  ' This is the most likely process.
            ' For an equatorial origin A reduces to 1 + cosφ cosΔλ. The origin itself then gives V
            ' = 1, r = R and a northing equal to FalseNorthing.
            If (Math.Abs(Phi0) <= 1.0E-10) Then
                V = 2 / (1 + Cosphi * Coslam)
                r = Stereo_Ra * V

                X = FalseNorthing + r * SinPhi
            Else
                V = 2 / A
                r = (Stereo_Ra * V)

                X = FalseNorthing + r * (Cos_Stereo_Origin_Lat * SinPhi - Sin_Stereo_Origin_Lat * Cosphi * Coslam)

            End If

            y = FalseEasting + r * Cosphi * Math.Sin(dlam)
        End If

        Return New MyTriPoint(y, X, LongLat.Z)
    End Function

    Public Overrides Function CloneSansParams() As Object
        Dim MyStereo As IProjection
        MyStereo = New MyStereographic(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        MyStereo.AddParams(Parms)
        MyStereo.AngleUnite = AngleUnite
        MyStereo.Unite = Unite
        MyStereo.TypeCoord = TypeCoord
        Return CType(MyStereo, Object)
    End Function
    ''' <summary>
    ''' Copies parameters and every cached constant without calling InitialiseParametres, so the
    ''' copy matches this instance even if its fields were set without AddParams.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim MyStereo As New MyStereographic(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        MyStereo.Parms = CType(Parms.Clone, ArrayList)
        MyStereo.AngleUnite = AngleUnite
        MyStereo.Unite = Unite
        MyStereo.TypeCoord = TypeCoord

        MyStereo.Lambda0 = Lambda0
        MyStereo.Phi0 = Phi0
        MyStereo.FalseNorthing = FalseNorthing
        MyStereo.FalseEasting = FalseEasting
        MyStereo.Stereo_At_Pole = Stereo_At_Pole
        MyStereo.Stereo_Ra = Stereo_Ra
        MyStereo.Two_Stereo_Ra = Two_Stereo_Ra
        MyStereo.Cos_Stereo_Origin_Lat = Cos_Stereo_Origin_Lat
        MyStereo.Sin_Stereo_Origin_Lat = Sin_Stereo_Origin_Lat
        MyStereo.es2 = es2
        MyStereo.es4 = es4
        MyStereo.es6 = es6
        MyStereo.Stereo_Delta_Easting = Stereo_Delta_Easting
        MyStereo.Stereo_Delta_Northing = Stereo_Delta_Northing
        Return CType(MyStereo, Object)
    End Function
#Region "Serialisation"

    ''' <summary>
    ''' Runs the parameterless constructor, then passes the stored values to MySerialiseur with
    ''' MyProjectionFactory as the type argument. The derived constants are not recomputed here.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub


    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        'on doit gérer les valeurs du param
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
#End Region
End Class
End Namespace
