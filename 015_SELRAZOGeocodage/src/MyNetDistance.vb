' Asks the Google Distance Matrix service for the travel duration and distance between two
' addresses, and keeps the answers as a list of MyGeoDistance. ChercheTempsParcours clears the
' list and builds the request URL through SetURL, which normalises each address with
' GetStringAdresse, FormatteAdresse and FormatteCommune. It then downloads the XML answer to a
' temporary file and hands it to SetXML. SetXML strips the attributes of the root element, then
' adds one MyGeoDistance per row element, stamped with the transport mode of the last search.
' Count, Item and BestPosition read that list afterwards; it stays empty until a search has
' produced a file.
Imports System.Xml
Imports System.IO
Imports System
Imports System.Data
Imports Selrazo.Config
'''<summary>Permet de récupèrer la DISTANCE ET le TEMPS de parcours d'un point à un autre
''' Focntionne avec Goodle API
'''</summary>
Public Class MyNetDistance
    ''' <summary>
    ''' Full request URL, rebuilt by SetURL on each search and read by the download in
    ''' ChercheTempsParcours.
    ''' </summary>
    Private URL2 As String
    Private API2 As String = "http://maps.googleapis.com/maps/api/distancematrix/xml?"
    Private ori As String = "origins="
    Private dest As String = "&destinations="
    Private modetransp As String = "&mode="
    Private paramsSup As String = "&language=fr-FR&sensor=false"
    '''<summary>Classe concernant la distance et le temps de parcours d'un point à un autre
    '''    </summary>
    Public Class MyGeoDistance
        Public Duration As Double
        Public Distance As Double
        Public DurationString As String
        Public DistanceString As String
        '''<summary>Mode de transport utilisé
        '''    </summary>
        Public mMode As ModeTransport = ModeTransport.Voiture
        Public IsFound As Boolean

        Public Sub New()

        End Sub
        ''' <summary>
        ''' Numbers and display texts arrive separately: temps and distance are the numeric values
        ''' from the answer, and Strtemps and Strdistance are the texts shown to the user. IsFound
        ''' is set here, and SetXML may clear it afterwards when the element status is not OK.
        ''' </summary>
        Public Sub New(ByVal Mode As ModeTransport, ByVal temps As String, ByVal distance As String _
              , ByVal Strtemps As String, ByVal Strdistance As String)
            mMode = Mode
            ' The decimal point is turned into a comma before IsNumeric and the implicit
            ' String-to-Double conversion, both of which follow the current culture; text that is
            ' not numeric leaves the field at 0.
            Dim Str As String = temps.Replace(".", ",")
            If IsNumeric(Str) Then Duration = Str
            Str = distance.Replace(".", ",")
            If IsNumeric(Str) Then Me.Distance = Str
            DurationString = Strtemps
            DistanceString = Strdistance
            IsFound = True
        End Sub
        Public Enum ModeTransport
            Pieds
            Velo
            Voiture
            Avion
        End Enum
    End Class

    Private xpathDoc As System.Xml.XPath.XPathDocument

    ''' <summary>
    ''' Mode of the last search; SetXML copies it into every MyGeoDistance it creates.
    ''' </summary>
    Public mModeTransport As MyGeoDistance.ModeTransport = MyGeoDistance.ModeTransport.Voiture
    Private mXML As String
    ''' <summary>
    ''' List of MyGeoDistance filled by SetXML and emptied at the start of each
    ''' ChercheTempsParcours.
    ''' </summary>
    Private A As New ArrayList
    Public IsProxy As Boolean
    Public IsProxyFailed As Boolean

    Public Sub New()

    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return A.Count
        End Get
    End Property
    <System.Runtime.CompilerServices.IndexerName("GeoDistance")> _
    Default Public Property Item(ByVal Index As Integer) As MyGeoDistance
        Get
            ' An index outside 0..Count-1 returns Nothing instead of throwing.
            If Index >= 0 And Index < A.Count Then
                Return A.Item(Index)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As MyGeoDistance)

        End Set
    End Property
    ''' <summary>
    ''' Returns the shortest distance among the found results, and the first one on a tie. A
    ''' found element whose distance did not parse keeps 0 and is therefore chosen. Returns
    ''' Nothing when there are no found results.
    ''' </summary>
    Public ReadOnly Property BestPosition() As MyGeoDistance
        Get
            Dim BestIndex As Integer = -1
            Dim result As Double = Double.MaxValue
            Dim i As Integer
            Dim MyPos As MyGeoDistance
            ' For found distances 5200, 3100 and 3100, the loop keeps index 1, since the third is
            ' not strictly smaller. Elements with IsFound False are skipped whatever their
            ' distance.
            For i = 0 To Me.A.Count - 1
                MyPos = Me.A.Item(i)
                If MyPos.IsFound And MyPos.Distance < result Then
                    BestIndex = i
                    result = MyPos.Distance
                End If
            Next

            If BestIndex >= 0 Then
                Return Me.Item(BestIndex)
            Else
                Return Nothing
            End If

        End Get
    End Property
    ''' <summary>
    ''' Turns the enum into the value of the mode parameter; any value outside the four cases falls
    ''' back to driving.
    ''' </summary>
    Private Function GetModeTransport(ByVal mode As MyGeoDistance.ModeTransport) As String
        Select Case mode
            Case MyGeoDistance.ModeTransport.Voiture
                Return "driving"
            Case MyGeoDistance.ModeTransport.Velo
                Return "bicycling"
            Case MyGeoDistance.ModeTransport.Pieds
                Return "walking"
            Case MyGeoDistance.ModeTransport.Avion
                Return "flying"
            Case Else
                Return "driving"
        End Select
    End Function

    ''' <summary>
    ''' Joins the non-empty parts with ",". For example, "12 rue de la Paix", "75002", "Paris",
    ''' "France" gives "12+rue+de+la+paix,75002,PARIS,FRANCE".
    ''' </summary>
    Private Function GetStringAdresse(ByVal Ville As String, ByVal Adresse As String, ByVal ZipState As String, _
                                      ByVal CodePostal As String) As String
        Dim StrAddresse As String = ""

        If Not String.IsNullOrEmpty(Adresse) Then StrAddresse = StrAddresse & MyNetGeocodeFactory.EncodeParam(FormatteAdresse(Adresse))
        If Not String.IsNullOrEmpty(CodePostal) Then
            ' The parts are joined with "," so that the Distance Matrix API reads them as one
            ' place ("|" would separate several origins or destinations).
            If Not String.IsNullOrEmpty(StrAddresse) Then StrAddresse = StrAddresse & ","
            StrAddresse = StrAddresse & MyNetGeocodeFactory.EncodeParam(CodePostal)
        End If
        If Not String.IsNullOrEmpty(Ville) Then
            If Not String.IsNullOrEmpty(StrAddresse) Then StrAddresse = StrAddresse & ","
            StrAddresse = StrAddresse & MyNetGeocodeFactory.EncodeParam(FormatteCommune(Ville))
        End If
        ' ZipState goes through FormatteCommune, so the default "France" set by
        ' ChercheTempsParcours arrives here as "FRANCE", the same text as the fallback below.
        If Not String.IsNullOrEmpty(ZipState) Then
            If Not String.IsNullOrEmpty(StrAddresse) Then StrAddresse = StrAddresse & ","
            StrAddresse = StrAddresse & MyNetGeocodeFactory.EncodeParam(FormatteCommune(ZipState))
        Else
            If Not String.IsNullOrEmpty(StrAddresse) Then StrAddresse = StrAddresse & ","
            StrAddresse = StrAddresse & "FRANCE"
        End If
        Return StrAddresse

    End Function
    ''' <summary>
    ''' Reads the downloaded answer, rewrites the file with the root start tag reduced to its bare
    ''' name, then parses it. If the root element or the end of its start tag is not found, the
    ''' method returns before parsing and the list stays as it was.
    ''' </summary>
    Public Sub SetXML(ByVal Path As String)
        Dim file As System.IO.FileStream
        Dim Temps As String = ""
        Dim Distance As String = ""
        Dim strtemps As String = ""
        Dim strdistance As String = ""

        ' il faut sanitizer le document car google envoie   
        Dim MyIO As StreamReader = New StreamReader(Path)
        Dim Str As String
        Str = MyIO.ReadToEnd
        MyIO.Close()
        Dim PosDebut As Integer
        Dim PosFin As Integer
        PosDebut = Str.IndexOf("<DistanceMatrixResponse")
        If PosDebut < 0 Then Return
        ' "<DistanceMatrixResponse" is 23 characters, so the cut starts just after the element
        ' name and ends before ">": "<DistanceMatrixResponse xmlns=...>" becomes
        ' "<DistanceMatrixResponse>". Without attributes such as a default namespace, the
        ' unprefixed XPath paths below can match.
        PosDebut = PosDebut + 23
        PosFin = Str.IndexOf(">", PosDebut)
        If PosFin < 0 Then Return
        Str = Str.Substring(0, PosDebut) + Str.Substring(PosFin)
        Dim SW As StreamWriter = New StreamWriter(Path)
        SW.Write(Str)
        SW.Close()
        file = New System.IO.FileStream(Path, FileMode.Open)
        Try

        ' we use an XPathDocument here to remove the check of the DTD present in the XML
        Dim Settings As New XmlReaderSettings()
        ' With DTD processing ignored and no resolver, a DOCTYPE in the answer neither fails the
        ' load nor fetches anything.
        Settings.DtdProcessing = DtdProcessing.Ignore
        Settings.XmlResolver = Nothing

        Dim XmlDoc As New System.Xml.XPath.XPathDocument(XmlReader.Create(file, Settings))

        Dim nav As System.Xml.XPath.XPathNavigator = XmlDoc.CreateNavigator()
        ' Iterators to apply our XPath selections
        Dim it As System.Xml.XPath.XPathNodeIterator

        ' Sélection du Noeud Résultat et on boucle sur tous les résultats
        it = nav.Select("/DistanceMatrixResponse/row/element")
        While it.MoveNext()
            Dim itInt As System.Xml.XPath.XPathNodeIterator
            Temps = "" : Distance = "" : strtemps = "" : strdistance = ""
            ' strtemps and strdistance take the numeric values, and Temps and Distance the display
            ' texts, which lines them up with the constructor's parameter order.
            itInt = it.Current.Select("duration/value")
            ' The variables are declared outside the loop and emptied for each element.
            If itInt.MoveNext Then : strtemps = itInt.Current.Value : End If
            itInt = it.Current.Select("duration/text")
            If itInt.MoveNext Then : Temps = itInt.Current.Value : End If

            itInt = it.Current.Select("distance/value")
            If itInt.MoveNext Then : strdistance = itInt.Current.Value : End If
            itInt = it.Current.Select("distance/text")
            If itInt.MoveNext Then : Distance = itInt.Current.Value : End If

            Dim Geo As New MyGeoDistance(mModeTransport, strtemps, strdistance, Temps, Distance)
            itInt = it.Current.Select("status")
            ' An element whose status is not OK is still added, but with IsFound False, so
            ' BestPosition skips it; an element with no status node stays found.
            If itInt.MoveNext AndAlso itInt.Current.Value <> "OK" Then Geo.IsFound = False
            A.Add(Geo)
        End While
        Finally
            file.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Builds URL2 from API2, the origins, the destinations, the mode and the fixed language and
    ''' sensor parameters. For two postal codes and cities, it ends as
    ''' "...xml?origins=75002,PARIS,FRANCE&amp;destinations=69001,LYON,FRANCE&amp;mode=driving&amp;language=fr-FR&amp;sensor=false".
    ''' </summary>
    Private Sub SetURL(ByVal Ville1 As String, ByVal Adresse1 As String _
                           , ByVal ZipState1 As String _
                           , ByVal CodePostal1 As String _
                           , ByVal Ville2 As String _
                           , ByVal Adresse2 As String _
                           , ByVal ZipState2 As String _
                           , ByVal CodePostal2 As String _
                           , ByVal mode As MyGeoDistance.ModeTransport)
        URL2 = API2
        Dim Ajoute As Boolean = False
        URL2 = URL2 + ori + GetStringAdresse(Ville1, Adresse1, ZipState1, CodePostal1)
        URL2 = URL2 + dest + GetStringAdresse(Ville2, Adresse2, ZipState2, CodePostal2)
        URL2 = URL2 + modetransp + GetModeTransport(mode)
        URL2 = URL2 + paramsSup
        Ajoute = True

    End Sub
    ''' <summary>
    ''' Example: "12, Rue de l'Église" becomes "12  rue de l'eglise" after lower-casing and the
    ''' comma and accent replacement. Collapsing double spaces then gives "12 rue de l'eglise", and
    ''' the result is "12+rue+de+l'eglise".
    ''' </summary>
    Private Function FormatteAdresse(ByVal Adresse As String) As String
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

        ' Replace is repeated until no double space is left, since one pass turns three spaces
        ' into two.
        While Temp.IndexOf("  ") > 0
            Temp = Temp.Replace("  ", " ")
        End While
        Temp = Temp.Trim()
        Temp = Temp.Replace(" ", "+")
        Return Temp
    End Function
    ''' <summary>
    ''' The name is padded with spaces so that word patterns such as " st " and " ss " also match at
    ''' its start and end. Example: "St-Denis" becomes " st denis ", then " saint denis ", and
    ''' finally "SAINT+DENIS".
    ''' </summary>
    Private Function FormatteCommune(ByVal Commune As String) As String
        Dim Temp As String = " " + Commune + " "
        Temp = Temp.ToLower
        Temp = Temp.Replace("-", " ")
        Temp = Temp.Replace("'", " ")
        Temp = Temp.Replace("`", " ")
        Temp = Temp.Replace("/", " sur ")
        Temp = Temp.Replace(" ss ", " sous ")
        Temp = Temp.Replace(" st ", " saint ")
        ' A second pass catches an occurrence that shares its leading space with the previous one,
        ' as in " st st ", since Replace does not overlap matches.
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
        ' An article in brackets at the end moves to the front. "Isle-Adam (L')" gives " isle adam
        ' (l ) " once the hyphen and apostrophe are spaces, then "l  isle adam". After collapsing,
        ' upper-casing and trimming, it becomes "L+ISLE+ADAM".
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
        ' Brackets at the start lose only the brackets: " (le) mans " becomes "le mans ".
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
    ''' <summary> Chercher le temps de parcours entre deux positions </summary>
    Public Sub ChercheTempsParcours(ByVal Ville1 As String, ByVal Adresse1 As String _
                                    , ByVal ZipState1 As String _
                                    , ByVal CodePostal1 As String _
                                    , ByVal Ville2 As String _
                                    , ByVal Adresse2 As String _
                                    , ByVal ZipState2 As String _
                                    , ByVal CodePostal2 As String _
                                    , ByVal mode As MyGeoDistance.ModeTransport)
        ' The list is cleared before the download, so a failed search leaves Count at 0 and
        ' BestPosition Nothing. An empty or Nothing ZipState becomes "France", because VB compares
        ' Nothing equal to "".
        Me.mModeTransport = mode
        If ZipState1 = "" Then ZipState1 = "France"
        If ZipState2 = "" Then ZipState2 = "France"

        A.Clear()
        SetURL(Ville1, Adresse1, ZipState1, CodePostal1 _
                    , Ville2, Adresse2, ZipState2, CodePostal2 _
                    , mode)
        Dim XMLFile As String
        XMLFile = Fonctions.RenvoiFichier("TEMP.Geodistance", ".xml", False)

        ' A file left from an earlier search is deleted first, so the existence test after the
        ' download only sees an answer to this request.
        If System.IO.File.Exists(XMLFile) Then
            System.IO.File.Delete(XMLFile)
        End If
        MyTelechargement.DownloadFileSansMessage(URL2, XMLFile)

        If System.IO.File.Exists(XMLFile) Then
            SetXML(XMLFile)
        End If

    End Sub
End Class
