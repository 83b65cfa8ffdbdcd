' Holds the application's settings as six section objects (general, editor, data, graph, log and
' map) and moves them between memory, XML files under AppRacine and procedure options. A procedure
' run walks its options in execution order and sends GRAPH and CARTE options to setters on the
' matching section. It reports progress through the InfoLog event and then writes the main
' configuration file. The shared Load, Open and Save methods work on the CONFIG object and take
' one namespace from GetConfigNameSpace, so the element names a Save method writes are the ones
' its Open method asks for. Printers, macros and abbreviations each have their own file in the
' Config subfolder, while procedures and functions are read from resources embedded in the
' assembly.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.XPath
Imports System.Windows.Forms

Imports Selrazo.Config.Configuration
Imports Selrazo.Config.Libs
Imports IOF = System.IO.Path

Namespace Configuration
    Public Class MyCONFIG
        ''' <summary>
        ''' The six sections are public fields and are also exposed through properties of the same
        ''' names, and both give the same instance. Both constructors create all six, so none starts
        ''' as Nothing.
        ''' </summary>
        Public mGraph As Graph
        Public mJournal As Journal
        Public mGeneral As General
        Public mEditeur As Editeur
        Public mDonnees As Donnees
        Public mCarte As Carte

        Public Sub New()
            mGeneral = New General
            mEditeur = New Editeur
            mDonnees = New Donnees
            mGraph = New Graph
            mJournal = New Journal
            mCarte = New Carte
        End Sub

        ''' <summary>
        ''' Only the General section receives IsModule; the other five sections are built exactly as
        ''' in the parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal IsModule As Boolean)
            mGeneral = New General(IsModule)
            mEditeur = New Editeur
            mDonnees = New Donnees
            mGraph = New Graph
            mJournal = New Journal
            mCarte = New Carte
        End Sub

        Public Property GENERAL() As General
            Get
                Return mGeneral
            End Get
            Set(ByVal value As General)
                mGeneral = value
            End Set
        End Property

        Public Property GRAPH() As Configuration.Graph
            Get
                Return mGraph
            End Get
            Set(ByVal value As Configuration.Graph)
            End Set
        End Property

        Public Property EDITEUR() As Editeur
            Get
                Return mEditeur
            End Get
            Set(ByVal value As Editeur)
                mEditeur = value
            End Set
        End Property

        Public Property DONNEES() As Donnees
            Get
                Return mDonnees
            End Get
            Set(ByVal value As Donnees)
                mDonnees = value
            End Set
        End Property

        Public Property JOURNAL() As Journal
            Get
                Return mJournal
            End Get
            Set(ByVal value As Journal)
                mJournal = value
            End Set
        End Property

        Public Property CARTE() As Carte
            Get
                Return mCarte
            End Get
            Set(ByVal value As Carte)
                mCarte = value
            End Set
        End Property

#Region "GESTION PROCEDURE CONFIG"
        Public Event InfoLog(ByVal Info As String)

        ''' <summary>
        ''' Runs a procedure's options one at a time in the order given by GetItemByExecutionOrder,
        ''' using indexes 1 through GetNbLignesMultipleExecution. For a procedure with 3 options the
        ''' loop asks for indexes 1, 2 and 3. With 0 options no option runs, but the settings are
        ''' still saved and the start and end lines are still logged.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            ' The start time is kept so that the total duration can be logged at the end.
            Dim d1 As Date = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc CONFIG, " & d1.ToLongDateString & " " & d1.ToLongTimeString)
            onInfoLog("")

            For i As Integer = 1 To P.GetNbLignesMultipleExecution
                Dim Op As MyOption = P.GetItemByExecutionOrder(i)
                ' A MyErreurException or any other exception stops the run: it is rethrown as an
                ' InvalidCastException that carries only the message, so the caller sees a single
                ' exception type. A MyAttentionException is only logged, and the loop goes on with
                ' the next option.
                Try
                    ExecuteOption(Op)
                Catch ex1 As MyErreurException
                    Throw New InvalidCastException(ex1.Message)
                Catch ex2 As MyAttentionException
                    onInfoLog(ex2.Message)
                Catch ex As Exception
                    Throw New InvalidCastException(ex.Message)
                End Try
            Next

            ' Save runs once, only after every option has gone through. If an option fails
            ' part-way, the settings already applied stay in memory but are not written to
            ' Cynorel.Config.xml.
            Save()

            Dim temps As System.TimeSpan
            ' The duration is measured from d1, so it includes the time spent in Save.
            temps = Date.Now.Subtract(d1)

            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc CONFIG, le traitement a pris : " & FormatIntervalTemps(temps))
            onInfoLog("")
        End Sub

        Private Sub ExecuteOption(ByVal Op As MyOption)
            ' No part of an option is applied unless IsInit is set. Names are matched by prefix,
            ' so any name starting with GRAPH goes to the graph handler. An option whose name
            ' starts with neither prefix passes with no effect and no message.
            If Not Op.IsInit Then Throw New MyErreurException("L'option " & Op.NomAvecCasse & " n'est pas correctement utilisée.")
            If Op.Nom.StartsWith("GRAPH") Then
                GestionGRAPH(Op)
            ElseIf Op.Nom.StartsWith("CARTE") Then
                GestionCARTE(Op)
            End If

        End Sub

        Private Sub GestionGRAPH(ByVal Op As MyOption)
            ' Each graph setting is assigned from one named argument, and each GetString call is
            ' handed that setting's present value. The argument key, not the order of the lines,
            ' ties an option key to a setting, and some keys differ from the property names:
            ' CERCLES feeds Cercle, PUCES feeds Puce, LABELS feeds Label and TITRES feeds
            ' LabelTitre.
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

        Private Sub GestionCARTE(ByVal Op As MyOption)
            ' The map background changes only when FONDCARTE is given. The name is resolved
            ' through RenvoiFichier with the .msh extension and must exist as a file. If it does
            ' not, a MyErreurException ends the run before any other map setting is touched.
            If Op.Args("FONDCARTE").IsInit Then
                Dim f As String = RenvoiFichier(Op.Args("FONDCARTE").GetString(""), ".msh", False)
                If Not IO.File.Exists(f) Then Throw New MyErreurException("Le fond de carte " & Op.Args("FONDCARTE").GetString("") & " n'existe pas.", Op)
                ' The value stored is the argument as written, not the resolved path f, so the
                ' checked path and the stored value can differ in form.
                CARTE.FondCarteDefaut = Op.Args("FONDCARTE").GetString(CARTE.FondCarteDefaut)
            End If

            ' The remaining map settings follow the same pattern as the graph ones. Keys do not
            ' always match property names, for example SELECTIONZONE feeds SelectionBack and
            ' SCHEMA feeds SchemaCouleurDefaut.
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
        ''' Marks a failure that must stop the procedure; SetProcOptions turns it into an
        ''' InvalidCastException. The constructor that takes an option builds a two-line message in
        ''' which each line starts with ERREUR and a tab, and the first line names the option.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub

        End Class

        ''' <summary>
        ''' Marks a problem that lets the procedure go on; SetProcOptions only logs its message. The
        ''' constructor that takes an option builds the same two-line layout as the error class,
        ''' with ATTENTION as the prefix.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Raising the event with no handler attached does nothing, so a run without a listener
        ''' still works but logs nowhere.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub

#End Region

#Region "Configuration"
        ''' <summary>
        ''' Reads the main configuration file when it exists. On a first run there is no file: the
        ''' library list is filled only if it is still empty, and Save then writes the in-memory
        ''' settings so that the next Load finds a file. Any exception in the block is caught and
        ''' dropped, so the sections keep whatever Open had read before the failure.
        ''' </summary>
        Public Shared Sub Load()
            Try

                If IO.File.Exists(IOF.Combine(AppRacine, "Cynorel.Config.xml")) Then
                    Open()
                Else
                    If CONFIG.GENERAL.mLibs.Count = 0 Then
                        CONFIG.GENERAL.InitialiseLibrairies()
                    End If

                    Save()
                End If

                ' These checks turn missing proxy values into empty strings. Comparing a String
                ' with Nothing using = is also true for an empty string, so an empty value is
                ' simply set to empty again.
                If CONFIG.GENERAL.mInternet.ProxyAddress = Nothing Then
                    CONFIG.GENERAL.mInternet.ProxyAddress = ""
                End If
                If CONFIG.GENERAL.mInternet.User = Nothing Then
                    CONFIG.GENERAL.mInternet.User = ""
                End If
                If CONFIG.GENERAL.mInternet.PassWord = Nothing Then
                    CONFIG.GENERAL.mInternet.PassWord = ""
                End If
            Catch ex As Exception

            End Try
        End Sub

        Private Shared Function GetConfigNameSpace() As Xml.Linq.XNamespace
            ' Save and every Open method call this, so every file uses one XML namespace. Changing
            ' it would give the elements in files written earlier a different name from the one
            ' passed to the section Load methods.
            GetConfigNameSpace = Xml.Linq.XNamespace.Get("http://www.cynorel.fr/xmlschemas/9.1")
        End Function

        ''' <summary>
        ''' Builds the whole document in memory from each section's GetXElement, in the order
        ''' general, map, graph, data, log and editor, and writes it in one call that replaces the
        ''' existing file.
        ''' </summary>
        Public Shared Sub Save()
            Dim NamespaceSelrazo As Xml.Linq.XNamespace = GetConfigNameSpace()
            Dim declaration As New Xml.Linq.XDeclaration("1.0", "utf-8", "yes")
            Dim xml As New Xml.Linq.XDocument(declaration,
                            New XComment("Configuration Cynorel"),
                            New XElement(NamespaceSelrazo + "Configuration",
                             CONFIG.GENERAL.GetXElement(NamespaceSelrazo),
                             CONFIG.CARTE.GetXElement(NamespaceSelrazo),
                             CONFIG.GRAPH.GetXElement(NamespaceSelrazo),
                             CONFIG.DONNEES.GetXElement(NamespaceSelrazo),
                             CONFIG.JOURNAL.GetXElement(NamespaceSelrazo),
                             CONFIG.EDITEUR.GetXElement(NamespaceSelrazo)
                                        )
                        )
            xml.Save(IOF.Combine(AppRacine, "Cynorel.Config.xml"))

        End Sub

        ''' <summary>
        ''' Each section reads its own part of the same loaded document, using the shared namespace.
        ''' Unlike Load, this method catches nothing, so a missing or malformed file throws to the
        ''' caller.
        ''' </summary>
        Public Shared Sub Open()
            Dim xml As XDocument = XDocument.Load(IOF.Combine(AppRacine, "Cynorel.Config.xml"))
            Dim NamespaceSelrazo As Xml.Linq.XNamespace = GetConfigNameSpace()

            CONFIG.GENERAL.Load(xml, NamespaceSelrazo)
            CONFIG.CARTE.Load(xml, NamespaceSelrazo)
            CONFIG.GRAPH.Load(xml, NamespaceSelrazo)

            CONFIG.DONNEES.Load(xml, NamespaceSelrazo)
            CONFIG.JOURNAL.Load(xml, NamespaceSelrazo)
            CONFIG.EDITEUR.Load(xml, NamespaceSelrazo)

        End Sub

#Region "Printers"

        ''' <summary>
        ''' The Config folder is created when missing and then checked again, since the folder may
        ''' still not exist after MakeLibrary. An existing Printers.xml is read; otherwise the
        ''' current printer settings are written out as the first file. Exceptions are dropped.
        ''' </summary>
        Public Shared Sub LoadPrinters()
            Try

                If Not IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                    Call MakeLibrary(IOF.Combine(AppRacine, "Config"))
                End If

                If IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then

                    Dim folderpath As String = IOF.Combine(AppRacine, "Config")

                    If IO.File.Exists(IOF.Combine(folderpath, "Printers.xml")) Then
                        OpenPrinters()
                    Else
                        SavePrinters()
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Writes only the printer part of the general section, with its own comment, to
        ''' Config/Printers.xml, replacing any earlier file.
        ''' </summary>
        Public Shared Sub SavePrinters()
            If Not IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                Call MakeLibrary(IOF.Combine(AppRacine, "Config"))
            End If

            If IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then

                Dim folderpath As String = IOF.Combine(AppRacine, "Config")
                Dim Namespace1 As XNamespace = GetConfigNameSpace()

                Dim declaration As New XDeclaration("1.0", "utf-8", "yes")
                Dim xml As New XDocument(declaration,
                                New XComment("Configuration des imprimantes"),
                                CONFIG.GENERAL.mPrinters.GetXElement(Namespace1)
                )
                xml.Save(IOF.Combine(folderpath, "Printers.xml"))
            End If
        End Sub
        ''' <summary>
        ''' Only the printer settings receive the document. XDocument.Load throws when Printers.xml
        ''' is absent, which is why LoadPrinters checks for the file before calling this.
        ''' </summary>
        Public Shared Sub OpenPrinters()
            If Not IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                Call MakeLibrary(IOF.Combine(AppRacine, "Config"))
            End If

            If IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                Dim folderpath As String = IOF.Combine(AppRacine, "Config")
                Dim xml As XDocument = XDocument.Load(IOF.Combine(folderpath, "Printers.xml"))
                Dim NamespaceConfig As XNamespace = GetConfigNameSpace()

                CONFIG.GENERAL.mPrinters.Load(xml, NamespaceConfig)
            End If
        End Sub

#End Region

#Region "Macros"

        Public Shared Sub LoadSubroutines()
            Try

                If Not IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                    Call MakeLibrary(IOF.Combine(AppRacine, "Config"))
                End If

                If IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                    Dim folderpath As String = IOF.Combine(AppRacine, "Config")

                    ' On first run the embedded Selrazo.Config.Subroutines.xml is copied to disk
                    ' unchanged and then read. From then on the copy on disk is what gets loaded
                    ' and saved.
                    If IO.File.Exists(IOF.Combine(folderpath, "Subroutines.xml")) Then
                        OpenSubroutines()
                    Else
                        ' GetManifestResourceStream returns Nothing when no resource has that
                        ' name. The StreamReader then throws, and the outer Catch drops the
                        ' exception, leaving no file on disk and no macros loaded.
                        Dim Myassembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                        Dim Mystream As IO.Stream = Myassembly.GetManifestResourceStream("Selrazo.Config.Subroutines.xml")
                        Dim MyText As String
                        Using InfoReader As New IO.StreamReader(Mystream)
                            MyText = InfoReader.ReadToEnd
                        End Using
                        ' File.CreateText writes UTF-8 and replaces any existing file. The text
                        ' goes to disk before it is read, so later saves through SaveSubroutines
                        ' work on this same file.
                        Using SW As System.IO.StreamWriter = IO.File.CreateText(IO.Path.Combine(folderpath, "Subroutines.xml"))
                            SW.Write(MyText)
                        End Using
                        ' Existence is checked again before reading, so a write that left no file
                        ' does not lead to a load attempt.
                        If IO.File.Exists(IOF.Combine(folderpath, "Subroutines.xml")) Then
                            OpenSubroutines()
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Writes the editor's macro list to Config/Subroutines.xml, replacing the file even when
        ''' it was first copied from the embedded resource.
        ''' </summary>
        Public Shared Sub SaveSubroutines()
            If Not IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                Call MakeLibrary(IOF.Combine(AppRacine, "Config"))
            End If

            If IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then

                Dim folderpath As String = IOF.Combine(AppRacine, "Config")

                Dim Namespace1 As XNamespace = GetConfigNameSpace()

                Dim declaration As New XDeclaration("1.0", "utf-8", "yes")
                Dim xml As New XDocument(declaration,
                             New XComment("Configuration des macros"),
                             CONFIG.EDITEUR.FoncMacros.GetXElement(Namespace1)
                )
                xml.Save(IOF.Combine(folderpath, "Subroutines.xml"))
            End If
        End Sub
        ''' <summary>
        ''' Uses the same folder handling as OpenPrinters; only the editor's macro list receives the
        ''' document.
        ''' </summary>
        Public Shared Sub OpenSubroutines()
            If Not IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                Call MakeLibrary(IOF.Combine(AppRacine, "Config"))
            End If

            If IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                Dim folderpath As String = IOF.Combine(AppRacine, "Config")
                Dim xml As XDocument = XDocument.Load(IOF.Combine(folderpath, "Subroutines.xml"))
                Dim NamespaceConfig As XNamespace = GetConfigNameSpace()

                CONFIG.EDITEUR.FoncMacros.Load(xml, NamespaceConfig)
            End If
        End Sub

#End Region

#Region "Abbreviations"

        ''' <summary>
        ''' Unlike printers and macros, no file is created when Abbreviations.xml is missing. The
        ''' abbreviations in memory stay as they are until SaveAbbreviations writes a file.
        ''' </summary>
        Public Shared Sub LoadAbbreviations()
            Try

                If Not IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                    Call MakeLibrary(IOF.Combine(AppRacine, "Config"))
                End If

                If IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                    Dim folderpath As String = IOF.Combine(AppRacine, "Config")

                    If IO.File.Exists(IOF.Combine(folderpath, "Abbreviations.xml")) Then
                        OpenAbbreviations()
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Writes only the editor's abbreviations, with their own comment, to
        ''' Config/Abbreviations.xml.
        ''' </summary>
        Public Shared Sub SaveAbbreviations()
            If Not IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                Call MakeLibrary(IOF.Combine(AppRacine, "Config"))
            End If

            If IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then

                Dim folderpath As String = IOF.Combine(AppRacine, "Config")

                Dim Namespace1 As XNamespace = GetConfigNameSpace()

                Dim declaration As New XDeclaration("1.0", "utf-8", "yes")
                Dim xml As New XDocument(declaration,
                             New XComment("Configuration des abbreviations"),
                             CONFIG.EDITEUR.Abbreviations.GetXElement(Namespace1)
                )
                xml.Save(IOF.Combine(folderpath, "Abbreviations.xml"))
            End If
        End Sub
        ''' <summary>
        ''' Reads Config/Abbreviations.xml into the editor's abbreviations. XDocument.Load throws
        ''' when the file is missing, which LoadAbbreviations avoids by checking first.
        ''' </summary>
        Public Shared Sub OpenAbbreviations()
            If Not IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                Call MakeLibrary(IOF.Combine(AppRacine, "Config"))
            End If

            If IO.Directory.Exists(IOF.Combine(AppRacine, "Config")) Then
                Dim folderpath As String = IOF.Combine(AppRacine, "Config")

                Dim xml As XDocument = XDocument.Load(IOF.Combine(folderpath, "Abbreviations.xml"))
                Dim NamespaceConfig As XNamespace = GetConfigNameSpace()

                CONFIG.EDITEUR.Abbreviations.Load(xml, NamespaceConfig)
            End If
        End Sub

#End Region

#Region "Procs"

        ''' <summary>
        ''' Handlers receive Liste and ListeImages by reference, so they can fill or replace the
        ''' lists the caller passed in. The caller of onGetListeEnumProcedure reads them back after
        ''' the call returns. Being shared, the event reaches handlers attached to the class rather
        ''' than to one instance.
        ''' </summary>
        Public Shared Event GetListeEnumProcedure(ByVal EnumType As Type, ByVal EnumListe As String, ByRef Liste As List(Of String), ByRef ListeImages As List(Of Bitmap))
        ''' <summary>
        ''' Procedures always come from the embedded resource, never from disk. The list is cleared
        ''' before SetXML, so earlier entries are removed before the resource is read. A missing
        ''' resource gives a null stream, and the XPathDocument constructor then throws, with no
        ''' catch here.
        ''' </summary>
        Public Shared Sub LoadProcedures()
            Dim Assemb As Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim xml As New XPath.XPathDocument(Assemb.GetManifestResourceStream("Selrazo.Config.Procedures.xml"))

            CONFIG.GENERAL.mProcs.Clear()
            CONFIG.GENERAL.mProcs.SetXML(xml)

        End Sub
        Public Shared Sub onGetListeEnumProcedure(ByVal EnumType As Type, ByVal EnumListe As String, ByRef Liste As List(Of String), ByRef ListeImages As List(Of Bitmap))
            RaiseEvent GetListeEnumProcedure(EnumType, EnumListe, Liste, ListeImages)
        End Sub

#End Region

        ''' <summary>
        ''' Reads each Type element of the embedded function list and sends its Fonction children to
        ''' the table for that kind. Text, numeric, statistical, date/time and miscellaneous
        ''' functions go to TabFonctions, spatial ones go to TabFonctionsSpatiales, and operators
        ''' and logical operators go to TabLogiques.
        ''' </summary>
        Public Shared Sub LoadFonctions()
            Dim Assemb As Assembly = Assembly.GetExecutingAssembly()
            Dim xml As New XPathDocument(Assemb.GetManifestResourceStream("Selrazo.Config.Fonctions.xml"))

            Dim n As XPathNavigator = xml.CreateNavigator
            Dim CurrentType As MyTabFonc.TypeDeFonction
            Dim NodeType As XPathNodeIterator = n.Select("/Fonctions/Type")
            While NodeType.MoveNext
                Dim xtype As String = NodeType.Current.GetAttribute("value", "")
                ' The value attribute may carry the full enum path, so that prefix is stripped
                ' before parsing. For example, "Selrazo.Config.MyTabFonc.TypeDeFonction.Numerique"
                ' becomes "Numerique". Enum.Parse is case-sensitive and throws on an unknown name,
                ' which ends the whole load at that type.
                xtype = xtype.Replace("Selrazo.Config.MyTabFonc.TypeDeFonction.", "")
                CurrentType = CType([Enum].Parse(GetType(MyTabFonc.TypeDeFonction), xtype), MyTabFonc.TypeDeFonction)
                ' Matrix functions listed in the file are skipped; the editor's matrix list is
                ' filled instead by the fixed Add calls below.
                Select Case CurrentType
                    Case MyTabFonc.TypeDeFonction.ChaineDeCaracteres, MyTabFonc.TypeDeFonction.Numerique, MyTabFonc.TypeDeFonction.Statistique, MyTabFonc.TypeDeFonction.DateHeure, MyTabFonc.TypeDeFonction.Divers
                        TabFonctions.addXML(NodeType.Current.Select("Fonction"), CurrentType)
                    Case MyTabFonc.TypeDeFonction.Matricielle
                    Case MyTabFonc.TypeDeFonction.Spatiale
                        TabFonctionsSpatiales.addXML(NodeType.Current.Select("Fonction"), CurrentType)
                    Case MyTabFonc.TypeDeFonction.Operateur, MyTabFonc.TypeDeFonction.OperateurLogique
                        TabLogiques.addXML(NodeType.Current.Select("Fonction"), CurrentType)
                End Select
            End While

            ' Each entry gives a name, a result kind (Matrice or Scalaire), the parameter text and
            ' a description. These entries are added on every call, and the list is not cleared
            ' first.
            With CONFIG.EDITEUR
                .FonctionsMatrix.Add("Inv", "Matrice", "A as Matrice", "renvoi la matrice inverse de A")
                .FonctionsMatrix.Add("T", "Matrice", "A as Matrice", "renvoi la matrice transposée de A")
                .FonctionsMatrix.Add("Corr", "Matrice", "A as Matrice", "renvoi la matrice des corrélations de A")
                .FonctionsMatrix.Add("Cov", "Matrice", "A as Matrice", "renvoi la matrice des covariances de A")
                .FonctionsMatrix.Add("n", "Scalaire", "A as Matrice", "renvoi le nombre de lignes de la matrice A")
                .FonctionsMatrix.Add("p", "Scalaire", "A as Matrice", "renvoi le nombre de colonnes de la matrice A")
                .FonctionsMatrix.Add("CR", "Matrice", "A as Matrice", "renvoi la matrice centrée réduite de A")
                .FonctionsMatrix.Add("C", "Matrice", "A as Matrice", "renvoi la matrice centrée de A")
                .FonctionsMatrix.Add("VP", "Matrice", "A as Matrice", "renvoi le vecteur des valeurs propres de A")
                .FonctionsMatrix.Add("VectP", "Matrice", "A as Matrice", "renvoi la matrice des vecteurs propres de A")
                .FonctionsMatrix.Add("Det", "Scalaire", "A as Matrice", "renvoi le déterminant de A")
                .FonctionsMatrix.Add("Freq", "Matrice", "A as Matrice", "renvoi la matrice des fréquences de A")
                .FonctionsMatrix.Add("ProfL", "Matrice", "A as Matrice", "renvoi la matrice des profils lignes de A")
                .FonctionsMatrix.Add("ProfC", "Matrice", "A as Matrice", "renvoi la matrice des profils colonnes de A")
            End With

        End Sub

        ''' <summary>
        ''' Adds one Encoding for each entry returned by Encoding.GetEncodings, in the order that
        ''' list returns them, without clearing Encodings first.
        ''' </summary>
        Public Shared Sub LoadEncodings()
            Dim encods() As System.Text.EncodingInfo = System.Text.Encoding.GetEncodings
            For e As Integer = 0 To encods.Length - 1
                Encodings.Add(encods(e).GetEncoding)
            Next
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Holds the description of one function. The upper-case name and the normal name are separate
    ''' fields: setting one does not change the other, so a caller that changes one must set the
    ''' other itself.
    ''' </summary>
    Public Class MyDefFONC

        Private mNameUpper As String
        Private mNameNormal As String
        Private mType As String
        Private mParm As String
        Private mDef As String

        Public Sub New()

        End Sub

        Public Property NomDeLaFonction() As String
            Get
                Return mNameNormal
            End Get
            Set(ByVal value As String)
                mNameNormal = value
            End Set
        End Property

        Public Property NomDeLaFonctionUpper() As String
            Get
                Return mNameUpper
            End Get
            Set(ByVal value As String)
                mNameUpper = value
            End Set
        End Property

        Public Property TypeDeLaFonction() As String
            Get
                Return mType
            End Get
            Set(ByVal value As String)
                mType = value
            End Set
        End Property

        Public Property ParametresDeLaFonction() As String
            Get
                Return mParm
            End Get
            Set(ByVal value As String)
                mParm = value
            End Set
        End Property

        Public Property DefinitionDeLaFonction() As String
            Get
                Return mDef
            End Get
            Set(ByVal value As String)
                mDef = value
            End Set
        End Property

    End Class

End Namespace
