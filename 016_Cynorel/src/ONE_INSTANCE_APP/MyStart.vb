' Decides whether this process is the first instance of the application and, for the first
' instance, loads configuration, licence, databases and shared objects. Start claims a named mutex
' and a lock on a temporary file. When another instance already holds them, Start forwards this
' process's command-line arguments to that instance's window through global atoms and a registered
' window message, then returns False. Suite loads configuration, validates the licence, calls
' LoadObjects before creating the database collection, wires language, database and library
' events, and creates the main window last. LoadObjects wraps each loading group in its own Try,
' so a failure only raises a warning.
Imports System.Text
Imports Selrazo.Config
Imports Selrazo.Utilities

Namespace ONE_INSTANCE_APP
 ''' <summary>
 ''' Démarrage de l'application : instance unique et chargement des objets
 ''' </summary>
 <System.ComponentModel.LicenseProvider(GetType(MyLicenceProvider))>
 Partial Public Class MyStart

  ''' <summary>
  ''' Filled by licence validation in Suite, which copies its module access flags into Déclarations.
  ''' </summary>
  Private oLic As MyLicenceProvider.MyLicence
  Private Const ONE_INSTANCE_MUTEX_NAME As String = "MUTEX_CYNOREL"
  Friend Const ONE_INSTANCE_WM_NAME As String = "WM_CYNOREL"
  ''' <summary>
  ''' Not a constant: in a later instance, Start overwrites it with the assembly name and the
  ''' major.minor version, then uses it to find the first instance's window.
  ''' </summary>
  Friend ONE_INSTANCE_FORM_TITLE As String = "Cynorel"
  ''' <summary>
  ''' Shared fields keep the mutex and the locked file stream referenced for the life of the
  ''' process, so neither is released early.
  ''' </summary>
  Friend Shared oneInstanceMutex As System.Threading.Mutex
  Friend Shared oneInstanceLock As IO.FileStream

  ''' <summary>
  ''' Ansi declarations marshal the strings and StringBuilders as ANSI text; PostMessageA queues the
  ''' message and returns without waiting for it to be handled.
  ''' </summary>
  Friend Declare Ansi Function PostMessageA Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal msg As IntPtr, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
  Friend Declare Ansi Function RegisterWindowMessage Lib "user32.dll" Alias "RegisterWindowMessageA" (ByVal lpString As StringBuilder) As Integer
  Friend Declare Ansi Function GlobalAddAtom Lib "kernel32.dll" Alias "GlobalAddAtomA" (ByVal lpString As StringBuilder) As Integer
  Friend Declare Ansi Function GlobalGetAtomName Lib "kernel32.dll" Alias "GlobalGetAtomNameA" (ByVal atomID As IntPtr, ByVal lpString As StringBuilder, ByVal nSize As IntPtr) As Integer
  Friend Declare Ansi Function GlobalDeleteAtom Lib "kernel32.dll" Alias "GlobalDeleteAtom" (ByVal atomID As IntPtr) As Integer
  Friend Declare Ansi Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal className As String, ByVal formName As String) As IntPtr

  ''' <summary>
  ''' Set to True at the end of LoadObjects even when one of its steps only raised a warning.
  ''' </summary>
  Private Shared IsObjectsLoaded As Boolean = False

  Public Function Start() As Boolean
   Dim createdNew As Boolean
   ' With initiallyOwned True, createdNew comes back True only when this call created the mutex,
   ' and only then does this thread own it.
   oneInstanceMutex = New System.Threading.Mutex(True, ONE_INSTANCE_MUTEX_NAME, createdNew)
   ' Mono keeps a named mutex inside its process: the first instance also holds a lock on a file
   ' of the temporary folder, which the system releases when it ends.
   oneInstanceLock = New IO.FileStream(IO.Path.Combine(IO.Path.GetTempPath(), ONE_INSTANCE_MUTEX_NAME), IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
   Try
    ' Locks the first byte of the file; a second process gets an IOException here, so createdNew
    ' is forced to False even if the mutex looked new.
    oneInstanceLock.Lock(0, 1)
   Catch ex As IO.IOException
    createdNew = False
   End Try
   ' The arguments are handed to the first instance through Windows atoms and messages only.
   If Not createdNew AndAlso Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return False
   If Not createdNew Then
    Dim hwnd As IntPtr
    Dim messageName As New StringBuilder(ONE_INSTANCE_WM_NAME)
    Dim parts() As String
    Dim version As String
    ' RegisterWindowMessage returns the same identifier in every process for the same name, so
    ' both instances agree on the message number.
    Dim messageId As Integer = RegisterWindowMessage(messageName)
    version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
    Dim args() As String
    Dim i, atom As Integer
    parts = version.Split("."c)
    version = parts(0) & "." & parts(1)
    ONE_INSTANCE_FORM_TITLE = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & " " & version
    ' FindWindow with no class name matches any top-level window whose title equals this text
    ' exactly; IntPtr.Zero means none was found, and the arguments are dropped.
    hwnd = FindWindow(Nothing, ONE_INSTANCE_FORM_TITLE)
    If Not hwnd.Equals(IntPtr.Zero) Then
     args = Environment.GetCommandLineArgs()
     If args.Length > 0 Then
      For i = 0 To args.Length - 1
       ' Each argument, including args(0), becomes a global atom whose identifier travels in
       ' lParam; an atom of 0 means the add failed, and that argument is skipped.
       atom = GlobalAddAtom(New StringBuilder(args(i)))
       If atom <> 0 Then
        PostMessageA(hwnd, New IntPtr(messageId), IntPtr.Zero, New IntPtr(atom))
       End If
      Next
     End If
     ' A last message with lParam zero marks the end of the argument list for the receiving
     ' window.
     PostMessageA(hwnd, New IntPtr(messageId), IntPtr.Zero, IntPtr.Zero)
    End If
    ' A later instance always stops here, whether or not a window was found.
    Return False
   End If
   Return True
  End Function

  ''' <summary>
  ''' Suite du démarrage de la première instance : configuration, licence, bases de données,
  ''' objets partagés, fenêtres, et branchement des événements du langage, des bases et des
  ''' librairies sur le programme. Crée la fenêtre principale Champs.Maman.
  ''' </summary>
  Public Sub Suite()
   ' The installers and ChangeDataPath record the data folder, which holds the configuration.
   Dim DataPath As String = MyLicenceProvider.MyLicence.GetDataPath()
   ' The recorded folder is used only when it is set and still exists; otherwise AppRacine keeps
   ' its earlier value.
   If Not String.IsNullOrEmpty(DataPath) AndAlso IO.Directory.Exists(DataPath) Then
    Déclarations.AppRacine = DataPath
    Déclarations.CONFIG.GENERAL.mAppRacine = DataPath
   End If
   ' Runs after the data path is set, so the configuration is read from that folder.
   Selrazo.Config.Configuration.MyCONFIG.Load()
   ' This session's folder in Temp, the TEMP library until the program closes (and deletes it).
   Selrazo.Config.Fonctions.InitialisationRepertoires()
   ' This session's journal file, in the JOURNAL library.
   Déclarations.CONFIG.JOURNAL.SetNewJournalFile()
   ' LicenseManager.Validate asks the provider named in the class attribute for a licence and
   ' throws a LicenseException when none is valid, which stops Suite before anything else is
   ' loaded.
   oLic = CType(System.ComponentModel.LicenseManager.Validate(GetType(MyStart), Me), MyLicenceProvider.MyLicence)
   Déclarations.AccesCynorel = oLic.AccesCynorel
   Déclarations.AccesModuleGeocodage = oLic.AccesModuleGeocodage
   Déclarations.AccesModuleOrganigramme = oLic.AccesModuleOrganigramme
   Déclarations.AccesModuleGPS = oLic.AccesModuleGPS
   MyLicenceProvider.MessageLicence = AddressOf SendMessageLicence
   MyLicenceGPSProvider.MessageLicence = AddressOf SendMessageLicenceGPS
   AddHandler MyLicenceProvider.MyLicence.Compile, AddressOf DB_CompileSilent

   ' The function table first: the bases, opened on their own thread, read their constraints and defaults with it.
   LoadObjects()
   Dim DBs As New Selrazo.Data.Database.MyDatabases
   ' The collection is published globally before its handlers are attached.
   Selrazo.Data.Declarations.DataBases = DBs
   AddHandler DBs.FinChargement, AddressOf DB_FinChargement
   AddHandler DBs.Refresh, AddressOf DB_Refresh
   AddHandler DBs.AddDatabase, AddressOf DB_AddDatabase
   AddHandler DBs.RemoveDatabase, AddressOf DB_RemoveDatabase
   AddHandler DBs.ExporterTable, AddressOf DB_Exporter
   AddHandler DBs.Compile, AddressOf DB_CompileSilent
   AddHandler DBs.CopieFicSansDecomp, AddressOf DB_CopieFicSansDecomp
   AddHandler DBs.EditeurDeLigne, AddressOf DB_EditeurDeLigne
   AddHandler Déclarations.CONFIG.GENERAL.mLibs.AddLib, AddressOf AddLib
   AddHandler Déclarations.CONFIG.GENERAL.mLibs.RemoveLib, AddressOf RemoveLib

   SetXMLWindows()

   Champs.CC = New CarteCollec
   Champs.GPSC = New GPSCollec
   Champs.BDD = New BDDCollec
   Champs.BDDData = New BDDDataCollec
   Champs.DonC = New DonCollec
   Champs.ProjetC = New ProjetCollec
   Champs.PGM = New PGMCollec

   Dim Lang As Selrazo.Langage.ClasseLangage = Selrazo.Langage.m_FonctionsDivers.TextPRG
   AddHandler Lang.InfoLog, AddressOf Cynorel.Fonctions.InfoLog
   AddHandler Lang.InfoPanel, AddressOf Cynorel.Fonctions.AfficheDansPanel
   AddHandler Lang.GraphStart, AddressOf Cynorel.Fonctions.GraphStart
   AddHandler Lang.GraphProducted, AddressOf Cynorel.Fonctions.GraphProducted
   AddHandler Lang.CarteProducted, AddressOf Cynorel.Fonctions.CarteProducted
   AddHandler Lang.GetActiveCarteControl, AddressOf Cynorel.Fonctions.GetActiveCarteControl
   AddHandler Lang.GetActiveGraphControl, AddressOf Cynorel.Fonctions.GetActiveGraphControl
   AddHandler Lang.DemarreProgramme, AddressOf Cynorel.Fonctions.DemarreProgramme
   AddHandler Lang.FinProgramme, AddressOf Cynorel.Fonctions.FinProgramme
   AddHandler Lang.OuvreDonnees, AddressOf Cynorel.Fonctions.OuvreDONNEES
   AddHandler Lang.UseDatabase, AddressOf Cynorel.Fonctions.UseDatabase

   ' The main window is created after the collections and language handlers; the next handlers
   ' bind to this particular instance, so replacing Champs.Maman later would leave them on the old
   ' one.
   Champs.Maman = New MyParent
   AddHandler Lang.AjouteLib, AddressOf Champs.Maman.AjouteLib
   AddHandler Lang.EffaceLib, AddressOf Champs.Maman.EffaceLib
   AddHandler DBs.ProprietesTable, AddressOf Champs.Maman.DC_Proprietes
  End Sub

  Public Sub LoadObjects()
   Try
    ' Reading Instance.Images only forces each singleton to build its images now; the variable is
    ' overwritten and never used.
    Dim images As List(Of System.Drawing.Bitmap) = Dessin.MyBornes.Instance.Images
    images = Dessin.MyBords.Instance.Images
    images = Dessin.MyInterieurs.Instance.Images
    images = Dessin.MyFleches.Instance.Images
    images = Dessin.MyBackgrounds.Instance.Images
    images = Dessin.MyTextes.Instance.Images
    images = Dessin.MyPuces.Instance.Images
    images = Schemas.MySchemaCouleurs.Instance.Images
    images = Schemas.MySchemaBords.Instance.Images
    images = Schemas.MySchemaPuces.Instance.Images
    images = Schemas.MySchemaFleches.Instance.Images
    ' The handler is attached before LoadProcedures so that the load can raise it.
    AddHandler Déclarations.CONFIG.GENERAL.mProcs.GetListeEnumProcedure, AddressOf onGetListeEnumProcedure
    Selrazo.Config.Configuration.MyCONFIG.LoadProcedures()
   Catch ex As Exception
    ' The codes 5.2 to 5.5 tell which loading step failed in the shared warning Mother.15.
    Dim msg As String = "5.2" & vbCrLf & ex.Message
    LANGMESSAGES.GetAvertissement("Mother.15", "N", msg)
   End Try
   Try
    Selrazo.Config.Configuration.MyCONFIG.LoadSubroutines()
    Selrazo.Config.Configuration.MyCONFIG.LoadAbbreviations()
   Catch ex As Exception
    Dim msg As String = "5.3" & vbCrLf & ex.Message
    LANGMESSAGES.GetAvertissement("Mother.15", "N", msg)
   End Try
   Try
    Selrazo.Config.Configuration.MyCONFIG.LoadFonctions()
   Catch ex As Exception
    Dim msg As String = "5.4" & vbCrLf & ex.Message
    LANGMESSAGES.GetAvertissement("Mother.15", "N", msg)
   End Try
   Try
    Selrazo.Config.Configuration.MyCONFIG.LoadEncodings()
   Catch ex As Exception
    Dim msg As String = "5.5" & vbCrLf & ex.Message
    LANGMESSAGES.GetAvertissement("Mother.15", "N", msg)
   End Try
   IsObjectsLoaded = True
  End Sub

 End Class

End Namespace
