' Provides the UTM projection by passing the datum ellipsoid's a and e, together with the origin,
' scale and false offsets, to MyALGO.ALG0030 for the forward direction and to MyALGO.ALG0031 for
' the inverse. The class keeps only those parameters. AddParams stores them and each conversion
' reads them fresh, so nothing needs rebuilding after a parameter changes.
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections

    ''' <summary>
    '''Description of MyUTM.
    ''' </summary>
    <Serializable()>
    Public Class MyUTM
        Inherits MyProjectionFactory
        Implements ISerializable
        ''' <summary>
        ''' Parameter fields with the same defaults and units as the other transverse Mercator
        ''' classes; the angles are in radians.
        ''' </summary>
        Public Lambda0 As Double = MyAngle.DegresToRadians(3)
        Public Phi0 As Double = MyAngle.DegresToRadians(46.5)
        Public Scale As Double = 1
        Public FalseNorthing As Double = 6600000
        Public FalseEasting As Double = 700000
        ''' <summary>
        ''' Tolerance passed only to the inverse computation, ALG0031.
        ''' </summary>
        Private Eps As Double = 0.00000000001

        Public Sub New()
        End Sub

        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, datumID As String)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, datumID)
            Libelle = "Universel Transverse Mercator (UTM)"
        End Sub

        Public Sub New(ByVal ProjID As Short, ByVal PaysID As Short, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, Datum As IDatum)
            MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
            Libelle = "Universel Transverse Mercator (UTM)"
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
        ''' Keeps a shallow copy of the list and applies its items by position. The conversions read
        ''' the fields directly, so no further step runs.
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
        ''' Inverse projection: easting in X and northing in Y go in, with the Eps tolerance. The
        ''' two trailing variables of ALG0031 become the longitude in X and latitude in Y of the
        ''' result, and Z passes through.
        ''' </summary>
        Public Overrides Function XYtoLongLat(ByVal Coordonnees As MyTriPoint) As MyTriPoint
            Dim Longitude, Latitude As Double

            MyALGO.ALG0031(Coordonnees.X, Coordonnees.Y, Me.Datum.Ellipsoide.a, Me.Datum.Ellipsoide.e, Me.Scale, Me.Lambda0, Me.Phi0, Me.FalseEasting, Me.FalseNorthing, Me.Eps, Longitude, Latitude)

            Return New MyTriPoint(Longitude, Latitude, Coordonnees.Z)
        End Function
        ''' <summary>
        ''' Forward projection: longitude in X and latitude in Y, in radians, go to ALG0030. Its two
        ''' trailing variables become the easting and northing of the result, and Z passes through.
        ''' </summary>
        Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint

            Dim Easting, Northing As Double
            MyALGO.ALG0030(LongLat.X, LongLat.Y, Me.Datum.Ellipsoide.a, Me.Datum.Ellipsoide.e, Me.Scale, Me.Lambda0, Me.Phi0, Me.FalseEasting, Me.FalseNorthing, Easting, Northing)

            Return New MyTriPoint(Easting, Northing, LongLat.Z)
        End Function


        ''' <summary>
        ''' Builds a new instance on the same Datum and replays the stored Parms through AddParams.
        ''' </summary>
        Public Overrides Function CloneSansParams() As Object
            Dim p As IProjection
            p = New MyUTM(Me.ProjID, Me.PaysID, Nom, Me.TypeDeProjection, Me.Datum)
            p.AddParams(Me.Parms)
            p.AngleUnite = Me.AngleUnite
            p.Unite = Me.Unite
            p.TypeCoord = Me.TypeCoord
            Return p
        End Function
        ''' <summary>
        ''' Copies the five parameter fields directly and gives Parms a shallow copy of the list.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim p As MyUTM
            p = New MyUTM(Me.ProjID, Me.PaysID, Me.Nom, Me.TypeDeProjection, Me.Datum)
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
        ''' Initialise une nouvelle instance de la classe <see cref="MyUTM" /> à partir d'une version sérialisée.
        ''' </summary>
        ''' <param name="info">L'objet SerializationInfo stockant les données.</param>
        ''' <param name="context">La destination (voir <see cref="StreamingContext" />) de la sérialisation.</param>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Runs the parameterless constructor so the field initializers, Eps included, apply
            ' before MySerialiseur.SetValues restores the stored values.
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
