' Builds a matrix of distances and times between a list of start points and a list of destinations
' by downloading replies from a routing service in batches. GetInstance returns the concrete
' subclass with its key and code taken from configuration. ChercheMatrix then fills ListeStart
' with each batch and calls the subclass's SetURL to build mURL from ListeStart, ListeDestination,
' ApiKey and ApiCode. It downloads the reply to a temporary XML file and hands it to SetXML, which
' appends entries to DistanceMatrix. IsOK tells whether every batch left a reply file.
Imports Selrazo.Parseur.GeoProjections

Public MustInherit Class MyNetRouteMatrixFactory
    Public mURL As String
    Public mAPI As TypeGeocodeAPI = TypeGeocodeAPI.HERE

    Private mApiKey As String
    Private mApiCode As String

    Private mListeStart As New MyTriPointArray
    Private mListeDestination As New MyTriPointArray

    Private mIsOk As Boolean = True
    Private mResult As New Tsp.DistanceMatrixResults

    Public IsProxy As Boolean
    Public IsProxyFailed As Boolean
    Private xpathDoc As System.Xml.XPath.XPathDocument
    Public MustOverride Sub SetXML(ByVal Path As String)
    Protected MustOverride Sub SetURL()
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Both branches, including Case Else, return the same subclass with the same configured key
    ''' and code, so every enum value gives identical behaviour.
    ''' </summary>
    Public Shared Function GetInstance(ByVal t As MyNetRouteMatrixFactory.TypeGeocodeAPI) As MyNetRouteMatrixFactory
        Select Case t
            Case TypeGeocodeAPI.HERE
                Dim lRetour As New MyNetRouteMatrixHere
                lRetour.ApiKey = Config.Déclarations.CONFIG.CARTE.HereApiID
                lRetour.ApiCode = Config.Déclarations.CONFIG.CARTE.HereApiCode
                Return lRetour
            Case Else
                Dim lRetour As New MyNetRouteMatrixHere
                lRetour.ApiKey = Config.Déclarations.CONFIG.CARTE.HereApiID
                lRetour.ApiCode = Config.Déclarations.CONFIG.CARTE.HereApiCode
                Return lRetour
        End Select
    End Function

#Region "Propriétés"

    Public Property DistanceMatrix() As Tsp.DistanceMatrixResults
        Get
            Return mResult
        End Get
        Set(ByVal value As Tsp.DistanceMatrixResults)
            mResult = value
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

    Public Property ListeStart() As MyTriPointArray
        Get
            Return mListeStart
        End Get
        Set(ByVal value As MyTriPointArray)
            mListeStart = value
        End Set
    End Property
    Public Property ListeDestination() As MyTriPointArray
        Get
            Return mListeDestination
        End Get
        Set(ByVal value As MyTriPointArray)
            mListeDestination = value
        End Set
    End Property

    Public Enum TypeGeocodeAPI
        GOOGLE = 1
        MAPQUEST = 2
        YAHOO = 3
        BING = 4
        HERE = 5
    End Enum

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
    Friend Property URL As String
        Get
            Return mURL
        End Get
        Set(ByVal value As String)
            mURL = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Resets the result and the OK flag, then sends the start points in batches of up to 15 and
    ''' the full destination list with each batch. For 32 starts, the batches cover indexes 0–14,
    ''' 15–29 and 30–31, and their results accumulate in DistanceMatrix.
    ''' </summary>
    Public Sub ChercheMatrix(ByVal lStart As MyTriPointArray, ByVal ListeDestination As MyTriPointArray)
        mResult = New Tsp.DistanceMatrixResults
        mIsOk = True
        mListeDestination = ListeDestination
        ' More than 100 destinations are rejected before any request is sent.
        If mListeDestination.Count > 100 Then Throw New InvalidCastException("Vous ne pouvez utiliser plus de 100 points")
        '-------------------------------------
        Dim lCompteurMax = 15
        Dim i As Integer = 0

        While i < lStart.Count

            'Création de la liste
            '--------------------------
            mListeStart.Clear()

            For k = i To Math.Min(lStart.Count - 1, i + lCompteurMax - 1)
                mListeStart.Add(lStart(k))
            Next

            ' SetURL reads mListeStart, so it must run after the batch has been filled.
            SetURL()
            ' Any old file at this path is removed first, so a file found after the download can
            ' only come from this request. An exception from the download is ignored and shows
            ' only as a missing file.
            Dim f As String = Config.Fonctions.GetFreeFile("TEMP", "RouteMatrixlonglat", ".xml")
            If IO.File.Exists(f) Then
                IO.File.Delete(f)
            End If
            Try
                Config.MyTelechargement.DownloadFileSansMessage(mURL, f)
            Catch ex As Exception

            End Try

            If IO.File.Exists(f) Then
                ' n marks where this batch's entries begin, so only they get their start index
                ' shifted; for example, index 3 in the batch starting at i = 15 becomes 18.
                Dim n As Integer = mResult.Count
                SetXML(f)
                ' The service numbers the start points of each batch from 0.
                For k = n To mResult.Count - 1 : mResult(k).StartID += i : Next
            End If

            ' IsOK becomes false as soon as any batch fails, and stays false for this call.
            If IO.File.Exists(f) Then
                IO.File.Delete(f)
            Else
                mIsOk = False
            End If
            i += lCompteurMax
        End While
    End Sub

End Class
