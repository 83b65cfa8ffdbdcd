' Handles selection on the map control: it builds a selection from rectangle, circle or lasso
' drags, clicks, double-clicks and real-coordinate regions, and merges the resulting id lists into
' the selected layer's SelectedIDs according to ModeSelection and ModeSelectionVide. A drag runs
' in a fixed order: DefinitionSelectionDebut snapshots the current ids, DefinitionSelectionEnCours
' updates the shape, and DefinitionSelectionFin applies it, either as a zoom or as a selection.
' The methods share mMode, mPoint, mTempRectSelection, mTranslateItems and the snapshot
' onArrayIDBeforeDoubleClick, and each finishing step resets these fields. The same code also ends
' zone, north-arrow and object moves, regroups selected zones into a mesh file, and converts
' between the map projection and longitude/latitude.
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design
Imports System.Drawing.Imaging
Imports System.Windows.Forms


Imports Selrazo.Utilities
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections


Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Config.Déclarations

Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Base.Regroupement
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Objets
Imports Selrazo.Carte.Formes.Tools

Imports Selrazo.Carte.Couches.Zoom


Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl


#Region "DECLARATIONS ET PROPRIETES"


#Region "DESSIN POINT ET FLU"


#End Region



#Region "ICARTECONTROL IMPLEMENTS"


#End Region

#End Region


#Region "ICARTECONTROL IMPLEMENTS"


#Region "DECLARATION DE PROPRIETES"


#End Region

    ''' <summary>
    ''' Regroups the selected zones of a map or polygon layer into a new mesh. Any other layer type
    ''' gets warning Carte.17, and an empty selection does nothing. After the Carte.18 confirmation,
    ''' the map bitmap must be ready, otherwise warning Carte.19 is shown. If the user declines, the
    ''' selection and drag state are left untouched.
    ''' </summary>
    Public Sub AskForRegroupement(ByVal Connexes As Boolean)

        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected

        If IA Is Nothing Then
            Exit Sub
        End If

        If Not (IA.TypeParent = TypeDeParent.Carte) And Not (IA.TypeParent = TypeDeParent.Polygone) Then
            LANGMESSAGES.GetAvertissement("Carte.17")
            Exit Sub
        End If

        If IA.SelectedIDs.Count = 0 Then
            Exit Sub
        End If

        If LANGMESSAGES.GetOuiNon("Carte.18") = System.Windows.Forms.DialogResult.Yes Then
            Dim MSHSource As String
            Dim MyRegroupement As MyRegroupe

            Me.P.Cursor = Cursors.WaitCursor
            If Not mCarte.CarteBMPIsOK Then
                Me.P.Cursor = Cursors.Default
                LANGMESSAGES.GetAvertissement("Carte.19")
                Exit Sub
            End If

            If IA.TypeParent = TypeDeParent.Carte Then
                ' The mesh source is the map data file with its last three characters replaced, so
                ' "zones.sel" keeps "zones." and becomes "zones.msh".
                MSHSource = String.Concat(mCarte.TableSELRAZO.Fichier.Substring(0, mCarte.TableSELRAZO.Fichier.Length - 3), "msh")
                MyRegroupement = New MyRegroupe(IA.ToCartes, IA.SelectedIDs, Connexes)
            ElseIf IA.TypeParent = TypeDeParent.Polygone Then
                Dim P As Couches.MyPolygones = IA

                ' The polygon points and their items are opened before FichierSourceMSH is read
                ' and the regroupement is built from the polygons.
                P.OpenPTS()
                P.OpenPTSItems()
                MSHSource = P.FichierSourceMSH
                MyRegroupement = New MyRegroupe(IA.ToPolygones, IA.SelectedIDs, Connexes)

            End If

            Me.P.Cursor = Cursors.Default
            If Not MyRegroupement Is Nothing Then

                ' On success the new mesh named from Prefixe is opened if the file exists. On
                ' failure warning Carte.20 is shown and the source is loaded again, reopening the
                ' map mesh or rebuilding the polygon layer.
                If MyRegroupement.IsCreated Then
                    If System.IO.File.Exists(String.Concat(MyRegroupement.Prefixe, ".msh")) Then
                        OuvreMSH(String.Concat(MyRegroupement.Prefixe, ".msh"), "", True)
                    End If
                Else
                    LANGMESSAGES.GetAvertissement("Carte.20")
                    If IA.TypeParent = TypeDeParent.Carte Then
                        Me.OuvreMSH(MSHSource, "", True)
                    ElseIf IA.TypeParent = TypeDeParent.Polygone Then
                        Dim NomCouche As String
                        Dim P As Couches.MyPolygones = IA

                        ' The layer name is saved before the layer is removed from mListeCouches,
                        ' so AjouteMSH re-adds it under the same name.
                        NomCouche = P.NomCouche
                        mCarte.mListeCouches.Remove(P.NomCouche)
                        AjouteMSH(MSHSource, NomCouche, True)
                    End If

                End If
            End If

            ' Once the user has confirmed, this reset runs whether the regroupement succeeded or
            ' not.
            Me.mMode = ModificationMode.Normal
            IA.SelectedIDs.Clear()
            mTranslateItems = New Point
            mPoint = New Point
            Me.P.Invalidate()


        End If


    End Sub

    Friend Sub nbZonesRestantesHandler(ByVal Nb As Integer)
        ' Writes the count on the panel; for example, Nb = 12 shows "Nb zones restantes : 12".
        Me.onAffichePanel(mCarte, 0, "Nb zones restantes : " & Nb.ToString, ModeDonneesPanel.Normal)
    End Sub
    ''' <summary>
    ''' Resets every piece of selection state. The layer's SelectedIDs are emptied only when
    ''' EffaceSelection is set, but the map's mFileIDs, mSelectedIndice (set to -1) and every
    ''' single-item reference are always cleared. onSelectionActivated is still raised at the end.
    ''' </summary>
    Public Function ClearSelected(ByVal EffaceSelection As Boolean)

        If Not GetCoucheFactorySelected() Is Nothing Then
            If EffaceSelection Then
                GetCoucheFactorySelected().SelectedIDs.Clear()
            End If
        End If

        If Not mCarte Is Nothing Then
            mCarte.mFileIDs.Clear()
        End If

        mSelectedIndice = -1

        If Not mSelCarte2 Is Nothing Then
            mSelCarte2 = Nothing
        End If

        If Not mSelPoly Is Nothing Then
            mSelPoly = Nothing
        End If

        If Not mSelReseau Is Nothing Then
            mSelReseau = Nothing

        End If

        If Not mSelVille Is Nothing Then
            mSelVille = Nothing

        End If

        If Not mSelFlu Is Nothing Then
            mSelFlu = Nothing

        End If

        If Not mSelCercle Is Nothing Then
            mSelCercle = Nothing
        End If

        onSelectionActivated()

    End Function
    ''' <summary>
    ''' Raises the activated event when the layer has at least one selected id and the deactivated
    ''' event otherwise. IA is dereferenced, so callers pass a non-Nothing layer.
    ''' </summary>
    Public Function SetMenuSelection(ByVal IA As Couches.MyCoucheFactory)
        If IA.SelectedIDs.Count > 0 Then
            Me.onSelectionActivated()
        Else
            Me.onSelectionDeActivated()

        End If
    End Function

    ''' <summary>
    ''' R holds rectangles in real coordinates. With ClearSelection the whole selection is emptied
    ''' first. The layer's points are opened only if they are not open yet, and SelectRegion's ids
    ''' are then merged through AddIDToSelection, so ModeSelection applies. With no layer selected,
    ''' only the optional clear happens.
    ''' </summary>
    Public Function GetSelectionFromRegion(ByVal R As List(Of MyRectangleF), ByVal TI As TypeIntersection, ByVal ClearSelection As Boolean)
        Dim i As Integer
        Dim Idx As MyRowIDArray

        If ClearSelection Then
            Me.ClearSelected(True)
        End If

        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected

        If Not IA Is Nothing Then

            If Not IA.IsOpenPTS Then
                IA.OpenPTS()
                IA.OpenPTSItems()
            End If

            Idx = IA.SelectRegion(R, TI)

            Me.AddIDToSelection(Idx)
            Me.SetMenuSelection(IA)

        End If


    End Function



    ''' <summary>
    ''' Ends a drag that moves the selected zones. After the Carte.60 confirmation, the zones are
    ''' translated by the offset accumulated in mTranslateItems.
    ''' </summary>
    Public Sub DefinitionDeplacementSelectionFin(ByVal x As Int16, ByVal y As Int16)
        Dim R As MyRectangleF
        Dim Rc As MyRectangleF
        Dim i As Integer

        Me.P.Cursor = Cursors.Default

        If Déclarations.LANGMESSAGES.GetOuiNon("Carte.60") = System.Windows.Forms.DialogResult.Yes Then

            R = mCarte.OrigineBounds
            Rc = mCarte.Bounds

            mCarte.TranslateSansRedraw(mCarte.SelectedIDs, mTranslateItems.X, mTranslateItems.Y)
            ' The moved zones' extent is the map's new origin: it is fitted to the drawing frame again, as after a rotation.
            mCarte.AjusterRapportSansRedraw()

            ' Each moved zone's centre is recomputed after the refit, so it is measured against
            ' the map's new frame.
            For i = 0 To mCarte.SelectedIDs.Count - 1
                mCarte.Item(mCarte.SelectedIDs(i)).ToCarte.mPts.GetMajeurPoints.CalculCentreFromPtBox(mCarte)
            Next

            ' The map is redrawn at the control's current Width and Height.
            Me.mCarte.ReDraw(Width, Height)


        End If

        ' These steps run on either answer, so declining discards the drag offset and the
        ' selection.
        mMode = ModificationMode.Normal
        mCarte.SelectedIDs.Clear()
        mTranslateItems = New Point
        mPoint = New Point
        Me.P.Invalidate()

    End Sub
    ''' <summary>
    ''' Builds a circle selection from a centre and radius in real map units, by replaying the end
    ''' of a mouse drag. mPoint receives the centre in pixel-box coordinates, and the point Rayon
    ''' above it plays the mouse position. For example, centre (1000, 2000) with Rayon 500 gives an
    ''' edge point of (1000, 2500).
    ''' </summary>
    Public Sub CreerSelectionCercleReelle(ByVal x As Double, ByVal y As Double, ByVal Rayon As Double)
        Dim Pc As New MyTriPoint(x, y)
        Dim Pmax As New MyTriPoint(Pc.X, Pc.Y + Rayon)
        Dim PtPmax As Point

        Me.mPoint = Point.Round(mCarte.GetPTPBoxFromReelCoordonnees(Pc))
        PtPmax = Point.Round(mCarte.GetPTPBoxFromReelCoordonnees(Pmax))

        Me.DefinitionSelectionCercleEnCours(PtPmax.X, PtPmax.Y)
        Me.DefinitionSelectionCercleFin()

    End Sub

    ''' <summary>
    ''' Same as CreerSelectionCercleReelle, but the centre is converted from longitude/latitude
    ''' first. Rayon is still added in the map's projected units, not in degrees. With no
    ''' projection, FromLongLat returns (0, 0), so the circle is centred there.
    ''' </summary>
    Public Sub CreerSelectionCercleLngLat(ByVal lng As Double, ByVal lat As Double, ByVal Rayon As Double)
        Dim PtPmax As Point
        Dim Pc As MyTriPoint = Me.FromLongLat(New PointF(lng, lat))
        Dim Pmax As New MyTriPoint(Pc.X, Pc.Y + Rayon)
        Me.mPoint = Point.Round(mCarte.GetPTPBoxFromReelCoordonnees(Pc))
        PtPmax = Point.Round(mCarte.GetPTPBoxFromReelCoordonnees(Pmax))

        Me.DefinitionSelectionCercleEnCours(PtPmax.X, PtPmax.Y)
        Me.DefinitionSelectionCercleFin()
    End Sub


    ''' <summary>
    ''' Starts a drag by keeping the current ids in onArrayIDBeforeDoubleClick. With no layer an
    ''' empty array is stored, so later Count checks on the snapshot never meet Nothing.
    ''' </summary>
    Public Sub DefinitionSelectionDebut()
        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected

        If Not IA Is Nothing Then
            Select Case mSelectionMode
                Case SelectionMode.Rectangle
                Case SelectionMode.Cercle
                Case SelectionMode.Lasso
            End Select
            onArrayIDBeforeDoubleClick = IA.SelectedIDs.Clone

        Else
            onArrayIDBeforeDoubleClick = New MyRowIDArray
        End If
    End Sub
    ''' <summary>
    ''' Passes the mouse position to the step for the current mSelectionMode. Nothing happens when
    ''' no layer is selected.
    ''' </summary>
    Public Sub DefinitionSelectionEnCours(ByVal x As Integer, ByVal y As Integer)

        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        If Not IA Is Nothing Then
            Select Case mSelectionMode
                Case SelectionMode.Rectangle
                    Me.DefinitionSelectionRectangleEnCours(x, y)
                Case SelectionMode.Cercle
                    Me.DefinitionSelectionCercleEnCours(x, y)
                Case SelectionMode.Lasso
                    Me.DefinitionSelectionLassoEnCours(x, y)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' When the zoom tool window is visible, the dragged rectangle zooms the map instead of
    ''' selecting. In that case the selection is cleared and no mode-specific finishing step runs.
    ''' </summary>
    Public Sub DefinitionSelectionFin()

        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        If Not IA Is Nothing Then

            Dim OKSelection As Boolean = True

            If ToolWindowFactory.DToolsZoom IsNot Nothing Then
                If ToolWindowFactory.DToolsZoom.Visible Then

                    Dim MyZoom As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                    AddHandler MyZoom.DessinFinished, AddressOf Me.ZoomFinished
                    MyZoom.ZoomToPBox(Me.mTempRectSelection, True, True)
                    MyZoom.Dispose()

                    ' The zoom factor is shown as a percentage; for example, ZoomFactor 1.5 is
                    ' shown as 150.
                    ToolWindowFactory.DToolsZoom.ZoomFactor.Text = CInt(mCarte.ZoomFactor * 100)
                    ToolWindowFactory.DToolsZoom.SetNewValues()
                    ToolWindowFactory.DToolsZoom.P.Invalidate()
                    If Not IA Is Nothing Then
                        IA.SelectedIDs.Clear()
                    End If
                    mMode = ModificationMode.Normal
                    OKSelection = False
                End If
            End If

            If OKSelection Then
                Select Case mSelectionMode
                    Case SelectionMode.Rectangle
                        Me.DefinitionSelectionRectangleFin()
                    Case SelectionMode.Cercle
                        Me.DefinitionSelectionCercleFin()
                    Case SelectionMode.Lasso
                        Me.DefinitionSelectionLassoFin()
                End Select
            End If


        End If
    End Sub
    ''' <summary>
    ''' Finishes a rectangle drag in one of two ways. With no pending CsToAdd, the rectangle selects
    ''' items, but only if the point group is open; otherwise the Carte.16 prompt offers to load the
    ''' points. With a pending CsToAdd, the drag adds that item to the map instead. Exceptions
    ''' inside the Try are swallowed, and onSelectionActivated is still raised afterwards.
    ''' </summary>
    Public Sub DefinitionSelectionRectangleFin()

        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        If IA Is Nothing Then
            Exit Sub
        End If

        Try
            If Me.CsToAdd Is Nothing Then


                If Me.IsOpenPtsGroupeSelected Then
                    ' The pixel-box rectangle is converted to real bounds, because SelectRegion
                    ' works in real coordinates with the current mIntersection rule.
                    Dim Reel As MyRectangleF = mCarte.GetReelBoundsFromPTPBox(mTempRectSelection)
                    Dim L As New List(Of MyRectangleF)

                    L.Add(Reel)
                    Dim idx As MyRowIDArray = IA.SelectRegion(L, mIntersection)

                    Me.AddIDToSelection(idx)
                    ' With Control held, a non-empty snapshot from the drag start is passed back
                    ' through AddIDToSelection after the new ids.
                    If Me.IsControlPressed And Me.onArrayIDBeforeDoubleClick.Count > 0 Then
                        Me.SetOldIDToSelection()
                    End If
                    mMode = ModificationMode.Normal
                Else
                    If Déclarations.LANGMESSAGES.GetOuiNon("Carte.16") = System.Windows.Forms.DialogResult.Yes Then
                        Me.OpenLoadPoints()
                    End If
                    mMode = ModificationMode.Normal
                End If
            Else
                ' The pending item takes the map's properties, and a clone of it is added. The
                ' original is then disposed and set to Nothing, so the next drag selects again.
                ' Contours and the final bitmap are redrawn to show the new item.
                CsToAdd.GetProprietesFromCartes(mCarte)
                mCarte.Add(CsToAdd.Clone, True)

                CsToAdd.Dispose()
                CsToAdd = Nothing
                mCarte.RedrawContours()
                mCarte.RedrawBMPFinal()
                mMode = ModificationMode.Normal

            End If



            ' The drag rectangle and its anchor are cleared, so the next drag starts from an empty
            ' state.
            mTempRectSelection = New RectangleF

            mPoint = New Point

            Me.P.Invalidate()

        Catch ex As Exception

        End Try
        onSelectionActivated()


    End Sub
    ''' <summary>
    ''' Handler for MyZoom.DessinFinished; it releases IsLockZoom once the zoom drawing ends.
    ''' </summary>
    Public Sub ZoomFinished()
        IsLockZoom = False

    End Sub
    ''' <summary>
    ''' Finishes a circle drag. It first keeps the candidates whose real bounds meet the circle's
    ''' bounding rectangle, then tests each one against the ellipse in pixel coordinates. The rest
    ''' matches the rectangle finish, except that onSelectionActivated is raised inside the Try.
    ''' </summary>
    Public Sub DefinitionSelectionCercleFin()

        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        If IA Is Nothing Then
            Exit Sub
        End If

        Try
            If CsToAdd Is Nothing Then

                If Me.IsOpenPtsGroupeSelected Then
                    Dim Reel As MyRectangleF = mCarte.GetReelBoundsFromPTPBox(mTempRectSelection)
                    Dim L As New List(Of MyRectangleF)

                    L.Add(Reel)
                    Dim Idx As MyRowIDArray = IA.SelectRegion(L, mIntersection)
                    Dim NewIdx As New MyRowIDArray

                    ' The ellipse is inscribed in mTempRectSelection, the bounding box of the
                    ' dragged circle.
                    Dim Gp As New Drawing2D.GraphicsPath
                    Gp.AddEllipse(mTempRectSelection)
                    Dim myRegion As New Region(Gp)
                    Dim ICF As Couches.MyCoucheItemFactory
                    Dim i As Integer

                    For i = 0 To Idx.Count - 1
                        ICF = IA(Idx(i))
                        If Not ICF Is Nothing Then

                            ' Points and flows are tested only by their map position, whatever
                            ' mIntersection says.
                            If IA.TypeParent = TypeDeParent.Point Or IA.TypeParent = TypeDeParent.Flux Then
                                Dim Pt As Point = ICF.GetPositionCarte
                                If myRegion.IsVisible(Pt) Then
                                    NewIdx.Add(Idx(i))
                                End If
                            Else
                                Select Case mIntersection
                                    Case TypeIntersection.Centroid
                                        Dim Pt As Point = ICF.GetPositionCarte
                                        If myRegion.IsVisible(Pt) Then
                                            NewIdx.Add(Idx(i))
                                        End If
                                    ' Inclusion needs all four corners of the item's bounds inside
                                    ' the ellipse. For a circle of radius 100 centred at
                                    ' (200,200), bounds (250,250)-(290,290) fail, because the
                                    ' corner at (290,290) lies about 127 from the centre.
                                    ' Intersection keeps the same item, because part of its
                                    ' rectangle overlaps the ellipse.
                                    Case TypeIntersection.Inclusion
                                        Dim R As RectangleF = ICF.GetCarteBounds.ToRectangleF
                                        If myRegion.IsVisible(R.Left, R.Top) And myRegion.IsVisible(R.Right, R.Top) And myRegion.IsVisible(R.Left, R.Bottom) And myRegion.IsVisible(R.Right, R.Bottom) Then
                                            NewIdx.Add(Idx(i))
                                        End If
                                    Case TypeIntersection.Intersection
                                        Dim R As RectangleF = ICF.GetCarteBounds.ToRectangleF
                                        If myRegion.IsVisible(R) Then
                                            NewIdx.Add(Idx(i))
                                        End If
                                End Select

                            End If
                        End If
                    Next

                    myRegion.Dispose()
                    Gp.Dispose()

                    Me.AddIDToSelection(NewIdx)
                    If Me.IsControlPressed And Me.onArrayIDBeforeDoubleClick.Count > 0 Then
                        Me.SetOldIDToSelection()
                    End If
                    mMode = ModificationMode.Normal
                Else
                    If Déclarations.LANGMESSAGES.GetOuiNon("Carte.16") = System.Windows.Forms.DialogResult.Yes Then
                        Me.OpenLoadPoints()
                    End If
                    mMode = ModificationMode.Normal
                End If
            Else
                CsToAdd.GetProprietesFromCartes(mCarte)
                mCarte.Add(CsToAdd.Clone, True)
                CsToAdd.Dispose()
                CsToAdd = Nothing
                mCarte.RedrawContours()
                mCarte.RedrawBMPFinal()
                mMode = ModificationMode.Normal


            End If


            mTempRectSelection = New RectangleF
            mPoint = New Point
            Me.P.Invalidate()
            Me.onSelectionActivated()
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Toggles the item under (x, y): it is added and the list re-sorted if absent, or removed if
    ''' present. This path ignores ModeSelection. The change events and repaint run even when the
    ''' click hits no item.
    ''' </summary>
    Public Sub AddToSelection(ByVal x As Integer, ByVal y As Integer)
        Dim i As Integer
        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected

        If Not IA Is Nothing Then
            If IA.IsOnItem(x, y) Then
                i = IA.GetItemIndice(x, y)
                If Not IA.SelectedIDs.Contains(i) Then
                    IA.SelectedIDs.Add(i)
                    IA.SelectedIDs.Sort()

                Else
                    IA.SelectedIDs.Remove(i)
                End If
                mMode = ModificationMode.Normal
            End If

        End If

        onSelectionChanged()
        Me.P.Invalidate()
        If Not IA Is Nothing Then
            Me.SetMenuSelection(IA)
        End If
    End Sub
    ''' <summary>
    ''' Replays the drag-start snapshot first, then toggles mSelectedIndice when something is
    ''' selected. With an empty selection and a known index, the item is selected only long enough
    ''' for VisualiserDonneesSelection to show its data, and is then removed, so the selection stays
    ''' empty.
    ''' </summary>
    Public Sub AddToSelectionDoubleClick()
        Dim Idx As Integer = mSelectedIndice
        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        If IA Is Nothing Then
            Exit Sub
        End If

        Me.SetOldIDToSelection()

        If IA.SelectedIDs.Count > 0 Then
            If mSelectedIndice <> -1 Then
                If Not IA.SelectedIDs.Contains(mSelectedIndice) Then
                    IA.SelectedIDs.Add(mSelectedIndice)
                    IA.SelectedIDs.Sort()
                Else
                    IA.SelectedIDs.Remove(mSelectedIndice)
                End If
            End If
        Else
            If Idx <> -1 Then
                IA.SelectedIDs.Add(Idx)
                IA.VisualiserDonneesSelection()
                IA.SelectedIDs.Remove(Idx)
            End If
        End If

        onSelectionChanged()
        Me.P.Invalidate()
        Me.SetMenuSelection(IA)

    End Sub

    ''' <summary>
    ''' The snapshot goes through AddIDToSelection, so the result depends on ModeSelection. With
    ''' snapshot {3,5} and current {5,7}, AddRemove gives {3,7}, while the union mode gives {3,5,7}.
    ''' </summary>
    Public Sub SetOldIDToSelection()
        Me.AddIDToSelection(Me.onArrayIDBeforeDoubleClick)
    End Sub
    ''' <summary>
    ''' An empty list clears the whole selection only when ModeSelectionVide is Clear. Otherwise the
    ''' list is sorted, and then AddRemove toggles ids, Remove deletes them, and any other mode
    ''' takes the union with the current selection.
    ''' </summary>
    Public Sub AddIDToSelection(ByVal ToAdd As MyRowIDArray)
        If ToAdd.Count = 0 And ModeSelectionVide = ModeSelectionVideEnum.Clear Then
            Me.ClearSelected(True)
            Me.P.Invalidate()
            Exit Sub
        End If

        ToAdd.Sort()
        If ModeSelection = ModeSelectionEnum.AddRemove Then
            Me.AddRemoveIDToSelection(ToAdd)
        ElseIf ModeSelection = ModeSelectionEnum.Remove Then
            Me.RemoveIDToSelection(ToAdd)
        Else
            Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
            IA.SelectedIDs = MyRowIDArray.Union(IA.SelectedIDs, ToAdd)

        End If


    End Sub
    ''' <summary>
    ''' Toggles each id, which gives the symmetric difference with the current selection. A
    ''' duplicate in ToAdd is toggled twice, so {4,4} leaves the state of 4 unchanged. The list is
    ''' sorted once at the end.
    ''' </summary>
    Public Sub AddRemoveIDToSelection(ByVal ToAdd As ArrayList)
        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        If Not IA Is Nothing Then
            Dim i As Integer

            For i = 0 To ToAdd.Count - 1
                If Not IA.SelectedIDs.Contains(ToAdd(i)) Then
                    'pas present
                    IA.SelectedIDs.Add(ToAdd(i))
                Else
                    IA.SelectedIDs.Remove(ToAdd(i))

                End If
            Next
            IA.SelectedIDs.Sort()

        End If
    End Sub
    ''' <summary>
    ''' Removes only the ids that are present; ids absent from the selection are ignored. The result
    ''' is sorted again.
    ''' </summary>
    Public Sub RemoveIDToSelection(ByVal ToDel As ArrayList)
        Dim IA As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        If Not IA Is Nothing Then
            Dim i As Integer

            For i = 0 To ToDel.Count - 1
                If IA.SelectedIDs.Contains(ToDel(i)) Then
                    IA.SelectedIDs.Remove(ToDel(i))
                End If

            Next
            IA.SelectedIDs.Sort()

        End If
    End Sub

    ''' <summary>
    ''' Records the rectangle's top-left corner in moffsetSelection and repaints only that area.
    ''' </summary>
    Private Sub InvalidateRectangleSelection(ByVal R As Rectangle)
        moffsetSelection = R.Location
        Me.P.Invalidate(R)

    End Sub

    ''' <summary>
    ''' Converts a point from the map's projection to projection 1000 set to longitude/latitude
    ''' coordinates. Only X and Y are passed on. A missing projection or a failed transform both
    ''' give (0, 0), which cannot be told apart from a real point at that position.
    ''' </summary>
    Friend Function GetLongLat(ByVal Coord As MyTriPoint) As MyTriPoint

        If mCarte.Projection Is Nothing Then
            Return New MyTriPoint(0, 0)
        End If

        Dim tri As New MyTriPoint(Coord.X, Coord.Y)

        Dim pcsrc As IProjection
        Dim pcdst As IProjection
        Dim t As New MyProjectionTransform
        Dim res As MyTriPoint

        pcsrc = mCarte.Projection
        pcdst = Projections.ProjByID(1000)
        pcdst.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

        t.ProjectionSource = pcsrc
        t.ProjectionDestination = pcdst
        Try
            'Appel du traitement de conversion de projections
            res = t.Transform(tri)
        Catch ex As Exception
            res = New MyTriPoint(0, 0)
        End Try

        Return res

    End Function
    ''' <summary>
    ''' Reverse of GetLongLat: Coord.X is the longitude and Coord.Y the latitude, as
    ''' CreerSelectionCercleLngLat passes them. A missing projection or a failed transform gives (0,
    ''' 0).
    ''' </summary>
    Friend Function FromLongLat(ByVal Coord As PointF) As MyTriPoint

        If mCarte.Projection Is Nothing Then
            Return New MyTriPoint(0, 0)
        End If

        Dim tri As New MyTriPoint(Coord.X, Coord.Y)

        Dim pcsrc As IProjection

        Dim pcdst As IProjection
        Dim t As New MyProjectionTransform
        Dim res As MyTriPoint

        pcdst = Projections.ProjByID(1000)
        pcdst.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

        pcsrc = mCarte.Projection


        t.ProjectionSource = pcdst
        t.ProjectionDestination = pcsrc
        Try
            'Appel du traitement de conversion de projections
            res = t.Transform(tri)
        Catch ex As Exception
            res = New MyTriPoint(0, 0)
        End Try

        Return res

    End Function

    ''' <summary>
    ''' Ends a north-arrow drag. When the anchor handles are shown, the chosen anchor is applied,
    ''' the bitmap is redrawn and both anchor fields return to Flottant. The rest runs only for a
    ''' floating arrow.
    ''' </summary>
    Public Sub DefinitionDeplacementFlecheNordFin()

        Me.P.Cursor = Cursors.Default
        mMode = ModificationMode.Normal
        Dim IDock As IDockable = mCarte.mFlecheNord

        If Me.IsPucesFlottantes Then
            If oldAncrage <> NewAncrage Then
                ' The arrow is set back to its old anchor first, so SetAncrage sees the change
                ' from oldAncrage to NewAncrage.
                IDock.Ancre = Me.oldAncrage
                mCarte.mDockManager.SetAncrage(IDock, Me.NewAncrage)
            End If
            IDock.Ancre = Me.NewAncrage
            IDock.Bounds = IDock.Bounds
            Me.mCarte.RedrawBMPFinal()
            Me.mRectIsOn = New Rectangle
            Me.P.Invalidate()
            Me.IsPucesFlottantes = False
            Me.oldAncrage = AncreEnum.Flottant
            Me.NewAncrage = AncreEnum.Flottant
        Else
            Me.IsPucesFlottantes = False

        End If

        If mCarte.mFlecheNord.Ancre <> AncreEnum.Flottant Then
            Exit Sub
        End If

        ' The ids of the bitmap tiles covered by the arrow's bounds are added to mFileIDs before
        ' the dock manager redraws the arrow.
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, IDock.Bounds))
        mCarte.mDockManager.Redraw(mCarte, IDock)

        ' In the handle branch both anchors were already reset to Flottant, so that path always
        ' takes the partial redraw.
        If Me.oldAncrage = Me.NewAncrage Then
            Me.mCarte.RedrawBMPFinalPartiel()
        Else
            Me.mCarte.RedrawBMPFinal()
        End If

        Me.mRectIsOn = New Rectangle
        Me.oldAncrage = AncreEnum.Flottant
        Me.NewAncrage = AncreEnum.Flottant
        Me.P.Invalidate()

    End Sub

    ''' <summary>
    ''' Selects the first object under (x, y) that is not already mSelObjet, so repeated clicks on
    ''' two overlapping objects alternate between them. The function returns False when nothing else
    ''' is hit, and mSelObjet then stays unchanged.
    ''' </summary>
    Public Function SelectionneObjet(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim O As DictionaryEntry
        Dim Os As MyObjets
        Dim i As Integer

        For Each O In mCarte.mObjets
            Os = O.Value
            For i = 0 To Os.Count - 1
                If Not Os(i) Is mSelObjet Then
                    If Os(i).IsOnObject(x, y) Then
                        mSelObjet = Os(i)
                        Me.P.Invalidate()
                        Return True
                    End If
                End If
            Next
        Next

    End Function
    ''' <summary>
    ''' Resizes or moves mSelObjet according to the grabbed handle. A dragged corner goes to (x, y)
    ''' while the opposite corner stays fixed, and the middle-edge handles change nothing. Any
    ''' exception ends the move through DefinitionDeplacementOBJETFin.
    ''' </summary>
    Private Function DeplacementCoinObjetEnCours(ByVal x As Integer, ByVal y As Integer)

        Try
            Dim rectOBJET As Rectangle = mSelObjet.GetBounds

            Select Case mModeOBJET
                Case (ModeDeplacementObjets.CoinBasDroit)
                    rectOBJET.Height = y - rectOBJET.Top
                    rectOBJET.Width = x - rectOBJET.Left
                Case (ModeDeplacementObjets.CoinBasGauche)
                    rectOBJET.Height = y - rectOBJET.Top
                    ' The width is computed from the old Left before X is overwritten. For bounds
                    ' (10,10,100,50) dragged to (30,80), this gives Width 80, Height 70 and X 30,
                    ' keeping the right edge at 110.
                    rectOBJET.Width = rectOBJET.Width - (x - rectOBJET.Left)
                    rectOBJET.X = x
                Case (ModeDeplacementObjets.CoinHautDroit)
                    rectOBJET.Width = x - rectOBJET.Left
                    rectOBJET.Height = rectOBJET.Height - (y - rectOBJET.Top)
                    rectOBJET.Y = y
                Case (ModeDeplacementObjets.CoinHautGauche)
                    rectOBJET.Height = rectOBJET.Height - (y - rectOBJET.Top)
                    rectOBJET.Y = y
                    rectOBJET.Width = rectOBJET.Width - (x - rectOBJET.Left)
                    rectOBJET.X = x

                Case (ModeDeplacementObjets.MilieuBas)
                Case (ModeDeplacementObjets.MilieuDroit)
                Case (ModeDeplacementObjets.MilieuGauche)
                Case (ModeDeplacementObjets.MilieuHaut)

                Case (ModeDeplacementObjets.Milieu)

                    'Déplacement complet

                    rectOBJET.Y = y - rectOBJET.Height / 2
                    ' The object is centred on the cursor; for example, Height 50 with y = 200
                    ' puts Y at 175.
                    rectOBJET.X = x - rectOBJET.Width / 2


            End Select


            mSelObjet.SetBounds(rectOBJET)
            Me.P.Invalidate()

        Catch ex As Exception
            Me.DefinitionDeplacementOBJETFin()
        End Try

    End Function

#End Region

    ''' <summary>
    ''' The row numbers in the data file of the selected items of the selected layer; Nothing
    ''' when no layer is selected.
    ''' </summary>
    Friend Function GetArrayFichierIndexSelection() As ArrayList
        Dim CF As MyCoucheFactory = GetCoucheFactorySelected()
        If CF Is Nothing Then Return Nothing
        Dim A As New ArrayList
        ' The layer's row indexes are copied one by one into a plain ArrayList.
        Dim Idx As MyRowIDArray = CF.GetArrayFichierIndexSelection()
        For i As Integer = 0 To Idx.Count - 1
            A.Add(Idx(i))
        Next
        Return A
    End Function

    ''' <summary>
    ''' The identifiers of the selected items of the selected layer; Nothing when no layer is
    ''' selected.
    ''' </summary>
    Friend Function GetArrayIDSelection() As ArrayList
        Dim CF As MyCoucheFactory = GetCoucheFactorySelected()
        If CF Is Nothing Then Return Nothing
        Dim A As New ArrayList
        ' A layer with no TableSELRAZO returns an empty list, not Nothing.
        If CF.TableSELRAZO Is Nothing Then Return A
        For i As Integer = 0 To CF.SelectedIDs.Count - 1
            Dim It As MyCoucheItemFactory = CF.Item(CF.SelectedIDs(i))
            ' Ids whose item is Nothing are skipped, so the list can be shorter than SelectedIDs.
            If It IsNot Nothing Then A.Add(It.Identifiant)
        Next
        Return A
    End Function

End Class
