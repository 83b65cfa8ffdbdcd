Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Xml.XPath
Imports Selrazo.Carte
Imports Regroupement = Selrazo.Carte.Base.Regroupement
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' Merged outlines chained after a short open piece, a moved zone drawn in its new place, a diagram's
''' variable saved and read back, a date difference in hours, in the fr-FR culture.
''' </summary>
<Collection("Config")>
Public Class CarteContoursTests
    Implements IDisposable

    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        If Selrazo.Config.Déclarations.TabFonctions.Count = 0 Then Selrazo.Config.Configuration.MyCONFIG.LoadFonctions()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = Culture
    End Sub

    Private Shared Function Pts(ByVal ParamArray XY() As Double) As MyTriPointArray
        Dim A As New MyTriPointArray
        For i As Integer = 0 To XY.Length - 1 Step 2
            A.AddSansBounds(New MyTriPoint(XY(i), XY(i + 1)))
        Next
        A.CalculBounds()
        Return A
    End Function

    ''' <summary>
    ''' Chaining the border segments left by a merge, as MyRegroupe does, when a lone open piece and a two-segment spike
    ''' come before a square: one outline, the square's (the pieces skipped were not stepped over, the spike was chained
    ''' again and again, and the square was built from their segments).
    ''' </summary>
    <Fact>
    Public Sub ContoursChainesApresDesMorceauxCourts()
        Dim SS As New Regroupement.MySegments
        SS.Add(New Regroupement.MySegment("A", New MyTriPoint(10, 10), New MyTriPoint(11, 10)))
        SS.AddBrute(Pts(20, 20, 21, 20, 20, 20), "B")
        SS.AddBrute(Pts(0, 0, 1, 0, 1, 1, 0, 1), "C")
        Dim Tabs As Regroupement.MyTabs = SS.Chainage.GetPointsFPolygones
        Assert.Equal(1, Tabs.Count)
        Assert.Equal({"0 0", "1 0", "1 1", "0 1", "0 0"}, Enumerable.Range(0, Tabs(0).Tab.Length).Select(Function(i) Tabs(0).Tab(i).X & " " & Tabs(0).Tab(i).Y))
    End Sub

    ''' <summary>
    ''' A zone's outline moved by 100 units, then drawn in a view around its new place: its path holds the moved square
    ''' (the bounds kept from before the move put it outside the view, and nothing was drawn).
    ''' </summary>
    <Fact>
    Public Sub ZoneDeplaceeDessineeASaNouvellePlace()
        Dim M As New Base.MyPoint With {.mOp = Pts(0, 0, 1, 0, 1, 1, 0, 1, 0, 0)}
        M.Translate(100, 100)
        Using GP As Drawing.Drawing2D.GraphicsPath = M.GetDrawablePaths(New MyRectangleF(95, 95, 10, 10))
            Assert.Equal(New Drawing.RectangleF(100, 100, 1, 1), GP.GetBounds)
        End Using
    End Sub

    ''' <summary>
    ''' A diagram variable named L'AIRE, 2,5 wide, saved to XML and read back by name as the map's diagrams are: the
    ''' XML reads and the width is 2,5 (the quote broke the attribute, and the width written as "2,5" could not be read).
    ''' </summary>
    <Fact>
    Public Sub VariableDeDiagrammeRelue()
        Dim V As New Base.Variables.MyVariable With {.Nom = "L'AIRE", .LargeurMax = 2.5F, .HauteurMax = 40, .HauteurMin = 4}
        Dim Nav As XPathNodeIterator = New XPathDocument(New StringReader(V.GetXML(True, 0))).CreateNavigator.Select("Graph")
        Assert.True(Nav.MoveNext)
        Assert.Equal("L'AIRE", Nav.Current.GetAttribute("Nom", ""))
        Dim Relue As New Base.Variables.MyVariable
        Relue.SetXML(Nav)
        Assert.Equal({2.5F, 40.0F, 4.0F}, {Relue.LargeurMax, Relue.HauteurMax, Relue.HauteurMin})
    End Sub

    ''' <summary>
    ''' DateDiff in hours and minutes from one date to another two days later, as a data step computes it: 48 and 2880
    ''' (the hour and minute parts of the reversed span gave 0).
    ''' </summary>
    <Fact>
    Public Sub EcartDeDatesEnHeures()
        Dim Vs As New MyVariables
        Vs.Add("DEBUT", "Numeric", "", "")
        Vs.Add("FIN", "Numeric", "", "")
        For Each Cas As Object() In {New Object() {"HEU", 48.0}, New Object() {"MIN", 2880.0}}
            Dim P As New ClasseParseur
            P.PasseVariables(Vs, Text.Encoding.UTF8)
            P.Phrase = "DateDiff('" & CStr(Cas(0)) & "',DEBUT,FIN)"
            P.PasseValues({"45000", "45002"})
            P.Calcule()
            Assert.Equal(CDbl(Cas(1)), CDbl(P.Resultat))
        Next
    End Sub
End Class
