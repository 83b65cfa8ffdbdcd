' Geocodes a table of records by adding LONGITUDE, LATITUDE and, except in address mode,
' CODE_COMM. It does this either by asking a MyNetGeocodeFactory geocoder for each address, or by
' joining against a town reference table embedded in the assembly. SetProperties must run first:
' for the join modes it extracts the reference into TEMP._GEOCODE2, writes a normalised copy of
' the input to TEMP._GEOCODE1, and raises Compile with TRI scripts so both are sorted on the same
' key. ExecuteGeocodeFile then walks the input once, and the lookup functions share the reference
' table TaASS, whose cursor only moves forward, so each run is a sort-merge. Matched rows go to
' TEMP._GEOOUT and unmatched ones to TEMP._REJETS; for CommuneCP a second pass retries the rejects
' department by department, using DeptIndex and ListeDept as filled in pass one. Progress reaches
' the host through the Info and AffichePanel events, and ClearFiles removes the temporary tables.
Imports System.IO
Imports System.Text
Imports SELRAZO.Data
Imports SELRAZO.Parseur
Imports SELRAZO.Config

''' <summary>
''' One instance holds the settings, counters and open reference table of a run, and every method
''' below reads or changes that shared state, so two runs interleaved on one instance would mix
''' cursors and counts.
''' </summary>
Public Class MyGeocode

#Region "Variables"
    ''' <summary>
    ''' Chooses the join key. CommuneCP pairs CP with the normalised name, Commune uses the name
    ''' alone, CodeCommune uses the five-digit commune code, and CommuneDept pairs the department
    ''' with the name. Adresse skips the reference and queries the geocoder for every row.
    ''' </summary>
    Public Enum TypeJoin
        CommuneCP = 0
        Commune = 1
        CodeCommune = 2
        CommuneDept = 3
        Adresse = 4
    End Enum

    ''' <summary>
    ''' Premier is the full run over the prepared input; Deuxieme retries TEMP._REJETS and only does
    ''' work when the join is CommuneCP.
    ''' </summary>
    Public Enum TypePassage
        Premier = 0
        Deuxieme = 1
    End Enum

    ''' <summary>
    ''' Manifest resource names of the embedded reference tables; TriFileAssembly picks one from
    ''' mPAYS and copies it to TEMP._GEOCODE2 before sorting it.
    ''' </summary>
    Private Const ASS_FILE_FRANCE As String = "SELRAZO.Geocodage.VillesFrance.selrazo"
    Private Const ASS_FILE_BELGIQUE As String = "SELRAZO.Geocodage.VillesBelgique.selrazo"
    Private Const ASS_FILE_SUISSE As String = "SELRAZO.Geocodage.VillesSuisse.selrazo"

    ''' <summary>
    ''' Temporary table names, each turned into a path by RenvoiFichier. GEOCODE1 is the normalised,
    ''' sorted input and GEOCODE2 the sorted reference. GEOOUT and REJETS hold the matched and
    ''' unmatched rows of pass one; the names ending in 2 hold the same for the department search,
    ''' before they are merged or copied back.
    ''' </summary>
    Public Const FICHIER_IN As String = "TEMP._GEOCODE1"
    Public Const FICHIER_ASSEMBLY As String = "TEMP._GEOCODE2"
    Public Const FICHIER_REJETS As String = "TEMP._REJETS"
    Public Const FICHIER_REJETS2 As String = "TEMP._REJETS2"
    Public Const FICHIER_OUT As String = "TEMP._GEOOUT"
    Public Const FICHIER_OUT2 As String = "TEMP._GEOOUT2"

    ''' <summary>
    ''' Maps a two-character CP prefix to the TaASS cursor position reported just after that
    ''' department's first row was read. Only the first sighting is stored, which in a reference
    ''' sorted on CP is the start of the department's block. It is filled by ChercheLLByCommCP or
    ''' CreeListeDeuxiemePassage and read by CreelisteCommuneDept and ChercheLLByCommCP2.
    ''' </summary>
    Public DeptIndex As New Hashtable
    ''' <summary>
    ''' Department whose communes are loaded in ListeCommunesDept. Entry i of that list is reference
    ''' row DeptIndex(DeptCourant) + i, and the list is rebuilt only when the department changes.
    ''' </summary>
    Public DeptCourant As String
    Public ListeCommunesDept As New ArrayList
    ''' <summary>
    ''' Departments met by ChercheLLByCommCP, in order of first appearance; a pass-two row with no
    ''' usable department is tried against each of them.
    ''' </summary>
    Public ListeDept As New ArrayList
    ''' <summary>
    ''' Column indices of CP, COMM_MAJ and CODE_COMM in the reference, set by TriFileAssembly. They
    ''' stay -1 until SetProperties has run for a join mode, so every reference lookup depends on
    ''' that call.
    ''' </summary>
    Private iCPAss As Integer = -1
    Private iCommAss As Integer = -1
    Private iCodeCommAss As Integer = -1
    Public mJoint As TypeJoin = TypeJoin.CommuneCP
    Public FicIN As String
    Public Passage As TypePassage = TypePassage.Premier
    ''' <summary>
    ''' Input column names chosen by the caller; for CommuneDept, ExecuteGeocodeFile puts mDEPT into
    ''' mCP before the search.
    ''' </summary>
    Public mCOMMUNE As String
    Public mADRESSE As String
    Public mCP As String
    Public mCODECOMMUNE As String
    Public mDEPT As String
    ''' <summary>
    ''' Country handed to the geocoder and used to pick the reference resource; SetProperties
    ''' replaces it only with a non-empty value.
    ''' </summary>
    Public mPAYS As String = "FRANCE"
    Public mAPI As MyNetGeocodeFactory.TypeGeocodeAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE
    ''' <summary>
    ''' NbTrouves and NbRejets count pass one, and after pass two NbTrouves also includes
    ''' NbTrouves2. NObs is the input row count used as the progress denominator.
    ''' </summary>
    Public NbTrouves As Integer = 0
    Public NbRejets As Integer = 0
    Public NObs As Integer = 0
    Public NbTrouves2 As Integer = 0
    Public NbRejets2 As Integer = 0
    Public IsBreak As Boolean = False

    ''' <summary>
    ''' Reference table opened on TEMP._GEOCODE2 for the length of one loop. Its read cursor carries
    ''' over from one lookup call to the next and is the whole state of the merge, so each run opens
    ''' it anew.
    ''' </summary>
    Private TaASS As MyTable
    Private GEONET As MyNetGeocodeFactory
    Private Forced As Boolean = False

    ''' <summary>
    ''' Result of a reference lookup. A default LL has IsFound False, zero coordinates and no
    ''' CodeCommune, and that is what callers write out for a miss. HasCP and HasCommune are set
    ''' only by ChercheLLByCommCP, when just one of its two keys matched.
    ''' </summary>
    Private Structure LL
        Dim Longitude As Double
        Dim Latitude As Double
        Dim IsFound As Boolean
        Dim HasCP As Boolean
        Dim HasCommune As Boolean
        Dim CodeCommune As String
    End Structure
#End Region

#Region "EVENTS"
    ''' <summary>
    ''' Compile carries script text for the host to run, and every call in this class passes True
    ''' for Silent and Forced. Info reports found count, reject count and the fraction processed,
    ''' between 0 and 1. DebutTri and FinTri bracket the reference sort, DebutTri2 and FinTri2
    ''' bracket input preparation, and FinAnticipee fires when the demo limit stops a loop.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event DebutTri()
    Public Event FinTri()
    Public Event DebutTri2()
    Public Event FinTri2()
    Public Event Info(ByVal NTrouve As Integer, ByVal NRejets As Integer, ByVal Pct As Single)
    Public Delegate Sub AffichePanelEventHandler(ByVal Index As Short, ByVal Info As String)
    Public Event AffichePanel As AffichePanelEventHandler
    Public Event FinAnticipee()
#End Region

#Region "PROPERTIES"

    ''' <summary>
    ''' Stores the run settings and binds GEONET to the chosen API, which the address lookup and the
    ''' geocoder fallbacks read later. For every mode except Adresse it then extracts and sorts the
    ''' reference and normalises and sorts the input. Both steps must finish before
    ''' ExecuteGeocodeFile, which reads TEMP._GEOCODE1, TEMP._GEOCODE2 and the column indices they
    ''' set. Calling it again redoes this work and overwrites both tables.
    ''' </summary>
    Public Sub SetProperties(ByVal Fic As String, ByVal J As MyGeocode.TypeJoin, ByVal API As MyNetGeocodeFactory.TypeGeocodeAPI, ByVal ApiKey As String, ByVal COMM As String, ByVal CP As String, ByVal CODECOMM As String, ByVal DEPT As String, ByVal PAYS As String, ByVal ADRESSE As String, ByVal Forced As Boolean)
        FicIN = Fic
        mJoint = J
        mAPI = API
        GEONET = MyNetGeocodeFactory.GetInstance(mAPI)
        GEONET.ApiKey = ApiKey
        mCOMMUNE = COMM
        mCP = CP
        mCODECOMMUNE = CODECOMM
        mDEPT = DEPT
        mADRESSE = ADRESSE
        Me.Forced = Forced
        If PAYS <> "" Then mPAYS = PAYS
        If mJoint <> TypeJoin.Adresse Then
            TriFileAssembly()
            PrepareFichierPourJointure()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Runs one pass and returns True when a pass actually ran. Combinations with no branch fall
    ''' out of the Select and return the default False, for example pass two for anything other than
    ''' CommuneCP. Pass one resets its counters, while pass two keeps NbTrouves, NbRejets, DeptIndex
    ''' and ListeDept from pass one because the department search and the progress figures rely on
    ''' them.
    ''' </summary>
    Public Function ExecuteGeocodeFile(ByVal Passage As MyGeocode.TypePassage) As Boolean
        Me.Passage = Passage
        If Passage = MyGeocode.TypePassage.Premier Then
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
                    ' CommuneDept skips the exact merge. mCP takes the department column name,
                    ' DeptIndex is built by a full scan of the reference, and the
                    ' department-by-department search runs directly on TEMP._GEOCODE1.
                    mCP = mDEPT
                    NbTrouves2 = 0
                    NbRejets2 = 0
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
            Select Case mJoint
                ' Commune has an empty branch here, so pass two does nothing for it and the
                ' function returns False.
                Case TypeJoin.Commune
                Case TypeJoin.CommuneCP
                    GeocodeFileByCommCP2(FICHIER_REJETS)
                    Return True
            End Select
        End If
    End Function

#Region "GEOCODE PAR ADRESSE"

    ''' <summary>
    ''' Reads the caller's file FicIN as it is, because this mode has no preparation step. It adds
    ''' LONGITUDE and LATITUDE if they are missing and asks the geocoder once per row. Found rows go
    ''' to TEMP._GEOOUT and the rest to TEMP._REJETS, both with the widened column layout.
    ''' </summary>
    Public Sub GeocodeFileByAdresse()
        Dim ia As Integer = -1, ili As Integer = -1, icp As Integer = -1, iad As Integer = -1, iv As Integer = -1
        Dim Mat() As String
        With New MyTable
            .Fichier = RenvoiFichier(FicIN)
            NObs = .N
            Dim TaOUT, TaREJ As MyTable
            Dim Taobs As MyVariables = .VariablesAttributs
            iv = Taobs.IndiceVariable(mCOMMUNE)
            icp = Taobs.IndiceVariable(mCP)
            ia = Taobs.IndiceVariable(mADRESSE)
            ' The coordinate columns are added only when absent, so a file that already has them
            ' keeps its layout and the values are overwritten.
            If Not Taobs.VariableExiste("LONGITUDE") Then
                Taobs.Add("LONGITUDE", MyVariable.TypeDeVariable.Numerique, "0.00", "")
            End If
            If Not Taobs.VariableExiste("LATITUDE") Then
                Taobs.Add("LATITUDE", MyVariable.TypeDeVariable.Numerique, "0.00", "")
            End If
            ili = Taobs.IndiceVariable("LONGITUDE")
            iad = Taobs.IndiceVariable("LATITUDE")
            TaOUT = New MyTable
            TaOUT.NouveauFichier = RenvoiFichier(FICHIER_OUT)
            TaOUT.InitTab(Taobs)
            TaREJ = New MyTable
            TaREJ.NouveauFichier = RenvoiFichier(FICHIER_REJETS)
            TaREJ.InitTab(Taobs)

            Dim GP As MyGeoPosition

            For i = 1 To .N
                Mat = .RecupLigneTexte(i)
                GP = ChercheLLByAdresse(Mat(iv), Mat(icp), Mat(ia))
                ' A row can be shorter than the layout once columns have been added. ReDim
                ' Preserve lengthens it, keeping the current values, so that ili and iad are valid
                ' indices.
                If Mat.Length < Taobs.Count Then ReDim Preserve Mat(Taobs.Count - 1)
                Mat(ili) = GP.Longitude.ToString
                Mat(iad) = GP.Latitude.ToString
                Taobs.SetValues(Mat)
                If GP.IsFound Then
                    NbTrouves += 1
                    TaOUT.RempliTab(Taobs, False)
                Else
                    NbRejets += 1
                    TaREJ.RempliTab(Taobs, False)
                End If
                ' The fraction done is (found + rejects) / NObs. For example, 30 rows of 120 gives
                ' 0.25, shown as "25.0 %" because the % format multiplies by 100. With an empty
                ' input the loop body never runs, so a zero NObs is never divided by.
                RaiseEvent Info(NbTrouves, NbRejets, (NbTrouves + NbRejets) / NObs)
                onAffichePanel(0, "Geocodés: " & NbTrouves.ToString & " ; Rejets: " & NbRejets.ToString)
                onAffichePanel(1, "Pct: " & Format((NbTrouves + NbRejets) / NObs, "0.0 %"))
                ' In demo access the loop stops on the first row past 5 % of the file, after that
                ' row has already been written. With 200 rows, i = 11 gives 0.055, so 11 rows are
                ' processed. FinAnticipee is raised before the message box blocks.
                If Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Demo Then
                    If (i / (.N)) > 0.05 Then
                        RaiseEvent FinAnticipee()
                        MsgBox("Votre vesion ne vous permet de géocoder que " & "5" & "% de l'échantillon.", MsgBoxStyle.Information, "Géocodage")
                        Exit For
                    End If
                End If
            Next
            TaOUT.RempliFin()
            TaREJ.RempliFin()

            .CloseTable()
            TaOUT.CloseTable()
            TaREJ.CloseTable()
            ' Hands the host a script on TEMP._REJETS that drops LONGITUDE and LATITUDE, so the
            ' reject table leaves without the coordinate columns; TEMP._REJETS_2 is deleted
            ' afterwards.
            Dim Tcompile As String
            Tcompile = "Tab TEMP._REJETS TEMP._REJETS_2 ;" & vbNewLine
            Tcompile = Tcompile & "  Ouvre TEMP._REJETS ;" & vbNewLine
            Tcompile = Tcompile & "  Drop LONGITUDE LATITUDE ;" & vbNewLine
            Tcompile = Tcompile & "FinTab ;" & vbNewLine
            onCompile(Tcompile, True, True)
            File.Delete(RenvoiFichier("TEMP._REJETS_2"))
        End With
    End Sub

    ''' <summary>
    ''' Normalises the town with FormatteCommune and turns a bare two-character department into a
    ''' postcode: "75" becomes "75000", and "2A" or "2B" become 20 and then "20000". The geocoder is
    ''' queried with town, address, country and that postcode. Its best candidate is returned
    ''' whether or not it was found, so callers test IsFound.
    ''' </summary>
    Private Function ChercheLLByAdresse(ByVal Commune As String, ByVal CP As String, ByVal Adresse As String) As MyGeoPosition
        Dim c As String = FormatteCommune(Commune)
        Dim GP As MyGeoPosition
        CP = CP.Replace(" ", "")
        If CP.Length = 2 Then
            If CP.ToUpper = "2A" Or CP.ToUpper = "2B" Then
                CP = 20
            End If
            CP = CP & "000"
        End If
        GEONET.ChercheLongLat(c, Adresse, mPAYS, CP, "")
        GP = GEONET.BestPosition
        Return GP
    End Function

#End Region

#Region "GEOCODE PAR CP et COMMUNE"

    ''' <summary>
    ''' Pass one for CommuneCP, merging the sorted TEMP._GEOCODE1 against the reference sorted on CP
    ''' and name. DeptIndex is cleared first because ChercheLLByCommCP refills it as the reference
    ''' cursor moves, and pass two reads it afterwards. Matches go to TEMP._GEOOUT with CODE_COMM
    ''' filled; misses go to TEMP._REJETS for pass two.
    ''' </summary>
    Public Sub GeocodeFileByCommCP()
        DeptIndex.Clear()
        Dim ic As Integer = -1, ili As Integer = -1, icp As Integer = -1, ila As Integer = -1, iv As Integer = -1
        Dim Mat() As String
        With New MyTable
            .Fichier = RenvoiFichier(FICHIER_IN)
            NObs = .N
            Dim TaOUT, TaREJ As MyTable
            Dim Taobs As MyVariables = .VariablesAttributs
            iv = Taobs.IndiceVariable(mCOMMUNE)
            icp = Taobs.IndiceVariable(mCP)
            If Not Taobs.VariableExiste("LONGITUDE") Then
                Taobs.Add("LONGITUDE", MyVariable.TypeDeVariable.Numerique, "0.00", "")
            End If
            If Not Taobs.VariableExiste("LATITUDE") Then
                Taobs.Add("LATITUDE", MyVariable.TypeDeVariable.Numerique, "0.00", "")
            End If
            If Not Taobs.VariableExiste("CODE_COMM") Then
                Taobs.Add("CODE_COMM", MyVariable.TypeDeVariable.Caractere, "", "", 5)
            End If
            ili = Taobs.IndiceVariable("LONGITUDE")
            ila = Taobs.IndiceVariable("LATITUDE")
            ic = Taobs.IndiceVariable("CODE_COMM")
            TaOUT = New MyTable
            TaOUT.NouveauFichier = RenvoiFichier(FICHIER_OUT)
            TaOUT.InitTab(Taobs)
            TaREJ = New MyTable
            TaREJ.NouveauFichier = RenvoiFichier(FICHIER_REJETS)
            TaREJ.InitTab(Taobs)

            Dim Pos As LL

            ' TaASS is opened once and stays open for the whole loop, so each lookup resumes where
            ' the previous one stopped.
            TaASS = New MyTable
            TaASS.Fichier = RenvoiFichier(FICHIER_ASSEMBLY)
            For i = 1 To .N
                Mat = .RecupLigneTexte(i)
                ' The raw commune and CP columns are passed in, and ChercheLLByCommCP normalises
                ' them itself before comparing.
                Pos = ChercheLLByCommCP(Mat(iv), Mat(icp))
                If Mat.Length < Taobs.Count Then ReDim Preserve Mat(Taobs.Count - 1)
                Mat(ili) = Pos.Longitude.ToString
                Mat(ila) = Pos.Latitude.ToString
                Mat(ic) = Pos.CodeCommune
                Taobs.SetValues(Mat)
                If Pos.IsFound Then
                    NbTrouves += 1
                    TaOUT.RempliTab(Taobs, False)
                Else
                    NbRejets += 1
                    TaREJ.RempliTab(Taobs, False)
                End If
                RaiseEvent Info(NbTrouves, NbRejets, (NbTrouves + NbRejets) / NObs)
                onAffichePanel(0, "Geocodés: " & NbTrouves.ToString & " ; Rejets: " & NbRejets.ToString)
                onAffichePanel(1, "Pct: " & Format((NbTrouves + NbRejets) / NObs, "0.0 %"))
                If Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Demo Then
                    If (i / (.N)) > 0.05 Then
                        RaiseEvent FinAnticipee()
                        MsgBox("Votre vesion ne vous permet de géocoder que " & "5" & "% de l'échantillon.", MsgBoxStyle.Information, "Géocodage")
                        Exit For
                    End If
                End If
            Next
            TaOUT.RempliFin()
            TaREJ.RempliFin()

            .CloseTable()
            TaOUT.CloseTable()
            TaREJ.CloseTable()
            TaASS.CloseTable()
            Dim Tcompile As String
            Tcompile = "Tab TEMP._REJETS TEMP._REJETS_2 ;" & vbNewLine
            Tcompile = Tcompile & "  Ouvre TEMP._REJETS ;" & vbNewLine
            Tcompile = Tcompile & "  Drop LONGITUDE LATITUDE ;" & vbNewLine
            Tcompile = Tcompile & "FinTab ;" & vbNewLine
            onCompile(Tcompile, True, True)
            File.Delete(RenvoiFichier("TEMP._REJETS_2"))
        End With
    End Sub

    ''' <summary>
    ''' Looser search, used for CommuneCP pass two on TEMP._REJETS and for CommuneDept on
    ''' TEMP._GEOCODE1. Each row is looked up among its department's communes, first by exact name
    ''' and then by name prefix. Results go to TEMP._GEOOUT2 and TEMP._REJETS2 and are folded back
    ''' at the end. The input must be ordered on the department column so each department's list is
    ''' built once; rows of TEMP._REJETS keep pass one's CP order.
    ''' </summary>
    Public Sub GeocodeFileByCommCP2(ByVal Fichier As String)
        Dim icm As Integer = -1, icp As Integer = -1, icc As Integer = -1, ili As Integer = -1, iv As Integer = -1
        Dim Mat() As String, icollone As Integer = -1
        With New MyTable
            .Fichier = RenvoiFichier(Fichier)
            Dim TaOUT, TaREJ As MyTable
            Dim Taobs As MyVariables = .VariablesAttributs
            ' The name comes from the normalised COMM_MAJ column written during preparation; the
            ' department comes from CP or DEPT depending on the mode.
            iv = Taobs.IndiceVariable("COMM_MAJ")
            icm = Taobs.IndiceVariable(mCOMMUNE)
            Select Case mJoint
                Case TypeJoin.CommuneCP ' CP ou commune
                    icollone = Taobs.IndiceVariable("CP")
                Case TypeJoin.CommuneDept ' DEPT
                    icollone = Taobs.IndiceVariable("DEPT")
            End Select
            If Not Taobs.VariableExiste("LONGITUDE") Then
                Taobs.Add("LONGITUDE", MyVariable.TypeDeVariable.Numerique, "0.00", "")
            End If
            If Not Taobs.VariableExiste("LATITUDE") Then
                Taobs.Add("LATITUDE", MyVariable.TypeDeVariable.Numerique, "0.00", "")
            End If
            If Not Taobs.VariableExiste("CODE_COMM") Then
                Taobs.Add("CODE_COMM", MyVariable.TypeDeVariable.Caractere, "", "", 5)
            End If
            ili = Taobs.IndiceVariable("LONGITUDE")
            icp = Taobs.IndiceVariable("LATITUDE")
            icc = Taobs.IndiceVariable("CODE_COMM")
            TaOUT = New MyTable
            TaOUT.NouveauFichier = RenvoiFichier(FICHIER_OUT2)
            TaOUT.InitTab(Taobs)
            TaREJ = New MyTable
            TaREJ.NouveauFichier = RenvoiFichier(FICHIER_REJETS2)
            TaREJ.InitTab(Taobs)

            Dim Pos As LL

            TaASS = New MyTable
            TaASS.Fichier = RenvoiFichier(FICHIER_ASSEMBLY)
            ' Cleared so the first row always builds its department's commune list.
            DeptCourant = ""
            For i = 1 To .N
                Mat = .RecupLigneTexte(i)
                Pos = ChercheLLByCommCP2(Mat(iv), Mat(icollone), Mat(icm))
                If Mat.Length < Taobs.Count Then ReDim Preserve Mat(Taobs.Count - 1)
                Mat(ili) = Pos.Longitude.ToString
                Mat(icp) = Pos.Latitude.ToString
                Mat(icc) = Pos.CodeCommune
                Taobs.SetValues(Mat)
                If Pos.IsFound Then
                    NbTrouves2 += 1
                    TaOUT.RempliTab(Taobs, False)
                Else
                    NbRejets2 += 1
                    TaREJ.RempliTab(Taobs, False)
                End If
                Select Case mJoint
                    Case TypeJoin.CommuneCP ' CP ou commune
                        ' For CommuneCP the counts cover both passes. Take 900 found and 100
                        ' rejected in pass one, then 40 retried rows of which 30 matched: Info
                        ' gets 930 found, 70 rejects and 0.4. The 70 is 100 - 30 and still
                        ' includes rows not yet retried. For CommuneDept only this pass counts.
                        RaiseEvent Info(NbTrouves + NbTrouves2, NbRejets - NbTrouves2, (NbTrouves2 + NbRejets2) / .N)
                    Case TypeJoin.Commune
                    Case TypeJoin.CommuneDept ' DEPT
                        RaiseEvent Info(NbTrouves2, NbRejets2, (NbTrouves2 + NbRejets2) / .N)
                    Case TypeJoin.Adresse
                End Select
                onAffichePanel(0, "Geocodés: " & (NbTrouves + NbTrouves2).ToString & " ; Rejets: " & If(mJoint = TypeJoin.CommuneDept, NbRejets2, NbRejets - NbTrouves2).ToString)
                onAffichePanel(1, "Pct: " & Format((NbTrouves2 + NbRejets2) / .N, "0.0 %"))
            Next
            TaOUT.RempliFin()
            TaREJ.RempliFin()
            Select Case mJoint
                Case TypeJoin.CommuneCP ' CP ou commune
                    ' Final report at 100 %; for CommuneCP the reject count is now exactly the
                    ' rows left unmatched after both passes.
                    RaiseEvent Info(NbTrouves + NbTrouves2, NbRejets2, 1)
                Case TypeJoin.Commune
                Case TypeJoin.CommuneDept ' DEPT
                    RaiseEvent Info(NbTrouves2, NbRejets2, 1)
                Case TypeJoin.Adresse
            End Select
            ' Folds this pass into the pass-one total so NbTrouves covers the whole run.
            NbTrouves += NbTrouves2

            .CloseTable()
            TaOUT.CloseTable()
            TaREJ.CloseTable()
            TaASS.CloseTable()
            ' TEMP._REJETS2 overwrites TEMP._REJETS, so the reject table holds only rows that
            ' failed every attempt.
            File.Copy(RenvoiFichier(FICHIER_REJETS2), RenvoiFichier(FICHIER_REJETS), True)
            File.Delete(RenvoiFichier(FICHIER_REJETS2))
            Dim Tcompile As String
            ' For CommuneCP the host gets a script pairing TEMP._GEOOUT with TEMP._GEOOUT2, the
            ' same Tab/Ouvre form pass one uses with the rejects. CommuneDept has no pass-one
            ' output, so TEMP._GEOOUT2 simply becomes TEMP._GEOOUT.
            Select Case mJoint
                Case TypeJoin.CommuneCP
                    Tcompile = "Tab TEMP._GEOOUT ;" & vbNewLine
                    Tcompile = Tcompile & "  Ouvre TEMP._GEOOUT TEMP._GEOOUT2 ;" & vbNewLine
                    Tcompile = Tcompile & "FinTab ;" & vbNewLine
                    onCompile(Tcompile, True, True)
                Case TypeJoin.CommuneDept
                    File.Copy(RenvoiFichier(FICHIER_OUT2), RenvoiFichier(FICHIER_OUT), True)
                    File.Delete(RenvoiFichier(FICHIER_OUT2))
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Scans the whole reference once in CP order and records, for each two-character CP prefix,
    ''' the cursor position reported right after its first row is read; ChercheLLByCommCP uses the
    ''' same rule. CommuneDept needs this because no exact merge has run to fill DeptIndex. Rows
    ''' with an empty CP are skipped, so they never create an entry.
    ''' </summary>
    Private Sub CreeListeDeuxiemePassage()
        TaASS = New MyTable
        TaASS.Fichier = RenvoiFichier(FICHIER_ASSEMBLY)
        If Not TaASS Is Nothing Then
            Dim Ta4 As String, Mat() As String
            With TaASS.VariablesAttributs
                ' Row 1 is read by number to place the cursor; the loop then reads on sequentially
                ' until the cursor reaches N.
                Mat = TaASS.RecupLigneTexte(1)
                If Mat(iCPAss) <> "" Then
                    Ta4 = Mat(iCPAss).Substring(0, 2)
                    If Not DeptIndex.Contains(Ta4) Then
                        DeptIndex.Add(Ta4, TaASS.GetCurseurPosition())
                    End If
                End If
                Do While TaASS.GetCurseurPosition < TaASS.N
                    Mat = TaASS.RecupLigneTexte()
                    If Mat(iCPAss) <> "" Then
                        Ta4 = Mat(iCPAss).Substring(0, 2)
                        If Not DeptIndex.Contains(Ta4) Then
                            DeptIndex.Add(Ta4, TaASS.GetCurseurPosition())
                        End If
                    End If
                Loop
            End With
            TaASS.CloseTable()
        End If
    End Sub

    ''' <summary>
    ''' Moves the shared reference cursor forward until its (CP, name) key is no longer below the
    ''' wanted key, then reports a hit only when both parts are equal. The cursor stays on the row
    ''' where it stopped, so the next key, equal or larger, starts there and duplicate input keys
    ''' match the same row. Input and reference must be sorted on the same key: after (75001,
    ''' PARIS), a later (69001, LYON) finds nothing because the cursor never moves back.
    ''' </summary>
    Private Function ChercheLLByCommCP(ByVal Commune As String, ByVal CP As String) As LL
        Dim Res As New LL, c As String, W As String, Ttest As Boolean, V As Boolean
        c = FormatteCommune(Commune)
        CP = CP.Replace(" ", "")
        ' A two-character CP is read as a department: "2a" or "2B" become 20, then "000" is
        ' appended, so "2A" yields "20000" and "13" yields "13000".
        If CP.Length = 2 Then
            If CP.ToUpper = "2A" Or CP.ToUpper = "2B" Then
                CP = 20
            End If
            CP = CP & "000"
        End If
        ' A non-numeric code returns a default LL, which is a miss. A numeric one is padded to
        ' five digits, so "1000" becomes "01000".
        If Not IsNumeric(CP) Then Return Res
        CP = Format(CInt(CP), "00000")
        ' Records the department for pass two, which tries rows with no department against every
        ' entry of ListeDept.
        If Not ListeDept.Contains(CP.Substring(0, 2)) Then ListeDept.Add(CP.Substring(0, 2))
        Dim Mat() As String
        With TaASS.VariablesAttributs
            ' A cursor at or before row 1 means the table was just opened, so row 1 is read.
            ' Otherwise the current row is read again rather than the next, because the previous
            ' call stopped on a row it had not passed.
            If TaASS.GetCurseurPosition <= 1 Or TaASS.GetCurseurPosition = 1 Then
                Mat = TaASS.RecupLigneTexte(1)
            Else
                Mat = TaASS.RecupLigneTexte(TaASS.GetCurseurPosition)
            End If
            ' Rows with an empty CP compare below any code and are stepped over. While stepping,
            ' the first position of each department is stored in DeptIndex. Reaching the last row
            ' without passing the key returns a miss.
            Do While Mat(iCPAss) < CP Or (Mat(iCPAss) = CP And Mat(iCommAss) < c)
                If Mat(iCPAss) = "" Then
                    If TaASS.GetCurseurPosition < TaASS.N Then
                        Mat = TaASS.RecupLigneTexte
                    Else
                        Return Res
                    End If
                Else
                    W = Mat(iCPAss).Substring(0, 2)
                    If Not DeptIndex.Contains(W) Then
                        DeptIndex.Add(W, TaASS.GetCurseurPosition)
                    End If
                    If TaASS.GetCurseurPosition < TaASS.N Then
                        Mat = TaASS.RecupLigneTexte
                    Else
                        Return Res
                    End If
                End If
            Loop
            ' The row the loop stopped on may open a new department, so it is indexed as well.
            If Mat(iCPAss) <> "" Then
                W = Mat(iCPAss).Substring(0, 2)
                If Not DeptIndex.Contains(W) Then
                    DeptIndex.Add(W, TaASS.GetCurseurPosition)
                End If
            End If
            V = (Mat(iCPAss) = CP)
            Ttest = (Mat(iCommAss) = c)
            If V And Ttest Then
                .SetValues(Mat)
                Res.Longitude = .Variable("LONGITUDE").GetDouble
                Res.Latitude = .Variable("LATITUDE").GetDouble
                Res.CodeCommune = .Variable("CODE_COMM").Valeur
                Res.IsFound = True
                Return Res
            Else
                ' Near miss: HasCP means the postcode exists with another name at this point, and
                ' HasCommune means the name matches under a different CP. The callers shown use
                ' only IsFound.
                If V Then
                    Res.HasCP = True
                ElseIf Ttest Then
                    Res.HasCommune = True
                End If
            End If
        End With
        Res.IsFound = False
        Return Res
    End Function

    ''' <summary>
    ''' C is the normalised name and CP holds the CP or DEPT value, of which only the first two
    ''' characters count. Within a department, the whole list is searched for an exact match before
    ''' any prefix match through IsCommuneSemblable. That order lets "BOURG EN BRESSE" find its own
    ''' row rather than an earlier "BOURG", which the prefix test would also accept.
    ''' </summary>
    Private Function ChercheLLByCommCP2(ByVal C As String, ByVal CP As String, ByVal C_Normal As String) As LL
        Dim Res As New LL

        ' With fewer than two characters there is no department to use, so every department seen
        ' in pass one is tried in turn, each loading its own commune list.
        If CP.Length < 2 Then
            For j = 0 To ListeDept.Count - 1
                Dim Ta4 As String = ListeDept(j)
                If DeptCourant <> Ta4 Then
                    CreelisteCommuneDept(Ta4)
                    DeptCourant = Ta4
                End If
                Dim ineti As Integer = -1
                If DeptIndex.Contains(Ta4) Then
                    ineti = CInt(DeptIndex(Ta4))
                End If
                If ineti > -1 Then
                    Dim Mat() As String
                    With TaASS.VariablesAttributs
                        For i = 0 To ListeCommunesDept.Count - 1
                            If ListeCommunesDept(i) = C Then
                                ' The list was filled from consecutive reference rows starting at
                                ' the department's stored position, so entry i is row ineti + i.
                                Mat = TaASS.RecupLigneTexte(ineti + i)
                                .SetValues(Mat)
                                Res.Longitude = .Variable("LONGITUDE").GetDouble
                                Res.Latitude = .Variable("LATITUDE").GetDouble
                                Res.CodeCommune = .Variable("CODE_COMM").Valeur
                                Res.IsFound = True
                                Return Res
                            End If
                        Next
                        For i = 0 To ListeCommunesDept.Count - 1
                            If IsCommuneSemblable(ListeCommunesDept(i), C) Then
                                Mat = TaASS.RecupLigneTexte(ineti + i)
                                .SetValues(Mat)
                                Res.Longitude = .Variable("LONGITUDE").GetDouble
                                Res.Latitude = .Variable("LATITUDE").GetDouble
                                Res.CodeCommune = .Variable("CODE_COMM").Valeur
                                Res.IsFound = True
                                Return Res
                            End If
                        Next
                    End With
                End If
            Next
            ' With no reference match, GEONET.BestPosition is read as the geocoder currently holds
            ' it, since this function sends no query of its own. A found position is accepted
            ' without a commune code.
            Dim LL1 As MyGeoPosition = GEONET.BestPosition
            If LL1.IsFound Then
                Res.IsFound = True
                Res.Longitude = LL1.Longitude
                Res.Latitude = LL1.Latitude
                Res.CodeCommune = ""
                Return Res
            End If
            Res.IsFound = False
            Return Res
        End If
        ' Only the first two characters give the department, so CP "69003" and DEPT "69" both give
        ' "69". With input sorted on this column, the list is rebuilt once per department.
        Dim Ta As String = CP.Substring(0, 2)
        If DeptCourant <> Ta Then
            CreelisteCommuneDept(Ta)
            DeptCourant = Ta
        End If
        ' A department missing from DeptIndex leaves inet at -1. The row is then a miss with zero
        ' coordinates, and the geocoder fallback is never reached.
        Dim inet As Integer = -1
        If DeptIndex.Contains(Ta) Then
            inet = CInt(DeptIndex(Ta))
        End If
        If inet > -1 Then
            Dim Mat() As String
            With TaASS.VariablesAttributs
                For i = 0 To ListeCommunesDept.Count - 1
                    If ListeCommunesDept(i) = C Then
                        Mat = TaASS.RecupLigneTexte(inet + i)
                        .SetValues(Mat)
                        Res.Longitude = .Variable("LONGITUDE").GetDouble
                        Res.Latitude = .Variable("LATITUDE").GetDouble
                        Res.CodeCommune = .Variable("CODE_COMM").Valeur
                        Res.IsFound = True
                        Return Res
                    End If
                Next
                For i = 0 To ListeCommunesDept.Count - 1
                    If IsCommuneSemblable(ListeCommunesDept(i), C) Then
                        Mat = TaASS.RecupLigneTexte(inet + i)
                        .SetValues(Mat)
                        Res.Longitude = .Variable("LONGITUDE").GetDouble
                        Res.Latitude = .Variable("LATITUDE").GetDouble
                        Res.CodeCommune = .Variable("CODE_COMM").Valeur
                        Res.IsFound = True
                        Return Res
                    End If
                Next
            End With
            Dim LL1 As MyGeoPosition = GEONET.BestPosition
            If LL1.IsFound Then
                Res.IsFound = True
                Res.Longitude = LL1.Longitude
                Res.Latitude = LL1.Latitude
                Res.CodeCommune = ""
                Return Res
            End If
            Res.IsFound = False
        End If
        Return Res
    End Function

#End Region

#Region "GEOCODE PAR CODE_COMM"

    ''' <summary>
    ''' Pass one for CodeCommune, with the same loop as the other joins but keyed on the five-digit
    ''' commune code; both input and reference were sorted on CODE_COMM. Matches carry the
    ''' reference's CODE_COMM, and misses go to TEMP._REJETS.
    ''' </summary>
    Public Sub GeocodeFileByCodeComm()
        Dim ic As Integer = -1, ili As Integer = -1, icp As Integer = -1, icc As Integer = -1
        Dim Mat() As String
        Dim Taobs As MyVariables
        With New MyTable
            .Fichier = RenvoiFichier(FICHIER_IN)
            Dim TaOUT, TaREJ As MyTable
            Taobs = .VariablesAttributs
            icc = Taobs.IndiceVariable(mCODECOMMUNE)
            NObs = .N
            If Not Taobs.VariableExiste("LONGITUDE") Then
                Taobs.Add("LONGITUDE", MyVariable.TypeDeVariable.Numerique, "0.00", "")
            End If
            If Not Taobs.VariableExiste("LATITUDE") Then
                Taobs.Add("LATITUDE", MyVariable.TypeDeVariable.Numerique, "0.00", "")
            End If
            If Not Taobs.VariableExiste("CODE_COMM") Then
                Taobs.Add("CODE_COMM", MyVariable.TypeDeVariable.Caractere, "", "", 5)
            End If
            ili = Taobs.IndiceVariable("LONGITUDE")
            icp = Taobs.IndiceVariable("LATITUDE")
            ic = Taobs.IndiceVariable("CODE_COMM")
            TaOUT = New MyTable
            TaOUT.NouveauFichier = RenvoiFichier(FICHIER_OUT)
            TaOUT.InitTab(Taobs)
            TaREJ = New MyTable
            TaREJ.NouveauFichier = RenvoiFichier(FICHIER_REJETS)
            TaREJ.InitTab(Taobs)

            Dim Pos As LL

            TaASS = New MyTable
            TaASS.Fichier = RenvoiFichier(FICHIER_ASSEMBLY) ' pour avoir COMM_MAJ et CODE_COMM
            For i = 1 To .N
                Mat = .RecupLigneTexte(i)
                Pos = ChercheLLByCodeComm(Mat(icc))
                If Mat.Length < Taobs.Count Then ReDim Preserve Mat(Taobs.Count - 1)
                Mat(ili) = Pos.Longitude.ToString
                Mat(icp) = Pos.Latitude.ToString
                Mat(ic) = Pos.CodeCommune
                Taobs.SetValues(Mat)
                If Pos.IsFound Then
                    NbTrouves += 1
                    TaOUT.RempliTab(Taobs, False)
                Else
                    NbRejets += 1
                    TaREJ.RempliTab(Taobs, False)
                End If
                RaiseEvent Info(NbTrouves, NbRejets, (NbTrouves + NbRejets) / NObs)
                onAffichePanel(0, "Geocodés: " & NbTrouves.ToString & " ; Rejets: " & NbRejets.ToString)
                onAffichePanel(1, "Pct: " & Format((NbTrouves + NbRejets) / NObs, "0.0 %"))
                If Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Demo Then
                    If (i / (.N)) > 0.05 Then
                        RaiseEvent FinAnticipee()
                        MsgBox("Votre vesion ne vous permet de géocoder que " & "5" & "% de l'échantillon.", MsgBoxStyle.Information, "Géocodage")
                        Exit For
                    End If
                End If
            Next
            TaOUT.RempliFin()
            TaREJ.RempliFin()

            .CloseTable()
            TaOUT.CloseTable()
            TaREJ.CloseTable()
            TaASS.CloseTable()
            ' This Tab/Ouvre form names TEMP._REJETS together with TEMP._REJETS_2 without dropping
            ' the coordinate columns; TEMP._REJETS_2 is deleted once the host has run it.
            Dim Tcompile As String
            Tcompile = "Tab TEMP._REJETS ;" & vbNewLine
            Tcompile = Tcompile & "  Ouvre TEMP._REJETS TEMP._REJETS_2 ;" & vbNewLine
            Tcompile = Tcompile & "FinTab ;" & vbNewLine
            onCompile(Tcompile, True, True)
            File.Delete(RenvoiFichier("TEMP._REJETS_2"))
        End With
    End Sub

    ''' <summary>
    ''' Pads a numeric code to five digits ("1004" becomes "01004") and moves the shared cursor
    ''' forward while the reference code is smaller, stopping on the first row not below it; a hit
    ''' needs exact equality. A code containing letters, such as 2A004, fails IsNumeric and is a
    ''' miss at once. The cursor stays in place for the next, larger code.
    ''' </summary>
    Private Function ChercheLLByCodeComm(ByVal Commune As String) As LL
        Dim Res As New LL, c As String, Ttest As Boolean
        If Not IsNumeric(Commune) Then Return Res
        c = Format(CInt(Commune), "00000")
        Dim Mat() As String
        With TaASS.VariablesAttributs
            If TaASS.GetCurseurPosition <= 1 Or TaASS.GetCurseurPosition = 1 Then
                Mat = TaASS.RecupLigneTexte(1)
            Else
                Mat = TaASS.RecupLigneTexte(TaASS.GetCurseurPosition)
            End If
            Do While Mat(iCodeCommAss) < c
                If TaASS.GetCurseurPosition < TaASS.N Then
                    Mat = TaASS.RecupLigneTexte
                Else
                    Return Res
                End If
            Loop
            Ttest = (Mat(iCodeCommAss) = c)
            If Ttest Then
                .SetValues(Mat)
                Res.Longitude = .Variable("LONGITUDE").GetDouble
                Res.Latitude = .Variable("LATITUDE").GetDouble
                Res.CodeCommune = .Variable("CODE_COMM").Valeur
                Res.IsFound = True
                Return Res
            Else
                Res.IsFound = False
            End If
        End With
        Return Res
    End Function

#End Region

#Region "GEOCODE PAR COMMUNE"

    ''' <summary>
    ''' Pass one for Commune, merging on the normalised name alone. Acceptance here is looser than
    ''' in the other joins, as ChercheLLByComm shows.
    ''' </summary>
    Public Sub GeocodeFileByComm()
        Dim ic As Integer = -1, ili As Integer = -1, icp As Integer = -1, icc As Integer = -1
        Dim Mat() As String
        Dim Taobs As MyVariables
        With New MyTable
            .Fichier = RenvoiFichier(FICHIER_IN)
            NObs = .N
            Dim TaOUT, TaREJ As MyTable
            Taobs = .VariablesAttributs
            icc = Taobs.IndiceVariable(mCOMMUNE)
            If Not Taobs.VariableExiste("LONGITUDE") Then
                Taobs.Add("LONGITUDE", MyVariable.TypeDeVariable.Numerique, "0.00", "")
            End If
            If Not Taobs.VariableExiste("LATITUDE") Then
                Taobs.Add("LATITUDE", MyVariable.TypeDeVariable.Numerique, "0.00", "")
            End If
            If Not Taobs.VariableExiste("CODE_COMM") Then
                Taobs.Add("CODE_COMM", MyVariable.TypeDeVariable.Caractere, "", "", 5)
            End If
            ili = Taobs.IndiceVariable("LONGITUDE")
            icp = Taobs.IndiceVariable("LATITUDE")
            ic = Taobs.IndiceVariable("CODE_COMM")
            TaOUT = New MyTable
            TaOUT.NouveauFichier = RenvoiFichier(FICHIER_OUT)
            TaOUT.InitTab(Taobs)
            TaREJ = New MyTable
            TaREJ.NouveauFichier = RenvoiFichier(FICHIER_REJETS)
            TaREJ.InitTab(Taobs)

            Dim Pos As LL

            TaASS = New MyTable
            TaASS.Fichier = RenvoiFichier(FICHIER_ASSEMBLY)
            For i = 1 To .N
                Mat = .RecupLigneTexte(i)
                Pos = ChercheLLByComm(Mat(icc))
                If Mat.Length < Taobs.Count Then ReDim Preserve Mat(Taobs.Count - 1)
                Mat(ili) = Pos.Longitude.ToString
                Mat(icp) = Pos.Latitude.ToString
                Mat(ic) = Pos.CodeCommune
                Taobs.SetValues(Mat)
                If Pos.IsFound Then
                    NbTrouves += 1
                    TaOUT.RempliTab(Taobs, False)
                Else
                    NbRejets += 1
                    TaREJ.RempliTab(Taobs, False)
                End If
                RaiseEvent Info(NbTrouves, NbRejets, (NbTrouves + NbRejets) / NObs)
                onAffichePanel(0, "Geocodés: " & NbTrouves.ToString & " ; Rejets: " & NbRejets.ToString)
                onAffichePanel(1, "Pct: " & Format((NbTrouves + NbRejets) / NObs, "0.0 %"))
                If Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Demo Then
                    If (i / (.N)) > 0.05 Then
                        RaiseEvent FinAnticipee()
                        MsgBox("Votre vesion ne vous permet de géocoder que " & "5" & "% de l'échantillon.", MsgBoxStyle.Information, "Géocodage")
                        Exit For
                    End If
                End If
            Next
            TaOUT.RempliFin()
            TaREJ.RempliFin()

            .CloseTable()
            TaOUT.CloseTable()
            TaREJ.CloseTable()
            TaASS.CloseTable()
            Dim Tcompile As String
            Tcompile = "Tab TEMP._REJETS ;" & vbNewLine
            Tcompile = Tcompile & "  Ouvre TEMP._REJETS TEMP._REJETS_2 ;" & vbNewLine
            Tcompile = Tcompile & "FinTab ;" & vbNewLine
            onCompile(Tcompile, True, True)
            File.Delete(RenvoiFichier("TEMP._REJETS_2"))
        End With
    End Sub

    ''' <summary>
    ''' Moves the cursor to the first reference name not below C, then accepts that row if
    ''' IsCommuneSemblable holds. A prefix relation therefore counts: input "BOURG" stopping on
    ''' "BOURG EN BRESSE" is a hit. Otherwise the geocoder's current BestPosition is used, without a
    ''' commune code. The row is not consumed, so later names compare from it.
    ''' </summary>
    Private Function ChercheLLByComm(ByVal C As String) As LL
        Dim Ttest As Boolean
        Dim Res As New LL
        C = FormatteCommune(C)
        Dim Mat() As String
        With TaASS.VariablesAttributs
            If TaASS.GetCurseurPosition <= 1 Or TaASS.GetCurseurPosition = 1 Then
                Mat = TaASS.RecupLigneTexte(1)
            Else
                Mat = TaASS.RecupLigneTexte(TaASS.GetCurseurPosition)
            End If
            Do While Mat(iCommAss) < C
                If TaASS.GetCurseurPosition < TaASS.N Then
                    Mat = TaASS.RecupLigneTexte
                Else
                    Return Res
                End If
            Loop
            Ttest = IsCommuneSemblable(Mat(iCommAss), C)
            If Ttest Then
                .SetValues(Mat)
                Res.Longitude = .Variable("LONGITUDE").GetDouble
                Res.Latitude = .Variable("LATITUDE").GetDouble
                Res.CodeCommune = .Variable("CODE_COMM").Valeur
                Res.IsFound = True
            Else
                Dim LL1 As MyGeoPosition = GEONET.BestPosition
                If LL1.IsFound Then
                    Res.IsFound = True
                    Res.Longitude = LL1.Longitude
                    Res.Latitude = LL1.Latitude
                    Res.CodeCommune = ""
                Else
                    Res.IsFound = False
                End If

            End If
        End With
        Return Res
    End Function

#End Region

    ''' <summary>
    ''' Fills ListeCommunesDept with the names of consecutive reference rows, starting at the
    ''' department's stored position, so entry i matches row start + i. Reading goes on while the
    ''' current row's CP prefix equals Dept and stops at the last row. An unknown department leaves
    ''' the list empty.
    ''' </summary>
    Private Sub CreelisteCommuneDept(ByVal Dept As String)
        ListeCommunesDept.Clear()
        Dim inet As Integer = -1
        If DeptIndex.Contains(Dept) Then
            inet = CInt(DeptIndex(Dept))
        End If
        If inet > -1 Then
            Dim Mat() As String
            With TaASS.VariablesAttributs
                Mat = TaASS.RecupLigneTexte(inet)
                ListeCommunesDept.Add(Mat(iCommAss))
                Do While Mat(iCPAss).Substring(0, 2) = Dept
                    If TaASS.GetCurseurPosition >= TaASS.N Then
                        Exit Do
                    End If
                    Mat = TaASS.RecupLigneTexte()
                    ListeCommunesDept.Add(Mat(iCommAss))
                Loop
            End With
        End If
    End Sub

#Region "TOOLS"

    ''' <summary>
    ''' True when the reference name C1 starts with C2, or when, with spaces removed, either name
    ''' starts with the other. "SAINT ETIENNE" and "SAINTETIENNE" match by the second test, and "LE
    ''' MANS" against "LE MANS CEDEX" by the third. An empty C2 never matches.
    ''' </summary>
    Private Function IsCommuneSemblable(ByVal C1 As String, ByVal C2 As String) As Boolean
        If C2 = "" Then Return False
        If C1.StartsWith(C2) Then Return True
        If C1.Replace(" ", "").StartsWith(C2.Replace(" ", "")) Then Return True
        If C2.Replace(" ", "").StartsWith(C1.Replace(" ", "")) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Builds the join key for a town name. The name is padded with a space at each end so word
    ''' replacements such as " st " also reach the first and last word. It is then lowercased,
    ''' separators become spaces, abbreviations are expanded, common accents folded, a bracketed
    ''' article moved to the front, spaces collapsed, and the result uppercased and trimmed.
    ''' "Rochelle (La)" becomes " rochelle (la) ", loses the suffix, gains "la " in front and ends
    ''' as "LA ROCHELLE".
    ''' </summary>
    Private Function FormatteCommune(ByVal Commune As String) As String
        Dim c As String
        c = " " & Commune & " "
        c = c.ToLower
        c = c.Replace("-", " ")
        ' The apostrophe becomes a space, which is why the article patterns below are written "(l
        ' )": an input "(L')" arrives there as "(l )".
        c = c.Replace("'", " ")
        c = c.Replace("`", " ")
        c = c.Replace("/", " sur ")
        c = c.Replace(" ss ", " sous ")
        ' Applied twice because adjacent abbreviations share a space. In " st st " the first
        ' Replace uses up the middle space, so only the second call reaches the other "st".
        c = c.Replace(" st ", " saint ")
        c = c.Replace(" st ", " saint ")
        c = c.Replace("â", "a")
        c = c.Replace("à", "a")
        c = c.Replace("ä", "a")
        c = c.Replace("ç", "c")
        c = c.Replace("é", "e")
        c = c.Replace("è", "e")
        c = c.Replace("ê", "e")
        c = c.Replace("ë", "e")
        c = c.Replace("ï", "i")
        c = c.Replace("î", "i")
        c = c.Replace("ô", "o")
        c = c.Replace("ö", "o")
        c = c.Replace("ù", "u")
        c = c.Replace("û", "u")
        c = c.Replace("ü", "u")
        If c.EndsWith(" (l ) ") Then
            c = c.Replace(" (l ) ", "")
            c = "l " & c
        End If
        If c.EndsWith(" (le) ") Then
            c = c.Replace(" (le) ", "")
            c = "le " & c
        End If
        If c.EndsWith(" (la) ") Then
            c = c.Replace(" (la) ", "")
            c = "la " & c
        End If
        If c.EndsWith(" (les) ") Then
            c = c.Replace(" (les) ", "")
            c = "les " & c
        End If

        ' A leading bracketed article keeps its place but loses its brackets; any bracketed
        ' article still left anywhere is then removed.
        If c.StartsWith(" (le) ") Then
            c = c.Replace(" (le) ", "le ")
        End If
        If c.StartsWith(" (l ) ") Then
            c = c.Replace(" (l ) ", "l ")
        End If
        If c.StartsWith(" (la) ") Then
            c = c.Replace(" (la) ", "la ")
        End If
        If c.StartsWith(" (les) ") Then
            c = c.Replace(" (les) ", "les ")
        End If
        c = c.Replace("(le)", "")
        c = c.Replace("(l )", "")
        c = c.Replace("(la)", "")
        c = c.Replace("(les)", "")

        ' Collapses the runs of spaces left by the replacements; the end padding is then removed
        ' by Trim.
        While c.IndexOf("  ") > 0
            c = c.Replace("  ", " ")
        End While
        c = c.ToUpper.Trim()
        Return c
    End Function

    ''' <summary>
    ''' Removes spaces and pads a numeric value to five digits, so "1 000" gives "01000". Anything
    ''' non-numeric gives "", which the preparation steps send to the rejects. Also used for commune
    ''' codes.
    ''' </summary>
    Private Shared Function FormatteCodePostal(ByVal CP As String) As String
        CP = CP.Replace(" ", "")
        If Not IsNumeric(CP) Then Return ""
        CP = Format(CInt(CP), "00000")
        Return CP
    End Function

    ''' <summary>
    ''' Numeric values are padded to two digits ("7" gives "07"), and a two-character code such as
    ''' "2B" is kept. Shorter text gives "", and longer non-numeric text keeps its first two
    ''' characters ("CORSE" gives "CO").
    ''' </summary>
    Private Shared Function FormatteDEPT(ByVal Dept As String) As String
        Dept = Dept.Replace(" ", "")
        If IsNumeric(Dept) Then
            Return Format(CInt(Dept), "00")
        ElseIf Dept.Length = 2 Then
            Return Dept
        ElseIf Dept.Length < 2 Then
            Return ""
        Else
            Return Dept.Substring(0, 2)
        End If
    End Function

#End Region

#Region "TRI"

    ''' <summary>
    ''' Reads the reference column indices, copies the embedded resource byte for byte into
    ''' TEMP._GEOCODE2, then asks the host to sort that copy on the key that matches mJoint.
    ''' </summary>
    Private Sub TriFileAssembly()
        Dim AssFile As String = ""
        Dim ClefTri, Tcompile As String
        Select Case mPAYS
            Case "FRANCE"
                AssFile = ASS_FILE_FRANCE
            Case "BELGIQUE"
                AssFile = ASS_FILE_BELGIQUE
            Case "SUISSE"
                AssFile = ASS_FILE_FRANCE
        End Select

        RaiseEvent DebutTri()
        ' Extrait du fichier assembly les villes
        Dim rS As Stream, rBR As BinaryWriter, rFS As FileStream, Buf() As Byte, i As Integer
        With New MyTable
            ' Opening the resource as a table here serves only to read its column indices into
            ' iCommAss, iCPAss and iCodeCommAss.
            .FichierAssembly(AssFile) = System.Reflection.Assembly.GetExecutingAssembly
            Dim Vars As MyVariables = .VariablesAttributs
            iCommAss = Vars.IndiceVariable("COMM_MAJ")
            iCPAss = Vars.IndiceVariable("CP")
            iCodeCommAss = Vars.IndiceVariable("CODE_COMM")
        End With
        rS = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(AssFile)
        rFS = New FileStream(RenvoiFichier(FICHIER_ASSEMBLY), FileMode.Create, FileAccess.Write, FileShare.None)
        rBR = New BinaryWriter(rFS, Encoding.GetEncoding("iso-8859-1"))
        ReDim Buf(31999)
        ' Copies in 32000-byte blocks and then the remainder; a 70000-byte resource gives two full
        ' blocks and a final 6000-byte one. The encoding given to BinaryWriter does not affect
        ' these byte-array writes.
        For i = 1 To Int(rS.Length / 32000)
            rS.Read(Buf, 0, 32000)
            rBR.Write(Buf)
        Next
        ReDim Buf(rS.Length - Int(rS.Length / 32000) * 32000 - 1)
        rS.Read(Buf, 0, rS.Length - Int(rS.Length / 32000) * 32000)
        rBR.Write(Buf)
        rBR.Close()
        rFS.Close()
        rS.Close()

        ' Trie du fichier Assembly
        ClefTri = ""
        ' The reference key must line up with the one PrepareFichierPourJointure uses for
        ' TEMP._GEOCODE1, because the lookups only move forward. CommuneDept sorts the input on
        ' DEPT and the reference on CP; both begin with the department.
        Select Case mJoint
            Case TypeJoin.CodeCommune
                ClefTri = "CODE_COMM"
            Case TypeJoin.Commune
                ClefTri = "COMM_MAJ"
            Case TypeJoin.CommuneCP
                ClefTri = "CP COMM_MAJ"
            Case TypeJoin.CommuneDept
                ClefTri = "CP COMM_MAJ"
        End Select
        Tcompile = ""
        Tcompile = Tcompile & "Proc TRI ;" & vbNewLine
        Tcompile = Tcompile & "  Table TEMP._GEOCODE2 ;" & vbNewLine
        Tcompile = Tcompile & "  By " & ClefTri & " ;" & vbNewLine
        Tcompile = Tcompile & "Finproc ;" & vbNewLine
        onCompile(Tcompile, True, True)

        RaiseEvent FinTri()
    End Sub

    ''' <summary>
    ''' Writes a normalised copy of FicIN to TEMP._GEOCODE1 with the mode's key columns, sends rows
    ''' with an empty key to TEMP._REJETS_2, then has TEMP._GEOCODE1 sorted on that key.
    ''' </summary>
    Private Sub PrepareFichierPourJointure()
        Dim ClefTri As String
        Dim Tcompile As String
        RaiseEvent DebutTri2()

        ClefTri = ""
        Select Case mJoint
            Case TypeJoin.CommuneCP
                PrepareFichierPourJointureCOMMCP()
                ClefTri = "CP COMM_MAJ"
            Case TypeJoin.Commune
                PrepareFichierPourJointureCOMMUNE()
                ClefTri = "COMM_MAJ"
            Case TypeJoin.CodeCommune
                PrepareFichierPourJointureCODECOMMUNE()
                ClefTri = "CODE_COMM"
            Case TypeJoin.CommuneDept
                PrepareFichierPourJointureCOMMDEPT()
                ClefTri = "DEPT COMM_MAJ"
        End Select

        ' Tri du fichier de commune
        Tcompile = "Proc TRI ;" & vbNewLine
        Tcompile = Tcompile & "  Table TEMP._GEOCODE1 ;" & vbNewLine
        Tcompile = Tcompile & "  By " & ClefTri & " ;" & vbNewLine
        Tcompile = Tcompile & "Finproc ;" & vbNewLine
        onCompile(Tcompile, True, True)

        RaiseEvent FinTri2()
    End Sub

    ''' <summary>
    ''' Adds or resizes COMM_MAJ and a five-character text CP, fills them with FormatteCommune and
    ''' FormatteCodePostal, and splits the rows. Rows with both keys go to TEMP._GEOCODE1; any other
    ''' row goes to TEMP._REJETS_2.
    ''' </summary>
    Private Sub PrepareFichierPourJointureCOMMCP()
        ' Enlève les blancs et caractères spéciaux (accent, -, ')
        ' Convertis majuscules, minuscules
        Dim icom As Integer = -1, iCommunebis As Integer, icp As Integer = -1, icpbis As Integer

        With New MyTable
            .Fichier = FicIN
            Dim TaOUT, TaREJ As MyTable
            Dim Taobs As MyVariables = .VariablesAttributs
            icom = Taobs.IndiceVariable(mCOMMUNE)
            icp = Taobs.IndiceVariable(mCP)
            If Not Taobs.VariableExiste("COMM_MAJ") Then
                ' COMM_MAJ is sized at the source column's width plus three, and an existing
                ' COMM_MAJ is resized the same way.
                Taobs.Add("COMM_MAJ", MyVariable.TypeDeVariable.Caractere, "", "", Taobs.Variable(mCOMMUNE).Longueur + 3)
            Else
                Taobs.Variable("COMM_MAJ").Longueur = Taobs.Variable(mCOMMUNE).Longueur + 3
            End If
            If Not Taobs.VariableExiste("CP") Then
                Taobs.Add("CP", MyVariable.TypeDeVariable.Caractere, "", "", 5)
            Else
                ' An existing CP column is retyped as five-character text so the leading zeros
                ' written by FormatteCodePostal are kept.
                Taobs.Variable("CP").mType = MyVariable.TypeDeVariable.Caractere
                Taobs.Variable("CP").Longueur = 5
            End If
            iCommunebis = -1
            icpbis = -1
            iCommunebis = Taobs.IndiceVariable("COMM_MAJ")
            icpbis = Taobs.IndiceVariable("CP")
            TaOUT = New MyTable
            TaOUT.NouveauFichier = RenvoiFichier(FICHIER_IN)
            TaOUT.InitTab(Taobs)
            TaREJ = New MyTable
            TaREJ.NouveauFichier = RenvoiFichier("TEMP._REJETS_2")
            TaREJ.InitTab(Taobs)
            Dim Mat() As String
            For i = 1 To .N
                Mat = .RecupLigneTexte(i)
                If Mat.Length < Taobs.Count Then ReDim Preserve Mat(Taobs.Count - 1)
                Mat(iCommunebis) = FormatteCommune(Mat(icom))
                Mat(icpbis) = FormatteCodePostal(Mat(icp))
                Taobs.SetValues(Mat)
                If Mat(iCommunebis) = "" Or Mat(icpbis) = "" Then
                    TaREJ.RempliTab(Taobs, False)
                Else
                    TaOUT.RempliTab(Taobs, False)
                End If
            Next
            TaOUT.RempliFin()
            TaREJ.RempliFin()
            .CloseTable()
            TaOUT.CloseTable()
            TaREJ.CloseTable()
        End With
    End Sub

    ''' <summary>
    ''' Same as the CP variant, but the second key is a two-character DEPT built by FormatteDEPT;
    ''' rows lacking a name or a department go to TEMP._REJETS_2.
    ''' </summary>
    Private Sub PrepareFichierPourJointureCOMMDEPT()
        ' Enlève les blancs et caractères spéciaux (accent, -, ')
        ' Convertis majuscules, minuscules
        Dim icom As Integer = -1, iCommunebis As Integer, idep As Integer = -1, idepbis As Integer

        With New MyTable
            .Fichier = FicIN
            Dim TaOUT, TaREJ As MyTable
            Dim Taobs As MyVariables = .VariablesAttributs
            icom = Taobs.IndiceVariable(mCOMMUNE)
            idep = Taobs.IndiceVariable(mDEPT)
            If Not Taobs.VariableExiste("COMM_MAJ") Then
                Taobs.Add("COMM_MAJ", MyVariable.TypeDeVariable.Caractere, "", "", Taobs.Variable(mCOMMUNE).Longueur + 3)
            Else
                Taobs.Variable("COMM_MAJ").Longueur = Taobs.Variable(mCOMMUNE).Longueur + 3
            End If
            If Not Taobs.VariableExiste("DEPT") Then
                Taobs.Add("DEPT", MyVariable.TypeDeVariable.Caractere, "", "", 2)
            Else
                Taobs.Variable("DEPT").mType = MyVariable.TypeDeVariable.Caractere
                Taobs.Variable("DEPT").Longueur = 2
            End If
            iCommunebis = -1
            idepbis = -1
            iCommunebis = Taobs.IndiceVariable("COMM_MAJ")
            idepbis = Taobs.IndiceVariable("DEPT")
            TaOUT = New MyTable
            TaOUT.NouveauFichier = RenvoiFichier(FICHIER_IN)
            TaOUT.InitTab(Taobs)
            TaREJ = New MyTable
            TaREJ.NouveauFichier = RenvoiFichier("TEMP._REJETS_2")
            TaREJ.InitTab(Taobs)
            Dim Mat() As String
            For i = 1 To .N
                Mat = .RecupLigneTexte(i)
                If Mat.Length < Taobs.Count Then ReDim Preserve Mat(Taobs.Count - 1)
                Mat(iCommunebis) = FormatteCommune(Mat(icom))
                Mat(idepbis) = FormatteDEPT(Mat(idep))
                Taobs.SetValues(Mat)
                If Mat(iCommunebis) = "" Or Mat(idepbis) = "" Then
                    TaREJ.RempliTab(Taobs, False)
                Else
                    TaOUT.RempliTab(Taobs, False)
                End If
            Next
            TaOUT.RempliFin()
            TaREJ.RempliFin()
            .CloseTable()
            TaOUT.CloseTable()
            TaREJ.CloseTable()
        End With
    End Sub

    ''' <summary>
    ''' Name-only variant that feeds the Commune join, with COMM_MAJ as its only key.
    ''' </summary>
    Private Sub PrepareFichierPourJointureCOMMUNE()
        ' Enlève les blancs et caractères spéciaux (accent, -, ')
        ' Convertis majuscules, minuscules
        Dim icom As Integer = -1, iCommunebis As Integer

        With New MyTable
            .Fichier = FicIN
            Dim TaOUT, TaREJ As MyTable
            Dim Taobs As MyVariables = .VariablesAttributs
            icom = Taobs.IndiceVariable(mCOMMUNE)
            If Not Taobs.VariableExiste("COMM_MAJ") Then
                Taobs.Add("COMM_MAJ", MyVariable.TypeDeVariable.Caractere, "", "", Taobs.Variable(mCOMMUNE).Longueur + 3)
            Else
                Taobs.Variable("COMM_MAJ").Longueur = Taobs.Variable(mCOMMUNE).Longueur + 3
            End If
            iCommunebis = -1
            iCommunebis = Taobs.IndiceVariable("COMM_MAJ")
            TaOUT = New MyTable
            TaOUT.NouveauFichier = RenvoiFichier(FICHIER_IN)
            TaOUT.InitTab(Taobs)
            TaREJ = New MyTable
            TaREJ.NouveauFichier = RenvoiFichier("TEMP._REJETS_2")
            TaREJ.InitTab(Taobs)
            Dim Mat() As String
            For i = 1 To .N
                Mat = .RecupLigneTexte(i)
                If Mat.Length < Taobs.Count Then ReDim Preserve Mat(Taobs.Count - 1)
                Mat(iCommunebis) = FormatteCommune(Mat(icom))
                Taobs.SetValues(Mat)
                ' Empty names go to TEMP._REJETS_2, which pass one appends to its reject
                ' output.
                If Mat(iCommunebis) = "" Then
                    TaREJ.RempliTab(Taobs, False)
                Else
                    TaOUT.RempliTab(Taobs, False)
                End If
            Next
            TaOUT.RempliFin()
            TaREJ.RempliFin()
            .CloseTable()
            TaOUT.CloseTable()
            TaREJ.CloseTable()
        End With
    End Sub

    ''' <summary>
    ''' Writes the padded commune code through FormatteCodePostal into CODE_COMM, retyped as
    ''' five-character text. A non-numeric code becomes empty, and its row goes to TEMP._REJETS_2.
    ''' </summary>
    Private Sub PrepareFichierPourJointureCODECOMMUNE()
        ' Enlève les blancs et caractères spéciaux (accent, -, ')
        Dim icod As Integer = -1, iCodeCommune As Integer

        With New MyTable
            .Fichier = FicIN
            Dim TaOUT, TaREJ As MyTable
            Dim Taobs As MyVariables = .VariablesAttributs
            icod = Taobs.IndiceVariable(mCODECOMMUNE)
            If Not Taobs.VariableExiste("CODE_COMM") Then
                Taobs.Add("CODE_COMM", MyVariable.TypeDeVariable.Caractere, "", "", 5)
            Else
                Taobs.Variable("CODE_COMM").mType = MyVariable.TypeDeVariable.Caractere
                Taobs.Variable("CODE_COMM").Longueur = 5
            End If
            iCodeCommune = -1
            iCodeCommune = Taobs.IndiceVariable("CODE_COMM")
            TaOUT = New MyTable
            TaOUT.NouveauFichier = RenvoiFichier(FICHIER_IN)
            TaOUT.InitTab(Taobs)
            TaREJ = New MyTable
            TaREJ.NouveauFichier = RenvoiFichier("TEMP._REJETS_2")
            TaREJ.InitTab(Taobs)
            Dim Mat() As String
            For i = 1 To .N
                Mat = .RecupLigneTexte(i)
                If Mat.Length < Taobs.Count Then ReDim Preserve Mat(Taobs.Count - 1)
                Mat(iCodeCommune) = FormatteCodePostal(Mat(icod))
                Taobs.SetValues(Mat)
                If Mat(iCodeCommune) = "" Then
                    TaREJ.RempliTab(Taobs, False)
                Else
                    TaOUT.RempliTab(Taobs, False)
                End If
            Next
            TaOUT.RempliFin()
            TaREJ.RempliFin()
            .CloseTable()
            TaOUT.CloseTable()
            TaREJ.CloseTable()
        End With
    End Sub

#End Region

#Region "CLOSE"
    ''' <summary>
    ''' Deletes the temporary tables, and the outputs only when DelOut is True. TEMP._GEOCODE1 is
    ''' left alone in Adresse mode, which never writes it. File.Delete does not fail on a missing
    ''' file, so an exception means a locked or unreachable file; it is swallowed, and the deletions
    ''' after it are skipped.
    ''' </summary>
    Public Sub ClearFiles(ByVal DelOut As Boolean)
        Try
            File.Delete(RenvoiFichier(FICHIER_ASSEMBLY))
            If mJoint <> TypeJoin.Adresse Then
                File.Delete(RenvoiFichier(FICHIER_IN))
            End If
            File.Delete(RenvoiFichier(FICHIER_REJETS))
            File.Delete(RenvoiFichier(FICHIER_REJETS2))
            If DelOut = True Then File.Delete(RenvoiFichier(FICHIER_OUT))
            If DelOut = True Then File.Delete(RenvoiFichier(FICHIER_OUT2))
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "RAISE EVENTS"

    ''' <summary>
    ''' The host runs script text by handling Compile. RaiseEvent does nothing without a handler, so
    ''' every sort and table merge here depends on one being attached.
    ''' </summary>
    Protected Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub

    ''' <summary>
    ''' Index 0 carries the found and reject counts, and index 1 the percentage.
    ''' </summary>
    Protected Sub onAffichePanel(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub

#End Region

End Class
