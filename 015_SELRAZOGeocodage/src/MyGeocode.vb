Imports System.IO
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Windows.Forms

' Affectation de coordonnées aux couples (CP, COMMUNE) ou Code Commune
Public Class MyGeocode

    ' Déclaration des évènements
    Public Event Compile(Code As String, Silent As Boolean, Forced As Boolean)
    ''' <summary>
    ''' DebutTri and FinTri bracket the assembly sort. DebutTri2 and FinTri2 bracket the input
    ''' preparation and sort.
    ''' </summary>
    Public Event DebutTri()
    Public Event FinTri()
    Public Event DebutTri2()
    Public Event FinTri2()
    Public Event Info(NTrouve As Integer, NRejets As Integer, Pct As Single)
    Public Event AffichePanel(Index As Int16, Info As String)
    Public Event FinAnticipee()

    ' Propriétés d'entrée
    Public FicIN As String             ' Pointeur du fichier à géocoder
    Public Passage As TypePassage = TypePassage.Premier

    ' FichIN
    Public mCOMMUNE As String          ' Variable COMMUNE
    Public mADRESSE As String          ' Variable ADRESSE si besoin
    Public mCP As String               ' Variable CODE POSTAL
    Public mCODECOMMUNE As String      ' Variable CODE COMMUNE
    Public mDEPT As String             ' Variable DEPARTEMENT
    ''' <summary>
    ''' Besides being sent to the web geocoder, this picks the bundled town list, in any case.
    ''' "BELGIQUE" and "SUISSE" pick their own; any other value picks the French one.
    ''' </summary>
    Public mPAYS As String = "FRANCE"  ' PAYS cible
    Public mAPI As MyNetGeocodeFactory.TypeGeocodeAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE
    Public mJoint As TypeJoin = TypeJoin.CommuneCP

    ' Propriétés de sortie
    Public NbTrouves As Integer = 0 ' Nombre de points trouvés
    Public NbRejets As Integer = 0 ' Nombre de rejets
    Public NObs As Integer = 0   ' Nombre d'observations du fichier d'entrée à traiter
    Public NbTrouves2 As Integer = 0 ' Nombre de points trouvés au second passage
    Public NbRejets2 As Integer = 0 ' Nombre de rejets au second passage

    Public IsBreak As Boolean = False 'Signale de façon asynchrone qu'on cherche à stopper le traitement en cours

    Private Const ASS_FILE_FRANCE As String = "Selrazo.Geocodage.VillesFrance.selrazo" ' Fichier Selrazo assembly du géocodage
    Private Const ASS_FILE_BELGIQUE As String = "Selrazo.Geocodage.VillesBelgique.selrazo" ' Fichier Selrazo assembly du géocodage
    Private Const ASS_FILE_SUISSE As String = "Selrazo.Geocodage.VillesSuisse.selrazo" ' Fichier Selrazo assembly du géocodage
    ''' <summary>
    ''' These names also appear literally in the script strings built below. Renaming a constant
    ''' means changing those strings too.
    ''' </summary>
    Public Const FICHIER_IN As String = "TEMP._GEOCODE1"
    Public Const FICHIER_ASSEMBLY As String = "TEMP._GEOCODE2"
    Public Const FICHIER_REJETS As String = "TEMP._REJETS"
    Public Const FICHIER_REJETS2 As String = "TEMP._REJETS2"
    Public Const FICHIER_OUT As String = "TEMP._GEOOUT"
    Public Const FICHIER_OUT2 As String = "TEMP._GEOOUT2"

    ''' <summary>
    ''' Keys are two-character department codes and values are assembly record positions. The
    ''' table is cleared at the start of GeocodeFileByCommCP. It holds only the departments the
    ''' first-pass scan has passed or stopped on, and the second pass searches only those.
    ''' </summary>
    Public DeptIndex As New Hashtable ' Permet de stocker le premier enregistrement de chaque département dans le fichier assembly
    Public DeptCourant As String ' Permet de stocker le dept en cours dans le second passage
    Public ListeCommunesDept As New ArrayList ' Stocke la liste des communes d'un département en cours dans le second passage
    ''' <summary>
    ''' Two-character department codes in order of first appearance in the first pass. The
    ''' second pass uses them when a record has no usable CP.
    ''' </summary>
    Public ListeDept As New ArrayList ' Stocke la liste des départements présents dans le fichier normal
    ''' <summary>
    ''' These stay -1 until TriFileAssembly reads them from the bundled file. Every lookup
    ''' indexes Champs with them.
    ''' </summary>
    Private iCPAss As Integer = -1        ' Indice du code postal dans le fichier assembly
    Private iCommAss As Integer = -1      ' Indice de la commune dans le fichier assembly
    Private iCodeCommAss As Integer = -1  ' Indice du ocde commune dans le fichier assembly

    ''' <summary>
    ''' TaASS is shared by the file loops and the lookup functions. Its cursor carries the scan
    ''' position from one lookup to the next, so each lookup goes forward through the assembly
    ''' file from where the previous one stopped. This only works if the input records arrive in
    ''' the same order as the assembly records.
    ''' </summary>
    Private TaASS As MyTable ' Table de travail
    Private GEONET As MyNetGeocodeFactory
    Private Forced As Boolean = False
    ''' <summary>
    ''' A new LL is not found, with zero coordinates and no CodeCommune. Every early return
    ''' hands back this state, so rejected records get zero coordinates.
    ''' </summary>
    Private Structure LL
        Public Longitude As Double
        Public Latitude As Double
        Public IsFound As Boolean
        Public HasCP As Boolean
        Public HasCommune As Boolean
        Public CodeCommune As String
    End Structure

    ' -----------------------------------------------------------------------------
    ' Methode paramétrage des propriétés du géocodage
    ' -----------------------------------------------------------------------------
    Public Sub SetProperties(Fic As String, J As TypeJoin, API As MyNetGeocodeFactory.TypeGeocodeAPI, ApiKey As String, ApiCode As String, COMM As String, CP As String, _
                             CODECOMM As String, DEPT As String, PAYS As String, ADRESSE As String, ByVal Forced As Boolean)

        FicIN = Fic
        mJoint = J
        mAPI = API
        ' GEONET is created here from mAPI. Changing mAPI later does not replace it. ApiKey
        ' and ApiCode are set right after, before any search.
        GEONET = MyNetGeocodeFactory.GetInstance(mAPI)
        GEONET.ApiKey = ApiKey
        GEONET.ApiCode = ApiCode
        mCOMMUNE = COMM
        mCP = CP
        mCODECOMMUNE = CODECOMM
        mDEPT = DEPT
        mADRESSE = ADRESSE
        Me.Forced = Forced

        ' An empty PAYS keeps the current value, "FRANCE" by default. mPAYS must be set before
        ' TriFileAssembly, which uses it to pick the bundled town list.
        If PAYS <> "" Then mPAYS = PAYS

        ' The address join geocodes each record on its own through GEONET, so it needs neither
        ' the sorted assembly file nor the prepared FICHIER_IN.
        If mJoint <> TypeJoin.Adresse Then

            ' The assembly file must be copied and sorted before the input is prepared.
            ' TriFileAssembly also sets iCPAss, iCommAss and iCodeCommAss, which every lookup
            ' uses as column positions.
            TriFileAssembly()
            PrepareFichierPourJointure()
        End If

    End Sub

    ' -----------------------------------------------------------------------------
    ' Méthode de mise en oeuvre du géocodage d'un fichier
    ' -----------------------------------------------------------------------------
    Public Function ExecuteGeocodeFile(Passage As TypePassage) As Boolean

        Me.Passage = Passage

        ' Only the first pass resets the counters and ListeDept. The second pass reads
        ' ListeDept and builds its totals on NbTrouves and NbRejets, so it must follow a first
        ' pass on the same data.
        If Me.Passage = TypePassage.Premier Then

            NbTrouves = 0
            NbRejets = 0
            NObs = 0
            ListeDept.Clear()

            Select Case mJoint
                Case TypeJoin.CodeCommune
                    GeocodeFileByCodeComm()
                    Return True
                Case TypeJoin.Commune
                    GeocodeFileByComm()
                    Return True

                Case TypeJoin.CommuneCP
                    GeocodeFileByCommCP()
                    Return True
                Case TypeJoin.CommuneDept
                    ' From here on mCP names the department column. It stays that way until
                    ' SetProperties runs again.
                    mCP = mDEPT
                    NbTrouves2 = 0
                    NbRejets2 = 0
                    ' This join has no first pass to fill DeptIndex, so it is built here from
                    ' the whole assembly file before the single pass over FICHIER_IN.
                    CreeListeDeuxiemePassage()
                    GeocodeFileByCommCP2(FICHIER_IN)
                    Return True
                Case TypeJoin.Adresse
                    GeocodeFileByAdresse()
                    Return True
            End Select


        Else
            NbTrouves2 = 0
            NbRejets2 = 0

            ' Only CommuneCP has a second pass. The other joins leave through Exit Function,
            ' which returns False.
            Select Case mJoint
                Case TypeJoin.Commune
                    ' Pas de 2ieme passage pour Commune
                    Exit Function
                Case TypeJoin.CommuneCP
                    ' The second pass reads FICHIER_REJETS, which holds the records the first
                    ' pass could not match.
                    GeocodeFileByCommCP2(FICHIER_REJETS)
                    Return True
                Case Else
                    ' Pas de deuxieme passage sur les codes communes
                    Exit Function
            End Select

        End If


    End Function

    Public Sub GeocodeFileByAdresse()

        Dim VariablesList As MyVariables ' Variables du fichier à  géocoder
        Dim TaFichier As MyTable    ' Table fichier à géocoder
        Dim TaFound As MyTable    ' Table pour fichier trouvés
        Dim TaNotFound As MyTable ' Table pour fichier rejets
        Dim IndiceLongitude As Integer = -1
        Dim IndiceLatitude As Integer = -1
        Dim IndiceCommune As Integer = -1
        Dim IndiceCP As Integer = -1
        Dim IndiceAdresse As Integer = -1
        Dim n0 As Integer
        Dim Compile As String


        TaFichier = New MyTable
        TaFichier.Fichier = RenvoiFichier(FicIN, ".selrazo", False)
        NObs = TaFichier.N

        VariablesList = TaFichier.VariablesAttributs

        ' Renvoi le numéro des variables
        IndiceCommune = VariablesList.IndiceVariable(mCOMMUNE)
        IndiceCP = VariablesList.IndiceVariable(mCP)
        IndiceAdresse = VariablesList.IndiceVariable(mADRESSE)

        If Not VariablesList.VariableExiste("LONGITUDE") Then
            VariablesList.Add("LONGITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If
        If Not VariablesList.VariableExiste("LATITUDE") Then
            VariablesList.Add("LATITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If
        IndiceLongitude = VariablesList.IndiceVariable("LONGITUDE")
        IndiceLatitude = VariablesList.IndiceVariable("LATITUDE")

        ' Creation du fichier à géocoder
        TaFound = New MyTable
        TaFound.NouveauFichier = RenvoiFichier(FICHIER_OUT, ".selrazo", False)
        TaFound.InitTab(VariablesList)
        TaNotFound = New MyTable
        TaNotFound.NouveauFichier = RenvoiFichier(FICHIER_REJETS, ".selrazo", False)
        TaNotFound.InitTab(VariablesList)

        ' Parcours du fichier en entrée
        For n0 = 1 To TaFichier.N

            ' Lecture enregistrement
            Dim champs = TaFichier.RecupLigneTexte(n0)
            Dim Commune As String = ""
            Dim CodePostal As String = ""
            Dim Adresse As String = ""

            ' A column name not found leaves its index at -1, and the field is sent as "".
            If IndiceCommune > -1 Then Commune = champs(IndiceCommune)
            If IndiceCP > -1 Then CodePostal = champs(IndiceCP)
            If IndiceAdresse > -1 Then Adresse = champs(IndiceAdresse)

            ' Itération sur le processus
            Dim GeoPosition = ChercheLLByAdresse(Commune, CodePostal, Adresse)

            ' Remplissage de la variable position correspondant à la ligne en cours
            If champs.Length < VariablesList.Count Then
                ' La ligne mérite d'être complétée, sans doute par des champs entièrement vides
                ReDim Preserve champs(VariablesList.Count - 1)
            End If

            ' The ReDim above makes these indices valid. LONGITUDE and LATITUDE may have been
            ' added after the record was read, so they sit past the record's original end.
            ' ToString follows the current culture's decimal separator.
            champs(IndiceLongitude) = GeoPosition.Longitude.ToString
            champs(IndiceLatitude) = GeoPosition.Latitude.ToString

            VariablesList.SetValues(champs)
            If GeoPosition.IsFound Then
                ' Enregistrement trouvé
                NbTrouves = NbTrouves + 1
                TaFound.RempliTab(VariablesList, False)
            Else
                ' Enregistrement rejeté
                NbRejets = NbRejets + 1
                TaNotFound.RempliTab(VariablesList, False)
            End If

            ' Pct is a fraction from 0 to 1, not a percentage. NObs is at least 1 whenever the
            ' loop runs, so the division cannot be by zero.
            RaiseEvent Info(NbTrouves, NbRejets, (NbTrouves + NbRejets) / NObs)
            onAffichePanel(0, "Geocodés: " & NbTrouves.ToString & " ; Rejets: " & NbRejets.ToString)
            ' The "%" format multiplies by 100. For example, 37 of 200 gives 0.185, shown as
            ' "18.5 %".
            onAffichePanel(1, "Pct: " & Format((NbTrouves + NbRejets) / NObs, "0.0 %"))

        Next

        TaFound.RempliFin()
        TaNotFound.RempliFin()
        TaFichier.CloseTable()
        TaFound.CloseTable()
        TaNotFound.CloseTable()

        ' Mise en forme des observations trouvées et export
        Compile = "Tab TEMP._REJETS ;" & vbCrLf
        Compile = Compile & "  Ouvre TEMP._REJETS ;" & vbCrLf
        Compile = Compile & "  Drop LONGITUDE LATITUDE ;" & vbCrLf
        Compile = Compile & "FinTab ;" & vbCrLf
        onCompile(Compile, True, True)
        File.Delete(RenvoiFichier("TEMP._REJETS_2", ".selrazo", False))

    End Sub


    Private Function ChercheLLByAdresse(Commune As String, CP As String, Adresse As String) As MyGeoPosition

        ' Formatte la commune

        ' Formatte le code postal
        Dim FormattedCommune As String = FormatteCommune(Commune)
        ' The same two-character department rule as ChercheLLByCommCP applies, but a
        ' non-numeric CP is still sent to the geocoder.
        CP = CP.Replace(" ", "")
        If CP.Length = 2 Then
            If CP.ToUpper = "2A" Or CP.ToUpper = "2B" Then
                CP = 20
            End If
            CP = CP & "000"
        End If

        ' Only the commune goes through FormatteCommune. The address is sent as read.
        GEONET.ChercheLongLat(FormattedCommune, Adresse, mPAYS, CP, "")

        Dim myPosition = GEONET.BestPosition
        Return myPosition


    End Function
    '' -----------------------------------------------------------------------------
    '' Methode permettant d'effectuer le géocodage d'un fichier par PAYS, COMMUNE, CP
    '' ----------------------------------------------------------------------------
    Public Sub GeocodeFileByCommCP()

        Dim VariablesListNormal As MyVariables   ' Variables du fichier à géocoder en entrée

        Dim TaNormal As MyTable              ' Table fichier à géocoder
        Dim TaNormalOut As MyTable ' Table pour fichier trouvés
        Dim TaNormalRejets As MyTable   ' Table pour fichier rejets

        Dim IndiceLongitude As Integer = -1
        Dim IndiceLatitude As Integer = -1
        Dim IndiceCommune As Integer = -1
        Dim IndiceCP As Integer = -1
        Dim IndiceCodeCommune As Integer = -1
        Dim N0 As Integer
        Dim LL As LL
        Dim Compile As String

        ' Vide le dictionnaire des index de département
        DeptIndex.Clear()

        ' Charge le fichier à géocoder
        TaNormal = New MyTable
        ' NObs counts the prepared FICHIER_IN, so records set aside during preparation are not
        ' in the percentage.
        TaNormal.Fichier = RenvoiFichier(FICHIER_IN, ".selrazo", False)
        NObs = TaNormal.N

        ' Prépare le fichier à géocoder pour la fusion après l'avoir chargé
        VariablesListNormal = TaNormal.VariablesAttributs ' Variables du fichier normal
        IndiceCommune = VariablesListNormal.IndiceVariable(mCOMMUNE)
        IndiceCP = VariablesListNormal.IndiceVariable(mCP)
        If Not VariablesListNormal.VariableExiste("LONGITUDE") Then
            VariablesListNormal.Add("LONGITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If
        If Not VariablesListNormal.VariableExiste("LATITUDE") Then
            VariablesListNormal.Add("LATITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If

        If Not VariablesListNormal.VariableExiste("CODE_COMM") Then
            VariablesListNormal.Add("CODE_COMM", MyVariable.TypeDeVariable.C, "", "", 5)
        End If
        IndiceLongitude = VariablesListNormal.IndiceVariable("LONGITUDE")
        IndiceLatitude = VariablesListNormal.IndiceVariable("LATITUDE")
        IndiceCodeCommune = VariablesListNormal.IndiceVariable("CODE_COMM")

        ' Creation du fichier à géocoder
        TaNormalOut = New MyTable
        TaNormalOut.NouveauFichier = RenvoiFichier(FICHIER_OUT, ".selrazo", False)
        TaNormalOut.InitTab(VariablesListNormal)
        TaNormalRejets = New MyTable
        TaNormalRejets.NouveauFichier = RenvoiFichier(FICHIER_REJETS, ".selrazo", False)
        TaNormalRejets.InitTab(VariablesListNormal)

        ' Ouverture du fichier assembly
        TaASS = New MyTable
        ' A new table starts with its cursor before record 1, so the first lookup starts the
        ' merge from the beginning.
        TaASS.Fichier = RenvoiFichier(FICHIER_ASSEMBLY, ".selrazo", False)

        ' Parcours du fichier en entrée
        For N0 = 1 To TaNormal.N

            ' Lecture enregistrement
            Dim champs = TaNormal.RecupLigneTexte(N0)

            ' The commune is formatted inside the lookup with the same FormatteCommune used to
            ' build COMM_MAJ.
            LL = ChercheLLByCommCP(champs(IndiceCommune), champs(IndiceCP))

            ' Remplissage de la variable position correspondant à la ligne en cours
            If champs.Length < VariablesListNormal.Count Then
                ' La ligne mérite d'être complétée, sans doute par des champs entièrement vides
                ReDim Preserve champs(VariablesListNormal.Count - 1)
            End If

            champs(IndiceLongitude) = LL.Longitude.ToString
            champs(IndiceLatitude) = LL.Latitude.ToString
            ' CODE_COMM receives the assembly's code for a match. For a not-found record it
            ' receives the default, which is Nothing.
            champs(IndiceCodeCommune) = LL.CodeCommune

            VariablesListNormal.SetValues(champs)
            If LL.IsFound Then
                ' Enregistrement trouvé
                NbTrouves = NbTrouves + 1
                TaNormalOut.RempliTab(VariablesListNormal, False)
            Else
                ' Enregistrement rejeté
                NbRejets = NbRejets + 1
                TaNormalRejets.RempliTab(VariablesListNormal, False)
            End If

            RaiseEvent Info(NbTrouves, NbRejets, (NbTrouves + NbRejets) / NObs)
            onAffichePanel(0, "Geocodés: " & NbTrouves.ToString & " ; Rejets: " & NbRejets.ToString)
            onAffichePanel(1, "Pct: " & Format((NbTrouves + NbRejets) / NObs, "0.0 %"))

        Next

        ' Termine toutes les tables
        TaNormalOut.RempliFin()
        TaNormalRejets.RempliFin()
        TaNormal.CloseTable()
        TaNormalOut.CloseTable()
        TaNormalRejets.CloseTable()
        TaASS.CloseTable()

        ' Mise en forme des observations trouvées et export
        Compile = "Tab TEMP._REJETS ;" & vbCrLf
        Compile = Compile & "  Ouvre TEMP._REJETS ;" & vbCrLf
        Compile = Compile & "  Drop LONGITUDE LATITUDE ;" & vbCrLf
        Compile = Compile & "FinTab ;" & vbCrLf
        onCompile(Compile, True, True)
        ' The rows set aside under TEMP._REJETS_2 during preparation are removed once the script has run.
        File.Delete(RenvoiFichier("TEMP._REJETS_2", ".selrazo", False))

    End Sub


    '' -----------------------------------------------------------------------------
    '' Methode permettant d'effectuer le second passage, en recherchant le CP/commune le + proche de l'existant
    '' ----------------------------------------------------------------------------
    Public Sub GeocodeFileByCommCP2(Fichier As String)

        Dim VariablesListNormal As MyVariables   ' Variables du fichier à géocoder en entrée
        Dim TaNormal As MyTable             ' Table fichier à géocoder
        Dim TaNormalOut As MyTable ' Table pour fichier trouvés
        Dim TaNormalRejets As MyTable   ' Table pour fichier rejets
        Dim IndiceLongitude As Integer = -1
        Dim IndiceLatitude As Integer = -1
        Dim IndiceCodeCommune As Integer = -1
        Dim IndiceCommune As Integer = -1
        Dim IndiceCommuneNormal As Integer = -1
        Dim IndiceCP As Integer = -1
        Dim N0 As Integer
        Dim LL As LL
        Dim Compile As String

        ' Charge le fichier à géocoder
        TaNormal = New MyTable
        TaNormal.Fichier = RenvoiFichier(Fichier, ".selrazo", False)

        ' Prépare le fichier à géocoder pour la fusion après l'avoir chargé
        VariablesListNormal = TaNormal.VariablesAttributs ' Variables du fichier normal
        ' The second pass matches on COMM_MAJ, the formatted name written by the preparation
        ' step, not on the original commune column.
        IndiceCommune = VariablesListNormal.IndiceVariable("COMM_MAJ")
        IndiceCommuneNormal = VariablesListNormal.IndiceVariable(mCOMMUNE)

        ' IndiceCP is set only for CommuneCP and CommuneDept, the only joins that reach this
        ' method.
        Select Case mJoint
            Case TypeJoin.CommuneCP
                IndiceCP = VariablesListNormal.IndiceVariable("CP")
            Case TypeJoin.CommuneDept
                IndiceCP = VariablesListNormal.IndiceVariable("DEPT")
        End Select

        If Not VariablesListNormal.VariableExiste("LONGITUDE") Then
            VariablesListNormal.Add("LONGITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If
        If Not VariablesListNormal.VariableExiste("LATITUDE") Then
            VariablesListNormal.Add("LATITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If

        If Not VariablesListNormal.VariableExiste("CODE_COMM") Then
            VariablesListNormal.Add("CODE_COMM", MyVariable.TypeDeVariable.C, "", "", 5)
        End If
        IndiceLongitude = VariablesListNormal.IndiceVariable("LONGITUDE")
        IndiceLatitude = VariablesListNormal.IndiceVariable("LATITUDE")
        IndiceCodeCommune = VariablesListNormal.IndiceVariable("CODE_COMM")

        ' Creation du fichier à géocoder
        TaNormalOut = New MyTable
        TaNormalOut.NouveauFichier = RenvoiFichier(FICHIER_OUT2, ".selrazo", False)
        TaNormalOut.InitTab(VariablesListNormal)
        TaNormalRejets = New MyTable
        TaNormalRejets.NouveauFichier = RenvoiFichier(FICHIER_REJETS2, ".selrazo", False)
        TaNormalRejets.InitTab(VariablesListNormal)

        ' Ouverture du fichier assembly
        TaASS = New MyTable
        TaASS.Fichier = RenvoiFichier(FICHIER_ASSEMBLY, ".selrazo", False)

        ' Retient le dept courant, pour savoir si on change de département
        DeptCourant = ""

        ' Parcours du fichier en entrée
        For N0 = 1 To TaNormal.N

            ' Lecture enregistrement
            Dim champs = TaNormal.RecupLigneTexte(N0)

            ' DeptCourant was cleared above, so the first record always builds its
            ' department's commune list. Later records rebuild it only when the department
            ' changes, which the sort by CP or DEPT keeps rare.
            LL = ChercheLLByCommCP2(champs(IndiceCommune), champs(IndiceCP), champs(IndiceCommuneNormal))

            ' Remplissage de la variable position correspondant à la ligne en cours
            If champs.Length < VariablesListNormal.Count Then
                ' La ligne mérite d'être complétée, sans doute par des champs entièrement vides
                ReDim Preserve champs(VariablesListNormal.Count - 1)
            End If

            champs(IndiceLongitude) = LL.Longitude.ToString
            champs(IndiceLatitude) = LL.Latitude.ToString
            champs(IndiceCodeCommune) = LL.CodeCommune

            VariablesListNormal.SetValues(champs)
            If LL.IsFound Then
                ' Enregistrement trouvé
                NbTrouves2 = NbTrouves2 + 1
                TaNormalOut.RempliTab(VariablesListNormal, False)
            Else
                ' Enregistrement rejeté
                NbRejets2 = NbRejets2 + 1
                TaNormalRejets.RempliTab(VariablesListNormal, False)
            End If

            Select Case mJoint
                Case TypeJoin.CommuneCP
                    ' The running found count is first-pass matches plus second-pass matches,
                    ' and the remaining rejects are the first-pass rejects minus the records
                    ' recovered so far. For example, 80 found and 20 rejected, with 5
                    ' recovered, shows 85 and 15.
                    RaiseEvent Info(NbTrouves + NbTrouves2, NbRejets - NbTrouves2, (NbTrouves2 + NbRejets2) / TaNormal.N)
                Case TypeJoin.Commune
                Case TypeJoin.CommuneDept
                    RaiseEvent Info(NbTrouves2, NbRejets2, (NbTrouves2 + NbRejets2) / TaNormal.N)
                Case TypeJoin.Adresse
            End Select

            onAffichePanel(0, "Geocodés: " & (NbTrouves + NbTrouves2).ToString & " ; Rejets: " & If(mJoint = TypeJoin.CommuneDept, NbRejets2, NbRejets - NbTrouves2).ToString)
            onAffichePanel(1, "Pct: " & Format((NbTrouves2 + NbRejets2) / TaNormal.N, "0.0 %"))

        Next

        ' Termine toutes les tables
        TaNormalOut.RempliFin()
        TaNormalRejets.RempliFin()

        Select Case mJoint
            Case TypeJoin.CommuneCP
                RaiseEvent Info(NbTrouves + NbTrouves2, NbRejets2, 1)
            Case TypeJoin.Commune
            Case TypeJoin.CommuneDept
                RaiseEvent Info(NbTrouves2, NbRejets2, 1)
            Case TypeJoin.Adresse
        End Select

        ' After this line NbTrouves already includes the second pass and NbRejets holds the
        ' remaining rejects. A further second pass resets only NbTrouves2 and NbRejets2, so
        ' totals keep growing correctly.
        NbTrouves = NbTrouves + NbTrouves2
        NbRejets = NbRejets2


        TaNormal.CloseTable()
        TaNormalOut.CloseTable()
        TaNormalRejets.CloseTable()
        TaASS.CloseTable()


        ' Remplacement du fichier en cours par le second fichier, pour la boucle suivante
        File.Copy(RenvoiFichier(FICHIER_REJETS2, ".selrazo", False), RenvoiFichier(FICHIER_REJETS, ".selrazo", False), True)
        File.Delete(RenvoiFichier(FICHIER_REJETS2, ".selrazo", False))

        ' Mise en forme des observations trouvées
        Select Case mJoint
            Case TypeJoin.CommuneCP
                ' For CommuneCP, the second-pass matches in TEMP._GEOOUT2 are handed to a
                ' script together with TEMP._GEOOUT.
                Compile = "Tab TEMP._GEOOUT ;" & vbCrLf
                Compile = Compile & "  Ouvre TEMP._GEOOUT TEMP._GEOOUT2 ;" & vbCrLf
                Compile = Compile & "FinTab ;" & vbCrLf
                onCompile(Compile, True, True)
            Case TypeJoin.CommuneDept
                ' CommuneDept has no first-pass output, so TEMP._GEOOUT2 simply replaces
                ' TEMP._GEOOUT.
                File.Copy(RenvoiFichier(FICHIER_OUT2, ".selrazo", False), RenvoiFichier(FICHIER_OUT, ".selrazo", False), True)
                File.Delete(RenvoiFichier(FICHIER_OUT2, ".selrazo", False))
        End Select

    End Sub


    '' -----------------------------------------------------------------------------
    '' Methode permettant de constituer la liste des communes du département courant pour accélérer le second passage
    '' ----------------------------------------------------------------------------
    Private Sub CreeListeDeuxiemePassage()

        Dim VariablesListASS As MyVariables   ' Variables du fichier Assembly en entrée


        ' Ouverture du fichier utile
        TaASS = New MyTable
        TaASS.Fichier = RenvoiFichier(FICHIER_ASSEMBLY, ".selrazo", False)

        ' Parcourt du fichier temporaire

        If Not TaASS Is Nothing Then

            Dim ValuesASS As String()
            Dim Dept As String
            VariablesListASS = TaASS.VariablesAttributs()

            ' Record 1 is read by number. The loop below then moves forward one record at a
            ' time until the cursor reaches N.
            ValuesASS = TaASS.RecupLigneTexte(1)
            If Not ValuesASS(iCPAss) = "" Then
                Dept = ValuesASS(iCPAss).Substring(0, 2)
                If Not DeptIndex.Contains(Dept) Then
                    DeptIndex.Add(Dept, TaASS.GetCurseurPosition)  ' Memorisation du premier enregistrement pour chaque dept
                End If
            End If


            ' DeptIndex needs the assembly sorted by CP, so that each department's records are
            ' contiguous. TriFileAssembly sorts by "CP COMM_MAJ" for this join. Records with
            ' an empty CP are skipped.
            While TaASS.GetCurseurPosition < TaASS.N
                ValuesASS = TaASS.RecupLigneTexte
                If Not ValuesASS(iCPAss) = "" Then
                    Dept = ValuesASS(iCPAss).Substring(0, 2)
                    If Not DeptIndex.Contains(Dept) Then
                        DeptIndex.Add(Dept, TaASS.GetCurseurPosition)  ' Memorisation du premier enregistrement pour chaque dept
                    End If
                End If
            End While
            TaASS.CloseTable()

        End If


    End Sub

    '' -----------------------------------------------------------------------------
    '' Methode permettant de rechercher le LongLat par PAYS COMMUNE CP
    '' ----------------------------------------------------------------------------
    Private Function ChercheLLByCommCP(Commune As String, CP As String) As LL

        Dim VariablesListASS As MyVariables   ' Variables du fichier Assembly en entrée
        Dim Champs() As String
        Dim FoundCP As Boolean
        Dim FoundVille As Boolean
        Dim Dept As String
        Dim LL As New LL

        ' Formatte la commune
        Dim FormattedCommune As String = FormatteCommune(Commune)

        ' Reformate le CP
        CP = CP.Replace(" ", "")
        ' A two-character value is taken as a department and extended to its "000" code. For
        ' example "75" becomes "75000".
        If CP.Length = 2 Then
            If CP.ToUpper = "2A" Or CP.ToUpper = "2B" Then
                CP = 20
            End If
            CP = CP & "000"
        End If

        ' Vérification du code postal
        If Not IsNumeric(CP) Then Return LL
        ' The CP is padded to five digits so it compares as text with the assembly's CP. For
        ' example "6000" becomes "06000", and "2A" or "2B" becomes "20" and then "20000".
        CP = Format(CInt(CP), "00000")
        ' Enregistre le numéro de dept couvert par le CP, dans la liste des departements pour faire le second passage
        If Not ListeDept.Contains(CP.Substring(0, 2)) Then ListeDept.Add(CP.Substring(0, 2))

        ' Parcours du fichier temporaire
        VariablesListASS = TaASS.VariablesAttributs()
        ' On the first lookup the cursor has not moved yet, so the scan starts at record 1.
        ' After that, the record the last lookup stopped on is read again rather than the next
        ' one, because that record may also match the current input record (two input lines
        ' with the same CP and commune).
        If TaASS.GetCurseurPosition <= 1 Or TaASS.GetCurseurPosition = 1 Then
            Champs = TaASS.RecupLigneTexte(1)
        Else
            Champs = TaASS.RecupLigneTexte(TaASS.GetCurseurPosition)
        End If


        ' On recupere le premier CP en comparant les ville, pour ne pas repartir en arriere
        While Champs(iCPAss) < CP Or (Champs(iCPAss) = CP And Champs(iCommAss) < FormattedCommune)
            ' A blank CP in the assembly is less than any non-empty CP, so the loop steps over
            ' it. This branch only keeps Substring from running on it.
            If Champs(iCPAss) = "" Then
                If TaASS.GetCurseurPosition < TaASS.N Then
                    Champs = TaASS.RecupLigneTexte
                Else
                    ' At the end of the assembly file the record is returned as not found. The
                    ' cursor stays on the last record, so later lookups end quickly too.
                    Return LL
                End If
            Else
                ' As the scan passes each record, the first position seen for each department
                ' (the first two characters of CP) is stored. The second pass starts its
                ' per-department search from this position.
                Dim Dept2 = Champs(iCPAss).Substring(0, 2)
                If Not DeptIndex.Contains(Dept2) Then
                    DeptIndex.Add(Dept2, TaASS.GetCurseurPosition)  ' Memorisation du premier enregistrement pour chaque dept
                End If
                If TaASS.GetCurseurPosition < TaASS.N Then
                    Champs = TaASS.RecupLigneTexte
                Else
                    Return LL
                End If
            End If

        End While

        ' Enregistre le dept courant si pas vu
        If Champs(iCPAss) <> "" Then
            Dept = Champs(iCPAss).Substring(0, 2)
            If Not DeptIndex.Contains(Dept) Then
                DeptIndex.Add(Dept, TaASS.GetCurseurPosition)  ' Memorisation du premier enregistrement pour chaque dept
            End If
        End If

        ' Vérifie la présence du CP et de la ville
        FoundCP = (Champs(iCPAss) = CP)
        ' Both the CP and the commune must equal the stopping record. If only one matches,
        ' HasCP or HasCommune tells which one did, and IsFound stays False.
        FoundVille = (Champs(iCommAss) = FormattedCommune)

        ' Si la ligne est trouvée, on renvoie les coordonnées
        If FoundCP And FoundVille Then
            With VariablesListASS
                .SetValues(Champs)
                LL.Longitude = CType(.Variable("LONGITUDE").GetDouble, Double)
                LL.Latitude = CType(.Variable("LATITUDE").GetDouble, Double)
                LL.CodeCommune = CType(.Variable("CODE_COMM").Valeur, String)
                LL.IsFound = True
            End With
            Return LL
        Else
            If FoundCP Then LL.HasCP = True
            If FoundVille Then LL.HasCommune = True
        End If

        LL.IsFound = False 'la ville ou le CP ne sont pas dans le fichier assembly

        Return LL

    End Function

    '' -----------------------------------------------------------------------------
    '' Methode permettant de rechercher le LongLat par PAYS COMMUNE CP en scannant les dept déjà présents, en détectant les proches
    '' ----------------------------------------------------------------------------
    Private Function ChercheLLByCommCP2(C As String, CP As String, C_Normal As String) As LL

        Dim VariablesListASS As MyVariables   ' Variables du fichier Assembly en entrée
        Dim Champs() As String
        Dim LL As New LL
        Dim Pos As MyGeoPosition
        Dim IndexDept As Integer

        ' let's attack the scan
        If CP.Length < 2 Then

            ' When CP has fewer than two characters, no department can be read from it. In
            ' that case every department met in the first pass is tried in ListeDept order,
            ' and the first match in any of them wins.
            For indexDepartement = 0 To ListeDept.Count - 1
                ' 1ere solution, on scanne la liste des CommunesDept, qui contient la liste des communes du dept concerné par le CP
                Dim Dept = CType(ListeDept(indexDepartement), String)
                If Not DeptCourant = Dept Then
                    CreelisteCommuneDept(Dept)
                    DeptCourant = Dept
                End If
                IndexDept = -1
                If DeptIndex.Contains(Dept) Then
                    IndexDept = CType(DeptIndex.Item(Dept), Integer)
                End If

                If IndexDept > -1 Then

                    VariablesListASS = TaASS.VariablesAttributs()

                    ' 1ere boucle, on cherche d'abord le C_Normal dans la ListeCommune (sensé en sortir la bonne solution)
                    For indexCommuneDept = 0 To ListeCommunesDept.Count - 1
                        ' ListeCommunesDept was filled by reading the assembly file record by
                        ' record from the department's first position. So entry i is assembly
                        ' record IndexDept + i, and this offset alone locates the coordinates.
                        If ListeCommunesDept(indexCommuneDept) = C Then
                            Champs = TaASS.RecupLigneTexte(IndexDept + indexCommuneDept)

                            With VariablesListASS
                                .SetValues(Champs)
                                LL.Longitude = CType(.Variable("LONGITUDE").GetDouble, Double)
                                LL.Latitude = CType(.Variable("LATITUDE").GetDouble, Double)
                                LL.CodeCommune = CType(.Variable("CODE_COMM").Valeur, String)
                                LL.IsFound = True
                                Return LL
                            End With
                        End If
                    Next

                    ' 2eme boucle, plus rapide si commune notée comme trop proche, on cherche la commune la plus partagée (1ere partie du mot)
                    For indexCommuneDept = 0 To ListeCommunesDept.Count - 1
                        ' The second loop accepts the first name, in sorted order, that
                        ' IsCommuneSemblable matches. It runs only after no exact match was
                        ' found in the whole list.
                        If IsCommuneSemblable(ListeCommunesDept(indexCommuneDept), C) Then
                            Champs = TaASS.RecupLigneTexte(IndexDept + indexCommuneDept)

                            With VariablesListASS
                                .SetValues(Champs)
                                LL.Longitude = CType(.Variable("LONGITUDE").GetDouble, Double)
                                LL.Latitude = CType(.Variable("LATITUDE").GetDouble, Double)
                                LL.CodeCommune = CType(.Variable("CODE_COMM").Valeur, String)
                                LL.IsFound = True
                                Return LL
                            End With
                        End If

                    Next

                End If
            Next
            ' on tente la recherche sur le web de l'adresse
            GEONET.ChercheLongLat(C_Normal, "", mPAYS, CP, "")
            Pos = GEONET.BestPosition
            ' In this path the coordinates come from GEONET rather than the assembly, so
            ' CodeCommune is left empty.
            If Pos.IsFound Then
                LL.IsFound = True
                LL.Longitude = Pos.Longitude
                LL.Latitude = Pos.Latitude
                LL.CodeCommune = ""
            Else
                LL.IsFound = False
            End If

        Else

            ' The department key is the first two characters. For example "06000" gives "06",
            ' and a DEPT value "2A" or "2B" becomes "20", as in the assembly CP.
            Dim Dept = CP.Substring(0, 2)
            If Dept.ToUpper = "2A" Or Dept.ToUpper = "2B" Then Dept = "20"
            If Not DeptCourant = Dept Then
                CreelisteCommuneDept(Dept)
                DeptCourant = Dept
            End If
            IndexDept = -1
            If DeptIndex.Contains(Dept) Then
                IndexDept = CType(DeptIndex.Item(Dept), Integer)
            End If

            ' A department that has no entry in DeptIndex gives a not-found result, and no
            ' list is searched.
            If IndexDept > -1 Then

                VariablesListASS = TaASS.VariablesAttributs()

                ' 1ere boucle, on cherche d'abord le C_Normal dans la ListeCommune (sensé en sortir la bonne solution)
                For indexCommuneDept = 0 To ListeCommunesDept.Count - 1
                    If ListeCommunesDept(indexCommuneDept) = C Then
                        Champs = TaASS.RecupLigneTexte(IndexDept + indexCommuneDept)

                        With VariablesListASS
                            .SetValues(Champs)
                            LL.Longitude = CType(.Variable("LONGITUDE").GetDouble, Double)
                            LL.Latitude = CType(.Variable("LATITUDE").GetDouble, Double)
                            LL.CodeCommune = CType(.Variable("CODE_COMM").Valeur, String)
                            LL.IsFound = True
                            Return LL
                        End With
                    End If
                Next

                ' 2eme boucle, plus rapide si commune notée comme trop proche, on cherche la commune la plus partagée (1ere partie du mot)
                For indexCommuneDept = 0 To ListeCommunesDept.Count - 1
                    If IsCommuneSemblable(ListeCommunesDept(indexCommuneDept), C) Then
                        Champs = TaASS.RecupLigneTexte(IndexDept + indexCommuneDept)

                        With VariablesListASS
                            .SetValues(Champs)
                            LL.Longitude = CType(.Variable("LONGITUDE").GetDouble, Double)
                            LL.Latitude = CType(.Variable("LATITUDE").GetDouble, Double)
                            LL.CodeCommune = CType(.Variable("CODE_COMM").Valeur, String)
                            LL.IsFound = True
                            Return LL
                        End With
                    End If

                Next

                ' on tente la recherche sur le web de l'adresse
                GEONET.ChercheLongLat(C_Normal, "", mPAYS, CP, "")
                Pos = GEONET.BestPosition
                If Pos.IsFound Then
                    LL.IsFound = True
                    LL.Longitude = Pos.Longitude
                    LL.Latitude = Pos.Latitude
                    LL.CodeCommune = ""
                Else
                    LL.IsFound = False
                End If

            End If
        End If
        Return LL

    End Function
    '' -----------------------------------------------------------------------------
    '' Methode permettant d'effectuer le géocodage d'un fichier normal par PAYS CODE_COMM
    '' ----------------------------------------------------------------------------
    Public Sub GeocodeFileByCodeComm()

        Dim VariablesListNormal As MyVariables   ' Variables du fichier à géocoder en entrée

        Dim TaNormal As MyTable              ' Table fichier à géocoder
        Dim TaNormalOut As MyTable ' Table pour fichier trouvés
        Dim TaNormalRejets As MyTable   ' Table pour fichier rejets

        Dim IndiceLongitude As Integer = -1
        Dim IndiceLatitude As Integer = -1
        Dim IndiceCodeCommune As Integer = -1
        Dim IndiceCodeCommuneNormal As Integer = -1
        Dim N0 As Integer
        Dim LL As LL
        Dim Compile As String


        ' Charge le fichier à géocoder
        TaNormal = New MyTable
        TaNormal.Fichier = RenvoiFichier(FICHIER_IN, ".selrazo", False)

        ' Prépare le fichier à géocoder pour la fusion après l'avoir chargé
        VariablesListNormal = TaNormal.VariablesAttributs ' Variables du fichier normal

        IndiceCodeCommuneNormal = VariablesListNormal.IndiceVariable(mCODECOMMUNE)

        NObs = TaNormal.N

        If Not VariablesListNormal.VariableExiste("LONGITUDE") Then
            VariablesListNormal.Add("LONGITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If
        If Not VariablesListNormal.VariableExiste("LATITUDE") Then
            VariablesListNormal.Add("LATITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If

        If Not VariablesListNormal.VariableExiste("CODE_COMM") Then
            VariablesListNormal.Add("CODE_COMM", MyVariable.TypeDeVariable.C, "", "", 5)
        End If
        IndiceLongitude = VariablesListNormal.IndiceVariable("LONGITUDE")
        IndiceLatitude = VariablesListNormal.IndiceVariable("LATITUDE")
        IndiceCodeCommune = VariablesListNormal.IndiceVariable("CODE_COMM")

        ' Creation du fichier à géocoder
        TaNormalOut = New MyTable
        TaNormalOut.NouveauFichier = RenvoiFichier(FICHIER_OUT, ".selrazo", False)
        TaNormalOut.InitTab(VariablesListNormal)
        TaNormalRejets = New MyTable
        TaNormalRejets.NouveauFichier = RenvoiFichier(FICHIER_REJETS, ".selrazo", False)
        TaNormalRejets.InitTab(VariablesListNormal)

        ' Ouverture du fichier assembly
        TaASS = New MyTable
        TaASS.Fichier = RenvoiFichier(FICHIER_ASSEMBLY, ".selrazo", False)

        ' Parcours du fichier en entrée
        For N0 = 1 To TaNormal.N

            ' Lecture enregistrement
            Dim champs = TaNormal.RecupLigneTexte(N0)

            LL = ChercheLLByCodeComm(champs(IndiceCodeCommuneNormal))

            ' Remplissage de la variable position correspondant à la ligne en cours
            If champs.Length < VariablesListNormal.Count Then
                ' La ligne mérite d'être complétée, sans doute par des champs entièrement vides
                ReDim Preserve champs(VariablesListNormal.Count - 1)
            End If

            champs(IndiceLongitude) = LL.Longitude.ToString
            champs(IndiceLatitude) = LL.Latitude.ToString
            champs(IndiceCodeCommune) = LL.CodeCommune

            VariablesListNormal.SetValues(champs)
            If LL.IsFound Then
                ' Enregistrement trouvé
                NbTrouves = NbTrouves + 1
                TaNormalOut.RempliTab(VariablesListNormal, False)
            Else
                ' Enregistrement rejeté
                NbRejets = NbRejets + 1
                TaNormalRejets.RempliTab(VariablesListNormal, False)
            End If

            RaiseEvent Info(NbTrouves, NbRejets, (NbTrouves + NbRejets) / NObs)
            onAffichePanel(0, "Geocodés: " & NbTrouves.ToString & " ; Rejets: " & NbRejets.ToString)
            onAffichePanel(1, "Pct: " & Format((NbTrouves + NbRejets) / NObs, "0.0 %"))

        Next

        ' Termine toutes les tables
        TaNormalOut.RempliFin()
        TaNormalRejets.RempliFin()
        TaNormal.CloseTable()
        TaNormalOut.CloseTable()
        TaNormalRejets.CloseTable()
        TaASS.CloseTable()
        ' The rows set aside under TEMP._REJETS_2 during preparation join the rejects.
        Compile = "Tab TEMP._REJETS ;" & vbCrLf
        Compile = Compile & "  Ouvre TEMP._REJETS TEMP._REJETS_2 ;" & vbCrLf
        Compile = Compile & "FinTab ;" & vbCrLf
        onCompile(Compile, True, True)
        File.Delete(RenvoiFichier("TEMP._REJETS_2", ".selrazo", False))

    End Sub

    '' -----------------------------------------------------------------------------
    '' Methode permettant de rechercher le LongLat par code commune
    '' ----------------------------------------------------------------------------
    Private Function ChercheLLByCodeComm(Commune As String) As LL

        Dim VariablesListASS As MyVariables   ' Variables du fichier Assembly en entrée
        Dim Champs() As String
        Dim Found As Boolean
        Dim LL As New LL

        ' Vérification du code commune
        Dim CodeComm As String = Commune.Replace(" ", "").ToUpper
        ' A code with letters, such as "2A004", is kept as it is.
        ' A numeric code is padded like the sort key, for example "1004" becomes "01004".
        If IsNumeric(CodeComm) Then CodeComm = Format(CInt(CodeComm), "00000")

        ' Parcours du fichier temporaire
        VariablesListASS = TaASS.VariablesAttributs()
        If TaASS.GetCurseurPosition <= 1 Or TaASS.GetCurseurPosition = 1 Then
            Champs = TaASS.RecupLigneTexte(1)
        Else
            Champs = TaASS.RecupLigneTexte(TaASS.GetCurseurPosition)
        End If


        ' On scanne le fichier jusqu'à trouver la commune
        While Champs(iCodeCommAss) < CodeComm
            ' The scan goes forward to the first code not below CodeComm. It relies on the
            ' assembly being sorted by CODE_COMM and the input by the same padded value.
            If TaASS.GetCurseurPosition < TaASS.N Then
                Champs = TaASS.RecupLigneTexte
            Else
                Return LL 'cul de sac
            End If
        End While

        ' Vérifie la présence du code commune
        Found = Champs(iCodeCommAss) = CodeComm

        ' Si la ligne est trouvée, on renvoie les coordonnées
        If Found Then
            With VariablesListASS
                .SetValues(Champs)
                LL.Longitude = CType(.Variable("LONGITUDE").GetDouble, Double)
                LL.Latitude = CType(.Variable("LATITUDE").GetDouble, Double)
                LL.CodeCommune = CType(.Variable("CODE_COMM").Valeur, String)
                LL.IsFound = True
            End With
            Return LL
        End If

        LL.IsFound = False  'Commune non trouvée

        Return LL

    End Function


    '' -----------------------------------------------------------------------------
    '' Methode permettant d'effectuer le géocodage d'un fichier normal par PAYS COMM_MAJ
    '' ----------------------------------------------------------------------------
    Public Sub GeocodeFileByComm()

        Dim VariablesListNormal As MyVariables   ' Variables du fichier à géocoder en entrée
        Dim TaNormal As MyTable              ' Table fichier à géocoder
        Dim TaNormalOut As MyTable ' Table pour fichier trouvés
        Dim TaNormalRejets As MyTable   ' Table pour fichier rejets
        Dim IndiceLongitude As Integer = -1
        Dim IndiceLatitude As Integer = -1
        Dim IndiceCodeCommune As Integer = -1
        Dim IndiceCommuneNormal As Integer = -1
        Dim N0 As Integer
        Dim LL As LL
        Dim Compile As String

        ' Charge le fichier à géocoder
        TaNormal = New MyTable
        TaNormal.Fichier = RenvoiFichier(FICHIER_IN, ".selrazo", False)

        NObs = TaNormal.N

        ' Prépare le fichier à géocoder pour la fusion après l'avoir chargé
        VariablesListNormal = TaNormal.VariablesAttributs ' Variables du fichier normal

        IndiceCommuneNormal = VariablesListNormal.IndiceVariable(mCOMMUNE)

        If Not VariablesListNormal.VariableExiste("LONGITUDE") Then
            VariablesListNormal.Add("LONGITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If
        If Not VariablesListNormal.VariableExiste("LATITUDE") Then
            VariablesListNormal.Add("LATITUDE", MyVariable.TypeDeVariable.Numeric, "0.00", "")
        End If

        If Not VariablesListNormal.VariableExiste("CODE_COMM") Then
            VariablesListNormal.Add("CODE_COMM", MyVariable.TypeDeVariable.C, "", "", 5)
        End If
        IndiceLongitude = VariablesListNormal.IndiceVariable("LONGITUDE")
        IndiceLatitude = VariablesListNormal.IndiceVariable("LATITUDE")
        IndiceCodeCommune = VariablesListNormal.IndiceVariable("CODE_COMM")

        ' Creation du fichier à géocoder
        TaNormalOut = New MyTable
        TaNormalOut.NouveauFichier = RenvoiFichier(FICHIER_OUT, ".selrazo", False)
        TaNormalOut.InitTab(VariablesListNormal)
        TaNormalRejets = New MyTable
        TaNormalRejets.NouveauFichier = RenvoiFichier(FICHIER_REJETS, ".selrazo", False)
        TaNormalRejets.InitTab(VariablesListNormal)

        ' Ouverture du fichier assembly
        TaASS = New MyTable
        TaASS.Fichier = RenvoiFichier(FICHIER_ASSEMBLY, ".selrazo", False)

        ' Parcours du fichier en entrée
        For N0 = 1 To TaNormal.N

            ' Lecture enregistrement
            Dim champs = TaNormal.RecupLigneTexte(N0)

            LL = ChercheLLByComm(champs(IndiceCommuneNormal))

            ' Remplissage de la variable position correspondant à la ligne en cours
            If champs.Length < VariablesListNormal.Count Then
                ' La ligne mérite d'être complétée, sans doute par des champs entièrement vides
                ReDim Preserve champs(VariablesListNormal.Count - 1)
            End If

            champs(IndiceLongitude) = LL.Longitude.ToString
            champs(IndiceLatitude) = LL.Latitude.ToString
            champs(IndiceCodeCommune) = LL.CodeCommune

            VariablesListNormal.SetValues(champs)
            If LL.IsFound Then
                ' Enregistrement trouvé
                NbTrouves = NbTrouves + 1
                TaNormalOut.RempliTab(VariablesListNormal, False)
            Else
                ' Enregistrement rejeté
                NbRejets = NbRejets + 1
                TaNormalRejets.RempliTab(VariablesListNormal, False)
            End If

            RaiseEvent Info(NbTrouves, NbRejets, (NbTrouves + NbRejets) / NObs)
            onAffichePanel(0, "Geocodés: " & NbTrouves.ToString & " ; Rejets: " & NbRejets.ToString)
            onAffichePanel(1, "Pct: " & Format((NbTrouves + NbRejets) / NObs, "0.0 %"))

        Next

        ' Termine toutes les tables
        TaNormalOut.RempliFin()
        TaNormalRejets.RempliFin()
        TaNormal.CloseTable()
        TaNormalOut.CloseTable()
        TaNormalRejets.CloseTable()
        TaASS.CloseTable()
        ' The rows set aside under TEMP._REJETS_2 during preparation join the rejects.
        Compile = "Tab TEMP._REJETS ;" & vbCrLf
        Compile = Compile & "  Ouvre TEMP._REJETS TEMP._REJETS_2 ;" & vbCrLf
        Compile = Compile & "FinTab ;" & vbCrLf
        onCompile(Compile, True, True)
        File.Delete(RenvoiFichier("TEMP._REJETS_2", ".selrazo", False))

    End Sub

    '' -----------------------------------------------------------------------------
    '' Methode permettant de rechercher le LongLat par commune
    '' ----------------------------------------------------------------------------
    Private Function ChercheLLByComm(C As String) As LL

        Dim VariablesListASS As MyVariables   ' Variables du fichier Assembly en entrée
        Dim Champs() As String
        Dim Found As Boolean
        Dim LL As New LL

        ' The name is formatted the same way as the COMM_MAJ sort key, so the forward scan
        ' compares like with like.
        C = FormatteCommune(C)
        ' Parcours du fichier temporaire
        VariablesListASS = TaASS.VariablesAttributs()
        If TaASS.GetCurseurPosition <= 1 Or TaASS.GetCurseurPosition = 1 Then
            Champs = TaASS.RecupLigneTexte(1)
        Else
            Champs = TaASS.RecupLigneTexte(TaASS.GetCurseurPosition)
        End If


        ' On recupere la premiere commune en comparant les villes, pour ne pas repartir en arriere
        While Champs(iCommAss) < C

            ' The scan stops on the first assembly name not below C. Only that one record is
            ' tested. So with homonyms, only the first in sort order can be returned.
            If TaASS.GetCurseurPosition < TaASS.N Then
                Champs = TaASS.RecupLigneTexte
            Else
                Return LL
            End If

        End While

        ' Vérifie la ville
        Found = IsCommuneSemblable(Champs(iCommAss), C)

        ' Si la ligne est trouvée, on renvoie les coordonnées
        If Found Then
            ' A prefix match is accepted, not only equality. For example, the input "BOURG EN"
            ' stops on "BOURG EN BRESSE" and matches it.
            With VariablesListASS
                .SetValues(Champs)
                LL.Longitude = CType(.Variable("LONGITUDE").GetDouble, Double)
                LL.Latitude = CType(.Variable("LATITUDE").GetDouble, Double)
                LL.CodeCommune = CType(.Variable("CODE_COMM").Valeur, String)
                LL.IsFound = True
            End With
            Return LL
        End If

        ' Si la commune n'est pas dans le fichier assembly, on tente la rechercheLL sur le web
        GEONET.ChercheLongLat(C, "", mPAYS, "", "")
        Dim Pos = GEONET.BestPosition

        ' on tente la recherche sur le web de l'adresse
        If Pos.IsFound Then
            LL.IsFound = True
            LL.Longitude = Pos.Longitude
            LL.Latitude = Pos.Latitude
            LL.CodeCommune = ""
        Else
            LL.IsFound = False  ' La ville n'est pas dans le fichier assembly, et la recherche sur le web a été infructueuse
        End If

        Return LL

    End Function

    '' -----------------------------------------------------------------------------
    '' Methode permettant de constituer la liste des communes du département courant pour accélérer le second passage
    '' ----------------------------------------------------------------------------
    Private Sub CreelisteCommuneDept(Dept As String)

        Dim Champs() As String
        Dim DeptFirstIndex As Integer
        Dim VariablesListASS As MyVariables   ' Variables du fichier Assembly en entrée

        ' ouvre la ListeCommunesDept du dept en cours
        ListeCommunesDept.Clear()
        DeptFirstIndex = -1
        ' Renvoie l'index du premier enregistrement du dept passé en argument
        If DeptIndex.Contains(Dept) Then
            ' DeptIndex holds the position of the department's first record. A department
            ' never seen leaves DeptFirstIndex at -1 and the list empty.
            DeptFirstIndex = DeptIndex.Item(Dept)

        End If
        If DeptFirstIndex > -1 Then

            ' Parcours du fichier temporaire
            VariablesListASS = TaASS.VariablesAttributs()
            Champs = TaASS.RecupLigneTexte(DeptFirstIndex)
            ' The first record is added before the loop. Each later record is added as soon as
            ' it is read. This keeps list index i equal to record DeptFirstIndex + i.
            ListeCommunesDept.Add(Champs(iCommAss))
            ' On recupere toutes les communes du dept
            While Champs(iCPAss).Substring(0, 2) = Dept

                ' The loop stops at the last record of the file. The no-argument
                ' RecupLigneTexte reads the record after the cursor, so it must not be called
                ' once the cursor reaches N.
                If Not TaASS.GetCurseurPosition < TaASS.N Then Exit While
                Champs = TaASS.RecupLigneTexte
                ListeCommunesDept.Add(Champs(iCommAss))

            End While

        End If
    End Sub

    Private Function IsCommuneSemblable(C1 As String, C2 As String) As Boolean

        ' StartsWith("") is true for any string, so an empty name would match the first
        ' commune tried.
        If C2 = "" Then Return False
        ' On tente de voir si les deux variables appartiennent à la même commune (une en + ou - par rapport à l'autre)

        If C1.StartsWith(C2) Then Return True
        ' Spaces are ignored, and either name may be the prefix of the other. For example,
        ' "SAINT MAX" matches "SAINT MAXIME", and "BOURG" matches "BOURG EN BRESSE".
        If C1.Replace(" ", "").StartsWith(C2.Replace(" ", "")) Then Return True
        'ex: ChancériensChambonCanton
        If C2.Replace(" ", "").StartsWith(C1.Replace(" ", "")) Then Return True
        'ex: SainteMaxime SaintMaxime
        Return False
    End Function
    ''' <summary>
    ''' formatte et remanie les noms de communes et les simplifie
    ''' </summary>
    Private Function FormatteCommune(Commune As String) As String

        ' Force en majuscule et retire les espaces superflus
        Dim Messy = " " & Commune & " "
        Dim Formatted As String

        ' The spaces added around the name let " st " and " ss " match as whole words, even at
        ' the start or end. For example, "St-Malo" becomes " st malo " and then "SAINT MALO".
        Messy = Messy.ToLower
        Messy = Messy.Replace("-", " ")
        Messy = Messy.Replace("'", " ")
        Messy = Messy.Replace("`", " ")
        ' For example, "Vitry/Seine" becomes "VITRY SUR SEINE".
        Messy = Messy.Replace("/", " sur ")
        Messy = Messy.Replace(" ss ", " sous ")
        Messy = Messy.Replace(" st ", " saint ")
        ' Replace does not match overlapping occurrences. In " st st " the first call uses up
        ' the space shared by both, so this second call catches the other one.
        Messy = Messy.Replace(" st ", " saint ")
        ' Lowercasing happens first, so accented capitals are folded here too. For example,
        ' "ÉVREUX" ends as "EVREUX".
        Messy = Messy.Replace("â", "a")
        Messy = Messy.Replace("à", "a")
        Messy = Messy.Replace("ä", "a")
        Messy = Messy.Replace("ç", "c")
        Messy = Messy.Replace("é", "e")
        Messy = Messy.Replace("è", "e")
        Messy = Messy.Replace("ê", "e")
        Messy = Messy.Replace("ë", "e")
        Messy = Messy.Replace("ï", "i")
        Messy = Messy.Replace("î", "i")
        Messy = Messy.Replace("ô", "o")
        Messy = Messy.Replace("ö", "o")
        Messy = Messy.Replace("ù", "u")
        Messy = Messy.Replace("û", "u")
        Messy = Messy.Replace("ü", "u")

        ' DEPLACER LES DETERMINANTS "en suffixe/prefixe" en prefixe
        ' exemple : "HAVE (L )" devient "L HAVE"
        If Messy.EndsWith(" (l ) ") Then
            ' The apostrophe was already turned into a space, so "(L')" appears as "(l )". For
            ' example, "Havre (L')" becomes " havre (l ) ", then "l  havre", then "L HAVRE".
            Messy = Messy.Replace(" (l ) ", "")
            Messy = "l " & Messy
        End If

        If Messy.EndsWith(" (le) ") Then
            Messy = Messy.Replace(" (le) ", "")
            Messy = "le " & Messy
        End If

        If Messy.EndsWith(" (la) ") Then
            Messy = Messy.Replace(" (la) ", "")
            Messy = "la " & Messy
        End If

        If Messy.EndsWith(" (les) ") Then
            Messy = Messy.Replace(" (les) ", "")
            Messy = "les " & Messy
        End If

        ' An article in brackets at the start loses only its brackets. For example, "(Le)
        ' Mans" becomes "LE MANS".
        If Messy.StartsWith(" (le) ") Then
            Messy = Messy.Replace(" (le) ", "le ")
        End If

        If Messy.StartsWith(" (l ) ") Then
            Messy = Messy.Replace(" (l ) ", "l ")
        End If

        If Messy.StartsWith(" (la) ") Then
            Messy = Messy.Replace(" (la) ", "la ")
        End If

        If Messy.StartsWith(" (les) ") Then
            Messy = Messy.Replace(" (les) ", "les ")
        End If

        ' Bracketed articles found anywhere else are dropped.
        Messy = Messy.Replace("(le)", "")
        Messy = Messy.Replace("(l )", "")
        Messy = Messy.Replace("(la)", "")
        Messy = Messy.Replace("(les)", "")


        ' Repeated spaces left by the replacements are reduced to single spaces.
        Do While Messy.IndexOf("  ") >= 0
            Messy = Messy.Replace("  ", " ")
        Loop
        ' The result is uppercase with no outer spaces. An empty name, or one made only of
        ' separators, gives "", which the preparation step sends to the rejects.
        Formatted = Messy.ToUpper.Trim

        Return Formatted

    End Function
    '' -----------------------------------------------------------------------------
    '' Methode de formattage du champ Code Postal
    '' ----------------------------------------------------------------------------
    Private Shared Function FormatteCodePostal(CP As String) As String

        ' Retire les espaces superflus
        CP = CP.Replace(" ", "")
        ' A non-numeric code gives "", so the record goes to the rejects during preparation.
        If Not IsNumeric(CP) Then Return ""
        ' For example, "6 000" becomes "6000" and then "06000". Codes already five digits long
        ' are unchanged.
        CP = Format(CInt(CP), "00000")
        Return CP
    End Function
    '' -----------------------------------------------------------------------------
    '' Methode de formattage du champ Departement
    '' ----------------------------------------------------------------------------
    Private Shared Function FormatteDEPT(Dept As String) As String

        ' Retire les espaces superflus
        Dept = Dept.Replace(" ", "")
        ' "1" becomes "01". The format "00" only sets a minimum, so "974" stays "974".
        If IsNumeric(Dept) Then Return Format(CInt(Dept), "00")
        ' A non-numeric value such as "2A" is kept. A longer one keeps its first two
        ' characters, and a single character gives "".
        If Dept.Length = 2 Then Return Dept
        If Dept.Length < 2 Then Return ""
        Return Dept.Substring(0, 2)

    End Function

    '' -----------------------------------------------------------------------------
    '' Methode de Creation du fichier assembly utile 
    '' ----------------------------------------------------------------------------
    Private Sub TriFileAssembly()

        Dim NomAssembly As String = ""
        Dim tabbyte() As Byte
        Dim fs As FileStream
        Dim bw As BinaryWriter
        Dim ResourceStream As Stream
        Dim Compile As String

        ' Choix du train d'assembly selon le pays
        Select Case mPAYS.ToUpper
            Case "FRANCE"
                NomAssembly = ASS_FILE_FRANCE
            Case "BELGIQUE"
                NomAssembly = ASS_FILE_BELGIQUE
            Case "SUISSE"
                NomAssembly = ASS_FILE_SUISSE
            Case Else
                NomAssembly = ASS_FILE_FRANCE
        End Select

        ' Evènement début du tri
        RaiseEvent DebutTri()

        ' Ecrit le fichier à trier
        Dim TaFichierAssembly As New MyTable
        ' The column positions are read from the embedded resource and then used on the sorted
        ' copy FICHIER_ASSEMBLY. Both must have the same column layout.
        TaFichierAssembly.FichierAssembly(NomAssembly) = System.Reflection.Assembly.GetExecutingAssembly
        Dim VariablesList = TaFichierAssembly.VariablesAttributs
        ' Renvoie le numéro des variables
        iCommAss = VariablesList.IndiceVariable("COMM_MAJ")
        iCPAss = VariablesList.IndiceVariable("CP")
        iCodeCommAss = VariablesList.IndiceVariable("CODE_COMM")

        ' Copie le fichier Assembly correspondant du train réseau vers le train local pour le trier
        ResourceStream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(NomAssembly)
        ' FileMode.Create replaces any FICHIER_ASSEMBLY left from an earlier run.
        fs = New FileStream(RenvoiFichier(FICHIER_ASSEMBLY, ".selrazo", False), IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
        ' The encoding applies only to strings. Byte arrays from the resource are written
        ' unchanged.
        bw = New BinaryWriter(fs, System.Text.Encoding.GetEncoding("iso-8859-1"))
        tabbyte = New Byte(31999) {}
        ' The resource is copied in blocks of 32000 bytes. For example, 70000 bytes give
        ' Int(70000 / 32000) = 2 full blocks (64000 bytes).
        For i = 1 To CInt(Int(ResourceStream.Length / 32000))
            ResourceStream.Read(tabbyte, 0, 32000)
            bw.Write(tabbyte)
        Next i
        ' The remainder is written last: 70000 - 64000 = 6000 bytes. A length that is an exact
        ' multiple of 32000 gives an empty array, and nothing more is written.
        tabbyte = New Byte(ResourceStream.Length - (Int(ResourceStream.Length / 32000) * 32000) - 1) {}
        ResourceStream.Read(tabbyte, 0, ResourceStream.Length - (Int(ResourceStream.Length / 32000) * 32000))
        bw.Write(tabbyte)
        bw.Close()
        fs.Close()
        ResourceStream.Close()

        ' Exec Tri du fichier assembly
        Dim MotCommande As String = ""
        ' The assembly sort key must match the order each lookup scans in. CommuneDept also
        ' sorts by CP, because its department is the first two characters of CP and DeptIndex
        ' needs each department's records contiguous.
        Select Case mJoint
            Case TypeJoin.CodeCommune
                MotCommande = "CODE_COMM"
            Case TypeJoin.Commune
                MotCommande = "COMM_MAJ"
            Case TypeJoin.CommuneCP
                MotCommande = "CP COMM_MAJ"
            Case TypeJoin.CommuneDept
                MotCommande = "CP COMM_MAJ"
        End Select
        Compile = ""
        Compile = Compile & "Proc TRI ;" & vbCrLf
        ' The literal TEMP._GEOCODE2 must stay equal to FICHIER_ASSEMBLY, because the script
        ' names the file directly.
        Compile = Compile & "  Table TEMP._GEOCODE2 ;" & vbCrLf
        Compile = Compile & "  By " & MotCommande & " ;" & vbCrLf
        Compile = Compile & "Finproc ;" & vbCrLf
        onCompile(Compile, True, True)

        ' Evènement fin du tri
        RaiseEvent FinTri()

    End Sub
    '' -----------------------------------------------------------------------------
    '' Methode de Creation du fichier à geocoder à partir du champ commune
    '' ----------------------------------------------------------------------------
    Private Sub PrepareFichierPourJointure()

        Dim Compile As String
        Dim Prejoin As String

        ' Evènement début du tri 
        RaiseEvent DebutTri2()

        ' Définit le champ utilisé pour créer le champ clé
        Prejoin = ""

        ' The input is sorted on the same keys it will be merged on. For CommuneDept, the sort
        ' by DEPT only groups records by department, which keeps commune-list rebuilds rare.
        ' The lookup itself goes through DeptIndex.
        Select Case mJoint
            Case TypeJoin.CommuneCP
                PrepareFichierPourJointureCOMMCP()
                Prejoin = "CP COMM_MAJ"
            Case TypeJoin.Commune
                PrepareFichierPourJointureCOMMUNE()
                Prejoin = "COMM_MAJ"
            Case TypeJoin.CodeCommune
                PrepareFichierPourJointureCODECOMMUNE()
                Prejoin = "CODE_COMM"
            Case TypeJoin.CommuneDept
                PrepareFichierPourJointureCOMMDEPT()
                Prejoin = "DEPT COMM_MAJ"
        End Select

        ' Tri du fichier à geocoder
        Compile = "Proc TRI ;" & vbCrLf
        ' The literal TEMP._GEOCODE1 must stay equal to FICHIER_IN for the same reason.
        Compile = Compile & "  Table TEMP._GEOCODE1 ;" & vbCrLf
        Compile = Compile & "  By " & Prejoin & " ;" & vbCrLf
        Compile = Compile & "Finproc ;" & vbCrLf
        onCompile(Compile, True, True)

        ' Evènement fin du tri
        RaiseEvent FinTri2()

    End Sub
    '' -----------------------------------------------------------------------------
    '' Methode de Creation du fichier à geocoder
    '' ----------------------------------------------------------------------------
    Private Sub PrepareFichierPourJointureCOMMCP()

        Dim VariablesListNormal As MyVariables   ' Variables du fichier à géocoder
        Dim TaNormal As MyTable              ' Table fichier à géocoder
        Dim TaNormalOut As MyTable ' Table pour fichier trouvés
        Dim TaNormalRejets As MyTable   ' Table pour fichier rejets
        Dim IndiceCommune As Integer = -1
        Dim IndiceCP As Integer = -1
        Dim IndiceCommuneNormal As Integer = -1
        Dim IndiceCPNormal As Integer = -1
        Dim N0 As Integer

        ' Charge le fichier à géocoder
        TaNormal = New MyTable
        TaNormal.Fichier = FicIN

        ' Prépare le fichier à géocoder pour la fusion après l'avoir chargé
        VariablesListNormal = TaNormal.VariablesAttributs
        IndiceCommuneNormal = VariablesListNormal.IndiceVariable(mCOMMUNE)
        IndiceCPNormal = VariablesListNormal.IndiceVariable(mCP)
        If Not VariablesListNormal.VariableExiste("COMM_MAJ") Then
            ' COMM_MAJ is three characters wider than the source column. This fits one "st" to
            ' "saint" expansion, which turns 2 characters into 5.
            VariablesListNormal.Add("COMM_MAJ", MyVariable.TypeDeVariable.C, "", "", VariablesListNormal.Variable(mCOMMUNE).Longueur + 3)
        Else
            VariablesListNormal.Variable("COMM_MAJ").Longueur = VariablesListNormal.Variable(mCOMMUNE).Longueur + 3
        End If

        ' Force le CP en Alph
        If Not VariablesListNormal.VariableExiste("CP") Then
            VariablesListNormal.Add("CP", MyVariable.TypeDeVariable.C, "", "", 5)
        Else
            ' An input column already named CP is retyped as 5-character text and its values
            ' replaced by the formatted mCP column. The same holds for DEPT and CODE_COMM.
            VariablesListNormal.Variable("CP").mType = MyVariable.TypeDeVariable.C
            VariablesListNormal.Variable("CP").Longueur = 5
        End If

        IndiceCommune = -1
        IndiceCP = -1
        IndiceCommune = VariablesListNormal.IndiceVariable("COMM_MAJ")
        IndiceCP = VariablesListNormal.IndiceVariable("CP")

        ' Creation du fichier à géocoder
        TaNormalOut = New MyTable
        TaNormalOut.NouveauFichier = RenvoiFichier(FICHIER_IN, ".selrazo", False)
        TaNormalOut.InitTab(VariablesListNormal)
        TaNormalRejets = New MyTable
        ' Records with an empty key go to TEMP._REJETS_2, never into FICHIER_IN. So the
        ' forward scans never see an empty CP or COMM_MAJ.
        TaNormalRejets.NouveauFichier = RenvoiFichier("TEMP._REJETS_2", ".selrazo", False)
        TaNormalRejets.InitTab(VariablesListNormal)

        ' Lecture du fichier à geocoder
        For N0 = 1 To TaNormal.N

            ' Lecture enregistrement
            Dim champs = TaNormal.RecupLigneTexte(N0)

            ' Creation enregistrement
            If champs.Length < VariablesListNormal.Count Then
                ' La ligne mérite d'être complétée, sans doute par des champs entièrement vides
                ReDim Preserve champs(VariablesListNormal.Count - 1)
            End If

            ' Creation variables COMM_MAJ CP
            champs(IndiceCommune) = FormatteCommune(champs(IndiceCommuneNormal))
            champs(IndiceCP) = FormatteCodePostal(champs(IndiceCPNormal))
            VariablesListNormal.SetValues(champs)

            ' Remplissage table à géocoder / table des rejets
            If champs(IndiceCommune) = "" Or champs(IndiceCP) = "" Then
                TaNormalRejets.RempliTab(VariablesListNormal, False)
            Else
                TaNormalOut.RempliTab(VariablesListNormal, False)
            End If
        Next

        ' Termine toutes les tables
        TaNormalOut.RempliFin()
        TaNormalRejets.RempliFin()
        TaNormal.CloseTable()
        TaNormalOut.CloseTable()
        TaNormalRejets.CloseTable()

    End Sub

    '' -----------------------------------------------------------------------------
    '' Methode de Creation du fichier à geocoder
    '' ----------------------------------------------------------------------------
    Private Sub PrepareFichierPourJointureCOMMDEPT()

        Dim VariablesListNormal As MyVariables   ' Variables du fichier à géocoder
        Dim TaNormal As MyTable              ' Table fichier à géocoder
        Dim TaNormalOut As MyTable ' Table pour fichier trouvés
        Dim TaNormalRejets As MyTable   ' Table pour fichier rejets
        Dim IndiceCommune As Integer = -1
        Dim IndiceDEPT As Integer = -1
        Dim IndiceCommuneNormal As Integer = -1
        Dim IndiceDEPTNormal As Integer = -1
        Dim N0 As Integer

        ' Charge le fichier à géocoder
        TaNormal = New MyTable
        TaNormal.Fichier = FicIN

        ' Prépare le fichier à géocoder pour la fusion après l'avoir chargé
        VariablesListNormal = TaNormal.VariablesAttributs
        IndiceCommuneNormal = VariablesListNormal.IndiceVariable(mCOMMUNE)
        IndiceDEPTNormal = VariablesListNormal.IndiceVariable(mDEPT)
        If Not VariablesListNormal.VariableExiste("COMM_MAJ") Then
            VariablesListNormal.Add("COMM_MAJ", MyVariable.TypeDeVariable.C, "", "", VariablesListNormal.Variable(mCOMMUNE).Longueur + 3)
        Else
            VariablesListNormal.Variable("COMM_MAJ").Longueur = VariablesListNormal.Variable(mCOMMUNE).Longueur + 3
        End If

        If Not VariablesListNormal.VariableExiste("DEPT") Then
            VariablesListNormal.Add("DEPT", MyVariable.TypeDeVariable.C, "", "", 2)
        Else
            ' Force le DEPT en Alph
            VariablesListNormal.Variable("DEPT").mType = MyVariable.TypeDeVariable.C
            VariablesListNormal.Variable("DEPT").Longueur = 2
        End If

        IndiceCommune = -1
        IndiceDEPT = -1
        IndiceCommune = VariablesListNormal.IndiceVariable("COMM_MAJ")
        IndiceDEPT = VariablesListNormal.IndiceVariable("DEPT")

        ' Creation du fichier à géocoder
        TaNormalOut = New MyTable
        TaNormalOut.NouveauFichier = RenvoiFichier(FICHIER_IN, ".selrazo", False)
        TaNormalOut.InitTab(VariablesListNormal)
        TaNormalRejets = New MyTable
        TaNormalRejets.NouveauFichier = RenvoiFichier("TEMP._REJETS_2", ".selrazo", False)
        TaNormalRejets.InitTab(VariablesListNormal)

        ' Lecture du fichier à geocoder
        For N0 = 1 To TaNormal.N

            ' Lecture enregistrement
            Dim champs = TaNormal.RecupLigneTexte(N0)

            ' Creation enregistrement
            If champs.Length < VariablesListNormal.Count Then
                ' La ligne mérite d'être complétée, sans doute par des champs entièrement vides
                ReDim Preserve champs(VariablesListNormal.Count - 1)
            End If

            ' Creation variables COMM_MAJ DEPT
            champs(IndiceCommune) = FormatteCommune(champs(IndiceCommuneNormal))
            champs(IndiceDEPT) = FormatteDEPT(champs(IndiceDEPTNormal))
            VariablesListNormal.SetValues(champs)

            ' Remplissage table à géocoder / table des rejets
            If champs(IndiceCommune) = "" Or champs(IndiceDEPT) = "" Then
                TaNormalRejets.RempliTab(VariablesListNormal, False)
            Else
                TaNormalOut.RempliTab(VariablesListNormal, False)
            End If
        Next

        ' Termine toutes les tables
        TaNormalOut.RempliFin()
        TaNormalRejets.RempliFin()
        TaNormal.CloseTable()
        TaNormalOut.CloseTable()
        TaNormalRejets.CloseTable()

    End Sub

    '' -----------------------------------------------------------------------------
    '' Methode de Creation du fichier à geocoder par commune
    '' ----------------------------------------------------------------------------
    Private Sub PrepareFichierPourJointureCOMMUNE()

        Dim VariablesListNormal As MyVariables   ' Variables du fichier à géocoder
        Dim TaNormal As MyTable              ' Table fichier à géocoder
        Dim TaNormalOut As MyTable ' Table pour fichier trouvés
        Dim TaNormalRejets As MyTable   ' Table pour fichier rejets
        Dim IndiceCommune As Integer = -1
        Dim IndiceCommuneNormal As Integer = -1
        Dim N0 As Integer

        ' Charge le fichier à géocoder
        TaNormal = New MyTable
        TaNormal.Fichier = FicIN

        ' Prépare le fichier à géocoder pour la fusion après l'avoir chargé
        VariablesListNormal = TaNormal.VariablesAttributs
        IndiceCommuneNormal = VariablesListNormal.IndiceVariable(mCOMMUNE)
        If Not VariablesListNormal.VariableExiste("COMM_MAJ") Then
            VariablesListNormal.Add("COMM_MAJ", MyVariable.TypeDeVariable.C, "", "", VariablesListNormal.Variable(mCOMMUNE).Longueur + 3)
        Else
            VariablesListNormal.Variable("COMM_MAJ").Longueur = VariablesListNormal.Variable(mCOMMUNE).Longueur + 3
        End If

        IndiceCommune = -1
        IndiceCommune = VariablesListNormal.IndiceVariable("COMM_MAJ")

        ' Creation du fichier à géocoder
        TaNormalOut = New MyTable
        TaNormalOut.NouveauFichier = RenvoiFichier(FICHIER_IN, ".selrazo", False)
        TaNormalOut.InitTab(VariablesListNormal)
        TaNormalRejets = New MyTable
        ' Records with an empty key go to TEMP._REJETS_2, which pass one adds to its rejects.
        TaNormalRejets.NouveauFichier = RenvoiFichier("TEMP._REJETS_2", ".selrazo", False)
        TaNormalRejets.InitTab(VariablesListNormal)

        ' Lecture du fichier à geocoder
        For N0 = 1 To TaNormal.N

            ' Lecture enregistrement
            Dim champs = TaNormal.RecupLigneTexte(N0)

            ' Creation enregistrement
            If champs.Length < VariablesListNormal.Count Then
                ' La ligne mérite d'être complétée, sans doute par des champs entièrement vides
                ReDim Preserve champs(VariablesListNormal.Count - 1)
            End If

            ' Creation variables COMM_MAJ 
            champs(IndiceCommune) = FormatteCommune(champs(IndiceCommuneNormal))
            VariablesListNormal.SetValues(champs)

            ' Remplissage table à géocoder / table des rejets

            If champs(IndiceCommune) = "" Then
                TaNormalRejets.RempliTab(VariablesListNormal, False)
            Else
                TaNormalOut.RempliTab(VariablesListNormal, False)
            End If
        Next

        ' Termine toutes les tables
        TaNormalOut.RempliFin()
        TaNormalRejets.RempliFin()
        TaNormal.CloseTable()
        TaNormalOut.CloseTable()
        TaNormalRejets.CloseTable()

    End Sub

    '' -----------------------------------------------------------------------------
    '' Methode de Creation du fichier à geocoder par CODE_COMMUNE
    '' ----------------------------------------------------------------------------
    Private Sub PrepareFichierPourJointureCODECOMMUNE()

        Dim VariablesListNormal As MyVariables   ' Variables du fichier à géocoder
        Dim TaNormal As MyTable              ' Table fichier à géocoder
        Dim TaNormalOut As MyTable ' Table pour fichier trouvés
        Dim TaNormalRejets As MyTable   ' Table pour fichier rejets
        Dim IndiceCodeCommune As Integer = -1
        Dim IndiceCodeCommuneNormal As Integer = -1
        Dim N0 As Integer

        ' Charge le fichier à géocoder
        TaNormal = New MyTable
        TaNormal.Fichier = FicIN

        ' Prépare le fichier à géocoder pour la fusion après l'avoir chargé
        VariablesListNormal = TaNormal.VariablesAttributs
        IndiceCodeCommuneNormal = VariablesListNormal.IndiceVariable(mCODECOMMUNE)
        If Not VariablesListNormal.VariableExiste("CODE_COMM") Then
            VariablesListNormal.Add("CODE_COMM", MyVariable.TypeDeVariable.C, "", "", 5)
        Else
            VariablesListNormal.Variable("CODE_COMM").mType = MyVariable.TypeDeVariable.C
            VariablesListNormal.Variable("CODE_COMM").Longueur = 5
        End If

        IndiceCodeCommune = -1
        IndiceCodeCommune = VariablesListNormal.IndiceVariable("CODE_COMM")

        ' Creation du fichier à géocoder
        TaNormalOut = New MyTable
        TaNormalOut.NouveauFichier = RenvoiFichier(FICHIER_IN, ".selrazo", False)
        TaNormalOut.InitTab(VariablesListNormal)
        TaNormalRejets = New MyTable
        TaNormalRejets.NouveauFichier = RenvoiFichier("TEMP._REJETS_2", ".selrazo", False)
        TaNormalRejets.InitTab(VariablesListNormal)

        ' Lecture du fichier à geocoder
        For N0 = 1 To TaNormal.N

            ' Lecture enregistrement
            Dim champs = TaNormal.RecupLigneTexte(N0)

            ' Creation enregistrement
            If champs.Length < VariablesListNormal.Count Then
                ' La ligne mérite d'être complétée, sans doute par des champs entièrement vides
                ReDim Preserve champs(VariablesListNormal.Count - 1)
            End If

            ' Creation variable CODE_COMM
            champs(IndiceCodeCommune) = FormatteCodePostal(champs(IndiceCodeCommuneNormal))
            If champs(IndiceCodeCommune) = "" Then champs(IndiceCodeCommune) = champs(IndiceCodeCommuneNormal).Replace(" ", "").ToUpper
            ' The code goes through the same five-digit padding ChercheLLByCodeComm applies.
            ' The sort key and the lookup key therefore agree: "1004" becomes "01004".
            VariablesListNormal.SetValues(champs)

            ' Remplissage table à géocoder / table des rejets
            If champs(IndiceCodeCommune) = "" Then
                TaNormalRejets.RempliTab(VariablesListNormal, False)
            Else
                TaNormalOut.RempliTab(VariablesListNormal, False)
            End If
        Next

        ' Termine toutes les tables
        TaNormalOut.RempliFin()
        TaNormalRejets.RempliFin()
        TaNormal.CloseTable()
        TaNormalOut.CloseTable()
        TaNormalRejets.CloseTable()

    End Sub
    '' -----------------------------------------------------------------------------
    '' Methode permettant d'effacer les fichiers temporaires
    '' ----------------------------------------------------------------------------
    Public Sub ClearFiles(DelOut As Boolean)

        ' File.Delete ignores a missing file. Any other exception stops here, and the
        ' remaining files are not deleted.
        Try
            File.Delete(RenvoiFichier(FICHIER_ASSEMBLY, ".selrazo", False))
            ' FICHIER_IN is produced only by the preparation step, which the address join
            ' skips.
            If mJoint <> TypeJoin.Adresse Then File.Delete(RenvoiFichier(FICHIER_IN, ".selrazo", False))
            File.Delete(RenvoiFichier(FICHIER_REJETS, ".selrazo", False))
            File.Delete(RenvoiFichier(FICHIER_REJETS2, ".selrazo", False))
            ' DelOut False keeps the output files for the caller to read.
            If DelOut Then File.Delete(RenvoiFichier(FICHIER_OUT, ".selrazo", False))
            If DelOut Then File.Delete(RenvoiFichier(FICHIER_OUT2, ".selrazo", False))
        Catch e As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' CommuneCP is the default join and the only one with a second pass.
    ''' </summary>
    Public Enum TypeJoin
        CommuneCP
        Commune
        CodeCommune
        CommuneDept
        Adresse
    End Enum

    Public Enum TypePassage
        Premier
        Deuxieme
    End Enum

    ''' <summary>
    ''' The sorts and file merges happen only through this event. With no handler attached,
    ''' RaiseEvent does nothing and the scripts never run.
    ''' </summary>
    Protected Sub onCompile(Code As String, Silent As Boolean, Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub
    Protected Sub onAffichePanel(Index As Int16, Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub

End Class
