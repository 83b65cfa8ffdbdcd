' Adds point-layer commands to the map control, compiled only when neither TRIAL nor STANDALONE is
' defined as "1". Most commands read the group type and name from the data panel and look up the
' points layer. They then either open a form on it or derive routes or networks from it. Route and
' network saving writes an MSH file, then rebuilds its attribute table through a temporary copy
' with added origin, destination and distance columns, and loads the result. Point import reads a
' table, finds the coordinate columns, projects the values into the map projection, and registers
' a new uniquely named layer that the panel then selects.
#If TRIAL <> "1" Then
#If STANDALONE <> "1" Then
Imports Selrazo.Carte.Base
Imports Selrazo.Config
Imports Selrazo.Geocodage
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Data

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl





    ''' <summary>
    ''' Only a Point group opens the modal PointsVersCercles dialog; other group types give warning
    ''' Carte.14, and a name with no matching layer does nothing.
    ''' </summary>
    Public Sub ExportPointsToCercles()
        If mCarte Is Nothing Then Exit Sub
        ' [Enum].Parse throws ArgumentException when the panel text is not a member name of
        ' TypeDeParent, so the panel must hold a valid type name before any of these commands run.
        Dim TypeGroupe As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TypeGroupe
            Case Fonctions.TypeDeParent.Point
                Dim Nc As String = mPanelDC.NomGroupe.Text
                Dim Groupe As Couches.MyVilles = mCarte.Points.Item(Nc)
                If Groupe IsNot Nothing Then
                    Dim DVilles As New Selrazo.Carte.Formes.Dessin.Points.PointsVersCercles(Me, Groupe)
                    DVilles.ShowDialog()
                End If
            Case Else
                LANGMESSAGES.GetAvertissement("Carte.14")
        End Select
    End Sub
    ''' <summary>
    ''' Same lookup as the circle export, but the form is owned by AppliForm and shown modelessly,
    ''' so the method returns at once.
    ''' </summary>
    Public Sub CalculerBarycentre()
        If mCarte Is Nothing Then Exit Sub
        Dim TypeGroupe As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TypeGroupe
            Case Fonctions.TypeDeParent.Point
                Dim Nc As String = mPanelDC.NomGroupe.Text
                Dim Groupe As Couches.MyVilles = mCarte.Points.Item(Nc)
                If Groupe IsNot Nothing Then
                    Dim Barycentre As New Formes.Dessin.Points.Barycentre(AppliForm, Me, Groupe)
                    Barycentre.Show()
                End If
            Case Else
                LANGMESSAGES.GetAvertissement("Carte.14")
        End Select
    End Sub

    ''' <summary>
    ''' IsRecalcul is passed straight to the group. The save dialog opens only when the group
    ''' reports that routes were built.
    ''' </summary>
    Friend Sub CreerRoutesFromPoints(ByVal IsRecalcul As Boolean)
        If mCarte Is Nothing Then Exit Sub
        Dim TypeGroupe As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TypeGroupe
            Case Fonctions.TypeDeParent.Point
                Dim Nc As String = mPanelDC.NomGroupe.Text
                Dim Groupe As Couches.MyVilles = mCarte.Points.Item(Nc)

                ' AndAlso keeps the group method from being called on a missing layer.
                If Groupe IsNot Nothing AndAlso Groupe.CreerRoutesFromPoints(IsRecalcul) Then
                    SaveRoutes()
                End If
            Case Else
                LANGMESSAGES.GetAvertissement("Vous devez activer une couche de points.")
        End Select
    End Sub

    ''' <summary>
    ''' Requires mSelPointsCheminLonLat, mListeNoeudOri, mListeNoeudDest, mListeDistance and
    ''' mListeTemps to hold entries for the same routes at the same indexes. Nothing happens when no
    ''' route point is stored. Cancelling the dialog leaves all five lists untouched, so the routes
    ''' can still be saved later.
    ''' </summary>
    Friend Sub SaveRoutes()
        Dim Rep As DialogResult
        If mSelPointsCheminLonLat.Count > 0 Then
            Dim Sv As New Windows.Forms.Librairies.SaveFile
            Sv.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
            Sv.IsFreeName = True
            Sv.Titre = "Sauvegarde des routes"
            Sv.IsValideNameCouche = True
            Rep = Sv.ShowDialog()
            If Rep = DialogResult.OK Then
                Dim FicOut As String = Sv.FileNameWithoutExtension

                Dim SELRAZO2M As New Formats.MSH.MyMIGtoMSH
                AddHandler SELRAZO2M.Infolog, AddressOf onInfoLog
                Dim NewReseau As New Couches.MyReseaux
                NewReseau.SetParentCarte(mCarte)
                Dim Proj As IProjection

                ' The library projection with this id is forced to longitude/latitude coordinates
                ' and serves only as the source when each stored point is converted to the map's
                ' projection.
                Proj = GeoProjections.Declarations.Projections.ProjByID(1019)
                Proj.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                NewReseau.Projection = mCarte.Projection
                ' Each route becomes a one-point network entry whose identifier counts up from "1"
                ' in list order.
                Dim Noeud As Integer = 1
                Dim LngMaxOri As Integer = 0
                Dim LngMaxDest As Integer = 0

                For N As Integer = 0 To mSelPointsCheminLonLat.Count - 1
                    Dim Reseau As New Couches.MyReseau
                    Reseau.Identifiant = Noeud.ToString
                    Dim P As New MyPoint
                    P.mOp = mSelPointsCheminLonLat.Item(N).GetTransfromProjection(Proj, mCarte.Projection)
                    Reseau.mPts.Add(P)

                    NewReseau.Add(Reseau)

                    ' The longest node names set the widths of the character columns added below;
                    ' for example, origins "A12" and "B7" give LngMaxOri = 3.
                    If LngMaxOri < mListeNoeudOri.Item(N).Length Then LngMaxOri = mListeNoeudOri.Item(N).Length
                    If LngMaxDest < mListeNoeudDest.Item(N).Length Then LngMaxDest = mListeNoeudDest.Item(N).Length
                    Noeud += 1
                Next
                ' The steps below then read FicOut.selrazo as the table that matches this saved
                ' network.
                SELRAZO2M.Save(FicOut, NewReseau, mCarte.Projection, mCarte.OrigineBounds, True, False)


                'Ecriture des variables ORI et DEST
                If IO.File.Exists(FicOut & ".msh") Then
                    Dim CpVO As MyTable

                    CpVO = New MyTable
                    CpVO.Fichier = FicOut & ".selrazo"

                    ' The new variables are appended after the existing ones. GetFreeName keeps
                    ' them from clashing with a column name already in the table.
                    Dim VarsO As MyVariables = CpVO.VariablesAttributs
                    VarsO.Add(VarsO.GetFreeName("ORIGINE"), MyVariable.TypeDeVariable.C, "", "Noeud d'origine de la route", LngMaxOri)
                    VarsO.Add(VarsO.GetFreeName("DESTINATION"), MyVariable.TypeDeVariable.C, "", "Noeud de destination de la route", LngMaxDest)
                    VarsO.Add(VarsO.GetFreeName("DISTANCE"), MyVariable.TypeDeVariable.Numeric, "0.0", "Distance entre les points en Km")
                    VarsO.Add(VarsO.GetFreeName("TEMPS"), MyVariable.TypeDeVariable.Numeric, "0.0", "Temps de parcours en mn")

                    Dim CpV As New MyTable
                    ' Rows are written to a temporary file because CpVO is still being read line
                    ' by line.
                    CpV.NouveauFichier = GetFreeFile("TEMP", "Reseaux", ".selrazo")
                    CpV.InitTab(VarsO)

                    For L As Integer = 1 To CpVO.N
                        Dim V() As String = CpVO.RecupLigneTexte(L)
                        ' Raising the upper bound to V.Length + 3 adds four slots. For example, a
                        ' 2-field row becomes length 6, and slots 2 to 5 receive ORIGINE,
                        ' DESTINATION, DISTANCE and TEMPS in the order the variables were added.
                        ReDim Preserve V(V.Length + 3)

                        V(V.Length - 4) = mListeNoeudOri.Item(L - 1)
                        V(V.Length - 3) = mListeNoeudDest.Item(L - 1)
                        V(V.Length - 2) = mListeDistance.Item(L - 1).ToString
                        V(V.Length - 1) = mListeTemps.Item(L - 1).ToString
                        ' SetValues loads the whole extended row into VarsO, and RempliTab appends
                        ' it to the temporary table.
                        VarsO.SetValues(V)

                        CpV.RempliTab(VarsO, True)
                    Next

                    ' Both tables are finished and closed before the copy, so the temporary file
                    ' is complete and the original can be overwritten.
                    CpV.RempliFin()
                    CpV.CloseTable()
                    CpVO.CloseTable()

                    ' The rebuilt table replaces the original, the temporary file is removed, and
                    ' the network is loaded onto the map.
                    IO.File.Copy(CpV.Fichier, CpVO.Fichier, True)
                    IO.File.Delete(CpV.Fichier)
                    AjouteMSH(FicOut & ".msh", "", True)
                End If

                ' After a confirmed save, all five lists are cleared, whether or not the MSH file
                ' appeared, so the next route selection starts empty.
                mSelPointsCheminLonLat.Clear()
                mListeNoeudOri.Clear()
                mListeNoeudDest.Clear()
                mListeDistance.Clear()
                mListeTemps.Clear()

            End If
        End If
    End Sub
    ''' <summary>
    ''' The group builds the network collection itself, and EnregistrerReseauxSous then asks where
    ''' to save it.
    ''' </summary>
    Friend Sub CreerReseauxFromPoints()

        If mCarte Is Nothing Then Exit Sub
        Dim TypeGroupe As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TypeGroupe
            Case Fonctions.TypeDeParent.Point
                Dim Nc As String = mPanelDC.NomGroupe.Text
                Dim Groupe As Couches.MyVilles = mCarte.Points.Item(Nc)
                If Groupe IsNot Nothing Then
                    Dim Rs As Couches.MyReseaux = Groupe.CreerReseauxFromPoints
                    EnregistrerReseauxSous(Rs)
                End If
            Case Else
                LANGMESSAGES.GetAvertissement("Vous devez activer une couche de points.")
        End Select
    End Sub

    ''' <summary>
    ''' Works from the selected layer factory rather than the panel text. TypeParent is checked
    ''' before the cast to MyVilles.
    ''' </summary>
    Friend Sub OptimisationTournee()
        If mCarte Is Nothing Then Exit Sub
        Dim CFact As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If CFact IsNot Nothing Then
            If CFact.TypeParent = Fonctions.TypeDeParent.Point Then
                Dim FormOptTournee As New Selrazo.Carte.Formes.Dessin.Points.OptimisationTournee(AppliForm, Me, CType(CFact, Couches.MyVilles))
                FormOptTournee.Show()
            Else
                LANGMESSAGES.GetAvertissement("Vous devez activer une couche de points.")
            End If
        Else
            LANGMESSAGES.GetAvertissement("Vous devez activer une couche de points.")
        End If
    End Sub

    ''' <summary>
    ''' Follows the same save-then-rebuild-table sequence as SaveRoutes, taking values from the
    ''' network items. Any exception raised while saving or rewriting the table is shown as a
    ''' warning.
    ''' </summary>
    Friend Sub EnregistrerReseauxSous(ByVal Rs As Couches.MyReseaux)
        Dim FicOut As String
        Dim SvF As New Windows.Forms.Librairies.SaveFile

        SvF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        SvF.IsValideNameCouche = True
        SvF.IsFreeName = True
        SvF.Titre = "Sauvegarde du réseau"
        Dim Rep As DialogResult
        Rep = SvF.ShowDialog
        If Rep = DialogResult.OK Then

            FicOut = SvF.FileNameWithoutExtension

            Dim SELRAZO2M As New Formats.MSH.MyMIGtoMSH
            AddHandler SELRAZO2M.Infolog, AddressOf onInfoLog
            Try
                Dim LngMaxOri As Integer = 0
                Dim LngMaxDest As Integer = 0

                For N As Integer = 0 To Rs.Count - 1
                    Dim R As Couches.MyReseau = Rs.Item(N)
                    ' Positions are numbered from 1 in collection order, the same order in which
                    ' table rows 1..N are matched to Rs.Item(L - 1) below.
                    R.IndexPostionDansFichier = N + 1
                    If LngMaxOri < R.mNoeudOri.Length Then LngMaxOri = R.mNoeudOri.Length
                    If LngMaxDest < R.mNoeudDest.Length Then LngMaxDest = R.mNoeudDest.Length
                Next

                SELRAZO2M.Save(FicOut, Rs, mCarte.Projection, mCarte.OrigineBounds, True, False)

                'Ecriture des variables ORI et DEST
                If IO.File.Exists(FicOut & ".msh") Then

                    Dim CpVO As New MyTable
                    CpVO.Fichier = FicOut & ".selrazo"

                    Dim VarsO As MyVariables = CpVO.VariablesAttributs
                    VarsO.Add(VarsO.GetFreeName("ORIGINE"), MyVariable.TypeDeVariable.C, "", "Noeud d'origine de l'arc", LngMaxOri)
                    VarsO.Add(VarsO.GetFreeName("DESTINATION"), MyVariable.TypeDeVariable.C, "", "Noeud de destination de l'arc", LngMaxDest)
                    ' The DISTANCE description names the projection unit when the map has a
                    ' projection.
                    If mCarte.Projection IsNot Nothing Then
                        VarsO.Add(VarsO.GetFreeName("DISTANCE"), MyVariable.TypeDeVariable.Numeric, "0.0", "Distance entre les points en " & mCarte.Projection.Unite.ToString)
                    Else
                        VarsO.Add(VarsO.GetFreeName("DISTANCE"), MyVariable.TypeDeVariable.Numeric, "0.0", "Distance entre les points")
                    End If

                    Dim CpV As New MyTable
                    CpV.NouveauFichier = GetFreeFile("TEMP", "Reseaux", ".selrazo")
                    CpV.InitTab(VarsO)

                    For L As Integer = 1 To CpVO.N
                        Dim V() As String = CpVO.RecupLigneTexte(L)
                        ' Adds three slots; for example, a 4-field row becomes length 7 and
                        ' indexes 4, 5 and 6 receive origin, destination and distance.
                        ReDim Preserve V(V.Length + 2)

                        V(V.Length - 3) = Rs.Item(L - 1).ToReseau.mNoeudOri
                        V(V.Length - 2) = Rs.Item(L - 1).ToReseau.mNoeudDest
                        ' CStr formats the distance with the current culture.
                        V(V.Length - 1) = CStr(Rs.Item(L - 1).ToReseau.DistanceOriDest)
                        VarsO.SetValues(V)

                        CpV.RempliTab(VarsO, True)
                    Next

                    CpV.RempliFin()

                    CpV.CloseTable()
                    CpVO.CloseTable()
                    IO.File.Copy(CpV.Fichier, CpVO.Fichier, True)
                    IO.File.Delete(CpV.Fichier)


                    AjouteMSH(FicOut & ".msh", "", True)
                End If

            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Reuses the DessinVilles form when one exists. Otherwise it creates one, wires Compile to
    ''' onCompile, attaches this control, shows it and hides it. The group name is put back
    ''' afterwards so the save targets the group selected before the form was set up.
    ''' </summary>
    Public Sub EnregistrerGroupePointsSelectionne()
        If mCarte Is Nothing Then Exit Sub
        Dim TypeGroupe As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TypeGroupe
            Case Fonctions.TypeDeParent.Point
                Dim Nc As String
                If DVilles Is Nothing Then

                    Nc = mPanelDC.NomGroupe.Text
                    DVilles = New Selrazo.Carte.Formes.Dessin.Points.DessinVilles(AppliForm)
                    AddHandler DVilles.Compile, AddressOf onCompile
                    DVilles.SetCarteControl(Me)
                    DVilles.Show()
                    DVilles.Visible = False
                    mPanelDC.NomGroupe.Text = Nc
                End If
                ' The save uses the current panel group name, and the form is closed once the save
                ' returns.
                DVilles.EnregistrerPointsGroupeSous(mPanelDC.NomGroupe.Text)
                DVilles.Close()

            Case Else
                If mCarte.Points.Count > 0 Then
                    LANGMESSAGES.GetAvertissement("Carte.6")
                Else
                    LANGMESSAGES.GetAvertissement("Carte.6")
                End If


        End Select
    End Sub
    ''' <summary>
    ''' Same form setup as the group save, used here to open the values of the selected group's
    ''' points.
    ''' </summary>
    Public Sub OuvreValeursPointsGroupeSelectionne()
        If mCarte Is Nothing Then Exit Sub
        Dim TypeGroupe As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TypeGroupe
            Case Fonctions.TypeDeParent.Point
                Dim Nc As String
                If DVilles Is Nothing Then
                    Nc = mPanelDC.NomGroupe.Text
                    DVilles = New Selrazo.Carte.Formes.Dessin.Points.DessinVilles(AppliForm)
                    AddHandler DVilles.Compile, AddressOf onCompile
                    DVilles.SetCarteControl(Me)
                    DVilles.Show()
                    DVilles.Visible = False
                    mPanelDC.NomGroupe.Text = Nc
                End If
                DVilles.OuvreValeursPoints(mPanelDC.NomGroupe.Text)
                DVilles.Close()

            Case Else
                If mCarte.Points.Count > 0 Then
                    LANGMESSAGES.GetAvertissement("Carte.6")
                Else
                    LANGMESSAGES.GetAvertissement("Carte.6")
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Exits silently when there is no map, no point layer, or IsExpire(False) is true. Otherwise
    ''' it writes the map's Point-type layers to Path, and any exception becomes a warning.
    ''' </summary>
    Public Sub SauverVillesMSH(ByVal Path As String)
        If mCarte Is Nothing Then Exit Sub
        If mCarte.Points.Count = 0 Then Exit Sub

        If IsExpire(False) Then Exit Sub

        Dim SELRAZO2M As New Formats.MSH.MyMIGtoMSH
        AddHandler SELRAZO2M.Infolog, AddressOf onInfoLog
        Try
            SELRAZO2M.Save(Path, mCarte.mListeCouches, mCarte.Projection, mCarte.OrigineBounds, Fonctions.TypeDeParent.Point)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' The geocoding result is opened only after OK, and only when a map with a projection exists.
    ''' The file is opened in direct mode with a redraw. The Compile handler is detached before the
    ''' form is closed.
    ''' </summary>
    Public Sub GeocodeVilles()
        Dim FormGeo As New Geocodage.Formes.Geocodage(AppliForm)
        AddHandler FormGeo.Compile, AddressOf onCompile
        AddHandler FormGeo.AffichePGM, AddressOf onAffichePGM
        If FormGeo.ShowDialog = DialogResult.OK Then
            If mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.37")
                Exit Sub
            End If

            If mCarte.Projection Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.38")
                Exit Sub
            End If

            OuvrePositionsVillesSELRAZO(FormGeo.FileOut, True, True)

        End If


        RemoveHandler FormGeo.Compile, AddressOf onCompile
        FormGeo.Close()

    End Sub
    ''' <summary>
    ''' Returns the new points layer, or Nothing when the user cancels or the checks fail. With
    ''' Direct, coordinates are taken as being in the default projection and the columns are found
    ''' by name. Otherwise the user picks the columns and the projection in MMTChoixXYID.
    ''' </summary>
    Public Function OuvrePositionsVillesSELRAZO(ByVal Path As String, ByVal Redessine As Boolean, ByVal Direct As Boolean) As Couches.MyCoucheFactory
        '=========================================================
        'Ouverture et Affichage des positions de "Villes" 
        'Format du fichier "Longitude" , "latitude" , "Nom de la ville"
        '=============================================================
        Dim TV As Couches.MyVilles   'Variable temporaire pour ranger les villages
        Dim Ville As Couches.MyVille 'Variable temporaire pour ranger les villages

        Dim Nom As String
        Dim NomT As String     'Permet d'extraire le nom de la couche
        Dim Indexe As Integer  'Permet de choisir un nom pour la couche différent d'une autre couche

        Dim ip As Integer       ' Index Variables de positions LNG/LAT et d'identifiant
        Dim ix As Integer = -1  ' --
        Dim iy As Integer = -1  ' --

        Dim Tb As MyTable       ' Fichier MMT
        Dim PT As MyProjectionTransform

        ' In direct mode the first column named LONGITUDE, LNG or LONG and the first named
        ' LATITUDE or LAT are used, compared in upper case. ip keeps its default of 0, so the
        ' first column is the identifier candidate.
        If Direct Then
            If mCarte.Projection IsNot Nothing Then
                PT = New MyProjectionTransform
                PT.ProjectionSource = MyProjections.GetDefautProjection
                PT.ProjectionDestination = mCarte.Projection
            End If

            ' The TEMP.ImportPoints copy is made before the table opens. It serves later both for
            ' identifier creation and as the file passed with CopieFicSansDecomp.
            IO.File.Copy(Path, RenvoiFichier("TEMP.ImportPoints", ".selrazo", False), True)

            Tb = New MyTable
            Tb.Fichier = Path
            With Tb.VariablesAttributs
                For V As Integer = 0 To .Count - 1
                    Select Case ((.Item(V).Nom).ToUpper)
                        Case "LONGITUDE", "LNG", "LONG"
                            ix = V
                            Exit For
                    End Select
                Next
                For V As Integer = 0 To .Count - 1
                    Select Case ((.Item(V).Nom).ToUpper)
                        Case "LATITUDE", "LAT"
                            iy = V
                            Exit For
                    End Select
                Next
            End With
        Else
            Dim FMC As New Formes.Variables.MMTChoixXYID
            FMC.MmtOuvre1.Fichier = Path
            Dim Rep As DialogResult
            Rep = FMC.ShowDialog
            ' Cancelling returns Nothing before any layer is added.
            If Rep = DialogResult.Cancel Then Exit Function
            ' A transform is built only when the user chose a source projection and the map has
            ' one; otherwise the values are used unchanged.
            If FMC.PR IsNot Nothing And mCarte.Projection IsNot Nothing Then

                PT = New MyProjectionTransform
                PT.ProjectionSource = FMC.PR
                PT.ProjectionDestination = mCarte.Projection

            End If
            IO.File.Copy(FMC.MmtOuvre1.Fichier, RenvoiFichier("TEMP.ImportPoints", ".selrazo", False), True)
            Tb = New MyTable
            Tb.Fichier = FMC.MmtOuvre1.Fichier
            With Tb.VariablesAttributs

                ' A negative index is treated below as a column that was not found.
                ip = .IndiceVariable(FMC.ID)
                ix = .IndiceVariable(FMC.IX)
                iy = .IndiceVariable(FMC.IY)
            End With
        End If
        ' For example, a table with only NOM and LAT leaves ix at -1, so warning Carte.40 is
        ' shown, the table is closed and Nothing is returned.
        If ix < 0 Or iy < 0 Then
            LANGMESSAGES.GetAvertissement("Carte.40")
            Tb.CloseTable()
            Exit Function
        End If
        ' Both coordinate columns must be numeric. Message Carte.41 fills its LNG placeholder
        ' through GetStringByNumber, and ##LAT## is replaced separately.
        If Not (MyVariable.IsTypeNumeric(Tb.mVariables.Item(ix).mType)) Or Not (MyVariable.IsTypeNumeric(Tb.mVariables.Item(iy).mType)) Then
            LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Carte.41", "LNG", Tb.mVariables.Item(ix).Nom).Replace("##LAT##", Tb.mVariables.Item(iy).Nom))
            Tb.CloseTable()
            Exit Function
        End If

        'Si l'Identifiant n'est pas un identifiant alors on le change
        If Not Base.MyFichier.IsIDVar(Tb.Fichier, ip) Then
            Base.MyFichier.SetHandle(Me)
            Dim NomIDVar As String = Base.MyFichier.CreateIDVar(Tb.Fichier, "TEMP.ImportPoints", "ID")
            Base.MyFichier.RemoveHandle(Me)
            Tb.CloseTable()
            Tb.Fichier = RenvoiFichier("TEMP.ImportPoints", ".selrazo", False)
            With Tb.VariablesAttributs
                ip = .IndiceVariable(NomIDVar)
            End With
        End If

        ' The layer name is the upper-cased file name without its extension. If VILLES is taken,
        ' the loop tries VILLES0, VILLES1 and so on until a free key is found.
        Dim FI As New IO.FileInfo(Path)
        Nom = IO.Path.GetFileNameWithoutExtension(FI.Name).ToUpper


        'Pour choisir le nom de la couche
        NomT = Nom
        Indexe = 0
        While mCarte.mListeCouches.CleExiste(NomT)
            NomT = Nom & (Indexe).ToString
            Indexe += 1
        End While

        'Crée une nouvelle couche de la classe "MyVilles" et l'initialise
        TV = New Couches.MyVilles()
        ' The layer is registered in the map before any point is added to it.
        mCarte.mListeCouches.Add(NomT, TV)

        ' Rows run from 1 to Tb.N. A row whose coordinates fail CDbl, or whose fields are missing,
        ' is skipped by the empty Catch. CDbl parses with the current culture.
        For i As Integer = 1 To Tb.N
            Dim LigneTxt() As String = Tb.RecupLigneTexte(i)

            Try

                Dim x As Double = CDbl(LigneTxt(ix))
                Dim y As Double = CDbl(LigneTxt(iy))
                If PT IsNot Nothing Then
                    ' Only the transformed X and Y are kept.
                    Dim P As New MyTriPoint(x, y)
                    P = PT.Transform(P)
                    x = P.X
                    y = P.Y
                End If

                Dim Id As String = LigneTxt(ip)

                Ville = New Couches.MyVille
                ' Each point is drawn, belongs to the new layer and takes its identifier from
                ' column ip.
                Ville.IsDessine = True
                Ville.Parent = TV
                Ville.Identifiant = Id
                Ville.Coord = New MyTriPoint(x, y)
                TV.Add(Ville)

            Catch ex As Exception
            End Try
        Next
        ' Parent and spatial index are set once, after every point has been added; the points take the layer's
        ' bullet, as PROC IMPORTPOINTS gives them.
        TV.SetParentCarte(mCarte)
        TV.ReBuildSpatialIndex()
        TV.ChangeProprietesItemsPuces()
        Tb.CloseTable()
        ' The layer is saved under its unique name before IDIndex is set.
        TV.SaveAs(NomT, mCarte, False, True)
        TV.IDIndex = ip

        ' Only when the layer has an attribute table is the temporary copy sent to that table's
        ' file, the panel switched to the new layer and the display rebound. Otherwise Nothing is
        ' returned, although the layer stays in mListeCouches.
        If TV.TableSELRAZO IsNot Nothing Then
            RaiseEvent CopieFicSansDecomp("TEMP.ImportPoints", TV.TableSELRAZO.Fichier, "")

            TV.TableSELRAZO.Fichier = TV.TableSELRAZO.Fichier

            ' The point commands above read these two panel fields, so they will act on the
            ' imported layer.
            mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Point.ToString
            mPanelDC.NomGroupe.Text = TV.NomCouche

            DataBind(Redessine)
            TV.TableSELRAZO.CloseTable()

            Return TV
        End If
        Return Nothing
    End Function

End Class
#End If
#End If
