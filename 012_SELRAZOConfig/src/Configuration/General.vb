' Holds general application settings: library folders, window layout flags and sizes, proxy and
' SQL connection values, culture and start-up file, plus access to the Windows user decimal
' separator. InitialiseLibrairies creates the standard folders under the application root and
' registers them in mLibs by upper-case key. GetXElement writes a subset of these fields as a
' General element, and Load reads the same names back from every General element under
' Configuration, so the last one found wins. Fields that GetXElement does not write, such as the
' rectangles, colours, font and Outils/Dessin flags, keep their initializer values across a save
' and load.
Imports System.Xml.Linq
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Namespace Configuration
Public Class General

    Private Const LOCALE_SDECIMAL As Integer = &HE 'caractere séparateur de décimales
    ''' <summary>
    ''' These are declared against the ANSI entry points. The getter below passes a String buffer
    ''' that these calls fill or read, and LOCALE_SDECIMAL selects the decimal-separator item.
    ''' </summary>
    Private Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCTYPE As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer
    Private Declare Function SetLocaleInfo Lib "kernel32" Alias "SetLocaleInfoA" (ByVal Locale As Integer, ByVal LCTYPE As Integer, ByVal lpLCData As String) As Integer
    Private Declare Function GetUserDefaultLCID Lib "kernel32" () As Integer

    Public mVersion As Integer = 91
    Public Culture As String = "fr-FR"
    ''' <summary>
    ''' This is read once, from the current thread culture, when the object is created. It is
    ''' separate from DecimalSeparator, which asks Windows on every read and whose setter does not
    ''' update this field.
    ''' </summary>
    Public SeparateurDecimal As String = Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator
    Public EncodageSELRAZO As Integer = 0
    Public mProcs As New MyProcs
    Public mLibs As New MyLibrairies
    ''' <summary>
    ''' BaseDirectory ends with a separator, so its directory name drops it, for example
    ''' "C:\Appli\" gives "C:\Appli".
    ''' </summary>
    Public mAppRacine As String = IO.Path.GetDirectoryName(AppDomain.CurrentDomain.BaseDirectory)
    Public mPathMAJ As String = ""
    Public LastMaj As Date
    Public mAutoExeFile As String = ""
    Public IsAfficheLicence As Boolean = True
    Public ScreenResolution As Size
    Public ToolBarPetit As Boolean = False
    Public IsMessageMAJ As Boolean = True
    ''' <summary>
    ''' dernier répertoire visité par l'explorateur
    ''' </summary>
    Public LastDirectoryVisited As String
    Public IsExplorateurVisible As Boolean = True
    Public IsJournalVisible As Boolean = True
    Public IsOutilsDessinVisible As Boolean = True
    Public IsExplorateurEpingle As Boolean = False
    Public IsJournalEpingle As Boolean = True
    Public IsOutilsDessinEpingle As Boolean = True
    Public ExplorateurWidth As Integer = 200
    Public JournalHeight As Integer = 200
    Public OutilsWidth As Integer = 200
    Public WindowState As Integer = FormWindowState.Normal
    Public ChildWindowState As Integer = FormWindowState.Normal
    Public RECTMDI As Drawing.Rectangle
    ''' <summary>
    ''' indique si le dernier état de la fenetre Carte est visible
    ''' </summary>
    Public IsCarteVisible As Boolean = True
    ''' <summary>
    ''' indique si le dernier état de la fenetre PGM est visible
    ''' </summary>
    Public IsPGMVisible As Boolean = True
    ''' <summary>
    ''' indique si le dernier état de la fenetre Dessin est visible
    ''' </summary>
    Public IsDessinVisible As Boolean = False
    ''' <summary>
    ''' indique si le dernier état de la fenetre Graphique est visible
    ''' </summary>
    Public IsGraphiqueVisible As Boolean = False
    ''' <summary>
    ''' indique si le dernier état de la fenetre Données est visible
    ''' </summary>
    Public IsDonneesVisible As Boolean = False
    ''' <summary>
    ''' indique si le dernier état du porte fond de carte est visible
    ''' </summary>
    Public IsFondDeCarteVisible As Boolean = False
    Public RECTCarte As Drawing.Rectangle
    Public RECTPGM As Drawing.Rectangle
    Public RECTDessin As Drawing.Rectangle
    Public RECTGraphique As Drawing.Rectangle
    Public RECTDonnees As Drawing.Rectangle
    Public ToolWindowsC1 As Color = Color.White
    Public ToolWindowsC2 As Color = SystemColors.Control
    Public ToolWindowsCPolice As Color = Color.Black
    Public ToolWindowsFont As New Font("Arial", 8, FontStyle.Regular)
    ''' <summary>
    ''' Both parameter fields are structures with no initializer, so their strings start as Nothing.
    ''' GetXElement then writes empty elements for them, and Load reads those back as empty strings
    ''' rather than Nothing.
    ''' </summary>
    Public mSQLParms As SQLParm
    Public mInternet As InternetParm


    Public mPrinters As New MyPrinters

    Sub New(Optional isModule As Boolean = False)


    End Sub

    ''' <summary>
    ''' Creates and registers the standard folders under mAppRacine, then asks the licence provider
    ''' for the last update date. Any exception from that lookup falls back to the current time, so
    ''' LastMaj is still set when the lookup fails.
    ''' </summary>
    Sub InitialiseLibrairies()
        InitialiseLibrairies(mAppRacine)
        Try
            LastMaj = MyLicenceProvider.MyLicence.GetLastMiseAJour()
        Catch ex As Exception
            LastMaj = Now
        End Try

    End Sub
    Private Sub InitialiseLibrairies(Path As String)
        ' The folder names here must match the ones registered below, because both lists build
        ' their paths separately with IO.Path.Combine.
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "Images"))
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "Journal"))
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "Cartes"))
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "Couleurs"))
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "DonneesSources"))
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "Aide"))
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "Temp"))
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "PGM"))
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "WORK"))
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "Symboles"))
        Call Fonctions.MakeLibrary(IO.Path.Combine(Path, "Travail"))
        ' Clearing first drops any entries from an earlier Load or an earlier call before the
        ' eleven keys are added.
        Me.mLibs.Clear()
        Me.mLibs.Add("IMAGES", IO.Path.Combine(Path, "Images"))
        Me.mLibs.Add("JOURNAL", IO.Path.Combine(Path, "Journal"))
        Me.mLibs.Add("CARTES", IO.Path.Combine(Path, "Cartes"))
        Me.mLibs.Add("COULEURS", IO.Path.Combine(Path, "Couleurs"))
        ' The key is SOURCES while the folder is DonneesSources; LastDirectoryVisited is looked up
        ' through this key just below.
        Me.mLibs.Add("SOURCES", IO.Path.Combine(Path, "DonneesSources"))
        Me.mLibs.Add("AIDE", IO.Path.Combine(Path, "Aide"))
        Me.mLibs.Add("TEMP", IO.Path.Combine(Path, "Temp"))
        Me.mLibs.Add("PGM", IO.Path.Combine(Path, "PGM"))
        Me.mLibs.Add("WORK", IO.Path.Combine(Path, "WORK"))
        Me.mLibs.Add("SYMBOLES", IO.Path.Combine(Path, "Symboles"))
        Me.mLibs.Add("TRAVAIL", IO.Path.Combine(Path, "Travail"))
        ' The explorer starts in the sources folder; Load overwrites this with the saved value
        ' when it reads a General element.
        Me.LastDirectoryVisited = mLibs("SOURCES")
    End Sub

    ''' <summary>
    ''' Reads and writes the Windows user-default locale rather than the .NET culture, so the result
    ''' can differ from SeparateurDecimal.
    ''' </summary>
    Public Property DecimalSeparator As String
        Get
            Dim lpLCDataVar As String, Locale As Integer, Retour As Integer, cchData As Integer
            Dim lpData As String
            Locale = GetUserDefaultLCID()
            lpLCDataVar = Nothing
            ' With a zero-size buffer, GetLocaleInfo returns the length needed including the
            ' terminating null, and subtracting one leaves the visible length. For example, a
            ' return of 2 for "," gives cchData = 1.
            cchData = GetLocaleInfo(Locale, LOCALE_SDECIMAL, lpLCDataVar, 0) - 1
            ' The buffer also has room for the terminator, and the second call fills it. Substring
            ' then cuts the result back to cchData characters, which is "," in the example.
            lpData = Space(cchData + 1)
            Retour = GetLocaleInfo(Locale, LOCALE_SDECIMAL, lpData, cchData + 1)
            Return lpData.Substring(0, cchData)
        End Get
        Set(value As String)
            Dim Locale As Integer, iMeasureValue As Integer
            ' The getter is called first so that an unchanged value makes no system call.
            If value <> Me.DecimalSeparator Then
                ' Only a point or a comma is written; any other value is ignored without error.
                ' SetLocaleInfo changes the user's Windows setting, so other programs also see the
                ' new separator.
                If value = "." Or value = "," Then
                    Locale = GetUserDefaultLCID()
                    iMeasureValue = SetLocaleInfo(Locale, LOCALE_SDECIMAL, value)
                End If
            End If
        End Set
    End Property

#Region "Propriétés"
    <Browsable(False)> Public Property Version As Integer
        Get
            Return mVersion
        End Get
        Set(value As Integer)
            Me.mVersion = value
        End Set
    End Property
    <Browsable(False)> Public Property AutoExec As String
        Get
            Return Me.mAutoExeFile
        End Get
        Set(value As String)
            Me.mAutoExeFile = value
        End Set

    End Property
    <Browsable(False)> Public Property Libs As MyLibrairies
        Get
            Return Me.mLibs
        End Get
        Set(value As MyLibrairies)
            Me.mLibs = value
        End Set
    End Property
    ''' <summary>
    ''' These per-field properties write straight into the mSQLParms field. This is how to change a
    ''' single member, because the SQL property returns a copy whose members cannot be assigned.
    ''' </summary>
    <Browsable(False)> Public Property ConnexionString As String
        Get
            Return Me.mSQLParms.ConnexionString
        End Get
        Set(value As String)
            Me.mSQLParms.ConnexionString = value
        End Set

    End Property

    <Browsable(False)> Public Property Server As String
        Get
            Return Me.mSQLParms.Server
        End Get
        Set(value As String)
            Me.mSQLParms.Server = value
        End Set

    End Property
    <Browsable(False)> Public Property Provider As String
        Get
            Return Me.mSQLParms.Provider
        End Get
        Set(value As String)
            Me.mSQLParms.Provider = value
        End Set

    End Property
    <Browsable(False)> Public Property Base As String
        Get
            Return mSQLParms.Base
        End Get
        Set(value As String)
            mSQLParms.Base = value
        End Set

    End Property
    <Browsable(False)> Public Property User As String
        Get
            Return mSQLParms.User
        End Get
        Set(value As String)
            mSQLParms.User = value
        End Set

    End Property
    <Browsable(False)> Public Property PassWord As String
        Get
            Return mSQLParms.Pwd
        End Get
        Set(value As String)
            mSQLParms.Pwd = value
        End Set
    End Property
    ''' <summary>
    ''' Returns a copy of the structure. Changes made to that copy do not reach mSQLParms until the
    ''' copy is assigned back through this setter.
    ''' </summary>
    <Browsable(False)> Public Property SQL As SQLParm
        Get
            Return Me.mSQLParms
        End Get
        Set(value As SQLParm)
            Me.mSQLParms = value
        End Set
    End Property
    Public Property Printers As MyPrinters
        Get
            Return Me.mPrinters
        End Get
        Set(value As MyPrinters)
            Me.mPrinters = value
        End Set
    End Property
#End Region

    Public Function GetXElement(ns As XNamespace) As XElement
        Dim gpx As XElement

        ' Element names here are the ones Load looks up, so renaming one on either side breaks the
        ' round trip. Their order does not matter to Load.
        gpx = New XElement(ns + "General",
                           New XElement(ns + "Proxy",
                                        New XElement(ns + "Adresse", mInternet.ProxyAddress),
                                        New XElement(ns + "Utilisateur", mInternet.User),
                                        New XElement(ns + "MotDePasse", mInternet.PassWord)),
                           New XElement(ns + "SQL",
                                        New XElement(ns + "Base", mSQLParms.Base),
                                        New XElement(ns + "ConnexionString", mSQLParms.ConnexionString),
                                        New XElement(ns + "Provider", mSQLParms.Provider),
                                        New XElement(ns + "Pwd", mSQLParms.Pwd),
                                        New XElement(ns + "Server", mSQLParms.Server),
                                        New XElement(ns + "User", mSQLParms.User)),
                           New XElement(ns + "Librairies",
                                        From xlist In mLibs.GetXList
                                        Select New XElement(ns + "Librairie", New XAttribute("Nom", xlist.Nom), xlist.Path)),
                           New XElement(ns + "LastDirectoryVisited", Me.LastDirectoryVisited),
                           New XElement(ns + "IsExplorateurVisible", Me.IsExplorateurVisible.ToString),
                           New XElement(ns + "IsJournalVisible", Me.IsJournalVisible.ToString),
                           New XElement(ns + "IsExplorateurEpingle", Me.IsExplorateurEpingle.ToString),
                           New XElement(ns + "IsJournalEpingle", Me.IsJournalEpingle.ToString),
                           New XElement(ns + "ExplorateurWidth", Me.ExplorateurWidth.ToString),
                           New XElement(ns + "JournalHeight", Me.JournalHeight.ToString),
                           New XElement(ns + "IsCarteVisible", Me.IsCarteVisible.ToString),
                           New XElement(ns + "IsPGMVisible", Me.IsPGMVisible.ToString),
                           New XElement(ns + "IsGraphiqueVisible", Me.IsGraphiqueVisible.ToString),
                           New XElement(ns + "IsDonneesVisible", Me.IsDonneesVisible.ToString),
                           New XElement(ns + "EncodageSELRAZO", Me.EncodageSELRAZO.ToString),
                           New XElement(ns + "IsAfficheLicence", Me.IsAfficheLicence.ToString),
                           New XElement(ns + "IsMessageMAJ", Me.IsMessageMAJ.ToString),
                           New XElement(ns + "Culture", Me.Culture.ToString),
                           New XElement(ns + "AutoExeFile", Me.mAutoExeFile.ToString)
                 )



        Return gpx
    End Function


    ''' <summary>
    ''' Builds one helper per General element found under any Configuration element, then copies
    ''' each helper into this object in document order. A later General element therefore overrides
    ''' an earlier one.
    ''' </summary>
    Public Sub Load(gpxDoc As XDocument, fTcx As XNamespace)
        ' The query is deferred, so the Element lookups run when the For Each below enumerates it.
        ' A missing child element or Nom attribute makes .Value fail with a NullReferenceException
        ' at that point.
        Dim General = From gnr In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "General")
                      Select New MyGeneralXMLHelper() With {
                          .Proxy = (From px In gnr.Descendants(fTcx + "Proxy")
                                    Select New InternetParm With {
                                        .ProxyAddress = px.Element(fTcx + "Adresse").Value,
                                         .User = px.Element(fTcx + "Utilisateur").Value,
                                         .PassWord = px.Element(fTcx + "MotDePasse").Value
                                   }),
                           .Libs = (From xcfg In gnr.Descendants(fTcx + "Librairies").Descendants(fTcx + "Librairie")
                                   Select New MyXMLLib() With {
                                       .Nom = xcfg.Attribute("Nom").Value,
                                       .Path = xcfg.Value
                                   }),
                           .EncodageSELRAZO = gnr.Element(fTcx + "EncodageSELRAZO").Value,
                            .ExplorateurWidth = gnr.Element(fTcx + "ExplorateurWidth").Value,
                                   .IsCarteVisible = gnr.Element(fTcx + "IsCarteVisible").Value,
                                   .IsDonneesVisible = gnr.Element(fTcx + "IsDonneesVisible").Value,
                                   .IsExplorateurEpingle = gnr.Element(fTcx + "IsExplorateurEpingle").Value,
                                   .IsExplorateurVisible = gnr.Element(fTcx + "IsExplorateurVisible").Value,
                                   .IsGraphiqueVisible = gnr.Element(fTcx + "IsGraphiqueVisible").Value,
                                   .IsJournalEpingle = gnr.Element(fTcx + "IsJournalEpingle").Value,
                                   .IsJournalVisible = gnr.Element(fTcx + "IsJournalVisible").Value,
                                   .IsPGMVisible = gnr.Element(fTcx + "IsPGMVisible").Value,
                                   .JournalHeight = gnr.Element(fTcx + "JournalHeight").Value,
                                   .Culture = gnr.Element(fTcx + "Culture").Value,
                                   .IsMessageMAJ = gnr.Element(fTcx + "IsMessageMAJ").Value,
                                   .AutoExeFile = gnr.Element(fTcx + "AutoExeFile").Value,
                                   .IsAfficheLicence = gnr.Element(fTcx + "IsAfficheLicence").Value,
                                   .LastDirectoryVisited = gnr.Element(fTcx + "LastDirectoryVisited").Value,
                                   .SQLParms = (From sq In gnr.Descendants(fTcx + "SQL")
                                                Select New SQLParm With {
                                                    .Base = sq.Element(fTcx + "Base").Value,
                                                    .ConnexionString = sq.Element(fTcx + "ConnexionString").Value,
                                                    .Provider = sq.Element(fTcx + "Provider").Value,
                                                    .Pwd = sq.Element(fTcx + "Pwd").Value,
                                                    .Server = sq.Element(fTcx + "Server").Value,
                                                    .User = sq.Element(fTcx + "User").Value
                                                })
                      }
        Dim id As MyGeneralXMLHelper
        Dim lb As MyXMLLib
        For Each id In General
            ' Libraries are cleared even when this General element has no Librairie children,
            ' which leaves mLibs empty.
            mLibs.Clear()
            For Each lb In id.Libs
                Me.mLibs.Add(lb.Nom, lb.Path)
            Next

            ' Only the first Proxy element is used, and only its address, user and password are
            ' copied; the other mInternet fields keep their current values.
            If id.Proxy.Count > 0 Then
                Dim px As InternetParm
                px = id.Proxy.ElementAtOrDefault(0)
                With px
                    mInternet.User = .User
                    mInternet.PassWord = .PassWord
                    mInternet.ProxyAddress = .ProxyAddress
                End With
            End If

            ' The first SQL element replaces the whole structure; if there is no SQL element, the
            ' current values stay.
            If id.SQLParms.Count > 0 Then mSQLParms = id.SQLParms(0)

            ' TryParse writes straight into each field and sets False or 0 when the text does not
            ' parse. An empty element therefore resets the field instead of keeping its default:
            ' ExplorateurWidth with text "" becomes 0, while "250" gives 250.
            Boolean.TryParse(id.IsCarteVisible, Me.IsCarteVisible)
            Boolean.TryParse(id.IsDonneesVisible, Me.IsDonneesVisible)
            Boolean.TryParse(id.IsExplorateurEpingle, Me.IsExplorateurEpingle)
            Boolean.TryParse(id.IsExplorateurVisible, Me.IsExplorateurVisible)
            Boolean.TryParse(id.IsGraphiqueVisible, Me.IsGraphiqueVisible)
            Boolean.TryParse(id.IsJournalEpingle, Me.IsJournalEpingle)
            Boolean.TryParse(id.IsJournalVisible, Me.IsJournalVisible)
            Boolean.TryParse(id.IsPGMVisible, Me.IsPGMVisible)
            Integer.TryParse(id.JournalHeight, Me.JournalHeight)
            Integer.TryParse(id.EncodageSELRAZO, Me.EncodageSELRAZO)
            Integer.TryParse(id.ExplorateurWidth, Me.ExplorateurWidth)

            Boolean.TryParse(id.IsMessageMAJ, IsMessageMAJ)
            Boolean.TryParse(id.IsAfficheLicence, IsAfficheLicence)
            ' These strings are copied without any check; an empty element yields an empty string.
            Me.LastDirectoryVisited = id.LastDirectoryVisited
            Me.Culture = id.Culture
            Me.mAutoExeFile = id.AutoExeFile
        Next
    End Sub


    ''' <summary>
    ''' This is a value type, so Load changes mInternet field by field, and copying the structure
    ''' elsewhere gives an independent copy.
    ''' </summary>
    <Serializable> Public Structure InternetParm
        Public User As String
        Public ProxyAddress As String
        Public PassWord As String
        Public Port As Integer
        Public IsMAJDisponible As Boolean

    End Structure
    ''' <summary>
    ''' Held by value in mSQLParms; the properties above reach its members directly through that
    ''' field.
    ''' </summary>
    <Serializable> Public Structure SQLParm
        Public User As String
        Public Base As String
        Public Server As String
        Public Pwd As String
        Public Provider As String
        Public ConnexionString As String
    End Structure


End Class
End Namespace
