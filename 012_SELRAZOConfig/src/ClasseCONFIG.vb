' Holds the application's settings in one object made of six sections (general, editor, data grid,
' graph, journal and map) and moves them between memory, an XML file and .NET serialization. The
' shared Load either reads the XML file through Open, which hands the same XDocument and namespace
' to each section's Load, or, when the file is absent, fills default libraries and writes the file
' through Save, which asks each section for its XElement. Open and Save both act on the global
' CONFIG instance, so its sections must exist before either runs. SetProcOptions applies the
' options of a MyProc to the graph and map sections, reports progress through the InfoLog event
' and then saves. The nested collections keep abbreviations, macros and map functions sorted after
' every change, and store library names and paths in upper case.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Globalization
Imports System.Resources
Imports System.Text
Imports System.Reflection
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports SELRAZO.Config.Serialisation

#Region "Classe de stockage des options de l'application"
''' <summary>
''' Classe regroupant les informations sur la configuration
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Partial Public Class ClasseCONFIG
    Implements ISerializable

    ''' <summary>
    ''' Section objects. Each one writes and reads its own child element under the XML root, and
    ''' both constructors create all six, so Save and Open find every section present right after
    ''' construction. The public fields and the properties below reach the same objects.
    ''' </summary>
    Public mGraph As GraphCONFIG
    Public mJournal As JournalCONFIG
    Public mGeneral As GeneralCONFIG
    Public mEditeur As EditeurCONFIG
    Public mDonnees As DonneesCONFIG
    Public mCarte As CarteCONFIG

    ''' <summary>
    ''' Le constructeur instancie les sous classes de l'objet CONFIG
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Builds every section with its own defaults. Save and Open call GetXElement and Load on
        ' all six without a Nothing check, so every section must be set here.
        mGeneral = New GeneralCONFIG
        mEditeur = New EditeurCONFIG
        mDonnees = New DonneesCONFIG
        mGraph = New GraphCONFIG
        mJournal = New JournalCONFIG
        mCarte = New CarteCONFIG
    End Sub

    ''' <summary>
    ''' Same as the parameterless constructor except that IsModule is passed on to GeneralCONFIG;
    ''' the other five sections are built the same way.
    ''' </summary>
    Public Sub New(ByVal IsModule As Boolean)
        mGeneral = New GeneralCONFIG(IsModule)
        mEditeur = New EditeurCONFIG
        mDonnees = New DonneesCONFIG
        mGraph = New GraphCONFIG
        mJournal = New JournalCONFIG
        mCarte = New CarteCONFIG
    End Sub

    ''' <summary>
    ''' Classe de configuration générale
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GENERAL As GeneralCONFIG
        Get
            Return mGeneral
        End Get
        Set(ByVal Value As GeneralCONFIG)
            ' Replacing a section swaps the object that Save, Open and SetProcOptions use from
            ' then on. References to the old section held elsewhere are not updated and keep
            ' pointing at the previous object.
            mGeneral = Value
        End Set
    End Property

    ''' <summary>
    ''' Classe de configuration des graphiques
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property GRAPH As GraphCONFIG
        Get
            ' GestionGRAPH changes graph settings by assigning fields through this getter. It
            ' returns the mGraph object itself, so an assignment such as GRAPH.Barres = value
            ' changes mGraph directly and never goes through the setter.
            Return mGraph
        End Get
        Set(ByVal value As GraphCONFIG)

        End Set
    End Property


    ''' <summary>
    ''' Classe de configuration de l'éditeur de code des PGM
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EDITEUR As EditeurCONFIG
        Get
            Return mEditeur
        End Get
        Set(ByVal Value As EditeurCONFIG)
            mEditeur = Value
        End Set
    End Property

    ''' <summary>
    ''' Classe de configuration des visualiseur et éditeur de données
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DONNEES As DonneesCONFIG
        Get
            Return mDonnees
        End Get
        Set(ByVal Value As DonneesCONFIG)
            mDonnees = Value
        End Set
    End Property

#Region "Classe de configuration du journal"
    ''' <summary>
    ''' Classe de configuration du journal
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property JOURNAL As JournalCONFIG
        Get
            Return mJournal
        End Get
        Set(ByVal Value As JournalCONFIG)
            mJournal = Value
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Classe de configuration de la carte
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CARTE As CarteCONFIG
        Get
            Return mCarte
        End Get
        Set(ByVal Value As CarteCONFIG)
            mCarte = Value
        End Set
    End Property

    ''' <summary>
    ''' Applies every option of a configuration procedure in execution order and then writes the
    ''' whole configuration to the XML file. Start and end lines go to InfoLog listeners; the end
    ''' line holds the elapsed time formatted by FormatIntervalTemps, so a run started at 10:00:00
    ''' and ended at 10:00:02 reports two seconds. An error in any option stops the loop before
    ''' Save.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        ' Captured before any option runs, so the closing note measures the whole loop plus the
        ' Save call.
        Dim timeStart As DateTime = Now
        Dim T As TimeSpan
        ' The blank lines only space the entry out in the log. The NOTE prefix followed by a tab
        ' uses the same layout as the ERREUR and ATTENTION messages built by the two nested
        ' exception classes.
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc CONFIG, " & timeStart.ToLongDateString & " " & timeStart.ToLongTimeString)
        onInfoLog("")
        ' Positions run from 1 to GetNbLignesMultipleExecution inclusive, and each is passed to
        ' GetItemByExecutionOrder to get the option at that position. A count of 0 skips the loop
        ' and goes straight to Save.
        For i As Integer = 1 To P.GetNbLignesMultipleExecution
            Dim Op As MyOption = P.GetItemByExecutionOrder(i)
            ' Each option has three outcomes: an error stops the whole procedure, a warning is
            ' logged and the loop moves on, and any other exception also stops it.
            Try
                ExecuteOption(Op)
            Catch ex As MyErreurException
                ' An error is rethrown as InvalidCastException carrying the already formatted
                ' message, so callers deal with a single exception type. The remaining options are
                ' not applied and Save is not reached, so the file keeps its old content even
                ' though earlier options have already changed the objects in memory.
                Throw New InvalidCastException(ex.Message)
            Catch msgA As MyAttentionException
                ' Warning messages already carry their ATTENTION prefix and the option name, so
                ' they are logged as they are and the next option runs.
                onInfoLog(msgA.Message)
            Catch ex As Exception
                ' Any other failure, for example from the argument lookups, is converted the same
                ' way. The message is kept, but the original exception type and stack trace are
                ' lost to the caller.
                Throw New InvalidCastException(ex.Message)
            End Try
        Next
        ' Runs once, and only after every option succeeded. Save is shared and writes the global
        ' CONFIG rather than Me, so these changes are stored only when Me is that global instance.
        Save()
        T = DateTime.Now.Subtract(timeStart)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc CONFIG, le traitement a pris : " & FormatIntervalTemps(T))
        onInfoLog("")
    End Sub
    ''' <summary>
    ''' Refuses an option whose IsInit is False by raising a MyErreurException that quotes the
    ''' option name as NomAvecCasse, then routes on the prefix of Nom. Names that start with neither
    ''' GRAPH nor CARTE are accepted and change nothing.
    ''' </summary>
    Private Sub ExecuteOption(ByVal Op As MyOption)
        If Op.IsInit = False Then Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
        ' StartsWith is case-sensitive here, so a name must begin with exactly GRAPH or CARTE in
        ' capitals to be routed.
        If Op.Nom.StartsWith("GRAPH") Then
            GestionGRAPH(Op)
        ElseIf Op.Nom.StartsWith("CARTE") Then
            GestionCARTE(Op)
        End If
    End Sub
    ''' <summary>
    ''' Copies each graph argument of the option onto the matching GRAPH field, one argument per
    ''' field. Argument names do not always equal field names: CERCLES feeds Cercle, PUCES feeds
    ''' Puce, LABELS feeds Label, LABELSAXE feeds LabelAxe and TITRES feeds LabelTitre. Each
    ''' GetString call receives the field's present value as its default.
    ''' </summary>
    Private Sub GestionGRAPH(ByVal Op As MyOption)
        ' SCHEMA sets the default colour scheme for charts here; the same argument name in
        ' GestionCARTE sets the map scheme instead, because routing is done on the option name and
        ' not on the argument.
        GRAPH.SchemaDefaut = Op.Args("SCHEMA").GetString(GRAPH.SchemaDefaut)
        GRAPH.BackArrierePlan = Op.Args("ARRIEREPLAN").GetString(GRAPH.BackArrierePlan)
        GRAPH.Barres = Op.Args("BARRES").GetString(GRAPH.Barres)
        GRAPH.Pie = Op.Args("PIE").GetString(GRAPH.Pie)
        GRAPH.Slice = Op.Args("SLICE").GetString(GRAPH.Slice)
        GRAPH.Cadre = Op.Args("CADRE").GetString(GRAPH.Cadre)
        GRAPH.Cercle = Op.Args("CERCLES").GetString(GRAPH.Cercle)
        GRAPH.Spline = Op.Args("SPLINE").GetString(GRAPH.Spline)
        GRAPH.Ligne = Op.Args("LIGNE").GetString(GRAPH.Ligne)
        GRAPH.Puce = Op.Args("PUCES").GetString(GRAPH.Puce)
        GRAPH.Radar = Op.Args("RADAR").GetString(GRAPH.Radar)
        GRAPH.Point = Op.Args("POINT").GetString(GRAPH.Point)
        GRAPH.Densite = Op.Args("DENSITE").GetString(GRAPH.Densite)
        GRAPH.Noyau = Op.Args("NOYAU").GetString(GRAPH.Noyau)
        GRAPH.Repartition = Op.Args("REPARTITION").GetString(GRAPH.Repartition)
        GRAPH.Axe = Op.Args("AXE").GetString(GRAPH.Axe)
        GRAPH.Courbe = Op.Args("COURBE").GetString(GRAPH.Courbe)
        GRAPH.HRef = Op.Args("HREF").GetString(GRAPH.HRef)
        GRAPH.Label = Op.Args("LABELS").GetString(GRAPH.Label)
        GRAPH.LabelAxe = Op.Args("LABELSAXE").GetString(GRAPH.LabelAxe)
        GRAPH.LabelTitre = Op.Args("TITRES").GetString(GRAPH.LabelTitre)
    End Sub

    ''' <summary>
    ''' Updates map defaults from a CARTE option. The base map is checked first, and only when
    ''' FONDCARTE was supplied: the name is resolved to a .msh path and must exist on disk.
    ''' Otherwise a MyErreurException naming the option is raised, which SetProcOptions turns into a
    ''' stop of the whole procedure before Save.
    ''' </summary>
    Private Sub GestionCARTE(ByVal Op As MyOption)
        If Op.Args("FONDCARTE").IsInit Then
            ' RenvoiFichier turns the library-prefixed name given by the user into a file path
            ' with the .msh extension, and that path is what File.Exists tests.
            Dim FIC As String = RenvoiFichier(Op.Args("FONDCARTE").GetString(""), ".msh")
            If File.Exists(FIC) = False Then
                Throw New MyErreurException("Le fond de carte " & Op.Args("FONDCARTE").GetString("") & " n'existe pas.", Op)
            End If
            ' Stores the name as the user wrote it, not the resolved path, so GetDefautFondDeCarte
            ' resolves it again every time it is asked for the file.
            CARTE.FondCarteDefaut = Op.Args("FONDCARTE").GetString(CARTE.FondCarteDefaut)
        End If
        ' The remaining arguments follow the same pattern as in GestionGRAPH, with the current
        ' value passed as the default. Some names differ from the fields: CADRE feeds BackCadre,
        ' MISSING feeds BackMissing, RAPPORT feeds BackRapport and SELECTIONZONE feeds
        ' SelectionBack.
        CARTE.Etiquette = Op.Args("ETIQUETTE").GetString(CARTE.Etiquette)
        CARTE.Legende = Op.Args("LEGENDE").GetString(CARTE.Legende)
        CARTE.BackArrierePlan = Op.Args("ARRIEREPLAN").GetString(CARTE.BackArrierePlan)
        CARTE.BackCadre = Op.Args("CADRE").GetString(CARTE.BackCadre)
        CARTE.BackMissing = Op.Args("MISSING").GetString(CARTE.BackMissing)
        CARTE.BackRapport = Op.Args("RAPPORT").GetString(CARTE.BackRapport)
        CARTE.SchemaCouleurDefaut = Op.Args("SCHEMA").GetString(CARTE.SchemaCouleurDefaut)
        CARTE.DefautZone = Op.Args("DEFAUTZONE").GetString(CARTE.DefautZone)
        CARTE.DefautPolygone = Op.Args("DEFAUTPOLYGONE").GetString(CARTE.DefautPolygone)
        CARTE.DefautPuce = Op.Args("DEFAUTPUCE").GetString(CARTE.DefautPuce)
        CARTE.DefautBord = Op.Args("DEFAUTBORD").GetString(CARTE.DefautBord)
        CARTE.SelectionBack = Op.Args("SELECTIONZONE").GetString(CARTE.SelectionBack)
        CARTE.SelectionPuce = Op.Args("SELECTIONPUCE").GetString(CARTE.SelectionPuce)
        CARTE.SelectionBord = Op.Args("SELECTIONBORD").GetString(CARTE.SelectionBord)
        CARTE.SurvolBack = Op.Args("SURVOLBACK").GetString(CARTE.SurvolBack)
        CARTE.SurvolPuce = Op.Args("SURVOLPUCE").GetString(CARTE.SurvolPuce)
        CARTE.SurvolBord = Op.Args("SURVOLBORD").GetString(CARTE.SurvolBord)
    End Sub

    ''' <summary>
    ''' Raised for every log line produced by SetProcOptions. When no handler is attached,
    ''' RaiseEvent does nothing and the messages are dropped.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)

    ''' <summary>
    ''' An event can only be raised from inside its declaring class, so this Protected wrapper gives
    ''' derived types a way to raise InfoLog.
    ''' </summary>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub


#Region "Fonction statiques de chargement et de sauvegarde"

    ''' <summary>
    ''' Fonction statique de chargement de l'objet CONFIG
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub Load()
        ' Every exception is swallowed, so a malformed or incomplete file leaves some sections
        ' loaded and the others at their defaults without any message. Open reads the sections in
        ' the order General, Carte, Graph, Donnees, Journal, Editeur and stops at the first one
        ' that throws.
        Try
            ' When the file exists it is read. Otherwise the defaults are completed and written at
            ' once, so the next start takes the Open branch.
            If File.Exists(AppRacine & "\Cynorel.Config.xml") Then
                Open()
            Else
                ' An empty library collection receives the standard folders and entries, which
                ' also creates the folders on disk; a collection that already has entries is kept
                ' as it is.
                If CONFIG.GENERAL.mLibs.Count = 0 Then CONFIG.GENERAL.InitialiseLibrairies()
                Save()
            End If
            ' The InternetParm strings start as Nothing in a fresh structure. These three lines
            ' turn them into empty strings. In VB, a string compared with = Nothing is also True
            ' when it is empty, so the test covers both cases.
            If CONFIG.GENERAL.mInternet.ProxyAddress = Nothing Then CONFIG.GENERAL.mInternet.ProxyAddress = ""
            If CONFIG.GENERAL.mInternet.User = Nothing Then CONFIG.GENERAL.mInternet.User = ""
            If CONFIG.GENERAL.mInternet.PassWord = Nothing Then CONFIG.GENERAL.mInternet.PassWord = ""
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the single namespace used by every element that Save writes and every Descendants or
    ''' Element lookup in the section Load methods. Changing it makes files written earlier
    ''' unreadable, because every lookup would then miss.
    ''' </summary>
    Private Shared Function GetConfigNameSpace() As XNamespace
        Dim ns As XNamespace = XNamespace.Get("http://www.cartostat.example/xmlschemas/9.1")
        Return ns
    End Function

    ''' <summary>
    ''' Builds the whole document in memory and writes it in one call, so an exception while any
    ''' section builds its XElement leaves the previous file in place. The root holds one child per
    ''' section in a fixed order: General, Carte, Graph, Donnees, Journal, Editeur.
    ''' </summary>
    Public Shared Sub Save()
        Dim ns As XNamespace = GetConfigNameSpace()
        ' The declaration asks for XML 1.0, UTF-8 and standalone yes. The declaration and a
        ' comment node come before the single Configuration root.
        Dim llist As XDeclaration = New XDeclaration("1.0", "utf-8", "yes")
        Dim gpx As XDocument
        gpx = New XDocument(llist, _
            New XComment("Configuration Cynorel"), _
            New XElement(ns + "Configuration", _
                CONFIG.GENERAL.GetXElement(ns), _
                CONFIG.CARTE.GetXElement(ns), _
                CONFIG.GRAPH.GetXElement(ns), _
                CONFIG.DONNEES.GetXElement(ns), _
                CONFIG.JOURNAL.GetXElement(ns), _
                CONFIG.EDITEUR.GetXElement(ns)))
        ' Overwrites any existing file. Save has no Try, so an IO failure such as a read-only
        ' folder reaches the caller, unlike Load which swallows everything.
        gpx.Save(AppRacine & "\Cynorel.Config.xml")
    End Sub


    ''' <summary>
    ''' Reads the file and hands the same document and namespace to each section. Each section
    ''' searches the descendants of Configuration for its own element, so the order of the sections
    ''' in the file does not matter, but an exception in one section stops the ones that follow.
    ''' </summary>
    Public Shared Sub Open()
        ' XDocument.Load throws on a missing or malformed file. Load calls Open only after
        ' checking that the file exists, and its Try catches the parse errors.
        Dim tracesXDoc As XDocument = XDocument.Load(AppRacine & "\Cynorel.Config.xml")
        Dim ns As XNamespace = GetConfigNameSpace()
        CONFIG.GENERAL.Load(tracesXDoc, ns)
        CONFIG.CARTE.Load(tracesXDoc, ns)
        CONFIG.GRAPH.Load(tracesXDoc, ns)
        CONFIG.DONNEES.Load(tracesXDoc, ns)
        CONFIG.JOURNAL.Load(tracesXDoc, ns)
        CONFIG.EDITEUR.Load(tracesXDoc, ns)
    End Sub


#End Region

#Region "Gestions Serialisation"
    ''' <summary>
    ''' Constructeur de désérialisation
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Runs the parameterless constructor first, so the six sections exist before
        ' MySerialiseur.SetValues receives Me and the stored data.
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub

    ''' <summary>
    ''' Enregistre la config pour la sérialisation
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' Writing is handed to MySerialiseur.GetValues, the counterpart of the SetValues call in
        ' the constructor above; both receive Me and a SerializationInfo.
        MySerialiseur.GetValues(Me, info)
    End Sub

#End Region

#Region "Classe de Message personnalisé"
    ''' <summary>
    ''' Intermediate record filled by the LINQ query in GeneralCONFIG.Load. It keeps the raw element
    ''' text as strings, while Proxy, Libs and SQLParms stay lazy queries that run again each time
    ''' they are counted, indexed or enumerated. Load then parses the strings into the typed fields
    ''' of GeneralCONFIG.
    ''' </summary>
    Private Class MyGeneralXMLHelper
        Public Libs As IEnumerable(Of GeneralCONFIG.MyXMLLib)
        Public Proxy As IEnumerable(Of GeneralCONFIG.InternetParm)
        Public SQLParms As IEnumerable(Of GeneralCONFIG.SQLParm)
        Public LastDirectoryVisited As String
        Public IsExplorateurVisible As String
        Public IsJournalVisible As String
        Public IsExplorateurEpingle As String
        Public IsJournalEpingle As String
        Public ExplorateurWidth As String
        Public JournalHeight As String
        Public IsCarteVisible As String
        Public IsPGMVisible As String
        Public IsGraphiqueVisible As String
        Public IsDonneesVisible As String
        Public EncodageSELRAZO As String
        Public Culture As String
        ''' <summary>
        ''' Unlike the neighbouring flags, this field and IsAfficheLicence are Boolean. The element
        ''' text is therefore converted by VB's implicit string-to-Boolean conversion while the
        ''' query runs, and text that conversion rejects throws there, before Load's TryParse ever
        ''' sees it.
        ''' </summary>
        Public IsMessageMAJ As Boolean
        Public AutoExeFile As String
        Public IsAfficheLicence As Boolean
    End Class

    ''' <summary>
    ''' Raw strings read from the Editeur element. Colours, the font and the FontCONFIG styles are
    ''' decoded later by the MyXML readers in EditeurCONFIG.Load.
    ''' </summary>
    Private Class MyEditeurXMLHelper
        Public BackColor As String
        Public ColCode As String
        Public ColLogique As String
        Public ColMath As String
        Public ColOp As String
        Public ColOper As String
        Public ColTabProc As String
        Public ColProcédure As String
        Public ColNORMALE As String
        Public ColChaine As String
        Public ColCommentaires As String
        Public ColMacro As String
        Public ColMacroFonc As String
        Public NumBack As String
        Public NumSel As String
        Public NumNormal As String
        Public IsNum As String
        Public Font As String
    End Class

    ''' <summary>
    ''' Four string slots shared by two map groups. For Bounds they hold left, top, width and
    ''' height. For LL they hold Longitude1 in X, Longitude2 in Y, Latitude1 in Width and Latitude2
    ''' in Height.
    ''' </summary>
    Public Class MyCarteBoundsXMLHelper
        Public Property X As String
        Public Property Y As String
        Public Property Width As String
        Public Property Height As String
    End Class
    ''' <summary>
    ''' Text of the Size group: X holds the frame width and Y its height.
    ''' </summary>
    Public Class MyCarteSizeXMLHelper
        Public Property X As String
        Public Property Y As String
    End Class


    ''' <summary>
    ''' Scheme names as read from the Schemas group. SchemaReseau and SchemaFlux go to
    ''' SchemaCouleurDefautReseaux and SchemaCouleurDefautFlux.
    ''' </summary>
    Private Class MyCarteSchemaXMLHelper
        Public SchemaCouleur As String
        Public SchemaPuce As String
        Public SchemaReseau As String
        Public SchemaFlux As String
    End Class
    ''' <summary>
    ''' Text of the Defaut group. Manquant and TexteManquant go to BackMissing and mAPTEXTManquant,
    ''' ArrierePlan and Cadre go to BackArrierePlan and BackCadre, and Rapport goes to BackRapport.
    ''' </summary>
    Private Class MyCarteDefautXMLHelper
        Public DefautZone As String
        Public DefautPolygone As String
        Public DefautBord As String
        Public DefautPuce As String
        Public ArrierePlan As String
        Public Cadre As String
        Public Legende As String
        Public Etiquette As String
        Public Rapport As String
        Public Manquant As String
        Public TexteManquant As String
        Public Fiches As String
    End Class
    Private Class MyCarteSelectionXMLHelper
        Public SelectionBack As String
        Public SelectionPuce As String
        Public SelectionBord As String
        Public SurvolBack As String
        Public SurvolBord As String
        Public SurvolPuce As String
    End Class
    ''' <summary>
    ''' Text of the Fond group. The two Is flags stay strings until CarteCONFIG.Load parses them
    ''' with Boolean.TryParse.
    ''' </summary>
    Private Class MyCarteFondXMLHelper
        Public FondCarte As String
        Public OpenRaster As String
        Public IsRaster As String
        Public IsFond As String
    End Class
    ''' <summary>
    ''' One record per Carte element found. Each property is a lazy query over that element's own
    ''' children; CarteCONFIG.Load uses only the first item of each and skips any sequence that is
    ''' empty.
    ''' </summary>
    Private Class MyCarteXMLHelper
        Public Fond As IEnumerable(Of MyCarteFondXMLHelper)
        Public Selections As IEnumerable(Of MyCarteSelectionXMLHelper)
        Public Defauts As IEnumerable(Of MyCarteDefautXMLHelper)
        Public Schemas As IEnumerable(Of MyCarteSchemaXMLHelper)
        Public Bounds As IEnumerable(Of MyCarteBoundsXMLHelper)
        Public LL As IEnumerable(Of MyCarteBoundsXMLHelper)
        Public Size As IEnumerable(Of MyCarteSizeXMLHelper)
    End Class


    ''' <summary>
    ''' Raw text of the Journal element, decoded by the MyXML readers in JournalCONFIG.Load.
    ''' </summary>
    Private Class MyJournalXMLHelper
        Public BackColor As String
        Public ColNOTE As String
        Public ColERREUR As String
        Public ColATTENTION As String
        Public ColNORMALE As String
        Public Font As String
        Public NumBack As String
        Public NumSel As String
        Public NumNormal As String
        Public IsNum As String
        Public IsDock As String
    End Class

    ''' <summary>
    ''' Raw text of the Donnees element. F carries the Police element, and IsObs carries the value
    ''' behind DonneesCONFIG.IsNumber.
    ''' </summary>
    Private Class MyDonneesXMLHelper
        Public F As String
        Public Degrade11 As String
        Public Degrade12 As String
        Public Degrade21 As String
        Public Degrade22 As String
        Public DegradeObs1 As String
        Public DegradeObs2 As String
        Public TextColorSel As String
        Public TextColor As String
        Public TextObsColor As String
        Public BordSel As String
        Public Bord As String
        Public TitreColor As String
        Public TitreColorSel As String
        Public TitreDegrade1 As String
        Public TitreDegrade2 As String
        Public TitreBordSel As String
        Public TitreBord As String
        Public IsObs As String
        Public IsLabel As String
        Public MaxWidth As String
    End Class
#End Region

#Region "Classes d'erreurs"
    ''' <summary>
    ''' Marks a fatal problem with an option. SetProcOptions turns it into an InvalidCastException
    ''' and stops applying the remaining options.
    ''' </summary>
    Private Class MyErreurException
        Inherits Exception

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            ' Builds a two-line message where each line starts with ERREUR and a tab. The first
            ' line names the option and says processing stops; the second carries the detail. For
            ' a missing base map given in a CARTE option, the second line holds the sentence built
            ' in GestionCARTE with the map name the user typed.
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
    ''' <summary>
    ''' Marks a non-fatal problem. SetProcOptions logs its message and goes on with the next option.
    ''' </summary>
    Private Class MyAttentionException
        Inherits Exception

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            ' Same two-line layout as the error class, with ATTENTION prefixes and a first line
            ' saying processing continues.
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class
#End Region

#Region "Classe de configuration Générale"

    ''' <summary>
    ''' Classe de configuration générale
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Partial Public Class GeneralCONFIG
        Implements ISerializable

        ''' TYPES DEPUIS LA VERSION 9.1
        ''' 
        ''' Structure de connexion à une base de donnée.
        ''' <remarks></remarks>
        <Serializable()> _
        Public Structure SQLParm
            ''' <summary>
            ''' Database connection settings. The ConnexionString, Server, Provider, Base, User and
            ''' PassWord properties of GeneralCONFIG each read or write one member of the mSQLParms
            ''' field.
            ''' </summary>
            Public User As String
            Public Base As String
            Public Server As String
            Public Pwd As String
            Public Provider As String
            Public ConnexionString As String
        End Structure

        ''' <summary>
        ''' Définit la structure d'échange avec le serveur web pour mise à jour.
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()> _
        Public Structure InternetParm
            ''' <summary>
            ''' Proxy settings. Only User, ProxyAddress and PassWord go into the XML Proxy element
            ''' and come back from it, so Port and IsMAJDisponible keep their structure defaults
            ''' after an XML round trip.
            ''' </summary>
            Public User As String
            Public ProxyAddress As String
            Public PassWord As String
            Public Port As Integer
            Public IsMAJDisponible As Boolean
        End Structure

        ''' <summary>
        ''' Neither GetXElement nor Load touches this value, so an XML round trip leaves it at its
        ''' initial 91.
        ''' </summary>
        Public mVersion As Integer = 91
        ''' <summary>
        ''' Version de la configuration sauvegardée
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property Version As Integer
            Get
                Return mVersion
            End Get
            Set(ByVal Value As Integer)
                mVersion = Value
            End Set
        End Property
        ''' <summary>
        ''' Définition de la culture
        ''' </summary>
        ''' <remarks></remarks>
        Public Culture As String = "fr-FR"

        ''' <summary>
        ''' Sauvegarde du caratère décimal
        ''' </summary>
        ''' <remarks></remarks>
        Public SeparateurDecimal As String = System.Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
        ''' <summary>
        ''' Saved as integer text and read back with Integer.TryParse, so text that is not an
        ''' integer comes back as 0.
        ''' </summary>
        Public EncodageSELRAZO As Integer = 0

        ''' <summary>
        ''' Tableau des procédures utilisées dans le programme principal
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public mProcs As MyProcs = New MyProcs

        ''' <summary>
        ''' Collection des librairies de l'application
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public mLibs As ClasseLibs = New ClasseLibs()

        ''' <summary>
        ''' Classe de gestion des bases de données MSSQL ou Access.
        ''' </summary>
        ''' <remarks></remarks>
        Public mSQLParms As SQLParm

        ''' <summary>
        ''' Classe de gestion des connexion sur serveur de MAJ
        ''' </summary>
        ''' <remarks></remarks>
        Public mInternet As InternetParm

        ''' <summary>
        ''' Chemin de l'application
        ''' </summary>
        ''' <remarks></remarks>
        ''' 
        Public mAppRacine As String = AppDomain.CurrentDomain.BaseDirectory.Substring(0, AppDomain.CurrentDomain.BaseDirectory.LastIndexOf("\"))


        Public Sub New(ByVal IsModule As Boolean)

        End Sub

        ''' <summary>
        ''' Creates the standard libraries under the application folder, then records the last
        ''' update date. If the licence lookup throws for any reason, the current time is stored
        ''' instead, so LastMaj is set whenever the library step succeeds.
        ''' </summary>
        Public Sub InitialiseLibrairies()
            ' mAppRacine is the base directory cut at its last backslash: a base directory of
            ' C:\Prog\ gives C:\Prog, so the folders below are joined with a single backslash.
            InitialiseLibrairies(mAppRacine)
            Try
                ' The date comes from MyLicenceProvider.MyLicence.GetLastMiseAJour; any exception
                ' it raises is caught just below.
                LastMaj = MyLicenceProvider.MyLicence.GetLastMiseAJour
            Catch ex As Exception
                LastMaj = Now()
            End Try
        End Sub

        ''' <summary>
        ''' Creates eleven folders through MakeLibrary and registers ten of them, leaving Temp
        ''' without a library entry. ClasseLibs.Add stores names and paths in upper case, so every
        ''' later path comparison against these entries must use upper-case text.
        ''' </summary>
        Private Sub InitialiseLibrairies(ByVal Path As String)
            MakeLibrary(Path & "\Images")
            MakeLibrary(Path & "\Journal")
            MakeLibrary(Path & "\Cartes")
            MakeLibrary(Path & "\Couleurs")
            MakeLibrary(Path & "\DonneesSources")
            MakeLibrary(Path & "\Aide")
            MakeLibrary(Path & "\Temp")
            MakeLibrary(Path & "\PGM")
            MakeLibrary(Path & "\WORK")
            MakeLibrary(Path & "\Symboles")
            MakeLibrary(Path & "\Travail")

            ''Assignation du chemin des librairies par défaut
            mLibs.Clear()
            ' The collection has just been cleared, so these ten entries replace any libraries
            ' defined before. Each Add raises AddLib for listeners.
            mLibs.Add("IMAGES", Path & "\Images")
            mLibs.Add("JOURNAL", Path & "\Journal")
            mLibs.Add("CARTES", Path & "\Cartes")
            mLibs.Add("COULEURS", Path & "\Couleurs")
            mLibs.Add("SOURCES", Path & "\DonneesSources")
            mLibs.Add("AIDE", Path & "\Aide")
            mLibs.Add("PGM", Path & "\PGM")
            mLibs.Add("WORK", Path & "\WORK")
            ' The folder was created above as Symboles while this path says SYMBOLES. Add
            ' uppercases the path anyway, so both end up as the same upper-case text.
            mLibs.Add("SYMBOLES", Path & "\SYMBOLES")
            mLibs.Add("TRAVAIL", Path & "\Travail")
            ' File dialogs start in the sources library. The value is the upper-cased path stored
            ' by Add, for example C:\PROG\DONNEESSOURCES when mAppRacine is C:\Prog.
            LastDirectoryVisited = mLibs("SOURCES")
        End Sub

        ''' <summary>
        ''' Chaîne de connexion en cas de choix de connexion de type base SQL.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property ConnexionString As String
            Get
                ' These SQL properties read and write the members of the mSQLParms field directly,
                ' so their changes persist. Reading the SQL property instead returns a copy of the
                ' structure, and changing a member of that copy leaves the stored settings as they
                ' were.
                Return mSQLParms.ConnexionString
            End Get
            Set(ByVal Value As String)
                mSQLParms.ConnexionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Serveur SQL dans le cas d'utilisation de base MSSQL
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property Server As String
            Get
                Return mSQLParms.Server
            End Get
            Set(ByVal Value As String)
                mSQLParms.Server = Value
            End Set
        End Property

        ''' <summary>
        ''' Provider ACE ou JET pour les bases Access
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property Provider As String
            Get
                Return mSQLParms.Provider
            End Get
            Set(ByVal Value As String)
                mSQLParms.Provider = Value
            End Set
        End Property

        ''' <summary>
        ''' Base de données utilisée
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property Base As String
            Get
                Return mSQLParms.Base
            End Get
            Set(ByVal Value As String)
                mSQLParms.Base = Value
            End Set
        End Property

        ''' <summary>
        ''' Nom d'utilisateur
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property User As String
            Get
                Return mSQLParms.User
            End Get
            Set(ByVal Value As String)
                mSQLParms.User = Value
            End Set
        End Property

        ''' <summary>
        ''' Mot de passe de connexion
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property PassWord As String
            Get
                Return mSQLParms.Pwd
            End Get
            Set(ByVal Value As String)
                mSQLParms.Pwd = Value
            End Set
        End Property

        ''' <summary>
        ''' Classe de configuration pour l'accés aux base de données.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property SQL As SQLParm
            Get
                Return mSQLParms
            End Get
            Set(ByVal Value As SQLParm)
                mSQLParms = Value
            End Set
        End Property

        ''' <summary>
        ''' Séparateur de décimal
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCTYPE As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer
        ''' <summary>
        ''' SetLocaleInfoA changes the decimal separator in the current Windows user's regional
        ''' settings. That affects every program run by the user, not just this one.
        ''' </summary>
        Private Declare Function SetLocaleInfo Lib "kernel32" Alias "SetLocaleInfoA" (ByVal Locale As Integer, ByVal LCTYPE As Integer, ByVal lpLCData As String) As Integer
        Private Declare Function GetUserDefaultLCID Lib "kernel32" () As Integer
        ''' <summary>
        ''' Locale item identifier passed to both API calls to select the decimal separator setting.
        ''' </summary>
        Private Const LOCALE_SDECIMAL = 14
        ''' <summary>
        ''' Reads and writes the Windows user locale through the kernel32 functions declared above,
        ''' not the culture of the running thread. Nothing is stored in this object, and
        ''' SeparateurDecimal is a separate field that this property does not update.
        ''' </summary>
        Public Property DecimalSeparator() As String
            Get
                Dim sBuff As String
                Dim SLen As Integer
                Dim nLCID As Integer

                ' The user's default locale identifier selects whose settings are read.
                nLCID = GetUserDefaultLCID()
                ' A first call with no buffer returns the size needed, including the terminating
                ' null character, so one is subtracted. For a one-character separator such as a
                ' comma, SLen becomes 1.
                SLen = GetLocaleInfo(nLCID, LOCALE_SDECIMAL, vbNullString, 0) - 1
                ' The buffer is filled with spaces to that length so the second call has room to
                ' write into it; with a Declare, a ByVal String is marshalled so the API can fill
                ' it.
                sBuff = Space(SLen)

                ' The size passed is SLen + 1 to leave room for the null terminator that the API
                ' writes.
                GetLocaleInfo(nLCID, LOCALE_SDECIMAL, sBuff, SLen + 1)
                Return sBuff
            End Get
            Set(ByVal Value As String)
                Dim S As String
                Dim N As Integer
                S = Value
                ' Writes only a real change, and only when the new value is a dot or a comma. Any
                ' other text is ignored without an error.
                If S <> DecimalSeparator Then
                    If S = "." Or S = "," Then
                        N = GetUserDefaultLCID()
                        SetLocaleInfo(N, LOCALE_SDECIMAL, Value)
                    End If
                End If

            End Set
        End Property

        ''' <summary>
        ''' Fichier de lancement automatique
        ''' </summary>
        ''' <remarks></remarks>
        Public mAutoExeFile As String = ""

        ''' <summary>
        ''' Fichier de lancement automatique
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property AutoExec() As String
            Get
                Return mAutoExeFile
            End Get
            Set(ByVal Value As String)
                mAutoExeFile = Value
            End Set
        End Property

        ''' <summary>
        ''' Collection des libraires utilisées par l'application
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Browsable(False)> _
        Public Property Libs() As ClasseLibs
            Get
                ' Assigning to the property name sets the value returned by the Get.
                Libs = mLibs
            End Get
            Set(ByVal Value As ClasseLibs)
                mLibs = Value
            End Set
        End Property

        ''' <summary>
        ''' Chemin de mise à jour
        ''' </summary>
        ''' <remarks></remarks>
        Public mPathMAJ As String = ""

        ''' <summary>
        ''' Date de dernière MAJ.
        ''' </summary>
        ''' <remarks></remarks>
        Public LastMaj As Date

        ''' <summary>
        ''' Collection des librairies standard
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()> _
        Public Class ClasseLibs
            Inherits DictionaryBase

            ''' <summary>
            ''' Evènement de nouvelle librairie
            ''' </summary>
            ''' <param name="Name"></param>
            ''' <param name="Path"></param>
            ''' <remarks></remarks>
            Public Event AddLib(ByVal Name As String, ByVal Path As String)
            ''' <summary>
            ''' Evènement de suppression de librairie
            ''' </summary>
            ''' <param name="Name"></param>
            ''' <remarks></remarks>
            Public Event RemoveLib(ByVal Name As String)
            ''' <summary>
            ''' Renvoie le path de la librairie en utilisant l'incide dans la collection
            ''' </summary>
            ''' <param name="Index"></param>
            ''' <value><para>Index : </para><para>Index de la librairie dans la collection</para></value>
            ''' <returns><para>Chemin de la librariee</para></returns>
            ''' <remarks></remarks>
            Default Public ReadOnly Property Chemin(ByVal Index As Integer) As String
                Get
                    ' Walks the keys in the dictionary's enumeration order, which for the
                    ' Hashtable behind DictionaryBase is not insertion order, and returns the path
                    ' found at the requested position. An index outside 0 to Count - 1 gives an
                    ' empty string.
                    Dim cle As String
                    ' Any exception during the walk, including an overflow of this Short counter,
                    ' is swallowed and ends in the empty-string return below.
                    Dim mIndex As Short = 0
                    Try
                        For Each cle In Dictionary.Keys
                            If mIndex = Index Then
                                Return Dictionary.Item(cle)
                            End If
                            mIndex += 1
                        Next
                    Catch ex As Exception

                    End Try
                    Return ""
                End Get
            End Property

            ''' <summary>
            ''' Renvoie le chemin de la librairie en utilisant son nom court
            ''' </summary>
            ''' <param name="Name">Clé pour accéder à la librairie dans la collection</param>
            ''' <value><para>Name : </para><para>Clé de la librairie</para></value>
            ''' <returns><para>Chemin de la libraire</para></returns>
            ''' <remarks></remarks>
            Default Public ReadOnly Property Chemin(ByVal Name As String) As String
                Get
                    ' Keys are stored in upper case, so the name is uppercased for both the
                    ' existence test and the lookup. An unknown name returns an empty string, not
                    ' Nothing.
                    If NomExist(Name.ToUpper) Then Return Dictionary.Item(Name.ToUpper)
                    Return ""
                End Get
            End Property

            ''' <summary>
            ''' Renvoie le nom de la librairie à partir de son Path.
            ''' </summary>
            ''' <param name="Path"></param>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property Nom(ByVal Path As String) As String
                Get
                    ' Both the test and the loop compare against the path in upper case, as Add
                    ' stores it. For example, c:\prog\pgm finds PGM when that library was added as
                    ' C:\Prog\PGM, but a trailing backslash would prevent the match.
                    If PathExist(Path) Then
                        Dim cle As String
                        For Each cle In Dictionary.Keys
                            If Dictionary.Item(cle) = Path.ToUpper Then Return cle
                        Next
                    End If
                    Return ""
                End Get

            End Property

            ''' <summary>
            ''' Renvoie le nom de la librairie à partir de son indice
            ''' </summary>
            ''' <param name="Index"></param>
            ''' <value></value>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public ReadOnly Property Nom(ByVal Index As Short) As String
                Get
                    ' Uses the same key enumeration as Chemin(Index), so Nom(i) and Chemin(i)
                    ' describe the same entry as long as the collection does not change between
                    ' the two calls.
                    Dim cle As String
                    Dim I As Short = 0
                    For Each cle In Dictionary.Keys
                        If I = Index Then Return cle
                        I += 1
                    Next
                    Return ""
                End Get
            End Property

            ''' <summary>
            ''' Ajoute une librairie à la collection si elle n'existe pas. Si elle existe aloirs seul le path est mis à jour.
            ''' </summary>
            ''' <param name="Name">Clé d'accès à la librairie. Ne peut être null.</param>
            ''' <param name="Path">Chemin de la librairie. Ne peut être null</param>
            ''' <remarks></remarks>
            Public Sub Add(ByVal Name As String, ByVal Path As String)
                ' When the name already exists, the entry is taken out of the dictionary and
                ' this line raises RemoveLib once. Handlers therefore see RemoveLib and then
                ' AddLib for a replaced library.
                If NomExist(Name.ToUpper) Then
                    ' Supprime la librairie si elle existait
                    Dictionary.Remove(Name.ToUpper)
                    RaiseEvent RemoveLib(Name.ToUpper)
                End If
                ' Ajout de la librairie
                Dictionary.Add(Name.ToUpper, Path.ToUpper)
                ' The name and the path are both stored in upper case, and the event carries those
                ' upper-case forms rather than the caller's spelling.
                RaiseEvent AddLib(Name.ToUpper, Path.ToUpper)
            End Sub

            ''' <summary>
            ''' Renomme une librairie en gardant son path actuel.
            ''' </summary>
            ''' <param name="OldName">Ancien nom</param>
            ''' <param name="NewName">Nouveau nom</param>
            ''' <remarks></remarks>
            Public Sub Rename(ByVal OldName As String, ByVal NewName As String)
                ' Keeps the stored path, removes the old key and adds the new one, so listeners
                ' see RemoveLib for the old name and then AddLib for the new one. An unknown old
                ' name does nothing. If NewName already exists, Add replaces that entry and raises
                ' its own RemoveLib first.
                If NomExist(OldName.ToUpper) Then
                    Dim S As String = Dictionary.Item(OldName.ToUpper)
                    Remove(OldName)
                    Add(NewName, S)
                End If
            End Sub

            ''' <summary>
            ''' Supprime une librairie par sa clé
            ''' </summary>
            ''' <param name="Name"></param>
            ''' <remarks></remarks>
            Public Sub Remove(ByVal Name As String)
                ' Uppercases the name like every other lookup and raises RemoveLib only when an
                ' entry was actually removed.
                If NomExist(Name.ToUpper) Then
                    Dictionary.Remove(Name.ToUpper)
                    RaiseEvent RemoveLib(Name.ToUpper)
                End If
            End Sub

            ''' <summary>
            ''' Vérifie si la clé existe dans la collection
            ''' </summary>
            ''' <param name="Name">Clé à tester</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function NomExist(ByVal Name As String) As Boolean
                ' Linear scan of the keys, comparing each with the name in upper case. When no key
                ' matches, the function ends without a Return and VB yields False.
                Dim cle As String
                For Each cle In Dictionary.Keys
                    If cle = Name.ToUpper Then Return True
                Next
            End Function

            ''' <summary>
            ''' Vérifie si le chemin existe
            ''' </summary>
            ''' <param name="Path"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function PathExist(ByVal Path As String) As Boolean
                ' A null or empty path is reported as absent without scanning. Otherwise each
                ' stored value is compared with the path in upper case, and reaching the end
                ' returns VB's default False.
                Dim C As String
                If Not String.IsNullOrEmpty(Path) Then
                    For Each C In Dictionary.Values
                        If C = Path.ToUpper Then Return True
                    Next
                End If
            End Function

            ''' <summary>
            ''' Renvoie le nom de la librairie à partir du Path de la librairie.
            ''' </summary>
            ''' <param name="Path"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function GetNomLibrairieFromPath(ByVal Path As String) As String
                ' Same search as Nom(Path), done in a single pass over the entries. Returns the
                ' key of the first value equal to the upper-cased path, in Hashtable order, or an
                ' empty string.
                Dim E As DictionaryEntry
                If Not String.IsNullOrEmpty(Path) Then
                    For Each E In Dictionary
                        If E.Value = Path.ToUpper Then Return E.Key
                    Next
                End If
                Return ""
            End Function

            ''' <summary>
            ''' Renvoie un chemin complet à partir d'un chemin relatif. Ex : SOURCES.TOTO -> c:\SOURCES\TOTO
            ''' </summary>
            ''' <param name="Fic">Chemin relatif du fichier</param>
            ''' <param name="Ext">Extension du fichier. Si le fichier n'a pas le bon nom avec l'extension il est modifié</param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function GetFullPath(ByVal Fic As String, ByVal Ext As String) As String
                ' Looks for a library whose name followed by a dot starts the text, then joins
                ' that library's path with the rest of the name and adds the extension when it is
                ' missing. With SOURCES at C:\PROG\DONNEESSOURCES, sources.toto and msh give
                ' C:\PROG\DONNEESSOURCES\toto.msh, and sources.toto.msh gives the same path. Text
                ' with no known prefix comes back unchanged.
                Dim E As DictionaryEntry
                For Each E In Me
                    If Fic.ToUpper.StartsWith(CStr(E.Key).ToUpper & ".") Then
                        If Not Fic.ToUpper.EndsWith("." & Ext.ToUpper) Then
                            ' Substring skips the library name and its dot, so the file part keeps
                            ' the caller's case while the library path is in upper case. Ext is
                            ' given without its dot, which is added here.
                            Return CStr(E.Value) & "\" & Fic.Substring(CStr(E.Key).Length + 1) & "." & Ext
                        Else
                            Return CStr(E.Value) & "\" & Fic.Substring(CStr(E.Key).Length + 1)
                        End If
                    End If
                Next
                Return Fic
            End Function

            ''' <summary>
            ''' Renvoie une string du type : nom librairie & "." & nom fichier sans extension à partir d'un chemin complet de type path.pgm
            ''' </summary>
            ''' <param name="FullPath"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function GetValideNomTablePGM(ByVal FullPath As String) As String
                ' Reverse of GetFullPath: splits at the last backslash, finds the library whose
                ' path equals the folder in upper case, and returns the library name, a dot and
                ' the file name without its last extension. C:\PROG\PGM\Essai.pgm gives PGM.Essai.
                ' A path without a backslash, or a matching file with no dot in its name, makes
                ' Substring throw ArgumentOutOfRangeException.
                Dim Path As String = FullPath.Substring(0, FullPath.LastIndexOf("\"))
                Dim Fic As String = FullPath.Substring(FullPath.LastIndexOf("\") + 1)
                Dim E As DictionaryEntry
                For Each E In Me
                    If Path.ToUpper = CStr(E.Value).ToUpper Then
                        Return CStr(E.Key) & "." & Fic.Substring(0, Fic.LastIndexOf("."))
                    End If
                Next
                ' The folder matches no library, so the file has no library-relative name.
                Return ""
            End Function

            ''' <summary>
            ''' Crée un arrayList avec les noms de libraires triés par nom
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Public Function GetSortedListeLibs() As ArrayList
                ' Copies the keys into a new ArrayList and sorts it with the default comparer,
                ' giving an alphabetical list that the Hashtable order cannot provide.
                Dim AllLibs As New ArrayList, E As DictionaryEntry
                For Each E In Me
                    AllLibs.Add(CStr(E.Key))
                Next
                AllLibs.Sort()
                Return AllLibs
            End Function

            ''' <summary>
            ''' Turns each entry into a MyXMLLib so GeneralCONFIG.GetXElement can project them into
            ''' Librairie elements. The list is a snapshot: later changes to the collection do not
            ''' affect it.
            ''' </summary>
            Public Function GetXList() As List(Of MyXMLLib)
                Dim mList As New List(Of MyXMLLib), E As DictionaryEntry, xlist As MyXMLLib
                For Each E In Me
                    xlist = New MyXMLLib
                    xlist.Nom = CStr(E.Key)
                    xlist.Path = CStr(E.Value)
                    mList.Add(xlist)
                Next
                Return mList
            End Function
        End Class

        ''' <summary>
        ''' Name and path pair used to write Librairie elements and, on reading, to rebuild the
        ''' collection through ClasseLibs.Add.
        ''' </summary>
        Public Class MyXMLLib
            Public Nom As String
            Public Path As String
        End Class

        ''' <summary>
        ''' Saved as True or False text under IsAfficheLicence and restored by GeneralCONFIG.Load.
        ''' </summary>
        Public IsAfficheLicence As Boolean = True

        ''' <summary>
        ''' Définit la résolution de l'écran utilisée pour les calculs
        ''' <para>Permet de faire des calculs de positionnement et dimension plus proche de la réalité
        ''' plutôt que d'utiliser une résolution arbitraire de 96 dpi</para>
        ''' </summary>
        ''' <remarks></remarks>
        Public ScreenResolution As Size

        ''' <summary>
        ''' Indique de mettre les icones de 16 ou bien 32 pour les barres d'outils
        ''' </summary>
        ''' <remarks></remarks>
        Public ToolBarPetit As Boolean = False

        ''' <summary>
        ''' Indique que l'utilisateur veut être informé des mises à jour disponibles
        ''' </summary>
        ''' <remarks></remarks>
        Public IsMessageMAJ As Boolean = True

        ''' <summary>
        ''' Gestion de l'accès rapide aux fichiers
        ''' </summary>
        ''' <remarks></remarks>
        Public LastDirectoryVisited As String

        ''' <summary>
        ''' Définition de la présence de l'explorateur de fichier
        ''' </summary>
        ''' <remarks></remarks>
        Public IsExplorateurVisible As Boolean = True

        ''' <summary>
        ''' Définition de la présence du journal en bas de l'écran
        ''' </summary>
        ''' <remarks></remarks>
        Public IsJournalVisible As Boolean = True

        ''' <summary>
        ''' Définition de la présence de la fenêtre Outils de dessin
        ''' </summary>
        ''' <remarks></remarks>
        Public IsOutilsDessinVisible As Boolean = True

        ''' <summary>
        ''' Définition de l'épinglage de la fenêtre d'explorateur de ficher
        ''' </summary>
        ''' <remarks></remarks>
        Public IsExplorateurEpingle As Boolean = False

        ''' <summary>
        ''' Définition de l'épinglage de la fenêtre Journal
        ''' </summary>
        ''' <remarks></remarks>
        Public IsJournalEpingle As Boolean = True

        ''' <summary>
        ''' Définition de l'épinglage de la fenêtre Outils de dessin
        ''' </summary>
        ''' <remarks></remarks>
        Public IsOutilsDessinEpingle As Boolean = True

        ''' <summary>
        ''' Définition de la taille de la fenêtre d'exploration par défaut
        ''' </summary>
        ''' <remarks></remarks>
        Public ExplorateurWidth As Integer = 200

        ''' <summary>
        ''' Définition de la taille du journal
        ''' </summary>
        ''' <remarks></remarks>
        Public JournalHeight As Integer = 200

        ''' <summary>
        ''' Définition de la largeur de la fenêtre Outils
        ''' </summary>
        ''' <remarks></remarks>
        Public OutilsWidth As Integer = 200

        ''' <summary>
        ''' État de la fenêtre principale
        ''' </summary>
        ''' <remarks></remarks>
        Public WindowState As Integer = FormWindowState.Normal

        ''' <summary>
        ''' État des fenêtres filles
        ''' </summary>
        ''' <remarks></remarks>
        Public ChildWindowState As Integer = FormWindowState.Normal

        ''' <summary>
        ''' position et dimension de la fenêtre mdi
        ''' </summary>
        ''' <remarks></remarks>
        Public RECTMDI As Rectangle

        ''' <summary>
        ''' Définition de la visualisation de la carte
        ''' </summary>
        ''' <remarks></remarks>
        Public IsCarteVisible As Boolean = True

        ''' <summary>
        ''' Définition de la visualisation du PGM
        ''' </summary>
        ''' <remarks></remarks>
        Public IsPGMVisible As Boolean = True

        ''' <summary>
        ''' Définition de la visualisation du dessin
        ''' </summary>
        ''' <remarks></remarks>
        Public IsDessinVisible As Boolean = False

        ''' <summary>
        ''' Définition de la visualisation du graphique
        ''' </summary>
        ''' <remarks></remarks>
        Public IsGraphiqueVisible As Boolean = False

        ''' <summary>
        ''' Définition de la visualisation des données
        ''' </summary>
        ''' <remarks></remarks>
        Public IsDonneesVisible As Boolean = False

        ''' <summary>
        ''' Définition de la visualisation de la fenêtre de gestion du fond de carte
        ''' </summary>
        ''' <remarks></remarks>
        Public IsFondDeCarteVisible As Boolean = False

        ''' <summary>
        ''' Window rectangles for the map, program, drawing, graph and data windows. GetXElement
        ''' does not write them, so they are not part of the XML file.
        ''' </summary>
        Public RECTCarte As Rectangle
        Public RECTPGM As Rectangle
        Public RECTDessin As Rectangle
        Public RECTGraphique As Rectangle
        Public RECTDonnees As Rectangle

        ''' <summary>
        ''' Définition de la couleur de debut dans les boites à outils,
        ''' détermine la couleur de départ pour les couleurs en dégradé
        ''' </summary>
        ''' <remarks></remarks>
        Public ToolWindowsC1 As Color = System.Drawing.Color.White

        ''' <summary>
        ''' Définition de la couleur de debut dans les boites à outils,
        ''' détermine la couleur de fin pour les couleurs en dégradé
        ''' </summary>
        ''' <remarks></remarks>
        Public ToolWindowsC2 As Color = System.Drawing.SystemColors.Control

        ''' <summary>
        ''' Définition de la couleur de la police dans les boites à outils
        ''' </summary>
        ''' <remarks></remarks>
        Public ToolWindowsCPolice As Color = System.Drawing.Color.Black

        ''' <summary>
        ''' Définition de la casse et de la taille de la police dans les boites à outils
        ''' </summary>
        ''' <remarks></remarks>
        Public ToolWindowsFont As Font = New System.Drawing.Font("Arial", 8, FontStyle.Regular)

        ''' <summary>
        ''' Writes the General element: Proxy and SQL groups, the libraries as Librairie elements
        ''' with the name in a Nom attribute and the path as text, then flat elements for window
        ''' flags, sizes and strings. Under SQL, the Base member goes into an element named Adresse,
        ''' which Load reads back from that same name. A Nothing LastDirectoryVisited gives an empty
        ''' element.
        ''' </summary>
        Public Overloads Function GetXElement(ByVal ns As XNamespace) As XElement
            Dim llist As XElement = New XElement(ns + "General", _
                New XElement(ns + "Proxy", _
                             New XElement(ns + "Adresse", mInternet.ProxyAddress),
                             New XElement(ns + "Utilisateur", mInternet.User),
                             New XElement(ns + "MotDePasse", mInternet.PassWord)),
                New XElement(ns + "SQL",
                             New XElement(ns + "Adresse", mSQLParms.Base),
                             New XElement(ns + "ConnexionString", mSQLParms.ConnexionString),
                             New XElement(ns + "Provider", mSQLParms.Provider),
                             New XElement(ns + "Pwd", mSQLParms.Pwd),
                             New XElement(ns + "Server", mSQLParms.Server),
                             New XElement(ns + "User", mSQLParms.User)),
                 New XElement(ns + "Librairies", From xlist In mLibs.GetXList() Select New XElement(ns + "Librairie", New XAttribute("Nom", xlist.Nom), xlist.Path)), _
                 New XElement(ns + "LastDirectoryVisited", LastDirectoryVisited), _
                 New XElement(ns + "IsExplorateurVisible", IsExplorateurVisible.ToString), _
                 New XElement(ns + "IsJournalVisible", IsJournalVisible.ToString), _
                 New XElement(ns + "IsExplorateurEpingle", IsExplorateurEpingle.ToString), _
                 New XElement(ns + "IsJournalEpingle", IsJournalEpingle.ToString), _
                 New XElement(ns + "ExplorateurWidth", ExplorateurWidth.ToString), _
                 New XElement(ns + "JournalHeight", JournalHeight.ToString), _
                New XElement(ns + "IsCarteVisible", IsCarteVisible.ToString), _
                New XElement(ns + "IsPGMVisible", IsPGMVisible.ToString), _
                New XElement(ns + "IsGraphiqueVisible", IsGraphiqueVisible.ToString), _
                New XElement(ns + "IsDonneesVisible", IsDonneesVisible.ToString), _
                New XElement(ns + "IsPGMVisible", IsPGMVisible.ToString), _
                New XElement(ns + "EncodageSELRAZO", EncodageSELRAZO.ToString), _
                New XElement(ns + "IsAfficheLicence", IsAfficheLicence.ToString), _
                New XElement(ns + "IsMessageMAJ", IsMessageMAJ.ToString), _
                New XElement(ns + "Culture", Culture.ToString), _
                New XElement(ns + "AutoExeFile", mAutoExeFile.ToString) _
             )
            Return llist
        End Function

        ''' <summary>
        ''' Projects every General element into a MyGeneralXMLHelper and applies it. The flat values
        ''' of a record are read when the record is built, so a missing child element throws
        ''' NullReferenceException before any of them is applied; the Proxy, Libs and SQL sequences
        ''' are read only when used below.
        ''' </summary>
        Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
            Dim points As Object = From pts In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "General") _
                        Select New MyGeneralXMLHelper With {.Proxy = (From xproxy In pts.Descendants(fTcx + "Proxy") _
                                                                     Select New InternetParm With {.ProxyAddress = xproxy.Element(fTcx + "Adresse").Value, _
                                                                      .User = xproxy.Element(fTcx + "Utilisateur").Value, _
                                                                      .PassWord = xproxy.Element(fTcx + "MotDePasse").Value}), _
                             .Libs = (From xlibs In pts.Descendants(fTcx + "Librairies").Descendants(fTcx + "Librairie") _
                                      Select New MyXMLLib With {.Nom = xlibs.Attribute("Nom").Value, .Path = xlibs.Value}), _
                         .EncodageSELRAZO = pts.Element(fTcx + "EncodageSELRAZO").Value, _
                             .ExplorateurWidth = pts.Element(fTcx + "ExplorateurWidth").Value, _
                             .IsCarteVisible = pts.Element(fTcx + "IsCarteVisible").Value, _
                             .IsDonneesVisible = pts.Element(fTcx + "IsDonneesVisible").Value, _
                             .IsExplorateurEpingle = pts.Element(fTcx + "IsExplorateurEpingle").Value, _
                             .IsExplorateurVisible = pts.Element(fTcx + "IsExplorateurVisible").Value, _
                             .IsGraphiqueVisible = pts.Element(fTcx + "IsGraphiqueVisible").Value, _
                             .IsJournalEpingle = pts.Element(fTcx + "IsJournalEpingle").Value, _
                             .IsJournalVisible = pts.Element(fTcx + "IsJournalVisible").Value, _
                             .IsPGMVisible = pts.Element(fTcx + "IsPGMVisible").Value, _
                             .JournalHeight = pts.Element(fTcx + "JournalHeight").Value, _
                             .LastDirectoryVisited = pts.Element(fTcx + "LastDirectoryVisited").Value, _
                             .Culture = pts.Element(fTcx + "Culture").Value, _
                             .IsMessageMAJ = pts.Element(fTcx + "IsMessageMAJ").Value, _
                             .AutoExeFile = pts.Element(fTcx + "AutoExeFile").Value, _
                             .IsAfficheLicence = pts.Element(fTcx + "IsAfficheLicence").Value, _
                             .SQLParms = (From xsql In pts.Descendants(fTcx + "SQL") _
                                          Select New SQLParm With { _
                                               .Base = xsql.Element(fTcx + "Adresse").Value, _
                                               .ConnexionString = xsql.Element(fTcx + "ConnexionString").Value, _
                                               .Provider = xsql.Element(fTcx + "Provider").Value, _
                                               .Pwd = xsql.Element(fTcx + "Pwd").Value, _
                                               .Server = xsql.Element(fTcx + "Server").Value, _
                                               .User = xsql.Element(fTcx + "User").Value _
                                               }) _
                             }
            ' Normally there is one General element; with several, each later one overwrites the
            ' values of the earlier ones.
            For Each p As MyGeneralXMLHelper In points
                ' The library list is rebuilt from scratch. A Librairie element without a Nom
                ' attribute throws during this enumeration after Clear has run, leaving the
                ' collection partly filled.
                mLibs.Clear()
                For Each xlibs In p.Libs
                    mLibs.Add(xlibs.Nom, xlibs.Path)
                Next
                ' Only the first Proxy element is used. Count and the index each run the lazy
                ' query again, so the element is read twice.
                If p.Proxy.Count > 0 Then
                    Dim prox As InternetParm = p.Proxy(0)
                    mInternet.User = prox.User
                    mInternet.PassWord = prox.PassWord
                    mInternet.ProxyAddress = prox.ProxyAddress
                End If
                ' The whole SQLParm, ConnexionString included, is replaced by the first SQL
                ' element; with no SQL element the current settings stay.
                If p.SQLParms.Count > 0 Then
                    mSQLParms = p.SQLParms(0)
                End If
                ' TryParse writes its result even when it fails, so text other than True or False
                ' sets the flag to False rather than keeping its default. The integer fields below
                ' become 0 in the same way.
                Boolean.TryParse(p.IsCarteVisible, IsCarteVisible)
                Boolean.TryParse(p.IsDonneesVisible, IsDonneesVisible)
                Boolean.TryParse(p.IsExplorateurEpingle, IsExplorateurEpingle)
                Boolean.TryParse(p.IsExplorateurVisible, IsExplorateurVisible)
                Boolean.TryParse(p.IsGraphiqueVisible, IsGraphiqueVisible)
                Boolean.TryParse(p.IsJournalEpingle, IsJournalEpingle)
                Boolean.TryParse(p.IsJournalVisible, IsJournalVisible)
                Boolean.TryParse(p.IsPGMVisible, IsPGMVisible)
                Integer.TryParse(p.JournalHeight, JournalHeight)
                Integer.TryParse(p.EncodageSELRAZO, EncodageSELRAZO)
                Integer.TryParse(p.ExplorateurWidth, ExplorateurWidth)
                Boolean.TryParse(p.IsMessageMAJ, IsMessageMAJ)
                Boolean.TryParse(p.IsAfficheLicence, IsAfficheLicence)
                ' Strings are copied without checks; an empty element gives an empty string.
                LastDirectoryVisited = p.LastDirectoryVisited
                Culture = p.Culture
                mAutoExeFile = p.AutoExeFile
            Next
        End Sub

#Region "Gestions Serialisation"
        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Runs the parameterless constructor, then uses reflection over the fields listed by
            ' MySerialiseur.GetMembres and reads each from the data by field name and type. A
            ' field that is absent from the data or of another type throws, the error is ignored,
            ' and the field keeps the value the constructor gave it.
            Me.New()
            Dim elements As ArrayList
            Dim tClass As Type = Me.GetType
            elements = MySerialiseur.GetMembres(tClass)
            For Each elem As FieldInfo In elements
                Try
                    elem.SetValue(Me, info.GetValue(elem.Name, elem.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Enregistre la config pour la sérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            ' Writes each field returned by GetMembres under its own name, the names the
            ' constructor above reads back. Renaming a field therefore changes the stored name,
            ' and data saved under the old name is then skipped by the constructor.
            Dim elements As ArrayList
            Dim tClass As Type = Me.GetType
            elements = MySerialiseur.GetMembres(tClass)
            For Each elem As FieldInfo In elements
                info.AddValue(elem.Name, elem.GetValue(Me))
            Next
        End Sub
#End Region
    End Class


#End Region

#Region "Classe de configuration de l'éditeur"
    ''' <summary>
    ''' Classe de configuration spécifique à l'éditeur de code PGM
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class EditeurCONFIG
        Implements ISerializable

        ''' <summary>
        ''' Editor colours. Each FontCONFIG pairs a colour with a font style, and each one is
        ''' created here so that the constructor can set its members without a Nothing check.
        ''' </summary>
        Public mBackColor As Color
        Public mColCode As FontCONFIG = New FontCONFIG()
        Public mColLogique As FontCONFIG = New FontCONFIG()
        Public mColMath As FontCONFIG = New FontCONFIG()
        Public mColOp As FontCONFIG = New FontCONFIG()
        Public mColOper As FontCONFIG = New FontCONFIG()
        Public mColTabProc As FontCONFIG = New FontCONFIG()
        Public mColProcédure As FontCONFIG = New FontCONFIG()
        Public mColNORMALE As FontCONFIG = New FontCONFIG()
        Public mColChaine As FontCONFIG = New FontCONFIG()
        Public mColCommentaires As FontCONFIG = New FontCONFIG()
        Public mColMacro As FontCONFIG = New FontCONFIG()
        Public mColMacroFonc As FontCONFIG = New FontCONFIG()
        Public mNumBack As Color
        Public mNumSel As Color
        Public mNumNormal As Color
        Public mIsNum As Boolean = True
        Public mFont As Font

        ''' <summary>
        ''' These three collections carry the NonSerialisable attribute and are not written by
        ''' GetXElement; each new EditeurCONFIG starts with all three empty.
        ''' </summary>
        <NonSerialisable()> Public mAbbs As ClasseAbbs = New ClasseAbbs()
        <NonSerialisable()> Public mSubs As ClasseSubRoutines = New ClasseSubRoutines()
        <NonSerialisable()> Public mFoncsMatrix As ClasseDefFONCs = New ClasseDefFONCs()

        ''' <summary>
        ''' Default palette: every style is Regular and only the colours differ, with white
        ''' backgrounds and a 9 point Courier New font. Load replaces all of these when the file has
        ''' an Editeur element.
        ''' </summary>
        Public Sub New()
            mBackColor = System.Drawing.Color.White
            mColCode.Couleur = System.Drawing.Color.Brown
            mColCode.Style = System.Drawing.FontStyle.Regular
            mColLogique.Couleur = System.Drawing.Color.Blue
            mColLogique.Style = System.Drawing.FontStyle.Regular
            mColMath.Couleur = System.Drawing.Color.DarkGoldenrod
            mColMath.Style = System.Drawing.FontStyle.Regular
            mColOp.Couleur = System.Drawing.Color.Coral
            mColOp.Style = System.Drawing.FontStyle.Regular
            mColOper.Couleur = System.Drawing.Color.Orange
            mColOper.Style = System.Drawing.FontStyle.Regular
            mColTabProc.Couleur = System.Drawing.Color.Blue
            mColTabProc.Style = System.Drawing.FontStyle.Regular
            mColProcédure.Couleur = System.Drawing.Color.DarkCyan
            mColProcédure.Style = System.Drawing.FontStyle.Regular
            mColNORMALE.Couleur = System.Drawing.Color.Black
            mColNORMALE.Style = System.Drawing.FontStyle.Regular
            mColChaine.Couleur = System.Drawing.Color.HotPink
            mColChaine.Style = System.Drawing.FontStyle.Regular
            mColCommentaires.Couleur = System.Drawing.Color.Green
            mColCommentaires.Style = System.Drawing.FontStyle.Regular
            mColMacro.Couleur = System.Drawing.Color.Red
            mColMacro.Style = System.Drawing.FontStyle.Regular
            mColMacroFonc.Couleur = System.Drawing.Color.OrangeRed
            mColMacroFonc.Style = System.Drawing.FontStyle.Regular
            mNumBack = System.Drawing.Color.White
            mNumSel = System.Drawing.Color.MidnightBlue
            mNumNormal = System.Drawing.Color.Blue
            mFont = New Font("Courier New", 9)
        End Sub

        ''' <summary>
        ''' Colours go through MyXML.GetXMLColor, the font through GetXMLFont and each style through
        ''' GetXMLFontConfig, matching the MyXML readers used in Load, so a format change must be
        ''' made on both sides. The procedure style is written under ColProcedure, without the
        ''' accent of the field name.
        ''' </summary>
        Public Function GetXElement(ByVal ns As XNamespace) As XElement
            Dim llist As XElement = New XElement(ns + "Editeur",
                New XElement(ns + "BackColor", MyXML.GetXMLColor(mBackColor)),
                    New XElement(ns + "NumBack", MyXML.GetXMLColor(mNumBack)),
                    New XElement(ns + "NumSel", MyXML.GetXMLColor(mNumSel)),
                    New XElement(ns + "NumNormal", MyXML.GetXMLColor(mNumNormal)),
                    New XElement(ns + "IsNum", mIsNum.ToString),
                    New XElement(ns + "Police", MyXML.GetXMLFont(mFont)),
                    New XElement(ns + "ColCode", MyXML.GetXMLFontConfig(mColCode)),
                    New XElement(ns + "ColLogique", MyXML.GetXMLFontConfig(mColLogique)),
                    New XElement(ns + "ColMath", MyXML.GetXMLFontConfig(mColMath)),
                    New XElement(ns + "ColOp", MyXML.GetXMLFontConfig(mColOp)),
                    New XElement(ns + "ColOper", MyXML.GetXMLFontConfig(mColOper)),
                    New XElement(ns + "ColTabProc", MyXML.GetXMLFontConfig(mColTabProc)),
                    New XElement(ns + "ColProcedure", MyXML.GetXMLFontConfig(mColProcédure)),
                    New XElement(ns + "ColNORMALE", MyXML.GetXMLFontConfig(mColNORMALE)),
                    New XElement(ns + "ColChaine", MyXML.GetXMLFontConfig(mColChaine)),
                    New XElement(ns + "ColCommentaires", MyXML.GetXMLFontConfig(mColCommentaires)),
                    New XElement(ns + "ColMacro", MyXML.GetXMLFontConfig(mColMacro)),
                    New XElement(ns + "ColMacroFonc", MyXML.GetXMLFontConfig(mColMacroFonc)))
            Return llist
        End Function

        ''' <summary>
        ''' Each Editeur child must exist: the projection reads every Value directly, so a missing
        ''' element throws NullReferenceException in the For Each and nothing of this section is
        ''' applied. Editeur is loaded last by Open, so the other sections are already set by then.
        ''' </summary>
        Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
            Dim points As Object = From pts In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "Editeur") _
                        Select New MyEditeurXMLHelper With {.BackColor = pts.Element(fTcx + "BackColor").Value, _
                                                            .ColChaine = pts.Element(fTcx + "ColChaine").Value, _
                 .ColCode = pts.Element(fTcx + "ColCode").Value, _
            .ColCommentaires = pts.Element(fTcx + "ColCommentaires").Value, _
             .ColLogique = pts.Element(fTcx + "ColLogique").Value, _
             .ColMacro = pts.Element(fTcx + "ColMacro").Value, _
              .ColMacroFonc = pts.Element(fTcx + "ColMacroFonc").Value, _
            .ColMath = pts.Element(fTcx + "ColMath").Value, _
         .ColNORMALE = pts.Element(fTcx + "ColNORMALE").Value, _
         .ColOp = pts.Element(fTcx + "ColOp").Value, _
         .ColOper = pts.Element(fTcx + "ColOper").Value, _
         .ColProcédure = pts.Element(fTcx + "ColProcedure").Value, _
         .ColTabProc = pts.Element(fTcx + "ColTabProc").Value, _
         .Font = pts.Element(fTcx + "Police").Value, _
         .IsNum = pts.Element(fTcx + "IsNum").Value, _
         .NumBack = pts.Element(fTcx + "NumBack").Value, _
         .NumNormal = pts.Element(fTcx + "NumNormal").Value, _
         .NumSel = pts.Element(fTcx + "NumSel").Value}
            For Each p As MyEditeurXMLHelper In points
                mBackColor = MyXML.GetColorFromXML3(p.BackColor)
                mNumBack = MyXML.GetColorFromXML3(p.NumBack)
                mNumNormal = MyXML.GetColorFromXML3(p.NumNormal)
                mNumSel = MyXML.GetColorFromXML3(p.NumSel)
                ' IsNum is the only flag here; text other than True or False sets it to False.
                Boolean.TryParse(p.IsNum, mIsNum)
                mFont = MyXML.GetFontFromXML(p.Font)
                ' The fields are reassigned with what MyXML decodes, so code that kept an earlier
                ' FontCONFIG taken from a property such as Chaine or Code should read the property
                ' again.
                mColChaine = MyXML.GetFontConfigFromXML(p.ColChaine)
                mColCode = MyXML.GetFontConfigFromXML(p.ColCode)
                mColCommentaires = MyXML.GetFontConfigFromXML(p.ColCommentaires)
                mColLogique = MyXML.GetFontConfigFromXML(p.ColLogique)
                mColMacro = MyXML.GetFontConfigFromXML(p.ColMacro)
                mColMacroFonc = MyXML.GetFontConfigFromXML(p.ColMacroFonc)
                mColMath = MyXML.GetFontConfigFromXML(p.ColMath)
                mColNORMALE = MyXML.GetFontConfigFromXML(p.ColNORMALE)
                mColOp = MyXML.GetFontConfigFromXML(p.ColOp)
                mColOper = MyXML.GetFontConfigFromXML(p.ColOper)
                ' The accent-free ColProcedure element arrives through the accented helper field
                ' and is stored in mColProcédure.
                mColProcédure = MyXML.GetFontConfigFromXML(p.ColProcédure)
                mColTabProc = MyXML.GetFontConfigFromXML(p.ColTabProc)
            Next
        End Sub

        ''' <summary>
        ''' The Description and Category attributes group these properties in a property grid. The
        ''' values live in the m fields, which GetXElement and Load use directly.
        ''' </summary>
        <System.ComponentModel.Description("Couleur d'arrière plan"), System.ComponentModel.Category("Couleurs")> Public Property BackColor As Color
            Get
                Return mBackColor
            End Get
            Set(ByVal Value As Color)
                mBackColor = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur du code"), System.ComponentModel.Category("Mots clés")> Public Property Code As FontCONFIG
            Get
                Return mColCode
            End Get
            Set(ByVal Value As FontCONFIG)
                mColCode = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des opérateurs logiques"), System.ComponentModel.Category("Mots clés")> Public Property Logique As FontCONFIG
            Get
                Return mColLogique
            End Get
            Set(ByVal Value As FontCONFIG)
                mColLogique = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des fonctions"), System.ComponentModel.Category("Mots clés")> Public Property Math As FontCONFIG
            Get
                Return mColMath
            End Get
            Set(ByVal Value As FontCONFIG)
                mColMath = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des options de procédure"), System.ComponentModel.Category("Mots clés")> Public Property OptionsProc As FontCONFIG
            Get
                Return mColOp
            End Get
            Set(ByVal Value As FontCONFIG)
                mColOp = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des opérateurs"), System.ComponentModel.Category("Mots clés")> Public Property Operateur As FontCONFIG
            Get
                Return mColOper
            End Get
            Set(ByVal Value As FontCONFIG)
                mColOper = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur de Proc, Tab, Matrix"), System.ComponentModel.Category("Mots clés")> Public Property TabProc As FontCONFIG
            Get
                Return mColTabProc
            End Get
            Set(ByVal Value As FontCONFIG)
                mColTabProc = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des noms de procédure"), System.ComponentModel.Category("Mots clés")> Public Property Procédure As FontCONFIG
            Get
                Return mColProcédure
            End Get
            Set(ByVal Value As FontCONFIG)
                mColProcédure = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur du texte normal"), System.ComponentModel.Category("Mots clés")> Public Property NORMALE As FontCONFIG
            Get
                Return mColNORMALE
            End Get
            Set(ByVal Value As FontCONFIG)
                mColNORMALE = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des chaînes de caractères"), System.ComponentModel.Category("Mots clés")> Public Property Chaine As FontCONFIG
            Get
                Return mColChaine
            End Get
            Set(ByVal Value As FontCONFIG)
                mColChaine = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des commentaires"), System.ComponentModel.Category("Mots clés")> Public Property Commentaires As FontCONFIG
            Get
                Return mColCommentaires
            End Get
            Set(ByVal Value As FontCONFIG)
                mColCommentaires = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur du macro langage"), System.ComponentModel.Category("Mots clés")> Public Property Macro As FontCONFIG
            Get
                Return mColMacro
            End Get
            Set(ByVal Value As FontCONFIG)
                mColMacro = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des macros fonctions"), System.ComponentModel.Category("Mots clés")> Public Property MacroFonc As FontCONFIG
            Get
                Return mColMacroFonc
            End Get
            Set(ByVal Value As FontCONFIG)
                mColMacroFonc = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur d'arrière plan des numéros de ligne"), System.ComponentModel.Category("Numéros de lignes")> Public Property NumberBackColor As Color
            Get
                Return mNumBack
            End Get
            Set(ByVal Value As Color)
                mNumBack = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur du numéro de ligne en cours"), System.ComponentModel.Category("Numéros de lignes")> Public Property NumberSelected As Color
            Get
                Return mNumSel
            End Get
            Set(ByVal Value As Color)
                mNumSel = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des numéros de ligne normale"), System.ComponentModel.Category("Numéros de lignes")> Public Property NumberNormal As Color
            Get
                Return mNumNormal
            End Get
            Set(ByVal Value As Color)
                mNumNormal = Value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue(True) matches the initial mIsNum, so a property grid marks the value as
        ''' changed only when it is False.
        ''' </summary>
        <System.ComponentModel.Description("Affiche ou non les numéros de ligne"), System.ComponentModel.Category("Numéros de lignes"), System.ComponentModel.DefaultValue(True)> _
        Public Property IsNumber As Boolean
            Get
                Return mIsNum
            End Get
            Set(ByVal value As Boolean)
                mIsNum = value
            End Set
        End Property

        <System.ComponentModel.Description("Police de caractères"), System.ComponentModel.Category("Police")> Public Property Font As Font
            Get
                Return mFont
            End Get
            Set(ByVal Value As Font)
                mFont = Value
            End Set
        End Property

        ''' <summary>
        ''' Arbre des abbréviations avec saut de code pour l'éditeur
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(False)> Public Property Abbreviations As ClasseAbbs
            Get
                Return mAbbs
            End Get
            Set(ByVal value As ClasseAbbs)
                mAbbs = value
            End Set
        End Property
        ''' <summary>
        ''' Liste des macros avec leur code et leurs paramètres pour l'éditeur
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(False)> Public Property FoncMacros As ClasseSubRoutines
            Get
                Return mSubs
            End Get
            Set(ByVal Value As ClasseSubRoutines)
                mSubs = Value
            End Set
        End Property

        ''' <summary>
        ''' Liste des fonctions spécifiques à la carte.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(False)> Public Property FonctionsMatrix As ClasseDefFONCs
            Get
                Return mFoncsMatrix
            End Get
            Set(ByVal value As ClasseDefFONCs)
                mFoncsMatrix = value
            End Set
        End Property

#Region "Gestions Serialisation"
        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The parameterless constructor runs first, so the default colours, the font and the
            ' three empty collections exist before MySerialiseur.SetValues receives the stored
            ' data.
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Enregistre la config pour la sérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region

        ''' <summary>
        ''' Description of one map function: its name as written, an upper-case copy used for every
        ''' lookup and for sorting, its type, its parameter list and its definition text. The
        ''' collection fills NomDeLaFonctionUpper itself in Add(Nom, ...); an object passed to
        ''' Add(Fonction) must already carry it.
        ''' </summary>
        <Serializable()> _
        Public Class ClasseDefFONC
            ''' <summary>
            ''' Five strings declared at once: the upper-case name, the name as written, the type,
            ''' the parameters and the definition.
            ''' </summary>
            Private mNameUpper, mNameNormal, mType, mParm, mDef As String
            Public Property NomDeLaFonction As String
                Get
                    Return mNameNormal
                End Get
                Set(ByVal value As String)
                    mNameNormal = value
                End Set
            End Property
            Public Property NomDeLaFonctionUpper As String
                Get
                    Return mNameUpper
                End Get
                Set(ByVal value As String)
                    mNameUpper = value
                End Set
            End Property
            Public Property TypeDeLaFonction As String
                Get
                    Return mType
                End Get
                Set(ByVal value As String)
                    mType = value
                End Set
            End Property

            Public Property ParametresDeLaFonction As String
                Get
                    Return mParm
                End Get
                Set(ByVal value As String)
                    mParm = value
                End Set
            End Property

            Public Property DefinitionDeLaFonction As String
                Get
                    Return mDef
                End Get
                Set(ByVal value As String)
                    mDef = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Collection of map functions kept sorted by upper-case name after every Add and Remove,
        ''' holding at most one entry per upper-case name.
        ''' </summary>
        <Serializable()> _
        Public Class ClasseDefFONCs
            Inherits CollectionBase

            ''' <summary>
            ''' An out-of-range index is caught and gives Nothing instead of an exception.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal Index As Integer) As ClasseDefFONC
                Get
                    Try
                        Return List(Index)
                    Catch ex As Exception
                    End Try
                    Return Nothing
                End Get
            End Property

            ''' <summary>
            ''' Linear case-insensitive search on the stored upper-case name; returns Nothing when
            ''' the function is absent.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal Fonction As String) As ClasseDefFONC
                Get
                    Try
                        Dim i As Short
                        For i = 0 To List.Count - 1
                            If CType(List.Item(i), ClasseDefFONC).NomDeLaFonctionUpper = Fonction.ToUpper Then Return List(i)
                        Next
                    Catch ex As Exception
                    End Try
                    Return Nothing
                End Get
            End Property


            ''' <summary>
            ''' Replaces any function with the same upper-case name, stores the type in upper case
            ''' while keeping the parameters and definition as given, then sorts the whole list
            ''' again. Adding Moyenne of type num when MOYENNE already exists leaves one entry named
            ''' Moyenne, with upper name MOYENNE and type NUM.
            ''' </summary>
            Public Sub Add(ByVal Nom As String, ByVal Type As String, ByVal ListeParms As String, ByVal Definition As String)
                ' Remove sorts the list itself and this Add sorts it again at the end, so a
                ' replacement costs two full sorts.
                If NomExist(Nom.ToUpper) Then Remove(Nom.ToUpper)
                Dim FONC As New ClasseDefFONC
                FONC.NomDeLaFonction = Nom
                FONC.NomDeLaFonctionUpper = Nom.ToUpper
                FONC.TypeDeLaFonction = Type.ToUpper
                FONC.ParametresDeLaFonction = ListeParms
                FONC.DefinitionDeLaFonction = Definition
                List.Add(FONC)
                SortBy()
            End Sub

            ''' <summary>
            ''' Both the duplicate test and later lookups use only NomDeLaFonctionUpper, so the
            ''' given object must have it set for replacement and lookup to work.
            ''' </summary>
            Public Sub Add(ByVal Fonction As ClasseDefFONC)
                If NomExist(Fonction.NomDeLaFonctionUpper) Then Remove(Fonction.NomDeLaFonctionUpper)
                List.Add(Fonction)
                SortBy()
            End Sub

            ''' <summary>
            ''' Removes only the first match, which is enough because Add never keeps two entries
            ''' with the same upper-case name, then sorts and leaves.
            ''' </summary>
            Public Sub Remove(ByVal Fonction As String)
                Dim I As Short
                For I = 0 To List.Count - 1
                    If CType(List.Item(I), ClasseDefFONC).NomDeLaFonctionUpper = Fonction.ToUpper Then
                        List.RemoveAt(I)
                        SortBy()
                        Exit Sub
                    End If
                Next
            End Sub

            ''' <summary>
            ''' Returns VB's default False when no entry matches.
            ''' </summary>
            Public Function NomExist(ByVal Fonction As String) As Boolean
                Dim I As Short
                For I = 0 To List.Count - 1
                    If CType(List.Item(I), ClasseDefFONC).NomDeLaFonctionUpper = Fonction.ToUpper Then Return True
                Next
            End Function

            ''' <summary>
            ''' Copies the upper-case names and the objects into parallel arrays, lets TriBulles2
            ''' fill SortID from the names, then clears the list and adds the objects back. The
            ''' rebuild treats SortID(I) as the original index of the item for position I: with
            ''' names ZETA, ALPHA and SortID 1, 0, ALPHA comes first. An empty list gives
            ''' zero-length arrays and stays empty.
            ''' </summary>
            Public Sub SortBy()
                Dim L() As String
                Dim FONC() As ClasseDefFONC
                Dim SortID() As Integer
                Dim I As Short
                ReDim L(List.Count - 1)
                ReDim FONC(List.Count - 1)
                ReDim SortID(List.Count - 1)
                For I = 0 To List.Count - 1
                    L(I) = CType(List.Item(I), ClasseDefFONC).NomDeLaFonctionUpper
                    FONC(I) = CType(List.Item(I), ClasseDefFONC)
                Next

                ' The list is cleared only after the arrays hold every object, so no entry is lost
                ' during the rebuild.
                TriBulles2(L, SortID)
                List.Clear()
                For I = 0 To L.Length - 1
                    List.Add(FONC(SortID(I)))
                Next
            End Sub

        End Class

        ''' <summary>
        ''' One editor macro: its name, its body text, the parameter names, a parallel array of
        ''' parameter values and a description. Following ClasseSubRoutines.Add, slot 0 of the
        ''' parameter array stays empty and the real names start at index 1.
        ''' </summary>
        <Serializable()> _
        Public Class ClasseSubRoutine
            Private mName, mChaine As String
            Private mTParm(), mValParm() As String
            Private mDef As String

            Public Property NomDeLaSubroutine() As String
                Get
                    Return mName
                End Get
                Set(ByVal Value As String)
                    mName = Value
                End Set
            End Property

            Public Property CorpsDeLaSubroutine() As String
                Get
                    Return mChaine
                End Get
                Set(ByVal Value As String)
                    mChaine = Value
                End Set
            End Property

            Public Property TableauDesParametres() As String()
                Get
                    Return mTParm
                End Get
                Set(ByVal Value As String())
                    ' Setting the parameter names also creates a new value array of the same
                    ' length, discarding any values set before. A Nothing array throws on Length.
                    mTParm = Value
                    ReDim mValParm(mTParm.Length - 1)
                End Set
            End Property

            Public Property TableauDesValeursDesParametres() As String()
                Get
                    Return mValParm
                End Get
                Set(ByVal Value As String())
                    mValParm = Value
                End Set
            End Property

            Public Property DefinitionDeLaSubroutine() As String
                Get
                    Return mDef
                End Get
                Set(ByVal Value As String)
                    mDef = Value
                End Set
            End Property

            ''' <summary>
            ''' Joins the parameter names from index 1 to the end with commas and no spaces,
            ''' ignoring slot 0. Nothing, x, y, z gives x,y,z; a two-slot array gives only its
            ''' second name; one slot or none gives an empty string.
            ''' </summary>
            Public Function ListeDesParametres() As String
                Dim I As Short
                Dim S As String = ""
                If TableauDesParametres.Length > 1 Then
                    If TableauDesParametres.Length > 2 Then
                        For I = 1 To TableauDesParametres.Length - 2
                            S = S & TableauDesParametres(I) & ","
                        Next
                    End If
                    S = S & TableauDesParametres(TableauDesParametres.Length - 1)
                End If
                Return S
            End Function
        End Class
        ''' <summary>
        ''' Macros kept sorted by name as stored. Lookups are case-insensitive by uppercasing both
        ''' sides at each comparison, while the names keep their original case.
        ''' </summary>
        <Serializable()> _
        Public Class ClasseSubRoutines
            Inherits CollectionBase

            Default Public ReadOnly Property Item(ByVal Index As Integer) As ClasseSubRoutine
                Get
                    Try
                        Return List(Index)
                    Catch ex As Exception
                    End Try
                    Return Nothing
                End Get
            End Property

            ''' <summary>
            ''' Both sides are uppercased, so MaMacro and MAMACRO find the same entry. Returns
            ''' Nothing when the macro is absent or when the search throws, because the exception is
            ''' swallowed.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal Macro As String) As ClasseSubRoutine
                Get
                    Try
                        Dim i As Short
                        For i = 0 To List.Count - 1
                            If CType(List.Item(i), ClasseSubRoutine).NomDeLaSubroutine.ToUpper = Macro.ToUpper Then Return List(i)
                        Next
                    Catch ex As Exception
                    End Try
                    Return Nothing
                End Get
            End Property

            ''' <summary>
            ''' Returns the comma-separated parameter names of a macro, or an empty string for an
            ''' unknown macro. The search runs twice, once in NomExist and once in Item.
            ''' </summary>
            Public Function ListeDesParmetres(ByVal Macro As String) As String
                If NomExist(Macro) Then Return Me.Item(Macro).ListeDesParametres
                Return ""
            End Function

            ''' <summary>
            ''' Replaces any macro of the same name whatever its case, shifts the parameter names
            ''' one slot up so index 0 stays empty, then sorts. Parameters a and b become Nothing,
            ''' a, b, and ListeDesParametres then gives a,b.
            ''' </summary>
            Public Sub Add(ByVal Macro As String, ByVal Corps As String, ByVal TableauParms() As String, ByVal Desc As String)
                If NomExist(Macro) Then Remove(Macro)
                Dim MACROSUB As New ClasseSubRoutine
                MACROSUB.NomDeLaSubroutine = Macro
                MACROSUB.CorpsDeLaSubroutine = Corps
                ' In VB, Dim TP(n) declares n + 1 elements, which leaves room for the empty slot
                ' 0; with no parameters TP has one empty slot.
                Dim TP(TableauParms.Length) As String
                Dim I As Integer
                For I = 1 To TableauParms.Length
                    TP(I) = TableauParms(I - 1)
                Next
                ' Assigning through the property also sizes the value array to the same n + 1
                ' slots.
                MACROSUB.TableauDesParametres = TP

                MACROSUB.DefinitionDeLaSubroutine = Desc
                List.Add(MACROSUB)
                SortBy()
            End Sub


            ''' <summary>
            ''' Adds the given object itself. ListeDesParametres always skips slot 0, so a parameter
            ''' array built without an empty first slot loses its first name in that text.
            ''' </summary>
            Public Sub Add(ByVal MacroSub As ClasseSubRoutine)
                If NomExist(MacroSub.NomDeLaSubroutine) Then Remove(MacroSub.NomDeLaSubroutine)
                List.Add(MacroSub)
                SortBy()
            End Sub


            ''' <summary>
            ''' Removes the first case-insensitive match, sorts and stops; an unknown name leaves
            ''' the list unchanged.
            ''' </summary>
            Public Sub Remove(ByVal Macro As String)
                Dim I As Short
                For I = 0 To List.Count - 1
                    If CType(List.Item(I), ClasseSubRoutine).NomDeLaSubroutine.ToUpper = Macro.ToUpper Then
                        List.RemoveAt(I)
                        SortBy()
                        Exit Sub
                    End If
                Next
            End Sub

            Public Function NomExist(ByVal Macro As String) As Boolean
                Dim I As Short
                For I = 0 To List.Count - 1
                    If CType(List.Item(I), ClasseSubRoutine).NomDeLaSubroutine.ToUpper = Macro.ToUpper Then Return True
                Next
            End Function

            ''' <summary>
            ''' Same rebuild as in ClasseDefFONCs, but ordered through TriBullesAlphabetique on the
            ''' names as stored rather than through TriBulles2 on upper-case names.
            ''' </summary>
            Public Sub SortBy()
                Dim L() As String
                Dim Macro() As ClasseSubRoutine
                Dim SortID() As Integer
                Dim I As Short
                ReDim L(List.Count - 1)
                ReDim Macro(List.Count - 1)
                ReDim SortID(List.Count - 1)
                For I = 0 To List.Count - 1
                    L(I) = CType(List.Item(I), ClasseSubRoutine).NomDeLaSubroutine
                    Macro(I) = CType(List.Item(I), ClasseSubRoutine)
                Next

                TriBullesAlphabetique(L, SortID)
                List.Clear()
                For I = 0 To L.Length - 1
                    List.Add(Macro(SortID(I)))
                Next
            End Sub
        End Class

        ''' <summary>
        ''' Classe de stockage de l'abbréviation
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()> _
        Public Class ClasseAbb
            ''' <summary>
            ''' Key and code text of one abbreviation, plus its position kept as text in mIndice and
            ''' converted both ways by the Indice property.
            ''' </summary>
            Public mCle As String
            Public mCode As String
            Public mIndice As String

            Public Property Cle As String
                Get
                    Return mCle
                End Get
                Set(ByVal value As String)
                    mCle = value
                End Set
            End Property
            Public Property Code As String
                Get
                    Return mCode
                End Get
                Set(ByVal value As String)
                    mCode = value
                End Set
            End Property

            ''' <summary>
            ''' The setter stores the integer as text through VB's implicit conversion, and the
            ''' getter turns it back with CInt. ClasseAbbs.SortBy sets it to each item's position
            ''' after sorting.
            ''' </summary>
            Public Property Indice As Integer
                Get
                    Return CInt(mIndice)
                End Get
                Set(ByVal value As Integer)
                    mIndice = value
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Classe de stockage de l'arbre des abbréviations
        ''' </summary>
        ''' <remarks></remarks>
        <Serializable()> _
        Public Class ClasseAbbs
            Inherits CollectionBase

            ''' <summary>
            ''' Abbreviation list sorted by key after every change. An out-of-range index is caught
            ''' and gives Nothing.
            ''' </summary>
            Default Public ReadOnly Property Item(ByVal Index As Integer) As ClasseAbb
                Get
                    Try
                        Return List(Index)
                    Catch ex As Exception
                    End Try
                    Return Nothing
                End Get
            End Property

            ''' <summary>
            ''' The stored key is compared with the argument in upper case, so keys stored in upper
            ''' case, as Add(Name, Code) does, are found whatever case the caller uses; only
            ''' upper-case stored keys can match. Returns Nothing, not an empty string, when no key
            ''' matches.
            ''' </summary>
            Public ReadOnly Property CodeText(ByVal Cle As String) As String
                Get
                    Dim i As Short
                    For i = 0 To List.Count - 1
                        If CType(List.Item(i), ClasseAbb).Cle = Cle.ToUpper Then Return CType(List.Item(i), ClasseAbb).Code
                    Next
                    Return Nothing
                End Get
            End Property

            ''' <summary>
            ''' No range check here, unlike Item, so a bad index throws ArgumentOutOfRangeException
            ''' from the inner list.
            ''' </summary>
            Public ReadOnly Property CodeText(ByVal Index As Integer) As String
                Get
                    Return CType(List.Item(Index), ClasseAbb).Code
                End Get
            End Property

            ''' <summary>
            ''' Reverse lookup with an exact, case-sensitive comparison of the code text. The first
            ''' match wins, and an empty string means no match.
            ''' </summary>
            Public Function GetCle(ByVal Code As String) As String
                Dim i As Short
                For i = 0 To List.Count - 1
                    If CType(List.Item(i), ClasseAbb).Code = Code Then Return CType(List.Item(i), ClasseAbb).Cle
                Next
                Return ""
            End Function

            ''' <summary>
            ''' Adds the object without a duplicate check and without uppercasing its key, then
            ''' sorts. SortBy rebuilds new ClasseAbb objects, so the instance passed here is not the
            ''' one left in the list afterwards.
            ''' </summary>
            Public Sub Add(ByVal C As ClasseAbb)
                List.Add(C)
                SortBy()
            End Sub

            ''' <summary>
            ''' Replaces any entry with the same upper-case key and stores the new key in upper
            ''' case.
            ''' </summary>
            Public Sub Add(ByVal Name As String, ByVal Code As String)
                If NomExist(Name.ToUpper) Then Remove(Name.ToUpper)
                Dim Abb As New ClasseAbb
                Abb.Cle = Name.ToUpper
                Abb.Code = Code
                List.Add(Abb)
                SortBy()
            End Sub


            ''' <summary>
            ''' Removes the first key equal to the upper-cased name, sorts and stops; an unknown
            ''' name changes nothing.
            ''' </summary>
            Public Sub Remove(ByVal Name As String)
                Dim I As Short
                For I = 0 To List.Count - 1
                    If CType(List.Item(I), ClasseAbb).Cle = Name.ToUpper Then
                        List.RemoveAt(I)
                        SortBy()
                        Exit Sub
                    End If
                Next
            End Sub

            Public Function NomExist(ByVal Name As String) As Boolean
                Dim I As Short
                For I = 0 To List.Count - 1
                    If CType(List.Item(I), ClasseAbb).Cle = Name.ToUpper Then Return True
                Next
            End Function

            ''' <summary>
            ''' Unlike the other two collections, this rebuild creates new ClasseAbb objects from
            ''' the key and code arrays and numbers them, so each Indice ends up equal to its
            ''' position. With keys SI, FIN and SortID 1, 0, the list becomes FIN with Indice 0
            ''' followed by SI with Indice 1.
            ''' </summary>
            Public Sub SortBy()
                Dim L() As String
                Dim CODE() As String
                Dim SortID() As Integer
                Dim I As Short
                ReDim L(List.Count - 1)
                ReDim CODE(List.Count - 1)
                ReDim SortID(List.Count - 1)
                For I = 0 To List.Count - 1
                    L(I) = CType(List.Item(I), ClasseAbb).Cle
                    CODE(I) = CType(List.Item(I), ClasseAbb).Code
                Next

                TriBulles2(L, SortID)
                List.Clear()
                Dim U As ClasseAbb
                For I = 0 To L.Length - 1
                    U = New ClasseAbb
                    U.Cle = L(SortID(I))
                    U.Code = CODE(SortID(I))
                    U.Indice = I
                    List.Add(U)
                Next
            End Sub
        End Class

    End Class

#End Region

#Region "Classe de configuration de la carte"

    ''' <summary>
    ''' Classe de configuration spécifique à la carte
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Partial Public Class CarteCONFIG
        Implements ISerializable

        ''' <summary>
        ''' Whether a base map and a raster image are shown. Both flags travel in the Fond group
        ''' together with OpenRaster and FondCarteDefaut.
        ''' </summary>
        Public IsFond As Boolean
        Public IsRaster As Boolean
        Public OpenRaster As String 'Doit être en JPG ou BMP 
        ''' <summary>
        ''' Geographic extent, stored in the LL group as Longitude1, Longitude2, Latitude1 and
        ''' Latitude2.
        ''' </summary>
        Public Lon1 As Single
        Public Lon2 As Single
        Public Lat1 As Single
        Public Lat2 As Single
        ''' <summary>
        ''' Background, frame, missing-value and report settings. GestionCARTE and the Defaut group
        ''' both fill these strings.
        ''' </summary>
        Public BackArrierePlan As String
        Public BackCadre As String
        Public BackMissing As String
        Public BackRapport As String
        Public Legende As String
        Public Etiquette As String
        Public Titre As String
        ''' <summary>
        ''' Default styles, then hover and selection styles. They are written to the Defaut and
        ''' Selection groups and can be set through CARTE options.
        ''' </summary>
        Public DefautZone As String
        Public DefautPolygone As String
        Public DefautBord As String
        Public DefautPuce As String
        Public SurvolBack As String
        Public SurvolPuce As String
        Public SurvolBord As String
        Public SelectionBack As String
        Public SelectionPuce As String
        Public SelectionBord As String
        Public Fiches As String
        ''' <summary>
        ''' Default scheme names. SchemaBordureDefaut is the only one of these five that GetXElement
        ''' does not write.
        ''' </summary>
        Public SchemaCouleurDefaut As String
        Public SchemaPuceDefaut As String
        Public SchemaBordureDefaut As String
        Public SchemaCouleurDefautFlux As String
        Public SchemaCouleurDefautReseaux As String
        Public ModeExport As Boolean
        ''' <summary>
        ''' Divisor used by GetRapportResolution96.
        ''' </summary>
        Public ImageResolution As Integer
        ''' <summary>
        ''' The frame size goes to the Size group, and the map position and size go to Bounds; Load
        ''' writes these back through Déclarations.CONFIG.CARTE.
        ''' </summary>
        Public CadreWidth As Integer
        Public CadreHeight As Integer
        Public CarteTop As Integer
        Public CarteLeft As Integer
        Public CarteWidth As Integer
        Public CarteHeight As Integer
        ''' <summary>
        ''' Library-prefixed name of the default base map, resolved to a .msh file by
        ''' GetDefautFondDeCarte.
        ''' </summary>
        Public FondCarteDefaut As String
        Public mAPTEXTManquant As String
        ''' <summary>
        ''' From here to the end of the field list, none of the fields are written by GetXElement,
        ''' so the XML file does not keep them.
        ''' </summary>
        Public IsAssistantDemarrage As Boolean
        Public IsGenereCodePGM As Boolean
        Public IGNIsOK As Boolean
        Public IGNTexte As String
        Public IGNColor As Color
        Public IGNPolice As Font
        Public IGNAligne As Integer
        Public ECHPctWidth As Single
        Public ECHVInter As Single
        Public ECHVFinal As Single
        Public ECHEpaisseur As Integer
        Public ECHColRect As Color
        Public ECHColText As Color
        Public ECHF As Font
        Public ECHVFormat As String
        Public ECHUnite As String
        Public ECHIsAffiche As Boolean
        Public ECHPosX As Integer
        Public ECHPosY As Integer
        Public LegIsGraphVisible As Boolean
        Public LegHauteurDegrade As Integer
        Public LegOrientation As Integer
        Public LegIsAfficheLabel As Boolean
        Public LegTexteGlobal As String
        Public LegMacroTexte As String
        Public LegFirstMacroTexte As String
        Public LegLastMacroTexte As String
        Public LegGraphTop As Integer
        Public LegGraphLeft As Integer
        Public LegGraphWidth As Integer
        Public LegGraphHeight As Integer
        Public RappPosition As Point
        Public RappSize As Size
        Public RappIsPlein As Boolean
        Public RappIsBord As Boolean
        Public RappColBack As Color
        Public RappIsRepart As Boolean
        Public RappIsHisto As Boolean
        Public RappIsMoustache As Boolean
        Public GRF As Font
        Public GRCouleurPolice As Color
        Public GRFormatValeur As String
        Public GRIsBordCadre As Boolean
        Public GRIsText As Boolean
        Public GRIsVerticaleBox As Boolean
        Public GRIsDensite As Boolean
        Public GRLoi As Integer
        Public GRCouleurLoi As Color
        Public GRParamLoi1 As Double
        Public GRParamLoi2 As Double
        Public GRNbClasses As Integer
        Public GRCouleurTransparent As Color
        Public GRIsCouleurTransparent As Boolean
        Public GRListeHRef As String
        Public TexteTitre As String
        Public FLUXCouleur As Color
        Public FLUXLargeurMax As Integer
        Public FLUXLargeurMin As Integer
        Public FLUXStartCap As Integer
        Public FLUXEndCap As Integer
        Public FLUXTypeDeLigne As Integer
        Public FLegF As Font
        Public FLegColTextTitre As Color
        Public FLegColText As Color
        Public FLegFormatValeur As String
        Public FLegHeightPuce As Integer
        Public FLegWidthPuce As Integer
        Public FLegEspacePuces As Integer
        Public FLegOrientation As Integer
        Public FLegIsAfficheBord As Boolean
        Public FLegIsNomGroupe As Boolean
        Public FLegX As Integer
        Public FLegY As Integer
        Public FLegWLine As Integer

        ''' <summary>
        ''' Scale factor from the export resolution back to 96 dpi: 300 gives 96 / 300 = 0.32, and
        ''' 96 gives 1. VB's / divides in floating point, so a resolution of 0 yields infinity
        ''' rather than an exception.
        ''' </summary>
        Public Function GetRapportResolution96() As Single
            Return 96 / ImageResolution
        End Function

        ''' <summary>
        ''' Returns the font object it receives, unchanged.
        ''' </summary>
        Public Function GetFontExport(ByVal F As Font) As Font
            Return F
        End Function

        ''' <summary>
        ''' Also returns the font object it receives, unchanged.
        ''' </summary>
        Public Function GetFontDessin(ByVal F As Font) As Font
            Return F
        End Function

        ''' <summary>
        ''' Resolves the default base map in three steps: the stored name as given, then that name
        ''' inside the SOURCES library, then a fixed file in SOURCES. A stored name Monde that
        ''' exists only as SOURCES.Monde is rewritten to SOURCES.Monde, so the next call succeeds at
        ''' the first step. The last path is returned without checking that the file exists.
        ''' </summary>
        Public Function GetDefautFondDeCarte() As String
            Dim F As String = RenvoiFichier(FondCarteDefaut, ".msh")
            If System.IO.File.Exists(F) Then Return F
            F = RenvoiFichier("SOURCES." & FondCarteDefaut, ".msh")
            If System.IO.File.Exists(F) Then
                FondCarteDefaut = "SOURCES." & FondCarteDefaut
                Return F
            End If
            Return RenvoiFichier("SOURCES.FranceDepIGN_GEOREF", ".msh")
        End Function

        ''' <summary>
        ''' Seven groups under Carte: Fond, Defaut, Selection, Schemas, Bounds, LL and Size. The
        ''' base-map name goes into an element also named Carte nested inside Fond, which matters
        ''' for Load because that inner element matches the same Descendants search as the section
        ''' itself.
        ''' </summary>
        Public Function GetXElement(ByVal ns As XNamespace) As XElement
            Dim llist As XElement = New XElement(ns + "Carte",
                                                 New XElement(ns + "Fond",
                                                            New XElement(ns + "Carte", FondCarteDefaut),
                                                            New XElement(ns + "Raster", OpenRaster),
                                                            New XElement(ns + "IsFond", IsFond.ToString),
                                                            New XElement(ns + "IsRaster", IsRaster.ToString)),
                                                 New XElement(ns + "Defaut",
                                                            New XElement(ns + "ArrierePlan", BackArrierePlan),
                                                            New XElement(ns + "Cadre", BackCadre),
                                                            New XElement(ns + "Legende", Legende),
                                                            New XElement(ns + "Fiches", Fiches),
                                                            New XElement(ns + "Etiquette", Etiquette),
                                                            New XElement(ns + "Rapport", BackRapport),
                                                            New XElement(ns + "Manquant", BackMissing),
                                                            New XElement(ns + "TexteManquant", mAPTEXTManquant),
                                                            New XElement(ns + "DefautZone", DefautZone),
                                                            New XElement(ns + "DefautPolygone", DefautPolygone),
                                                            New XElement(ns + "DefautBord", DefautBord),
                                                            New XElement(ns + "DefautPuce", DefautPuce)),
                                                 New XElement(ns + "Selection",
                                                            New XElement(ns + "SelectionBack", SelectionBack),
                                                            New XElement(ns + "SelectionPuce", SelectionPuce),
                                                            New XElement(ns + "SelectionBord", SelectionBord),
                                                            New XElement(ns + "SurvolBack", SurvolBack),
                                                            New XElement(ns + "SurvolPuce", SurvolPuce),
                                                            New XElement(ns + "SurvolBord", SurvolBord)),
                                                 New XElement(ns + "Schemas",
                                                            New XElement(ns + "SchemaCouleurDefaut", SchemaCouleurDefaut),
                                                            New XElement(ns + "SchemaPuceDefaut", SchemaPuceDefaut),
                                                            New XElement(ns + "SchemaCouleurDefautFlux", SchemaCouleurDefautFlux),
                                                            New XElement(ns + "SchemaCouleurDefautReseaux", SchemaCouleurDefautReseaux)),
                                                            New XElement(ns + "Bounds",
                                                                        New XElement(ns + "X", CarteLeft.ToString),
                                                                        New XElement(ns + "Y", CarteTop.ToString),
                                                                        New XElement(ns + "Width", CarteWidth.ToString),
                                                                        New XElement(ns + "Height", CarteHeight.ToString)),
                                                            New XElement(ns + "LL",
                                                                        New XElement(ns + "Longitude1", Lon1.ToString),
                                                                        New XElement(ns + "Longitude2", Lon2.ToString),
                                                                        New XElement(ns + "Latitude1", Lat1.ToString),
                                                                        New XElement(ns + "Latitude2", Lat2.ToString)),
                                                            New XElement(ns + "Size",
                                                                        New XElement(ns + "Width", CadreWidth.ToString),
                                                                        New XElement(ns + "Height", CadreHeight.ToString)))
            Return llist
        End Function

        Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
            ' Searching descendants for Carte returns both the section element and the Carte child
            ' of Fond. For that inner element every sub-query is empty, so each Count > 0 guard
            ' below skips it and only the section element changes anything. A group that is
            ' present but misses one of its children throws during enumeration.
            Dim points As Object = From pts In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "Carte") _
                        Select New MyCarteXMLHelper With {.Fond = (From xfond In pts.Descendants(fTcx + "Fond") _
                                                                  Select New MyCarteFondXMLHelper With {.FondCarte = xfond.Element(fTcx + "Carte").Value, _
                                                         .OpenRaster = xfond.Element(fTcx + "Raster").Value, _
                                                         .IsFond = xfond.Element(fTcx + "IsFond").Value, _
                                                         .IsRaster = xfond.Element(fTcx + "IsRaster").Value}), _
                             .Defauts = (From xdefaut In pts.Descendants(fTcx + "Defaut") _
                                         Select New MyCarteDefautXMLHelper With {.ArrierePlan = xdefaut.Element(fTcx + "ArrierePlan").Value, _
                          .Cadre = xdefaut.Element(fTcx + "Cadre").Value, _
                          .DefautBord = xdefaut.Element(fTcx + "DefautBord").Value, _
                          .DefautPolygone = xdefaut.Element(fTcx + "DefautPolygone").Value, _
                          .DefautPuce = xdefaut.Element(fTcx + "DefautPuce").Value, _
                          .DefautZone = xdefaut.Element(fTcx + "DefautZone").Value, _
                          .Etiquette = xdefaut.Element(fTcx + "Etiquette").Value, _
                          .Fiches = xdefaut.Element(fTcx + "Fiches").Value, _
                          .Legende = xdefaut.Element(fTcx + "Legende").Value, _
                          .Manquant = xdefaut.Element(fTcx + "Manquant").Value, _
                          .Rapport = xdefaut.Element(fTcx + "Rapport").Value, _
                          .TexteManquant = xdefaut.Element(fTcx + "TexteManquant").Value}), _
                             .Selections = (From xselection In pts.Descendants(fTcx + "Selection") _
                                            Select New MyCarteSelectionXMLHelper With {.SelectionBack = xselection.Element(fTcx + "SelectionBack").Value, _
                       .SelectionBord = xselection.Element(fTcx + "SelectionBord").Value, _
                       .SelectionPuce = xselection.Element(fTcx + "SelectionPuce").Value, _
                       .SurvolBack = xselection.Element(fTcx + "SurvolBack").Value, _
                       .SurvolBord = xselection.Element(fTcx + "SurvolBord").Value, _
                       .SurvolPuce = xselection.Element(fTcx + "SurvolPuce").Value}), _
            .Schemas = (From xschema In pts.Descendants(fTcx + "Schemas") _
                        Select New MyCarteSchemaXMLHelper With {.SchemaCouleur = xschema.Element(fTcx + "SchemaCouleurDefaut").Value, _
                  .SchemaPuce = xschema.Element(fTcx + "SchemaPuceDefaut").Value, _
                  .SchemaFlux = xschema.Element(fTcx + "SchemaCouleurDefautFlux").Value, _
                  .SchemaReseau = xschema.Element(fTcx + "SchemaCouleurDefautReseaux").Value}), _
            .Bounds = (From xbounds In pts.Descendants(fTcx + "Bounds") _
                        Select New MyCarteBoundsXMLHelper With {.X = xbounds.Element(fTcx + "X").Value, _
                  .Y = xbounds.Element(fTcx + "Y").Value, _
                  .Width = xbounds.Element(fTcx + "Width").Value, _
                  .Height = xbounds.Element(fTcx + "Height").Value}), _
            .LL = (From xll In pts.Descendants(fTcx + "LL") _
                        Select New MyCarteBoundsXMLHelper With {.X = xll.Element(fTcx + "Longitude1").Value, _
                  .Y = xll.Element(fTcx + "Longitude2").Value, _
                  .Width = xll.Element(fTcx + "Latitude1").Value, _
                  .Height = xll.Element(fTcx + "Latitude2").Value}), _
        .Size = (From xsize In pts.Descendants(fTcx + "Size") _
                   Select New MyCarteSizeXMLHelper With {.X = xsize.Element(fTcx + "Width").Value, _
  .Y = xsize.Element(fTcx + "Height").Value})}
            ' Each group is used only if present, and only its first occurrence counts.
            For Each p As MyCarteXMLHelper In points
                If p.Bounds.Count > 0 Then
                    Dim b As MyCarteBoundsXMLHelper = p.Bounds(0)
                    ' Bounds and Size values go into Déclarations.CONFIG.CARTE rather than Me, so
                    ' they reach this object only when Me is that global instance. Text that is
                    ' not an integer sets the field to 0.
                    Integer.TryParse(b.X, Déclarations.CONFIG.CARTE.CarteLeft)
                    Integer.TryParse(b.Y, Déclarations.CONFIG.CARTE.CarteTop)
                    Integer.TryParse(b.Width, Déclarations.CONFIG.CARTE.CarteWidth)
                    Integer.TryParse(b.Height, Déclarations.CONFIG.CARTE.CarteHeight)
                End If
                If p.LL.Count > 0 Then
                    Dim ll As MyCarteBoundsXMLHelper = p.LL(0)
                    ' Commas are replaced by dots before parsing with the invariant culture,
                    ' e.g. "2,35" becomes "2.35", so values written with either separator read
                    ' back as 2.35. GetXElement writes these four values with ToString under
                    ' the current culture.
                    Single.TryParse(ll.X.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, Déclarations.CONFIG.CARTE.Lon1)
                    Single.TryParse(ll.Y.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, Déclarations.CONFIG.CARTE.Lon2)
                    Single.TryParse(ll.Width.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, Déclarations.CONFIG.CARTE.Lat1)
                    Single.TryParse(ll.Height.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, Déclarations.CONFIG.CARTE.Lat2)
                End If
                ' The Size helper holds the frame width in X and its height in Y.
                If p.Size.Count > 0 Then
                    Dim sz As MyCarteSizeXMLHelper = p.Size(0)
                    Integer.TryParse(sz.X, Déclarations.CONFIG.CARTE.CadreWidth)
                    Integer.TryParse(sz.Y, Déclarations.CONFIG.CARTE.CadreHeight)
                End If
                ' String fields are copied as read; an empty element gives an empty string.
                If p.Defauts.Count > 0 Then
                    Dim d As MyCarteDefautXMLHelper = p.Defauts(0)
                    Me.BackArrierePlan = d.ArrierePlan
                    Me.BackCadre = d.Cadre
                    Me.DefautBord = d.DefautBord
                    Me.DefautPolygone = d.DefautPolygone
                    Me.DefautPuce = d.DefautPuce
                    Me.DefautZone = d.DefautZone
                    Me.Etiquette = d.Etiquette
                    Me.Fiches = d.Fiches
                    Me.Legende = d.Legende
                    Me.BackMissing = d.Manquant
                    Me.BackRapport = d.Rapport
                    Me.mAPTEXTManquant = d.TexteManquant
                End If
                If p.Schemas.Count > 0 Then
                    Dim s As MyCarteSchemaXMLHelper = p.Schemas(0)
                    Me.SchemaCouleurDefaut = s.SchemaCouleur
                    Me.SchemaCouleurDefautFlux = s.SchemaFlux
                    Me.SchemaPuceDefaut = s.SchemaPuce
                    Me.SchemaCouleurDefautReseaux = s.SchemaReseau
                End If
                If p.Selections.Count > 0 Then
                    Dim s As MyCarteSelectionXMLHelper = p.Selections(0)
                    Me.SelectionBack = s.SelectionBack
                    Me.SelectionBord = s.SelectionBord
                    Me.SelectionPuce = s.SelectionPuce
                    Me.SurvolBack = s.SurvolBack
                    Me.SurvolBord = s.SurvolBord
                    Me.SurvolPuce = s.SurvolPuce
                End If
                ' FondCarteDefaut comes back as text only, and it is resolved when
                ' GetDefautFondDeCarte runs. Text other than True or False sets IsFond and
                ' IsRaster to False.
                If p.Fond.Count > 0 Then
                    Dim f As MyCarteFondXMLHelper = p.Fond(0)
                    Me.FondCarteDefaut = f.FondCarte
                    Me.OpenRaster = f.OpenRaster
                    Boolean.TryParse(f.IsFond, Me.IsFond)
                    Boolean.TryParse(f.IsRaster, Me.IsRaster)
                End If
            Next
        End Sub

#Region "Gestions Serialisation"
        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Runs the parameterless constructor, then lets MySerialiseur.SetValues apply the
            ' stored data to Me.
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Enregistre la config pour la sérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region
    End Class

#End Region

#Region "Classe de configuration du journal"

    ''' <summary>
    ''' Classe de configuration du journal
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class JournalCONFIG
        Implements ISerializable

        ''' <summary>
        ''' Journal colours: one FontCONFIG for each message kind (NOTE, ERREUR, ATTENTION and
        ''' normal text), the same prefixes that SetProcOptions and the exception classes put in
        ''' front of their messages, each with a colour and a style.
        ''' </summary>
        Public mBackColor As Color
        Public mColNOTE As FontCONFIG = New FontCONFIG()
        Public mColERREUR As FontCONFIG = New FontCONFIG()
        Public mColATTENTION As FontCONFIG = New FontCONFIG()
        Public mColNORMALE As FontCONFIG = New FontCONFIG()
        Public mFont As Font
        ''' <summary>
        ''' Path of the current log file. It is marked NonSerialized and not written to the XML, so
        ''' only SetNewJournalFile sets it.
        ''' </summary>
        <NonSerialized()> Public mFile As String

        Public mNumBack As Color
        Public mNumSel As Color
        Public mNumNormal As Color
        ''' <summary>
        ''' Line numbers hidden and journal docked at the start; both flags are saved as True or
        ''' False text.
        ''' </summary>
        Public mIsNum As Boolean = False
        Public mIsDock As Boolean = True

        ''' <summary>
        ''' Defaults: white background, chocolate notes, red errors, green warnings, black normal
        ''' text, all Regular, with a 9 point Arial font.
        ''' </summary>
        Public Sub New()
            mBackColor = System.Drawing.Color.White
            mColNOTE.Couleur = System.Drawing.Color.Chocolate
            mColNOTE.Style = System.Drawing.FontStyle.Regular
            mColERREUR.Couleur = System.Drawing.Color.Red
            mColERREUR.Style = System.Drawing.FontStyle.Regular
            mColATTENTION.Couleur = System.Drawing.Color.Green
            mColATTENTION.Style = System.Drawing.FontStyle.Regular
            mColNORMALE.Couleur = System.Drawing.Color.Black
            mColNORMALE.Style = System.Drawing.FontStyle.Regular
            mNumBack = System.Drawing.Color.LightGray
            mNumSel = System.Drawing.Color.Red
            mNumNormal = System.Drawing.Color.Blue
            mIsNum = False
            mIsDock = True
            mFont = New Font("Arial", 9)
        End Sub

        <System.ComponentModel.Description("Couleur d'arrière plan"), System.ComponentModel.Category("Couleurs")> Public Property BackColor As Color
            Get
                Return mBackColor
            End Get
            Set(ByVal Value As Color)
                mBackColor = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur et style des NOTES"), System.ComponentModel.Category("Mots clés")> Public Property NOTE As FontCONFIG
            Get
                Return mColNOTE
            End Get
            Set(ByVal Value As FontCONFIG)
                mColNOTE = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur et style des ERREUR"), System.ComponentModel.Category("Mots clés")> Public Property ERREUR As FontCONFIG
            Get
                Return mColERREUR
            End Get
            Set(ByVal Value As FontCONFIG)
                mColERREUR = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur et style des ATTENTION"), System.ComponentModel.Category("Mots clés")> Public Property ATTENTION As FontCONFIG
            Get
                Return mColATTENTION
            End Get
            Set(ByVal Value As FontCONFIG)
                mColATTENTION = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur et style du texte normale "), System.ComponentModel.Category("Mots clés")> Public Property NORMALE As FontCONFIG
            Get
                Return mColNORMALE
            End Get
            Set(ByVal Value As FontCONFIG)
                mColNORMALE = Value
            End Set
        End Property
        <System.ComponentModel.Description("Police de caractères"), System.ComponentModel.Category("Police")> Public Property Font As Font
            Get
                Return mFont
            End Get
            Set(ByVal Value As Font)
                mFont = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur d'arrière plan des numéros de ligne"), System.ComponentModel.Category("Numéros de lignes")> Public Property NumberBackColor As Color
            Get
                Return mNumBack
            End Get
            Set(ByVal Value As Color)
                mNumBack = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur du numéro de ligne en cours"), System.ComponentModel.Category("Numéros de lignes")> Public Property NumberSelected As Color
            Get
                Return mNumSel
            End Get
            Set(ByVal Value As Color)
                mNumSel = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des numéros de ligne normale"), System.ComponentModel.Category("Numéros de lignes")> Public Property NumberNormal As Color
            Get
                Return mNumNormal
            End Get
            Set(ByVal Value As Color)
                mNumNormal = Value
            End Set
        End Property

        <System.ComponentModel.Description("Affiche ou non les numéros de ligne"), System.ComponentModel.Category("Numéros de lignes"), System.ComponentModel.DefaultValue(True)> _
        Public Property IsNumber As Boolean
            Get
                Return mIsNum
            End Get
            Set(ByVal value As Boolean)
                mIsNum = value
            End Set
        End Property


        ''' <summary>
        ''' Writes colours, flags, font and the four message styles under the Journal element, using
        ''' the same MyXML helpers as the editor. mFile is not written.
        ''' </summary>
        Public Overloads Function GetXElement(ByVal ns As XNamespace) As XElement
            Dim llist As XElement = New XElement(ns + "Journal",
                                                 New XElement(ns + "BackColor", MyXML.GetXMLColor(mBackColor)),
                                                 New XElement(ns + "NumBack", MyXML.GetXMLColor(mNumBack)),
                                                 New XElement(ns + "NumSel", MyXML.GetXMLColor(mNumSel)),
                                                 New XElement(ns + "NumNormal", MyXML.GetXMLColor(mNumNormal)),
                                                 New XElement(ns + "IsNum", mIsNum.ToString),
                                                 New XElement(ns + "IsDock", mIsDock.ToString),
                                                 New XElement(ns + "Police", MyXML.GetXMLFont(mFont)),
                                                 New XElement(ns + "ColNOTE", MyXML.GetXMLFontConfig(mColNOTE)),
                                                 New XElement(ns + "ColERREUR", MyXML.GetXMLFontConfig(mColERREUR)),
                                                 New XElement(ns + "ColATTENTION", MyXML.GetXMLFontConfig(mColATTENTION)),
                                                 New XElement(ns + "ColNORMALE", MyXML.GetXMLFontConfig(mColNORMALE))
                                                 )
            Return llist
        End Function

        ''' <summary>
        ''' Same pattern as the editor: all eleven children must exist or the For Each throws, and
        ''' text other than True or False sets IsNum and IsDock to False.
        ''' </summary>
        Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
            Dim points As Object = From pts In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "Journal") _
                        Select New MyJournalXMLHelper With {.BackColor = pts.Element(fTcx + "BackColor").Value, _
                                                            .ColATTENTION = pts.Element(fTcx + "ColATTENTION").Value, _
                 .ColERREUR = pts.Element(fTcx + "ColERREUR").Value, _
                 .ColNORMALE = pts.Element(fTcx + "ColNORMALE").Value, _
                 .ColNOTE = pts.Element(fTcx + "ColNOTE").Value, _
                 .IsDock = pts.Element(fTcx + "IsDock").Value, _
                 .IsNum = pts.Element(fTcx + "IsNum").Value, _
                .Font = pts.Element(fTcx + "Police").Value, _
                .NumSel = pts.Element(fTcx + "NumSel").Value, _
                .NumBack = pts.Element(fTcx + "NumBack").Value, _
                .NumNormal = pts.Element(fTcx + "NumNormal").Value}
            For Each p As MyJournalXMLHelper In points
                Me.mBackColor = MyXML.GetColorFromXML3(p.BackColor)
                mNumBack = MyXML.GetColorFromXML3(p.NumBack)
                mNumNormal = MyXML.GetColorFromXML3(p.NumNormal)
                mNumSel = MyXML.GetColorFromXML3(p.NumSel)
                mColATTENTION = MyXML.GetFontConfigFromXML(p.ColATTENTION)
                mColERREUR = MyXML.GetFontConfigFromXML(p.ColERREUR)
                mColNORMALE = MyXML.GetFontConfigFromXML(p.ColNORMALE)
                mColNOTE = MyXML.GetFontConfigFromXML(p.ColNOTE)
                mFont = MyXML.GetFontFromXML(p.Font)
                Boolean.TryParse(p.IsNum, Me.mIsNum)
                Boolean.TryParse(p.IsDock, Me.mIsDock)
            Next
        End Sub

        ''' <summary>
        ''' Picks the first unused name Journal_N.log in the JOURNAL library, counting N from 1:
        ''' with Journal_1.log and Journal_2.log present it picks Journal_3.log. The file is not
        ''' created here, so two calls before anything writes to it return the same name.
        ''' </summary>
        Public Sub SetNewJournalFile()
            Dim I As Integer
            ' An unknown JOURNAL library gives an empty string, which turns the candidate into
            ' \Journal_1.log at the root of the current drive.
            Dim PA As String = CONFIG.GENERAL.mLibs("JOURNAL")
            Dim K As String = "Journal_"
            I = 1
            Do While File.Exists(PA & "\" & K & I.ToString & ".log")
                I += 1
            Loop
            mFile = PA & "\" & K & I.ToString & ".log"
        End Sub

#Region "Gestions Serialisation"
        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The parameterless constructor sets the default colours and font before
            ' MySerialiseur.SetValues applies the stored data.
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Enregistre la config pour la sérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region
    End Class

#End Region

#Region "Classe de configuration des données de structures"

    ''' <summary>
    ''' Classe de configuration de l'éditeur des données
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class DonneesCONFIG
        Implements ISerializable

        ''' <summary>
        ''' Data-grid settings: font, alternating cell gradients (11 and 12 for odd cells, 21 and 22
        ''' for even ones, as the property descriptions say), observation colours, selection colours
        ''' and variable-title colours.
        ''' </summary>
        Private mF As Font
        Private mDegrade11, mDegrade12, mDegrade21, mDegrade22, mDegradeObs1, mDegradeObs2 As Color
        Private mTextColorSel, mTextColor, mTextObsColor, mBordSel, mBord, mTitreColor, mTitreColorSel As Color
        Private mTitreDegrade1, mTitreDegrade2, mTitreBordSel, mTitreBord As Color
        ''' <summary>
        ''' mIsObs backs the IsNumber property and is written as IsObs in the XML.
        ''' </summary>
        Private mIsObs, mIsLabel As Boolean
        ''' <summary>
        ''' Maximum column width, 150 by default, saved as integer text.
        ''' </summary>
        Private mMaxWidth As Integer

        ''' <summary>
        ''' Defaults: white odd cells, a light-gray gradient on even cells, red selection, gray
        ''' title border, labels shown, observation numbers hidden, and an 8 point Arial font.
        ''' </summary>
        Public Sub New()
            Me.mDegrade11 = Color.White
            Me.mDegrade12 = Color.White
            Me.mDegrade21 = Color.White
            Me.mDegrade22 = Color.LightGray
            Me.mDegradeObs1 = Color.LightGray
            Me.mDegradeObs2 = Color.LightGray
            Me.mTextColorSel = Color.Red
            Me.mTextColor = Color.Black
            Me.mTextObsColor = Color.Black
            Me.mBordSel = Color.Red
            Me.mBord = Color.Black
            Me.mTitreColor = Color.Black
            Me.mTitreColorSel = Color.Black
            Me.mTitreDegrade1 = Color.LightGray
            Me.mTitreDegrade2 = Color.LightGray
            Me.mTitreBordSel = Color.Red
            Me.mTitreBord = Color.Gray
            Me.mIsObs = False
            Me.mIsLabel = True
            Me.mMaxWidth = 150
            Me.mF = New Font("Arial", 8, FontStyle.Regular)
        End Sub

        ''' <summary>
        ''' Police de caractères
        ''' </summary>
        ''' <remarks></remarks>
        <System.ComponentModel.Category("Police"), System.ComponentModel.Description("Police de caractères")> Public Property Font() As Font
            Get
                Return mF
            End Get
            Set(ByVal Value As Font)
                mF = Value
            End Set
        End Property
        <System.ComponentModel.Category("Cellules"), System.ComponentModel.Description("Couleur des cellules impaires")> Public Property Degrade11() As Color
            Get
                Return mDegrade11
            End Get
            Set(ByVal Value As Color)
                mDegrade11 = Value
            End Set
        End Property

        <System.ComponentModel.Category("Cellules"), System.ComponentModel.Description("Couleur du dégradé des cellules impaires")> Public Property Degrade12() As Color
            Get
                Return mDegrade12
            End Get
            Set(ByVal Value As Color)
                mDegrade12 = Value
            End Set
        End Property
        <System.ComponentModel.Description("Couleur des cellules paires"), System.ComponentModel.Category("Cellules")> Public Property Degrade21() As Color
            Get
                Return mDegrade21
            End Get
            Set(ByVal Value As Color)
                mDegrade21 = Value
            End Set
        End Property

        <System.ComponentModel.Category("Cellules"), System.ComponentModel.Description("Couleur du dégradé des cellules paires")> Public Property Degrade22() As Color
            Get
                Return mDegrade22
            End Get
            Set(ByVal Value As Color)
                mDegrade22 = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des observations"), System.ComponentModel.Category("Observations")> Public Property DegradeObs1() As Color
            Get
                Return mDegradeObs1
            End Get
            Set(ByVal Value As Color)
                mDegradeObs1 = Value
            End Set
        End Property

        <System.ComponentModel.Category("Observations"), System.ComponentModel.Description("Couleur du dégradé des observations")> Public Property DegradeObs2() As Color
            Get
                Return mDegradeObs2
            End Get
            Set(ByVal Value As Color)
                mDegradeObs2 = Value
            End Set
        End Property
        <System.ComponentModel.Description("Couleur des noms de variables"), System.ComponentModel.Category("Variables")> Public Property TitreDegrade1() As Color
            Get
                Return mTitreDegrade1
            End Get
            Set(ByVal Value As Color)
                mTitreDegrade1 = Value
            End Set
        End Property

        <System.ComponentModel.Category("Variables"), System.ComponentModel.Description("Couleur du dégradé des noms de variables")> Public Property TitreDegrade2() As Color
            Get
                Return mTitreDegrade2
            End Get
            Set(ByVal Value As Color)
                mTitreDegrade2 = Value
            End Set
        End Property
        <System.ComponentModel.Category("Cellules"), System.ComponentModel.Description("Couleur des bordures des cellules")> Public Property Bord() As Color
            Get
                Return mBord
            End Get
            Set(ByVal Value As Color)
                mBord = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur des bordures des cellules selectionnées"), System.ComponentModel.Category("Cellules")> Public Property BordSel() As Color
            Get
                Return mBordSel
            End Get
            Set(ByVal Value As Color)
                mBordSel = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur du texte des cellules"), System.ComponentModel.Category("Cellules")> Public Property TextColor() As Color
            Get
                Return mTextColor
            End Get
            Set(ByVal Value As Color)
                mTextColor = Value
            End Set
        End Property

        <System.ComponentModel.Category("Cellules"), System.ComponentModel.Description("Couleur du texte des cellules sélectionnées")> Public Property TextColorSel() As Color
            Get
                Return mTextColorSel
            End Get
            Set(ByVal Value As Color)
                mTextColorSel = Value
            End Set
        End Property
        <System.ComponentModel.Description("Couleur du texte des observations"), System.ComponentModel.Category("Observations")> Public Property TextObsColor() As Color
            Get
                Return mTextObsColor
            End Get
            Set(ByVal Value As Color)
                mTextObsColor = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur de la bordure des noms de variables"), System.ComponentModel.Category("Variables")> Public Property TitreBord() As Color
            Get
                Return mTitreBord
            End Get
            Set(ByVal Value As Color)
                mTitreBord = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur de la bordure des noms de variables sélectionnés"), System.ComponentModel.Category("Variables")> Public Property TitreBordSel() As Color
            Get
                Return mTitreBordSel
            End Get
            Set(ByVal Value As Color)
                mTitreBordSel = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur du texte des noms de variables"), System.ComponentModel.Category("Variables")> Public Property TitreColor() As Color
            Get
                Return mTitreColor
            End Get
            Set(ByVal Value As Color)
                mTitreColor = Value
            End Set
        End Property

        <System.ComponentModel.Description("Couleur du texte des noms de variables sélectionnés"), System.ComponentModel.Category("Variables")> Public Property TitreColorSel() As Color
            Get
                Return mTitreColorSel
            End Get
            Set(ByVal Value As Color)
                mTitreColorSel = Value
            End Set
        End Property
        <System.ComponentModel.Category("Variables"), System.ComponentModel.Description("Largeur maximum des colonnes")> Public Property MaxWidth() As Integer
            Get
                Return mMaxWidth
            End Get
            Set(ByVal Value As Integer)
                mMaxWidth = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes mIsObs under the name IsNumber; GetXElement and Load use the IsObs element for
        ''' it.
        ''' </summary>
        <System.ComponentModel.Description("Affiche ou non les numéros de ligne"), System.ComponentModel.Category("Numéros de lignes"), System.ComponentModel.DefaultValue(True)> _
        Public Property IsNumber As Boolean
            Get
                Return mIsObs
            End Get
            Set(ByVal value As Boolean)
                mIsObs = value
            End Set
        End Property

        <System.ComponentModel.DefaultValue(False), System.ComponentModel.Description("Affiche les labels au lieu des noms de variables"), System.ComponentModel.Category("Variables")> Public Property IsLabel() As Boolean
            Get
                Return mIsLabel
            End Get
            Set(ByVal Value As Boolean)
                mIsLabel = Value
            End Set
        End Property


        ''' <summary>
        ''' Every colour goes through MyXML.GetXMLColor and the font goes into a Police element. The
        ''' element names match the property names, so Load reads them back one to one.
        ''' </summary>
        Public Overloads Function GetXElement(ByVal ns As XNamespace) As XElement
            Dim llist As XElement = New XElement(ns + "Donnees",
                                                 New XElement(ns + "Degrade11", MyXML.GetXMLColor(mDegrade11)),
                                                 New XElement(ns + "Degrade12", MyXML.GetXMLColor(mDegrade12)), _
                                                 New XElement(ns + "Degrade21", MyXML.GetXMLColor(mDegrade21)), _
                                                 New XElement(ns + "Degrade22", MyXML.GetXMLColor(mDegrade22)), _
                                                 New XElement(ns + "DegradeObs1", MyXML.GetXMLColor(mDegradeObs1)), _
                                                 New XElement(ns + "DegradeObs2", MyXML.GetXMLColor(mDegradeObs2)), _
                                                 New XElement(ns + "TextColorSel", MyXML.GetXMLColor(mTextColorSel)), _
                                                 New XElement(ns + "TextColor", MyXML.GetXMLColor(mTextColor)), _
                                                 New XElement(ns + "TextObsColor", MyXML.GetXMLColor(mTextObsColor)), _
                                                 New XElement(ns + "BordSel", MyXML.GetXMLColor(mBordSel)), _
                                                 New XElement(ns + "Bord", MyXML.GetXMLColor(mBord)), _
                                                 New XElement(ns + "TitreColor", MyXML.GetXMLColor(mTitreColor)), _
                                                 New XElement(ns + "TitreColorSel", MyXML.GetXMLColor(mTitreColorSel)), _
                                                 New XElement(ns + "TitreDegrade1", MyXML.GetXMLColor(mTitreDegrade1)), _
                                                 New XElement(ns + "TitreDegrade2", MyXML.GetXMLColor(mTitreDegrade2)), _
                                                 New XElement(ns + "TitreBordSel", MyXML.GetXMLColor(mTitreBordSel)), _
                                                 New XElement(ns + "TitreBord", MyXML.GetXMLColor(mTitreBord)), _
                                                 New XElement(ns + "IsObs", mIsObs.ToString), _
                                                 New XElement(ns + "IsLabel", mIsLabel.ToString), _
                                                 New XElement(ns + "MaxWidth", mMaxWidth.ToString),
                                                 New XElement(ns + "Police", MyXML.GetXMLFont(mF)))

            Return llist
        End Function

        ''' <summary>
        ''' Values are applied through the properties rather than the fields. For the three TryParse
        ''' calls, VB passes each property by reference through a temporary and writes it back
        ''' afterwards, so a failed parse still sets the property to False or 0.
        ''' </summary>
        Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
            Dim points As Object = From pts In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "Donnees") _
                        Select New MyDonneesXMLHelper With {.Bord = pts.Element(fTcx + "Bord").Value, _
                                                            .BordSel = pts.Element(fTcx + "BordSel").Value, _
                      .Degrade11 = pts.Element(fTcx + "Degrade11").Value, _
                      .Degrade12 = pts.Element(fTcx + "Degrade12").Value, _
                      .Degrade21 = pts.Element(fTcx + "Degrade21").Value, _
                      .Degrade22 = pts.Element(fTcx + "Degrade22").Value, _
                      .DegradeObs1 = pts.Element(fTcx + "DegradeObs1").Value, _
                      .DegradeObs2 = pts.Element(fTcx + "DegradeObs2").Value, _
                      .F = pts.Element(fTcx + "Police").Value, _
                      .IsLabel = pts.Element(fTcx + "IsLabel").Value, _
                      .IsObs = pts.Element(fTcx + "IsObs").Value, _
                      .MaxWidth = pts.Element(fTcx + "MaxWidth").Value, _
                      .TextColor = pts.Element(fTcx + "TextColor").Value, _
                      .TextColorSel = pts.Element(fTcx + "TextColorSel").Value, _
                      .TextObsColor = pts.Element(fTcx + "TextObsColor").Value, _
                      .TitreBord = pts.Element(fTcx + "TitreBord").Value, _
                      .TitreBordSel = pts.Element(fTcx + "TitreBordSel").Value, _
                      .TitreColor = pts.Element(fTcx + "TitreColor").Value, _
                      .TitreColorSel = pts.Element(fTcx + "TitreColorSel").Value, _
                      .TitreDegrade1 = pts.Element(fTcx + "TitreDegrade1").Value, .TitreDegrade2 = pts.Element(fTcx + "TitreDegrade2").Value}
            For Each p As MyDonneesXMLHelper In points
                Me.Bord = MyXML.GetColorFromXML3(p.Bord)
                Me.BordSel = MyXML.GetColorFromXML3(p.BordSel)
                Me.Degrade11 = MyXML.GetColorFromXML3(p.Degrade11)
                Me.Degrade12 = MyXML.GetColorFromXML3(p.Degrade12)
                Me.Degrade21 = MyXML.GetColorFromXML3(p.Degrade21)
                Me.Degrade22 = MyXML.GetColorFromXML3(p.Degrade22)
                Me.DegradeObs1 = MyXML.GetColorFromXML3(p.DegradeObs1)
                Me.DegradeObs2 = MyXML.GetColorFromXML3(p.DegradeObs2)
                Me.Font = MyXML.GetFontFromXML(p.F)
                Boolean.TryParse(p.IsLabel, Me.IsLabel)
                Boolean.TryParse(p.IsObs, Me.IsNumber)
                Integer.TryParse(p.MaxWidth, Me.MaxWidth)
                Me.TextColor = MyXML.GetColorFromXML3(p.TextColor)
                Me.TextColorSel = MyXML.GetColorFromXML3(p.TextColorSel)
                Me.TextObsColor = MyXML.GetColorFromXML3(p.TextObsColor)
                Me.TitreBord = MyXML.GetColorFromXML3(p.TitreBord)
                Me.TitreBordSel = MyXML.GetColorFromXML3(p.TitreBordSel)
                Me.TitreColor = MyXML.GetColorFromXML3(p.TitreColor)
                Me.TitreColorSel = MyXML.GetColorFromXML3(p.TitreColorSel)
                Me.TitreDegrade1 = MyXML.GetColorFromXML3(p.TitreDegrade1)
                Me.TitreDegrade2 = MyXML.GetColorFromXML3(p.TitreDegrade2)
            Next

        End Sub

#Region "Gestions Serialisation"
        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Enregistre la config pour la sérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region
    End Class

#End Region

#Region "Classe de configuration des dessins GRAPH"
    ''' <summary>
    ''' Classe de configuration de gestion du schéma par défaut des graphiques
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class GraphCONFIG
        Implements ISerializable

        ''' <summary>
        ''' String settings for the parts of a chart, written one to one into the Graph element.
        ''' Most start as Defaut and the scheme as Pastels, and GestionGRAPH or the Graph element
        ''' replace them.
        ''' </summary>
        Public BackArrierePlan As String = "ArrierePlan"
        Public Cadre As String = "Defaut"
        Public Barres As String = "Defaut"
        Public Spline As String = "Defaut"
        Public Cercle As String = "Defaut"
        Public Radar As String = "Defaut"
        Public Puce As String = "Defaut"
        Public Pie As String = "Defaut"
        Public Slice As String = "Defaut"
        Public Ligne As String = "Defaut"
        Public Point As String = "Defaut"
        Public LabelTitre As String = "Defaut"
        Public Label As String = "Defaut"
        Public LabelAxe As String = "Defaut"
        Public Densite As String = "Densite"
        Public Noyau As String = "Noyau"
        Public Repartition As String = "Repartition"
        Public Axe As String = "Defaut"
        Public Courbe As String = "Courbe"
        Public HRef As String = "Defaut"
        Public SchemaDefaut As String = "Pastels"

        ''' <summary>
        ''' The field initializers supply all defaults. The parameterless constructor is used by the
        ''' deserialization constructor and by the projection in Load.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' One child per field, named after the field, except BackArrierePlan, which is written as
        ''' ArrierePlan.
        ''' </summary>
        Public Overloads Function GetXElement(ByVal ns As XNamespace) As XElement
            Dim llist As XElement = New XElement(ns + "Graph",
                                                 New XElement(ns + "ArrierePlan", BackArrierePlan),
                New XElement(ns + "Cadre", Cadre),
                New XElement(ns + "Barres", Barres),
                New XElement(ns + "Spline", Spline),
                New XElement(ns + "Cercle", Cercle),
                New XElement(ns + "Radar", Radar),
                New XElement(ns + "Puce", Puce),
                New XElement(ns + "Pie", Pie),
                New XElement(ns + "Slice", Slice),
                New XElement(ns + "Ligne", Ligne),
                New XElement(ns + "Point", Point),
                New XElement(ns + "LabelTitre", LabelTitre),
                New XElement(ns + "Label", Label),
                New XElement(ns + "LabelAxe", LabelAxe),
                New XElement(ns + "Densite", Densite),
                New XElement(ns + "Noyau", Noyau),
                New XElement(ns + "Repartition", Repartition),
                New XElement(ns + "Axe", Axe),
                New XElement(ns + "Courbe", Courbe),
                New XElement(ns + "HRef", HRef),
                New XElement(ns + "SchemaDefaut", SchemaDefaut))
            Return llist
        End Function
        Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
            ' Projects each Graph element into a temporary GraphCONFIG, whose initializers set the
            ' defaults that the object initializer then overwrites, and copies every field onto
            ' Me. A missing child element throws during enumeration before any field is copied.
            Dim points As Object = From pts In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "Graph") _
                        Select New GraphCONFIG With {.BackArrierePlan = pts.Element(fTcx + "ArrierePlan").Value, _
                                                     .Axe = pts.Element(fTcx + "Axe").Value, _
                  .Barres = pts.Element(fTcx + "Barres").Value, _
                  .Cadre = pts.Element(fTcx + "Cadre").Value, _
                  .Cercle = pts.Element(fTcx + "Cercle").Value, _
                  .Courbe = pts.Element(fTcx + "Courbe").Value, _
                  .Densite = pts.Element(fTcx + "Densite").Value, _
                  .HRef = pts.Element(fTcx + "HRef").Value, _
                  .Label = pts.Element(fTcx + "Label").Value, _
                  .LabelAxe = pts.Element(fTcx + "LabelAxe").Value, _
                  .LabelTitre = pts.Element(fTcx + "LabelTitre").Value, _
                  .Ligne = pts.Element(fTcx + "Ligne").Value, _
                  .Noyau = pts.Element(fTcx + "Noyau").Value, _
                  .Pie = pts.Element(fTcx + "Pie").Value, _
                  .Point = pts.Element(fTcx + "Point").Value, _
                  .Puce = pts.Element(fTcx + "Puce").Value, _
                  .Radar = pts.Element(fTcx + "Radar").Value, _
                  .Repartition = pts.Element(fTcx + "Repartition").Value, _
                  .SchemaDefaut = pts.Element(fTcx + "SchemaDefaut").Value, _
                  .Slice = pts.Element(fTcx + "Slice").Value, _
                  .Spline = pts.Element(fTcx + "Spline").Value}
            ' With several Graph elements, the last one wins.
            For Each p As GraphCONFIG In points
                Me.BackArrierePlan = p.BackArrierePlan
                Me.Axe = p.Axe
                Me.Barres = p.Barres
                Me.Cadre = p.Cadre
                Me.Cercle = p.Cercle
                Me.Courbe = p.Courbe
                Me.Densite = p.Densite
                Me.HRef = p.HRef
                Me.Label = p.Label
                Me.LabelAxe = p.LabelAxe
                Me.LabelTitre = p.LabelTitre
                Me.Ligne = p.Ligne
                Me.Noyau = p.Noyau
                Me.Pie = p.Pie
                Me.Point = p.Point
                Me.Puce = p.Puce
                Me.Radar = p.Radar
                Me.Repartition = p.Repartition
                Me.SchemaDefaut = p.SchemaDefaut
                Me.Slice = p.Slice
                Me.Spline = p.Spline
            Next

        End Sub

#Region "Gestions Serialisation"
        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            ' The field defaults are in place before MySerialiseur.SetValues applies the stored
            ' data.
            MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Enregistre la config pour la sérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region
    End Class

#End Region

#Region "Classe de configuration du GPS"

    ''' <summary>
    ''' Classe de configuration du GPS
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class GPSCONFIG
        Implements ISerializable

        ''' <summary>
        ''' Holds no settings: GetXElement writes a GPS element containing one empty GPS child, and
        ''' Load does nothing. ClasseCONFIG has no field of this type, and Save and Open do not call
        ''' these methods.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Overloads Function GetXElement(ByVal ns As XNamespace) As XElement
            Dim llist As XElement = New XElement(ns + "GPS", New XElement(ns + "GPS"))
            Return llist
        End Function
        Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
        End Sub

#Region "Gestions Serialisation"
        ''' <summary>
        ''' Constructeur de désérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Enregistre la config pour la sérialisation
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region
    End Class
#End Region

End Class
#End Region
