' Provides the map control's commands for redrawing labels, opening identifier editors, managing
' network groups, setting altitude and handling GPS traces. Most network commands read the object
' type and group name shown in mPanelDC.ListeGroupe and mPanelDC.NomGroupe, parse the type into
' TypeDeParent and look the group up in mCarte.mReseaux, so they act only when that panel shows a
' network group. Commands that change what is drawn follow one order: update the layer, rebuild
' the final bitmap through mCarte, then invalidate P so the control repaints. Points derived from
' a network are saved through MyMIGtoMSH, their attribute table gets successor columns, and the
' pair is reloaded as a layer through AjouteMSH.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Imports SELRAZO.Utilities
Imports SELRAZO.Config
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Data
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formes.Dessin
Imports SELRAZO.Carte.Formes.Dessin.Points
Imports SELRAZO.Carte.Formes.Dessin.Reseaux
Imports SELRAZO.Carte.Formes.Dessin.Traces
Imports SELRAZO.Carte.Formes.Dessin.Polygones
Imports SELRAZO.Carte.Formes.Dessin.Cercles
Imports SELRAZO.Carte.Formes.Dessin.Flux
Imports SELRAZO.Carte.Formes.Dessin.Textes
Imports SELRAZO.Carte.Formes.Dessin.Cartes
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Matrices
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Textes
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Couches.Zoom
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Carte.Formats
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Carte.Formats.Externes
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections

#Region "CartesControl"
Partial Public Class CartesControl
       Inherits System.Windows.Forms.UserControl
       Implements ICarteControl

#Region "Dessiner"

#Region "Ajouter des actions sur les objets"

#Region "Etiquettes"
       ''' <summary>
       ''' Redraws the labels identified by ID on the active labelable layer, once for each file ID
       ''' the map holds, then rebuilds the final bitmap and repaints. Returns True only when a
       ''' labelable layer with an attribute table is found. With no map it warns and falls through
       ''' to the default False. With no layer or no table it returns False without redrawing
       ''' anything.
       ''' </summary>
       Public Function EtiquetteChanged(ByVal ID As String) As Boolean
           If mCarte Is Nothing Then
               MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler les étiquettes.", MsgBoxStyle.Exclamation, "Avertissement")
               Exit Function
           End If
           Dim IA As IEtiquettable = GetIEtiquettable()
           If Not IA Is Nothing Then
               If Not IA.TableSELRAZO Is Nothing Then
                   Dim I As Integer
                   ' The progress bar is sized to the number of file IDs, which gives one step for
                   ' each RedrawEtiquettes call in the loop.
                   mCarte.onInitialiseProgressBar(mCarte.mFileIDs.Count)
                   onDemarreProgress()
                   For I = 0 To mCarte.mFileIDs.Count - 1
                       Dim FileID As Integer = mCarte.mFileIDs(I)
                       ' Each file ID from mFileIDs is passed plus one, so a stored ID of 0
                       ' reaches RedrawEtiquettes as 1.
                       IA.RedrawEtiquettes(ID, FileID + 1)
                   Next
                   onFinProgress()
                   ' A partial rebuild of the final bitmap follows the label redraws. Without
                   ' P.Invalidate the control would keep showing the old image until something
                   ' else makes it repaint.
                   mCarte.RedrawBMPFinalPartiel()
                   P.Invalidate()
                   Return True
               End If
           End If
           Return False
       End Function

#End Region

#Region "Identifiant"

       ''' <summary>
       ''' Opens the identifier editor that matches the parent type of the selected attributable
       ''' object. A map-level object gets the zone editor, which is not given the object, while
       ''' each other listed type receives the object as its last argument. A parent type not listed
       ''' opens nothing. Every editor is shown modeless, so the method returns at once.
       ''' </summary>
       Public Sub AjouterIdentifiantIA()
           Dim C As IAttributable = GetIAttributableSelected()
           Select Case C.TypeParent
               Case TypeDeParent.Carte
                   Dim DZF As New DessinZonesIdentifiant(AppliForm, Me)
                   DZF.Show()
               Case TypeDeParent.Point
                   Dim DZF As New DessinVillesIdentifiants(Nothing, AppliForm, Me, C)
                   DZF.Show()
               Case TypeDeParent.Polygone
                   Dim DZF As New DessinPolygonesIdentifiant(Nothing, AppliForm, Me, C)
                   DZF.Show()
               Case TypeDeParent.Reseau
                   Dim DZF As New DessinReseauxIdentifiant(Nothing, AppliForm, Me, C)
                   DZF.Show()
               Case TypeDeParent.Cercle
                   Dim DZF As New DessinCerclesIdentifiant(Nothing, AppliForm, Me, C)
                   DZF.Show()
               Case TypeDeParent.Flux
                   Dim DZF As New DessinFluxIdentifiant(Nothing, AppliForm, Me, C)
                   DZF.Show()
           End Select
       End Sub

#End Region

#Region "Réseaux"

       ''' <summary>
       ''' Creates a named network layer through two dialogs. AddGroupe asks for the group name
       ''' against the existing mReseaux collection, then DessinReseauxProprietes edits the
       ''' properties of a fresh MyReseaux. Cancelling either dialog leaves mCarte unchanged.
       ''' </summary>
       Public Sub CreerCoucheReseaux()
           If mCarte Is Nothing Then Exit Sub
           Dim P As New AddGroupe(mCarte.mReseaux)
           If P.ShowDialog = DialogResult.OK Then
               Dim R As New MyReseaux
               Dim A As New DessinReseauxProprietes(mCarte, R)
               If A.ShowDialog = DialogResult.OK Then
                   ' The properties are read from the dialog's network object before that object
                   ' is disposed, and A.mReseaux is not touched after Dispose.
                   R.GetProprietesFromReseaux(A.mReseaux)
                   A.mReseaux.Dispose()
                   ' The parent map is set before the layer is added under the chosen name. The
                   ' identifier editor is then opened on the entry fetched back from the
                   ' collection by that same name.
                   R.SetParentCarte(mCarte)
                   mCarte.mReseaux.Add(P.NomGR.Text, R)
                   Dim DID As New DessinReseauxIdentifiant(Nothing, AppliForm, Me, mCarte.mReseaux(P.NomGR.Text))
                   DID.Show()
               End If
           End If
       End Sub

       ''' <summary>
       ''' Saves a point set built from a network as a .msh file. It then adds the successors of
       ''' each point as extra columns of the .selrazo table and opens the result as a layer.
       ''' </summary>
       Private Sub EnregistrerPointsSous(ByVal Vs As MyVilles)
           If Vs Is Nothing Then Exit Sub
           Dim Resultat As DialogResult

           ' The save dialog starts in the last visited directory, offers only .msh, and is set to
           ' require a valid layer name.
           Dim Fi As New Librairies.SaveFile
           Fi.InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
           Fi.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
           Fi.IsValideNameCouche = True
           Resultat = Fi.ShowDialog
           If Resultat = DialogResult.OK Then
               ' Everything after the last dot is dropped, so the base name can take both the
               ' .msh and the .selrazo extensions.
               Dim FileN As String = Fi.FileName.Substring(0, Fi.FileName.LastIndexOf("."))
               Dim mshC As New MyMIGtoMSH
               AddHandler mshC.Infolog, AddressOf Me.onInfoLog
               Try
                   Dim I As Integer
                   Dim J As Integer
                   Dim nbsucc As Integer = 0
                   Dim maxsuccL As Integer = 0
                   ' The first pass numbers each point by its one-based position and tracks two
                   ' values that size the extra columns: nbsucc, the largest successor count, and
                   ' maxsuccL, the longest successor string. For example, points with 2, 0 and 3
                   ' successors give nbsucc = 3, so three SUCCESSEUR columns are added.
                   For I = 0 To Vs.Count - 1
                       Dim V As MyVille = Vs.Item(I)
                       V.IndexPostionDansFichier = I + 1
                       If nbsucc < V.Successeurs.Count Then nbsucc = V.Successeurs.Count
                       For J = 0 To V.Successeurs.Count - 1
                           If maxsuccL < V.Successeurs.Item(J).Length Then maxsuccL = V.Successeurs.Item(J).Length
                       Next
                   Next
                   ' Save writes under the base name FileN, and its progress messages reach
                   ' onInfoLog through the handler attached above.
                   mshC.Save(FileN, Vs, mCarte.mProjection, mCarte.OrigineBounds, True)
                   ' The attribute table is rewritten only when the save actually produced the
                   ' .msh file. The .selrazo read here is the one sitting next to it.
                   If IO.File.Exists(FileN & ".msh") Then
                       'Mise à jour du tableau associé
                       Dim TaSELRAZO As New MyTable
                       TaSELRAZO.Fichier = FileN & ".selrazo"
                       Dim vars As MyVariables = TaSELRAZO.VariablesAttributs
                       Dim vID As Integer
                       ' One numeric column is appended for each successor position, from 1 to
                       ' nbsucc, each of width maxsuccL. Every column name is requested from
                       ' vars.GetFreeName with SUCCESSEUR as the base.
                       For vID = 1 To nbsucc
                           vars.Add(vars.GetFreeName("SUCCESSEUR"), MyVariable.TypeDeVariable.Numeric, "", "Identifiant du successeur du point", maxsuccL)
                       Next
                       Dim mTable As New MyTable
                       ' The rows are written to a temporary table built from the extended
                       ' variable set, so the saved .selrazo can still be read row by row while
                       ' that table fills.
                       mTable.NouveauFichier = GetFreeFile("TEMP", "Points", "selrazo")
                       mTable.InitTab(vars)

                       For vID = 1 To TaSELRAZO.N
                           Dim L() As String = TaSELRAZO.RecupLigneTexte(vID)
                           ReDim Preserve L(L.Length - 1 + nbsucc)
                           ' Table row vID is paired with Vs.Item(vID - 1), so the rows of the
                           ' saved .selrazo must be in the same order as Vs, which is the order
                           ' numbered into IndexPostionDansFichier above.
                           Dim V As MyVille = Vs.Item(vID - 1)

                           For I = 1 To nbsucc
                               ' A point with fewer successors than nbsucc leaves its remaining
                               ' slots as Nothing, so those columns stay empty for that row.
                               If V.Successeurs.Count >= I Then
                                   L(L.Length - nbsucc + I - 1) = V.Successeurs.Item(I - 1)
                               End If
                           Next
                           vars.SetValues(L)
                           mTable.RempliTab(vars, True)
                       Next
                       mTable.RempliFin()
                       ' Both tables are closed before the copy, so the temporary table is
                       ' complete and the .selrazo can be overwritten with IO.File.Copy.
                       mTable.CloseTable()
                       TaSELRAZO.CloseTable()
                       IO.File.Copy(mTable.Fichier, TaSELRAZO.Fichier, True)
                       IO.File.Delete(mTable.Fichier)

                       ' The enriched .msh/.selrazo pair is loaded as a new layer only after the .selrazo
                       ' has been replaced.
                       AjouteMSH(FileN & ".msh", "", True)
                   End If
               Catch ex As Exception
                   ' Any exception from the save or from the table rewrite is shown in a message
                   ' box, and the method then ends.
                   MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
               End Try
           End If
       End Sub

       ''' <summary>
       ''' Runs CreerNoeuds on the network group selected in the data panel. If the group has an
       ''' attribute table, that table is then reopened in the data editor and rebound, so the
       ''' editor shows it as it stands after the call. Other object types do nothing.
       ''' </summary>
       Public Sub CreerNoeudsFictifReseau()
           If mCarte Is Nothing Then Exit Sub
           Dim I As TypeDeParent
           Dim mReseaux As MyReseaux
           Dim GName As String
           ' Enum.Parse throws when the panel text is not a TypeDeParent member name. The same
           ' parse is used by the other network commands.
           I = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
           Select Case I
               Case TypeDeParent.Reseau
                   GName = mPanelDC.NomGroupe.Text
                   mReseaux = mCarte.mReseaux(GName)
                   mReseaux.CreerNoeuds()
                   If Not mReseaux.TaSELRAZO Is Nothing Then
                       mDC.OuvreDonnees(mReseaux.TaSELRAZO.Fichier)
                       DataBind(True)
                       DCBind()
                   End If
           End Select
       End Sub

       ''' <summary>
       ''' Builds a point set from the selected network group and passes it to
       ''' EnregistrerPointsSous. That method asks for a file name, writes the points and successor
       ''' columns, and loads the result as a layer.
       ''' </summary>
       Public Sub CreerPointsFromReseau()
           If mCarte Is Nothing Then Exit Sub
           Dim I As TypeDeParent
           Dim mReseaux As MyReseaux
           Dim GName As String
           I = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
           Select Case I
               Case TypeDeParent.Reseau
                   GName = mPanelDC.NomGroupe.Text
                   mReseaux = mCarte.mReseaux(GName)
                   EnregistrerPointsSous(mReseaux.CreerPointsFromReseau)
           End Select
       End Sub

       ''' <summary>
       ''' Follows the same flow as the parameterless overload, but the points come from the group's
       ''' CreerPointsFromReseau overload that takes the given MyFordFulkerson object.
       ''' </summary>
       Public Sub CreerPointsFromReseau(ByVal Ford As MyFordFulkerson)
           If mCarte Is Nothing Then Exit Sub
           Dim I As TypeDeParent
           Dim mReseaux As MyReseaux
           Dim GName As String
           I = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
           Select Case I
               Case TypeDeParent.Reseau
                   GName = mPanelDC.NomGroupe.Text
                   mReseaux = mCarte.mReseaux(GName)
                   EnregistrerPointsSous(mReseaux.CreerPointsFromReseau(Ford))
           End Select
       End Sub

       ''' <summary>
       ''' Saves the selected network group through a DessinReseaux form. When no form is open, one
       ''' is created, shown and hidden at once so its save routine can run unseen. The group name
       ''' is read before the form is shown and written back afterwards, so the saved group is the
       ''' one the user had selected.
       ''' </summary>
       Public Sub EnregistrerGroupeReseauxSelectionne()
           If mCarte Is Nothing Then Exit Sub
           Dim I As TypeDeParent
           Dim GName As String
           I = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
           Select Case I
               Case TypeDeParent.Reseau
                   If DReseaux Is Nothing Then
                       GName = mPanelDC.NomGroupe.Text
                       DReseaux = New DessinReseaux(AppliForm, Me)
                       DReseaux.Show()
                       DReseaux.Visible = False
                       mPanelDC.NomGroupe.Text = GName
                   End If
                   DReseaux.EnregistrerReseauxGroupeSous(mPanelDC.NomGroupe.Text)
                   ' The form is closed after saving, whether it was created here or was already
                   ' open.
                   DReseaux.Close()
               ' When no network type is selected, the message depends on whether the map has any
               ' network group open at all.
               Case Else
                   If mCarte.mReseaux.Count > 0 Then
                       MsgBox(
                           "Aucun groupe de réseaux n'est sélectionné." & vbNewLine & vbNewLine & _
                           "Pour sélectionner un groupe de réseaux, sélectionné 'Reseau' dans la liste déroulante 'Objet' de l'éditeur de données, " & vbNewLine & _
                            "puis votre groupe de réseaux dans la liste déroulante 'Groupe'",
                           MsgBoxStyle.Information, "Enregistrement")
                   Else
                       MsgBox(
                           "Aucun groupe de réseaux n'est ouvert." & vbNewLine & vbNewLine & _
                           "Pour ouvrir un groupe de réseaux, utilisez le menu Couches --> Réseaux --> Ajouter un groupe de réseaux (.msh)." & vbNewLine & _
                           "Vous pouvez aussi dessiner vos réseaux et les enregistrer au format Cynorel (.msh).",
                           MsgBoxStyle.Information, "Enregistrement")
                   End If
           End Select
       End Sub

       ''' <summary>
       ''' Imports values into the selected network group with the same hidden DessinReseaux steps
       ''' as EnregistrerGroupeReseauxSelectionne, then closes the form. The messages differ only in
       ''' title and advice.
       ''' </summary>
       Public Sub OuvreValeursReseauxGroupeSelectionne()
           If mCarte Is Nothing Then Exit Sub
           Dim I As TypeDeParent
           Dim GName As String
           I = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
           Select Case I
               Case TypeDeParent.Reseau
                   If DReseaux Is Nothing Then
                       GName = mPanelDC.NomGroupe.Text
                       DReseaux = New DessinReseaux(AppliForm, Me)
                       DReseaux.Show()
                       DReseaux.Visible = False
                       mPanelDC.NomGroupe.Text = GName
                   End If
                   DReseaux.OuvreValeursReseaux(mPanelDC.NomGroupe.Text)
                   DReseaux.Close()
               Case Else
                   If mCarte.mReseaux.Count > 0 Then
                       MsgBox(
                           "Aucun groupe de réseaux n'est sélectionné." & vbNewLine & vbNewLine & _
                           "Pour sélectionner un groupe de réseaux, sélectionné 'Reseau' dans la liste déroulante 'Objet' de l'éditeur de données, " & vbNewLine & _
                            "puis votre groupe de réseaux dans la liste déroulante 'Groupe'",
                           MsgBoxStyle.Information, "Importation de valeurs")
                   Else
                       MsgBox(
                           "Aucun groupe de réseaux n'est ouvert." & vbNewLine & vbNewLine & _
                           "Pour ouvrir un groupe de réseaux, utilisez le menu Couches --> réseaux --> Ajouter un groupe de réseaux (.msh)." & vbNewLine & _
                           "Vous pouvez aussi dessiner vos réseaux et les enregistrer au format Cynorel (.msh), vous pourrez ensuite importer des valeurs.",
                           MsgBoxStyle.Information, "Importation de valeurs")
                   End If
           End Select
       End Sub

       ''' <summary>
       ''' Starts a maximum-flow computation on the selected network group. A group name missing
       ''' from mReseaux is skipped without any message. LanceFordFulkerson runs only when the new
       ''' MyFordFulkerson object reports IsInit; otherwise nothing happens.
       ''' </summary>
       Public Sub FordFulkersonReseaux()
           If mCarte Is Nothing Then Exit Sub
           Dim I As TypeDeParent
           Dim mReseaux As MyReseaux
           Dim GName As String
           I = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
           Select Case I
               Case TypeDeParent.Reseau
                   GName = mPanelDC.NomGroupe.Text
                   mReseaux = mCarte.mReseaux(GName)
                   If mReseaux IsNot Nothing Then
                       Dim FF As New MyFordFulkerson(mReseaux)
                       If FF.IsInit Then
                           FF.LanceFordFulkerson(Me, AppliForm)
                       End If
                   End If
               Case Else
                   MsgBox("Vous devez activer une couche de réseaux avant de lancer cette option.", MsgBoxStyle.Information, "Calcul de flot maximum")
           End Select
       End Sub

       ''' <summary>
       ''' Opens a modeless shortest-path form on the selected network group. A missing group is
       ''' skipped, and any other object type gets a message instead.
       ''' </summary>
       Public Sub DijkstraReseaux()
           If mCarte Is Nothing Then Exit Sub
           Dim I As TypeDeParent
           Dim mReseaux As MyReseaux
           Dim GName As String
           I = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
           Select Case I
               Case TypeDeParent.Reseau
                   GName = mPanelDC.NomGroupe.Text
                   mReseaux = mCarte.mReseaux(GName)
                   If mReseaux IsNot Nothing Then
                       Dim f As New Dijkstra(AppliForm, Me, mReseaux, True)
                       f.Show()
                   End If
               Case Else
                   MsgBox("Vous devez activer une couche de réseaux avant de lancer cette option.", MsgBoxStyle.Information, "Calcul du chemin le plus court")
           End Select
       End Sub

       ''' <summary>
       ''' Writes every network group of the map to Path through MyMIGtoMSH. Nothing happens when
       ''' there is no map or no group, and save errors are shown in a message box.
       ''' </summary>
       Public Sub SauverReseauxMSH(ByVal Path As String)
           If mCarte Is Nothing Then Exit Sub
           If mCarte.mReseaux.Count = 0 Then Exit Sub
           Dim mshC As New MyMIGtoMSH
           AddHandler mshC.Infolog, AddressOf Me.onInfoLog
           Try
               mshC.Save(Path, mCarte.mReseaux, mCarte.mProjection, mCarte.OrigineBounds)
           Catch ex As Exception
               MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
           End Try
       End Sub

#End Region

#Region "Dessin de formes"

       ''' <summary>
       ''' Opens a new network drawing form and stores it in DReseaux, replacing any earlier
       ''' reference. The save and import commands reuse that form instead of creating a hidden one.
       ''' </summary>
       Public Function DessinDeReseaux()
           If mCarte Is Nothing Then
               MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de dessiner des réseaux.", MsgBoxStyle.Exclamation, "Avertissement")
               Exit Function
           End If
           DReseaux = New DessinReseaux(AppliForm, Me)
           DReseaux.Show()
       End Function
#End Region

#Region "Altitude"

       ''' <summary>
       ''' Calls SetAltitude on the network group or point group named in the panel. Other object
       ''' types are ignored.
       ''' </summary>
       Public Sub SetAltitudeCoucheActive()
           If mCarte Is Nothing Then Exit Sub
           Dim I As TypeDeParent
           I = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
           Select Case I
               Case TypeDeParent.Reseau
                   Dim Name As String
                   Name = mPanelDC.NomGroupe.Text
                   Dim Reseaux As MyReseaux = mCarte.mReseaux(Name)
                   Reseaux.SetAltitude()
               Case TypeDeParent.Point
                   Dim Name As String
                   Name = mPanelDC.NomGroupe.Text
                   Dim Villes As MyVilles = mCarte.mVilles(Name)
                   Villes.SetAltitude()
           End Select
       End Sub

#End Region

#Region "Trace GPS"


       ''' <summary>
       ''' Saves the selected trace after checking that one is selected, delegating to the overload
       ''' that asks for the file.
       ''' </summary>
       Public Sub SaveTrace() Implements ICarteControl.SaveTrace
           If mSelectedTrace Is Nothing Then
               MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
               Exit Sub
           End If
           SaveTrace(mSelectedTrace)
       End Sub

       ''' <summary>
       ''' The format is chosen from the extension, ignoring case. A name ending in neither .gpx nor
       ''' .mgp saves nothing.
       ''' </summary>
       Public Sub SaveTrace(ByVal Tr As MyTraceGPS) Implements ICarteControl.SaveTrace
           Dim Fi As New Librairies.SaveFile
           Fi.InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
           Fi.Filter = "Trace Cynorel (*.mgp)|*.mgp|Trace GPX (*.gpx)|*.gpx"
           If Fi.ShowDialog = DialogResult.OK Then
               If Fi.FileName.ToLower.EndsWith(".gpx") Then
                   MyMGP.SaveAs(Fi.FileName, Tr, MyMGP.TypeFichier.GPX)
               ElseIf Fi.FileName.ToLower.EndsWith(".mgp") Then
                   MyMGP.SaveAs(Fi.FileName, Tr, MyMGP.TypeFichier.MGP)
               End If
           End If
       End Sub

       ''' <summary>
       ''' Saves all of the map's traces into one file, in the format chosen from its extension,
       ''' ignoring case.
       ''' </summary>
       Public Sub SaveTraces() Implements ICarteControl.SaveTraces
           Dim Fi As New Librairies.SaveFile
           Fi.InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
           Fi.Filter = "Trace Cynorel (*.mgp)|*.mgp|Trace GPX (*.gpx)|*.gpx"
           If Fi.ShowDialog = DialogResult.OK Then
               If Fi.FileName.ToLower.EndsWith(".gpx") Then
                   mCarte.mTracesGPS.SaveAs(Fi.FileName, MyMGP.TypeFichier.GPX)
               ElseIf Fi.FileName.ToLower.EndsWith(".mgp") Then
                   mCarte.mTracesGPS.SaveAs(Fi.FileName, MyMGP.TypeFichier.MGP)
               End If
           End If
       End Sub

       ''' <summary>
       ''' Asks for a trace file and redraws the trace once it is loaded.
       ''' </summary>
       Public Sub OuvreGPX() Implements ICarteControl.OuvreGPX
           OuvreGPX(True)
       End Sub

       ''' <summary>
       ''' The dialog accepts four trace formats, and the chosen path goes to the path overload,
       ''' which picks the reader.
       ''' </summary>
       Public Sub OuvreGPX(ByVal Redraw As Boolean) Implements ICarteControl.OuvreGPX
           Dim [OF] As New Librairies.OpenFile
           [OF].InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
           [OF].Filter = "Trace Cynorel (*.mgp)|*.mgp|Trace GPX (*.gpx)|*.gpx|Trace Garmin (*.tcx)|*.tcx|Trace Fitlog (*.fitlog)|*.fitlog"
           If [OF].ShowDialog = DialogResult.OK Then
               OuvreGPX([OF].FileName, Redraw)
           End If
       End Sub

       Public Sub OuvreGPX(ByVal Path As String, ByVal Redraw As Boolean) Implements ICarteControl.OuvreGPX
           ' The trace count is read before opening, so a load is detected by growth: 3 traces
           ' before and 4 after means one was added. An unrecognised extension opens nothing, so
           ' the count check fails.
           Dim C As Integer = mCarte.mTracesGPS.Count
           If Path.ToLower.EndsWith(".fitlog") Then
               mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.FITLOG)
           ElseIf Path.ToLower.EndsWith(".gpx") Then
               mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.GPX)
           ElseIf Path.ToLower.EndsWith(".tcx") Then
               mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.TCX)
           ElseIf Path.ToLower.EndsWith(".mgp") Then
               mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.MGP)
           End If
           ' Only the newest trace is redrawn, and then the whole final bitmap is rebuilt. With
           ' Redraw set to False the trace is loaded but the display is left as it is.
           If C < mCarte.mTracesGPS.Count And Redraw Then
               mCarte.mTracesGPS.Item(mCarte.mTracesGPS.Count - 1).Redraw(False)
               mCarte.RedrawBMPFinal()
               P.Invalidate()
           End If
       End Sub


       ''' <summary>
       ''' Converts the visible area of P to longitude and latitude. The top-left and bottom-right
       ''' pixel corners are mapped to map coordinates, then transformed from the map projection to
       ''' the projection fetched by ID, whose coordinate type is set to LongLat.
       ''' </summary>
       Public Function GetLongLatBounds() As MyRectangleF
           Dim W1 As MyTriPoint = mCarte.GetReelCoordonneesFromPTPBox(0, 0)
           Dim W2 As MyTriPoint = mCarte.GetReelCoordonneesFromPTPBox(P.Width, P.Height)
           Dim T As IProjection = Projections.ProjByID(1000)
           T.TypeCoord = IProjection.TypeCoordonnees.LongLat
           W1 = W1.GetTransfromProjection(mCarte.mProjection, T)
           W2 = W2.GetTransfromProjection(mCarte.mProjection, T)
           Return New MyRectangleF(W1, W2)
       End Function

       ''' <summary>
       ''' Turns on an OpenStreetMap tile layer of the given type only when a map and a projection
       ''' both exist; otherwise it shows a warning.
       ''' </summary>
       Public Sub ActiveOpenStreetMap(ByVal T As MyOpenStreetMap.TileTypeEnum)
           If mCarte Is Nothing Then
               MsgBox(Lang.GetString("CarteControl.Message31"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
               Exit Sub
           End If
           If mCarte.mProjection Is Nothing Then
               MsgBox("Vous devez définir une projection de Mercator avant de pouvoir utiliser Open Street Map" & vbNewLine & "Menu Coordonnées --> Projection --> Définir ou appliquer une projection", MsgBoxStyle.Exclamation, "Open Street Map")
               Exit Sub
           End If
           OuvreOpenStreetMap(T, True)
       End Sub

       ''' <summary>
       ''' Creates a trace in an editor that starts with the visible long/lat bounds and the tile
       ''' type of the first active raster. On OK, a tile layer of the chosen type is activated, and
       ''' the clone of the edited trace is added to the map's traces and drawn.
       ''' </summary>
       Public Sub CreerTrace()
           Dim T As New MyTraceGPS
           ' Before editing, the new trace gets a free temporary .mgp file name and the map's
           ' trace collection as its parent.
           T.mFileGPX = GetFreeFile("TEMP", "_trace", ".mgp")
           T.oParent = mCarte.mTracesGPS

           Dim Edit As New EditTraceGPS(T)
           Edit.DefaultOrigineBounds = GetLongLatBounds()
           Edit.mTileType = mCarte.mOpenRaster.GetFirstActiveRaster.mTileType
           If Edit.ShowDialog = DialogResult.OK Then
               ActiveOpenStreetMap(Edit.mTileType)
               ' T is replaced by the clone of the edited trace, and that object is the one added
               ' to the collection and redrawn.
               T = Edit.mTrace.Clone
               mCarte.mTracesGPS.Add(T, False, True)
               T.Redraw(False)
               mCarte.RedrawBMPFinal()
               P.Invalidate()
           End If
       End Sub

       ''' <summary>
       ''' Checks that a map and a selected trace exist, then zooms to the trace's map bounds after
       ''' inflating them with 1.05.
       ''' </summary>
       Public Sub ZoomSelectedTrace() Implements ICarteControl.ZoomSelectedTrace
           If mCarte Is Nothing Then
               MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de gérer des traces", MsgBoxStyle.Exclamation, "Avertissement")
               Exit Sub
           End If
           If mSelectedTrace Is Nothing Then
               MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
               Exit Sub
           End If
           Dim rF As MyRectangleF = mSelectedTrace.GetCarteBounds
           rF.Inflate(1.05)
           Dim ZoomForm As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
           ' A temporary MyZoom in Zoom mode performs the zoom to the rectangle and is disposed
           ' right after.
           ZoomForm.ZoomToPBox(rF.ToRectangleF, True, False)
           ZoomForm.Dispose()
       End Sub

       ''' <summary>
       ''' Applies the same zoom as ZoomSelectedTrace to a given trace, without the map and
       ''' selection checks.
       ''' </summary>
       Public Sub ZoomTrace(ByVal T As MyTraceGPS)
           Dim rF As MyRectangleF = T.GetCarteBounds
           rF.Inflate(1.05)
           Dim ZoomForm As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
           ZoomForm.ZoomToPBox(rF.ToRectangleF, True, False)
           ZoomForm.Dispose()
       End Sub

#End Region

#End Region

#End Region

End Class
#End Region
