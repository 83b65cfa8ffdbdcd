Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Selrazo.Graph
Imports Xunit

''' <summary>
''' The chart assistant's scatter and function tabs, a new axis made from the chart's menu, and the
''' mouse readout, through the program's own controls.
''' </summary>
<Collection("Config")>
Public Class GraphAssistantEtSourisTests

    ''' <summary>
    ''' The scatter tab: the Y variables chosen are taken and written in the procedure (the point items were looked up as
    ''' one item and cast to a collection: the choice threw).
    ''' </summary>
    <Fact>
    Public Sub NuagePrendSesVariablesY()
        GraphTests.Bibliotheque()
        Using D As New DiagNuage
            D.Init()
            D.SetVarOrdo({"A", "B"})
            Assert.Contains("Vars A B", D.GetSyntaxe)
        End Using
    End Sub

    ''' <summary>
    ''' The function tab: three functions typed, then one deleted: the procedure draws two series (the spline of the
    ''' deleted one stayed, and its series with it), and its loop starts at the lower limit, 0,5 (written 0,5, which the
    ''' script reads as 0).
    ''' </summary>
    <Fact>
    Public Sub FonctionSupprimeeNeGardePasSaSerie()
        GraphTests.Bibliotheque()
        Using F As New Form, D As New DiagFonc
            ' The assistant's window is shown before the tab is initialised, as its Load does.
            F.Controls.Add(D)
            F.Show()
            D.Init()
            For Each Nom As String In {"MinX", "MinY", "MaxX", "MaxY"}
                CynorelFenetresTests.Controle(Of Control)(D, Nom).Text = If(Nom.StartsWith("Min"), "0,5", "10")
            Next
            CynorelFenetresTests.Controle(Of Control)(D, "Pas").Text = "1"
            Dim Fonc As Control = CynorelFenetresTests.Controle(Of Control)(D, "Fonc")
            Fonc.Text = "Y = X" & vbCrLf & "Z = 2*X" & vbCrLf & "W = 3*X"
            Fonc.Text = "Y = X" & vbCrLf & "Z = 2*X"
            Dim Code As String = D.GetSyntaxe
            Assert.Equal(2, Regex.Matches(Code, "^  Splines ", RegexOptions.Multiline).Count)
            Assert.Contains("For X = 0.5 To 10 Step 1", Code)
        End Using
    End Sub

    ''' <summary>
    ''' The function tab: the function typed, edited, then the procedure asked for: the preview's spline keeps the points
    ''' of its first preview (two more were added to it at each edit and at each procedure asked for).
    ''' </summary>
    <Fact>
    Public Sub FonctionModifieeNAjoutePasDePointsALApercu()
        GraphTests.Bibliotheque()
        Using F As New Form, D As New DiagFonc
            F.Controls.Add(D)
            F.Show()
            D.Init()
            For Each Nom As String In {"MinX", "MinY", "MaxX", "MaxY"}
                CynorelFenetresTests.Controle(Of Control)(D, Nom).Text = If(Nom.StartsWith("Min"), "0", "10")
            Next
            CynorelFenetresTests.Controle(Of Control)(D, "Pas").Text = "1"
            Dim Fonc As Control = CynorelFenetresTests.Controle(Of Control)(D, "Fonc")
            Fonc.Text = "Y = X"
            Dim Spline = CType(CynorelFenetresTests.Controle(Of GraphControl)(D, "GR").Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Spline, 0), MySpline)
            Dim Points As Integer = Spline.mSeries.mX.Count
            Fonc.Text = "Y = 2*X"
            D.GetSyntaxe()
            Assert.Equal(Points, Spline.mSeries.mX.Count)
        End Using
    End Sub

    ''' <summary>
    ''' The series tab: a second Y variable chosen: the first one's preview spline keeps its points (two more were added to
    ''' it at each choice).
    ''' </summary>
    <Fact>
    Public Sub SerieAjouteeNAjoutePasDePointsALApercu()
        GraphTests.Bibliotheque()
        Using D As New DiagSerie
            D.Init()
            Dim Points = Function() CType(CynorelFenetresTests.Controle(Of GraphControl)(D, "GR").Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Spline, 0), MySpline).mSeries.mX.Count
            D.SetVarOrdo({"A"})
            Dim Avant As Integer = Points()
            D.SetVarOrdo({"B"})
            Assert.Equal(Avant, Points())
        End Using
    End Sub

    ''' <summary>
    ''' Objets > Abscisse, its properties closed by OK: the chart has one more axis (it was added twice).
    ''' </summary>
    <Fact>
    Public Sub NouvelleAbscisseAjouteeUneFois()
        GraphTests.Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        Dim Avant As Integer = GR.Graph.mItems.GetGraphItems(IGraphItem.TypeItem.Abscisse).Count
        Using Gardien As New Timer With {.Interval = 100}
            AddHandler Gardien.Tick, Sub()
                                         For Each F As Formes.Proprietes.MyAbscisseProprietes In Application.OpenForms.OfType(Of Formes.Proprietes.MyAbscisseProprietes).ToArray
                                             F.DialogResult = DialogResult.OK
                                         Next
                                     End Sub
            Gardien.Start()
            GR.SetCreation(1)
        End Using
        Assert.Equal(Avant + 1, GR.Graph.mItems.GetGraphItems(IGraphItem.TypeItem.Abscisse).Count)
    End Sub

    ''' <summary>
    ''' The mouse readout shown, the mouse dragged past the chart's edge: the move is taken (the pixel under it was read
    ''' outside the image: the program's fatal-error window).
    ''' </summary>
    <Fact>
    Public Sub LectureSourisHorsDuGraphique()
        GraphTests.Bibliotheque()
        Dim GR As New GraphControl With {.Size = New Size(300, 200)}
        GR.NouveauGraph()
        GraphTests.ProcGraph(GR, "Series Type=Barre YValues=1,2")
        GR.Graph.ReDraw()
        Dim P As Control = CynorelFenetresTests.Controle(Of Control)(GR, "P")
        Dim Deplace As MethodInfo = GetType(Control).GetMethod("OnMouseMove", BindingFlags.Instance Or BindingFlags.NonPublic)
        GR.ShowSouris()
        Try
            For Each X As Integer In {-5, GR.Graph.BMPFinal.mBMP.Width + 5}
                Deplace.Invoke(P, {New MouseEventArgs(MouseButtons.Left, 0, X, 10, 0)})
            Next
        Finally
            GR.ShowSouris()
        End Try
    End Sub

End Class
