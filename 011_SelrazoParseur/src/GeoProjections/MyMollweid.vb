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
Public Class MyMollweid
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
    ''' Latitude Max
    ''' </summary>
    Public Const MAX_LAT As Double = 1.5707963267948966
    ''' <summary>
    ''' Longitude Est Max
    ''' </summary>
    Public Moll_Max_Easting As Double = 16902288
    ''' <summary>
    ''' Longitude Est Min
    ''' </summary>
    Public Moll_Min_Easting As Double = -16902288

    ''' <summary>
    ''' These are set only by InitialiseParametres. Until AddParams runs they are 0, so XYtoLongLat
    ''' divides by zero and LongLattoXY returns only the false origin.
    ''' </summary>
    Private Ra As Double
    Private Sqrt2_Ra As Double
    Private Sqrt8_Ra As Double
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
        Libelle = "Mollweid"
    End Sub

    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Mollweid"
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
        InitialiseParametres()
    End Sub

    Friend Overridable Sub InitialiseParametres()
        es2 = 2.0 * Datum.Ellipsoide.F - Datum.Ellipsoide.F * Datum.Ellipsoide.F
        es4 = es2 * es2
        es6 = es4 * es2

        Ra = Datum.Ellipsoide.a * (1 - es2 / 6 - 17 * es4 / 360 - 67 * es6 / 3024)

        ' The Mollweide ellipse uses x = (√8/π)·Ra·Δλ·cos θ and y = √2·Ra·sin θ, where 2θ + sin 2θ
        ' = π sin φ.
        Sqrt2_Ra = Math.Sqrt(2) * Ra
        Sqrt8_Ra = Math.Sqrt(8) * Ra

        'Si Lambda >0 ...
        If Lambda0 > 0 Then
            Moll_Max_Easting = 17919819
            Moll_Min_Easting = -18019930
            'Si Lamda0 <0
        ElseIf Lambda0 < 0 Then
            Moll_Max_Easting = 18019930
            Moll_Min_Easting = -17919819
        Else
            Moll_Max_Easting = 18019930
            Moll_Min_Easting = -18019930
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
        Dim Temp, dX, dY As Double
        Dim aPhi, delta_Northing, delta_Easting As Double
        Dim Phi, Lambda As Double

        delta_Northing = Pt.Y - FalseNorthing
        delta_Easting = Pt.X - FalseEasting

        Temp = delta_Northing / Sqrt2_Ra
        ' Beyond ±√2·Ra from FalseNorthing, Asin has no solution, so the latitude is clamped to a
        ' pole.
        If Math.Abs(Temp) > 1 Then
            Phi = MAX_LAT
            If delta_Northing < 0 Then
                Phi *= -1
            End If
        Else
            ' aPhi is the auxiliary angle θ. With Temp = 2θ, the next line solves 2θ + sin 2θ = π
            ' sin φ directly, and the clamp catches rounding past ±π/2.
            aPhi = Math.Asin(Temp)
            Temp = 2 * aPhi
            Phi = Math.Asin((Temp + Math.Sin(Temp)) / Math.PI)
            If Phi > MAX_LAT Then
                Phi = MAX_LAT
            ElseIf Phi < -MAX_LAT Then
                Phi = -MAX_LAT
            End If
        End If

        ' At a pole cos θ is 0, and on the clamp branch aPhi is never set. Longitude is therefore
        ' fixed to Lambda0 instead of dividing.
        If Math.Abs(Math.Abs(Phi) - MAX_LAT) < 0.0000000001 Then
            Lambda = Lambda0
        Else
            Lambda = Lambda0 + Math.PI * delta_Easting / (Sqrt8_Ra * (Math.Cos(aPhi)))
        End If

        dX = Lambda
        dY = Phi
        Return New MyTriPoint(dX, dY, Pt.Z)
    End Function

    ''' <summary>
    ''' Transformation Longitude et Latitude VERS Coordonnees
    ''' </summary>
    ''' <param name="LongLat">Longitude et Latitude à transformer</param>
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
        Dim delta_Phi, delta_Lambda, Precision, theta, ThetaR, dX, dY As Double

        ' This applies Newton's method to t + sin t = π sin φ with t = 2θ, starting from the
        ' latitude. E.g. φ = 0 converges at once to t = 0.
        delta_Phi = Math.PI * Math.Sin(LongLat.Y) 'LatR

        delta_Lambda = LongLat.X - Lambda0
        theta = LongLat.Y
        ' The starting value only has to exceed ThetaR so that the loop runs at least once, except
        ' at a pole, where the derivative vanishes and 2θ is ±π at once. Iteration stops when a
        ' step is below 4.85E-10.
        Precision = 0.1745329
        ThetaR = 4.85E-10
        If Math.Abs(LongLat.Y) >= MAX_LAT Then
            theta = Math.Sign(LongLat.Y) * Math.PI
            Precision = 0
        End If
        While Math.Abs(Precision) > ThetaR
            Precision = -(theta + Math.Sin(theta) - delta_Phi) / (1.0 + Math.Cos(theta))
            theta += Precision
        End While
        ' The Newton variable is 2θ, so it is halved before use.
        theta /= 2.0
        dX = Sqrt8_Ra / Math.PI * delta_Lambda * Math.Cos(theta) + FalseEasting
        dY = Sqrt2_Ra * Math.Sin(theta) + FalseNorthing

        LongLattoXY = New MyTriPoint(dX, dY, LongLat.Z)
    End Function

    ''' <summary>
    ''' Cloner l'objet avec tous ses attributs sauf les paramètres
    ''' </summary>
    ''' <history>26/11/2007</history>
    Public Overrides Function CloneSansParams() As Object
        ' The copy's fields and derived values are rebuilt by replaying Parms, so values set
        ' directly and absent from Parms revert to their defaults.
        Dim objProj As IProjection = New MyMollweid(Me.ProjID, Me.PaysID, Me.Nom, TypeDeProjection, Datum)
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
        ' Ra, Sqrt2_Ra and Sqrt8_Ra are copied, so the copy converts correctly without a call to
        ' AddParams.
        Dim objProj As MyMollweid = New MyMollweid(Me.ProjID, Me.PaysID, Me.Nom, TypeDeProjection, Datum)
        objProj.Parms = CType(Me.Parms.Clone(), Collections.ArrayList)
        objProj.AngleUnite = Me.AngleUnite
        objProj.Unite = Me.Unite
        objProj.TypeCoord = Me.TypeCoord

        objProj.Lambda0 = Me.Lambda0
        objProj.FalseNorthing = Me.FalseNorthing
        objProj.FalseEasting = Me.FalseEasting
        objProj.Moll_Max_Easting = Me.Moll_Max_Easting
        objProj.Moll_Min_Easting = Me.Moll_Min_Easting
        objProj.Ra = Me.Ra
        objProj.Sqrt2_Ra = Me.Sqrt2_Ra
        objProj.Sqrt8_Ra = Me.Sqrt8_Ra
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
