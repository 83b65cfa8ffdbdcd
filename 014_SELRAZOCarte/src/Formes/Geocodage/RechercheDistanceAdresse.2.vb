' Looks up two postal addresses with a selectable geocoding service, then asks MyNetDistance for
' the travel time and distance between them in the chosen transport mode. Results go to the form's
' text fields. Both found positions are added to the shared map control's mAdresses list, and the
' view moves to the first one. Closing the form clears that list again.
Imports SELRAZO.Geocodage
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Geocodage.MyNetDistance.MyGeoDistance
Imports SELRAZO.Geocodage.MyNetGeocodeFactory

Namespace Formes.Geocodage
Public Class RechercheDistanceAdresse
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    Private CC As CartesControl
    ''' <summary>
    ''' Provider used by each lookup; kept in step with the API combo by API_SelectedIndexChanged.
    ''' </summary>
    Dim mAPI As TypeGeocodeAPI = TypeGeocodeAPI.Yahoo
    Sub New(ByVal Appliform As Form, ByVal Cs As CartesControl)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        ModeTransport.Items.Clear()
        ' Combos are filled from the enum names, so any listed item parses back with TryParse.
        For Each s As String In System.Enum.GetNames(GetType(MyNetDistance.MyGeoDistance.ModeTransport))
            ModeTransport.Items.Add(s)
        Next
        ModeTransport.Text = MyNetDistance.MyGeoDistance.ModeTransport.Automobile.ToString

        API.Items.Clear()
        For Each s As String In System.Enum.GetNames(GetType(TypeGeocodeAPI))
            API.Items.Add(s)
        Next
        API.Text = mAPI.ToString

        CC = Cs

        TopMost = True
        ' TopMost with an Owner keeps the tool window above the application form.
        Owner = Appliform

    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        CC.Mode = Fonctions.ModificationMode.Normal
        CC.mAdresses.Clear()
        CC.P.Invalidate()
        ' Hides rather than disposes, so the same form can be shown again.
        Hide()
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CC.P.Cursor = Cursors.WaitCursor
        Dim Loc1 As MyGeoPosition
        Dim Loc2 As MyGeoPosition
        Dim geo As MyNetGeocodeFactory

        geo = MyNetGeocodeFactory.GetInstance(mAPI)
        geo.mAPI = mAPI
        geo.ApiKey = ApiKey.Text
        geo.ChercheLongLat(Ville1.Text, Adresse1.Text, Pays1.Text, CP1.Text, "")
        Loc1 = geo.BestPosition
        ' Each lookup reads BestPosition right after its own ChercheLongLat, before the next
        ' search runs.
        geo = MyNetGeocodeFactory.GetInstance(mAPI)
        geo.mAPI = mAPI
        geo.ApiKey = ApiKey.Text
        geo.ChercheLongLat(Ville2.Text, Adresse2.Text, Pays2.Text, CP2.Text, "")
        Loc2 = geo.BestPosition


        ' If either address is not found, the result fields are left unchanged.
        If Loc1.IsFound And Loc2.IsFound Then
            Dim pos As MyNetDistance.MyGeoDistance
            Dim ModeTrans As MyNetDistance.MyGeoDistance.ModeTransport
            Dim fDist As MyNetDistance

            ModeTrans = MyNetDistance.MyGeoDistance.ModeTransport.Automobile

            System.Enum.TryParse(Of MyNetDistance.MyGeoDistance.ModeTransport)(ModeTransport.Text, ModeTrans)
            fDist = New MyNetDistance
            fDist.ChercheTempsParcours(Ville1.Text, Adresse1.Text, Pays1.Text, CP1.Text, Ville2.Text, Adresse2.Text, Pays2.Text, CP2.Text, ModeTrans)
            pos = fDist.BestPosition
            If pos IsNot Nothing Then
                Temps.Text = pos.DurationString
                Distance.Text = pos.DistanceString
                CC.mAdresses.Add(Loc1)
                CC.mAdresses.Add(Loc2)
                Dim p As MyTriPoint
                Dim mz As New Couches.Zoom.MyZoom(CC, Couches.Zoom.MyZoom.ModeEnum.Deplacement)
                ' Longitude goes in X and latitude in Y, narrowed to Single for the projection.
                p = CC.FromLongLat(New PointF(CSng(Loc1.Longitude), CSng(Loc1.Latitude)))
                mz.Positionne(p, True)
                mz.Dispose()
            Else
                Temps.Text = "nc"
                Distance.Text = "nc"
            End If
        End If
        CC.P.Cursor = Cursors.Default

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub API_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles API.SelectedIndexChanged
        System.Enum.TryParse(Of TypeGeocodeAPI)(API.Text, mAPI)
    End Sub
End Class
End Namespace
