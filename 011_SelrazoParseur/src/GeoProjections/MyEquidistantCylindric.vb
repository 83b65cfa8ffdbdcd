' Converts between geographic coordinates in radians and plane coordinates for an equidistant
' cylindrical projection on a sphere whose radius is derived from the datum's ellipsoid. Setup
' goes through AddParams. It stores a copy of the parameter list, feeds each entry to AddParam by
' position, and then calls InitialiseParametres. InitialiseParametres caches the radius, the scale
' along the standard parallel and the easting bounds. LongLattoXY and XYtoLongLat read only those
' cached fields, so they give meaningful results only after that sequence has run. Clone copies
' the cached fields directly, while CloneSansParams rebuilds them by replaying the stored
' parameters.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation
Namespace GeoProjections
<Serializable()> Public Class MyEquidistantCylindric
    Inherits MyProjectionFactory
    Implements ISerializable

    ''' <summary>
    ''' Field initialisers give the origin a default of 3° longitude and 46.5° latitude in radians,
    ''' with false offsets in plane units, and AddParam overwrites them.
    ''' </summary>
    Public Lambda0 As Double = MyANGLE.DegresToRadians(3)   '0.0523598775
    Public Phi0 As Double = MyANGLE.DegresToRadians(46.5)    '0.81208559357
    Public FalseNorthing As Double = 6600000
    Public FalseEasting As Double = 700000
    ''' <summary>
    ''' Longitude offset added on one side of the opposite meridian when InitialiseParametres probes
    ''' the easting bounds.
    ''' </summary>
    Public Const one As Double = 0.017453292519943295

    ''' <summary>
    ''' These are defaults for the parameterless constructor; the other constructors replace them,
    ''' and InitialiseParametres recomputes the two easting bounds.
    ''' </summary>
    Public Eqcy_Delta_Northing As Double = 8451144
    Public Eqcy_Max_Easting As Double = 16902288
    Public Eqcy_Min_Easting As Double = -16902288

    Private Cos_Eqcy_Std_Parallel As Double

    ''' <summary>
    ''' Ra·cos(Phi0) is the plane distance per radian of longitude, used by both conversion
    ''' directions.
    ''' </summary>
    Private Ra_Cos_Eqcy_Std_Parallel As Double

    ''' <summary>
    ''' Ra is the sphere radius used by both conversions, and es2, es4 and es6 are the squared
    ''' eccentricity and its powers from which it is derived.
    ''' </summary>
    Private Ra As Double
    Private es As Double
    Private es2 As Double
    Private es4 As Double
    Private es6 As Double

    Sub New()
    End Sub

    ''' <summary>
    ''' Both parameterised constructors set the same label and bounds; they differ only in taking
    ''' the datum as an identifier or as an object.
    ''' </summary>
    Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Equidistant Cylindric"
        Eqcy_Delta_Northing = 10007555
        Eqcy_Max_Easting = 2.001511e+07
        Eqcy_Min_Easting = -2.001511e+07
    End Sub

    Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Equidistant Cylindric"
        Eqcy_Delta_Northing = 10007555
        Eqcy_Max_Easting = 2.001511e+07
        Eqcy_Min_Easting = -2.001511e+07
    End Sub

    ''' <summary>
    ''' Maps a parameter by position: 0 is the origin longitude and 1 the standard parallel, both
    ''' given in decimal degrees and stored in radians; 2 is the false easting and 3 the false
    ''' northing. Other indexes are ignored. Cached values are not refreshed here, so
    ''' InitialiseParametres must run afterwards.
    ''' </summary>
    Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 0
                Lambda0 = MyANGLE.DegresToRadians(CDbl(Value)) 'Root Longitude in dec Degree Convert to radians
            Case 1
                Phi0 = MyANGLE.DegresToRadians(CDbl(Value)) 'Parralèle Standard 1
            Case 2
                FalseEasting = CDbl(Value)
            Case 3
                FalseNorthing = CDbl(Value)
        End Select
    End Sub

    Overrides Sub AddParams(ByVal Value As ArrayList)
        ' The list is cloned so later additions or removals in the caller's list do not change the
        ' stored parameters. A list shorter than four entries leaves the remaining fields at their
        ' current values.
        Me.Parms = CType(Value.Clone, ArrayList)
        For i As Integer = 0 To Me.Parms.Count - 1
            AddParam(i, Me.Parms(i))
        Next i

        InitialiseParametres()
    End Sub

    Friend Overridable Sub InitialiseParametres()

        ' es2 = 2F − F² turns the ellipsoid flattening into the squared eccentricity; Ra then
        ' scales the semi-major axis by a series in its powers, so F = 0 gives Ra = a.
        es2 = 2 * Datum.Ellipsoide.F - Datum.Ellipsoide.F * Datum.Ellipsoide.F
        es4 = es2 * es2
        es6 = es4 * es2
        Ra = Datum.Ellipsoide.a * (1 - es2 / 6 - 17 * es4 / 360 - 67 * es6 / 3024)

        Cos_Eqcy_Std_Parallel = Math.Cos(Phi0)


        ' This must be set before the LongLattoXY calls below, which use it to place the easting
        ' bounds.
        Ra_Cos_Eqcy_Std_Parallel = Ra * Cos_Eqcy_Std_Parallel
        Dim Pt As MyTriPoint
        ' Each branch probes points at the meridian opposite Lambda0, relying on LongLattoXY's
        ' wrapping. For Lambda0 > 0, Lambda0 − π − one gives a difference below −π that wraps to π
        ' − one for the maximum, while Lambda0 − π gives exactly −π for the minimum. The negative
        ' branch mirrors this with π and −π + one. The latitude only affects y, which is
        ' discarded.
        If Lambda0 > 0 Then
            Pt = Me.LongLattoXY(New MyTriPoint(Lambda0 - MathPI - one, MathPI_Sur_2))
            Me.Eqcy_Max_Easting = Pt.X
            Pt = Me.LongLattoXY(New MyTriPoint(Lambda0 - MathPI, MathPI_Sur_2))
            Me.Eqcy_Min_Easting = Pt.X
        ElseIf Lambda0 < 0 Then
            Pt = Me.LongLattoXY(New MyTriPoint(Lambda0 + MathPI, MathPI_Sur_2))
            Me.Eqcy_Max_Easting = Pt.X
            Pt = Me.LongLattoXY(New MyTriPoint(Lambda0 + MathPI + one, MathPI_Sur_2))
            Me.Eqcy_Min_Easting = Pt.X
        Else
            ' With Lambda0 = 0 the maximum is Ra_Cos·π + FalseEasting, and the minimum is its
            ' mirror about FalseEasting, FalseEasting − Ra_Cos·π.
            Pt = Me.LongLattoXY(New MyTriPoint(MathPI, MathPI_Sur_2))
            Me.Eqcy_Max_Easting = Pt.X
            Me.Eqcy_Min_Easting = 2 * FalseEasting - Pt.X
        End If

    End Sub

    ''' <summary>
    ''' Angles are shown as degrees-minutes-seconds and offsets as integers with digit grouping;
    ''' unknown indexes give an empty string.
    ''' </summary>
    Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 'Longitude d'origine
                Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
            Case 1 'Latitude d'origine
                Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0))
            Case 2 'Easting at false origin /Faux Est
                Return Format(FalseEasting, "# ### ##0")
            Case 3 'Northing at false origin/Faux Nord
                Return Format(FalseNorthing, "# ### ##0")
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Labels follow the same index order as AddParam.
    ''' </summary>
    Overrides Function GetTexteParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0
                Return "Longitude d'origine"
            Case 1
                Return "Parallèle standard 1"
            Case 2
                Return "Faux Est"
            Case 3
                Return "Faux Nord"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Inverse of LongLattoXY: latitude is the northing offset divided by Ra, and longitude adds
    ''' the easting offset divided by Ra·cos(Phi0) to Lambda0, with no wrapping. When the standard
    ''' parallel is at a pole that scale is 0, and the longitude returned is 0 rather than Lambda0.
    ''' </summary>
    Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
        Dim tmp_x As Double
        Dim tmp_y As Double
        tmp_y = Pt.Y - FalseNorthing
        tmp_x = Pt.X - FalseEasting
        Dim phi As Double = tmp_y / Ra
        Dim lambda As Double
        If (Ra_Cos_Eqcy_Std_Parallel = 0) Then
            lambda = 0
        Else
            lambda = Lambda0 + tmp_x / Ra_Cos_Eqcy_Std_Parallel
        End If
        Return New MyTriPoint(lambda, phi, Pt.Z)
    End Function

    Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint

        Dim delta_lambda As Double
        '/* Spheres ONLY */


        delta_lambda = LongLat.X - Lambda0

        ' The longitude difference is wrapped into [−π, π]. For example, Lambda0 = 0.05 and
        ' longitude −3.15 give −3.20, which becomes about 3.08. Exactly ±π is left unchanged,
        ' which InitialiseParametres relies on.
        If delta_lambda > MathPI Then
            delta_lambda -= MathPI * 2
        End If

        If delta_lambda < -MathPI Then
            delta_lambda += MathPI * 2
        End If

        ' x grows linearly with longitude at the standard-parallel scale, and y grows with
        ' latitude at the full radius; Z is carried through untouched.
        Dim x = Ra_Cos_Eqcy_Std_Parallel * delta_lambda + FalseEasting
        Dim y = Ra * LongLat.Y + FalseNorthing

        Return New MyTriPoint(x, y, LongLat.Z)

    End Function

    ''' <summary>
    ''' Builds a fresh instance and replays Parms through AddParams, so the radius, scale and bounds
    ''' are recomputed from the datum.
    ''' </summary>
    Public Overrides Function CloneSansParams() As Object
        Dim Proj As IProjection = New MyEquidistantCylindric(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
        Proj.AddParams(Me.Parms)
        Proj.AngleUnite = Me.AngleUnite
        Proj.Unite = Me.Unite
        Proj.TypeCoord = Me.TypeCoord
        Return Proj
    End Function

    ''' <summary>
    ''' Copies the cached fields as they are instead of recomputing them through
    ''' InitialiseParametres.
    ''' </summary>
    Overrides Function Clone() As Object

        Dim Proj As New MyEquidistantCylindric(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
        Proj.Parms = CType(Parms.Clone, ArrayList)
        Proj.AngleUnite = Me.AngleUnite
        Proj.Unite = Me.Unite
        Proj.TypeCoord = Me.TypeCoord

        Proj.Lambda0 = Lambda0
        Proj.Phi0 = Phi0
        Proj.FalseNorthing = FalseNorthing
        Proj.FalseEasting = FalseEasting
        Proj.Eqcy_Delta_Northing = Eqcy_Delta_Northing

        Proj.Eqcy_Max_Easting = Eqcy_Max_Easting
        Proj.Eqcy_Min_Easting = Eqcy_Min_Easting

        Proj.Cos_Eqcy_Std_Parallel = Cos_Eqcy_Std_Parallel

        Proj.Ra_Cos_Eqcy_Std_Parallel = Ra_Cos_Eqcy_Std_Parallel

        Proj.Ra = Ra
        Proj.es = es
        Proj.es2 = es2
        Proj.es4 = es4
        Proj.es6 = es6

        Return Proj

    End Function

    'Special constructor for deserialization
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        ' MySerialiseur reads the field values from the SerializationInfo; InitialiseParametres is
        ' not called here.
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

    ''' <summary>
    ''' Shadows hides the base member of the same name while this method implements
    ''' ISerializable.GetObjectData, handing the writing of field values to MySerialiseur.
    ''' </summary>
    Public Shadows Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub


End Class
End Namespace
