Imports Selrazo.Parseur.Serialisation
Imports System.Drawing
Imports System.Runtime.Serialization
Namespace GeoProjections
''' <summary>
''' Un point: X, Y, Z
''' </summary>
<Serializable()> _
Public Class MyTriPoint
    Implements ICloneable
    Implements ISerializable
    Implements IComparable

    Private mX As Double
    Private mY As Double
    Private mZ As Double
    ''' <summary>
    ''' A point built with no arguments, or from X and Y only, has Z = 0.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal Coordonnees As PointF)
        mX = Coordonnees.X
        mY = Coordonnees.Y
    End Sub

    Public Sub New(ByVal X As Double, ByVal Y As Double)
        mX = X
        mY = Y
    End Sub

    Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
        mX = X
        mY = Y
        mZ = Z
    End Sub

    ''' <summary>
    ''' Implémente les interfaces System.ICompareable pour permettre le tri.
    ''' L'utilisateur n'a donc plus besoin de fournir de tri
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' Nothing also fails this test and throws.
        If Not TypeOf obj Is MyTriPoint Then
            Throw New ArgumentException("obj not MyTriPoint!")
        End If
        ' Sort order is Z first, then Y, then X, so points sharing a Z value sort together.
        Dim Result As Integer = Z.CompareTo(DirectCast(obj, MyTriPoint).Z)
        If Result <> 0 Then
            Return Result
        End If
        Result = Y.CompareTo(DirectCast(obj, MyTriPoint).Y)
        If Result <> 0 Then
            Return Result
        End If
        Return X.CompareTo(DirectCast(obj, MyTriPoint).X)
    End Function


    ''' <summary>
    ''' Renvoi et sauvegarde l'coordonnes X du point en coordonnes pour le UserControl des projections
    ''' </summary>
    Public Property X() As Double
        Get
            Return mX
        End Get
        Set(ByVal Value As Double)
            mX = Value
        End Set
    End Property

    ''' <summary>
    ''' Renvoi et sauvegarde l'coordonnes Y du point en coordonnes pour le UserControl des projections
    ''' </summary>
    Public Property Y() As Double
        Get
            Return mY
        End Get
        Set(ByVal Value As Double)
            mY = Value
        End Set
    End Property

    ''' <summary>
    ''' Renvoi et sauvegarde l'coordonnes Z de la geometry, parametre geodesique, etc...
    ''' </summary>
    Public Property Z() As Double
        Get
            Return mZ
        End Get
        Set(ByVal Value As Double)
            mZ = Value
        End Set
    End Property

    ''' <summary>
    ''' Transorme le point actuel dans un autre système de projetion.
    ''' Point actuel doit être dans le système de coordonnées POri
    ''' </summary>
    ''' <param name="POri">Projection du point actuel</param>
    ''' <param name="PDest">Projection cible</param>
    Public Function GetTransfromProjection(ByVal POri As IProjection,
                                     ByVal PDest As IProjection) As MyTriPoint
        ' Missing or equal projections mean no conversion, and a plain copy is returned.
        If POri Is Nothing OrElse PDest Is Nothing OrElse PDest.Equals(POri) Then
            Return Me.Clone()
        End If

        Dim T As New MyProjectionTransform

        With T
            .ProjectionSource = POri
            .ProjectionDestination = PDest
        End With
        ' The transform receives a copy, so this point itself is never passed to it.
        Dim MyTriPointSource As MyTriPoint = CType(Me.Clone(), MyTriPoint)
        Return T.Transform(MyTriPointSource)
    End Function


    ''' <summary>
    ''' Donne les coordonnes en mode pourcentage(0 à 1) du point en fonction de Bounds de son conteneur
    ''' </summary>
    Public Function GetPointFromPCT(ByVal Bounds As MyRectangleF) As MyTriPoint
        ' Treats X and Y as fractions of Bounds, and Z is not carried. X = 0.25 with Left = 100
        ' and Width = 400 gives 200.
        Return New MyTriPoint(mX * Bounds.Width + Bounds.Left, mY * Bounds.Height + Bounds.Top)
    End Function


    ''' <summary>
    ''' Transforme le point en PointF
    ''' </summary>
    Public Function ToPointF() As PointF
        ' Single keeps about 7 significant digits, so large projected coordinates lose precision.
        Return New PointF(CSng(mX), CSng(mY))
    End Function
    ''' <summary>
    ''' Transforme le point en Point
    ''' </summary>
    Public Function ToPoint() As Point
        ' Each Double is narrowed to Integer by VB rounding (half to even). Values beyond the
        ' Integer range throw OverflowException.
        Return New Point(mX, mY)
    End Function

    ''' <summary>
    ''' Compares X and Y exactly and ignores Z. The = and &lt;&gt; operators use this.
    ''' </summary>
    Public Overloads Function Equals(ByVal T As MyTriPoint) As Boolean
        If mX.Equals(T.X) And mY.Equals(T.Y) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Relative tolerance: each difference divided by Width or Height must stay below 10^-Ndecimal.
    ''' With Ndecimal = 3 and Width = 500, X differences under 0.5 are accepted. When this point's X
    ''' (or Y) is 0, that axis is not compared. A zero Width or Height gives Infinity or NaN, which
    ''' fails the test.
    ''' </summary>
    Public Overloads Function EqualsRound(ByVal T As MyTriPoint, ByVal Ndecimal As Integer, ByVal Width As Double, ByVal Height As Double) As Boolean
        Dim DX2 As Double = 0
        Dim DY2 As Double = 0
        If Not X = 0 Then DX2 = Math.Abs(X - T.X) / Width
        If Not Y = 0 Then DY2 = Math.Abs(Y - T.Y) / Height
        If DY2 < 1 / Math.Pow(10, Ndecimal) And _
           DX2 < 1 / Math.Pow(10, Ndecimal) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Both sides are rounded before comparing, so the result depends on where rounding falls. With
    ''' Ndecimal = 2, 1.004 and 1.0049 match, but 1.004 and 1.006 (0.002 apart) do not.
    ''' </summary>
    Public Overloads Function EqualsRound(ByVal T As MyTriPoint, ByVal Ndecimal As Integer) As Boolean
        If Math.Round(mX, Ndecimal).Equals(Math.Round(T.X, Ndecimal)) And _
            Math.Round(mY, Ndecimal).Equals(Math.Round(T.Y, Ndecimal)) Then
            Return True
        End If
        Return False
    End Function

    Public Overloads Function Equals3D(ByVal T As MyTriPoint) As Boolean
        If mX.Equals(T.X) And mY.Equals(T.Y) And mZ.Equals(T.Z) Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Calcul de la distance entre deux points
    ''' </summary>
    ''' <param name="Pt1">Premier points</param>
    ''' <param name="Pt2">Deuxième points</param>
    Shared Function Distance(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double
        ' Planar distance on X and Y only. Z is ignored.
        Dim NoRacine As Double = Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2)
        Return Math.Sqrt(NoRacine)
    End Function

    ''' <summary>
    ''' Calcul de la distance entre un points et l'instance actuelle
    ''' </summary>
    Public Function Distance(ByVal Pt1 As MyTriPoint) As Double
        Dim NoRacine As Double = Math.Pow(Pt1.X - mX, 2) + Math.Pow(Pt1.Y - mY, 2)
        Return Math.Sqrt(NoRacine)
    End Function

    Public Overrides Function ToString() As String
        Return "X = " & mX.ToString & " ; Y = " & mY.ToString & " ; Z = " & mZ.ToString
    End Function

#Region "ISerializable"
    ''' <summary>
    ''' Copies all three coordinates.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return New MyTriPoint(X, Y, Z)
    End Function

#End Region

#Region "ISerialisable Proccess"


    ''' <summary>
    ''' A Nothing left operand throws NullReferenceException.
    ''' </summary>
    Shared Operator =(ByVal A As MyTriPoint, ByVal B As MyTriPoint) As Boolean
        If A.Equals(B) Then
            Return True
        End If
        Return False
    End Operator

    Shared Operator <>(ByVal A As MyTriPoint, ByVal B As MyTriPoint) As Boolean
        If Not A.Equals(B) Then
            Return True
        End If
        Return False
    End Operator

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub


    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub

#End Region
End Class
End Namespace
