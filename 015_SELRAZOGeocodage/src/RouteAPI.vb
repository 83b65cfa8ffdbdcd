' Fetches a driving route between two points from HERE or MapQuest. GetInstance picks the subclass
' and copies the matching keys from the configuration. ChercheRoute stores both points with dot
' decimals, calls SetURL to fill mURL and downloads the answer to a temporary XML file. It then
' passes the file to SetXML, which appends the shape points to the Route array and stores the
' length and travel time as text. Download and parse errors are not thrown; they leave IsOK False.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports System.IO
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports Selrazo.Parseur.GeoProjections

Public MustInherit Class MyNetRouteFactory
    Public mURL As String
    ''' <summary>
    ''' TypeGeocodeAPI here is the enum nested in this class, not the one used by the isoline
    ''' factory.
    ''' </summary>
    Public mAPI As TypeGeocodeAPI = TypeGeocodeAPI.HERE
    Private mApiKey As String
    Private mApiCode As String
    Private mStartLat As String = "48.9"
    Private mStartLon As String = "2.3"
    Private mEndLat As String = "48.9"
    Private mEndLon As String = "2.3"
    ''' <summary>
    ''' Length and Time hold the raw text from the response, in whatever units the service returns,
    ''' and are "0" until a response supplies them.
    ''' </summary>
    Private mLength As String = "0"
    Private mTime As String = "0"
    ''' <summary>
    ''' ChercheRoute sets this on every call, so it reflects only the latest search.
    ''' </summary>
    Private mIsOk As Boolean = True
    Private mA As MyTriPointArray = New MyTriPointArray
    Public IsProxy As Boolean
    Public IsProxyFailed As Boolean
    Private xpathDoc As XPathDocument

    ''' <summary>
    ''' GetInstance handles HERE and MAPQUEST; any other value, including GOOGLE, YAHOO and BING,
    ''' gets the HERE subclass.
    ''' </summary>
    Enum TypeGeocodeAPI
        GOOGLE = 1
        MAPQUEST = 2
        YAHOO = 3
        BING = 4
        HERE = 5
    End Enum

    ''' <summary>
    ''' Factory Instance
    ''' </summary>
    ''' <param name="t">Type d'API à instancier</param>
    ''' <returns>MyNetRouteFactory Instance</returns>
    Public Shared Function GetInstance(ByVal t As TypeGeocodeAPI) As MyNetRouteFactory
        ' Unlike the isoline factory, no key is checked here, and empty keys are copied into the
        ' URL as they are.
        Select Case t
            Case TypeGeocodeAPI.HERE
                Dim GH As MyNetRouteHere = New MyNetRouteHere
                GH.ApiKey = Déclarations.CONFIG.CARTE.HereApiID
                GH.ApiCode = Déclarations.CONFIG.CARTE.HereApiCode
                Return GH
            Case TypeGeocodeAPI.MAPQUEST
                Dim GM As MyNetRouteMapquest = New MyNetRouteMapquest
                GM.ApiKey = Déclarations.CONFIG.CARTE.MapQuestApiKey
                Return GM
            Case Else
                Dim GH As MyNetRouteHere = New MyNetRouteHere
                GH.ApiKey = Déclarations.CONFIG.CARTE.HereApiID
                GH.ApiCode = Déclarations.CONFIG.CARTE.HereApiCode
                Return GH
        End Select
    End Function

    Public MustOverride Sub SetXML(ByVal Path As String)
    Protected MustOverride Sub SetURL()

    Public Property Route() As MyTriPointArray
        Get
            Return mA
        End Get
        Set(ByVal value As MyTriPointArray)
            mA = value
        End Set
    End Property

    Public Property IsOK() As Boolean
        Get
            Return mIsOk
        End Get
        Set(ByVal value As Boolean)
            mIsOk = value
        End Set
    End Property

    Public Property StartLatitude() As String
        Get
            Return mStartLat
        End Get
        Set(ByVal value As String)
            mStartLat = value
        End Set
    End Property

    Public Property StartLongitude() As String
        Get
            Return mStartLon
        End Get
        Set(ByVal value As String)
            mStartLon = value
        End Set
    End Property

    Public Property EndLatitude() As String
        Get
            Return mEndLat
        End Get
        Set(ByVal value As String)
            mEndLat = value
        End Set
    End Property

    Public Property EndLongitude() As String
        Get
            Return mEndLon
        End Get
        Set(ByVal value As String)
            mEndLon = value
        End Set
    End Property

    Public Property Time() As String
        Get
            Return mTime
        End Get
        Set(ByVal value As String)
            mTime = value
        End Set
    End Property

    Public Property Length() As String
        Get
            Return mLength
        End Get
        Set(ByVal value As String)
            mLength = value
        End Set
    End Property


    Public Property ApiKey() As String
        Get
            Return mApiKey
        End Get
        Set(ByVal value As String)
            mApiKey = value
        End Set
    End Property

    Public Property ApiCode() As String
        Get
            Return mApiCode
        End Get
        Set(ByVal value As String)
            mApiCode = value
        End Set
    End Property
    ''' <summary>
    ''' URL
    ''' </summary>
    Friend Property URL() As String
        Get
            Return mURL
        End Get
        Set(ByVal value As String)
            mURL = value
        End Set
    End Property

    ''' <summary>
    ''' Livre le tableau de route
    ''' </summary>
    ''' <param name="StartLat">Latitude de départ</param>
    ''' <param name="StartLon">Longitude de départ</param>
    ''' <param name="EndLat">Latitude d'arrivée</param>
    ''' <param name="EndLon">Longitude d'arrivée</param>
    Public Sub ChercheRoute(ByVal StartLat As String, ByVal StartLon As String, ByVal EndLat As String, ByVal EndLon As String)
        ' Only the point array is reset here. Length and Time keep what the last parsed response
        ' set until a new response supplies them.
        mA = New MyTriPointArray
        ' Commas become dots, so "48,85" is sent as "48.85".
        StartLongitude = StartLon.Replace(",", ".")
        StartLatitude = StartLat.Replace(",", ".")
        EndLongitude = EndLon.Replace(",", ".")
        EndLatitude = EndLat.Replace(",", ".")
        SetURL()
        Dim TmpFile As String = Fonctions.GetFreeFile("TEMP", "Routelonglat", ".xml")
        If IO.File.Exists(TmpFile) Then IO.File.Delete(TmpFile)
        ' A download error is swallowed; the missing file is caught by the File.Exists test below
        ' and reported through IsOK.
        Try
            MyTelechargement.DownloadFileSansMessage(mURL, TmpFile)
        Catch ex As Exception
            ' On ne fait rien
        End Try

        If IO.File.Exists(TmpFile) Then
            ' IsOK is True once a file was parsed, even when it held no route; an answer that
            ' does not parse counts as a failed download.
            Try
                SetXML(TmpFile)
                mIsOk = True
            Catch ex As Exception
                mIsOk = False
            End Try
            ' The file is deleted after the parse whether it succeeded or not, since the Catch
            ' above stops any parse exception.
            IO.File.Delete(TmpFile)
        Else
            mIsOk = False
        End If
    End Sub

End Class

''' <summary>
''' HERE
''' </summary>
Public Class MyNetRouteHere
    Inherits MyNetRouteFactory
    ''' <summary>
    ''' Template with both waypoints in geo!lat,lon form. legAttributes and routeAttributes request
    ''' the leg length, travel time and route shape that SetXML reads.
    ''' </summary>
    Private localURL As String = "http://legacy.route.cit.api.here.com/routing/6.2/calculateroute.xml?app_id=#APPID#&app_code=#APPCODE#&mode=fastest;car;traffic:disabled&waypoint0=geo!#STARTLAT#,#STARTLON#&waypoint1=geo!#ENDLAT#,#ENDLON#&legAttributes=length,travelTime&routeAttributes=shape"
    Private mNamespace As String = "http://www.navteq.com/lbsp/Routing-CalculateRoute/4"

    Public Overrides Sub SetXML(Path As String)
        Dim myReader As New StreamReader(Path)
        Dim xmlTextOrigine As String = myReader.ReadToEnd
        myReader.Close()

        'ecriture
        Dim myWriter As New StreamWriter(Path)
        myWriter.Write(xmlTextOrigine)
        myWriter.Close()

        'lecture
        Dim fs As New FileStream(Path, FileMode.Open)
        Dim xpathNav As XPathNavigator
        Dim xpathDoc As XPathDocument
        Try
            xpathDoc = New XPathDocument(fs)
        Finally
            fs.Close()
        End Try
        xpathNav = xpathDoc.CreateNavigator()

        Dim xpathNodeIter As XPathNodeIterator
        Dim Nsmgr As New XmlNamespaceManager(xpathNav.NameTable)
        ' Only the root CalculateRoute element is namespace-qualified in the paths below.
        Nsmgr.AddNamespace("rtcr", mNamespace)

        xpathNodeIter = xpathNav.Select("/rtcr:CalculateRoute/Response/Route/Leg", Nsmgr)

        ' Each Leg overwrites Length and Time, so when there are several legs the last leg's
        ' values remain.
        While xpathNodeIter.MoveNext()
            Dim xpTmp As XPathNodeIterator = xpathNodeIter.Current.Select("Length")
            If xpTmp.MoveNext Then Length = xpTmp.Current.Value
            xpTmp = xpathNodeIter.Current.Select("TravelTime")
            If xpTmp.MoveNext Then Time = xpTmp.Current.Value
        End While


        xpathNodeIter = xpathNav.Select("/rtcr:CalculateRoute/Response/Route/Shape", Nsmgr)

        ' Only the first Shape node is read; with none, Route stays empty while Length and Time
        ' may still be set.
        If xpathNodeIter.MoveNext() Then
            Dim tmpLine As String = xpathNodeIter.Current.Value
            Dim lines() As String = tmpLine.Split(New Char() {" "c})
            For Each uneligne As String In lines
                Dim deuxpoints() As String = uneligne.Split(New Char() {","c})
                Dim lon As Double = 0.0
                Dim lat As Double = 0.0
                ' Same text format as the isoline shape: space-separated "lat,lon" pairs, read
                ' with the invariant culture, and longitude passed first to MyTriPoint.
                If Double.TryParse(deuxpoints(0), NumberStyles.Float, CultureInfo.InvariantCulture, lat) And Double.TryParse(deuxpoints(1), NumberStyles.Float, CultureInfo.InvariantCulture, lon) Then
                    Route.Add(New MyTriPoint(lon, lat))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' recupere l'URL finale de recherche
    ''' </summary>
    Protected Overrides Sub SetURL()
        mURL = localURL
        Dim PreviousValue As Boolean = False

        ' Each placeholder is replaced with the dot-decimal strings from ChercheRoute. Example: a
        ' start of 48,85 and 2,35 gives waypoint0=geo!48.85,2.35.
        mURL = mURL.Replace("#STARTLON#", StartLongitude)
        mURL = mURL.Replace("#STARTLAT#", StartLatitude)
        mURL = mURL.Replace("#ENDLON#", EndLongitude)
        mURL = mURL.Replace("#ENDLAT#", EndLatitude)
        mURL = mURL.Replace("#APPID#", ApiKey)
        mURL = mURL.Replace("#APPCODE#", ApiCode)
    End Sub
End Class

''' <summary>
''' MAPQUEST
''' </summary>
Public Class MyNetRouteMapquest
    Inherits MyNetRouteFactory
    ''' <summary>
    ''' Template with from and to as lat,lon and #APPID# for the key; no app code is used.
    ''' </summary>
    Private localURL As String = "http://open.mapquestapi.com/directions/v2/route?key=#APPID#&outFormat=xml&routeType=fastest&timeType=1&enhancedNarrative=false&shapeFormat=raw&generalize=0&locale=en_US&unit=m&drivingStyle=2&highwayEfficiency=21.0&from=#STARTLAT#,#STARTLON#&to=#ENDLAT#,#ENDLON#"

    Public Overrides Sub SetXML(Path As String)
        Dim myReader As New StreamReader(Path)
        Dim xmlTextOrigine As String = myReader.ReadToEnd
        myReader.Close()

        'ecriture
        Dim myWriter As New StreamWriter(Path)
        myWriter.Write(xmlTextOrigine)
        myWriter.Close()

        'lecture
        Dim fs As New FileStream(Path, FileMode.Open)
        Dim xpathNav As XPathNavigator
        Dim xpathDoc As XPathDocument
        Try
            xpathDoc = New XPathDocument(fs)
        Finally
            fs.Close()
        End Try
        xpathNav = xpathDoc.CreateNavigator()

        Dim xpathNodeIter As XPathNodeIterator

        ' MapQuest answers are read with plain paths and no namespace. Each route element
        ' overwrites Length from distance and Time from time.
        xpathNodeIter = xpathNav.Select("/response/route")

        While xpathNodeIter.MoveNext()
            Dim xpTmp As XPathNodeIterator = xpathNodeIter.Current.Select("distance")
            If xpTmp.MoveNext Then Length = xpTmp.Current.Value
            xpTmp = xpathNodeIter.Current.Select("time")
            If xpTmp.MoveNext Then Time = xpTmp.Current.Value
        End While

        xpathNodeIter = xpathNav.Select("/response/route/shape/shapePoints")
        ' Each shapePoints node gives at most one point, from its first latLng lat and lng. The
        ' locals are reset for every node, and a missing child leaves an empty string that fails
        ' TryParse, so nothing is added.
        While xpathNodeIter.MoveNext()

            Dim tmpLat As String = ""
            Dim tmpLong As String = ""
            Dim lon As Double = 0.0
            Dim lat As Double = 0.0
            Dim xpathNodeIter2 As XPathNodeIterator = xpathNodeIter.Current.Select("latLng/lat")
            If xpathNodeIter2.MoveNext Then tmpLat = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter.Current.Select("latLng/lng")
            If xpathNodeIter2.MoveNext Then tmpLong = xpathNodeIter2.Current.Value
            ' Read with the invariant culture. And evaluates both parses, and a point is added
            ' only when both succeed.
            If Double.TryParse(tmpLat, NumberStyles.Float, CultureInfo.InvariantCulture, lat) And Double.TryParse(tmpLong, NumberStyles.Float, CultureInfo.InvariantCulture, lon) Then
                Route.Add(New MyTriPoint(lon, lat))
            End If

        End While
    End Sub

    ''' <summary>
    ''' recupere l'URL finale de recherche
    ''' </summary>
    Protected Overrides Sub SetURL()
        mURL = localURL
        Dim PreviousValue As Boolean = False

        ' Same substitution as the HERE builder, without an app code.
        mURL = mURL.Replace("#STARTLON#", StartLongitude)
        mURL = mURL.Replace("#STARTLAT#", StartLatitude)
        mURL = mURL.Replace("#ENDLON#", EndLongitude)
        mURL = mURL.Replace("#ENDLAT#", EndLatitude)
        mURL = mURL.Replace("#APPID#", ApiKey)
    End Sub
End Class
