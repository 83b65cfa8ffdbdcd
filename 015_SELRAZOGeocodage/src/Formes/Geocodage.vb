' Geocodes a chosen table through a MyGeocode instance, shows progress while it runs, and finally
' builds the text of a GEOCODAGE procedure that repeats the run. OuvreFichier reads the chooser's
' selections into the join fields and into the text fragments held in the Str fields. Lancement
' then hands the join settings and the web service settings to Geo before ExecuteGeocodeFile runs
' a first pass, and Button8 can run a second pass. The save buttons copy the temporary result
' tables and point the Sorties fragments at the copies. Appliquer or Button4 then joins all
' fragments in GenerationSyntaxe and raises AffichePGM with the result.
Imports Selrazo.Data
Imports Selrazo.Config
Imports Selrazo.Windows.Forms
Imports Selrazo.MapInfo
Imports Selrazo.Config.Fonctions

Namespace Formes

Public Class Geocodage

    ''' <summary>
    ''' Holds the full procedure text built by GenerationSyntaxe; it is reported through
    ''' onAffichePGM and is otherwise unused.
    ''' </summary>
    Dim Syntaxe As String
    ''' <summary>
    ''' One instance serves every run of the form, and its events are handled in the Information
    ''' region. ClearFiles is called on it before each new file and on leaving.
    ''' </summary>
    Dim WithEvents Geo As New MyGeocode
    ''' <summary>
    ''' StrLibIn and StrLibOut wrap the procedure with LIB declarations and erasures for temporary
    ''' libraries. ClearSyntaxe empties them, while the save buttons add to them with &amp;=, so
    ''' each save into an undeclared folder adds one more pair.
    ''' </summary>
    Dim StrLibIn As String
    Dim StrLibOut As String
    Dim StrTable As String
    ''' <summary>
    ''' This default is replaced by Button5 with the saved table, or reset to TEMP._GEOOUT by
    ''' Button4 and by the second branch of Appliquer, before any text is generated.
    ''' </summary>
    Dim StrTabOut As String = "Geocode='TEMP._GEOCODAGE_OUT'"
    Dim StrTabRejets As String = "Rejets='TEMP._REJETS'"
    ''' <summary>
    ''' ClearSyntaxe empties this at once, and OuvreFichier then sets it from whichever join option
    ''' is checked.
    ''' </summary>
    Dim StrType As String = "  Type Commune_et_CodePostal ;"
    Dim StrCommune As String
    Dim StrPays As String
    Dim StrCodeCommune As String
    Dim StrDepartement As String
    Dim StrCodePostal As String
    Dim StrAdresse As String
    Dim F As New MMTChoixCOMMCP
    ''' <summary>
    ''' Empty after a cancelled first opening. After a successful first pass it holds the temporary
    ''' GEOOUT path, and Button5 replaces that with the saved path; Appliquer compares it with the
    ''' temporary path to choose the output table.
    ''' </summary>
    Public FileOut As String = ""
    ''' <summary>
    ''' Fractions from 0 to 1 that the three Paint handlers multiply by a panel's width to get the
    ''' bar length; Geo_Info sets all three.
    ''' </summary>
    Dim PctTraitement As Single
    Dim PctOK As Single
    Dim PctKO As Single
    ''' <summary>
    ''' True from Load until OuvreFichier accepts a file. While it is set, a cancelled or missing
    ''' choice closes the form, and the progress handlers skip DoEvents.
    ''' </summary>
    Dim IsLoad As Boolean
    Dim P As String
    ''' <summary>
    ''' J, P and A1 to A4 are filled by OuvreFichier and passed by position to Geo.SetProperties in
    ''' Lancement.
    ''' </summary>
    Dim J As MyGeocode.TypeJoin
    Dim A1, A2, A3, A4 As String
    ''' <summary>
    ''' Defaults to GOOGLE. Lancement and the API combo handler overwrite it from the combo text.
    ''' </summary>
    Dim mAPI As MyNetGeocodeFactory.TypeGeocodeAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE
    ''' <summary>
    ''' mApiKey and mApiCode are copied from the text boxes in Lancement and written as quoted
    ''' strings into the API line of the generated text.
    ''' </summary>
    Public mApiKey As String = ""
    Public mApiCode As String = ""

    ''' <summary>
    ''' Late-bound. Only its Width is read, to size the data viewers.
    ''' </summary>
    Dim AppliForm As Object

    ''' <summary>
    ''' Compile passes Geo's event on unchanged. AffichePGM is raised only through onAffichePGM.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event AffichePGM(ByVal Code As String)

    ''' <summary>
    ''' The combo is filled with every name of the service enumeration, so its text can later be
    ''' parsed back with Enum.TryParse.
    ''' </summary>
    Public Sub New(ByVal AppliForm As Object)
        MyBase.New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        Me.SetStyle(CType(0, ControlStyles), True)
        API.Items.Clear()
        Dim V As String
        For Each V In [Enum].GetNames(GetType(MyNetGeocodeFactory.TypeGeocodeAPI))
            API.Items.Add(V)
        Next
        API.Text = mAPI.ToString

        ' Ajoutez le code d'initialisation requis après l'appel InitializeComponent()
        Me.AppliForm = AppliForm

    End Sub

    ''' <summary>
    ''' OuvreFichier runs as soon as the form loads, and because IsLoad is True, cancelling that
    ''' first choice closes the form with Cancel.
    ''' </summary>
    Private Sub Geocodage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IsLoad = True
        LPays.Items.Add("FRANCE")
        LPays.Items.Add("BELGIQUE")
        LPays.Items.Add("SUISSE")

        OuvreFichier()
    End Sub

    ''' <summary>
    ''' StrType is cleared as well, so one of the join branches must set it again; if no option is
    ''' checked, the Type line is left out of the generated text.
    ''' </summary>
    Private Sub ClearSyntaxe()
        StrLibIn = "" : StrLibOut = "" : StrCodeCommune = "" : StrCodePostal = "" : StrCommune = "" : StrDepartement = "" : StrAdresse = "" : StrPays = "" : StrTable = "" : StrType = ""
    End Sub

    Public Sub OuvreFichier()
        ' Cancel on the first opening closes the form, while Cancel from Button9 only returns and
        ' keeps the current settings. A missing file is checked only on the first opening.
        If Not F.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then
            If IsLoad Then
                If Not IO.File.Exists(F.MmtOuvre1.Fichier) Then
                    FileOut = ""
                    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                    Exit Sub
                End If
            End If
        Else
            If IsLoad Then
                FileOut = ""
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            End If
            Exit Sub
        End If
        ' From here on, cancelling a later Parcourir leaves the form open, and the progress
        ' handlers call DoEvents.
        IsLoad = False


        ClearSyntaxe()

        Geo.ClearFiles(True)

        FicIN.Text = F.MmtOuvre1.Fichier
        Dim _Libelle As String
        Dim _NomFichierTable As String

        ' A folder that is not a declared library gets a temporary library _TEMP1, declared before
        ' the procedure and erased after it. Example: C:\data\clients.selrazo gives Chem C:\data
        ' and table _TEMP1.clients.
        If Not Déclarations.CONFIG.GENERAL.mLibs.PathExist(IO.Path.GetDirectoryName(F.MmtOuvre1.Fichier)) Then
            StrLibIn = "Proc LIB ;" & vbCrLf & "  Nom _TEMP1 ;" & vbCrLf & "  Chem " & IO.Path.GetDirectoryName(F.MmtOuvre1.Fichier) & " ;" & vbCrLf & "Finproc ;" & vbCrLf & vbCrLf
            _Libelle = "_TEMP1"
            StrLibOut &= "Proc LIB ;" & vbCrLf & "  Nom _TEMP1 ;" & vbCrLf & "  Efface ;" & vbCrLf & "Finproc ;"
        Else

            ' A declared folder adds no LIB lines. If C:\data is declared as library BASE, the
            ' table becomes BASE.clients.
            _Libelle = Déclarations.CONFIG.GENERAL.mLibs.Nom(IO.Path.GetDirectoryName(F.MmtOuvre1.Fichier))
        End If

        ' The file name must contain a dot, otherwise Substring throws.
        _NomFichierTable = IO.Path.GetFileName(F.MmtOuvre1.Fichier)
        _NomFichierTable = _NomFichierTable.Substring(0, _NomFichierTable.LastIndexOf("."))

        ' For example, gives a tab followed by Table Fichier='_TEMP1.clients' ; for the example
        ' file.
        StrTable = vbTab & "Table Fichier='" & _Libelle & "." & _NomFichierTable & "' ;"

        P = F.MmtOuvre1.Fichier
        A1 = F.ICOMM
        A2 = F.ICP
        A3 = F.IADRESSE
        A4 = F.IPAYS
        ' The options are tested in this order and the first checked one wins. A1 goes into
        ' CODE_COMMUNE or COMMUNE depending on the branch, and A2 into CP or Dept.
        If F.MmtSelectCOMMCP.IsCODECOMM.Checked Then
            J = MyGeocode.TypeJoin.CodeCommune
            CODE_COMMUNE.Text = A1
            COMMUNE.Text = ""
            CP.Text = ""
            Dept.Text = ""
            StrType = vbTab & "Type CodeCommune ;"
            StrCodeCommune = "CodeCommune='" & A1 & "'"
        ElseIf F.MmtSelectCOMMCP.IsCOMM.Checked Then
            J = MyGeocode.TypeJoin.Commune
            COMMUNE.Text = A1
            CP.Text = ""
            CODE_COMMUNE.Text = ""
            Dept.Text = ""
            StrType = vbTab & "Type Commune ;"
            StrCommune = "Commune='" & A1 & "'"
        ElseIf F.MmtSelectCOMMCP.IsCOMMCP.Checked Then
            J = MyGeocode.TypeJoin.CommuneCP
            COMMUNE.Text = A1
            CP.Text = A2
            CODE_COMMUNE.Text = ""
            Dept.Text = ""
            StrType = vbTab & "Type Commune_et_CodePostal ;"
            StrCommune = "Commune='" & A1 & "'"
            StrCodePostal = "CodePostal='" & A2 & "'"
        ElseIf F.MmtSelectCOMMCP.IsCOMMDEPT.Checked Then
            J = MyGeocode.TypeJoin.CommuneDept
            COMMUNE.Text = A1
            CP.Text = ""
            CODE_COMMUNE.Text = ""
            Dept.Text = A2
            StrType = vbTab & "Type Commune_et_Departement ;"
            StrCommune = "Commune='" & A1 & "'"
            StrDepartement = "Departement='" & A2 & "'"
        ElseIf F.MmtSelectCOMMCP.IsADRESSE.Checked Then
            J = MyGeocode.TypeJoin.Adresse
            COMMUNE.Text = A1
            CP.Text = A2
            ADRESSE.Text = A3
            PAYS.Text = A4
            Dept.Text = ""
            StrType = vbTab & "Type Adresse ;"
            StrCommune = "Commune='" & A1 & "'"
            ' The postal code and the country may be left out: the geocoder then sends none and France.
            If A2 <> "" Then StrCodePostal = "CodePostal='" & A2 & "'"
            If A4 <> "" Then StrPays = "Pays='" & A4 & "'"
            StrAdresse = "Adresse='" & A3 & "'"
        End If
        ' Hidden, not closed: Parcourir shows the same chooser again.
        F.Hide()
        Me.Invalidate(True)

        ' Result buttons stay hidden until a run finds rows. Appliquer appears only after the
        ' geocoded table has been saved with Button5.
        Button2.Visible = False
        Button5.Visible = False
        Button3.Visible = False
        Button6.Visible = False
        Button7.Visible = False
        Button8.Visible = False
        Appliquer.Visible = False

    End Sub

    ''' <summary>
    ''' Must run before ExecuteGeocodeFile, because Geo gets the file, the join and the service
    ''' settings only from the SetProperties call at its end.
    ''' </summary>
    Public Sub Lancement()
        ' When the text matches no name, TryParse returns False and sets mAPI to the enumeration's
        ' default value rather than keeping the previous one.
        [Enum].TryParse(Of MyNetGeocodeFactory.TypeGeocodeAPI)(API.Text, mAPI)
        Me.mApiKey = ApiKey.Text
        Me.mApiCode = ApiCode.Text
        ' The configuration is saved only when a key was typed and differs from the stored one.
        ' For HERE, a change of either the ID or the code triggers the save.
        If ApiKey.Text <> "" And mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE AndAlso Déclarations.CONFIG.CARTE.GoogleApiKey <> ApiKey.Text Then
            Déclarations.CONFIG.CARTE.GoogleApiKey = ApiKey.Text
            Selrazo.Config.Configuration.MyCONFIG.Save()
        End If
        If ApiKey.Text <> "" And mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.MAPQUEST AndAlso Déclarations.CONFIG.CARTE.MapQuestApiKey <> ApiKey.Text Then
            Déclarations.CONFIG.CARTE.MapQuestApiKey = ApiKey.Text
            Selrazo.Config.Configuration.MyCONFIG.Save()
        End If
        If ApiKey.Text <> "" And mAPI = MyNetGeocodeFactory.TypeGeocodeAPI.HERE AndAlso (Déclarations.CONFIG.CARTE.HereApiID <> ApiKey.Text Or Déclarations.CONFIG.CARTE.HereApiCode <> ApiCode.Text) Then
            Déclarations.CONFIG.CARTE.HereApiID = ApiKey.Text
            Déclarations.CONFIG.CARTE.HereApiCode = ApiCode.Text
            Selrazo.Config.Configuration.MyCONFIG.Save()
        End If

        ' The values are positional: P, J, service, key, code, then A1, A2, A1, A2, A4, A3 and
        ' False. Keep this order if A1 to A4 change meaning.
        Geo.SetProperties(P, J, mAPI, mApiKey, mApiCode, A1, A2, A1, A2, A4, A3, False)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The progress handlers call DoEvents, so a second click could otherwise start a nested
        ' run. Button3 is shown so the run can be interrupted.
        Button1.Enabled = False
        Geo.IsBreak = False
        Button3.Visible = True

        Lancement()

        If Geo.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier) Then
            FileOut = Fonctions.RenvoiFichier("TEMP._GEOOUT", ".selrazo", False)
            Etape.Text = "Traitement terminé avec succès"
            Dim T As New MyTable
            T.Fichier = Fonctions.RenvoiFichier("TEMP._REJETS", ".selrazo", False)
            ' When T.N is above zero, the buttons to save, view and re-run the rejects appear.
            If T.N > 0 Then
                Button2.Visible = True
                Button6.Visible = True
                Button8.Visible = True
            Else
                Button2.Visible = False
                Button6.Visible = False
                Button8.Visible = False
            End If
            ' Each table is closed right after the check, before the viewers open the same file
            ' again or the save buttons copy it.
            T.CloseTable()

            Dim T2 As New MyTable
            T2.Fichier = Fonctions.RenvoiFichier("TEMP._GEOOUT", ".selrazo", False)
            If T2.N > 0 Then
                Button5.Visible = True
                Button7.Visible = True
            Else
                Button5.Visible = False
                Button7.Visible = False
            End If
            T2.CloseTable()
        Else
            Etape.Text = "Le traitement a échoué"
        End If
        Button3.Visible = False
        Button1.Enabled = True
    End Sub

    ''' <summary>
    ''' This click is only processed during a run because the progress handlers pump messages with
    ''' DoEvents; it merely sets the flag read by Geo.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Geo.IsBreak = True

    End Sub

    ''' <summary>
    ''' Leaves with Cancel but still reports procedure text that names the temporary tables; FileOut
    ''' is not changed.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Geo.IsBreak = True
        StrTabOut = "Geocode='TEMP._GEOOUT'"
        StrTabRejets = "Rejets='TEMP._REJETS'"
        GenerationSyntaxe()
        Me.onAffichePGM(Syntaxe)
        Geo.ClearFiles(True)
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Copies the temporary rejects over the chosen file and points the Rejets output at it,
    ''' declaring _TEMP3 when the folder is not a declared library.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim R As New Selrazo.Windows.Forms.Librairies.SaveFile
        R.Filter = "Table Cynorel (*.selrazo)|*.selrazo"
        R.IsValideNameCouche = True
        If R.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Dim S As String = R.FileName
            ' If the path is refused, nothing is copied and the Sorties fragment is unchanged.
            If IsValidePathMSHorSELRAZO(S) Then
                IO.File.Copy(Fonctions.RenvoiFichier("TEMP._REJETS", ".selrazo", False), S, True)

                Dim _Libelle As String
                Dim _NomFichierTable As String

                If Not Déclarations.CONFIG.GENERAL.mLibs.PathExist(IO.Path.GetDirectoryName(S)) Then
                    StrLibIn &= "Proc LIB ;" & vbCrLf & vbTab & "Nom _TEMP3 ;" & vbCrLf & vbTab & "Chem " & IO.Path.GetDirectoryName(S) & " ;" & vbCrLf & "Finproc ;" & vbCrLf & vbCrLf
                    _Libelle = "_TEMP3"
                    StrLibOut &= "Proc LIB ;" & vbCrLf & vbTab & "Nom _TEMP3 ;" & vbCrLf & vbTab & "Efface ;" & vbCrLf & "Finproc ;"
                Else

                    _Libelle = Déclarations.CONFIG.GENERAL.mLibs.Nom(IO.Path.GetDirectoryName(S))
                End If

                _NomFichierTable = IO.Path.GetFileName(S)
                _NomFichierTable = _NomFichierTable.Substring(0, _NomFichierTable.LastIndexOf("."))

                StrTabRejets = "Rejets='" & _Libelle & "." & _NomFichierTable & "'"
            End If
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim R As New Selrazo.Windows.Forms.Librairies.SaveFile
        R.Filter = "Table Cynorel (*.selrazo)|*.selrazo"
        R.IsValideNameCouche = True
        ' And, not AndAlso: the dialog is always shown, but after a first save FileOut no longer
        ' matches the temporary path, so the choice is ignored.
        If R.ShowDialog = System.Windows.Forms.DialogResult.OK And FileOut = Fonctions.RenvoiFichier("TEMP._GEOOUT", ".selrazo", False) Then
            Dim S As String = R.FileName
            If IsValidePathMSHorSELRAZO(S) Then
                IO.File.Copy(Fonctions.RenvoiFichier("TEMP._GEOOUT", ".selrazo", False), S, True)
                ' Once FileOut differs from the temporary path, Appliquer keeps this StrTabOut
                ' instead of resetting it.
                FileOut = S

                Dim _Libelle As String

                Dim _NomFichierTable As String

                If Not Déclarations.CONFIG.GENERAL.mLibs.PathExist(IO.Path.GetDirectoryName(FileOut)) Then
                    StrLibIn &= "Proc LIB ;" & vbCrLf & "  Nom _TEMP2 ;" & vbCrLf & "  Chem " & IO.Path.GetDirectoryName(FileOut) & " ;" & vbCrLf & "Finproc ;" & vbCrLf & vbCrLf
                    _Libelle = "_TEMP2"
                    StrLibOut &= "Proc LIB ;" & vbCrLf & "  Nom _TEMP2 ;" & vbCrLf & "  Efface ;" & vbCrLf & "Finproc ;"
                Else

                    _Libelle = Déclarations.CONFIG.GENERAL.mLibs.Nom(IO.Path.GetDirectoryName(FileOut))
                End If

                _NomFichierTable = IO.Path.GetFileName(FileOut)
                _NomFichierTable = _NomFichierTable.Substring(0, _NomFichierTable.LastIndexOf("."))

                StrTabOut = "Geocode='" & _Libelle & "." & _NomFichierTable & "'"

                ' Button5 is hidden because its condition cannot hold again until another first
                ' pass resets FileOut.
                Button5.Visible = False
                Appliquer.Visible = True
            End If
        End If
    End Sub

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        ' The first branch follows a save by Button5 and calls ClearFiles(True). The second branch
        ' resets both outputs to the temporary tables and calls ClearFiles(False), the branch in
        ' which the text still names those tables.
        If FileOut <> Fonctions.RenvoiFichier("TEMP._GEOOUT", ".selrazo", False) Then
            GenerationSyntaxe()
            Me.onAffichePGM(Syntaxe)
            Geo.ClearFiles(True)

        Else
            StrTabOut = "Geocode='TEMP._GEOOUT'"
            StrTabRejets = "Rejets='TEMP._REJETS'"

            GenerationSyntaxe()

            Me.onAffichePGM(Syntaxe)
            Geo.ClearFiles(False)
        End If
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' The viewer is widened to match the main form: a form 1200 wide gives a viewer 1100 wide, and
    ''' 400 or less keeps the default width.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier("TEMP._GEOOUT", ".selrazo", False)
        Dim F As New Selrazo.Data.Formes.Donnees(T, "Données géocodées")
        If Not AppliForm Is Nothing Then
            If AppliForm.Width > 400 Then F.Width = AppliForm.Width - 100
        End If
        F.ShowDialog()
        F.Dispose()
        T.CloseTable()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier("TEMP._REJETS", ".selrazo", False)
        Dim F As New Selrazo.Data.Formes.Donnees(T, "Rejets")
        If Not AppliForm Is Nothing Then
            If AppliForm.Width > 400 Then F.Width = AppliForm.Width - 100
        End If
        F.ShowDialog()
        F.Dispose()
        T.CloseTable()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Restricted or expired access shows a warning and blocks the second pass only; the first
        ' pass is not checked here.
        If Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Restreint Or Déclarations.AccesModuleGeocodage = Déclarations.TypeAcces.Expire Then
            Déclarations.LANGMESSAGES.GetAvertissement("Geocodage.2")
            Exit Sub
        End If
        Geo.IsBreak = False
        Button3.Visible = True

        ' Lancement is not called again, so the second pass uses the settings from the last first
        ' pass, including any service change made since.
        If Geo.ExecuteGeocodeFile(MyGeocode.TypePassage.Deuxieme) Then
            Etape.Text = "Traitement terminé avec succès"
            Dim T As New MyTable
            T.Fichier = Fonctions.RenvoiFichier("TEMP._REJETS", ".selrazo", False)
            If T.N > 0 Then
                Button2.Visible = True
                Button6.Visible = True
            Else
                Button2.Visible = False
                Button6.Visible = False
            End If
            T.CloseTable()

            Dim T2 As New MyTable
            T2.Fichier = Fonctions.RenvoiFichier("TEMP._GEOOUT", ".selrazo", False)
            If T2.N > 0 Then
                Button5.Visible = True
                Button7.Visible = True
            Else
                Button5.Visible = False
                Button7.Visible = False
            End If
            T2.CloseTable()
            Etape.Text = "Le traitement est terminé"
        Else
            Etape.Text = "Le traitement a échoué"
        End If
        Button3.Visible = False
        ' Button8 stays hidden after this, so only one second pass follows each first pass.
        Button8.Visible = False
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        OuvreFichier()
    End Sub

#Region " Information "

    ''' <summary>
    ''' Fills the key boxes with the stored values for the chosen service; only HERE uses a second
    ''' code, so it is cleared for the others.
    ''' </summary>
    Private Sub API_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles API.SelectedIndexChanged
        [Enum].TryParse(Of MyNetGeocodeFactory.TypeGeocodeAPI)(API.Text, mAPI)
        Select Case mAPI
            Case MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE
                ApiKey.Text = Déclarations.CONFIG.CARTE.GoogleApiKey
                ApiCode.Text = ""
            Case MyNetGeocodeFactory.TypeGeocodeAPI.MAPQUEST
                ApiKey.Text = Déclarations.CONFIG.CARTE.MapQuestApiKey
                ApiCode.Text = ""
            Case MyNetGeocodeFactory.TypeGeocodeAPI.HERE
                ApiKey.Text = Déclarations.CONFIG.CARTE.HereApiID
                ApiCode.Text = Déclarations.CONFIG.CARTE.HereApiCode
        End Select
    End Sub

    Private Sub Geo_Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean) Handles Geo.Compile
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub

    ''' <summary>
    ''' The sort handlers update the label and call DoEvents so that the window repaints during the
    ''' long synchronous run.
    ''' </summary>
    Private Sub Geo_DebutTri() Handles Geo.DebutTri
        Etape.Text = "Première procédure de tri en cours ..."
        PBox.Invalidate()
        If Not IsLoad Then System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Geo_FinTri() Handles Geo.FinTri
        Etape.Text = "Première procédure de tri terminée"
        PBox.Invalidate()
        If Not IsLoad Then System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Geo_DebutTri2() Handles Geo.DebutTri2
        Etape.Text = "Deuxième procédure de tri en cours ..."
        PBox.Invalidate()
        If Not IsLoad Then System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Geo_FinTri2() Handles Geo.FinTri2
        Etape.Text = "Deuxième procédure de tri terminée"
        PBox.Invalidate()
        If Not IsLoad Then System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' With NTrouve 30, NRejets 10 and Pourcentage 0.5, PCT shows 75.0%, PctOK is 0.375 and PctKO
    ''' is 0.125, so NbOK reads 30 Obs. = 37.5%. With no rows yet, the previous fractions are kept,
    ''' and a zero Pourcentage does not reset the progress bar.
    ''' </summary>
    Private Sub Geo_Info(ByVal NTrouve As Integer, ByVal NRejets As Integer, ByVal Pourcentage As Single) Handles Geo.Info
        If NTrouve + NRejets > 0 Then
            PCT.Text = Format(NTrouve / (NTrouve + NRejets), "0.0%")
            PctOK = CSng(NTrouve / (NTrouve + NRejets) * Pourcentage)
            PctKO = CSng(NRejets / (NTrouve + NRejets) * Pourcentage)
        End If
        NbOK.Text = NTrouve.ToString & " Obs. = " & Format(PctOK, "0.0%")
        NbKO.Text = NRejets.ToString & " Obs. = " & Format(PctKO, "0.0%")
        If Pourcentage > 0 Then
            PctTraitement = Pourcentage
            PCT_TRAITE.Text = Format(PctTraitement, "0.0%")
        End If
        PBox.Invalidate()
        POK.Invalidate()
        PKO.Invalidate()

        If Not IsLoad Then System.Windows.Forms.Application.DoEvents()
    End Sub

#End Region


    Private Sub PBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PBox.Paint
        Dim R As Rectangle
        ' Bar width is the panel width times the fraction: 200 pixels at 0.5 fills 100. Zero
        ' widths are skipped because a gradient brush cannot be built on an empty rectangle.
        If CInt(PBox.Width * PctTraitement) > 0 Then
            R = New Rectangle(0, 0, CInt(PBox.Width * PctTraitement), PBox.Height)
            If R.Width > 0 And R.Height > 0 Then
                Dim B As New Drawing2D.LinearGradientBrush(R, Color.Gold, Color.Yellow, Drawing2D.LinearGradientMode.Vertical)
                ' Places the peak of the second colour at 30% of the height with a 70% blend,
                ' giving a rounded look; POK and PKO use the same shape.
                B.SetSigmaBellShape(0.3, 0.7)
                e.Graphics.FillRectangle(B, R)
                B.Dispose()
            End If
        End If
    End Sub

    Private Sub POK_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles POK.Paint
        Dim R As Rectangle
        If CInt(POK.Width * PctOK) > 0 Then
            R = New Rectangle(0, 0, CInt(POK.Width * PctOK), POK.Height)
            If R.Width > 0 And R.Height > 0 Then
                Dim B As New Drawing2D.LinearGradientBrush(R, Color.Green, Color.LightGreen, Drawing2D.LinearGradientMode.Vertical)
                B.SetSigmaBellShape(0.3, 0.7)
                e.Graphics.FillRectangle(B, R)
                B.Dispose()
            End If
        End If
    End Sub

    Private Sub PKO_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PKO.Paint
        Dim R As Rectangle
        If CInt(PKO.Width * PctKO) > 0 Then
            R = New Rectangle(0, 0, CInt(PKO.Width * PctKO), POK.Height)
            If R.Width > 0 And R.Height > 0 Then
                Dim B As New Drawing2D.LinearGradientBrush(R, Color.Red, Color.Salmon, Drawing2D.LinearGradientMode.Vertical)
                B.SetSigmaBellShape(0.3, 0.7)
                e.Graphics.FillRectangle(B, R)
                B.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' For a commune and postal code join on an undeclared folder, the output is the _TEMP1 LIB
    ''' block, Proc GEOCODAGE, the Table and Type lines, Variables Commune='…' CodePostal='…' ;, the
    ''' Sorties line, the API line, Finproc, and then the LIB block that erases _TEMP1.
    ''' </summary>
    Private Sub GenerationSyntaxe()
        ' A country in the PAYS box replaces the one chosen in the dialog, so editing the box
        ' changes the generated text.
        If PAYS.Text <> "" Then StrPays = "Pays='" & PAYS.Text & "'"
        Syntaxe = StrLibIn & "Proc GEOCODAGE ;" & vbCrLf
        If StrTable <> "" Then Syntaxe &= StrTable & vbCrLf
        If StrType <> "" Then Syntaxe &= StrType & vbCrLf
        Syntaxe &= "Variables "
        ' The variables always appear in this fixed order, whatever the join type; empty fragments
        ' are skipped.
        If StrCodeCommune <> "" Then Syntaxe &= StrCodeCommune & " "
        If StrCommune <> "" Then Syntaxe &= StrCommune & " "
        If StrCodePostal <> "" Then Syntaxe &= StrCodePostal & " "
        If StrDepartement <> "" Then Syntaxe &= StrDepartement & " "
        If StrAdresse <> "" Then Syntaxe &= StrAdresse & " "
        If StrPays <> "" Then Syntaxe &= StrPays & " "

        Syntaxe &= ";" & vbCrLf
        If StrTabOut <> "" Or StrTabOut <> "" Then
            Syntaxe &= "Sorties "
            If StrTabOut <> "" Then Syntaxe &= StrTabOut & " "
            If StrTabRejets <> "" Then Syntaxe &= StrTabRejets & " "
            Syntaxe &= ";" & vbCrLf
        End If

        Syntaxe &= vbTab & "API Type = " & Me.mAPI.ToString & " App_Key = '" & Me.mApiKey & "' App_Code = '" & Me.mApiCode & "' ;" & vbCrLf
        ' The Web_API line is added only for the address join, read from the chooser's current
        ' option.
        If F.MmtSelectCOMMCP.IsADRESSE.Checked Then Syntaxe &= vbTab & "Web_API ;" & vbCrLf

        Syntaxe &= "Finproc ;" & vbCrLf & vbCrLf

        Syntaxe &= StrLibOut
    End Sub

    Protected Sub onAffichePGM(ByVal Code As String)
        ' When GenereSyntaxe is unchecked, the text is built but never reported.
        If GenereSyntaxe.Checked Then RaiseEvent AffichePGM(Code)
    End Sub

End Class

End Namespace
