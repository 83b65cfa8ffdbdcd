' Provides the application's shared global state: startup path, configuration, one language
' manager per text category, function tables, wait dialog, shared window handles and the current
' access level of each module. GetBitmapTitre loads a PNG embedded in the assembly, caches it by
' file name, and returns a fresh copy faded according to the opacity asked for. Associer writes
' the registry keys that link a file extension to an executable and an icon. The access levels
' start as Restreint and can be changed through either the properties or the matching Set methods,
' which write the same fields.
Imports Microsoft.Win32
Imports System.Reflection
Imports System.IO
Imports System.Drawing.Imaging

Public Module Déclarations
    Private Declare Sub SHChangeNotify Lib "shell32.dll" (ByVal wEventId As Long, ByVal uFlags As Long, ByVal dwItem1 As Object, ByVal dwItem2 As Object)
    Private Const SHCNE_ASSOCCHANGED As Integer = &H8000000
    Private Const SHCNF_IDLIST As Integer = &H0

    ''' <summary>
    ''' Read once, when the module is first touched, so it always holds the folder of the running
    ''' executable.
    ''' </summary>
    Public AppRacine As String = CType(System.Windows.Forms.Application.StartupPath, String)
    Public CONFIG As New Configuration.MyCONFIG()
    ''' <summary>
    ''' Each manager is built with a different TypeLang category, so menu, message, button, tooltip
    ''' and form texts each have their own instance.
    ''' </summary>
    Public NEWLANG As New MyLangueManager(MyLangueManager.TypeLang.Menu)
    Public LANGMESSAGES As New MyLangueManager(MyLangueManager.TypeLang.Message)
    Public LANGBOUTONS As New MyLangueManager(MyLangueManager.TypeLang.Bouton)
    Public LANGTOOLTIPS As New MyLangueManager(MyLangueManager.TypeLang.Tooltip)
    Public LANGFORMS As New MyLangueManager(MyLangueManager.TypeLang.Form)
    ''' <summary>
    ''' No initializer, so it stays Nothing until other code assigns a folder.
    ''' </summary>
    Public RepTemp As String
    Public TabFonctions As New MyTabFoncs
    Public TabLogiques As New MyTabFoncs
    Public TabFonctionsSpatiales As New MyTabFoncs
    Public MatFonctions As New MyTabFoncs
    Public Encodings As New MyEncodings
    Public PleaseWait As New MyWaitingDialog
    Public IsWaitingDemarre As Boolean = False
    ''' <summary>
    ''' Decoded embedded bitmaps keyed by resource file name, with the default case-sensitive
    ''' comparer; entries are added on first request and never removed, so each resource is read
    ''' from the assembly at most once.
    ''' </summary>
    Private mDictionaryBitmap As New Dictionary(Of String, Bitmap)
    Public Function GetBitmapTitre(ByVal Opacity As Double, ByVal NomFichier As String) As Bitmap
        Dim Bitmap As Bitmap
        If mDictionaryBitmap.ContainsKey(NomFichier) = False Then
            Dim instance As Assembly = Assembly.GetExecutingAssembly()
            ' The resource name is the namespace prefix plus the file name, e.g.
            ' "Selrazo.Config.CynorelIcone.png". An unknown name gives no stream and the StreamReader
            ' constructor throws.
            Dim reader As New StreamReader(instance.GetManifestResourceStream("Selrazo.Config." & NomFichier))
            Dim BitmapForm As New Bitmap(reader.BaseStream)
            ' White becomes transparent once, on the cached copy, so every bitmap returned later
            ' inherits it.
            BitmapForm.MakeTransparent(Color.White)
            reader.Close()
            mDictionaryBitmap.Add(NomFichier, BitmapForm)
        End If
        'Gestion des formes standards
        Dim BitmapOriginal As Bitmap = mDictionaryBitmap(NomFichier)
        ' Each call hands back a new bitmap that the caller owns; the cached original is never
        ' returned directly.
        Bitmap = New Bitmap(BitmapOriginal.Width, BitmapOriginal.Height)

        If Opacity < 1 And BitmapOriginal Is Nothing = False Then
            ' Version originale avec white color matrix worker
            Dim gr As Graphics = Graphics.FromImage(Bitmap)
            Dim ia As New ImageAttributes()
            Dim cm As New ColorMatrix()

            ' The default ColorMatrix is the identity, so only alpha is scaled, and by half the
            ' requested opacity: Opacity 0.5 gives an alpha factor of 0.25, while any Opacity of 1
            ' or more takes the plain clone below.
            cm.Matrix33 = CType(Opacity / 2.0R, Single)
            ia.SetColorMatrix(cm, ColorMatrixFlag.[Default], ColorAdjustType.Bitmap)

            gr.DrawImage(BitmapOriginal, New Rectangle(0, 0, BitmapOriginal.Width, _
                    BitmapOriginal.Height), _
                0, 0, BitmapOriginal.Width, BitmapOriginal.Height, _
                GraphicsUnit.Pixel, ia)

            'Libération ressources
            gr.Dispose()
            gr = Nothing
            ia.Dispose()
            ia = Nothing
        Else
            Bitmap = CType(BitmapOriginal.Clone, Bitmap)
        End If

        Return Bitmap
    End Function

    Public Sub LanceAssociation()
        Dim strCynorel As String = Application.StartupPath
        Try
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Extension is given without its dot. For "selrazo", this writes ProgID "Cynorel.selrazo" with
    ''' description, icon and open command, then maps ".selrazo" to it. Writing under ClassesRoot can
    ''' throw if the process lacks rights there.
    ''' </summary>
    Public Sub Associer(ByVal Extension As String, ByVal Description As String, ByVal FicIco As String, ByVal FicExe As String)
        Dim cKey As RegistryKey
        'Declaration de l'extension
        cKey = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension)
        cKey.SetValue("", Description)
        cKey.Close()
        'Icone associée
        cKey = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension & "\DefaultIcon")
        cKey.SetValue("", FicIco)
        cKey.Close()
        'Déclaration de l'application
        cKey = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension & "\Shell")
        ' Makes "open" the default verb of the class key created above.
        cKey.SetValue("", "open")
        cKey.Close()
        cKey = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension & "\Shell\Open\Command")
        ' Both the executable path and the document placeholder are quoted so paths with spaces
        ' survive; with FicExe C:\App\x.exe the command becomes "C:\App\x.exe" "%1".
        cKey.SetValue("", Chr(34) & FicExe & Chr(34) & " " & Chr(34) & "%1" & Chr(34))
        cKey.Close()
        'Lien de l'extension 
        cKey = Registry.ClassesRoot.CreateSubKey("." & Extension)
        cKey.SetValue("", "Cynorel." & Extension)
        cKey.Close()
    End Sub

    ''' <summary>
    ''' One semicolon-separated list of wildcard patterns with no trailing separator.
    ''' </summary>
    Public Const FiltreExtensionsExplorateur As String = "*.xml;" & _
    "*.log;*.inx;*.sql;*.miv;*.mis;*.mir;*.mip;" & _
    "*.msh;*.selrazo;*.mmg;*.mat;" & _
    "*.msx;*.mic;*.rapp;*.xls;*.xlsx;" & _
    "*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;" & _
    "*.mdb;*.txt;*.dat;*.csv;*.shp;*.dbf;*.shx;" & _
    "*.mid;*.mif;*.mgp;*.gpx;*.tcx"

#Region "Fenetre Mère et Editeur"
    ''' <summary>
    ''' Stay IntPtr.Zero until assigned.
    ''' </summary>
    Public MotherIntPtr As IntPtr
    Public EditeurIntPtr As IntPtr
    Public ToolBarProjetIntPtr As IntPtr
#End Region

#Region "Compte"
    ''' <summary>
    ''' Cette énumération est utilisée lors de la mise à jour du compte utilisateur
    ''' </summary>
    Public Enum TypeAcces
        Restreint
        Evaluation
        Complet
        CompletLimite
        Expire
    End Enum
    ''' <summary>
    ''' Every module starts restricted until an account update raises its level.
    ''' </summary>
    Private mAccesModuleGeocodage As TypeAcces = TypeAcces.Restreint
    Private mAccesModuleOrganigramme As TypeAcces = TypeAcces.Restreint
    Private mAccesModuleGPS As TypeAcces = TypeAcces.Restreint
    Private mAccesCynorel As TypeAcces = TypeAcces.Restreint
    Public Property AccesModuleGeocodage() As TypeAcces
        Get
            Return mAccesModuleGeocodage
        End Get
        Set(ByVal value As TypeAcces)
            mAccesModuleGeocodage = value
        End Set
    End Property
    Public Property AccesModuleOrganigramme() As TypeAcces
        Get
            Return mAccesModuleOrganigramme
        End Get
        Set(ByVal value As TypeAcces)
            mAccesModuleOrganigramme = value
        End Set
    End Property
    Public Property AccesModuleGPS() As TypeAcces
        Get
            Return mAccesModuleGPS
        End Get
        Set(ByVal value As TypeAcces)
            mAccesModuleGPS = value
        End Set
    End Property
    Public Property AccesCynorel() As TypeAcces
        Get
            Return mAccesCynorel
        End Get
        Set(ByVal value As TypeAcces)
            mAccesCynorel = value
        End Set
    End Property
    ''' <summary>
    ''' Same effect as setting AccesCynorel; the three Set methods below likewise mirror their
    ''' properties.
    ''' </summary>
    Public Sub SetAccesCynorel(ByVal T As TypeAcces)
        mAccesCynorel = T
    End Sub
    Public Sub SetAccesModuleGeocodage(ByVal T As TypeAcces)
        mAccesModuleGeocodage = T
    End Sub
    Public Sub SetAccesModuleOrganigramme(ByVal T As TypeAcces)
        mAccesModuleOrganigramme = T
    End Sub
    Public Sub SetAccesModuleGPS(ByVal T As TypeAcces)
        mAccesModuleGPS = T
    End Sub
#End Region

End Module
