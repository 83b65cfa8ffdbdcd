' Handles mouse editing on the map control: it hit-tests the GPS info box, dockable items and
' labels, and resizes or moves them while the pointer drags. It also computes distances from the
' selected layer items to the map zones. During a drag, the "EnCours" methods update a rectangle
' or offset and repaint P. The "Fin"/"Termine" methods then merge the bitmap tiles under the
' edited area into mCarte.mFileIDs and redraw, and they reset mMode. Distance analysis either
' reselects zones within a threshold or writes a new numeric attribute column and rebuilds the
' classification. State is shared through mMode, mModeGRPAPHGPS, onInfosGPS, onMark, mSelEtiq,
' mSelectedIDs and mCarte.
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Config.Resolution
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Config
Imports SELRAZO.Config.Index
Imports SELRAZO.Utilities.Arithmetique
Imports SELRAZO.Utilities
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Utilities.Outils
Imports SELRAZO.Carte.Procedures
Imports SELRAZO.Carte.Formes.Dessin
Imports SELRAZO.Carte.Formes.Dessin.Etiquettes
Imports SELRAZO.Carte.Formes.Distances
Imports SELRAZO.Utilities.Dessin
Imports System.IO
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Data
Imports SELRAZO.Parseur

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl


#Region "Infos et informations diverses - A l'ancienne"

    ''' <summary>
    ''' Tests the click against five handles with a 4-pixel tolerance, in a fixed order: the four
    ''' corners, then the centre. On a very small box where handles overlap, the earlier corner
    ''' wins. With no active box it returns NullePart. Example: bounds (10,20,100,40) give corners
    ''' (10,20), (110,20), (10,60), (110,60) and centre (60,40).
    ''' </summary>
    Private Function IsOnBorderInfosGPS(ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet

        If onInfosGPS Is Nothing Then Return TypeDeBordObjet.NullePart

        Dim hgr, bdr, hdr, bgr, bmr, ptclick As Point

        Dim r As Rectangle = onInfosGPS.mBounds

        ptclick = New Point(x, y)

        'coin haut gauche 
        hgr = New Point(r.Left, r.Top)
        'coin haut droit 
        hdr = New Point(r.Left + r.Width, r.Top)
        'coin bas gauche
        bgr = New Point(r.Left, r.Top + r.Height)
        'coin bas droit
        bdr = New Point(r.Left + r.Width, r.Top + r.Height)
        'coin milieu
        bmr = New Point(r.Left + r.Width / 2, r.Top + r.Height / 2)

        If IsOnCoin(hgr, ptclick, 4) Then
            Return TypeDeBordObjet.CoinHautGauche
        ElseIf IsOnCoin(hdr, ptclick, 4) Then
            Return TypeDeBordObjet.CoinHautDroit
        ElseIf IsOnCoin(bgr, ptclick, 4) Then
            Return TypeDeBordObjet.CoinBasGauche
        ElseIf IsOnCoin(bdr, ptclick, 4) Then
            Return TypeDeBordObjet.CoinBasDroit
        ElseIf IsOnCoin(bmr, ptclick, 4) Then
            Return TypeDeBordObjet.Milieu
        Else
            Return TypeDeBordObjet.NullePart
        End If

    End Function

    ''' <summary>
    ''' Called on each pointer move during a drag. It rebuilds the box from the pointer according to
    ''' mModeGRPAPHGPS, keeping the opposite edges fixed. Example: CoinHautGauche on (10,20,100,40)
    ''' with the pointer at (30,25) gives Height 35, Y 25, Width 80, X 30, so the right edge stays
    ''' at 110 and the bottom at 60.
    ''' </summary>
    Private Function DeplacementCoinInfosGPSEnCours(ByVal x As Integer, ByVal y As Integer)

        Dim r As Rectangle
        Try
            r = onInfosGPS.mBounds
            Select Case mModeGRPAPHGPS
                Case ModeDeplacementDupliquees.CoinBasDroit
                    r.Height = y - r.Top
                    r.Width = x - r.Left
                Case ModeDeplacementDupliquees.CoinBasGauche
                    r.Height = y - r.Top
                    r.Width = r.Width - (x - r.Left)
                    r.X = x
                Case ModeDeplacementDupliquees.CoinHautDroit
                    r.Width = x - r.Left
                    r.Height = r.Height - (y - r.Top)
                    r.Y = y
                Case ModeDeplacementDupliquees.CoinHautGauche
                    ' Height and Width are computed from the old Top and Left before Y and X are
                    ' overwritten; assigning Y first would make the delta zero.
                    r.Height = r.Height - (y - r.Top)
                    r.Y = y
                    r.Width = r.Width - (x - r.Left)
                    r.X = x
                Case ModeDeplacementDupliquees.MilieuBas
                    r.Height = y - r.Top
                Case ModeDeplacementDupliquees.MilieuDroit
                    r.Width = x - r.Left
                Case ModeDeplacementDupliquees.MilieuGauche
                    r.Width = r.Width - (x - r.Left)
                    r.X = x
                Case ModeDeplacementDupliquees.MilieuHaut
                    r.Height = r.Height - (y - r.Top)
                    r.Y = y
                ' Milieu only moves the box, centring it on the pointer without resizing.
                Case ModeDeplacementDupliquees.Milieu
                    r.Y = y - r.Height / 2
                    r.X = x - r.Width / 2
            End Select

            ' The new bounds are applied on each move and P repainted, so the frame follows the
            ' pointer live.
            onInfosGPS.ChangeBounds(r, False)
            P.Invalidate()
        Catch ex As Exception

            ' Any exception during the drag, for example with no active box, is routed to the
            ' end-of-move routine.
            DefinitionDeplacementInfosGPSFin()
        End Try

    End Function

    ''' <summary>
    ''' Two-phase. When not yet in ModifieInfosGPS it only switches into that mode. When already in
    ''' it, it commits: it queues the tiles under the current bounds, redraws the info box and does
    ''' a partial bitmap redraw. It does not reset mMode; TermineDeplacementInfosGPS does that.
    ''' </summary>
    Function DefinitionDeplacementInfosGPSFin()
        'validation
        If mMode = ModificationMode.ModifieInfosGPS Then
            'supprime le BMP sous les anciennes valeurs 
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onInfosGPS.mBounds))
            onInfosGPS.oP.RedrawInfo()
            mCarte.RedrawBMPFinalPartiel()
            P.Invalidate()
        Else
            'lance le deplacement 
            mMode = ModificationMode.ModifieInfosGPS

        End If
    End Function

    ''' <summary>
    ''' Ends the GPS box edit. It resets both modes, queues the tiles under the final bounds,
    ''' redraws, and only then clears onInfosGPS. It reads onInfosGPS first, so it needs an active
    ''' box.
    ''' </summary>
    Public Function TermineDeplacementInfosGPS()
        mMode = ModificationMode.Normal
        mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onInfosGPS.mBounds))
        onInfosGPS.oP.RedrawInfo()
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        onInfosGPS = Nothing

    End Function


    ''' <summary>
    ''' Ends an annotation move. The parent redraws its marks, then the whole final bitmap is
    ''' redrawn rather than a tile subset.
    ''' </summary>
    Public Sub DefinitionDeplacementAnnotationFin(ByVal x As Short, ByVal y As Short)

        If onMark Is Nothing Then Exit Sub
        onMark.oParent.RedrawMarks()

        mCarte.RedrawBMPFinal()
        onMark = Nothing


        mMode = ModificationMode.Normal
        P.Invalidate()

    End Sub

#End Region

#Region "Distances"

    ''' <summary>
    ''' Each branch builds a new collection from the selected items of the active layer and attaches
    ''' it to mCarte. MyIntersection.GetDistance then returns per-zone distances. The three branches
    ''' differ only in collection type.
    ''' </summary>
    Private Sub SelectionIntersectionAvecCarte(ByVal TI As TypeIntersection)
        P.Cursor = Cursors.WaitCursor
        Dim H As Hashtable
        Dim oI As IAttributable = GetIAttributableSelected()
        Select Case oI.TypeParent
            Case TypeDeParent.Reseau
                Dim orx As MyReseaux = oI
                Dim ors As New MyReseaux
                ' Items are looked up by each selected ID and their Clone added, so only the
                ' selection enters the distance computation.
                For i = 0 To mSelectedIDs.Count - 1
                    ors.Add(orx(mSelectedIDs(i)).Clone)
                Next
                ors.SetParentCarte(mCarte)
                H = MyIntersection.GetDistance(ors, mCarte, TI)
            Case TypeDeParent.Polygone
                Dim orx As MyPolygones = oI
                Dim ors As New MyPolygones
                For i = 0 To mSelectedIDs.Count - 1
                    ors.Add(orx(mSelectedIDs(i)).Clone)
                Next
                ors.SetParentCarte(mCarte)
                H = MyIntersection.GetDistance(ors, mCarte, TI)
            Case TypeDeParent.Point
                Dim orx As MyVilles = oI
                Dim ors As New MyVilles
                For i = 0 To mSelectedIDs.Count - 1
                    ors.Add(orx(mSelectedIDs(i)).Clone)
                Next
                ors.SetParentCarte(mCarte)
                H = MyIntersection.GetDistance(ors, mCarte, TI)
        End Select
        ' The selection is cleared before the dialog so that mSelectedIDs, which held layer item
        ' IDs, can be refilled with zone keys. If the dialog is cancelled the selection stays
        ' empty.
        ClearSelected()
        Dim fSD As New SaisieDistance(Me)
        If fSD.ShowDialog() = DialogResult.OK Then

            'multiplie par la taille
            Dim HM As New Hashtable(H.Count)
            For Each de As DictionaryEntry In H
                HM.Add(de.Key, CDbl(de.Value) * mCarte.OrigineBounds.Width / mCarte.Bounds.Width)
            Next

            'seuil 
            Dim dist As Double = fSD.Dist.Text

            'supprime 
            Dim h1 As Hashtable = MyIntersection.GetHashTableDistance(HM, dist)
            For Each de As DictionaryEntry In h1
                mSelectedIDs.Add(de.Key)
            Next
            H.Clear()
            h1.Clear()
            HM.Clear()
        End If


        mMode = ModificationMode.Normal
        'remplace la colonne sélectionnée 
        mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString

        P.Invalidate()
        P.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Uses the same distance pipeline as the selection routine. It stores every zone's scaled
    ''' distance as a new attribute named DISTANCE_ plus the group name, then reclassifies and
    ''' redraws every map layer.
    ''' </summary>
    Private Sub AnalyseDistancesZonesCarte(ByVal TI As TypeIntersection)
        P.Cursor = Cursors.WaitCursor
        Dim H As Hashtable
        Dim oI As IAttributable = GetIAttributableSelected()
        Select Case oI.TypeParent
            Case TypeDeParent.Reseau
                Dim orx As MyReseaux = oI
                Dim ors As New MyReseaux
                For i = 0 To mSelectedIDs.Count - 1
                    ors.Add(orx(mSelectedIDs(i)).Clone)
                Next
                ors.SetParentCarte(mCarte)
                H = MyIntersection.GetDistance(ors, mCarte, TI)
                Dim HM As New Hashtable(H.Count)
                For Each de As DictionaryEntry In H
                    HM.Add(de.Key, CDbl(de.Value) * mCarte.OrigineBounds.Width / mCarte.Bounds.Width)
                Next

                'ajoute variable
                CreeVarDistance(HM, "DISTANCE_" & mPanelDC.NomGroupe.Text, "Distance des zones du réseau " & mPanelDC.NomGroupe.Text)

                ' The temporary tables are emptied once the variable has been written to the table
                ' file.
                HM.Clear()
                H.Clear()
            Case TypeDeParent.Polygone
                Dim orx As MyPolygones = oI
                Dim ors As New MyPolygones
                For i = 0 To mSelectedIDs.Count - 1
                    ors.Add(orx(mSelectedIDs(i)).Clone)
                Next
                ors.SetParentCarte(mCarte)
                H = MyIntersection.GetDistance(ors, mCarte, TI)
                Dim HM As New Hashtable(H.Count)
                For Each de As DictionaryEntry In H
                    HM.Add(de.Key, CDbl(de.Value) * mCarte.OrigineBounds.Width / mCarte.Bounds.Width)
                Next

                'ajoute variable
                CreeVarDistance(HM, "DISTANCE_" & mPanelDC.NomGroupe.Text, "Distance des zones aux polygônes " & mPanelDC.NomGroupe.Text)

                HM.Clear()
                H.Clear()
            Case TypeDeParent.Point
                Dim orx As MyVilles = oI
                Dim ors As New MyVilles

                For i = 0 To mSelectedIDs.Count - 1
                    ors.Add(orx(mSelectedIDs(i)).Clone)
                Next
                ors.SetParentCarte(mCarte)
                H = MyIntersection.GetDistance(ors, mCarte, TI)
                Dim HM As New Hashtable(H.Count)
                For Each de As DictionaryEntry In H
                    HM.Add(de.Key, CDbl(de.Value) * mCarte.OrigineBounds.Width / mCarte.Bounds.Width)
                Next

                'ajoute variable
                CreeVarDistance(HM, "DISTANCE_" & mPanelDC.NomGroupe.Text, "Distance des zones aux points " & mPanelDC.NomGroupe.Text)

                HM.Clear()
                H.Clear()
        End Select

        ClearSelected()
        'remplace la colonne sélectionnée 
        mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString


        mMode = ModificationMode.Normal
        ' The progress bar is sized to 6, the number of Redraw calls that follow.
        InitialiseProgressBar(6)
        Me.onDemarreProgress()
        ' Classes are built without redrawing because the redraws follow explicitly. The colour
        ' scheme is reopened after the classes so it applies to the new ones.
        mCarte.CreeClasseQuartilesSansRedraw(Discretisation.MyIntervals.ProfilIntervalle.Q6)
        mCarte.OuvreSchemaCouleur(mCarte.mSchemaCouleur, False, False)
        mCarte.RedrawContours()
        mCarte.RedrawInterieur()
        mCarte.RedrawEtiquettes()
        mCarte.RedrawDiagrammes()
        mCarte.RedrawLegende()
        mCarte.RedrawBMPFinal()

        onFinProgress()
        P.Cursor = Cursors.Default
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Only runs when an attribute table exists and an ID column index is set (mIDIndex &gt; -1).
    ''' It writes a temporary table with one extra numeric column, copies it over the original file,
    ''' rebinds, and makes the new variable the current value.
    ''' </summary>
    Private Sub CreeVarDistance(ByVal H As Hashtable, ByVal NomVar As String, ByVal LabelVar As String)
        If mCarte.TaSELRAZO Is Nothing = False And mCarte.mIDIndex > -1 Then
            Dim FichierDist As String = RenvoiFichier("TEMP.FondSelrazo.selrazo")
            ' Deleting first means the temporary table always starts from an empty file.
            File.Delete(FichierDist)
            Dim mDist As New MyTable
            mDist.NouveauFichier = FichierDist
            Dim _vDist As MyVariables = mCarte.TaSELRAZO.VariablesAttributs
            ' The name is upper-cased and passed through GetValideVarName before being added to
            ' the table's own variable collection.
            _vDist.Add(_vDist.GetValideVarName(NomVar.ToUpper), MyVariable.TypeDeVariable.Numeric, "0.0", LabelVar)
            mDist.InitTab(_vDist)

            'copier la table 
            Dim i, j As Integer
            Dim newL() As String

            j = mCarte.mIDIndex
            ' Rows are 1-based, from 1 to N; each row is read as text and rewritten with the extra
            ' value.
            For i = 1 To mCarte.TaSELRAZO.N
                newL = mCarte.TaSELRAZO.RecupLigneTexte(i)

                ' ReDim Preserve adds one slot. Example: a row of length 5 becomes indices 0..5,
                ' and newL(5) receives the distance.
                ReDim Preserve newL(newL.Length)
                Dim oldV As String = newL(j)
                ' Row i takes key i-1, so the distance keys are matched to rows as 0-based
                ' positions. A missing key gives CDbl(Nothing), which is 0.
                newL(newL.Length - 1) = CDbl(H.Item(i - 1))
                _vDist.SetValues(newL)

                mDist.RempliTab(_vDist, True)

            Next i

            mDist.RempliFin()
            mDist.CloseTable()

            ' The original table is closed before File.Copy overwrites its file.
            mCarte.TaSELRAZO.CloseTable()
            File.Copy(FichierDist, mCarte.TaSELRAZO.Fichier, True)
            DataBind(False)
            ' Count - 1 is the index of the variable just added, the last one in the collection.
            mCarte.SetValeurIndex(_vDist.Count - 1)

        End If
    End Sub

#End Region


    ''' <summary>
    ''' Delegates to the current labelled layer; returns False when there is none.
    ''' </summary>
    Public Function IsOnEtiquette(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim oI As IEtiquettable = GetIEtiquettable()
        If oI Is Nothing Then Return False
        Return oI.IsOnEtiquette(x, y)
    End Function
    Public Function GetEtiquette(ByVal x As Integer, ByVal y As Integer) As Couches.IEtiquettes
        Dim oI As IEtiquettable = GetIEtiquettable()
        If oI Is Nothing = False Then
            Return oI.GetEtiquette(New Point(x, y))
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' During a label drag, the relative offset becomes the pointer minus the label's base
    ''' position. Errors are swallowed, so a move with no selected label does nothing.
    ''' </summary>
    Public Sub DefinitionDeplacementEtiquetteEnCours(ByVal x As Short, ByVal y As Short)
        Try

            P.Cursor = Cursors.SizeAll
            mSelEtiq.mT.mPosText = 0
            mSelEtiq.PositionRelative = New Point(x - mSelEtiq.PositionTemporaire.X, y - mSelEtiq.PositionTemporaire.Y)
            P.Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    Public Sub DefinitionDeplacementEtiquetteFin(ByVal x As Short, ByVal y As Short)
        Dim oI As IEtiquettable = GetIEtiquettable()
        If oI Is Nothing = False Then
            ' The tiles under the label's shape at its base position are merged in before
            ' EtiquetteChanged redraws the label.
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEtiq.mT.GetBoundsForme(mSelEtiq.PositionTemporaire.X, mSelEtiq.PositionTemporaire.Y)))
            EtiquetteChanged(mSelEtiq.ID)
        End If
        mSelEtiq = Nothing
        mMode = ModificationMode.Normal
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Item order matters because MenuETIQUETTES_Click dispatches on Index: 0 edits one label, 1
    ''' edits all labels of the layer, and 2, added only when something is selected, changes the
    ''' labels of the selection.
    ''' </summary>
    Public Function ContexteMenuETIQUETTES(ByVal x As Integer, ByVal y As Integer)

        Dim Ev As New EventHandler(AddressOf MenuETIQUETTES_Click)

        Dim M As New ContextMenu

        M.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu109"), Ev, Shortcut.None))
        M.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu110"), Ev, Shortcut.None))

        If mSelectedIDs.Count > 0 Then
            M.MenuItems.Add(New MyMenuItem("Changer les étiquettes de la sélection", "Etiquettes", Ev, Shortcut.None))
        End If

        P.ContextMenu = M
    End Function
    Private Sub MenuETIQUETTES_Click(ByVal sender As Object, ByVal e As EventArgs)
        If mSelectedIDs Is Nothing Then Exit Sub
        Select Case CType(sender, MenuItem).Index
            ' The base position and relative offset are captured before the dialog so they can be
            ' restored after the new properties are applied.
            Case 0 'propriétés de l'étiquette 
                Dim Vars As New MyVariables
                Dim Eti As MyEtiquette = GetEtiquette(mPointEtiquette.X, mPointEtiquette.Y)
                Dim oI As IEtiquettable = GetIEtiquettable()
                If oI Is Nothing = False Then
                    If oI.TableSELRAZO Is Nothing = False Then
                        Vars = oI.TableSELRAZO.VariablesAttributs
                    End If
                End If

                Dim pos As Point = Eti.PositionTemporaire
                Dim pr As Point = Eti.PositionRelative
                Dim DEP As New DessinEtiquettesProprietes(Eti, Vars)
                If DEP.ShowDialog = DialogResult.OK Then

                    'redrawn la zone sous l'etiquette 
                    mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Eti.mT.GetBoundsForme(pos.X, pos.Y))
                    Eti.PositionTemporaire = pos
                    'attribue stype 
                    Eti.GetProprietesFrom(DEP.mEtiquette)
                    'redrawn la zone sous l'etiquette  valeurs 
                    mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Eti.mT.GetBoundsForme(pos.X, pos.Y)))
                    ' Only a position changed in the dialog replaces the offset; otherwise the
                    ' original offset is kept.
                    If DEP.HasPositionChanged Then
                        Eti.PositionRelative = DEP.Position
                    Else
                        Eti.PositionRelative = pr
                    End If
                    'redrawn OBJET
                    EtiquetteChanged(Eti.ID)
                End If

            ' Edits the layer's template label, found by the clicked label's ID. On OK the
            ' template is replaced by a clone that keeps relative positions, and its style is
            ' pushed to every item. If IsPosition is checked, the template's offset is also copied
            ' to all CountEtiquette items.
            Case 1 ' Propriétés de tous les items de couche 
                Dim oI As IEtiquettable = GetIEtiquettable()
                'attribue a toutes les etiquettes de la couche 
                Dim Eti As MyEtiquette = GetEtiquette(mPointEtiquette.X, mPointEtiquette.Y)
                If oI Is Nothing = False Then
                    Dim Vars As MyVariables
                    If oI.TableSELRAZO Is Nothing = False Then
                        Vars = oI.TableSELRAZO.VariablesAttributs
                    End If

                    Eti = oI.Item(Eti.ID)
                    If Eti Is Nothing = False Then
                        'attribue l'ancre a vars 
                        Dim Nom As String = Eti.ID
                        Dim D As New DessinEtiquettesProprietes(Eti, Vars)
                        D.IsChevauchement.Checked = Eti.IsChevauchement
                        D.IsPosition.Visible = True
                        If D.ShowDialog = DialogResult.OK Then

                            'copie l'etiquette non graphique vers tout 
                            oI.Item(Nom) = D.mEtiquette.CloneAvecPositionsRelative(Eti)
                            'attribue le style aux items 
                            oI.ChangeProprietesItemsEtiquettes(Nom)
                            'attribue la position si besoin 
                            If D.IsPosition.Checked Then
                                oI.Item(Nom).PositionRelative = D.mEtiquette.PositionRelative
                                For i = 0 To oI.CountEtiquette - 1
                                    oI.ItemEtiquette(Nom, i).PositionRelative = D.mEtiquette.PositionRelative
                                Next
                            End If
                            oI.RedrawEtiquettes()
                            mCarte.RedrawBMPFinal()


                            P.Invalidate()

                            'reouvre les etiquettes  
                            If TypeOf oI Is MyPolygones Or TypeOf oI Is MyReseaux Then
                                OpenPtsGroupeSelected()

                            ElseIf TypeOf oI Is MyCartes Then
                                If mCarte.IsOpenPTS = False Then
                                    mCarte.OpenPTS()
                                    mCarte.OpenPTSItems()
                                End If
                            End If
                        End If
                    End If
                End If
            Case 2 'change les etiquettes 
                ChangerEtiquettesSelection()
        End Select

    End Sub

    ''' <summary>
    ''' Works like the GPS box hit test, but a corner is a handle only if the item's anchor does not
    ''' touch that corner. Ancre Haut blocks both top corners, and Gauche blocks both left ones. A
    ''' blocked corner falls through to the final NullePart without testing the centre. Example:
    ''' with anchor HautGauche, a click on the top-left corner gives NullePart and one on the
    ''' bottom-right gives CoinBasDroit.
    ''' </summary>
    Private Function IsOnBorderIDockable(ByVal ID As Divers.IDockable, ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet
        If ID Is Nothing Then Return TypeDeBordObjet.NullePart

        Dim hgr, bdr, hdr, bgr, bmr, ptclick As Point

        Dim r As Rectangle = ID.Bounds

        ptclick = New Point(x, y)

        'coin haut gauche 
        hgr = New Point(r.Left, r.Top)
        'coin haut droit 
        hdr = New Point(r.Left + r.Width, r.Top)
        'coin bas gauche
        bgr = New Point(r.Left, r.Top + r.Height)
        'coin bas droit
        bdr = New Point(r.Left + r.Width, r.Top + r.Height)
        'coin milieu
        bmr = New Point(r.Left + r.Width / 2, r.Top + r.Height / 2)

        If IsOnCoin(hgr, ptclick, 4) Then
            If Not (ID.Ancre = AncreEnum.Haut Or ID.Ancre = AncreEnum.HautGauche Or ID.Ancre = AncreEnum.Gauche) Then Return TypeDeBordObjet.CoinHautGauche
        ElseIf IsOnCoin(hdr, ptclick, 4) Then
            If Not (ID.Ancre = AncreEnum.Haut Or ID.Ancre = AncreEnum.HautDroite Or ID.Ancre = AncreEnum.Droite) Then Return TypeDeBordObjet.CoinHautDroit
        ElseIf IsOnCoin(bgr, ptclick, 4) Then
            If Not (ID.Ancre = AncreEnum.Bas Or ID.Ancre = AncreEnum.BasGauche Or ID.Ancre = AncreEnum.Gauche) Then Return TypeDeBordObjet.CoinBasGauche
        ElseIf IsOnCoin(bdr, ptclick, 4) Then
            If Not (ID.Ancre = AncreEnum.Bas Or ID.Ancre = AncreEnum.BasDroite Or ID.Ancre = AncreEnum.Droite) Then Return TypeDeBordObjet.CoinBasDroit
        ElseIf IsOnCoin(bmr, ptclick, 4) Then
            Return TypeDeBordObjet.Milieu
        Else
            Return TypeDeBordObjet.NullePart
        End If
        Return TypeDeBordObjet.NullePart
    End Function

End Class
