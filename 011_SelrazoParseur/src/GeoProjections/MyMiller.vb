Option Explicit On
Imports System
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections
''' <summary>
''' Types des méthodes de calcul vers XY
''' Calcul 0: SPP
''' Calcul 1: PROJ
''' </summary>
<Serializable()> _
Public Class MyMiller
    Inherits MyProjectionFactory
    Implements System.Runtime.Serialization.ISerializable

#Region "Parametres"

    ''' <summary>
    ''' Longitude origine (=0 pour 3eme fuseau)
    ''' </summary>
    Public Lambda0 As Double = MyANGLE.DegresToRadians(3)
    ''' <summary>
    ''' Faux Nord
    ''' </summary>
    Public FalseNorthing As Double = 6600000
    ''' <summary>
    ''' Faux Est
    ''' </summary>
    Public FalseEasting As Double = 700000

    ''' <summary>
    ''' Longitude Est Max
    ''' </summary>
    Public Mill_Max_Easting As Double = 16902288
    ''' <summary>
    ''' Longitude Est Min
    ''' </summary>
    Public Mill_Min_Easting As Double = -16902288

    ''' <summary>
    ''' These are set only by InitialiseParametres. Until AddParams runs, Ra is 0, so XYtoLongLat
    ''' yields infinities or NaN and LongLattoXY returns only the false origin.
    ''' </summary>
    Private Ra As Double
    Private es2 As Double
    Private es4 As Double
    Private es6 As Double

#End Region

#Region "Constructeurs"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Miller"
    End Sub

    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Miller"
    End Sub

#End Region

#Region "Methodes"

    ''' <summary>
    ''' Enrichir un paramètre
    ''' </summary>
    ''' <param name="Index">Index du paramètre</param>
    ''' <param name="Value">Valeur du paramètre</param>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        Select Case Index
            Case 0 : Lambda0 = MyANGLE.DegresToRadians(Value)
            Case 1 : FalseEasting = Value
            Case 2 : FalseNorthing = Value
        End Select
    End Sub

    ''' <summary>
    ''' Initialiser les valeurs de Parms
    ''' </summary>
    ''' <history>
    ''' 27/02/2007
    ''' </history>
    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
        Me.Parms = CType(Value.Clone(), Collections.ArrayList)
        For i As Integer = 0 To Parms.Count - 1
            Me.AddParam(i, Parms.Item(i))
        Next i
        ' This must run after the loop because the easting bounds depend on the new Lambda0.
        InitialiseParametres()
    End Sub

    Friend Overridable Sub InitialiseParametres()
        es2 = 2.0 * Datum.Ellipsoide.F - Datum.Ellipsoide.F * Datum.Ellipsoide.F
        es4 = es2 * es2
        es6 = es4 * es2

        ' This is the authalic radius series Ra = a(1 − e²/6 − 17e⁴/360 − 67e⁶/3024). With a =
        ' 6378137 and e² ≈ 0.00669438, Ra ≈ 6371007 m.
        Ra = Datum.Ellipsoide.a * (1 - es2 / 6 - 17 * es4 / 360 - 67 * es6 / 3024)

        'Si Lambda >0 ...
        If Lambda0 > 0 Then
            Mill_Max_Easting = 19903915
            Mill_Min_Easting = -20015110
            'Si Lamda0 <0
        ElseIf Lambda0 < 0 Then
            Mill_Max_Easting = +20015110
            Mill_Min_Easting = -19903915
        Else
            Mill_Max_Easting = +20015110
            Mill_Min_Easting = -20015110
        End If
    End Sub

    ''' <summary>
    ''' Récupérer la valeur sous une forme stringable d'un paramètre
    ''' </summary>
    Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
            Case 1 : Return Format(FalseEasting, "# ### ##0")
            Case 2 : Return Format(FalseNorthing, "# ### ##0")
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Obtenir le type de valeur (degré, m, km, etc...)
    ''' </summary>
    Public Overrides Function GetTexteParam(ByVal Index As Integer) As String
        Select Case Index
            Case 0 : Return "Longitude d'origine"
            Case 1 : Return "Faux Est"
            Case 2 : Return "Faux Nord"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>
    ''' Transformation Coordonnees VERS Longitude et Latitude
    ''' </summary>
    ''' <param name="Pt">Coordonnees à transformer</param>
    Public Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
        Dim dX, dY As Double
        ' LongLattoXY uses the same Single factor 0.8. Both must stay identical, otherwise
        ' conversions no longer round-trip.
        Dim tmp As Single = 0.8
        Dim Phi, Lambda As Double
        Dim delta_Northing, delta_Easting As Double

        delta_Northing = Pt.Y - FalseNorthing
        delta_Easting = Pt.X - FalseEasting

        ' This inverts the forward formula: latitude = atan(sinh(0.8·y/Ra))/0.8.
        Phi = Math.Atan(Math.Sinh(tmp * delta_Northing / Ra)) / tmp
        Lambda = Lambda0 + delta_Easting / Ra
        If Lambda > Math.PI Then Lambda -= 2.0 * Math.PI
        If Lambda < -Math.PI Then Lambda += 2.0 * Math.PI

        dX = Lambda
        dY = Phi
        Return New MyTriPoint(dX, dY, Pt.Z)
    End Function


    ''' <summary>
    ''' Transformation Longitude et Latitude VERS Coordonnees
    ''' </summary>
    ''' <param name="LongLat">Longitude et Latitude à transformer</param>
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
        Dim dLambda As Double
        Dim dX, dY, sinphi As Double
        Dim tmp As Single = 0.8
        dLambda = LongLat.X - Lambda0
        If dLambda > Math.PI Then dLambda -= 2.0 * Math.PI
        If dLambda < -Math.PI Then dLambda += 2.0 * Math.PI

        sinphi = Math.Sin(LongLat.Y * tmp)
        dX = Ra * dLambda + FalseEasting
        ' The expression (1/(2·0.8))·ln((1 + s)/(1 − s)) equals 1.25·atanh(sin 0.8φ). E.g. φ = 45°
        ' gives about 0.843·Ra, roughly 5 370 000 m above FalseNorthing with Ra ≈ 6371007.
        dY = Ra / (2 * tmp) * Math.Log((1.0 + sinphi) / (1.0 - sinphi)) + FalseNorthing

        LongLattoXY = New MyTriPoint(dX, dY, LongLat.Z)
    End Function

    ''' <summary>
    ''' Cloner l'objet avec tous ses attributs sauf les paramètres
    ''' </summary>
    ''' <history>26/11/2007</history>
    Public Overrides Function CloneSansParams() As Object
        ' The copy's fields and derived values are rebuilt by replaying Parms, so values set
        ' directly and absent from Parms revert to their defaults.
        Dim objProj As IProjection = New MyMiller(Me.ProjID, Me.PaysID, Me.Nom, TypeDeProjection, Datum)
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
        ' Ra and the es terms are copied, so the copy converts correctly without a call to
        ' AddParams.
        Dim objProj As MyMiller = New MyMiller(Me.ProjID, Me.PaysID, Me.Nom, TypeDeProjection, Datum)
        objProj.Parms = CType(Me.Parms.Clone(), Collections.ArrayList)
        objProj.AngleUnite = Me.AngleUnite
        objProj.Unite = Me.Unite
        objProj.TypeCoord = Me.TypeCoord

        objProj.Lambda0 = Me.Lambda0
        objProj.FalseNorthing = Me.FalseNorthing
        objProj.FalseEasting = Me.FalseEasting
        objProj.Mill_Max_Easting = Me.Mill_Max_Easting
        objProj.Mill_Min_Easting = Me.Mill_Min_Easting
        objProj.Ra = Me.Ra
        objProj.es2 = Me.es2
        objProj.es4 = Me.es4
        objProj.es6 = Me.es6
        Return CObj(objProj)
    End Function

#End Region

#Region "Serialization"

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
