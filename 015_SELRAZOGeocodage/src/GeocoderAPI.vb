' Geocodes a postal address through three web services, HERE, MapQuest and Yahoo, each in its own
' subclass of MyNetGeocodeFactory. SetURL builds the request in mURL from the inherited Adresse,
' CodePostal, Ville and Pays fields and the API key (and, for HERE, the app code), joining only
' the parts that are not empty. SetXML takes the path of a response file already saved to disk,
' writes its text back, loads it into an XPathDocument and turns each matching result node into a
' MyGeoPosition. The two methods share only the inherited fields. SetURL must therefore run after
' those fields are set, and SetXML only once the answer to that URL is on disk.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports Selrazo.Parseur.GeoProjections

Public Class MyNetGeocodeHere
    Inherits MyNetGeocodeFactory
    ''' <summary>
    ''' Template with three placeholders, #APPID#, #APPCODE# and #ADRESSE#, each filled by SetURL
    ''' through String.Replace. The template itself is never changed, so SetURL can run again for a
    ''' new address.
    ''' </summary>
    Private localURL As String = "http://geocoder.api.here.com/6.2/geocode.xml?app_id=#APPID#&app_code=#APPCODE#&gen=8&searchtext=#ADRESSE#"
    Public Overrides Sub SetXML(Path As String)
        ' Only tmpLat and tmpLong are ever assigned in this parser, so every MyGeoPosition built
        ' here carries empty address, city, region, country and county fields.
        Dim tmpLat As String = ""
        Dim tmpLong As String = ""
        Dim tmpAdresse As String = ""
        Dim tmpVille As String = ""
        Dim tmpCodePostal As String = ""
        Dim tmpPays As String = ""
        Dim tmpCodePays As String = ""
        Dim tmpRegion As String = ""
        Dim tmpCountyCode As String = ""
        Dim tmpCounty As String = ""
        Dim Nsmgr As XmlNamespaceManager
        Dim fs As FileStream
        Dim xpathNav As XPathNavigator
        Dim xpathNodeIter As XPathNodeIterator
        Dim xpathDoc As XPathDocument
        Dim myReader As StreamReader
        Dim xmlTextOrigine As String
        Dim myWriter As StreamWriter

        'on importe le contenu du fichier dans une variable
        myReader = New StreamReader(Path)
        xmlTextOrigine = myReader.ReadToEnd
        myReader.Close()

        'ecriture
        myWriter = New StreamWriter(Path)
        myWriter.Write(xmlTextOrigine)
        myWriter.Close()

        ' Closing in Finally releases the file even when the response is not well-formed and
        ' XPathDocument throws; that exception still leaves SetXML.
        fs = New FileStream(Path, FileMode.Open)
        Try
            xpathDoc = New XPathDocument(fs)
        Finally
            fs.Close()
        End Try

        xpathNav = xpathDoc.CreateNavigator()

        Nsmgr = New XmlNamespaceManager(xpathNav.NameTable)
        ' Only the root element is qualified in the path below, so Response, View, Result and the
        ' deeper elements are matched as elements with no namespace.
        Nsmgr.AddNamespace("ns2", "http://www.navteq.com/lbsp/Search-Search/4")

        xpathNodeIter = xpathNav.Select("/ns2:Search/Response/View/Result/Location/DisplayPosition", Nsmgr)
        ' One MyGeoPosition is built per DisplayPosition node, in document order, and no match
        ' adds nothing. The locals live outside the loop, so a node lacking Latitude or Longitude
        ' reuses the previous node's text for it.
        While xpathNodeIter.MoveNext()
            Dim xpLat As XPathNodeIterator = xpathNodeIter.Current.Select("Latitude")
            If xpLat.MoveNext Then tmpLat = xpLat.Current.Value
            xpLat = xpathNodeIter.Current.Select("Longitude")
            If xpLat.MoveNext Then tmpLong = xpLat.Current.Value
            ' Longitude is passed before latitude, both as the raw text of the XML nodes.
            A.Add(New MyGeoPosition(tmpLong, tmpLat, tmpAdresse, tmpVille, tmpRegion, tmpPays, tmpCodePays, tmpCounty, tmpCountyCode, tmpCodePostal))
        End While

        fs.Close()

    End Sub

    ''' <summary>
    ''' recupere l'URL finale de recherche
    ''' </summary>
    Protected Overrides Sub SetURL()
        mURL = localURL
        ' NAVTEQ
        ' https://developer.here.com/web-services/geocoding-and-search-api/documentation/geocode
        ' Input Parcing Scheme
        '   searchText = (House Number + Street) | Suburb | District | City + optional country
        ' {PR}{HOUSENUMBER}{STRNAME}{CASR}{AND}{INT}{POSTAL}{CITY}{COUNTY}{DISTRICT}{PO}{POBOX}{CN}{PAAR}{CTY}{VIL}{SUBB}{STATE}(,{CNTR}|{CONTRY})
        '   The parcing scheme has to be URL encoded
        ' App Requirements
        '    app_id 	Used as the identifier for the application that is making the request. 
        '    app_code 	Used as the "password" that accompanies an app_id.
        ' Native Format XML

        Dim flag As Boolean = False
        Dim params As String = ""
        ' flag records that a part is already written, so a separator goes only between parts. The
        ' address block runs while flag is still False. Example: address A, CodePostal 75001,
        ' Ville Paris, no Pays gives encoded A, then ",+75001", then ",+" and encoded Paris.
        If Adresse <> "" Then
            If flag Then
                params &= ",+"
            End If
            params &= EncodeParam(FormatteAdresse(Adresse))
            flag = True
        End If
        If CodePostal <> "" Then
            If flag Then
                params &= ",+"
            End If
            params &= EncodeParam(CodePostal)
            flag = True
        End If
        If Ville <> "" Then
            If flag Then
                params &= ",+"
            End If
            params &= EncodeParam(FormatteCommune(Ville))
            flag = True
        End If
        If Pays <> "" Then
            If flag Then
                params &= ",+"
            End If
            params &= EncodeParam(Pays)
            flag = True
        End If
        ' With every part empty, searchtext stays empty. The key and code are inserted as they
        ' are, without EncodeParam.
        mURL = mURL.Replace("#ADRESSE#", params)
        mURL = mURL.Replace("#APPID#", ApiKey)
        mURL = mURL.Replace("#APPCODE#", ApiCode)
    End Sub
End Class

Public Class MyNetGeocodeMapQuest
    Inherits MyNetGeocodeFactory
    Private param_api_key As String = "&key="
    Private location As String = "&location="
    Private xpathDoc As XPathDocument
    ''' <summary>
    ''' MapQuest template: #APPID# takes the key and #ADRESSE# the joined address; there is no app
    ''' code.
    ''' </summary>
    Private localURL As String = "http://open.mapquestapi.com/geocoding/v1/address?&key=#APPID#&location=#ADRESSE#&outFormat=xml"

    Public Overrides Sub SetXML(Path As String)
        Dim tmpLat As String = ""
        Dim tmpLong As String = ""
        Dim tmpAdresse As String = ""
        Dim tmpVille As String = ""
        Dim tmpCodePostal As String = ""
        Dim tmpPays As String = ""
        Dim tmpRegion As String = ""
        Dim tmpCountyCode As String = ""
        Dim tmpCounty As String = ""
        Dim fs As FileStream
        Dim myReader As StreamReader
        Dim xmlTextOrigine As String
        Dim myWriter As StreamWriter

        Dim xpathNav As XPathNavigator
        Dim xpathNodeIter1 As XPathNodeIterator
        Dim xpathNodeIter2 As XPathNodeIterator
        Dim xpathDoc As XPathDocument
        Dim tmpCodePays As String = ""

        'on importe le contenu du fichier dans une variable
        myReader = New StreamReader(Path)
        xmlTextOrigine = myReader.ReadToEnd
        myReader.Close()

        'ecriture
        myWriter = New StreamWriter(Path)
        myWriter.Write(xmlTextOrigine)
        myWriter.Close()

        ' As in the HERE parser, the stream is closed in Finally so a parse exception does not
        ' leave the file open.
        fs = New FileStream(Path, FileMode.Open)
        Try
            xpathDoc = New XPathDocument(fs)
        Finally
            fs.Close()
        End Try
        xpathNav = xpathDoc.CreateNavigator()
        ' The MapQuest response is read with unqualified paths and no namespace manager. Each
        ' location element gives one MyGeoPosition from its latLng, street and postalCode
        ' children, and the city, region, country and county fields stay empty.
        xpathNodeIter1 = xpathNav.Select("/response/results/result/locations/location")
        While xpathNodeIter1.MoveNext()
            xpathNodeIter2 = xpathNodeIter1.Current.Select("latLng/lat")
            If xpathNodeIter2.MoveNext Then tmpLat = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("latLng/lng")
            If xpathNodeIter2.MoveNext Then tmpLong = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("street")
            ' The street is appended with a leading ", " to tmpAdresse, which is declared outside
            ' the loop, so the text grows across locations: streets S1 then S2 give ", S1" then ",
            ' S1, S2".
            If xpathNodeIter2.MoveNext Then tmpAdresse &= ", " & xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("postalCode")
            If xpathNodeIter2.MoveNext Then tmpCodePostal = xpathNodeIter2.Current.Value
            A.Add(New MyGeoPosition(tmpLong, tmpLat, tmpAdresse, tmpVille, tmpRegion, tmpPays, tmpCodePays, tmpCounty, tmpCountyCode, tmpCodePostal))
        End While
        fs.Close()
    End Sub

    ''' <summary>
    ''' recupere l'URL finale de recherche
    ''' </summary>
    Protected Overrides Sub SetURL()
        mURL = localURL & location

        ' MapQuest

        Dim flag As Boolean = False
        Dim params As String = ""
        If Adresse <> "" Then
            If flag Then
                params &= ",+"
            End If
            params &= EncodeParam(FormatteAdresse(Adresse))
            flag = True
        End If
        ' Every separator actually written in this builder is a bare comma, because the address
        ' block runs first while flag is False. Example: address A, postal code 69001, city Lyon
        ' gives encoded A, ",69001", then "," and encoded Lyon.
        If CodePostal <> "" Then
            If flag Then
                params &= ","
            End If
            params &= EncodeParam(CodePostal)
            flag = True
        End If
        If Ville <> "" Then
            If flag Then
                params &= ","
            End If
            params &= EncodeParam(FormatteCommune(Ville))
            flag = True
        End If
        If Pays <> "" Then
            If flag Then
                params &= ","
            End If
            params &= EncodeParam(Pays)
            flag = True
        End If
        ' Only #ADRESSE# and #APPID# are replaced here.
        mURL = mURL.Replace("#ADRESSE#", params)
        mURL = mURL.Replace("#APPID#", ApiKey)
    End Sub
End Class

Public Class MyNetGeocodeYahoo
    Inherits MyNetGeocodeFactory

    Private param_api_key As String = "&appid="
    Private param_address As String = "q="
    ''' <summary>
    ''' Not a template: SetURL appends the q= parameter, the unencoded address parts and, when a key
    ''' exists, the appid parameter.
    ''' </summary>
    Private localURL As String = "http://where.yahooapis.com/geocode?"

    Public Overrides Sub SetXML(Path As String)
        Dim tmpLat As String = ""
        Dim tmpLong As String = ""
        Dim tmpAdresse As String = ""
        Dim tmpVille As String = ""
        Dim tmpCodePostal As String = ""
        Dim tmpPays As String = ""
        Dim tmpRegion As String = ""
        Dim tmpCountyCode As String = ""
        Dim tmpCounty As String = ""
        Dim fs As FileStream
        Dim myReader As StreamReader
        Dim xmlTextOrigine As String
        Dim myWriter As StreamWriter

        Dim xpathNav As XPathNavigator
        Dim xpathNodeIter1 As XPathNodeIterator
        Dim xpathNodeIter2 As XPathNodeIterator
        Dim xpathDoc As XPathDocument
        Dim tmpCodePays As String = ""

        'on importe le contenu du fichier dans une variable
        myReader = New StreamReader(Path)
        xmlTextOrigine = myReader.ReadToEnd
        myReader.Close()

        ' Removes the attributes from the ResultSet start tag. "<ResultSet" is 10 characters long,
        ' so ibegin points just past the element name and iend at the next ">". Example:
        ' <ResultSet xmlns="u" version="1.0"> becomes <ResultSet>. Dropping a default namespace
        ' declaration this way lets the unprefixed path /ResultSet/Result match.
        Dim ibegin As Integer = xmlTextOrigine.IndexOf("<ResultSet") + 10
        Dim iend As Integer = xmlTextOrigine.IndexOf(">", ibegin)
        xmlTextOrigine = xmlTextOrigine.Substring(0, ibegin) & xmlTextOrigine.Substring(iend)

        'ecriture
        myWriter = New StreamWriter(Path)
        myWriter.Write(xmlTextOrigine)
        myWriter.Close()

        fs = New FileStream(Path, FileMode.Open)
        Try
            xpathDoc = New XPathDocument(fs)
        Finally
            fs.Close()
        End Try
        xpathNav = xpathDoc.CreateNavigator()
        xpathNodeIter1 = xpathNav.Select("/ResultSet/Result")
        ' Each Result gives one MyGeoPosition. All fields are locals declared outside the loop, so
        ' a field missing from one Result keeps the previous Result's value.
        While xpathNodeIter1.MoveNext()
            xpathNodeIter2 = xpathNodeIter1.Current.Select("latitude")
            If xpathNodeIter2.MoveNext Then tmpLat = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("longitude")
            If xpathNodeIter2.MoveNext Then tmpLong = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("house")
            ' House and street are joined as "house, street". With no house element, the address
            ' starts with ", ".
            If xpathNodeIter2.MoveNext Then tmpAdresse &= xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("street")
            If xpathNodeIter2.MoveNext Then tmpAdresse &= ", " & xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("city")
            If xpathNodeIter2.MoveNext Then tmpVille = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("state")
            If xpathNodeIter2.MoveNext Then tmpRegion = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("postal")
            If xpathNodeIter2.MoveNext Then tmpCodePostal = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("country")
            If xpathNodeIter2.MoveNext Then tmpPays = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("countrycode")
            If xpathNodeIter2.MoveNext Then tmpCodePays = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("county")
            If xpathNodeIter2.MoveNext Then tmpCounty = xpathNodeIter2.Current.Value
            xpathNodeIter2 = xpathNodeIter1.Current.Select("countycode")
            If xpathNodeIter2.MoveNext Then tmpCountyCode = xpathNodeIter2.Current.Value
            A.Add(New MyGeoPosition(tmpLong, tmpLat, tmpAdresse, tmpVille, tmpRegion, tmpPays, tmpCodePays, tmpCounty, tmpCountyCode, tmpCodePostal))
        End While
        fs.Close()
    End Sub

    ''' <summary>
    ''' recupere l'URL finale de recherche
    ''' </summary>
    Protected Overrides Sub SetURL()
        ' The order here is address, city, postal code, country, with the parts unencoded and
        ' joined by ",+". The first separator can only come before the city, since flag is False
        ' in the address block.
        mURL = localURL & param_address

        ' Yahoo HitPoint
        Dim flag As Boolean = False
        If Adresse <> "" Then
            If flag Then
                mURL &= ",+"
            End If
            mURL &= FormatteAdresse(Adresse)
            flag = True
        End If
        If Ville <> "" Then
            If flag Then
                mURL &= ",+"
            End If
            mURL &= FormatteCommune(Ville)
            flag = True
        End If
        If CodePostal <> "" Then
            If flag Then
                mURL &= ",+"
            End If
            mURL &= CodePostal
            flag = True
        End If
        If Pays <> "" Then
            If flag Then
                mURL &= ",+"
            End If
            mURL &= Pays
            flag = True
        End If
        ' The key parameter is added only when the key is not empty.
        If ApiKey <> "" Then
            mURL &= param_api_key & ApiKey
        End If
    End Sub
End Class
