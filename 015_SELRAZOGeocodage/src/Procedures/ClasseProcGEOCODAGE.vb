' Runs a geocoding step whose settings come from a parsed procedure (TABLE, TYPE, VARIABLES,
' optional API and SORTIES). SetProcOptions reads and checks those options into fields, then calls
' LanceTraitement. Without API or WEB_API, LanceTraitement hands the table to MyGeocode and copies
' its temporary files to the requested outputs. Otherwise CodageNet queries a web service row by
' row and splits rows into a geocoded table and a rejects table. All logging and progress leave
' through events, and fields are not reset between calls, so an instance carries earlier values
' into a later run.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Data

Namespace Procedures
Public Class ClasseProcGEOCODAGE

    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal Index As Short, ByVal Info As String)
    ''' <summary>
    ''' Raised again from MyGeocode's own Compile event through onCompile, so the host handles
    ''' MyGeocode requests without seeing that object.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

    Dim mP As MyProc
    Dim TabIN As MyTable
    ''' <summary>
    ''' Picks the branch in LanceTraitement. It is True when either the WEB_API or the API option is
    ''' present, even if no API type is given.
    ''' </summary>
    Dim IsNetAPI As Boolean = False
    Dim VARCommune As String
    Dim VARAdresse As String
    Dim VARZip As String
    Dim VARDept As String
    Dim VARCodeComm As String
    ''' <summary>
    ''' Holds the column name given by the PAYS argument. If no PAYS argument is given, it keeps
    ''' this default, which LanceTraitement still looks up as a column name.
    ''' </summary>
    Dim VARPays As String = "FRANCE"

    ''' <summary>
    ''' Column positions in an input row, filled by LanceTraitement. A value of -1 means the
    ''' variable was not configured, and CodageNet then uses a default value instead of reading the
    ''' row.
    ''' </summary>
    Dim iComm As Integer
    Dim iAddr As Integer
    Dim iZip As Integer
    Dim iZipState As Integer
    Dim iDept As Integer
    Dim iCodeComm As Integer

    ''' <summary>
    ''' If SORTIES has no GEOCODE argument, FicOut is the input table itself. An empty FicRejets
    ''' means rejected rows are not copied anywhere.
    ''' </summary>
    Dim FicOut, FicRejets As String
    Dim Vars As MyVariables
    ''' <summary>
    ''' The TYPE option is mandatory and always overwrites this default before any processing runs.
    ''' </summary>
    Public mJoint As MyGeocode.TypeJoin = MyGeocode.TypeJoin.CommuneCP
    ''' <summary>
    ''' An unrecognised API TYPE leaves this value as it was, so such a run falls back to GOOGLE or
    ''' to the value from a previous call.
    ''' </summary>
    Public mAPI As MyNetGeocodeFactory.TypeGeocodeAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE
    Dim apiKey As String = ""
    Dim apiCode As String = ""

    Dim PB As Geocodage.Formes.Divers.MyProgressGeocodage
    Dim Th As Threading.Thread

    Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub

    ''' <summary>
    ''' Sole entry point. Every validation failure throws and escapes this method, so the closing
    ''' elapsed-time note is written only on a normal return, including the missing-options case.
    ''' </summary>
    Sub SetProcOptions(ByVal P As MyProc)
        mP = P
        Dim beg As Date = Now
        onInfoLog("") : onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc GEOCODAGE, " & beg.ToLongDateString & " " & beg.ToLongTimeString)
        onInfoLog("")
        ' Expire blocks the whole step. Restreint passes here and is limited later, row by
        ' Interdit blocks the whole step. AutoriseLimite passes here and is limited later, row by
        ' row.
        If Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Expire Then
            onInfoLog("ERREUR:" & vbTab & "Votre version ne vous permet pas d'utiliser la Proc GEOCODAGE.")
            onInfoLog("ERREUR:" & vbTab & "Pour obtenir une licence, allez sur www.licences-logiciel.example .")
        ElseIf P("TABLE").IsInit And P("TYPE").IsInit And P("VARIABLES").IsInit Then
            Dim Tab As String

            'Gestion Option TYPE
            Select Case P("TYPE").GetString("").ToUpper
                Case "COMMUNE_ET_CODEPOSTAL"
                    mJoint = MyGeocode.TypeJoin.CommuneCP
                Case "COMMUNE"
                    mJoint = MyGeocode.TypeJoin.Commune
                Case "CODECOMMUNE"
                    mJoint = MyGeocode.TypeJoin.CodeCommune
                Case "COMMUNE_ET_DEPARTEMENT"
                    mJoint = MyGeocode.TypeJoin.CommuneDept
                Case "ADRESSE"
                    mJoint = MyGeocode.TypeJoin.Adresse
                Case Else
                    ' The exception message is already shaped like an ERREUR log line, so whoever
                    ' catches it can print it as is.
                    Throw New System.InvalidCastException("ERREUR:" & vbTab & " L'argument " & P("TYPE").Texte & " de l'option TYPE n'existe pas")
            End Select

            'Gestion Option API
            If P("API").IsInit Then
                If P("API").Args("TYPE").IsInit Then
                    ' Values are compared with the uppercase enum names. For example, "here"
                    ' becomes "HERE" and matches TypeGeocodeAPI.HERE.
                    Select Case P("API").Args("TYPE").GetString("").ToUpper
                        Case MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE.ToString
                            mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE
                        Case MyNetGeocodeFactory.TypeGeocodeAPI.MAPQUEST.ToString
                            mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.MAPQUEST
                        Case MyNetGeocodeFactory.TypeGeocodeAPI.HERE.ToString
                            mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.HERE
                    End Select
                End If

                ' A missing argument yields an empty string, and the key persistence below treats
                ' an empty key as absent.
                apiKey = P("API").Args("APP_KEY").GetString("")
                apiCode = P("API").Args("APP_CODE").GetString("")

                'Récupère l'ApiKey par défault si elle n'est pas passée en argument dans le proc
                If mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE Then
                    If apiKey <> "" And Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GoogleApiKey <> apiKey Then
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GoogleApiKey = apiKey
                        Configuration.MyCONFIG.Save()
                    Else
                        apiKey = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GoogleApiKey
                    End If
                End If

                If mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.MAPQUEST Then
                    If apiKey <> "" And Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.MapQuestApiKey <> apiKey Then
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.MapQuestApiKey = apiKey
                        Configuration.MyCONFIG.Save()
                    Else
                        apiKey = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.MapQuestApiKey
                    End If
                End If

                If mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.HERE Then
                    ' HERE needs two values. Either the ID or the code differing triggers a save,
                    ' and the pair is always stored or restored together.
                    If apiKey <> "" And (Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiID <> apiKey Or Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiCode <> apiCode) Then
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiID = apiKey
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiCode = apiCode
                        Configuration.MyCONFIG.Save()
                    Else
                        apiKey = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiID
                        apiCode = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.HereApiCode
                    End If
                End If
            End If

            'Gestion Option TABLE
            Tab = RenvoiFichier(P("TABLE").Args("FICHIER").GetString(""), "selrazo", False)
            ' Only the resolved path is tested, but the message shows the name exactly as the user
            ' wrote it.
            If Not System.IO.File.Exists(Tab) Then Throw New System.InvalidCastException("ERREUR:" & vbTab & " Le fichier " & P("TABLE").Args("FICHIER").GetString("") & " n'existe pas")
            TabIN = New MyTable
            TabIN.Fichier = Tab

            ' The table is opened only to read its variable list. Vars stays shared with TabIN,
            ' and CodageNet later adds columns to this same object.
            Vars = TabIN.VariablesAttributs
            TabIN.CloseTable()

            'Gestion Option VARIABLES
            'commune, adresse, codepostal, departement, codecommune
            If P("VARIABLES").Args("COMMUNE").IsInit Then
                If Not Vars.VariableExiste(P("VARIABLES").Args("COMMUNE").GetString("")) Then
                    Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("COMMUNE").GetString("") & " de l'argument COMMUNE n'existe pas.")
                End If
                VARCommune = P("VARIABLES").Args("COMMUNE").GetString("").ToUpper
            End If

            If P("VARIABLES").Args("ADRESSE").IsInit Then
                If Not Vars.VariableExiste(P("VARIABLES").Args("ADRESSE").GetString("")) Then
                    Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("ADRESSE").GetString("") & " de l'argument ADRESSE n'existe pas.")
                End If
                VARAdresse = P("VARIABLES").Args("ADRESSE").GetString("").ToUpper
            End If

            If P("VARIABLES").Args("PAYS").IsInit Then
                If Not Vars.VariableExiste(P("VARIABLES").Args("PAYS").GetString("")) Then
                    Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("PAYS").GetString("") & " de l'argument PAYS n'existe pas.")
                End If
                VARPays = P("VARIABLES").Args("PAYS").GetString("").ToUpper
            End If


            If P("VARIABLES").Args("CODEPOSTAL").IsInit Then
                If Not Vars.VariableExiste(P("VARIABLES").Args("CODEPOSTAL").GetString("")) Then
                    Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("CODEPOSTAL").GetString("") & " de l'argument CODEPOSTAL n'existe pas.")
                End If
                VARZip = P("VARIABLES").Args("CODEPOSTAL").GetString("").ToUpper
            End If

            If P("VARIABLES").Args("DEPARTEMENT").IsInit Then
                If Not Vars.VariableExiste(P("VARIABLES").Args("DEPARTEMENT").GetString("")) Then
                    Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("DEPARTEMENT").GetString("") & " de l'argument DEPARTEMENT n'existe pas.")
                End If
                VARDept = P("VARIABLES").Args("DEPARTEMENT").GetString("").ToUpper
            End If

            If P("VARIABLES").Args("CODECOMMUNE").IsInit Then
                If Not Vars.VariableExiste(P("VARIABLES").Args("CODECOMMUNE").GetString("")) Then
                    Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("CODECOMMUNE").GetString("") & " de l'argument CODECOMMUNE n'existe pas.")
                End If
                VARCodeComm = P("VARIABLES").Args("CODECOMMUNE").GetString("").ToUpper
            End If


            'SORTIES(GEOCODE(P) ,REJETS=P)
            If P("SORTIES").IsInit Then
                If P("SORTIES").Args("GEOCODE").IsInit Then
                    FicOut = RenvoiFichier(P("SORTIES").Args("GEOCODE").GetString(""), ".selrazo", False)
                Else
                    FicOut = Tab
                End If
                If P("SORTIES").Args("REJETS").IsInit Then
                    FicRejets = RenvoiFichier(P("SORTIES").Args("REJETS").GetString(""), ".selrazo", False)
                End If
            Else
                FicOut = Tab
            End If

            IsNetAPI = P("WEB_API").IsInit Or P("API").IsInit

            'Error Handling
            Select Case mJoint
                Case MyGeocode.TypeJoin.CodeCommune
                    If VARCodeComm = "" Then
                        Throw New System.InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument CODECOMMUNE est requise si vous choisissez le type CODE_COMMUNE.")
                    End If
                Case MyGeocode.TypeJoin.Commune
                    If VARCommune = "" Then
                        Throw New System.InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument COMMUNE est requise si vous choisissez le type COMMUNE.")
                    End If
                Case MyGeocode.TypeJoin.CommuneCP
                    If VARCommune = "" Then
                        Throw New System.InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument COMMUNE est requise si vous choisissez le type COMMUNE_ET_CODEPOSTAL.")
                    End If
                    If VARZip = "" Then
                        Throw New System.InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument CODEPOSTAL est requise si vous choisissez le type COMMUNE_ET_CODEPOSTAL.")
                    End If
                Case MyGeocode.TypeJoin.CommuneDept
                    If VARCommune = "" Then
                        Throw New System.InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument COMMUNE est requise si vous choisissez le type COMMUNE_ET_CODEPOSTAL.")
                    End If
                    If VARDept = "" Then
                        Throw New System.InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument DEPARTEMENT est requise si vous choisissez le type COMMUNE_ET_DEPARTEMENT.")
                    End If
                Case MyGeocode.TypeJoin.Adresse
                    If VARCommune = "" Then
                        Throw New System.InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument COMMUNE est requise si vous choisissez le type ADRESSE.")
                    End If
            End Select

            ' Reached only when every check above passed. Exceptions thrown during processing also
            ' escape this method.
            LanceTraitement()

        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc GEOCODAGE, les options TABLE, TYPE et VARIABLES sont requises")
        End If

        ' The elapsed time includes the whole processing run, for example 1 h 2 min 5.042 s prints
        ' as 01:02:05,042.
        Dim TSpan As TimeSpan = Now.Subtract(beg)
        onInfoLog("") : onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc GEOCODAGE, le traitement a pris : " & FormatIntervalTemps(TSpan))
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' Sends work either to MyGeocode's file-based passes or to the row-by-row web path, depending
    ''' on IsNetAPI set in SetProcOptions.
    ''' </summary>
    Private Sub LanceTraitement()

        'Geocodage Legacy
        If IsNetAPI = False Then
            Dim GeoCod As New MyGeocode
            AddHandler GeoCod.Compile, AddressOf onCompile
            AddHandler GeoCod.AffichePanel, AddressOf onAffichePanel

            ' SetProperties takes its arguments by position, with empty strings for unused
            ' variables. Only CommuneCP runs a second pass (Deuxieme) after the first.
            Select Case mJoint
                Case MyGeocode.TypeJoin.CommuneCP
                    GeoCod.SetProperties(TabIN.Fichier, mJoint, mAPI, apiKey, apiCode, VARCommune, VARZip, "", "", VARPays, "", True)
                    GeoCod.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier)
                    GeoCod.ExecuteGeocodeFile(MyGeocode.TypePassage.Deuxieme)
                Case MyGeocode.TypeJoin.CommuneDept
                    GeoCod.SetProperties(TabIN.Fichier, mJoint, mAPI, apiKey, apiCode, VARCommune, "", "", VARDept, VARPays, "", True)
                    GeoCod.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier)
                Case MyGeocode.TypeJoin.CodeCommune
                    GeoCod.SetProperties(TabIN.Fichier, mJoint, mAPI, apiKey, apiCode, "", "", VARCodeComm, "", VARPays, "", True)
                    GeoCod.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier)
                Case MyGeocode.TypeJoin.Commune
                    GeoCod.SetProperties(TabIN.Fichier, mJoint, mAPI, apiKey, apiCode, VARCommune, "", "", "", VARPays, "", True)
                    GeoCod.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier)
                Case MyGeocode.TypeJoin.Adresse
                    GeoCod.SetProperties(TabIN.Fichier, mJoint, mAPI, apiKey, apiCode, VARCommune, "", "", "", VARPays, VARAdresse, True)
                    GeoCod.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier)
            End Select
            RemoveHandler Compile, AddressOf onCompile

            'FICHIER GEOCODE
            Dim oTS As String
            ' KeepTH becomes False when a requested output is the temporary file itself. In that
            ' case no copy is made and ClearFiles receives False.
            Dim KeepTH As Boolean = True

            ' MyGeocode leaves its result in TEMP._GEOOUT. The path comparison ignores case, so
            ' the copy is skipped when only letter case differs.
            oTS = RenvoiFichier("TEMP._GEOOUT", ".selrazo", False)
            If (oTS.ToUpper <> FicOut.ToUpper) Then
                System.IO.File.Copy(RenvoiFichier("TEMP._GEOOUT", ".selrazo", False), FicOut, True)
            Else
                KeepTH = False
            End If

            'FICHIER GEOCODE_REJET
            If FicRejets <> "" Then
                Dim oTR As String
                oTR = RenvoiFichier("TEMP._REJETS", ".selrazo", False)
                If (oTR.ToUpper <> FicRejets.ToUpper) Then
                    System.IO.File.Copy(oTR, FicRejets, True)
                Else
                    KeepTH = False
                End If
            End If
            GeoCod.ClearFiles(KeepTH)
        Else
            ' Indexes are reset on each run, so a variable not configured now is not read through
            ' an index from an earlier call.
            iComm = -1
            iAddr = -1
            iZip = -1
            iDept = -1
            iCodeComm = -1
            iZipState = -1

            'Fetch Variables Indexes
            If VARCommune <> "" Then iComm = Vars.IndiceVariable(VARCommune)
            If VARAdresse <> "" Then
                iAddr = Vars.IndiceVariable(VARAdresse)
            End If
            If VARZip <> "" Then
                iZip = Vars.IndiceVariable(VARZip)
            End If
            ' Because VARPays starts non-empty, this lookup runs even when no PAYS argument was
            ' given.
            If VARPays <> "" Then
                iZipState = Vars.IndiceVariable(VARPays)
            End If
            If VARDept <> "" Then
                iDept = Vars.IndiceVariable(VARDept)
            End If
            If VARCodeComm <> "" Then
                iCodeComm = Vars.IndiceVariable(VARCodeComm)
            End If
            CodageNet()
        End If
    End Sub

    ''' <summary>
    ''' Exits at once when there is no connection, leaving FicOut and FicRejets untouched and giving
    ''' no log message.
    ''' </summary>
    Private Sub CodageNet()
        If MyTelechargement.IsConnected() = False Then Exit Sub
        Dim Commune As String
        Dim CodeComm, Adresse, Zips, Dept As String
        Dim ZipState As String
        Dim mCodage As MyNetGeocodeFactory = MyNetGeocodeFactory.GetInstance(mAPI)
        mCodage.ApiKey = apiKey
        mCodage.ApiCode = apiCode

        ' Both intermediate tables get fresh temporary names and are deleted at the end, after any
        ' copy.
        Dim FichierLLCodage As String = GetFreeFile("TEMP", "_GEOCODAGE", ".selrazo")
        Dim FichierLLRejets As String = GetFreeFile("TEMP", "_GEOCODAGE_REJETS", ".selrazo")

        ' Adds the result columns only if missing. Columns that already exist with these names are
        ' reused and overwritten on found rows.
        If Not (Vars.VariableExiste("LONGITUDE")) Then
            Vars.Add("LONGITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If
        If Not (Vars.VariableExiste("LATITUDE")) Then
            Vars.Add("LATITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If

        If Not (Vars.VariableExiste("_CP")) Then
            Vars.Add("_CP", MyVariable.TypeDeVariable.C, "", "Code Postal", 6)
        End If
        If Not (Vars.VariableExiste("_VILLE")) Then
            Vars.Add("_VILLE", MyVariable.TypeDeVariable.C, "", "", 64)
        End If
        If Not (Vars.VariableExiste("_ADRESSE")) Then
            Vars.Add("_ADRESSE", MyVariable.TypeDeVariable.C, "", "", 100)
        End If
        If Not (Vars.VariableExiste("_PAYS")) Then
            Vars.Add("_PAYS", MyVariable.TypeDeVariable.C, "", "", 25)
        End If

        ' Indexes are read after the additions above, so they point at the added or existing
        ' columns.
        Dim i_Long As Integer = Vars.IndiceVariable("LONGITUDE")
        Dim i_Lat As Integer = Vars.IndiceVariable("LATITUDE")
        Dim i_zip As Integer = Vars.IndiceVariable("_CP")
        Dim i_City As Integer = Vars.IndiceVariable("_VILLE")
        Dim i_Addr As Integer = Vars.IndiceVariable("_ADRESSE")
        Dim i_Country As Integer = Vars.IndiceVariable("_PAYS")

        Dim i As Integer
        ' Both output tables share the extended Vars schema, so geocoded rows and rejects have
        ' identical columns.
        Dim TabOut As New MyTable
        TabOut.NouveauFichier = FichierLLCodage
        TabOut.InitTab(Vars)
        Dim TabRejets As New MyTable
        TabRejets.NouveauFichier = FichierLLRejets
        TabRejets.InitTab(Vars)
        Dim Localized As Integer = 0

        Dim res As MyGeoPosition
        ' Rows are numbered from 1 to TabIN.N.
        For i = 1 To TabIN.N
            Dim ttdonnees() As String = TabIN.RecupLigneTexte(i)

            ' Missing columns give empty strings, except the country, which defaults to "FR".
            If iComm > -1 Then Commune = ttdonnees(iComm) Else Commune = ""
            If iAddr > -1 Then
                Adresse = ttdonnees(iAddr)
            Else
                Adresse = ""
            End If

            If iZipState > -1 Then
                ZipState = ttdonnees(iZipState)
            Else
                ZipState = "FR"
            End If

            If iZip > -1 Then
                Zips = ttdonnees(iZip)
            Else
                Zips = ""
            End If

            If iDept > -1 Then
                Dept = ttdonnees(iDept)
            Else
                Dept = ""
            End If

            If iCodeComm > -1 Then
                CodeComm = ttdonnees(iCodeComm)
            Else
                CodeComm = ""
            End If


            ' Any exception from the service is swallowed, so one failing row does not stop the
            ' loop.
            Try
                mCodage.ChercheLongLat(Commune, Adresse, ZipState, Zips, Dept)
            Catch ex As Exception
            End Try

            ' Input rows are shorter than Vars once columns were added. For example, 5 input
            ' columns plus 6 added ones pad the array to 11 entries, so the writes below stay in
            ' range.
            If ttdonnees.Length <> Vars.Count Then
                ReDim Preserve ttdonnees(Vars.Count - 1)
            End If

            ' Found rows get coordinates and normalised address parts and go to TabOut. Other rows
            ' go unchanged, apart from padding, to TabRejets.
            res = mCodage.BestPosition
            If res.IsFound Then
                ttdonnees(i_Long) = res.Longitude.ToString
                ttdonnees(i_Lat) = res.Latitude.ToString
                ttdonnees(i_Addr) = res.Address
                ttdonnees(i_zip) = res.CP
                ttdonnees(i_Country) = res.Country
                ttdonnees(i_City) = res.City

                Vars.SetValues(ttdonnees)
                TabOut.RempliTab(Vars, False)
                Localized += 1
            Else
                Vars.SetValues(ttdonnees)
                TabRejets.RempliTab(Vars, False)
            End If


            RaiseEvent AffichePanel(0, "Dernière étape")
            RaiseEvent AffichePanel(1, "Ligne traitée " & i.ToString & "/" & TabIN.N.ToString & " ,Geocodées = " & Localized.ToString)

            'Arrete de passer les lignes SI vous n'avez pas l'autorisation d'utilisation complete de cette fonctionnalité
            If Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Restreint Then
                If (i / TabIN.N) > 0.05 Then
                    onInfoLogATTENTION("Votre vesion ne vous permet de géocoder que 5% de l'échantillon.")
                    Exit For
                End If
            End If
        Next

        ' Both tables are finished and closed before their files are copied below.
        TabRejets.RempliFin()
        TabOut.RempliFin()
        TabRejets.CloseTable()
        TabOut.CloseTable()
        TabIN.CloseTable()

        ' Warns only when a proxy was detected and a request through it failed.
        If mCodage.IsProxy And mCodage.IsProxyFailed Then
            onInfoLogATTENTION("Vous êtes derrière un proxy, vous devez configurer vos paramètres dans les options de configuration.")
        End If

        'FICHIER GEOCODE
        Dim oTS As String

        ' The comparison ignores case, so a target equal to the temporary path is not copied onto
        ' itself.
        oTS = FichierLLCodage
        If (oTS.ToUpper <> FicOut.ToUpper) Then
            System.IO.File.Copy(FichierLLCodage, FicOut, True)
        End If
        'FICHIER GEOCODE_REJET
        If FicRejets <> "" Then
            Dim oTR As String
            oTR = TabRejets.Fichier
            If (oTR.ToUpper <> FicRejets.ToUpper) Then
                System.IO.File.Copy(TabRejets.Fichier, FicRejets, True)
            End If
        End If
        ' The temporary files are deleted whether or not they were copied.
        System.IO.File.Delete(FichierLLRejets)
        System.IO.File.Delete(FichierLLCodage)

    End Sub

    'Convertit un Time Interval en String de la forme '0H:0N:0S,0mS'
    Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String
        ' Splits the span into hours, minutes, seconds and milliseconds by subtracting the larger
        ' units. For example, 3725042 ms gives 1, 2, 5 and 42, which prints as "01:02:05,042".
        ' Hours of three or more digits are printed in full, and Int16 limits them to 32767.
        Dim H As Int16 = CShort(Math.Floor(TSpan.TotalHours))
        Dim Mi As Int16 = CShort(Math.Floor(TSpan.TotalMinutes) - (60 * H))
        Dim S As Int16 = CShort(Math.Floor(TSpan.TotalSeconds) - (3600 * H) - (60 * Mi))
        Dim mS As Int16 = CShort(Math.Floor(TSpan.TotalMilliseconds) - (3600000L * H) - (60000 * Mi) - (1000 * S))

        Dim HS, MiS, SS, mSS As String
        HS = H.ToString
        MiS = Mi.ToString
        SS = S.ToString
        mSS = mS.ToString

        ' Pads hours, minutes and seconds to two digits and milliseconds to three.
        If HS.Length = 1 Then HS = "0" & HS
        If MiS.Length = 1 Then MiS = "0" & MiS
        If SS.Length = 1 Then SS = "0" & SS
        If mSS.Length = 1 Then mSS = "00" & mSS
        If mSS.Length = 2 Then mSS = "0" & mSS

        FormatIntervalTemps = HS & ":" & MiS & ":" & SS & "," & mSS

    End Function

    ''' <summary>
    ''' Shows the progress form on its own thread, because ShowDialog blocks until the form closes.
    ''' If PB is Nothing, the thread ends at once.
    ''' </summary>
    Sub DemarreProgress()
        Th = New Threading.Thread(AddressOf ShowProgress)
        Th.Start()
    End Sub

    ''' <summary>
    ''' Each step has its own Try, so aborting the thread is still attempted when closing the form
    ''' fails. Errors such as FinProgress running before DemarreProgress are ignored.
    ''' </summary>
    Sub FinProgress()
        Try
            If PB IsNot Nothing Then PB.Close()
        Catch ex As Exception

        End Try
        Try
            Th.Abort()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ShowProgress()
        Try
            If PB IsNot Nothing Then PB.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' These helpers add the log level prefix and a tab before raising InfoLog. onInfoLog passes
    ''' text unchanged, which allows the blank separator lines.
    ''' </summary>
    Protected Sub onInfoLogATTENTION(ByVal Info As String)
        RaiseEvent InfoLog("ATTENTION:" & vbTab & Info)
    End Sub

    Protected Sub onInfoLogNOTE(ByVal Info As String)
        RaiseEvent InfoLog("NOTE:" & vbTab & Info)
    End Sub

    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

    Protected Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub

    ''' <summary>
    ''' Handler attached to MyGeocode's AffichePanel event, forwarding its progress text to this
    ''' class's listeners.
    ''' </summary>
    Protected Sub onAffichePanel(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub

End Class
End Namespace
