' Computes distances between the selected items of the current layer and the map's zones, and
' handles moving and editing labels with the mouse. The distance routines clone the selected
' network, polygon or point items into a new collection, attach it to mCarte and ask
' MyIntersection for a table of distances. One routine turns a typed threshold into a map
' selection. The other writes the distances into the map table as a new numeric variable and then
' rebuilds the classes and every drawing layer. A label drag must begin with
' DefinitionDeplacementEtiquetteDebut, which fills the shared clone mSelEtiq and the dirty area
' mCarte.mFileIDs; DefinitionDeplacementEtiquetteFin applies the move and clears mSelEtiq.
Option Explicit On
Option Strict Off

Imports System.Math
Imports System.Drawing
Imports System.Collections.Generic
Imports Selrazo.Utilities
Imports Selrazo.Utilities.MyMath
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.MyTypes
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Carte.Formes.Dessin.Etiquettes
Imports Selrazo.Carte.Formes.Distances
Imports Selrazo.Carte.Formes.Proprietes
Imports Selrazo.Carte.Formes.Proprietes.Etiquettes
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Notification.Debug
Imports Selrazo.Notification.Erreurs
Imports Selrazo.Data
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Config.Langues
Imports Selrazo.Config.Déclarations
Imports Selrazo.Graph
Imports Selrazo.Config.Licences
Imports Selrazo.Config.Chemins
Imports Selrazo.Carte.Base

Partial Public Class CartesControl
    Inherits UserControl

#Region "Procedure pour calculer les distances"
    ''' <summary>
    ''' Selects the map zones that are within a user-given distance of the selected items of the
    ''' current layer. Distances are computed before the dialog opens, so the wait cursor covers
    ''' that work. The threshold filter itself is applied by MyIntersection.GetHashTableDistance.
    ''' </summary>
    Private Sub SelectionIntersectionAvecCarte(ByVal TI As Fonctions.TypeIntersection)
        Dim dist As Hashtable
        Dim AncienneDistance As SaisieDistance
        Dim CoucheFactory As MyCoucheFactory
        Dim ReseauItems As MyReseaux
        Dim PolyItems As MyPolygones
        Dim VilleItems As MyVilles
        Dim i As Integer, DistancesIndexee As Hashtable
        Dim dicDist As Hashtable, M As Double, VilleSel As MyVilles
        Dim ReseauSel As MyReseaux
        Dim entry As DictionaryEntry, dentry As DictionaryEntry
        Dim PolySel As MyPolygones
        ' Restored to the default cursor at the end, whether the dialog is confirmed or cancelled.
        P.Cursor = Cursors.WaitCursor

        CoucheFactory = GetCoucheFactorySelected()

        Select Case CoucheFactory.TypeParent
            Case Fonctions.TypeDeParent.Reseau
                ReseauItems = CoucheFactory
                ReseauSel = New MyReseaux
                For i = 0 To CoucheFactory.SelectedIDs.Count - 1
                    ' SelectedIDs holds item keys of the layer, and each key is used to fetch the
                    ' item that is cloned into the temporary collection.
                    ReseauSel.Add(ReseauItems(CoucheFactory.SelectedIDs(i)).Clone)
                Next

                ReseauSel.SetParentCarte(mCarte)
                dist = MyIntersection.GetDistance(ReseauSel, mCarte, TI)
            Case Fonctions.TypeDeParent.Polygone
                PolyItems = CoucheFactory
                PolySel = New MyPolygones
                For i = 0 To CoucheFactory.SelectedIDs.Count - 1
                    PolySel.Add(PolyItems(CoucheFactory.SelectedIDs(i)).Clone)
                Next
                PolySel.SetParentCarte(mCarte)
                dist = MyIntersection.GetDistance(PolySel, mCarte, TI)
            Case Fonctions.TypeDeParent.Point
                VilleItems = CoucheFactory
                VilleSel = New MyVilles
                For i = 0 To CoucheFactory.SelectedIDs.Count - 1
                    VilleSel.Add(VilleItems(CoucheFactory.SelectedIDs(i)).Clone)
                Next
                VilleSel.SetParentCarte(mCarte)
                dist = MyIntersection.GetDistance(VilleSel, mCarte, TI)
        End Select
        ClearSelected(True) 'Avant le deplacement de la fenêtre car il y a un Paint

        AncienneDistance = New SaisieDistance(Me)

        If AncienneDistance.ShowDialog = DialogResult.OK Then

            'Copy de mes distances
            DistancesIndexee = New Hashtable(dist.Count)
            ' Every value is converted to Double so GetHashTableDistance receives numeric values
            ' whatever type GetDistance stored in its table.
            For Each entry In dist
                DistancesIndexee.Add(entry.Key, CDbl(entry.Value))
            Next

            ' The threshold is parsed with CDbl, so it follows the current culture's decimal
            ' separator; text that is not a number raises an exception here.
            M = CDbl(AncienneDistance.Dist.Text)
            mMode = Fonctions.ModificationMode.Normal
            mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString
            ' Only the keys of the filtered table are used: each key becomes a selected item of
            ' the map layer.
            dicDist = DirectCast(MyIntersection.GetHashTableDistance(DistancesIndexee, M), Hashtable)
            For Each dentry In dicDist
                mCarte.SelectedIDs.Add(dentry.Key)
            Next
            ' Repaints so the new map selection is shown; the temporary tables are emptied once
            ' the selection is built.
            P.Invalidate()
            dist.Clear()
            dicDist.Clear()
            DistancesIndexee.Clear()
        End If
        ' The dialog is disposed on both the OK and the cancel path.
        AncienneDistance.Dispose()

        P.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Stores the distances from the selected items to each map zone as a map variable named
    ''' DISTANCE_ plus the group name. It then builds six quartile classes and redraws the map. The
    ''' collection step is the same as in SelectionIntersectionAvecCarte; only the label text passed
    ''' to CreeVarDistance changes with the layer type.
    ''' </summary>
    Private Sub AnalyseDistancesZonesCarte(ByVal TI As Fonctions.TypeIntersection)
        Dim distAnalyse As Hashtable
        Dim CoucheFactory As MyCoucheFactory
        Dim ReseauItems As MyReseaux
        Dim PolyItems As MyPolygones
        Dim VilleItems As MyVilles
        Dim i As Integer, DistancesIndexee As Hashtable
        Dim ReseauSel As MyReseaux
        Dim entry As DictionaryEntry
        Dim PolySel As MyPolygones
        Dim VilleSel As MyVilles

        P.Cursor = Cursors.WaitCursor

        CoucheFactory = GetCoucheFactorySelected()

        Select Case CoucheFactory.TypeParent
            Case Fonctions.TypeDeParent.Reseau
                ReseauItems = CoucheFactory
                ReseauSel = New MyReseaux
                For i = 0 To CoucheFactory.SelectedIDs.Count - 1
                    ReseauSel.Add(ReseauItems(CoucheFactory.SelectedIDs(i)).Clone)
                Next

                ReseauSel.SetParentCarte(mCarte)
                distAnalyse = MyIntersection.GetDistance(ReseauSel, mCarte, TI)
                DistancesIndexee = New Hashtable(distAnalyse.Count)
                For Each entry In distAnalyse
                    DistancesIndexee.Add(entry.Key, CDbl(entry.Value))
                Next

                CreeVarDistance(DistancesIndexee, "DISTANCE_" & mPanelDC.NomGroupe.Text, "Distance des zones du réseau " & mPanelDC.NomGroupe.Text)
                DistancesIndexee.Clear()
                distAnalyse.Clear()

            Case Fonctions.TypeDeParent.Polygone
                PolyItems = CoucheFactory
                PolySel = New MyPolygones
                For i = 0 To CoucheFactory.SelectedIDs.Count - 1
                    PolySel.Add(PolyItems(CoucheFactory.SelectedIDs(i)).Clone)
                Next

                PolySel.SetParentCarte(mCarte)
                distAnalyse = MyIntersection.GetDistance(PolySel, mCarte, TI)


                DistancesIndexee = New Hashtable(distAnalyse.Count)
                For Each entry In distAnalyse
                    DistancesIndexee.Add(entry.Key, CDbl(entry.Value))
                Next

                CreeVarDistance(DistancesIndexee, "DISTANCE_" & mPanelDC.NomGroupe.Text, "Distance des zones aux polygônes " & mPanelDC.NomGroupe.Text)
                DistancesIndexee.Clear()
                distAnalyse.Clear()

            Case Fonctions.TypeDeParent.Point
                VilleItems = CoucheFactory
                VilleSel = New MyVilles
                For i = 0 To CoucheFactory.SelectedIDs.Count - 1
                    VilleSel.Add(VilleItems(CoucheFactory.SelectedIDs(i)).Clone)
                Next
                VilleSel.SetParentCarte(mCarte)
                distAnalyse = MyIntersection.GetDistance(VilleSel, mCarte, TI)

                ' For points the raw table is passed without conversion; CreeVarDistance applies
                ' CDbl to each value it reads anyway.
                CreeVarDistance(distAnalyse, "DISTANCE_" & mPanelDC.NomGroupe.Text, "Distance des zones aux points " & mPanelDC.NomGroupe.Text)
                distAnalyse.Clear()

        End Select

        ' After the layer selection is cleared, the panel is switched back to the map layer and
        ' normal mode, matching the end state of the threshold selection.
        ClearSelected(True)

        mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString
        mMode = Fonctions.ModificationMode.Normal

        ' Six steps, the same count as the Redraw calls that follow the colour scheme.
        InitialiseProgressBar(6)
        onDemarreProgress()
        ' Runs after CreeVarDistance has made the distance variable the current index through
        ' SetValeurIndex.
        mCarte.CreeClasseQuartilesSansRedraw("Q6")
        mCarte.OuvreSchemaCouleur(mCarte.SchemaDeCouleurs, False, False)
        mCarte.RedrawContours()
        mCarte.RedrawInterieur()
        mCarte.RedrawEtiquettes()
        mCarte.RedrawDiagrammes()
        mCarte.RedrawLegende()
        ' Called last, after each separate layer redraw.
        mCarte.RedrawBMPFinal()
        onFinProgress()
        P.Cursor = Cursors.Default

        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Rewrites the map's data table into a temporary file with the distance column filled, then
    ''' copies that file over the table and rebinds the data. H is read by zero-based row position.
    ''' The method exits without change when the map has no table or when IDIndex is -1.
    ''' </summary>
    Private Sub CreeVarDistance(ByVal H As Hashtable, ByVal NomVar As String, ByVal LabelVar As String)
        Dim tempSELRAZO As String, varDistance As MyVariables, monTMP As MyTable, NoVarDist As Integer, NoVarDistOri As Integer
        Dim i As Integer, Ligne As String()

        If mCarte.TableSELRAZO Is Nothing Then Exit Sub

        'Pour avoir une liste de variable
        If mCarte.IDIndex > -1 Then

            ' The temporary file is deleted first so the new table starts from an empty file.
            tempSELRAZO = Config.Fonctions.RenvoiFichier("TEMP.FondSelrazo.selrazo", ".selrazo", False)
            IO.File.Delete(tempSELRAZO)

            monTMP = New MyTable
            monTMP.NouveauFichier = tempSELRAZO

            'Pour crée la var distance
            varDistance = mCarte.TableSELRAZO.VariablesAttributs()
            ' An existing variable with the same name is reused, so running the analysis again
            ' overwrites that column instead of adding a second one.
            If varDistance.IsNouvelleVariable(NomVar) Then
                varDistance.Add(NomVar, MyVariable.TypeDeVariable.Numeric, "# ##0", LabelVar)
            End If
            NoVarDist = varDistance.IndiceVariable(NomVar)

            monTMP.InitTab(varDistance)

            NoVarDistOri = mCarte.IDIndex

            ' Rows are numbered from 1 while H is keyed from 0, so with N = 3 the rows read H(0),
            ' H(1) and H(2). A missing key yields Nothing, and CDbl(Nothing) gives 0.
            For i = 1 To mCarte.TableSELRAZO.N

                'lit la ligne dans le fichier et retourne un tableau de valeur
                Ligne = mCarte.TableSELRAZO.RecupLigneTexte(i)

                ' Rows read from the file can be shorter than the variable list once a new
                ' variable is added. For example, with 5 variables and a 4-value row, the array is
                ' grown to index 4 and the old values are kept.
                If varDistance.Count > Ligne.Length Then ReDim Preserve Ligne(varDistance.Count - 1)

                ' Ligne is a String array, so under Option Strict Off the Double is converted to
                ' text using the current culture.
                Ligne(NoVarDist) = CDbl(H(i - 1))
                varDistance.SetValues(Ligne)

                monTMP.RempliTab(varDistance, True)
            Next i

            ' The source table is closed and the temporary table finished before the temporary
            ' file is copied over the source file.
            mCarte.TableSELRAZO.CloseTable()
            monTMP.RempliFin()
            monTMP.CloseTable()


            onCopieFicSansDecomp(tempSELRAZO, mCarte.TableSELRAZO.Fichier, "")

            onAfficheDonnees(Me, mCarte.TableSELRAZO.Fichier)

            ' Rebinding comes before SetValeurIndex so the new column exists in the reloaded data
            ' when it is chosen as the current variable.
            DCBind()
            DataBind(False)

            mCarte.SetValeurIndex(NoVarDist)
        End If
    End Sub
#End Region

#Region "Point/Population"
    ''' <summary>
    ''' Returns False when no layer is selected; the coordinates are narrowed to Int16, so values
    ''' outside -32768..32767 raise an overflow.
    ''' </summary>
    Public Function IsOnEtiquette(ByVal x As Integer, ByVal Y As Integer) As Boolean
        Dim cf As MyCoucheFactory
        cf = GetCoucheFactorySelected()
        If cf Is Nothing Then Return False
        Return cf.IsOnEtiquette(CType(x, Int16), CType(Y, Int16))
    End Function

    ''' <summary>
    ''' Returns Nothing when no layer is selected; otherwise the layer's label found at that point.
    ''' </summary>
    Public Function GetEtiquette(ByVal x As Integer, ByVal Y As Integer) As IEtiquettes
        Dim cf As MyCoucheFactory
        cf = GetCoucheFactorySelected()
        If cf Is Nothing Then Return Nothing
        Return cf.GetEtiquette(New Point(x, Y))
    End Function

    ''' <summary>
    ''' Called during the drag. It moves only the clone mSelEtiq, centred on its text, so the stored
    ''' label stays unchanged until the drag ends. Any exception is swallowed, including the one
    ''' raised when no drag has begun and mSelEtiq is Nothing.
    ''' </summary>
    Public Sub DefinitionDeplacementEtiquetteEnCours(ByVal x As Int16, ByVal y As Int16)
        Try
            P.Cursor = Cursors.SizeAll
            mSelEtiq.mT.mPosText = MyTexte.TypePositionTexte.Centre
            mSelEtiq.PositionRelative = New Point(x - mSelEtiq.PositionTemporaire.X, y - mSelEtiq.PositionTemporaire.Y)
            P.Invalidate()
        Catch Exp As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Starts a label drag. It clones the label under the pointer into mSelEtiq. It also replaces
    ''' mCarte.mFileIDs with the areas covered by that label and by each label merged under it, so
    ''' their old places get redrawn.
    ''' </summary>
    Public Sub DefinitionDeplacementEtiquetteDebut(ByVal x As Int16, ByVal y As Int16)
        Dim CF As MyCoucheFactory
        Dim ItemCF As MyCoucheItemFactory
        Dim EtiSel As MyEtiquette
        Dim ph As Point
        Dim Rec As Rectangle
        Dim ListIDFusion As List(Of String)
        Dim Etiq As MyEtiquette
        Dim i As Integer
        Dim EtiRec As Rectangle

        mMode = Fonctions.ModificationMode.DeplacementEtiquette
        P.Cursor = Cursors.SizeAll

        EtiSel = CType(GetEtiquette(x, y), MyEtiquette)
        CF = GetCoucheFactorySelected()

        If CF Is Nothing Then Exit Sub

        ' Working on a clone keeps the stored label untouched while the pointer moves.
        mSelEtiq = CType(EtiSel.Clone, MyEtiquette)

        ' The owning map item is found from the position in the file of the label's text; without
        ' it the dirty area is not computed.
        ItemCF = CF.ItemByPositionDansFichier(mSelEtiq.T.IndexPositionDansFichier)
        If ItemCF Is Nothing Then Exit Sub

        ph = ItemCF.GetPositionCarte

        Rec = EtiSel.GetFullBoundsForme(ph, EtiSel.PositionTemporaire.X, EtiSel.PositionTemporaire.Y)
        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Rec)

        ListIDFusion = ItemCF.Etiquettes.GetListeFusionnedChilds(mSelEtiq.ID)
        For i = 0 To ListIDFusion.Count - 1
            Etiq = CType(ItemCF.Etiquettes(ListIDFusion(i)), MyEtiquette)

            ' Merged children are measured from the main label's temporary position, the same
            ' anchor used for the main label's bounds.
            EtiRec = Etiq.GetFullBoundsForme(ph, mSelEtiq.PositionTemporaire.X, mSelEtiq.PositionTemporaire.Y)
            mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, EtiRec))
        Next

    End Sub

    ''' <summary>
    ''' Ends the drag. The stored label gets the new relative position, and merged children are
    ''' shifted by the same offset. Example: old relative (10,5) and new relative (30,20) give an
    ''' offset of (20,15), so a child at (2,3) moves to (22,18). The old and new areas are both
    ''' added to mCarte.mFileIDs, and the drag state is cleared.
    ''' </summary>
    Public Sub DefinitionDeplacementEtiquetteFin(ByVal x As Int16, ByVal y As Int16)
        Dim CF As MyCoucheFactory
        Dim ItemCF As MyCoucheItemFactory
        Dim pr As Point
        Dim ph As Point
        Dim ListIDFusion As List(Of String)
        Dim Etiq As MyEtiquette, EtiPrinc As MyEtiquette
        Dim i As Integer
        Dim Rec As Rectangle
        Dim Poffset As Point, EtiRec As Rectangle

        CF = GetCoucheFactorySelected()
        If CF IsNot Nothing Then
            ItemCF = CF.ItemByPositionDansFichier(mSelEtiq.T.IndexPositionDansFichier)
            If ItemCF IsNot Nothing Then

                EtiPrinc = CType(ItemCF.Etiquettes(mSelEtiq.ID), MyEtiquette)
                pr = EtiPrinc.PositionRelative

                ' The position is measured from PositionTemporaire, the same anchor as in the
                ' in-progress step, so the final place matches what was shown during the drag.
                EtiPrinc.PositionRelative = New Point(x - mSelEtiq.PositionTemporaire.X, y - mSelEtiq.PositionTemporaire.Y)

                ' The offset is taken before the merged-child adjustment below, so it reflects the
                ' pointer movement only.
                Poffset = New Point(EtiPrinc.PositionRelative.X - pr.X, EtiPrinc.PositionRelative.Y - pr.Y)


                Dim r As Rectangle

                r = EtiPrinc.T.GetBounds(EtiPrinc.PositionTemporaire.X, EtiPrinc.PositionTemporaire.Y)
                ' The merged bounds move by the same offset and keep their size.
                EtiPrinc.T.SetBoundsFusion(New Rectangle(r.X + Poffset.X, r.Y + Poffset.Y, r.Width, r.Height))

                ' For a merged child, the stored label EtiPrinc receives the position relative
                ' to its parent.
                If ItemCF.Etiquettes.IsFusionned(mSelEtiq.ID) Then
                    Dim EtiParent As IEtiquettes = ItemCF.Etiquettes.GetFusionnedParent(mSelEtiq.ID)
                    EtiPrinc.PositionRelative = New Point(EtiPrinc.PositionRelative.X - EtiParent.PositionRelative.X, EtiPrinc.PositionRelative.Y - EtiParent.PositionRelative.Y)
                End If

                ph = ItemCF.GetPositionCarte
                Rec = EtiPrinc.GetFullBoundsForme(ph, EtiPrinc.PositionTemporaire.X, EtiPrinc.PositionTemporaire.Y)
                ' The new area is added to the old area recorded at drag start, so both the
                ' vacated and the new places are repainted.
                mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, Rec))

                ListIDFusion = ItemCF.Etiquettes.GetListeFusionnedChilds(mSelEtiq.ID)
                For i = 0 To ListIDFusion.Count - 1
                    Etiq = CType(ItemCF.Etiquettes(ListIDFusion(i)), MyEtiquette)

                    Etiq.PositionRelative = New Point(Etiq.PositionRelative.X + Poffset.X, Etiq.PositionRelative.Y + Poffset.Y)
                    EtiRec = Etiq.GetFullBoundsForme(ph, EtiPrinc.PositionTemporaire.X, EtiPrinc.PositionTemporaire.Y)
                    mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, EtiRec))
                Next

                EtiquetteChanged(mSelEtiq.ID)
            End If
        End If

        ' After this, any further in-progress call hits the empty catch until a new drag begins.
        mSelEtiq = Nothing

        mMode = Fonctions.ModificationMode.Normal
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Builds the label context menu and attaches it to P; as a Function with no Return, it returns
    ''' Nothing. The item order matters, because MenuETIQUETTES_Click dispatches on the index of the
    ''' clicked item.
    ''' </summary>
    Public Function ContexteMenuETIQUETTES(ByVal x As Integer, ByVal Y As Integer)
        Dim ClickHander As EventHandler = AddressOf MenuETIQUETTES_Click
        Dim m As ContextMenuStrip

        m = New ContextMenuStrip()
        With m.Items
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Etiquettes.1"), ClickHander, Keys.None))
            .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Etiquettes.2"), ClickHander, Keys.None))

            ' The third item is added only when the selected layer has a selection, so index 2
            ' exists only in that case.
            If GetCoucheFactorySelected.SelectedIDs.Count > 0 Then
                .Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Etiquettes.3"), ClickHander, Keys.None))
            End If

        End With
        P.ContextMenuStrip = m

    End Function

    ''' <summary>
    ''' Dispatches on the clicked item's index in its parent menu: 0 edits one label, 1 edits the
    ''' layer-wide label of that ID, 2 calls SetEtiquettes. The label is located from
    ''' mPointEtiquette, not from the click position.
    ''' </summary>
    Private Sub MenuETIQUETTES_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As ToolStripMenuItem
        Dim cf As MyCoucheFactory
        Dim EtiSel As MyEtiquette, Posi As Point, Posr As Point

        cf = GetCoucheFactorySelected()
        If cf Is Nothing Then Exit Sub

        Item = CType(sender, ToolStripMenuItem)

        Dim ItemIndex As Integer
        ItemIndex = Item.GetCurrentParent.Items.IndexOf(Item)

        Select Case ItemIndex
            Case 0 ' "Modifier &position de l'étiquette..."
                Dim IF1 As Parseur.MyVariables
                IF1 = New Parseur.MyVariables
                EtiSel = CType(GetEtiquette(mPointEtiquette.X, mPointEtiquette.Y), MyEtiquette)

                cf = GetCoucheFactorySelected()

                If cf IsNot Nothing Then
                    ' IF1 stays an empty variable list when the layer has no table.
                    If cf.TableSELRAZO IsNot Nothing Then IF1 = cf.TableSELRAZO.VariablesAttributs()
                End If

                ' Positions are saved before the dialog because copying the new properties can
                ' change them; PositionTemporaire is restored right after.
                Posi = EtiSel.PositionTemporaire
                Posr = EtiSel.PositionRelative
                Dim formEti As New DessinEtiquettesProprietes(EtiSel, IF1)
                If formEti.ShowDialog = DialogResult.OK Then
                    ' The area under the old bounds is recorded before the properties are copied
                    ' and then joined with the new bounds, so both places are repainted.
                    mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, EtiSel.mT.GetBoundsForme(Posi.X, Posi.Y))
                    EtiSel.PositionTemporaire = Posi
                    EtiSel.GetProprietesFrom(formEti.mEtiquette)
                    mCarte.mFileIDs = Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, EtiSel.mT.GetBoundsForme(Posi.X, Posi.Y)))

                    ' The relative position changes only when the dialog reports it; otherwise the
                    ' saved value is put back.
                    If formEti.HasPositionChanged Then
                        EtiSel.PositionRelative = CType(formEti.Position, Point)
                    Else
                        EtiSel.PositionRelative = Posr
                    End If
                    EtiquetteChanged(EtiSel.ID)
                End If

            Case 1 ' "Modifier &propriétés de l'ensemble des étiquettes"

                Dim IF1 As MyVariables
                Dim EtiSel2, EtiSel3 As MyEtiquette

                EtiSel2 = CType(GetEtiquette(mPointEtiquette.X, mPointEtiquette.Y), MyEtiquette)

                If cf IsNot Nothing Then
                    If cf.TableSELRAZO IsNot Nothing Then IF1 = cf.TableSELRAZO.VariablesAttributs()

                    ' Case 1 edits the layer-level label with the same ID, not the single item's
                    ' label, and then spreads the properties to the items through
                    ' ChangeProprietesItemsEtiquettes.
                    EtiSel3 = CType(cf.Etiquette(EtiSel2.ID), MyEtiquette)
                    If EtiSel3 IsNot Nothing Then
                        Dim ID As String
                        ID = EtiSel3.ID
                        Dim f As New DessinEtiquettesProprietes(EtiSel3, IF1)
                        f.IsChevauchement.Checked = EtiSel3.IsChevauchement
                        f.IsPosition.Visible = True

                        If f.ShowDialog = DialogResult.OK Then
                            ' The template is replaced by a clone of the dialog's label that keeps
                            ' the relative positions of EtiSel3.
                            cf.Etiquette(ID) = CType(f.mEtiquette.CloneAvecPositionsRelative(EtiSel3), IEtiquettes)
                            cf.ChangeProprietesItemsEtiquettes(ID)

                            ' When the position box is checked, each of the cf.Count items gets
                            ' the same relative position for that label ID.
                            If f.IsPosition.Checked Then
                                cf.Etiquette(ID).PositionRelative = f.mEtiquette.PositionRelative
                                For i As Integer = 0 To cf.Count - 1
                                    cf.ItemEtiquette(ID, i).PositionRelative = f.mEtiquette.PositionRelative
                                Next
                            End If
                            cf.RedrawEtiquettes(ID)
                            mCarte.RedrawBMPFinal()

                            P.Invalidate()

                            ' Polygon and network layers reopen the points of the selected group;
                            ' the map layer opens its points only when they are not already open.
                            If TypeOf (cf) Is MyPolygones Or TypeOf (cf) Is MyReseaux Then
                                OpenPtsGroupeSelected()
                            ElseIf TypeOf (cf) Is MyCartes AndAlso Not mCarte.IsOpenPTS Then
                                mCarte.OpenPTS()
                                mCarte.OpenPTSItems()
                            End If

                        End If

                    End If
                End If
            ' Reachable only when the menu was built with a selection present.
            Case 2
                Dim EtiSel2 As MyEtiquette
                EtiSel2 = CType(GetEtiquette(mPointEtiquette.X, mPointEtiquette.Y), MyEtiquette)
                If EtiSel2 IsNot Nothing AndAlso cf IsNot Nothing Then
                    cf.SetEtiquettes(EtiSel2.ID, True, True)
                End If
        End Select

    End Sub
#End Region

#Region "Etiquette"
    ''' <summary>
    ''' Classifies a point against a dockable's bounds: one of four corners, the centre, or nowhere.
    ''' Anchors are tested in order with IsOnCoin and tolerance 4: top-left, top-right, bottom-left,
    ''' bottom-right, then centre, and the first hit wins. A corner that touches the anchored side
    ''' is refused. Example: with Ancre = Haut, a hit on a top corner returns NullePart and the
    ''' centre is not tested.
    ''' </summary>
    Private Function IsOnBorderIDockable(ByVal ID As IDockable, ByVal x As Integer, ByVal y As Integer) As Fonctions.TypeDeBordObjet
        Dim B As Rectangle
        If ID Is Nothing Then Return Fonctions.TypeDeBordObjet.NullePart

        B = ID.Bounds
        Dim ancreC, ancreHG, ancreHD, ancreBD, ancreBG As Point, Pt As Point
        Pt = New Point(x, y)

        ancreHG = New Point(B.Left, B.Top)
        ancreHD = New Point(B.Left + B.Width, B.Top)
        ancreBG = New Point(B.Left, B.Top + B.Height)
        ancreBD = New Point(B.Left + B.Width, B.Top + B.Height)
        ' The centre uses floating division and then CInt, which rounds halves to even: Left 10
        ' and Width 101 give 60.5, which becomes 60.
        ancreC = New Point(CInt(B.Left + B.Width / 2), CInt(B.Top + B.Height / 2))
        If IsOnCoin(ancreHG, Pt, 4) Then
            If ID.Ancre <> AncreEnum.Haut _
                And ID.Ancre <> AncreEnum.HautGauche _
                And ID.Ancre <> AncreEnum.Gauche Then
                Return Fonctions.TypeDeBordObjet.CoinHautGauche
            End If
        ElseIf IsOnCoin(ancreHD, Pt, 4) Then
            If ID.Ancre <> AncreEnum.Haut _
                And ID.Ancre <> AncreEnum.HautDroite _
                And ID.Ancre <> AncreEnum.Droite Then
                Return Fonctions.TypeDeBordObjet.CoinHautDroit
            End If
        ElseIf IsOnCoin(ancreBG, Pt, 4) Then
            If ID.Ancre <> AncreEnum.Bas _
                And ID.Ancre <> AncreEnum.BasGauche _
                And ID.Ancre <> AncreEnum.Gauche Then
                Return Fonctions.TypeDeBordObjet.CoinBasGauche
            End If
        ElseIf IsOnCoin(ancreBD, Pt, 4) Then
            If ID.Ancre <> AncreEnum.Bas _
                And ID.Ancre <> AncreEnum.BasDroite _
                And ID.Ancre <> AncreEnum.Droite Then
                Return Fonctions.TypeDeBordObjet.CoinBasDroit
            End If
        ElseIf IsOnCoin(ancreC, Pt, 4) Then
            Return Fonctions.TypeDeBordObjet.Milieu
        Else
            Return Fonctions.TypeDeBordObjet.NullePart
        End If
        ' Reached only when a corner was hit but refused because of the anchor.
        Return Fonctions.TypeDeBordObjet.NullePart
    End Function

#End Region

End Class 'CartesControl
