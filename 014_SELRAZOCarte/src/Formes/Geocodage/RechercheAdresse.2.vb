' Geocodes a typed address through a selectable geocoding service and centres the owning map
' control on the result. The service chosen in the list is kept in mAPI, which the search button
' uses to build the geocoder. Each found position is added to the map control's address list until
' closing clears it.
Imports SELRAZO.Carte.Couches.Zoom
Imports SELRAZO.Geocodage

Namespace Formes.Geocodage
Public Class RechercheAdresse
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    Dim CC As CartesControl
    Sub New(Appliform As Form, Cs As CartesControl)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        CC = Cs
        Me.TopMost = True
        Me.Owner = Appliform

        API.Items.Clear()
        ' Items are the enum member names, so the selection parse below can read them back.
        For Each elmt As String In System.Enum.GetNames(GetType(MyNetGeocodeFactory.TypeGeocodeAPI))
            API.Items.Add(elmt)
        Next
        API.Text = mAPI.ToString
    End Sub
    ' API bing, gmap, us, etc...
    Dim mAPI As MyNetGeocodeFactory.TypeGeocodeAPI = MyNetGeocodeFactory.TypeGeocodeAPI.Bing
    

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Closing resets the map mode, drops the collected addresses and repaints before hiding.
        CC.Mode = Fonctions.ModificationMode.Normal
        CC.mAdresses.Clear()
        CC.P.Invalidate()
        Me.Hide()
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        CC.P.Cursor = Cursors.WaitCursor

        Dim fact = MyNetGeocodeFactory.GetInstance(mAPI)
        fact.mAPI = mAPI
        fact.ApiKey = ApiKey.Text
        fact.ChercheLongLat(Ville.Text, Adresse.Text, Pays.Text, CP.Text, "")
        Dim pos = fact.BestPosition
        ' When nothing is found, the coordinate fields and map view are left unchanged.
        If pos.IsFound Then
            Longitude.Text = pos.Longitude.ToString
            Latitude.Text = pos.Latitude.ToString
            CC.mAdresses.Add(pos)
            ' A temporary zoom in move mode centres the view on the converted point, then is
            ' disposed.
            With New MyZoom(CC, MyZoom.ModeEnum.Deplacement)
                Dim p = CC.FromLongLat(New PointF(pos.Longitude, pos.Latitude))
                .Positionne(p, True)
                .Dispose()
            End With
        End If
        CC.P.Cursor = Cursors.Default
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

    End Sub

    Private Sub API_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles API.SelectedIndexChanged
        System.Enum.TryParse(Of MyNetGeocodeFactory.TypeGeocodeAPI)(API.Text, mAPI)
    End Sub
End Class
End Namespace
