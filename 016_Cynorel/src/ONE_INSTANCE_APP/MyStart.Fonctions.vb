' Services the main program lends to outside libraries and to its own start-up, most of them
' acting on the main window held in Champs.Maman. SetXMLWindows scans the referenced SELRAZO
' assemblies by reflection and builds each direct MyToolBoxStyle subclass so that it loads its
' languages. The licence senders pick a message from the access type. CheckForMiseAjour compares
' versions and hands off to MiseAjourDeCynorel, which starts the updater; both use GetTempPath for
' the working folder. DB_FinChargement runs off the window's thread and must marshal
' DB_RemplitArbres onto it, while the other DB_ members and the library calls only pass requests
' on.
Imports System.IO
Imports Selrazo.Data
Imports Selrazo.Data.Database
Imports Selrazo.Config
Imports Selrazo.Langage
Imports Selrazo.Parseur
Imports Selrazo.Utilities
Imports Selrazo.Graph
Imports Selrazo.Carte
Imports Selrazo.Windows.Forms

Namespace ONE_INSTANCE_APP
 ''' <summary>
 ''' Ajout de fonctions disponibles pour les librairies externes
 ''' </summary>
 Partial Public Class MyStart

  ''' <summary>
  ''' Builds an instance of each type in the referenced assemblies whose direct base type is named
  ''' MyToolBoxStyle and, when it qualifies, calls LoadLangues(True) on it; deeper subclasses are
  ''' not matched, because only BaseType.Name is compared.
  ''' </summary>
  Public Sub SetXMLWindows()
   Dim erl As New List(Of MyToolBoxStyle)
   Dim erltype As New List(Of Type)
   Try
    For Each an As System.Reflection.AssemblyName In System.Reflection.Assembly.GetExecutingAssembly().GetReferencedAssemblies()
     ' Only assemblies whose full name starts with SELRAZO., in any letter case, are opened.
     If Not an.FullName.ToUpper.StartsWith("SELRAZO.") Then Continue For
     Dim NewAsm As System.Reflection.Assembly = Nothing
     Dim AsmTypes() As System.Type = Nothing
     Try
      ' A failure to load the assembly or to list its types is traced with the assembly name and
      ' skips only that assembly.
      NewAsm = System.Reflection.Assembly.Load(an)
      AsmTypes = NewAsm.GetTypes
     Catch exAsm As Exception
      System.Diagnostics.Trace.WriteLine(an.FullName & " : " & exAsm.Message)
      Continue For
     End Try
     For Each ty As System.Type In AsmTypes

      Try
       If Not ty.BaseType Is Nothing Then
        If ty.BaseType.Name = "MyToolBoxStyle" Then
         Try
          Dim cnr() As System.Reflection.ConstructorInfo = ty.GetConstructors
          ' Constructors are tried with 0 to 6 arguments, all Nothing, and each failure falls
          ' through to the next nested Try, whether no constructor matches or the constructor
          ' itself throws. For example, a type whose only constructor takes two parameters is
          ' built at the third attempt; a type that fails all seven attempts ends in erltype.
          Dim abc As MyToolBoxStyle = DirectCast(System.Activator.CreateInstance(ty), MyToolBoxStyle)
          ' Not binds tighter than And, and And binds tighter than Or, so an instance is kept when
          ' it is neither IsAssembly nor IsFileXML, or whenever IsHoverGradientTooltip is set.
          If Not abc.IsAssembly And Not abc.IsFileXML Or abc.IsHoverGradientTooltip Then
           erl.Add(abc)
           abc.LoadLangues(True)
          End If
         Catch ex As Exception
          Try
           Dim abc As MyToolBoxStyle = DirectCast(System.Activator.CreateInstance(ty, New Object() {Nothing}), MyToolBoxStyle)
           If Not abc.IsAssembly And Not abc.IsFileXML Or abc.IsHoverGradientTooltip Then
            erl.Add(abc)
            abc.LoadLangues(True)
           End If
          Catch ex1 As Exception
           Try
            Dim abc As MyToolBoxStyle = DirectCast(System.Activator.CreateInstance(ty, New Object() {Nothing, Nothing}), MyToolBoxStyle)
            If Not abc.IsAssembly And Not abc.IsFileXML Or abc.IsHoverGradientTooltip Then
             erl.Add(abc)
             abc.LoadLangues(True)
            End If
           Catch ex2 As Exception
            Try
             Dim abc As MyToolBoxStyle = DirectCast(System.Activator.CreateInstance(ty, New Object() {Nothing, Nothing, Nothing}), MyToolBoxStyle)
             If Not abc.IsAssembly And Not abc.IsFileXML Or abc.IsHoverGradientTooltip Then
              erl.Add(abc)
              abc.LoadLangues(True)
             End If
            Catch ex3 As Exception
             Try
              Dim abc As MyToolBoxStyle = DirectCast(System.Activator.CreateInstance(ty, New Object() {Nothing, Nothing, Nothing, Nothing}), MyToolBoxStyle)
              If Not abc.IsAssembly And Not abc.IsFileXML Or abc.IsHoverGradientTooltip Then
               erl.Add(abc)
               abc.LoadLangues(True)
              End If
             Catch ex4 As Exception
              Try
               Dim abc As MyToolBoxStyle = DirectCast(System.Activator.CreateInstance(ty, New Object() {Nothing, Nothing, Nothing, Nothing, Nothing}), MyToolBoxStyle)
               If Not abc.IsAssembly And Not abc.IsFileXML Or abc.IsHoverGradientTooltip Then
                erl.Add(abc)
                abc.LoadLangues(True)
               End If
              Catch ex5 As Exception
               Try
                Dim abc As MyToolBoxStyle = DirectCast(System.Activator.CreateInstance(ty, New Object() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing}), MyToolBoxStyle)
                If Not abc.IsAssembly And Not abc.IsFileXML Or abc.IsHoverGradientTooltip Then
                 erl.Add(abc)
                 abc.LoadLangues(True)
                End If
               Catch ex6 As Exception
                erltype.Add(ty)
               End Try
              End Try
             End Try
            End Try
           End Try
          End Try
         End Try
        End If
       End If
      Catch ex As Exception
       Dim er As Integer = 1
      End Try
     Next
    Next
   Catch ex As Exception
    Dim er As Integer = 1
   End Try
  End Sub

  ''' <summary>
  ''' Shows the licence message, modally, only when the access type falls short: with CheckComplet
  ''' only Complet passes and the text is Mother.10; otherwise Evaluation passes as well and the
  ''' text is Mother.11.
  ''' </summary>
  Private Shared Sub SendMessageLicence(ByVal CheckComplet As Boolean, ByVal TypeAcces As Déclarations.TypeAcces)
   'Choix de la page à afficher en fonction du type d'accès
   If CheckComplet Then
    If TypeAcces <> Déclarations.TypeAcces.Complet Then
     Dim mcx As New Formes.MessageLicence(LANGMESSAGES.GetStringByNumber("Mother.10"))
     mcx.ShowDialog()
    End If
   Else
    If TypeAcces <> Déclarations.TypeAcces.Complet AndAlso TypeAcces <> Déclarations.TypeAcces.Evaluation Then
     Dim mcx As New Formes.MessageLicence(LANGMESSAGES.GetStringByNumber("Mother.11"))
     mcx.ShowDialog()
    End If
   End If
  End Sub

  ''' <summary>
  ''' Same choice as SendMessageLicence, with texts Mother.12 and Mother.13, but through the GPS
  ''' form, whose buttons open the GPS request and key-entry forms.
  ''' </summary>
  Private Shared Sub SendMessageLicenceGPS(ByVal CheckComplet As Boolean, ByVal TypeAcces As Déclarations.TypeAcces)
   'Choix de la page à afficher en fonction du type d'accès
   If CheckComplet Then
    If TypeAcces <> Déclarations.TypeAcces.Complet Then
     Dim mcx As New Formes.MessageLicenceGPS(LANGMESSAGES.GetStringByNumber("Mother.12"))
     mcx.ShowDialog()
    End If
   Else
    If TypeAcces <> Déclarations.TypeAcces.Complet AndAlso TypeAcces <> Déclarations.TypeAcces.Evaluation Then
     Dim mcx As New Formes.MessageLicenceGPS(LANGMESSAGES.GetStringByNumber("Mother.13"))
     mcx.ShowDialog()
    End If
   End If
  End Sub

  ''' <summary>
  ''' Checks for a newer version only when connected and when Update/SolbeZo.exe exists under the
  ''' startup folder; otherwise nothing is shown. Msg only decides whether an up-to-date result is
  ''' reported.
  ''' </summary>
  Public Shared Function CheckForMiseAjour(ByVal Msg As Boolean)
   Dim VersionLct As String
   If MyTelechargement.IsConnected Then
    If System.IO.File.Exists(Path.Combine(Application.StartupPath, "Update", "SolbeZo.exe")) Then
     Dim VerNow As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
     Dim AllVerNowSplit() As String = VerNow.Split(New String() {"."}, System.StringSplitOptions.None)
     VerNow = AllVerNowSplit(0) & "." & AllVerNowSplit(1) & "." & AllVerNowSplit(2)
     ' The version checks receive this folder with a trailing separator, and version_new.txt is
     ' read from it.
     Dim TempPath As String = GetTempPath() & Path.DirectorySeparatorChar
     If Not System.IO.Directory.Exists(TempPath) Then
      MakeLibrary(TempPath)
     End If
     Dim URLHost As String = "https://updates.example/fichiers/install/"
     ' After CheckVersion or CheckVersionNewer answers True, the first line of version_new.txt in
     ' the temporary folder is read as the offered version, so that file must exist by then.
     If MyTelechargement.CheckVersion(URLHost, TempPath, VerNow) Then
      Dim sr As New StreamReader(Path.Combine(TempPath, "version_new.txt"))
      VersionLct = sr.ReadLine
      sr.Close()
      ' Passing True makes MajDispo an OK/Cancel box, and only OK starts the update.
      Dim m1 As New MajDispo(VerNow, VersionLct, "La mise à jour " & VersionLct & " est disponible." & vbCrLf & "Voulez-vous la faire maintenant ?", True)
      If m1.ShowDialog = Windows.Forms.DialogResult.OK Then
       MiseAjourDeCynorel()
      End If
     Else
      ' When CheckVersion answers False, CheckVersionNewer decides between a newer version that is
      ' shown as information only and the up-to-date case.
      If MyTelechargement.CheckVersionNewer(URLHost, TempPath, VerNow) Then
       Dim sr As New StreamReader(Path.Combine(TempPath, "version_new.txt"))
       VersionLct = sr.ReadLine
       sr.Close()
       Dim MessageLct As String = "Une version plus récente est disponible : " & VersionLct & "." & vbCrLf
       MessageLct &= "Contactez Exemplo pour obtenir les modalités de mise à jour."
       Dim m1 As New MajDispo(VerNow, VersionLct, MessageLct, False)
       m1.ShowDialog()
      Else
       If Msg Then
        Dim MessageLct As String = "Votre version est à jour." & vbCrLf
        Dim m1 As New MajDispo(VerNow, VerNow, MessageLct, False)
        m1.ShowDialog()
       End If
      End If
     End If
    End If
   End If
  End Function

  Private Shared Sub MiseAjourDeCynorel()
   If MyTelechargement.IsConnected Then
    If System.IO.File.Exists(Path.Combine(Application.StartupPath, "Update", "SolbeZo.exe")) Then
     ' The updater gets the temporary folder as its only argument, quoted so that spaces survive,
     ' and the application exits right after starting it.
     System.Diagnostics.Process.Start(Path.Combine(Application.StartupPath, "Update", "SolbeZo.exe"), """" & GetTempPath() & """")
     Application.Exit()
    End If
   Else
    ' When offline, the user gets warning Config.22 and nothing is started.
    LANGMESSAGES.GetAvertissement("Config.22")
   End If
  End Sub

  Private Shared Function GetTempPath() As String
   ' The licence data folder is used when it exists; otherwise ApplicationData\Cynorel is passed
   ' to MakeLibrary and returned.
   Dim stPathDlg As String = MyLicenceProvider.MyLicence.GetDataPath()
   If System.IO.Directory.Exists(stPathDlg) Then
    Return stPathDlg
   End If
   MakeLibrary(Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Cynorel"))
   Return Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Cynorel")
  End Function

  Public Shared Sub DB_FinChargement()
   ' Waits for the main window's own window: the trees are filled on its thread. Mono's InvokeRequired does not
   ' ask the parents of a hidden tree: filled on this loading thread, X hung the main thread's windows.
   While Champs.Maman Is Nothing OrElse Not Champs.Maman.IsHandleCreated
    ' Polls once a second with no time limit, so this thread waits for as long as the main window
    ' has no handle.
    System.Threading.Thread.Sleep(1000)
   End While
   ' BeginInvoke queues the filling on the window's thread even while Maman_Load runs (under Mono inside the
   ' window's creation, where InvokeRequired still answers False); waited for, as Invoke waits.
   Try
    Champs.Maman.EndInvoke(Champs.Maman.BeginInvoke(New MethodInvoker(AddressOf DB_RemplitArbres)))
   Catch ex As InvalidOperationException
    ' The main window was closed before the loading ended.
   End Try
  End Sub

  Private Shared Sub DB_RemplitArbres()
   ' Each of the three steps has its own Try, so a failure in one still lets the next run; warning
   ' Mother.14 carries the step number 1, 2 or 3, and step 2 also carries its message and stack
   ' trace.
   If Not Champs.Maman Is Nothing Then
    Try
     ' The database tree is initialised before RefreshDatabase, and the explorer after it.
     Champs.Maman.TreeBDD.Init_Explorateur()
    Catch ex As Exception
     LANGMESSAGES.GetAvertissement("Mother.14", "N", "1")
    End Try

    Try
     BaseDeDonnees.RefreshDatabase()
    Catch ex As Exception
     LANGMESSAGES.GetAvertissement("Mother.14", "N", "2 " & ex.Message & vbCrLf & ex.StackTrace)
    End Try

    Try
     Champs.Maman.Explo.Init_Explorateur()
    Catch ex As Exception
     LANGMESSAGES.GetAvertissement("Mother.14", "N", "3")
    End Try
   End If
  End Sub

  Public Shared Sub DB_Refresh()
   BaseDeDonnees.RefreshDatabase()
  End Sub

  Public Shared Sub DB_RemoveDatabase(ByVal DB As MyDatabase)
   BaseDeDonnees.RefreshDatabase()
  End Sub

  Public Shared Sub DB_AddDatabase(ByVal DB As MyDatabase)
   BaseDeDonnees.AddDatabase(DB)
  End Sub

  Public Shared Sub DB_Exporter(ByVal Path As String)
   Champs.Maman.AssistantExporter(Path)
  End Sub

  Public Shared Sub DB_CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
   ' The code is compiled through the program text held by m_FonctionsDivers, with Silent and
   ' Forced passed on unchanged.
   m_FonctionsDivers.TextPRG.Compile(StrCode, Silent, Forced)
  End Sub

  Public Shared Sub DB_CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
   CopieFicSansDecomp(TabIn, TabOut, KeepVars)
  End Sub

  Public Shared Sub DB_EditeurDeLigne(ByVal NumLigne As Integer)
   ' Opens the line editor modelessly, tied to the main window, its line-editor panel and its ED
   ' control.
   Dim tbl As New Selrazo.Data.Formes.MyEditLigne(Champs.Maman, Champs.Maman.PanelEditeurLigne, Champs.Maman.ED)
   tbl.Show()
  End Sub

  ''' <summary>
  ''' Ajoute une librairie
  ''' </summary>
  ''' <param name="Nom">nom de la librairie</param>
  ''' <param name="Chemin">chemin de la librairie</param>
  Public Shared Sub AddLib(ByVal Nom As String, ByVal Chemin As String)
   ' The name is upper-cased before it reaches the explorer, whose AddLib takes the path first;
   ' any exception is swallowed, so a failed add shows nothing.
   Try
    Champs.Maman.Explo.AddLib(Chemin, Nom.ToUpper)
   Catch ex As Exception
   End Try
  End Sub

  ''' <summary>
  ''' Supprime une librairie
  ''' </summary>
  ''' <param name="Nom">Nom de la librairie</param>
  Public Shared Sub RemoveLib(ByVal Nom As String)
   ' The name is upper-cased as in AddLib, so it matches the form AddLib passed on; errors are
   ' swallowed.
   Try
    Champs.Maman.Explo.DelLib(Nom.ToUpper)
   Catch ex As Exception
   End Try
  End Sub

  ''' <summary>
  ''' Fills Liste, and for most choices ListeImages, with the values offered for a property. A
  ''' non-empty EnumListe selects by keyword, compared in upper case. When EnumListe is empty, the
  ''' type decides: Color and FontFamily use their own lists, and any other enum gets its member
  ''' names without images. A keyword that matches no branch leaves ListeImages as it came.
  ''' </summary>
  Protected Shared Sub onGetListeEnumProcedure(ByVal EnumType As Type, ByVal EnumListe As String, ByRef Liste As List(Of String), ByRef ListeImages As List(Of System.Drawing.Bitmap))
   If EnumListe <> "" Then
    ' The first call with a non-empty EnumListe passes True to both GetListe calls and sets
    ' IsObjectsLoaded, so later calls pass False.
    Dim IsFirstCharge As Boolean = Not IsObjectsLoaded
    Liste = Dessin.MyTexteSimple.GetListe(IsFirstCharge)
    Liste = MyLegend.GetListe(IsFirstCharge)
    IsObjectsLoaded = True
    If EnumListe.ToUpper = "BACKGROUND" Then
     Liste = Dessin.MyBackgrounds.Instance.ToStrings
     ListeImages = Dessin.MyBackgrounds.Instance.Images
    ElseIf EnumListe.ToUpper = "BORD" Then
     Liste = Dessin.MyBords.Instance.ToStrings
     ListeImages = Dessin.MyBords.Instance.Images
    ElseIf EnumListe.ToUpper = "BACK" Then
     Liste = Dessin.MyInterieurs.Instance.ToStrings
     ListeImages = Dessin.MyInterieurs.Instance.Images
    ElseIf EnumListe.ToUpper = "FLECHE" Then
     Liste = Dessin.MyFleches.Instance.ToStrings
     ListeImages = Dessin.MyFleches.Instance.Images
    ElseIf EnumListe.ToUpper = "TEXTE" Then
     Liste = Dessin.MyTextes.Instance.ToStrings
     ListeImages = Dessin.MyTextes.Instance.Images
    ElseIf EnumListe.ToUpper = "PUCE" Then
     Liste = Dessin.MyPuces.Instance.ToStrings
     ListeImages = Dessin.MyPuces.Instance.Images
    ElseIf EnumListe.ToUpper = "TEXTESIMPLE" Then
     Liste = Dessin.MyTexteSimple.GetListe(False)
     ListeImages = Dessin.MyTexteSimple.GetListeImages
    ElseIf EnumListe.ToUpper = "FICHE" Then
     Liste = Couches.Divers.MyFiche.GetListe(False)
     ListeImages = Couches.Divers.MyFiche.GetListeImages
    ElseIf EnumListe.ToUpper = "LEGENDE" Then
     Liste = MyLegend.GetListe(False)
     ListeImages = MyLegend.GetListeImages
    ElseIf EnumListe.ToUpper = "SCHEMA" Then
     Liste = Schemas.MySchemaCouleurs.Instance.ToStrings
     ListeImages = Schemas.MySchemaCouleurs.Instance.Images
    ElseIf EnumListe.ToUpper = "SCHEMABORD" Then
     Liste = Schemas.MySchemaBords.Instance.ToStrings
     ListeImages = Schemas.MySchemaBords.Instance.Images
    ElseIf EnumListe.ToUpper = "SCHEMAPUCES" Then
     Liste = Schemas.MySchemaPuces.Instance.ToStrings
     ListeImages = Schemas.MySchemaPuces.Instance.Images
    ElseIf EnumListe.ToUpper = "SCHEMAFLECHE" Then
     Liste = Schemas.MySchemaFleches.Instance.ToStrings
     ListeImages = Schemas.MySchemaFleches.Instance.Images
    ElseIf EnumListe.ToUpper = "BORNES" Then
     Liste = Dessin.MyBornes.Instance.ToStrings
     ListeImages = Dessin.MyBornes.Instance.Images
    ElseIf EnumListe.ToUpper = "CADRE" Then
     Liste = MyCadre.GetListe(False)
     ListeImages = MyCadre.GetListeImages
    ElseIf EnumListe.ToUpper = "BARRE" Then
     Liste = MyBarre.GetListe(False)
     ListeImages = MyBarre.GetListeImages
    ElseIf EnumListe.ToUpper = "SPLINE" Then
     Liste = MySpline.GetListe(False)
     ListeImages = MySpline.GetListeImages
    ElseIf EnumListe.ToUpper = "RADAR" Then
     Liste = MyRadar.GetListe(False)
     ListeImages = MyRadar.GetListeImages
    ElseIf EnumListe.ToUpper = "CERCLE" Then
     Liste = MyCercle.GetListe(False)
     ListeImages = MyCercle.GetListeImages
    ElseIf EnumListe.ToUpper = "AXE" Then
     Liste = MyAbscisse.GetListe(False)
     ListeImages = MyAbscisse.GetListeImages
    ElseIf EnumListe.ToUpper = "LABELAXE" Then
     Liste = MyLabelAbscisse.GetListe(False)
     ListeImages = MyLabelAbscisse.GetListeImages
    ElseIf EnumListe.ToUpper = "LABEL" Then
     Liste = MyLabel.GetListe(False)
     ListeImages = MyLabel.GetListeImages
    ElseIf EnumListe.ToUpper = "TITRE" Then
     Liste = MyLabelTitre.GetListe(False)
     ListeImages = MyLabelTitre.GetListeImages
    ElseIf EnumListe.ToUpper = "PIE" Then
     Liste = MyPie.GetListe(False)
     ListeImages = MyPie.GetListeImages
    ElseIf EnumListe.ToUpper = "SLICE" Then
     Liste = MySlice.GetListe(False)
     ListeImages = MySlice.GetListeImages
    ElseIf EnumListe.ToUpper = "LIGNE" Then
     Liste = MyLigne.GetListe(False)
     ListeImages = MyLigne.GetListeImages
    ElseIf EnumListe.ToUpper = "POINT" Then
     Liste = MyPoint.GetListe(False)
     ListeImages = MyPoint.GetListeImages
    End If
   ElseIf EnumType.Name.ToUpper = "COLOR" Then
    Liste = Dessin.MyColor.GetListe(False)
    ListeImages = Dessin.MyColor.GetListeImages
   ElseIf EnumType.Name.ToUpper = "FONTFAMILY" Then
    Liste = Dessin.MyFont.GetListe(False)
    ListeImages = Dessin.MyFont.GetListeImages
   ElseIf EnumType.BaseType.Name.ToUpper = "ENUM" Then
    ' Liste must already exist here, since it is cleared and refilled in place rather than
    ' replaced; for example, an enum with members A and B yields the list A, B.
    Liste.Clear()
    For Each v As String In System.Enum.GetNames(EnumType)
     Liste.Add(v)
    Next
   End If
  End Sub

  Public Shared Sub AddCode(ByRef St As String, ByVal Code As String)
   ' St is passed by reference and grows by one line per call: with St = "X" and Code = "Y", St
   ' becomes "XY" followed by CRLF.
   St &= Code & vbCrLf
  End Sub

  ''' <summary>
  ''' Downloads the map tiles covering a fixed area, latitude 42.5 to 44.5 and longitude 1.5 to 5,
  ''' at each zoom level from 11 to 17.
  ''' </summary>
  Private Sub TelechargeOpenStreetMap()
   'obtient les tuiles d'une emprise géo
   'données à remplir
   'système tile
   Dim endLat As Double = 44.5
   Dim startLat As Double = 42.5
   Dim startLong As Double = 1.5
   Dim endLong As Double = 5
   Dim tileType As Couches.Rasters.MyOpenStreetMap.TileTypeEnum = Couches.Rasters.MyOpenStreetMap.TileTypeEnum.OpenStreetMap
   Dim myt As New Couches.Rasters.MyOpenStreetMap(tileType)
   Dim myc1, myc2 As GeoProjections.MyTriPoint
   Dim MinX, MaxX, MinY, MaxY As Integer
   For zoom As Integer = 11 To 17
    ' The corner at startLong and endLat gives the lower tile indices, and the corner at endLong
    ' and startLat gives the upper ones.
    myc1 = myt.WorldToTilePos(startLong, endLat, zoom)
    myc2 = myt.WorldToTilePos(endLong, startLat, zoom)
    ' Flooring the low edge and taking the ceiling of the high edge widens the range to every
    ' whole tile that touches the area; for example, X from 1033.4 to 1045.2 becomes tiles 1033 to
    ' 1046.
    MinX = CInt(Math.Floor(myc1.X))
    MaxX = CInt(Math.Ceiling(myc2.X))
    MinY = CInt(Math.Floor(myc1.Y))
    MaxY = CInt(Math.Ceiling(myc2.Y))
    myt.TelechargeOpenStreetMap(zoom, MinX, MaxX, MinY, MaxY, False, -1)
   Next
  End Sub

 End Class

End Namespace
