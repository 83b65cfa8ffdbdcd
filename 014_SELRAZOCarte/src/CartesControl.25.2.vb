' Manages the selection of map objects in the control, from regions, rectangles, circles, single
' clicks and double clicks. It also finishes move and zoom gestures. All paths share a few fields.
' mSelectedIDs is the sorted list of selected item IDs. mSelectionActive is the kind of layer
' selected, mMode is the interaction mode, and mTempRectSelection and mPoint hold the gesture
' geometry. The target layer comes from mPanelDC: ListeGroupe text is parsed as a TypeDeParent and
' NomGroupe text names the layer. A rectangle gesture needs DefinitionSelectionRectangleDebut
' before its Fin method, because the Fin method merges back the snapshot taken at the start.
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Base
Partial Public Class CartesControl
    Inherits UserControl
#Region "Sélection d'objets"

#Region "Selection d'objets cartographiques"

    ''' <summary>
    ''' Shows the GroupeVariable dialog for the selected attributable object. On OK it saves the map
    ''' to a temporary .mic file and calls the overload with the dialog choices. It then reloads the
    ''' map from that file, deletes the file and adds the returned .msh file if it exists. Without
    ''' an open map it warns the user and returns before any handler is touched.
    ''' </summary>
    Function CreeGroupeFromVariable()
        Dim RT As String
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir ou créer une carte avant de créer des groupes de zones", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Function
        End If
        Dim h As Base.Divers.IAttributable = GetIAttributableSelected()
        ' All normal handlers are detached while the dialog is open, and only P_Paint is attached,
        ' so the panel still repaints without reacting to mouse input.
        RemoveHandlers()
        AddHandler P.Paint, AddressOf P_Paint
        Dim GV As New Formes.Duplication.GroupeVariable(h)
        If GV.ShowDialog = DialogResult.OK Then

            Dim IsGroupe, IsFond As Boolean
            IsGroupe = GV.IsGroupe.Checked
            IsFond = GV.IsFond.Checked
            Dim nom As String = GV.Liste.Text
            Dim ranger As String = ""
            ' A shape file name is only asked for when IsFond is checked; otherwise an empty
            ' string is passed to the overload.
            If IsFond Then ranger = MyFichier.SaveDialog_Prefixe("Fichier de formes Cynorel (*.msh)|*.msh")
            ' The map is saved before the overload runs and reopened afterwards from the same
            ' file, so the displayed map is rebuilt from this snapshot.
            Dim f As String = SELRAZO.Config.Fonctions.GetFreeFile("TEMP", "Carte_", ".mic")
            mCarte.SaveXML(f)
            RT = CreeGroupeFromVariable(h, GV.Liste.Text, GV.IsGroupe.Checked, GV.IsFond.Checked, ranger)
            ' The map is attached back to this control before SetOpenXML reloads it.
            mCarte.mP = Me
            mCarte.SetOpenXML(f, False)
            System.IO.File.Delete(f)
            ' The overload returns a file path, and the shape file is added only when that file
            ' exists on disk.
            If IO.File.Exists(RT) Then AjouteMSH(RT, "", True)
            GV.Close()
        End If
        ' Dispose and the handler restore run whether the dialog was accepted or cancelled.
        GV.Dispose()
        RemoveHandler P.Paint, AddressOf P_Paint
        SetHandlers()

    End Function
    ''' <summary>
    ''' Clears groups on the whole map or on a polygon layer, depending on the selected attributable
    ''' object; any other kind is left unchanged.
    ''' </summary>
    Function ClearGroupes()
        Dim h As Base.Divers.IAttributable = GetIAttributableSelected()
        If TypeOf h Is MyCartes Then
            mCarte.ClearGroupes()
        ElseIf TypeOf h Is SELRAZO.Carte.Couches.Polygones.MyPolygones Then
            CType(h, SELRAZO.Carte.Couches.Polygones.MyPolygones).ClearGroupes()
        End If
    End Function
    ''' <summary>
    ''' Shows the remaining zone count in the map's panel, in Normal data mode.
    ''' </summary>
    Private Sub nbZonesRestantesHandler(Nb As Integer)
        onAffichePanel(mCarte, 0, "Nb zones restantes : " & Nb.ToString, Base.Divers.ModeDonneesPanel.Normal)
    End Sub
    ''' <summary>
    ''' Resets every piece of selection state. A mSelectedIndice of -1 means no current item, which
    ''' AddToSelectionDoubleClick checks. The map's file IDs are cleared only when a map exists.
    ''' </summary>
    Function ClearSelected()
        mSelectedIDs.Clear()
        mAdresses.Clear()
        If mCarte IsNot Nothing Then mCarte.mFileIDs.Clear()

        mSelectedIndice = -1

        If mSelCarte2 IsNot Nothing Then mSelCarte2 = Nothing
        If mSelPoly IsNot Nothing Then mSelPoly = Nothing
        If mSelReseau IsNot Nothing Then mSelReseau = Nothing
        If mSelVille IsNot Nothing Then mSelVille = Nothing
        If mSelFlu IsNot Nothing Then mSelFlu = Nothing
        If mSelCercle IsNot Nothing Then mSelCercle = Nothing
        mSelectionActive = Fonctions.TypeDeParent.Aucun
    End Function
    ''' <summary>
    ''' onSelectionActivated fires only when IDs are selected, and it fires before mSelectionActive
    ''' takes TP, so handlers still see the previous kind.
    ''' </summary>
    Function SetMenuSelection(TP As TypeDeParent)
        If mSelectedIDs.Count > 0 Then
            onSelectionActivated()
        End If
        mSelectionActive = TP
    End Function
    ''' <summary>
    ''' Récupère la selection d'une region. ClearSelection spécifie la remise à zero préalable de la liste de ID sélectionnés.
    ''' </summary>
    Function GetSelectionFromRegion(R As Region, TP As TypeDeParent, TI As Fonctions.TypeIntersection, ClearSelection As Boolean)
        ' The previous kind is captured before ClearSelected resets mSelectionActive to Aucun.
        Dim O As TypeDeParent = mSelectionActive
        If ClearSelection = True Then ClearSelected()
        Select Case TP
            Case TypeDeParent.Carte
                ' Point data is loaded lazily, and OpenPTS comes before OpenPTSItems, so a map or
                ' layer can be selected spatially without being opened first.
                If mCarte.IsOpenPTS = False Then
                    mCarte.OpenPTS()
                    mCarte.OpenPTSItems()
                End If
                Dim l As Config.Index.MyRowIDArray = mCarte.SelectRegion(R, TI)
                AddIDToSelection(l)
            Case TypeDeParent.Point
                ' The layer is looked up by the name in NomGroupe. If no layer has that name,
                ' nothing is added and the selection stays as ClearSelection left it.
                Dim V As Couches.Points.MyVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)
                If V IsNot Nothing Then
                    ' Point and network layers get the map through oC before SelectRegion is
                    ' called.
                    V.oC = mCarte
                    Dim l As Config.Index.MyRowIDArray = V.SelectRegion(R, TI)
                    AddIDToSelection(l)
                End If
            Case TypeDeParent.Polygone
                Dim V As Couches.Polygones.MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                If V IsNot Nothing Then
                    If V.IsOpenPTS = False Then
                        V.OpenPTS()
                        V.OpenPTSItems()
                    End If
                    Dim l As Config.Index.MyRowIDArray = V.SelectRegion(R, TI)
                    AddIDToSelection(l)
                End If
            Case TypeDeParent.Cercle
                Dim V As Couches.Cercles.MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                If V IsNot Nothing Then
                    Dim l As Config.Index.MyRowIDArray = V.SelectRegion(R, TI)
                    AddIDToSelection(l)
                End If
            Case TypeDeParent.Reseau
                Dim V As Couches.Reseaux.MyReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                If V IsNot Nothing Then
                    If V.IsOpenPTS = False Then
                        V.OpenPTS()
                        V.OpenPTSItems()
                    End If
                    V.oC = mCarte
                    Dim l As Config.Index.MyRowIDArray = V.SelectRegion(R, TI)
                    AddIDToSelection(l)
                End If
            Case TypeDeParent.Flux
                Dim V As Couches.Flux.MyFlux = mCarte.mFlux(mPanelDC.NomGroupe.Text)
                If V IsNot Nothing Then
                    Dim l As Config.Index.MyRowIDArray = V.SelectRegion(R, TI)
                    AddIDToSelection(l)
                End If
        End Select
        ' When the kind is unchanged, the old value is restored so that handlers fired by
        ' SetMenuSelection see it rather than Aucun; SetMenuSelection then sets TP in any case.
        If O = TP Then mSelectionActive = O
        SetMenuSelection(TP)
    End Function
#End Region

    ''' <summary>
    ''' Asks whether to apply the pending move. On Yes it translates every selected item by the
    ''' offset in mTranslateItems, recomputes each item's centre and redraws once. Whatever the
    ''' answer, the selection and offsets are cleared and the mode returns to Normal.
    ''' </summary>
    Sub DefinitionDeplacementSelectionFin(ByVal x As Short, ByVal y As Short)
        Try
            P.Cursor = Cursors.Default
            Dim Reponse As DialogResult = MsgBox("Voulez-vous appliquer la translation des objets sélectionnés ?", MsgBoxStyle.YesNo, "Déplacement de zones")
            If Reponse = DialogResult.Yes Then
                Dim oldOrigine As Parseur.GeoProjections.MyRectangleF = mCarte.OrigineBounds, old As Parseur.GeoProjections.MyRectangleF = mCarte.Bounds
                ' The translation skips redrawing so that the centres can be recomputed first and
                ' the whole map drawn once.
                mCarte.TranslateSansRedraw(mSelectedIDs, mTranslateItems.X, mTranslateItems.Y)

                For j As Integer = 0 To mSelectedIDs.Count - 1
                    mCarte(mSelectedIDs(j)).mPts.GetMajeurPoints().CalculCentreFromPtBox(mCarte)
                Next
                mCarte.ReDraw(Width, Height)
            End If
            mMode = ModificationMode.Normal
            mSelectedIDs.Clear()
            mTranslateItems = New Point
            mPoint = New Point
            P.Invalidate()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds a circle selection from a centre and radius in real coordinates, driving the same
    ''' path as a mouse drag. mPoint gets the centre pixel and the rim point is the centre shifted
    ''' by Rayon along Y. For example, centre (1000, 2000) with Rayon 500 gives a rim at (1000,
    ''' 2500), and both points are projected to box pixels.
    ''' </summary>
    Sub CreerSelectionCercleReelle(ByVal x As Double, ByVal y As Double, ByVal Rayon As Double)
        Dim aa As Point, p1 As Parseur.GeoProjections.MyTriPoint
        p1 = New Parseur.GeoProjections.MyTriPoint(x, y)

        Dim p2 As New Parseur.GeoProjections.MyTriPoint(p1.X, p1.Y + Rayon)

        mPoint = Point.Round(mCarte.GetPTPBoxFromReelCoordonnees(p1))
        aa = Point.Round(mCarte.GetPTPBoxFromReelCoordonnees(p2))
        ' CShort throws OverflowException when a projected pixel lies outside -32768 to 32767.
        DefinitionSelectionCercleEnCours(CShort(aa.X), CShort(aa.Y))
        DefinitionSelectionCercleFin()
    End Sub

    ''' <summary>
    ''' Same as CreerSelectionCercleReelle, but the centre is given in longitude and latitude and
    ''' converted with FromLongLat. Rayon is still added in projected units, and the coordinates are
    ''' narrowed to Single first.
    ''' </summary>
    Sub CreerSelectionCercleLngLat(ByVal lng As Double, ByVal lat As Double, ByVal Rayon As Double)
        Dim aa As Point, p1, p2 As Parseur.GeoProjections.MyTriPoint
        p1 = FromLongLat(New PointF(CSng(lng), CSng(lat)))

        p2 = New Parseur.GeoProjections.MyTriPoint(p1.X, p1.Y + Rayon)

        mPoint = Point.Round(mCarte.GetPTPBoxFromReelCoordonnees(p1))
        aa = Point.Round(mCarte.GetPTPBoxFromReelCoordonnees(p2))
        DefinitionSelectionCercleEnCours(CShort(aa.X), CShort(aa.Y))
        DefinitionSelectionCercleFin()
    End Sub


    ''' <summary>
    ''' Snapshots a clone of the current selection when a rectangle starts. SetOldIDToSelection
    ''' merges this snapshot back later, so later changes to mSelectedIDs do not alter it.
    ''' </summary>
    Sub DefinitionSelectionRectangleDebut()
        onArrayIDBeforeDoubleClick = mSelectedIDs.Clone
    End Sub
    ''' <summary>
    ''' Ends a rectangle drag with one of three outcomes. When the zoom tool is visible, it zooms to
    ''' the rectangle. When no pending object exists, it selects items in the rectangle. Otherwise
    ''' it adds the pending object to the map. The temporary rectangle is then cleared and the panel
    ''' repainted.
    ''' </summary>
    Sub DefinitionSelectionRectangleFin()
        Try
#Region "ZoomDeSelection"
            Dim ZoomDeSelection As Boolean = True
            ' While the zoom dialog is shown, the rectangle is a zoom target. The selection is
            ' dropped and a temporary MyZoom does the zoom. The factor is shown as a percentage: a
            ' ZoomFactor of 1.5 displays "150".
            If DZoom IsNot Nothing AndAlso DZoom.Visible Then
                mSelectedIDs.Clear()
                Dim DZoom2 As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                DZoom2.ZoomToPBox(mTempRectSelection, True, True)
                DZoom2.Dispose()
                DZoom.ZoomFactor.Text = CStr(CInt(mCarte.ZoomFactor * 100))
                DZoom.SetNewValues()
                mMode = ModificationMode.Normal
                ZoomDeSelection = False
            End If
            If ZoomDeSelection = True Then
#End Region
                If CsToAdd Is Nothing Then
                    Dim h = GetIAttributableSelected()
                    ' Spatial selection needs the layer's points loaded; otherwise the user is
                    ' told where to load them and the mode returns to Normal.
                    If IsOpenPtsGroupeSelected() = True Then
                        Dim oldIa As TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
                        ' mTempRectSelection is in box pixels, so it is converted to real bounds
                        ' before the region test.
                        Dim r As New Region(mCarte.GetReelBoundsFromPTPBox(mTempRectSelection).ToRectangleF)

                        Dim l As Config.Index.MyRowIDArray = h.SelectRegion(r, Fonctions.mIntersection)

                        AddIDToSelection(l)
                        r.Dispose()
                        ' With Control held, the pre-drag snapshot is merged back through
                        ' AddIDToSelection. In AddRemove mode this toggles the snapshot IDs rather
                        ' than adding them.
                        If IsControlPressed = True AndAlso onArrayIDBeforeDoubleClick.Count > 0 Then
                            SetOldIDToSelection()
                        End If
                        ' The mode follows the layer type of the selected attributable object, not
                        ' the ListeGroupe text; an empty result returns to Normal.
                        If mSelectedIDs.Count > 0 Then
                            Select Case h.TypeParent
                                Case Fonctions.TypeDeParent.Carte
                                    mMode = ModificationMode.Normal
                                Case Fonctions.TypeDeParent.Point
                                    mMode = ModificationMode.SelectedVilles
                                Case Fonctions.TypeDeParent.Polygone
                                    mMode = ModificationMode.SelectedPolygones

                                Case Fonctions.TypeDeParent.Cercle
                                    mMode = ModificationMode.SelectedCercles

                                Case Fonctions.TypeDeParent.Reseau
                                    mMode = ModificationMode.SelectedReseaux
                                Case Fonctions.TypeDeParent.Flux
                                    mMode = ModificationMode.SelectedFlux
                            End Select
                        Else
                            mMode = ModificationMode.Normal
                        End If
                    Else
                        MsgBox("Vous devez charger les points du fond de carte pour pouvoir faire des sélections cartographiques." & vbCrLf & "Petit bouton situé en haut à droite de l'éditeur de données attributaires.", MsgBoxStyle.Information, "Sélection cartographiques")
                        mMode = ModificationMode.Normal
                    End If

                Else
                    ' A pending object takes its properties from the map and is added as a clone.
                    ' The original is disposed and cleared so that the next rectangle selects
                    ' again. Contours are redrawn before the final bitmap.
                    CsToAdd.GetProprietesFromCartes(mCarte)
                    mCarte.Add(CsToAdd.Clone, True)
                    CsToAdd.Dispose()
                    CsToAdd = Nothing
                    mCarte.RedrawContours()
                    mCarte.RedrawBMPFinal()
                    mMode = ModificationMode.Normal
                End If
            End If
            mTempRectSelection = New RectangleF
            mPoint = New Point
            P.Invalidate()
        Catch ex As Exception

        End Try
        ' The activation event is raised after every outcome, including a zoom or a caught
        ' exception.
        onSelectionActivated()
    End Sub
    ''' <summary>
    ''' Ends the second rectangle gesture without selecting anything. It only sets the mode from the
    ''' ListeGroupe kind and whether any ID is selected.
    ''' </summary>
    Sub DefinitionSelectionRectangle2Fin()
        Try

            ' Enum.Parse throws ArgumentException when the ListeGroupe text is not a TypeDeParent
            ' name; the Catch then clears the whole selection and resets the gesture.
            Select Case CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
                Case Fonctions.TypeDeParent.Carte
                    mMode = ModificationMode.Normal
                Case Fonctions.TypeDeParent.Point
                    If mSelectedIDs.Count > 0 Then
                        mMode = ModificationMode.SelectedVilles
                    Else
                        mMode = ModificationMode.Normal
                    End If
                Case Fonctions.TypeDeParent.Polygone
                    If mSelectedIDs.Count > 0 Then
                        mMode = ModificationMode.SelectedPolygones
                    Else
                        mMode = ModificationMode.Normal
                    End If
                Case Fonctions.TypeDeParent.Reseau
                    If mSelectedIDs.Count > 0 Then
                        mMode = ModificationMode.SelectedReseaux
                    Else
                        mMode = ModificationMode.Normal
                    End If
                Case Fonctions.TypeDeParent.Flux
                    If mSelectedIDs.Count > 0 Then
                        mMode = ModificationMode.SelectedFlux
                    Else
                        mMode = ModificationMode.Normal
                    End If
                Case Fonctions.TypeDeParent.Cercle
                    If mSelectedIDs.Count > 0 Then
                        mMode = ModificationMode.SelectedCercles
                    Else
                        mMode = ModificationMode.Normal
                    End If
            End Select
            mTempRectSelection = New RectangleF
            mPoint = New Point
            P.Invalidate()
        Catch ex As Exception
            ClearSelected()
            mMode = ModificationMode.Normal
            mTempRectSelection = New RectangleF
            mPoint = New Point
            P.Invalidate()
        End Try

    End Sub
    ''' <summary>
    ''' Releases the zoom lock; it is attached to DessinFinished so that the lock is lifted when the
    ''' zoom drawing completes.
    ''' </summary>
    Sub ZoomFinished()
        IsLockZoom = False
    End Sub
    ''' <summary>
    ''' Ends a circle gesture. It zooms when the zoom tool is visible, adds a pending object when
    ''' one exists, and otherwise sets the mode from the ListeGroupe kind and the IDs already in
    ''' mSelectedIDs.
    ''' </summary>
    Sub DefinitionSelectionCercleFin()
        Try
#Region "ZoomDeSelection"
            Dim ZoomDeSelection As Boolean = True
            If DZoom IsNot Nothing AndAlso DZoom.Visible Then

                Dim DZoom2 As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                ' The handler is attached before ZoomToPBox so that IsLockZoom is released when
                ' drawing finishes.
                AddHandler DZoom2.DessinFinished, AddressOf ZoomFinished
                DZoom2.ZoomToPBox(mTempRectSelection, True, True)
                DZoom2.Dispose()
                DZoom.ZoomFactor.Text = CStr(CInt(mCarte.ZoomFactor * 100))
                DZoom.SetNewValues()
                DZoom.P.Invalidate()
                mSelectedIDs.Clear()
                mMode = ModificationMode.Normal
                ZoomDeSelection = False
            End If
            If ZoomDeSelection = True Then
#End Region
                If CsToAdd Is Nothing Then
                    Select Case CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
                        Case Fonctions.TypeDeParent.Carte
                            mMode = ModificationMode.Normal
                        Case Fonctions.TypeDeParent.Point
                            If mSelectedIDs.Count > 0 Then
                                mMode = ModificationMode.SelectedVilles
                            Else
                                mMode = ModificationMode.Normal
                            End If
                        Case Fonctions.TypeDeParent.Polygone
                            If mSelectedIDs.Count > 0 Then
                                mMode = ModificationMode.SelectedPolygones
                            Else
                                mMode = ModificationMode.Normal
                            End If
                        Case Fonctions.TypeDeParent.Reseau
                            If mSelectedIDs.Count > 0 Then
                                mMode = ModificationMode.SelectedReseaux
                            Else
                                mMode = ModificationMode.Normal
                            End If
                        Case Fonctions.TypeDeParent.Flux
                            If mSelectedIDs.Count > 0 Then
                                mMode = ModificationMode.SelectedFlux
                            Else
                                mMode = ModificationMode.Normal
                            End If
                        Case Fonctions.TypeDeParent.Cercle
                            If mSelectedIDs.Count > 0 Then
                                mMode = ModificationMode.SelectedCercles
                            Else
                                mMode = ModificationMode.Normal
                            End If
                    End Select
                Else
                    CsToAdd.GetProprietesFromCartes(mCarte)
                    mCarte.Add(CsToAdd.Clone, True)
                    CsToAdd.Dispose()
                    CsToAdd = Nothing
                    mCarte.RedrawContours()
                    mCarte.RedrawBMPFinal()
                    mMode = ModificationMode.Normal
                End If
            End If
            mTempRectSelection = New RectangleF
            mPoint = New Point
            P.Invalidate()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Toggles the item under pixel (x, y) in the layer named by the panel, keeping the list
    ''' sorted. For example, {2, 7} plus a click on item 5 gives {2, 5, 7}, and a second click gives
    ''' {2, 7} again.
    ''' </summary>
    Sub AddToSelection(x As Integer, y As Integer)

        Dim A As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Dim el As Integer
        Select Case A
            Case Fonctions.TypeDeParent.Carte
                ' For the map itself, the index comes from GetCarteIndice without an IsOnItem
                ' test, and the mode is always Normal.
                el = mCarte.GetCarteIndice(x, y)
                If mSelectedIDs.Contains(el) = False Then
                    mSelectedIDs.Add(el)
                    mSelectedIDs.Sort()

                Else
                    mSelectedIDs.Remove(el)
                End If
                mMode = ModificationMode.Normal
            Case Fonctions.TypeDeParent.Polygone
                Dim P0 As Couches.Polygones.MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                If P0 IsNot Nothing Then
                    If P0.IsOnItem(x, y) Then
                        el = P0.GetItemIndice(x, y)
                        If mSelectedIDs.Contains(el) = False Then
                            mSelectedIDs.Add(el)
                            mSelectedIDs.Sort()
                        Else
                            mSelectedIDs.Remove(el)
                        End If
                        ' Polygons reset the mode to Normal first, so removing the last ID leaves
                        ' Normal. The other layer kinds keep their current mode in that case.
                        mMode = ModificationMode.Normal

                        If mSelectedIDs.Count > 0 Then
                            mMode = ModificationMode.SelectedPolygones
                        End If

                    End If
                End If
            Case Fonctions.TypeDeParent.Point
                Dim V0 As Couches.Points.MyVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)
                If V0 IsNot Nothing Then
                    If V0.IsOnItem(x, y) Then
                        el = V0.GetItemIndice(x, y)
                        If mSelectedIDs.Contains(el) = False Then
                            mSelectedIDs.Add(el)
                            mSelectedIDs.Sort()
                        Else
                            mSelectedIDs.Remove(el)
                        End If

                        If mSelectedIDs.Count > 0 Then mMode = ModificationMode.SelectedVilles
                    End If

                End If
            Case Fonctions.TypeDeParent.Reseau
                Dim R As Couches.Reseaux.MyReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                If R IsNot Nothing Then
                    If R.IsOnItem(x, y) Then
                        el = R.GetItemIndice(x, y)
                        If mSelectedIDs.Contains(el) = False Then
                            mSelectedIDs.Add(el)
                            mSelectedIDs.Sort()
                        Else
                            mSelectedIDs.Remove(el)
                        End If

                        If mSelectedIDs.Count > 0 Then mMode = ModificationMode.SelectedReseaux
                    End If

                End If
            Case Fonctions.TypeDeParent.Cercle
                Dim R As Couches.Cercles.MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                If R IsNot Nothing Then
                    If R.IsOnItem(x, y) Then
                        el = R.GetItemIndice(x, y)
                        If mSelectedIDs.Contains(el) = False Then
                            mSelectedIDs.Add(el)
                            mSelectedIDs.Sort()
                        Else
                            mSelectedIDs.Remove(el)
                        End If
                        If mSelectedIDs.Count > 0 Then mMode = ModificationMode.SelectedCercles
                    End If
                End If
            Case Fonctions.TypeDeParent.Flux
                Dim R As Couches.Flux.MyFlux = mCarte.mFlux(mPanelDC.NomGroupe.Text)
                If R IsNot Nothing Then
                    If R.IsOnItem(x, y) Then
                        el = R.GetItemIndice(x, y)
                        If mSelectedIDs.Contains(el) = False Then
                            mSelectedIDs.Add(el)
                            mSelectedIDs.Sort()
                        Else
                            mSelectedIDs.Remove(el)
                        End If

                        If mSelectedIDs.Count > 0 Then mMode = ModificationMode.SelectedFlux
                    End If
                End If
        End Select
        ' Every click raises the change event, repaints and updates the active kind, even when no
        ' item was hit.
        onSelectionChanged()
        P.Invalidate()
        SetMenuSelection(A)

    End Sub
    ''' <summary>
    ''' Handles a double click. It restores the snapshot and then toggles the current index
    ''' mSelectedIndice. If the restored selection is empty, the index is added briefly so that
    ''' VisualiserDonneesSelection shows its data, then removed.
    ''' </summary>
    Sub AddToSelectionDoubleClick()
        Dim A As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Dim oldIa = GetIAttributableSelected()
        ' The index is saved first because an empty snapshot makes AddIDToSelection call
        ' ClearSelected, which sets mSelectedIndice to -1.
        Dim back = mSelectedIndice
        SetOldIDToSelection()
        If mSelectedIDs.Count > 0 Then

            If mSelectedIndice <> -1 Then
                If mSelectedIDs.Contains(mSelectedIndice) = False Then
                    mSelectedIDs.Add(mSelectedIndice)
                    mSelectedIDs.Sort()
                Else

                    mSelectedIDs.Remove(mSelectedIndice)
                End If
            End If
        Else
            If back <> -1 Then
                mSelectedIDs.Add(back)
                VisualiserDonneesSelection()
                mSelectedIDs.Remove(back)
            End If
        End If
        onSelectionChanged()
        P.Invalidate()
        SetMenuSelection(A)
    End Sub
    ''' <summary>
    ''' Merges the IDs saved by DefinitionSelectionRectangleDebut into the current selection.
    ''' </summary>
    Sub SetOldIDToSelection()

        AddIDToSelection(onArrayIDBeforeDoubleClick)
    End Sub
    ''' <summary>
    ''' Merges a sorted ID list into the selection. In AddRemove mode each ID is toggled; otherwise
    ''' the result is the union with mSelectedIDs. An empty list does not just add nothing: it
    ''' clears the entire selection and repaints.
    ''' </summary>
    Sub AddIDToSelection(ToAdd As Config.Index.MyRowIDArray)
        If ToAdd.Count = 0 Then
            ClearSelected()
            P.Invalidate()
            Exit Sub
        End If
        ToAdd.Sort()
        If ModeSelection = ModeSelectionEnum.AddRemove Then
            AddRemoveIDToSelection(ToAdd)
        Else
            Dim A As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
            Dim oldIa = GetIAttributableSelected()
            mSelectedIDs = Config.Index.MyRowIDArray.Union(mSelectedIDs, ToAdd)

        End If
    End Sub
    ''' <summary>
    ''' Toggles each ID and sorts once at the end. For example, selection {1, 4} with ToAdd {3, 4}
    ''' gives {1, 3}. An ID listed twice in ToAdd is toggled twice and ends unchanged.
    ''' </summary>
    Sub AddRemoveIDToSelection(ToAdd As ArrayList)
        Dim A As Fonctions.TypeDeParent = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
        Dim oldIa = GetIAttributableSelected()
        For i As Integer = 0 To ToAdd.Count - 1
            If mSelectedIDs.Contains(ToAdd(i)) = False Then
                mSelectedIDs.Add(ToAdd(i))
            Else
                mSelectedIDs.Remove(ToAdd(i))
            End If
        Next
        mSelectedIDs.Sort()
    End Sub
    ''' <summary>
    ''' Repaints only the area around the temporary rectangle. Offset(-20, -20) followed by
    ''' Inflate(40, 40) moves the left and top edges out by 60 and the right and bottom edges by 20.
    ''' For example, (100, 100, 50, 30) becomes (40, 40, 130, 110).
    ''' </summary>
    Private Sub InvalidateRectangleSelection()
        Dim R As RectangleF = mTempRectSelection
        R.Offset(-20, -20)
        R.Inflate(40, 40)
        Dim RR As New Region(R)
        P.Invalidate(RR)
        RR.Dispose()
    End Sub
#End Region

End Class
