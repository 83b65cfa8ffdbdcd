' A tool window that orders the towns of a MyVilles set into a closed tour with the Tsp solver,
' draws the tour over the map, fetches real road legs for it and exports the result. StartTSP
' builds the solver's city list with straight-line distances or with the matrix R that Button1
' fetches from the chosen web service. The run happens inside the Start click: the Founded and
' Iterate callbacks store the latest tour in TspResult and pump messages so the map repaints and
' the stop button still responds. While the window is active its own mouse, paint and zoom
' handlers replace the map control's, and the state it leaves for export lives in the map
' control's shared lists.
Imports System.ComponentModel

Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Geocodage
Imports Selrazo.Geocodage.Tsp
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches

Namespace Formes.Dessin.Points
Public Class OptimisationTournee
    Inherits MyToolBoxStyle

    ''' <summary>
    ''' Map control whose panel P this window draws on; its route, time, distance and node lists are
    ''' filled here and read back when exporting.
    ''' </summary>
    Dim mCC As CartesControl
    Dim mVilles As MyVilles
    Private mTsp As Selrazo.Geocodage.Tsp.Tsp
    ''' <summary>
    ''' Latest event from the solver; its CityList indexes match mVilles indexes, which is what lets
    ''' the export map tour positions back to towns.
    ''' </summary>
    Dim TspResult As TspEventArgs
    Private mAPI As MyNetRouteMatrixFactory.TypeGeocodeAPI = MyNetRouteMatrixFactory.TypeGeocodeAPI.GOOGLE
    Private IsLock As Boolean = True
    ''' <summary>
    ''' True while this window's handlers replace the map control's own ones, so SetHandlers and
    ''' RemoveHandlers each act only once.
    ''' </summary>
    Private IsHandled As Boolean = False
#Region "New"
    Public Sub New(ByVal AppliForm As Object, _
                   ByVal CC As CartesControl, _
                   ByVal Vs As MyVilles)
        MyBase.New()
        InitializeComponent()
        mCC = CC
        mVilles = Vs
        API.Items.Clear()
        ' The provider list is filled from the enum names, so API.Text can be parsed back into
        ' mAPI in API_SelectedIndexChanged.
        For Each o As String In System.Enum.GetNames(GetType(MyNetRouteMatrixFactory.TypeGeocodeAPI))
            API.Items.Add(o)
        Next
        API.Text = mAPI.ToString
        Me.TopMost = True
        Me.Owner = AppliForm
    End Sub
#End Region

#Region "Form"
    Private Sub OptimisationTournee_Load(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs) Handles MyBase.Load
        ReInitLID()
        mTsp = New Selrazo.Geocodage.Tsp.Tsp()
        IsLock = False
    End Sub

    Friend Sub ReInitLID()


    End Sub

    Private Sub OptimisationTournee_Closing(ByVal sender As Object, _
                                            ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' A close asked for during a run halts it, and the window closes once the run has returned.
        If IsTraitement Then
            mTsp.Halt = True
            IsFermeture = True
            e.Cancel = True
            Exit Sub
        End If
        ' Gives the map control back its own handlers when the window really closes.
        If IsHandled Then RemoveHandlers()
    End Sub

    Private Sub SetHandlers()
        If Not IsHandled Then
            ' The map control's own handlers are removed first so mouse and paint events reach
            ' only this window; RemoveHandlers puts them back.
            mCC.RemoveHandlers()
            AddHandler mCC.P.MouseMove, AddressOf P_MouseMove
            AddHandler mCC.P.MouseUp, AddressOf P_MouseUp
            AddHandler mCC.P.Paint, AddressOf P_Paint
            AddHandler mCC.ZoomChanged, AddressOf ZoomChanged
            IsHandled = True
        End If
    End Sub

    Private Sub RemoveHandlers()
        If IsHandled Then
            RemoveHandler mCC.P.MouseMove, AddressOf P_MouseMove
            RemoveHandler mCC.P.MouseUp, AddressOf P_MouseUp
            RemoveHandler mCC.P.Paint, AddressOf P_Paint
            RemoveHandler mCC.ZoomChanged, AddressOf ZoomChanged
            mCC.SetHandlers()
            IsHandled = False
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles Button2.Click
        If IsTraitement Then Exit Sub
        Me.Close()
    End Sub

    Private Sub P_MouseUp(ByVal sender As System.Object, _
                          ByVal e As System.Windows.Forms.MouseEventArgs)
        mCC.P.Invalidate()
    End Sub
    Private Sub P_MouseMove(ByVal sender As System.Object, _
                            ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Shows the map data under the cursor while the window owns the mouse events.
        mCC.AfficheDonnesPanel(mCC.mCarte, e.X, e.Y)
    End Sub

#End Region

#Region "Carte"
    Private Sub ZoomChanged()
        mCC.P.Invalidate()
    End Sub
    Private Sub P_Paint(ByVal sender As System.Object, _
                        ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The map is painted first so the towns and tour lines land on top of it.
        mCC.mCarte.Draw(e.Graphics)
        DrawPoints(e.Graphics)
    End Sub

    Private Sub DrawPoints(ByVal g As System.Drawing.Graphics)
        'Les villes
        Dim P As New Selrazo.Utilities.Dessin.MyPuce("Defaut")
        Dim vP As PointF
        For i As Integer = 0 To mVilles.Count - 1
            Dim v As MyVille = mVilles.Item(i)
            vP = mCC.mCarte.GetPTPBoxFromReelCoordonnees(v.Coord)
            Dim rec As New Rectangle(vP.X - 4, vP.Y - 4, 8, 8)
            P.Back.Interieur.DrawDisque(g, rec)
            P.Back.Bord.DrawDisque(g, rec)
        Next

        'Les traits
        If TspResult IsNot Nothing AndAlso TspResult.BestTour.Fitness > 0 Then
            Dim Etat As System.Drawing.Drawing2D.GraphicsState = g.Save
            ' City locations are map-projection coordinates, so lines are drawn under the map's
            ' transform, and the state is saved so later drawing is back in screen space.
            g.Transform = mCC.mCarte.GetTransformMatrix
            Dim count As Integer = 0
            Dim Current As Integer = TspResult.BestTour.Item(0).Connection1
            Dim B As New Selrazo.Utilities.Dessin.MyBord("Rouge2")
            Dim t As Single = mCC.mCarte.GetTransformRapportTrait()
            ' The pen is widened by the map's stroke ratio because its width would otherwise be
            ' scaled by the transform too.
            B.Inflate(t)
            ' Each city holds two tour neighbours; at each step the next city is whichever
            ' neighbour of Current is not the one just left. With three cities and tour 0-2-1, the
            ' walk draws 0→2, 2→1, 1→0, one edge per city, closing the loop.
            For Each currentCity As City In TspResult.CityList
                B.DrawLine(g, _
                           TspResult.CityList.Item(count).Location.X, _
                           TspResult.CityList.Item(count).Location.Y, _
                           TspResult.CityList.Item(Current).Location.X, _
                           TspResult.CityList.Item(Current).Location.Y)
                If count <> TspResult.BestTour.Item(Current).Connection1 Then
                    count = Current
                    Current = TspResult.BestTour.Item(Current).Connection1
                Else
                    count = Current
                    Current = TspResult.BestTour.Item(Current).Connection2
                End If
            Next
            g.Restore(Etat)
            ' Road legs fetched by Button3 are drawn over the straight tour, outside the
            ' transform.
            mCC.DrawSelectedCheminFromLonLat(g)
        End If
    End Sub

    Private Function IsValide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' IsTraitement is set during a solver run or a route download and makes every button handler
    ''' return at once; IsFermeture records a close asked for during that time.
    ''' </summary>
    Private IsTraitement As Boolean = False
    Private IsFermeture As Boolean = False
    Private Function StartTSP()
        If Not IsValide() Then Exit Function
        IsTraitement = True

        Dim tspCities As New Cities
        TspResult = Nothing
        ' Road legs from an earlier tour are dropped because they no longer match the new one.
        mCC.mSelPointsCheminLonLat.Clear()
        Button3.Visible = False
        For I As Integer = 0 To mVilles.Count - 1
            ' Each City gets the index of its town in mVilles, so tour indexes can later be read
            ' as town indexes.
            tspCities.Add(New City(I, _
                                mVilles.Item(I).GetPosition.GetTransfromProjection(mCC.mCarte.Projection, Nothing)))
        Next

        ' CInt throws on non-numeric text; the Try/Finally in StartButton_Click still clears the
        ' busy flag.
        mTsp.maxGenerations = CInt(maxGenerationTextBox.Text)
        If IsVolOiseau.Checked = True Then
            ' Straight-line mode computes distances from the projected coordinates; road and time
            ' modes take them from the fetched matrix R, which must already be filled.
            tspCities.CalculateCityDistances(mTsp.numberOfCloseCities)
        ElseIf IsRoute.Checked Or IsTemps.Checked Then
            tspCities.SetDistanceMatrix(R, mTsp.numberOfCloseCities)
        End If
        SetHandlers()
        ' Restarts the counter that limits how often Iterate pumps messages.
        lastIteration = 0
        AddHandler mTsp.foundNewBestTour, AddressOf Me.Founded
        AddHandler mTsp.Iteration, AddressOf Me.Iterate
        ' Begin is treated as running to completion here: the callbacks are unhooked and the
        ' buttons restored as soon as it returns.
        mTsp.Begin(tspCities)
        RemoveHandler mTsp.Iteration, AddressOf Me.Iterate
        RemoveHandler mTsp.foundNewBestTour, AddressOf Me.Founded

        ' Halt is reset so a stop requested during this run does not end the next one at once.
        mTsp.Halt = False
        IsTraitement = False
        Button3.Visible = True
        ExportGB.Visible = True
    End Function
#End Region

#Region "Tsp"
    Private lastIteration As Integer = 0
    Private Sub Founded(ByVal sender As Object, ByVal e As TspEventArgs)
        TspResult = e
        ' Fitness is shown rounded to two decimals.
        lastFitnessValue.Text = Math.Round(CType(e.BestTour.Fitness, Double), 2).ToString
        lastIterationValue.Text = CType(e.Generation, Integer).ToString

        Invalidate()
        mCC.P.Invalidate()
        ' The solver runs on the UI thread, so pumping messages here is what lets the new tour
        ' appear on the map as soon as it is found.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Iterate(ByVal sender As Object, ByVal e As TspEventArgs)
        TspResult = e
        currentIteration.Text = CType(e.Generation, Integer).ToString
        ' Messages are pumped only once more than 10000 generations have passed: starting at 0,
        ' generation 10001 pumps and sets lastIteration to 10001, and the next pump comes after
        ' 20001.
        If lastIteration + 10000 < e.Generation Then
            System.Windows.Forms.Application.DoEvents()
            lastIteration = e.Generation
        End If
    End Sub
#End Region

#Region "Manip"
    Private Sub StartButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles StartButton.Click
        If IsTraitement Then Exit Sub
        Interrompre.Visible = True
        Try
            StartTSP()
        Finally
            IsTraitement = False
            Interrompre.Visible = False
        End Try
        ' A close asked for during the run was cancelled by the Closing handler, so it is carried
        ' out now that the run has returned.
        If IsFermeture Then Close()
    End Sub

    Private Sub Interrompre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Interrompre.Click
        ' The flag is read by the solver and by the Closing handler; it is cleared again after
        ' Begin returns.
        mTsp.Halt = True
    End Sub
#End Region

#Region "Routes"
    ''' <summary>
    ''' Shared by the three distance-mode options. Road and time modes need the matrix R, so Start
    ''' stays hidden until R holds results, and the provider group is shown so a service and key can
    ''' be chosen.
    ''' </summary>
    Private Sub IsRoute_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsVolOiseau.CheckedChanged, IsTemps.CheckedChanged, IsRoute.CheckedChanged
        If IsTraitement Then Exit Sub
        If IsRoute.Checked Or IsTemps.Checked Then
            Button1.Visible = True
            If R.Count = 0 Then
                StartButton.Visible = False
                Button3.Visible = False
            Else
                StartButton.Visible = True
                Button3.Visible = True
            End If
            APIGB.Visible = True
        Else
            StartButton.Visible = True
            Button1.Visible = False
            APIGB.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Distance matrix from the web service; it stays empty until a fetch succeeds.
    ''' </summary>
    Private R As New DistanceMatrixResults
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsTraitement Then Exit Sub
        ' A matrix already fetched is kept; clicking again only shows the Start and route buttons.
        If R.Count = 0 Then
            Dim m As MyNetRouteMatrixFactory

            Dim Point As New MyTriPointArray
            Dim PointTransForme As New MyTriPointArray
            ' Towns are converted to longitude and latitude through projection 1000 before being
            ' sent to the service.
            Dim p As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
            p.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            For i As Integer = 0 To mVilles.Count - 1
                Dim Pa As MyTriPoint = mVilles.Item(i).GetPosition.GetTransfromProjection(mCC.mCarte.Projection, p)
                Point.Add(Pa)
                ' The same point objects go into both lists passed to ChercheMatrix.
                PointTransForme.Add(Pa)
            Next

            ' A typed key is written to the configuration only when it differs from the stored
            ' one, so repeated runs do not rewrite it; an empty box leaves the stored key alone.
            If ApiKey.Text <> "" And mAPI = MyNetRouteMatrixFactory.TypeGeocodeAPI.GOOGLE Then
                If Déclarations.CONFIG.CARTE.GoogleApiKey <> ApiKey.Text Then
                    Déclarations.CONFIG.CARTE.GoogleApiKey = ApiKey.Text
                    Selrazo.Config.Configuration.MyCONFIG.Save()
                End If
            End If

            If ApiKey.Text <> "" And mAPI = MyNetRouteMatrixFactory.TypeGeocodeAPI.MAPQUEST Then
                If Déclarations.CONFIG.CARTE.MapQuestApiKey <> ApiKey.Text Then
                    Déclarations.CONFIG.CARTE.MapQuestApiKey = ApiKey.Text
                    Selrazo.Config.Configuration.MyCONFIG.Save()
                End If
            End If

            If ApiKey.Text <> "" And mAPI = MyNetRouteMatrixFactory.TypeGeocodeAPI.HERE Then
                ' The HERE service uses two values, the ID in ApiKey and the code in ApiCode, and
                ' either one changing triggers a save.
                If Déclarations.CONFIG.CARTE.HereApiID <> ApiKey.Text Or Déclarations.CONFIG.CARTE.HereApiCode <> ApiCode.Text Then
                    Déclarations.CONFIG.CARTE.HereApiID = ApiKey.Text
                    Déclarations.CONFIG.CARTE.HereApiCode = ApiCode.Text
                    Selrazo.Config.Configuration.MyCONFIG.Save()
                End If
            End If

            ' R is replaced by an empty matrix before the request, so after a failure Start stays
            ' hidden in road and time modes.
            R = New DistanceMatrixResults
            m = MyNetRouteMatrixFactory.GetInstance(mAPI)
            Try
                mCC.onDemarreProgress()
                m.ChercheMatrix(Point, PointTransForme)
            Catch ex As Exception
                ' On an exception the progress display is ended before the warning and R stays
                ' empty.
                mCC.onFinProgress()
                Déclarations.LANGMESSAGES.GetAvertissement("La recherche des distances a échouée." + vbNewLine + ex.Message)
                Exit Sub
            End Try

            mCC.onFinProgress()
            ' Only a successful request fills R and shows the buttons; an unsuccessful one without
            ' an exception gives no message.
            If m.IsOK Then
                R = m.DistanceMatrix
                StartButton.Visible = True
                Button3.Visible = True
                Déclarations.LANGMESSAGES.GetAvertissement("La recherche de la matrice des distances est terminée." + vbNewLine + "Vous pouvez lancer le traitement de calcul de tournée")
            End If
        Else
            StartButton.Visible = True
            Button3.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Downloads a real road route for each leg of the current tour, walking the tour the same way
    ''' DrawPoints does, and collects the routes, times and distances in the map control's lists.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsTraitement Then Exit Sub
        If TspResult IsNot Nothing AndAlso TspResult.BestTour.Fitness > 0 Then
            ' The same key saving as in Button1_Click, so a key typed just before fetching routes
            ' is kept.
            If ApiKey.Text <> "" And mAPI = MyNetRouteMatrixFactory.TypeGeocodeAPI.GOOGLE Then
                If Déclarations.CONFIG.CARTE.GoogleApiKey <> ApiKey.Text Then
                    Déclarations.CONFIG.CARTE.GoogleApiKey = ApiKey.Text
                    Selrazo.Config.Configuration.MyCONFIG.Save()
                End If
            End If

            If ApiKey.Text <> "" And mAPI = MyNetRouteMatrixFactory.TypeGeocodeAPI.MAPQUEST Then
                If Déclarations.CONFIG.CARTE.MapQuestApiKey <> ApiKey.Text Then
                    Déclarations.CONFIG.CARTE.MapQuestApiKey = ApiKey.Text
                    Selrazo.Config.Configuration.MyCONFIG.Save()
                End If
            End If

            If ApiKey.Text <> "" And mAPI = MyNetRouteMatrixFactory.TypeGeocodeAPI.HERE Then
                If Déclarations.CONFIG.CARTE.HereApiID <> ApiKey.Text Or Déclarations.CONFIG.CARTE.HereApiCode <> ApiCode.Text Then
                    Déclarations.CONFIG.CARTE.HereApiID = ApiKey.Text
                    Déclarations.CONFIG.CARTE.HereApiCode = ApiCode.Text
                    Selrazo.Config.Configuration.MyCONFIG.Save()
                End If
            End If

            IsTraitement = True
            Dim count As Integer = 0
            Dim nextPoint As Integer = TspResult.BestTour.Item(0).Connection1
            Dim p As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
            p.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            ' Previous legs, times, distances and node lists are cleared so the lists hold only
            ' this tour, in tour order.
            ClearAdresses()
            For Each currentCity As City In TspResult.CityList
                Dim P1 As MyTriPoint = TspResult.CityList.Item(count).Location.GetTransfromProjection(mCC.mCarte.Projection, p)
                Dim P2 As MyTriPoint = TspResult.CityList.Item(nextPoint).Location.GetTransfromProjection(mCC.mCarte.Projection, p)
                Dim m As MyNetRouteFactory = MyNetRouteFactory.GetInstance(mAPI)
                ' Coordinates are passed latitude first (Y) then longitude (X).
                m.ChercheRoute(P1.Y, P1.X, P2.Y, P2.X)
                If m.IsOK Then
                    ' Each fetched route is appended to the list that DrawSelectedCheminFromLonLat
                    ' draws.
                    mCC.mSelPointsCheminLonLat.Add(m.Route)
                    Dim t As Single
                    Dim t1 As Integer = 0
                    Integer.TryParse(m.Time, t1)
                    ' Time is divided by 60 and length by 1000: a time of "1830" gives CInt(30.5)
                    ' = 30, since CInt rounds halves to even, and a length of "12500" gives 12.5;
                    ' unparsable text leaves 0.
                    t1 = CInt(t1 / 60)

                    t = 0
                    Integer.TryParse(m.Length, t)
                    t /= 1000

                    AddTempsDistance(t1, t)
                    mCC.P.Invalidate()
                    ' Repaints after each leg so the route grows on the map during the download.
                    System.Windows.Forms.Application.DoEvents()
                Else
                    Déclarations.LANGMESSAGES.GetAvertissement("La recherche de la route a échouée, vérifiez vos paramètres de connexion internet ainsi que vos code d'utilisation de l'API")
                    ' The first failed leg stops the download; the legs already fetched stay in
                    ' the lists.
                    Exit For
                End If
                If count <> TspResult.BestTour.Item(nextPoint).Connection1 Then
                    count = nextPoint
                    nextPoint = TspResult.BestTour.Item(nextPoint).Connection1
                Else
                    count = nextPoint
                    nextPoint = TspResult.BestTour.Item(nextPoint).Connection2
                End If
            Next
            IsTraitement = False
            If IsFermeture Then Close()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the time and distance lists in step, one entry per leg.
    ''' </summary>
    Private Sub AddTempsDistance(ByVal t As Single, ByVal d As Single)
        mCC.mListeTemps.Add(t)
        mCC.mListeDistance.Add(d)
    End Sub

#Region "API"
    Private Sub API_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles API.SelectedIndexChanged
        ' The item names come from the enum itself, so the text parses back to a TypeGeocodeAPI
        ' value.
        [Enum].TryParse(API.Text, mAPI)
        Select Case mAPI
            Case MyNetRouteMatrixFactory.TypeGeocodeAPI.GOOGLE
                ' Key fields are refilled from the stored configuration whenever the provider
                ' changes; only HERE uses the second field.
                ApiKey.Text = Déclarations.CONFIG.CARTE.GoogleApiKey
                ApiCode.Text = ""
            Case MyNetRouteMatrixFactory.TypeGeocodeAPI.MAPQUEST
                ApiKey.Text = Déclarations.CONFIG.CARTE.MapQuestApiKey
                ApiCode.Text = ""
            Case MyNetRouteMatrixFactory.TypeGeocodeAPI.HERE
                ApiKey.Text = Déclarations.CONFIG.CARTE.HereApiID
                ApiCode.Text = Déclarations.CONFIG.CARTE.HereApiCode
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Exports the tour. When a route has been fetched for every leg (a closed tour has as many
    ''' legs as towns), the legs are saved as routes with their origin and destination identifiers;
    ''' otherwise a network of straight two-point segments is built and saved.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If IsTraitement Then Exit Sub
        If TspResult IsNot Nothing Then
            If mCC.mSelPointsCheminLonLat.Count = mVilles.Count Then
                Dim count As Integer = 0
                Dim nextPoint As Integer = TspResult.BestTour.Item(0).Connection1
                For Each currentCity As City In TspResult.CityList
                    mCC.mListeNoeudOri.Add(mVilles.Item(count).Identifiant)
                    mCC.mListeNoeudDest.Add(mVilles.Item(nextPoint).Identifiant)
                    ' Straight-line distances with zero time are added only when R is Nothing;
                    ' otherwise the time and distance lists are left as Button3 filled them.
                    If R Is Nothing Then
                        mCC.mListeDistance.Add(currentCity.Distances(nextPoint))
                        mCC.mListeTemps.Add(0)
                    End If
                    If count <> TspResult.BestTour.Item(nextPoint).Connection1 Then
                        count = nextPoint
                        nextPoint = TspResult.BestTour.Item(nextPoint).Connection1
                    Else
                        count = nextPoint
                        nextPoint = TspResult.BestTour.Item(nextPoint).Connection2
                    End If
                Next
                mCC.SaveRoutes()
                ' The saved legs are cleared from the map afterwards.
                ClearAdresses()
            Else
                Dim reseaux As New MyReseaux
                reseaux.SetParentCarte(mCC.mCarte)
                Dim count As Integer = 0
                Dim nextPoint As Integer = TspResult.BestTour.Item(0).Connection1
                Dim cp As Integer = 1
                For Each currentCity As City In TspResult.CityList
                    Dim V1 As MyVille = mVilles.Item(count)
                    Dim V2 As MyVille = mVilles.Item(nextPoint)
                    Dim RR As New MyReseau
                    ' Segments are numbered from 1 in tour order.
                    RR.Identifiant = cp.ToString
                    RR.mNoeudOri = V1.Identifiant
                    RR.mNoeudDest = V2.Identifiant
                    Dim T As New MyTriPointArray
                    ' Town coordinates are cloned so the segment does not share point objects with
                    ' the towns.
                    T.Add(V1.Coord.Clone)
                    T.Add(V2.Coord.Clone)
                    ' The segment length is the distance the solver used, from the crow-flight or
                    ' road matrix.
                    RR.DistanceOriDest = TspResult.CityList.Item(count).Distances(nextPoint)
                    Dim tr As New Carte.Base.MyPoint
                    tr.mOp = T
                    RR.mPts.Add(tr)
                    reseaux.AddIfNotExist(RR)
                    cp += 1
                    If count <> TspResult.BestTour.Item(nextPoint).Connection1 Then
                        count = nextPoint
                        nextPoint = TspResult.BestTour.Item(nextPoint).Connection1
                    Else
                        count = nextPoint
                        nextPoint = TspResult.BestTour.Item(nextPoint).Connection2
                    End If
                Next
                mCC.EnregistrerReseauxSous(reseaux)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empties the five lists this window shares with the map control and repaints so removed legs
    ''' disappear.
    ''' </summary>
    Private Sub ClearAdresses()
        mCC.mSelPointsCheminLonLat.Clear()
        mCC.mListeTemps.Clear()
        mCC.mListeDistance.Clear()
        mCC.mListeNoeudOri.Clear()
        mCC.mListeNoeudDest.Clear()
        mCC.P.Invalidate()
    End Sub
#End Region

End Class
End Namespace
