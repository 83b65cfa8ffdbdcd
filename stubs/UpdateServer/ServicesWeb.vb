' Stand-in for the web geocoding, routing, distance, isoline and elevation services that the geocoding part
' calls (maps.googleapis.com, open.mapquestapi.com, geocoder.api.here.com, legacy.route.cit.api.here.com,
' isoline.route.api.here.com, route.st.nlp.nokia.com). It answers in the XML the program reads: places are
' looked up by postcode or name in the town list Villes.txt, distances are great-circle distances, a route is
' the straight line between its ends driven at 80 km/h, an isoline is the circle reached, and every height is
' 0 (no terrain model). Distances are in metres and times in seconds.
' It also stands in for the map tile servers (c.tile.openstreetmap.org, otile1/oatile1.mqcdn.com,
' tiles.virtualearth.net, 4.base/4.aerial.maps.api.here.com): every tile is blank (no renderer), one plain colour.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Text

Public Class ServicesWeb

    Private Const VITESSE As Double = 80 / 3.6 ' m/s
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

    Private Class Ville
        Public CP As String
        Public Nom As String
        Public Longitude As Double
        Public Latitude As Double
    End Class

    Private Shared mVilles As List(Of Ville)

    Private Shared Function Villes() As List(Of Ville)
        If mVilles Is Nothing Then
            Dim L As New List(Of Ville)
            Using Lecteur As New StreamReader(GetType(ServicesWeb).Assembly.GetManifestResourceStream("Villes.txt"), Encoding.UTF8)
                Lecteur.ReadLine()
                While Not Lecteur.EndOfStream
                    Dim C() As String = Lecteur.ReadLine().Split(";"c)
                    If C.Length < 6 Then Continue While
                    L.Add(New Ville With {.CP = C(1), .Nom = Normalise(C(2)),
                                          .Longitude = Double.Parse(C(4), Inv), .Latitude = Double.Parse(C(5), Inv)})
                End While
            End Using
            mVilles = L
        End If
        Return mVilles
    End Function

    ''' <summary>
    ''' Upper case, no accents, hyphens and apostrophes as spaces: "Saint-Étienne" gives "SAINT ETIENNE".
    ''' </summary>
    Private Shared Function Normalise(ByVal S As String) As String
        Dim B As New StringBuilder
        For Each Car As Char In S.Normalize(NormalizationForm.FormD)
            If CharUnicodeInfo.GetUnicodeCategory(Car) = UnicodeCategory.NonSpacingMark Then Continue For
            B.Append(If(Car = "-"c OrElse Car = "'"c, " "c, Char.ToUpperInvariant(Car)))
        Next
        Return String.Join(" ", B.ToString.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    ''' <summary>
    ''' A place written as comma-separated parts (street, postcode, town, country): the town whose name is one
    ''' of the parts, the one with the postcode given if several; else the town of that postcode.
    ''' </summary>
    Private Shared Function Cherche(ByVal Texte As String) As Ville
        Dim CP As Integer = -1
        Dim Noms As New List(Of String)
        For Each Partie As String In Texte.Split(","c)
            Dim P As String = Partie.Trim
            Dim N As Integer
            If P.Length >= 4 AndAlso P.Length <= 5 AndAlso Integer.TryParse(P, N) Then CP = N Else Noms.Add(Normalise(P))
        Next
        Dim Trouves As List(Of Ville) = Villes.FindAll(Function(V) Noms.Contains(V.Nom))
        If Trouves.Count = 0 Then Trouves = Villes.FindAll(Function(V) CInt(V.CP) = CP)
        If Trouves.Count = 0 Then Return Nothing
        Return If(Trouves.Find(Function(V) CInt(V.CP) = CP), Trouves(0))
    End Function

    Private Shared Function Distance(ByVal Lat1 As Double, ByVal Lon1 As Double, ByVal Lat2 As Double, ByVal Lon2 As Double) As Double
        Dim R As Double = Math.PI / 180
        Dim H As Double = Math.Sin((Lat2 - Lat1) * R / 2) ^ 2 + Math.Cos(Lat1 * R) * Math.Cos(Lat2 * R) * Math.Sin((Lon2 - Lon1) * R / 2) ^ 2
        Return 2 * 6371000 * Math.Asin(Math.Sqrt(H))
    End Function

    ''' <summary>
    ''' "lat,lon", with or without the "geo!" prefix.
    ''' </summary>
    Private Shared Function Point(ByVal Texte As String) As Double()
        Dim C() As String = Texte.Replace("geo!", "").Split(","c)
        Return New Double() {Double.Parse(C(0), Inv), Double.Parse(C(1), Inv)}
    End Function

    Private Shared Function Nb(ByVal D As Double) As String
        Return D.ToString("0.######", Inv)
    End Function

    Private Shared Function Entier(ByVal D As Double) As String
        Return Math.Round(D).ToString("0", Inv)
    End Function

    ''' <summary>
    ''' Answers a request for one of the services and returns True; False for any other path.
    ''' </summary>
    Public Shared Function Repond(ByVal Requete As HttpListenerRequest, ByVal Reponse As HttpListenerResponse) As Boolean
        Dim Hote As String = Requete.Url.Host
        If Hote.EndsWith(".tile.openstreetmap.org") OrElse Hote.EndsWith(".mqcdn.com") OrElse Hote = "tiles.virtualearth.net" OrElse Hote.EndsWith(".maps.api.here.com") Then
            ' A tile of 256 pixels a side, JPEG as Virtual Earth serves them, PNG for the others.
            Using Tuile As New Drawing.Bitmap(256, 256), Flux As New MemoryStream
                Using G As Drawing.Graphics = Drawing.Graphics.FromImage(Tuile)
                    G.Clear(Drawing.Color.FromArgb(224, 224, 224))
                End Using
                Tuile.Save(Flux, If(Hote = "tiles.virtualearth.net", Drawing.Imaging.ImageFormat.Jpeg, Drawing.Imaging.ImageFormat.Png))
                Reponse.ContentType = If(Hote = "tiles.virtualearth.net", "image/jpeg", "image/png")
                Reponse.ContentLength64 = Flux.Length
                Flux.WriteTo(Reponse.OutputStream)
            End Using
            Return True
        End If
        Dim Q As Specialized.NameValueCollection = Requete.QueryString
        Dim X As String
        Select Case Requete.Url.AbsolutePath
            Case "/maps/api/geocode/xml"
                X = GoogleGeocode(Q("address"))
            Case "/maps/api/distancematrix/xml"
                X = GoogleDistances(Q("origins"), Q("destinations"))
            Case "/geocoding/v1/address"
                X = MapQuestGeocode(Q("location"))
            Case "/6.2/geocode.xml"
                X = HereGeocode(Q("searchtext"))
            Case "/directions/v2/route"
                X = MapQuestRoute(Point(Q("from")), Point(Q("to")))
            Case "/routing/6.2/calculateroute.xml"
                X = HereRoute(Point(Q("waypoint0")), Point(Q("waypoint1")))
            Case "/routing/7.2/calculateisoline.xml"
                X = HereIsoline(Point(Q("start")), Double.Parse(Q("range"), Inv), Q("rangetype"))
            Case "/routing/6.2/calculatematrix.xml"
                X = HereMatrice(Q)
            Case "/elevation/v1/profile"
                X = "<elevationResponse><distanceHeightCollection><distanceHeight><distance>0</distance><height>0</height></distanceHeight></distanceHeightCollection></elevationResponse>"
            Case Else
                Return False
        End Select
        Dim Octets() As Byte = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""UTF-8""?>" & X)
        Reponse.ContentType = "text/xml; charset=UTF-8"
        Reponse.ContentLength64 = Octets.Length
        Reponse.OutputStream.Write(Octets, 0, Octets.Length)
        Return True
    End Function

    Private Shared Function GoogleGeocode(ByVal Adresse As String) As String
        Dim V As Ville = Cherche(Adresse)
        If V Is Nothing Then Return "<GeocodeResponse><status>ZERO_RESULTS</status></GeocodeResponse>"
        Return "<GeocodeResponse><status>OK</status><result><geometry><location><lat>" & Nb(V.Latitude) & "</lat><lng>" & Nb(V.Longitude) &
               "</lng></location></geometry></result></GeocodeResponse>"
    End Function

    ''' <summary>
    ''' Origins and destinations are "|"-separated places; a pair with an unknown place is NOT_FOUND.
    ''' </summary>
    Private Shared Function GoogleDistances(ByVal Origines As String, ByVal Destinations As String) As String
        Dim B As New StringBuilder("<DistanceMatrixResponse><status>OK</status>")
        For Each O As String In Origines.Split("|"c)
            B.Append("<row>")
            For Each D As String In Destinations.Split("|"c)
                Dim V1 As Ville = Cherche(O), V2 As Ville = Cherche(D)
                If V1 Is Nothing OrElse V2 Is Nothing Then
                    B.Append("<element><status>NOT_FOUND</status></element>")
                Else
                    Dim M As Double = Distance(V1.Latitude, V1.Longitude, V2.Latitude, V2.Longitude)
                    B.Append("<element><status>OK</status><duration><value>" & Entier(M / VITESSE) & "</value><text>" & Entier(M / VITESSE / 60) &
                             " min</text></duration><distance><value>" & Entier(M) & "</value><text>" & Entier(M / 1000) & " km</text></distance></element>")
                End If
            Next
            B.Append("</row>")
        Next
        Return B.Append("</DistanceMatrixResponse>").ToString
    End Function

    Private Shared Function MapQuestGeocode(ByVal Lieu As String) As String
        Dim V As Ville = Cherche(Lieu)
        Dim B As New StringBuilder("<response><results><result><locations>")
        If V IsNot Nothing Then
            B.Append("<location><postalCode>" & V.CP & "</postalCode><latLng><lat>" & Nb(V.Latitude) & "</lat><lng>" & Nb(V.Longitude) & "</lng></latLng></location>")
        End If
        Return B.Append("</locations></result></results></response>").ToString
    End Function

    Private Shared Function HereGeocode(ByVal Texte As String) As String
        Dim V As Ville = Cherche(Texte)
        Dim B As New StringBuilder("<ns2:Search xmlns:ns2=""http://www.navteq.com/lbsp/Search-Search/4""><Response><View>")
        If V IsNot Nothing Then
            B.Append("<Result><Location><DisplayPosition><Latitude>" & Nb(V.Latitude) & "</Latitude><Longitude>" & Nb(V.Longitude) & "</Longitude></DisplayPosition></Location></Result>")
        End If
        Return B.Append("</View></Response></ns2:Search>").ToString
    End Function

    ''' <summary>
    ''' The straight line from A to B in ten legs, as "lat,lon" points.
    ''' </summary>
    Private Shared Function Ligne(ByVal A() As Double, ByVal B() As Double) As List(Of Double())
        Dim L As New List(Of Double())
        For i As Integer = 0 To 10
            L.Add(New Double() {A(0) + (B(0) - A(0)) * i / 10, A(1) + (B(1) - A(1)) * i / 10})
        Next
        Return L
    End Function

    Private Shared Function MapQuestRoute(ByVal A() As Double, ByVal B() As Double) As String
        Dim M As Double = Distance(A(0), A(1), B(0), B(1))
        Dim S As New StringBuilder("<response><route><distance>" & Entier(M) & "</distance><time>" & Entier(M / VITESSE) & "</time><shape>")
        For Each P As Double() In Ligne(A, B)
            S.Append("<shapePoints><latLng><lat>" & Nb(P(0)) & "</lat><lng>" & Nb(P(1)) & "</lng></latLng></shapePoints>")
        Next
        Return S.Append("</shape></route></response>").ToString
    End Function

    Private Shared Function HereRoute(ByVal A() As Double, ByVal B() As Double) As String
        Dim M As Double = Distance(A(0), A(1), B(0), B(1))
        Dim Forme As New List(Of String)
        For Each P As Double() In Ligne(A, B)
            Forme.Add(Nb(P(0)) & "," & Nb(P(1)))
        Next
        Return "<rtcr:CalculateRoute xmlns:rtcr=""http://www.navteq.com/lbsp/Routing-CalculateRoute/4""><Response><Route><Leg><Length>" & Entier(M) &
               "</Length><TravelTime>" & Entier(M / VITESSE) & "</TravelTime></Leg><Shape>" & String.Join(" ", Forme) & "</Shape></Route></Response></rtcr:CalculateRoute>"
    End Function

    ''' <summary>
    ''' The circle of the distance given (metres) or driven in the time given (seconds), in 36 points.
    ''' </summary>
    Private Shared Function HereIsoline(ByVal C() As Double, ByVal Portee As Double, ByVal TypePortee As String) As String
        Dim Rayon As Double = If(TypePortee = "time", Portee * VITESSE, Portee) / 6371000 * 180 / Math.PI
        Dim Forme As New List(Of String)
        For i As Integer = 0 To 36
            Dim A As Double = i * Math.PI / 18
            Forme.Add(Nb(C(0) + Rayon * Math.Sin(A)) & "," & Nb(C(1) + Rayon * Math.Cos(A) / Math.Cos(C(0) * Math.PI / 180)))
        Next
        Return "<rtci:CalculateIsoline xmlns:rtci=""http://route.api.here.com/xsd/CalculateIsoline/2.6""><Response><Isoline><Component><Shape>" &
               String.Join(" ", Forme) & "</Shape></Component></Isoline></Response></rtci:CalculateIsoline>"
    End Function

    ''' <summary>
    ''' One entry for each pair start{i} x destination{j} of the query.
    ''' </summary>
    Private Shared Function HereMatrice(ByVal Q As Specialized.NameValueCollection) As String
        Dim B As New StringBuilder("<rtcm:CalculateMatrix xmlns:rtcm=""http://www.navteq.com/lbsp/Routing-CalculateMatrix/1""><Response>")
        Dim i As Integer = 0
        While Q("start" & i) IsNot Nothing
            Dim A() As Double = Point(Q("start" & i))
            Dim j As Integer = 0
            While Q("destination" & j) IsNot Nothing
                Dim D() As Double = Point(Q("destination" & j))
                Dim M As Double = Distance(A(0), A(1), D(0), D(1))
                B.Append("<MatrixEntry><StartIndex>" & i & "</StartIndex><DestinationIndex>" & j & "</DestinationIndex><Route><Summary><Distance>" &
                         Entier(M) & "</Distance><BaseTime>" & Entier(M / VITESSE) & "</BaseTime></Summary></Route></MatrixEntry>")
                j += 1
            End While
            i += 1
        End While
        Return B.Append("</Response></rtcm:CalculateMatrix>").ToString
    End Function

End Class
