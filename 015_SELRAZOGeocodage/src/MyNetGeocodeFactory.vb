' Turns a postal address into coordinates through a web geocoding service chosen by GetInstance,
' which hands back a subclass with keys from the configuration where needed. ChercheLongLat stores
' the address parts and the county code, then lets the subclass build mURL in SetURL from
' normalised parts (FormatteAdresse, FormatteCommune, EncodeParam). It downloads the XML answer to
' a temporary file and lets SetXML add one MyGeoPosition per result to A. Count, Item and
' BestPosition read that list afterwards, and BestPosition uses the county code to pick among
' several results. The Google subclass reads only latitude and longitude.
Imports System.Xml
Imports System.IO
Imports System
Imports System.Data
Imports Selrazo.Config
Public MustInherit Class MyNetGeocodeFactory
    Public mURL As String
    Public mAPI As TypeGeocodeAPI = TypeGeocodeAPI.GOOGLE
    Private mApiKey As String
    Private mApiCode As String
    Private mVille As String
    Private mAdresse As String
    Private mPays As String
    Private mCodePostal As String
    ''' <summary>
    ''' Results of the last search, cleared at the start of ChercheLongLat and filled by SetXML.
    ''' </summary>
    Private mA As New ArrayList
    ''' <summary>
    ''' County code given to ChercheLongLat, which BestPosition compares with each result's
    ''' CountyCode.
    ''' </summary>
    Private mDept As String
    Public IsProxy As Boolean
    Public IsProxyFailed As Boolean
    Private xpathDoc As System.Xml.XPath.XPathDocument

    Public MustOverride Sub SetXML(ByVal Path As String)
    Protected MustOverride Sub SetURL()

    Protected Sub New()

    End Sub

    ''' <summary>
    ''' GOOGLE and any unlisted value give a Google instance with no key. MAPQUEST takes the
    ''' MapQuest key from the configuration, and HERE takes both an ID and a code.
    ''' </summary>
    Public Shared Function GetInstance(ByVal t As TypeGeocodeAPI) As MyNetGeocodeFactory
        Select Case t
            Case TypeGeocodeAPI.GOOGLE
                Return New MyNetGeocodeGoogle
            Case TypeGeocodeAPI.MAPQUEST
                Dim MyMapQuest As New MyNetGeocodeMapQuest
                MyMapQuest.ApiKey = Déclarations.CONFIG.CARTE.MapQuestApiKey
                Return MyMapQuest
            Case TypeGeocodeAPI.HERE
                Dim MyHere As New MyNetGeocodeHere
                MyHere.ApiKey = Déclarations.CONFIG.CARTE.HereApiID
                MyHere.ApiCode = Déclarations.CONFIG.CARTE.HereApiCode
                Return MyHere
            Case Else
                Return New MyNetGeocodeGoogle
        End Select
    End Function

    Friend Property A() As ArrayList
        Get
            Return mA
        End Get
        Set(ByVal value As ArrayList)
            mA = value
        End Set
    End Property
    Public Property CodePostal() As String
        Get
            Return mCodePostal
        End Get
        Set(ByVal value As String)
            mCodePostal = value
        End Set
    End Property
    Public Property Pays() As String
        Get
            Return mPays
        End Get
        Set(ByVal value As String)
            mPays = value
        End Set
    End Property
    Public Property Adresse() As String
        Get
            Return mAdresse
        End Get
        Set(ByVal value As String)
            mAdresse = value
        End Set
    End Property
    Public Property Ville() As String
        Get
            Return mVille
        End Get
        Set(ByVal value As String)
            mVille = value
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
    Public ReadOnly Property Count() As Integer
        Get
            Return A.Count
        End Get
    End Property
    <System.Runtime.CompilerServices.IndexerName("Geoposition")> _
    Default Public Property Item(ByVal Index As Integer) As MyGeoPosition
        Get
            ' An index outside 0..Count-1 returns Nothing.
            If Index >= 0 And Index < A.Count Then
                Return A.Item(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As MyGeoPosition)

        End Set
    End Property
    ''' <summary>
    ''' With no result, this returns a new empty MyGeoPosition (IsFound False) rather than Nothing.
    ''' With one result, it returns that result whatever its county. With several results and a
    ''' county code set, it returns the first whose CountyCode matches, or else the first. For
    ''' CountyCodes "92" and "75" with Dept "75", the second is returned; a Dept of Nothing compares
    ''' equal to "" and skips the search.
    ''' </summary>
    Public ReadOnly Property BestPosition() As MyGeoPosition
        Get
            If Count = 1 Then
                Return Me.Item(0)
            End If
            If Count > 1 Then
                If mDept <> "" Then
                    Dim i As Integer
                    For i = 0 To Count - 1
                        If Me.Item(i).CountyCode = mDept Then
                            Return Me.Item(i)
                        End If
                    Next
                End If
                Return Me.Item(0)
            End If
            Return New MyGeoPosition
        End Get
    End Property
    ''' <summary>
    ''' A value for a query string: "&amp;", "#" and the like are escaped, and the "+" that
    ''' stands for a space stays.
    ''' </summary>
    Friend Shared Function EncodeParam(ByVal Valeur As String) As String
        ' Example: EscapeDataString turns "12+rue" into "12%2Brue", and the Replace gives back
        ' "12+rue"; a "+" typed by the user is kept the same way.
        Return Uri.EscapeDataString(Valeur).Replace("%2B", "+")
    End Function
    Protected Function FormatteAdresse(ByVal Adresse As String) As String
        Dim Temp As String = Adresse
        Temp = Temp.ToLower
        Temp = Temp.Replace("/", " ")
        Temp = Temp.Replace(",", " ")
        Temp = Temp.Replace("â", "a")
        Temp = Temp.Replace("à", "a")
        Temp = Temp.Replace("ä", "a")
        Temp = Temp.Replace("ç", "c")
        Temp = Temp.Replace("é", "e")
        Temp = Temp.Replace("è", "e")
        Temp = Temp.Replace("ê", "e")
        Temp = Temp.Replace("ë", "e")
        Temp = Temp.Replace("ï", "i")
        Temp = Temp.Replace("î", "i")
        Temp = Temp.Replace("ô", "o")
        Temp = Temp.Replace("ö", "o")
        Temp = Temp.Replace("ù", "u")
        Temp = Temp.Replace("û", "u")
        Temp = Temp.Replace("ü", "u")
        ' These patterns need a space on both sides, so they only match after some preceding text:
        ' "12 Rue de la Paix" ends as "12+rue+la+paix".
        Temp = Temp.Replace(" rue de ", " rue ")
        Temp = Temp.Replace(" avenue de ", " avenue ")
        Temp = Temp.Replace(" ave de ", " avenue ")
        Temp = Temp.Replace(" boulevard de ", " boulevard ")
        Temp = Temp.Replace(" bd de ", " boulevard ")
        Temp = Temp.Replace(" route de ", " route ")
        Temp = Temp.Replace(" chemin de ", " chemin ")

        ' Repeated until no double space remains, since one pass turns three spaces into two.
        While Temp.IndexOf("  ") > 0
            Temp = Temp.Replace("  ", " ")
        End While
        Temp = Temp.Trim()
        Temp = Temp.Replace(" ", "+")
        Return Temp
    End Function
    ''' <summary>
    ''' Applies the same normalisation as the place-name formatting in MyNetDistance: padding with
    ''' spaces for whole-word matches, hyphens and apostrophes to spaces, "/" to " sur ", accents
    ''' removed and bracketed articles moved to the front. Example: "Mans (Le)" becomes " mans (le)
    ''' ", then "le  mans", and finally "LE+MANS".
    ''' </summary>
    Protected Function FormatteCommune(ByVal Commune As String) As String
        Dim Temp As String = " " + Commune + " "
        Temp = Temp.ToLower
        Temp = Temp.Replace("-", " ")
        Temp = Temp.Replace("'", " ")
        Temp = Temp.Replace("`", " ")
        Temp = Temp.Replace("/", " sur ")
        Temp = Temp.Replace(" ss ", " sous ")
        Temp = Temp.Replace(" st ", " saint ")
        ' The second pass catches an occurrence that shares its leading space with the previous
        ' match, which Replace skips.
        Temp = Temp.Replace(" st ", " saint ")
        Temp = Temp.Replace("â", "a")
        Temp = Temp.Replace("à", "a")
        Temp = Temp.Replace("ä", "a")
        Temp = Temp.Replace("ç", "c")
        Temp = Temp.Replace("é", "e")
        Temp = Temp.Replace("è", "e")
        Temp = Temp.Replace("ê", "e")
        Temp = Temp.Replace("ë", "e")
        Temp = Temp.Replace("ï", "i")
        Temp = Temp.Replace("î", "i")
        Temp = Temp.Replace("ô", "o")
        Temp = Temp.Replace("ö", "o")
        Temp = Temp.Replace("ù", "u")
        Temp = Temp.Replace("û", "u")
        Temp = Temp.Replace("ü", "u")
        If Temp.EndsWith(" (l ) ") Then
            Temp = Temp.Replace(" (l ) ", "")
            Temp = "l " + Temp
        End If
        If Temp.EndsWith(" (le) ") Then
            Temp = Temp.Replace(" (le) ", "")
            Temp = "le " + Temp
        End If
        If Temp.EndsWith(" (la) ") Then
            Temp = Temp.Replace(" (la) ", "")
            Temp = "la " + Temp
        End If
        If Temp.EndsWith(" (les) ") Then
            Temp = Temp.Replace(" (les) ", "")
            Temp = "les " + Temp
        End If
        If Temp.StartsWith(" (le) ") = True Then
            Temp = Temp.Replace(" (le) ", "le ")
        End If
        If Temp.StartsWith(" (l ) ") = True Then
            Temp = Temp.Replace(" (l ) ", "l ")
        End If
        If Temp.StartsWith(" (la) ") = True Then
            Temp = Temp.Replace(" (la) ", "la ")
        End If
        If Temp.StartsWith(" (les) ") = True Then
            Temp = Temp.Replace(" (les) ", "les ")
        End If
        'Traitement des cas où ils ne sont pas aux extrémités
        Temp = Temp.Replace("(le)", "")
        Temp = Temp.Replace("(l )", "")
        Temp = Temp.Replace("(la)", "")
        Temp = Temp.Replace("(les)", "")

        While Temp.IndexOf("  ") > 0
            Temp = Temp.Replace("  ", " ")
        End While
        Temp = Temp.ToUpper
        Temp = Temp.Trim()
        Temp = Temp.Replace(" ", "+")
        Return Temp
    End Function
    ''' <summary> Chercher la longitude et la latitude d'une adresse </summary>
    Public Sub ChercheLongLat(ByVal Ville As String, ByVal Adresse As String, ByVal Pays As String _
                              , ByVal CodePostal As String, ByVal Dept As String)
        ' The default country depends on mAPI: a two-letter code for MAPQUEST and HERE, a full
        ' name otherwise. The stored properties are what SetURL reads, so they are set before it
        ' runs, and the list is cleared first so that a failed search leaves Count at 0.
        If Pays = "" Then
            If mAPI = TypeGeocodeAPI.MAPQUEST Or mAPI = TypeGeocodeAPI.HERE Then
                Pays = "FR"
            Else
                Pays = "France"
            End If
        End If
        A.Clear()
        Me.Ville = Ville
        Me.Adresse = Adresse
        Me.Adresse = Adresse
        Me.Pays = Pays
        Me.CodePostal = CodePostal
        mDept = Dept
        SetURL()
        ' A stale file is deleted before the download, and the answer is deleted after parsing, so
        ' the existence test only sees the answer to this request. Download errors are swallowed;
        ' no file simply means no results.
        Dim XMLFile As String = Fonctions.GetFreeFile("TEMP", "Geolonglat", ".xml")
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
        End If
    End Sub

    Public Enum TypeGeocodeAPI
        GOOGLE = 1
        MAPQUEST = 2
        HERE = 5
    End Enum
End Class

Public Class MyNetGeocodeGoogle
    Inherits MyNetGeocodeFactory
    Private param_api_key As String = "&appid="
    Private param_address As String = "address="
    Private localURL As String = "http://maps.googleapis.com/maps/api/geocode/xml?"
    ''' <summary>
    ''' Only lat and lng are read from each location, and the address, city, country and county
    ''' fields are passed as empty strings. CountyCode is therefore empty, and BestPosition falls
    ''' back to the first result when a county code was given.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal Path As String)
        Dim Latitude As String = ""
        Dim Longitude As String = ""
        Dim pays As String = ""
        Dim commune As String = ""
        Dim adresse As String = ""
        Dim zip As String = ""
        Dim county As String = ""
        Dim countrycode As String = ""
        Dim countycode As String = ""
        Dim states As String = ""
        Dim file As System.IO.FileStream
        Dim XPathDoc As XPath.XPathDocument
        Dim nav As XPath.XPathNavigator

        ' Iterators to apply our XPath selections
        Dim it As System.Xml.XPath.XPathNodeIterator
        Dim MyIO As StreamReader = New StreamReader(Path)
        Dim Str As String
        Str = MyIO.ReadToEnd
        MyIO.Close()
        Dim SW As StreamWriter = New StreamWriter(Path)
        SW.Write(Str)
        SW.Close()
        file = New System.IO.FileStream(Path, FileMode.Open)
        Try

        ' we use an XPathDocument here to remove the check of the DTD present in the XML
        Dim Settings As New XmlReaderSettings()
        Settings.DtdProcessing = DtdProcessing.Ignore
        Settings.XmlResolver = Nothing

        XPathDoc = New XPath.XPathDocument(XmlReader.Create(file, Settings))

        nav = XPathDoc.CreateNavigator()

        ' Sélection du Noeud Résultat et on boucle sur tous les résultats
        it = nav.Select("/GeocodeResponse/result/geometry/location")
        ' One MyGeoPosition is added per result location, in answer order, so BestPosition's first
        ' result is the service's first.
        While it.MoveNext()
            Dim itInt As System.Xml.XPath.XPathNodeIterator
            itInt = it.Current.Select("lat")
            If itInt.MoveNext Then : Latitude = itInt.Current.Value : End If
            itInt = it.Current.Select("lng")
            If itInt.MoveNext Then : Longitude = itInt.Current.Value : End If
            A.Add(New MyGeoPosition(Longitude, Latitude, adresse, commune, states, pays, countrycode _
                                    , county, countycode, zip))

        End While
        Finally
            file.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Parts are joined with ",+" in the order address, postal code, city, country. For "12 Rue de
    ''' la Paix", "75002", "Paris" and "France", the query becomes
    ''' "address=12+rue+la+paix,+75002,+PARIS,+France&amp;sensor=true".
    ''' </summary>
    Protected Overrides Sub SetURL()
        URL = localURL + param_address
        Dim Ajoute As Boolean = False

        If Not Adresse = "" Then
            ' Ajoute is False for the first part present, so no separator comes before it.
            If Ajoute Then URL = URL & ",+"
            URL = URL & EncodeParam(FormatteAdresse(Adresse))
            Ajoute = True
        End If

        If Not CodePostal = "" Then
            If Ajoute Then URL = URL & ",+"
            URL = URL & EncodeParam(CodePostal)
            Ajoute = True
        End If

        If Not Ville = "" Then
            If Ajoute Then URL = URL & ",+"
            URL = URL & EncodeParam(FormatteCommune(Ville))
            Ajoute = True
        End If


        If (Not Pays = "") Then
            If Ajoute Then URL = URL & ",+"
            ' The country is sent as given, without formatting, only URL-encoded.
            URL = URL & EncodeParam(Pays)
            Ajoute = True
        End If


        URL = URL & "&sensor=true"
        ' Instances from GetInstance(GOOGLE) have ApiKey Nothing, which VB compares equal to "",
        ' so no appid parameter is added for them.
        If Not ApiKey = "" Then URL = URL & param_api_key & ApiKey

    End Sub

End Class
