Imports System.Globalization
Imports System.Threading
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' Projections defined as the projection dialog defines a custom one (a type from
''' ListeProjections.txt, WGS84, its parameters), then a point projected and brought back; then the
''' simplification of neighbouring zones and the clipping of one outline by another, as the map's
''' simplification and Voronoi export run them.
''' </summary>
Public Class ProjectionsTests
    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
    End Sub

    Private Shared Function Projection(ByVal TypeID As String, ByVal ParamArray Parms() As Double) As IProjection
        Return Declarations.Projections.GetProjection(9000, 0, "Essai", Declarations.ListeTypeProjections.Item(TypeID), "WGS84", New ArrayList(Parms))
    End Function

    <Theory>
    <InlineData("21", "10;50;0;0", -170.0, 80.0)>
    <InlineData("18", "10;-90;0;0", 30.0, -60.0)>
    <InlineData("17", "3;46,5;0;0", -178.0, 20.0)>
    <InlineData("10", "3;700000;200000", 30.0, -40.0)>
    Public Sub PointComesBackFromTheProjection(ByVal TypeID As String, ByVal Parms As String, ByVal Lon As Double, ByVal Lat As Double)
        ' Orthographic beyond the pole, south polar gnomonic, azimuthal equidistant across the
        ' antimeridian, Van der Grinten with a false origin.
        Dim P As IProjection = Projection(TypeID, Parms.Split(";"c).Select(Function(s) CDbl(s)).ToArray)
        Dim EN As MyTriPoint = P.LongLattoXY(New MyTriPoint(MyANGLE.DegresToRadians(Lon), MyANGLE.DegresToRadians(Lat)))
        Dim LL As MyTriPoint = P.XYtoLongLat(EN)
        Assert.Equal(Lon, MyANGLE.RadiansToDegres(LL.X), 7)
        Assert.Equal(Lat, MyANGLE.RadiansToDegres(LL.Y), 7)
    End Sub

    <Fact>
    Public Sub BonneGivesTheEllipsoidalFormulaValues()
        ' Latitude of origin 40, central meridian -75. Reference values from the ellipsoidal Bonne
        ' formulas: rho = a·m1/sin(phi1) + M1 - M, E = a·m·dlambda/rho.
        Dim P As IProjection = Projection("11", 40, -75, 0, 0)
        Dim EN As MyTriPoint = P.LongLattoXY(New MyTriPoint(MyANGLE.DegresToRadians(-70), MyANGLE.DegresToRadians(30)))
        Assert.Equal(482185.396, EN.X, 3)
        Assert.Equal(-1096075.558, EN.Y, 3)
    End Sub

    Private Shared Function Aire(ByVal Z As MyTriPointArray) As Double
        Dim S As Double = 0
        For i As Integer = 0 To Z.Count - 2
            S += Z(i).X * Z(i + 1).Y - Z(i + 1).X * Z(i).Y
        Next
        Return Math.Abs(S / 2)
    End Function

    Private Shared Function Contour(ByVal ParamArray XY() As Double) As MyTriPointArray
        Dim Z As New MyTriPointArray
        For i As Integer = 0 To XY.Length - 1 Step 2
            Z.Add(New MyTriPoint(XY(i), XY(i + 1)))
        Next
        Z.CalculBounds()
        Return Z
    End Function

    <Fact>
    Public Sub NeighboursOfOppositeOrientationKeepTheirOutline()
        ' Two 10 x 10 squares with a point every unit, sharing the side x = 10; the second one runs
        ' the other way round.
        Dim Zones As New List(Of MyTriPointArray)
        For Each X0 As Double In {0.0, 10.0}
            Dim Pts As New List(Of MyTriPoint)
            For i As Integer = 0 To 9 : Pts.Add(New MyTriPoint(X0 + i, 0)) : Next
            For i As Integer = 0 To 9 : Pts.Add(New MyTriPoint(X0 + 10, i)) : Next
            For i As Integer = 10 To 1 Step -1 : Pts.Add(New MyTriPoint(X0 + i, 10)) : Next
            For i As Integer = 10 To 0 Step -1 : Pts.Add(New MyTriPoint(X0, i)) : Next
            If X0 > 0 Then Pts.Reverse()
            Dim Z As New MyTriPointArray
            For Each P As MyTriPoint In Pts : Z.Add(P) : Next
            Zones.Add(Z)
        Next
        Dim DP As New MyDouglasPeuker(Zones, 0.5)
        DP.Execute()
        Assert.Equal(100.0, Aire(DP.mArrayOpOut(0)), 9)
        Assert.Equal(100.0, Aire(DP.mArrayOpOut(1)), 9)
    End Sub

    <Fact>
    Public Sub ClippingThroughAVertexKeepsTheCommonPart()
        ' The second outline crosses the square's lower side at its vertex (1,0), then at (3,0);
        ' their common part is (1,0) (3,0) (3,1) (1.5,1).
        Dim Carre As MyTriPointArray = Contour(0, 0, 4, 0, 4, 4, 0, 4, 0, 0)
        Dim Autre As MyTriPointArray = Contour(1, 0, 2, -1, 3, -1, 3, 1, 1.5, 1, 1, 0)
        Assert.Equal(1.75, Aire(MyIntersection.Intersect(Carre, Autre)), 9)
    End Sub
End Class
