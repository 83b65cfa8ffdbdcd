Option Explicit On
Imports System
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections
''' <summary>
''' Types des méthodes de calcul vers XY
''' Calcul 0: LIGPD
''' Calcul 1: PROJ
''' </summary>
<Serializable()> _
Public Class MyLambertConformalConic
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
    Public Phi0 As Double = MyANGLE.DegresToRadians(46.5) '46°30 pour la France
    ''' <summary>
    ''' Latitude standart 1 (=44 pour la France)
    ''' </summary>
    Public Phi1 As Double = MyANGLE.DegresToRadians(44)
    ''' <summary>
    ''' Latitude standart 2 (=49 pour la France)
    ''' </summary>
    Public Phi2 As Double = MyANGLE.DegresToRadians(49)
    ''' <summary>
    ''' Faux Nord
    ''' </summary>
    Public FalseNorthing As Double = 6600000
    ''' <summary>
    ''' Faux Est
    ''' </summary>
    Public FalseEasting As Double = 700000
    ''' <summary>
    ''' Epsilon, précision
    ''' </summary>
    Private Eps As Double = 0.00000000001

#End Region

#Region "Constructeur"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal DatumID As String)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, DatumID)
        Libelle = "Lambert Conique Conforme"
    End Sub

    Public Sub New(ByVal ProjID As Int16, ByVal PaysID As Int16, ByVal Nom As String, ByVal TypeDeProjection As MyTypeDeProjection, ByVal Datum As IDatum)
        MyBase.New(ProjID, PaysID, Nom, TypeDeProjection, Datum)
        Libelle = "Lambert Conique Conforme"
    End Sub

#End Region

#Region "Methodes"

    ''' <summary>
    ''' Enrichir un paramètre
    ''' </summary>
    ''' <param name="Index">Index du paramètre</param>
    ''' <param name="Value">Valeur du paramètre</param>
    Public Overrides Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
        ' Value arrives in degrees for indices 0 to 3 and in map units for 4 and 5. It is
        ' converted implicitly from Object, so a value that cannot become a Double throws. Any
        ' other index is ignored.
        Select Case Index
            Case 0 : Lambda0 = MyANGLE.DegresToRadians(Value)
            Case 1 : Phi0 = MyANGLE.DegresToRadians(Value)
            Case 2 : Phi1 = MyANGLE.DegresToRadians(Value)
            Case 3 : Phi2 = MyANGLE.DegresToRadians(Value)
            ' Index 4 is the false easting and index 5 the false northing, which is the reverse of
            ' the field order. GetTexteParam and GetFormattedValueParam use the same numbering.
            Case 4 : FalseEasting = Value
            Case 5 : FalseNorthing = Value
        End Select
    End Sub
    ''' <summary>
    ''' Initialiser les valeurs de Parms
    ''' </summary>
    ''' <history>
    ''' 27/02/2007
    ''' </history>
    Public Overrides Sub AddParams(ByVal Value As System.Collections.ArrayList)
        ' Parms keeps its own copy of the list, so later changes to the caller's list do not reach
        ' it. Entries beyond index 5 are stored but have no effect, and missing entries leave the
        ' current field values in place.
        Me.Parms = CType(Value.Clone(), Collections.ArrayList)
        For i As Integer = 0 To Parms.Count - 1
            Me.AddParam(i, Parms.Item(i))
        Next i

    End Sub

    ''' <summary>
    ''' Récupérer la valeur sous une forme stringable d'un paramètre
    ''' </summary>
    Public Overrides Function GetFormattedValueParam(ByVal Index As Integer) As String
        ' Angles are shown in degrees, minutes and seconds. Distances are rounded to whole units
        ' and grouped by spaces, e.g. 6600000 gives "6 600 000".
        Select Case Index
            Case 0 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Lambda0))
            Case 1 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi0))
            Case 2 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi1))
            Case 3 : Return MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(Phi2))
            Case 4 : Return Format(FalseEasting, "# ### ##0")
            Case 5 : Return Format(FalseNorthing, "# ### ##0")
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
            Case 2 : Return "Parallèle standard 1"
            Case 3 : Return "Parallèle standard 2"
            Case 4 : Return "Faux Est"
            Case 5 : Return "Faux Nord"
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Transformation Coordonnees VERS Longitude et Latitude
    ''' </summary>
    ''' <param name="Pt">Coordonnees à transformer</param>
    Public Overrides Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
        Dim PhiLong As Double
        Dim PhiLat As Double
        Dim X As Double
        Dim Y As Double
        Dim Z As Double
        ' Only the inverse receives Eps, the precision passed to ALG0004. Datum must be set before
        ' the call. Z is carried over unchanged.
        MyALGO.ALG0004(True, Pt.X, Pt.Y, Datum.Ellipsoide.a, Datum.Ellipsoide.e, Datum.scale, Lambda0, Phi0, Phi1, Phi2, FalseEasting, FalseNorthing, Eps, PhiLong, PhiLat)
        X = PhiLong
        Y = PhiLat
        Z = Pt.Z
        Return New MyTriPoint(X, Y, Z)
    End Function

    ''' <summary>
    ''' Transformation Longitude et Latitude VERS Coordonnees
    ''' </summary>
    ''' <param name="LongLat">Longitude et Latitude à transformer</param>
    Public Overrides Function LongLattoXY(ByVal LongLat As MyTriPoint) As MyTriPoint
        Dim PhiE As Double
        Dim PhiN As Double
        Dim X As Double
        Dim Y As Double
        Dim Z As Double

        MyALGO.ALG0003(True, LongLat.X, LongLat.Y, Datum.Ellipsoide.a, Datum.Ellipsoide.e, Datum.scale, Lambda0, Phi0, Phi1, Phi2, FalseEasting, FalseNorthing, PhiE, PhiN)

        X = PhiE
        Y = PhiN
        Z = LongLat.Z
        Return New MyTriPoint(X, Y, Z)
    End Function

    ''' <summary>
    ''' Cloner l'objet avec tous ses attributs sauf les paramètres
    ''' </summary>
    ''' <history>26/11/2007</history>
    Public Overrides Function CloneSansParams() As Object
        ' The copy's fields are rebuilt by replaying Parms through AddParams. A value assigned
        ' directly to a field and absent from Parms falls back to its default in the copy.
        Dim objProj As IProjection = New MyLambertConformalConic(Me.ProjID, Me.PaysID, Me.Nom, TypeDeProjection, Datum)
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
        ' Unlike CloneSansParams, the fields are copied directly, so the copy matches even when
        ' they were set without going through Parms. Parms itself is a shallow copy of the list.
        Dim objProj As MyLambertConformalConic = New MyLambertConformalConic(Me.ProjID, Me.PaysID, Me.Nom, TypeDeProjection, Datum)
        objProj.Parms = CType(Me.Parms.Clone(), Collections.ArrayList)
        objProj.AngleUnite = Me.AngleUnite
        objProj.Unite = Me.Unite
        objProj.TypeCoord = Me.TypeCoord

        objProj.Lambda0 = Me.Lambda0
        objProj.Phi0 = Me.Phi0
        objProj.Phi1 = Me.Phi1
        objProj.Phi2 = Me.Phi2
        objProj.FalseNorthing = Me.FalseNorthing
        objProj.FalseEasting = Me.FalseEasting
        Return CObj(objProj)
    End Function

#End Region

#Region "Serialization"

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Me.New() runs the field initialisers first, so any value that SetValues does not supply
        ' keeps its default.
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

    Public Overloads Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyProjectionFactory), False, False)
    End Sub

#End Region

End Class
End Namespace
