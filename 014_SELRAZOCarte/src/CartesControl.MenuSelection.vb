' Handles the map control's context-menu commands for GPS trace info boxes, trace annotation marks
' and the current selection, and builds the selection menu. Every click handler identifies its
' command by the clicked item's position in its parent strip, not by its text. The order in which
' SetItemsMenuSELECTION adds items, separators included, therefore decides which Case branch runs.
' The active layer group comes from GetCoucheFactorySelected, which parses mPanelDC.ListeGroupe as
' a TypeDeParent and pairs it with mPanelDC.NomGroupe; menu building and the selection handlers
' all depend on it. After a change, the handlers redraw through mCarte and then call P.Invalidate
' to repaint.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Selrazo.Data.Database
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Windows.Forms

Partial Public Class CartesControl
    Inherits UserControl

    ''' <summary>
    ''' Acts on the info box held in onInfosGPS and does nothing when it is Nothing. The command is
    ''' the item's index in its strip, so index 1 and any index above 6 fall through with no action.
    ''' </summary>
    Private Sub MenuInfosGPS_Click(ByVal sender As Object, ByVal e As EventArgs)
        If onInfosGPS Is Nothing Then Exit Sub
        Dim MENUITEM As ToolStripMenuItem = sender
        Dim CP As System.Windows.Forms.ToolStrip = MENUITEM.GetCurrentParent
        Dim IND As Integer = CP.Items.IndexOf(MENUITEM)

        Select Case IND
            Case 0
                ' Hides the info box. FilesID is cleared before AddFilesID, so only the IDs for
                ' the box's bounds remain when RedrawBMPFinalPartiel runs. Both edit modes are
                ' reset to Normal, and the wait cursor covers the redraw.
                Dim oTrace As MyTraceGPS = mCarte.mTracesGPS.Item(onInfosGPS.oP.ID)
                oTrace.mInfos.IsAffiche = False
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(onInfosGPS.mBounds)
                mMode = Fonctions.ModificationMode.Normal
                Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Normal
                P.Cursor = Cursors.WaitCursor
                oTrace.RedrawInfo()
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                ' Cleared only after the redraw, because the steps above still read onInfosGPS.oP
                ' and mBounds. Later clicks then exit at the guard.
                onInfosGPS = Nothing
                P.Invalidate()
            Case 2
                ProprietesTrace(onInfosGPS.oP)

            Case 3
                ZoomTrace(onInfosGPS.oP)

            Case 4
                SelectedTrace = onInfosGPS.oP

            Case 5
                ProfilTrace(onInfosGPS.oP)
            Case 6
                SupprimerTrace(onInfosGPS.oP)
        End Select

    End Sub

    ''' <summary>
    ''' onMark is the clicked mark, its oParent is the mark list that owns it, and that list's oP is
    ''' the trace. Case 0 edits one mark, case 1 replaces the whole list, and case 2 removes the
    ''' list. Index 3 and any index above 8 do nothing.
    ''' </summary>
    Private Sub MenuANNOTATION_Click(ByVal sender As Object, ByVal e As EventArgs)
        If onMark Is Nothing Then Exit Sub
        Dim MENUITEM As ToolStripMenuItem = sender
        Dim CP As System.Windows.Forms.ToolStrip = MENUITEM.GetCurrentParent
        Dim IND As Integer = CP.Items.IndexOf(MENUITEM)

        Select Case IND
            Case 0
                Dim DFO As New Formes.Dessin.Traces.MarkProprietes(onMark.oParent.oP, onMark)
                If DFO.ShowDialog() = DialogResult.OK Then
                    ' The parent is attached to the dialog's mark before Clone, and the clone
                    ' replaces the original at the same mIndex in the list.
                    DFO.mMark.oParent = onMark.oParent
                    onMark.oParent.Item(onMark.mIndex) = DFO.mMark.Clone()
                    onMark.oParent.RedrawMarks()
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
            Case 1
                Dim DFO As New Formes.Dessin.Traces.MarkTraceGPS(onMark.oParent.oP, onMark.oParent)
                If DFO.ShowDialog() = DialogResult.OK Then
                    Dim oTrace As MyTraceGPS = onMark.oParent.oP
                    With oTrace.mListeMarks
                        ' The trace's mListeMarks is keyed by the list's mCalque. The cloned list
                        ' is stored under that key, linked back to the trace through oP, and only
                        ' then redrawn, since RedrawMarks runs on the stored copy.
                        .Item(onMark.oParent.mCalque) = DFO.mMarks.Clone
                        .Item(onMark.oParent.mCalque).oP = oTrace
                        .Item(onMark.oParent.mCalque).RedrawMarks()
                    End With
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
            Case 2
                With onMark.oParent.oP.mListeMarks
                    ' Removes the whole mark list that contains the clicked mark, not just that
                    ' mark. onMark itself is left as it is.
                    .Remove(onMark.oParent)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End With
            Case 4
                ProprietesTrace(onMark.oParent.oP)
            Case 5
                ZoomTrace(onMark.oParent.oP)
            Case 6
                SelectedTrace = onMark.oParent.oP
            Case 7
                ProfilTrace(onMark.oParent.oP)
            Case 8
                SupprimerTrace(onMark.oParent.oP)
        End Select

    End Sub
    ''' <summary>
    ''' Returns Nothing when no map is loaded; otherwise the lookup is delegated to mCarte.
    ''' </summary>
    Public Function GetCoucheFactory(ByVal TP As Fonctions.TypeDeParent, ByVal NomGroupe As String) As Couches.MyCoucheFactory
        If mCarte Is Nothing Then Return Nothing
        Return mCarte.GetCoucheFactory(TP, NomGroupe)
    End Function
    Public Function GetCoucheFactorySelected() As Couches.MyCoucheFactory
        If mCarte Is Nothing Then Return Nothing
        Dim TP As Fonctions.TypeDeParent
        Try
            ' Case-insensitive parse of the group list text. Text that names no TypeDeParent
            ' member throws, and the function then returns Nothing rather than raising.
            TP = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text, True)
        Catch ex As Exception
            Return Nothing
        End Try
        Return GetCoucheFactory(TP, mPanelDC.NomGroupe.Text)
    End Function
    ''' <summary>
    ''' Builds a new selection menu each time and installs it as P's context menu.
    ''' </summary>
    Public Function ContexteMenuSELECTION() As Object
        Dim CMS As New ContextMenuStrip
        SetItemsMenuSELECTION(CMS.Items, True)
        Dim OldCMS As ContextMenuStrip = Me.P.ContextMenuStrip
        Me.P.ContextMenuStrip = CMS
        ' The previous strip is disposed only after P points at the new one, and never when both
        ' are the same instance.
        If OldCMS IsNot Nothing AndAlso OldCMS IsNot CMS Then OldCMS.Dispose()
    End Function
    ''' <summary>
    ''' With IsContext True the menu is always built. With False it requires HasSelection(True);
    ''' otherwise onSelectionDeActivated is called and M is left unchanged. M is then filled with
    ''' six common items at indexes 0–5, the data submenu at 6 and the query submenu at 7.
    ''' Type-specific items follow, each group starting with a separator at index 8.
    ''' </summary>
    Public Sub SetItemsMenuSELECTION(ByVal M As ToolStripItemCollection, ByVal IsContext As Boolean)
        If IsContext = True Then
        Else
            If HasSelection(True) = False Then
                onSelectionDeActivated()
                Exit Sub
            End If
        End If
        Dim MNQS As EventHandler = AddressOf MenuRequetes_Click
        Dim MNS4 As EventHandler = AddressOf MenuSelZones_Click
        Dim MNS3 As EventHandler = AddressOf MenuSelDessin_Click
        Dim MNS6 As EventHandler = AddressOf MenuSelRegrouper_Click
        Dim MNS As New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.1"), CType(Nothing, EventHandler), Keys.None)

        MenuCarte.MyMenuManager.SetItemsMenuSELECTIONDonnees(MNS.DropDownItems)
        Dim MNQ As New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.2"), CType(Nothing, EventHandler), Keys.None)
        Dim MNQL As New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.2.1"),
                                                       MNQS, Keys.None)
        MNQ.DropDownItems.Add(MNQL)
        ' The query submenu always holds its fixed first entry. The selected factory is cast to
        ' IRequetable, and an "SQL" item is added for each stored request whose TABLE_ID equals
        ' the factory table's ID_OBJECT. Every added item shares MenuRequetes_Click.
        Dim CF As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If CF IsNot Nothing Then
            With DirectCast(CF, Base.Divers.IRequetable)
                If .Requetes Is Nothing = False Then
                    Dim IDE As IDictionaryEnumerator = .Requetes.GetEnumerator
                    Do While IDE.MoveNext
                        Dim DE As DictionaryEntry = IDE.Current
                        Dim MDR As MyDatabaseRequete = DE.Value
                        If MDR.TABLE_ID = .DatabaseTable.ID_OBJECT Then
                            MNQ.DropDownItems.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(MDR.KeyName, "SQL", MNQS, Keys.None))
                        End If
                    Loop
                End If
            End With
        End If
        Dim MNR As New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.11"), CType(Nothing, EventHandler), Keys.None)
        Dim MND As New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.10"), CType(Nothing, EventHandler), Keys.None)
        Dim MNT As New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.9"), CType(Nothing, EventHandler), Keys.None)
        Dim MNS1 As EventHandler = AddressOf MenuSELECTIONCOMMUN_Click
        ' M is cleared only after both submenus are built. If the parse below fails, M keeps just
        ' the eight entries added before it.
        M.Clear()

        M.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.3"), MNS1, Keys.None))
        M.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.4"), MNS1, Keys.None))
        M.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.5"), MNS1, Keys.None))
        M.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.6"), MNS1, Keys.None))
        M.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.7"), MNS1, Keys.None))
        M.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.13"), MNS1, Keys.None))
        M.Add(MNS)
        M.Add(MNQ)
        Dim TPG As Fonctions.TypeDeParent
        Try
            ' Same parse as GetCoucheFactorySelected. A group text that is not a TypeDeParent ends
            ' the menu after the query submenu, with no type-specific part.
            TPG = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text, True), Fonctions.TypeDeParent)
        Catch ex As Exception
            Exit Sub
        End Try
        ' Each branch opens with a separator at index 8, so the branch's first command sits at
        ' index 9, matching the Case numbers in the type handlers. Submenus such as MNT, MND and
        ' MNR number their own children from 0.
        Select Case TPG
            Case Fonctions.TypeDeParent.Carte
                ' Carte layout: separator at 8, zone command at 9, then the MNT, MND and MNR
                ' submenus at 10, 11 and 12. Their children use MenuSelZones_Click,
                ' MenuSelRegrouper_Click and MenuSelDessin_Click.
                Dim MNS2 As EventHandler = AddressOf MenuSELECTIONZONE_Click

                M.Add(New ToolStripSeparator)

                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.8"), MNS2, Keys.None))

                MNT.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.9.1"), MNS4, Keys.None))
                MNT.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.9.3"), MNS4, Keys.None))
                MNT.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.9.4"), MNS4, Keys.None))
                MNT.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.9.5"), MNS4, Keys.None))

                M.Add(MNT)

                MND.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.10.1"), MNS6, Keys.None))
                MND.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.10.2"), MNS6, Keys.None))
                M.Add(MND)

                MNR.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.11.1"), MNS3, Keys.None))
                MNR.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.11.2"), MNS3, Keys.None))
                MNR.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.11.3"), MNS3, Keys.None))
                MNR.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.11.4"), MNS3, Keys.None))

                M.Add(MNR)


            Case Fonctions.TypeDeParent.Point
                ' Point layout traced: 8 separator, 9 and 10 commands, 11 separator, 12 and 13, 14
                ' separator, 15 and 16, 17 separator, 18. These match the Cases 9, 10, 12, 13, 15,
                ' 16 and 18 in MenuSELECTEDVILLES_Click, so inserting an item here shifts every
                ' later case.
                Dim MNS2 As EventHandler = AddressOf MenuSELECTEDVILLES_Click
                M.Add(New ToolStripSeparator)

                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.1"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.8"), MNS2, Keys.None))
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.9"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.10"), MNS2, Keys.None))
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.11"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.12"), MNS2, Keys.None))
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.13"), MNS2, Keys.None))
            Case Fonctions.TypeDeParent.Polygone
                Dim MNS2 As EventHandler = AddressOf MenuSELECTEDPOLYGONES_Click
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.1"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.2"), MNS2, Keys.None))
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.3"), MNS2, Keys.None))
                M.Add(New ToolStripSeparator)

                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.6"), MNS2, Keys.None))
                ' Label key 11.3 is reused from the Carte drawing submenu. Labels may repeat
                ' across menus because the handler goes by position, here index 14.
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.11.3"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.7"), MNS2, Keys.None))

            Case Fonctions.TypeDeParent.Cercle
                Dim MNS2 As EventHandler = AddressOf MenuSELECTEDCERCLES_Click
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.1"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.2"), MNS2, Keys.None))
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.3"), MNS2, Keys.None))
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.6"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.7"), MNS2, Keys.None))
            Case Fonctions.TypeDeParent.Reseau
                ' Reseau layout: commands at 9, 10, 12, 13, 15, 16, 18 and 19, with separators at
                ' 8, 11, 14 and 17.
                Dim MNS2 As EventHandler = AddressOf MenuSELECTEDRESEAUX_Click
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.1"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.14"), MNS2, Keys.None))
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.15"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.16"), MNS2, Keys.None))
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.17"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.18"), MNS2, Keys.None))
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.19"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.11.4"), MNS2, Keys.None))
            Case Fonctions.TypeDeParent.Flux
                Dim MNS2 As EventHandler = AddressOf MenuSELECTEDFLUX_Click
                M.Add(New ToolStripSeparator)
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.1"), MNS2, Keys.None))
                M.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.12.20"), MNS2, Keys.None))
        End Select

    End Sub
    ''' <summary>
    ''' Warns with "Carte.2" and stops when the selection is empty. When there is no selected
    ''' factory it returns silently.
    ''' </summary>
    Public Sub InverserSelection()
        Dim C As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If C Is Nothing = False Then
            If C.SelectedIDs.Count = 0 Then LANGMESSAGES.GetAvertissement("Carte.2") : Exit Sub
            C.InverserSelection()
        End If
    End Sub
    ''' <summary>
    ''' Any command here requires a selected factory with at least one selected ID; otherwise the
    ''' "Carte.2" warning is shown. Indexes 0 to 5 follow the insertion order of the labels
    ''' Select.3, .4, .5, .6, .7 and .13.
    ''' </summary>
    Private Sub MenuSELECTIONCOMMUN_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim C As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If C Is Nothing OrElse C.SelectedIDs.Count = 0 Then LANGMESSAGES.GetAvertissement("Carte.2") : Exit Sub
        Dim MENUITEM As ToolStripMenuItem = sender
        Dim CP As System.Windows.Forms.ToolStrip = MENUITEM.GetCurrentParent
        Dim IND As Integer = CP.Items.IndexOf(MENUITEM)

        Select Case IND
            Case 0
                ChangerProprietesSelection()
            Case 1
                Me.CreerTableauSelection()
            Case 2
                Me.VisualiserStatsSelection()
            Case 3
                ' InverserSelection repeats the factory and empty-selection check, which the guard
                ' above has already passed.
                Me.InverserSelection()
            Case 4
                Me.CopierProprietesSelection()
            Case 5
                ' The selection is cleared and P is repainted so the highlight disappears.
                Me.ClearSelected(True)
                P.Invalidate()
            Case 6
                Me.VisualiserCoordonneesSelection()
        End Select
    End Sub
    Private Sub MenuSELECTIONDISPATCH_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Routes by the factory's own TypeParent rather than the group text. The original sender
        ' is passed on, so the target handler still reads the sender's position, and that item
        ' must sit where the target's Cases expect it.
        Dim C As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If C IsNot Nothing Then
            Select Case C.TypeParent

                Case Fonctions.TypeDeParent.Carte
                    Me.MenuSELECTIONZONE_Click(sender, e)

                Case Fonctions.TypeDeParent.Cercle
                    Me.MenuSELECTEDCERCLES_Click(sender, e)
                Case Fonctions.TypeDeParent.Flux
                    Me.MenuSELECTEDFLUX_Click(sender, e)
                Case Fonctions.TypeDeParent.Point
                    MenuSELECTEDVILLES_Click(sender, e)
                Case Fonctions.TypeDeParent.Polygone
                    Me.MenuSELECTEDPOLYGONES_Click(sender, e)

                Case Fonctions.TypeDeParent.Reseau
                    MenuSELECTEDRESEAUX_Click(sender, e)

            End Select
        End If
    End Sub
    Private Sub MenuSELECTEDVILLES_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Obtains the factory through mCarte.CarteControl instead of directly, and returns with
        ' the "Carte.2" warning when there is no factory or no selected ID.
        Dim C As Couches.MyCoucheFactory = mCarte.CarteControl.GetCoucheFactorySelected()
        If C Is Nothing OrElse C.SelectedIDs.Count = 0 Then LANGMESSAGES.GetAvertissement("Carte.2") : Exit Sub
        Dim MENUITEM As ToolStripMenuItem = sender
        Dim CP As System.Windows.Forms.ToolStrip = MENUITEM.GetCurrentParent
        Dim IND As Integer = CP.Items.IndexOf(MENUITEM)

        Select Case IND
            Case 9
                If C Is Nothing = False Then
                    C.SauverMSHSelection()
                End If
            Case 10
                DessinGestionVilles()

            Case 12
                SelectionIntersectionAvecCarte(Fonctions.TypeIntersection.Centroid)
            Case 13
                SelectionIntersectionAvecCarte(Fonctions.TypeIntersection.Intersection)
            Case 15
                Me.AnalyseDistancesZonesCarte(Fonctions.TypeIntersection.Centroid)
            Case 16
                AnalyseDistancesZonesCarte(Fonctions.TypeIntersection.Intersection)

            Case 18
                ' Looks up the layer named in NomGroupe and assigns it as MyVilles, so a layer of
                ' another type under that name fails the conversion. The view is then zoomed to
                ' the bounds of the selected IDs and repainted.
                Dim SF As MyVilles = mCarte.mListeCouches(mPanelDC.NomGroupe.Text)
                Dim mBounds As MyRectangleF = SF.GetBoundsSelection(SF.SelectedIDs)
                Zoom(mBounds)
                P.Invalidate()
        End Select
    End Sub
End Class
