' Converts between projected easting/northing and longitude/latitude in radians for an ellipsoidal
' Mercator projection whose scale is set by an origin latitude. Parameters arrive in degrees and
' metres through AddParams. AddParams stores a copy of the list, applies each entry with AddParam,
' then derives the eccentricity, scale factor and inverse-series coefficients from the datum's
' ellipsoid. LongLattoXY and XYtoLongLat only read those cached values, so AddParams has to run
' again after any parameter or datum change. Clone copies the cached values directly, while
' CloneSansParams rebuilds them by replaying the stored parameter list.
Option Explicit On
Imports System
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections
''' <summary>
''' Types des méthodes de calcul vers XY
''' Calcul 0: FORMULAIRE I-24 + Annexe A
''' Calcul 1: PROJ
''' </summary>
<Serializable()> _
Public Class MyMercator
    Inherits MyProjectionFactory
    Implements System.Runtime.Serialization.ISerializable

#Region "Parametres"

    ''' <summary>
    ''' Longitude origine (=0 pour 3eme fuseau)
    ''' </summary>
    Public Lambda0 As Double = MyANGLE.DegresToRadians(3)
    ''' <summary>
    ''' Latitude origine (=46°30' pour la France)
    ''' </summary>
    Public Phi0 As Double = MyANGLE.DegresToRadians(46.5) '46°30
    ''' <summary>
    ''' Echelle (=0.999877341 pour la France)
    ''' </summary>
    Public Scale As Double = 1
    ''' <summary>
    ''' Faux Nord
    ''' </summary>
    Public FalseNorthing As Double = 6600000
    ''' <summary>
    ''' Faux Est
    ''' </summary>
    Public FalseEasting As Double = 700000
    ''' <summary>
    ''' Powers of the squared eccentricity Merc_es, filled by InitialiseParametres and used only to
    ''' build the inverse-latitude series coefficients.
    ''' </summary>
    Private es2 As Double
    Private es3 As Double
    Private es4 As Double
    Private sin_olat As Double
    Private Merc_es As Double
    Private Merc_e As Double
    Private Merc_ab As Double
    Private Merc_bb As Double
    Private Merc_cb As Double
    Private Merc_db As Double
    ''' <summary>
    ''' Set by the two parameterised constructors; the parameterless constructor leaves both at
    ''' zero.
    ''' </summary>
    Private Merc_Delta_Easting As Double ' = 20237883
    Private Merc_Delta_Northing As Double ' = 23421740
    Private Const MAX_LAT As Double = 1.562069680534925 '89° 30' 00'' Valeur à modifier en fonction de la précision souhaitée

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Mercator"
        Merc_Delta_Easting = 20237883
        Merc_Delta_Northing = 23421740
    End Sub

    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Mercator"
        Merc_Delta_Easting = 20237883
        Merc_Delta_Northing = 23421740
    End Sub

#End Region

#Region "Methodes"

    ''' <summary>
    ''' Enrichir un paramètre
    ''' </summary>
    ''' <param name="Index">Index du paramètre</param>
    ''' <param name="Value">Valeur du paramètre</param>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        ' Indices 0 and 1 are angles in degrees stored as radians, and 2 and 3 are metres; any
        ' other index is ignored without error. Setting a value here does not refresh Scale or the
        ' series coefficients.
        Select Case Index
            Case 0 : Lambda0 = MyANGLE.DegresToRadians(Value)
            Case 1 : Phi0 = MyANGLE.DegresToRadians(Value)
            Case 2 : FalseEasting = Value
            Case 3 : FalseNorthing = Value
        End Select

    End Sub
    ''' <summary>
    ''' Initialiser les valeurs de Parms
    ''' </summary>
    ''' <history>
    ''' 27/02/2007
    ''' </history>
    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
        ' The incoming list is cloned so that later additions or replacements in the caller's list
        ' do not alter Parms. Each value's position in the list decides which parameter it
        ' becomes.
        Me.Parms = CType(Value.Clone(), Collections.ArrayList)
        For i As Integer = 0 To Parms.Count - 1
            Me.AddParam(i, Parms.Item(i))
        Next i
        ' Must follow the AddParam loop because the derived values depend on the Phi0 it has just
        ' set.
        InitialiseParametres()
    End Sub

    ''' <summary>
    ''' Needs Datum and its Ellipsoide to be set. Merc_es = 2F − F² turns flattening into squared
    ''' eccentricity; with F = 1/298.257 this gives about 0.0066943.
    ''' </summary>
    Private Sub InitialiseParametres()
        Merc_es = 2.0 * Datum.Ellipsoide.F - Datum.Ellipsoide.F * Datum.Ellipsoide.F
        Merc_e = Math.Sqrt(Merc_es)

        sin_olat = Math.Sin(Phi0)
        ' Equivalent to cos(Phi0) / sqrt(1 − e²·sin²Phi0), so that scale is true along the Phi0
        ' parallel; this replaces the default of 1. Phi0 = 0 gives exactly 1, and Phi0 = 46.5°
        ' with e² ≈ 0.00669 gives about 0.6896.
        Scale = 1.0 / (Math.Sqrt(1.0 - Merc_es * sin_olat * sin_olat) / Math.Cos(Phi0))

        es2 = Merc_es * Merc_es
        es3 = es2 * Merc_es
        es4 = es3 * Merc_es

        ' Coefficients of the sin 2χ, 4χ, 6χ and 8χ terms that XYtoLongLat adds to the conformal
        ' latitude χ to recover geodetic latitude; each is truncated after the fourth power of e².
        Merc_ab = Merc_es / 2.0 + 5.0 * es2 / 24.0 + es3 / 12.0 + 13.0 * es4 / 360.0
        Merc_bb = 7.0 * es2 / 48.0 + 29 * es3 / 240.0 + 811.0 * es4 / 11520.0
        Merc_cb = 7.0 * es3 / 120.0 + 81.0 * es4 / 1120.0
        Merc_db = 4279.0 * es4 / 161280.0
    End Sub
    ''' <summary>
    ''' Récupérer la valeur sous une forme stringable d'un paramètre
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

    ''' <summary>
    ''' Obtenir le type de valeur (degré, m, km, etc...)
    ''' </summary>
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
    ''' Transformation Coordonnees VERS Longitude et Latitude
    ''' </summary>
    ''' <param name="Coordonnees">Coordonnees à transformer</param>
    Public Overrides Function XYtoLongLat(ByVal Coordonnees As MyTriPoint) As MyTriPoint
        Dim delta_Northing, delta_Easting As Double

        Dim Lambda As Double
        Dim Phi, c, x, y, z As Double

        delta_Northing = Coordonnees.Y - FalseNorthing
        delta_Easting = Coordonnees.X - FalseEasting

        ' Longitude is linear in easting, and the result is not wrapped into ±π.
        Lambda = Lambda0 + (delta_Easting) / (Scale * Datum.Ellipsoide.a)
        ' Inverts northing into conformal latitude χ = π/2 − 2·atan(exp(−dN/(Scale·a))). For dN =
        ' 0, atan(1) = π/4, so χ = 0; a positive dN gives a positive χ.
        Phi = (Math.PI / 2.0) - 2.0 * Math.Atan(1.0 / Math.Exp(delta_Northing / (Scale * Datum.Ellipsoide.a)))
        ' Every sine term is zero at χ = 0, so the false northing maps back to latitude 0 exactly.
        c = Phi + Merc_ab * Math.Sin(2.0 * Phi) + Merc_bb * Math.Sin(4.0 * Phi) + Merc_cb * Math.Sin(6.0 * Phi) + Merc_db * Math.Sin(8.0 * Phi)

        x = Lambda
        y = c
        z = Coordonnees.Z
        Return New MyTriPoint(x, y, z)
    End Function

    ''' <summary>
    ''' Transformation Longitude et Latitude VERS Coordonnees
    ''' </summary>
    ''' <param name="LongLat">Longitude et Latitude à transformer</param>
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
        Dim Easting, Northing As Double
        Dim tmp, ts, sinphi As Double
        Dim delta_lambda As Double

        Dim lambda As Double = LongLat.X
        ' Only longitudes above π are shifted, so 3π/2 becomes −π/2; values below −π pass through
        ' unchanged.
        If (lambda > Math.PI) Then
            lambda = lambda - (2.0 * Math.PI)
        End If

        sinphi = Merc_e * Math.Sin(LongLat.Y)

        ' ts = tan(π/4 + φ/2)·((1 − e·sinφ)/(1 + e·sinφ))^(e/2), and its logarithm is the
        ' isometric latitude. At φ = 0 both factors are 1, so Northing equals FalseNorthing. As φ
        ' nears ±π/2 the tangent grows without bound.
        ts = Math.Tan(((LongLat.Y / 2.0) + (Math.PI / 4.0))) * Math.Pow(((1.0 - sinphi) / (1.0 + sinphi)), Merc_e / 2.0)

        tmp = ts
        Northing = Scale * Datum.Ellipsoide.a * Math.Log(tmp) + FalseNorthing

        delta_lambda = lambda - Lambda0
        ' The longitude difference is not rewrapped after Lambda0 is subtracted.
        Easting = Scale * Datum.Ellipsoide.a * delta_lambda + FalseEasting

        LongLattoXY = New MyTriPoint(Easting, Northing, LongLat.Z)
    End Function

    ''' <summary>
    ''' Cloner l'objet avec tous ses attributs sauf les paramètres
    ''' </summary>
    ''' <history>26/11/2007</history>
    Public Overrides Function CloneSansParams() As Object
        ' Goes through AddParams, so the new instance recomputes Scale and the series from its own
        ' Datum rather than copying them.
        Dim objProj As IProjection = New MyMercator(Me.ProjID, Me.PaysID, Me.Nom, TypeDeProjection, Datum)
        objProj.AddParams(Parms)
        objProj.AngleUnite = AngleUnite
        objProj.Unite = Unite
        objProj.TypeCoord = TypeCoord
        Return objProj
    End Function
    ''' <summary>
    ''' DEEP Cloning
    ''' </summary>
    ''' <history>
    ''' 26/11/2007: Ajout de la copie des autres attributs sauf la projectio
    ''' 03/12/2007: Ajout Labmda0 et Phi0
    ''' </history>
    Public Overrides Function Clone() As Object
        ' Parms is cloned as a list, and every derived field is copied as is, so the copy converts
        ' identically without InitialiseParametres being called.
        Dim objProj As MyMercator = New MyMercator(Me.ProjID, Me.PaysID, Me.Nom, TypeDeProjection, Datum)
        objProj.Parms = CType(Me.Parms.Clone(), Collections.ArrayList)
        objProj.AngleUnite = Me.AngleUnite
        objProj.Unite = Me.Unite
        objProj.TypeCoord = Me.TypeCoord

        objProj.Lambda0 = Me.Lambda0
        objProj.Phi0 = Me.Phi0
        objProj.Scale = Me.Scale
        objProj.FalseNorthing = Me.FalseNorthing
        objProj.FalseEasting = Me.FalseEasting
        objProj.es2 = Me.es2
        objProj.es3 = Me.es3
        objProj.es4 = Me.es4
        objProj.sin_olat = Me.sin_olat
        objProj.Merc_es = Me.Merc_es
        objProj.Merc_e = Me.Merc_e
        objProj.Merc_ab = Me.Merc_ab
        objProj.Merc_bb = Me.Merc_bb
        objProj.Merc_cb = Me.Merc_cb
        objProj.Merc_db = Me.Merc_db
        objProj.Merc_Delta_Easting = Me.Merc_Delta_Easting
        objProj.Merc_Delta_Northing = Me.Merc_Delta_Northing
        Return CObj(objProj)
    End Function

#End Region

#Region "Serialization"

    ''' <summary>
    ''' Chains to the parameterless constructor, so the two delta fields are not set by this
    ''' constructor itself.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

    Public Overloads Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

#End Region

End Class
End Namespace
