' Projects coordinates with an orthographic view of a sphere of radius Ra, centred on (Lambda0,
' Phi0) and offset by a false easting and northing. AddParams stores the parameter list, applies
' it by position through AddParam, then calls InitialiseParametres. That method computes Ra and
' the sine and cosine of Phi0, which both transforms read, so it must run first. LongLattoXY takes
' longitude and latitude in radians in X and Y, XYtoLongLat returns them the same way, and both
' copy Z. Clone copies every field, while CloneSansParams rebuilds from the stored list.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation
Namespace GeoProjections
<Serializable()> _
Public Class MyOrthoGraphic
    Inherits MyProjectionFactory
    Implements ISerializable

    Public Lambda0 As Double = MyANGLE.DegresToRadians(3.0)
    Public Phi0 As Double = MyANGLE.DegresToRadians(0.0)
    Public FalseNorthing As Double = 6600000.0
    Public FalseEasting As Double = 700000.0

    Public Sub New()
        MyBase.New()

    End Sub
    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Orthographic"
    End Sub
    Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Orthographic"
    End Sub

    ''' <summary>
    ''' The order here differs from the oblique Mercator: 0 origin longitude and 1 origin latitude
    ''' (both given in degrees and stored in radians), 2 false easting, 3 false northing. Other
    ''' indices are ignored.
    ''' </summary>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 0 : Me.Lambda0 = MyANGLE.DegresToRadians(CType(Value, Double))
            Case 1 : Me.Phi0 = MyANGLE.DegresToRadians(CType(Value, Double))
            Case 2 : Me.FalseEasting = CType(Value, Double)
            Case 3 : Me.FalseNorthing = CType(Value, Double)
        End Select
    End Sub
    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)

        Me.Parms = CType(Value.Clone, ArrayList)
        For i As Integer = 0 To Me.Parms.Count - 1
            AddParam(i, Me.Parms(i))
        Next
        Me.InitialiseParametres()
    End Sub

    Public Sin_Orth_Origin_Lat As Double
    Public Cos_Orth_Origin_Lat As Double

    Private Ra As Double

    Private es2 As Double
    Private es4 As Double
    Private es6 As Double

    ''' <summary>
    ''' MAX_LAT is π/2; XYtoLongLat treats Phi0 as a polar origin only when it equals ±MAX_LAT
    ''' exactly.
    ''' </summary>
    Public Const MAX_LAT As Double = 1.5707963267948966

    Friend Overridable Sub InitialiseParametres()
        es2 = 2.0 * Datum.Ellipsoide.F - Datum.Ellipsoide.F * Datum.Ellipsoide.F
        es4 = es2 * es2
        es6 = es4 * es2

        ' Ra is the radius of the equal-area (authalic) sphere, from the series a(1 − e²/6 −
        ' 17e⁴/360 − 67e⁶/3024); with e² ≈ 0.0066944 it comes to about 0.998882·a.
        Ra = Datum.Ellipsoide.a * (1.0 - es2 / 6.0 - 17.0 * es4 / 360.0 - 67.0 * es6 / 3024.0)

        Sin_Orth_Origin_Lat = Math.Sin(Phi0)
        Cos_Orth_Origin_Lat = Math.Cos(Phi0)

    End Sub
    Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
            Case 1 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0))
            Case 2 : Return Format(Me.FalseEasting, "# ### ##0")
            Case 3 : Return Format(Me.FalseNorthing, "# ### ##0")
        End Select
        Return ""
    End Function

    Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return "Longitude d'origine"
            Case 1 : Return "Latitude d'origine"
            Case 2 : Return "Faux Est"
            Case 3 : Return "Faux Nord"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Inverts LongLattoXY on the sphere. The distance Rh from the false origin gives the angular
    ''' distance z from the centre through sin z = Rh/Ra, and latitude and longitude follow from z
    ''' and the direction of (dx, dy).
    ''' </summary>
    Public Overrides Function XYtoLongLat(ByVal Pt As MyTripoint) As MyTripoint

        Dim flag As Boolean
        Dim c As Double
        Dim Rh As Double
        Dim Az As Double
        Dim z As Double
        Dim sinz As Double
        Dim cosz As Double
        Dim dx, dy As Double

        flag = (Pt.X > FalseEasting + Ra Or Pt.X < FalseEasting - Ra)
        flag = Pt.Y > FalseNorthing + Ra Or Pt.Y < FalseNorthing - Ra


        flag = (Math.Sqrt(FalseEasting * FalseEasting + FalseNorthing * FalseNorthing) > FalseEasting + Ra Or _
            Math.Sqrt(FalseEasting * FalseEasting + FalseNorthing * FalseNorthing) > FalseNorthing + Ra Or _
            Math.Sqrt(FalseEasting * FalseEasting + FalseNorthing * FalseNorthing) < FalseEasting - Ra Or _
            Math.Sqrt(FalseEasting * FalseEasting + FalseNorthing * FalseNorthing) < FalseNorthing - Ra)

        dx = Pt.X - FalseEasting
        dy = Pt.Y - FalseNorthing
        ' Only the south polar branch uses Az. Atan2 keeps the quadrant, including when dy = 0.
        Az = Math.Atan2(dx, dy)
        Rh = Math.Sqrt(dx * dx + dy * dy)

        Dim Lon As Double
        Dim Lat As Double
        ' At the false origin the direction is undefined, so the centre point is returned
        ' directly; this also avoids dividing by Rh below.
        If Rh = 0.0 Then
            Lat = Phi0
            Lon = Lambda0
        Else
            c = Rh / Ra

            ' Points beyond Ra lie off the visible disc; clamping c to 1 keeps Asin defined and
            ' places such points on the disc's rim.
            If (c > 1) Then
                c = 1
            ElseIf c < -1 Then
                c = -1
            End If

            z = Math.Asin(c)
            cosz = Math.Cos(z)
            sinz = Math.Sin(z)

            ' With Phi0 = 0 and a point at (FalseEasting, FalseNorthing + Ra): c = 1, z = π/2 and
            ' cos z = 0, so latitude = asin(Ra·1·1/Ra) = π/2.
            Lat = Math.Asin(cosz * Sin_Orth_Origin_Lat + (dy * sinz * Cos_Orth_Origin_Lat / Rh))
            ' Polar origins use simpler longitude formulas: the north case measures from −dy, and
            ' the south case uses Az.
            If Phi0 = MAX_LAT Then
                Lon = Lambda0 + Math.Atan2(dx, -dy)
            ElseIf Phi0 = -MAX_LAT Then
                Lon = Lambda0 + Az
            Else
                Lon = Lambda0 + Math.Atan2(dx * sinz, Rh * Cos_Orth_Origin_Lat * cosz - dy * Sin_Orth_Origin_Lat * sinz)
            End If


        End If

        Return New MyTripoint(Lon, Lat, Pt.Z)
    End Function

    ''' <summary>
    ''' Forward transform onto the sphere of radius Ra; coslam holds the longitude difference from
    ''' Lambda0, and sinlam holds cos φ·cos Δλ.
    ''' </summary>
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTripoint) As MyTripoint
        Dim sinphi, cosphi, coslam, sinlam As Double


        sinphi = Math.Sin(LongLat.Y)
        cosphi = Math.Cos(LongLat.Y)
        coslam = LongLat.X - Lambda0
        sinlam = cosphi * Math.Cos(coslam)

        Dim ksp As Double = Sin_Orth_Origin_Lat * sinphi + Cos_Orth_Origin_Lat * sinlam
        If ksp < 0.0 Then
        End If
        If coslam > Math.PI Then
            coslam -= 2.0 * Math.PI
        End If
        If coslam < -Math.PI Then
            coslam += 2.0 * Math.PI
        End If

        ' With Phi0 = 0, a point at Lambda0 on the equator lands on (FalseEasting, FalseNorthing),
        ' and the north pole lands on (FalseEasting, FalseNorthing + Ra).
        Dim x As Double = Ra * cosphi * Math.Sin(coslam) + FalseEasting
        Dim y As Double = Ra * (Cos_Orth_Origin_Lat * sinphi - Sin_Orth_Origin_Lat * sinlam) + FalseNorthing
        Return New MyTripoint(x, y, LongLat.Z)

    End Function

    ''' <summary>
    ''' Recomputes Ra and the origin trigonometry by running the stored Parms through AddParams;
    ''' Parms must not be Nothing.
    ''' </summary>
    Public Overrides Function CloneSansParams() As Object
        Dim P As IProjection = New MyOrthoGraphic(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
        P.AddParams(Me.Parms)
        P.AngleUnite = Me.AngleUnite
        P.Unite = Me.Unite
        P.TypeCoord = Me.TypeCoord
        Return P
    End Function
    ''' <summary>
    ''' Copies the parameters and derived values directly, without running InitialiseParametres.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim P As New MyOrthoGraphic(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
        P.Parms = CType(Me.Parms.Clone, ArrayList)
        P.AngleUnite = Me.AngleUnite
        P.Unite = Me.Unite
        P.TypeCoord = Me.TypeCoord

        P.Lambda0 = Me.Lambda0
        P.Phi0 = Me.Phi0
        P.FalseNorthing = Me.FalseNorthing
        P.FalseEasting = Me.FalseEasting
        P.Sin_Orth_Origin_Lat = Me.Sin_Orth_Origin_Lat
        P.Cos_Orth_Origin_Lat = Me.Cos_Orth_Origin_Lat
        P.Ra = Me.Ra
        P.es2 = Me.es2
        P.es4 = Me.es4
        P.es6 = Me.es6
        Return P
    End Function

    ''' <summary>
    ''' Runs the parameterless constructor first, then restores values through MySerialiseur with
    ''' the same type and flags that GetObjectData uses.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

End Class
End Namespace
