' A dialog for choosing a map tile background and entering proxy settings and service keys, all
' kept in the shared configuration object. The constructor fills the proxy boxes from that
' configuration, lists the tile types, selects OpenStreetMap, then runs the selection handler so
' the key fields match that choice. The selection handler shows and loads key fields only for the
' MapQuest and Here types. The validate button writes everything back, saves and closes with OK.
' The test button saves proxy settings only after a successful connection test.
Imports Selrazo.Carte.Couches.Rasters.MyOpenStreetMap
Imports Selrazo.Config
Imports Selrazo.Graph.XForms
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Carte.Symbologie

Namespace Formes.Dessin.Rasters
Public Class MyOpenStreetMapInit
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' InitializeComponent must run first, because the following lines write into controls it
    ''' creates.
    ''' </summary>
    Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.Adresse.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress
        Me.User.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.User
        Me.Pwd.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.PassWord
        Me.TileType.Items.Clear()
        ' The list holds the exact enum names, so the chosen text can later be parsed back with
        ' Enum.TryParse.
        For Each i As String In System.Enum.GetNames(GetType(TileTypeEnum))
            Me.TileType.Items.Add(i)
        Next
        Me.TileType.Text = TileTypeEnum.OpenStreetMap.ToString
        ' Called directly with Nothing arguments, which the handler ignores, so the key fields are
        ' set for the initial type whether or not setting Text raised the event.
        TileType_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        ' Proxy values go into the configuration for every tile type, before the key checks.
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = Me.Adresse.Text
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.User = Me.User.Text
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.PassWord = Me.Pwd.Text

        Dim typeFond As TileTypeEnum = TileTypeEnum.OpenStreetMap
        ' The returned flag is not used. On failure TryParse sets typeFond to the enum's default
        ' value, so the preset OpenStreetMap does not survive a failed parse.
        Dim res = System.Enum.TryParse(Of TileTypeEnum)(Me.TileType.Text, typeFond)
        ' An empty key leaves the stored key unchanged. For example, MapQuestRoads with a key that
        ' differs from the stored one replaces it and saves at once.
        If Me.ApiKey.Text <> "" And (typeFond = TileTypeEnum.MapQuestRoads Or
                                     typeFond = TileTypeEnum.MapQuestSatellite) Then
            If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.MapQuestApiKey <> Me.ApiKey.Text Then
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.MapQuestApiKey = Me.ApiKey.Text
                Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
            End If
        End If

        If Me.ApiKey.Text <> "" And (typeFond = TileTypeEnum.HereHybride Or
                                     typeFond = TileTypeEnum.HereRoads Or
                                     typeFond = TileTypeEnum.HereSatellite Or
                                     typeFond = TileTypeEnum.HereTerrain) Then
            ' For Here types the key box holds the ID and the code box holds the code. A change in
            ' either one rewrites both values.
            If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiID <> Me.ApiKey.Text Or Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiCode <> Me.ApiCode.Text Then
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiID = Me.ApiKey.Text
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiCode = Me.ApiCode.Text
                Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
            End If
        End If
        ' This save always runs, so proxy edits persist even when no key changed.
        Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Returns True only when Lon1 is strictly between -180 and 180 and Lat1 is strictly between
    ''' -90 and 90. For example, Lon1 = 180 gives False.
    ''' </summary>
    Private Function IsValide() As Boolean
        If Me.Lon1.Value < 180 And Me.Lat1.Value < 90 _
                                And Me.Lon1.Value > -180 And Me.Lat1.Value > -90 Then
            IsValide = True
        Else
            IsValide = False
        End If
    End Function

    Private Sub MyOpenStreetMapInit_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button2_Click(sender As Object, e As System.EventArgs) Handles Button2.Click
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = Me.Adresse.Text
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.User = Me.User.Text
        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.PassWord = Me.Pwd.Text
        ' The proxy values are already in the configuration, so the test can use them. They are
        ' saved only when the test returns True.
        If MyTelechargement.TestConnexionInternet(True) Then
            Global.SELRAZO.Config.Configuration.MyCONFIG.Save()
        End If
    End Sub

    Private Sub TileType_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TileType.SelectedIndexChanged
        Dim typeFond As TileTypeEnum = TileTypeEnum.OpenStreetMap
        Dim res = System.Enum.TryParse(Of TileTypeEnum)(Me.TileType.Text, typeFond)
        ' All key controls are hidden first, so a type outside both groups, such as OpenStreetMap,
        ' shows none of them.
        LabelCode.Visible = False
        ApiCode.Visible = False
        LabelKey.Visible = False
        ApiKey.Visible = False
        Select Case typeFond
            Case TileTypeEnum.MapQuestRoads, TileTypeEnum.MapQuestSatellite
                ApiKey.Text = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.MapQuestApiKey
                LabelKey.Visible = True
                ApiKey.Visible = True
                ' MapQuest uses a single key, so the code box is emptied.
                ApiCode.Text = ""

            Case TileTypeEnum.HereHybride, TileTypeEnum.HereRoads, TileTypeEnum.HereSatellite, TileTypeEnum.HereTerrain
                ApiKey.Text = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiID
                ApiCode.Text = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiCode
                LabelKey.Visible = True
                ApiKey.Visible = True
                LabelCode.Visible = True
                ApiCode.Visible = True
        End Select
    End Sub
End Class
End Namespace
