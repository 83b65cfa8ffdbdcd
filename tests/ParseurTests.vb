' Tests four engines against fixed inputs: evaluating a formula over one row of values,
' reprojecting a point forward and back, Douglas-Peucker simplification of a polyline and of a
' closed ring, and a Voronoi graph of four points clipped to bounds. The formula and projection
' fixtures set the thread culture to fr-FR, so decimals are written with a comma, as in "1,75".
' Each formula test builds a new parser in a fixed order: variables, then phrase, then row values,
' then calculation. The shared function table must already be loaded before that.
Imports System.Globalization
Imports System.Threading
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' Formulas evaluated through ClasseParseur as the data procedures run it: PasseVariables, Phrase,
''' then PasseValues and Calcule for each row, with the function table loaded at start.
''' </summary>
Public Class ParseurExpressionTests
    ''' <summary>
    ''' Shared by every instance. xUnit builds a new instance for each test, so the lock stops two
    ''' constructors from both finding the table empty and loading it twice.
    ''' </summary>
    Private Shared Verrou As New Object

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        SyncLock Verrou
            If Selrazo.Config.Déclarations.TabFonctions.Count = 0 Then Selrazo.Config.Configuration.MyCONFIG.LoadFonctions()
        End SyncLock
    End Sub

    ''' <summary>
    ''' AGE, TAILLE and NOM are declared in that order, and Ligne supplies their values by position.
    ''' Every call therefore passes three strings, with the text value quoted in single quotes.
    ''' </summary>
    Private Shared Function Parseur(ByVal Phrase As String, ByVal ParamArray Ligne() As String) As ClasseParseur
        Dim Vs As New MyVariables
        Vs.Add("AGE", "Numeric", "", "")
        Vs.Add("TAILLE", "Numeric", "", "")
        Vs.Add("NOM", "C", "", "", 20)
        Dim P As New ClasseParseur
        ' The variables must be known before Phrase is set: an unknown name is already reported on
        ' that assignment, as UnknownNameIsAConversionError shows.
        P.PasseVariables(Vs, Text.Encoding.UTF8)
        P.Phrase = Phrase
        P.PasseValues(Ligne)
        P.Calcule()
        Return P
    End Function

    <Fact>
    Public Sub ArithmeticOnRowValuesAndFunctions()
        ' With AGE = 35 and TAILLE = 1.75: 35*2 + 4*1.75 + 7 = 70 + 7 + 7 = 84, compared to 9
        ' decimal places.
        Assert.Equal(84.0, CDbl(Parseur("AGE*2+Sqrt(16)*TAILLE+Max(3,7,5)", "35", "1,75", "'dupont'").Resultat), 9)
        ' * binds tighter than + and ^ tighter than *.
        Assert.Equal(26.0, CDbl(Parseur("2+3*2^3", "0", "0", "''").Resultat), 9)
    End Sub

    <Fact>
    Public Sub StringFunctionOnTextColumn()
        Assert.Equal("DUPONT", CStr(Parseur("Upcase(NOM)", "35", "1,75", "'dupont'").Resultat))
        ' Substr(NOM,3,3) on "dupont" gives "pon", characters 3 to 5, so the start position counts
        ' from 1.
        Assert.Equal("pon", CStr(Parseur("Substr(NOM,3,3)", "35", "1,75", "'dupont'").Resultat))
        ' With no length, Substr keeps the rest from position 2: "DUPONT" becomes "UPONT".
        Assert.Equal("UPONT", CStr(Parseur("Substr(Upcase(NOM),2)", "35", "1,75", "'dupont'").Resultat))
    End Sub

    <Fact>
    Public Sub ComparisonsAndLogicGiveOneOrZero()
        ' 35 >= 18 and 1.75 < 2 give 1; the next row, with AGE = 12, fails the first test and
        ' gives 0.
        Assert.Equal(1, CInt(Parseur("AGE >= 18 and TAILLE < 2", "35", "1,75", "'a'").Resultat))
        Assert.Equal(0, CInt(Parseur("AGE >= 18 and TAILLE < 2", "12", "1,75", "'a'").Resultat))
        ' With AGE = 35, a value that appears in (12, 35), the result is 1.
        Assert.Equal(1, CInt(Parseur("AGE if (12, 35)", "35", "1,75", "'a'").Resultat))
    End Sub

    <Fact>
    Public Sub UnknownNameIsAConversionError()
        ' Only AGE is declared, so POIDS is unknown. No row is passed and Calcule is never called,
        ' so the error must come from assigning Phrase.
        Dim P As New ClasseParseur
        Dim Vs As New MyVariables
        Vs.Add("AGE", "Numeric", "", "")
        P.PasseVariables(Vs, Text.Encoding.UTF8)
        Dim Message As String = Nothing
        ' The handler is attached before Phrase is set, so it catches the event raised during that
        ' assignment.
        AddHandler P.Erreur, Sub(m As String) Message = m
        P.Phrase = "AGE + POIDS"
        Assert.False(P.IsConvert)
        Assert.NotNull(Message)
        Assert.Equal(Message, P.MessageErreur)
    End Sub
End Class

''' <summary>
''' Reprojection of one point through the embedded tables (Projections.txt, datums, ellipsoids) and
''' MyProjectionTransform, as the map and the PROJECTION procedure do. Reference coordinates of
''' 48.853 N, 2.3499 E (Paris) are PROJ's (cs2cs EPSG:4326 to EPSG:2154, 32631 and 27572).
''' </summary>
Public Class ProjectionTests
    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
    End Sub

    Private Shared Function Projection(ByVal ID As Short, ByVal Coord As IProjection.TypeCoordonnees) As IProjection
        ' The coordinate type and units below are set on the clone, not on the entry held in the
        ' shared table.
        Dim P As IProjection = CType(Declarations.Projections.ProjByID(ID).Clone, IProjection)
        P.TypeCoord = Coord
        P.AngleUnite = IProjection.UniteAngle.DEGRESDECIMAUX
        P.Unite = IProjection.UniteLongueur.METRES
        Return P
    End Function

    ''' <summary>
    ''' Projects forward and compares with the reference within Tolerance, in metres. It then
    ''' inverts starting from the reference X and Y rather than the computed point, so the inverse
    ''' is checked on its own, to 7 decimal places of a degree.
    ''' </summary>
    Private Shared Sub AllerRetour(ByVal ID As Short, ByVal X As Double, ByVal Y As Double, ByVal Tolerance As Double)
        Dim T As New MyProjectionTransform
        T.ProjectionSource = Projection(1000, IProjection.TypeCoordonnees.LONGITUDES_LATITUDES)
        T.ProjectionDestination = Projection(ID, IProjection.TypeCoordonnees.PROJECTION_EST_NORD)
        Dim EN As MyTriPoint = T.Transform(New MyTriPoint(2.3499, 48.853))
        Assert.Equal(X, EN.X, Tolerance)
        Assert.Equal(Y, EN.Y, Tolerance)
        Dim R As New MyProjectionTransform
        R.ProjectionSource = Projection(ID, IProjection.TypeCoordonnees.PROJECTION_EST_NORD)
        R.ProjectionDestination = Projection(1000, IProjection.TypeCoordonnees.LONGITUDES_LATITUDES)
        ' The Z from the forward pass is carried into the inverse.
        Dim LL As MyTriPoint = R.Transform(New MyTriPoint(X, Y, EN.Z))
        Assert.Equal(2.3499, LL.X, 7)
        Assert.Equal(48.853, LL.Y, 7)
    End Sub

    <Fact>
    Public Sub Lambert93ForwardAndBack()
        AllerRetour(1001, 652296.9731, 6861636.3585, 0.01)
    End Sub

    <Fact>
    Public Sub Utm31NForwardAndBack()
        AllerRetour(1023, 452310.4045, 5411318.4346, 0.01)
    End Sub

    <Fact>
    Public Sub LambertIIEtenduThroughTheNtfDatumShift()
        ' This path goes through a datum shift and is held to 0.05 m rather than 0.01 m.
        AllerRetour(1002, 600983.4957, 2428295.3086, 0.05)
    End Sub
End Class

''' <summary>
''' Simplification of outlines (Douglas-Peucker), as the map's simplification runs it.
''' </summary>
Public Class DouglasPeukerTests
    <Fact>
    Public Sub PolylineKeepsOnlyPointsBeyondTolerance()
        Dim Pts As New List(Of MyTriPoint) From {New MyTriPoint(0, 0), New MyTriPoint(1, 0.1), New MyTriPoint(2, -0.1),
            New MyTriPoint(3, 5), New MyTriPoint(4, 6), New MyTriPoint(5, 7), New MyTriPoint(6, 8.1), New MyTriPoint(7, 9)}
        ' Against the chord (0,0)-(7,9), (2,-0.1) lies about 1.64 away and is kept. Against
        ' (2,-0.1)-(7,9), (3,5) lies about 1.58 away and is kept. (1,0.1) lies 0.15 from its
        ' chord, and (4,6), (5,7) and (6,8.1) lie within 0.07 of (3,5)-(7,9), all under 0.5.
        Dim R As List(Of MyTriPoint) = MyDouglasPeuker.DouglasPeuckerReduction(Pts, 0.5, New List(Of Integer), False)
        Assert.Equal({0.0, 2.0, 3.0, 7.0}, R.Select(Function(p) p.X).ToArray)
    End Sub

    <Fact>
    Public Sub ZoneReducedToItsCorners()
        Dim Zone As New MyTriPointArray
        ' These loops build a 10 x 10 square with a point every unit, running bottom, right, top
        ' and left. That makes 41 points, starting and ending at (0,0).
        For i As Integer = 0 To 9 : Zone.Add(New MyTriPoint(i, 0)) : Next
        For i As Integer = 0 To 9 : Zone.Add(New MyTriPoint(10, i)) : Next
        For i As Integer = 10 To 1 Step -1 : Zone.Add(New MyTriPoint(i, 10)) : Next
        For i As Integer = 10 To 0 Step -1 : Zone.Add(New MyTriPoint(0, i)) : Next
        Dim DP As New MyDouglasPeuker(New List(Of MyTriPointArray) From {Zone}, 0.5)
        ' Execute must run before mArrayOpOut is read. Each output sits at the same index as its
        ' input ring.
        DP.Execute()
        Dim Res As MyTriPointArray = DP.mArrayOpOut(0)
        ' The ring is reduced open from its first point, so its last point (0,1) stays as an end.
        Assert.Equal({0.0, 10.0, 10.0, 0.0, 0.0, 0.0}, Res.Cast(Of MyTriPoint).Select(Function(p) p.X).ToArray)
        Assert.Equal({0.0, 0.0, 10.0, 10.0, 1.0, 0.0}, Res.Cast(Of MyTriPoint).Select(Function(p) p.Y).ToArray)
    End Sub
End Class

''' <summary>
''' Voronoi diagram of points, as the map's Voronoi export builds it: the graph, then one zone per
''' point clipped to the map bounds.
''' </summary>
Public Class VoronoiTests
    <Fact>
    Public Sub ZonesOfFourPointsAreTheQuartersOfTheBounds()
        Dim Sites As New MyTriPointArray
        For Each P As MyTriPoint In {New MyTriPoint(2, 2), New MyTriPoint(8, 2), New MyTriPoint(2, 8), New MyTriPoint(8, 8)}
            Sites.Add(P)
        Next
        ' The four sites sit at the corners of a square centred on (5,5), so every bisector meets
        ' there and each vertex equals (5,5) to 9 decimal places.
        Dim G As Voronoi.Mathematics.VoronoiGraph = Voronoi.Mathematics.Fortune.ComputeVoronoiGraph(Sites)
        Assert.All(G.Vertizes, Sub(v) Assert.True(v.EqualsRound(New MyTriPoint(5, 5), 9)))
        ' Bounds must be set before SetPolygonesTriPointArray, which clips each zone to them. That
        ' is what makes each zone a 5 x 5 quarter.
        G.Bounds = New MyRectangleF(0, 0, 10, 10)
        G.SetPolygonesTriPointArray()
        Assert.Equal(4, G.Meshes.Count)
        For i As Integer = 0 To 3
            Dim B As MyRectangleF = G.Meshes(i).Bounds
            Assert.Equal(5.0, B.Width, 9)
            Assert.Equal(5.0, B.Height, 9)
            ' Zone i contains site i, so the meshes come out in the order of the sites.
            Assert.True(B.Contains(Sites(i)))
        Next
    End Sub
End Class
