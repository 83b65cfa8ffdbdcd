' Geocodes typed addresses through a provider picked in a combo box and collects each found
' position in the map control's shared address list. It can also fetch, from HERE, an isoline
' around each position and a route from the previous one. The control's lists stay parallel:
' isolines follow addresses, and route i joins address i to address i+1, with one leg time and one
' distance per route. Found addresses can then go into a new or selected point layer, or be saved
' as routes, after which the lists are cleared. Every change ends with CC.P.Invalidate so the map
' redraws them.
Imports System.Windows.Forms
Imports Selrazo.Carte.Couches
Imports Selrazo.Config
Imports Selrazo.Geocodage
Imports Selrazo.Parseur.GeoProjections
Imports Fonctions

Namespace Formes.Geocodage
Public Class RechercheAdresse
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Map control that owns every list this form fills; its panel P is repainted after each
    ''' change.
    ''' </summary>
    Private CC As CartesControl

    ''' <summary>
    ''' Provider for the next search, re-read from the combo text on each search and each selection
    ''' change.
    ''' </summary>
    Private mAPI As MyNetGeocodeFactory.TypeGeocodeAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE

    ''' <summary>
    ''' The combo is filled with the enum's own names so its text parses straight back with
    ''' Enum.TryParse.
    ''' </summary>
    Public Sub New(ByVal Appliform As Form, ByVal Cs As CartesControl)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        CC = Cs
        Topmost = True
        ' With an owner, closing the owner arrives here as FormOwnerClosing, which really closes
        ' the form.
        Owner = Appliform

        'remplie la liste de choix des API
        API.Items.Clear()
        Dim s As String
        For Each s In [Enum].GetNames(GetType(MyNetGeocodeFactory.TypeGeocodeAPI))
            API.Items.Add(s)
        Next
        API.Text = mAPI.ToString
    End Sub

    Dim mCurrentPoint As MyTriPoint
    Dim mIsAddPointsCouche As Boolean = False
    Private Sub ADistance_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.Opacity = 1
    End Sub

    Private Sub ADistance_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Try
            ' Half opacity while inactive lets the map show through the tool box.
            Me.Opacity = 0.5
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unless Windows is shutting down, the application exits or the owner closes, closing only hides the form so the same instance can be
    ''' shown again. All search state is cleared so the map stops drawing it. The user is then
    ''' offered a save of a drawn point layer.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' Cancel is set only after the base call, so the reason test below decides whether the
        ' form dies or is hidden.
        MyBase.OnFormClosing(e)
        If e.CloseReason <> CloseReason.WindowsShutDown AndAlso e.CloseReason <> CloseReason.FormOwnerClosing AndAlso e.CloseReason <> CloseReason.ApplicationExitCall Then
            e.Cancel = True

            Visible = False
            CC.IsVisibleAdresses = False
            CC.Mode = ModificationMode.Normal

            CC.mAdresses.Clear()
            CC.mSelIsolines.Clear()
            CC.mSelPointsCheminLonLat.Clear()
            CC.P.Invalidate()
            CC.mListeTemps.Clear()
            CC.mListeDistance.Clear()

            Dim X As MyCoucheFactory = CC.GetCoucheFactorySelected
            If X IsNot Nothing Then
                If X.TypeParent = TypeDeParent.Point Then
                    Dim Vs As MyVilles = DirectCast(X, MyVilles)
                    If Vs.IsDessine Then
                        If LANGMESSAGES.GetOkCancel("Carte.155") = DialogResult.OK Then
                            Vs.SaveAs(Vs.NomCouche, CC.mCarte, False, True)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the last address together with whatever depends on it. A route is dropped only when
    ''' every leg has one: with 3 addresses and 2 routes, the last route, time and distance go; with
    ''' 3 addresses and 1 route, none do. An isoline is dropped only while the box is checked and
    ''' the counts match.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If CC.mAdresses.Count > 0 Then
            If CC.mAdresses.Count > 1 And CC.mSelPointsCheminLonLat.Count = CC.mAdresses.Count - 1 Then
                CC.mSelPointsCheminLonLat.RemoveAt(CC.mSelPointsCheminLonLat.Count - 1)
                CC.mListeDistance.RemoveAt(CC.mListeDistance.Count - 1)
                CC.mListeTemps.RemoveAt(CC.mListeTemps.Count - 1)
                SetTempsDistance()
            End If
            If CC.mSelIsolines.Count > 0 And IsIsoline.Checked AndAlso CC.mSelIsolines.Count = CC.mAdresses.Count Then
                CC.mSelIsolines.RemoveAt(CC.mSelIsolines.Count - 1)
            End If
            ' The address goes last because the tests above compare against the count before
            ' removal.
            CC.mAdresses.RemoveAt(CC.mAdresses.Count - 1)
            CC.P.Invalidate()
        End If
    End Sub

    Private Sub Button1_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        CC.P.Cursor = Cursors.WaitCursor
        mCurrentPoint = Nothing

        ' When the text does not parse, TryParse leaves the enum's default value in mAPI.
        [Enum].TryParse(Of MyNetGeocodeFactory.TypeGeocodeAPI)(API.Text, mAPI)
        ' Keys are saved only when non-empty and different from the stored ones; HERE keeps both
        ' an ID and a code.
        If ApiKey.Text <> "" And
            mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE AndAlso
            Config.Déclarations.CONFIG.CARTE.GoogleApiKey <> ApiKey.Text Then
            Config.Déclarations.CONFIG.CARTE.GoogleApiKey = ApiKey.Text
            Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
        End If

        If ApiKey.Text <> "" And
            mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.MAPQUEST AndAlso
            Config.Déclarations.CONFIG.CARTE.MapQuestApiKey <> ApiKey.Text Then
            Config.Déclarations.CONFIG.CARTE.MapQuestApiKey = ApiKey.Text
            Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
        End If

        If ApiKey.Text <> "" And
            mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.HERE AndAlso
            (Config.Déclarations.CONFIG.CARTE.HereApiID <> ApiKey.Text Or
            Config.Déclarations.CONFIG.CARTE.HereApiCode <> ApiCode.Text) Then
            Config.Déclarations.CONFIG.CARTE.HereApiID = ApiKey.Text
            Config.Déclarations.CONFIG.CARTE.HereApiCode = ApiCode.Text
            Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
        End If

        Dim G As MyNetGeocodeFactory = MyNetGeocodeFactory.GetInstance(mAPI)
        G.mAPI = mAPI
        ' Search results are read back through BestPosition; a position not found adds nothing and
        ' only restores the cursor.
        G.ChercheLongLat(Ville.Text, Adresse.Text, Pays.Text, CP.Text, "")
        Dim P As MyGeoPosition = G.BestPosition
        If P.IsFound Then
            Longitude.Text = P.Longitude.ToString()
            Latitude.Text = P.Latitude.ToString()
            ' The typed city replaces the returned one; it later names new layer points and route
            ' nodes.
            P.City = Ville.Text

            ' Added before the isoline and route steps so the route code finds it at the last
            ' index.
            CC.mAdresses.Add(P)

            'recherche des isolignes si coché
            If IsIsoline.Checked Then
                Try
                    Dim I As MyNetIsolineHere = MyNetIsolineFactory.GetInstance(MyNetGeocodeFactory.TypeGeocodeAPI.HERE)
                    Dim Time As Integer = 30
                    Integer.TryParse(TempsAcces.Text, Time)
                    ' In distance mode the entered value is multiplied by 1000, e.g. 5 becomes
                    ' 5000.
                    If IsDistance.Checked Then Time = Time * 1000
                    I.ChercheIsoline(Latitude.Text, Longitude.Text, Time, IsDistance.Checked)
                    ' A failed isoline adds nothing, so isoline and address counts can drift; the
                    ' Button4 test allows for that.
                    CC.mSelIsolines.Add(I.Isoline)
                Catch EX As Exception
                    LANGMESSAGES.GetAvertissement("La recherche des isolignes a échouée, vérifiez vos paramètres de connexion internet ainsi que vos code d'utilisation de l'API")
                End Try
            End If

            'recherche des routes si un parcours est composé et coché
            If CC.mAdresses.Count > 1 And IsRoute.Checked Then
                Dim PrecPos As MyGeoPosition = CC.mAdresses(CC.mAdresses.Count - 2)
                Dim CurPos As MyGeoPosition = CC.mAdresses(CC.mAdresses.Count - 1)
                ' Two equal consecutive positions get no route, leaving fewer routes than
                ' addresses minus one.
                If Not PrecPos.Equals(CurPos) Then
                    Try
                        Dim Itineraire As MyNetRouteFactory = MyNetRouteFactory.GetInstance(MyNetRouteFactory.TypeGeocodeAPI.HERE)
                        Itineraire.ChercheRoute(PrecPos.Latitude, PrecPos.Longitude, CurPos.Latitude, CurPos.Longitude)
                        If Itineraire.IsOK Then
                            CC.mSelPointsCheminLonLat.Add(Itineraire.Route)
                            Dim mMin As Integer = 0
                            Dim d As Double = 0
                            ' The dot is turned into a comma before parsing, then seconds become
                            ' whole minutes: 1234.5 gives 20.575, floored to 20.
                            Double.TryParse(Itineraire.Time.Replace(".", ","), d)
                            d = d / 60
                            mMin = Math.Floor(d)
                            Dim mKm As Single = 0.0
                            Double.TryParse(Itineraire.Length.Replace(".", ","), d)
                            d = d / 1000
                            ' Metres become whole kilometres the same way: 15730 gives 15.73,
                            ' floored to 15.
                            mKm = Math.Floor(d)
                            AddTempsDistance(mMin, mKm)
                        Else
                            LANGMESSAGES.GetAvertissement("La recherche de la route a échouée, vérifiez vos paramètres de connexion internet ainsi que vos code d'utilisation de l'API")
                        End If
                    Catch Ex As Exception
                        LANGMESSAGES.GetAvertissement("La recherche de la route a échouée, vérifiez vos paramètres de connexion internet ainsi que vos code d'utilisation de l'API")
                    End Try
                End If
            End If

            CC.P.Invalidate()
        End If
        CC.P.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Appends one leg's minutes and kilometres in step with the route just added, then refreshes
    ''' the labels.
    ''' </summary>
    Private Sub AddTempsDistance(ByVal t As Single, ByVal d As Single)
        CC.mListeTemps.Add(t)
        CC.mListeDistance.Add(d)
        SetTempsDistance()
    End Sub

    ''' <summary>
    ''' Cumulative labels sum every leg and the single labels show the last one; with no legs all
    ''' four are blanked.
    ''' </summary>
    Private Sub SetTempsDistance()
        Dim mTotalDistance As Single = 0
        Dim mTotalTemps As Single = 0
        Dim i, j As Integer
        For i = 0 To CC.mListeTemps.Count - 1
            mTotalTemps = mTotalTemps + CC.mListeTemps(i)
        Next
        For j = 0 To CC.mListeDistance.Count - 1
            mTotalDistance = mTotalDistance + CC.mListeDistance(j)
        Next
        TempsCum.Text = mTotalTemps.ToString + " mn"
        DistanceCum.Text = mTotalDistance.ToString + " Km"
        If CC.mListeDistance.Count > 0 Then
            Temps.Text = CC.mListeTemps(CC.mListeTemps.Count - 1).ToString() + " mn"
            Distance.Text = CC.mListeDistance(CC.mListeDistance.Count - 1).ToString() + " Km"
        Else
            Temps.Text = ""
            Distance.Text = ""
            TempsCum.Text = ""
            DistanceCum.Text = ""
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Vs As MyCoucheFactory = CC.GetCoucheFactorySelected
        ' Every found address goes to the selected layer, which must be a point layer.
        If CC.mAdresses.Count > 0 AndAlso Vs IsNot Nothing AndAlso Vs.TypeParent = TypeDeParent.Point Then
            AjouterPoint(DirectCast(Vs, MyVilles))
            If mCurrentPoint IsNot Nothing Then
                LANGMESSAGES.GetAvertissement("Le point " & mCurrentPoint.ToString & " a été ajouté à la couche")
            End If
        Else
            LANGMESSAGES.GetAvertissement("Vérifiez qu'une couche de point est active")
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        If CC.mAdresses.Count > 0 Then
            ' Nothing passed means a new layer is created inside AjouterPoint.
            AjouterPoint(Nothing)
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Vs As MyCoucheFactory = CC.GetCoucheFactorySelected
        ' Any other selection makes the click do nothing.
        If Vs IsNot Nothing AndAlso Vs.TypeParent = TypeDeParent.Point Then
            SupprimerPoint(DirectCast(Vs, MyVilles))
        Else
            Return
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        ClearAdresses()
    End Sub

    ''' <summary>
    ''' Resets every shared list, including the node names used by route saving, and blanks the
    ''' labels.
    ''' </summary>
    Private Sub ClearAdresses()
        CC.mAdresses.Clear()
        CC.mSelIsolines.Clear()
        CC.mSelPointsCheminLonLat.Clear()
        CC.mListeTemps.Clear()
        CC.mListeDistance.Clear()
        CC.mListeNoeudOri.Clear()
        CC.mListeNoeudDest.Clear()

        SetTempsDistance()
        CC.P.Invalidate()
    End Sub


    ''' <summary>
    ''' Same as ClearAdresses but keeps the addresses, so new routes start again from the last one.
    ''' </summary>
    Private Sub ClearRoutes()
        CC.mSelIsolines.Clear()
        CC.mSelPointsCheminLonLat.Clear()
        CC.mListeTemps.Clear()
        CC.mListeDistance.Clear()
        CC.mListeNoeudOri.Clear()
        CC.mListeNoeudDest.Clear()

        SetTempsDistance()
        CC.P.Invalidate()
    End Sub

    Private Sub API_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles API.SelectedIndexChanged
        [Enum].TryParse(Of MyNetGeocodeFactory.TypeGeocodeAPI)(API.Text, mAPI)
        ' Shows the stored credentials for the chosen provider; only HERE uses the second code
        ' box.
        Select Case mAPI
            Case MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE
                ApiKey.Text = Config.Déclarations.CONFIG.CARTE.GoogleApiKey
                ApiCode.Text = ""
            Case MyNetGeocodeFactory.TypeGeocodeAPI.MAPQUEST
                ApiKey.Text = Config.Déclarations.CONFIG.CARTE.MapQuestApiKey
                ApiCode.Text = ""
            Case MyNetGeocodeFactory.TypeGeocodeAPI.HERE
                ApiKey.Text = Config.Déclarations.CONFIG.CARTE.HereApiID
                ApiCode.Text = Config.Déclarations.CONFIG.CARTE.HereApiCode
        End Select
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ClearRoutes()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If CC.mAdresses.Count > 1 Then
            ' Saving needs a route for every leg; a skipped or failed leg blocks it.
            If CC.mSelPointsCheminLonLat.Count = CC.mAdresses.Count - 1 Then
                For i As Integer = 1 To CC.mAdresses.Count - 1
                    ' Consecutive cities form node pairs: A, B, C give A to B and B to C.
                    CC.mListeNoeudOri.Add(CC.mAdresses(i - 1).City)
                    CC.mListeNoeudDest.Add(CC.mAdresses(i).City)
                Next
                ' Addresses and routes are cleared only after the save call returns.
                CC.SaveRoutes()
                ClearAdresses()
            Else
                LANGMESSAGES.GetAvertissement("Le nombre de routes et le nombre d'adresses ne correspondent pas.")
            End If
        Else
            LANGMESSAGES.GetAvertissement("Vous devez avoir recherché au moins 2 adresses pour pouvoir calculer les routes.")
        End If
    End Sub

    ''' <summary>
    ''' Writes all found addresses as points into Vs, or into a new layer when Vs is Nothing, saves
    ''' that layer and clears the search.
    ''' </summary>
    Private Sub AjouterPoint(ByVal Vs As MyVilles)
        Dim Exist As Boolean = True
        Dim NewName As String = "POINTS"
        If Vs Is Nothing Then
            Vs = New MyVilles
            Vs.SetParentCarte(CC.mCarte)
            Vs.Projection = CC.mCarte.Projection
            Dim BaseName As String = NewName
            Dim i As Integer = 0
            ' Finds a free key: POINTS, then POINTS_0, POINTS_1 and so on.
            While CC.mCarte.mListeCouches.CleExiste(NewName)
                NewName = BaseName & "_" & i.ToString
                i = i + 1
            End While
            CC.mCarte.mListeCouches.Add(NewName, Vs)
            Exist = False
        End If
        For i As Integer = 0 To CC.mAdresses.Count - 1
            ' Longitude and latitude are converted to map coordinates through PointF, so they pass
            ' as Single.
            Dim Pt As MyTriPoint = CC.FromLongLat(New PointF(CC.mAdresses(i).Longitude, CC.mAdresses(i).Latitude))
            Dim V As New MyVille
            V.IsDessine = True
            ' In an existing layer every added point takes the same AddID text; a new layer uses
            ' each address's city.
            If Exist Then V.Identifiant = AddID.Text Else V.Identifiant = CC.mAdresses(i).City
            V.Coord = Pt
            V.Parent = Vs
            Vs.AddIfNotExist(V)
        Next
        ' The spatial index is rebuilt once after all points are added, not per point.
        Vs.ReBuildSpatialIndex()
        ' An existing layer is written back to its own MSH source; a new one is saved under the
        ' generated key.
        If Exist Then
            Vs.SauverMSH(Vs.FichierSourceMSH)
        Else
            Vs.SaveAs(NewName, CC.mCarte, False, False)
        End If
        ClearAdresses()
        ' Redraw order is layer, final map bitmap, then panel.
        Vs.RedrawIABase()
        CC.mCarte.RedrawBMPFinal()
        CC.P.Invalidate()
    End Sub

    Private Sub SupprimerPoint(ByVal Vs As MyVilles)
        ' Nothing happens when AddID is empty or names no point in the layer.
        If AddID.Text <> "" AndAlso Vs.ItemExiste(AddID.Text) Then
            Vs.Remove(AddID.Text)
            Vs.ReBuildSpatialIndex()
            Vs.IsRecreerSelrazo = False
            Vs.RedrawIABase()
            CC.mCarte.RedrawBMPFinal()
            CC.P.Invalidate()
        End If
    End Sub
End Class
End Namespace
