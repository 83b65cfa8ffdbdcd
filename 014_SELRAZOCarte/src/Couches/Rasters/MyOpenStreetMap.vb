' Downloads, caches and draws square web map tiles of one tile source as a raster layer of a map
' owner held in oC. A draw turns the pixel corners of a view into map coordinates through
' delegates, then into longitude/latitude through a projection transform, then into Web Mercator
' tile indices at the zoom chosen by GetBestZoom. Missing tiles are fetched into a disk cache laid
' out as IMAGES/<tile type>/<z>/<x>/<y>.<ext>, with sidecar .lck (download in progress), .wrg
' (failed download) and .mir (georeference) files. Each cached tile's corners are mapped back to
' pixels and the tile is stretched into that rectangle with the layer opacity. The tile range and
' zoom fields are written by the drawing code and read by the background download thread, and
' SetParentCarte must run before any method that uses oC.
Imports Selrazo.Parseur.GeoProjections
Imports System.Windows.Forms
Imports System.IO
Imports System.Net
Imports Selrazo.Config
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports System.Drawing.Imaging

Namespace Couches.Rasters
    ''' <summary>
    ''' Classe d'objet MyOpenStreetMap permettant de traiter une couche de tuiles raster dans une carte
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class MyOpenStreetMap
        Implements ICloneable, IDisposable
        ''' <summary>
        ''' Types de tuiles disponibles
        ''' </summary>
        ''' <remarks></remarks>
        Public Enum TileTypeEnum
            ''' <summary>
            ''' Member names are used verbatim through ToString as the XML element name in GetXML
            ''' and SetXML and as the cache folder name in GetRacineImages, so renaming a member
            ''' leaves saved settings and cached tiles under the old name unread.
            ''' </summary>
            OpenStreetMap
            MapQuestSatellite
            MapQuestRoads
            VirtualEarthRoads
            VirtualEarthAerial
            VirtualEarthHybrid
            HereSatellite
            HereHybride
            HereRoads
            HereTerrain
        End Enum
        ''' <summary>
        ''' Classe d'objet étant la classe propriétaire de l'objet
        ''' </summary>
        ''' <remarks></remarks>
        Public oC As Base.Divers.ICarte
        ''' <summary>
        ''' Opacité du calque (en %)
        ''' </summary>
        ''' <remarks></remarks>
        Public Opacite As Integer = 100
        ''' <summary>
        '''  Test de la connexion Internet
        ''' </summary>
        ''' <param name="Description"></param>
        ''' <param name="ReservedValue"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Declare Function InternetGetConnectedState Lib "wininet.dll" Alias "InternetGetConnectedState" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Integer
        ''' <summary>
        ''' Le calque est-il actif ?
        ''' </summary>
        ''' <remarks></remarks>
        Public mIsActive As Boolean = False
        ''' <summary>
        ''' Inclusive tile index bounds of the area last computed, at zoom mCurrentZoom;
        ''' DrawOpenStreetMap and GetListeZoomLevel overwrite them and TelechargeOpenStreetMapThread
        ''' reads them.
        ''' </summary>
        Private mTileXDeb As Integer = 1
        Private mTileXFin As Integer = 1
        Private mTileYDeb As Integer = 1
        Private mTileYFin As Integer = 1
        Private mCurrentZoom As Integer = 1
        ''' <summary>
        ''' Image index handed to the threaded download through a field, since a ThreadStart target
        ''' takes no arguments.
        ''' </summary>
        Private mImage As Integer = -1
        ''' <summary>
        ''' Pixel offset applied to the Graphics around tile drawing and removed afterwards; each
        ''' Draw overload sets it before drawing.
        ''' </summary>
        Private mTransX As Integer = 0
        Private mTransY As Integer = 0
        Private mIsDrawOnlyIntersect As Boolean = True
        ''' <summary>
        ''' Filled once by the constructor; while false no download is attempted and only tiles
        ''' already in the cache are drawn.
        ''' </summary>
        Private mIsConnected As Boolean = False
        ''' <summary>
        ''' These delegate types let the drawing code convert between pixel positions and the map's
        ''' real coordinates either with the owner's methods or with conversions supplied by the
        ''' caller of Draw.
        ''' </summary>
        Public Delegate Function GetReelCoordonneesFromPTPBox(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
        Public Delegate Function GetPTPBoxFromReelCoordonnees(ByVal pt As MyTriPoint) As PointF
        ''' <summary>
        ''' Type de tuiles utilisées pour les rasters
        ''' </summary>
        ''' <remarks></remarks>
        Public mTileType As TileTypeEnum = TileTypeEnum.OpenStreetMap
        ''' <summary>
        ''' Extension of the cached tile files, chosen by the constructor from the tile type and
        ''' also put at the end of the path-style URLs.
        ''' </summary>
        Private mFileExt As String = "png"
        ''' <summary>
        ''' Construction de la class propriétaire
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal T As TileTypeEnum)
            ' The connection state is taken here only; a later loss or return of the network is
            ' not seen by this instance.
            mIsConnected = IsConnected()
            mTileType = T
            ' Quadkey-addressed types are cached as jpg, all others as png; a value outside the
            ' enum keeps the png default.
            Select Case mTileType
                Case TileTypeEnum.OpenStreetMap, TileTypeEnum.MapQuestRoads, TileTypeEnum.MapQuestSatellite, TileTypeEnum.HereSatellite, TileTypeEnum.HereHybride, TileTypeEnum.HereRoads, TileTypeEnum.HereTerrain
                    mFileExt = "png"
                Case TileTypeEnum.VirtualEarthRoads, TileTypeEnum.VirtualEarthAerial, TileTypeEnum.VirtualEarthHybrid
                    mFileExt = "jpg"
            End Select
        End Sub
        ''' <summary>
        ''' Public, so a caller can test again, but the value that gates downloads is the one stored
        ''' by the constructor.
        ''' </summary>
        Public Function IsConnected() As Boolean
            ' With no proxy configured, the state of the network interfaces is used.
            ' With a proxy, the test goes through MyTelechargement.
            If Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress.Length = 0 Then
                Return NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
            Else
                Return MyTelechargement.TestConnexionInternet(False)
            End If
        End Function
        ''' <summary>
        ''' SetXML pour les paramétrages XML
        ''' </summary>
        ''' <param name="It"></param>
        ''' <remarks></remarks>
        Public Sub SetXML(ByVal It As Xml.XPath.XPathNodeIterator)
            ' The element named after the tile type is looked up, then IsActive and Opacite; a
            ' missing element leaves the current value. Boolean.Parse throws on text other than
            ' True or False, and Opacite goes through Double so "75.6" gives 76 after CInt
            ' rounding.
            Dim Itx As Xml.XPath.XPathNodeIterator = It.Current.Select(mTileType.ToString)
            Dim Itok As Xml.XPath.XPathNodeIterator = Itx.Current.Select("IsActive")
            If Itok.MoveNext Then
                mIsActive = Boolean.Parse(Itok.Current.Value)
            End If
            Itok = Itx.Current.Select("Opacite")
            If Itok.MoveNext Then
                Opacite = CInt(Double.Parse(Itok.Current.Value))
            End If
        End Sub
        ''' <summary>
        ''' SetXMLStyle pour les styles XML
        ''' </summary>
        ''' <param name="It"></param>
        ''' <remarks></remarks>
        Public Sub SetXMLStyle(ByVal It As Xml.XPath.XPathNodeIterator)
            ' Same reading as SetXML: the style settings hold the same two values, IsActive and
            ' Opacite, under the tile type element.
            Dim Itx As Xml.XPath.XPathNodeIterator = It.Current.Select(mTileType.ToString)
            Dim Itok As Xml.XPath.XPathNodeIterator = Itx.Current.Select("IsActive")
            If Itok.MoveNext Then
                mIsActive = Boolean.Parse(Itok.Current.Value)
            End If
            Itok = Itx.Current.Select("Opacite")
            If Itok.MoveNext Then
                Opacite = CInt(Double.Parse(Itok.Current.Value))
            End If
        End Sub

        ''' <summary>
        ''' Récupération de la chaine XML représentant l'objet
        ''' </summary>
        ''' <param name="IsHeader"></param>
        ''' <param name="niveau"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            ' Produces the element that SetXML reads back: a tag named after the tile type at
            ' depth niveau, holding IsActive and Opacite at depth niveau + 1. With IsHeader the
            ' XML declaration and two line breaks come first, so only the first fragment of a
            ' document should pass True.
            Dim sb As New System.Text.StringBuilder
            Dim depart As String = ""
            For i As Integer = 1 To niveau
                depart &= vbTab
            Next
            Dim depart1 As String = depart & vbTab
            If IsHeader Then
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sb.Append(vbCrLf)
                sb.Append(vbCrLf)
            End If
            ' The opening and closing tags use the same ToString name, so they always match.
            Call MyXML.SetBaliseOuvre(sb, niveau, mTileType.ToString)
            Call MyXML.SetBalise(sb, niveau + 1, "IsActive", mIsActive.ToString)
            Call MyXML.SetBalise(sb, niveau + 1, "Opacite", Opacite.ToString)
            Call MyXML.SetBaliseFerme(sb, niveau, mTileType.ToString)
            Return sb.ToString
        End Function

        ''' <summary>
        ''' oC is dereferenced without a null test by the projection, zoom and Draw methods, so this
        ''' must be called before any of them.
        ''' </summary>
        Public Sub SetParentCarte(ByVal Cs As Base.Divers.ICarte)
            oC = Cs
        End Sub
        ''' <summary>
        ''' Converts a point from the owner's projection to longitude/latitude. Projection 1019 is
        ''' cloned before TypeCoord and Unite are set, so the shared instance from ProjByID is not
        ''' changed. With no owner projection, or when Transform throws, the result is (0,0), which
        ''' the caller cannot tell apart from a real point at longitude 0, latitude 0.
        ''' </summary>
        Friend Function GetLongLat(ByVal Coord As MyTriPoint) As MyTriPoint
            If oC.Projection Is Nothing Then Return New MyTriPoint(0, 0)
            Dim ptOut As MyTriPoint
            ' Only X and Y are copied into the input point.
            Dim ptIn As New MyTriPoint(Coord.X, Coord.Y)
            Dim ptrans As New MyProjectionTransform
            Dim pro As IProjection = oC.Projection
            Dim proLongLat As IProjection = Projections.ProjByID(1019).Clone
            proLongLat.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            proLongLat.Unite = pro.Unite
            ptrans.ProjectionSource = pro
            ptrans.ProjectionDestination = proLongLat
            Try
                ptOut = ptrans.Transform(ptIn)
            Catch ex As Exception
                ptOut = New MyTriPoint(0, 0)
            End Try
            Return ptOut
        End Function
        ''' <summary>
        ''' Inverse of GetLongLat: Coord.X is a longitude and Coord.Y a latitude, in the order
        ''' TileToWorldPos returns them, and failures give (0,0) in the same way.
        ''' </summary>
        Friend Function FromLongLat(ByVal Coord As PointF) As MyTriPoint
            If oC.Projection Is Nothing Then Return New MyTriPoint(0, 0)
            Dim ptOut As MyTriPoint
            Dim ptIn As New MyTriPoint(Coord.X, Coord.Y)
            Dim ptrans As New MyProjectionTransform
            Dim proLongLat As IProjection = Projections.ProjByID(1019).Clone
            proLongLat.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            Dim pro As IProjection = oC.Projection
            proLongLat.Unite = pro.Unite
            ptrans.ProjectionSource = proLongLat
            ptrans.ProjectionDestination = pro
            Try
                ptOut = ptrans.Transform(ptIn)
            Catch ex As Exception
                ptOut = New MyTriPoint(0, 0)
            End Try
            Return ptOut
        End Function
        Private Function GetTileMax() As Integer
            Return 2 ^ (mCurrentZoom)
        End Function
        ''' <summary>
        ''' Every listed type gives 19; 16 is reached only by a value outside the enum. The result
        ''' is the upper bound of the zoom loops in GetBestZoom and GetListeZoomLevel.
        ''' </summary>
        Public Function GetMaxZoom() As Integer
            Select Case mTileType
                Case TileTypeEnum.VirtualEarthRoads, TileTypeEnum.VirtualEarthAerial, TileTypeEnum.VirtualEarthHybrid
                    Return 19
                Case TileTypeEnum.HereSatellite, TileTypeEnum.HereHybride, TileTypeEnum.HereRoads, TileTypeEnum.HereTerrain
                    Return 19
                Case TileTypeEnum.MapQuestSatellite, TileTypeEnum.MapQuestRoads
                    Return 19
                Case TileTypeEnum.OpenStreetMap
                    Return 19
            End Select
            Return 16
        End Function
        ''' <summary>
        ''' Builds one of three URL forms from the root: z/x/y.ext, z/x/y/256/png with a query
        ''' string, or a one-letter style prefix followed by the quadkey. For example x=3, y=5, z=3
        ''' gives quadkey "213", so the roads form ends in "r213?g=117". A value outside the enum
        ''' gives an empty string.
        ''' </summary>
        Private Function GetURL(ByVal x As Integer, ByVal y As Integer, ByVal z As Integer) As String
            Dim rac As String = GetRacineURL()
            Dim url As String = ""
            Select Case mTileType
                Case TileTypeEnum.OpenStreetMap, TileTypeEnum.MapQuestRoads, TileTypeEnum.MapQuestSatellite
                    url = rac & z.ToString & "/" & x.ToString & "/" & y.ToString & "." & mFileExt
                Case TileTypeEnum.HereSatellite, TileTypeEnum.HereHybride, TileTypeEnum.HereRoads, TileTypeEnum.HereTerrain
                    url = rac & z.ToString & "/" & x.ToString & "/" & y.ToString & "/256/png?app_id=YOUR_APP_ID&app_code=YOUR_APP_CODE"
                Case TileTypeEnum.VirtualEarthRoads
                    url = rac & "r" & MyOpenStreetMap.TileXYToQuadKey(x, y, z) & "?g=117"
                Case TileTypeEnum.VirtualEarthAerial
                    url = rac & "a" & MyOpenStreetMap.TileXYToQuadKey(x, y, z) & "?g=117"
                Case TileTypeEnum.VirtualEarthHybrid
                    url = rac & "h" & MyOpenStreetMap.TileXYToQuadKey(x, y, z) & "?g=117"
            End Select
            Return url
        End Function
        ''' <summary>
        ''' Root URL per tile type; the z/x/y or quadkey part is appended by GetURL, and a type not
        ''' listed gives an empty root.
        ''' </summary>
        Private Function GetRacineURL() As String
            Dim rac As String = ""
            Select Case mTileType
                Case TileTypeEnum.OpenStreetMap
                    rac = "http://c.tile.openstreetmap.org/"
                Case TileTypeEnum.MapQuestSatellite
                    rac = "http://oatile1.mqcdn.com/naip/"
                Case TileTypeEnum.MapQuestRoads
                    rac = "http://otile1.mqcdn.com/tiles/1.0.0/osm/"
                Case TileTypeEnum.VirtualEarthRoads, TileTypeEnum.VirtualEarthAerial, TileTypeEnum.VirtualEarthHybrid
                    rac = "http://tiles.virtualearth.net/tiles/"
                Case TileTypeEnum.HereSatellite
                    rac = "http://4.aerial.maps.api.here.com/maptile/2.1/maptile/newest/satellite.day/"
                Case TileTypeEnum.HereTerrain
                    rac = "http://4.aerial.maps.api.here.com/maptile/2.1/maptile/newest/terrain.day/"
                Case TileTypeEnum.HereHybride
                    rac = "http://4.aerial.maps.api.here.com/maptile/2.1/maptile/newest/hybrid.day/"
                Case TileTypeEnum.HereRoads
                    rac = "http://4.base.maps.api.here.com/maptile/2.1/maptile/newest/normal.day/"
            End Select
            Return rac
        End Function
        ''' <summary>
        ''' Deletes every .lck under the cache root of this tile type. A lock is removed only at the
        ''' end of a completed download attempt, so one left by an interrupted run makes both the
        ''' download and the drawing code skip that tile until this runs.
        ''' </summary>
        Public Sub RemoveAllLocks()
            Dim rac As String = GetRacineImages()
            Dim di As New DirectoryInfo(rac)
            For Each diZoom As DirectoryInfo In di.GetDirectories
                RemoveLocks(diZoom)
            Next
        End Sub
        ''' <summary>
        ''' Depth first: the .lck files of this folder, then each subfolder in turn, covering the
        ''' z/x folder levels of the cache.
        ''' </summary>
        Public Sub RemoveLocks(ByVal di As DirectoryInfo)
            Dim fis As FileInfo() = di.GetFiles("*.lck")
            For i As Integer = 0 To CInt(fis.Length) - 1
                File.Delete(fis(i).FullName)
            Next
            For Each diZoom As DirectoryInfo In di.GetDirectories
                RemoveLocks(diZoom)
            Next
        End Sub
        ''' <summary>
        ''' Cache root for this tile type under the configured IMAGES library; MakeLibrary is called
        ''' on it before the path is returned, as it is on each deeper level elsewhere.
        ''' </summary>
        Private Function GetRacineImages() As String
            Dim rac As String = Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("IMAGES"), mTileType.ToString)
            MakeLibrary(rac)
            Return rac
        End Function
        ''' <summary>
        ''' For each zoom from 1 to GetMaxZoom, only the tile under the view's top-left corner is
        ''' looked at: it is downloaded if connected and, when it is on disk, its displayed width
        ''' gives 25600 / width, with a floor of 0.01. A tile drawn 512 px wide gives 50 and one 256
        ''' px wide gives 100. Zooms whose tile is not cached add nothing, so a list index does not
        ''' map to a zoom. mTileXDeb and mTileYDeb are overwritten.
        ''' </summary>
        Public Function GetListeZoomLevel(ByVal Bounds As Rectangle) As List(Of Double)
            Dim ZList As New List(Of Double)

            Dim Pt As MyTriPoint = oC.GetReelCoordonneesFromPTPBox(Bounds.X, Bounds.Y)
            Dim PtLongLat As MyTriPoint = GetLongLat(Pt)
            Pt = oC.GetReelCoordonneesFromPTPBox(Bounds.Right, Bounds.Bottom)
            Dim PtBLongLat As MyTriPoint = GetLongLat(Pt)

            Dim longitude1 As Double = PtLongLat.X
            Dim latitude1 As Double = PtLongLat.Y

            Dim longitude2 As Double = PtBLongLat.X
            Dim latitude2 As Double = PtBLongLat.Y

            ' Only the outer edges are clamped: left longitude to at least -180, right to at most
            ' 180, top latitude to at most 85, bottom to at least -85, which keeps the Mercator
            ' formula away from its infinite values at the poles.
            longitude1 = Math.Max(longitude1, -180.0)
            longitude2 = Math.Min(longitude2, 180.0)
            latitude1 = Math.Min(latitude1, 85)
            latitude2 = Math.Max(latitude2, -85)
            ' Calculer les tuiles

            'Create a list of available zoomlevels 
            For i As Integer = 1 To GetMaxZoom()
                ' Calculer la taille des tuiles
                Dim tl, br As MyTriPoint
                Dim z As Integer = i
                ' z equals i here; only the top-left point is used afterwards.
                tl = WorldToTilePos(longitude1, latitude1, i)
                br = WorldToTilePos(longitude2, latitude2, i)
                mTileXDeb = Math.Floor(tl.X)
                mTileYDeb = Math.Floor(tl.Y)
                ' Crée la racine de l'arborescence des images

                'Télécharge la tuile puis l'ajoute à la liste si elle existe dans le cache
                If mIsConnected Then Call TelechargeOpenStreetMap(z, mTileXDeb, mTileXDeb, mTileYDeb, mTileYDeb, False, 1)
                Dim rac As String = Path.Combine(GetRacineImages, z.ToString)
                MakeLibrary(rac)
                Dim x As Integer = mTileXDeb
                Dim ra As String = Path.Combine(rac, x.ToString)
                MakeLibrary(ra)
                Dim y As Integer = mTileYDeb
                Dim fn As String = Path.Combine(ra, y.ToString & "." & mFileExt)

                If File.Exists(fn) Then
                    ' The tile's northwest and southeast corners in longitude/latitude, then in
                    ' map coordinates, then in pixels through the owner's conversion.
                    Dim ptp1 As PointF = TileToWorldPos(x, y, i)
                    Dim ptp2 As PointF = TileToWorldPos(x + 1, y + 1, i)
                    Dim pt1 As MyTriPoint = FromLongLat(ptp1)
                    Dim pt2 As MyTriPoint = FromLongLat(ptp2)
                    Dim ptp As PointF = oC.GetPTPBoxFromReelCoordonnees(pt1)
                    Dim ptp2b As PointF = oC.GetPTPBoxFromReelCoordonnees(pt2)
                    Dim rf As New MyRectangleF((ptp.X), (ptp.Y), (ptp2b.X - ptp.X), (ptp2b.Y - ptp.Y))

                    ' rf.Width is the tile's on-screen width in pixels, so the value grows as
                    ' tiles are displayed smaller.
                    ZList.Add(Math.Max(25600.0 / rf.Width, 0.01))
                End If
            Next
            Return ZList
        End Function
        ''' <summary>
        ''' Draws every cached tile covering Bounds at zoom z. The tile range goes from Floor of the
        ''' top-left position to Ceiling of the bottom-right one, inclusive: tl.X = 3.4 and br.X =
        ''' 5.0 give tiles 3 to 5. The shared range and zoom fields are written before any download
        ''' so the thread started below reads the values for this view.
        ''' </summary>
        Private Sub DrawOpenStreetMap(ByVal g As Graphics, ByVal z As Integer, ByVal Bounds As Rectangle, ByVal WithThread As Boolean, ByVal nImages As Integer, ByVal GetReelFromPTPBox As GetReelCoordonneesFromPTPBox, ByVal GetPTPBoxFromReel As GetPTPBoxFromReelCoordonnees)
            Dim Pt As MyTriPoint = GetReelFromPTPBox(Bounds.X, Bounds.Y)
            Dim PtLongLat As MyTriPoint = GetLongLat(Pt)
            Pt = GetReelFromPTPBox(Bounds.Right, Bounds.Bottom)
            Dim PtBLongLat As MyTriPoint = GetLongLat(Pt)

            Dim longitude1 As Double = PtLongLat.X
            Dim latitude1 As Double = PtLongLat.Y

            Dim longitude2 As Double = PtBLongLat.X
            Dim latitude2 As Double = PtBLongLat.Y

            ' Same outer-edge clamping as in GetListeZoomLevel, to ±180 in longitude and ±85 in
            ' latitude.
            longitude1 = Math.Max(longitude1, -180.0)
            longitude2 = Math.Min(longitude2, 180.0)
            latitude1 = Math.Min(latitude1, 85)
            latitude2 = Math.Max(latitude2, -85)
            ' Calculer les tuiles
            Dim tl, br As MyTriPoint
            tl = WorldToTilePos(longitude1, latitude1, z)
            br = WorldToTilePos(longitude2, latitude2, z)
            mTileXDeb = Math.Floor(tl.X)
            mTileXFin = Math.Ceiling(br.X)
            mTileYDeb = Math.Floor(tl.Y)
            mTileYFin = Math.Ceiling(br.Y)
            mCurrentZoom = z
            ' Crée la racine de l'arborescence des images

            Dim m_zoom As Integer = z
            'Télécharge les images
            If mIsConnected Then
                ' Threaded mode returns at once and the loop below draws only what is already on
                ' disk; tiles fetched by the thread appear on a later draw. Otherwise the draw
                ' waits until every missing tile has been tried.
                If WithThread Then
                    mImage = nImages
                    Dim th As New Threading.Thread(New Threading.ThreadStart(AddressOf TelechargeOpenStreetMapThread))
                    th.Start()
                Else
                    TelechargeOpenStreetMap(m_zoom, mTileXDeb, mTileXFin, mTileYDeb, mTileYFin, False, nImages)
                End If
            End If

            Dim rac As String = path.Combine(GetRacineImages, m_zoom.ToString)
            MakeLibrary(rac)
            ' The offset is undone after the loop, so the caller's transform is left as it was.
            g.TranslateTransform(mTransX, mTransY)

            For x As Integer = mTileXDeb To mTileXFin
                Dim ra As String = path.Combine(rac, x.ToString)
                MakeLibrary(ra)
                For y As Integer = mTileYDeb To mTileYFin
                    Dim fn As String = path.Combine(ra, y.ToString & "." & mFileExt)
                    If File.Exists(fn) Then
                        ' Each tile is placed through its corner coordinates rather than a fixed
                        ' 256 px grid, so it is stretched to follow the map's projection and
                        ' scale.
                        Dim ptp1 As PointF = TileToWorldPos(x, y, z)
                        Dim ptp2 As PointF = TileToWorldPos(x + 1, y + 1, z)
                        Dim pt1 As MyTriPoint = FromLongLat(ptp1)
                        Dim pt2 As MyTriPoint = FromLongLat(ptp2)
                        Dim ptp As PointF = GetPTPBoxFromReel(pt1)
                        Dim ptp2b As PointF = GetPTPBoxFromReel(pt2)
                        Dim attr As New ImageAttributes
                        'Gestion de la transparence
                        'Create a ColorMatrix
                        If Opacite < 100 Then
                            Dim newColorMatrix As New ColorMatrix
                            Dim matrix As Single(,) = { _
                                {1, 0, 0, 0, 0},
                                {0, 1, 0, 0, 0},
                                {0, 0, 1, 0, 0},
                                {0, 0, 0, CSng(Opacite / 100), 0},
                                {0, 0, 0, 0, 1}}
                            Dim i As Int16, j As Int16
                            For i = 0 To 4
                                For j = 0 To 4
                                    newColorMatrix(i, j) = matrix(i, j)
                                Next j
                            Next i
                            'There's the key...
                            attr.SetColorMatrix(newColorMatrix)
                        Else
                            Dim newColorMatrix As New ColorMatrix
                            Dim matrix As Single(,) = { _
                                {1, 0, 0, 0, 0},
                                {0, 1, 0, 0, 0},
                                {0, 0, 1, 0, 0},
                                {0, 0, 0, 1, 0},
                                {0, 0, 0, 0, 1}}
                            Dim i As Int16, j As Int16
                            For i = 0 To 4
                                For j = 0 To 4
                                    newColorMatrix(i, j) = matrix(i, j)
                                Next j
                            Next i
                            'There's the key...
                            attr.SetColorMatrix(newColorMatrix)
                        End If
                        ' A tile with a lock file is skipped because a download may still be
                        ' writing it.
                        Dim fnLock As String = path.Combine(ra, y.ToString & ".lck")
                        If Not File.Exists(fnLock) Then
                            Try
                                ' If the file cannot be loaded, for example a partial or damaged
                                ' download, it is deleted, so the next download pass finds it
                                ' missing and fetches it again, unless a .wrg marker exists.
                                Dim bmp As New Bitmap(fn)
                                ' Origin is floored and size ceiled: a left edge at 10.6 with a
                                ' width of 255.2 becomes x = 10, width = 256.
                                Dim rDest As New Rectangle(CInt(Math.Floor(CDbl(ptp.X))), CInt(Math.Floor(CDbl(ptp.Y))), CInt(Math.Ceiling(CDbl(ptp2b.X - ptp.X))), CInt(Math.Ceiling(CDbl(ptp2b.Y - ptp.Y))))
                                If Opacite < 100 Then
                                    g.DrawImage(bmp, rDest, 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, attr)
                                Else
                                    g.DrawImage(bmp, rDest, 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel)
                                End If
                                bmp.Dispose()
                                attr.Dispose()
                            Catch ex As Exception
                                File.Delete(fn)
                            End Try
                        End If
                    End If
                Next
            Next
            ' Reverses the TranslateTransform applied before the loop.
            g.TranslateTransform(-mTransX, -mTransY)
        End Sub
        Private Function GetRapportZoomForCurrentTile(ByVal z As Integer, ByVal Bounds As Rectangle, ByVal WithThread As Boolean, ByVal nImages As Integer, ByVal GetReelFromPTPBox As GetReelCoordonneesFromPTPBox, ByVal GetPTPBoxFromReel As GetPTPBoxFromReelCoordonnees) As Double
            Dim Pt As MyTriPoint = GetReelFromPTPBox(Bounds.X, Bounds.Y)
            Dim PtLongLat As MyTriPoint = GetLongLat(Pt)
            Pt = GetReelFromPTPBox(Bounds.Right, Bounds.Bottom)
            Dim PtBLongLat As MyTriPoint = GetLongLat(Pt)

            Dim longitude1 As Double = PtLongLat.X
            Dim latitude1 As Double = PtLongLat.Y

            Dim longitude2 As Double = PtBLongLat.X
            Dim latitude2 As Double = PtBLongLat.Y

            longitude1 = Math.Max(longitude1, -180.0)
            longitude2 = Math.Min(longitude2, 180.0)
            latitude1 = Math.Min(latitude1, 85)
            latitude2 = Math.Max(latitude2, -85)
            ' Calculer les tuiles
            Dim tl, br As MyTriPoint
            tl = WorldToTilePos(longitude1, latitude1, z)
            br = WorldToTilePos(longitude2, latitude2, z)
            mTileXDeb = Math.Floor(tl.X)
            mTileXFin = Math.Ceiling(br.X)
            mTileYDeb = Math.Floor(tl.Y)
            mTileYFin = Math.Ceiling(br.Y)
            mCurrentZoom = z
            ' Crée la racine de l'arborescence des images

            Dim m_zoom As Integer = z
            'Télécharge les images
            If mIsConnected Then
                If WithThread Then
                    mImage = nImages
                    Dim th As New Threading.Thread(New Threading.ThreadStart(AddressOf TelechargeOpenStreetMapThread))
                    th.Start()
                Else
                    TelechargeOpenStreetMap(m_zoom, mTileXDeb, mTileXFin, mTileYDeb, mTileYFin, False, nImages)
                End If
            End If
            Dim OpacitéBrush As Double
            Dim rac As String = path.Combine(GetRacineImages, m_zoom.ToString)
            MakeLibrary(rac)
            For x As Integer = mTileXDeb To mTileXFin
                Dim ra As String = path.Combine(rac, x.ToString)
                MakeLibrary(ra)
                For y As Integer = mTileYDeb To mTileYFin
                    Dim fn As String = path.Combine(ra, y.ToString & "." & mFileExt)
                    If File.Exists(fn) Then
                        Dim ptp1 As PointF = TileToWorldPos(x, y, z)
                        Dim ptp2 As PointF = TileToWorldPos(x + 1, y + 1, z)
                        Dim pt1 As MyTriPoint = FromLongLat(ptp1)
                        Dim pt2 As MyTriPoint = FromLongLat(ptp2)
                        Dim ptp As PointF = GetPTPBoxFromReel(pt1)
                        Dim ptp2b As PointF = GetPTPBoxFromReel(pt2)
                        Dim fnLock As String = path.Combine(ra, y.ToString & ".lck")
                        If Not File.Exists(fnLock) Then
                            Try
                                Dim bmp As New Bitmap(fn)
                                Dim rDest As New Rectangle(CInt(Math.Floor(CDbl(ptp.X))), CInt(Math.Floor(CDbl(ptp.Y))), CInt(Math.Ceiling(CDbl(ptp2b.X - ptp.X))), CInt(Math.Ceiling(CDbl(ptp2b.Y - ptp.Y))))
                                OpacitéBrush = 256 / rDest.Width
                            Catch ex As Exception
                                File.Delete(fn)
                                Continue For
                            End Try
                            Return OpacitéBrush
                        End If
                    End If
                Next
            Next
            Return 1
        End Function
        ''' <summary>
        ''' Thread entry point: it reads the shared range, zoom and image fields when it runs, so a
        ''' draw that changes them before then changes what this thread downloads.
        ''' </summary>
        Public Sub TelechargeOpenStreetMapThread()
            TelechargeOpenStreetMap(mCurrentZoom, mTileXDeb, mTileXFin, mTileYDeb, mTileYFin, False, mImage)
        End Sub
        ''' <summary>
        ''' For each tile of the inclusive range x1..x2, y1..y2 that is not cached, a lock is taken,
        ''' the tile is downloaded unless a .wrg marker exists, any failure writes the exception
        ''' message to the .wrg, a .mir file is written if the tile is now present, and the lock is
        ''' removed. Because a .wrg blocks later attempts, a failed tile is not retried while that
        ''' file exists.
        ''' </summary>
        Public Sub TelechargeOpenStreetMap(ByVal z As Integer, ByVal x1 As Integer, ByVal x2 As Integer, ByVal y1 As Integer, ByVal y2 As Integer, ByVal ReconstruitMIR As Boolean, ByVal nImages As Integer)
            Dim rac As String = Path.Combine(GetRacineImages, z.ToString)
            MakeLibrary(rac)
            For x As Integer = x1 To x2
                Dim ra As String = Path.Combine(rac, x.ToString)
                MakeLibrary(ra)
                For y As Integer = y1 To y2
                    Dim fn As String = Path.Combine(ra, y.ToString & "." & mFileExt)
                    If Not File.Exists(fn) Then
                        Dim url As String = GetURL(x, y, z)
                        Dim fnLock As String = Path.Combine(ra, y.ToString & ".lck")
                        ' If the lock already exists, another download owns this tile, and it is
                        ' not touched here; the lock is made only where none is, so of two draws
                        ' fetching the tile at once, one does.
                        If Not File.Exists(fnLock) Then
                            Try
                                ' CreateNew throws if the file already exists, so when two callers
                                ' pass the existence check together only one gets the lock and the
                                ' other moves on to the next tile.
                                Dim fs As New FileStream(fnLock, FileMode.CreateNew)
                                Dim bs As New BinaryWriter(fs)
                                bs.Write(CByte(1))
                                bs.Close()
                                fs.Close()
                            Catch ex As Exception
                                Continue For
                            End Try
                            Dim fnWrg As String = Path.Combine(ra, y.ToString & ".wrg")
                            ' The tile is checked again after taking the lock, since another
                            ' download may have finished it in between.
                            If Not File.Exists(fn) And Not File.Exists(fnWrg) Then
                                Try
                                    MyTelechargement.DownloadFileSansMessage(url, fn)
                                Catch ex As WebException
                                    Dim fs As New FileStream(fnWrg, FileMode.Create)
                                    Dim sw As New StreamWriter(fs, System.Text.Encoding.GetEncoding("iso-8859-1"))
                                    sw.Write(ex.Message)
                                    sw.Close()
                                    fs.Close()
                                Catch ex As Exception
                                    Dim fs As New FileStream(fnWrg, FileMode.Create)
                                    Dim sw As New StreamWriter(fs, System.Text.Encoding.GetEncoding("iso-8859-1"))
                                    sw.Write(ex.Message)
                                    sw.Close()
                                    fs.Close()
                                End Try
                            End If
                            Dim fnMir As String = Path.Combine(ra, y.ToString & ".mir")
                            ' This branch runs only for tiles that were missing when the loop
                            ' reached them, so ReconstruitMIR rewrites .mir files only for tiles
                            ' downloaded in this call.
                            If File.Exists(fn) AndAlso (Not File.Exists(fnMir) Or ReconstruitMIR) Then
                                ' Georeference text: the tile file name, the projection line, then
                                ' two control points linking the northwest and southeast corners
                                ' in longitude/latitude to pixels (0,0) and (256,256).
                                Dim sMir As String = "Fichier """ & y.ToString & "." & mFileExt & vbCrLf
                                sMir &= "Projection 1019, DEGRESDECIMAUX, METRES, LONGITUDES_LATITUDES" & vbCrLf
                                Dim ptp As PointF = TileToWorldPos(x, y, z)
                                Dim ptp2 As PointF = TileToWorldPos(x + 1, y + 1, z)
                                ' Commas are replaced by dots so the numbers keep a dot decimal
                                ' separator under cultures such as French, where ToString writes a
                                ' comma.
                                sMir &= "(" & ptp.X.ToString.Replace(",", ".") & "," & ptp.Y.ToString.Replace(",", ".") & ") (0,0) Label ""Pt 0""" & vbCrLf
                                sMir &= "(" & ptp2.X.ToString.Replace(",", ".") & "," & ptp2.Y.ToString.Replace(",", ".") & ") (256,256) Label ""Pt 1""" & vbCrLf
                                Dim fsMir As New FileStream(fnMir, FileMode.Create)
                                Dim swMir As New StreamWriter(fsMir, System.Text.Encoding.GetEncoding("iso-8859-1"))
                                swMir.Write(sMir)
                                swMir.Close()
                                fsMir.Close()
                            End If
                            ' Releases the tile for drawing and for later download passes.
                            File.Delete(fnLock)
                        End If
                    End If
                Next
            Next
        End Sub
        Private Function CalcTileXY(ByVal lat As Single, ByVal lon As Single, ByVal zoom As Long) As Point

            CalcTileXY.X = Math.Floor((lon + 180) / 360 * 2 ^ zoom)
            CalcTileXY.Y = Math.Floor((1 - Math.Log(Math.Tan(lat * Math.PI / 180) + 1 / Math.Cos(lat * Math.PI / 180)) / Math.PI) / 2 * 2 ^ zoom)

        End Function
        ''' <summary>
        ''' Fractional tile position of a longitude/latitude: lon = 0, lat = 0 at zoom 1 gives X =
        ''' 180/360 * 2 = 1 and Y = (1 - ln(0 + 1)/π)/2 * 2 = 1, the corner shared by the four
        ''' tiles. Negative results, such as a latitude above about 85.05, are raised to 0; there is
        ''' no upper clamp, so lon = 180 at zoom 1 gives X = 2.
        ''' </summary>
        Public Function WorldToTilePos(ByVal lon As Double, ByVal lat As Double, ByVal zoom As Integer) As MyTriPoint
            WorldToTilePos = New MyTriPoint
            ' 1 << zoom is the number of tiles per axis, 2 at zoom 1 and 524288 at zoom 19.
            WorldToTilePos.X = (lon + 180) / 360 * (1 << zoom)
            WorldToTilePos.Y = (1 - Math.Log(Math.Tan(lat * Math.PI / 180) + 1 / Math.Cos(lat * Math.PI / 180)) / Math.PI) / 2 * (1 << zoom)
            If WorldToTilePos.Y < 0 Then WorldToTilePos.Y = 0
            If WorldToTilePos.X < 0 Then WorldToTilePos.X = 0
        End Function
        ''' <summary>
        ''' Longitude (X) and latitude (Y) of the northwest corner of tile (tile_x, tile_y); passing
        ''' x + 1, y + 1 gives its southeast corner. Tile (1,1) at zoom 1 gives n = 0, so latitude 0
        ''' and longitude 1/2 * 360 - 180 = 0.
        ''' </summary>
        Public Function TileToWorldPos(ByVal tile_x As Integer, ByVal tile_y As Integer, ByVal zoom As Integer) As PointF
            Dim n As Double = Math.PI - ((2.0 * Math.PI * tile_y) / Math.Pow(2.0, zoom))
            TileToWorldPos = New PointF
            TileToWorldPos.X = CSng(tile_x / Math.Pow(2.0, zoom) * 360.0 - 180)
            TileToWorldPos.Y = CSng(180 / Math.PI * Math.Atan(Math.Sinh(n)))
        End Function
        ''' <summary>
        ''' One digit per level, from the highest bit down: digit = x bit + 2 * y bit, which is why
        ''' the y branch adds 1 twice. For x = 3 (011), y = 5 (101), level 3, the digits are 0+2,
        ''' 1+0, 1+2, giving "213".
        ''' </summary>
        Public Shared Function TileXYToQuadKey(ByVal tileX As Integer, ByVal tileY As Integer, ByVal levelOfDetail As Integer) As String
            Dim quadKey As New System.Text.StringBuilder()
            For i As Integer = levelOfDetail To 1 Step -1
                Dim digit As Integer = 0
                Dim mask As Integer = 1 << (i - 1)
                If ((tileX And mask) <> 0) Then
                    digit += 1
                End If
                If ((tileY And mask) <> 0) Then
                    digit += 1
                    digit += 1
                End If
                quadKey.Append(digit.ToString())
            Next i

            Return quadKey.ToString()
        End Function

        ''' <summary>
        ''' Inverse of TileXYToQuadKey: the level is the key length and each digit sets the bit of
        ''' its level in x, y or both. "213" gives y |= 4, x |= 2, then x and y |= 1, so x = 3, y =
        ''' 5, level 3; other characters leave both bits at 0.
        ''' </summary>
        Public Shared Sub QuadKeyToTileXY(ByVal quadKey As String, ByRef tileX As Integer, ByRef tileY As Integer, ByRef levelOfDetail As Integer)
            tileX = 0
            tileY = 0
            levelOfDetail = quadKey.Length
            For i As Integer = levelOfDetail To 1 Step -1
                Dim mask As Integer = 1 << (i - 1)
                Select Case (quadKey(levelOfDetail - i))
                    Case "0"c
                        Exit Select

                    Case "1"c
                        tileX = tileX Or mask
                        Exit Select

                    Case "2"c
                        tileY = tileY Or mask
                        Exit Select

                    Case "3"c
                        tileX = tileX Or mask
                        tileY = tileY Or mask
                        Exit Select
                End Select
            Next i
        End Sub
        ''' <summary>
        ''' Picks the zoom at which the view, drawn with 256 px tiles at native size, is about as
        ''' large as Bounds. For each zoom, wr and hr are that size over the bounds size. At the
        ''' first zoom where a ratio passes 0.95 the previous zoom is kept only if its larger ratio
        ''' is closer to 1 than both wr and hr. Example: width 1000 px, zoom 10 gives wr 0.6 and
        ''' zoom 11 gives 1.2; at 11, |0.6 - 1| = 0.4 is not below 0.2, so 11 is returned.
        ''' </summary>
        Public Function GetBestZoom(ByVal Bounds As Rectangle, ByVal GetReelFromPTPBox As GetReelCoordonneesFromPTPBox) As Integer
            Dim Pt As MyTriPoint = GetReelFromPTPBox(Bounds.X, Bounds.Y)
            Dim PtLongLat As MyTriPoint = GetLongLat(Pt)
            Pt = GetReelFromPTPBox(Bounds.Right, Bounds.Bottom)
            Dim PtBLongLat As MyTriPoint = GetLongLat(Pt)

            Dim longitude1 As Double = PtLongLat.X
            Dim latitude1 As Double = PtLongLat.Y

            Dim longitude2 As Double = PtBLongLat.X
            Dim latitude2 As Double = PtBLongLat.Y

            ' Unlike the drawing code, latitudes here are clamped to ±90.
            longitude1 = Math.Max(longitude1, -180.0)
            longitude2 = Math.Min(longitude2, 180.0)
            latitude1 = Math.Min(latitude1, 90)
            latitude2 = Math.Max(latitude2, -90)

            Dim tx As Double = 1000
            Dim ret As Integer = 1

            For i As Integer = 1 To GetMaxZoom()
                Dim tl, br As MyTriPoint
                tl = WorldToTilePos(longitude1, latitude1, i)
                br = WorldToTilePos(longitude2, latitude2, i)
                ' Width and height in pixels at native tile size; assigning the Double to an
                ' Integer rounds it.
                Dim w As Integer = (br.X - tl.X) * 256
                Dim h As Integer = (br.Y - tl.Y) * 256
                Dim wr As Double = w / Bounds.Width
                Dim hr As Double = h / Bounds.Height
                ' And binds tighter than Or, so this reads wr + 0.05 > 1 Or (hr + 0.05 > 1 And w >
                ' 1 And h > 1).
                If wr + 0.05 > 1 Or hr + 0.05 > 1 And w > 1 And h > 1 Then
                    Dim aj As Double = 100
                    ' At zoom 1 there is no previous zoom; aj = 100 is far from 1, so zoom 1 is
                    ' then returned.
                    If i > 1 Then
                        aj = GetRapportZoom(i - 1, longitude1, latitude1, longitude2, latitude2, Bounds)
                    End If
                    If Math.Abs(aj - 1) < Math.Abs(wr - 1) And Math.Abs(aj - 1) < Math.Abs(hr - 1) Then
                        Return (i - 1)
                    Else
                        Return (i)
                    End If
                ElseIf i = GetMaxZoom() And (wr < 1 Or hr < 1) Then
                    Return (i)
                End If
            Next
            ' Reached only when the loop ends without choosing a zoom.
            Return -1
        End Function
        ''' <summary>
        ''' Larger of the width and height ratios at zoom z for an area already in
        ''' longitude/latitude; GetBestZoom uses it to score the previous zoom.
        ''' </summary>
        Private Function GetRapportZoom(ByVal z As Integer, ByVal lon1 As Double, ByVal lat1 As Double, ByVal lon2 As Double, ByVal lat2 As Double, ByVal bounds As Rectangle) As Double
            Dim tl, br As MyTriPoint
            tl = WorldToTilePos(lon1, lat1, z)
            br = WorldToTilePos(lon2, lat2, z)
            Dim w As Integer = (br.X - tl.X) * 256
            Dim h As Integer = (br.Y - tl.Y) * 256
            Dim wr As Double = w / bounds.Width
            Dim hr As Double = h / bounds.Height
            Return Math.Max(wr, hr)
        End Function
        ''' <summary>
        ''' Same ratio as the private overload, starting from a pixel rectangle and using the
        ''' owner's conversion, with latitudes clamped to ±90.
        ''' </summary>
        Public Function GetRapportZoom(ByVal Bounds As Rectangle, ByVal z As Integer) As Double
            Dim GetReelFromPTPBox As GetReelCoordonneesFromPTPBox = AddressOf oC.GetReelCoordonneesFromPTPBox

            Dim Pt As MyTriPoint = GetReelFromPTPBox(Bounds.X, Bounds.Y)
            Dim PtLongLat As MyTriPoint = GetLongLat(Pt)
            Pt = GetReelFromPTPBox(Bounds.Right, Bounds.Bottom)
            Dim PtBLongLat As MyTriPoint = GetLongLat(Pt)
            Dim longitude1 As Double = PtLongLat.X
            Dim latitude1 As Double = PtLongLat.Y
            Dim longitude2 As Double = PtBLongLat.X
            Dim latitude2 As Double = PtBLongLat.Y
            longitude1 = Math.Max(longitude1, -180.0)
            longitude2 = Math.Min(longitude2, 180.0)
            latitude1 = Math.Min(latitude1, 90)
            latitude2 = Math.Max(latitude2, -90)
            Dim tl As MyTriPoint = WorldToTilePos(longitude1, latitude1, z)
            Dim br As MyTriPoint = WorldToTilePos(longitude2, latitude2, z)
            Dim w As Integer = (br.X - tl.X) * 256
            Dim h As Integer = (br.Y - tl.Y) * 256
            Dim wr As Double = w / Bounds.Width
            Dim hr As Double = h / Bounds.Height
            Return Math.Max(wr, hr)
        End Function
        ''' <summary>
        ''' Ratio at the zoom GetBestZoom picks for Bounds: 1.2 means the view at native tile size
        ''' is 1.2 times the size of Bounds in its larger direction.
        ''' </summary>
        Public Function GetRapportToAdjustBestZoom(ByVal Bounds As Rectangle) As Double

            Dim i_z As Integer = GetBestZoom(Bounds)
            Dim GetReelFromPTPBox As GetReelCoordonneesFromPTPBox = AddressOf oC.GetReelCoordonneesFromPTPBox

            Dim Pt As MyTriPoint = GetReelFromPTPBox(Bounds.X, Bounds.Y)
            Dim PtLongLat As MyTriPoint = GetLongLat(Pt)
            Pt = GetReelFromPTPBox(Bounds.Right, Bounds.Bottom)
            Dim PtBLongLat As MyTriPoint = GetLongLat(Pt)

            Dim longitude1 As Double = PtLongLat.X
            Dim latitude1 As Double = PtLongLat.Y

            Dim longitude2 As Double = PtBLongLat.X
            Dim latitude2 As Double = PtBLongLat.Y

            longitude1 = Math.Max(longitude1, -180.0)
            longitude2 = Math.Min(longitude2, 180.0)
            latitude1 = Math.Min(latitude1, 90)
            latitude2 = Math.Max(latitude2, -90)
            Dim tx As Double = 1000
            Dim tl, br As MyTriPoint
            ' i_z may be -1 when GetBestZoom found no zoom, and is passed on unchanged.
            tl = WorldToTilePos(longitude1, latitude1, i_z)
            br = WorldToTilePos(longitude2, latitude2, i_z)
            Dim w As Integer = (br.X - tl.X) * 256
            Dim h As Integer = (br.Y - tl.Y) * 256
            Dim wr As Double = w / Bounds.Width
            Dim hr As Double = h / Bounds.Height
            Return Math.Max(wr, hr)
        End Function
        ''' <summary>
        ''' Same choice using the owner's pixel-to-map conversion.
        ''' </summary>
        Public Function GetBestZoom(ByVal Bounds As Rectangle) As Integer
            Return GetBestZoom(Bounds, AddressOf oC.GetReelCoordonneesFromPTPBox)
        End Function
        ''' <summary>
        ''' Draws with caller-supplied conversions into a Width by Height area from the origin; the
        ''' clip set here is undone by restoring the saved state, so the caller's Graphics is left
        ''' unchanged.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Width As Integer, ByVal Height As Integer, ByVal GetReelFromPTPBox As GetReelCoordonneesFromPTPBox, ByVal GetPTPBoxFromReel As GetPTPBoxFromReelCoordonnees)
            If oC.Projection Is Nothing Then Exit Sub
            mTransX = 0
            mTransY = 0
            Dim s As System.Drawing.Drawing2D.GraphicsState
            s = g.Save()
            Dim cr As Rectangle
            cr = New Rectangle(0, 0, Width, Height)
            g.SetClip(cr)
            Dim z As Integer = GetBestZoom(cr, GetReelFromPTPBox)
            DrawOpenStreetMap(g, z, cr, False, -1, GetReelFromPTPBox, GetPTPBoxFromReel)
            g.Restore(s)
        End Sub
        ''' <summary>
        ''' Draws the sub-image nImages of the owner's area as split by MyBMPCalques, only when it
        ''' intersects CadreDessin. The zoom is computed from the bounds of image 1 for every index,
        ''' so all sub-images of one redraw get the same zoom.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal nImages As Integer)
            If oC.Projection Is Nothing Then Exit Sub
            mTransX = 0
            mTransY = 0
            Dim r As Rectangle = MyBMPCalques.GetBoundsImage(nImages, oC.GetWidth, oC.GetHeight)
            Dim rZoomEchelle As Rectangle = MyBMPCalques.GetBoundsImage(1, oC.GetWidth, oC.GetHeight)
            If oC.CadreDessin.IntersectsWith(r) Then
                g.SetClip(oC.CadreDessin)
                Dim z As Integer = GetBestZoom(rZoomEchelle)
                DrawOpenStreetMap(g, z, r, False, nImages, AddressOf oC.GetReelCoordonneesFromPTPBox, AddressOf oC.GetPTPBoxFromReelCoordonnees)
            End If
        End Sub
        ''' <summary>
        ''' Draws the owner's drawing frame shifted by the given offset. With a non-zero offset the
        ''' bounds are moved the opposite way and downloads run on a thread, so the draw does not
        ''' wait for the network; with no offset the frame is drawn synchronously.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Transx As Integer, ByVal Transy As Integer)
            If oC.Projection Is Nothing Then Exit Sub
            mTransX = Transx
            mTransY = Transy
            If Transx <> 0 Or Transy <> 0 Then
                Dim r As Rectangle = New Rectangle(oC.CadreDessin.X - Transx, oC.CadreDessin.Y - Transy, oC.CadreDessin.Width, oC.CadreDessin.Height)
                Dim z As Integer = GetBestZoom(r)
                DrawOpenStreetMap(g, z, r, True, -1, AddressOf oC.GetReelCoordonneesFromPTPBox, AddressOf oC.GetPTPBoxFromReelCoordonnees)
            Else
                Dim z As Integer = GetBestZoom(oC.CadreDessin)
                DrawOpenStreetMap(g, z, oC.CadreDessin, False, -1, AddressOf oC.GetReelCoordonneesFromPTPBox, AddressOf oC.GetPTPBoxFromReelCoordonnees)
            End If
        End Sub
        ''' <summary>
        ''' Stable upper-case name per tile type, used for progress messages and inside the layer
        ''' key built by GetNomCalque; a value outside the enum gives an empty string.
        ''' </summary>
        Public Function GetNomGroupe() As String
            Dim Nom As String = ""
            Select Case mTileType
                Case TileTypeEnum.MapQuestRoads
                    Nom = "MAPQUEST_ROADS"
                Case TileTypeEnum.MapQuestSatellite
                    Nom = "MAPQUEST_SATELLITE"
                Case TileTypeEnum.OpenStreetMap
                    Nom = "OPEN_STREET_MAP"
                Case TileTypeEnum.VirtualEarthRoads
                    Nom = "VIRTUAL_EARTH_ROADS"
                Case TileTypeEnum.VirtualEarthHybrid
                    Nom = "VIRTUAL_EARTH_HYBRID"
                Case TileTypeEnum.VirtualEarthAerial
                    Nom = "VIRTUAL_EARTH_AERIAL"
                Case TileTypeEnum.HereSatellite
                    Nom = "HERE_SATELLITE"
                Case TileTypeEnum.HereTerrain
                    Nom = "HERE_TERRAIN"
                Case TileTypeEnum.HereHybride
                    Nom = "HERE_HYBRIDE"
                Case TileTypeEnum.HereRoads
                    Nom = "HERE_ROADS"
            End Select
            Return Nom
        End Function

        ''' <summary>
        ''' Key under which this layer's bitmaps live in the owner's BmpListe, such as "RASTERS
        ''' OPEN_STREET_MAP".
        ''' </summary>
        Public Function GetNomCalque() As String
            Return "RASTERS".ToUpper & " " & GetNomGroupe()
        End Function

        ''' <summary>
        ''' Renders the layer into the owner's sub-images and stores them. An inactive layer or a
        ''' missing projection removes the layer from BmpListe. Otherwise a bitmap entry of the kind
        ''' matching the owner type is added if absent, each sub-image intersecting the inset
        ''' rectangle (all of them when there is none) is drawn, and the others are saved as
        ''' Nothing.
        ''' </summary>
        Public Sub Redraw()
            mTransX = 0
            mTransY = 0
            Dim Nom As String = GetNomGroupe()
            Dim NomCalque As String = GetNomCalque()
            If Not mIsActive Then
                oC.BmpListe.Remove(NomCalque)
                Exit Sub
            End If
            If oC Is Nothing Then
                Exit Sub
            End If
            If oC.Projection Is Nothing Then
                oC.BmpListe.Remove(NomCalque)
                Exit Sub
            End If
            If Not oC.BmpListe.Contains(NomCalque) Then
                If TypeOf oC Is MyCartes Then
                    CType(oC.BmpListe, MyBMPCalques).Add(NomCalque, New MyBMPCalque(True, Me))
                ElseIf TypeOf oC Is Couches.Traces.MyCarteGPS Then
                    CType(oC.BmpListe, Couches.Traces.MyBMPCalques).Add(NomCalque, New Carte.Couches.Traces.MyBMPCalque(True, Me))
                End If
            End If
            oC.onProgressInfoText("Dessin des rasters : " & Nom)
            oC.onPerformStep()
            Dim rRevEncart As MyRectangleF
            ' While the map is being moved, rRevEncart is the owner's area shifted by the move; it
            ' decides below whether old bitmaps are reused.
            If oC.TranslateDeplacement IsNot Nothing Then
                rRevEncart = New MyRectangleF(oC.TranslateDeplacement.X, oC.TranslateDeplacement.Y, oC.GetWidth, oC.GetHeight)
            End If
            ' Number of sub-images; GetBoundsImage gives the pixel rectangle of each, numbered
            ' from 1, while SaveCalque indexes them from 0.
            Dim ni As Integer = MyBMPCalques.GetNbImages(oC.GetWidth, oC.GetHeight)
            Dim bmps As New List(Of Bitmap)
            Dim r As Rectangle, ri As Integer
            For ri = 1 To ni
                r = MyBMPCalques.GetBoundsImage(ri, oC.GetWidth, oC.GetHeight)
                Dim aj As Boolean = False
                If oC.RectangleEncart IsNot Nothing AndAlso Not r.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                    oC.SaveCalque(Nothing, NomCalque, ri - 1)
                    aj = True
                End If
                If Not aj Then
                    Dim bmp As New Bitmap(r.Width, r.Height)
                    oC.onProgressInfoText("Dessin des Rasters : " & Nom & " " & ri.ToString)
                    bmp.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                    Déclarations.CONFIG.CARTE.ModeExport = True
                    Dim g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.Transparent)
                    If oC.TranslateDeplacement IsNot Nothing Then
                        ' Each previously rendered sub-image is shifted by the move and, where it
                        ' overlaps r, drawn into the new bitmap at its offset relative to r, so
                        ' the moved content shows before new tiles are drawn.
                        For ih As Integer = 1 To ni
                            If rRevEncart.IntersectWith(r) Then
                                Dim rh As Rectangle = MyBMPCalques.GetBoundsImage(ih, oC.GetWidth, oC.GetHeight)
                                rh.Offset(oC.TranslateDeplacement.X, oC.TranslateDeplacement.Y)
                                If rh.IntersectsWith(r) Then
                                    If TypeOf oC Is MyCartes Then
                                        CType(oC.BmpListe(NomCalque), MyBMPCalque).Draw(g, ih - 1, oC.TranslateDeplacement.X - r.X, oC.TranslateDeplacement.Y - r.Y)
                                    Else
                                        CType(oC.BmpListe(NomCalque), Couches.Traces.MyBMPCalque).Draw(g, ih - 1, oC.TranslateDeplacement.X - r.X, oC.TranslateDeplacement.Y - r.Y)
                                    End If
                                End If
                            End If
                        Next
                    End If
                    Dim bDraw As Boolean = True
                    ' If the shifted old content already covers r completely, no fresh tile
                    ' drawing is done for it.
                    If oC.TranslateDeplacement IsNot Nothing AndAlso rRevEncart.Contains(r) Then
                        bDraw = False
                    End If
                    If bDraw Then
                        ' Moves map pixel coordinates into this bitmap, so the part of the map at
                        ' r lands at the bitmap's origin.
                        g.TranslateTransform(-r.X, -r.Y)
                        Draw(g, ri)
                        Déclarations.CONFIG.CARTE.ModeExport = False
                    End If
                    g.Dispose()
                    bmps.Add(bmp)
                End If
            Next

            ' The second pass applies the same inset test as the first, so irep walks bmps in the
            ' order they were added; changing one test without the other would pair bitmaps with
            ' the wrong indices.
            Dim irep As Integer = 0
            For ri = 1 To ni
                Dim rType As Rectangle = MyBMPCalques.GetBoundsImage(ri, oC.GetWidth, oC.GetHeight)
                Dim aj As Boolean = False
                If oC.RectangleEncart IsNot Nothing AndAlso Not rType.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                    oC.SaveCalque(Nothing, NomCalque, ri - 1)
                    aj = True
                End If
                If Not aj Then
                    oC.SaveCalque(bmps(irep), NomCalque, ri - 1)
                    ' The bitmap is disposed right after SaveCalque is given it.
                    bmps(irep).Dispose()
                    irep += 1
                End If
            Next
        End Sub
        ''' <summary>
        ''' Asks the owner to rebuild its final bitmap for image nImages and repaint, unless the
        ''' owner has LockRedrawFinal set.
        ''' </summary>
        Friend Sub RedrawPartiel(ByVal nImages As Integer)
            If oC.LockRedrawFinal Then
                Exit Sub
            End If

            oC.RedrawBMPFinal(nImages)

            oC.Invalidate()
        End Sub
        ''' <summary>
        ''' The copy keeps the tile type, opacity and active flag but not oC or the tile range, so
        ''' SetParentCarte is needed before it draws; its constructor tests the connection again.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim osm As New MyOpenStreetMap(mTileType)
            osm.Opacite = Opacite
            osm.mIsActive = mIsActive
            Return osm
        End Function
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls
        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
#End Region
    End Class

End Namespace
