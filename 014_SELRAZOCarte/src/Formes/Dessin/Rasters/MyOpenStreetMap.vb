' Edits the settings of one tile-map raster layer in a tool-box window: its opacity, its
' activation, the API key and code some tile types need, and the proxy address and credentials.
' The constructor and Load copy values from the layer and the shared configuration into the
' controls while Lock is set, so the change handlers that fire during that filling do nothing.
' After Load clears Lock, each opacity or checkbox change goes through ReinitProprietes, which
' stores the keys, writes the values back to the layer and reopens or redraws the map. Key and
' proxy values are saved to disk only in SauveCles and the button handlers.
Imports Selrazo.Config
Namespace Formes.Dessin.Rasters
Public Class MyOpenStreetMap
    Inherits Windows.Forms.MyToolBoxStyle
    Private mCC As Base.Divers.ICarteControl
    Private mO As Couches.Rasters.MyOpenStreetMap
#Region "Initialisation"

    ''' <summary>
    ''' Stays True from construction until the end of Load. ReinitProprietes returns at once while
    ''' it is set, so filling Opac and IsOpenStreet during Load does not redraw the map.
    ''' </summary>
    Private Lock As Boolean = True
    Public Sub New(ByVal CC As Base.Divers.ICarteControl, ByVal O As Couches.Rasters.MyOpenStreetMap)
        Call MyBase.New()
        'The call to InitializeComponent() is required for the Windows Form Designer.'
        Call InitializeComponent()
        ' Without a map control nothing is stored, so mCC and mO remain Nothing.
        If Not CC Is Nothing Then
            mCC = CC
            mO = O
            Me.IsOpenStreet.Text = "Activer " & O.mTileType.ToString()
            Me.Adresse.Text = Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress
            Me.User.Text = Déclarations.CONFIG.GENERAL.mInternet.User
            Me.Pwd.Text = Déclarations.CONFIG.GENERAL.mInternet.PassWord
        End If

        'Add any initialization after the InitializeComponent() call.'
    End Sub
#End Region
    Private Sub DessinRastersProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Initialise
        Opac.Value = CDec(mO.Opacite)

        Me.IsOpenStreet.Checked = mO.mIsActive
        Me.Text = mO.mTileType.ToString()
        IsOpenStreet.Text = "Activer " & mO.mTileType.ToString()

        LabelCode.Visible = False
        ApiCode.Visible = False
        LabelKey.Visible = False
        ApiKey.Visible = False
        ' MapQuest types show only the key field, and Here types show both an ID (in ApiKey) and a
        ' code field. Other types show neither, because all four controls were hidden just above.
        Select Case mO.mTileType
            Case Couches.Rasters.MyOpenStreetMap.TileTypeEnum.MapQuestRoads,
                    Couches.Rasters.MyOpenStreetMap.TileTypeEnum.MapQuestSatellite
                ApiKey.Text = Déclarations.CONFIG.CARTE.MapQuestApiKey
                LabelKey.Visible = True
                ApiKey.Visible = True
                ApiCode.Text = ""
            Case Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereHybride,
                 Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereTerrain,
                 Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereSatellite,
                 Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereRoads
                ApiKey.Text = Déclarations.CONFIG.CARTE.HereApiID
                ApiCode.Text = Déclarations.CONFIG.CARTE.HereApiCode
                LabelKey.Visible = True
                ApiKey.Visible = True
                LabelCode.Visible = True
                ApiCode.Visible = True
        End Select

        Lock = False
    End Sub

    Private Sub Fermer_Click(sender As Object, e As EventArgs) Handles Fermer.Click
        ' Opacity and activation are applied live; closing stores the API keys and returns OK.
        SauveCles()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
#Region "Proprietes"
    Private Sub ReinitProprietes(ByVal Redessine As Boolean)
        If Lock Then Exit Sub

        ' This is read before mIsActive changes, so its negation tells OuvreOpenStreetMap whether
        ' the raster was inactive before this change.
        Dim MessageOpenStreet As Boolean = mCC.Carte.OpenRaster.IsActive()

        SauveCles()
        mO.mIsActive = Me.IsOpenStreet.Checked

        ' The numeric control holds a Decimal, and CInt rounds it back to the layer's integer
        ' opacity.
        mO.Opacite = CInt(Opac.Value)

        If mO.mIsActive Then
            mCC.OuvreOpenStreetMap(mO.mTileType, Redessine, Not MessageOpenStreet)
        Else
            ' Deactivating redraws this layer, then rebuilds the final bitmap, then invalidates
            ' the picture box, in that order, so the next paint uses the rebuilt bitmap.
            If Redessine Then
                mO.Redraw()
                mCC.Carte.RedrawBMPFinal()
                mCC.Picture.Invalidate()
            End If
        End If

    End Sub

    Private Sub SauveCles()
        ' An empty ApiKey never overwrites a stored key. The configuration is saved only when the
        ' text differs from it, so repeated calls with unchanged keys do not write to disk.
        If ApiKey.Text <> "" And (mO.mTileType = Couches.Rasters.MyOpenStreetMap.TileTypeEnum.MapQuestRoads Or mO.mTileType = Couches.Rasters.MyOpenStreetMap.TileTypeEnum.MapQuestSatellite) Then
            If Déclarations.CONFIG.CARTE.MapQuestApiKey <> ApiKey.Text Then
                'Sauvegarde la config
                Déclarations.CONFIG.CARTE.MapQuestApiKey = ApiKey.Text
                Call Selrazo.Config.Configuration.MyCONFIG.Save()
            End If
        End If
        If ApiKey.Text <> "" And (mO.mTileType = Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereHybride Or mO.mTileType = Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereRoads Or mO.mTileType = Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereSatellite Or mO.mTileType = Couches.Rasters.MyOpenStreetMap.TileTypeEnum.HereTerrain) Then
            ' For Here, the ApiKey field is stored as the ID and ApiCode as the code, and a change
            ' to either one saves both.
            If Déclarations.CONFIG.CARTE.HereApiID <> ApiKey.Text Or Déclarations.CONFIG.CARTE.HereApiCode <> ApiCode.Text Then
                'Sauvegarde la config
                Déclarations.CONFIG.CARTE.HereApiID = ApiKey.Text
                Déclarations.CONFIG.CARTE.HereApiCode = ApiCode.Text
                Call Selrazo.Config.Configuration.MyCONFIG.Save()
            End If
        End If
    End Sub

#End Region

#Region "Ev Controls"


    Private Sub Opac_ValueChanged(sender As Object, e As EventArgs) Handles Opac.ValueChanged
        ReinitProprietes(True)
    End Sub

    Private Sub IsOpenStreet_CheckedChanged(sender As Object, e As EventArgs) Handles IsOpenStreet.CheckedChanged
        ReinitProprietes(True)

    End Sub
#End Region


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If Not mO.mIsActive Then Exit Sub

        ' Only Zoom-type bands are updated, and only their first button receives the new zoom
        ' levels.
        For i As Integer = 0 To mCC.SymbolesButtonBandXml.Count - 1
            Dim MB As Utilities.Symboles.MySymboleButtonBand = mCC.SymbolesButtonBandXml.Item(i)
            If MB.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Zoom Then
                Dim MS As Selrazo.Utilities.Symboles.MySymboleButton = MB.Item(0)
                'Calcule la boite
                MS.mValueArray = mO.GetListeZoomLevel(New Rectangle(CInt(-mCC.Carte.GetWidth / mCC.Carte.ZoomFactor / 2),
                                                                    CInt(-mCC.Carte.GetHeight / mCC.Carte.ZoomFactor / 2),
                                                                    CInt(mCC.Carte.GetWidth / mCC.Carte.ZoomFactor),
                                                                    CInt(mCC.Carte.GetHeight / mCC.Carte.ZoomFactor)))
                ' The band takes the zoom as a percentage, so a factor of 2 gives 200.
                MB.SetZoomValue(mCC.Carte.ZoomFactor * 100)
            End If
        Next
        'Memorise le proxy
        Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = Adresse.Text
        Déclarations.CONFIG.GENERAL.mInternet.User = User.Text
        Déclarations.CONFIG.GENERAL.mInternet.PassWord = Pwd.Text
        Call Selrazo.Config.Configuration.MyCONFIG.Save()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        'Sauvegarde des parametres réseau
        Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = Adresse.Text
        Déclarations.CONFIG.GENERAL.mInternet.User = User.Text
        Déclarations.CONFIG.GENERAL.mInternet.PassWord = Pwd.Text
        ' The configuration already holds the new values when the connection is tested, but the
        ' file is saved only if the test succeeds.
        If Not MyTelechargement.TestConnexionInternet(True) Then Exit Sub
        Call Selrazo.Config.Configuration.MyCONFIG.Save()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Delegates entirely to the layer; this form keeps no lock state of its own.
        mO.RemoveAllLocks()
    End Sub
End Class
End Namespace
