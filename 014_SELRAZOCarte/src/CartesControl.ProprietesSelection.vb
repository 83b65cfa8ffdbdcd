' Commands on the map control that act on the objects selected in the current layer: copying and
' pasting style properties between them, showing their statistics or vertex coordinates, building
' tables on the map, opening the line editor, and zooming. Most methods start from
' GetCoucheFactorySelected and exit quietly when it returns Nothing, then branch on the layer's
' TypeParent. Copy keeps a clone in one of six mCopy* fields, one per parent type, and paste reads
' the field of the same type and then clears all six, so each paste needs a fresh copy first.
' Point, polygon, network, circle and flow groups are looked up by the name shown in
' mPanelDC.NomGroupe, not through the layer object.
Imports Selrazo.Carte.Formes.Divers
Imports System.IO
Imports Selrazo.Carte.Base.Divers
Imports System.Runtime.InteropServices
Imports Selrazo.Carte.Couches.Traces
Imports System.Math
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations
Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Base
Imports Selrazo.Config
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Data
Imports Selrazo.Utilities.MyDevGraphics
Imports Selrazo.Utilities.Formes.Tableaux
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Carte.Formes.Tools

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

#Region "Variables Privées"


#End Region
#Region "Methodes Friend"
    ''' <summary>
    ''' Only the first selected ID is cloned, and that clone is the style source that
    ''' CollerProprietesSelection applies later. With no layer or an empty selection nothing
    ''' happens, and whatever clone was stored before stays in place.
    ''' </summary>
    Friend Sub CopierProprietesSelection()
        Dim Lf As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If Lf Is Nothing Then Exit Sub

        Select Case Lf.TypeParent
            Case Fonctions.TypeDeParent.Carte

                If Lf.SelectedIDs.Count > 0 Then
                    Dim iDictEntry As DictionaryEntry
                    ' For maps, a label is announced only when its ParentObjet is mCarte itself.
                    ' The other branches compare it with their group collection lPts instead.
                    Dim lCarte As MyCarte = mCarte(Lf.SelectedIDs(0))
                    mCopyCarte = lCarte.Clone
                    ' ClipBoardChanged receives the style part that fits each kind: Back for maps,
                    ' polygons and circles, Puce for points, Back.Bord for networks and Fleche for
                    ' flows. It is raised again for each qualifying label.
                    RaiseEvent ClipBoardChanged(lCarte.Back)

                    For Each iDictEntry In lCarte.Etiquettes
                        Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                        If lEtiquette.ParentObjet Is mCarte Then RaiseEvent ClipBoardChanged(lEtiquette)
                    Next

                End If
            Case Fonctions.TypeDeParent.Point

                If Lf.SelectedIDs.Count > 0 Then
                    Dim iDictEntry As DictionaryEntry
                    ' If no point group has the name in NomGroupe, lPts is Nothing and mCopyVille
                    ' keeps its previous value.
                    Dim lPts As Couches.MyVilles = mCarte.Points(mPanelDC.NomGroupe.Text)
                    If Not lPts Is Nothing Then
                        Dim lVille As Couches.MyVille = lPts(Lf.SelectedIDs(0))
                        mCopyVille = lVille.Clone
                        RaiseEvent ClipBoardChanged(lVille.Puce)

                        For Each iDictEntry In lVille.Etiquettes
                            Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                            If lEtiquette.ParentObjet Is lPts Then RaiseEvent ClipBoardChanged(lEtiquette)
                        Next
                    End If
                End If

            Case Fonctions.TypeDeParent.Polygone

                If Lf.SelectedIDs.Count > 0 Then
                    Dim iDictEntry As DictionaryEntry
                    Dim lPts As Couches.MyPolygones = mCarte.Polygones(mPanelDC.NomGroupe.Text)
                    If Not lPts Is Nothing Then
                        Dim lVille As Couches.MyPolygone = lPts(Lf.SelectedIDs(0))
                        mCopyPoly = lVille.Clone
                        RaiseEvent ClipBoardChanged(lVille.Back)

                        For Each iDictEntry In lVille.Etiquettes
                            Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                            If lEtiquette.ParentObjet Is lPts Then RaiseEvent ClipBoardChanged(lEtiquette)
                        Next
                    End If
                End If

            Case Fonctions.TypeDeParent.Reseau

                If Lf.SelectedIDs.Count > 0 Then
                    Dim iDictEntry As DictionaryEntry
                    Dim lPts As Couches.MyReseaux = mCarte.Reseaux(mPanelDC.NomGroupe.Text)
                    If Not lPts Is Nothing Then
                        Dim lVille As Couches.MyReseau = lPts(Lf.SelectedIDs(0))
                        mCopyReseau = lVille.Clone
                        RaiseEvent ClipBoardChanged(lVille.Back.Bord)

                        For Each iDictEntry In lVille.Etiquettes
                            Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                            If lEtiquette.ParentObjet Is lPts Then RaiseEvent ClipBoardChanged(lEtiquette)
                        Next
                    End If
                End If
            Case Fonctions.TypeDeParent.Cercle
                If Lf.SelectedIDs.Count > 0 Then
                    Dim iDictEntry As DictionaryEntry
                    Dim lPts As Couches.MyCercles = mCarte.Cercles(mPanelDC.NomGroupe.Text)
                    If Not lPts Is Nothing Then
                        Dim lVille As Couches.MyCercle = lPts(Lf.SelectedIDs(0))
                        mCopyCercle = lVille.Clone
                        RaiseEvent ClipBoardChanged(lVille.Back)

                        For Each iDictEntry In lVille.Etiquettes
                            Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                            If lEtiquette.ParentObjet Is lPts Then RaiseEvent ClipBoardChanged(lEtiquette)
                        Next
                    End If
                End If
            Case Fonctions.TypeDeParent.Flux

                If Lf.SelectedIDs.Count > 0 Then
                    Dim iDictEntry As DictionaryEntry
                    Dim lPts As Couches.MyFlux = mCarte.Flux(mPanelDC.NomGroupe.Text)
                    If Not lPts Is Nothing Then
                        Dim lVille As Couches.MyFlu = lPts(Lf.SelectedIDs(0))
                        mCopyFlu = lVille.Clone
                        RaiseEvent ClipBoardChanged(lVille.Fleche)

                        For Each iDictEntry In lVille.Etiquettes
                            Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                            If lEtiquette.ParentObjet Is lPts Then RaiseEvent ClipBoardChanged(lEtiquette)
                        Next
                    End If
                End If
        End Select


    End Sub
    ''' <summary>
    ''' Applies the stored clone of the layer's parent type to every selected ID, not only the
    ''' first. Labels are paired with the source labels by ID. When a copy field is Nothing, or the
    ''' group is not found, nothing is changed, but the final block still clears all six copy
    ''' fields.
    ''' </summary>
    Friend Sub CollerProprietesSelection()
        Dim Lf As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If Lf Is Nothing Then Exit Sub

        Select Case Lf.TypeParent
            Case Fonctions.TypeDeParent.Carte

                If Lf.SelectedIDs.Count > 0 Then
                    If Not mCopyCarte Is Nothing Then
                        Dim lCarte As MyCarte
                        For i As Integer = 0 To Lf.SelectedIDs.Count - 1
                            lCarte = mCarte(Lf.SelectedIDs(i))

                            ' For maps only the Back part of the clone is used, then the labels
                            ' are processed one by one.
                            lCarte.GetProprietesFrom(mCopyCarte.Back)

                            For Each iDictEntry As DictionaryEntry In lCarte.Etiquettes
                                Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                                ' When no source label has this ID, the lookup yields Nothing and
                                ' the target label keeps its own properties.
                                Dim lEtiquetteSource As Couches.MyEtiquette = mCopyCarte.Etiquettes(lEtiquette.ID)
                                If Not lEtiquetteSource Is Nothing Then
                                    lEtiquette.GetProprietesFrom(lEtiquetteSource)
                                End If

                            Next


                        Next

                        ' The contour, interior and label layers are redrawn before
                        ' RedrawBMPFinal. The group branches keep the same order: ReDrawIA first,
                        ' then the final bitmap.
                        mCarte.RedrawContours()
                        mCarte.RedrawInterieur()
                        mCarte.RedrawEtiquettes()

                        mCarte.RedrawBMPFinal()


                        ' The point set is opened only when IsOpenPTS says it is closed, with
                        ' OpenPTS followed by OpenPTSItems.
                        If Not mCarte.IsOpenPTS Then
                            mCarte.OpenPTS()
                            mCarte.OpenPTSItems()
                        End If


                        ' Invalidating P makes the control repaint with the rebuilt bitmap.
                        Me.P.Invalidate()
                    End If
                End If
            Case Fonctions.TypeDeParent.Point

                If Lf.SelectedIDs.Count > 0 Then
                    If Not mCopyVille Is Nothing Then
                        Dim lPts As Couches.MyVilles = mCarte.Points(mPanelDC.NomGroupe.Text)
                        If Not lPts Is Nothing Then
                            Dim lVille As Couches.MyVille
                            For i As Integer = 0 To Lf.SelectedIDs.Count - 1
                                lVille = lPts(Lf.SelectedIDs(i))
                                lVille.Puce.GetProprietesFromPuce(mCopyVille.Puce)

                                For Each iDictEntry As DictionaryEntry In lVille.Etiquettes
                                    Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                                    Dim lEtiquetteSource As Couches.MyEtiquette = mCopyVille.Etiquettes(lEtiquette.ID)
                                    If Not lEtiquetteSource Is Nothing Then
                                        lEtiquette.GetProprietesFrom(lEtiquetteSource)
                                    End If
                                Next
                            Next
                            ' Unlike the polygon, network, circle and flow branches, this branch
                            ' does not call OpenPtsGroupeSelected after redrawing.
                            lPts.ReDrawIA()
                            mCarte.RedrawBMPFinal()
                            Me.P.Invalidate()
                        End If
                    End If
                End If
            Case Fonctions.TypeDeParent.Polygone

                If Lf.SelectedIDs.Count > 0 Then
                    If Not mCopyPoly Is Nothing Then
                        Dim lPts As Couches.MyPolygones = mCarte.Polygones(mPanelDC.NomGroupe.Text)
                        If Not lPts Is Nothing Then
                            Dim lVille As Couches.MyPolygone
                            For i As Integer = 0 To Lf.SelectedIDs.Count - 1
                                lVille = lPts(Lf.SelectedIDs(i))
                                ' Each kind takes its style through its own method:
                                ' GetProprietesFromBackground here, GetProprietesFromBord for
                                ' networks, GetProprietesFrom for circles and
                                ' GetProprietesFromFleche for flows.
                                lVille.Back.GetProprietesFromBackground(mCopyPoly.Back)

                                For Each iDictEntry As DictionaryEntry In lVille.Etiquettes
                                    Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                                    Dim lEtiquetteSource As Couches.MyEtiquette = mCopyPoly.Etiquettes(lEtiquette.ID)
                                    If Not lEtiquetteSource Is Nothing Then
                                        lEtiquette.GetProprietesFrom(lEtiquetteSource)
                                    End If
                                Next
                            Next
                            lPts.ReDrawIA()
                            mCarte.RedrawBMPFinal()
                            Me.OpenPtsGroupeSelected()
                            Me.P.Invalidate()
                        End If
                    End If
                End If

            Case Fonctions.TypeDeParent.Reseau

                If Lf.SelectedIDs.Count > 0 Then
                    If Not mCopyReseau Is Nothing Then
                        Dim lPts As Couches.MyReseaux = mCarte.Reseaux(mPanelDC.NomGroupe.Text)
                        If Not lPts Is Nothing Then
                            Dim lVille As Couches.MyReseau
                            For i As Integer = 0 To Lf.SelectedIDs.Count - 1
                                lVille = lPts(Lf.SelectedIDs(i))
                                lVille.GetProprietesFromBord(mCopyReseau.Back.Bord)

                                For Each iDictEntry As DictionaryEntry In lVille.Etiquettes
                                    Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                                    Dim lEtiquetteSource As Couches.MyEtiquette = mCopyReseau.Etiquettes(lEtiquette.ID)
                                    If Not lEtiquetteSource Is Nothing Then
                                        lEtiquette.GetProprietesFrom(lEtiquetteSource)
                                    End If
                                Next

                            Next
                            lPts.ReDrawIA()
                            mCarte.RedrawBMPFinal()
                            Me.OpenPtsGroupeSelected()
                            Me.P.Invalidate()
                        End If
                    End If
                End If
            Case Fonctions.TypeDeParent.Cercle
                If Lf.SelectedIDs.Count > 0 Then
                    If Not mCopyCercle Is Nothing Then
                        Dim lPts As Couches.MyCercles = mCarte.Cercles(mPanelDC.NomGroupe.Text)
                        If Not lPts Is Nothing Then
                            Dim lVille As Couches.MyCercle
                            For i As Integer = 0 To Lf.SelectedIDs.Count - 1
                                lVille = lPts(Lf.SelectedIDs(i))
                                lVille.GetProprietesFrom(mCopyCercle.Back)

                                For Each iDictEntry As DictionaryEntry In lVille.Etiquettes
                                    Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                                    Dim lEtiquetteSource As Couches.MyEtiquette = mCopyCercle.Etiquettes(lEtiquette.ID)
                                    If Not lEtiquetteSource Is Nothing Then
                                        lEtiquette.GetProprietesFrom(lEtiquetteSource)
                                    End If
                                Next
                            Next
                            lPts.ReDrawIA()
                            mCarte.RedrawBMPFinal()
                            Me.OpenPtsGroupeSelected()
                            Me.P.Invalidate()
                        End If
                    End If
                End If
            Case Fonctions.TypeDeParent.Flux

                If Lf.SelectedIDs.Count > 0 Then
                    ' The flow branch looks up the group first and then tests the clipboard and
                    ' the group together with AndAlso. The result is the same as the nested checks
                    ' in the other branches.
                    Dim lPts As Couches.MyFlux = mCarte.Flux(mPanelDC.NomGroupe.Text)

                    If Not mCopyFlu Is Nothing AndAlso Not lPts Is Nothing Then
                        Dim lVille As Couches.MyFlu
                        For i As Integer = 0 To Lf.SelectedIDs.Count - 1
                            lVille = lPts(Lf.SelectedIDs(i))
                            lVille.GetProprietesFromFleche(mCopyFlu.Fleche)

                            For Each iDictEntry As DictionaryEntry In lVille.Etiquettes
                                Dim lEtiquette As Couches.MyEtiquette = iDictEntry.Value
                                Dim lEtiquetteSource As Couches.MyEtiquette = mCopyFlu.Etiquettes(lEtiquette.ID)
                                If Not lEtiquetteSource Is Nothing Then
                                    lEtiquette.GetProprietesFrom(lEtiquetteSource)
                                End If
                            Next
                        Next
                        lPts.ReDrawIA()
                        mCarte.RedrawBMPFinal()
                        Me.OpenPtsGroupeSelected()
                        Me.P.Invalidate()
                    End If
                End If
        End Select
        ' Clearing every copy field, whatever the branch, means a second paste without a new copy
        ' does nothing.
        mCopyCarte = Nothing
        mCopyVille = Nothing
        mCopyPoly = Nothing
        mCopyReseau = Nothing
        mCopyFlu = Nothing
        mCopyCercle = Nothing

    End Sub
    ''' <summary>
    ''' Fetches the selection as a table and passes it to the private overload. It exits without a
    ''' message when there is no layer or GetTableSelection returns Nothing.
    ''' </summary>
    Public Sub VisualiserStatsSelection()
        Dim lCF As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If lCF Is Nothing Then Exit Sub
        Dim lTable As MyTable = lCF.GetTableSelection
        If lTable Is Nothing Then Exit Sub
        VisualiserStatsSelection(lTable)
    End Sub
    Private Sub VisualiserStatsSelection(Ta As MyTable)
        ' The stats window is opened with this control as its first argument.
        ToolWindowFactory.AfficherToolsStats(Me, Ta)
    End Sub
    ''' <summary>
    ''' Writes one row per vertex of the selected objects into a temporary table and shows that
    ''' table in a modal DonneesSelectionPositions dialog. If exactly one network is selected, it
    ''' then offers a profile editor for it. Only the Carte parent type writes rows in the loop;
    ''' other types leave the table without rows.
    ''' </summary>
    Friend Sub VisualiserCoordonneesSelection()
        Dim lCF As Couches.MyCoucheFactory = GetCoucheFactorySelected()

        If lCF Is Nothing OrElse lCF.TableSELRAZO Is Nothing Then Exit Sub

        Dim lArray As Index.MyRowIDArray = lCF.GetArrayFichierIndexSelection()
        If lArray.Count > 0 Then
            ' The output file comes from GetFreeFile with a TEMP folder, a _CoordonneesSelection
            ' suffix and a selrazo extension.
            Dim LsortieCoord As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_CoordonneesSelection", "selrazo")
            Dim frmSortieCoord As DonneesSelectionPositions
            Dim tsortieCoord As New MyTable
            tsortieCoord.NouveauFichier = LsortieCoord

            ' The order of these Add calls fixes the Item(n) indices used below: 0 INDEX, 1 X, 2
            ' Y, 3 IDZONE, 4 INDEXOBJET, 5 INDEXZONE, 6 TYPEPARENT (20 characters), 7 NOMCOUCHE
            ' (256 characters).
            Dim lVars As New MyVariables
            lVars.Add("INDEX", MyVariable.TypeDeVariable.Int64, "", "")
            lVars.Add("X", MyVariable.TypeDeVariable.DOUBLE, "", "")
            lVars.Add("Y", MyVariable.TypeDeVariable.DOUBLE, "", "")
            lVars.Add("IDZONE", MyVariable.TypeDeVariable.DOUBLE, "", "")
            lVars.Add("INDEXOBJET", MyVariable.TypeDeVariable.Int64, "", "")
            lVars.Add("INDEXZONE", MyVariable.TypeDeVariable.Int64, "", "")
            lVars.Add("TYPEPARENT", MyVariable.TypeDeVariable.C, "", "", 20)
            lVars.Add("NOMCOUCHE", MyVariable.TypeDeVariable.C, "", "", 256)

            tsortieCoord.InitTab(lVars)
            ' lVars holds the current row and RempliTab writes it out. Columns 6 and 7 are the
            ' same for every row, so they are set once before the loop.
            lVars.Item(6).Valeur = lCF.TypeParent.ToString
            lVars.Item(7).Valeur = lCF.NomCouche

            For i As Integer = 0 To lArray.Count - 1
                Select Case lCF.TypeParent
                    Case Fonctions.TypeDeParent.Carte
                        Dim lCarte As Base.MyCarte = lCF.ItemByPositionDansFichier(lArray(i))


                        ' INDEX is the object's position in the file, as returned by
                        ' GetArrayFichierIndexSelection.
                        lVars.Item(0).Valeur = CStr(lArray(i))

                        Dim IndexObjet As Integer = 0

                        ' IndexObjet restarts at 0 for each object and rises with each part, so it
                        ' equals lr, and indexzone restarts for each part. For example, an object
                        ' with parts of 3 and 2 vertices gives 5 rows with IDZONE 0,0,0,1,1,
                        ' INDEXOBJET 0,0,0,1,1 and INDEXZONE 0,1,2,0,1.
                        For lr As Integer = 0 To lCarte.mPts.Count - 1
                            lVars.Item(3).Valeur = CStr(lr)
                            lVars.Item(4).Valeur = CStr(IndexObjet)

                            IndexObjet += 1
                            Dim indexzone As Integer = 0
                            For ls As Integer = 0 To lCarte.mPts(lr).mOp.Length - 1
                                lVars.Item(1).Valeur = CStr(lCarte.mPts(lr).mOp(ls).X)
                                lVars.Item(2).Valeur = CStr(lCarte.mPts(lr).mOp(ls).Y)
                                lVars.Item(5).Valeur = CStr(indexzone)
                                indexzone += 1

                                tsortieCoord.RempliTab(lVars, False, False)
                            Next

                        Next

                End Select
            Next

            ' RempliFin closes the writing after the last row, before the dialog receives the
            ' table.
            tsortieCoord.RempliFin()

            frmSortieCoord = New DonneesSelectionPositions(tsortieCoord, lCF, Me)
            ' The dialog's compile, copy, export and properties events are routed to this
            ' control's handlers. The dialog is disposed once ShowDialog returns.
            AddHandler frmSortieCoord.Compile, AddressOf onCompile
            AddHandler frmSortieCoord.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp
            AddHandler frmSortieCoord.ExporterTable, AddressOf onExporterTable
            AddHandler frmSortieCoord.ProprietesTable, AddressOf onProprietesTable
            frmSortieCoord.ShowDialog()
            frmSortieCoord.Dispose()

            ' Only the first part, mPts(0), of the single selected network is handed to
            ' ProfilTrack. On OK that part's vertices are replaced by a clone of the dialog's
            ' mOpSource, and no redraw follows here.
            If lCF.TypeParent = Fonctions.TypeDeParent.Reseau AndAlso lCF.SelectedIDs.Count = 1 Then
                Dim lReseau As Couches.MyReseau = lCF(lCF.SelectedIDs(0))

                Dim lPts As GeoProjections.MyTriPointArray = lReseau.mPts(0).mOp
                Dim frmPro As New Selrazo.Carte.Formes.Transformations.ProfilTrack(Me, lPts)
                If frmPro.ShowDialog = DialogResult.OK Then
                    lReseau.mPts(0).mOp = frmPro.mOpSource.Clone()
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' Does nothing when there is no map, no selected layer, or GetTableSelection returns Nothing.
    ''' </summary>
    Friend Sub CreerTableauSelection()

        If mCarte Is Nothing Then Exit Sub
        Dim lCF As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If lCF Is Nothing Then Exit Sub

        Dim lTable As MyTable = lCF.GetTableSelection

        If Not lTable Is Nothing Then
            ' The selection's rows become a new table on the map, which then opens in the table
            ' editor.
            CreerTableauDepuisTable(lTable)
        End If

    End Sub
    ''' <summary>
    ''' The user defines a computation in ValeursFonction, which is built on the layer's data file.
    ''' On OK, the syntax is run through onCompile with True. A table is added only if the dialog's
    ''' FichierSortie exists afterwards. The table's columns are the ID variable followed by each
    ''' value variable, in the dialog's order.
    ''' </summary>
    Public Sub CreerTableauFromIA()

        If mCarte Is Nothing Then Exit Sub
        Dim lCF As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If lCF Is Nothing OrElse lCF.TableSELRAZO Is Nothing Then Exit Sub

        'saisir
        Dim lValFonction As New ValeursFonction(lCF.TableSELRAZO.Fichier)

        If lValFonction.ShowDialog = DialogResult.OK Then
            onCompile(lValFonction.Syntaxe, True)

            If File.Exists(lValFonction.FichierSortie) Then


                Dim lTable As New MyTable
                lTable.Fichier = lValFonction.FichierSortie


                Dim lTableau As New MyTableau

                ' The title is the layer name, a space, then the ID variable's name, and GetFreeID
                ' derives the table ID from this title.
                lTableau.mTexteTitre.MacroTexte = lCF.NomCouche & " " & lValFonction.VarID.Nom

                lTableau.ID = mCarte.mTableaux.GetFreeID(lTableau.mTexteTitre.MacroTexte)
                lTableau.DataSource = lTable
                lTableau.mVars.Clear()
                lTableau.mVars.Add(lValFonction.VarID.Nom)

                For i As Integer = 0 To lValFonction.VarValeur.Count - 1
                    lTableau.mVars.Add(lValFonction.VarValeur(i).Nom)
                Next

                mCarte.mTableaux.Add(lTableau)

                lTableau.ReDraw()
                ' mDataSourceFile is cleared only after ReDraw has used the data source.
                lTableau.mDataSourceFile = ""
            End If

        End If



    End Sub
    ''' <summary>
    ''' Cancelling the dialog, or choosing a file that does not exist, leaves the map unchanged.
    ''' </summary>
    Public Sub CreerTableauFromTable()

        If mCarte Is Nothing Then Exit Sub

        ' A data table chosen by the user becomes a new table on the map.
        Dim [OF] As New Windows.Forms.Librairies.OpenFile
        ' The filter text is read from the language messages under key Filtre.8.
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        If [OF].ShowDialog <> DialogResult.OK OrElse Not File.Exists([OF].FileName) Then Exit Sub
        Dim lTable As New MyTable
        lTable.Fichier = [OF].FileName
        CreerTableauDepuisTable(lTable)

    End Sub

    ''' <summary>
    ''' Adds a table on the map filled from Ta (all its variables), centred in the map, then opens
    ''' the table editor on it; the map is redrawn whatever the editor returns.
    ''' </summary>
    Private Sub CreerTableauDepuisTable(ByVal Ta As MyTable)
        ' The base for the free ID is the file name without its extension plus a trailing space.
        Dim Id As String = mCarte.mTableaux.GetFreeID(IO.Path.GetFileNameWithoutExtension(Ta.Fichier) & " ")
        Dim Tab As New MyTableau
        Tab.ID = Id
        ' The table is centred with integer division. For example, a 801 x 600 map places it at
        ' (400, 300).
        Tab.Position = New Point(mCarte.mWidth \ 2, mCarte.mHeight \ 2)
        mCarte.mTableaux.Add(Tab)
        ' The data source is set through the collection entry for Id, so Add has to come before
        ' this line.
        mCarte.mTableaux(Id).InitDatasource(Ta, False, True)
        Tab.ReDraw()
        Dim Editeur As New Utilities.Formes.Tableaux.DessinTableaux(AppliForm, mCarte.mTableaux, Id)
        Editeur.ShowDialog()
        mCarte.RedrawTableaux()
        mCarte.RedrawBMPFinal()
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Turns the current track graph into a table on the map. Without a graph it shows warning
    ''' Carte.55. Only Intervalle graphs are converted; any other type shows Carte.56. Unlike
    ''' CreerTableauDepuisTable, it redraws only the new table and opens no editor.
    ''' </summary>
    Public Sub CreerTableauFromTraceGraph()

        If onGraphGPS Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.55")
            Exit Sub
        End If

        If onGraphGPS.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle Then
            Dim lTable As Selrazo.Utilities.MySeries = onGraphGPS.GetSeriesIntervalle
            Dim lTableau As New MyTableau
            lTableau.mTexteTitre.MacroTexte = onGraphGPS.mTitre
            lTableau.ID = mCarte.mTableaux.GetFreeID(lTableau.mTexteTitre.MacroTexte)

            mCarte.mTableaux.Add(lTableau)
            lTableau.InitDatasource(lTable, True)
            mCarte.RedrawTableaux(lTableau.ID)
            Me.mCarte.RedrawBMPFinal()
            Me.P.Invalidate()
        Else
            LANGMESSAGES.GetAvertissement("Carte.56")
        End If

    End Sub

    ''' <summary>
    ''' Opens the data editor at the file position of the first selected object. It uses 1 when
    ''' nothing is selected or the item lookup gives Nothing.
    ''' </summary>
    Friend Sub EditeurLigne()

        Dim lCF As Couches.MyCoucheFactory = GetCoucheFactorySelected()
        If lCF Is Nothing OrElse lCF.TableSELRAZO Is Nothing Then Exit Sub

        Dim lIndex As Integer = 1
        If lCF.SelectedIDs.Count > 0 Then

            Dim lCouche As Couches.MyCoucheItemFactory = lCF.Item(lCF.SelectedIDs(0))
            If Not lCouche Is Nothing Then
                lIndex = lCouche.IndexPostionDansFichier
            End If
        End If
        mDC.onEditerLigne(lIndex)

    End Sub

    ''' <summary>
    ''' Takes a rectangle in real coordinates and converts it to picture-box coordinates before
    ''' zooming. It does nothing when IsExpire(False) is true. The bounds parameter is reused to
    ''' hold the converted rectangle.
    ''' </summary>
    Friend Sub Zoom(ByVal bounds As GeoProjections.MyRectangleF)

        If IsExpire(False) Then Exit Sub

        Dim lRect As RectangleF = mCarte.GetBoundsPBoxFromReelCoordonnees(bounds)
        bounds = New GeoProjections.MyRectangleF(lRect.X, lRect.Y, lRect.Width, lRect.Height)

        ' A MyZoom object is created for this single call and disposed straight after it.
        Dim lZoom As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
        lZoom.ZoomToPBox(bounds, True, False)
        lZoom.Dispose()

        ' The edit mode, the item translation and the stored point are reset, so no move in
        ' progress survives the change of view.
        mMode = ModificationMode.Normal
        mTranslateItems = New Point(0, 0)
        mPoint = New Point(0, 0)
        Me.P.Invalidate()

    End Sub

    ''' <summary>
    ''' Fits the view to the selected map items and then clears the selection. The items are cloned
    ''' into a separate MyCartes, and ConstruitIDIndex is called before SetOrigineBounds, so the
    ''' bounds are computed on that collection rather than on mCarte's own items.
    ''' </summary>
    Friend Sub Zoom()

        If IsExpire(False) Then Exit Sub

        If mCarte.SelectedIDs.Count = 0 Then Exit Sub

        Dim lcartes As MyCartes = New MyCartes
        Dim i As Integer = 0
        Do While i < mCarte.SelectedIDs.Count
            Dim lcarteback As MyCarte = CType(mCarte.Item(mCarte.SelectedIDs(i)).Clone, MyCarte)
            lcartes.Add(lcarteback, False)
            i = i + 1
        Loop
        lcartes.ConstruitIDIndex()
        Dim lboundsSelection As GeoProjections.MyRectangleF = lcartes.SetOrigineBounds()

        ' lboundsReel is the real-coordinate extent of mCarte.Bounds, and its width is used for
        ' the scale below.
        Dim lboundsReel As GeoProjections.MyRectangleF = mCarte.GetReelBoundsFromPTPBox(mCarte.Bounds.ToRectangleF)

        Dim lZoom As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
        ' The zoom value is 100 x mZoomFactor x (real width / selection width). For example,
        ' factor 1, width 1000 and a selection 250 wide give 400, centred on the selection's
        ' centre.
        lZoom.ZoomToReel(lboundsSelection.Centre.X, lboundsSelection.Centre.Y, 100 * mCarte.mZoomFactor * lboundsReel.Width / lboundsSelection.Width, False, True)
        lZoom.Dispose()

        mMode = ModificationMode.Normal
        mCarte.SelectedIDs.Clear()
        mTranslateItems = New Point(0, 0)
        mPoint = New Point(0, 0)
        Me.P.Invalidate()

    End Sub

#End Region



End Class
