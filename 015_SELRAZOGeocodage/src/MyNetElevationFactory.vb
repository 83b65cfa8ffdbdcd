' Looks up the ground height at one point through the MapQuest elevation service. GetInstance
' always returns the MapQuest implementation, with the key from the configuration. ChercheAltitude
' stores the start coordinates and has the subclass build the URL with SetURL. It then downloads
' the XML answer to a temporary file and passes it to the subclass SetXML, which sets Height and
' may add points to Route. IsOK then tells whether a file was obtained.
Imports System.Xml

Imports System.IO
Imports System
Imports System.Data
Imports Selrazo.Config
Imports Selrazo.Parseur
Public MustInherit Class MyNetElevationFactory
    Public mURL As String
    Public mAPI As TypeGeocodeAPI = TypeGeocodeAPI.MAPQUEST
    Private mApiKey As String
    Private mApiCode As String
    ''' <summary>
    ''' Default start point, kept as text for the URL; ChercheAltitude overwrites both before each
    ''' request.
    ''' </summary>
    Private mStartLat As String = "48.9"
    Private mStartLon As String = "2.3"
    Private mHeight As Double = 0
    Private mIsOk As Boolean = True
    ''' <summary>
    ''' Points collected by SetXML from route shape nodes and exposed through Route.
    ''' </summary>
    Private mA As New GeoProjections.MyTriPointArray
    Public IsProxy As Boolean
    Public IsProxyFailed As Boolean
    Private xpathDoc As System.Xml.XPath.XPathDocument

    Public MustOverride Sub SetXML(ByVal Path As String)
    Protected MustOverride Sub SetURL()

    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Both branches build the same MapQuest class, so GOOGLE, YAHOO, BING and HERE also get
    ''' MapQuest.
    ''' </summary>
    Public Shared Function GetInstance(ByVal t As TypeGeocodeAPI) As MyNetElevationFactory
        Select Case t
            Case TypeGeocodeAPI.MAPQUEST
                Dim MyMapquest As New MyNetElevationMapquest
                MyMapquest.ApiKey = Déclarations.CONFIG.CARTE.MapQuestApiKey
                Return MyMapquest
            Case Else
                Dim MyDefault As New MyNetElevationMapquest
                MyDefault.ApiKey = Déclarations.CONFIG.CARTE.MapQuestApiKey
                Return MyDefault
        End Select
    End Function

    Public Property Route() As GeoProjections.MyTriPointArray
        Get
            Return mA
        End Get
        Set(ByVal value As GeoProjections.MyTriPointArray)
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
    Public Property Height() As Double
        Get
            Return mHeight
        End Get
        Set(ByVal value As Double)
            mHeight = value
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
    Friend Property URL() As String
        Get
            Return mURL
        End Get
        Set(ByVal value As String)
            mURL = value
        End Set
    End Property

    ''' <summary>
    ''' Commas become dots because the URL joins latitude and longitude with a comma in
    ''' latLngCollection, so "48,9" and "2,3" would otherwise make four numbers. The coordinates
    ''' must be set before SetURL, which reads them. A download error is swallowed, and IsOK only
    ''' reflects whether the file exists afterwards, not whether it held a height.
    ''' </summary>
    Public Sub ChercheAltitude(ByVal StartLat As String, ByVal StartLon As String)
        StartLongitude = StartLon.Replace(",", ".")
        StartLatitude = StartLat.Replace(",", ".")
        SetURL()
        Dim XMLFile As String = Fonctions.GetFreeFile("TEMP", "Routelonglat", ".xml")
        If System.IO.File.Exists(XMLFile) Then
            System.IO.File.Delete(XMLFile)
        End If
        Try
            MyTelechargement.DownloadFileSansMessage(mURL, XMLFile)
        Catch ex As Exception
        End Try
        If System.IO.File.Exists(XMLFile) Then
            SetXML(XMLFile)
            System.IO.File.Delete(XMLFile)
            mIsOk = True
        Else
            mIsOk = False
        End If
    End Sub

    Public Enum TypeGeocodeAPI
        GOOGLE = 1
        MAPQUEST = 2
        YAHOO = 3
        BING = 4
        HERE = 5
    End Enum
End Class

Public Class MyNetElevationMapquest
    Inherits MyNetElevationFactory
    ''' <summary>
    ''' SetURL fills the three #...# placeholders; for 48.9 and 2.3 the end becomes
    ''' latLngCollection=48.9,2.3.
    ''' </summary>
    Private localURL As String = "http://open.mapquestapi.com/elevation/v1/profile?key=#APPID#&outFormat=xml&shapeFormat=raw&latLngCollection=#STARTLAT#,#STARTLON#"

    Public Overrides Sub SetXML(ByVal Path As String)
        Dim file As System.IO.FileStream

        ' Iterators to apply our XPath selections
        Dim it As System.Xml.XPath.XPathNodeIterator
        Dim MyIO As StreamReader = New StreamReader(Path)
        Dim Str As String
        Str = MyIO.ReadToEnd
        MyIO.Close()
        ' The file is written back exactly as it was read before being reopened for parsing.
        Dim SW As StreamWriter = New StreamWriter(Path)
        SW.Write(Str)
        SW.Close()
        file = New System.IO.FileStream(Path, FileMode.Open)
        Try

        ' we use an XPathDocument here to remove the check of the DTD present in the XML
        Dim Settings As New XmlReaderSettings()
        Settings.DtdProcessing = DtdProcessing.Ignore
        Settings.XmlResolver = Nothing

        Dim XPathDoc As New System.Xml.XPath.XPathDocument(XmlReader.Create(file, Settings))

        Dim nav As System.Xml.XPath.XPathNavigator = XPathDoc.CreateNavigator()

        ' Sélection du Noeud Résultat et on boucle sur tous les résultats
        it = nav.Select("/elevationResponse/distanceHeightCollection/distanceHeight")
        ' Every distanceHeight overwrites Height, so the last one in the answer wins; when the
        ' answer has none, Height keeps the value of the previous call.
        While it.MoveNext()
            Dim itInt As System.Xml.XPath.XPathNodeIterator
            itInt = it.Current.Select("height")
            If itInt.MoveNext Then
                ' The value is parsed with the invariant culture. On failure
                ' TryParse sets D to 0, so Height becomes 0 rather than keeping its previous
                ' value.
                Dim str1 As String = itInt.Current.Value
                Dim D As Double = Height
                Double.TryParse(str1, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, D)
                Height = D
            End If
        End While

        'Enregistrement des coordonnées
        it = nav.Select("/response/route/shape/shapePoints")
        ' Route is cleared neither here nor in ChercheAltitude, so points from successive calls
        ' are appended to the same array.
        While it.MoveNext()
            Dim itInt As System.Xml.XPath.XPathNodeIterator
            Dim ltitude As String = ""
            Dim longitude As String = ""
            Dim lat As Double = 0
            Dim lon As Double = 0
            itInt = it.Current.Select("latLng/lat")
            If itInt.MoveNext Then : ltitude = itInt.Current.Value : End If
            itInt = it.Current.Select("latLng/lng")
            If itInt.MoveNext Then : longitude = itInt.Current.Value : End If
            ' The dot is turned into a comma and TryParse uses the current culture. A point is
            ' added only when both values parse, and it is given longitude first.
            If Double.TryParse(ltitude.Replace(".", ","), lat) And Double.TryParse(longitude.Replace(".", ","), lon) Then
                Me.Route.Add(New GeoProjections.MyTriPoint(lon, lat))
            End If


        End While
        Finally
            file.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Each placeholder is replaced by the current property value; if ApiKey is Nothing,
    ''' String.Replace removes #APPID# and leaves key= empty.
    ''' </summary>
    Protected Overrides Sub SetURL()
        URL = localURL
        Dim Ajoute As Boolean = False
        URL = URL.Replace("#STARTLON#", Me.StartLongitude)
        URL = URL.Replace("#STARTLAT#", Me.StartLatitude)
        URL = URL.Replace("#APPID#", ApiKey)
    End Sub

End Class
