' Computes an isoline, the area reachable by car from a start point within a time or a distance,
' through the HERE isoline routing service. GetInstance checks the HERE app id and code in the
' configuration and returns a MyNetIsolineHere for any API type. ChercheIsoline stores the start
' point and range and calls SetURL to build mURL. It then downloads the answer to a temporary XML
' file, calls SetXML to fill the Isoline point array and deletes the file. The array is replaced
' at the start of each search, so it holds only the latest result.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports System.IO
Imports System.Globalization
Imports System.Xml
Imports System.Xml.XPath
Imports Selrazo.Parseur.GeoProjections

Public MustInherit Class MyNetIsolineFactory
    Public mURL As String
    ''' <summary>
    ''' Names the service in the error ChercheIsoline raises when the download fails.
    ''' </summary>
    Public mAPI As MyNetGeocodeFactory.TypeGeocodeAPI = MyNetGeocodeFactory.TypeGeocodeAPI.HERE
    Private mApiKey As String
    Private mApiCode As String
    ''' <summary>
    ''' The start point is kept as text with a dot decimal separator, because it is pasted straight
    ''' into the URL. These defaults stand until ChercheIsoline sets real values.
    ''' </summary>
    Private mLat As String = "48.9"
    Private mLon As String = "2.3"
    ''' <summary>
    ''' Minutes; the HERE SetURL turns them into seconds.
    ''' </summary>
    Private mTime As Integer = 30
    Private mIsDistance As Boolean = False
    ''' <summary>
    ''' Kilometres; the HERE SetURL turns them into metres. IsDistance chooses whether this or mTime
    ''' is sent.
    ''' </summary>
    Private mDistance As Integer = 50
    Private mA As MyTriPointArray = New MyTriPointArray
    Private mDept As String
    Public IsProxy As Boolean
    Public IsProxyFailed As Boolean
    Private xpathDoc As XPathDocument

    ''' <summary>
    ''' Factory Instance
    ''' </summary>
    ''' <param name="t">Type d'API à instancier</param>
    ''' <returns>MyNetIsolineFactory Instance</returns>
    Public Shared Function GetInstance(ByVal t As MyNetGeocodeFactory.TypeGeocodeAPI) As MyNetIsolineFactory
        ' Both branches build the same HERE instance. Or evaluates both tests, and an empty app id
        ' or app code throws before any object is created.
        Select Case t
            Case MyNetGeocodeFactory.TypeGeocodeAPI.HERE
                If Déclarations.CONFIG.CARTE.HereApiID = "" Or Déclarations.CONFIG.CARTE.HereApiCode = "" Then Throw New InvalidCastException("Vous devez saisir ou obtenir votre AppID et AppCode sur HERE MAPS")
                Dim GH As MyNetIsolineHere = New MyNetIsolineHere
                GH.ApiKey = Déclarations.CONFIG.CARTE.HereApiID
                GH.ApiCode = Déclarations.CONFIG.CARTE.HereApiCode
                Return GH
            Case Else
                If Déclarations.CONFIG.CARTE.HereApiID = "" Or Déclarations.CONFIG.CARTE.HereApiCode = "" Then Throw New InvalidCastException("Vous devez saisir ou obtenir votre AppID et AppCode sur HERE MAPS")
                Dim GH As MyNetIsolineHere = New MyNetIsolineHere
                GH.ApiKey = Déclarations.CONFIG.CARTE.HereApiID
                GH.ApiCode = Déclarations.CONFIG.CARTE.HereApiCode
                Return GH
        End Select
    End Function

    Public MustOverride Sub SetXML(ByVal Path As String)
    Protected MustOverride Sub SetURL()

    Public Property Isoline() As MyTriPointArray
        Get
            Return mA
        End Get
        Set(ByVal value As MyTriPointArray)
            mA = value
        End Set
    End Property

    Public Property Latitude() As String
        Get
            Return mLat
        End Get
        Set(ByVal value As String)
            mLat = value
        End Set
    End Property

    Public Property Longitude() As String
        Get
            Return mLon
        End Get
        Set(ByVal value As String)
            mLon = value
        End Set
    End Property

    Public Property Time() As Integer
        Get
            Return mTime
        End Get
        Set(ByVal value As Integer)
            mTime = value
        End Set
    End Property

    Public Property Distance() As Integer
        Get
            Return mDistance
        End Get
        Set(ByVal value As Integer)
            mDistance = value
        End Set
    End Property

    Public Property IsDistance() As Boolean
        Get
            Return mIsDistance
        End Get
        Set(ByVal value As Boolean)
            mIsDistance = value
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
    ''' Livre le tableau de l'isoline
    ''' </summary>
    ''' <param name="Lat">Latitude du point de départ</param>
    ''' <param name="Lon">Longitude du point de départ</param>
    ''' <param name="value">Distance en km ou temps en minutes</param>
    ''' <param name="IsDistance">Vrai pour une isoline en distance</param>
    Public Sub ChercheIsoline(ByVal Lat As String, ByVal Lon As String, ByVal value As Integer, ByVal IsDistance As Boolean)
        ' A new array for each call, so points from an earlier isoline never mix with this one.
        mA = New MyTriPointArray
        ' Commas become dots, so a coordinate written with a decimal comma, such as "48,85",
        ' reaches the URL as "48.85".
        Longitude = Lon.Replace(",", ".")
        Latitude = Lat.Replace(",", ".")
        Me.IsDistance = IsDistance
        ' value fills only the field that IsDistance selects. The other field keeps its earlier
        ' value and is ignored by SetURL.
        If Me.IsDistance Then Distance = value Else Time = value
        SetURL()
        ' A leftover file with this name is deleted first, so the File.Exists test below only sees
        ' a file written by this download.
        Dim TmpFile As String = Fonctions.GetFreeFile("TEMP", "Isolinelonglat", ".xml")
        If IO.File.Exists(TmpFile) Then IO.File.Delete(TmpFile)
        Try
            ' A download error is rethrown as InvalidCastException with the API name and the
            ' original message. If no exception occurs and no file appears, the method returns
            ' with an empty array.
            MyTelechargement.DownloadFileSansMessage(mURL, TmpFile)
        Catch ex As Exception
            Throw New InvalidCastException("Un problème est survenu avec l'API " & mAPI.ToString & vbCrLf & ex.Message)
        End Try

        If IO.File.Exists(TmpFile) Then
            Try
                ' Finally deletes the temporary file whether parsing succeeds or throws; a parse
                ' exception still reaches the caller.
                SetXML(TmpFile)
            Finally
                IO.File.Delete(TmpFile)
            End Try
        End If
    End Sub

End Class


''' <summary>
''' HERE
''' </summary>
Public Class MyNetIsolineHere
    Inherits MyNetIsolineFactory
    ''' <summary>
    ''' Template with the placeholders #APPID#, #APPCODE#, #VALUE#, #RANGE#, #LAT# and #LON#, each
    ''' replaced by SetURL.
    ''' </summary>
    Private localURL As String = "http://isoline.route.api.here.com/routing/7.2/calculateisoline.xml?app_id=#APPID#&app_code=#APPCODE#&mode=fastest;car;traffic:disabled&range=#VALUE#&rangetype=#RANGE#&start=geo!#LAT#,#LON#"
    Private mNamespace As String = "http://route.api.here.com/xsd/CalculateIsoline/2.6"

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
        Nsmgr.AddNamespace("rtci", mNamespace)

        ' Every Component's Shape is read, and their points are all appended to the same Isoline
        ' array. Several components therefore come out as one point list, in document order.
        xpathNodeIter = xpathNav.Select("/rtci:CalculateIsoline/Response/Isoline/Component/Shape", Nsmgr)

        While xpathNodeIter.MoveNext()
            Dim tmpLine As String = xpathNodeIter.Current.Value
            ' Shape holds space-separated "lat,lon" pairs. Values are parsed with the invariant
            ' culture, so the dot is the decimal separator. Every token
            ' must contain a comma, or deuxpoints(1) throws.
            Dim lines() As String = tmpLine.Split(New Char() {" "c})
            For Each uneligne As String In lines
                Dim deuxpoints() As String = uneligne.Split(New Char() {","c})
                Dim lon As Double = 0.0
                Dim lat As Double = 0.0
                ' A token that fails to parse is skipped. A point is stored with longitude first.
                If Double.TryParse(deuxpoints(0), NumberStyles.Float, CultureInfo.InvariantCulture, lat) And Double.TryParse(deuxpoints(1), NumberStyles.Float, CultureInfo.InvariantCulture, lon) Then
                    Me.Isoline.Add(New MyTriPoint(lon, lat))
                End If
            Next
        End While
    End Sub

    Private Function GetTimeFormat() As String
        Dim ret As String = ""
        If Time < 60 Then
            ret = "PT0H" & Time.ToString("00") & "M"
        Else
            Dim hh As Integer = CInt(Math.Floor(Time / 60))
            Dim mm As Integer = Time - hh * 60
            ret = "PT" & hh.ToString("00") & "H" & mm.ToString("00") & "M"
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Distance is in kilometres, so 5 gives "5000".
    ''' </summary>
    Private Function GetMetresFromKM() As String
        Return (Distance * 1000).ToString("0")
    End Function

    ''' <summary>
    ''' Time is in minutes, so 30 gives "1800" seconds.
    ''' </summary>
    Private Function GetSecondesFromMinutes() As String
        Return (Time * 60).ToString("0")
    End Function

    ''' <summary>
    ''' recupere l'URL finale de recherche
    ''' </summary>
    Protected Overrides Sub SetURL()
        mURL = localURL
        Dim PreviousValue As Boolean = False

        ' IsDistance picks both the rangetype word and the unit of the range value: metres for
        ' distance, seconds for time.
        If IsDistance Then
            mURL = mURL.Replace("#RANGE#", "distance")
            mURL = mURL.Replace("#VALUE#", GetMetresFromKM)
        Else
            mURL = mURL.Replace("#RANGE#", "time")
            mURL = mURL.Replace("#VALUE#", GetSecondesFromMinutes)
        End If

        ' The coordinates go in as stored, already with dots from ChercheIsoline.
        mURL = mURL.Replace("#LON#", Longitude)
        mURL = mURL.Replace("#LAT#", Latitude)
        mURL = mURL.Replace("#APPID#", ApiKey)
        mURL = mURL.Replace("#APPCODE#", ApiCode)
    End Sub
End Class
