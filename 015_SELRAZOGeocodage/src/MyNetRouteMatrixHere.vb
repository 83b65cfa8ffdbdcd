' Turns the current start batch and destination list into a request URL and parses the XML reply
' into distance-matrix entries. SetURL fills the placeholders of a URL template with coordinate
' parameters built by the two list helpers and with the API key and code. SetXML is then given the
' downloaded file and appends one entry per returned matrix cell to the inherited DistanceMatrix.
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

Public Class MyNetRouteMatrixHere
    Inherits MyNetRouteMatrixFactory
    ''' <summary>
    ''' SetURL replaces the #APPID#, #APPCODE#, #START# and #DESTINATION# markers; the start and
    ''' destination markers expand to whole query-string fragments.
    ''' </summary>
    Dim localURL As String = "http://route.st.nlp.nokia.com/routing/6.2/calculatematrix.xml?app_id=#APPID#&app_code=#APPCODE#&mode=fastest;car;traffic:disabled#START##DESTINATION#"
    Public Overrides Sub SetXML(ByVal Path As String)
        Dim fs As FileStream
        Dim sr As New StreamReader(Path)
        Dim fileText As String = sr.ReadToEnd
        sr.Close()

        Dim sw As New StreamWriter(Path)
        sw.Write(fileText)
        sw.Close()
        '------------------------------------

        fs = New FileStream(Path, FileMode.Open)
        Try
        Dim settings As New XmlReaderSettings()
        ' DTDs are refused and no resolver is set, so parsing fetches nothing that the file refers
        ' to outside itself.
        settings.DtdProcessing = DtdProcessing.Prohibit
        settings.XmlResolver = Nothing
        Dim xpathDoc As New XPathDocument(XmlReader.Create(fs, settings))
        Dim xpn As XPathNavigator = xpathDoc.CreateNavigator()
        Dim nsmgr As New XmlNamespaceManager(xpn.NameTable)
        nsmgr.AddNamespace("rtcm", "http://www.navteq.com/lbsp/Routing-CalculateMatrix/1")
        ' Each MatrixEntry is one start–destination pair; a missing or unparsable child value
        ' leaves that field at 0.
        Dim ni As XPathNodeIterator = xpn.Select("/rtcm:CalculateMatrix/Response/MatrixEntry", nsmgr)


        While ni.MoveNext
            Dim lResult As New Tsp.DistanceMatrixResult
            Dim ns As XPathNodeIterator = ni.Current.Select("StartIndex")
            If ns.MoveNext Then
                Integer.TryParse(ns.Current.Value, lResult.StartID)
            End If

            ns = ni.Current.Select("DestinationIndex")
            If ns.MoveNext Then
                Integer.TryParse(ns.Current.Value, lResult.DestinationID)
            End If

            ns = ni.Current.Select("Route/Summary/Distance")
            If ns.MoveNext Then

                ' TryParse uses the invariant culture, so the dot is read as the decimal separator.
                ' A value that does not parse stays 0.
                Single.TryParse(ns.Current.Value, NumberStyles.Float, CultureInfo.InvariantCulture, lResult.Distance)
            End If


            ns = ni.Current.Select("Route/Summary/BaseTime")
            If ns.MoveNext Then
                Single.TryParse(ns.Current.Value, NumberStyles.Float, CultureInfo.InvariantCulture, lResult.Temps)
            End If

            ' Positive values are rescaled, so a Distance of 2500 becomes 2.5 and a Temps of 90
            ' becomes 1.5; zero or negative values are kept as read.
            If lResult.Distance > 0 Then
                lResult.Distance = lResult.Distance / 1000
            End If
            If lResult.Temps > 0 Then
                lResult.Temps = lResult.Temps / 60
            End If
            ' Pairs with equal start and destination indexes are not stored; at this point StartID
            ' is still the index within the batch, before ChercheMatrix offsets it.
            If lResult.StartID <> lResult.DestinationID Then DistanceMatrix.Add(lResult)
        End While
        Finally
            fs.Close()
        End Try

    End Sub
    Protected Overrides Sub SetURL()
        mURL = localURL
        Dim isMetric As Boolean = False

        mURL = mURL.Replace("#START#", GetStartListeParam)
        mURL = mURL.Replace("#DESTINATION#", GetDestinationListeParam)

        mURL = mURL.Replace("#APPID#", ApiKey)
        mURL = mURL.Replace("#APPCODE#", ApiCode)
    End Sub

    ''' <summary>
    ''' Produces one &amp;startN=Y,X pair per point, numbered from 0 in list order. Commas from
    ''' culture formatting become dots, so X 2,5 and Y 48,1 give &amp;start0=48.1,2.5.
    ''' </summary>
    Private Function GetStartListeParam() As String
        Dim lretour As String = ""
        For i As Integer = 0 To ListeStart.Count - 1
            lretour &= "&start" & i.ToString & "=" & ListeStart(i).Y.ToString.Replace(",", ".") & "," & ListeStart(i).X.ToString.Replace(",", ".")
        Next
        Return lretour
    End Function
    ''' <summary>
    ''' Same format as the start list, numbered from 0 over all destinations.
    ''' </summary>
    Private Function GetDestinationListeParam() As String
        Dim lretour As String = ""
        For i As Integer = 0 To ListeDestination.Count - 1
            lretour &= "&destination" & i.ToString & "=" & ListeDestination(i).Y.ToString.Replace(",", ".") & "," & ListeDestination(i).X.ToString.Replace(",", ".")
        Next
        Return lretour
    End Function
End Class
