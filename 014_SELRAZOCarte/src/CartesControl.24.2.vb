' Turns the selection held by the map control into lists of positions, IDs or file indices for the
' active layer, zooms the view onto selected zones, and merges or splits zones into new .msh maps.
' The active layer's type is parsed from mPanelDC.ListeGroupe.Text and its name is read from
' mPanelDC.NomGroupe.Text. mSelectedIDs holds the values passed to that layer's Item. Regrouping
' goes through MyRegroupe, and per-value extraction goes through SauverMSHSelection.
' CreeGroupeFromVariable overwrites mSelectedIDs for each group so that
' GetArrayFichierIndexSelection reads that group's items. After a zoom, a group creation or a
' regroupement, mMode, mSelectedIDs, mTranslateItems and mPoint are reset and P is repainted.
Imports SELRAZO.Carte.Base.MyCarte
Imports SELRAZO.Geocodage
Imports SELRAZO.Carte.Couches.Reseaux.MyReseaux
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Polygones.MyPolygone
Imports SELRAZO.Carte.Couches.Polygones.MyPolygones
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Cercles.MyCercle
Imports SELRAZO.Carte.Couches.Points.MyVilles
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Flux.MyFlux
Imports SELRAZO.Carte.Couches.Trait.MyTraits
Imports SELRAZO.Carte.Couches.Trait.MyTrait
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Lignes
Imports SELRAZO.Carte.Base.Regroupement
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Graphismes
Imports SELRAZO.Carte.Couches.Dessin
Imports SELRAZO.Reglages
Imports SELRAZO.Carte.Divers
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Imports.Bitmap
Imports System.Windows.Forms.ListViewItem
Imports SELRAZO.Color.Fonctions
Imports SELRAZO.Carte.Couches.Zoom.MyZoom
Imports SELRAZO.Carte.Base.Fonctions
Imports SELRAZO.Carte.Couches.Zoom
Imports SELRAZO.Carte.Couches.Points
Imports System.IO
Imports SELRAZO.Config
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Formes.Duplication
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Parseur.GeoProjections


Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

    ''' <summary>
    ''' Returns the file position of each selected item in selection order. The layer type is
    ''' parsed from the ListeGroupe text, which must be a TypeDeParent member name or Enum.Parse
    ''' throws; the layer itself is looked up by the NomGroupe text. The result is empty when
    ''' nothing is selected or the layer has no TaSELRAZO.
    ''' </summary>
    Friend Function GetArrayFichierIndexSelection() As ArrayList
        Dim aAlID As New ArrayList
        Dim i As Integer
        Select Case CType(System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
            Case TypeDeParent.Carte
                If mSelectedIDs.Count > 0 Then
                    If mCarte.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(mCarte.Item(mSelectedIDs.Item(i)).IndexPostionDansFichier)
                        Next
                    End If
                End If
            Case TypeDeParent.Point
                If mSelectedIDs.Count > 0 Then
                    Dim rVille As MyVilles
                    rVille = mCarte.mVilles.Item(mPanelDC.NomGroupe.Text)
                    If rVille.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(rVille.Item(mSelectedIDs.Item(i)).IndexPostionDansFichier)
                        Next
                    End If
                End If
            Case TypeDeParent.Polygone
                If mSelectedIDs.Count > 0 Then
                    Dim rPolygone As MyPolygones
                    rPolygone = mCarte.mPolygones.Item(mPanelDC.NomGroupe.Text)
                    If rPolygone.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(rPolygone.Item(mSelectedIDs.Item(i)).IndexPostionDansFichier)
                        Next
                    End If
                End If
            Case TypeDeParent.Reseau
                If mSelectedIDs.Count > 0 Then
                    Dim rReseaux As MyReseaux
                    rReseaux = mCarte.mReseaux.Item(mPanelDC.NomGroupe.Text)
                    If rReseaux.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(rReseaux.Item(mSelectedIDs.Item(i)).IndexPostionDansFichier)
                        Next
                    End If
                End If
            Case TypeDeParent.Cercle
                If mSelectedIDs.Count > 0 Then
                    Dim rCercles As MyCercles
                    rCercles = mCarte.mCercles.Item(mPanelDC.NomGroupe.Text)
                    If rCercles.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(rCercles.Item(mSelectedIDs.Item(i)).IndexPostionDansFichier)
                        Next
                    End If
                End If
            Case TypeDeParent.Flux
                If mSelectedIDs.Count > 0 Then
                    Dim mFlux As MyFlux
                    mFlux = mCarte.mFlux.Item(mPanelDC.NomGroupe.Text)
                    If mFlux.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(mFlux.Item(mSelectedIDs.Item(i)).IndexPostionDansFichier)
                        Next
                    End If
                End If
        End Select
        Return aAlID
    End Function
    ''' <summary>
    ''' For any of the six layer types this returns the mSelectedIDs field itself, not a new array,
    ''' so a later mSelectedIDs.Clear() also empties what the caller holds. Only a parsed value
    ''' outside those six cases gets the new empty array. Text that is not a TypeDeParent member
    ''' name makes Enum.Parse throw.
    ''' </summary>
    Friend Function GetArrayIndexSelection() As SELRAZO.Config.Index.MyRowIDArray
        Dim aAlID As New SELRAZO.Config.Index.MyRowIDArray
        Select Case CType(System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
            Case TypeDeParent.Carte
                Return mSelectedIDs
            Case TypeDeParent.Point
                Return mSelectedIDs
            Case TypeDeParent.Polygone
                Return mSelectedIDs
            Case TypeDeParent.Reseau
                Return mSelectedIDs
            Case TypeDeParent.Cercle
                Return mSelectedIDs
            Case TypeDeParent.Flux
                Return mSelectedIDs
        End Select
        Return aAlID
    End Function
    ''' <summary>
    ''' Walks the selection the same way as GetArrayFichierIndexSelection, but collects each item's
    ''' ID instead of its file position. The result is empty when nothing is selected or the layer's
    ''' TaSELRAZO is Nothing. An unknown ListeGroupe text throws in Enum.Parse.
    ''' </summary>
    Friend Function GetArrayIDSelection() As ArrayList
        Dim aAlID As New ArrayList
        Dim i As Integer
        Select Case CType(System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
            Case TypeDeParent.Carte
                If mSelectedIDs.Count > 0 Then
                    If mCarte.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(mCarte.Item(mSelectedIDs.Item(i)).ID)
                        Next
                    End If
                End If
            Case TypeDeParent.Point
                If mSelectedIDs.Count > 0 Then
                    Dim rVille As MyVilles
                    rVille = mCarte.mVilles.Item(mPanelDC.NomGroupe.Text)
                    If rVille.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(rVille.Item(mSelectedIDs.Item(i)).ID)
                        Next
                    End If
                End If
            Case TypeDeParent.Polygone
                If mSelectedIDs.Count > 0 Then
                    Dim rPolygone As MyPolygones
                    rPolygone = mCarte.mPolygones.Item(mPanelDC.NomGroupe.Text)
                    If rPolygone.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(rPolygone.Item(mSelectedIDs.Item(i)).ID)
                        Next
                    End If
                End If
            Case TypeDeParent.Reseau
                If mSelectedIDs.Count > 0 Then
                    Dim rReseaux As MyReseaux
                    rReseaux = mCarte.mReseaux.Item(mPanelDC.NomGroupe.Text)
                    If rReseaux.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(rReseaux.Item(mSelectedIDs.Item(i)).ID)
                        Next
                    End If
                End If
            Case TypeDeParent.Cercle
                If mSelectedIDs.Count > 0 Then
                    Dim rCercles As MyCercles
                    rCercles = mCarte.mCercles.Item(mPanelDC.NomGroupe.Text)
                    If rCercles.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(rCercles.Item(mSelectedIDs.Item(i)).ID)
                        Next
                    End If
                End If
            Case TypeDeParent.Flux
                If mSelectedIDs.Count > 0 Then
                    Dim mFlux As MyFlux
                    mFlux = mCarte.mFlux.Item(mPanelDC.NomGroupe.Text)
                    If mFlux.TaSELRAZO IsNot Nothing Then
                        For i = 0 To mSelectedIDs.Count - 1
                            aAlID.Add(mFlux.Item(mSelectedIDs.Item(i)).ID)
                        Next
                    End If
                End If
        End Select
        Return aAlID
    End Function
    ''' <summary>
    ''' Zooms so that the bounding box of the selected zones of mCarte fills the view, whatever
    ''' layer is active. It does nothing when IsExpire(False) is true or the selection is empty.
    ''' </summary>
    Friend Sub Zoom()
        If IsExpire(False) Then Exit Sub
        If mSelectedIDs.Count = 0 Then Exit Sub
        Dim aRectP2 As MyRectangleF
        Dim mCartes As New MyCartes
        Dim i As Integer
        Dim aCarte As MyCarte
        For i = 0 To mSelectedIDs.Count - 1
            ' The clones go into a temporary collection whose only use is computing the bounds of
            ' the selection.
            aCarte = CType(mCarte.Item(mSelectedIDs.Item(i)).Clone, MyCarte)
            mCartes.Add(aCarte, False)
        Next
        mCartes.ConstruitIDIndex()
        Dim aRectP As MyRectangleF = mCartes.SetOrigineBounds()
        ' Converts the visible PBox area to real coordinates, so that both widths in the zoom
        ' ratio use the same units.
        aRectP2 = mCarte.GetReelBoundsFromPTPBox(mCarte.Bounds.ToRectangleF)
        Dim aZoom As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
        ' The scale is 100 × mZoomFactor × visible width / selection width, and only widths are
        ' compared. With mZoomFactor 1, a visible width of 1000 and a selection width of 250, the
        ' call asks for 400 centred on the selection.
        aZoom.ZoomToReel(aRectP.Centre.X, aRectP.Centre.Y, 100 * mCarte.mZoomFactor * aRectP2.Width / aRectP.Width, False, True)
        ' The MyZoom object lives only for this call.
        aZoom.Dispose()
        ' Zooming ends the current edit: the mode returns to Normal, the selection and pending
        ' translation are dropped, and P is repainted.
        mMode = ModificationMode.Normal
        mSelectedIDs.Clear()
        mTranslateItems = Nothing
        mPoint = Nothing
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Merges the selected zones of a Carte or Polygone layer after a Yes/No confirmation. The
    ''' merge is refused when mCarte.IsBoundsOK is false, even for a polygon layer. On success the
    ''' produced .msh is opened. On failure the layer is reloaded from its template file. Connexes
    ''' is passed unchanged to MyRegroupe.
    ''' </summary>
    Public Sub AskForRegroupement(ByVal Connexes As Boolean)
        Dim TypeParent As TypeDeParent = CType(System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text), TypeDeParent)
        Select Case TypeParent
            Case TypeDeParent.Carte, TypeDeParent.Polygone
                If mSelectedIDs.Count = 0 Then Exit Sub
                If MsgBox(Lang.GetString("CarteControl.Message94"), MsgBoxStyle.YesNo, Lang.GetString("CarteControl.Message95")) = MsgBoxResult.Yes Then
                    Me.P.Cursor = Cursors.WaitCursor
                    Dim Template As String
                    Dim aRegroupe As MyRegroupe
                    If mCarte.IsBoundsOK = False Then
                        Me.P.Cursor = Cursors.Default
                        MsgBox("Le fond de carte comporte des zones invalides.", MsgBoxStyle.Information, "Regroupement")
                        Exit Sub
                    End If
                    If TypeParent = TypeDeParent.Carte Then
                        ' The template swaps the last three characters of the layer file name for
                        ' "msh", so "zones.xyz" becomes "zones.msh".
                        Template = mCarte.TaSELRAZO.Fichier.Substring(0, mCarte.TaSELRAZO.Fichier.Length - 3) & "msh"
                        aRegroupe = New MyRegroupe(mCarte, mSelectedIDs, Connexes)
                    Else
                        ' When the active attributable is not a MyPolygones, aRegroupe and
                        ' Template stay Nothing. Nothing is then opened, but the selection is
                        ' still reset below.
                        Dim IA As IAttributable = GetIAttributableSelected()
                        If TypeOf IA Is MyPolygones Then
                            Dim aPolygones = DirectCast(IA, MyPolygones)
                            aPolygones.OpenPTS()
                            aPolygones.OpenPTSItems()
                            Template = aPolygones.FichierSourceMSH
                            aRegroupe = New MyRegroupe(aPolygones, mSelectedIDs, Connexes)
                        End If
                    End If
                    Me.P.Cursor = Cursors.Default
                    If aRegroupe IsNot Nothing Then
                        If aRegroupe.IsCreated Then
                            ' The result is opened only if the file Prefixe & ".msh" actually
                            ' exists.
                            If File.Exists(aRegroupe.Prefixe & ".msh") Then
                                Me.OuvreMSH(aRegroupe.Prefixe & ".msh", "", True)
                            End If
                        Else
                            MsgBox("Le regroupement a échoué, essayez de zoomer.", MsgBoxStyle.Information, "Regroupement")
                            If TypeParent = TypeDeParent.Carte Then
                                Me.OuvreMSH(Template, "", True)
                            Else
                                ' For a polygon layer the failed layer is removed by name and then
                                ' re-added from its source .msh under the same name, so it keeps
                                ' its place in mPolygones lookups.
                                Dim IA As IAttributable = GetIAttributableSelected()
                                If TypeOf IA Is MyPolygones Then
                                    Dim aPolygones = DirectCast(IA, MyPolygones)
                                    Dim NomCouche As String = aPolygones.NomCouche
                                    mCarte.mPolygones.Remove(aPolygones.NomCouche)
                                    Me.AjouteMSH(Template, NomCouche, True)
                                End If
                            End If
                        End If
                        ' aRegroupe is disposed on both the success and the failure path.
                        aRegroupe.Dispose()
                    End If
                    mMode = ModificationMode.Normal
                    mSelectedIDs.Clear()
                    mTranslateItems = Nothing
                    mPoint = Nothing
                    Me.P.Invalidate()
                End If
            Case Else
                MsgBox("La couche active n'est pas une couche de polygônes, vous ne pouvez pas regrouper les objets", MsgBoxStyle.Information, Lang.GetString("CarteControl.Message95"))
        End Select
    End Sub
    ''' <summary>
    ''' Asks for a group name, then hands the name and the IDs of the selected items to the
    ''' GroupesZones dialog. The IDs come from GetArrayIDSelection, so they belong to the layer
    ''' named in the panel. The function declares no return type and returns Nothing. gNom is
    ''' disposed whether the dialog is accepted or cancelled, and the selection is reset only on OK.
    ''' </summary>
    Public Function CreeGroupeFromSelectedCartes()
        If mSelectedIDs.Count > 0 Then
            Dim gNom As New GetNomGroupe
            If gNom.ShowDialog() = DialogResult.OK Then
                Dim aNom As String = gNom.NomGR.Text
                Dim ids As ArrayList = Me.GetArrayIDSelection
                Dim aGroupesZones = New GroupesZones(aNom, ids)
                aGroupesZones.SetCarteControl(Me)
                aGroupesZones.ShowDialog()
                aGroupesZones.Close()
                aGroupesZones.Dispose()
                mMode = ModificationMode.Normal
                mSelectedIDs.Clear()
                mTranslateItems = Nothing
                mPoint = Nothing
                Me.P.Invalidate()
            End If
            gNom.Dispose()
        End If
    End Function
    ''' <summary>
    ''' d maps each distinct value of the variable (key) to an ArrayList of item positions. With
    ''' IsFond, one .msh is written per value, named Pref plus the value made file-safe. With
    ''' IsGroupe, each value's items are merged into one zone and the result is saved under Pref.
    ''' Both can run in one call. The function returns the new .msh path, or "" when nothing was
    ''' saved. Every Exit Function path returns Nothing rather than "".
    ''' </summary>
    Public Function CreeGroupeFromVariable(ByVal IA As IAttributable, ByVal Variable As String, ByVal IsGroupe As Boolean, ByVal IsFond As Boolean, ByVal Pref As String) As String
        Dim d As New Hashtable
        ' d is filled only for MyCartes, MyPolygones or MyVilles. For any other IA it stays empty
        ' and both loops do nothing.
        If IsFond Or IsGroupe Then
            If TypeOf IA Is MyCartes Then
                If mCarte.IsBoundsOK = False Then
                    MsgBox("Le fond de carte comporte des zones invalides.", MsgBoxStyle.Information, "Regroupement")
                    Exit Function
                End If
                d = mCarte.GetListeGroupesWithIDs
            ElseIf TypeOf IA Is MyPolygones Then
                Dim aPolygones As MyPolygones = CType(IA, MyPolygones)
                d = aPolygones.GetListeGroupesWithPolygone()
                aPolygones.OpenPTS()
                aPolygones.OpenPTSItems()
            ElseIf TypeOf IA Is MyVilles Then
                Dim aPoints As MyVilles = CType(IA, MyVilles)
                d = aPoints.GetListeGroupesWith()
            End If
        End If
        If IsFond Then
            ' An empty or invalid Pref leaves the whole function, so the IsGroupe part is skipped
            ' as well.
            If Pref = "" Then Exit Function
            If Not IsValidePathMSHorSELRAZO(Pref) Then MsgBox("Le nom de fichier n'est pas valide. Il ne faut pas d'espace, ni de caractères spéciaux", MsgBoxStyle.Exclamation, "Création de fond de carte") : Exit Function
            Dim ig As Integer = 0
            Me.P.Cursor = Cursors.WaitCursor
            ' Hashtable enumeration order is not defined, so groups are processed and files
            ' written in no fixed order. ig counts every key, including empty groups, so the
            ' progress line shows "n / d.Count".
            For Each t As DictionaryEntry In d
                Dim aValue As String = GetValideNomFichier(t.Key)
                Dim AIDs As ArrayList = t.Value
                ' Fond extraction keeps single-item groups, while the regroupement below needs
                ' more than one item.
                If AIDs.Count >= 1 Then

                    Me.onAffichePanel(mCarte, 1, "Création du fond de carte : " & Pref & aValue, ModeDonneesPanel.Normal)
                    Me.onAffichePanel(mCarte, 1, "Variable : " & Variable & " = " & aValue, ModeDonneesPanel.Normal)
                    Me.onAffichePanel(mCarte, 2, "Nombre de zones : " & AIDs.Count.ToString, ModeDonneesPanel.Normal)
                    Me.onAffichePanel(mCarte, 3, "Nombre de groupes traités : " & (ig + 1).ToString & " / " & d.Count.ToString, ModeDonneesPanel.Normal)
                    Application.DoEvents()
                    If TypeOf IA Is MyCartes Then
                        ' The group replaces the user selection, so that
                        ' GetArrayFichierIndexSelection reads it. That method parses ListeGroupe,
                        ' not IA, so the panel must show the same layer type as IA or the indices
                        ' come from a different layer.
                        Me.mSelectedIDs = AIDs
                        Dim aIndexFicDemandes = Me.GetArrayFichierIndexSelection
                        ' This temporary collection, with bounds cloned from mCarte, only provides
                        ' the region of P to repaint for this group.
                        Dim aCartes As New MyCartes
                        For c As Integer = 0 To mSelectedIDs.Count - 1
                            aCartes.Add(mCarte.Item(mSelectedIDs.Item(c)), False)
                        Next
                        aCartes.OrigineBounds = CType(mCarte.OrigineBounds.Clone, MyRectangleF)
                        aCartes.Bounds = CType(mCarte.Bounds.Clone, MyRectangleF)
                        Me.P.Invalidate(aCartes.GetRegionPBox)
                        If mSelectedIDs.Count > 0 Then mCarte.SauverMSHSelection(Pref & aValue, aIndexFicDemandes)
                    ElseIf TypeOf IA Is MyPolygones Then
                        Me.mSelectedIDs = AIDs
                        Dim aIndexFicDemandes = Me.GetArrayFichierIndexSelection
                        Dim aItems As New MyPolygones
                        For c As Integer = 0 To mSelectedIDs.Count - 1
                            ' Items are read through IDiscretisable.Item with the group's
                            ' positions and copied into a collection used only for the repaint
                            ' region.
                            aItems.Add(CType(IA, IDiscretisable).Item(mSelectedIDs.Item(c)))
                        Next
                        aItems.SetParentCarte(mCarte)
                        Me.P.Invalidate(aItems.GetRegionPBox)
                        If mSelectedIDs.Count > 0 Then IA.SauverMSHSelection(Pref & aValue, aIndexFicDemandes)
                    ElseIf TypeOf IA Is MyVilles Then
                        Me.mSelectedIDs = AIDs
                        Dim aIndexFicDemandes = Me.GetArrayFichierIndexSelection
                        Dim aItems As New MyVilles
                        For c As Integer = 0 To mSelectedIDs.Count - 1
                            aItems.Add(CType(IA, IDiscretisable).Item(mSelectedIDs.Item(c)))
                        Next
                        aItems.SetParentCarte(mCarte)
                        ' Point layers repaint the whole control instead of a region.
                        Me.P.Invalidate()
                        If mSelectedIDs.Count > 0 Then IA.SauverMSHSelection(Pref & aValue, aIndexFicDemandes)
                    End If
                End If
                ig = ig + 1
            Next
            Me.P.Cursor = Cursors.Default
        End If
        If IsGroupe Then
            ' IsChaned becomes True as soon as at least one group is actually merged, and only
            ' then is the result saved.
            Dim IsChaned As Boolean = False
            Dim aRegroupe As New MyRegroupe
            ' The handler relays remaining-zone counts from MyRegroupe while merging. It is
            ' detached after both branches.
            AddHandler aRegroupe.nbZonesRestantes, AddressOf Me.nbZonesRestantesHandler
            Me.P.Cursor = Cursors.WaitCursor
            If TypeOf IA Is MyCartes Then
                ' The merge works on a clone of the whole map. The original mCarte stays untouched
                ' until every group has been merged.
                Dim mCartes As MyCartes = CType(mCarte.Clone, MyCartes)

                mCartes.OpenPTS()
                mCartes.SetParentCarte()
                mCartes.OpenPTSItems()

                Dim b As Integer = 0
                For Each t As DictionaryEntry In d
                    Dim aValue As String = t.Key
                    Dim AIDs As ArrayList = t.Value

                    If AIDs.Count > 1 Then
                        Me.onAffichePanel(mCarte, 1, "Variable : " & Variable & " = " & aValue, ModeDonneesPanel.Normal)
                        Me.onAffichePanel(mCarte, 2, "Nombre de zones à regrouper : " & AIDs.Count.ToString, ModeDonneesPanel.Normal)
                        Me.onAffichePanel(mCarte, 3, "Nombre de groupes traités   : " & (b + 1).ToString & " / " & d.Count.ToString, ModeDonneesPanel.Normal)
                        Application.DoEvents()
                        Me.mSelectedIDs = AIDs
                        Dim aItems As New MyCartes
                        For c As Integer = 0 To mSelectedIDs.Count - 1
                            ' Positions in mSelectedIDs refer to the original mCarte, which does
                            ' not change during the loop. mCartes is reassigned by each
                            ' GetExecute, so each zone is fetched from the current clone through
                            ' the original zone's ID.
                            Dim nCarte As MyCarte = CType(mCartes.Item(Me.mCarte.Item(mSelectedIDs.Item(c)).ID), MyCarte)
                            ' The zone's parent is set to the clone it was taken from.
                            nCarte.oParent = mCartes
                            aItems.Add(nCarte, False)
                        Next
                        aItems.ConstruitIDIndex()

                        aItems.OrigineBounds = CType(mCartes.OrigineBounds.Clone, MyRectangleF)
                        aItems.Bounds = CType(mCartes.Bounds.Clone, MyRectangleF)

                        Me.P.Invalidate(aItems.GetRegionPBox)
                        If aItems.Count > 1 Then
                            mCartes = aRegroupe.GetExecute(mCartes, aItems)
                            IsChaned = True
                        End If
                    End If
                    b = b + 1
                Next
                ' The original map is disposed and the selection cleared before the merged clone
                ' takes its place. IA is pointed at the clone so that SaveAs writes the merged
                ' map.
                mCarte.Dispose()
                mCarte = Nothing
                ClearSelected()
                mCarte = mCartes
                IA = mCarte
            ElseIf TypeOf IA Is MyPolygones Then
                ' aCouche is an untouched clone that supplies the items by their original
                ' positions. IA is the layer that gets replaced by each merge.
                Dim aCouche As MyPolygones = CType(CType(IA, MyPolygones).Clone, MyPolygones)
                aCouche.SetParentCarte(mCarte)
                aCouche.OpenPTS()
                aCouche.OpenPTSItems()
                CType(IA, MyPolygones).SetDessine(True)
                Dim b As Integer = 0
                For Each t As DictionaryEntry In d
                    Dim aValue As String = t.Key
                    Dim AIDs As ArrayList = t.Value
                    If AIDs.Count > 1 Then
                        Me.onAffichePanel(mCarte, 1, "Variable : " & Variable & " = " & aValue, ModeDonneesPanel.Normal)
                        Me.onAffichePanel(mCarte, 2, "Nombre de zones à regrouper : " & AIDs.Count.ToString, ModeDonneesPanel.Normal)
                        Me.onAffichePanel(mCarte, 3, "Nombre de groupes traités   : " & (b + 1).ToString & " / " & d.Count.ToString, ModeDonneesPanel.Normal)
                        Application.DoEvents()
                        Me.mSelectedIDs = AIDs
                        Dim aItems As New MyPolygones
                        For c As Integer = 0 To mSelectedIDs.Count - 1
                            ' Each entry is rewritten to the position in the current IA of the
                            ' item with the same ID, and this also changes the ArrayList stored in
                            ' d. For example, an item with ID 57 at position 12 in aCouche that
                            ' now sits at position 9 in IA gets entry 9. If no ID matches, the
                            ' aCouche position is kept.
                            Dim nri = aCouche.Item(mSelectedIDs.Item(c))
                            aItems.Add(nri)
                            For k As Integer = 0 To CType(IA, MyPolygones).Count - 1
                                If CType(IA, MyPolygones).Item(k).ID = nri.ID Then
                                    mSelectedIDs.Item(c) = k
                                    Exit For
                                End If
                            Next
                        Next
                        ' The temporary items are parented to the map of the cloned layer, which
                        ' gives them a region on P to repaint.
                        aItems.SetParentCarte(aCouche.oC)
                        Me.P.Invalidate(aItems.GetRegionPBox)
                        If aItems.Count > 1 Then
                            ' Each merge returns a new layer, and the next group is resolved
                            ' against it. The polygon branch does not replace mCarte.
                            IA = aRegroupe.GetExecute(CType(IA, MyPolygones), aItems)
                            IsChaned = True
                        End If
                    End If
                    b = b + 1
                Next
                ClearSelected()
            End If
            RemoveHandler aRegroupe.nbZonesRestantes, AddressOf Me.nbZonesRestantesHandler
            Me.P.Cursor = Cursors.Default
            If IsChaned Then
                ' SaveAs is retried for as long as the user answers Yes. A No returns "", and
                ' aRegroupe is disposed first. On success the path of the new .msh file
                ' is returned.
                Do
                    If aRegroupe.SaveAs(IA, Pref) Then
                        Dim MshFile As String = aRegroupe.Prefixe & ".msh"
                        aRegroupe.Dispose()
                        d.Clear()

                        Return MshFile
                    End If
                Loop While MsgBox("Vous devez enregistrer le résultat sous un nouveau nom de fichier, réessayez !", MsgBoxStyle.YesNo, "Avertissement") = MsgBoxResult.Yes
            End If
            ' Reached when no group was merged or the user declined to retry the save.
            aRegroupe.Dispose()
        End If
        ' The grouping table is cleared before returning "" on every path that reaches the end.
        d.Clear()
        Return ""
    End Function

End Class
