' Turns clicks on the map control's selection pop-up menus into actions on the selected IDs in
' mSelectedIDs. Each handler first refuses an empty selection, then branches on the clicked
' MenuItem's Index. Some branches hand off to other members of the class: saving, drawing,
' grouping, zooming, or opening cutting and fusion windows. Several polygon and circle branches
' rebuild the selection the same way. They clone the selected shapes of the current layer, turn
' them into a Region, clear the selection, and reselect whatever the map returns for that region.
' The save routines show a file dialog and pass a prefix without its .MSH extension to the
' selected IAttributable.
Imports System.Drawing.Drawing2D
Imports SELRAZO.Config.Index
Imports System.ComponentModel.Design
Imports SELRAZO.Carte.Formes.MesureDistance
Imports SELRAZO.Carte.Formes.Dessin.Polygones
Imports SELRAZO.Carte.Formes.Dessin
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Config
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Dessin.Cercles
Imports SELRAZO.Carte.Formes.Transformations
Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl

#Region "Properties"
#End Region

    '### Polygones ###
    Private Sub MenuSELECTEDPOLYGONES_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Every branch below works on mSelectedIDs, so an empty selection shows a message and
        ' returns before the sender is even cast.
        If mSelectedIDs.Count = 0 Then
            MsgBox(("Aucune zone n'est sélectionnée !"), MsgBoxStyle.Information, "Sélections")
            Return
        End If
        ' MenuItem.Index is the item's position in its parent menu, so inserting, removing or
        ' reordering menu entries changes which branch a click runs. A sender that is not a
        ' MenuItem makes CType throw.
        Select Case CType(sender, System.Windows.Forms.MenuItem).Index

            Case 8 'S-A_fichier image    (sauvegarde et attribue)
                SauverMSHSelectedIAttributable()
            Case 9 'Dessiner
                DessinPolygones()
            Case 11 'Sélectionnés dans couche
                Dim IDTSel As MyRowIDArray
                ' The layer is fetched by the name shown in mPanelDC.NomGroupe, and each selected
                ' ID is used as a key into that polygon layer.
                Dim CTmp As MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                Dim CTmp2 As MyPolygones = New MyPolygones

                ' This copy loop reads mSelectedIDs, so it must stay above ClearSelected, which
                ' starts the selection over.
                For i As Integer = 0 To mSelectedIDs.Count - 1
                    ' Clones go into CTmp2, so the temporary collection, and the SetParentCarte
                    ' call on it, work on copies rather than on the layer's own polygons.
                    CTmp2.Add(CTmp(mSelectedIDs(i)).Clone)
                Next

                CTmp2.SetParentCarte(mCarte)

                ' The region covers all the cloned polygons together, and it becomes the shape
                ' that the whole map is tested against.
                Dim Reg As Region = CTmp2.GetRegion

                Me.ClearSelected()
                mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString        'Force la couche à remettre la version actuel 
                ' The IDs returned for this region in mIntersection mode replace the old
                ' selection. For example, if two polygons were selected and the map returns five
                ' IDs for their region, the selection now holds those five.
                IDTSel = mCarte.SelectRegion(Reg, Fonctions.mIntersection)
                AddIDToSelection(IDTSel)

                ' The control goes back to Normal mode, and Invalidate makes the panel repaint
                ' with the new selection.
                mMode = Fonctions.ModificationMode.Normal
                P.Invalidate()
            Case 12 'Selectionnés ds nv couche
                Dim IDTSel As MyRowIDArray
                Dim CTmp As MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                Dim CTmp2 As MyPolygones = New MyPolygones

                For i As Integer = 0 To mSelectedIDs.Count - 1
                    CTmp2.Add(CTmp(mSelectedIDs(i)).Clone)
                Next

                CTmp2.SetParentCarte(mCarte)

                Dim Reg As Region = CTmp2.GetRegion

                Me.ClearSelected()
                mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString        'Force la couche à remettre la version actuel 
                IDTSel = mCarte.SelectRegion(Reg, Fonctions.mIntersection)
                AddIDToSelection(IDTSel)
                ' This case runs the same steps as case 11, then builds a group from the new
                ' selection. Case 13 below does exactly the same as this case.
                CreeGroupeFromSelectedCartes()

                mMode = Fonctions.ModificationMode.Normal
                P.Invalidate()
            Case 13 'Selectionnés dans cartes
                Dim IDTSel As MyRowIDArray
                Dim CTmp As MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                Dim CTmp2 As MyPolygones = New MyPolygones

                For i As Integer = 0 To mSelectedIDs.Count - 1
                    CTmp2.Add(CTmp(mSelectedIDs(i)).Clone)
                Next

                CTmp2.SetParentCarte(mCarte)

                Dim Reg As Region = CTmp2.GetRegion

                Me.ClearSelected()
                mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString        'Force la couche à remettre la version actuel 
                IDTSel = mCarte.SelectRegion(Reg, Fonctions.mIntersection)
                AddIDToSelection(IDTSel)
                CreeGroupeFromSelectedCartes()

                mMode = Fonctions.ModificationMode.Normal
                P.Invalidate()
            Case 15 'Découper
                ' Cutting works on exactly one polygon, and the layer needs an identifier column
                ' (mIDIndex > -1). Otherwise a localized message explains why nothing happens.
                If mSelectedIDs.Count = 1 Then
                    If mCarte.mPolygones(mPanelDC.NomGroupe.Text).mIDIndex > -1 Then
                        ' The mode is set before the window opens. Show is modeless, so this
                        ' method returns at once and the cutting goes on in the
                        ' DessinPolygonesScinder window.
                        mMode = Fonctions.ModificationMode.DecoupePolygones

                        Dim C As MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                        Dim Cercles As New DessinPolygonesScinder(Me.AppliForm, Me, mPanelDC.NomGroupe.Text, C.Item(mSelectedIDs(0)))
                        Cercles.Show()
                    Else
                        MsgBox(Fonctions.Lang.GetString("CarteControl.Message90") & mPanelDC.NomGroupe.Text, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message91"))
                    End If

                Else
                    MsgBox(Fonctions.Lang.GetString("CarteControl.Message92"), MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message91"))
                End If
            Case 16
                If mSelectedIDs.Count = 1 Then
                    If mCarte.mPolygones(mPanelDC.NomGroupe.Text).mIDIndex > -1 Then

                        Dim C As MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                        Dim Po As MyPolygone = C.Item(mSelectedIDs(0))
                        ' Cutting by zones needs at least two parts in mPts. A polygon with a
                        ' single part only gets a message.
                        If Po.mPts.Count > 1 Then
                            mMode = Fonctions.ModificationMode.DecoupePolygones
                            Dim Cercles As New DessinPolygonesScinderZones(Me.AppliForm, Me, mPanelDC.NomGroupe.Text, C.Item(mSelectedIDs(0)))
                            Cercles.Show()
                        Else
                            MsgBox(("Le polygône ne contient qu'une seule zone."), MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message91"))
                        End If

                    Else
                        MsgBox(Fonctions.Lang.GetString("CarteControl.Message90") & mPanelDC.NomGroupe.Text, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message91"))
                    End If

                Else
                    MsgBox(Fonctions.Lang.GetString("CarteControl.Message92"), MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message91"))
                End If
            Case 17
                Dim IDTSel As MyRowIDArray
                Dim CTmp As MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                Dim CTmp2 As MyPolygones = New MyPolygones

                For i As Integer = 0 To mSelectedIDs.Count - 1
                    CTmp2.Add(CTmp(mSelectedIDs(i)).Clone)
                Next

                CTmp2.SetParentCarte(mCarte)

                Dim Reg As Region = CTmp2.GetRegion

                Me.ClearSelected()
                mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString        'Force la couche à remettre la version actuel 
                IDTSel = mCarte.SelectRegion(Reg, Fonctions.mIntersection)
                AddIDToSelection(IDTSel)
                ' Unlike cases 11 to 13, this branch leaves mMode as it is and zooms onto the
                ' reselected objects before repainting.
                Zoom()
                P.Invalidate()
        End Select

    End Sub

    '### CERCLES ###
    Private Sub MenuSELECTEDCERCLES_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The circle handler uses the same empty-selection guard as the polygon one.
        If mSelectedIDs.Count = 0 Then
            MsgBox(("Aucune zone n'est sélectionnée !"), MsgBoxStyle.Information, "Sélections")
            Return
        End If
        Select Case CType(sender, System.Windows.Forms.MenuItem).Index

            Case 8 'S-A_fichier image    (sauvegarde et attribue)
                SauverMSHSelectedIAttributable()
            Case 9 'Dessiner
                DessinCercles()
            Case 11 'Sélectionnés dans couche
                Dim IDTSel As MyRowIDArray
                ' These steps mirror the polygon branch, but they read from the circle layer
                ' mCercles named in mPanelDC.NomGroupe.
                Dim CTmp As MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                Dim CTmp2 As MyCercles = New MyCercles

                For i As Integer = 0 To mSelectedIDs.Count - 1
                    ' The IDs are copied before ClearSelected below, for the same reason as in the
                    ' polygon handler.
                    CTmp2.Add(CTmp(mSelectedIDs(i)).Clone)
                Next

                CTmp2.SetParentCarte(mCarte)

                Dim Reg As Region = CTmp2.GetRegion

                Me.ClearSelected()
                mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString        'Force la couche à remettre la version actuel 
                IDTSel = mCarte.SelectRegion(Reg, Fonctions.mIntersection)
                AddIDToSelection(IDTSel)

                mMode = Fonctions.ModificationMode.Normal
                P.Invalidate()
            Case 12 'Selectionnés ds nv couche
                Dim IDTSel As MyRowIDArray
                Dim CTmp As MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                Dim CTmp2 As MyCercles = New MyCercles

                For i As Integer = 0 To mSelectedIDs.Count - 1
                    CTmp2.Add(CTmp(mSelectedIDs(i)).Clone)
                Next

                CTmp2.SetParentCarte(mCarte)

                Dim Reg As Region = CTmp2.GetRegion

                Me.ClearSelected()
                mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString        'Force la couche à remettre la version actuel 
                IDTSel = mCarte.SelectRegion(Reg, Fonctions.mIntersection)
                AddIDToSelection(IDTSel)
                ' After reselection, the hit objects are gathered into a group. Case 13 repeats
                ' this same sequence.
                CreeGroupeFromSelectedCartes()

                mMode = Fonctions.ModificationMode.Normal
                P.Invalidate()
            Case 13 'Selectionnés dans cartes
                Dim IDTSel As MyRowIDArray
                Dim CTmp As MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                Dim CTmp2 As MyCercles = New MyCercles

                For i As Integer = 0 To mSelectedIDs.Count - 1
                    CTmp2.Add(CTmp(mSelectedIDs(i)).Clone)
                Next

                CTmp2.SetParentCarte(mCarte)

                Dim Reg As Region = CTmp2.GetRegion

                Me.ClearSelected()
                mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString        'Force la couche à remettre la version actuel 
                IDTSel = mCarte.SelectRegion(Reg, Fonctions.mIntersection)
                AddIDToSelection(IDTSel)
                CreeGroupeFromSelectedCartes()

                mMode = Fonctions.ModificationMode.Normal
                P.Invalidate()
            Case 15 'Découper
            Case 16
                ' Like polygon case 17, this branch reselects the map objects that meet the cloned
                ' circles' region and zooms onto them without changing mMode.
                Dim IDTSel As MyRowIDArray
                Dim CTmp As MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                Dim CTmp2 As MyCercles = New MyCercles

                For i As Integer = 0 To mSelectedIDs.Count - 1
                    CTmp2.Add(CTmp(mSelectedIDs(i)).Clone)
                Next

                CTmp2.SetParentCarte(mCarte)

                Dim Reg As Region = CTmp2.GetRegion

                Me.ClearSelected()
                mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString        'Force la couche à remettre la version actuel 
                IDTSel = mCarte.SelectRegion(Reg, Fonctions.mIntersection)
                AddIDToSelection(IDTSel)
                Zoom()
                P.Invalidate()
        End Select

    End Sub

#Region "POP-UP Sélection"
    Public Sub MenuSelDonnees_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Indices 0 to 4 map to the data actions below. Any other index does nothing.
        If mSelectedIDs.Count = 0 Then
            MsgBox(("Aucun objet n'est sélectionné !"), MsgBoxStyle.Information, "Sélections")
            Return
        End If
        Select Case CType(sender, System.Windows.Forms.MenuItem).Index
            Case 0 'Visualiser
                VisualiserDonneesSelection()
            Case 1 'Editeur de ligne
                EditeurLigne()
            Case 2 'Affecter une valeur
                AffecterValeurSelection()
            Case 3 'Affecter une valeur catégorielle
                AffecterValeurCategorielleSelection()
            Case 4 'Enregistrer une valeur catégorielle
                EnregistrerValeursCategorielles()

        End Select
    End Sub
    Public Sub MenuSelRegrouper_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Grouping needs at least one selected object.
        If mSelectedIDs.Count = 0 Then
            MsgBox(("Aucun objet n'est sélectionné !"), MsgBoxStyle.Information, "Sélections")
            Return
        End If
        Select Case CType(sender, System.Windows.Forms.MenuItem).Index
            ' AskForRegroupement receives True for grouping with union and False without. Index 2
            ' instead merges every selected map into one group.
            Case 0  'Regrouper avec union
                AskForRegroupement(True)    'avec union
            Case 1
                AskForRegroupement(False)   'sans union
            Case 2  'Regrouper toutes les cartes sélectionnées (dans une seule carte)
                CreeGroupeFromSelectedCartes()
        End Select
    End Sub
    Public Sub MenuSelDessin_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If mSelectedIDs.Count = 0 Then
            MsgBox(("Aucun objet n'est sélectionné !"), MsgBoxStyle.Information, "Sélections")
            Return
        End If
        Select Case CType(sender, System.Windows.Forms.MenuItem).Index
            Case 0 'Editer
                ' Editing the drawing needs exactly one selected zone. Here the identifier check
                ' is made on mCarte itself, not on a named layer.
                If mSelectedIDs.Count = 1 Then
                    If mCarte.mIDIndex > -1 Then
                        ModifZone()
                    Else
                        MsgBox("Vous devez d'abord définir un identifiant pour le groupe de polygones: " & mPanelDC.NomGroupe.Text, MsgBoxStyle.Information, "Modification du dessin")
                    End If
                Else
                    MsgBox(("Pour pouvoir modifier le dessin des zones, vous devez les sélectionner une par une"), MsgBoxStyle.Information, "Modification du dessin")
                End If
            Case 1 'Découper
                If mSelectedIDs.Count = 1 Then
                    If mCarte.mIDIndex > -1 Then
                        mMode = Fonctions.ModificationMode.DecoupePolygones
                        ' This overload of DessinPolygonesScinder takes the selected ID instead of
                        ' a layer name and polygon. The window is modeless, so the mode stays
                        ' DecoupePolygones while it is open.
                        Dim Cercles As New DessinPolygonesScinder(Me.AppliForm, Me, mSelectedIDs(0))
                        Cercles.Show()

                    Else
                        MsgBox(Fonctions.Lang.GetString("CarteControl.Message90") & mPanelDC.NomGroupe.Text, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message91"))
                    End If

                Else
                    MsgBox(Fonctions.Lang.GetString("CarteControl.Message92"), MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message91"))
                End If
            Case 2 'Découper par zones
                If mSelectedIDs.Count = 1 Then
                    If mCarte.mIDIndex > -1 Then
                        ' The zone is read straight from mCarte by its ID. Cutting by zones only
                        ' goes ahead when it has more than one part in mPts.
                        Dim Po As MyCarte = mCarte(mSelectedIDs(0))
                        If Po.mPts.Count > 1 Then
                            mMode = Fonctions.ModificationMode.DecoupePolygones
                            Dim Cercles As New DessinPolygonesScinderZones(Me.AppliForm, Me, mSelectedIDs(0))
                            Cercles.Show()
                        Else
                            MsgBox(("Le polygône ne contient qu'une seule zone."), MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message91"))
                        End If

                    Else
                        MsgBox(Fonctions.Lang.GetString("CarteControl.Message90") & mPanelDC.NomGroupe.Text, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message91"))
                    End If

                Else
                    MsgBox(Fonctions.Lang.GetString("CarteControl.Message92"), MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message91"))
                End If
            Case 3 'Fusionner les zones
                If mSelectedIDs.Count > 0 Then
                    ' The fusion dialog is modal and starts from the first selected zone.
                    Dim Fus As New MyFusionZones(Me, mCarte, mCarte(mSelectedIDs(0)))
                    If Fus.ShowDialog = DialogResult.OK Then
                        ' Only an OK result triggers the refresh. Redraw is called through the
                        ' IAttributable interface, then the final bitmap is rebuilt, and then the
                        ' panel repaints. Cancel leaves the display as it was.
                        Dim C As Base.Divers.IAttributable = mCarte
                        C.Redraw()
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    End If
                Else
                    MsgBox(("Vous devez sélectionner deux zones"), MsgBoxStyle.Information, "Modification de zones")
                End If
        End Select

    End Sub
    Public Sub MenuSelZones_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If mSelectedIDs.Count = 0 Then
            MsgBox(("Aucun objet n'est sélectionné !"), MsgBoxStyle.Information, "Sélections")
            Return
        End If
        Select Case CType(sender, System.Windows.Forms.MenuItem).Index
            Case 0 'S-A_fichier image    (sauvegarde et attribue)
                SauverMSHSelectedIAttributable()
            Case 1 'Regrouper l'ensemble des zones 
                CreeGroupeFromSelectedCartes()
            Case 2 'Déplacer
                ' This only switches mMode. Nothing is moved here.
                mMode = Fonctions.ModificationMode.DeplacementSelection
            Case 3 'Supprimer
                SupprimeSelectedZone(True)
            Case 4 'Voir les coordonnées
                VisualiserCoordonneesSelection()

        End Select
    End Sub

    Private Sub MenuSELECTIONCOMMUN_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If mSelectedIDs.Count = 0 Then
            MsgBox(("Aucun objet n'est sélectionné !"), MsgBoxStyle.Information, "Sélections")
            Return
        End If
        ' Each index calls one selection-wide action. Indices outside 0 to 5 are ignored.
        Select Case CType(sender, System.Windows.Forms.MenuItem).Index
            Case 0 'Changer les propriétés de la sélection
                ChangerProprietesSelection()
            Case 1 'Sauvegarder la sélection dans une variable
                CreerTableauSelection()
            Case 2  'faire les statistiques
                VisualiserStatsSelection()
            Case 3  'Inverser la sélection
                InverserSelection()
            Case 4  'copier la sélection
                CopierProprietesSelection()
            Case 5  'Voir les coordonnées
                VisualiserCoordonneesSelection()
        End Select
    End Sub

    'POP UP Selection Zone 
    Private Sub MenuSELECTIONZONE_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If mSelectedIDs.Count = 0 Then
            MsgBox(("Aucune zone n'est sélectionnée !"), MsgBoxStyle.Information, "Sélections")
            Return
        End If

        ' Only index 8 does anything here: it zooms onto the selection. Every other item of this
        ' menu is ignored.
        Select Case CType(sender, System.Windows.Forms.MenuItem).Index
            Case 8
                Zoom()
        End Select

    End Sub

#End Region


    ''' <summary>
    ''' This overload shows the save dialog and passes the chosen name to the string overload. If
    ''' the user cancels, nothing is saved.
    ''' </summary>
    Public Sub SauverMSHSelectedIAttributable()
        Dim dr As DialogResult
        Dim sPref As New SELRAZO.Windows.Forms.Librairies.SaveFile
        ' The dialog opens in the last directory stored in the general configuration, and its
        ' filter text comes from the localized string table.
        sPref.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        sPref.Filter = Fonctions.Lang.GetString("CarteControl.Message16")

        ' IsValideNameCouche is switched on before ShowDialog so that the dialog applies it to the
        ' chosen name.
        sPref.IsValideNameCouche = True
        dr = sPref.ShowDialog
        If dr = DialogResult.OK Then
            SauverMSHSelectedIAttributable(sPref.FileName)
        End If

    End Sub
    ''' <summary>
    ''' Pref is a path whose .MSH extension, if present, is removed before saving.
    ''' </summary>
    Public Sub SauverMSHSelectedIAttributable(ByVal Pref As String)

        Dim C As Base.Divers.IAttributable = GetIAttributableSelected()
        ' When GetIAttributableSelected returns Nothing, the method ends without saving and
        ' without any message.
        If C IsNot Nothing Then
            ' The index file list is built from the current selection and travels with the prefix
            ' to SauverMSHSelection.
            Dim FichierIndex As ArrayList = Me.GetArrayFichierIndexSelection()
            ' The extension test is case-insensitive because of ToUpper. For example, "zones.msh"
            ' becomes "zones", while "zones.txt" is left as it is because only a .MSH ending is
            ' cut.
            If Pref.ToUpper.EndsWith(".MSH") Then Pref = Pref.Substring(0, Pref.LastIndexOf("."))
            C.SauverMSHSelection(Pref, FichierIndex)
        End If
    End Sub


End Class
