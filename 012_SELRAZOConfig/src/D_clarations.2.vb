' Holds the application's shared global state: the configuration object, language resources,
' function tables, encodings, window handles, the waiting dialog and each optional module's access
' level, all reachable without an instance. GetBitmapTitre builds the title-bar bitmap from an
' embedded resource once and caches it, so every later call returns the same image. Associer
' registers a file extension with the shell by writing a ProgID and then pointing the extension
' key at it. The access levels start at Restreint and change only through the properties or the
' matching Set subs, which write the same private fields.
Imports Microsoft.Win32
Imports System.IO
Imports System.Xml

Public Module Déclarations

    Public CONFIG As New ClasseCONFIG
    Public AppRacine As String = Application.StartupPath
    Public LANG As Resources.ResourceManager ' Ressource pour la langue du système
    Public RepTemp As String
    Public TabFonctions As New MyTabFoncs
    Public TabLogiques As New MyTabFoncs
    Public TabFonctionsSpatiales As New MyTabFoncs
    Public MatFonctions As New MyTabFoncs
    Public Encodings As New MyEncodings
    Public Const FiltreExtensionsExplorateur As String = "*.xml;*.log;*.inx;*.sql;*.miv;*.mis;*.mir;*.mip;*.msh;*.selrazo;*.mmg;*.mat;*.msx;*.mic;*.rapp;*.xls;*.xlsx;*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.mdb;*.txt;*.dat;*.csv;*.shp;*.dbf;*.shx;*.mid;*.mif;.mgp;.gpx;.tcx"
    Public MotherIntPtr As IntPtr
    Public EditeurIntPtr As IntPtr
    Public ToolBarProjetIntPtr As IntPtr

    Public PleaseWait As New MyWaitingDialog
    Public IsWaitingDemarre As Boolean = False

    ''' <summary>
    ''' Shell notification values for telling Explorer that file associations changed.
    ''' </summary>
    Private Const SHCNE_ASSOCCHANGED As Integer = &H8000000
    Private Const SHCNF_IDLIST As Integer = 0

    Private Declare Sub SHChangeNotify Lib "shell32.dll" (ByVal wEventId As Long, ByVal uFlags As Long, ByVal dwItem1 As Object, ByVal dwItem2 As Object)

    Private mBitmap As Bitmap
    ''' <summary>
    ''' Opacity is applied only while the cache is empty, so the first call decides the transparency
    ''' and later calls return the cached bitmap whatever value they pass. An Opacity of 1 or more
    ''' leaves it opaque apart from its white pixels. Waiting's Paint handler calls this with the
    ''' form's current opacity.
    ''' </summary>
    Public Function GetBitmapTitre(ByVal Opacity As Double) As Bitmap
        Dim gr As Graphics
        Dim re As Imaging.ImageAttributes
        Dim cm As Imaging.ColorMatrix
        If mBitmap Is Nothing Then
            Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim sr As New StreamReader(a.GetManifestResourceStream("SELRAZO.Config.BarreFenetre.bmp"))
            mBitmap = New Bitmap(sr.BaseStream)
            ' White becomes transparent before any fade, so those pixels stay invisible after the
            ' redraw below.
            mBitmap.MakeTransparent(Color.White)
            sr.Close()

            ' Assigner l'opacité du graphique
            If Opacity < 1 Then
                Dim src As Bitmap = mBitmap
                ' The new bitmap starts fully transparent, and src is kept only long enough to be
                ' drawn into it.
                mBitmap = New Bitmap(src.Width, src.Height)
                gr = Graphics.FromImage(mBitmap)
                cm = New Imaging.ColorMatrix()
                re = New Imaging.ImageAttributes()
                ' Matrix33 scales each pixel's alpha by half the requested opacity: Opacity 0.5
                ' gives a factor of 0.25, so a fully opaque pixel ends near alpha 64 of 255.
                cm.Matrix33 = Opacity / 2
                re.SetColorMatrix(cm, Imaging.ColorMatrixFlag.[Default], Imaging.ColorAdjustType.Bitmap)
                gr.DrawImage(src, New Rectangle(0, 0, mBitmap.Width, mBitmap.Height), 0, 0, mBitmap.Width, mBitmap.Height, GraphicsUnit.Pixel, re)
                gr.Dispose()
                src.Dispose()
                gr = Nothing
                re.Dispose()
                re = Nothing
            End If
        End If
        ' Every caller gets this one shared instance, so callers draw it but must not dispose it.
        Return mBitmap
    End Function
    ''' <summary>
    ''' Each module field below starts at Restreint until assigned.
    ''' </summary>
    Public Enum TypeAcces
        Restreint = 0
        Evaluation = 1
        Complet = 2
        CompletLimite = 3
        Expire = 4
    End Enum

    Private mAccesModuleGeocodage As TypeAcces = TypeAcces.Restreint
    Private mAccesModuleOrganigramme As TypeAcces = TypeAcces.Restreint
    Private mAccesModuleGPS As TypeAcces = TypeAcces.Restreint
    Private mAccesCynorel As TypeAcces = TypeAcces.Restreint

    Public Property AccesModuleGeocodage As TypeAcces
        Get
            Return mAccesModuleGeocodage
        End Get
        Set(ByVal value As TypeAcces)
            mAccesModuleGeocodage = value
        End Set
    End Property
    Public Property AccesModuleOrganigramme As TypeAcces
        Get
            Return mAccesModuleOrganigramme
        End Get
        Set(ByVal value As TypeAcces)
            mAccesModuleOrganigramme = value
        End Set
    End Property
    Public Property AccesModuleGPS As TypeAcces
        Get
            Return mAccesModuleGPS
        End Get
        Set(ByVal value As TypeAcces)
            mAccesModuleGPS = value
        End Set
    End Property
    Public Property AccesCynorel As TypeAcces
        Get
            Return mAccesCynorel
        End Get
        Set(ByVal value As TypeAcces)
            mAccesCynorel = value
        End Set
    End Property
    ''' <summary>
    ''' Same effect as assigning the AccesCynorel property; likewise for the three setters below.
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

    Public Sub LanceAssociation()
        Dim AppRacine As String = Application.StartupPath
        Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Extension is given without its leading dot. Creates the ProgID "Cynorel.&lt;Extension&gt;"
    ''' under HKEY_CLASSES_ROOT with a description, an icon and an open command. Writing there may
    ''' need elevated rights. An exception leaves any keys already written in place.
    ''' </summary>
    Public Sub Associer(ByVal Extension As String, ByVal Description As String, ByVal FicIco As String, ByVal FicExe As String)
        Dim RegExt As RegistryKey
        'créer la valeur de registre Cynorel pour l'extension dans la racine classesroot
        RegExt = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension)
        'modifier le nom court de la extension-type 

        RegExt.SetValue("", Description)
        RegExt.Close()

        RegExt = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension & "\DefaultIcon")
        'associer l'icone à l'extension
        RegExt.SetValue("", FicIco)
        RegExt.Close()

        'donner à Cynorel la possibilité d'ouvrir les fichiers
        RegExt = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension & "\Shell")
        RegExt.SetValue("", "open")
        RegExt.Close()

        'cette ligne de commandes permet à cette application
        'de charger les fichiers
        RegExt = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension & "\Shell\Open\Command")
        ' FicExe and %1 are each wrapped in double quotes so that paths containing spaces reach
        ' the program as single arguments.
        RegExt.SetValue("", """" & FicExe & """ ""%1""")
        RegExt.Close()

        ' The extension key is written last, once the ProgID it names exists; for "xyz" the
        ' default value of .xyz becomes Cynorel.xyz.
        RegExt = Registry.ClassesRoot.CreateSubKey("." & Extension)
        RegExt.SetValue("", "Cynorel." & Extension)
        RegExt.Close()

    End Sub

End Module
