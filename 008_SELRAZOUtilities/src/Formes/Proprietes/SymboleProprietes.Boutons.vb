' Wires the symbol editor's toolbar buttons, group list and dialog buttons to the symbol being
' edited. Most buttons share one handler that branches on the button's Tag string and then either
' switches the interaction Mode, creates a new item, edits the selection, copies, mirrors or
' zooms. The handlers share one set of fields: mS is the edited symbol, mSelOutil the current
' item, mSelPoints its pending points, and mSelItems, mSelGroupes and mSelGroupe hold the
' selection. Finaliser moves the pending points into mSelOutil and adds the item to mS when its ID
' is new. Adding tools call Finaliser before replacing mSelOutil, and P.Invalidate repaints after
' each change.
#If Not BRIDGE Then
Imports Selrazo.Parseur
Imports System.Runtime
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.Grille
Imports Selrazo.Utilities.Dessin
Imports System.Drawing.Drawing2D
#End If

Namespace Formes.Proprietes
Partial Public Class SymboleProprietes
    Inherits Windows.Forms.MyToolBoxStyle


    ''' <summary>
    ''' Members 0 to 8 are named after the four corners, the four edge midpoints and the centre;
    ''' Normal and NullePart are the two members outside those positions.
    ''' </summary>
    Enum ModeDeplacementObjetEnum
        CoinHautGauche = 0
        CoinHautDroit = 1
        CoinBasGauche = 2
        CoinBasDroit = 3
        MilieuHaut = 4
        MilieuBas = 5
        MilieuDroit = 6
        MilieuGauche = 7
        Milieu = 8
        Normal = 9
        NullePart = 10
    End Enum

    ''' <summary>
    ''' Interaction state read by the drawing panel; of each numbered pair (InsererPointBefore,
    ''' InsererPointAfter, Deplacer), the buttons below only ever set the member ending in 1.
    ''' </summary>
    Private Enum ModeEnum
        Normal = 0
        DessinEnCours = 1
        SupprimePoint = 2
        InsererPointBefore1 = 3
        InsererPointBefore2 = 4
        InsererPointAfter1 = 5
        InsererPointAfter2 = 6
        Deplacer1 = 7
        Deplacer2 = 8
        Translater = 9
        Inflate = 10
        OuvreSymbole = 11
        Main = 12
    End Enum

    ''' <summary>
    ''' Numbering skips 2, 7 and 8, so the values cannot be treated as a dense 0..n range.
    ''' </summary>
    Enum ModeEffetEnum
        Aucun = 0
        OutilSelected = 1
        OutilSurvol = 3
        Selection = 4
        MultipleOutilSelected = 5
        SelectionEnCours = 6
        OutilBoundable = 9
        GroupeSelected = 10
    End Enum



    ''' <summary>
    ''' Also called by SelectGroupe with Nothing arguments, so it reads only the list state and not
    ''' sender or e; if several rows are selected, the loop runs for each and the last one processed
    ''' wins.
    ''' </summary>
    Private Sub ListGroupes_Click(sender As Object, e As EventArgs) Handles ListGroupes.Click
        For i As Integer = 0 To ListGroupes.Items.Count - 1
            Dim Item As ListViewItem = ListGroupes.Items.Item(i)
            If Item.Selected Then
                ' A half-edited item is committed before the selection is thrown away, so its
                ' pending points are not lost.
                If mSelPoints.Count > 0 Then
                    Finaliser()
                End If
                mSelItems.Clear()
                mSelGroupes.Clear()
                mSelGroupe = ""
                ' When mS is Nothing, ModeEffet keeps its previous value but Mode is still reset
                ' below.
                If mS IsNot Nothing Then
                    If mS.GroupeExiste(Item.Text) Then
                        mSelGroupes.Clear()
                        mSelGroupe = Item.Text
                        Mode = ModeEnum.Normal
                        ModeEffet = SymboleProprietes.ModeEffetEnum.GroupeSelected
                    Else
                        ModeEffet = SymboleProprietes.ModeEffetEnum.Aucun
                    End If
                End If
                Mode = ModeEnum.Normal
                P.Invalidate()


            End If
        Next
    End Sub

    ''' <summary>
    ''' Every listed button routes here, and the action depends only on the Tag text, so a button
    ''' can change behaviour by changing its Tag; mPointMove is reset first so no drag in progress
    ''' survives a command.
    ''' </summary>
    Private Sub HoverGradientButton4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HoverGradientButton2.Click, HoverGradientButton1.Click, HoverGradientButton6.Click, HoverGradientButton32.Click, HoverGradientButton31.Click, HoverGradientButton7.Click, HoverGradientButton9.Click, HoverGradientButton8.Click, HoverGradientButton34.Click, HoverGradientButton33.Click, HoverGradientButton30.Click, HoverGradientButton5.Click, HoverGradientButton29.Click, HoverGradientButton28.Click, HoverGradientButton4.Click, HoverGradientButton27.Click, HoverGradientButton3.Click, HoverGradientButton26.Click, HoverGradientButton25.Click, HoverGradientButton24.Click, HoverGradientButton23.Click, HoverGradientButton22.Click, HoverGradientButton21.Click, HoverGradientButton20.Click, HoverGradientButton19.Click, HoverGradientButton18.Click, HoverGradientButton17.Click, HoverGradientButton14.Click, HoverGradientButton13.Click, HoverGradientButton12.Click, HoverGradientButton11.Click, HoverGradientButton10.Click
        mPointMove = Nothing
        Dim Bouton As Windows.Forms.HoverGradientButton = DirectCast(sender, Windows.Forms.HoverGradientButton)

        Select Case Bouton.Tag.ToString
            ' Grouping needs at least two selected items; each is looked up in mS by ID and given
            ' the same fresh name from GetFreeGroupe. ListeSymbolGroupes must run before
            ' SelectGroupe, because SelectGroupe searches the list rows by text.
            Case "C_GROUPER"
                If mSelItems.Count > 1 Then
                    Dim NewGroupe As String = mS.GetFreeGroupe
                    For i As Integer = 0 To mSelItems.Count - 1
                        Dim item As ISymboleItem = mSelItems.Item(i)
                        mS.Item(item.ID).Groupe = NewGroupe
                    Next
                    ModeEffet = SymboleProprietes.ModeEffetEnum.GroupeSelected
                    mSelItems.Clear()
                    mSelGroupe = NewGroupe
                    ListeSymbolGroupes()
                    SelectGroupe(NewGroupe)
                    P.Invalidate()
                End If

            ' Ungroups every name in mSelGroupes and then the single mSelGroupe; the group list is
            ' refreshed even when nothing was ungrouped.
            Case "C_DISSOCIER"
                If mS IsNot Nothing Then
                    For i As Integer = 0 To mSelGroupes.Count - 1
                        mS.ClearGroupe(mSelGroupes.Item(i))
                    Next
                    mSelGroupes.Clear()
                    If mSelGroupe <> "" Then
                        mS.ClearGroupe(mSelGroupe)
                        mSelGroupe = ""
                        mSelItems.Clear()
                        ModeEffet = ModeEffetEnum.Aucun
                        P.Invalidate()
                    End If
                    ListeSymbolGroupes()
                End If

            ' Deletes by effect: with several items selected only those are removed, with a group
            ' selected only its members, and with any other effect, including a single selected
            ' tool, the whole symbol is emptied by mS.Clear.
            Case "C_CLEAR"
                If mS IsNot Nothing Then
                    If ModeEffet = SymboleProprietes.ModeEffetEnum.MultipleOutilSelected Then
                        If mSelItems.Count > 0 Then
                            For i As Integer = 0 To mSelItems.Count - 1
                                Dim item As ISymboleItem = mSelItems.Item(i)
                                mS.Remove(item.ID)
                            Next
                            ModeEffet = ModeEffetEnum.Aucun
                            mSelItems.Clear()
                        End If
                    ElseIf ModeEffet = SymboleProprietes.ModeEffetEnum.GroupeSelected Then
                        If mS.GroupeExiste(mSelGroupe) Then
                            ' The entries returned here are passed straight to Remove and, in
                            ' C_COPIER, to mS.Item, so they serve as item keys.
                            Dim L As ArrayList = mS.GetSelectionFromGroupe(mSelGroupe)
                            For i As Integer = 0 To L.Count - 1
                                mS.Remove(L.Item(i))
                            Next
                        End If
                        ModeEffet = SymboleProprietes.ModeEffetEnum.Aucun
                    Else
                        mS.Clear()
                    End If
                End If
                ' The pending points, the group name and both lists are reset whichever branch
                ' ran, even when mS is Nothing.
                mSelPoints.Clear()
                mSelGroupe = ""
                ListeSymbolGroupes()
                ListeSymbolItems()
                P.Invalidate()
                mSelOutil = Nothing

            Case "C_NORMAL"
                Mode = ModeEnum.Normal
                ModeEffet = SymboleProprietes.ModeEffetEnum.Aucun
                P.Cursor = Cursors.Cross
                P.Invalidate()

            Case "C_TRANSLATER"
                Mode = ModeEnum.Translater
                P.Cursor = Cursors.Hand
                AfficheMode()
                P.Invalidate()

            Case "C_INFLATE"
                Mode = ModeEnum.Inflate
                P.Cursor = Cursors.SizeAll
                AfficheMode()
                P.Invalidate()


            ' The point list is taken from mS.GetAllPoints and IsAllPoints is set; C_DECHARGER
            ' clears both again.
            Case "C_CHARGER"
                mAllPoints.Clear()
                IsAllPoints = True
                mAllPoints = mS.GetAllPoints
                P.Invalidate()


            Case "C_DECHARGER"
                mAllPoints.Clear()
                IsAllPoints = False
                P.Invalidate()


            ' When the selected item already has points, mSelPoints is replaced by the Clone of
            ' its list; the item receives points again only through Finaliser.
            Case "C_DESSIN"
                Mode = ModeEnum.DessinEnCours
                If mSelOutil IsNot Nothing AndAlso mSelOutil.Points IsNot Nothing AndAlso mSelOutil.Points.mOp IsNot Nothing AndAlso mSelOutil.Points.mOp.Count > 0 Then
                    mSelPoints = mSelOutil.Points.mOp.Clone
                End If
                P.Cursor = Cursors.Cross
                AfficheMode()
                P.Invalidate()


            ' Inserting needs at least two pending points; with fewer, the mode is left unchanged
            ' and the warning keyed "Carte.153" is requested instead.
            Case "C_INSERTAV"
                If mSelPoints.Count > 1 Then
                    Mode = ModeEnum.InsererPointBefore1
                    P.Cursor = Cursors.Cross
                    AfficheMode()
                    P.Invalidate()
                Else
                    Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.153")
                End If

            Case "C_INSERTAP"
                If mSelPoints.Count > 1 Then
                    Mode = ModeEnum.InsererPointAfter1
                    P.Cursor = Cursors.Cross
                    AfficheMode()
                    P.Invalidate()
                Else
                    Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.153")
                End If


            ' Moving needs at least one pending point, otherwise the warning keyed "Carte.154" is
            ' requested.
            Case "C_DEPLACER"
                If mSelPoints.Count > 0 Then
                    Mode = ModeEnum.Deplacer1
                    P.Cursor = Cursors.Cross
                    AfficheMode()
                    P.Invalidate()
                Else
                    Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.154")
                End If


            Case "C_SUPPRPT"
                Mode = ModeEnum.SupprimePoint
                P.Cursor = Cursors.Cross
                AfficheMode()
                P.Invalidate()

            ' Removes the current item from mS by its ID and discards its pending points.
            Case "C_SUPPRZONE"
                If mSelOutil IsNot Nothing Then
                    mS.Remove(mSelOutil.ID)
                    mSelPoints.Clear()
                    ListeSymbolItems()
                    P.Invalidate()
                    mSelOutil = Nothing
                End If


            Case "C_FINALISER"
                P.Cursor = Cursors.Default
                Finaliser()


            ' Finaliser first commits whatever was in progress. When SetProprietes returns True,
            ' Finaliser runs again, and because the image branch needs no points it adds the image
            ' at once; otherwise ClearSelection drops the new item.
            Case "C_ADDIMAGE"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemImage
                mSelOutil.ID = mS.GetFreeID
                If mSelOutil.SetProprietes() Then
                    Finaliser()
                Else
                    ClearSelection()
                End If


            ' Each shape tool follows the same pattern: commit the previous item, create the new
            ' one with a free ID, let SetProprietes edit it (its result is ignored) and enter
            ' drawing mode. The item reaches mS only when Finaliser later finds pending points;
            ' with none, Finaliser clears the selection and the item is dropped.
            Case "C_ADDPOLY"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemPolygone
                mSelOutil.ID = mS.GetFreeID
                mSelOutil.SetProprietes()
                Mode = ModeEnum.DessinEnCours

            Case "C_ADDRESEAU"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemReseau
                mSelOutil.ID = mS.GetFreeID
                mSelOutil.SetProprietes()
                Mode = ModeEnum.DessinEnCours

            Case "C_ADDFLU"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemFlu
                mSelOutil.ID = mS.GetFreeID
                mSelOutil.SetProprietes()
                Mode = ModeEnum.DessinEnCours


            Case "C_ADDRECTANGLE"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemRectangle
                mSelOutil.ID = mS.GetFreeID
                mSelOutil.SetProprietes()
                Mode = ModeEnum.DessinEnCours


            Case "C_ADDELLIPSE"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemEllipse
                mSelOutil.ID = mS.GetFreeID
                mSelOutil.SetProprietes()
                Mode = ModeEnum.DessinEnCours


            Case "C_ADDMASQUERECTANGLE"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemMasqueRectangle
                mSelOutil.ID = mS.GetFreeID
                mSelOutil.SetProprietes()
                Mode = ModeEnum.DessinEnCours


            Case "C_ADDMASQUEELLIPSE"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemMasqueEllipse
                mSelOutil.ID = mS.GetFreeID
                mSelOutil.SetProprietes()
                Mode = ModeEnum.DessinEnCours


            Case "C_ADDMASQUEPOLY"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemMasquePolygone
                mSelOutil.ID = mS.GetFreeID
                mSelOutil.SetProprietes()
                Mode = ModeEnum.DessinEnCours


            Case "C_ADDARC"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemArc
                mSelOutil.ID = mS.GetFreeID
                mSelOutil.SetProprietes()
                Mode = ModeEnum.DessinEnCours


            ' Unlike the other shapes, a text item is added to mS immediately and selected through
            ' the item list, so it exists even if no point is ever drawn.
            Case "C_ADDTEXTE"
                P.Cursor = Cursors.Default
                Finaliser()
                mSelOutil = New MySymboleItemTexte
                Dim newID As String = mS.GetFreeID
                mSelOutil.ID = newID
                mSelOutil.SetProprietes()
                mS.Add(mSelOutil)
                ListeSymbolItems()
                SelectItem(newID)
                Mode = ModeEnum.DessinEnCours

            ' A single item is copied only if it has at least two points; the clone gets a new ID,
            ' is added and selected, and Translater mode lets the user move it. Otherwise a
            ' selected group is copied member by member.
            Case "C_COPIER"
                P.Cursor = Cursors.Default
                If mSelOutil IsNot Nothing Then
                    If mSelOutil.Points IsNot Nothing Then
                        If mSelOutil.Points.mOp IsNot Nothing AndAlso mSelOutil.Points.mOp.Count > 1 Then
                            Dim MyNewItem As ISymboleItem = CType(mSelOutil.Clone, ISymboleItem)
                            mSelOutil = Nothing
                            mSelOutil = MyNewItem
                            mSelOutil.ID = mS.GetFreeID
                            Dim NewID As String = mSelOutil.ID
                            mS.Add(mSelOutil)
                            ListeSymbolItems()
                            SelectItem(NewID)
                            Mode = ModeEnum.Translater
                        End If
                    End If
                ElseIf mSelGroupe <> "" Then
                    If mS IsNot Nothing Then
                        If mS.GroupeExiste(mSelGroupe) Then
                            Dim L As ArrayList = mS.GetSelectionFromGroupe(mSelGroupe)
                            If L.Count > 0 Then
                                Dim NewIDGroupe As String = mS.GetFreeGroupe
                                For i As Integer = 0 To L.Count - 1
                                    ' GetFreeID is called again for each clone, after the previous
                                    ' clone was added, and every clone joins the one new group
                                    ' name.
                                    Dim NewItem As ISymboleItem = CType(mS.Item(L.Item(i)).Clone, ISymboleItem)
                                    NewItem.ID = mS.GetFreeID
                                    NewItem.Groupe = NewIDGroupe
                                    mS.Add(NewItem)
                                Next
                                ListeSymbolItems()
                                ListeSymbolGroupes()
                                SelectGroupe(NewIDGroupe)
                                P.Invalidate()
                            End If
                        End If
                    End If
                End If


            ' Mirroring acts only on the pending points, so the item changes when Finaliser copies
            ' them back.
            Case "C_SYMVERT"
                If mSelPoints.Count > 0 Then
                    mSelPoints.SymetrieVerticale()
                    P.Invalidate()
                End If

            Case "C_SYMHORI"
                If mSelPoints.Count > 0 Then
                    mSelPoints.SymetrieHorizontale()
                    P.Invalidate()
                End If

            ' Only the mode and cursor change here; no repaint is requested.
            Case "C_MAIN"
                Mode = ModeEnum.Main
                P.Cursor = Cursors.Hand

            Case "C_LOUPEPLUS"
                LoupePlus()
                P.Invalidate()

            Case "C_LOUPEMOINS"
                LoupeMoins()
                P.Invalidate()
        End Select

    End Sub

#Region "MODIF"
    ''' <summary>
    ''' 1.25 and 0.8 are reciprocals (1.25 × 0.8 = 1), so one zoom in followed by one zoom out
    ''' returns to the same scale, up to rounding.
    ''' </summary>
    Private Sub LoupePlus()
        Loupe(1.25)
    End Sub

    Private Sub LoupeMoins()
        Loupe(0.8)
    End Sub

    ''' <summary>
    ''' Scales around one centre: the panel centre by default, or the centre of the symbol bounds,
    ''' which are read before mS.Inflate. Pending points scale around that same centre; with centre
    ''' (100,100), point (140,80) and Rapport 1.25, the point becomes (100+1.25×40, 100+1.25×(-20))
    ''' = (150,75).
    ''' </summary>
    Private Sub Loupe(Rapport As Double)
        Dim Centre As MyTriPoint = New MyTriPoint(P.Width / 2, P.Height / 2)
        If mS IsNot Nothing Then
            Dim Bounds As MyRectangleF = mS.GetBounds
            ' Bounds with zero width or height, such as an empty or single-point symbol, fall back
            ' to the panel centre; when mS is Nothing, pending points still scale around the panel
            ' centre.
            If Bounds.Width > 0 And Bounds.Height > 0 Then
                Centre = Bounds.Centre
            End If
            mS.Inflate(Rapport)
        End If
        If mSelPoints IsNot Nothing AndAlso mSelPoints.Count > 0 Then
            For i As Integer = 0 To mSelPoints.Count - 1
                mSelPoints.Item(i) = New MyTriPoint(Centre.X + Rapport * (mSelPoints.Item(i).X - Centre.X), Centre.Y + Rapport * (mSelPoints.Item(i).Y - Centre.Y))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Commits mSelOutil. An image is added as it is, any other item only when pending points
    ''' exist; an item whose ID is not yet in mS is added, reselected and put in Translater mode,
    ''' while one already present just returns to Normal. Every path ends with the selection
    ''' cleared.
    ''' </summary>
    Private Sub Finaliser()
        If mSelOutil IsNot Nothing Then
            ' The image branch ignores mSelPoints entirely.
            If mSelOutil.TypeItem = Formats.MIS.MyMIS.ShapesEnum.Image Then
                If Not mS.IDExiste(mSelOutil.ID) Then
                    ' The ID is saved first because ClearSelection sets mSelOutil to Nothing
                    ' before SelectItem needs it.
                    Dim newID As String = mSelOutil.ID
                    mS.Add(mSelOutil)
                    ClearSelection()
                    ListeSymbolItems()
                    SelectItem(newID)
                    Mode = ModeEnum.Translater
                Else
                    Mode = ModeEnum.Normal
                    ClearSelection()
                End If
                P.Invalidate()
            Else
                If mSelPoints.Count > 0 Then
                    mSelOutil.Points = New MyPoint
                    mSelOutil.Points.mOp = mSelPoints.Clone
                    ' Polygons are closed: if the last point differs from the first, a clone of
                    ' the first is appended, so A,B,C becomes A,B,C,A with four points.
                    If mSelOutil.TypeItem = Formats.MIS.MyMIS.ShapesEnum.Polygon Then
                        If Not mSelOutil.Points.mOp.Item(0).Equals(mSelOutil.Points.mOp.Item(mSelOutil.Points.mOp.Count - 1)) Then
                            mSelOutil.Points.mOp.Add(mSelOutil.Points.mOp.Item(0).Clone)
                        End If
                    End If
                    ' Bounds are recalculated after the closing point is added, so they cover the
                    ' final list.
                    mSelOutil.Points.mOp.CalculBounds()
                    If Not mS.IDExiste(mSelOutil.ID) Then
                        Dim newID As String = mSelOutil.ID
                        mS.Add(mSelOutil)
                        ClearSelection()
                        ListeSymbolItems()
                        SelectItem(newID)
                        Mode = ModeEnum.Translater
                    Else
                        Mode = ModeEnum.Normal
                        ClearSelection()
                    End If
                Else
                    Mode = ModeEnum.Normal
                    ClearSelection()
                End If
                P.Invalidate()
            End If
        Else
            Mode = ModeEnum.Normal
            ClearSelection()
        End If
    End Sub

    ''' <summary>
    ''' Reopens the properties of the current item and repaints only when SetProprietes returns
    ''' True.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If mSelOutil IsNot Nothing Then
            If mSelOutil.SetProprietes Then
                P.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the first row whose text equals ID and runs ListItem_Click as if the user had
    ''' clicked it; with no match nothing happens, so callers refresh the list with ListeSymbolItems
    ''' first. Pending points are cleared before the click handler runs.
    ''' </summary>
    Private Sub SelectItem(ID As String)
        For i As Integer = 0 To ListItem.Items.Count - 1
            Dim item As ListViewItem = ListItem.Items.Item(i)
            If item.Text = ID Then
                item.Selected = True
                mSelPoints.Clear()
                ListItem_Click(Nothing, Nothing)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same lookup for groups; the matching row then goes through ListGroupes_Click, which sets
    ''' mSelGroupe and ModeEffet.
    ''' </summary>
    Private Sub SelectGroupe(GR As String)
        For i As Integer = 0 To ListGroupes.Items.Count - 1
            Dim item As ListViewItem = ListGroupes.Items.Item(i)
            If item.Text = GR Then
                item.Selected = True
                ListGroupes_Click(Nothing, Nothing)
                Exit For
            End If
        Next
    End Sub

    Private Sub Rotation_ValueChanged(sender As Object, e As EventArgs) Handles Rotation.ValueChanged
        If mSelOutil IsNot Nothing Then
            ' CInt rounds to the nearest integer with halves going to the even neighbour, so 2.5
            ' becomes 2 and 3.5 becomes 4.
            mSelOutil.Rotation = CInt(Rotation.Value)
            P.Invalidate()
        End If
    End Sub


    Private Sub Tension_ValueChanged(sender As Object, e As EventArgs) Handles Tension.ValueChanged
        If mSelOutil IsNot Nothing Then
            mSelOutil.Tension = CInt(Tension.Value)
            P.Invalidate()
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' For a form shown with ShowDialog, setting DialogResult closes it, and the caller reads
        ' OK here or Cancel from Fermer.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(sender As Object, e As EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Handles Button3 and also serves as the fallback of Button7; an empty symbol is not saved.
    ''' After saving, Fichier shows mS.Fichier rather than the dialog's file name.
    ''' </summary>
    Friend Sub EnregistrerSous(sender As Object, e As EventArgs) Handles Button3.Click
        If mS IsNot Nothing Then
            If mS.Count > 0 Then
                Dim MySAVE As New Windows.Forms.Librairies.SaveFile
                MySAVE.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.14")
                If MySAVE.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    mS.Save(MySAVE.FileName)
                    Fichier.Text = mS.Fichier
                End If
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Saves to the path in Fichier. A missing file is first passed to RenvoiFichier with ".mis";
    ''' an existing file is overwritten, a new file is written only when its folder exists and the
    ''' name is not empty, and every other case falls back to EnregistrerSous.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        If mS IsNot Nothing Then
            If mS.Count > 0 Then
                If Fichier.Text <> "" And Not IO.File.Exists(Fichier.Text) Then
                    Fichier.Text = Config.Fonctions.RenvoiFichier(Fichier.Text, ".mis", False)
                End If
                If IO.File.Exists(Fichier.Text) Then
                    mS.Save(Fichier.Text)
                ElseIf Fichier.Text <> "" Then
                    Dim MyDir As String = IO.Path.GetDirectoryName(Fichier.Text)
                    Dim MyfFichier As String = IO.Path.GetFileName(Fichier.Text)
                    ' GetDirectoryName returns an empty string for a bare name such as "plan.mis",
                    ' and Directory.Exists of an empty string is False, so bare names go to the
                    ' save dialog.
                    If IO.Directory.Exists(MyDir) And MyfFichier <> "" Then
                        mS.Save(Fichier.Text)
                    Else
                        EnregistrerSous(sender, e)
                    End If
                Else
                    EnregistrerSous(sender, e)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Replaces the edited symbol with the Clone of the one opened; the selection is cleared first
    ''' so no field still points at items of the old symbol.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim mySlecteted As Symboles.MySymbole = Symboles.MySymbole.Open
        If mySlecteted IsNot Nothing Then
            ClearSelection()
            mS = CType(mySlecteted.Clone, MySymbole)
            Fichier.Text = mS.Fichier
            ListeSymbolItems()
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Only stores the symbol to merge and switches mode; the merge itself is left to
    ''' OuvertureSymboleFin.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        mSToAdd = Symboles.MySymbole.Open
        Mode = ModeEnum.OuvreSymbole
    End Sub


    ''' <summary>
    ''' Merges mSToAdd into mS. When mS has items, each incoming item gets a free ID from mS before
    ''' it is cloned, so the clone carries the new ID; when mS is empty or Nothing, mS becomes the
    ''' Clone of the whole incoming symbol and takes its file name. Bounds are recomputed
    ''' afterwards, and nothing happens when mSToAdd is Nothing.
    ''' </summary>
    Private Sub OuvertureSymboleFin()
        If mSToAdd IsNot Nothing Then
            If mS IsNot Nothing Then
                If mS.Count > 0 Then
                    For i As Integer = 0 To mSToAdd.Count - 1
                        mSToAdd(i).ID = mS.GetFreeID
                        mS.Add(CType((mSToAdd.Item(i).Clone), ISymboleItem))
                    Next
                Else
                    mS = CType((mSToAdd.Clone), MySymbole)
                    Fichier.Text = mS.Fichier
                End If
            Else
                mS = CType((mSToAdd.Clone), MySymbole)
                Fichier.Text = mS.Fichier
            End If
            mS.CalculeBounds()
        End If
    End Sub


    ''' <summary>
    ''' Resets every selection, hover and pending-point field but leaves Mode and ModeEffet alone,
    ''' so callers set those themselves.
    ''' </summary>
    Private Sub ClearSelection()
        mSelItems.Clear()
        mSelGroupes.Clear()
        mSelGroupe = ""
        mSelOutil = Nothing
        mSelOutilSurvol = Nothing
        mSelOutilOver = Nothing
        mSelPoints.Clear()
        mSelPointsTemp.Clear()
        mPointMove = Nothing
    End Sub

End Class

End Namespace
