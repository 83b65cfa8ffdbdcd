Imports System.Text
Imports Selrazo.Config
Imports Selrazo.Utilities

Namespace ONE_INSTANCE_APP
 ''' <summary>
 ''' Démarrage de l'application : instance unique et chargement des objets
 ''' </summary>
 <System.ComponentModel.LicenseProvider(GetType(MyLicenceProvider))>
 Partial Public Class MyStart

  Private oLic As MyLicenceProvider.MyLicence
  Private Const ONE_INSTANCE_MUTEX_NAME As String = "MUTEX_CYNOREL"
  Friend Const ONE_INSTANCE_WM_NAME As String = "WM_CYNOREL"
  Friend ONE_INSTANCE_FORM_TITLE As String = "Cynorel"
  Friend Shared oneInstanceMutex As System.Threading.Mutex

  Friend Declare Ansi Function PostMessageA Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal msg As IntPtr, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
  Friend Declare Ansi Function RegisterWindowMessage Lib "user32.dll" Alias "RegisterWindowMessageA" (ByVal lpString As StringBuilder) As Integer
  Friend Declare Ansi Function GlobalAddAtom Lib "kernel32.dll" Alias "GlobalAddAtomA" (ByVal lpString As StringBuilder) As Integer
  Friend Declare Ansi Function GlobalGetAtomName Lib "kernel32.dll" Alias "GlobalGetAtomNameA" (ByVal atomID As IntPtr, ByVal lpString As StringBuilder, ByVal nSize As IntPtr) As Integer
  Friend Declare Ansi Function GlobalDeleteAtom Lib "kernel32.dll" Alias "GlobalDeleteAtom" (ByVal atomID As IntPtr) As Integer
  Friend Declare Ansi Function FindWindow Lib "user32.dll" Alias "FindWindowA" (ByVal className As String, ByVal formName As String) As IntPtr

  Private Shared IsObjectsLoaded As Boolean = False

  Public Function Start() As Boolean
   Dim createdNew As Boolean
   oneInstanceMutex = New System.Threading.Mutex(True, ONE_INSTANCE_MUTEX_NAME, createdNew)
   If Not createdNew Then
    Dim hwnd As IntPtr
    Dim messageName As New StringBuilder(ONE_INSTANCE_WM_NAME)
    Dim parts() As String
    Dim version As String
    Dim messageId As Integer = RegisterWindowMessage(messageName)
    version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
    Dim args() As String
    Dim i, atom As Integer
    parts = version.Split("."c)
    version = parts(0) & "." & parts(1)
    ONE_INSTANCE_FORM_TITLE = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & " " & version
    hwnd = FindWindow(Nothing, ONE_INSTANCE_FORM_TITLE)
    If Not hwnd.Equals(IntPtr.Zero) Then
     args = Environment.GetCommandLineArgs()
     If args.Length > 0 Then
      For i = 0 To args.Length - 1
       atom = GlobalAddAtom(New StringBuilder(args(i)))
       If atom <> 0 Then
        PostMessageA(hwnd, New IntPtr(messageId), IntPtr.Zero, New IntPtr(atom))
       End If
      Next
     End If
     PostMessageA(hwnd, New IntPtr(messageId), IntPtr.Zero, IntPtr.Zero)
    End If
    Return False
   End If
   Return True
  End Function

  Public Sub LoadObjects()
   Try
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
    AddHandler Déclarations.CONFIG.GENERAL.mProcs.GetListeEnumProcedure, AddressOf onGetListeEnumProcedure
    Selrazo.Config.Configuration.MyCONFIG.LoadProcedures()
   Catch ex As Exception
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
