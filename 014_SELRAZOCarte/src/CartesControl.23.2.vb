' Handles the selection of objects in the active map layer. It shows their attribute rows or
' vertex coordinates in dialogs, builds tableaux from a selection, a computed query or a trace
' graph, writes values or categories back into the layer's data file, and inverts the selection.
' Most methods start from GetIAttributableSelected or GetIDiscretisableSelected and read the
' selection shared by the control through mSelectedIDs, GetArrayFichierIndexSelection and
' GetArrayIDSelection. Tables are always built in one order: GetFreeFile names a TEMP file, then
' InitTab, then one RempliTab or RempliBrut per row, then RempliFin. Methods that rewrite a
' layer's data close both tables, copy the temp file over the source, then rebind the grid and
' data view.
#Region "Imports"

Option Strict Off
Option Explicit On 

Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Base.Proprietes
Imports SELRAZO.Carte.Base.Outils
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Transformations
Imports SELRAZO.Carte.Formes.Proprietes
Imports SELRAZO.Carte.Formes.Cartes
Imports SELRAZO.Carte.Formes.Variables
Imports SELRAZO.Carte.Formes.Divers
Imports SELRAZO.Carte.Formes.Impressions
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Data
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Proprietes
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports SELRAZO.Stat
Imports SELRAZO.Geocodage
Imports SELRAZO.Config
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Config.Index
Imports SELRAZO.Utilities.Formes.Tableaux
Imports SELRAZO.Utilities.Outils
Imports SELRAZO.Utilities.CSV
Imports SELRAZO.Carte.Proprietes
Imports SELRAZO.Carte.Formes.Outils
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Carte.Formes.Transformations.Outils

#End Region

Partial Public Class CartesControl
    Inherits UserControl
    Implements ICarteControl

#Region "Déclaration de variables"

    ' Variables de travail (MyObjects and MyControls)

#End Region

#Region "Subs/Functions for MyObjects"


    ''' <summary>
    ''' Visualiser les données correspondantes aux objets sélectionnés de la couche sélectionnée
    ''' </summary>
    Friend Sub VisualiserDonneesSelection()

        Dim IA As IAttributable
        Dim MT As MyTable
        Dim Index As Integer
        Dim FS As DonneesSelection
        Dim TailleFenetre As Size

        ' Each guard exits quietly, so nothing opens when no layer is selected or the layer has no
        ' attached data table.
        IA = GetIAttributableSelected()
        If IA Is Nothing Then Exit Sub
        If IA.TableSELRAZO Is Nothing Then
            Exit Sub
        End If

        ' GetTableSelection repeats the layer checks and returns Nothing when no row is selected,
        ' so an empty selection opens no dialog.
        MT = GetTableSelection()
        If MT Is Nothing Then Exit Sub


        Index = IA.IDIndex
        ' The dialog receives both the extracted selection table and the layer's full table, with
        ' IDIndex telling it which column identifies objects.
        FS = New DonneesSelection(MT, IA.TableSELRAZO, Me, Index, IA.TypeParent)

        If AppliForm IsNot Nothing Then
            TailleFenetre = New Size
            If TypeOf AppliForm Is Form Then
                TailleFenetre = CType(AppliForm, Form).Size
            ElseIf TypeOf AppliForm Is Panel Then
                TailleFenetre = CType(AppliForm, Panel).Size
            ElseIf TypeOf AppliForm Is UserControl Then
                TailleFenetre = CType(AppliForm, UserControl).Size
            End If
            ' Only the width follows the host: a 1200 px host gives a 1100 px dialog, while a host
            ' of 400 px or less keeps the dialog's own width.
            If AppliForm.Width > 400 Then FS.Width = AppliForm.Width - 100
        End If

        ' The dialog's compile, copy, export and properties requests are routed back to this
        ' control's handlers, which outlive the modal call.
        AddHandler FS.Compile, AddressOf onCompile
        AddHandler FS.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp
        AddHandler FS.ExporterTable, AddressOf onExporterTable
        AddHandler FS.ProprietesTable, AddressOf onProprietesTable
        FS.ShowDialog()

        ' After the data dialog closes, a single selected network object also gets its track
        ' profile editor, working on the point array of its first part only.
        If IA.TypeParent = Fonctions.TypeDeParent.Reseau Then
            Dim cp As MyReseau
            Dim sp As MyTriPointArray
            Dim TPF As ProfilTrack
            If mSelectedIDs.Count = 1 Then
                cp = CType(IA(mSelectedIDs(0)), MyReseau)
                sp = cp.mPts(0).mOp
                TPF = New ProfilTrack(Me, sp)
                If TPF.ShowDialog = DialogResult.OK Then
                    ' The edited points are stored only on OK, as a clone of the editor's source
                    ' array, so a cancelled edit leaves the network unchanged.
                    cp.mPts(0).mOp = TPF.mOpSource.Clone
                End If
            End If
        End If

    End Sub

    Friend Sub VisualiserCoordonneesSelection()

        Dim IA As IAttributable
        Dim MT As MyTable
        Dim fic As String
        Dim V As MyVariables
        Dim DSP As DonneesSelectionPositions
        Dim FA As ArrayList
        Dim CMap As MyCarte
        Dim TPF As ProfilTrack
        Dim i As Integer
        Dim sp As MyTriPointArray
        Dim cp As MyReseau

        IA = GetIAttributableSelected()
        If IA Is Nothing Then Exit Sub
        If IA.TableSELRAZO Is Nothing Then Exit Sub

        ' FA holds file row positions of the selected objects, not selection IDs, and these
        ' positions are used to index the layer.
        FA = GetArrayFichierIndexSelection()
        If FA.Count <= 0 Then Exit Sub

        ' Builds a throwaway table with one row per vertex of each selected object, in the eight
        ' columns declared below.
        fic = GetFreeFile("TEMP", "_CoordonneesSelection", "selrazo")

        MT = New MyTable
        MT.NouveauFichier = fic
        V = New MyVariables
        V.Add("INDEX", MyVariable.TypeDeVariable.Numeric, "", "")
        V.Add("X", MyVariable.TypeDeVariable.Decimal, "", "")
        V.Add("Y", MyVariable.TypeDeVariable.Decimal, "", "")
        V.Add("IDZONE", MyVariable.TypeDeVariable.Decimal, "", "")
        V.Add("INDEXOBJET", MyVariable.TypeDeVariable.Numeric, "", "")
        V.Add("INDEXZONE", MyVariable.TypeDeVariable.Numeric, "", "")
        V.Add("TYPEPARENT", MyVariable.TypeDeVariable.C, "", "", 20)
        V.Add("NOMCOUCHE", MyVariable.TypeDeVariable.C, "", "", 256)
        MT.InitTab(V)

        ' TYPEPARENT and NOMCOUCHE are the same for every row, so they are set once before the
        ' loop, and RempliTab writes them into each row.
        V(6).Valeur = IA.TypeParent.ToString
        V(7).Valeur = IA.NomCouche

        For i = 0 To FA.Count - 1
            ' Only map (Carte) objects emit rows. For any other parent type the loop writes
            ' nothing and the dialog opens on an empty table.
            Select Case IA.TypeParent

                Case Fonctions.TypeDeParent.Carte
                    CMap = CType(IA(CInt(FA(i))), MyCarte)
                    V(0).Valeur = CStr(FA(i))
                    Dim maxiZ As Integer = 0
                    ' IDZONE and INDEXOBJET both receive the part number, and INDEXZONE receives
                    ' the vertex position within that part. An object with parts of 3 and 4 points
                    ' gives 7 rows, with INDEXZONE running 0 to 2 and then 0 to 3.
                    For iZ As Integer = 0 To CMap.mPts.Count - 1
                        V(3).Valeur = CStr(iZ)
                        V(4).Valeur = CStr(maxiZ)
                        maxiZ = maxiZ + 1
                        Dim maxiPt As Integer
                        maxiPt = 0
                        For iPt As Integer = 0 To CMap.mPts(iZ).mOp.Length - 1
                            V(1).Valeur = CStr(CMap.mPts(iZ).mOp(iPt).X)
                            V(2).Valeur = CStr(CMap.mPts(iZ).mOp(iPt).Y)
                            V(5).Valeur = CStr(maxiPt)
                            maxiPt = maxiPt + 1
                            MT.RempliTab(V, False, False)
                        Next
                    Next

            End Select
        Next

        ' RempliFin must follow the last RempliTab before the table is handed to a dialog that
        ' reads it.
        MT.RempliFin()

        DSP = New DonneesSelectionPositions(MT, IA, Me)
        AddHandler DSP.Compile, AddressOf onCompile
        AddHandler DSP.CopieFicSansDecomp, AddressOf onCopieFicSansDecomp
        AddHandler DSP.ExporterTable, AddressOf onExporterTable
        AddHandler DSP.ProprietesTable, AddressOf onProprietesTable
        DSP.ShowDialog()

        ' The same single-network profile editing as in VisualiserDonneesSelection runs after the
        ' coordinates dialog.
        If IA.TypeParent = Fonctions.TypeDeParent.Reseau Then
            If mSelectedIDs.Count = 1 Then
                cp = CType(IA(mSelectedIDs(0)), MyReseau)
                sp = cp.mPts(0).mOp
                TPF = New ProfilTrack(Me, sp)
                If TPF.ShowDialog = DialogResult.OK Then
                    cp.mPts(0).mOp = TPF.mOpSource.Clone
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Copies the attribute rows of the selected objects into a new TEMP table with the same
    ''' variables as the layer's table. Returns Nothing when there is no layer, no table or no
    ''' selected row.
    ''' </summary>
    Public Function GetTableSelection() As MyTable

        Dim IA As IAttributable
        Dim MT As MyTable
        Dim fic As String
        Dim FA As ArrayList
        Dim i As Integer
        Dim T() As Byte
        Dim TTexte() As String
        Dim Variables As MyVariables

        IA = GetIAttributableSelected()
        If IA Is Nothing Then Return Nothing
        If IA.TableSELRAZO Is Nothing Then Return Nothing

        FA = GetArrayFichierIndexSelection()
        If FA.Count <= 0 Then Return Nothing

        fic = GetFreeFile("TEMP", "_DonneesSelection", "selrazo")

        MT = New MyTable
        MT.NouveauFichier = fic
        ' The copy is initialised with the source's own variable list, so the byte layout of every
        ' row matches the source columns.
        MT.InitTab(IA.TableSELRAZO.VariablesAttributs)

        Variables = IA.TableSELRAZO.VariablesAttributs
        ' When the source encoding equals the output encoding, raw row bytes are copied as they
        ' are. Otherwise each row is read as text and written again through the variables, so it
        ' is re-encoded.
        If IA.TableSELRAZO.EncodeIN.Equals(MT.EncodeOUT) Then
            For i = 0 To FA.Count - 1
                T = IA.TableSELRAZO.RecupLigne(CInt(FA.Item(i)))
                MT.RempliBrut(T)
            Next
        Else
            For i = 0 To mSelectedIDs.Count - 1
                TTexte = IA.TableSELRAZO.RecupLigneTexte(CInt(FA.Item(i)))
                ' Variables is the source table's own variable collection, so SetValues loads each
                ' row's text into it before RempliTab serialises it.
                Variables.SetValues(TTexte)
                MT.RempliTab(Variables, True)
            Next
        End If

        MT.RempliFin()
        Return MT

    End Function


#End Region

#Region "Subs/Functions for MyControls"

    ''' <summary>
    ''' Opens the tableau-creation dialog preloaded with the selected rows. Map tableaux and the
    ''' final bitmap are redrawn only when the dialog reports success.
    ''' </summary>
    Friend Sub CreerTableauSelection()

        Dim FGCT As CreateTableau
        Dim MT As MyTable

        If mCarte Is Nothing Then Exit Sub

        MT = GetTableSelection()
        If MT Is Nothing Then Exit Sub

        ' AppliForm is cast to Form here, so this path expects the host to be a Form, unlike the
        ' size logic above that also accepts Panel and UserControl.
        FGCT = New CreateTableau(CType(AppliForm, Form), mCarte.mTableaux, MT)
        If FGCT.ShowDialog() Then
            mCarte.RedrawTableaux()
            mCarte.RedrawBMPFinal()
        End If
    End Sub


    ''' <summary>
    ''' Créer un tableau à partir de sélection de la table ou orienté sur une colonne substituée
    ''' </summary>
    Public Sub CreerTableauFromIA()

        Dim IA As IAttributable
        Dim FGS As ValeursFonction
        Dim MT As MyTable
        Dim MTL As MyTableau
        Dim i As Integer

        If mCarte Is Nothing Then Exit Sub

        IA = GetIAttributableSelected()
        If IA Is Nothing Then Exit Sub
        If IA.TableSELRAZO Is Nothing Then Exit Sub

        ' The dialog works on the layer's data file. Its syntax is then run through onCompile,
        ' which should produce FichierSortie.
        FGS = New ValeursFonction(IA.TableSELRAZO.Fichier)
        If FGS.ShowDialog Then

            Call onCompile(FGS.Syntaxe, True)
            ' If the compiled query wrote no output file, no tableau is created.
            If Not File.Exists(FGS.FichierSortie) Then Exit Sub

            MT = New MyTable
            MT.Fichier = FGS.FichierSortie

            ' Créer le tableau proprement dit
            MTL = New MyTableau
            ' The title joins the layer name and the ID variable name, and the same title seeds
            ' GetFreeID so the tableau gets a unique identifier.
            MTL.mTexteTitre.MacroTexte = IA.NomCouche & " " & FGS.VarID.Nom
            MTL.ID = mCarte.mTableaux.GetFreeID(MTL.mTexteTitre.MacroTexte)
            MTL.DataSource = MT
            ' Columns are the ID variable first, then each value variable in the dialog's order.
            MTL.mVars.Clear()
            MTL.mVars.Add(FGS.VarID.Nom)
            For i = 0 To FGS.VarValeur.Count - 1
                MTL.mVars.Add(FGS.VarValeur(i).Nom)
            Next
            ' The tableau is added to the map collection before ReDraw, so it is drawn as a member
            ' of mTableaux.
            mCarte.mTableaux.Add(MTL)
            MTL.ReDraw()

            ' Eviter un effacement du fichier/table source!
            MTL.mDataSourceFile = ""
        End If

    End Sub


    ''' <summary>
    ''' Same dialog as CreerTableauSelection but with no preset rows, so the user picks the source
    ''' table inside it.
    ''' </summary>
    Public Sub CreerTableauFromTable()

        Dim FGCT As CreateTableau

        If mCarte Is Nothing Then Exit Sub

        FGCT = New CreateTableau(CType(AppliForm, Form), mCarte.mTableaux)
        If FGCT.ShowDialog Then
            mCarte.RedrawTableaux()
            mCarte.RedrawBMPFinal()
        End If

    End Sub

    Public Sub CreerTableauFromTraceGraph()

        ' Requires a trace graph to be the current selection. Otherwise an information box
        ' explains and nothing changes.
        If onGraphGPS Is Nothing Then
            MsgBox("Vous devez sélectionner un graphique d'intervalles d'une trace", MsgBoxStyle.Information, "Tableaux")
            Exit Sub
        End If
        ' Only interval graphs can feed a tableau, because their intervals are exported as a
        ' series.
        If onGraphGPS.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle Then
            Dim MyTab As MyTableau
            Dim MyDataSource As MySeries
            ' faire le seriedoc
            MyDataSource = onGraphGPS.GetSeriesIntervalle
            MyTab = New MyTableau
            MyTab.mTexteTitre.MacroTexte = onGraphGPS.mTitre
            ' The ID is reserved from the graph title and the tableau is added to the collection
            ' before its data source is set.
            MyTab.ID = mCarte.mTableaux.GetFreeID(MyTab.mTexteTitre.MacroTexte)
            mCarte.mTableaux.Add(MyTab)
            'datasource
            MyTab.InitDatasource(MyDataSource, True)
            ' Only the new tableau is redrawn, and the panel P is then invalidated to show the
            ' rebuilt bitmap.
            mCarte.RedrawTableaux(MyTab.ID)
            mCarte.RedrawBMPFinal()
            Me.P.Invalidate()
        Else
            MsgBox("Le graphique sélectionné n'est pas un graphique d'intervalles", MsgBoxStyle.Information, "Tableaux")
        End If
    End Sub

    ''' <summary>
    ''' Editer la ligne dans un fichier txt/csv...
    ''' </summary>
    Friend Sub EditeurLigne()

        Dim IA As IAttributable
        Dim Index As Integer

        IA = GetIAttributableSelected()
        If IA Is Nothing OrElse IA.TableSELRAZO Is Nothing Then Exit Sub

        ' Index starts at 1 and stays there when nothing is selected or the first selected item
        ' cannot be found. The editor then opens on the first line.
        Index = 1
        ' Each branch takes the first selected object and reads its position in the data file,
        ' casting the layer to IDiscretisable to fetch the item by ID. Map objects are read
        ' straight from mCarte instead.
        Select Case IA.TypeParent
            Case Fonctions.TypeDeParent.Carte
                If mSelectedIDs.Count > 0 Then
                    Index = mCarte(mSelectedIDs(0)).IndexPostionDansFichier
                End If
            Case Fonctions.TypeDeParent.Cercle
                If mSelectedIDs.Count > 0 Then
                    Dim cc As Couches.Cercles.MyCercle
                    cc = CType(CType(IA, IDiscretisable).Item(mSelectedIDs.Item(0)), Couches.Cercles.MyCercle)
                    If cc IsNot Nothing Then
                        Index = cc.IndexPostionDansFichier
                    End If
                End If
            Case Fonctions.TypeDeParent.Flux
                If mSelectedIDs.Count > 0 Then
                    Dim cc As Couches.Flux.MyFlu
                    cc = CType(CType(IA, IDiscretisable).Item(mSelectedIDs.Item(0)), Couches.Flux.MyFlu)
                    If cc IsNot Nothing Then
                        Index = cc.IndexPostionDansFichier
                    End If
                End If
            Case Fonctions.TypeDeParent.Point
                If mSelectedIDs.Count > 0 Then
                    Dim cc As Couches.Points.MyVille
                    cc = CType(CType(IA, IDiscretisable).Item(mSelectedIDs.Item(0)), Couches.Points.MyVille)
                    If cc IsNot Nothing Then
                        Index = cc.IndexPostionDansFichier
                    End If
                End If
            Case Fonctions.TypeDeParent.Polygone
                If mSelectedIDs.Count > 0 Then
                    Dim cc As Couches.Polygones.MyPolygone
                    cc = CType(CType(IA, IDiscretisable).Item(mSelectedIDs.Item(0)), Couches.Polygones.MyPolygone)
                    If cc IsNot Nothing Then
                        Index = cc.IndexPostionDansFichier
                    End If
                End If
            Case Fonctions.TypeDeParent.Reseau
                If mSelectedIDs.Count > 0 Then
                    Dim cc As Couches.Reseaux.MyReseau
                    cc = CType(CType(IA, IDiscretisable).Item(mSelectedIDs.Item(0)), Couches.Reseaux.MyReseau)
                    If cc IsNot Nothing Then
                        Index = cc.IndexPostionDansFichier
                    End If
                End If
        End Select

        ' The data-control editor receives a file line position, not an object ID.
        mDC.onEditerLigne(Index)

    End Sub


    Friend Sub AffecterValeurSelection()

        Dim IA As IAttributable
        Dim MT As MyTable
        Dim IndexVariable As Integer

        IA = GetIAttributableSelected()
        ' The table and its ID column are read only when something is selected.
        If HasSelection() Then
            MT = IA.TableSELRAZO
            IndexVariable = IA.IDIndex
        End If

        If MT Is Nothing Then Exit Sub

        Dim FV As ValeurVariable = New ValeurVariable(MT.VariablesAttributs)
        If FV.ShowDialog = DialogResult.OK Then
            ' Modifier dans la table
            Dim V As MyVariables

            V = MT.VariablesAttributs
            If V IsNot Nothing Then
                Dim index As Integer
                ' The chosen variable is located by name in the table. Choosing the layer's
                ' identifier column is refused with a message, since the ID column is not
                ' rewritten.
                index = V.IndiceVariable(FV.mV.Nom)
                If index = IndexVariable Then
                    ' Même variable donc test va rien faire...
                    MsgBox(Lang.GetString("CarteControl.Message93"), MsgBoxStyle.Information, Lang.GetString("CarteControl.Message10"))
                Else
                    ' Writes the value into the selected file rows, then reopens the file in the
                    ' data control and rebinds both grids so they show the new content.
                    MyFichier.AffecterValeurSelection(MT, FV.mV, GetArrayFichierIndexSelection())
                    mDC.OuvreDonnees(IA.TableSELRAZO.Fichier)
                    mPanelDC.Text = IA.TableSELRAZO.Fichier
                    ' Rebind DataGrid
                    DCBind()
                    DataBind(True)
                End If
            End If
        End If

    End Sub

    Friend Sub AffecterValeurCategorielleSelection()

        Dim IDisc As IDiscretisable
        Dim ra As ArrayList
        Dim FVC As ValeurCategorielle
        Dim V As MyInterval

        IDisc = GetIDiscretisableSelected()
        If IDisc Is Nothing Then Exit Sub

        ra = GetArrayIDSelection()
        ' Selection IDs, not file positions, are used here because categories are set on the
        ' in-memory items.
        If ra.Count <= 0 Then Exit Sub

        FVC = New ValeurCategorielle
        If FVC.ShowDialog = DialogResult.OK Then

            ' A layer that was numeric or was driven by a value column is switched to manual
            ' categories. Its intervals, legends and value index are cleared first so no numeric
            ' class survives.
            If IDisc.ValueType = Fonctions.TypeValeur.Numerique Or IDisc.ValeurIndex > -1 Then
                ' Il y a déjà une ou plusieurs valeurs affectées (donc en numerique)
                ' Effacer le tableau des intervals déjà créé
                IDisc.Intervals.Clear()
                IDisc.Intervals.mLegends.Clear()
                IDisc.ValeurIndex = -1
            End If

            IDisc.ValueType = Fonctions.TypeValeur.Categorielle

            For i As Integer = 0 To ra.Count - 1
                ' Every selected item gets the typed label, with the checkbox marking it as a
                ' missing-value category.
                IDisc.Item(CStr(ra(i))).SetCategorie(FVC.Libelle.Text, FVC.IsMissing.Checked)
            Next

            V = New MyInterval
            V.Categorie = FVC.Libelle.Text
            ' The new category is registered once in the intervals, however many items received
            ' it.
            IDisc.Intervals.AddCategorie(V)

            ' Suprimer les categories non affectées
            For kk As Integer = IDisc.Intervals.Count - 1 To 0 Step -1
                If Not IDisc.CategorieExiste(IDisc.Intervals.Item(kk).Categorie) Then
                    IDisc.Intervals.Remove(kk)
                End If
            Next

            ' pour transférer informations de couleurs
            Call IDisc.OuvreSchemaCouleur(IDisc.ShemaDeCouleurs, False, False)

            ' The colour scheme is reopened first so the remaining categories get colours before
            ' they are applied without a redraw. One explicit redraw follows under a wait cursor.
            IDisc.AppliquerCategoriesSansRedraw()

            P.Cursor = Cursors.WaitCursor
            CType(IDisc, IAttributable).Redraw()
            mCarte.RedrawBMPFinal()
            P.Invalidate()
            P.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Saves each item's category into a new character column named VarName in the layer's data
    ''' file, then makes that column the layer's value index. Does nothing unless the layer is
    ''' categorical and has a table.
    ''' </summary>
    Friend Sub EnregistrerValeursCategorielles(ByVal IA As IAttributable, ByVal VarName As String)

        Dim len As Integer
        Dim ra As ArrayList
        Dim TFile As String
        Dim V As MyVariables
        Dim IndexVariable As Integer
        Dim MT As MyTable
        Dim TCat As String
        Dim ID As IDiscretisable

        ID = CType(IA, IDiscretisable)
        If Not ID.ValueType = Fonctions.TypeValeur.Categorielle Then Exit Sub

        If IA.TableSELRAZO Is Nothing Then Exit Sub
        ra = New ArrayList

        len = 0
        Dim it2 As IItemDiscretisable
        ' The loop runs over rows 1 to N, and ra gets one entry per row, an empty string when the
        ' item is missing or has no category, so ra(i - 1) lines up with file row i.
        For i2 As Integer = 1 To IA.TableSELRAZO.N
            it2 = IA(i2)
            If it2 IsNot Nothing Then
                If it2.Categorie.Length > 0 Then
                    TCat = it2.Categorie
                    ra.Add(TCat)
                    ' len becomes the longest label and sets the column width: "Nord" and "Centre"
                    ' give 6. It stays 0 if no item has a category.
                    If len < TCat.Length Then len = TCat.Length
                Else
                    ra.Add("")
                End If
            Else
                ra.Add("")
            End If
        Next

        V = IA.TableSELRAZO.VariablesAttributs
        ' The new column is appended to the table's own variable list, so IndexVariable is the
        ' last position.
        V.Add(VarName, MyVariable.TypeDeVariable.C, "", "", len)
        IndexVariable = V.IndiceVariable(VarName)

        MT = New MyTable
        TFile = GetFreeFile("TEMP", "_VarCategorielle", "selrazo")
        MT.NouveauFichier = TFile
        MT.InitTab(V)

        Dim TTexte() As String
        For i As Integer = 1 To IA.TableSELRAZO.N
            TTexte = IA.TableSELRAZO.RecupLigneTexte(i)
            ' Each row's text has one value fewer than the extended variable list. Growing the
            ' array by one slot, with contents kept, gives room for the new last column before
            ' SetValues.
            ReDim Preserve TTexte(TTexte.Length)
            TTexte(IndexVariable) = CStr(ra.Item(i - 1))
            V.SetValues(TTexte)
            MT.RempliTab(V, True)
        Next
        MT.RempliFin()
        ' Both tables are closed before the copy so the source file can be overwritten with the
        ' temp file, which is then deleted.
        MT.CloseTable()
        IA.TableSELRAZO.CloseTable()

        File.Copy(TFile, IA.TableSELRAZO.Fichier, True)
        File.Delete(TFile)
        ' Assigning the same path passes the rewritten file through the Fichier setter. The
        ' layer's variables then import the extended list.
        IA.TableSELRAZO.Fichier = IA.TableSELRAZO.Fichier
        IA.Variables.AddImport(IA.TableSELRAZO.VariablesAttributs)

        ' The layer is now driven by the saved column, and the grid and data view are refreshed
        ' from the new file.
        ID.SetValeurIndex(IndexVariable)

        DataBind(False)
        mDC.OuvreDonnees(IA.TableSELRAZO.Fichier)

    End Sub

    ''' <summary>
    ''' Interactive version of the method above. A dialog either defines a new column or picks an
    ''' existing one, and chooses whether empty categories overwrite the stored values.
    ''' </summary>
    Friend Sub EnregistrerValeursCategorielles()


        Dim ID As IDiscretisable
        Dim IA As IAttributable
        Dim ra As ArrayList
        Dim TFile As String
        Dim FC As MMTEnregistrerValeursCategorielles
        Dim V As MyVariables
        Dim IndexVariable As Integer
        Dim MT As MyTable
        Dim TCat As String

        Dim effectue As Boolean

        ID = GetIDiscretisableSelected()
        IA = CType(ID, IAttributable)
        If Not ID.ValueType = Fonctions.TypeValeur.Categorielle Then Exit Sub

        ' Exits when the layer has no categories or no data table.
        If ID.Intervals.Count <= 0 Then Exit Sub
        If IA.TableSELRAZO Is Nothing Then Exit Sub

        ra = New ArrayList

        Dim len As Integer
        len = 0
        Dim it2 As IItemDiscretisable
        ' ra is built as in the overload above: one entry per file row, empty when the row's item
        ' has no category.
        For i2 As Integer = 1 To IA.TableSELRAZO.N
            it2 = IA(i2)
            If it2 IsNot Nothing Then
                If it2.Categorie.Length > 0 Then
                    TCat = it2.Categorie
                    ra.Add(TCat)
                    If len < TCat.Length Then len = TCat.Length
                Else
                    ra.Add("")
                End If
            Else
                ra.Add("")
            End If
        Next

        V = IA.TableSELRAZO.VariablesAttributs
        FC = New MMTEnregistrerValeursCategorielles(V)
        If FC.ShowDialog = DialogResult.OK Then

            effectue = False
            ' A new variable from the dialog is appended and sets effectue, so each row array is
            ' grown by one. Otherwise the existing column named in ListVar is overwritten in place
            ' with no resize.
            If FC.mV IsNot Nothing Then
                V.Add(FC.mV)
                TCat = FC.mV.Nom
                effectue = True
            Else
                TCat = FC.ListVar.Text
            End If
            IndexVariable = V.IndiceVariable(TCat)

            MT = New MyTable
            TFile = GetFreeFile("TEMP", "_VarCategorielle", "selrazo")
            MT.NouveauFichier = TFile
            MT.InitTab(V)

            Dim TTexte() As String
            For i As Integer = 1 To IA.TableSELRAZO.N
                TTexte = IA.TableSELRAZO.RecupLigneTexte(i)
                If effectue Then ReDim Preserve TTexte(TTexte.Length)
                ' With RTout checked every row takes its category, so empty ones blank the column.
                ' Otherwise a row keeps its stored value when its item has no category.
                If FC.RTout.Checked Then
                    TTexte(IndexVariable) = CStr(ra.Item(i - 1))
                Else
                    If ra(i - 1) <> "" Then ' on remplace que si la valeur n'est pas vide
                        TTexte(IndexVariable) = CStr(ra.Item(i - 1))
                    End If
                End If
                V.SetValues(TTexte)
                MT.RempliTab(V, True)
            Next
            MT.RempliFin()
            MT.CloseTable()
            ' The rest follows the overload above: close both tables, replace the source file,
            ' reload it, import the variables and point the layer's value index at the column.
            IA.TableSELRAZO.CloseTable()

            File.Copy(TFile, IA.TableSELRAZO.Fichier, True)
            File.Delete(TFile)
            IA.TableSELRAZO.Fichier = IA.TableSELRAZO.Fichier
            IA.Variables.AddImport(IA.TableSELRAZO.VariablesAttributs)

            ID.SetValeurIndex(IndexVariable)

            DataBind(False)
            mDC.OuvreDonnees(IA.TableSELRAZO.Fichier)

        End If
    End Sub


    Friend Sub InverserSelection()

        Dim Typ As Fonctions.TypeDeParent
        Dim ca As MyVilles
        Dim cd As MyPolygones
        Dim ce As MyReseaux
        Dim cc As MyCercles
        Dim cf As MyFlux

        ' The parent type comes from the group list's text. Enum.Parse throws if that text is not
        ' a TypeDeParent member name.
        Typ = CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)


        Select Case Typ

            Case Fonctions.TypeDeParent.Carte
                ' For each type the selection is replaced with MyRowIDArray.Complementaire of the
                ' current IDs over the range 0 to Count - 1 of the named layer. Map objects use
                ' mCarte's own count.
                mSelectedIDs = MyRowIDArray.Complementaire(mSelectedIDs, 0, mCarte.Count - 1)

            Case Fonctions.TypeDeParent.Point
                ca = mCarte.mVilles.Item(mPanelDC.NomGroupe.Text)
                mSelectedIDs = MyRowIDArray.Complementaire(mSelectedIDs, 0, ca.Count - 1)

            Case Fonctions.TypeDeParent.Polygone
                cd = mCarte.mPolygones.Item(mPanelDC.NomGroupe.Text)
                mSelectedIDs = MyRowIDArray.Complementaire(mSelectedIDs, 0, cd.Count - 1)
            Case Fonctions.TypeDeParent.Reseau
                ce = mCarte.mReseaux.Item(mPanelDC.NomGroupe.Text)
                mSelectedIDs = MyRowIDArray.Complementaire(mSelectedIDs, 0, ce.Count - 1)
            Case Fonctions.TypeDeParent.Cercle
                cc = mCarte.mCercles.Item(mPanelDC.NomGroupe.Text)
                mSelectedIDs = MyRowIDArray.Complementaire(mSelectedIDs, 0, cc.Count - 1)
            Case Fonctions.TypeDeParent.Flux
                cf = mCarte.mFlux.Item(mPanelDC.NomGroupe.Text)
                mSelectedIDs = MyRowIDArray.Complementaire(mSelectedIDs, 0, cf.Count - 1)
        End Select

        ' The selection menus are refreshed for the parsed type after mSelectedIDs is replaced.
        SetMenuSelection(Typ)

    End Sub

#End Region


End Class
