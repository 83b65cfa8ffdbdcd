' Lets the user geocode a departure and an arrival address with a chosen geocoding service,
' request a route between them, and show the travel time and distance. The route and both found
' positions are added to lists held by the map control CC, and its P control is invalidated so it
' redraws them. API keys typed into the form are written to the shared configuration and saved
' only when they differ from the stored ones. Picking a service reloads its stored keys, and a
' user close hides the form and clears what it added to the map.
Imports Selrazo.Geocodage
Imports Selrazo.Geocodage.MyNetGeocodeFactory
Imports Selrazo.Geocodage.MyNetDistance
Imports Selrazo.Geocodage.MyNetDistance.MyGeoDistance
Imports Selrazo.Config
Imports Selrazo.Carte.Formes

Namespace Formes.Geocodage
Public Class RechercheDistanceAdresse
    Private CC As CartesControl

    ''' <summary>
    ''' Service used for geocoding and routing; changed only by the API combo, and shown as its
    ''' initial text in the constructor.
    ''' </summary>
    Private mAPI As TypeGeocodeAPI = TypeGeocodeAPI.GOOGLE

    Public Sub New(ByVal Appliform As Form, ByVal Cs As CartesControl)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        ModeTransport.Items.Clear()
        ' The combos are filled with the enum names, so their text can later be parsed back to
        ' enum values.
        For Each elt As String In [Enum].GetNames(GetType(MyNetDistance.MyGeoDistance.ModeTransport))
            ModeTransport.Items.Add(elt)
        Next

        ModeTransport.Text = CType(2, MyNetDistance.MyGeoDistance.ModeTransport).ToString
        API.Items.Clear()
        For Each elt As String In [Enum].GetNames(GetType(TypeGeocodeAPI))
            API.Items.Add(elt)
        Next
        API.Text = mAPI.ToString
        CC = Cs


        ' Setting the owner is what lets a FormOwnerClosing close go through in OnFormClosing
        ' instead of only hiding the form.
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

    Private Sub ADistance_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' The form is fully opaque while active and half transparent otherwise, so the map behind
        ' stays visible.
        Me.Opacity = 1
    End Sub

    Private Sub ADistance_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        Try
            Me.Opacity = 0.5
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' A Windows shutdown, an application exit or the owner closing lets the form close; any other close is cancelled and the window
    ''' hidden, clearing its route and address markers from the map.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        ' The base call runs first, so FormClosing handlers see the event before it may be
        ' cancelled below.
        MyBase.OnFormClosing(e)
        If e.CloseReason = CloseReason.WindowsShutDown OrElse e.CloseReason = CloseReason.FormOwnerClosing OrElse e.CloseReason = CloseReason.ApplicationExitCall Then
            Return
        End If
        e.Cancel = True
        Me.Visible = False
        CC.IsVisibleDistanceAdresses = False
        CC.Mode = Fonctions.ModificationMode.Normal
        CC.mAdresses.Clear()
        CC.mSelPointsCheminLonLat.Clear()
        CC.P.Invalidate()
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CC.P.Cursor = Cursors.WaitCursor
        ' Each service keeps its own stored keys, so only the entry for the selected service is
        ' updated; HERE also saves ApiCode as a second value.
        If ApiKey.Text <> "" And mAPI = TypeGeocodeAPI.GOOGLE Then
            If Déclarations.CONFIG.CARTE.GoogleApiKey <> ApiKey.Text Then
                Déclarations.CONFIG.CARTE.GoogleApiKey = ApiKey.Text
                Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
            End If
        End If
        If ApiKey.Text <> "" And mAPI = TypeGeocodeAPI.MAPQUEST Then
            If Déclarations.CONFIG.CARTE.MapQuestApiKey <> ApiKey.Text Then
                Déclarations.CONFIG.CARTE.MapQuestApiKey = ApiKey.Text
                Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
            End If
        End If
        If ApiKey.Text <> "" And mAPI = TypeGeocodeAPI.HERE Then
            If (Déclarations.CONFIG.CARTE.HereApiID <> ApiKey.Text) Or (Déclarations.CONFIG.CARTE.HereApiCode <> ApiCode.Text) Then
                Déclarations.CONFIG.CARTE.HereApiID = ApiKey.Text
                Déclarations.CONFIG.CARTE.HereApiCode = ApiCode.Text
                Global.SELRAZO.Config.Configuration.MyCONFIG.Save()

            End If
        End If
        ' Departure and arrival each use their own factory instance, and each keeps the best
        ' position it found.
        Dim dep As MyNetGeocodeFactory = MyNetGeocodeFactory.GetInstance(mAPI)
        dep.mAPI = mAPI
        dep.ApiKey = ApiKey.Text
        dep.ApiCode = ApiCode.Text
        dep.ChercheLongLat(Ville1.Text, Adresse1.Text, Pays1.Text, CP1.Text, "")

        Dim p1 As MyGeoPosition = dep.BestPosition
        Dim arr As MyNetGeocodeFactory = MyNetGeocodeFactory.GetInstance(mAPI)
        arr.ApiKey = ApiKey.Text
        arr.ApiCode = ApiCode.Text
        arr.ChercheLongLat(Ville2.Text, Adresse2.Text, Pays2.Text, CP2.Text, "")
        Dim p2 As MyGeoPosition = arr.BestPosition

        ' If either address is not found, the labels keep their old values and nothing is added to
        ' the map.
        If p1.IsFound And p2.IsFound Then
            Dim tps As Single
            Dim dist As MyNetRouteFactory = MyNetRouteFactory.GetInstance(mAPI)
            dist.ApiKey = ApiKey.Text
            dist.ApiCode = ApiCode.Text
            dist.ChercheRoute(CStr(p1.Latitude), CStr(p1.Longitude), CStr(p2.Latitude), CStr(p2.Longitude))

            CC.mSelPointsCheminLonLat.Add(dist.Route)
            Dim tpsn, dn As Integer
            ' A failed parse leaves the value at 0. Time is divided by 60 and rounded back into an
            ' Integer, so 3700 shows as 62 mn.
            Integer.TryParse(dist.Time, tpsn)
            tpsn /= 60

            tps = 0
            ' Length goes through a Single so decimals remain: 12345 becomes 12.345 Km.
            Integer.TryParse(dist.Length, dn)
            tps = dn
            tps /= 1000
            Temps.Text = tpsn.ToString & " mn"
            Distance.Text = tps.ToString & " Km"
            CC.mAdresses.Add(p1)
            CC.mAdresses.Add(p2)
            ' Redrawing P shows the new route and both markers.
            CC.P.Invalidate()
        End If
        CC.P.Cursor = Cursors.Default
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub API_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles API.SelectedIndexChanged
        ' The combo only holds enum names, so the parse matches, and the key fields are then
        ' refilled from the stored configuration for that service.
        [Enum].TryParse(Of TypeGeocodeAPI)(API.Text, mAPI)
        Select Case mAPI
            Case TypeGeocodeAPI.GOOGLE
                ApiKey.Text = Déclarations.CONFIG.CARTE.GoogleApiKey
                ApiCode.Text = ""
            Case TypeGeocodeAPI.MAPQUEST
                ApiKey.Text = Déclarations.CONFIG.CARTE.MapQuestApiKey
                ApiCode.Text = ""
            Case TypeGeocodeAPI.HERE
                ApiKey.Text = Déclarations.CONFIG.CARTE.HereApiID
                ApiCode.Text = Déclarations.CONFIG.CARTE.HereApiCode
        End Select
    End Sub

End Class
End Namespace
