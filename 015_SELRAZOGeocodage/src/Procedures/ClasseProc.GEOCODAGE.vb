' Reads the options of a GEOCODAGE procedure, geocodes a table file with them and writes the
' geocoded rows and, optionally, the rejected rows to output files. SetProcOptions checks the
' options and resolves file and variable names, then calls LanceTraitement. LanceTraitement either
' hands the whole file to MyGeocode or, when the API or WEB_API option is set, finds the column
' indices and lets CodageNet query a web geocoder one row at a time. Progress and log messages
' leave the class only through its events, so a caller must subscribe to InfoLog and AffichePanel
' to see them.
Imports SELRAZO.Config
Imports SELRAZO.Data
Imports SELRAZO.Geocodage.Formes.Divers
Imports SELRAZO.Parseur
Namespace Procedures
Public Class ClasseProcGEOCODAGE
    Private mP As MyProc                                    'la procedure a créer
    Private TabIN As MyTable                                'la table à géocoder
    ''' <summary>
    ''' Set in SetProcOptions when either the API or the WEB_API option is present; LanceTraitement
    ''' uses it to choose the web path over MyGeocode.
    ''' </summary>
    Private IsNetAPI As Boolean = False

    ''' <summary>
    ''' Variable names taken from the VARIABLES option, stored in upper case after SetProcOptions
    ''' has checked that each one exists in the input table; an option that is not given leaves its
    ''' name unset.
    ''' </summary>
    Private VARCommune As String
    Private VARAdresse As String
    Private VARZip As String
    Private VARDept As String
    Private VARCodeComm As String
    ''' <summary>
    ''' Unlike the other names, this one has a value even when no PAYS variable is given, so
    ''' LanceTraitement always looks up an index for it.
    ''' </summary>
    Private VARPays As String = "FRANCE"

    ''' <summary>
    ''' Column positions in a row returned by RecupLigneTexte; LanceTraitement resets them to -1,
    ''' which CodageNet reads as "no such column".
    ''' </summary>
    Private iComm As Integer
    Private iAddr As Integer
    Private iZip As Integer
    Private iZipState As Integer
    Private iDept As Integer
    Private iCodeComm As Integer

    ''' <summary>
    ''' Destination of the geocoded table; it defaults to the input file, so without SORTIES GEOCODE
    ''' the input file is overwritten.
    ''' </summary>
    Private FicOut As String
    Private FicRejets As String

    Private Vars As MyVariables

    ''' <summary>
    ''' Join type chosen by the TYPE option; it decides which variables are required and which
    ''' arguments go to MyGeocode.
    ''' </summary>
    Public mJoint As MyGeocode.TypeJoin = MyGeocode.TypeJoin.CommuneCP

    ''' <summary>
    ''' Web geocoder used on the API path; it stays GOOGLE when the API TYPE argument is missing or
    ''' matches none of the four cases.
    ''' </summary>
    Public mAPI As MyNetGeocodeFactory.TypeGeocodeAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE
    Private apiKey As String = ""

    Private PB As MyProgressGeocodage

    Private Th As Threading.Thread 'Thread gérant l'affichage de la FRMProgress


    ''' <summary>
    ''' Lets outside code post a message to a status panel through the same event the geocoders use.
    ''' </summary>
    Public Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub


    'Procédure de géocodage
    Public Sub SetProcOptions(ByVal P As MyProc)
        ' Missing licence or missing TABLE, TYPE or VARIABLES are logged as errors, but a bad
        ' option value throws InvalidCastException; no Try surrounds the throws, so the closing
        ' "Fin" note is then never logged.
        mP = P
        Dim DebutTraitement As Date = Now
        onInfoLog("")
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc GEOCODAGE, " & DebutTraitement.ToLongDateString & " " & DebutTraitement.ToLongTimeString)
        onInfoLog("")
        If AccesModuleGeocodage = TypeAcces.NONINSTALLE Then
            onInfoLog("ERREUR:" & vbTab & "Votre version ne vous permet pas d'utiliser la Proc GEOCODAGE.")
            onInfoLog("ERREUR:" & vbTab & "Pour obtenir une licence, allez sur www.editeur-logiciel.example .")
        'VERIFIONS LA SYNTAXE DE LA PROCEDURE

        'Verif Options obli : TABLE, TYPE et VARIABLES
        ElseIf P("TABLE").IsInit And P("TYPE").IsInit And P("VARIABLES").IsInit Then
            'OK, On commence à RECUPERER LES VALEURS de la PROCEDURE (type, api, table, variables, sorties)

            Dim F As String
            ' The TYPE value is compared in upper case, so "commune" and "COMMUNE" choose the same
            ' join.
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
                    Throw New InvalidCastException("ERREUR:" & vbTab & " L'argument " & P("TYPE").Texte & " de l'option TYPE n'existe pas")
            End Select

            ' The API TYPE is matched against the enum names, so only GOOGLE, MAPQUEST, YAHOO or
            ' BING in any case change the geocoder; APP_KEY is read even when TYPE is absent.
            If P("API").IsInit Then
                If P("API").Args("TYPE").IsInit Then
                    Select Case P("API").Args("TYPE").GetString("").ToUpper
                        Case MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE.ToString
                            mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE
                        Case MyNetGeocodeFactory.TypeGeocodeAPI.MAPQUEST.ToString
                            mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.MAPQUEST
                        Case MyNetGeocodeFactory.TypeGeocodeAPI.YAHOO.ToString
                            mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.YAHOO
                        Case MyNetGeocodeFactory.TypeGeocodeAPI.BING.ToString
                            mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.BING
                    End Select
                End If
                apiKey = P("API").Args("APP_KEY").GetString("")
            End If

            ' The file name is resolved with the "selrazo" extension and must exist before the
            ' table is opened.
            F = RenvoiFichier(P("TABLE").Args("FICHIER").GetString(""), "selrazo")
            If System.IO.File.Exists(F) = False Then Throw New InvalidCastException("ERREUR:" & vbTab & " Le fichier " & P("TABLE").Args("FICHIER").GetString("") & " n'existe pas")

            ' The table is opened only to read its variable list, then closed; CodageNet reads its
            ' rows later through TabIN.
            TabIN = New MyTable
            TabIN.Fichier = F
            Vars = TabIN.VariablesAttributs
            TabIN.CloseTable()

            ' Each optional variable argument follows the same rule: if given, its name must exist
            ' in the input table, otherwise the procedure stops with an error naming the argument.
            If P("VARIABLES").Args("COMMUNE").IsInit Then
                If Vars.VariableExiste(P("VARIABLES").Args("COMMUNE").GetString("")) = False Then Throw New InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("COMMUNE").GetString("") & " de l'argument COMMUNE n'existe pas.")
                VARCommune = P("VARIABLES").Args("COMMUNE").GetString("").ToUpper
            End If

            If P("VARIABLES").Args("ADRESSE").IsInit Then
                If Vars.VariableExiste(P("VARIABLES").Args("ADRESSE").GetString("")) = False Then Throw New InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("ADRESSE").GetString("") & " de l'argument ADRESSE n'existe pas.")
                VARAdresse = P("VARIABLES").Args("ADRESSE").GetString("").ToUpper

            End If

            If P("VARIABLES").Args("PAYS").IsInit Then
                If Vars.VariableExiste(P("VARIABLES").Args("PAYS").GetString("")) = False Then Throw New InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("PAYS").GetString("") & " de l'argument PAYS n'existe pas.")
                VARPays = P("VARIABLES").Args("PAYS").GetString("").ToUpper
            End If

            If P("VARIABLES").Args("CODEPOSTAL").IsInit Then
                If Vars.VariableExiste(P("VARIABLES").Args("CODEPOSTAL").GetString("")) = False Then Throw New InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("CODEPOSTAL").GetString("") & " de l'argument CODEPOSTAL n'existe pas.")
                VARZip = P("VARIABLES").Args("CODEPOSTAL").GetString("").ToUpper

            End If

            If P("VARIABLES").Args("DEPARTEMENT").IsInit Then
                If Vars.VariableExiste(P("VARIABLES").Args("DEPARTEMENT").GetString("")) = False Then Throw New InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("DEPARTEMENT").GetString("") & " de l'argument DEPARTEMENT n'existe pas.")
                VARDept = P("VARIABLES").Args("DEPARTEMENT").GetString("").ToUpper

            End If

            If P("VARIABLES").Args("CODECOMMUNE").IsInit Then
                If Vars.VariableExiste(P("VARIABLES").Args("CODECOMMUNE").GetString("")) = False Then Throw New InvalidCastException("ERREUR:" & vbTab & "La variable " & P("VARIABLES").Args("CODECOMMUNE").GetString("") & " de l'argument CODECOMMUNE n'existe pas.")
                VARCodeComm = P("VARIABLES").Args("CODECOMMUNE").GetString("").ToUpper
            End If
            ' SORTIES can redirect the geocoded output (GEOCODE) and enable a rejects file
            ' (REJETS); without REJETS, FicRejets stays unset and no rejects file is copied.
            FicOut = F
            If P("SORTIES").IsInit Then
                If P("SORTIES").Args("GEOCODE").IsInit Then
                    FicOut = RenvoiFichier(P("SORTIES").Args("GEOCODE").GetString(""))
                Else
                    FicOut = F
                End If
                If P("SORTIES").Args("REJETS").IsInit Then
                    FicRejets = RenvoiFichier(P("SORTIES").Args("REJETS").GetString(""))
                End If
            End If
            IsNetAPI = P("WEB_API").IsInit Or P("API").IsInit
            ' Each join type needs its own variables, for example COMMUNE_ET_CODEPOSTAL needs both
            ' COMMUNE and CODEPOSTAL while ADRESSE checks only COMMUNE; an unset name compares
            ' equal to "" and throws here.
            Select Case mJoint
                Case MyGeocode.TypeJoin.CodeCommune
                    If VARCodeComm = "" Then Throw New InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument CODECOMMUNE est requise si vous choisissez le type CODE_COMMUNE.")
                Case MyGeocode.TypeJoin.Commune
                    If VARCommune = "" Then Throw New InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument COMMUNE est requise si vous choisissez le type COMMUNE.")
                Case MyGeocode.TypeJoin.CommuneCP
                    If VARCommune = "" Then Throw New InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument COMMUNE est requise si vous choisissez le type COMMUNE_ET_CODEPOSTAL.")
                    If VARZip = "" Then Throw New InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument CODEPOSTAL est requise si vous choisissez le type COMMUNE_ET_CODEPOSTAL.")
                Case MyGeocode.TypeJoin.CommuneDept
                    If VARCommune = "" Then Throw New InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument COMMUNE est requise si vous choisissez le type COMMUNE_ET_DEPARTEMENT.")
                    If VARDept = "" Then Throw New InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument DEPARTEMENT est requise si vous choisissez le type COMMUNE_ET_DEPARTEMENT.")
                Case MyGeocode.TypeJoin.Adresse
                    If VARCommune = "" Then Throw New InvalidCastException("ERREUR:" & vbTab & "Une variable pour l'argument COMMUNE est requise si vous choisissez le type ADRESSE.")
            End Select


            ' Runs only after every check above has passed.
            LanceTraitement()
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc GEOCODAGE, les options TABLE, TYPE et VARIABLES sont requises")
        End If

        ' Elapsed time since the start of the procedure, logged with FormatIntervalTemps.
        Dim Duree As TimeSpan = (Now.Subtract(DebutTraitement))
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc GEOCODAGE, le traitement a pris : " & FormatIntervalTemps(Duree))
        onInfoLog("")
    End Sub

    Private Sub LanceTraitement()
        ' Without a web API, MyGeocode does the join; its Compile and AffichePanel events are
        ' passed on as this class's own events.
        If Not IsNetAPI Then
            Dim G As New MyGeocode
            AddHandler G.Compile, AddressOf onCompile
            AddHandler G.AffichePanel, AddressOf onAffichePanel
            Select Case mJoint
                Case MyGeocode.TypeJoin.CommuneCP
                    G.SetProperties(TabIN.Fichier, mJoint, mAPI, apiKey, VARCommune, VARZip, "", "", VARPays, "", True)
                    ' Commune plus postal code is the only join that runs two passes, Premier then
                    ' Deuxieme, over the same file.
                    G.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier)
                    G.ExecuteGeocodeFile(MyGeocode.TypePassage.Deuxieme)
                Case MyGeocode.TypeJoin.CommuneDept
                    G.SetProperties(TabIN.Fichier, mJoint, mAPI, apiKey, VARCommune, "", "", VARDept, VARPays, "", True)
                    G.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier)
                Case MyGeocode.TypeJoin.CodeCommune
                    G.SetProperties(TabIN.Fichier, mJoint, mAPI, apiKey, "", "", VARCodeComm, "", VARPays, "", True)
                    G.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier)
                Case MyGeocode.TypeJoin.Commune
                    G.SetProperties(TabIN.Fichier, mJoint, mAPI, apiKey, VARCommune, "", "", "", VARPays, "", True)
                    G.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier)
                Case MyGeocode.TypeJoin.Adresse
                    G.SetProperties(TabIN.Fichier, mJoint, mAPI, apiKey, VARCommune, "", "", "", VARPays, VARAdresse, True)
                    G.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier)
            End Select
            RemoveHandler G.Compile, AddressOf onCompile
            ' Becomes False when a destination is the same path as the temporary file it would be
            ' copied from; the flag is then passed to ClearFiles.
            Dim KeepDataSet As Boolean = True
            Dim F As String
            F = RenvoiFichier("TEMP._GEOOUT")
            ' Paths are compared in upper case so that two spellings of the same path differing
            ' only in case skip the copy.
            If F.ToUpper <> FicOut.ToUpper Then
                System.IO.File.Copy(RenvoiFichier("TEMP._GEOOUT"), FicOut, True)
            Else
                KeepDataSet = False
            End If
            If FicRejets <> "" Then
                Dim R As String
                R = RenvoiFichier("TEMP._REJETS")
                If R.ToUpper <> FicRejets.ToUpper Then
                    System.IO.File.Copy(R, FicRejets, True)
                Else
                    KeepDataSet = False
                End If
            End If
            G.ClearFiles(KeepDataSet)
        Else
            ' All indices start at -1 so that a variable that was not given yields an empty value
            ' in CodageNet instead of reading a column.
            iComm = -1
            iAddr = -1
            iZip = -1
            iDept = -1
            iCodeComm = -1
            iZipState = -1


            If VARCommune <> "" Then
                iComm = Vars.IndiceVariable(VARCommune)
            End If
            If VARAdresse <> "" Then
                iAddr = Vars.IndiceVariable(VARAdresse)
            End If
            If VARZip <> "" Then
                iZip = Vars.IndiceVariable(VARZip)
            End If
            ' VARPays is never empty, so this lookup runs even when no PAYS variable was given.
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

    Private Sub CodageNet()
        ' Nothing is geocoded, written or logged when MyTelechargement reports no connection.
        If MyTelechargement.IsConnected Then

            Dim NewG As MyNetGeocodeFactory = MyNetGeocodeFactory.GetInstance(mAPI)
            NewG.ApiKey = apiKey
            Dim v As String
            Dim FN As String
            Dim FRej As String
            Dim Adresse As String
            Dim Commune As String
            Dim CodeCommune As String
            Dim Dept As String
            Dim CP As String
            Dim Pays As String

            ' Rows are first written to free temporary files, one for found rows and one for
            ' rejects, then copied to their destinations.
            FN = GetFreeFile("TEMP", "_GEOCODAGE", ".selrazo")
            FRej = GetFreeFile("TEMP", "_GEOCODAGE_REJETS", ".selrazo")

            ' The six result variables are added only when missing, so a table that already holds
            ' them keeps its columns and they are overwritten in place.
            If Vars.VariableExiste("LONGITUDE") = False Then Vars.Add("LONGITUDE", MyVariable.TypeDeVariable.VAR_NUMERIC, "0.00", "")
            If Vars.VariableExiste("LATITUDE") = False Then Vars.Add("LATITUDE", MyVariable.TypeDeVariable.VAR_NUMERIC, "0.00", "")
            If Vars.VariableExiste("_CP") = False Then Vars.Add("_CP", MyVariable.TypeDeVariable.VAR_STRING, "", "Code Postal", 6)
            If Vars.VariableExiste("_VILLE") = False Then Vars.Add("_VILLE", MyVariable.TypeDeVariable.VAR_STRING, "", "", 64)
            If Vars.VariableExiste("_ADRESSE") = False Then Vars.Add("_ADRESSE", MyVariable.TypeDeVariable.VAR_STRING, "", "", 100)
            If Vars.VariableExiste("_PAYS") = False Then Vars.Add("_PAYS", MyVariable.TypeDeVariable.VAR_STRING, "", "", 25)

            Dim iLong As Integer = Vars.IndiceVariable("LONGITUDE")
            Dim iLat As Integer = Vars.IndiceVariable("LATITUDE")
            Dim iCP As Integer = Vars.IndiceVariable("_CP")
            Dim iCity As Integer = Vars.IndiceVariable("_VILLE")
            Dim iAdresse As Integer = Vars.IndiceVariable("_ADRESSE")
            Dim iCountry As Integer = Vars.IndiceVariable("_PAYS")


            ' Both output tables get the extended variable list, so found rows and rejects share
            ' one layout.
            Dim Tab As New MyTable
            Tab.NouveauFichier = FN
            Tab.InitTab((Vars))

            Dim TabRej As New MyTable
            TabRej.NouveauFichier = FRej
            TabRej.InitTab((Vars))

            Dim Cpt As Integer = 0
            ' Rows are numbered from 1 to TabIN.N; each one is queried and then written to exactly
            ' one of the two tables.
            For i As Integer = 1 To TabIN.N
                'Geocodage adresse par adresse via l'API web choisie
                Dim T() As String = TabIN.RecupLigneTexte(i)
                ' When a column is missing the value is empty, except the country, which falls
                ' back to "FR".
                If iComm > -1 Then
                    CodeCommune = T(iComm)
                Else
                    CodeCommune = ""
                End If
                If iAddr > -1 Then
                    Adresse = T(iAddr)
                Else
                    Adresse = ""
                End If
                If iZipState > -1 Then
                    Pays = T(iZipState)
                Else
                    Pays = "FR"
                End If
                If iZip > -1 Then
                    CP = T(iZip)
                Else
                    CP = ""
                End If
                If iDept > -1 Then
                    Dept = T(iDept)
                Else
                    Dept = ""
                End If
                If iCodeComm > -1 Then
                    Commune = T(iCodeComm)
                Else
                    Commune = ""
                End If

                ' A failing lookup is ignored here; the row then goes to the rejects if
                ' BestPosition reports no result.
                Try
                    NewG.ChercheLongLat(CodeCommune, Adresse, Pays, CP, Dept)
                Catch ex As Exception
                End Try
                ' The row read from the input holds only the input's columns; it is widened to
                ' Vars.Count so that the result indices added above exist, the new cells staying
                ' empty for rejected rows.
                If (T.Length <> Vars.Count) Then
                    ReDim Preserve T(Vars.Count - 1)
                End If

                Dim Vect As MyGeoPosition = NewG.BestPosition
                ' Only found rows get coordinates, address, postal code, country and city, and
                ' only they increase Cpt, the "Geocodées" count shown in panel 1.
                If Vect.IsFound Then
                    T(iLong) = Vect.Longitude.ToString
                    T(iLat) = Vect.Latitude.ToString
                    T(iAdresse) = Vect.Address
                    T(iCP) = Vect.CP
                    T(iCountry) = Vect.Country
                    T(iCity) = Vect.City
                    Vars.SetValues(((T)))
                    Tab.RempliTab((Vars), False)
                    Cpt += 1
                Else
                    Vars.SetValues(((T)))
                    TabRej.RempliTab((Vars), False)
                End If

                RaiseEvent AffichePanel(0, "Dernière étape")
                RaiseEvent AffichePanel(1, "Ligne traitée " & i.ToString & "/" & TabIN.N.ToString & " ,Geocodées = " & Cpt.ToString)

                ' A restricted licence stops after the row that passes 5% of the table: with 100
                ' rows, 6/100 = 0.06 > 0.05, so six rows are processed.
                If AccesModuleGeocodage = TypeAcces.RESTREINT Then
                    If i / TabIN.N > 0.05 Then
                        onInfoLogATTENTION("Votre vesion ne vous permet de géocoder que 5% de l'échantillon.")
                        Exit For
                    End If
                End If
            Next

            ' Both output tables are finished and closed before any copy, and the input table is
            ' closed too.
            TabRej.RempliFin()
            Tab.RempliFin()
            TabRej.CloseTable()
            Tab.CloseTable()
            TabIN.CloseTable()

            ' The proxy warning is logged only when a proxy is in use and it failed.
            If NewG.IsProxy And NewG.IsProxyFailed Then
                onInfoLogATTENTION("Vous êtes derrière un proxy, vous devez configurer vos paramètres dans les options de configuration.")
            End If
            v = FN
            ' The temporary files are copied under the names from SORTIES and then deleted.
            If v.ToUpper <> FicOut.ToUpper Then
                System.IO.File.Copy(FN, FicOut, True)
            End If

            If FicRejets <> "" Then
                Dim Rej As String = TabRej.Fichier
                If Rej.ToUpper <> FicRejets.ToUpper Then
                    System.IO.File.Copy(TabRej.Fichier, FicRejets, True)
                End If
            End If

            System.IO.File.Delete(FRej)
            System.IO.File.Delete(FN)

        End If
    End Sub


    Public Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String
        Dim H, Min, s, Cent As Short
        ' Each unit is the floor of the total minus the larger units: for 1 h 2 min 3.045 s, H =
        ' 1, Min = 62 - 60 = 2, s = 3723 - 3600 - 120 = 3.
        H = CShort(Math.Floor(TSpan.TotalHours))
        Min = CShort(Math.Floor(TSpan.TotalMinutes) - (60 * H))
        s = CShort(Math.Floor(TSpan.TotalSeconds) - (3600 * H) - (60 * Min))
        ' The last field holds milliseconds, not hundredths: for the same span, 3723045 - 3600000
        ' - 120000 - 3000 = 45.
        Cent = CShort(Math.Floor(TSpan.TotalMilliseconds) - (3600L * 1000 * H) - (60000 * Min) - (1000 * s))
        Dim sH, sMin, ss, sCent As String
        sH = H.ToString
        sMin = Min.ToString
        ss = s.ToString
        sCent = Cent.ToString
        If sH.Length = 1 Then sH = "0" & sH
        If sMin.Length = 1 Then sMin = "0" & sMin
        If ss.Length = 1 Then ss = "0" & ss
        ' Milliseconds are padded to three digits, so 5 gives "005" and 45 gives "045".
        If sCent.Length = 1 Then sCent = "00" & sCent
        If sCent.Length = 2 Then sCent = "0" & sCent
        ' For the example above the result is "01:02:03,045"; hours are not reduced to a day, so
        ' 25 h gives "25".
        Return sH & ":" & sMin & ":" & ss & "," & sCent
    End Function


    ''' <summary>
    ''' The progress window is shown modally on its own thread so that the processing thread keeps
    ''' running.
    ''' </summary>
    Public Sub DemarreProgress()
        Th = New Threading.Thread(AddressOf ShowProgress)
        Th.Start()
    End Sub

    ''' <summary>
    ''' Closing the window and aborting the thread are each wrapped so that a failure in either is
    ''' ignored; FinProgress must follow DemarreProgress, since Th is set only there.
    ''' </summary>
    Public Sub FinProgress()
        Try
            If Not (PB Is Nothing) Then PB.Close()
        Catch ex As Exception

        End Try
        Try
            Th.Abort()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows nothing when PB has not been set; any error raised while the window is shown is
    ''' swallowed.
    ''' </summary>
    Private Sub ShowProgress()
        Try
            If Not (PB Is Nothing) Then PB.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The only ways this class reports to its caller: log lines, panel text and compile requests
    ''' relayed from MyGeocode.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal Index As Short, ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

    ''' <summary>
    ''' Prefixes the message with the "ATTENTION:" tag and a tab, in the same format as the "NOTE:"
    ''' and "ERREUR:" lines.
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

    ''' <summary>
    ''' Handler for MyGeocode's Compile event, raised again unchanged for this class's subscribers.
    ''' </summary>
    Protected Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub

    Protected Sub onAffichePanel(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub

End Class
End Namespace
