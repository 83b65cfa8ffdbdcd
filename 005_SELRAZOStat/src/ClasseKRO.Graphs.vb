' Builds the charts of the KRO analysis on MyGraph: dated curves of one or two series, correlation
' bars with their ±2/√n bands, and the periodogram. Each builder takes its frame from the shared
' BackCadre and BackGround. It sets the ranges with InitMinMax before placing axes and items, and
' ends in FinGraph. FinGraph saves the graph and hands it on, so all items must be added before
' that call. GraphCVS passes each series to Courbe, which turns rows of a matrix column into a
' dated spline.
Imports System.Drawing
Imports Selrazo.Matrice
Imports Selrazo.Parseur
Imports Selrazo.Data.Fonctions.m_OperationsTables
Imports Selrazo.Graph
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Config.Fonctions

''' <summary>
''' The graphs that VBGraph asks for: series against their dates, correlograms and the
''' periodogram. Each graph is saved as TEMP.KROname.mmg, which the clean-up of the KRO_* files
''' keeps, then handed on through GraphProducted.
''' </summary>
Partial Public Class ClasseKRO

    ''' <summary>
    ''' Draws Serie1, and Serie2 when it is given, against the dates Dat from the first date not
    ''' before S_DebGr. Row i of a series is drawn at Dat(i).
    ''' </summary>
    Private Sub GraphCVS(ByVal Serie1 As ClasseMatrice, ByVal Serie2 As ClasseMatrice, ByVal Titre As String, ByVal Fichier As String, ByVal Legende1 As String, ByVal Legende2 As String)
        Dim G As New MyGraph, TitGr As MyLabelTitre, Cadr As MyCadre
        ' Drawing stops at whichever ends first, the series or the dates, so Dat(i) exists for
        ' every drawn row.
        Dim Fin As Integer = Math.Min(Serie1.N, UBound(Dat))
        Dim Deb As Integer = 1
        ' Deb never passes Fin, so when every date lies before S_DebGr only the last point is
        ' drawn.
        While Deb < Fin AndAlso Dat(Deb) < S_DebGr
            Deb += 1
        End While
        Dim MinY As Double = Min_Vec(Serie1, Deb - 1), MaxY As Double = Max_Vec(Serie1, Deb - 1)
        If Serie2 IsNot Nothing Then
            MinY = Math.Min(MinY, Min_Vec(Serie2, Deb - 1))
            MaxY = Math.Max(MaxY, Max_Vec(Serie2, Deb - 1))
        End If
        G.Clear()
        Cadr = G.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE)
        Cadr.mBack = BackCadre.Clone
        Cadr.mBackGround = BackGround
        ' A 5% margin goes above and below: values from 10 to 30 give an axis from 9 to 31. Dates
        ' serve as X through their OLE Automation numbers.
        G.InitMinMax(Dat(Deb).ToOADate, MinY - 0.05 * (MaxY - MinY), Dat(Fin).ToOADate, MaxY + 0.05 * (MaxY - MinY))
        G.Axes(Dat(Deb).ToOADate, MinY - 0.05 * (MaxY - MinY))
        TitGr = New MyLabelTitre(Titre)
        TitGr.Texte.MacroTexte = Titre
        G.AddItem(TitGr)
        G.AddItem(Courbe(Serie1, Deb, Fin, BordCourbe1, Legende1, 1))
        ' Serie2 starts at the same row Deb but ends at its own last dated row, which can differ
        ' from Fin.
        If Serie2 IsNot Nothing Then G.AddItem(Courbe(Serie2, Deb, Math.Min(Serie2.N, UBound(Dat)), BordCourbe2, Legende2, 2))
        FinGraph(G, Fichier)
    End Sub

    ''' <summary>
    ''' Rows Deb to Fin of column 1 become a spline against Dat, and Groupe keeps the two curves of
    ''' GraphCVS apart. Tension 0 joins the points with straight segments, and the fill is switched
    ''' off on the clone of Bord.
    ''' </summary>
    Private Function Courbe(ByVal Serie As ClasseMatrice, ByVal Deb As Integer, ByVal Fin As Integer, ByVal Bord As MyBackground, ByVal Legende As String, ByVal Groupe As Integer) As MySpline
        Dim Spli As New MySpline, Xx As New ArrayList, Xy As New ArrayList
        Spli.Groupe = Groupe
        Spli.TypeCourbe = MySpline.TypeDeCourbeEnum.Courbe
        Spli.mBack = Bord.Clone
        Spli.mBack.Interieur.IsBack = False
        Spli.Tension = 0
        Spli.mIsSchema = False
        Spli.mSchema = MySchemaCouleurs.Instance.Item("Courbes")
        Spli.mIsPoint = False
        Spli.IsLegende = True
        Spli.Legende.mT = TexteLabel
        Spli.mIsAbscisseLabel = False
        Spli.mIsValuesLabel = False
        For i As Integer = Deb To Fin
            Xx.Add(Dat(i).ToOADate)
            Xy.Add(Serie.T(i, 1))
        Next
        Spli.mSeries.Clear()
        Spli.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Datetime, "dd/MM/yyyy", "", Xx)
        Spli.mSeries.mSeries.Add(New MySerie(Legende, MyVariable.TypeDeVariable.Numeric, "0.00", "", Xy))
        Return Spli
    End Function

    ''' <summary>
    ''' Bars of the autocorrelations (column 1 of AutoCorr, lags 0 to 24) or of the partial
    ''' autocorrelations (PACF, lags 1 to 24), between the lines ±2/√n of the adjusted series.
    ''' </summary>
    Private Sub GraphCorr(ByVal Serie As ClasseMatrice, ByVal Titre As String, ByVal Fichier As String)
        Dim G As New MyGraph, TitGr As MyLabelTitre, Cadr As MyCadre
        ' Partial autocorrelations begin at lag 1 and autocorrelations at lag 0, so Lag0 shifts
        ' every bar by the first lag.
        Dim Lag0 As Integer = If(GrTyp = TypeGraphKro.SériePACF, 1, 0)
        Dim Xs As New ArrayList, Xy As New ArrayList, Largeurs As New ArrayList
        For i As Integer = 1 To Serie.N
            ' Each 0.6-wide bar starts 0.3 before its lag, which centres it: row 1 of a PACF spans
            ' 0.7 to 1.3.
            Xs.Add(i - 1 + Lag0 - 0.3)
            Xy.Add(Serie.T(i, 1))
            Largeurs.Add(0.6)
        Next
        G.Clear()
        Cadr = G.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE)
        Cadr.mBack = BackCadre.Clone
        Cadr.mBackGround = BackGround
        G.InitMinMax(-1, -1.1, Serie.N + Lag0, 1.1)
        G.Axes(0, 0)
        TitGr = New MyLabelTitre(Titre)
        TitGr.Texte.MacroTexte = Titre
        G.AddItem(TitGr)
        Dim Bars As New MyBarre
        Bars.Groupe = 1
        Bars.TypeBarre = MyBarre.TypeDeBarre.Flat
        Bars.mBack = BackBarres.Clone
        Bars.mBack.Bord.IsBord = True
        Bars.mIsSchema = False
        Bars.Width = 0.6
        Bars.mSeries.Clear()
        Bars.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Xs)
        Bars.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0.00", "", Xy))
        Bars.mSeries.mBounds = New MySerie("WIDTH", MyVariable.TypeDeVariable.Numeric, "0", "", Largeurs)
        Bars.mIsAbscisseLabel = False
        Bars.mIsValuesLabel = False
        G.AddItem(Bars)
        ' Max keeps the square root off zero for an empty Xcvs2; 100 observations give lines at
        ' ±0.2 across the whole width.
        Dim Seuil As Double = 2 / Math.Sqrt(Math.Max(Xcvs2.N, 1))
        For Each S As Integer In New Integer() {1, -1}
            Dim Ligne As New MyLigne
            Ligne.mSeries.Clear()
            Ligne.IsSchema = False
            Ligne.Back = BordAxe.Interieur.Clone
            Ligne.Bord = BordCourbe2.Bord.Clone
            Ligne.Groupe = 1
            Ligne.Coord1 = New PointF(-1, S * Seuil)
            Ligne.Coord2 = New PointF(Serie.N + Lag0, S * Seuil)
            G.AddItem(Ligne)
        Next
        FinGraph(G, Fichier)
    End Sub

    ''' <summary>
    ''' The periodogram table Periodo against the frequencies j / N, j from 1 to N / 2.
    ''' </summary>
    Private Sub GraphPeriodo(ByVal Titre As String, ByVal Fichier As String)
        Dim G As New MyGraph, TitGr As MyLabelTitre, Cadr As MyCadre
        Dim Serie As New ClasseMatrice
        Put_TableDansMat(Periodo, Serie)
        ' N is twice the row count so that the last row falls on frequency 0.5: 50 rows give 0.01,
        ' 0.02, up to 0.5.
        Dim N As Integer = 2 * Serie.N
        Dim Spli As New MySpline, Xx As New ArrayList, Xy As New ArrayList
        For j As Integer = 1 To Serie.N
            Xx.Add(j / N)
            Xy.Add(Serie.T(j, 1))
        Next
        G.Clear()
        Cadr = G.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE)
        Cadr.mBack = BackCadre.Clone
        Cadr.mBackGround = BackGround
        ' The vertical axis runs from 0 to 10% above the largest value.
        G.InitMinMax(0, 0, 0.5, Max_Vec(Serie, 0) * 1.1)
        G.Axes(0, 0)
        TitGr = New MyLabelTitre(Titre)
        TitGr.Texte.MacroTexte = Titre
        G.AddItem(TitGr)
        Spli.Groupe = 1
        Spli.TypeCourbe = MySpline.TypeDeCourbeEnum.Courbe
        Spli.mBack = BordCourbe1.Clone
        Spli.mBack.Interieur.IsBack = False
        Spli.Tension = 0
        Spli.mIsSchema = False
        Spli.mSchema = MySchemaCouleurs.Instance.Item("Courbes")
        Spli.mIsPoint = False
        Spli.IsLegende = False
        Spli.mIsAbscisseLabel = False
        Spli.mIsValuesLabel = False
        Spli.mSeries.Clear()
        Spli.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0.000", "", Xx)
        Spli.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0.00", "", Xy))
        G.AddItem(Spli)
        ' The matrix is not read again once its values are in Xx and Xy.
        Serie.EcraseMat()
        FinGraph(G, Fichier)
    End Sub

    ''' <summary>
    ''' The graph is saved under TEMP.KRO plus Fichier with the .mmg extension, and its leftover
    ''' bitmap is removed before listeners are told, so they receive a graph that is already saved.
    ''' </summary>
    Private Sub FinGraph(ByVal G As MyGraph, ByVal Fichier As String)
        G.EndGraph()
        G.SaveAs(RenvoiFichier("TEMP.KRO" & Fichier, ".mmg", False))
        If IO.File.Exists(G.mBMPTempFile) Then IO.File.Delete(G.mBMPTempFile)
        onGraphProducted(G)
    End Sub
End Class
