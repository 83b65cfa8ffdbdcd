' Implements the Van der Grinten projection on a sphere whose radius RA is derived from the
' datum's ellipsoid, with the forward formulas in LongLattoXY and the inverse ones in XYtoLongLat,
' plus MyWGS84, a pass-through projection for plain longitude/latitude. Parameters arrive by index
' as an ArrayList through AddParams, which stores a copy and applies each entry with AddParam; for
' Van der Grinten it then computes the constants both formulas rely on, so AddParams must run
' before any conversion. Clone copies fields directly, while CloneSansParams rebuilds the object
' and replays the stored parameters. Both classes hand serialisation to MySerialiseur.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation
Imports Selrazo

Namespace GeoProjections
    <Serializable()> _
    Public Class MyVanDerGrinten
    Inherits MyProjectionFactory
    Implements ISerializable

#Region "Ancien code"
    ''' <summary>
    ''' Stored in radians, as are all angles inside the formulas; these defaults apply until
    ''' AddParam indices 0, 1 and 2 replace them.
    ''' </summary>
    Public Lambda0 As Double = MyANGLE.DegresToRadians(3)   ' Longitude origine
    Public FalseNorthing As Double = 6600000  ' faux nord
    Public FalseEasting As Double = 700000  ' faux est

    ''' <summary>
    ''' 2/π, π/3, 1/3 and π/2 written as literals.
    ''' </summary>
    Public Const TWO_OVER_PI As Double = 0.6366197723675814
    Public Const PI_OVER_3 As Double = 1.0471975511965976
    Public Const ONE_THIRD As Double = 0.3333333333333333
    Public Const MAX_LAT As Double = 1.5707963267948966

    ''' <summary>
    ''' es2 is the eccentricity squared and es4 and es6 its powers, all set by InitialiseParametres
    ''' from the flattening.
    ''' </summary>
    Private es2 As Double ' e/f  spherical form fact. for angular linear param.
    Private es4 As Double
    Private es6 As Double

    ''' <summary>
    ''' RA and PI_RA stay zero until InitialiseParametres runs, so no conversion gives meaningful
    ''' results before AddParams.
    ''' </summary>
    Private RA As Double ' Major axis divided by apparent spheric ratio.
    Private PI_RA As Double ' Convenience constants.

    Public Van_Max_Northing As Double
    Public Van_Min_Northing As Double
    Public Van_Max_Easting As Double
    Public Van_Min_Easting As Double

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Both constructors set the same label and bounds; they differ only in whether the base
    ''' receives a datum identifier or a datum object.
    ''' </summary>
    Public Sub New(ProjID As Short, PaysID As Short, Nom As String, TypeDeProjection As MyTypeDeProjection, DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Van Der Grinten"
        ' Initialisation des var ci-apres
        Van_Max_Northing = 16902288
        Van_Min_Northing = -16902288
        Van_Max_Easting = 20037509
        Van_Min_Easting = -20037509
    End Sub

    Public Sub New(ProjID As Short, PaysID As Short, Nom As String, TypeDeProjection As MyTypeDeProjection, Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Van Der Grinten"
        ' Initialisation des var ci-apres
        Van_Max_Northing = 16902288
        Van_Min_Northing = -16902288
        Van_Max_Easting = 20037509
        Van_Min_Easting = -20037509
    End Sub

    ''' <summary>
    ''' Index 0 takes degrees and stores radians, indices 1 and 2 take false easting and northing as
    ''' given, and any other index is ignored; CDbl throws if a value cannot be converted.
    ''' </summary>
    Public Overrides Sub AddParam(Index As Integer, Value As Object)
        Select Case Index
            Case 0
                Lambda0 = MyANGLE.DegresToRadians(CDbl(Value))
            Case 1
                FalseEasting = CDbl(Value)
            Case 2
                FalseNorthing = CDbl(Value)
        End Select
    End Sub

    Public Overrides Sub AddParams(Value As System.Collections.ArrayList)
        ' Cloned so later changes by the caller do not alter Parms; the clone is shallow, so the
        ' elements themselves are shared.
        Parms = CType(Value.Clone, ArrayList)
        For i As Integer = 0 To Parms.Count - 1
            AddParam(i, Parms(i))
        Next
        ' Runs after every parameter is applied and reads the datum's ellipsoid, so Datum must
        ' already be set.
        InitialiseParametres()
    End Sub

    Private Sub InitialiseParametres()
        ' es2 = 2F − F²: F = 0 gives es2 = 0 and RA = a, a sphere of radius a.
        es2 = 2 * Datum.Ellipsoide.F - Datum.Ellipsoide.F * Datum.Ellipsoide.F
        es4 = es2 * es2
        es6 = es4 * es2

        ' Series for the radius of the sphere with the same area as the ellipsoid: with a = 6 378
        ' 137 and F = 1/298.257223563, es2 ≈ 0.0066944, the bracket ≈ 0.9988822 and RA ≈ 6 371
        ' 007.
        RA = Datum.Ellipsoide.a * (1 - es2 / 6 - 17 * es4 / 360 - 67 * es6 / 3024)
        PI_RA = Math.PI * RA
    End Sub

    ''' <summary>
    ''' Open interval: x must lie strictly between v − epsilon and v + epsilon.
    ''' </summary>
    Private Function FLOAT_EQ(x As Double, v As Double, epsilon As Double) As Boolean
        Return (v - epsilon < x And x < v + epsilon)
    End Function

    Public Overrides Function GetFormattedValueParam(Index As Integer) As String
        Select Case Index
            Case 0
                Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
            Case 1
                ' Spaces in the pattern are literal, so 6600000 shows as 6 600 000.
                Return Format(FalseEasting, "# ### ##0")
            Case 2
                Return Format(FalseNorthing, "# ### ##0")
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Labels for the same indices AddParam reads; any other index gives an empty string.
    ''' </summary>
    Public Overrides Function GetTexteParam(Index As Integer) As String
        Select Case Index
            Case 0
                Return ("Longitude d'origine")
            Case 1
                Return ("Faux Est")
            Case 2
                Return ("Faux Nord")
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Easting and northing, less the false offsets, are scaled by PI_RA, so a point on the equator
    ''' 180° from Lambda0 gives x = 1; the result is in radians and Z passes through unchanged.
    ''' </summary>
    Public Overrides Function XYtoLongLat(Pt As MyTriPoint) As MyTriPoint
        Dim temp As Double

        Dim Nord As Double = Pt.Y - FalseNorthing
        Dim Est As Double = Pt.X - FalseEasting

        Dim HalfE As Double
        Dim HalfPi As Double
        Dim Alpha As Double
        Dim Ca As Double
        Dim Cb As Double
        Dim Cc As Double
        Dim Cd As Double
        Dim Ct As Double
        Dim Big_A As Double
        Dim M As Double
        Dim sin_phi As Double
        Dim dummy, r2 As Double
        Dim x, y As Double
        Dim lam, phi As Double

        x = Est / PI_RA
        y = Nord / PI_RA
        r2 = x * x
        temp = y * y
        HalfE = r2 + temp

        HalfPi = 2 * temp 'Use this variable because of MSVC++ compiler bug
        ' Latitude comes from a root of a cubic built from x² and y², solved with the
        ' trigonometric form; it is computed for |y| and the sign of y is restored afterwards.
        If (y = 0) Then
            phi = 0
        Else
            Ca = -Math.Abs(y) * (1 + HalfE)
            Cb = Ca - HalfPi + r2
            Cc = -2 * Ca + 1 + HalfPi + HalfE * HalfE
            Cd = Cb / (3 * Cc)
            sin_phi = Cc * Cc
            Ct = temp / Cc + (2 * Cb * Cb * Cb / (sin_phi * Cc) - 9 * Ca * Cb / sin_phi) / 27
            Alpha = (Ca - Cb * Cd) / Cc
            M = 2 * Math.Sqrt(-ONE_THIRD * Alpha)
            Big_A = 3 * Ct / (Alpha * M)
            ' When the arccos argument falls outside [-1, 1], the latitude is set to the pole
            ' rather than letting Acos return NaN.
            If (Big_A > 1 Or Big_A < -1) Then
                phi = MAX_LAT
            Else
                dummy = ONE_THIRD * Math.Acos(3 * Ct / (Alpha * M))
                phi = Math.PI * (-M * Math.Cos(dummy + PI_OVER_3) - Cd)
            End If
        End If
        If (y < 0) Then
            phi = -phi
        End If

        ' Example: Nord = 0 and Est = 0.5·PI_RA give x = 0.5 and y = 0, so phi = 0 and lam =
        ' π(0.25 − 1 + √1.5625)/1 + Lambda0 = π/2 + Lambda0, matching the equator branch of
        ' LongLattoXY.
        If (x = 0) Then
            lam = Lambda0
        Else
            lam = Math.PI * (HalfE - 1 + Math.Sqrt(1 + (2 * r2 - HalfPi) + HalfE * HalfE)) / (2 * x) + Lambda0
        End If

        Return (New MyTriPoint(lam, phi, Pt.Z))
    End Function

    ''' <summary>
    ''' LongLat.X and LongLat.Y are longitude and latitude in radians, like Lambda0; Z is copied to
    ''' the result.
    ''' </summary>
    Public Overrides Function LongLattoXY(LongLat As MyTriPoint) As MyTriPoint
        Dim Dlam As Double
        Dim Al, Al2, Big_G As Double
        Dim G As Double
        Dim P2, Sin_Th, Cos_Th As Double
        Dim x, y As Double
        Dim lam, phi As Double

        lam = LongLat.X
        phi = LongLat.Y

        Dlam = lam - Lambda0

        ' On the equator, x grows linearly with the longitude offset and y is the false northing.
        If (phi = 0) Then
            x = RA * Dlam + FalseEasting
            y = FalseNorthing
        Else
            Dim PFx As Double
            Dim Th As Double
            Dim Big_P, Three_Al2, Big_PA2 As Double

            ' Near the central meridian (|Dlam| < 1e-6) or within 1e-5 of either pole the general
            ' formulas cannot be used, since Al divides by Dlam and at the pole Sin_Th + Cos_Th −
            ' 1 is zero, so a direct formula along the central meridian takes over.
            If (Math.Abs(Dlam) < 0.000001 Or FLOAT_EQ(phi, MAX_LAT, 0.00001)) Or FLOAT_EQ(phi, -MAX_LAT, 0.00001) Then
                PFx = Math.Abs(TWO_OVER_PI * phi)
                ' Clamping keeps Asin in its domain when |phi| exceeds π/2.
                If (PFx > 1) Then
                    PFx = 1
                ElseIf (PFx < -1) Then
                    PFx = -1
                End If
                Th = Math.Asin(PFx)
                x = FalseEasting
                ' At the pole Th = π/2 and tan(π/4) = 1, so y = FalseNorthing ± PI_RA with x =
                ' FalseEasting.
                y = PI_RA * Math.Tan(Th / 2)
                If (phi < 0) Then
                    y = -y
                End If
                y = y + FalseNorthing
            Else
                ' The general case works on |Dlam| and |phi| and applies the signs afterwards, so
                ' the map is symmetric about the central meridian and the equator.
                Al = 0.5 * Math.Abs(Math.PI / Dlam - Dlam / Math.PI)
                PFx = Math.Abs(TWO_OVER_PI * phi)
                If (PFx > 1) Then
                    PFx = 1
                ElseIf (PFx < -1) Then
                    PFx = -1
                End If
                Th = Math.Asin(PFx)
                Sin_Th = Math.Sin(Th)
                Cos_Th = Math.Cos(Th)

                G = Cos_Th / (Sin_Th + Cos_Th - 1)
                P2 = G * (2 / Sin_Th - 1)
                Al2 = Al * Al
                Big_G = P2 * P2
                Big_P = G - Big_G
                Three_Al2 = Big_G + Al2
                Big_PA2 = Al2 + G
                x = PI_RA * (Al * Big_P + Math.Sqrt(Al2 * Big_P * Big_P - Three_Al2 * (G * G - Big_G))) / Three_Al2

                If (Dlam < 0) Then
                    x = -x
                End If
                x = x + FalseEasting
                y = PI_RA * (P2 * Big_PA2 - Al * Math.Sqrt((Al2 + 1) * Three_Al2 - Big_PA2 * Big_PA2)) / Three_Al2

                If (phi < 0) Then
                    y = -y
                End If
                y = y + FalseNorthing
            End If
        End If

        Return New MyTriPoint(x, y, LongLat.Z)
    End Function

    ''' <summary>
    ''' Builds a new instance and replays Parms through AddParams, so the derived constants are
    ''' recomputed from the datum; the unit and coordinate-type settings are then copied.
    ''' </summary>
    Public Overrides Function CloneSansParams() As Object
        Dim C As IProjection = New MyVanDerGrinten(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        C.AddParams((Parms))
        C.AngleUnite = AngleUnite
        C.Unite = Unite
        C.TypeCoord = TypeCoord
        Return C
    End Function

    ''' <summary>
    ''' Copies Parms and every parameter and derived field directly, without calling
    ''' InitialiseParametres.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim C As MyVanDerGrinten = New MyVanDerGrinten(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        C.Parms = CType(Parms.Clone, ArrayList)
        C.AngleUnite = AngleUnite
        C.Unite = Unite
        C.TypeCoord = TypeCoord

        C.Lambda0 = Lambda0 ' Longitude origine
        C.FalseNorthing = FalseNorthing  ' faux nord
        C.FalseEasting = FalseEasting  ' faux est

        C.es2 = es2
        C.es4 = es4
        C.es6 = es6

        C.RA = RA
        C.PI_RA = PI_RA
        Return C
    End Function

#End Region

#Region "SERIALISATION"

    ''' <summary>
    ''' Deserialisation starts from the parameterless constructor and lets MySerialiseur.SetValues
    ''' restore the object; GetObjectData calls GetValues with the same type and flags, so both
    ''' directions agree.
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

    Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

#End Region

    End Class

    ''' <summary>
    ''' Identity projection: both conversion methods return their argument, so in a transform only
    ''' the unit conversions around them and any datum shift change the point.
    ''' </summary>
    <Serializable()> _
    Public Class MyWGS84
        Inherits MyProjectionFactory
        Implements ISerializable

#Region "Ancien code"

        Public Sub New()

        End Sub

        Public Sub New(ProjID As Short, PaysID As Short, Nom As String, TypeDeProjection As MyTypeDeProjection, DatumID As String)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
            Libelle = "Longitude / Latitude (WGS84)"
        End Sub

        Public Sub New(ProjID As Short, PaysID As Short, Nom As String, TypeDeProjection As MyTypeDeProjection, Datum As IDatum)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            Libelle = "Longitude / Latitude (WGS84)"
        End Sub

        ''' <summary>
        ''' No index is handled, so every parameter is ignored; AddParams still keeps a copy in
        ''' Parms, which both clone methods pass on.
        ''' </summary>
        Public Overrides Sub AddParam(Index As Integer, Value As Object)
            Select Case Index
            End Select
        End Sub

        Public Overrides Sub AddParams(Value As System.Collections.ArrayList)
            Parms = CType(Value.Clone, ArrayList)
            For i As Integer = 0 To Parms.Count - 1
                AddParam(i, Parms(i))
            Next
        End Sub

        Public Overrides Function GetFormattedValueParam(Index As Integer) As String
            Return ""
        End Function

        Public Overrides Function GetTexteParam(Index As Integer) As String
            Return ("")
        End Function

        Public Overrides Function XYtoLongLat(Pt As MyTriPoint) As MyTriPoint
            Return Pt
        End Function

        Public Overrides Function LongLattoXY(LongLat As MyTriPoint) As MyTriPoint
            Return LongLat
        End Function

        Public Overrides Function CloneSansParams() As Object
            Dim C As IProjection = New MyWGS84(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            C.AddParams((Parms))
            C.AngleUnite = AngleUnite
            C.Unite = Unite
            C.TypeCoord = TypeCoord
            Return C
        End Function

        ''' <summary>
        ''' Copies Parms and the unit and coordinate-type settings, the only state this class sets
        ''' beyond the constructor.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim C As New MyWGS84(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            C.Parms = CType(Parms.Clone, ArrayList)
            C.AngleUnite = AngleUnite
            C.Unite = Unite
            C.TypeCoord = TypeCoord
            Return C
        End Function

#End Region

#Region "SERIALISATION"

        ''' <summary>
        ''' Same serialisation scheme as MyVanDerGrinten, with the same type argument and flags in
        ''' both directions.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub

        Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
        End Sub

#End Region

    End Class

End Namespace
