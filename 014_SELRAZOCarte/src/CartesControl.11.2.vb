' Manages shape layers on the current map inside the map user control: saving polygon and circle
' groups, importing values into them, opening the drawing windows for polygons, circles, icons,
' tables and charts, and adding statistical reports to a layer. Most group actions parse the text
' of mPanelDC.ListeGroupe into a TypeDeParent. When no drawing window is open, they create one
' hidden and call its save or import routine. Deleting zones follows a fixed chain:
' SupprimeSelectedZone removes the zones, recomputes the bounds, gets a file prefix from
' GetPrefixMSH and saves through EnregistrerMSHSous. Only when mEnregistrementMSHReussi is set
' does it then delete table rows, shift the remaining file indexes with
' DecaleIndexPositionDansFichier and GetNbDecale, and redraw.
Imports System
Imports System.Windows.Forms
Imports System.IO
Imports SELRAZO.Parseur
Imports SELRAZO.Graph
Imports SELRAZO.Geocodage
Imports SELRAZO.Data
Imports SELRAZO.Editeur
Imports SELRAZO.Utilities
Imports SELRAZO.Stat
Imports SELRAZO.Windows
Imports SELRAZO.Config
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Linq
Imports System.Text
Imports System.Runtime.InteropServices


Partial Public Class CartesControl
    Inherits UserControl
    Implements Base.Divers.ICarteControl

#Region "Dessin Formes"

#Region "Polygones"

    ''' <summary>
    ''' Saves the polygon group named in the editor's group name field, but only when the editor's
    ''' object list is set to Polygone. Otherwise the user gets a message that depends on whether
    ''' any polygon group is loaded.
    ''' </summary>
    Public Sub EnregistrerGroupePolygonesSelectionne()
        If mCarte Is Nothing Then Exit Sub
        ' Enum.Parse needs the list text to be exactly a TypeDeParent member name; other text
        ' raises an exception that is not caught in this method.
        Dim TDP As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TDP
            Case Fonctions.TypeDeParent.Polygone
                ' Reuses the polygon drawing window if one is open. Otherwise it creates one,
                ' shows it so it initialises, and hides it at once so the user never sees it.
                If DPolys Is Nothing Then
                    Dim m As String = mPanelDC.NomGroupe.Text
                    DPolys = New Formes.Dessin.Polygones.DessinPolygones(AppliForm, Me)
                    DPolys.Show()
                    DPolys.Visible = False
                    ' Restores the group name captured before the window was created, because
                    ' showing the window may change that field.
                    mPanelDC.NomGroupe.Text = m
                End If
                DPolys.EnregistrerPolysGroupeSous(mPanelDC.NomGroupe.Text)
                ' The window is closed after the save, whether it was created just above or was
                ' already open.
                DPolys.Close()
            Case Else
                ' Picks the message: groups exist but none is selected, or no polygon group is
                ' loaded at all.
                If mCarte.mPolygones.Count > 0 Then
                    MsgBox("Aucun groupe de polygônes n'est sélectionné." & vbCrLf & vbCrLf & _
                           "Pour sélectionner un groupe de polygônes, sélectionné 'Polygone' dans la liste déroulante 'Objet' de l'éditeur de données, " & vbCrLf & _
                           "puis votre groupe de polygônes dans la liste déroulante 'Groupe'", MsgBoxStyle.Information, "Enregistrement")
                Else
                    MsgBox("Aucun groupe de polygônes n'est ouvert." & vbCrLf & vbCrLf & _
                           "Pour ouvrir un groupe de polygônes, utilisez le menu Couches --> polygônes --> Ajouter un groupe de polygônes (.msh)." & vbCrLf & _
                           "Vous pouvez aussi dessiner vos polygônes et les enregistrer au format Cynorel (.msh).", MsgBoxStyle.Information, "Enregistrement")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Same flow as EnregistrerGroupePolygonesSelectionne, but the hidden or open drawing window
    ''' imports values into the named polygon group.
    ''' </summary>
    Public Sub OuvreValeursPolygonesGroupeSelectionne()
        If mCarte Is Nothing Then Exit Sub
        Dim TDP As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TDP
            Case Fonctions.TypeDeParent.Polygone
                If DPolys Is Nothing Then
                    Dim m As String = mPanelDC.NomGroupe.Text
                    DPolys = New Formes.Dessin.Polygones.DessinPolygones(AppliForm, Me)
                    DPolys.Show()
                    DPolys.Visible = False
                    mPanelDC.NomGroupe.Text = m
                End If
                DPolys.OuvreValeursPolys(mPanelDC.NomGroupe.Text)
                DPolys.Close()
            Case Else
                If mCarte.mPolygones.Count > 0 Then
                    MsgBox("Aucun groupe de polygônes n'est sélectionné." & vbCrLf & vbCrLf & _
                           "Pour sélectionner un groupe de polygônes, sélectionné 'Polygone' dans la liste déroulante 'Objet' de l'éditeur de données, " & vbCrLf & _
                           "puis votre groupe de polygônes dans la liste déroulante 'Groupe'", MsgBoxStyle.Information, "Importation de valeurs")
                Else
                    MsgBox("Aucun groupe de polygônes n'est ouvert." & vbCrLf & vbCrLf & _
                           "Pour ouvrir un groupe de polygônes, utilisez le menu Couches --> polygônes --> Ajouter un groupe de polygônes (.msh)." & vbCrLf & _
                           "Vous pouvez aussi dessiner vos polygônes et les enregistrer au format Cynorel (.msh), vous pourrez ensuite importer des valeurs.", MsgBoxStyle.Information, "Importation de valeurs")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Writes every polygon group of the map to one .msh file, together with the map projection and
    ''' origin bounds. It does nothing when there is no map or no polygon group.
    ''' </summary>
    Public Sub SauverPolygonesMSH(ByVal Path As String)
        If mCarte Is Nothing Then Exit Sub
        If mCarte.mPolygones.Count = 0 Then Exit Sub
        Dim oSELRAZO As New Formats.MSH.MyMIGtoMSH
        ' Progress and log messages from the writer are routed to onInfoLog for the duration of
        ' the save.
        AddHandler oSELRAZO.Infolog, AddressOf onInfoLog
        Try
            oSELRAZO.Save(Path, mCarte.mPolygones, mCarte.mProjection, mCarte.OrigineBounds)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
        End Try
    End Sub


    ''' <summary>
    ''' Always opens a new visible polygon drawing window and stores it in DPolys. The save and
    ''' import methods above then reuse that instance.
    ''' </summary>
    Public Function DessinPolygones()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de dessiner des polygônes.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Function
        End If

        DPolys = New Formes.Dessin.Polygones.DessinPolygones(AppliForm, Me)
        DPolys.Show()
    End Function

#End Region

#Region "Cercles"

    ''' <summary>
    ''' Creates a circle group in two modal steps: the group name first, then the properties.
    ''' Cancelling either dialog adds nothing to the map.
    ''' </summary>
    Public Sub CreerCoucheCercles()
        If mCarte Is Nothing Then Exit Sub
        ' The name dialog receives the existing circle groups, presumably so it can check the name
        ' against them.
        Dim AG As New Formes.Dessin.Cercles.AddGroupe(mCarte.mCercles)
        If AG.ShowDialog() = DialogResult.OK Then
            Dim Cercles As New Couches.Cercles.MyCercles

            ' The properties dialog edits its own circle set, exposed as oDCP.mCercles, rather
            ' than the new group directly.
            Dim oDCP As New Formes.Dessin.Cercles.DessinCerclesProprietes(mCarte, Cercles)

            If oDCP.ShowDialog() = DialogResult.OK Then

                'Set Proprietes
                Cercles.GetProprietesFromCercles(oDCP.mCercles)
                oDCP.mCercles.Dispose()
                Cercles.SetParentCarte(mCarte)
                ' The group is keyed by the name typed in the first dialog. It is then fetched
                ' back by that same key to open the identifier window non-modally.
                mCarte.mCercles.Add(AG.NomGR.Text, Cercles)

                Dim ICNL As New Formes.Dessin.Cercles.DessinCerclesIdentifiant(Nothing, AppliForm, Me, mCarte.mCercles(AG.NomGR.Text))
                ICNL.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the circle radius dialog for the selected circle group. When zones are selected, it
    ''' passes their file indexes so the dialog works on that selection.
    ''' </summary>
    Public Sub RayonCercles()
        Dim TDP As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TDP
            Case Fonctions.TypeDeParent.Cercle

                Dim myIatributable As Base.Divers.IAttributable = GetIAttributableSelected()

                ' With an empty selection, the dialog is built without an index list. Nothing is
                ' done here after either dialog closes, whatever its result.
                If mSelectedIDs.Count > 0 Then
                    Dim Ai As ArrayList = GetArrayFichierIndexSelection()
                    Dim CRC As New Formes.Dessin.Cercles.ChoixRayonCercles(Me, myIatributable, Ai)
                    If CRC.ShowDialog() = DialogResult.OK Then

                    End If

                Else
                    Dim CRC As New Formes.Dessin.Cercles.ChoixRayonCercles(Me, myIatributable)
                    If CRC.ShowDialog() = DialogResult.OK Then

                    End If

                End If
            Case Else
                ' Same message choice as for polygons, based on whether any circle group is
                ' loaded.
                If mCarte.mCercles.Count > 0 Then
                    MsgBox("Aucun groupe de Cercles n'est sélectionné." & vbCrLf & vbCrLf & _
                           "Pour sélectionner un groupe de Cercles, sélectionné 'Cercle' dans la liste déroulante 'Objet' de l'éditeur de données, " & vbCrLf & _
                           "puis votre groupe de Cercles dans la liste déroulante 'Groupe'", MsgBoxStyle.Information, "Enregistrement")
                Else
                    MsgBox("Aucun groupe de Cercles n'est ouvert." & vbCrLf & vbCrLf & _
                           "Pour ouvrir un groupe de Cercles, utilisez le menu Couches --> Cercles --> Ajouter un groupe de Cercles (.msh)." & vbCrLf & _
                           "Vous pouvez aussi dessiner vos Cercles et les enregistrer au format Cynorel (.msh).", MsgBoxStyle.Information, "Enregistrement")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Circle counterpart of EnregistrerGroupePolygonesSelectionne: it reuses or creates a hidden
    ''' DessinCercles window, saves the named group, and closes the window.
    ''' </summary>
    Public Sub EnregistrerGroupeCerclesSelectionne()
        If mCarte Is Nothing Then Exit Sub
        Dim TDP As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TDP
            Case Fonctions.TypeDeParent.Cercle
                If DCercles Is Nothing Then
                    Dim m As String = mPanelDC.NomGroupe.Text
                    DCercles = New Formes.Dessin.Cercles.DessinCercles(AppliForm, Me)
                    DCercles.Show()
                    DCercles.Visible = False
                    ' Restores the group name the user had, which creating the window may change.
                    mPanelDC.NomGroupe.Text = m
                End If
                DCercles.EnregistrerCerclesGroupeSous(mPanelDC.NomGroupe.Text)
                DCercles.Close()
            Case Else
                If mCarte.mCercles.Count > 0 Then
                    MsgBox("Aucun groupe de Cercles n'est sélectionné." & vbCrLf & vbCrLf & _
                           "Pour sélectionner un groupe de Cercles, sélectionné 'Cercle' dans la liste déroulante 'Objet' de l'éditeur de données, " & vbCrLf & _
                           "puis votre groupe de Cercles dans la liste déroulante 'Groupe'", MsgBoxStyle.Information, "Enregistrement")
                Else
                    MsgBox("Aucun groupe de Cercles n'est ouvert." & vbCrLf & vbCrLf & _
                           "Pour ouvrir un groupe de Cercles, utilisez le menu Couches --> Cercles --> Ajouter un groupe de Cercles (.msh)." & vbCrLf & _
                           "Vous pouvez aussi dessiner vos Cercles et les enregistrer au format Cynorel (.msh).", MsgBoxStyle.Information, "Enregistrement")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Imports values into the named circle group through the same hidden-window pattern, closing
    ''' the window afterwards.
    ''' </summary>
    Public Sub OuvreValeursCerclesGroupeSelectionne()
        If mCarte Is Nothing Then Exit Sub
        Dim TDP As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)
        Select Case TDP
            Case Fonctions.TypeDeParent.Cercle
                If DCercles Is Nothing Then
                    Dim m As String = mPanelDC.NomGroupe.Text
                    DCercles = New Formes.Dessin.Cercles.DessinCercles(AppliForm, Me)
                    DCercles.Show()
                    DCercles.Visible = False
                    mPanelDC.NomGroupe.Text = m
                End If
                DCercles.OuvreValeursCercles(mPanelDC.NomGroupe.Text)
                DCercles.Close()
            Case Else
                If mCarte.mCercles.Count > 0 Then
                    MsgBox("Aucun groupe de Cercles n'est sélectionné." & vbCrLf & vbCrLf & _
                           "Pour sélectionner un groupe de Cercles, sélectionné 'Cercles' dans la liste déroulante 'Objet' de l'éditeur de données, " & vbCrLf & _
                           "puis votre groupe de Cercles dans la liste déroulante 'Groupe'", MsgBoxStyle.Information, "Importation de valeurs")
                Else
                    MsgBox("Aucun groupe de Cercles n'est ouvert." & vbCrLf & vbCrLf & _
                           "Pour ouvrir un groupe de Cercles, utilisez le menu Couches --> Cercles --> Ajouter un groupe de Cercles (.msh)." & vbCrLf & _
                           "Vous pouvez aussi dessiner vos Cercles et les enregistrer au format Cynorel (.msh), vous pourrez ensuite importer des valeurs.", MsgBoxStyle.Information, "Importation de valeurs")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Writes all circle groups with the map projection and origin bounds. It does nothing when
    ''' there is no map or no circle group.
    ''' </summary>
    Public Sub SauverCerclesMSH(ByVal Path As String)
        If mCarte Is Nothing Then Exit Sub
        If mCarte.mCercles.Count = 0 Then Exit Sub
        Dim oSELRAZO As New Formats.MSH.MyMIGtoMSH
        AddHandler oSELRAZO.Infolog, AddressOf onInfoLog
        Try
            oSELRAZO.Save(Path, mCarte.mCercles, mCarte.mProjection, mCarte.OrigineBounds)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
        End Try
    End Sub

    ''' <summary>
    ''' Opens a new visible circle drawing window and keeps it in DCercles for the save and import
    ''' methods above.
    ''' </summary>
    Public Function DessinCercles()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de dessiner des polygônes.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Function
        End If
        DCercles = New Formes.Dessin.Cercles.DessinCercles(AppliForm, Me)
        DCercles.Show()
    End Function

#End Region

#Region "Icones"

    ''' <summary>
    ''' Opens the icon drawing window. The control is attached with SetCarteControl after
    ''' construction rather than through the constructor.
    ''' </summary>
    Public Function DessinIcones()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de dessiner des icônes.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Function
        End If

        DIcones = New Formes.Dessin.Icones.DessinIcones(AppliForm)
        DIcones.SetCarteControl(Me)
        DIcones.Show()
    End Function

#End Region

#Region "Rapports Statistiques"

    ''' <summary>
    ''' Loads a statistical report from a file and attaches it to the selected layer, which must
    ''' have an attribute table.
    ''' </summary>
    Public Function AjouteRAPP(ByVal Path As String)
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'ajouter des rapports statistiques.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Function
        End If

        Dim myIRapportable As Base.Divers.IRapportable = GetIRapportableSelected()
        If myIRapportable Is Nothing Then Exit Function

        If Not myIRapportable.TableSELRAZO Is Nothing Then
            Dim osR As Couches.Rapports.MyRapportStatistique = Serialisation.MyOuverture.LoadRAPPORT(Path)

            If osR IsNot Nothing Then
                ' GetFreeID with the "Rapport stat " prefix gives an ID not yet used in the
                ' layer's report collection.
                osR.ID = myIRapportable.RapportStatistiques.GetFreeID("Rapport stat ")
                ' The report is placed at the mouse position, converted from screen to control
                ' coordinates.
                osR.Position = PointToClient(Cursor.Position)
                ' The report is added before the properties dialog opens so the dialog works on
                ' the live object. On cancel it is removed again by its ID.
                myIRapportable.RapportStatistiques.Add(osR)
                Dim DRP As Formes.Dessin.Rapports.DessinRapportsProprietes = New Formes.Dessin.Rapports.DessinRapportsProprietes(myIRapportable, osR)
                If DRP.ShowDialog() = DialogResult.OK Then
                    myIRapportable.RedrawRapports()
                    ' Only the file IDs covering the report's bounds are recomputed, so
                    ' RedrawBMPFinalPartiel rebuilds just that region before the panel repaints.
                    mCarte.mFileIDs = Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, osR.GetBounds())
                    mCarte.RedrawBMPFinalPartiel()
                    P.Invalidate()
                Else
                    myIRapportable.RapportStatistiques.Remove(osR.ID)
                End If
            Else
                MsgBox("Le rapport choisi n'est pas valide !", MsgBoxStyle.Information, "Avertissement")
            End If
        Else
            MsgBox("Le couche sélectionnée ne possède pas de données attributaires !", MsgBoxStyle.Information, "Avertissement")
        End If

    End Function

#End Region
#End Region

#Region "Utilisaires Dessin"
    ''' <summary>
    ''' Opens the report manager for the selected layer after the map and IsExpire checks. It does
    ''' nothing silently when no layer is selected.
    ''' </summary>
    Public Function DessinGestionRapport()
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'ajouter des rapports statistiques.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Function
        End If
        If IsExpire(False) Then Exit Function

        Dim myIRapportable As Base.Divers.IRapportable = GetIRapportableSelected()
        If Not myIRapportable Is Nothing Then
            If Not myIRapportable.TableSELRAZO Is Nothing Then
                Dim DR As New Formes.Dessin.Rapports.DessinRapports(Me, myIRapportable)
                DR.ShowDialog()
            Else
                MsgBox("La couche sélectionnée ne possède pas de données attributaires", MsgBoxStyle.Information, "Rapports statistiques")
            End If
        End If
    End Function

    ''' <summary>
    ''' Shows the symbol properties dialog modally; the result is not used here.
    ''' </summary>
    Function GestionSymbol()
        Dim SP As New Utilities.Formes.Proprietes.SymboleProprietes
        SP.ShowDialog()
    End Function

    ''' <summary>
    ''' Shows the symbol library dialog modally; the result is not used here.
    ''' </summary>
    Function GestionBibliothequeSymbol()
        Dim SP As New Utilities.Formes.Proprietes.SymbolesBibliotheque
        SP.ShowDialog()
    End Function


    ''' <summary>
    ''' Opens the table drawing dialog on the map's table collection.
    ''' </summary>
    Public Sub DessinTableaux()
        If mCarte Is Nothing Then Exit Sub
        Dim DT As New Utilities.Formes.Tableaux.DessinTableaux(AppliForm, mCarte.mTableaux)
        DT.ShowDialog()
    End Sub

    'Graphiques
    Public Sub DessinGraphiques()
        ' After the chart dialog closes, charts and the final bitmap are fully redrawn whatever
        ' the dialog result.
        If mCarte Is Nothing Then Exit Sub
        Dim DT As New Formes.Dessin.Graphiques.DessinGraphiques(mCarte.mGraphiques)
        DT.ShowDialog()
        mCarte.RedrawGraphiques()
        mCarte.RedrawBMPFinal()
        P.Invalidate()
    End Sub

    'Zone de Chalandise
    Public Sub ZoneChalandise()
        ' The isochrone object gets its parent map before SetProprietes, which opens its settings.
        If mCarte Is Nothing Then Exit Sub
        mCarte.mIsochrone.SetParentCarte(mCarte)
        mCarte.mIsochrone.SetProprietes()
    End Sub

    Function ClockWiseZone()
        ' When there is no map, a localised message is shown and the function exits on the same
        ' line.
        If mCarte Is Nothing Then MsgBox(Fonctions.Lang.GetString("CarteControl.Message41") & vbCrLf & Fonctions.Lang.GetString("CarteControl.Message51"), _
                                         MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message10")) : Exit Function
        ' Reorients the selected layer's shapes clockwise and redraws only that layer.
        Dim oI As Base.Divers.IAttributable = GetIAttributableSelected()
        If Not oI Is Nothing Then
            oI.OrienteClockWise()
            oI.Redraw()
        End If
    End Function

    Function CreerGroupeZones()
        If mCarte Is Nothing Then MsgBox(Fonctions.Lang.GetString("CarteControl.Message41") & vbCrLf & Fonctions.Lang.GetString("CarteControl.Message51"), _
                                         MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message10")) : Exit Function
        ' Opens the zone group dialog modally, bound to this control.
        Dim mGF As New Formes.Duplication.GroupesZones
        mGF.SetCarteControl(Me)
        mGF.ShowDialog()
    End Function

    Function DecouperZone()
        If mCarte Is Nothing Then MsgBox(Fonctions.Lang.GetString("CarteControl.Message41") & vbCrLf & Fonctions.Lang.GetString("CarteControl.Message52"), _
                                         MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message10")) : Exit Function
        ' Switches the editor to the base map, clears the selection and sets IsControlPressed to
        ' True, then shows instructions. No zone is cut in this method.
        mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString
        mSelectedIDs.Clear()
        IsControlPressed = True
        MsgBox(Fonctions.Lang.GetString("CarteControl.Message53") & vbCrLf & Fonctions.Lang.GetString("CarteControl.Message54"), _
               MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message10"))
    End Function

    'Rajouter une zone
    Function DessinZone()
        ' A zone identifier window without a zone ID is used to add a new zone.
        Dim DZ As New Formes.Dessin.Cartes.DessinZonesIdentifiant(AppliForm, Me)
        DZ.Show()
    End Function

    'Modifier une zone
    Function ModifZone()
        ' Only the first selected zone is edited, even when several are selected.
        If mSelectedIDs.Count > 0 Then
            Dim oMyCarte As Base.MyCarte = mCarte(mSelectedIDs(0))
            If Not oMyCarte Is Nothing Then
                Dim DZ As New Formes.Dessin.Cartes.DessinZonesIdentifiant(AppliForm, Me, oMyCarte.ID)
                DZ.Show()
            End If
        End If
    End Function

    'Supprimer les zones selectionnées
    Function SupprimeSelectedZone(ByVal IsSauvegarde As Boolean)
        ' Deletes the selected zones. When IsSauvegarde is True, it also saves the reduced base
        ' map and resyncs its attribute table; when False, only the in-memory removal and
        ' selection clear happen.
        If mSelectedIDs.Count > 0 Then
            Dim CIDs As New ArrayList
            Dim CIndexs As New ArrayList
            ' Selected IDs that no longer resolve to a zone are skipped. File indexes are captured
            ' before removal because the table rows are deleted by position later.
            For i As Integer = 0 To mSelectedIDs.Count - 1
                Dim os As Base.MyCarte = mCarte(mSelectedIDs(i))
                If Not os Is Nothing Then
                    CIndexs.Add(os.IndexPostionDansFichier)
                    CIDs.Add(os.ID)
                End If
            Next

            mCarte.Remove(CIDs, True)
            ClearSelected()
            If IsSauvegarde Then
                ' Keeps the current bounds and the old origin, computes a new origin from the
                ' remaining zones, and passes all three to SetNewOrigineBounds.
                Dim Bki As Parseur.GeoProjections.MyRectangleF = mCarte.Bounds
                Dim Ori As Parseur.GeoProjections.MyRectangleF = mCarte.OrigineBounds
                Dim PrefMSH As String
                Dim NewOtig As Parseur.GeoProjections.MyRectangleF = mCarte.SetOrigineBounds()
                mCarte.SetNewOrigineBounds(Bki, NewOtig, Ori)

                ' With an attribute table, the user chooses between a new file name and
                ' overwriting the current base map. Without one, a new name is always requested.
                If Not mCarte.TaSELRAZO Is Nothing Then
                    If MsgBox("Voulez-vous enregistrer le fond de carte sous un nouveau nom ?" & vbCrLf & vbCrLf & _
                           "Ne pas sauvegarder sous un autre nom engendre la perte du fond de carte d'origine.", MsgBoxStyle.YesNo, "Sauvegarde") = MsgBoxResult.Yes Then
                        PrefMSH = GetPrefixMSH()
                    Else
                        ' Keeping the current name reuses the .selrazo path without its extension,
                        ' so the saved .msh replaces the original base map. That is the loss the
                        ' question warns about.
                        PrefMSH = mCarte.TaSELRAZO.Fichier.Substring(0, Me.mCarte.TaSELRAZO.Fichier.LastIndexOf("."))
                    End If
                Else
                    PrefMSH = GetPrefixMSH()
                End If

                ' GetPrefixMSH returns Nothing when the save dialog is cancelled, and the whole
                ' save is then abandoned.
                If PrefMSH = Nothing Then
                    MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Sauvegarde")
                Else
                    EnregistrerMSHSous(PrefMSH)
                    ' After a successful EnregistrerMSHSous, TaSELRAZO is never Nothing, so this
                    ' block also runs for maps that started without a table. If the save threw,
                    ' TaSELRAZO is unchanged.
                    If mEnregistrementMSHReussi AndAlso Not mCarte.TaSELRAZO Is Nothing Then
                        ' Rows are deleted by the file positions captured before removal. Indexes
                        ' are then shifted and the ID index rebuilt, so that each zone points to
                        ' its new row.
                        mCarte.TaSELRAZO.DeleteRows(CIndexs)
                        DecaleIndexPositionDansFichier(CIndexs)
                        mCarte.ConstruitIDIndex()
                        ' Point data is opened if needed before the editor is reloaded from the
                        ' table file and rebound.
                        If Not mCarte.IsOpenPTS Then
                            mCarte.OpenPTS()
                            mCarte.OpenPTSItems()
                        End If
                        OpenPtsGroupeSelected() 'Charger les PTS si besoin
                        mDC.OuvreDonnees(mCarte.TaSELRAZO.Fichier)
                        mPanelDC.Text = mCarte.TaSELRAZO.Fichier
                        DCBind()
                    End If
                    ' Two progress steps, one for each redraw that follows.
                    InitialiseProgressBar(2)
                    onDemarreProgress()
                    mCarte.RedrawContours()
                    mCarte.RedrawBMPFinal()
                    onFinProgress()
                    P.Invalidate()
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Lowers each remaining zone's file index by the number of deleted indexes below it. For
    ''' example, with {2, 5} deleted, a zone at 7 moves to 5 and a zone at 4 moves to 3.
    ''' </summary>
    Private Function DecaleIndexPositionDansFichier(ByVal SupprIndex As ArrayList)
        Dim Is1() As Object = SupprIndex.ToArray
        Array.Sort(Is1)
        For i As Integer = 0 To mCarte.Count - 1
            Dim os As Base.MyCarte = mCarte(i)
            Dim Nb As Integer = GetNbDecale(Is1, os.IndexPostionDansFichier)
            os.IndexPostionDansFichier -= Nb
        Next
    End Function

    ''' <summary>
    ''' Counts the entries of T strictly smaller than i. T holds Objects, so the comparison is
    ''' resolved at run time.
    ''' </summary>
    Private Function GetNbDecale(ByVal T() As Object, ByVal i As Integer) As Integer
        Dim Nb As Integer = 0
        For j As Integer = 0 To T.Length - 1
            If i > T(j) Then Nb += 1
        Next
        Return Nb
    End Function

    ''' <summary>
    ''' Asks for a .msh file name and returns it without its extension, so "carte.msh" gives
    ''' "carte". When the dialog is cancelled, the function ends without a Return and yields
    ''' Nothing.
    ''' </summary>
    Friend Function GetPrefixMSH() As String
        Dim SF As New Windows.Forms.Librairies.SaveFile
        SF.InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        SF.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
        SF.IsValideNameCouche = True
        Dim Résultat As DialogResult = SF.ShowDialog()
        If Résultat = DialogResult.OK Then
            Dim Pref As String = SF.FileName.Substring(0, SF.FileName.LastIndexOf("."))

            ' When the map has a table and the new name differs from its file name (compared
            ' case-insensitively), the .selrazo file is copied, overwriting any existing copy, so
            ' the new base map keeps its attribute data.
            If Not mCarte.TaSELRAZO Is Nothing Then 'si la carte est basé sur un fichier Selrazo
                If Pref.ToLower & ".selrazo" <> Me.mCarte.TaSELRAZO.Fichier.ToLower Then System.IO.File.Copy(mCarte.TaSELRAZO.Fichier, Pref & ".selrazo", True)
            End If

            Return Pref
        End If
    End Function

    ''' <summary>
    ''' Set to False at the start of each EnregistrerMSHSous and to True only after the save and the
    ''' file name updates succeed. SupprimeSelectedZone checks it before touching the table.
    ''' </summary>
    Private mEnregistrementMSHReussi As Boolean

    ''' <summary>
    ''' Pref has no extension. Both the .msh and the .selrazo names are built from it.
    ''' </summary>
    Friend Sub EnregistrerMSHSous(ByVal Pref As String)
        mEnregistrementMSHReussi = False
        Dim oSELRAZO As New Formats.MSH.MyMIGtoMSH
        AddHandler oSELRAZO.Infolog, AddressOf onInfoLog
        Try
            ' Saves the map zones as polygons. The final argument is True only when the map has no
            ' attribute table yet.
            If Not Me.mCarte.TaSELRAZO Is Nothing Then
                oSELRAZO.Save(Pref, mCarte, mCarte.Bounds, Formats.MSH.MyMIGtoMSH.ShapesEnum.Polygon, False)
            Else
                oSELRAZO.Save(Pref, mCarte, mCarte.Bounds, Formats.MSH.MyMIGtoMSH.ShapesEnum.Polygon, True)
            End If
            ' After a save, the map points to the new .msh and .selrazo files. An empty table
            ' object is created first when the map had none.
            Me.mCarte.FichierSourceMSH = Pref & ".msh"
            If Me.mCarte.TaSELRAZO Is Nothing Then Me.mCarte.TaSELRAZO = New Data.MyTable
            Me.mCarte.TaSELRAZO.Fichier = Pref & ".selrazo"
            mEnregistrementMSHReussi = True

        Catch ex As Exception
            ' On failure the error is shown and the flag stays False, so the table update in
            ' SupprimeSelectedZone is skipped.
            MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
        End Try


    End Sub

#End Region

End Class
